Namespace TARP
Partial Class MSTreeView
    Inherits System.Windows.Forms.TreeView

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.LineColor = System.Drawing.Color.Black
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
