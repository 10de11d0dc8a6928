Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

End Class
End Namespace
