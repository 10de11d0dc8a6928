Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tarpBinaryHeatmapFile_Properties
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not (components Is Nothing) Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public WithEvents UserFormat As System.Windows.Forms.ComboBox
	Public WithEvents OutputFileView As System.Windows.Forms.Button
	Public WithEvents OutputFileBrowse As System.Windows.Forms.Button
	Public WithEvents lblUserFilename As System.Windows.Forms.Label
	Public WithEvents lblUserFormat As System.Windows.Forms.Label
	Public WithEvents InputFileView As System.Windows.Forms.Button
	Public WithEvents InputFileBrowse As System.Windows.Forms.Button
	Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
	Public WithEvents OutputFile As System.Windows.Forms.TextBox
	Public WithEvents InputFile As System.Windows.Forms.TextBox
	Friend WithEvents FilterFrame As System.Windows.Forms.GroupBox
	Friend WithEvents FilterOnlyForTMM As System.Windows.Forms.CheckBox
	Friend WithEvents lblFilter As System.Windows.Forms.Label
	Friend WithEvents Filter As System.Windows.Forms.TextBox
	Friend WithEvents RemoveFromBoundaries As System.Windows.Forms.Button
	Friend WithEvents AddToBoundaries As System.Windows.Forms.Button
	Friend WithEvents lblBoundaries As System.Windows.Forms.Label
	Friend WithEvents Boundaries As System.Windows.Forms.ListBox
	Friend WithEvents lblSubnetworkLevels As System.Windows.Forms.Label
	Friend WithEvents SubnetworkLevels As System.Windows.Forms.ComboBox
	Friend WithEvents lblToffset As System.Windows.Forms.Label
	Friend WithEvents lblSigma As System.Windows.Forms.Label
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents MinRadCond As System.Windows.Forms.TextBox
	Friend WithEvents chkMinRadCond As System.Windows.Forms.CheckBox
	Friend WithEvents MinLinCond As System.Windows.Forms.TextBox
	Friend WithEvents chkMinLinCond As System.Windows.Forms.CheckBox
	Friend WithEvents MinHeatPercentage As System.Windows.Forms.TextBox
	Friend WithEvents chkMinPercentHeatFlow As System.Windows.Forms.CheckBox
	Friend WithEvents MinHeat As System.Windows.Forms.TextBox
	Friend WithEvents chkMinHeatFlow As System.Windows.Forms.CheckBox
	Friend WithEvents lblFilterByNodes As System.Windows.Forms.Label
	Friend WithEvents RemoveFromNodeFilter As System.Windows.Forms.Button
	Friend WithEvents AddToNodeFilter As System.Windows.Forms.Button
	Friend WithEvents FilterByNodes As System.Windows.Forms.ListBox
	Friend WithEvents AvailableNodesAndGroups As System.Windows.Forms.ListBox
	Friend WithEvents FilterByTimesteps As System.Windows.Forms.ListBox
	Friend WithEvents lblFilterByTimesteps As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents TempOffset As System.Windows.Forms.TextBox
	Friend WithEvents StefanBoltzman As System.Windows.Forms.TextBox

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpBinaryHeatmapFile_Properties))
		Me.OutputFile = New System.Windows.Forms.TextBox()
		Me.UserFormat = New System.Windows.Forms.ComboBox()
		Me.OutputFileView = New System.Windows.Forms.Button()
		Me.OutputFileBrowse = New System.Windows.Forms.Button()
		Me.lblUserFilename = New System.Windows.Forms.Label()
		Me.lblUserFormat = New System.Windows.Forms.Label()
		Me.InputFile = New System.Windows.Forms.TextBox()
		Me.InputFileView = New System.Windows.Forms.Button()
		Me.InputFileBrowse = New System.Windows.Forms.Button()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
		Me.FilterFrame = New System.Windows.Forms.GroupBox()
		Me.FilterOnlyForTMM = New System.Windows.Forms.CheckBox()
		Me.lblFilter = New System.Windows.Forms.Label()
		Me.Filter = New System.Windows.Forms.TextBox()
		Me.RemoveFromBoundaries = New System.Windows.Forms.Button()
		Me.AddToBoundaries = New System.Windows.Forms.Button()
		Me.lblBoundaries = New System.Windows.Forms.Label()
		Me.Boundaries = New System.Windows.Forms.ListBox()
		Me.lblSubnetworkLevels = New System.Windows.Forms.Label()
		Me.SubnetworkLevels = New System.Windows.Forms.ComboBox()
		Me.lblToffset = New System.Windows.Forms.Label()
		Me.lblSigma = New System.Windows.Forms.Label()
		Me.TempOffset = New System.Windows.Forms.TextBox()
		Me.StefanBoltzman = New System.Windows.Forms.TextBox()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.MinRadCond = New System.Windows.Forms.TextBox()
		Me.chkMinRadCond = New System.Windows.Forms.CheckBox()
		Me.MinLinCond = New System.Windows.Forms.TextBox()
		Me.chkMinLinCond = New System.Windows.Forms.CheckBox()
		Me.MinHeatPercentage = New System.Windows.Forms.TextBox()
		Me.chkMinPercentHeatFlow = New System.Windows.Forms.CheckBox()
		Me.MinHeat = New System.Windows.Forms.TextBox()
		Me.chkMinHeatFlow = New System.Windows.Forms.CheckBox()
		Me.lblFilterByNodes = New System.Windows.Forms.Label()
		Me.RemoveFromNodeFilter = New System.Windows.Forms.Button()
		Me.AddToNodeFilter = New System.Windows.Forms.Button()
		Me.FilterByNodes = New System.Windows.Forms.ListBox()
		Me.AvailableNodesAndGroups = New System.Windows.Forms.ListBox()
		Me.FilterByTimesteps = New System.Windows.Forms.ListBox()
		Me.lblFilterByTimesteps = New System.Windows.Forms.Label()
		Me.FilterFrame.SuspendLayout()
		Me.SuspendLayout()
		'
		'OutputFile
		'
		Me.OutputFile.AcceptsReturn = True
		Me.OutputFile.BackColor = System.Drawing.SystemColors.Window
		Me.OutputFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.OutputFile.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OutputFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.OutputFile.Location = New System.Drawing.Point(120, 35)
		Me.OutputFile.MaxLength = 0
		Me.OutputFile.Name = "OutputFile"
		Me.OutputFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OutputFile.Size = New System.Drawing.Size(488, 22)
		Me.OutputFile.TabIndex = 3
		Me.OutputFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'UserFormat
		'
		Me.UserFormat.BackColor = System.Drawing.SystemColors.Window
		Me.UserFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.UserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserFormat.Location = New System.Drawing.Point(120, 62)
		Me.UserFormat.Name = "UserFormat"
		Me.UserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFormat.Size = New System.Drawing.Size(137, 24)
		Me.UserFormat.TabIndex = 6
		'
		'OutputFileView
		'
		Me.OutputFileView.BackColor = System.Drawing.SystemColors.Control
		Me.OutputFileView.Cursor = System.Windows.Forms.Cursors.Default
		Me.OutputFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OutputFileView.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OutputFileView.Image = CType(resources.GetObject("OutputFileView.Image"), System.Drawing.Image)
		Me.OutputFileView.Location = New System.Drawing.Point(633, 35)
		Me.OutputFileView.Name = "OutputFileView"
		Me.OutputFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OutputFileView.Size = New System.Drawing.Size(25, 22)
		Me.OutputFileView.TabIndex = 5
		Me.OutputFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.OutputFileView.UseVisualStyleBackColor = False
		'
		'OutputFileBrowse
		'
		Me.OutputFileBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.OutputFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.OutputFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.OutputFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.OutputFileBrowse.Image = CType(resources.GetObject("OutputFileBrowse.Image"), System.Drawing.Image)
		Me.OutputFileBrowse.Location = New System.Drawing.Point(609, 35)
		Me.OutputFileBrowse.Name = "OutputFileBrowse"
		Me.OutputFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.OutputFileBrowse.Size = New System.Drawing.Size(25, 22)
		Me.OutputFileBrowse.TabIndex = 4
		Me.OutputFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.OutputFileBrowse.UseVisualStyleBackColor = False
		'
		'lblUserFilename
		'
		Me.lblUserFilename.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFilename.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFilename.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFilename.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFilename.Location = New System.Drawing.Point(7, 38)
		Me.lblUserFilename.Name = "lblUserFilename"
		Me.lblUserFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFilename.Size = New System.Drawing.Size(113, 18)
		Me.lblUserFilename.TabIndex = 8
		Me.lblUserFilename.Text = " &Output Filename"
		'
		'lblUserFormat
		'
		Me.lblUserFormat.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFormat.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFormat.Location = New System.Drawing.Point(7, 66)
		Me.lblUserFormat.Name = "lblUserFormat"
		Me.lblUserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFormat.Size = New System.Drawing.Size(106, 17)
		Me.lblUserFormat.TabIndex = 12
		Me.lblUserFormat.Text = " &Format"
		'
		'InputFile
		'
		Me.InputFile.AcceptsReturn = True
		Me.InputFile.BackColor = System.Drawing.SystemColors.Window
		Me.InputFile.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.InputFile.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.InputFile.ForeColor = System.Drawing.SystemColors.WindowText
		Me.InputFile.Location = New System.Drawing.Point(120, 7)
		Me.InputFile.MaxLength = 0
		Me.InputFile.Name = "InputFile"
		Me.InputFile.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InputFile.Size = New System.Drawing.Size(488, 22)
		Me.InputFile.TabIndex = 0
		Me.InputFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'InputFileView
		'
		Me.InputFileView.BackColor = System.Drawing.SystemColors.Control
		Me.InputFileView.Cursor = System.Windows.Forms.Cursors.Default
		Me.InputFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.InputFileView.ForeColor = System.Drawing.SystemColors.ControlText
		Me.InputFileView.Image = CType(resources.GetObject("InputFileView.Image"), System.Drawing.Image)
		Me.InputFileView.Location = New System.Drawing.Point(633, 7)
		Me.InputFileView.Name = "InputFileView"
		Me.InputFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InputFileView.Size = New System.Drawing.Size(25, 22)
		Me.InputFileView.TabIndex = 2
		Me.InputFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.InputFileView.UseVisualStyleBackColor = False
		'
		'InputFileBrowse
		'
		Me.InputFileBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.InputFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.InputFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.InputFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.InputFileBrowse.Image = CType(resources.GetObject("InputFileBrowse.Image"), System.Drawing.Image)
		Me.InputFileBrowse.Location = New System.Drawing.Point(609, 7)
		Me.InputFileBrowse.Name = "InputFileBrowse"
		Me.InputFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.InputFileBrowse.Size = New System.Drawing.Size(25, 22)
		Me.InputFileBrowse.TabIndex = 1
		Me.InputFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.InputFileBrowse.UseVisualStyleBackColor = False
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(7, 10)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(100, 19)
		Me.Label1.TabIndex = 16
		Me.Label1.Text = " &Input Filename"
		'
		'FilterFrame
		'
		Me.FilterFrame.Controls.Add(Me.FilterOnlyForTMM)
		Me.FilterFrame.Controls.Add(Me.lblFilter)
		Me.FilterFrame.Controls.Add(Me.Filter)
		Me.FilterFrame.Controls.Add(Me.RemoveFromBoundaries)
		Me.FilterFrame.Controls.Add(Me.AddToBoundaries)
		Me.FilterFrame.Controls.Add(Me.lblBoundaries)
		Me.FilterFrame.Controls.Add(Me.Boundaries)
		Me.FilterFrame.Controls.Add(Me.lblSubnetworkLevels)
		Me.FilterFrame.Controls.Add(Me.SubnetworkLevels)
		Me.FilterFrame.Controls.Add(Me.lblToffset)
		Me.FilterFrame.Controls.Add(Me.lblSigma)
		Me.FilterFrame.Controls.Add(Me.TempOffset)
		Me.FilterFrame.Controls.Add(Me.StefanBoltzman)
		Me.FilterFrame.Controls.Add(Me.Label2)
		Me.FilterFrame.Controls.Add(Me.Label3)
		Me.FilterFrame.Controls.Add(Me.MinRadCond)
		Me.FilterFrame.Controls.Add(Me.chkMinRadCond)
		Me.FilterFrame.Controls.Add(Me.MinLinCond)
		Me.FilterFrame.Controls.Add(Me.chkMinLinCond)
		Me.FilterFrame.Controls.Add(Me.MinHeatPercentage)
		Me.FilterFrame.Controls.Add(Me.chkMinPercentHeatFlow)
		Me.FilterFrame.Controls.Add(Me.MinHeat)
		Me.FilterFrame.Controls.Add(Me.chkMinHeatFlow)
		Me.FilterFrame.Controls.Add(Me.lblFilterByNodes)
		Me.FilterFrame.Controls.Add(Me.RemoveFromNodeFilter)
		Me.FilterFrame.Controls.Add(Me.AddToNodeFilter)
		Me.FilterFrame.Controls.Add(Me.FilterByNodes)
		Me.FilterFrame.Controls.Add(Me.AvailableNodesAndGroups)
		Me.FilterFrame.Controls.Add(Me.FilterByTimesteps)
		Me.FilterFrame.Controls.Add(Me.lblFilterByTimesteps)
		Me.FilterFrame.Location = New System.Drawing.Point(8, 96)
		Me.FilterFrame.Name = "FilterFrame"
		Me.FilterFrame.Size = New System.Drawing.Size(648, 263)
		Me.FilterFrame.TabIndex = 29
		Me.FilterFrame.TabStop = False
		Me.FilterFrame.Text = "Filter By"
		'
		'FilterOnlyForTMM
		'
		Me.FilterOnlyForTMM.Checked = True
		Me.FilterOnlyForTMM.CheckState = System.Windows.Forms.CheckState.Checked
		Me.FilterOnlyForTMM.Location = New System.Drawing.Point(191, 40)
		Me.FilterOnlyForTMM.Name = "FilterOnlyForTMM"
		Me.FilterOnlyForTMM.Size = New System.Drawing.Size(168, 16)
		Me.FilterOnlyForTMM.TabIndex = 35
		Me.FilterOnlyForTMM.Text = "Apply only to TMM Network"
		'
		'lblFilter
		'
		Me.lblFilter.Location = New System.Drawing.Point(136, 237)
		Me.lblFilter.Name = "lblFilter"
		Me.lblFilter.Size = New System.Drawing.Size(32, 16)
		Me.lblFilter.TabIndex = 28
		Me.lblFilter.Text = "Filter"
		'
		'Filter
		'
		Me.Filter.Location = New System.Drawing.Point(168, 234)
		Me.Filter.Name = "Filter"
		Me.Filter.Size = New System.Drawing.Size(88, 20)
		Me.Filter.TabIndex = 27
		'
		'RemoveFromBoundaries
		'
		Me.RemoveFromBoundaries.Location = New System.Drawing.Point(260, 211)
		Me.RemoveFromBoundaries.Name = "RemoveFromBoundaries"
		Me.RemoveFromBoundaries.Size = New System.Drawing.Size(24, 24)
		Me.RemoveFromBoundaries.TabIndex = 26
		Me.RemoveFromBoundaries.Text = "<"
		'
		'AddToBoundaries
		'
		Me.AddToBoundaries.Location = New System.Drawing.Point(260, 188)
		Me.AddToBoundaries.Name = "AddToBoundaries"
		Me.AddToBoundaries.Size = New System.Drawing.Size(24, 24)
		Me.AddToBoundaries.TabIndex = 25
		Me.AddToBoundaries.Text = ">"
		'
		'lblBoundaries
		'
		Me.lblBoundaries.Location = New System.Drawing.Point(288, 172)
		Me.lblBoundaries.Name = "lblBoundaries"
		Me.lblBoundaries.Size = New System.Drawing.Size(128, 16)
		Me.lblBoundaries.TabIndex = 24
		Me.lblBoundaries.Text = "Termination Boundaries"
		Me.lblBoundaries.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Boundaries
		'
		Me.Boundaries.Location = New System.Drawing.Point(288, 188)
		Me.Boundaries.Name = "Boundaries"
		Me.Boundaries.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Boundaries.Size = New System.Drawing.Size(128, 43)
		Me.Boundaries.TabIndex = 23
		'
		'lblSubnetworkLevels
		'
		Me.lblSubnetworkLevels.Location = New System.Drawing.Point(291, 238)
		Me.lblSubnetworkLevels.Name = "lblSubnetworkLevels"
		Me.lblSubnetworkLevels.Size = New System.Drawing.Size(69, 16)
		Me.lblSubnetworkLevels.TabIndex = 22
		Me.lblSubnetworkLevels.Text = "Trace Levels"
		'
		'SubnetworkLevels
		'
		Me.SubnetworkLevels.ItemHeight = 13
		Me.SubnetworkLevels.Items.AddRange(New Object() {"1", "2", "3", "4", "5"})
		Me.SubnetworkLevels.Location = New System.Drawing.Point(368, 234)
		Me.SubnetworkLevels.Name = "SubnetworkLevels"
		Me.SubnetworkLevels.Size = New System.Drawing.Size(48, 21)
		Me.SubnetworkLevels.TabIndex = 21
		Me.SubnetworkLevels.Text = "1"
		'
		'lblToffset
		'
		Me.lblToffset.Location = New System.Drawing.Point(424, 168)
		Me.lblToffset.Name = "lblToffset"
		Me.lblToffset.Size = New System.Drawing.Size(136, 16)
		Me.lblToffset.TabIndex = 20
		Me.lblToffset.Text = "Absolute Temp. Offset"
		'
		'lblSigma
		'
		Me.lblSigma.Location = New System.Drawing.Point(424, 144)
		Me.lblSigma.Name = "lblSigma"
		Me.lblSigma.Size = New System.Drawing.Size(136, 16)
		Me.lblSigma.TabIndex = 19
		Me.lblSigma.Text = "Stefan Boltzman Constant"
		'
		'TempOffset
		'
		Me.TempOffset.Location = New System.Drawing.Point(560, 165)
		Me.TempOffset.Name = "TempOffset"
		Me.TempOffset.Size = New System.Drawing.Size(72, 20)
		Me.TempOffset.TabIndex = 18
		'
		'StefanBoltzman
		'
		Me.StefanBoltzman.Location = New System.Drawing.Point(560, 141)
		Me.StefanBoltzman.Name = "StefanBoltzman"
		Me.StefanBoltzman.Size = New System.Drawing.Size(72, 20)
		Me.StefanBoltzman.TabIndex = 17
		'
		'Label2
		'
		Me.Label2.Location = New System.Drawing.Point(424, 191)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(208, 64)
		Me.Label2.TabIndex = 16
		Me.Label2.Text = "NOTE Filtering by conductance does not require extra calculations.  Filtering by Heat Flow requires Heat Flow Calc's, while filtering by Heat Flow % requires both Heat Flow Calc's AND Sorting"
		'
		'Label3
		'
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.Location = New System.Drawing.Point(424, 22)
		Me.Label3.Name = "Label3"
		Me.Label3.Size = New System.Drawing.Size(208, 16)
		Me.Label3.TabIndex = 15
		Me.Label3.Text = "Calculated Values"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'MinRadCond
		'
		Me.MinRadCond.Enabled = False
		Me.MinRadCond.Location = New System.Drawing.Point(560, 68)
		Me.MinRadCond.Name = "MinRadCond"
		Me.MinRadCond.Size = New System.Drawing.Size(72, 20)
		Me.MinRadCond.TabIndex = 14
		Me.MinRadCond.Text = "0.0"
		'
		'chkMinRadCond
		'
		Me.chkMinRadCond.Enabled = False
		Me.chkMinRadCond.Location = New System.Drawing.Point(424, 70)
		Me.chkMinRadCond.Name = "chkMinRadCond"
		Me.chkMinRadCond.Size = New System.Drawing.Size(128, 16)
		Me.chkMinRadCond.TabIndex = 13
		Me.chkMinRadCond.Text = "Minimum Rad Cond"
		'
		'MinLinCond
		'
		Me.MinLinCond.Enabled = False
		Me.MinLinCond.Location = New System.Drawing.Point(560, 43)
		Me.MinLinCond.Name = "MinLinCond"
		Me.MinLinCond.Size = New System.Drawing.Size(72, 20)
		Me.MinLinCond.TabIndex = 12
		Me.MinLinCond.Text = "0.0"
		'
		'chkMinLinCond
		'
		Me.chkMinLinCond.Enabled = False
		Me.chkMinLinCond.Location = New System.Drawing.Point(424, 45)
		Me.chkMinLinCond.Name = "chkMinLinCond"
		Me.chkMinLinCond.Size = New System.Drawing.Size(128, 16)
		Me.chkMinLinCond.TabIndex = 11
		Me.chkMinLinCond.Text = "Minimum Lin Cond"
		'
		'MinHeatPercentage
		'
		Me.MinHeatPercentage.Enabled = False
		Me.MinHeatPercentage.Location = New System.Drawing.Point(560, 117)
		Me.MinHeatPercentage.Name = "MinHeatPercentage"
		Me.MinHeatPercentage.Size = New System.Drawing.Size(72, 20)
		Me.MinHeatPercentage.TabIndex = 10
		Me.MinHeatPercentage.Text = "0.0"
		'
		'chkMinPercentHeatFlow
		'
		Me.chkMinPercentHeatFlow.Enabled = False
		Me.chkMinPercentHeatFlow.Location = New System.Drawing.Point(424, 119)
		Me.chkMinPercentHeatFlow.Name = "chkMinPercentHeatFlow"
		Me.chkMinPercentHeatFlow.Size = New System.Drawing.Size(136, 16)
		Me.chkMinPercentHeatFlow.TabIndex = 9
		Me.chkMinPercentHeatFlow.Text = "Minimum Heat Flow %"
		'
		'MinHeat
		'
		Me.MinHeat.Enabled = False
		Me.MinHeat.Location = New System.Drawing.Point(560, 93)
		Me.MinHeat.Name = "MinHeat"
		Me.MinHeat.Size = New System.Drawing.Size(72, 20)
		Me.MinHeat.TabIndex = 8
		Me.MinHeat.Text = "0.0"
		'
		'chkMinHeatFlow
		'
		Me.chkMinHeatFlow.Enabled = False
		Me.chkMinHeatFlow.Location = New System.Drawing.Point(424, 95)
		Me.chkMinHeatFlow.Name = "chkMinHeatFlow"
		Me.chkMinHeatFlow.Size = New System.Drawing.Size(128, 16)
		Me.chkMinHeatFlow.TabIndex = 7
		Me.chkMinHeatFlow.Text = "Minimum Heat Flow"
		'
		'lblFilterByNodes
		'
		Me.lblFilterByNodes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFilterByNodes.Location = New System.Drawing.Point(136, 22)
		Me.lblFilterByNodes.Name = "lblFilterByNodes"
		Me.lblFilterByNodes.Size = New System.Drawing.Size(272, 16)
		Me.lblFilterByNodes.TabIndex = 6
		Me.lblFilterByNodes.Text = "Node/Group Connectivity"
		Me.lblFilterByNodes.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'RemoveFromNodeFilter
		'
		Me.RemoveFromNodeFilter.Location = New System.Drawing.Point(260, 120)
		Me.RemoveFromNodeFilter.Name = "RemoveFromNodeFilter"
		Me.RemoveFromNodeFilter.Size = New System.Drawing.Size(24, 24)
		Me.RemoveFromNodeFilter.TabIndex = 5
		Me.RemoveFromNodeFilter.Text = "<"
		'
		'AddToNodeFilter
		'
		Me.AddToNodeFilter.Location = New System.Drawing.Point(260, 93)
		Me.AddToNodeFilter.Name = "AddToNodeFilter"
		Me.AddToNodeFilter.Size = New System.Drawing.Size(24, 24)
		Me.AddToNodeFilter.TabIndex = 4
		Me.AddToNodeFilter.Text = ">"
		'
		'FilterByNodes
		'
		Me.FilterByNodes.HorizontalScrollbar = True
		Me.FilterByNodes.Location = New System.Drawing.Point(288, 56)
		Me.FilterByNodes.Name = "FilterByNodes"
		Me.FilterByNodes.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.FilterByNodes.Size = New System.Drawing.Size(128, 121)
		Me.FilterByNodes.TabIndex = 3
		'
		'AvailableNodesAndGroups
		'
		Me.AvailableNodesAndGroups.HorizontalScrollbar = True
		Me.AvailableNodesAndGroups.Location = New System.Drawing.Point(136, 56)
		Me.AvailableNodesAndGroups.Name = "AvailableNodesAndGroups"
		Me.AvailableNodesAndGroups.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.AvailableNodesAndGroups.Size = New System.Drawing.Size(120, 173)
		Me.AvailableNodesAndGroups.TabIndex = 2
		'
		'FilterByTimesteps
		'
		Me.FilterByTimesteps.Location = New System.Drawing.Point(16, 40)
		Me.FilterByTimesteps.Name = "FilterByTimesteps"
		Me.FilterByTimesteps.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.FilterByTimesteps.Size = New System.Drawing.Size(112, 212)
		Me.FilterByTimesteps.TabIndex = 1
		'
		'lblFilterByTimesteps
		'
		Me.lblFilterByTimesteps.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblFilterByTimesteps.Location = New System.Drawing.Point(16, 22)
		Me.lblFilterByTimesteps.Name = "lblFilterByTimesteps"
		Me.lblFilterByTimesteps.Size = New System.Drawing.Size(112, 16)
		Me.lblFilterByTimesteps.TabIndex = 0
		Me.lblFilterByTimesteps.Text = "Timesteps"
		Me.lblFilterByTimesteps.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'tarpBinaryHeatmapFile_Properties
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(795, 421)
		Me.Controls.Add(Me.FilterFrame)
		Me.Controls.Add(Me.InputFile)
		Me.Controls.Add(Me.InputFileView)
		Me.Controls.Add(Me.InputFileBrowse)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.OutputFile)
		Me.Controls.Add(Me.UserFormat)
		Me.Controls.Add(Me.OutputFileView)
		Me.Controls.Add(Me.OutputFileBrowse)
		Me.Controls.Add(Me.lblUserFilename)
		Me.Controls.Add(Me.lblUserFormat)
		Me.Name = "tarpBinaryHeatmapFile_Properties"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "tarpBinaryHeatmapFile"
		Me.FilterFrame.ResumeLayout(False)
		Me.FilterFrame.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
End Class
End Namespace
