' Stand-in for Thermal Desktop's OpenTD API (OpenTDv63): the CAD host is not on this machine. Its
' model (nodes, selection, notes) lives in memory and answers from what was put into it.
Namespace OpenTDv63
    Public Class ThermalDesktop
    End Class
    Public Class EntityDescriptor
    End Class
End Namespace
