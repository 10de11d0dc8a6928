Namespace TARP
''' <summary>
''' Edits one canvas legend: whether it shows, its corner, its number format, and its scale,
''' either automatic (from the boxes drawn) or fixed from the top and bottom temperatures given.
''' </summary>
Public Class coverLegend
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' OK_Click writes straight into this legend, so Cancel leaves it untouched.
    ''' </summary>
    Private Legend As GraphicalHMObjects.HMLegend
    Friend WithEvents chkVisible As System.Windows.Forms.CheckBox
    Friend WithEvents chkAutoScale As System.Windows.Forms.CheckBox
    Friend WithEvents cmbLocation As System.Windows.Forms.ComboBox
    Friend WithEvents txtMaxTemp As System.Windows.Forms.TextBox
    Friend WithEvents txtMinTemp As System.Windows.Forms.TextBox
    Friend WithEvents txtFormat As System.Windows.Forms.TextBox
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    Public Sub New(ByVal HMLegend As GraphicalHMObjects.HMLegend)
        MyBase.New()
        InitializeComponent()
        Legend = HMLegend
        chkVisible.Checked = Legend.Visible
        chkAutoScale.Checked = Legend.AutoScale
        ' The index follows the combo order: 0 bottom right, 1 bottom left, 2 top left.
        cmbLocation.SelectedIndex = Legend.Location
        ' Levels(0) is shown as the top temperature and Levels(12) as the bottom.
        txtMaxTemp.Text = Legend.Levels(0)
        txtMinTemp.Text = Legend.Levels(12)
        txtFormat.Text = Legend.NumericFormat
    End Sub

    Private Sub InitializeComponent()
        Dim Captions() As String = {"Location:", "Top temperature:", "Bottom temperature:", "Number format:"}
        Dim lbl As System.Windows.Forms.Label, i As Integer
        Me.chkVisible = New System.Windows.Forms.CheckBox()
        Me.chkAutoScale = New System.Windows.Forms.CheckBox()
        Me.cmbLocation = New System.Windows.Forms.ComboBox()
        Me.txtMaxTemp = New System.Windows.Forms.TextBox()
        Me.txtMinTemp = New System.Windows.Forms.TextBox()
        Me.txtFormat = New System.Windows.Forms.TextBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'chkVisible
        '
        Me.chkVisible.Location = New System.Drawing.Point(8, 8)
        Me.chkVisible.Name = "chkVisible"
        Me.chkVisible.Size = New System.Drawing.Size(120, 20)
        Me.chkVisible.Text = "Show legend"
        '
        'chkAutoScale
        '
        Me.chkAutoScale.Location = New System.Drawing.Point(130, 8)
        Me.chkAutoScale.Name = "chkAutoScale"
        Me.chkAutoScale.Size = New System.Drawing.Size(120, 20)
        Me.chkAutoScale.Text = "Auto scale"
        For i = 0 To 3
            lbl = New System.Windows.Forms.Label()
            lbl.Text = Captions(i)
            lbl.Location = New System.Drawing.Point(8, 39 + i * 28)
            lbl.Size = New System.Drawing.Size(110, 20)
            Me.Controls.Add(lbl)
        Next i
        '
        'cmbLocation
        '
        Me.cmbLocation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLocation.Items.AddRange(New Object() {"Bottom right", "Bottom left", "Top left"})
        Me.cmbLocation.Location = New System.Drawing.Point(130, 36)
        Me.cmbLocation.Name = "cmbLocation"
        Me.cmbLocation.Size = New System.Drawing.Size(120, 21)
        '
        'txtMaxTemp
        '
        Me.txtMaxTemp.Location = New System.Drawing.Point(130, 64)
        Me.txtMaxTemp.Name = "txtMaxTemp"
        Me.txtMaxTemp.Size = New System.Drawing.Size(120, 20)
        '
        'txtMinTemp
        '
        Me.txtMinTemp.Location = New System.Drawing.Point(130, 92)
        Me.txtMinTemp.Name = "txtMinTemp"
        Me.txtMinTemp.Size = New System.Drawing.Size(120, 20)
        '
        'txtFormat
        '
        Me.txtFormat.Location = New System.Drawing.Point(130, 120)
        Me.txtFormat.Name = "txtFormat"
        Me.txtFormat.Size = New System.Drawing.Size(120, 20)
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(94, 152)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.Text = "OK"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(175, 152)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Text = "Cancel"
        '
        'coverLegend
        '
        Me.AcceptButton = Me.OK
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(258, 183)
        Me.Controls.Add(Me.chkVisible)
        Me.Controls.Add(Me.chkAutoScale)
        Me.Controls.Add(Me.cmbLocation)
        Me.Controls.Add(Me.txtMaxTemp)
        Me.Controls.Add(Me.txtMinTemp)
        Me.Controls.Add(Me.txtFormat)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Cancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "coverLegend"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Legend"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' If CSng cannot convert a temperature text, for example an empty box, the handler shows
        ' the message and the dialog stays open. By then the visible, auto-scale, location and
        ' format values have already been written to the legend.
        On Error GoTo ErrHandler
        Legend.Visible = chkVisible.Checked
        Legend.AutoScale = chkAutoScale.Checked
        Legend.Location = cmbLocation.SelectedIndex
        Legend.NumericFormat = txtFormat.Text
        ' A fixed scale spreads the levels evenly between the two temperatures.
        If Not Legend.AutoScale Then Legend.ApplyAutoScale(CSng(txtMaxTemp.Text), CSng(txtMinTemp.Text), CSng(txtMinTemp.Text))
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Exit Sub
ErrHandler:
        MsgBox("Error in coverLegend.OK_Click Method:" & vbCrLf & Err.Description)
    End Sub

End Class
End Namespace
