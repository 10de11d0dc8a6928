' Declares a memberless class in the TARP namespace, with Windows Script Host types imported.
Imports IWshRuntimeLibrary
Namespace TARP
Public Class spreadDoublerSpreaderForm

End Class
End Namespace
