Namespace TARP
Partial Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpTable_Properties))
        Me.Sheets_NonMulti2 = New System.Windows.Forms.ListBox()
        Me.Parameters2 = New System.Windows.Forms.ListBox()
        Me.Timesteps2 = New System.Windows.Forms.ListBox()
        Me.Sheets_NonMulti1 = New System.Windows.Forms.ListBox()
        Me.Timesteps1 = New System.Windows.Forms.ListBox()
        Me.Operation_List = New System.Windows.Forms.ListBox()
        Me.Sheets_Multi1 = New System.Windows.Forms.ListBox()
        Me.Parameters1 = New System.Windows.Forms.ListBox()
        Me.Sheets_Multi2 = New System.Windows.Forms.ListBox()
        Me.Limits1 = New System.Windows.Forms.ListBox()
        Me.Limits2 = New System.Windows.Forms.ListBox()
        Me.Predefined_Table_List = New System.Windows.Forms.ListBox()
        Me.Apply_to_All = New System.Windows.Forms.Button()
        Me.Clear = New System.Windows.Forms.Button()
        Me.Formatting_Options = New System.Windows.Forms.GroupBox()
        Me.UseNodeSheetRowFormat = New System.Windows.Forms.CheckBox()
        Me.GroupSubHeadingsAtLeft = New System.Windows.Forms.CheckBox()
        Me.Data_Format = New System.Windows.Forms.ComboBox()
        Me.Repeat_Headers = New System.Windows.Forms.CheckBox()
        Me.Format_Borders = New System.Windows.Forms.CheckBox()
        Me.Conditionals_Are_Bold = New System.Windows.Forms.CheckBox()
        Me.Sheets_On_Top = New System.Windows.Forms.CheckBox()
        Me.Data_Format_Label = New System.Windows.Forms.Label()
        Me.Sheet_Name = New System.Windows.Forms.TextBox()
        Me.Data_Available = New System.Windows.Forms.GroupBox()
        Me.Add_To_Table = New System.Windows.Forms.Button()
        Me.Sheets_Label1 = New System.Windows.Forms.Label()
        Me.Parameters_Label2 = New System.Windows.Forms.Label()
        Me.Timesteps_Label2 = New System.Windows.Forms.Label()
        Me.Timesteps_Label1 = New System.Windows.Forms.Label()
        Me.Operation_Label = New System.Windows.Forms.Label()
        Me.Sheets_Label2 = New System.Windows.Forms.Label()
        Me.Parameters_Label1 = New System.Windows.Forms.Label()
        Me.Predefined_Tables = New System.Windows.Forms.GroupBox()
        Me.PredefinedTableSample = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PreDefined_Table_Label = New System.Windows.Forms.Label()
        Me.Conditional_Frame = New System.Windows.Forms.GroupBox()
        Me.PasteFormatting = New System.Windows.Forms.Button()
        Me.CopyFormatting = New System.Windows.Forms.Button()
        Me.Condition3_BackColor = New System.Windows.Forms.ComboBox()
        Me.Condition3_ForeColor = New System.Windows.Forms.ComboBox()
        Me.Condition2_BackColor = New System.Windows.Forms.ComboBox()
        Me.Condition2_ForeColor = New System.Windows.Forms.ComboBox()
        Me.Condition1_BackColor = New System.Windows.Forms.ComboBox()
        Me.Condition1_ForeColor = New System.Windows.Forms.ComboBox()
        Me.Condition3_Margin = New System.Windows.Forms.TextBox()
        Me.Condition3_Limit = New System.Windows.Forms.ComboBox()
        Me.Condition2_Margin = New System.Windows.Forms.TextBox()
        Me.Condition2_Limit = New System.Windows.Forms.ComboBox()
        Me.Condition3_Compare = New System.Windows.Forms.ComboBox()
        Me.Condition2_Compare = New System.Windows.Forms.ComboBox()
        Me.Condition1_Compare = New System.Windows.Forms.ComboBox()
        Me.Condition1_Limit = New System.Windows.Forms.ComboBox()
        Me.Condition1_Margin = New System.Windows.Forms.TextBox()
        Me.Condition3_Than = New System.Windows.Forms.Label()
        Me.Condition3_If = New System.Windows.Forms.Label()
        Me.Condition3_Make = New System.Windows.Forms.Label()
        Me.Condition3_PlusMinus = New System.Windows.Forms.Label()
        Me.Condition3_Background = New System.Windows.Forms.Label()
        Me.Condition3 = New System.Windows.Forms.Label()
        Me.Condition2_Than = New System.Windows.Forms.Label()
        Me.Condition2_If = New System.Windows.Forms.Label()
        Me.Condition2_Make = New System.Windows.Forms.Label()
        Me.Condition2_PlusMinus = New System.Windows.Forms.Label()
        Me.Condition2_Background = New System.Windows.Forms.Label()
        Me.Condition2 = New System.Windows.Forms.Label()
        Me.Condition1_If = New System.Windows.Forms.Label()
        Me.Condition1_Than = New System.Windows.Forms.Label()
        Me.Condition1_PlusMinus = New System.Windows.Forms.Label()
        Me.Condition1_Background = New System.Windows.Forms.Label()
        Me.Condition1 = New System.Windows.Forms.Label()
        Me.Condition1_Make = New System.Windows.Forms.Label()
        Me.Sheet_Name_Label = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.PopActions = New System.Windows.Forms.MenuItem()
        Me.switch_mode = New System.Windows.Forms.MenuItem()
        Me.shift_mode = New System.Windows.Forms.MenuItem()
        Me.divider1 = New System.Windows.Forms.MenuItem()
        Me.insert_mode = New System.Windows.Forms.MenuItem()
        Me.divider2 = New System.Windows.Forms.MenuItem()
        Me.Delete = New System.Windows.Forms.MenuItem()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.Table_Preview = New System.Windows.Forms.DataGridView()
        Me.TextColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.IgnoreRedundant8 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant7 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant6 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant5 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant4 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant3 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant2 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundant1 = New System.Windows.Forms.CheckBox()
        Me.IgnoreRedundantLabel = New System.Windows.Forms.Label()
        Me.IgnoreHeaterLabel = New System.Windows.Forms.Label()
        Me.Ignore_Limit_Number = New System.Windows.Forms.ComboBox()
        Me.Global_BackColor_8 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_8 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_8 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_8 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_8 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Global_BackColor_4 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_4 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_4 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_4 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_4 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Global_BackColor_7 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_7 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_7 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_7 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_7 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Global_BackColor_3 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_3 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_3 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_3 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_3 = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Global_BackColor_6 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_6 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_6 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_6 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_6 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Global_BackColor_2 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_2 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_2 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_2 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Global_BackColor_5 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_5 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_5 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_5 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_5 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbl_IfValueIs2 = New System.Windows.Forms.Label()
        Me.lbl_Than2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl_Background2 = New System.Windows.Forms.Label()
        Me.lbl_MakeText2 = New System.Windows.Forms.Label()
        Me.Global_BackColor_1 = New System.Windows.Forms.ComboBox()
        Me.Global_ForeColor_1 = New System.Windows.Forms.ComboBox()
        Me.Global_Compare_1 = New System.Windows.Forms.ComboBox()
        Me.Global_Limit_1 = New System.Windows.Forms.ComboBox()
        Me.Global_Margin_1 = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.lbl_IfValueIs1 = New System.Windows.Forms.Label()
        Me.lbl_Than1 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.lbl_Background1 = New System.Windows.Forms.Label()
        Me.lbl_MakeText1 = New System.Windows.Forms.Label()
        Me.Formatting_Options.SuspendLayout
        Me.Data_Available.SuspendLayout
        Me.Predefined_Tables.SuspendLayout
        CType(Me.PredefinedTableSample,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Conditional_Frame.SuspendLayout
        CType(Me.Table_Preview,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GroupBox1.SuspendLayout
        Me.SuspendLayout
        '
        'Sheets_NonMulti2
        '
        Me.Sheets_NonMulti2.BackColor = System.Drawing.SystemColors.Window
        Me.Sheets_NonMulti2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_NonMulti2.Enabled = false
        Me.Sheets_NonMulti2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_NonMulti2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sheets_NonMulti2.Location = New System.Drawing.Point(518, 41)
        Me.Sheets_NonMulti2.Name = "Sheets_NonMulti2"
        Me.Sheets_NonMulti2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_NonMulti2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Sheets_NonMulti2.Size = New System.Drawing.Size(205, 82)
        Me.Sheets_NonMulti2.TabIndex = 16
        '
        'Parameters2
        '
        Me.Parameters2.BackColor = System.Drawing.SystemColors.Window
        Me.Parameters2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Parameters2.Enabled = false
        Me.Parameters2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Parameters2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Parameters2.Items.AddRange(New Object() {"Min", "Avg", "Max", "SS", "Timestep"})
        Me.Parameters2.Location = New System.Drawing.Point(729, 42)
        Me.Parameters2.Name = "Parameters2"
        Me.Parameters2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Parameters2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Parameters2.Size = New System.Drawing.Size(88, 82)
        Me.Parameters2.TabIndex = 18
        '
        'Timesteps2
        '
        Me.Timesteps2.BackColor = System.Drawing.SystemColors.Window
        Me.Timesteps2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Timesteps2.Enabled = false
        Me.Timesteps2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Timesteps2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Timesteps2.Location = New System.Drawing.Point(823, 42)
        Me.Timesteps2.Name = "Timesteps2"
        Me.Timesteps2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Timesteps2.Size = New System.Drawing.Size(82, 82)
        Me.Timesteps2.TabIndex = 20
        '
        'Sheets_NonMulti1
        '
        Me.Sheets_NonMulti1.BackColor = System.Drawing.SystemColors.Window
        Me.Sheets_NonMulti1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_NonMulti1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_NonMulti1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sheets_NonMulti1.Location = New System.Drawing.Point(6, 41)
        Me.Sheets_NonMulti1.Name = "Sheets_NonMulti1"
        Me.Sheets_NonMulti1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_NonMulti1.Size = New System.Drawing.Size(215, 82)
        Me.Sheets_NonMulti1.TabIndex = 10
        '
        'Timesteps1
        '
        Me.Timesteps1.BackColor = System.Drawing.SystemColors.Window
        Me.Timesteps1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Timesteps1.Enabled = false
        Me.Timesteps1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Timesteps1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Timesteps1.Location = New System.Drawing.Point(321, 42)
        Me.Timesteps1.Name = "Timesteps1"
        Me.Timesteps1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Timesteps1.Size = New System.Drawing.Size(82, 82)
        Me.Timesteps1.TabIndex = 14
        '
        'Operation_List
        '
        Me.Operation_List.BackColor = System.Drawing.SystemColors.Window
        Me.Operation_List.Cursor = System.Windows.Forms.Cursors.Default
        Me.Operation_List.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Operation_List.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Operation_List.Items.AddRange(New Object() {"Value", "Difference", "Min of Sheets", "Max of Sheets"})
        Me.Operation_List.Location = New System.Drawing.Point(411, 41)
        Me.Operation_List.Name = "Operation_List"
        Me.Operation_List.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Operation_List.Size = New System.Drawing.Size(100, 69)
        Me.Operation_List.TabIndex = 8
        '
        'Sheets_Multi1
        '
        Me.Sheets_Multi1.BackColor = System.Drawing.SystemColors.Window
        Me.Sheets_Multi1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_Multi1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_Multi1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sheets_Multi1.Location = New System.Drawing.Point(13, 41)
        Me.Sheets_Multi1.Name = "Sheets_Multi1"
        Me.Sheets_Multi1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_Multi1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Sheets_Multi1.Size = New System.Drawing.Size(208, 82)
        Me.Sheets_Multi1.TabIndex = 10
        Me.Sheets_Multi1.Visible = false
        '
        'Parameters1
        '
        Me.Parameters1.BackColor = System.Drawing.SystemColors.Window
        Me.Parameters1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Parameters1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Parameters1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Parameters1.Location = New System.Drawing.Point(227, 41)
        Me.Parameters1.Name = "Parameters1"
        Me.Parameters1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Parameters1.Size = New System.Drawing.Size(88, 82)
        Me.Parameters1.TabIndex = 12
        '
        'Sheets_Multi2
        '
        Me.Sheets_Multi2.BackColor = System.Drawing.SystemColors.Window
        Me.Sheets_Multi2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_Multi2.Enabled = false
        Me.Sheets_Multi2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_Multi2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sheets_Multi2.Location = New System.Drawing.Point(518, 41)
        Me.Sheets_Multi2.Name = "Sheets_Multi2"
        Me.Sheets_Multi2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_Multi2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Sheets_Multi2.Size = New System.Drawing.Size(205, 82)
        Me.Sheets_Multi2.TabIndex = 16
        Me.Sheets_Multi2.Visible = false
        '
        'Limits1
        '
        Me.Limits1.BackColor = System.Drawing.SystemColors.Window
        Me.Limits1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Limits1.Enabled = false
        Me.Limits1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Limits1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Limits1.Location = New System.Drawing.Point(321, 41)
        Me.Limits1.Name = "Limits1"
        Me.Limits1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Limits1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Limits1.Size = New System.Drawing.Size(82, 82)
        Me.Limits1.TabIndex = 14
        '
        'Limits2
        '
        Me.Limits2.BackColor = System.Drawing.SystemColors.Window
        Me.Limits2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Limits2.Enabled = false
        Me.Limits2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Limits2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Limits2.Location = New System.Drawing.Point(823, 41)
        Me.Limits2.Name = "Limits2"
        Me.Limits2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Limits2.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Limits2.Size = New System.Drawing.Size(82, 82)
        Me.Limits2.TabIndex = 20
        '
        'Predefined_Table_List
        '
        Me.Predefined_Table_List.BackColor = System.Drawing.SystemColors.Window
        Me.Predefined_Table_List.Cursor = System.Windows.Forms.Cursors.Default
        Me.Predefined_Table_List.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Predefined_Table_List.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Predefined_Table_List.ItemHeight = 14
        Me.Predefined_Table_List.Items.AddRange(New Object() {"Multiple Cases (Min, Avg, Max)", "Multiple Cases (Min, Max)", "Compare Outputs (Min, Avg, Max)", "Compare Outputs (Min, Max)", "Compare with Deltas (Min)", "Compare with Deltas (Avg)", "Compare with Deltas (Max)", "Compare with Deltas (SS)"})
        Me.Predefined_Table_List.Location = New System.Drawing.Point(7, 21)
        Me.Predefined_Table_List.Name = "Predefined_Table_List"
        Me.Predefined_Table_List.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Predefined_Table_List.Size = New System.Drawing.Size(180, 144)
        Me.Predefined_Table_List.TabIndex = 30
        '
        'Apply_to_All
        '
        Me.Apply_to_All.BackColor = System.Drawing.SystemColors.Control
        Me.Apply_to_All.Cursor = System.Windows.Forms.Cursors.Default
        Me.Apply_to_All.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Apply_to_All.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Apply_to_All.Location = New System.Drawing.Point(476, 8)
        Me.Apply_to_All.Name = "Apply_to_All"
        Me.Apply_to_All.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Apply_to_All.Size = New System.Drawing.Size(113, 25)
        Me.Apply_to_All.TabIndex = 3
        Me.Apply_to_All.Text = "&Apply to All Tables"
        Me.Apply_to_All.UseVisualStyleBackColor = false
        '
        'Clear
        '
        Me.Clear.BackColor = System.Drawing.SystemColors.Control
        Me.Clear.Cursor = System.Windows.Forms.Cursors.Default
        Me.Clear.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Clear.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Clear.Location = New System.Drawing.Point(362, 8)
        Me.Clear.Name = "Clear"
        Me.Clear.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Clear.Size = New System.Drawing.Size(107, 25)
        Me.Clear.TabIndex = 2
        Me.Clear.Text = "&Clear Table"
        Me.Clear.UseVisualStyleBackColor = false
        '
        'Formatting_Options
        '
        Me.Formatting_Options.BackColor = System.Drawing.SystemColors.Control
        Me.Formatting_Options.Controls.Add(Me.UseNodeSheetRowFormat)
        Me.Formatting_Options.Controls.Add(Me.GroupSubHeadingsAtLeft)
        Me.Formatting_Options.Controls.Add(Me.Data_Format)
        Me.Formatting_Options.Controls.Add(Me.Repeat_Headers)
        Me.Formatting_Options.Controls.Add(Me.Format_Borders)
        Me.Formatting_Options.Controls.Add(Me.Conditionals_Are_Bold)
        Me.Formatting_Options.Controls.Add(Me.Sheets_On_Top)
        Me.Formatting_Options.Controls.Add(Me.Data_Format_Label)
        Me.Formatting_Options.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Formatting_Options.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Formatting_Options.Location = New System.Drawing.Point(13, 176)
        Me.Formatting_Options.Name = "Formatting_Options"
        Me.Formatting_Options.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Formatting_Options.Size = New System.Drawing.Size(218, 170)
        Me.Formatting_Options.TabIndex = 22
        Me.Formatting_Options.TabStop = false
        Me.Formatting_Options.Text = "Formatting Options"
        '
        'UseNodeSheetRowFormat
        '
        Me.UseNodeSheetRowFormat.BackColor = System.Drawing.SystemColors.Control
        Me.UseNodeSheetRowFormat.Checked = true
        Me.UseNodeSheetRowFormat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.UseNodeSheetRowFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.UseNodeSheetRowFormat.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.UseNodeSheetRowFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UseNodeSheetRowFormat.Location = New System.Drawing.Point(8, 147)
        Me.UseNodeSheetRowFormat.Name = "UseNodeSheetRowFormat"
        Me.UseNodeSheetRowFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UseNodeSheetRowFormat.Size = New System.Drawing.Size(205, 17)
        Me.UseNodeSheetRowFormat.TabIndex = 30
        Me.UseNodeSheetRowFormat.Text = "Use Node+Sheet Row Format"
        Me.UseNodeSheetRowFormat.UseVisualStyleBackColor = false
        '
        'GroupSubHeadingsAtLeft
        '
        Me.GroupSubHeadingsAtLeft.BackColor = System.Drawing.SystemColors.Control
        Me.GroupSubHeadingsAtLeft.Checked = true
        Me.GroupSubHeadingsAtLeft.CheckState = System.Windows.Forms.CheckState.Checked
        Me.GroupSubHeadingsAtLeft.Cursor = System.Windows.Forms.Cursors.Default
        Me.GroupSubHeadingsAtLeft.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.GroupSubHeadingsAtLeft.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupSubHeadingsAtLeft.Location = New System.Drawing.Point(8, 126)
        Me.GroupSubHeadingsAtLeft.Name = "GroupSubHeadingsAtLeft"
        Me.GroupSubHeadingsAtLeft.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupSubHeadingsAtLeft.Size = New System.Drawing.Size(205, 17)
        Me.GroupSubHeadingsAtLeft.TabIndex = 29
        Me.GroupSubHeadingsAtLeft.Text = "Group SubHeadings At Left"
        Me.GroupSubHeadingsAtLeft.UseVisualStyleBackColor = false
        '
        'Data_Format
        '
        Me.Data_Format.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Data_Format.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Data_Format.Items.AddRange(New Object() {"0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000", "0.0E+00", "0.00E+00", "0.000E+00", "0.0000E+00", "0.00000E+00", "0.000000E+00"})
        Me.Data_Format.Location = New System.Drawing.Point(93, 22)
        Me.Data_Format.Name = "Data_Format"
        Me.Data_Format.Size = New System.Drawing.Size(120, 23)
        Me.Data_Format.TabIndex = 24
        '
        'Repeat_Headers
        '
        Me.Repeat_Headers.BackColor = System.Drawing.SystemColors.Control
        Me.Repeat_Headers.Checked = true
        Me.Repeat_Headers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Repeat_Headers.Cursor = System.Windows.Forms.Cursors.Default
        Me.Repeat_Headers.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Repeat_Headers.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Repeat_Headers.Location = New System.Drawing.Point(8, 50)
        Me.Repeat_Headers.Name = "Repeat_Headers"
        Me.Repeat_Headers.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Repeat_Headers.Size = New System.Drawing.Size(205, 17)
        Me.Repeat_Headers.TabIndex = 25
        Me.Repeat_Headers.Text = "&Repeat Header on each Page"
        Me.Repeat_Headers.UseVisualStyleBackColor = false
        '
        'Format_Borders
        '
        Me.Format_Borders.BackColor = System.Drawing.SystemColors.Control
        Me.Format_Borders.Checked = true
        Me.Format_Borders.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Format_Borders.Cursor = System.Windows.Forms.Cursors.Default
        Me.Format_Borders.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Format_Borders.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Format_Borders.Location = New System.Drawing.Point(8, 87)
        Me.Format_Borders.Name = "Format_Borders"
        Me.Format_Borders.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Format_Borders.Size = New System.Drawing.Size(205, 17)
        Me.Format_Borders.TabIndex = 27
        Me.Format_Borders.Text = "Automatically Format &Borders"
        Me.Format_Borders.UseVisualStyleBackColor = false
        '
        'Conditionals_Are_Bold
        '
        Me.Conditionals_Are_Bold.BackColor = System.Drawing.SystemColors.Control
        Me.Conditionals_Are_Bold.Checked = true
        Me.Conditionals_Are_Bold.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Conditionals_Are_Bold.Cursor = System.Windows.Forms.Cursors.Default
        Me.Conditionals_Are_Bold.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Conditionals_Are_Bold.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Conditionals_Are_Bold.Location = New System.Drawing.Point(8, 106)
        Me.Conditionals_Are_Bold.Name = "Conditionals_Are_Bold"
        Me.Conditionals_Are_Bold.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Conditionals_Are_Bold.Size = New System.Drawing.Size(205, 17)
        Me.Conditionals_Are_Bold.TabIndex = 28
        Me.Conditionals_Are_Bold.Text = "Conditional &Formats are Bold"
        Me.Conditionals_Are_Bold.UseVisualStyleBackColor = false
        '
        'Sheets_On_Top
        '
        Me.Sheets_On_Top.BackColor = System.Drawing.SystemColors.Control
        Me.Sheets_On_Top.Checked = true
        Me.Sheets_On_Top.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Sheets_On_Top.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_On_Top.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_On_Top.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Sheets_On_Top.Location = New System.Drawing.Point(8, 69)
        Me.Sheets_On_Top.Name = "Sheets_On_Top"
        Me.Sheets_On_Top.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_On_Top.Size = New System.Drawing.Size(205, 16)
        Me.Sheets_On_Top.TabIndex = 26
        Me.Sheets_On_Top.Text = "Sh&eets on Top/Params on Bot"
        Me.Sheets_On_Top.UseVisualStyleBackColor = false
        '
        'Data_Format_Label
        '
        Me.Data_Format_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Data_Format_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Data_Format_Label.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Data_Format_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Data_Format_Label.Location = New System.Drawing.Point(8, 28)
        Me.Data_Format_Label.Name = "Data_Format_Label"
        Me.Data_Format_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_Format_Label.Size = New System.Drawing.Size(85, 17)
        Me.Data_Format_Label.TabIndex = 23
        Me.Data_Format_Label.Text = "Data F&ormat:"
        '
        'Sheet_Name
        '
        Me.Sheet_Name.AcceptsReturn = true
        Me.Sheet_Name.BackColor = System.Drawing.SystemColors.Window
        Me.Sheet_Name.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Sheet_Name.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheet_Name.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sheet_Name.Location = New System.Drawing.Point(80, 9)
        Me.Sheet_Name.MaxLength = 0
        Me.Sheet_Name.Name = "Sheet_Name"
        Me.Sheet_Name.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheet_Name.Size = New System.Drawing.Size(185, 20)
        Me.Sheet_Name.TabIndex = 1
        '
        'Data_Available
        '
        Me.Data_Available.BackColor = System.Drawing.SystemColors.Control
        Me.Data_Available.Controls.Add(Me.Add_To_Table)
        Me.Data_Available.Controls.Add(Me.Parameters2)
        Me.Data_Available.Controls.Add(Me.Timesteps2)
        Me.Data_Available.Controls.Add(Me.Timesteps1)
        Me.Data_Available.Controls.Add(Me.Operation_List)
        Me.Data_Available.Controls.Add(Me.Parameters1)
        Me.Data_Available.Controls.Add(Me.Limits1)
        Me.Data_Available.Controls.Add(Me.Limits2)
        Me.Data_Available.Controls.Add(Me.Sheets_NonMulti2)
        Me.Data_Available.Controls.Add(Me.Sheets_NonMulti1)
        Me.Data_Available.Controls.Add(Me.Sheets_Multi1)
        Me.Data_Available.Controls.Add(Me.Sheets_Multi2)
        Me.Data_Available.Controls.Add(Me.Sheets_Label1)
        Me.Data_Available.Controls.Add(Me.Parameters_Label2)
        Me.Data_Available.Controls.Add(Me.Timesteps_Label2)
        Me.Data_Available.Controls.Add(Me.Timesteps_Label1)
        Me.Data_Available.Controls.Add(Me.Operation_Label)
        Me.Data_Available.Controls.Add(Me.Sheets_Label2)
        Me.Data_Available.Controls.Add(Me.Parameters_Label1)
        Me.Data_Available.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Data_Available.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Data_Available.Location = New System.Drawing.Point(13, 40)
        Me.Data_Available.Name = "Data_Available"
        Me.Data_Available.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_Available.Size = New System.Drawing.Size(912, 129)
        Me.Data_Available.TabIndex = 6
        Me.Data_Available.TabStop = false
        Me.Data_Available.Text = "Data Available"
        '
        'Add_To_Table
        '
        Me.Add_To_Table.BackColor = System.Drawing.SystemColors.Control
        Me.Add_To_Table.Cursor = System.Windows.Forms.Cursors.Default
        Me.Add_To_Table.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Add_To_Table.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Add_To_Table.Location = New System.Drawing.Point(411, 106)
        Me.Add_To_Table.Name = "Add_To_Table"
        Me.Add_To_Table.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Add_To_Table.Size = New System.Drawing.Size(100, 20)
        Me.Add_To_Table.TabIndex = 21
        Me.Add_To_Table.Text = "Add to Table"
        Me.Add_To_Table.UseVisualStyleBackColor = false
        '
        'Sheets_Label1
        '
        Me.Sheets_Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Sheets_Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Sheets_Label1.Location = New System.Drawing.Point(13, 26)
        Me.Sheets_Label1.Name = "Sheets_Label1"
        Me.Sheets_Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_Label1.Size = New System.Drawing.Size(208, 17)
        Me.Sheets_Label1.TabIndex = 9
        Me.Sheets_Label1.Text = "&Sheet 1"
        Me.Sheets_Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Parameters_Label2
        '
        Me.Parameters_Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Parameters_Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Parameters_Label2.Enabled = false
        Me.Parameters_Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Parameters_Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Parameters_Label2.Location = New System.Drawing.Point(729, 26)
        Me.Parameters_Label2.Name = "Parameters_Label2"
        Me.Parameters_Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Parameters_Label2.Size = New System.Drawing.Size(88, 17)
        Me.Parameters_Label2.TabIndex = 17
        Me.Parameters_Label2.Text = "Parameter 2"
        Me.Parameters_Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Timesteps_Label2
        '
        Me.Timesteps_Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Timesteps_Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Timesteps_Label2.Enabled = false
        Me.Timesteps_Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Timesteps_Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Timesteps_Label2.Location = New System.Drawing.Point(823, 26)
        Me.Timesteps_Label2.Name = "Timesteps_Label2"
        Me.Timesteps_Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Timesteps_Label2.Size = New System.Drawing.Size(80, 17)
        Me.Timesteps_Label2.TabIndex = 19
        Me.Timesteps_Label2.Text = "Timesteps 2"
        Me.Timesteps_Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Timesteps_Label1
        '
        Me.Timesteps_Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Timesteps_Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Timesteps_Label1.Enabled = false
        Me.Timesteps_Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Timesteps_Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Timesteps_Label1.Location = New System.Drawing.Point(321, 26)
        Me.Timesteps_Label1.Name = "Timesteps_Label1"
        Me.Timesteps_Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Timesteps_Label1.Size = New System.Drawing.Size(80, 17)
        Me.Timesteps_Label1.TabIndex = 13
        Me.Timesteps_Label1.Text = "&Timesteps 1"
        Me.Timesteps_Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Operation_Label
        '
        Me.Operation_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Operation_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Operation_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Operation_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Operation_Label.Location = New System.Drawing.Point(410, 26)
        Me.Operation_Label.Name = "Operation_Label"
        Me.Operation_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Operation_Label.Size = New System.Drawing.Size(100, 17)
        Me.Operation_Label.TabIndex = 7
        Me.Operation_Label.Text = "Operation"
        Me.Operation_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Sheets_Label2
        '
        Me.Sheets_Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Sheets_Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheets_Label2.Enabled = false
        Me.Sheets_Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheets_Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Sheets_Label2.Location = New System.Drawing.Point(519, 26)
        Me.Sheets_Label2.Name = "Sheets_Label2"
        Me.Sheets_Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheets_Label2.Size = New System.Drawing.Size(202, 17)
        Me.Sheets_Label2.TabIndex = 15
        Me.Sheets_Label2.Text = "Sheet 2"
        Me.Sheets_Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Parameters_Label1
        '
        Me.Parameters_Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Parameters_Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Parameters_Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Parameters_Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Parameters_Label1.Location = New System.Drawing.Point(227, 26)
        Me.Parameters_Label1.Name = "Parameters_Label1"
        Me.Parameters_Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Parameters_Label1.Size = New System.Drawing.Size(88, 17)
        Me.Parameters_Label1.TabIndex = 11
        Me.Parameters_Label1.Text = "&Parameter 1"
        Me.Parameters_Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Predefined_Tables
        '
        Me.Predefined_Tables.BackColor = System.Drawing.SystemColors.Control
        Me.Predefined_Tables.Controls.Add(Me.PredefinedTableSample)
        Me.Predefined_Tables.Controls.Add(Me.Predefined_Table_List)
        Me.Predefined_Tables.Controls.Add(Me.PreDefined_Table_Label)
        Me.Predefined_Tables.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Predefined_Tables.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Predefined_Tables.Location = New System.Drawing.Point(240, 176)
        Me.Predefined_Tables.Name = "Predefined_Tables"
        Me.Predefined_Tables.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Predefined_Tables.Size = New System.Drawing.Size(685, 170)
        Me.Predefined_Tables.TabIndex = 29
        Me.Predefined_Tables.TabStop = false
        Me.Predefined_Tables.Text = "Pre-Defined Table St&yles"
        '
        'PredefinedTableSample
        '
        Me.PredefinedTableSample.AllowUserToAddRows = false
        Me.PredefinedTableSample.AllowUserToDeleteRows = false
        Me.PredefinedTableSample.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PredefinedTableSample.ColumnHeadersVisible = false
        Me.PredefinedTableSample.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column2, Me.Column3, Me.Column4})
        Me.PredefinedTableSample.Location = New System.Drawing.Point(205, 35)
        Me.PredefinedTableSample.Name = "PredefinedTableSample"
        Me.PredefinedTableSample.ReadOnly = true
        Me.PredefinedTableSample.RowHeadersVisible = false
        Me.PredefinedTableSample.Size = New System.Drawing.Size(469, 129)
        Me.PredefinedTableSample.TabIndex = 32
        '
        'Column1
        '
        Me.Column1.HeaderText = ""
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = true
        '
        'Column2
        '
        Me.Column2.HeaderText = ""
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = true
        '
        'Column3
        '
        Me.Column3.HeaderText = ""
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = true
        '
        'Column4
        '
        Me.Column4.HeaderText = ""
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = true
        '
        'PreDefined_Table_Label
        '
        Me.PreDefined_Table_Label.BackColor = System.Drawing.SystemColors.Control
        Me.PreDefined_Table_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.PreDefined_Table_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.PreDefined_Table_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PreDefined_Table_Label.Location = New System.Drawing.Point(206, 11)
        Me.PreDefined_Table_Label.Name = "PreDefined_Table_Label"
        Me.PreDefined_Table_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PreDefined_Table_Label.Size = New System.Drawing.Size(468, 22)
        Me.PreDefined_Table_Label.TabIndex = 31
        Me.PreDefined_Table_Label.Text = "Pre-Defined Table Sample"
        Me.PreDefined_Table_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Conditional_Frame
        '
        Me.Conditional_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Conditional_Frame.Controls.Add(Me.PasteFormatting)
        Me.Conditional_Frame.Controls.Add(Me.CopyFormatting)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_BackColor)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_ForeColor)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_BackColor)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_ForeColor)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_BackColor)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_ForeColor)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_Margin)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_Limit)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_Margin)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_Limit)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_Compare)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_Compare)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_Compare)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_Limit)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_Margin)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_Than)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_If)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_Make)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_PlusMinus)
        Me.Conditional_Frame.Controls.Add(Me.Condition3_Background)
        Me.Conditional_Frame.Controls.Add(Me.Condition3)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_Than)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_If)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_Make)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_PlusMinus)
        Me.Conditional_Frame.Controls.Add(Me.Condition2_Background)
        Me.Conditional_Frame.Controls.Add(Me.Condition2)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_If)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_Than)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_PlusMinus)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_Background)
        Me.Conditional_Frame.Controls.Add(Me.Condition1)
        Me.Conditional_Frame.Controls.Add(Me.Condition1_Make)
        Me.Conditional_Frame.Enabled = false
        Me.Conditional_Frame.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Conditional_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Conditional_Frame.Location = New System.Drawing.Point(13, 525)
        Me.Conditional_Frame.Name = "Conditional_Frame"
        Me.Conditional_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Conditional_Frame.Size = New System.Drawing.Size(912, 93)
        Me.Conditional_Frame.TabIndex = 33
        Me.Conditional_Frame.TabStop = false
        Me.Conditional_Frame.Text = "Local Conditional Formatting Options"
        '
        'PasteFormatting
        '
        Me.PasteFormatting.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.PasteFormatting.Location = New System.Drawing.Point(802, -1)
        Me.PasteFormatting.Name = "PasteFormatting"
        Me.PasteFormatting.Size = New System.Drawing.Size(104, 22)
        Me.PasteFormatting.TabIndex = 68
        Me.PasteFormatting.Text = "Paste Formatting"
        '
        'CopyFormatting
        '
        Me.CopyFormatting.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.CopyFormatting.Location = New System.Drawing.Point(698, -1)
        Me.CopyFormatting.Name = "CopyFormatting"
        Me.CopyFormatting.Size = New System.Drawing.Size(104, 22)
        Me.CopyFormatting.TabIndex = 67
        Me.CopyFormatting.Text = "Copy Formatting"
        '
        'Condition3_BackColor
        '
        Me.Condition3_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Condition3_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition3_BackColor.Enabled = false
        Me.Condition3_BackColor.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_BackColor.Location = New System.Drawing.Point(732, 47)
        Me.Condition3_BackColor.Name = "Condition3_BackColor"
        Me.Condition3_BackColor.Size = New System.Drawing.Size(170, 22)
        Me.Condition3_BackColor.TabIndex = 60
        '
        'Condition3_ForeColor
        '
        Me.Condition3_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Condition3_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition3_ForeColor.Enabled = false
        Me.Condition3_ForeColor.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_ForeColor.Location = New System.Drawing.Point(732, 27)
        Me.Condition3_ForeColor.Name = "Condition3_ForeColor"
        Me.Condition3_ForeColor.Size = New System.Drawing.Size(170, 22)
        Me.Condition3_ForeColor.TabIndex = 58
        '
        'Condition2_BackColor
        '
        Me.Condition2_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Condition2_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition2_BackColor.Enabled = false
        Me.Condition2_BackColor.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_BackColor.Location = New System.Drawing.Point(427, 48)
        Me.Condition2_BackColor.Name = "Condition2_BackColor"
        Me.Condition2_BackColor.Size = New System.Drawing.Size(170, 22)
        Me.Condition2_BackColor.TabIndex = 49
        '
        'Condition2_ForeColor
        '
        Me.Condition2_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Condition2_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition2_ForeColor.Enabled = false
        Me.Condition2_ForeColor.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_ForeColor.Location = New System.Drawing.Point(427, 28)
        Me.Condition2_ForeColor.Name = "Condition2_ForeColor"
        Me.Condition2_ForeColor.Size = New System.Drawing.Size(170, 22)
        Me.Condition2_ForeColor.TabIndex = 47
        '
        'Condition1_BackColor
        '
        Me.Condition1_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Condition1_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition1_BackColor.Enabled = false
        Me.Condition1_BackColor.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_BackColor.Location = New System.Drawing.Point(127, 48)
        Me.Condition1_BackColor.Name = "Condition1_BackColor"
        Me.Condition1_BackColor.Size = New System.Drawing.Size(170, 22)
        Me.Condition1_BackColor.TabIndex = 38
        '
        'Condition1_ForeColor
        '
        Me.Condition1_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Condition1_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition1_ForeColor.Enabled = false
        Me.Condition1_ForeColor.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_ForeColor.Location = New System.Drawing.Point(127, 28)
        Me.Condition1_ForeColor.Name = "Condition1_ForeColor"
        Me.Condition1_ForeColor.Size = New System.Drawing.Size(170, 22)
        Me.Condition1_ForeColor.TabIndex = 36
        '
        'Condition3_Margin
        '
        Me.Condition3_Margin.AcceptsReturn = true
        Me.Condition3_Margin.BackColor = System.Drawing.SystemColors.Window
        Me.Condition3_Margin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Condition3_Margin.Enabled = false
        Me.Condition3_Margin.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_Margin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition3_Margin.Location = New System.Drawing.Point(881, 68)
        Me.Condition3_Margin.MaxLength = 0
        Me.Condition3_Margin.Name = "Condition3_Margin"
        Me.Condition3_Margin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_Margin.Size = New System.Drawing.Size(21, 20)
        Me.Condition3_Margin.TabIndex = 66
        Me.Condition3_Margin.Text = "0"
        Me.Condition3_Margin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Condition3_Limit
        '
        Me.Condition3_Limit.BackColor = System.Drawing.SystemColors.Window
        Me.Condition3_Limit.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_Limit.Enabled = false
        Me.Condition3_Limit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_Limit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition3_Limit.Location = New System.Drawing.Point(732, 68)
        Me.Condition3_Limit.Name = "Condition3_Limit"
        Me.Condition3_Limit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_Limit.Size = New System.Drawing.Size(134, 22)
        Me.Condition3_Limit.TabIndex = 64
        '
        'Condition2_Margin
        '
        Me.Condition2_Margin.AcceptsReturn = true
        Me.Condition2_Margin.BackColor = System.Drawing.SystemColors.Window
        Me.Condition2_Margin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Condition2_Margin.Enabled = false
        Me.Condition2_Margin.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_Margin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition2_Margin.Location = New System.Drawing.Point(581, 69)
        Me.Condition2_Margin.MaxLength = 0
        Me.Condition2_Margin.Name = "Condition2_Margin"
        Me.Condition2_Margin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_Margin.Size = New System.Drawing.Size(16, 20)
        Me.Condition2_Margin.TabIndex = 55
        Me.Condition2_Margin.Text = "0"
        Me.Condition2_Margin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Condition2_Limit
        '
        Me.Condition2_Limit.BackColor = System.Drawing.SystemColors.Window
        Me.Condition2_Limit.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_Limit.Enabled = false
        Me.Condition2_Limit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_Limit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition2_Limit.Location = New System.Drawing.Point(427, 69)
        Me.Condition2_Limit.Name = "Condition2_Limit"
        Me.Condition2_Limit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_Limit.Size = New System.Drawing.Size(134, 22)
        Me.Condition2_Limit.TabIndex = 53
        '
        'Condition3_Compare
        '
        Me.Condition3_Compare.BackColor = System.Drawing.SystemColors.Window
        Me.Condition3_Compare.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_Compare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition3_Compare.Enabled = false
        Me.Condition3_Compare.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_Compare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition3_Compare.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Condition3_Compare.Location = New System.Drawing.Point(665, 69)
        Me.Condition3_Compare.Name = "Condition3_Compare"
        Me.Condition3_Compare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_Compare.Size = New System.Drawing.Size(37, 22)
        Me.Condition3_Compare.TabIndex = 62
        '
        'Condition2_Compare
        '
        Me.Condition2_Compare.BackColor = System.Drawing.SystemColors.Window
        Me.Condition2_Compare.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_Compare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition2_Compare.Enabled = false
        Me.Condition2_Compare.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_Compare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition2_Compare.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Condition2_Compare.Location = New System.Drawing.Point(360, 69)
        Me.Condition2_Compare.Name = "Condition2_Compare"
        Me.Condition2_Compare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_Compare.Size = New System.Drawing.Size(37, 22)
        Me.Condition2_Compare.TabIndex = 51
        '
        'Condition1_Compare
        '
        Me.Condition1_Compare.BackColor = System.Drawing.SystemColors.Window
        Me.Condition1_Compare.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_Compare.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Condition1_Compare.Enabled = false
        Me.Condition1_Compare.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_Compare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition1_Compare.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Condition1_Compare.Location = New System.Drawing.Point(60, 69)
        Me.Condition1_Compare.Name = "Condition1_Compare"
        Me.Condition1_Compare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_Compare.Size = New System.Drawing.Size(35, 22)
        Me.Condition1_Compare.TabIndex = 40
        '
        'Condition1_Limit
        '
        Me.Condition1_Limit.BackColor = System.Drawing.SystemColors.Window
        Me.Condition1_Limit.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_Limit.Enabled = false
        Me.Condition1_Limit.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_Limit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition1_Limit.Location = New System.Drawing.Point(127, 69)
        Me.Condition1_Limit.Name = "Condition1_Limit"
        Me.Condition1_Limit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_Limit.Size = New System.Drawing.Size(134, 22)
        Me.Condition1_Limit.TabIndex = 42
        '
        'Condition1_Margin
        '
        Me.Condition1_Margin.AcceptsReturn = true
        Me.Condition1_Margin.BackColor = System.Drawing.SystemColors.Window
        Me.Condition1_Margin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Condition1_Margin.Enabled = false
        Me.Condition1_Margin.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_Margin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Condition1_Margin.Location = New System.Drawing.Point(277, 69)
        Me.Condition1_Margin.MaxLength = 0
        Me.Condition1_Margin.Name = "Condition1_Margin"
        Me.Condition1_Margin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_Margin.Size = New System.Drawing.Size(20, 20)
        Me.Condition1_Margin.TabIndex = 44
        Me.Condition1_Margin.Text = "0"
        Me.Condition1_Margin.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Condition3_Than
        '
        Me.Condition3_Than.BackColor = System.Drawing.SystemColors.Control
        Me.Condition3_Than.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_Than.Enabled = false
        Me.Condition3_Than.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_Than.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition3_Than.Location = New System.Drawing.Point(701, 71)
        Me.Condition3_Than.Name = "Condition3_Than"
        Me.Condition3_Than.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_Than.Size = New System.Drawing.Size(35, 17)
        Me.Condition3_Than.TabIndex = 63
        Me.Condition3_Than.Text = " than"
        '
        'Condition3_If
        '
        Me.Condition3_If.BackColor = System.Drawing.SystemColors.Control
        Me.Condition3_If.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_If.Enabled = false
        Me.Condition3_If.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_If.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition3_If.Location = New System.Drawing.Point(608, 71)
        Me.Condition3_If.Name = "Condition3_If"
        Me.Condition3_If.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_If.Size = New System.Drawing.Size(56, 17)
        Me.Condition3_If.TabIndex = 61
        Me.Condition3_If.Text = "IF value is "
        '
        'Condition3_Make
        '
        Me.Condition3_Make.BackColor = System.Drawing.SystemColors.Control
        Me.Condition3_Make.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_Make.Enabled = false
        Me.Condition3_Make.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_Make.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition3_Make.Location = New System.Drawing.Point(675, 29)
        Me.Condition3_Make.Name = "Condition3_Make"
        Me.Condition3_Make.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_Make.Size = New System.Drawing.Size(57, 17)
        Me.Condition3_Make.TabIndex = 57
        Me.Condition3_Make.Text = "Make text"
        '
        'Condition3_PlusMinus
        '
        Me.Condition3_PlusMinus.BackColor = System.Drawing.SystemColors.Control
        Me.Condition3_PlusMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_PlusMinus.Enabled = false
        Me.Condition3_PlusMinus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_PlusMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition3_PlusMinus.Location = New System.Drawing.Point(868, 70)
        Me.Condition3_PlusMinus.Name = "Condition3_PlusMinus"
        Me.Condition3_PlusMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_PlusMinus.Size = New System.Drawing.Size(25, 17)
        Me.Condition3_PlusMinus.TabIndex = 65
        Me.Condition3_PlusMinus.Text = "±"
        '
        'Condition3_Background
        '
        Me.Condition3_Background.BackColor = System.Drawing.SystemColors.Control
        Me.Condition3_Background.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3_Background.Enabled = false
        Me.Condition3_Background.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3_Background.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition3_Background.Location = New System.Drawing.Point(640, 49)
        Me.Condition3_Background.Name = "Condition3_Background"
        Me.Condition3_Background.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3_Background.Size = New System.Drawing.Size(100, 17)
        Me.Condition3_Background.TabIndex = 59
        Me.Condition3_Background.Text = "And Background"
        '
        'Condition3
        '
        Me.Condition3.BackColor = System.Drawing.SystemColors.Control
        Me.Condition3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition3.Enabled = false
        Me.Condition3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition3.Location = New System.Drawing.Point(612, 30)
        Me.Condition3.Name = "Condition3"
        Me.Condition3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition3.Size = New System.Drawing.Size(66, 17)
        Me.Condition3.TabIndex = 56
        Me.Condition3.Text = "Condition3:"
        '
        'Condition2_Than
        '
        Me.Condition2_Than.BackColor = System.Drawing.SystemColors.Control
        Me.Condition2_Than.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_Than.Enabled = false
        Me.Condition2_Than.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_Than.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition2_Than.Location = New System.Drawing.Point(394, 71)
        Me.Condition2_Than.Name = "Condition2_Than"
        Me.Condition2_Than.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_Than.Size = New System.Drawing.Size(35, 17)
        Me.Condition2_Than.TabIndex = 52
        Me.Condition2_Than.Text = " than"
        '
        'Condition2_If
        '
        Me.Condition2_If.BackColor = System.Drawing.SystemColors.Control
        Me.Condition2_If.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_If.Enabled = false
        Me.Condition2_If.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_If.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition2_If.Location = New System.Drawing.Point(306, 71)
        Me.Condition2_If.Name = "Condition2_If"
        Me.Condition2_If.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_If.Size = New System.Drawing.Size(56, 17)
        Me.Condition2_If.TabIndex = 50
        Me.Condition2_If.Text = "IF value is "
        '
        'Condition2_Make
        '
        Me.Condition2_Make.BackColor = System.Drawing.SystemColors.Control
        Me.Condition2_Make.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_Make.Enabled = false
        Me.Condition2_Make.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_Make.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition2_Make.Location = New System.Drawing.Point(373, 30)
        Me.Condition2_Make.Name = "Condition2_Make"
        Me.Condition2_Make.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_Make.Size = New System.Drawing.Size(59, 17)
        Me.Condition2_Make.TabIndex = 46
        Me.Condition2_Make.Text = "Make text"
        '
        'Condition2_PlusMinus
        '
        Me.Condition2_PlusMinus.BackColor = System.Drawing.SystemColors.Control
        Me.Condition2_PlusMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_PlusMinus.Enabled = false
        Me.Condition2_PlusMinus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_PlusMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition2_PlusMinus.Location = New System.Drawing.Point(567, 70)
        Me.Condition2_PlusMinus.Name = "Condition2_PlusMinus"
        Me.Condition2_PlusMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_PlusMinus.Size = New System.Drawing.Size(10, 17)
        Me.Condition2_PlusMinus.TabIndex = 54
        Me.Condition2_PlusMinus.Text = "±"
        '
        'Condition2_Background
        '
        Me.Condition2_Background.BackColor = System.Drawing.SystemColors.Control
        Me.Condition2_Background.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2_Background.Enabled = false
        Me.Condition2_Background.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2_Background.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition2_Background.Location = New System.Drawing.Point(338, 50)
        Me.Condition2_Background.Name = "Condition2_Background"
        Me.Condition2_Background.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2_Background.Size = New System.Drawing.Size(104, 17)
        Me.Condition2_Background.TabIndex = 48
        Me.Condition2_Background.Text = "And Background"
        '
        'Condition2
        '
        Me.Condition2.BackColor = System.Drawing.SystemColors.Control
        Me.Condition2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition2.Enabled = false
        Me.Condition2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition2.Location = New System.Drawing.Point(310, 30)
        Me.Condition2.Name = "Condition2"
        Me.Condition2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition2.Size = New System.Drawing.Size(66, 17)
        Me.Condition2.TabIndex = 45
        Me.Condition2.Text = "Condition2:"
        '
        'Condition1_If
        '
        Me.Condition1_If.BackColor = System.Drawing.SystemColors.Control
        Me.Condition1_If.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_If.Enabled = false
        Me.Condition1_If.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_If.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition1_If.Location = New System.Drawing.Point(5, 71)
        Me.Condition1_If.Name = "Condition1_If"
        Me.Condition1_If.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_If.Size = New System.Drawing.Size(57, 17)
        Me.Condition1_If.TabIndex = 39
        Me.Condition1_If.Text = "&IF value is "
        '
        'Condition1_Than
        '
        Me.Condition1_Than.BackColor = System.Drawing.SystemColors.Control
        Me.Condition1_Than.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_Than.Enabled = false
        Me.Condition1_Than.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_Than.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition1_Than.Location = New System.Drawing.Point(93, 71)
        Me.Condition1_Than.Name = "Condition1_Than"
        Me.Condition1_Than.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_Than.Size = New System.Drawing.Size(35, 17)
        Me.Condition1_Than.TabIndex = 41
        Me.Condition1_Than.Text = " tha&n"
        '
        'Condition1_PlusMinus
        '
        Me.Condition1_PlusMinus.BackColor = System.Drawing.SystemColors.Control
        Me.Condition1_PlusMinus.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_PlusMinus.Enabled = false
        Me.Condition1_PlusMinus.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_PlusMinus.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition1_PlusMinus.Location = New System.Drawing.Point(264, 70)
        Me.Condition1_PlusMinus.Name = "Condition1_PlusMinus"
        Me.Condition1_PlusMinus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_PlusMinus.Size = New System.Drawing.Size(15, 17)
        Me.Condition1_PlusMinus.TabIndex = 43
        Me.Condition1_PlusMinus.Text = "±"
        '
        'Condition1_Background
        '
        Me.Condition1_Background.BackColor = System.Drawing.SystemColors.Control
        Me.Condition1_Background.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_Background.Enabled = false
        Me.Condition1_Background.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_Background.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition1_Background.Location = New System.Drawing.Point(37, 50)
        Me.Condition1_Background.Name = "Condition1_Background"
        Me.Condition1_Background.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_Background.Size = New System.Drawing.Size(95, 17)
        Me.Condition1_Background.TabIndex = 37
        Me.Condition1_Background.Text = "And Back&ground"
        '
        'Condition1
        '
        Me.Condition1.BackColor = System.Drawing.SystemColors.Control
        Me.Condition1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1.Enabled = false
        Me.Condition1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition1.Location = New System.Drawing.Point(8, 30)
        Me.Condition1.Name = "Condition1"
        Me.Condition1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1.Size = New System.Drawing.Size(67, 17)
        Me.Condition1.TabIndex = 34
        Me.Condition1.Text = "Condition1:"
        '
        'Condition1_Make
        '
        Me.Condition1_Make.BackColor = System.Drawing.SystemColors.Control
        Me.Condition1_Make.Cursor = System.Windows.Forms.Cursors.Default
        Me.Condition1_Make.Enabled = false
        Me.Condition1_Make.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Condition1_Make.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Condition1_Make.Location = New System.Drawing.Point(73, 30)
        Me.Condition1_Make.Name = "Condition1_Make"
        Me.Condition1_Make.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Condition1_Make.Size = New System.Drawing.Size(59, 17)
        Me.Condition1_Make.TabIndex = 35
        Me.Condition1_Make.Text = "&Make text"
        '
        'Sheet_Name_Label
        '
        Me.Sheet_Name_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Sheet_Name_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Sheet_Name_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Sheet_Name_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Sheet_Name_Label.Location = New System.Drawing.Point(16, 11)
        Me.Sheet_Name_Label.Name = "Sheet_Name_Label"
        Me.Sheet_Name_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sheet_Name_Label.Size = New System.Drawing.Size(64, 18)
        Me.Sheet_Name_Label.TabIndex = 0
        Me.Sheet_Name_Label.Text = "&XL Sheet"
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.PopActions})
        '
        'PopActions
        '
        Me.PopActions.Index = 0
        Me.PopActions.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.switch_mode, Me.shift_mode, Me.divider1, Me.insert_mode, Me.divider2, Me.Delete})
        Me.PopActions.Text = "Actions"
        Me.PopActions.Visible = false
        '
        'switch_mode
        '
        Me.switch_mode.Index = 0
        Me.switch_mode.Text = "Switch Mode"
        '
        'shift_mode
        '
        Me.shift_mode.Index = 1
        Me.shift_mode.Text = "Shift Mode"
        '
        'divider1
        '
        Me.divider1.Index = 2
        Me.divider1.Text = "-"
        '
        'insert_mode
        '
        Me.insert_mode.Index = 3
        Me.insert_mode.Text = "Insert Mode"
        '
        'divider2
        '
        Me.divider2.Index = 4
        Me.divider2.Text = "-"
        '
        'Delete
        '
        Me.Delete.Index = 5
        Me.Delete.Text = "Delete"
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(847, 8)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(73, 25)
        Me.Cancel.TabIndex = 5
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = false
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.SystemColors.Control
        Me.OK.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK.Location = New System.Drawing.Point(773, 8)
        Me.OK.Name = "OK"
        Me.OK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK.Size = New System.Drawing.Size(74, 25)
        Me.OK.TabIndex = 4
        Me.OK.Text = "OK"
        Me.OK.UseVisualStyleBackColor = false
        '
        'Table_Preview
        '
        Me.Table_Preview.AllowUserToAddRows = false
        Me.Table_Preview.AllowUserToDeleteRows = false
        Me.Table_Preview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Table_Preview.ColumnHeadersVisible = false
        Me.Table_Preview.Location = New System.Drawing.Point(13, 623)
        Me.Table_Preview.Name = "Table_Preview"
        Me.Table_Preview.ReadOnly = true
        Me.Table_Preview.RowHeadersVisible = false
        Me.Table_Preview.Size = New System.Drawing.Size(912, 159)
        Me.Table_Preview.TabIndex = 34
        '
        'TextColorImages
        '
        Me.TextColorImages.ImageStream = CType(resources.GetObject("TextColorImages.ImageStream"),System.Windows.Forms.ImageListStreamer)
        Me.TextColorImages.TransparentColor = System.Drawing.Color.Transparent
        Me.TextColorImages.Images.SetKeyName(0, "xlColor2.bmp")
        Me.TextColorImages.Images.SetKeyName(1, "xlColor1.bmp")
        Me.TextColorImages.Images.SetKeyName(2, "xlColor2.bmp")
        Me.TextColorImages.Images.SetKeyName(3, "xlColor3.bmp")
        Me.TextColorImages.Images.SetKeyName(4, "xlColor4.bmp")
        Me.TextColorImages.Images.SetKeyName(5, "xlColor5.bmp")
        Me.TextColorImages.Images.SetKeyName(6, "xlColor6.bmp")
        Me.TextColorImages.Images.SetKeyName(7, "xlColor7.bmp")
        Me.TextColorImages.Images.SetKeyName(8, "xlColor8.bmp")
        Me.TextColorImages.Images.SetKeyName(9, "xlColor9.bmp")
        Me.TextColorImages.Images.SetKeyName(10, "xlColor10.bmp")
        Me.TextColorImages.Images.SetKeyName(11, "xlColor11.bmp")
        Me.TextColorImages.Images.SetKeyName(12, "xlColor12.bmp")
        Me.TextColorImages.Images.SetKeyName(13, "xlColor13.bmp")
        Me.TextColorImages.Images.SetKeyName(14, "xlColor14.bmp")
        Me.TextColorImages.Images.SetKeyName(15, "xlColor15.bmp")
        Me.TextColorImages.Images.SetKeyName(16, "xlColor16.bmp")
        Me.TextColorImages.Images.SetKeyName(17, "xlColor17.bmp")
        Me.TextColorImages.Images.SetKeyName(18, "xlColor18.bmp")
        Me.TextColorImages.Images.SetKeyName(19, "xlColor19.bmp")
        Me.TextColorImages.Images.SetKeyName(20, "xlColor20.bmp")
        Me.TextColorImages.Images.SetKeyName(21, "xlColor21.bmp")
        Me.TextColorImages.Images.SetKeyName(22, "xlColor22.bmp")
        Me.TextColorImages.Images.SetKeyName(23, "xlColor23.bmp")
        Me.TextColorImages.Images.SetKeyName(24, "xlColor24.bmp")
        Me.TextColorImages.Images.SetKeyName(25, "xlColor25.bmp")
        Me.TextColorImages.Images.SetKeyName(26, "xlColor26.bmp")
        Me.TextColorImages.Images.SetKeyName(27, "xlColor27.bmp")
        Me.TextColorImages.Images.SetKeyName(28, "xlColor28.bmp")
        Me.TextColorImages.Images.SetKeyName(29, "xlColor29.bmp")
        Me.TextColorImages.Images.SetKeyName(30, "xlColor30.bmp")
        Me.TextColorImages.Images.SetKeyName(31, "xlColor31.bmp")
        Me.TextColorImages.Images.SetKeyName(32, "xlColor32.bmp")
        Me.TextColorImages.Images.SetKeyName(33, "xlColor33.bmp")
        Me.TextColorImages.Images.SetKeyName(34, "xlColor34.bmp")
        Me.TextColorImages.Images.SetKeyName(35, "xlColor35.bmp")
        Me.TextColorImages.Images.SetKeyName(36, "xlColor36.bmp")
        Me.TextColorImages.Images.SetKeyName(37, "xlColor37.bmp")
        Me.TextColorImages.Images.SetKeyName(38, "xlColor38.bmp")
        Me.TextColorImages.Images.SetKeyName(39, "xlColor39.bmp")
        Me.TextColorImages.Images.SetKeyName(40, "xlColor40.bmp")
        Me.TextColorImages.Images.SetKeyName(41, "xlColor41.bmp")
        Me.TextColorImages.Images.SetKeyName(42, "xlColor42.bmp")
        Me.TextColorImages.Images.SetKeyName(43, "xlColor43.bmp")
        Me.TextColorImages.Images.SetKeyName(44, "xlColor44.bmp")
        Me.TextColorImages.Images.SetKeyName(45, "xlColor45.bmp")
        Me.TextColorImages.Images.SetKeyName(46, "xlColor46.bmp")
        Me.TextColorImages.Images.SetKeyName(47, "xlColor47.bmp")
        Me.TextColorImages.Images.SetKeyName(48, "xlColor48.bmp")
        Me.TextColorImages.Images.SetKeyName(49, "xlColor49.bmp")
        Me.TextColorImages.Images.SetKeyName(50, "xlColor50.bmp")
        Me.TextColorImages.Images.SetKeyName(51, "xlColor51.bmp")
        Me.TextColorImages.Images.SetKeyName(52, "xlColor52.bmp")
        Me.TextColorImages.Images.SetKeyName(53, "xlColor53.bmp")
        Me.TextColorImages.Images.SetKeyName(54, "xlColor54.bmp")
        Me.TextColorImages.Images.SetKeyName(55, "xlColor55.bmp")
        Me.TextColorImages.Images.SetKeyName(56, "xlColor56.bmp")
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant8)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant7)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant6)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant5)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant4)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant3)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant2)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundant1)
        Me.GroupBox1.Controls.Add(Me.IgnoreRedundantLabel)
        Me.GroupBox1.Controls.Add(Me.IgnoreHeaterLabel)
        Me.GroupBox1.Controls.Add(Me.Ignore_Limit_Number)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_8)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_8)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_8)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_8)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_8)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_4)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_4)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_4)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_4)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_4)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_7)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_7)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_7)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_7)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_7)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_3)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_3)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_3)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_3)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_3)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_6)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_6)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_6)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_6)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_2)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_2)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_2)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_2)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_2)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_5)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_5)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_5)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_5)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.lbl_IfValueIs2)
        Me.GroupBox1.Controls.Add(Me.lbl_Than2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lbl_Background2)
        Me.GroupBox1.Controls.Add(Me.lbl_MakeText2)
        Me.GroupBox1.Controls.Add(Me.Global_BackColor_1)
        Me.GroupBox1.Controls.Add(Me.Global_ForeColor_1)
        Me.GroupBox1.Controls.Add(Me.Global_Compare_1)
        Me.GroupBox1.Controls.Add(Me.Global_Limit_1)
        Me.GroupBox1.Controls.Add(Me.Global_Margin_1)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.lbl_IfValueIs1)
        Me.GroupBox1.Controls.Add(Me.lbl_Than1)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.lbl_Background1)
        Me.GroupBox1.Controls.Add(Me.lbl_MakeText1)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(13, 348)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(912, 171)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = false
        Me.GroupBox1.Text = "Global Conditional Formatting Options"
        '
        'IgnoreRedundant8
        '
        Me.IgnoreRedundant8.AutoSize = true
        Me.IgnoreRedundant8.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant8.Location = New System.Drawing.Point(853, 146)
        Me.IgnoreRedundant8.Name = "IgnoreRedundant8"
        Me.IgnoreRedundant8.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant8.TabIndex = 105
        Me.IgnoreRedundant8.Text = "8"
        Me.IgnoreRedundant8.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant7
        '
        Me.IgnoreRedundant7.AutoSize = true
        Me.IgnoreRedundant7.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant7.Location = New System.Drawing.Point(823, 146)
        Me.IgnoreRedundant7.Name = "IgnoreRedundant7"
        Me.IgnoreRedundant7.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant7.TabIndex = 106
        Me.IgnoreRedundant7.Text = "7"
        Me.IgnoreRedundant7.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant6
        '
        Me.IgnoreRedundant6.AutoSize = true
        Me.IgnoreRedundant6.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant6.Location = New System.Drawing.Point(793, 146)
        Me.IgnoreRedundant6.Name = "IgnoreRedundant6"
        Me.IgnoreRedundant6.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant6.TabIndex = 107
        Me.IgnoreRedundant6.Text = "6"
        Me.IgnoreRedundant6.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant5
        '
        Me.IgnoreRedundant5.AutoSize = true
        Me.IgnoreRedundant5.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant5.Location = New System.Drawing.Point(763, 146)
        Me.IgnoreRedundant5.Name = "IgnoreRedundant5"
        Me.IgnoreRedundant5.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant5.TabIndex = 104
        Me.IgnoreRedundant5.Text = "5"
        Me.IgnoreRedundant5.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant4
        '
        Me.IgnoreRedundant4.AutoSize = true
        Me.IgnoreRedundant4.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant4.Location = New System.Drawing.Point(733, 146)
        Me.IgnoreRedundant4.Name = "IgnoreRedundant4"
        Me.IgnoreRedundant4.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant4.TabIndex = 103
        Me.IgnoreRedundant4.Text = "4"
        Me.IgnoreRedundant4.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant3
        '
        Me.IgnoreRedundant3.AutoSize = true
        Me.IgnoreRedundant3.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant3.Location = New System.Drawing.Point(703, 146)
        Me.IgnoreRedundant3.Name = "IgnoreRedundant3"
        Me.IgnoreRedundant3.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant3.TabIndex = 103
        Me.IgnoreRedundant3.Text = "3"
        Me.IgnoreRedundant3.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant2
        '
        Me.IgnoreRedundant2.AutoSize = true
        Me.IgnoreRedundant2.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant2.Location = New System.Drawing.Point(673, 146)
        Me.IgnoreRedundant2.Name = "IgnoreRedundant2"
        Me.IgnoreRedundant2.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant2.TabIndex = 103
        Me.IgnoreRedundant2.Text = "2"
        Me.IgnoreRedundant2.UseVisualStyleBackColor = true
        '
        'IgnoreRedundant1
        '
        Me.IgnoreRedundant1.AutoSize = true
        Me.IgnoreRedundant1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundant1.Location = New System.Drawing.Point(643, 146)
        Me.IgnoreRedundant1.Name = "IgnoreRedundant1"
        Me.IgnoreRedundant1.Size = New System.Drawing.Size(33, 19)
        Me.IgnoreRedundant1.TabIndex = 102
        Me.IgnoreRedundant1.Text = "1"
        Me.IgnoreRedundant1.UseVisualStyleBackColor = true
        '
        'IgnoreRedundantLabel
        '
        Me.IgnoreRedundantLabel.BackColor = System.Drawing.SystemColors.Control
        Me.IgnoreRedundantLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IgnoreRedundantLabel.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreRedundantLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IgnoreRedundantLabel.Location = New System.Drawing.Point(360, 143)
        Me.IgnoreRedundantLabel.Name = "IgnoreRedundantLabel"
        Me.IgnoreRedundantLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IgnoreRedundantLabel.Size = New System.Drawing.Size(277, 22)
        Me.IgnoreRedundantLabel.TabIndex = 101
        Me.IgnoreRedundantLabel.Text = "For Redundant Components, ignore Limit #:"
        Me.IgnoreRedundantLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IgnoreHeaterLabel
        '
        Me.IgnoreHeaterLabel.BackColor = System.Drawing.SystemColors.Control
        Me.IgnoreHeaterLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.IgnoreHeaterLabel.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.IgnoreHeaterLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IgnoreHeaterLabel.Location = New System.Drawing.Point(13, 142)
        Me.IgnoreHeaterLabel.Name = "IgnoreHeaterLabel"
        Me.IgnoreHeaterLabel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IgnoreHeaterLabel.Size = New System.Drawing.Size(306, 22)
        Me.IgnoreHeaterLabel.TabIndex = 99
        Me.IgnoreHeaterLabel.Text = "For Heater Controlled Components, ignore Limit #:"
        Me.IgnoreHeaterLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Ignore_Limit_Number
        '
        Me.Ignore_Limit_Number.BackColor = System.Drawing.SystemColors.Window
        Me.Ignore_Limit_Number.Cursor = System.Windows.Forms.Cursors.Default
        Me.Ignore_Limit_Number.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Ignore_Limit_Number.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ignore_Limit_Number.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8"})
        Me.Ignore_Limit_Number.Location = New System.Drawing.Point(325, 142)
        Me.Ignore_Limit_Number.Name = "Ignore_Limit_Number"
        Me.Ignore_Limit_Number.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ignore_Limit_Number.Size = New System.Drawing.Size(32, 22)
        Me.Ignore_Limit_Number.TabIndex = 100
        Me.Ignore_Limit_Number.Text = "0"
        '
        'Global_BackColor_8
        '
        Me.Global_BackColor_8.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_8.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_8.Location = New System.Drawing.Point(607, 114)
        Me.Global_BackColor_8.Name = "Global_BackColor_8"
        Me.Global_BackColor_8.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_8.TabIndex = 93
        '
        'Global_ForeColor_8
        '
        Me.Global_ForeColor_8.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_8.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_8.Location = New System.Drawing.Point(476, 114)
        Me.Global_ForeColor_8.Name = "Global_ForeColor_8"
        Me.Global_ForeColor_8.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_8.TabIndex = 92
        '
        'Global_Compare_8
        '
        Me.Global_Compare_8.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_8.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_8.Location = New System.Drawing.Point(737, 114)
        Me.Global_Compare_8.Name = "Global_Compare_8"
        Me.Global_Compare_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_8.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_8.TabIndex = 94
        '
        'Global_Limit_8
        '
        Me.Global_Limit_8.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_8.Location = New System.Drawing.Point(776, 114)
        Me.Global_Limit_8.Name = "Global_Limit_8"
        Me.Global_Limit_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_8.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_8.TabIndex = 95
        '
        'Global_Margin_8
        '
        Me.Global_Margin_8.AcceptsReturn = true
        Me.Global_Margin_8.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_8.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_8.Location = New System.Drawing.Point(881, 115)
        Me.Global_Margin_8.MaxLength = 0
        Me.Global_Margin_8.Name = "Global_Margin_8"
        Me.Global_Margin_8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_8.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_8.TabIndex = 97
        Me.Global_Margin_8.Text = "0"
        Me.Global_Margin_8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(458, 120)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(22, 16)
        Me.Label11.TabIndex = 98
        Me.Label11.Text = "8:"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label17.Location = New System.Drawing.Point(868, 116)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(15, 17)
        Me.Label17.TabIndex = 96
        Me.Label17.Text = "±"
        '
        'Global_BackColor_4
        '
        Me.Global_BackColor_4.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_4.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_4.Location = New System.Drawing.Point(152, 116)
        Me.Global_BackColor_4.Name = "Global_BackColor_4"
        Me.Global_BackColor_4.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_4.TabIndex = 86
        '
        'Global_ForeColor_4
        '
        Me.Global_ForeColor_4.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_4.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_4.Location = New System.Drawing.Point(21, 116)
        Me.Global_ForeColor_4.Name = "Global_ForeColor_4"
        Me.Global_ForeColor_4.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_4.TabIndex = 85
        '
        'Global_Compare_4
        '
        Me.Global_Compare_4.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_4.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_4.Location = New System.Drawing.Point(282, 116)
        Me.Global_Compare_4.Name = "Global_Compare_4"
        Me.Global_Compare_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_4.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_4.TabIndex = 87
        '
        'Global_Limit_4
        '
        Me.Global_Limit_4.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_4.Location = New System.Drawing.Point(321, 116)
        Me.Global_Limit_4.Name = "Global_Limit_4"
        Me.Global_Limit_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_4.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_4.TabIndex = 88
        '
        'Global_Margin_4
        '
        Me.Global_Margin_4.AcceptsReturn = true
        Me.Global_Margin_4.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_4.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_4.Location = New System.Drawing.Point(426, 117)
        Me.Global_Margin_4.MaxLength = 0
        Me.Global_Margin_4.Name = "Global_Margin_4"
        Me.Global_Margin_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_4.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_4.TabIndex = 90
        Me.Global_Margin_4.Text = "0"
        Me.Global_Margin_4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(3, 122)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(22, 16)
        Me.Label19.TabIndex = 91
        Me.Label19.Text = "4:"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(413, 118)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(15, 17)
        Me.Label20.TabIndex = 89
        Me.Label20.Text = "±"
        '
        'Global_BackColor_7
        '
        Me.Global_BackColor_7.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_7.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_7.Location = New System.Drawing.Point(607, 89)
        Me.Global_BackColor_7.Name = "Global_BackColor_7"
        Me.Global_BackColor_7.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_7.TabIndex = 79
        '
        'Global_ForeColor_7
        '
        Me.Global_ForeColor_7.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_7.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_7.Location = New System.Drawing.Point(476, 89)
        Me.Global_ForeColor_7.Name = "Global_ForeColor_7"
        Me.Global_ForeColor_7.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_7.TabIndex = 78
        '
        'Global_Compare_7
        '
        Me.Global_Compare_7.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_7.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_7.Location = New System.Drawing.Point(737, 89)
        Me.Global_Compare_7.Name = "Global_Compare_7"
        Me.Global_Compare_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_7.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_7.TabIndex = 80
        '
        'Global_Limit_7
        '
        Me.Global_Limit_7.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_7.Location = New System.Drawing.Point(776, 89)
        Me.Global_Limit_7.Name = "Global_Limit_7"
        Me.Global_Limit_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_7.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_7.TabIndex = 81
        '
        'Global_Margin_7
        '
        Me.Global_Margin_7.AcceptsReturn = true
        Me.Global_Margin_7.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_7.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_7.Location = New System.Drawing.Point(881, 90)
        Me.Global_Margin_7.MaxLength = 0
        Me.Global_Margin_7.Name = "Global_Margin_7"
        Me.Global_Margin_7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_7.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_7.TabIndex = 83
        Me.Global_Margin_7.Text = "0"
        Me.Global_Margin_7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(458, 95)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(22, 16)
        Me.Label21.TabIndex = 84
        Me.Label21.Text = "7:"
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(868, 91)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(15, 17)
        Me.Label22.TabIndex = 82
        Me.Label22.Text = "±"
        '
        'Global_BackColor_3
        '
        Me.Global_BackColor_3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_3.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_3.Location = New System.Drawing.Point(152, 91)
        Me.Global_BackColor_3.Name = "Global_BackColor_3"
        Me.Global_BackColor_3.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_3.TabIndex = 72
        '
        'Global_ForeColor_3
        '
        Me.Global_ForeColor_3.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_3.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_3.Location = New System.Drawing.Point(21, 91)
        Me.Global_ForeColor_3.Name = "Global_ForeColor_3"
        Me.Global_ForeColor_3.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_3.TabIndex = 71
        '
        'Global_Compare_3
        '
        Me.Global_Compare_3.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_3.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_3.Location = New System.Drawing.Point(282, 91)
        Me.Global_Compare_3.Name = "Global_Compare_3"
        Me.Global_Compare_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_3.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_3.TabIndex = 73
        '
        'Global_Limit_3
        '
        Me.Global_Limit_3.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_3.Location = New System.Drawing.Point(321, 91)
        Me.Global_Limit_3.Name = "Global_Limit_3"
        Me.Global_Limit_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_3.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_3.TabIndex = 74
        '
        'Global_Margin_3
        '
        Me.Global_Margin_3.AcceptsReturn = true
        Me.Global_Margin_3.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_3.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_3.Location = New System.Drawing.Point(426, 92)
        Me.Global_Margin_3.MaxLength = 0
        Me.Global_Margin_3.Name = "Global_Margin_3"
        Me.Global_Margin_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_3.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_3.TabIndex = 76
        Me.Global_Margin_3.Text = "0"
        Me.Global_Margin_3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label23.Location = New System.Drawing.Point(3, 97)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(22, 16)
        Me.Label23.TabIndex = 77
        Me.Label23.Text = "3:"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label24.Location = New System.Drawing.Point(413, 93)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(15, 17)
        Me.Label24.TabIndex = 75
        Me.Label24.Text = "±"
        '
        'Global_BackColor_6
        '
        Me.Global_BackColor_6.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_6.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_6.Location = New System.Drawing.Point(607, 63)
        Me.Global_BackColor_6.Name = "Global_BackColor_6"
        Me.Global_BackColor_6.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_6.TabIndex = 65
        '
        'Global_ForeColor_6
        '
        Me.Global_ForeColor_6.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_6.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_6.Location = New System.Drawing.Point(476, 63)
        Me.Global_ForeColor_6.Name = "Global_ForeColor_6"
        Me.Global_ForeColor_6.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_6.TabIndex = 64
        '
        'Global_Compare_6
        '
        Me.Global_Compare_6.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_6.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_6.Location = New System.Drawing.Point(737, 63)
        Me.Global_Compare_6.Name = "Global_Compare_6"
        Me.Global_Compare_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_6.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_6.TabIndex = 66
        '
        'Global_Limit_6
        '
        Me.Global_Limit_6.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_6.Location = New System.Drawing.Point(776, 63)
        Me.Global_Limit_6.Name = "Global_Limit_6"
        Me.Global_Limit_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_6.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_6.TabIndex = 67
        '
        'Global_Margin_6
        '
        Me.Global_Margin_6.AcceptsReturn = true
        Me.Global_Margin_6.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_6.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_6.Location = New System.Drawing.Point(881, 64)
        Me.Global_Margin_6.MaxLength = 0
        Me.Global_Margin_6.Name = "Global_Margin_6"
        Me.Global_Margin_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_6.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_6.TabIndex = 69
        Me.Global_Margin_6.Text = "0"
        Me.Global_Margin_6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(458, 69)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(22, 16)
        Me.Label7.TabIndex = 70
        Me.Label7.Text = "6:"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(868, 65)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(15, 17)
        Me.Label8.TabIndex = 68
        Me.Label8.Text = "±"
        '
        'Global_BackColor_2
        '
        Me.Global_BackColor_2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_2.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_2.Location = New System.Drawing.Point(152, 65)
        Me.Global_BackColor_2.Name = "Global_BackColor_2"
        Me.Global_BackColor_2.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_2.TabIndex = 58
        '
        'Global_ForeColor_2
        '
        Me.Global_ForeColor_2.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_2.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_2.Location = New System.Drawing.Point(21, 65)
        Me.Global_ForeColor_2.Name = "Global_ForeColor_2"
        Me.Global_ForeColor_2.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_2.TabIndex = 57
        '
        'Global_Compare_2
        '
        Me.Global_Compare_2.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_2.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_2.Location = New System.Drawing.Point(282, 65)
        Me.Global_Compare_2.Name = "Global_Compare_2"
        Me.Global_Compare_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_2.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_2.TabIndex = 59
        '
        'Global_Limit_2
        '
        Me.Global_Limit_2.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_2.Location = New System.Drawing.Point(321, 65)
        Me.Global_Limit_2.Name = "Global_Limit_2"
        Me.Global_Limit_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_2.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_2.TabIndex = 60
        '
        'Global_Margin_2
        '
        Me.Global_Margin_2.AcceptsReturn = true
        Me.Global_Margin_2.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_2.Location = New System.Drawing.Point(426, 66)
        Me.Global_Margin_2.MaxLength = 0
        Me.Global_Margin_2.Name = "Global_Margin_2"
        Me.Global_Margin_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_2.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_2.TabIndex = 62
        Me.Global_Margin_2.Text = "0"
        Me.Global_Margin_2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(3, 71)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(22, 16)
        Me.Label9.TabIndex = 63
        Me.Label9.Text = "2:"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(413, 67)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(15, 17)
        Me.Label10.TabIndex = 61
        Me.Label10.Text = "±"
        '
        'Global_BackColor_5
        '
        Me.Global_BackColor_5.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_5.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_5.Location = New System.Drawing.Point(607, 38)
        Me.Global_BackColor_5.Name = "Global_BackColor_5"
        Me.Global_BackColor_5.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_5.TabIndex = 49
        '
        'Global_ForeColor_5
        '
        Me.Global_ForeColor_5.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_5.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_5.Location = New System.Drawing.Point(476, 38)
        Me.Global_ForeColor_5.Name = "Global_ForeColor_5"
        Me.Global_ForeColor_5.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_5.TabIndex = 47
        '
        'Global_Compare_5
        '
        Me.Global_Compare_5.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_5.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_5.Location = New System.Drawing.Point(737, 38)
        Me.Global_Compare_5.Name = "Global_Compare_5"
        Me.Global_Compare_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_5.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_5.TabIndex = 51
        '
        'Global_Limit_5
        '
        Me.Global_Limit_5.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_5.Location = New System.Drawing.Point(776, 38)
        Me.Global_Limit_5.Name = "Global_Limit_5"
        Me.Global_Limit_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_5.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_5.TabIndex = 53
        '
        'Global_Margin_5
        '
        Me.Global_Margin_5.AcceptsReturn = true
        Me.Global_Margin_5.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_5.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_5.Location = New System.Drawing.Point(881, 39)
        Me.Global_Margin_5.MaxLength = 0
        Me.Global_Margin_5.Name = "Global_Margin_5"
        Me.Global_Margin_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_5.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_5.TabIndex = 55
        Me.Global_Margin_5.Text = "0"
        Me.Global_Margin_5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(458, 44)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(22, 16)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "5:"
        '
        'lbl_IfValueIs2
        '
        Me.lbl_IfValueIs2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_IfValueIs2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_IfValueIs2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_IfValueIs2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_IfValueIs2.Location = New System.Drawing.Point(726, 18)
        Me.lbl_IfValueIs2.Name = "lbl_IfValueIs2"
        Me.lbl_IfValueIs2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_IfValueIs2.Size = New System.Drawing.Size(57, 17)
        Me.lbl_IfValueIs2.TabIndex = 50
        Me.lbl_IfValueIs2.Text = "&IF value is "
        '
        'lbl_Than2
        '
        Me.lbl_Than2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Than2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Than2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_Than2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Than2.Location = New System.Drawing.Point(803, 18)
        Me.lbl_Than2.Name = "lbl_Than2"
        Me.lbl_Than2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Than2.Size = New System.Drawing.Size(35, 17)
        Me.lbl_Than2.TabIndex = 52
        Me.lbl_Than2.Text = " tha&n"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(868, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(15, 17)
        Me.Label4.TabIndex = 54
        Me.Label4.Text = "±"
        '
        'lbl_Background2
        '
        Me.lbl_Background2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Background2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Background2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_Background2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Background2.Location = New System.Drawing.Point(626, 18)
        Me.lbl_Background2.Name = "lbl_Background2"
        Me.lbl_Background2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Background2.Size = New System.Drawing.Size(95, 17)
        Me.lbl_Background2.TabIndex = 48
        Me.lbl_Background2.Text = "And Back&ground"
        '
        'lbl_MakeText2
        '
        Me.lbl_MakeText2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_MakeText2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_MakeText2.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_MakeText2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_MakeText2.Location = New System.Drawing.Point(516, 17)
        Me.lbl_MakeText2.Name = "lbl_MakeText2"
        Me.lbl_MakeText2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_MakeText2.Size = New System.Drawing.Size(59, 17)
        Me.lbl_MakeText2.TabIndex = 46
        Me.lbl_MakeText2.Text = "&Make text"
        '
        'Global_BackColor_1
        '
        Me.Global_BackColor_1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_BackColor_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_BackColor_1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_BackColor_1.Location = New System.Drawing.Point(152, 40)
        Me.Global_BackColor_1.Name = "Global_BackColor_1"
        Me.Global_BackColor_1.Size = New System.Drawing.Size(126, 22)
        Me.Global_BackColor_1.TabIndex = 38
        '
        'Global_ForeColor_1
        '
        Me.Global_ForeColor_1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Global_ForeColor_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_ForeColor_1.Font = New System.Drawing.Font("Arial", 9!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_ForeColor_1.Location = New System.Drawing.Point(21, 40)
        Me.Global_ForeColor_1.Name = "Global_ForeColor_1"
        Me.Global_ForeColor_1.Size = New System.Drawing.Size(126, 22)
        Me.Global_ForeColor_1.TabIndex = 36
        '
        'Global_Compare_1
        '
        Me.Global_Compare_1.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Compare_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Compare_1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Global_Compare_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Compare_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Compare_1.Items.AddRange(New Object() {"<", "<=", ">=", ">"})
        Me.Global_Compare_1.Location = New System.Drawing.Point(282, 40)
        Me.Global_Compare_1.Name = "Global_Compare_1"
        Me.Global_Compare_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Compare_1.Size = New System.Drawing.Size(35, 22)
        Me.Global_Compare_1.TabIndex = 40
        '
        'Global_Limit_1
        '
        Me.Global_Limit_1.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Limit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Global_Limit_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Limit_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Limit_1.Location = New System.Drawing.Point(321, 40)
        Me.Global_Limit_1.Name = "Global_Limit_1"
        Me.Global_Limit_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Limit_1.Size = New System.Drawing.Size(93, 22)
        Me.Global_Limit_1.TabIndex = 42
        '
        'Global_Margin_1
        '
        Me.Global_Margin_1.AcceptsReturn = true
        Me.Global_Margin_1.BackColor = System.Drawing.SystemColors.Window
        Me.Global_Margin_1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Global_Margin_1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Global_Margin_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Global_Margin_1.Location = New System.Drawing.Point(426, 41)
        Me.Global_Margin_1.MaxLength = 0
        Me.Global_Margin_1.Name = "Global_Margin_1"
        Me.Global_Margin_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Global_Margin_1.Size = New System.Drawing.Size(20, 20)
        Me.Global_Margin_1.TabIndex = 44
        Me.Global_Margin_1.Text = "0"
        Me.Global_Margin_1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(3, 46)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(22, 16)
        Me.Label12.TabIndex = 45
        Me.Label12.Text = "1:"
        '
        'lbl_IfValueIs1
        '
        Me.lbl_IfValueIs1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_IfValueIs1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_IfValueIs1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_IfValueIs1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_IfValueIs1.Location = New System.Drawing.Point(271, 20)
        Me.lbl_IfValueIs1.Name = "lbl_IfValueIs1"
        Me.lbl_IfValueIs1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_IfValueIs1.Size = New System.Drawing.Size(57, 17)
        Me.lbl_IfValueIs1.TabIndex = 39
        Me.lbl_IfValueIs1.Text = "&IF value is "
        '
        'lbl_Than1
        '
        Me.lbl_Than1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Than1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Than1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_Than1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Than1.Location = New System.Drawing.Point(348, 20)
        Me.lbl_Than1.Name = "lbl_Than1"
        Me.lbl_Than1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Than1.Size = New System.Drawing.Size(35, 17)
        Me.lbl_Than1.TabIndex = 41
        Me.lbl_Than1.Text = " tha&n"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(413, 42)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(15, 17)
        Me.Label15.TabIndex = 43
        Me.Label15.Text = "±"
        '
        'lbl_Background1
        '
        Me.lbl_Background1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_Background1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_Background1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_Background1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_Background1.Location = New System.Drawing.Point(171, 20)
        Me.lbl_Background1.Name = "lbl_Background1"
        Me.lbl_Background1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_Background1.Size = New System.Drawing.Size(95, 17)
        Me.lbl_Background1.TabIndex = 37
        Me.lbl_Background1.Text = "And Back&ground"
        '
        'lbl_MakeText1
        '
        Me.lbl_MakeText1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_MakeText1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_MakeText1.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lbl_MakeText1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_MakeText1.Location = New System.Drawing.Point(61, 19)
        Me.lbl_MakeText1.Name = "lbl_MakeText1"
        Me.lbl_MakeText1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_MakeText1.Size = New System.Drawing.Size(59, 17)
        Me.lbl_MakeText1.TabIndex = 35
        Me.lbl_MakeText1.Text = "&Make text"
        '
        'tarpTable_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1015, 786)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Table_Preview)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Apply_to_All)
        Me.Controls.Add(Me.Clear)
        Me.Controls.Add(Me.Formatting_Options)
        Me.Controls.Add(Me.Sheet_Name)
        Me.Controls.Add(Me.Data_Available)
        Me.Controls.Add(Me.Predefined_Tables)
        Me.Controls.Add(Me.Sheet_Name_Label)
        Me.Controls.Add(Me.Conditional_Frame)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(-72, -93)
        Me.Menu = Me.MainMenu1
        Me.Name = "tarpTable_Properties"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = false
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Current Properties for Table: "
        Me.Formatting_Options.ResumeLayout(false)
        Me.Data_Available.ResumeLayout(false)
        Me.Predefined_Tables.ResumeLayout(false)
        CType(Me.PredefinedTableSample,System.ComponentModel.ISupportInitialize).EndInit
        Me.Conditional_Frame.ResumeLayout(false)
        Me.Conditional_Frame.PerformLayout
        CType(Me.Table_Preview,System.ComponentModel.ISupportInitialize).EndInit
        Me.GroupBox1.ResumeLayout(false)
        Me.GroupBox1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
End Class
End Namespace
