Namespace TARP
''' <summary>
''' Lists the boxes of the current canvas in HMBoxes order (the caller fills VisibleBoxes and
''' selects the visible ones); OK shows only the selected boxes.
''' </summary>
Public Class coverBoxes
    Inherits System.Windows.Forms.Form

    Friend WithEvents VisibleBoxes As System.Windows.Forms.ListBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Me.VisibleBoxes = New System.Windows.Forms.ListBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'VisibleBoxes
        '
        Me.VisibleBoxes.Location = New System.Drawing.Point(8, 8)
        Me.VisibleBoxes.Name = "VisibleBoxes"
        Me.VisibleBoxes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.VisibleBoxes.Size = New System.Drawing.Size(260, 290)
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(112, 306)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(193, 306)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Text = "Cancel"
        '
        'coverBoxes
        '
        Me.AcceptButton = Me.OK
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(276, 337)
        Me.Controls.Add(Me.VisibleBoxes)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "coverBoxes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Visible Boxes"
        Me.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Index i walks the list and HMBoxes together, so list row i must be HMBoxes item i. Boxes
    ''' past the list's count keep their flags.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim i As Integer
        For i = 0 To VisibleBoxes.Items.Count - 1
            CurrentGHM.HMBoxes.Item(i).Visible = VisibleBoxes.GetSelected(i)
            ' TempVisible gets the same value as Visible, so both flags agree after OK.
            CurrentGHM.HMBoxes.Item(i).TempVisible = VisibleBoxes.GetSelected(i)
        Next i
        ' Setting OK here lets the caller's dialog call see OK. Cancel closes through its own
        ' DialogResult and leaves every box unchanged.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
