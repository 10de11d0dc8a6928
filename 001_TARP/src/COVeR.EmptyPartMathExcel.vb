Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

End Class
End Namespace
