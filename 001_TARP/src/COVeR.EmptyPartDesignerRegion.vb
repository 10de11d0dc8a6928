Imports OpenTDv63.Element
Imports System.Math
Imports System.Drawing.Drawing2D
Imports OpenTDv63.FileIO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms.VisualStyles
Imports System.Drawing.Printing
Imports System.IO.Compression
Imports System.Media.SoundPlayer
Imports OpenTDv63.Simulation
Imports OpenTDv63
Imports System.ComponentModel
Imports TARP.MD
Imports TARP
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


End Class
End Namespace
