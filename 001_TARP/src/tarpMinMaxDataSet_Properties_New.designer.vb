Namespace TARP
Partial Class tarpMinMaxDataSet_Properties_New
#Region "Windows Form Designer generated code "
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpMinMaxDataSet_Properties_New))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Referenced_Nodes_Only = New System.Windows.Forms.CheckBox
		Me.Output_Frame = New System.Windows.Forms.GroupBox
		Me.Filter_Criteria = New System.Windows.Forms.TextBox
		Me.Filter_Output = New System.Windows.Forms.CheckBox
		Me.Additional_Parameters = New System.Windows.Forms.ListBox
		Me.Output_Only_Label = New System.Windows.Forms.Label
		Me.Additional_Parameters_Label = New System.Windows.Forms.Label
		Me.Unit_Conversion = New System.Windows.Forms.GroupBox
		Me.Param2_To = New System.Windows.Forms.ComboBox
		Me.Param2_From = New System.Windows.Forms.ComboBox
		Me.Param1_To = New System.Windows.Forms.ComboBox
		Me.Param1_From = New System.Windows.Forms.ComboBox
		Me.Time_To = New System.Windows.Forms.ComboBox
		Me.Time_From = New System.Windows.Forms.ComboBox
		Me.Val_Conversion2 = New System.Windows.Forms.Label
		Me.Val_Conversion1 = New System.Windows.Forms.Label
		Me.Time_Label = New System.Windows.Forms.Label
		Me.To_Label = New System.Windows.Forms.Label
		Me.From_Label = New System.Windows.Forms.Label
		Me.UserFormat = New System.Windows.Forms.ComboBox
		Me.UserSheetName = New System.Windows.Forms.ComboBox
		Me.Last_Orbit_Label = New System.Windows.Forms.Label
		Me.Timestep_List_Label = New System.Windows.Forms.Label
		Me.lblUserFormat = New System.Windows.Forms.Label
		Me.lblUserSheetName = New System.Windows.Forms.Label
		Me.FileOpen = New System.Windows.Forms.OpenFileDialog
		Me.Timestep_List = New System.Windows.Forms.ListBox
		Me.Last_Orbit_Definition = New System.Windows.Forms.ListBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.PatternStr = New System.Windows.Forms.TextBox
		Me.AddUser = New System.Windows.Forms.Button
		Me.AddSelected = New System.Windows.Forms.Button
		Me.DirectoryStr = New System.Windows.Forms.TextBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.FilesToProcess = New System.Windows.Forms.ListBox
		Me.lblOutputFiles = New System.Windows.Forms.Label
		Me.AvailableFile_List = New System.Windows.Forms.ListBox
		Me.UserFileBrowse = New System.Windows.Forms.Button
		Me.lblAvailableFiles = New System.Windows.Forms.Label
		Me.ProcessAllTimesteps = New System.Windows.Forms.CheckBox
		Me.StartTime = New System.Windows.Forms.TextBox
		Me.lblStartTime = New System.Windows.Forms.Label
		Me.lblEndTime = New System.Windows.Forms.Label
		Me.EndTime = New System.Windows.Forms.TextBox
		Me.Output_Frame.SuspendLayout()
		Me.Unit_Conversion.SuspendLayout()
		Me.SuspendLayout()
		'
		'Referenced_Nodes_Only
		'
		Me.Referenced_Nodes_Only.BackColor = System.Drawing.SystemColors.Control
		Me.Referenced_Nodes_Only.Cursor = System.Windows.Forms.Cursors.Default
		Me.Referenced_Nodes_Only.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Referenced_Nodes_Only.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Referenced_Nodes_Only.Location = New System.Drawing.Point(123, 36)
		Me.Referenced_Nodes_Only.Name = "Referenced_Nodes_Only"
		Me.Referenced_Nodes_Only.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Referenced_Nodes_Only.Size = New System.Drawing.Size(145, 17)
		Me.Referenced_Nodes_Only.TabIndex = 20
		Me.Referenced_Nodes_Only.Text = "..&Referenced Nodes"
		Me.ToolTip1.SetToolTip(Me.Referenced_Nodes_Only, "Only outputs nodes used in a Group, Table, Plot, Parameter, or selected in Worki" & _
		"ng Node List")
		Me.Referenced_Nodes_Only.UseVisualStyleBackColor = False
		'
		'Output_Frame
		'
		Me.Output_Frame.BackColor = System.Drawing.SystemColors.Control
		Me.Output_Frame.Controls.Add(Me.Filter_Criteria)
		Me.Output_Frame.Controls.Add(Me.Filter_Output)
		Me.Output_Frame.Controls.Add(Me.Referenced_Nodes_Only)
		Me.Output_Frame.Controls.Add(Me.Additional_Parameters)
		Me.Output_Frame.Controls.Add(Me.Output_Only_Label)
		Me.Output_Frame.Controls.Add(Me.Additional_Parameters_Label)
		Me.Output_Frame.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Output_Frame.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Output_Frame.Location = New System.Drawing.Point(5, 463)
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
		Me.Filter_Criteria.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Filter_Criteria.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Filter_Criteria.Location = New System.Drawing.Point(123, 76)
		Me.Filter_Criteria.MaxLength = 0
		Me.Filter_Criteria.Multiline = True
		Me.Filter_Criteria.Name = "Filter_Criteria"
		Me.Filter_Criteria.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Filter_Criteria.Size = New System.Drawing.Size(153, 65)
		Me.Filter_Criteria.TabIndex = 22
		'
		'Filter_Output
		'
		Me.Filter_Output.BackColor = System.Drawing.SystemColors.Control
		Me.Filter_Output.Cursor = System.Windows.Forms.Cursors.Default
		Me.Filter_Output.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Filter_Output.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Filter_Output.Location = New System.Drawing.Point(123, 56)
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
		Me.Additional_Parameters.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		'Output_Only_Label
		'
		Me.Output_Only_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Output_Only_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Output_Only_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Output_Only_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Output_Only_Label.Location = New System.Drawing.Point(113, 20)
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
		Me.Unit_Conversion.Location = New System.Drawing.Point(5, 346)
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
		Me.Param2_To.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Param2_From.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Param1_To.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Param1_From.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Time_To.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Time_From.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Val_Conversion2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Val_Conversion1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.Time_Label.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.To_Label.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
		Me.From_Label.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.From_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.From_Label.Location = New System.Drawing.Point(104, 16)
		Me.From_Label.Name = "From_Label"
		Me.From_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.From_Label.Size = New System.Drawing.Size(89, 17)
		Me.From_Label.TabIndex = 28
		Me.From_Label.Text = "From"
		Me.From_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'UserFormat
		'
		Me.UserFormat.BackColor = System.Drawing.SystemColors.Window
		Me.UserFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.UserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFormat.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserFormat.Location = New System.Drawing.Point(66, 64)
		Me.UserFormat.Name = "UserFormat"
		Me.UserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFormat.Size = New System.Drawing.Size(189, 24)
		Me.UserFormat.TabIndex = 5
		'
		'UserSheetName
		'
		Me.UserSheetName.BackColor = System.Drawing.SystemColors.Window
		Me.UserSheetName.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserSheetName.ForeColor = System.Drawing.SystemColors.WindowText
		Me.UserSheetName.Location = New System.Drawing.Point(325, 64)
		Me.UserSheetName.Name = "UserSheetName"
		Me.UserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserSheetName.Size = New System.Drawing.Size(220, 24)
		Me.UserSheetName.TabIndex = 7
		Me.UserSheetName.Text = "Data1"
		'
		'Last_Orbit_Label
		'
		Me.Last_Orbit_Label.BackColor = System.Drawing.SystemColors.Control
		Me.Last_Orbit_Label.Cursor = System.Windows.Forms.Cursors.Default
		Me.Last_Orbit_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Last_Orbit_Label.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Last_Orbit_Label.Location = New System.Drawing.Point(441, 317)
		Me.Last_Orbit_Label.Name = "Last_Orbit_Label"
		Me.Last_Orbit_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Last_Orbit_Label.Size = New System.Drawing.Size(138, 11)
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
		Me.Timestep_List_Label.Location = New System.Drawing.Point(296, 317)
		Me.Timestep_List_Label.Name = "Timestep_List_Label"
		Me.Timestep_List_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Timestep_List_Label.Size = New System.Drawing.Size(137, 17)
		Me.Timestep_List_Label.TabIndex = 28
		Me.Timestep_List_Label.Text = "&Output Timesteps"
		Me.Timestep_List_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblUserFormat
		'
		Me.lblUserFormat.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserFormat.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserFormat.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserFormat.Location = New System.Drawing.Point(3, 65)
		Me.lblUserFormat.Name = "lblUserFormat"
		Me.lblUserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserFormat.Size = New System.Drawing.Size(56, 16)
		Me.lblUserFormat.TabIndex = 4
		Me.lblUserFormat.Text = " Form&at"
		'
		'lblUserSheetName
		'
		Me.lblUserSheetName.BackColor = System.Drawing.SystemColors.Control
		Me.lblUserSheetName.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblUserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblUserSheetName.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblUserSheetName.Location = New System.Drawing.Point(261, 65)
		Me.lblUserSheetName.Name = "lblUserSheetName"
		Me.lblUserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblUserSheetName.Size = New System.Drawing.Size(64, 20)
		Me.lblUserSheetName.TabIndex = 6
		Me.lblUserSheetName.Text = "&XL Sheet"
		'
		'Timestep_List
		'
		Me.Timestep_List.ItemHeight = 14
		Me.Timestep_List.Location = New System.Drawing.Point(299, 331)
		Me.Timestep_List.Name = "Timestep_List"
		Me.Timestep_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Timestep_List.Size = New System.Drawing.Size(133, 228)
		Me.Timestep_List.TabIndex = 29
		'
		'Last_Orbit_Definition
		'
		Me.Last_Orbit_Definition.ItemHeight = 14
		Me.Last_Orbit_Definition.Location = New System.Drawing.Point(441, 331)
		Me.Last_Orbit_Definition.Name = "Last_Orbit_Definition"
		Me.Last_Orbit_Definition.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.Last_Orbit_Definition.Size = New System.Drawing.Size(138, 228)
		Me.Last_Orbit_Definition.TabIndex = 31
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label2.Location = New System.Drawing.Point(7, 39)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(53, 25)
		Me.Label2.TabIndex = 53
		Me.Label2.Text = "Pattern"
		'
		'PatternStr
		'
		Me.PatternStr.Location = New System.Drawing.Point(66, 38)
		Me.PatternStr.Name = "PatternStr"
		Me.PatternStr.Size = New System.Drawing.Size(479, 20)
		Me.PatternStr.TabIndex = 52
		Me.PatternStr.Text = "*.out, *.sav, *.sot, *.tmg, *.tempf, SIZES"
		'
		'AddUser
		'
		Me.AddUser.Location = New System.Drawing.Point(154, 315)
		Me.AddUser.Name = "AddUser"
		Me.AddUser.Size = New System.Drawing.Size(128, 26)
		Me.AddUser.TabIndex = 51
		Me.AddUser.Text = "Add User File"
		Me.AddUser.UseVisualStyleBackColor = True
		'
		'AddSelected
		'
		Me.AddSelected.Location = New System.Drawing.Point(24, 315)
		Me.AddSelected.Name = "AddSelected"
		Me.AddSelected.Size = New System.Drawing.Size(128, 26)
		Me.AddSelected.TabIndex = 50
		Me.AddSelected.Text = "Add Selected Files"
		Me.AddSelected.UseVisualStyleBackColor = True
		'
		'DirectoryStr
		'
		Me.DirectoryStr.Location = New System.Drawing.Point(66, 12)
		Me.DirectoryStr.Name = "DirectoryStr"
		Me.DirectoryStr.Size = New System.Drawing.Size(479, 20)
		Me.DirectoryStr.TabIndex = 49
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Label1.Location = New System.Drawing.Point(8, 13)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(64, 25)
		Me.Label1.TabIndex = 48
		Me.Label1.Text = "Directory"
		'
		'FilesToProcess
		'
		Me.FilesToProcess.HorizontalScrollbar = True
		Me.FilesToProcess.ItemHeight = 14
		Me.FilesToProcess.Location = New System.Drawing.Point(299, 110)
		Me.FilesToProcess.Name = "FilesToProcess"
		Me.FilesToProcess.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.FilesToProcess.Size = New System.Drawing.Size(280, 200)
		Me.FilesToProcess.TabIndex = 47
		'
		'lblOutputFiles
		'
		Me.lblOutputFiles.BackColor = System.Drawing.SystemColors.Control
		Me.lblOutputFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblOutputFiles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblOutputFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblOutputFiles.Location = New System.Drawing.Point(299, 94)
		Me.lblOutputFiles.Name = "lblOutputFiles"
		Me.lblOutputFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblOutputFiles.Size = New System.Drawing.Size(276, 18)
		Me.lblOutputFiles.TabIndex = 46
		Me.lblOutputFiles.Text = "Files to Process"
		Me.lblOutputFiles.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'AvailableFile_List
		'
		Me.AvailableFile_List.HorizontalScrollbar = True
		Me.AvailableFile_List.ItemHeight = 14
		Me.AvailableFile_List.Location = New System.Drawing.Point(12, 110)
		Me.AvailableFile_List.Name = "AvailableFile_List"
		Me.AvailableFile_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
		Me.AvailableFile_List.Size = New System.Drawing.Size(280, 200)
		Me.AvailableFile_List.TabIndex = 45
		'
		'UserFileBrowse
		'
		Me.UserFileBrowse.BackColor = System.Drawing.SystemColors.Control
		Me.UserFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
		Me.UserFileBrowse.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.UserFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
		Me.UserFileBrowse.Image = CType(resources.GetObject("UserFileBrowse.Image"), System.Drawing.Image)
		Me.UserFileBrowse.Location = New System.Drawing.Point(551, 11)
		Me.UserFileBrowse.Name = "UserFileBrowse"
		Me.UserFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.UserFileBrowse.Size = New System.Drawing.Size(25, 21)
		Me.UserFileBrowse.TabIndex = 43
		Me.UserFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.UserFileBrowse.UseVisualStyleBackColor = False
		'
		'lblAvailableFiles
		'
		Me.lblAvailableFiles.BackColor = System.Drawing.SystemColors.Control
		Me.lblAvailableFiles.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblAvailableFiles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblAvailableFiles.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblAvailableFiles.Location = New System.Drawing.Point(8, 93)
		Me.lblAvailableFiles.Name = "lblAvailableFiles"
		Me.lblAvailableFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblAvailableFiles.Size = New System.Drawing.Size(288, 19)
		Me.lblAvailableFiles.TabIndex = 44
		Me.lblAvailableFiles.Text = "Available Files"
		Me.lblAvailableFiles.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'ProcessAllTimesteps
		'
		Me.ProcessAllTimesteps.AutoSize = True
		Me.ProcessAllTimesteps.Location = New System.Drawing.Point(304, 595)
		Me.ProcessAllTimesteps.Name = "ProcessAllTimesteps"
		Me.ProcessAllTimesteps.Size = New System.Drawing.Size(132, 18)
		Me.ProcessAllTimesteps.TabIndex = 54
		Me.ProcessAllTimesteps.Text = "Process All Timesteps"
		Me.ProcessAllTimesteps.UseVisualStyleBackColor = True
		'
		'StartTime
		'
		Me.StartTime.Location = New System.Drawing.Point(352, 565)
		Me.StartTime.Name = "StartTime"
		Me.StartTime.Size = New System.Drawing.Size(80, 20)
		Me.StartTime.TabIndex = 56
		'
		'lblStartTime
		'
		Me.lblStartTime.BackColor = System.Drawing.SystemColors.Control
		Me.lblStartTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStartTime.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStartTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblStartTime.Location = New System.Drawing.Point(296, 568)
		Me.lblStartTime.Name = "lblStartTime"
		Me.lblStartTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStartTime.Size = New System.Drawing.Size(56, 17)
		Me.lblStartTime.TabIndex = 57
		Me.lblStartTime.Text = "Start Time"
		Me.lblStartTime.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'lblEndTime
		'
		Me.lblEndTime.BackColor = System.Drawing.SystemColors.Control
		Me.lblEndTime.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblEndTime.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblEndTime.ForeColor = System.Drawing.SystemColors.ControlText
		Me.lblEndTime.Location = New System.Drawing.Point(437, 568)
		Me.lblEndTime.Name = "lblEndTime"
		Me.lblEndTime.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblEndTime.Size = New System.Drawing.Size(54, 17)
		Me.lblEndTime.TabIndex = 59
		Me.lblEndTime.Text = "End Time"
		Me.lblEndTime.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'EndTime
		'
		Me.EndTime.Location = New System.Drawing.Point(494, 565)
		Me.EndTime.Name = "EndTime"
		Me.EndTime.Size = New System.Drawing.Size(85, 20)
		Me.EndTime.TabIndex = 58
		'
		'tarpMinMaxDataSet_Properties_New
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(596, 625)
		Me.Controls.Add(Me.lblEndTime)
		Me.Controls.Add(Me.EndTime)
		Me.Controls.Add(Me.lblStartTime)
		Me.Controls.Add(Me.StartTime)
		Me.Controls.Add(Me.ProcessAllTimesteps)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.PatternStr)
		Me.Controls.Add(Me.AddUser)
		Me.Controls.Add(Me.AddSelected)
		Me.Controls.Add(Me.DirectoryStr)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.FilesToProcess)
		Me.Controls.Add(Me.lblOutputFiles)
		Me.Controls.Add(Me.AvailableFile_List)
		Me.Controls.Add(Me.UserFileBrowse)
		Me.Controls.Add(Me.lblAvailableFiles)
		Me.Controls.Add(Me.Last_Orbit_Definition)
		Me.Controls.Add(Me.Timestep_List)
		Me.Controls.Add(Me.Output_Frame)
		Me.Controls.Add(Me.Unit_Conversion)
		Me.Controls.Add(Me.UserFormat)
		Me.Controls.Add(Me.UserSheetName)
		Me.Controls.Add(Me.Last_Orbit_Label)
		Me.Controls.Add(Me.Timestep_List_Label)
		Me.Controls.Add(Me.lblUserFormat)
		Me.Controls.Add(Me.lblUserSheetName)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Location = New System.Drawing.Point(4, 24)
		Me.Name = "tarpMinMaxDataSet_Properties_New"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ShowInTaskbar = False
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "DataSet Properties"
		Me.Output_Frame.ResumeLayout(False)
		Me.Output_Frame.PerformLayout()
		Me.Unit_Conversion.ResumeLayout(False)
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Private components As System.ComponentModel.IContainer

    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents PatternStr As System.Windows.Forms.TextBox
    Friend WithEvents AddUser As System.Windows.Forms.Button
    Friend WithEvents AddSelected As System.Windows.Forms.Button
    Friend WithEvents DirectoryStr As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FilesToProcess As System.Windows.Forms.ListBox
    Public WithEvents lblOutputFiles As System.Windows.Forms.Label
    Friend WithEvents AvailableFile_List As System.Windows.Forms.ListBox
    Public WithEvents UserFileBrowse As System.Windows.Forms.Button
    Public WithEvents lblAvailableFiles As System.Windows.Forms.Label
    Friend WithEvents ProcessAllTimesteps As System.Windows.Forms.CheckBox
    Friend WithEvents StartTime As System.Windows.Forms.TextBox
    Public WithEvents lblStartTime As System.Windows.Forms.Label
    Public WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents EndTime As System.Windows.Forms.TextBox
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Filter_Criteria As System.Windows.Forms.TextBox
    Public WithEvents Filter_Output As System.Windows.Forms.CheckBox
    Public WithEvents Referenced_Nodes_Only As System.Windows.Forms.CheckBox
    Public WithEvents Additional_Parameters As System.Windows.Forms.ListBox
    Public WithEvents Output_Only_Label As System.Windows.Forms.Label
    Public WithEvents Additional_Parameters_Label As System.Windows.Forms.Label
    Public WithEvents Output_Frame As System.Windows.Forms.GroupBox
    Public WithEvents Include_notimesteps As System.Windows.Forms.TextBox
    Public WithEvents Skip_notimesteps As System.Windows.Forms.TextBox
    Public WithEvents Include_notimesteps_UpDown As System.Windows.Forms.Label
    Public WithEvents Skip_notimesteps_UpDown As System.Windows.Forms.Label
    Public WithEvents Param2_To As System.Windows.Forms.ComboBox
    Public WithEvents Param2_From As System.Windows.Forms.ComboBox
    Public WithEvents Param1_To As System.Windows.Forms.ComboBox
    Public WithEvents Param1_From As System.Windows.Forms.ComboBox
    Public WithEvents Time_To As System.Windows.Forms.ComboBox
    Public WithEvents Time_From As System.Windows.Forms.ComboBox
    Public WithEvents Val_Conversion2 As System.Windows.Forms.Label
    Public WithEvents Val_Conversion1 As System.Windows.Forms.Label
    Public WithEvents Time_Label As System.Windows.Forms.Label
    Public WithEvents To_Label As System.Windows.Forms.Label
    Public WithEvents From_Label As System.Windows.Forms.Label
    Public WithEvents Unit_Conversion As System.Windows.Forms.GroupBox
    Public WithEvents UserFormat As System.Windows.Forms.ComboBox
    Public WithEvents UserSheetName As System.Windows.Forms.ComboBox
    Public WithEvents Last_Orbit_Label As System.Windows.Forms.Label
    Public WithEvents Timestep_List_Label As System.Windows.Forms.Label
    Public WithEvents lblUserFormat As System.Windows.Forms.Label
    Public WithEvents lblUserSheetName As System.Windows.Forms.Label
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timestep_List As System.Windows.Forms.ListBox
    Friend WithEvents Last_Orbit_Definition As System.Windows.Forms.ListBox
#End Region 
End Class
End Namespace
