Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class coverPlotBuilder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLineType = New System.Windows.Forms.Label
        Me.lblAxis = New System.Windows.Forms.Label
        Me.lblLabel = New System.Windows.Forms.Label
        Me.lblColor = New System.Windows.Forms.Label
        Me.lblDataType = New System.Windows.Forms.Label
        Me.cmbColor = New System.Windows.Forms.ComboBox
        Me.cmbLineType = New System.Windows.Forms.ComboBox
        Me.cmbAxis = New System.Windows.Forms.ComboBox
        Me.cmbDataType = New System.Windows.Forms.ComboBox
        Me.cmbNodeI = New System.Windows.Forms.ComboBox
        Me.lblNodeGroupI = New System.Windows.Forms.Label
        Me.cmbNodeJ = New System.Windows.Forms.ComboBox
        Me.lblNodeGroupJ = New System.Windows.Forms.Label
        Me.txtLabel = New System.Windows.Forms.TextBox
        Me.AddSeries = New System.Windows.Forms.Button
        Me.ModifySeries = New System.Windows.Forms.Button
        Me.DeleteSeries = New System.Windows.Forms.Button
        Me.lstSeries = New System.Windows.Forms.ListBox
        Me.cmbSubmodelJ = New System.Windows.Forms.ComboBox
        Me.cmbSubmodelI = New System.Windows.Forms.ComboBox
        Me.cmbGroupJ = New System.Windows.Forms.ComboBox
        Me.cmbGroupI = New System.Windows.Forms.ComboBox
        Me.rdoNode = New System.Windows.Forms.RadioButton
        Me.rdoSubmodel = New System.Windows.Forms.RadioButton
        Me.rdoGroup = New System.Windows.Forms.RadioButton
        Me.lstGroupList = New System.Windows.Forms.ListBox
        Me.cmbDisplay = New System.Windows.Forms.ComboBox
        Me.lblDisplay = New System.Windows.Forms.Label
        Me.SaveSeries = New System.Windows.Forms.Button
        Me.LoadSeries = New System.Windows.Forms.Button
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog
        Me.FileSave = New System.Windows.Forms.SaveFileDialog
        Me.SuspendLayout()
        '
        'lblLineType
        '
        Me.lblLineType.AutoSize = True
        Me.lblLineType.Location = New System.Drawing.Point(12, 177)
        Me.lblLineType.Name = "lblLineType"
        Me.lblLineType.Size = New System.Drawing.Size(47, 13)
        Me.lblLineType.TabIndex = 0
        Me.lblLineType.Text = "Linetype"
        '
        'lblAxis
        '
        Me.lblAxis.AutoSize = True
        Me.lblAxis.Location = New System.Drawing.Point(12, 205)
        Me.lblAxis.Name = "lblAxis"
        Me.lblAxis.Size = New System.Drawing.Size(26, 13)
        Me.lblAxis.TabIndex = 0
        Me.lblAxis.Text = "Axis"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Location = New System.Drawing.Point(12, 232)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(33, 13)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "Label"
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(12, 150)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(31, 13)
        Me.lblColor.TabIndex = 0
        Me.lblColor.Text = "Color"
        '
        'lblDataType
        '
        Me.lblDataType.AutoSize = True
        Me.lblDataType.Location = New System.Drawing.Point(12, 123)
        Me.lblDataType.Name = "lblDataType"
        Me.lblDataType.Size = New System.Drawing.Size(57, 13)
        Me.lblDataType.TabIndex = 0
        Me.lblDataType.Text = "Data Type"
        '
        'cmbColor
        '
        Me.cmbColor.FormattingEnabled = True
        Me.cmbColor.Items.AddRange(New Object() {"Black", "Red", "BrightGreen", "Blue", "Yellow", "Turquoise", "Pink", "Orange", "Brown", "White"})
        Me.cmbColor.Location = New System.Drawing.Point(86, 148)
        Me.cmbColor.Name = "cmbColor"
        Me.cmbColor.Size = New System.Drawing.Size(226, 21)
        Me.cmbColor.TabIndex = 1
        Me.cmbColor.Text = "Black"
        '
        'cmbLineType
        '
        Me.cmbLineType.FormattingEnabled = True
        Me.cmbLineType.Items.AddRange(New Object() {"Solid", "Dashed", "Dotted", "Ditted", "DashDot", "DahsDit", "DashDotDot", "DahsDitDit"})
        Me.cmbLineType.Location = New System.Drawing.Point(86, 175)
        Me.cmbLineType.Name = "cmbLineType"
        Me.cmbLineType.Size = New System.Drawing.Size(226, 21)
        Me.cmbLineType.TabIndex = 1
        Me.cmbLineType.Text = "Solid"
        '
        'cmbAxis
        '
        Me.cmbAxis.FormattingEnabled = True
        Me.cmbAxis.Items.AddRange(New Object() {"Pri", "Sec"})
        Me.cmbAxis.Location = New System.Drawing.Point(86, 203)
        Me.cmbAxis.Name = "cmbAxis"
        Me.cmbAxis.Size = New System.Drawing.Size(226, 21)
        Me.cmbAxis.TabIndex = 2
        Me.cmbAxis.Text = "Pri"
        '
        'cmbDataType
        '
        Me.cmbDataType.FormattingEnabled = True
        Me.cmbDataType.Items.AddRange(New Object() {"Temperature", "Min Temperature", "Max Temperature", "Heat Load", "Env Heat Load", "Capacitance", "Backload", "Eq Sink", "Heat Flow", "Lin Heat Flow", "Rad Heat Flow", "Rdk Heat Flow"})
        Me.cmbDataType.Location = New System.Drawing.Point(86, 121)
        Me.cmbDataType.Name = "cmbDataType"
        Me.cmbDataType.Size = New System.Drawing.Size(226, 21)
        Me.cmbDataType.TabIndex = 2
        Me.cmbDataType.Text = "Temperature"
        '
        'cmbNodeI
        '
        Me.cmbNodeI.FormattingEnabled = True
        Me.cmbNodeI.Location = New System.Drawing.Point(86, 36)
        Me.cmbNodeI.Name = "cmbNodeI"
        Me.cmbNodeI.Size = New System.Drawing.Size(226, 21)
        Me.cmbNodeI.TabIndex = 4
        Me.cmbNodeI.Visible = False
        '
        'lblNodeGroupI
        '
        Me.lblNodeGroupI.AutoSize = True
        Me.lblNodeGroupI.Location = New System.Drawing.Point(12, 36)
        Me.lblNodeGroupI.Name = "lblNodeGroupI"
        Me.lblNodeGroupI.Size = New System.Drawing.Size(73, 13)
        Me.lblNodeGroupI.TabIndex = 3
        Me.lblNodeGroupI.Text = "Node/Group I"
        '
        'cmbNodeJ
        '
        Me.cmbNodeJ.Enabled = False
        Me.cmbNodeJ.FormattingEnabled = True
        Me.cmbNodeJ.Location = New System.Drawing.Point(86, 63)
        Me.cmbNodeJ.Name = "cmbNodeJ"
        Me.cmbNodeJ.Size = New System.Drawing.Size(226, 21)
        Me.cmbNodeJ.TabIndex = 6
        Me.cmbNodeJ.Visible = False
        '
        'lblNodeGroupJ
        '
        Me.lblNodeGroupJ.AutoSize = True
        Me.lblNodeGroupJ.Enabled = False
        Me.lblNodeGroupJ.Location = New System.Drawing.Point(12, 63)
        Me.lblNodeGroupJ.Name = "lblNodeGroupJ"
        Me.lblNodeGroupJ.Size = New System.Drawing.Size(75, 13)
        Me.lblNodeGroupJ.TabIndex = 5
        Me.lblNodeGroupJ.Text = "Node/Group J"
        '
        'txtLabel
        '
        Me.txtLabel.Location = New System.Drawing.Point(86, 230)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(226, 20)
        Me.txtLabel.TabIndex = 7
        '
        'AddSeries
        '
        Me.AddSeries.Location = New System.Drawing.Point(16, 261)
        Me.AddSeries.Name = "AddSeries"
        Me.AddSeries.Size = New System.Drawing.Size(54, 23)
        Me.AddSeries.TabIndex = 8
        Me.AddSeries.Text = "Add"
        Me.AddSeries.UseVisualStyleBackColor = True
        '
        'ModifySeries
        '
        Me.ModifySeries.Location = New System.Drawing.Point(76, 261)
        Me.ModifySeries.Name = "ModifySeries"
        Me.ModifySeries.Size = New System.Drawing.Size(54, 23)
        Me.ModifySeries.TabIndex = 8
        Me.ModifySeries.Text = "Modify"
        Me.ModifySeries.UseVisualStyleBackColor = True
        '
        'DeleteSeries
        '
        Me.DeleteSeries.Location = New System.Drawing.Point(136, 261)
        Me.DeleteSeries.Name = "DeleteSeries"
        Me.DeleteSeries.Size = New System.Drawing.Size(54, 23)
        Me.DeleteSeries.TabIndex = 8
        Me.DeleteSeries.Text = "Delete"
        Me.DeleteSeries.UseVisualStyleBackColor = True
        '
        'lstSeries
        '
        Me.lstSeries.FormattingEnabled = True
        Me.lstSeries.Location = New System.Drawing.Point(331, 9)
        Me.lstSeries.MultiColumn = True
        Me.lstSeries.Name = "lstSeries"
        Me.lstSeries.Size = New System.Drawing.Size(291, 277)
        Me.lstSeries.TabIndex = 9
        '
        'cmbSubmodelJ
        '
        Me.cmbSubmodelJ.Enabled = False
        Me.cmbSubmodelJ.FormattingEnabled = True
        Me.cmbSubmodelJ.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbSubmodelJ.Location = New System.Drawing.Point(86, 64)
        Me.cmbSubmodelJ.Name = "cmbSubmodelJ"
        Me.cmbSubmodelJ.Size = New System.Drawing.Size(226, 21)
        Me.cmbSubmodelJ.TabIndex = 12
        Me.cmbSubmodelJ.Visible = False
        '
        'cmbSubmodelI
        '
        Me.cmbSubmodelI.FormattingEnabled = True
        Me.cmbSubmodelI.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbSubmodelI.Location = New System.Drawing.Point(86, 37)
        Me.cmbSubmodelI.Name = "cmbSubmodelI"
        Me.cmbSubmodelI.Size = New System.Drawing.Size(226, 21)
        Me.cmbSubmodelI.TabIndex = 11
        Me.cmbSubmodelI.Visible = False
        '
        'cmbGroupJ
        '
        Me.cmbGroupJ.Enabled = False
        Me.cmbGroupJ.FormattingEnabled = True
        Me.cmbGroupJ.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbGroupJ.Location = New System.Drawing.Point(86, 61)
        Me.cmbGroupJ.Name = "cmbGroupJ"
        Me.cmbGroupJ.Size = New System.Drawing.Size(226, 21)
        Me.cmbGroupJ.TabIndex = 14
        '
        'cmbGroupI
        '
        Me.cmbGroupI.FormattingEnabled = True
        Me.cmbGroupI.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbGroupI.Location = New System.Drawing.Point(86, 34)
        Me.cmbGroupI.Name = "cmbGroupI"
        Me.cmbGroupI.Size = New System.Drawing.Size(226, 21)
        Me.cmbGroupI.TabIndex = 13
        '
        'rdoNode
        '
        Me.rdoNode.AutoSize = True
        Me.rdoNode.Location = New System.Drawing.Point(86, 8)
        Me.rdoNode.Name = "rdoNode"
        Me.rdoNode.Size = New System.Drawing.Size(51, 17)
        Me.rdoNode.TabIndex = 15
        Me.rdoNode.Text = "Node"
        Me.rdoNode.UseVisualStyleBackColor = True
        '
        'rdoSubmodel
        '
        Me.rdoSubmodel.AutoSize = True
        Me.rdoSubmodel.Location = New System.Drawing.Point(165, 8)
        Me.rdoSubmodel.Name = "rdoSubmodel"
        Me.rdoSubmodel.Size = New System.Drawing.Size(72, 17)
        Me.rdoSubmodel.TabIndex = 15
        Me.rdoSubmodel.Text = "Submodel"
        Me.rdoSubmodel.UseVisualStyleBackColor = True
        '
        'rdoGroup
        '
        Me.rdoGroup.AutoSize = True
        Me.rdoGroup.Checked = True
        Me.rdoGroup.Location = New System.Drawing.Point(258, 8)
        Me.rdoGroup.Name = "rdoGroup"
        Me.rdoGroup.Size = New System.Drawing.Size(54, 17)
        Me.rdoGroup.TabIndex = 15
        Me.rdoGroup.TabStop = True
        Me.rdoGroup.Text = "Group"
        Me.rdoGroup.UseVisualStyleBackColor = True
        '
        'lstGroupList
        '
        Me.lstGroupList.FormattingEnabled = True
        Me.lstGroupList.Location = New System.Drawing.Point(455, 9)
        Me.lstGroupList.Name = "lstGroupList"
        Me.lstGroupList.Size = New System.Drawing.Size(163, 56)
        Me.lstGroupList.TabIndex = 16
        Me.lstGroupList.Visible = False
        '
        'cmbDisplay
        '
        Me.cmbDisplay.FormattingEnabled = True
        Me.cmbDisplay.Items.AddRange(New Object() {"Yes", "No"})
        Me.cmbDisplay.Location = New System.Drawing.Point(87, 92)
        Me.cmbDisplay.Name = "cmbDisplay"
        Me.cmbDisplay.Size = New System.Drawing.Size(226, 21)
        Me.cmbDisplay.TabIndex = 18
        Me.cmbDisplay.Text = "Yes"
        '
        'lblDisplay
        '
        Me.lblDisplay.AutoSize = True
        Me.lblDisplay.Location = New System.Drawing.Point(13, 94)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(41, 13)
        Me.lblDisplay.TabIndex = 17
        Me.lblDisplay.Text = "Display"
        '
        'SaveSeries
        '
        Me.SaveSeries.Location = New System.Drawing.Point(196, 261)
        Me.SaveSeries.Name = "SaveSeries"
        Me.SaveSeries.Size = New System.Drawing.Size(54, 23)
        Me.SaveSeries.TabIndex = 8
        Me.SaveSeries.Text = "Save"
        Me.SaveSeries.UseVisualStyleBackColor = True
        '
        'LoadSeries
        '
        Me.LoadSeries.Location = New System.Drawing.Point(256, 261)
        Me.LoadSeries.Name = "LoadSeries"
        Me.LoadSeries.Size = New System.Drawing.Size(54, 23)
        Me.LoadSeries.TabIndex = 8
        Me.LoadSeries.Text = "Load"
        Me.LoadSeries.UseVisualStyleBackColor = True
        '
        'FileOpen
        '
        Me.FileOpen.FileName = "OpenFileDialog1"
        '
        'coverPlotBuilder
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(633, 296)
        Me.Controls.Add(Me.cmbDisplay)
        Me.Controls.Add(Me.lblDisplay)
        Me.Controls.Add(Me.lstGroupList)
        Me.Controls.Add(Me.rdoGroup)
        Me.Controls.Add(Me.rdoSubmodel)
        Me.Controls.Add(Me.rdoNode)
        Me.Controls.Add(Me.cmbGroupJ)
        Me.Controls.Add(Me.cmbGroupI)
        Me.Controls.Add(Me.cmbSubmodelJ)
        Me.Controls.Add(Me.cmbSubmodelI)
        Me.Controls.Add(Me.lstSeries)
        Me.Controls.Add(Me.LoadSeries)
        Me.Controls.Add(Me.SaveSeries)
        Me.Controls.Add(Me.DeleteSeries)
        Me.Controls.Add(Me.ModifySeries)
        Me.Controls.Add(Me.AddSeries)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.cmbNodeJ)
        Me.Controls.Add(Me.lblNodeGroupJ)
        Me.Controls.Add(Me.cmbNodeI)
        Me.Controls.Add(Me.lblNodeGroupI)
        Me.Controls.Add(Me.cmbDataType)
        Me.Controls.Add(Me.cmbAxis)
        Me.Controls.Add(Me.cmbLineType)
        Me.Controls.Add(Me.cmbColor)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.lblDataType)
        Me.Controls.Add(Me.lblAxis)
        Me.Controls.Add(Me.lblLineType)
        Me.Name = "coverPlotBuilder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Plot Builder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLineType As System.Windows.Forms.Label
    Friend WithEvents lblAxis As System.Windows.Forms.Label
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblDataType As System.Windows.Forms.Label
    Friend WithEvents cmbColor As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAxis As System.Windows.Forms.ComboBox
    Friend WithEvents cmbDataType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbNodeI As System.Windows.Forms.ComboBox
    Friend WithEvents lblNodeGroupI As System.Windows.Forms.Label
    Friend WithEvents cmbNodeJ As System.Windows.Forms.ComboBox
    Friend WithEvents lblNodeGroupJ As System.Windows.Forms.Label
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents AddSeries As System.Windows.Forms.Button
    Friend WithEvents ModifySeries As System.Windows.Forms.Button
    Friend WithEvents DeleteSeries As System.Windows.Forms.Button
    Friend WithEvents lstSeries As System.Windows.Forms.ListBox
    Friend WithEvents cmbSubmodelJ As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSubmodelI As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGroupJ As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGroupI As System.Windows.Forms.ComboBox
    Friend WithEvents rdoNode As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSubmodel As System.Windows.Forms.RadioButton
    Friend WithEvents rdoGroup As System.Windows.Forms.RadioButton
    Friend WithEvents lstGroupList As System.Windows.Forms.ListBox
    Friend WithEvents cmbDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents SaveSeries As System.Windows.Forms.Button
    Friend WithEvents LoadSeries As System.Windows.Forms.Button
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileSave As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
