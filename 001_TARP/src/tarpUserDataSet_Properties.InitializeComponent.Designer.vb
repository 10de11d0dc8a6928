Namespace TARP
Partial Class tarpUserDataSet_Properties
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpUserDataSet_Properties))
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Groups")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Submodels")
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Output_Frame = New System.Windows.Forms.GroupBox()
        Me.Additional_Parameters = New System.Windows.Forms.ListBox()
        Me.Filter_Renamed = New System.Windows.Forms.GroupBox()
        Me.SkipCount = New System.Windows.Forms.NumericUpDown()
        Me.IncludeCount = New System.Windows.Forms.NumericUpDown()
        Me.lblIncludeTimesteps = New System.Windows.Forms.Label()
        Me.lblSkipTimesteps = New System.Windows.Forms.Label()
        Me.UserFormat = New System.Windows.Forms.ComboBox()
        Me.UserSheetName = New System.Windows.Forms.ComboBox()
        Me.Last_Orbit_Label = New System.Windows.Forms.Label()
        Me.Timestep_List_Label = New System.Windows.Forms.Label()
        Me.lblUserFormat = New System.Windows.Forms.Label()
        Me.lblUserSheetName = New System.Windows.Forms.Label()
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.Timestep_List = New System.Windows.Forms.ListBox()
        Me.Last_Orbit_Definition = New System.Windows.Forms.ListBox()
        Me.lblTimestepCount = New System.Windows.Forms.Label()
        Me.lblOutputTimestepCount = New System.Windows.Forms.Label()
        Me.lblLastCycleTimestepCount = New System.Windows.Forms.Label()
        Me.lblToffset = New System.Windows.Forms.Label()
        Me.lblSigma = New System.Windows.Forms.Label()
        Me.txtToffset = New System.Windows.Forms.TextBox()
        Me.txtSigma = New System.Windows.Forms.TextBox()
        Me.InputFile = New System.Windows.Forms.TextBox()
        Me.OutputFile = New System.Windows.Forms.TextBox()
        Me.EnvHeatFile = New System.Windows.Forms.TextBox()
        Me.RadkFile = New System.Windows.Forms.TextBox()
        Me.OutputFileBrowse = New System.Windows.Forms.Button()
        Me.OutputFileView = New System.Windows.Forms.Button()
        Me.lblOutputFile = New System.Windows.Forms.Label()
        Me.lblInputFile = New System.Windows.Forms.Label()
        Me.lblEnvHeatFile = New System.Windows.Forms.Label()
        Me.lblRadkFile = New System.Windows.Forms.Label()
        Me.InputFileView = New System.Windows.Forms.Button()
        Me.InputFileBrowse = New System.Windows.Forms.Button()
        Me.EnvHeatFileView = New System.Windows.Forms.Button()
        Me.EnvHeatFileBrowse = New System.Windows.Forms.Button()
        Me.RadkFileView = New System.Windows.Forms.Button()
        Me.RadkFileBrowse = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Group = New System.Windows.Forms.RadioButton()
        Me.Submodel = New System.Windows.Forms.RadioButton()
        Me.Nodal = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.RadkCond = New System.Windows.Forms.RadioButton()
        Me.RadCond = New System.Windows.Forms.RadioButton()
        Me.LinCond = New System.Windows.Forms.RadioButton()
        Me.RadkHeatFlow = New System.Windows.Forms.RadioButton()
        Me.Backload = New System.Windows.Forms.RadioButton()
        Me.SinkTemp = New System.Windows.Forms.RadioButton()
        Me.RadHeatFlow = New System.Windows.Forms.RadioButton()
        Me.LinHeatFlow = New System.Windows.Forms.RadioButton()
        Me.TotHeatFlow = New System.Windows.Forms.RadioButton()
        Me.Capacitance = New System.Windows.Forms.RadioButton()
        Me.EnvHeat = New System.Windows.Forms.RadioButton()
        Me.Heat = New System.Windows.Forms.RadioButton()
        Me.MaxTemp = New System.Windows.Forms.RadioButton()
        Me.MinTemp = New System.Windows.Forms.RadioButton()
        Me.Temperature = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NodeGroupJ = New System.Windows.Forms.TextBox()
        Me.NodeGroupI = New System.Windows.Forms.TextBox()
        Me.lblNodeGroupi = New System.Windows.Forms.Label()
        Me.lblNodeGroupJ = New System.Windows.Forms.Label()
        Me.AddNodeGroupI = New System.Windows.Forms.Button()
        Me.AddNodeGroupJ = New System.Windows.Forms.Button()
        Me.AddToList = New System.Windows.Forms.Button()
        Me.DataList = New System.Windows.Forms.ListBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.UserInput = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.AddToListUser = New System.Windows.Forms.Button()
        Me.GroupTree = New System.Windows.Forms.TreeView()
        Me.Output_Frame.SuspendLayout()
        Me.Filter_Renamed.SuspendLayout()
        CType(Me.SkipCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IncludeCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Output_Frame
        '
        Me.Output_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Output_Frame.Controls.Add(Me.Additional_Parameters)
        Me.Output_Frame.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Bold)
        Me.Output_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Output_Frame.Location = New System.Drawing.Point(10, 234)
        Me.Output_Frame.Name = "Output_Frame"
        Me.Output_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Output_Frame.Size = New System.Drawing.Size(124, 138)
        Me.Output_Frame.TabIndex = 20
        Me.Output_Frame.TabStop = False
        Me.Output_Frame.Text = "Output Options"
        '
        'Additional_Parameters
        '
        Me.Additional_Parameters.BackColor = System.Drawing.SystemColors.Window
        Me.Additional_Parameters.Cursor = System.Windows.Forms.Cursors.Default
        Me.Additional_Parameters.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.Additional_Parameters.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Additional_Parameters.ItemHeight = 15
        Me.Additional_Parameters.Items.AddRange(New Object() {"Minimum", "Average", "Maximum", "Time Min", "Time Max", "Delta"})
        Me.Additional_Parameters.Location = New System.Drawing.Point(8, 21)
        Me.Additional_Parameters.Name = "Additional_Parameters"
        Me.Additional_Parameters.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Additional_Parameters.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Additional_Parameters.Size = New System.Drawing.Size(110, 109)
        Me.Additional_Parameters.TabIndex = 18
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
        Me.Filter_Renamed.Location = New System.Drawing.Point(10, 606)
        Me.Filter_Renamed.Name = "Filter_Renamed"
        Me.Filter_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Filter_Renamed.Size = New System.Drawing.Size(287, 49)
        Me.Filter_Renamed.TabIndex = 13
        Me.Filter_Renamed.TabStop = False
        Me.Filter_Renamed.Text = "Output Timestep Patterns"
        '
        'SkipCount
        '
        Me.SkipCount.Location = New System.Drawing.Point(185, 26)
        Me.SkipCount.Name = "SkipCount"
        Me.SkipCount.Size = New System.Drawing.Size(31, 19)
        Me.SkipCount.TabIndex = 21
        '
        'IncludeCount
        '
        Me.IncludeCount.Location = New System.Drawing.Point(56, 26)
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
        Me.lblIncludeTimesteps.Location = New System.Drawing.Point(8, 28)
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
        Me.lblSkipTimesteps.Location = New System.Drawing.Point(152, 28)
        Me.lblSkipTimesteps.Name = "lblSkipTimesteps"
        Me.lblSkipTimesteps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblSkipTimesteps.Size = New System.Drawing.Size(130, 17)
        Me.lblSkipTimesteps.TabIndex = 27
        Me.lblSkipTimesteps.Text = "Skip              Timesteps"
        '
        'UserFormat
        '
        Me.UserFormat.BackColor = System.Drawing.SystemColors.Window
        Me.UserFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserFormat.Location = New System.Drawing.Point(90, 109)
        Me.UserFormat.Name = "UserFormat"
        Me.UserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFormat.Size = New System.Drawing.Size(154, 24)
        Me.UserFormat.TabIndex = 5
        '
        'UserSheetName
        '
        Me.UserSheetName.BackColor = System.Drawing.SystemColors.Window
        Me.UserSheetName.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserSheetName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserSheetName.Location = New System.Drawing.Point(309, 109)
        Me.UserSheetName.Name = "UserSheetName"
        Me.UserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserSheetName.Size = New System.Drawing.Size(127, 24)
        Me.UserSheetName.TabIndex = 7
        Me.UserSheetName.Text = "Data1"
        '
        'Last_Orbit_Label
        '
        Me.Last_Orbit_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Last_Orbit_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Last_Orbit_Label.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Last_Orbit_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Last_Orbit_Label.Location = New System.Drawing.Point(476, 592)
        Me.Last_Orbit_Label.Name = "Last_Orbit_Label"
        Me.Last_Orbit_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Last_Orbit_Label.Size = New System.Drawing.Size(166, 17)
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
        Me.Timestep_List_Label.Location = New System.Drawing.Point(303, 592)
        Me.Timestep_List_Label.Name = "Timestep_List_Label"
        Me.Timestep_List_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Timestep_List_Label.Size = New System.Drawing.Size(167, 17)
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
        Me.lblUserFormat.Location = New System.Drawing.Point(4, 109)
        Me.lblUserFormat.Name = "lblUserFormat"
        Me.lblUserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserFormat.Size = New System.Drawing.Size(80, 16)
        Me.lblUserFormat.TabIndex = 4
        Me.lblUserFormat.Text = "Form&at"
        '
        'lblUserSheetName
        '
        Me.lblUserSheetName.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserSheetName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserSheetName.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserSheetName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserSheetName.Location = New System.Drawing.Point(250, 113)
        Me.lblUserSheetName.Name = "lblUserSheetName"
        Me.lblUserSheetName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUserSheetName.Size = New System.Drawing.Size(64, 20)
        Me.lblUserSheetName.TabIndex = 6
        Me.lblUserSheetName.Text = "&XL Sheet"
        '
        'Timestep_List
        '
        Me.Timestep_List.ItemHeight = 14
        Me.Timestep_List.Location = New System.Drawing.Point(302, 606)
        Me.Timestep_List.Name = "Timestep_List"
        Me.Timestep_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Timestep_List.Size = New System.Drawing.Size(168, 116)
        Me.Timestep_List.TabIndex = 29
        '
        'Last_Orbit_Definition
        '
        Me.Last_Orbit_Definition.ItemHeight = 14
        Me.Last_Orbit_Definition.Location = New System.Drawing.Point(476, 606)
        Me.Last_Orbit_Definition.Name = "Last_Orbit_Definition"
        Me.Last_Orbit_Definition.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Last_Orbit_Definition.Size = New System.Drawing.Size(168, 116)
        Me.Last_Orbit_Definition.TabIndex = 31
        '
        'lblTimestepCount
        '
        Me.lblTimestepCount.Location = New System.Drawing.Point(15, 660)
        Me.lblTimestepCount.Name = "lblTimestepCount"
        Me.lblTimestepCount.Size = New System.Drawing.Size(280, 20)
        Me.lblTimestepCount.TabIndex = 40
        Me.lblTimestepCount.Text = "Total Number of Timesteps:"
        '
        'lblOutputTimestepCount
        '
        Me.lblOutputTimestepCount.Location = New System.Drawing.Point(15, 680)
        Me.lblOutputTimestepCount.Name = "lblOutputTimestepCount"
        Me.lblOutputTimestepCount.Size = New System.Drawing.Size(280, 19)
        Me.lblOutputTimestepCount.TabIndex = 41
        Me.lblOutputTimestepCount.Text = "Total Number of Output Timesteps:"
        '
        'lblLastCycleTimestepCount
        '
        Me.lblLastCycleTimestepCount.Location = New System.Drawing.Point(15, 699)
        Me.lblLastCycleTimestepCount.Name = "lblLastCycleTimestepCount"
        Me.lblLastCycleTimestepCount.Size = New System.Drawing.Size(280, 20)
        Me.lblLastCycleTimestepCount.TabIndex = 42
        Me.lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle:"
        '
        'lblToffset
        '
        Me.lblToffset.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblToffset.Location = New System.Drawing.Point(546, 114)
        Me.lblToffset.Name = "lblToffset"
        Me.lblToffset.Size = New System.Drawing.Size(46, 18)
        Me.lblToffset.TabIndex = 56
        Me.lblToffset.Text = "Toffset"
        '
        'lblSigma
        '
        Me.lblSigma.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSigma.Location = New System.Drawing.Point(441, 114)
        Me.lblSigma.Name = "lblSigma"
        Me.lblSigma.Size = New System.Drawing.Size(52, 18)
        Me.lblSigma.TabIndex = 55
        Me.lblSigma.Text = "Sigma"
        '
        'txtToffset
        '
        Me.txtToffset.Location = New System.Drawing.Point(596, 112)
        Me.txtToffset.Name = "txtToffset"
        Me.txtToffset.Size = New System.Drawing.Size(48, 20)
        Me.txtToffset.TabIndex = 22
        Me.txtToffset.Text = "273.15"
        '
        'txtSigma
        '
        Me.txtSigma.Location = New System.Drawing.Point(487, 112)
        Me.txtSigma.Name = "txtSigma"
        Me.txtSigma.Size = New System.Drawing.Size(56, 20)
        Me.txtSigma.TabIndex = 21
        Me.txtSigma.Text = "5.67E-8"
        '
        'InputFile
        '
        Me.InputFile.Location = New System.Drawing.Point(90, 32)
        Me.InputFile.Name = "InputFile"
        Me.InputFile.Size = New System.Drawing.Size(499, 20)
        Me.InputFile.TabIndex = 67
        '
        'OutputFile
        '
        Me.OutputFile.Location = New System.Drawing.Point(90, 7)
        Me.OutputFile.Name = "OutputFile"
        Me.OutputFile.Size = New System.Drawing.Size(499, 20)
        Me.OutputFile.TabIndex = 54
        '
        'EnvHeatFile
        '
        Me.EnvHeatFile.Location = New System.Drawing.Point(90, 56)
        Me.EnvHeatFile.Name = "EnvHeatFile"
        Me.EnvHeatFile.Size = New System.Drawing.Size(499, 20)
        Me.EnvHeatFile.TabIndex = 71
        '
        'RadkFile
        '
        Me.RadkFile.Location = New System.Drawing.Point(90, 80)
        Me.RadkFile.Name = "RadkFile"
        Me.RadkFile.Size = New System.Drawing.Size(499, 20)
        Me.RadkFile.TabIndex = 75
        '
        'OutputFileBrowse
        '
        Me.OutputFileBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.OutputFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutputFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutputFileBrowse.Image = CType(resources.GetObject("OutputFileBrowse.Image"), System.Drawing.Image)
        Me.OutputFileBrowse.Location = New System.Drawing.Point(595, 4)
        Me.OutputFileBrowse.Name = "OutputFileBrowse"
        Me.OutputFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputFileBrowse.Size = New System.Drawing.Size(25, 21)
        Me.OutputFileBrowse.TabIndex = 55
        Me.OutputFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.OutputFileBrowse.UseVisualStyleBackColor = False
        '
        'OutputFileView
        '
        Me.OutputFileView.BackColor = System.Drawing.SystemColors.Control
        Me.OutputFileView.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutputFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputFileView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutputFileView.Image = CType(resources.GetObject("OutputFileView.Image"), System.Drawing.Image)
        Me.OutputFileView.Location = New System.Drawing.Point(619, 4)
        Me.OutputFileView.Name = "OutputFileView"
        Me.OutputFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputFileView.Size = New System.Drawing.Size(25, 21)
        Me.OutputFileView.TabIndex = 61
        Me.OutputFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.OutputFileView.UseVisualStyleBackColor = False
        '
        'lblOutputFile
        '
        Me.lblOutputFile.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.lblOutputFile.Location = New System.Drawing.Point(4, 10)
        Me.lblOutputFile.Name = "lblOutputFile"
        Me.lblOutputFile.Size = New System.Drawing.Size(80, 16)
        Me.lblOutputFile.TabIndex = 60
        Me.lblOutputFile.Text = "Output File"
        '
        'lblInputFile
        '
        Me.lblInputFile.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.lblInputFile.Location = New System.Drawing.Point(4, 35)
        Me.lblInputFile.Name = "lblInputFile"
        Me.lblInputFile.Size = New System.Drawing.Size(80, 16)
        Me.lblInputFile.TabIndex = 59
        Me.lblInputFile.Text = "Input File"
        '
        'lblEnvHeatFile
        '
        Me.lblEnvHeatFile.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.lblEnvHeatFile.Location = New System.Drawing.Point(4, 58)
        Me.lblEnvHeatFile.Name = "lblEnvHeatFile"
        Me.lblEnvHeatFile.Size = New System.Drawing.Size(93, 16)
        Me.lblEnvHeatFile.TabIndex = 58
        Me.lblEnvHeatFile.Text = "Env Heat File"
        '
        'lblRadkFile
        '
        Me.lblRadkFile.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.lblRadkFile.Location = New System.Drawing.Point(4, 82)
        Me.lblRadkFile.Name = "lblRadkFile"
        Me.lblRadkFile.Size = New System.Drawing.Size(80, 16)
        Me.lblRadkFile.TabIndex = 57
        Me.lblRadkFile.Text = "Radk File"
        '
        'InputFileView
        '
        Me.InputFileView.BackColor = System.Drawing.SystemColors.Control
        Me.InputFileView.Cursor = System.Windows.Forms.Cursors.Default
        Me.InputFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InputFileView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InputFileView.Image = CType(resources.GetObject("InputFileView.Image"), System.Drawing.Image)
        Me.InputFileView.Location = New System.Drawing.Point(619, 29)
        Me.InputFileView.Name = "InputFileView"
        Me.InputFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InputFileView.Size = New System.Drawing.Size(25, 21)
        Me.InputFileView.TabIndex = 69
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
        Me.InputFileBrowse.Location = New System.Drawing.Point(595, 29)
        Me.InputFileBrowse.Name = "InputFileBrowse"
        Me.InputFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InputFileBrowse.Size = New System.Drawing.Size(25, 21)
        Me.InputFileBrowse.TabIndex = 68
        Me.InputFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.InputFileBrowse.UseVisualStyleBackColor = False
        '
        'EnvHeatFileView
        '
        Me.EnvHeatFileView.BackColor = System.Drawing.SystemColors.Control
        Me.EnvHeatFileView.Cursor = System.Windows.Forms.Cursors.Default
        Me.EnvHeatFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnvHeatFileView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EnvHeatFileView.Image = CType(resources.GetObject("EnvHeatFileView.Image"), System.Drawing.Image)
        Me.EnvHeatFileView.Location = New System.Drawing.Point(619, 53)
        Me.EnvHeatFileView.Name = "EnvHeatFileView"
        Me.EnvHeatFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EnvHeatFileView.Size = New System.Drawing.Size(25, 21)
        Me.EnvHeatFileView.TabIndex = 73
        Me.EnvHeatFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.EnvHeatFileView.UseVisualStyleBackColor = False
        '
        'EnvHeatFileBrowse
        '
        Me.EnvHeatFileBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.EnvHeatFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.EnvHeatFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnvHeatFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.EnvHeatFileBrowse.Image = CType(resources.GetObject("EnvHeatFileBrowse.Image"), System.Drawing.Image)
        Me.EnvHeatFileBrowse.Location = New System.Drawing.Point(595, 53)
        Me.EnvHeatFileBrowse.Name = "EnvHeatFileBrowse"
        Me.EnvHeatFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EnvHeatFileBrowse.Size = New System.Drawing.Size(25, 21)
        Me.EnvHeatFileBrowse.TabIndex = 72
        Me.EnvHeatFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.EnvHeatFileBrowse.UseVisualStyleBackColor = False
        '
        'RadkFileView
        '
        Me.RadkFileView.BackColor = System.Drawing.SystemColors.Control
        Me.RadkFileView.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadkFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadkFileView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadkFileView.Image = CType(resources.GetObject("RadkFileView.Image"), System.Drawing.Image)
        Me.RadkFileView.Location = New System.Drawing.Point(619, 77)
        Me.RadkFileView.Name = "RadkFileView"
        Me.RadkFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadkFileView.Size = New System.Drawing.Size(25, 21)
        Me.RadkFileView.TabIndex = 77
        Me.RadkFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RadkFileView.UseVisualStyleBackColor = False
        '
        'RadkFileBrowse
        '
        Me.RadkFileBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.RadkFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.RadkFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadkFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadkFileBrowse.Image = CType(resources.GetObject("RadkFileBrowse.Image"), System.Drawing.Image)
        Me.RadkFileBrowse.Location = New System.Drawing.Point(595, 77)
        Me.RadkFileBrowse.Name = "RadkFileBrowse"
        Me.RadkFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadkFileBrowse.Size = New System.Drawing.Size(25, 21)
        Me.RadkFileBrowse.TabIndex = 76
        Me.RadkFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RadkFileBrowse.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.Group)
        Me.GroupBox1.Controls.Add(Me.Submodel)
        Me.GroupBox1.Controls.Add(Me.Nodal)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Bold)
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(10, 142)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(124, 89)
        Me.GroupBox1.TabIndex = 79
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "1. Level"
        '
        'Group
        '
        Me.Group.AutoSize = True
        Me.Group.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Group.Location = New System.Drawing.Point(6, 66)
        Me.Group.Name = "Group"
        Me.Group.Size = New System.Drawing.Size(93, 20)
        Me.Group.TabIndex = 81
        Me.Group.Text = "GRP:Group"
        Me.Group.UseVisualStyleBackColor = True
        '
        'Submodel
        '
        Me.Submodel.AutoSize = True
        Me.Submodel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Submodel.Location = New System.Drawing.Point(6, 46)
        Me.Submodel.Name = "Submodel"
        Me.Submodel.Size = New System.Drawing.Size(115, 20)
        Me.Submodel.TabIndex = 80
        Me.Submodel.Text = "SUB:Submodel"
        Me.Submodel.UseVisualStyleBackColor = True
        '
        'Nodal
        '
        Me.Nodal.AutoSize = True
        Me.Nodal.Checked = True
        Me.Nodal.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Nodal.Location = New System.Drawing.Point(6, 26)
        Me.Nodal.Name = "Nodal"
        Me.Nodal.Size = New System.Drawing.Size(91, 20)
        Me.Nodal.TabIndex = 79
        Me.Nodal.TabStop = True
        Me.Nodal.Text = "NOD:Nodal"
        Me.Nodal.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.RadkCond)
        Me.GroupBox2.Controls.Add(Me.RadCond)
        Me.GroupBox2.Controls.Add(Me.LinCond)
        Me.GroupBox2.Controls.Add(Me.RadkHeatFlow)
        Me.GroupBox2.Controls.Add(Me.Backload)
        Me.GroupBox2.Controls.Add(Me.SinkTemp)
        Me.GroupBox2.Controls.Add(Me.RadHeatFlow)
        Me.GroupBox2.Controls.Add(Me.LinHeatFlow)
        Me.GroupBox2.Controls.Add(Me.TotHeatFlow)
        Me.GroupBox2.Controls.Add(Me.Capacitance)
        Me.GroupBox2.Controls.Add(Me.EnvHeat)
        Me.GroupBox2.Controls.Add(Me.Heat)
        Me.GroupBox2.Controls.Add(Me.MaxTemp)
        Me.GroupBox2.Controls.Add(Me.MinTemp)
        Me.GroupBox2.Controls.Add(Me.Temperature)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Bold)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(141, 142)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(318, 230)
        Me.GroupBox2.TabIndex = 80
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "2. Data"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(140, 30)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(129, 16)
        Me.Label3.TabIndex = 96
        Me.Label3.Text = "Node/Group I to J"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(2, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(97, 16)
        Me.Label2.TabIndex = 95
        Me.Label2.Text = "Node/Group I"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadkCond
        '
        Me.RadkCond.Enabled = False
        Me.RadkCond.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadkCond.Location = New System.Drawing.Point(147, 168)
        Me.RadkCond.Name = "RadkCond"
        Me.RadkCond.Size = New System.Drawing.Size(165, 20)
        Me.RadkCond.TabIndex = 94
        Me.RadkCond.Text = "GK:Radk Conductance"
        Me.RadkCond.UseVisualStyleBackColor = True
        '
        'RadCond
        '
        Me.RadCond.AutoSize = True
        Me.RadCond.Enabled = False
        Me.RadCond.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadCond.Location = New System.Drawing.Point(147, 149)
        Me.RadCond.Name = "RadCond"
        Me.RadCond.Size = New System.Drawing.Size(152, 20)
        Me.RadCond.TabIndex = 93
        Me.RadCond.Text = "GR:Rad Conductance"
        Me.RadCond.UseVisualStyleBackColor = True
        '
        'LinCond
        '
        Me.LinCond.AutoSize = True
        Me.LinCond.Enabled = False
        Me.LinCond.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinCond.Location = New System.Drawing.Point(147, 129)
        Me.LinCond.Name = "LinCond"
        Me.LinCond.Size = New System.Drawing.Size(144, 20)
        Me.LinCond.TabIndex = 92
        Me.LinCond.Text = "GL:Lin Conductance"
        Me.LinCond.UseVisualStyleBackColor = True
        '
        'RadkHeatFlow
        '
        Me.RadkHeatFlow.AutoSize = True
        Me.RadkHeatFlow.Enabled = False
        Me.RadkHeatFlow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadkHeatFlow.Location = New System.Drawing.Point(147, 109)
        Me.RadkHeatFlow.Name = "RadkHeatFlow"
        Me.RadkHeatFlow.Size = New System.Drawing.Size(148, 20)
        Me.RadkHeatFlow.TabIndex = 91
        Me.RadkHeatFlow.Text = "HFK:Radk Heat Flow"
        Me.RadkHeatFlow.UseVisualStyleBackColor = True
        '
        'Backload
        '
        Me.Backload.AutoSize = True
        Me.Backload.Enabled = False
        Me.Backload.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Backload.Location = New System.Drawing.Point(8, 168)
        Me.Backload.Name = "Backload"
        Me.Backload.Size = New System.Drawing.Size(100, 20)
        Me.Backload.TabIndex = 90
        Me.Backload.Text = "BL:Backload"
        Me.Backload.UseVisualStyleBackColor = True
        '
        'SinkTemp
        '
        Me.SinkTemp.AutoSize = True
        Me.SinkTemp.Enabled = False
        Me.SinkTemp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SinkTemp.Location = New System.Drawing.Point(8, 148)
        Me.SinkTemp.Name = "SinkTemp"
        Me.SinkTemp.Size = New System.Drawing.Size(121, 20)
        Me.SinkTemp.TabIndex = 89
        Me.SinkTemp.Text = "SINK:Sink Temp"
        Me.SinkTemp.UseVisualStyleBackColor = True
        '
        'RadHeatFlow
        '
        Me.RadHeatFlow.AutoSize = True
        Me.RadHeatFlow.Enabled = False
        Me.RadHeatFlow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadHeatFlow.Location = New System.Drawing.Point(147, 89)
        Me.RadHeatFlow.Name = "RadHeatFlow"
        Me.RadHeatFlow.Size = New System.Drawing.Size(141, 20)
        Me.RadHeatFlow.TabIndex = 88
        Me.RadHeatFlow.Text = "HFR:Rad Heat Flow"
        Me.RadHeatFlow.UseVisualStyleBackColor = True
        '
        'LinHeatFlow
        '
        Me.LinHeatFlow.AutoSize = True
        Me.LinHeatFlow.Enabled = False
        Me.LinHeatFlow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinHeatFlow.Location = New System.Drawing.Point(147, 69)
        Me.LinHeatFlow.Name = "LinHeatFlow"
        Me.LinHeatFlow.Size = New System.Drawing.Size(133, 20)
        Me.LinHeatFlow.TabIndex = 87
        Me.LinHeatFlow.Text = "HFL:Lin Heat Flow"
        Me.LinHeatFlow.UseVisualStyleBackColor = True
        '
        'TotHeatFlow
        '
        Me.TotHeatFlow.AutoSize = True
        Me.TotHeatFlow.Enabled = False
        Me.TotHeatFlow.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotHeatFlow.Location = New System.Drawing.Point(147, 49)
        Me.TotHeatFlow.Name = "TotHeatFlow"
        Me.TotHeatFlow.Size = New System.Drawing.Size(126, 20)
        Me.TotHeatFlow.TabIndex = 86
        Me.TotHeatFlow.Text = "HF:Tot Heat Flow"
        Me.TotHeatFlow.UseVisualStyleBackColor = True
        '
        'Capacitance
        '
        Me.Capacitance.AutoSize = True
        Me.Capacitance.Enabled = False
        Me.Capacitance.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Capacitance.Location = New System.Drawing.Point(8, 188)
        Me.Capacitance.Name = "Capacitance"
        Me.Capacitance.Size = New System.Drawing.Size(129, 20)
        Me.Capacitance.TabIndex = 84
        Me.Capacitance.Text = "CAP:Capacitance"
        Me.Capacitance.UseVisualStyleBackColor = True
        '
        'EnvHeat
        '
        Me.EnvHeat.AutoSize = True
        Me.EnvHeat.Enabled = False
        Me.EnvHeat.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EnvHeat.Location = New System.Drawing.Point(8, 129)
        Me.EnvHeat.Name = "EnvHeat"
        Me.EnvHeat.Size = New System.Drawing.Size(109, 20)
        Me.EnvHeat.TabIndex = 83
        Me.EnvHeat.Text = "ENV:Env Heat"
        Me.EnvHeat.UseVisualStyleBackColor = True
        '
        'Heat
        '
        Me.Heat.AutoSize = True
        Me.Heat.Enabled = False
        Me.Heat.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Heat.Location = New System.Drawing.Point(8, 109)
        Me.Heat.Name = "Heat"
        Me.Heat.Size = New System.Drawing.Size(121, 20)
        Me.Heat.TabIndex = 82
        Me.Heat.Text = "HEAT:Heat Load"
        Me.Heat.UseVisualStyleBackColor = True
        '
        'MaxTemp
        '
        Me.MaxTemp.AutoSize = True
        Me.MaxTemp.Enabled = False
        Me.MaxTemp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxTemp.Location = New System.Drawing.Point(8, 89)
        Me.MaxTemp.Name = "MaxTemp"
        Me.MaxTemp.Size = New System.Drawing.Size(124, 20)
        Me.MaxTemp.TabIndex = 81
        Me.MaxTemp.Text = "TMAX:Max Temp"
        Me.MaxTemp.UseVisualStyleBackColor = True
        '
        'MinTemp
        '
        Me.MinTemp.AutoSize = True
        Me.MinTemp.Enabled = False
        Me.MinTemp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinTemp.Location = New System.Drawing.Point(8, 69)
        Me.MinTemp.Name = "MinTemp"
        Me.MinTemp.Size = New System.Drawing.Size(116, 20)
        Me.MinTemp.TabIndex = 80
        Me.MinTemp.Text = "TMIN:Min Temp"
        Me.MinTemp.UseVisualStyleBackColor = True
        '
        'Temperature
        '
        Me.Temperature.AutoSize = True
        Me.Temperature.Checked = True
        Me.Temperature.Enabled = False
        Me.Temperature.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Temperature.Location = New System.Drawing.Point(8, 49)
        Me.Temperature.Name = "Temperature"
        Me.Temperature.Size = New System.Drawing.Size(137, 20)
        Me.Temperature.TabIndex = 79
        Me.Temperature.TabStop = True
        Me.Temperature.Text = "TEMP:Temperature"
        Me.Temperature.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(465, 142)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(179, 22)
        Me.Label1.TabIndex = 82
        Me.Label1.Text = "3. Node/Group Selection"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NodeGroupJ
        '
        Me.NodeGroupJ.Enabled = False
        Me.NodeGroupJ.Location = New System.Drawing.Point(465, 381)
        Me.NodeGroupJ.Name = "NodeGroupJ"
        Me.NodeGroupJ.Size = New System.Drawing.Size(156, 20)
        Me.NodeGroupJ.TabIndex = 54
        '
        'NodeGroupI
        '
        Me.NodeGroupI.Location = New System.Drawing.Point(195, 380)
        Me.NodeGroupI.Name = "NodeGroupI"
        Me.NodeGroupI.Size = New System.Drawing.Size(156, 20)
        Me.NodeGroupI.TabIndex = 54
        '
        'lblNodeGroupi
        '
        Me.lblNodeGroupi.BackColor = System.Drawing.SystemColors.Control
        Me.lblNodeGroupi.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNodeGroupi.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeGroupi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNodeGroupi.Location = New System.Drawing.Point(109, 378)
        Me.lblNodeGroupi.Name = "lblNodeGroupi"
        Me.lblNodeGroupi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNodeGroupi.Size = New System.Drawing.Size(91, 22)
        Me.lblNodeGroupi.TabIndex = 83
        Me.lblNodeGroupi.Text = "Node/Group I"
        Me.lblNodeGroupi.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNodeGroupJ
        '
        Me.lblNodeGroupJ.BackColor = System.Drawing.SystemColors.Control
        Me.lblNodeGroupJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblNodeGroupJ.Enabled = False
        Me.lblNodeGroupJ.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeGroupJ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblNodeGroupJ.Location = New System.Drawing.Point(379, 379)
        Me.lblNodeGroupJ.Name = "lblNodeGroupJ"
        Me.lblNodeGroupJ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblNodeGroupJ.Size = New System.Drawing.Size(91, 22)
        Me.lblNodeGroupJ.TabIndex = 84
        Me.lblNodeGroupJ.Text = "Node/Group J"
        Me.lblNodeGroupJ.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AddNodeGroupI
        '
        Me.AddNodeGroupI.BackColor = System.Drawing.SystemColors.Control
        Me.AddNodeGroupI.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddNodeGroupI.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.AddNodeGroupI.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddNodeGroupI.Location = New System.Drawing.Point(350, 380)
        Me.AddNodeGroupI.Name = "AddNodeGroupI"
        Me.AddNodeGroupI.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddNodeGroupI.Size = New System.Drawing.Size(25, 21)
        Me.AddNodeGroupI.TabIndex = 85
        Me.AddNodeGroupI.Text = "+"
        Me.AddNodeGroupI.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.AddNodeGroupI.UseVisualStyleBackColor = False
        '
        'AddNodeGroupJ
        '
        Me.AddNodeGroupJ.BackColor = System.Drawing.SystemColors.Control
        Me.AddNodeGroupJ.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddNodeGroupJ.Enabled = False
        Me.AddNodeGroupJ.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.AddNodeGroupJ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddNodeGroupJ.Location = New System.Drawing.Point(621, 381)
        Me.AddNodeGroupJ.Name = "AddNodeGroupJ"
        Me.AddNodeGroupJ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddNodeGroupJ.Size = New System.Drawing.Size(25, 21)
        Me.AddNodeGroupJ.TabIndex = 86
        Me.AddNodeGroupJ.Text = "+"
        Me.AddNodeGroupJ.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.AddNodeGroupJ.UseVisualStyleBackColor = False
        '
        'AddToList
        '
        Me.AddToList.BackColor = System.Drawing.SystemColors.Control
        Me.AddToList.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddToList.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.AddToList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddToList.Location = New System.Drawing.Point(10, 378)
        Me.AddToList.Name = "AddToList"
        Me.AddToList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddToList.Size = New System.Drawing.Size(90, 21)
        Me.AddToList.TabIndex = 85
        Me.AddToList.Text = "Add To List"
        Me.AddToList.UseVisualStyleBackColor = False
        '
        'DataList
        '
        Me.DataList.ItemHeight = 14
        Me.DataList.Location = New System.Drawing.Point(10, 430)
        Me.DataList.Name = "DataList"
        Me.DataList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.DataList.Size = New System.Drawing.Size(634, 130)
        Me.DataList.TabIndex = 87
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(10, 562)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(573, 21)
        Me.Label4.TabIndex = 82
        Me.Label4.Text = "e.g. NOD:HFL(Node1,Node2)         SUB:TMAX(Submodel1)          GRP:ENV(Grou" & _
    "p2)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'UserInput
        '
        Me.UserInput.Location = New System.Drawing.Point(195, 404)
        Me.UserInput.Name = "UserInput"
        Me.UserInput.Size = New System.Drawing.Size(450, 20)
        Me.UserInput.TabIndex = 89
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.Label5.Location = New System.Drawing.Point(109, 406)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 16)
        Me.Label5.TabIndex = 88
        Me.Label5.Text = "User Input"
        '
        'AddToListUser
        '
        Me.AddToListUser.BackColor = System.Drawing.SystemColors.Control
        Me.AddToListUser.Cursor = System.Windows.Forms.Cursors.Default
        Me.AddToListUser.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.AddToListUser.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddToListUser.Location = New System.Drawing.Point(10, 401)
        Me.AddToListUser.Name = "AddToListUser"
        Me.AddToListUser.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddToListUser.Size = New System.Drawing.Size(90, 21)
        Me.AddToListUser.TabIndex = 90
        Me.AddToListUser.Text = "Add To List"
        Me.AddToListUser.UseVisualStyleBackColor = False
        '
        'GroupTree
        '
        Me.GroupTree.Location = New System.Drawing.Point(465, 164)
        Me.GroupTree.Name = "GroupTree"
        TreeNode1.Name = "Groups"
        TreeNode1.Text = "Groups"
        TreeNode2.Name = "Submodels"
        TreeNode2.Text = "Submodels"
        Me.GroupTree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Me.GroupTree.Size = New System.Drawing.Size(179, 207)
        Me.GroupTree.TabIndex = 91
        '
        'tarpUserDataSet_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(657, 726)
        Me.Controls.Add(Me.GroupTree)
        Me.Controls.Add(Me.AddToListUser)
        Me.Controls.Add(Me.NodeGroupJ)
        Me.Controls.Add(Me.AddToList)
        Me.Controls.Add(Me.NodeGroupI)
        Me.Controls.Add(Me.UserInput)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtToffset)
        Me.Controls.Add(Me.txtSigma)
        Me.Controls.Add(Me.DataList)
        Me.Controls.Add(Me.AddNodeGroupJ)
        Me.Controls.Add(Me.AddNodeGroupI)
        Me.Controls.Add(Me.lblNodeGroupJ)
        Me.Controls.Add(Me.lblNodeGroupi)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lblToffset)
        Me.Controls.Add(Me.lblSigma)
        Me.Controls.Add(Me.InputFile)
        Me.Controls.Add(Me.OutputFile)
        Me.Controls.Add(Me.EnvHeatFile)
        Me.Controls.Add(Me.RadkFile)
        Me.Controls.Add(Me.OutputFileBrowse)
        Me.Controls.Add(Me.OutputFileView)
        Me.Controls.Add(Me.lblOutputFile)
        Me.Controls.Add(Me.lblInputFile)
        Me.Controls.Add(Me.lblEnvHeatFile)
        Me.Controls.Add(Me.lblRadkFile)
        Me.Controls.Add(Me.InputFileView)
        Me.Controls.Add(Me.InputFileBrowse)
        Me.Controls.Add(Me.EnvHeatFileView)
        Me.Controls.Add(Me.EnvHeatFileBrowse)
        Me.Controls.Add(Me.RadkFileView)
        Me.Controls.Add(Me.RadkFileBrowse)
        Me.Controls.Add(Me.lblLastCycleTimestepCount)
        Me.Controls.Add(Me.lblOutputTimestepCount)
        Me.Controls.Add(Me.lblTimestepCount)
        Me.Controls.Add(Me.Last_Orbit_Definition)
        Me.Controls.Add(Me.Timestep_List)
        Me.Controls.Add(Me.Output_Frame)
        Me.Controls.Add(Me.Filter_Renamed)
        Me.Controls.Add(Me.UserFormat)
        Me.Controls.Add(Me.UserSheetName)
        Me.Controls.Add(Me.Last_Orbit_Label)
        Me.Controls.Add(Me.Timestep_List_Label)
        Me.Controls.Add(Me.lblUserFormat)
        Me.Controls.Add(Me.lblUserSheetName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 24)
        Me.Name = "tarpUserDataSet_Properties"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DataSet Properties"
        Me.Output_Frame.ResumeLayout(False)
        Me.Filter_Renamed.ResumeLayout(False)
        CType(Me.SkipCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IncludeCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
