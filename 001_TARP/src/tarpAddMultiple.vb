Namespace TARP
''' <summary>
''' Takes a list of names, one a line, with their leading spaces. After OK, NewObjects holds the
''' lines that are not blank; after Cancel it stays Nothing.
''' </summary>
Public Class tarpAddMultiple
    Inherits System.Windows.Forms.Form

    Public NewObjects() As String
    Friend WithEvents ObjectList As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.ObjectList = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ObjectList
        '
        Me.ObjectList.AcceptsReturn = True
        Me.ObjectList.Location = New System.Drawing.Point(8, 8)
        Me.ObjectList.Multiline = True
        Me.ObjectList.Name = "ObjectList"
        Me.ObjectList.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.ObjectList.Size = New System.Drawing.Size(300, 260)
        Me.ObjectList.WordWrap = False
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(152, 276)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(233, 276)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Text = "Cancel"
        '
        'tarpAddMultiple
        '
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(316, 307)
        Me.Controls.Add(Me.ObjectList)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "tarpAddMultiple"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Add Multiple..."
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Only the OK button runs this handler; Cancel and the Escape key close the form through
    ''' CancelButton and leave NewObjects untouched.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' Blank lines are dropped; an empty list leaves NewObjects Nothing.
        If ObjectList.Text.Trim <> "" Then NewObjects = Array.FindAll(ObjectList.Lines, Function(Line As String) Line.Trim <> "")
        ' OK has no DialogResult of its own, unlike Cancel, so it is set here before closing to
        ' make ShowDialog return OK.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
