Option Strict Off
Option Explicit On

Imports OpenTDv63
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

End Class
End Namespace
