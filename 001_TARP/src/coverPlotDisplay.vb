Namespace TARP
Public Class coverPlotDisplay
    Dim myPlot As Plotting

    Public Sub New(UserPlot As Plotting)

        ' This call is required by the designer.
        InitializeComponent()

        myPlot = UserPlot
        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles PictureBox1.Paint
        ' e.Graphics is valid only inside this Paint handler.
        myPlot.DrawPlot(e.Graphics)

    End Sub

    Private Sub coverPlotDisplay_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        PictureBox1.Refresh()
    End Sub

    Private Sub PictureBox1_Resize(sender As Object, e As EventArgs) Handles PictureBox1.Resize
        ' Docked to fill the form, so every window resize lands here; Refresh repaints at once.
        PictureBox1.Refresh()
    End Sub
End Class
End Namespace
