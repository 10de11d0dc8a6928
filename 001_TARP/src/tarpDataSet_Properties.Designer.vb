Option Strict Off
Option Explicit On
Namespace TARP
Partial Class tarpDataSet_Properties
#Region "Windows Form Designer generated code "
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpDataSet_Properties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Referenced_Nodes_Only = New System.Windows.Forms.CheckBox
        Me.UserFileView = New System.Windows.Forms.Button
        Me.Output_Frame = New System.Windows.Forms.GroupBox
        Me.Filter_Criteria = New System.Windows.Forms.TextBox
        Me.Filter_Output = New System.Windows.Forms.CheckBox
        Me.Additional_Parameters = New System.Windows.Forms.ListBox
        Me.Transpose_Output = New System.Windows.Forms.CheckBox
        Me.Output_Only_Label = New System.Windows.Forms.Label
        Me.Additional_Parameters_Label = New System.Windows.Forms.Label
        Me.Filter_Renamed = New System.Windows.Forms.GroupBox
        Me.SkipCount = New System.Windows.Forms.NumericUpDown
        Me.IncludeCount = New System.Windows.Forms.NumericUpDown
        Me.lblIncludeTimesteps = New System.Windows.Forms.Label
        Me.lblSkipTimesteps = New System.Windows.Forms.Label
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
        Me.UserFilename = New System.Windows.Forms.TextBox
        Me.UserFormat = New System.Windows.Forms.ComboBox
        Me.UserSheetName = New System.Windows.Forms.ComboBox
        Me.UserFileBrowse = New System.Windows.Forms.Button
        Me.Last_Orbit_Label = New System.Windows.Forms.Label
        Me.Timestep_List_Label = New System.Windows.Forms.Label
        Me.lblUserFilename = New System.Windows.Forms.Label
        Me.lblUserFormat = New System.Windows.Forms.Label
        Me.lblUserSheetName = New System.Windows.Forms.Label
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog
        Me.Timestep_List = New System.Windows.Forms.ListBox
        Me.Last_Orbit_Definition = New System.Windows.Forms.ListBox
        Me.lblTimestepCount = New System.Windows.Forms.Label
        Me.lblOutputTimestepCount = New System.Windows.Forms.Label
        Me.lblLastCycleTimestepCount = New System.Windows.Forms.Label
        Me.DoNotOutputNodeData = New System.Windows.Forms.CheckBox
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
        Me.Referenced_Nodes_Only.Location = New System.Drawing.Point(117, 36)
        Me.Referenced_Nodes_Only.Name = "Referenced_Nodes_Only"
        Me.Referenced_Nodes_Only.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Referenced_Nodes_Only.Size = New System.Drawing.Size(145, 17)
        Me.Referenced_Nodes_Only.TabIndex = 20
        Me.Referenced_Nodes_Only.Text = "..&Referenced Nodes"
        Me.ToolTip1.SetToolTip(Me.Referenced_Nodes_Only, "Only outputs nodes used in a Group, Table, Plot, Parameter, or selected in Workin" & _
                "g Node List")
        Me.Referenced_Nodes_Only.UseVisualStyleBackColor = False
        '
        'UserFileView
        '
        Me.UserFileView.BackColor = System.Drawing.SystemColors.Control
        Me.UserFileView.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFileView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UserFileView.Image = CType(resources.GetObject("UserFileView.Image"), System.Drawing.Image)
        Me.UserFileView.Location = New System.Drawing.Point(560, 8)
        Me.UserFileView.Name = "UserFileView"
        Me.UserFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFileView.Size = New System.Drawing.Size(25, 21)
        Me.UserFileView.TabIndex = 3
        Me.UserFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.UserFileView, "Open Output file in Text Editor")
        Me.UserFileView.UseVisualStyleBackColor = False
        '
        'Output_Frame
        '
        Me.Output_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Output_Frame.Controls.Add(Me.DoNotOutputNodeData)
        Me.Output_Frame.Controls.Add(Me.Filter_Criteria)
        Me.Output_Frame.Controls.Add(Me.Filter_Output)
        Me.Output_Frame.Controls.Add(Me.Referenced_Nodes_Only)
        Me.Output_Frame.Controls.Add(Me.Additional_Parameters)
        Me.Output_Frame.Controls.Add(Me.Transpose_Output)
        Me.Output_Frame.Controls.Add(Me.Output_Only_Label)
        Me.Output_Frame.Controls.Add(Me.Additional_Parameters_Label)
        Me.Output_Frame.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Output_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Output_Frame.Location = New System.Drawing.Point(8, 179)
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
        Me.Filter_Criteria.Location = New System.Drawing.Point(117, 71)
        Me.Filter_Criteria.MaxLength = 0
        Me.Filter_Criteria.Multiline = True
        Me.Filter_Criteria.Name = "Filter_Criteria"
        Me.Filter_Criteria.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Filter_Criteria.Size = New System.Drawing.Size(165, 35)
        Me.Filter_Criteria.TabIndex = 22
        '
        'Filter_Output
        '
        Me.Filter_Output.BackColor = System.Drawing.SystemColors.Control
        Me.Filter_Output.Cursor = System.Windows.Forms.Cursors.Default
        Me.Filter_Output.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Filter_Output.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Filter_Output.Location = New System.Drawing.Point(117, 53)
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
        Me.Output_Only_Label.Location = New System.Drawing.Point(107, 20)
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
        Me.Filter_Renamed.Location = New System.Drawing.Point(8, 336)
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
        Me.Unit_Conversion.Location = New System.Drawing.Point(8, 62)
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
        'UserFilename
        '
        Me.UserFilename.AcceptsReturn = True
        Me.UserFilename.BackColor = System.Drawing.SystemColors.Window
        Me.UserFilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.UserFilename.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserFilename.Location = New System.Drawing.Point(72, 8)
        Me.UserFilename.MaxLength = 0
        Me.UserFilename.Name = "UserFilename"
        Me.UserFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFilename.Size = New System.Drawing.Size(465, 22)
        Me.UserFilename.TabIndex = 1
        Me.UserFilename.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'UserFormat
        '
        Me.UserFormat.BackColor = System.Drawing.SystemColors.Window
        Me.UserFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserFormat.Location = New System.Drawing.Point(72, 31)
        Me.UserFormat.Name = "UserFormat"
        Me.UserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFormat.Size = New System.Drawing.Size(137, 24)
        Me.UserFormat.TabIndex = 5
        '
        'UserSheetName
        '
        Me.UserSheetName.BackColor = System.Drawing.SystemColors.Window
        Me.UserSheetName.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserSheetName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserSheetName.Location = New System.Drawing.Point(280, 31)
        Me.UserSheetName.Name = "UserSheetName"
        Me.UserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserSheetName.Size = New System.Drawing.Size(256, 24)
        Me.UserSheetName.TabIndex = 7
        Me.UserSheetName.Text = "Data1"
        '
        'UserFileBrowse
        '
        Me.UserFileBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.UserFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UserFileBrowse.Image = CType(resources.GetObject("UserFileBrowse.Image"), System.Drawing.Image)
        Me.UserFileBrowse.Location = New System.Drawing.Point(536, 8)
        Me.UserFileBrowse.Name = "UserFileBrowse"
        Me.UserFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFileBrowse.Size = New System.Drawing.Size(25, 21)
        Me.UserFileBrowse.TabIndex = 2
        Me.UserFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UserFileBrowse.UseVisualStyleBackColor = False
        '
        'Last_Orbit_Label
        '
        Me.Last_Orbit_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Last_Orbit_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Last_Orbit_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Last_Orbit_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Last_Orbit_Label.Location = New System.Drawing.Point(448, 62)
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
        Me.Timestep_List_Label.Location = New System.Drawing.Point(304, 62)
        Me.Timestep_List_Label.Name = "Timestep_List_Label"
        Me.Timestep_List_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Timestep_List_Label.Size = New System.Drawing.Size(137, 17)
        Me.Timestep_List_Label.TabIndex = 28
        Me.Timestep_List_Label.Text = "&Output Timesteps"
        Me.Timestep_List_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblUserFilename
        '
        Me.lblUserFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserFilename.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserFilename.Location = New System.Drawing.Point(5, 13)
        Me.lblUserFilename.Name = "lblUserFilename"
        Me.lblUserFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserFilename.Size = New System.Drawing.Size(65, 17)
        Me.lblUserFilename.TabIndex = 0
        Me.lblUserFilename.Text = " File&name"
        '
        'lblUserFormat
        '
        Me.lblUserFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserFormat.Location = New System.Drawing.Point(19, 35)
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
        Me.lblUserSheetName.Location = New System.Drawing.Point(216, 35)
        Me.lblUserSheetName.Name = "lblUserSheetName"
        Me.lblUserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserSheetName.Size = New System.Drawing.Size(64, 20)
        Me.lblUserSheetName.TabIndex = 6
        Me.lblUserSheetName.Text = "&XL Sheet"
        '
        'Timestep_List
        '
        Me.Timestep_List.ItemHeight = 14
        Me.Timestep_List.Location = New System.Drawing.Point(307, 76)
        Me.Timestep_List.Name = "Timestep_List"
        Me.Timestep_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Timestep_List.Size = New System.Drawing.Size(133, 340)
        Me.Timestep_List.TabIndex = 29
        '
        'Last_Orbit_Definition
        '
        Me.Last_Orbit_Definition.ItemHeight = 14
        Me.Last_Orbit_Definition.Location = New System.Drawing.Point(453, 76)
        Me.Last_Orbit_Definition.Name = "Last_Orbit_Definition"
        Me.Last_Orbit_Definition.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Last_Orbit_Definition.Size = New System.Drawing.Size(134, 340)
        Me.Last_Orbit_Definition.TabIndex = 31
        '
        'lblTimestepCount
        '
        Me.lblTimestepCount.Location = New System.Drawing.Point(13, 390)
        Me.lblTimestepCount.Name = "lblTimestepCount"
        Me.lblTimestepCount.Size = New System.Drawing.Size(280, 20)
        Me.lblTimestepCount.TabIndex = 40
        Me.lblTimestepCount.Text = "Total Number of Timesteps:"
        '
        'lblOutputTimestepCount
        '
        Me.lblOutputTimestepCount.Location = New System.Drawing.Point(13, 410)
        Me.lblOutputTimestepCount.Name = "lblOutputTimestepCount"
        Me.lblOutputTimestepCount.Size = New System.Drawing.Size(280, 19)
        Me.lblOutputTimestepCount.TabIndex = 41
        Me.lblOutputTimestepCount.Text = "Total Number of Output Timesteps:"
        '
        'lblLastCycleTimestepCount
        '
        Me.lblLastCycleTimestepCount.Location = New System.Drawing.Point(13, 429)
        Me.lblLastCycleTimestepCount.Name = "lblLastCycleTimestepCount"
        Me.lblLastCycleTimestepCount.Size = New System.Drawing.Size(280, 20)
        Me.lblLastCycleTimestepCount.TabIndex = 42
        Me.lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle:"
        '
        'DoNotOutputNodeData
        '
        Me.DoNotOutputNodeData.BackColor = System.Drawing.SystemColors.Control
        Me.DoNotOutputNodeData.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoNotOutputNodeData.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DoNotOutputNodeData.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DoNotOutputNodeData.Location = New System.Drawing.Point(116, 108)
        Me.DoNotOutputNodeData.Name = "DoNotOutputNodeData"
        Me.DoNotOutputNodeData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DoNotOutputNodeData.Size = New System.Drawing.Size(166, 17)
        Me.DoNotOutputNodeData.TabIndex = 24
        Me.DoNotOutputNodeData.Text = "...Group and Parameter Data"
        Me.DoNotOutputNodeData.UseVisualStyleBackColor = False
        '
        'tarpDataSet_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(604, 558)
        Me.Controls.Add(Me.lblLastCycleTimestepCount)
        Me.Controls.Add(Me.lblOutputTimestepCount)
        Me.Controls.Add(Me.lblTimestepCount)
        Me.Controls.Add(Me.Last_Orbit_Definition)
        Me.Controls.Add(Me.Timestep_List)
        Me.Controls.Add(Me.Output_Frame)
        Me.Controls.Add(Me.Filter_Renamed)
        Me.Controls.Add(Me.Unit_Conversion)
        Me.Controls.Add(Me.UserFilename)
        Me.Controls.Add(Me.UserFormat)
        Me.Controls.Add(Me.UserSheetName)
        Me.Controls.Add(Me.UserFileView)
        Me.Controls.Add(Me.UserFileBrowse)
        Me.Controls.Add(Me.Last_Orbit_Label)
        Me.Controls.Add(Me.Timestep_List_Label)
        Me.Controls.Add(Me.lblUserFilename)
        Me.Controls.Add(Me.lblUserFormat)
        Me.Controls.Add(Me.lblUserSheetName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 24)
        Me.Name = "tarpDataSet_Properties"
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
    Public WithEvents DoNotOutputNodeData As System.Windows.Forms.CheckBox
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Filter_Criteria As System.Windows.Forms.TextBox
    Public WithEvents Filter_Output As System.Windows.Forms.CheckBox
    Public WithEvents Referenced_Nodes_Only As System.Windows.Forms.CheckBox
    Public WithEvents Additional_Parameters As System.Windows.Forms.ListBox
    Public WithEvents Transpose_Output As System.Windows.Forms.CheckBox
    Public WithEvents Output_Only_Label As System.Windows.Forms.Label
    Public WithEvents Additional_Parameters_Label As System.Windows.Forms.Label
    Public WithEvents Output_Frame As System.Windows.Forms.GroupBox
    Public WithEvents Include_notimesteps As TextBox
    Public WithEvents Skip_notimesteps As TextBox
    Public WithEvents Include_notimesteps_UpDown As Label
    Public WithEvents Skip_notimesteps_UpDown As Label
    Public WithEvents Filter_Renamed As System.Windows.Forms.GroupBox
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

    Public WithEvents UserFilename As System.Windows.Forms.TextBox
    Public WithEvents UserFormat As System.Windows.Forms.ComboBox
    Public WithEvents UserSheetName As System.Windows.Forms.ComboBox
    Public WithEvents UserFileView As System.Windows.Forms.Button
    Public WithEvents UserFileBrowse As System.Windows.Forms.Button
    Public WithEvents Last_Orbit_Label As System.Windows.Forms.Label
    Public WithEvents Timestep_List_Label As System.Windows.Forms.Label
    Public WithEvents lblUserFilename As System.Windows.Forms.Label
    Public WithEvents lblUserFormat As System.Windows.Forms.Label
    Public WithEvents lblUserSheetName As System.Windows.Forms.Label
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timestep_List As System.Windows.Forms.ListBox
    Friend WithEvents Last_Orbit_Definition As System.Windows.Forms.ListBox

    Friend WithEvents IncludeCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents SkipCount As System.Windows.Forms.NumericUpDown
    Public WithEvents lblIncludeTimesteps As System.Windows.Forms.Label
    Public WithEvents lblSkipTimesteps As System.Windows.Forms.Label
    Friend WithEvents lblTimestepCount As System.Windows.Forms.Label
    Friend WithEvents lblOutputTimestepCount As System.Windows.Forms.Label
    Friend WithEvents lblLastCycleTimestepCount As System.Windows.Forms.Label
#End Region
End Class
End Namespace
