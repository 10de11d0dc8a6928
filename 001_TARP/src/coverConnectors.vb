Namespace TARP
''' <summary>
''' Shows on the current canvas only the connectors between the box chosen as I and the box
''' chosen as J, either way round; "*" stands for any box. The caller fills both combos.
''' </summary>
Public Class coverConnectors
    Inherits System.Windows.Forms.Form

    Friend WithEvents cmbConnectedToI As System.Windows.Forms.ComboBox
    Friend WithEvents cmbConnectedToJ As System.Windows.Forms.ComboBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim lblI As New System.Windows.Forms.Label, lblJ As New System.Windows.Forms.Label
        Me.cmbConnectedToI = New System.Windows.Forms.ComboBox()
        Me.cmbConnectedToJ = New System.Windows.Forms.ComboBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        lblI.Text = "Connected to:"
        lblI.Location = New System.Drawing.Point(8, 11)
        lblI.Size = New System.Drawing.Size(80, 20)
        lblJ.Text = "and to:"
        lblJ.Location = New System.Drawing.Point(8, 39)
        lblJ.Size = New System.Drawing.Size(80, 20)
        '
        'cmbConnectedToI
        '
        Me.cmbConnectedToI.Location = New System.Drawing.Point(90, 8)
        Me.cmbConnectedToI.Name = "cmbConnectedToI"
        Me.cmbConnectedToI.Size = New System.Drawing.Size(180, 21)
        '
        'cmbConnectedToJ
        '
        Me.cmbConnectedToJ.Location = New System.Drawing.Point(90, 36)
        Me.cmbConnectedToJ.Name = "cmbConnectedToJ"
        Me.cmbConnectedToJ.Size = New System.Drawing.Size(180, 21)
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(114, 66)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(195, 66)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Text = "Cancel"
        '
        'coverConnectors
        '
        Me.AcceptButton = Me.OK
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(278, 97)
        Me.Controls.Add(lblI)
        Me.Controls.Add(lblJ)
        Me.Controls.Add(Me.cmbConnectedToI)
        Me.Controls.Add(Me.cmbConnectedToJ)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "coverConnectors"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Connector Query"
        Me.ResumeLayout(False)
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim i As Integer, BoxI As String, BoxJ As String, Shown As Boolean
        ' Both names are trimmed and upper-cased, and so are the connector ends below, so " a "
        ' matches box "A".
        BoxI = cmbConnectedToI.Text.Trim.ToUpper
        BoxJ = cmbConnectedToJ.Text.Trim.ToUpper
        For i = 0 To CurrentGHM.HMConnectors.Count - 1
            With CurrentGHM.HMConnectors.Item(i)
                ' Either end may match I, with the other end matching J. With I="A" and J="B", A→B
                ' and B→A are shown and A→C is hidden. With J="*", every connector touching A is
                ' shown.
                Shown = ((BoxI = "*" Or .BoxStart.ToUpper = BoxI) And (BoxJ = "*" Or .BoxEnd.ToUpper = BoxJ)) _
                     Or ((BoxI = "*" Or .BoxEnd.ToUpper = BoxI) And (BoxJ = "*" Or .BoxStart.ToUpper = BoxJ))
                ' Every connector is overwritten, so an earlier query's result is replaced, not
                ' narrowed.
                .Visible = Shown
                .TempVisible = Shown
            End With
        Next i
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
End Namespace
