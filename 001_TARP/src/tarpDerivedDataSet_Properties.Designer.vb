Namespace TARP
Partial Class tarpDerivedDataSet_Properties
	Inherits System.Windows.Forms.Form

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpDerivedDataSet_Properties))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Referenced_Nodes_Only = New System.Windows.Forms.CheckBox()
		Me.UserFileViewA = New System.Windows.Forms.Button()
		Me.UserFileViewB = New System.Windows.Forms.Button()
		Me.Output_Frame = New System.Windows.Forms.GroupBox()
		Me.Filter_Criteria = New System.Windows.Forms.TextBox()
		Me.Filter_Output = New System.Windows.Forms.CheckBox()
		Me.Additional_Parameters = New System.Windows.Forms.ListBox()
		Me.Transpose_Output = New System.Windows.Forms.CheckBox()
		Me.Output_Only_Label = New System.Windows.Forms.Label()
		Me.Additional_Parameters_Label = New System.Windows.Forms.Label()
		Me.Filter_Renamed = New System.Windows.Forms.GroupBox()
		Me.SkipCount = New System.Windows.Forms.NumericUpDown()
		Me.IncludeCount = New System.Windows.Forms.NumericUpDown()
		Me.lblIncludeTimesteps = New System.Windows.Forms.Label()
		Me.lblSkipTimesteps = New System.Windows.Forms.Label()
		Me.Unit_Conversion = New System.Windows.Forms.GroupBox()
		Me.Param2_To = New System.Windows.Forms.ComboBox()
		Me.Param2_From = New System.Windows.Forms.ComboBox()
		Me.Param1_To = New System.Windows.Forms.ComboBox()
		Me.Param1_From = New System.Windows.Forms.ComboBox()
		Me.Time_To = New System.Windows.Forms.ComboBox()
		Me.Time_From = New System.Windows.Forms.ComboBox()
		Me.Val_Conversion2 = New System.Windows.Forms.Label()
		Me.Val_Conversion1 = New System.Windows.Forms.Label()
		Me.Time_Label = New System.Windows.Forms.Label()
		Me.To_Label = New System.Windows.Forms.Label()
		Me.From_Label = New System.Windows.Forms.Label()
		Me.UserFilenameA = New System.Windows.Forms.TextBox()
		Me.UserFormatA = New System.Windows.Forms.ComboBox()
		Me.UserSheetName = New System.Windows.Forms.ComboBox()
		Me.UserFileBrowseA = New System.Windows.Forms.Button()
		Me.Last_Orbit_Label = New System.Windows.Forms.Label()
		Me.Timestep_List_Label = New System.Windows.Forms.Label()
		Me.lblUserFilenameA = New System.Windows.Forms.Label()
		Me.lblUserFormatA = New System.Windows.Forms.Label()
		Me.lblUserSheetName = New System.Windows.Forms.Label()
		Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
		Me.Timestep_List = New System.Windows.Forms.ListBox()
		Me.Last_Orbit_Definition = New System.Windows.Forms.ListBox()
		Me.lblTimestepCount = New System.Windows.Forms.Label()
		Me.lblOutputTimestepCount = New System.Windows.Forms.Label()
		Me.lblLastCycleTimestepCount = New System.Windows.Forms.Label()
		Me.UserFilenameB = New System.Windows.Forms.TextBox()
		Me.UserFileBrowseB = New System.Windows.Forms.Button()
		Me.lblUserFilenameB = New System.Windows.Forms.Label()
		Me.UserFormatB = New System.Windows.Forms.ComboBox()
		Me.lblUserFormatB = New System.Windows.Forms.Label()
		Me.DerivedType = New System.Windows.Forms.ComboBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lblTimeIncrement = New System.Windows.Forms.Label()
		Me.txtTimeIncrement = New System.Windows.Forms.TextBox()
		Me.SmallDifference = New System.Windows.Forms.TextBox()
		Me.lblSmallDifference = New System.Windows.Forms.Label()
		Me.Output_Frame.SuspendLayout()
		Me.Filter_Renamed.SuspendLayout()
		CType(Me.SkipCount, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.IncludeCount, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.Unit_Conversion.SuspendLayout()
		Me.SuspendLayout()
		'
		'Referenced_Nodes_Only
		'
		Me.Referenced_Nodes_Only.BackColor = System.Drawing.SystemColors.Control
		Me.Referenced_Nodes_Only.Cursor = System.Windows.Forms.Cursors.Default
		Me.Referenced_Nodes_Only.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Referenced_Nodes_Only.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Referenced_Nodes_Only.Location = New System.Drawing.Point(128, 36)
		Me.Referenced_Nodes_Only.Name = "Referenced_Nodes_Only"
		Me.Referenced_Nodes_Only.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Referenced_Nodes_Only.Size = New System.Drawing.Size(145, 17)
		Me.Referenced_Nodes_Only.TabIndex = 20
		Me.Referenced_Nodes_Only.Text = "..&Referenced Nodes"
		Me.ToolTip1.SetToolTip(Me.Referenced_Nodes_Only, "Only outputs nodes used in a Group, Table, Plot, Parameter, or selected in Workin" &
        "g Node List")
		Me.Referenced_Nodes_Only.UseVisualStyleBackColor = False
		'
		'UserFileViewA
		'
		Me.UserFileViewA.BackColor = System.Drawing.SystemColors.Control
		Me.UserFileViewA.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFileViewA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFileViewA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.UserFileViewA.Image = CType(resources.GetObject("UserFileViewA.Image"), System.Drawing.Image)
		Me.UserFileViewA.Location = New System.Drawing.Point(560, 60)
		Me.UserFileViewA.Name = "UserFileViewA"
		Me.UserFileViewA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFileViewA.Size = New System.Drawing.Size(25, 21)
		Me.UserFileViewA.TabIndex = 3
		Me.UserFileViewA.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.UserFileViewA, "Open Output file in Text Editor")
		Me.UserFileViewA.UseVisualStyleBackColor = False
		'
		'UserFileViewB
		'
		Me.UserFileViewB.BackColor = System.Drawing.SystemColors.Control
		Me.UserFileViewB.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFileViewB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFileViewB.ForeColor = System.Drawing.SystemColors.ControlText
		Me.UserFileViewB.Image = CType(resources.GetObject("UserFileViewB.Image"), System.Drawing.Image)
		Me.UserFileViewB.Location = New System.Drawing.Point(561, 87)
		Me.UserFileViewB.Name = "UserFileViewB"
		Me.UserFileViewB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFileViewB.Size = New System.Drawing.Size(25, 21)
		Me.UserFileViewB.TabIndex = 46
		Me.UserFileViewB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.UserFileViewB, "Open Output file in Text Editor")
		Me.UserFileViewB.UseVisualStyleBackColor = False
		'
		'Output_Frame
		'
		Me.Output_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.Output_Frame.Controls.Add(Me.Filter_Criteria)
		Me.Output_Frame.Controls.Add(Me.Filter_Output)
		Me.Output_Frame.Controls.Add(Me.Referenced_Nodes_Only)
		Me.Output_Frame.Controls.Add(Me.Additional_Parameters)
		Me.Output_Frame.Controls.Add(Me.Transpose_Output)
		Me.Output_Frame.Controls.Add(Me.Output_Only_Label)
		Me.Output_Frame.Controls.Add(Me.Additional_Parameters_Label)
		Me.Output_Frame.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Output_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Output_Frame.Location = New System.Drawing.Point(8, 266)
		Me.Output_Frame.Name = "Output_Frame"
		Me.Output_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Output_Frame.Size = New System.Drawing.Size(289, 153)
		Me.Output_Frame.TabIndex = 20
		Me.Output_Frame.TabStop = False
		Me.Output_Frame.Text = "Output Options"
		'
		'Filter_Criteria
		'
		Me.Filter_Criteria.AcceptsReturn = True
		Me.Filter_Criteria.BackColor = System.Drawing.SystemColors.Window
		Me.Filter_Criteria.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Filter_Criteria.Enabled = False
		Me.Filter_Criteria.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Filter_Criteria.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Filter_Criteria.Location = New System.Drawing.Point(128, 76)
		Me.Filter_Criteria.MaxLength = 0
		Me.Filter_Criteria.Multiline = True
		Me.Filter_Criteria.Name = "Filter_Criteria"
		Me.Filter_Criteria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Filter_Criteria.Size = New System.Drawing.Size(153, 49)
		Me.Filter_Criteria.TabIndex = 22
		'
		'Filter_Output
		'
		Me.Filter_Output.BackColor = System.Drawing.SystemColors.Control
		Me.Filter_Output.Cursor = System.Windows.Forms.Cursors.Default
		Me.Filter_Output.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Filter_Output.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Filter_Output.Location = New System.Drawing.Point(128, 56)
		Me.Filter_Output.Name = "Filter_Output"
		Me.Filter_Output.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Filter_Output.Size = New System.Drawing.Size(145, 17)
		Me.Filter_Output.TabIndex = 21
		Me.Filter_Output.Text = "..meeting &Filter Criteria"
		Me.Filter_Output.UseVisualStyleBackColor = False
		'
		'Additional_Parameters
		'
		Me.Additional_Parameters.BackColor = System.Drawing.SystemColors.Window
		Me.Additional_Parameters.Cursor = System.Windows.Forms.Cursors.Default
		Me.Additional_Parameters.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Additional_Parameters.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Additional_Parameters.ItemHeight = 14
		Me.Additional_Parameters.Items.AddRange(New Object() {"Minimum", "Average", "Maximum", "Time Min", "Time Max", "Delta"})
		Me.Additional_Parameters.Location = New System.Drawing.Point(8, 53)
		Me.Additional_Parameters.Name = "Additional_Parameters"
		Me.Additional_Parameters.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Additional_Parameters.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Additional_Parameters.Size = New System.Drawing.Size(89, 88)
		Me.Additional_Parameters.TabIndex = 18
		'
		'Transpose_Output
		'
		Me.Transpose_Output.BackColor = System.Drawing.SystemColors.Control
		Me.Transpose_Output.Cursor = System.Windows.Forms.Cursors.Default
		Me.Transpose_Output.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Transpose_Output.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Transpose_Output.Location = New System.Drawing.Point(116, 128)
		Me.Transpose_Output.Name = "Transpose_Output"
		Me.Transpose_Output.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Transpose_Output.Size = New System.Drawing.Size(169, 17)
		Me.Transpose_Output.TabIndex = 23
		Me.Transpose_Output.Text = "&Transpose Output"
		Me.Transpose_Output.UseVisualStyleBackColor = False
		'
		'Output_Only_Label
		'
		Me.Output_Only_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Output_Only_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Output_Only_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Output_Only_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Output_Only_Label.Location = New System.Drawing.Point(118, 20)
		Me.Output_Only_Label.Name = "Output_Only_Label"
		Me.Output_Only_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Output_Only_Label.Size = New System.Drawing.Size(137, 17)
		Me.Output_Only_Label.TabIndex = 19
		Me.Output_Only_Label.Text = "Output Only.."
		'
		'Additional_Parameters_Label
		'
		Me.Additional_Parameters_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Additional_Parameters_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Additional_Parameters_Label.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Additional_Parameters_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Additional_Parameters_Label.Location = New System.Drawing.Point(8, 20)
		Me.Additional_Parameters_Label.Name = "Additional_Parameters_Label"
		Me.Additional_Parameters_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Additional_Parameters_Label.Size = New System.Drawing.Size(89, 33)
		Me.Additional_Parameters_Label.TabIndex = 17
		Me.Additional_Parameters_Label.Text = "Additional &Parameters"
		Me.Additional_Parameters_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Filter_Renamed
		'
		Me.Filter_Renamed.BackColor = System.Drawing.SystemColors.Control
		Me.Filter_Renamed.Controls.Add(Me.SkipCount)
		Me.Filter_Renamed.Controls.Add(Me.IncludeCount)
		Me.Filter_Renamed.Controls.Add(Me.lblIncludeTimesteps)
		Me.Filter_Renamed.Controls.Add(Me.lblSkipTimesteps)
		Me.Filter_Renamed.Font = New System.Drawing.Font("Arial", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Filter_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Filter_Renamed.Location = New System.Drawing.Point(8, 423)
		Me.Filter_Renamed.Name = "Filter_Renamed"
		Me.Filter_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Filter_Renamed.Size = New System.Drawing.Size(287, 49)
		Me.Filter_Renamed.TabIndex = 13
		Me.Filter_Renamed.TabStop = False
		Me.Filter_Renamed.Text = "Output Timestep Patterns"
		'
		'SkipCount
		'
		Me.SkipCount.Location = New System.Drawing.Point(185, 20)
		Me.SkipCount.Name = "SkipCount"
		Me.SkipCount.Size = New System.Drawing.Size(31, 19)
		Me.SkipCount.TabIndex = 21
		'
		'IncludeCount
		'
		Me.IncludeCount.Location = New System.Drawing.Point(56, 20)
		Me.IncludeCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
		Me.IncludeCount.Name = "IncludeCount"
		Me.IncludeCount.Size = New System.Drawing.Size(31, 19)
		Me.IncludeCount.TabIndex = 25
		Me.IncludeCount.Value = New Decimal(New Integer() {1, 0, 0, 0})
		'
		'lblIncludeTimesteps
		'
		Me.lblIncludeTimesteps.BackColor = System.Drawing.SystemColors.Control
		Me.lblIncludeTimesteps.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblIncludeTimesteps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblIncludeTimesteps.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblIncludeTimesteps.Location = New System.Drawing.Point(8, 22)
		Me.lblIncludeTimesteps.Name = "lblIncludeTimesteps"
		Me.lblIncludeTimesteps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblIncludeTimesteps.Size = New System.Drawing.Size(145, 17)
		Me.lblIncludeTimesteps.TabIndex = 24
		Me.lblIncludeTimesteps.Text = "Include             Timesteps"
		'
		'lblSkipTimesteps
		'
		Me.lblSkipTimesteps.BackColor = System.Drawing.SystemColors.Control
		Me.lblSkipTimesteps.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblSkipTimesteps.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblSkipTimesteps.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblSkipTimesteps.Location = New System.Drawing.Point(152, 22)
		Me.lblSkipTimesteps.Name = "lblSkipTimesteps"
		Me.lblSkipTimesteps.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblSkipTimesteps.Size = New System.Drawing.Size(130, 17)
		Me.lblSkipTimesteps.TabIndex = 27
		Me.lblSkipTimesteps.Text = "Skip              Timesteps"
		'
		'Unit_Conversion
		'
		Me.Unit_Conversion.BackColor = System.Drawing.SystemColors.Control
		Me.Unit_Conversion.Controls.Add(Me.Param2_To)
		Me.Unit_Conversion.Controls.Add(Me.Param2_From)
		Me.Unit_Conversion.Controls.Add(Me.Param1_To)
		Me.Unit_Conversion.Controls.Add(Me.Param1_From)
		Me.Unit_Conversion.Controls.Add(Me.Time_To)
		Me.Unit_Conversion.Controls.Add(Me.Time_From)
		Me.Unit_Conversion.Controls.Add(Me.Val_Conversion2)
		Me.Unit_Conversion.Controls.Add(Me.Val_Conversion1)
		Me.Unit_Conversion.Controls.Add(Me.Time_Label)
		Me.Unit_Conversion.Controls.Add(Me.To_Label)
		Me.Unit_Conversion.Controls.Add(Me.From_Label)
		Me.Unit_Conversion.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Unit_Conversion.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Unit_Conversion.Location = New System.Drawing.Point(8, 149)
		Me.Unit_Conversion.Name = "Unit_Conversion"
		Me.Unit_Conversion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Unit_Conversion.Size = New System.Drawing.Size(289, 113)
		Me.Unit_Conversion.TabIndex = 10
		Me.Unit_Conversion.TabStop = False
		Me.Unit_Conversion.Text = "Unit Conversion"
		'
		'Param2_To
		'
		Me.Param2_To.BackColor = System.Drawing.SystemColors.Window
		Me.Param2_To.Cursor = System.Windows.Forms.Cursors.Default
		Me.Param2_To.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Param2_To.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Param2_To.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Param2_To.Location = New System.Drawing.Point(192, 84)
		Me.Param2_To.Name = "Param2_To"
		Me.Param2_To.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Param2_To.Size = New System.Drawing.Size(89, 22)
		Me.Param2_To.TabIndex = 16
		'
		'Param2_From
		'
		Me.Param2_From.BackColor = System.Drawing.SystemColors.Window
		Me.Param2_From.Cursor = System.Windows.Forms.Cursors.Default
		Me.Param2_From.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Param2_From.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Param2_From.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Param2_From.Location = New System.Drawing.Point(104, 84)
		Me.Param2_From.Name = "Param2_From"
		Me.Param2_From.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Param2_From.Size = New System.Drawing.Size(89, 22)
		Me.Param2_From.TabIndex = 15
		'
		'Param1_To
		'
		Me.Param1_To.BackColor = System.Drawing.SystemColors.Window
		Me.Param1_To.Cursor = System.Windows.Forms.Cursors.Default
		Me.Param1_To.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Param1_To.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Param1_To.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Param1_To.Location = New System.Drawing.Point(192, 60)
		Me.Param1_To.Name = "Param1_To"
		Me.Param1_To.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Param1_To.Size = New System.Drawing.Size(89, 22)
		Me.Param1_To.TabIndex = 13
		'
		'Param1_From
		'
		Me.Param1_From.BackColor = System.Drawing.SystemColors.Window
		Me.Param1_From.Cursor = System.Windows.Forms.Cursors.Default
		Me.Param1_From.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Param1_From.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Param1_From.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Param1_From.Location = New System.Drawing.Point(104, 60)
		Me.Param1_From.Name = "Param1_From"
		Me.Param1_From.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Param1_From.Size = New System.Drawing.Size(89, 22)
		Me.Param1_From.TabIndex = 12
		'
		'Time_To
		'
		Me.Time_To.BackColor = System.Drawing.SystemColors.Window
		Me.Time_To.Cursor = System.Windows.Forms.Cursors.Default
		Me.Time_To.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Time_To.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Time_To.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Time_To.Location = New System.Drawing.Point(192, 36)
		Me.Time_To.Name = "Time_To"
		Me.Time_To.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Time_To.Size = New System.Drawing.Size(89, 22)
		Me.Time_To.TabIndex = 10
		'
		'Time_From
		'
		Me.Time_From.BackColor = System.Drawing.SystemColors.Window
		Me.Time_From.Cursor = System.Windows.Forms.Cursors.Default
		Me.Time_From.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.Time_From.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Time_From.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Time_From.Location = New System.Drawing.Point(104, 36)
		Me.Time_From.Name = "Time_From"
		Me.Time_From.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Time_From.Size = New System.Drawing.Size(89, 22)
		Me.Time_From.TabIndex = 9
		'
		'Val_Conversion2
		'
		Me.Val_Conversion2.BackColor = System.Drawing.SystemColors.Control
		Me.Val_Conversion2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Val_Conversion2.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Val_Conversion2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Val_Conversion2.Location = New System.Drawing.Point(7, 88)
		Me.Val_Conversion2.Name = "Val_Conversion2"
		Me.Val_Conversion2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Val_Conversion2.Size = New System.Drawing.Size(97, 17)
		Me.Val_Conversion2.TabIndex = 14
		Me.Val_Conversion2.Text = "Val2_Conv"
		Me.Val_Conversion2.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Val_Conversion1
		'
		Me.Val_Conversion1.BackColor = System.Drawing.SystemColors.Control
		Me.Val_Conversion1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Val_Conversion1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Val_Conversion1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Val_Conversion1.Location = New System.Drawing.Point(7, 64)
		Me.Val_Conversion1.Name = "Val_Conversion1"
		Me.Val_Conversion1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Val_Conversion1.Size = New System.Drawing.Size(97, 17)
		Me.Val_Conversion1.TabIndex = 11
		Me.Val_Conversion1.Text = "Val1_Conv"
		Me.Val_Conversion1.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Time_Label
		'
		Me.Time_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Time_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Time_Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Time_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Time_Label.Location = New System.Drawing.Point(8, 40)
		Me.Time_Label.Name = "Time_Label"
		Me.Time_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Time_Label.Size = New System.Drawing.Size(96, 17)
		Me.Time_Label.TabIndex = 8
		Me.Time_Label.Text = "T&ime"
		Me.Time_Label.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'To_Label
		'
		Me.To_Label.BackColor = System.Drawing.SystemColors.Control
		Me.To_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.To_Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.To_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.To_Label.Location = New System.Drawing.Point(192, 16)
		Me.To_Label.Name = "To_Label"
		Me.To_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.To_Label.Size = New System.Drawing.Size(89, 17)
		Me.To_Label.TabIndex = 29
		Me.To_Label.Text = "To"
		Me.To_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'From_Label
		'
		Me.From_Label.BackColor = System.Drawing.SystemColors.Control
		Me.From_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.From_Label.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.From_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.From_Label.Location = New System.Drawing.Point(104, 16)
		Me.From_Label.Name = "From_Label"
		Me.From_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.From_Label.Size = New System.Drawing.Size(89, 17)
		Me.From_Label.TabIndex = 28
		Me.From_Label.Text = "From"
		Me.From_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'UserFilenameA
		'
		Me.UserFilenameA.AcceptsReturn = True
		Me.UserFilenameA.BackColor = System.Drawing.SystemColors.Window
		Me.UserFilenameA.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.UserFilenameA.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFilenameA.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserFilenameA.Location = New System.Drawing.Point(82, 60)
		Me.UserFilenameA.MaxLength = 0
		Me.UserFilenameA.Name = "UserFilenameA"
		Me.UserFilenameA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFilenameA.Size = New System.Drawing.Size(455, 22)
		Me.UserFilenameA.TabIndex = 1
		Me.UserFilenameA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'UserFormatA
		'
		Me.UserFormatA.BackColor = System.Drawing.SystemColors.Window
		Me.UserFormatA.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFormatA.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.UserFormatA.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFormatA.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserFormatA.Location = New System.Drawing.Point(83, 115)
		Me.UserFormatA.Name = "UserFormatA"
		Me.UserFormatA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFormatA.Size = New System.Drawing.Size(193, 24)
		Me.UserFormatA.TabIndex = 5
		'
		'UserSheetName
		'
		Me.UserSheetName.BackColor = System.Drawing.SystemColors.Window
		Me.UserSheetName.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserSheetName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserSheetName.Location = New System.Drawing.Point(82, 33)
		Me.UserSheetName.Name = "UserSheetName"
		Me.UserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserSheetName.Size = New System.Drawing.Size(193, 24)
		Me.UserSheetName.TabIndex = 7
		Me.UserSheetName.Text = "Data1"
		'
		'UserFileBrowseA
		'
		Me.UserFileBrowseA.BackColor = System.Drawing.SystemColors.Control
		Me.UserFileBrowseA.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFileBrowseA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFileBrowseA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.UserFileBrowseA.Image = CType(resources.GetObject("UserFileBrowseA.Image"), System.Drawing.Image)
		Me.UserFileBrowseA.Location = New System.Drawing.Point(536, 60)
		Me.UserFileBrowseA.Name = "UserFileBrowseA"
		Me.UserFileBrowseA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFileBrowseA.Size = New System.Drawing.Size(25, 21)
		Me.UserFileBrowseA.TabIndex = 2
		Me.UserFileBrowseA.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.UserFileBrowseA.UseVisualStyleBackColor = False
		'
		'Last_Orbit_Label
		'
		Me.Last_Orbit_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Last_Orbit_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Last_Orbit_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Last_Orbit_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Last_Orbit_Label.Location = New System.Drawing.Point(448, 149)
		Me.Last_Orbit_Label.Name = "Last_Orbit_Label"
		Me.Last_Orbit_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Last_Orbit_Label.Size = New System.Drawing.Size(137, 17)
		Me.Last_Orbit_Label.TabIndex = 39
		Me.Last_Orbit_Label.Text = "&Last Cycle Definition"
		Me.Last_Orbit_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Timestep_List_Label
		'
		Me.Timestep_List_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Timestep_List_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Timestep_List_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Timestep_List_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Timestep_List_Label.Location = New System.Drawing.Point(304, 149)
		Me.Timestep_List_Label.Name = "Timestep_List_Label"
		Me.Timestep_List_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Timestep_List_Label.Size = New System.Drawing.Size(137, 17)
		Me.Timestep_List_Label.TabIndex = 28
		Me.Timestep_List_Label.Text = "&Output Timesteps"
		Me.Timestep_List_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblUserFilenameA
		'
		Me.lblUserFilenameA.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFilenameA.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFilenameA.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFilenameA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFilenameA.Location = New System.Drawing.Point(5, 63)
		Me.lblUserFilenameA.Name = "lblUserFilenameA"
		Me.lblUserFilenameA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFilenameA.Size = New System.Drawing.Size(80, 17)
		Me.lblUserFilenameA.TabIndex = 0
		Me.lblUserFilenameA.Text = " File&nameA"
		'
		'lblUserFormatA
		'
		Me.lblUserFormatA.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFormatA.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFormatA.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFormatA.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFormatA.Location = New System.Drawing.Point(6, 118)
		Me.lblUserFormatA.Name = "lblUserFormatA"
		Me.lblUserFormatA.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFormatA.Size = New System.Drawing.Size(79, 21)
		Me.lblUserFormatA.TabIndex = 4
		Me.lblUserFormatA.Text = " Form&at A"
		'
		'lblUserSheetName
		'
		Me.lblUserSheetName.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserSheetName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserSheetName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserSheetName.Location = New System.Drawing.Point(19, 36)
		Me.lblUserSheetName.Name = "lblUserSheetName"
		Me.lblUserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserSheetName.Size = New System.Drawing.Size(64, 20)
		Me.lblUserSheetName.TabIndex = 6
		Me.lblUserSheetName.Text = "&XL Sheet"
		'
		'Timestep_List
		'
		Me.Timestep_List.ItemHeight = 14
		Me.Timestep_List.Location = New System.Drawing.Point(307, 163)
		Me.Timestep_List.Name = "Timestep_List"
		Me.Timestep_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Timestep_List.Size = New System.Drawing.Size(133, 368)
		Me.Timestep_List.TabIndex = 29
		'
		'Last_Orbit_Definition
		'
		Me.Last_Orbit_Definition.ItemHeight = 14
		Me.Last_Orbit_Definition.Location = New System.Drawing.Point(453, 163)
		Me.Last_Orbit_Definition.Name = "Last_Orbit_Definition"
		Me.Last_Orbit_Definition.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Last_Orbit_Definition.Size = New System.Drawing.Size(134, 368)
		Me.Last_Orbit_Definition.TabIndex = 31
		'
		'lblTimestepCount
		'
		Me.lblTimestepCount.Location = New System.Drawing.Point(13, 477)
		Me.lblTimestepCount.Name = "lblTimestepCount"
		Me.lblTimestepCount.Size = New System.Drawing.Size(280, 20)
		Me.lblTimestepCount.TabIndex = 40
		Me.lblTimestepCount.Text = "Total Number of Timesteps:"
		'
		'lblOutputTimestepCount
		'
		Me.lblOutputTimestepCount.Location = New System.Drawing.Point(13, 497)
		Me.lblOutputTimestepCount.Name = "lblOutputTimestepCount"
		Me.lblOutputTimestepCount.Size = New System.Drawing.Size(280, 19)
		Me.lblOutputTimestepCount.TabIndex = 41
		Me.lblOutputTimestepCount.Text = "Total Number of Output Timesteps:"
		'
		'lblLastCycleTimestepCount
		'
		Me.lblLastCycleTimestepCount.Location = New System.Drawing.Point(13, 516)
		Me.lblLastCycleTimestepCount.Name = "lblLastCycleTimestepCount"
		Me.lblLastCycleTimestepCount.Size = New System.Drawing.Size(280, 20)
		Me.lblLastCycleTimestepCount.TabIndex = 42
		Me.lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle:"
		'
		'UserFilenameB
		'
		Me.UserFilenameB.AcceptsReturn = True
		Me.UserFilenameB.BackColor = System.Drawing.SystemColors.Window
		Me.UserFilenameB.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.UserFilenameB.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFilenameB.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserFilenameB.Location = New System.Drawing.Point(83, 87)
		Me.UserFilenameB.MaxLength = 0
		Me.UserFilenameB.Name = "UserFilenameB"
		Me.UserFilenameB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFilenameB.Size = New System.Drawing.Size(455, 22)
		Me.UserFilenameB.TabIndex = 44
		Me.UserFilenameB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'UserFileBrowseB
		'
		Me.UserFileBrowseB.BackColor = System.Drawing.SystemColors.Control
		Me.UserFileBrowseB.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFileBrowseB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFileBrowseB.ForeColor = System.Drawing.SystemColors.ControlText
		Me.UserFileBrowseB.Image = CType(resources.GetObject("UserFileBrowseB.Image"), System.Drawing.Image)
		Me.UserFileBrowseB.Location = New System.Drawing.Point(537, 87)
		Me.UserFileBrowseB.Name = "UserFileBrowseB"
		Me.UserFileBrowseB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFileBrowseB.Size = New System.Drawing.Size(25, 21)
		Me.UserFileBrowseB.TabIndex = 45
		Me.UserFileBrowseB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.UserFileBrowseB.UseVisualStyleBackColor = False
		'
		'lblUserFilenameB
		'
		Me.lblUserFilenameB.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFilenameB.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFilenameB.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFilenameB.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFilenameB.Location = New System.Drawing.Point(6, 90)
		Me.lblUserFilenameB.Name = "lblUserFilenameB"
		Me.lblUserFilenameB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFilenameB.Size = New System.Drawing.Size(80, 17)
		Me.lblUserFilenameB.TabIndex = 43
		Me.lblUserFilenameB.Text = " File&nameB"
		'
		'UserFormatB
		'
		Me.UserFormatB.BackColor = System.Drawing.SystemColors.Window
		Me.UserFormatB.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFormatB.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.UserFormatB.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFormatB.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserFormatB.Location = New System.Drawing.Point(344, 114)
		Me.UserFormatB.Name = "UserFormatB"
		Me.UserFormatB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFormatB.Size = New System.Drawing.Size(193, 24)
		Me.UserFormatB.TabIndex = 48
		'
		'lblUserFormatB
		'
		Me.lblUserFormatB.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFormatB.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFormatB.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFormatB.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFormatB.Location = New System.Drawing.Point(276, 118)
		Me.lblUserFormatB.Name = "lblUserFormatB"
		Me.lblUserFormatB.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFormatB.Size = New System.Drawing.Size(79, 21)
		Me.lblUserFormatB.TabIndex = 47
		Me.lblUserFormatB.Text = " Form&at B"
		'
		'DerivedType
		'
		Me.DerivedType.BackColor = System.Drawing.SystemColors.Window
		Me.DerivedType.Cursor = System.Windows.Forms.Cursors.Default
		Me.DerivedType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.DerivedType.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.DerivedType.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DerivedType.Items.AddRange(New Object() {"DataSet (A - B)", "T(t) - T(0)", "T(t) - T(Avg)", "dT/dt", "dT/dt * TimeIncr"})
		Me.DerivedType.Location = New System.Drawing.Point(82, 6)
		Me.DerivedType.Name = "DerivedType"
		Me.DerivedType.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DerivedType.Size = New System.Drawing.Size(193, 24)
		Me.DerivedType.TabIndex = 50
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(1, 9)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(89, 21)
		Me.Label1.TabIndex = 49
		Me.Label1.Text = "Derived Type"
		'
		'lblTimeIncrement
		'
		Me.lblTimeIncrement.AutoSize = True
		Me.lblTimeIncrement.Font = New System.Drawing.Font("Arial", 9.6!)
		Me.lblTimeIncrement.Location = New System.Drawing.Point(282, 9)
		Me.lblTimeIncrement.Name = "lblTimeIncrement"
		Me.lblTimeIncrement.Size = New System.Drawing.Size(96, 16)
		Me.lblTimeIncrement.TabIndex = 52
		Me.lblTimeIncrement.Text = "Time Increment"
		Me.lblTimeIncrement.Visible = False
		'
		'txtTimeIncrement
		'
		Me.txtTimeIncrement.Font = New System.Drawing.Font("Arial", 9.6!)
		Me.txtTimeIncrement.Location = New System.Drawing.Point(380, 8)
		Me.txtTimeIncrement.Name = "txtTimeIncrement"
		Me.txtTimeIncrement.Size = New System.Drawing.Size(100, 22)
		Me.txtTimeIncrement.TabIndex = 53
		Me.txtTimeIncrement.Visible = False
		'
		'SmallDifference
		'
		Me.SmallDifference.Font = New System.Drawing.Font("Arial", 9.6!)
		Me.SmallDifference.Location = New System.Drawing.Point(446, 8)
		Me.SmallDifference.Name = "SmallDifference"
		Me.SmallDifference.Size = New System.Drawing.Size(67, 22)
		Me.SmallDifference.TabIndex = 53
		Me.SmallDifference.Visible = False
		'
		'lblSmallDifference
		'
		Me.lblSmallDifference.AutoSize = True
		Me.lblSmallDifference.Font = New System.Drawing.Font("Arial", 9.6!)
		Me.lblSmallDifference.Location = New System.Drawing.Point(282, 11)
		Me.lblSmallDifference.Name = "lblSmallDifference"
		Me.lblSmallDifference.Size = New System.Drawing.Size(251, 16)
		Me.lblSmallDifference.TabIndex = 54
		Me.lblSmallDifference.Text = "Assume 0 if Difference is <                   %"
		Me.lblSmallDifference.Visible = False
		'
		'tarpDerivedDataSet_Properties
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(605, 544)
		Me.Controls.Add(Me.SmallDifference)
		Me.Controls.Add(Me.txtTimeIncrement)
		Me.Controls.Add(Me.lblTimeIncrement)
		Me.Controls.Add(Me.DerivedType)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.UserFormatB)
		Me.Controls.Add(Me.lblUserFormatB)
		Me.Controls.Add(Me.UserFilenameB)
		Me.Controls.Add(Me.UserFileViewB)
		Me.Controls.Add(Me.UserFileBrowseB)
		Me.Controls.Add(Me.lblUserFilenameB)
		Me.Controls.Add(Me.lblLastCycleTimestepCount)
		Me.Controls.Add(Me.lblOutputTimestepCount)
		Me.Controls.Add(Me.lblTimestepCount)
		Me.Controls.Add(Me.Last_Orbit_Definition)
		Me.Controls.Add(Me.Timestep_List)
		Me.Controls.Add(Me.Output_Frame)
		Me.Controls.Add(Me.Filter_Renamed)
		Me.Controls.Add(Me.Unit_Conversion)
		Me.Controls.Add(Me.UserFilenameA)
		Me.Controls.Add(Me.UserFormatA)
		Me.Controls.Add(Me.UserSheetName)
		Me.Controls.Add(Me.UserFileViewA)
		Me.Controls.Add(Me.UserFileBrowseA)
		Me.Controls.Add(Me.Last_Orbit_Label)
		Me.Controls.Add(Me.Timestep_List_Label)
		Me.Controls.Add(Me.lblUserFilenameA)
		Me.Controls.Add(Me.lblUserFormatA)
		Me.Controls.Add(Me.lblUserSheetName)
		Me.Controls.Add(Me.lblSmallDifference)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(4, 24)
		Me.Name = "tarpDerivedDataSet_Properties"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "DataSet Properties"
		Me.Output_Frame.ResumeLayout(False)
		Me.Output_Frame.PerformLayout()
		Me.Filter_Renamed.ResumeLayout(False)
		CType(Me.SkipCount, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.IncludeCount, System.ComponentModel.ISupportInitialize).EndInit()
		Me.Unit_Conversion.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub

End Class
End Namespace
