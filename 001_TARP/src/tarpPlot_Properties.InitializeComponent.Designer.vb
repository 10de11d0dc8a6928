Namespace TARP
Partial Class tarpPlot_Properties
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpPlot_Properties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cancel = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.Series_List = New System.Windows.Forms.ListBox
        Me.Axes_Frame = New System.Windows.Forms.GroupBox
        Me.SecYMajor = New System.Windows.Forms.TextBox
        Me.SecYMinor = New System.Windows.Forms.TextBox
        Me.SecYMin = New System.Windows.Forms.ComboBox
        Me.SecYMax = New System.Windows.Forms.ComboBox
        Me.XMajor = New System.Windows.Forms.TextBox
        Me.XMinor = New System.Windows.Forms.TextBox
        Me.YMajor = New System.Windows.Forms.TextBox
        Me.YMinor = New System.Windows.Forms.TextBox
        Me.XMin = New System.Windows.Forms.ComboBox
        Me.YMin = New System.Windows.Forms.ComboBox
        Me.XMax = New System.Windows.Forms.ComboBox
        Me.YMax = New System.Windows.Forms.ComboBox
        Me.SecY = New System.Windows.Forms.Label
        Me.Label_SecYMin = New System.Windows.Forms.Label
        Me.Label_SecYMax = New System.Windows.Forms.Label
        Me.Label_SecYMajor = New System.Windows.Forms.Label
        Me.Label_SecYMinor = New System.Windows.Forms.Label
        Me.X = New System.Windows.Forms.Label
        Me.Y = New System.Windows.Forms.Label
        Me.Label_Xmin = New System.Windows.Forms.Label
        Me.Label_XMax = New System.Windows.Forms.Label
        Me.Label_XMajor = New System.Windows.Forms.Label
        Me.Label_XMinor = New System.Windows.Forms.Label
        Me.Label_YMin = New System.Windows.Forms.Label
        Me.Label_YMax = New System.Windows.Forms.Label
        Me.Label_YMajor = New System.Windows.Forms.Label
        Me.Label_YMinor = New System.Windows.Forms.Label
        Me.Apply_Series_To_All = New System.Windows.Forms.Button
        Me.Apply_axes_to_All = New System.Windows.Forms.Button
        Me.Series_Frame = New System.Windows.Forms.GroupBox
        Me.ShowInLegend = New System.Windows.Forms.CheckBox
        Me.LabelText = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Line_Style = New System.Windows.Forms.ComboBox
        Me.Line_Color = New System.Windows.Forms.ComboBox
        Me.Line_Weight = New System.Windows.Forms.ComboBox
        Me.Marker_Symbol = New System.Windows.Forms.ComboBox
        Me.Marker_ForeColor = New System.Windows.Forms.ComboBox
        Me.Marker_BackColor = New System.Windows.Forms.ComboBox
        Me.Marker_Freq = New System.Windows.Forms.NumericUpDown
        Me.Marker_Size = New System.Windows.Forms.NumericUpDown
        Me.Source = New System.Windows.Forms.ComboBox
        Me.Secondary_Axis = New System.Windows.Forms.CheckBox
        Me.Shadow = New System.Windows.Forms.CheckBox
        Me.Marker_Series = New System.Windows.Forms.CheckBox
        Me.Set_Back_to_None_for_NonFillable = New System.Windows.Forms.CheckBox
        Me.Marker_Back_Same_As_Fore = New System.Windows.Forms.CheckBox
        Me.Marker_Color_Same_As_Line = New System.Windows.Forms.CheckBox
        Me.Label_Source = New System.Windows.Forms.Label
        Me._Series_Labels_0 = New System.Windows.Forms.Label
        Me._Series_Labels_2 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label_fore_color = New System.Windows.Forms.Label
        Me.Label_back_color = New System.Windows.Forms.Label
        Me.Label_symbol = New System.Windows.Forms.Label
        Me._Series_Labels_1 = New System.Windows.Forms.Label
        Me.Label_Style = New System.Windows.Forms.Label
        Me.Label_Color = New System.Windows.Forms.Label
        Me.Label_Weight = New System.Windows.Forms.Label
        Me.Plot_Sheet = New System.Windows.Forms.TextBox
        Me.Plot_Title = New System.Windows.Forms.TextBox
        Me.Series_List_Label = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me._Plot_Labels_1 = New System.Windows.Forms.Label
        Me.LineColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.LineTypeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.SymbolImages = New System.Windows.Forms.ImageList(Me.components)
        Me.WeightImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MarkerColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MakeDefaults = New System.Windows.Forms.Button
        Me.UseDescAsLabels = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Event_Name = New System.Windows.Forms.TextBox
        Me.Event_Time = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Event_LineStyle = New System.Windows.Forms.ComboBox
        Me.Event_LineColor = New System.Windows.Forms.ComboBox
        Me.Event_LineWeight = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblEvent = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Add_Event = New System.Windows.Forms.Button
        Me.Delete_Event = New System.Windows.Forms.Button
        Me.Event_List = New System.Windows.Forms.ListBox
        Me.Apply_Events_To_All = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.Axes_Frame.SuspendLayout()
        Me.Series_Frame.SuspendLayout()
        CType(Me.Marker_Freq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Marker_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(95, 480)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cancel.Size = New System.Drawing.Size(80, 25)
        Me.Cancel.TabIndex = 64
        Me.Cancel.Text = "Cancel"
        Me.Cancel.UseVisualStyleBackColor = False
        '
        'OK
        '
        Me.OK.BackColor = System.Drawing.SystemColors.Control
        Me.OK.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK.Location = New System.Drawing.Point(6, 480)
        Me.OK.Name = "OK"
        Me.OK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK.Size = New System.Drawing.Size(84, 25)
        Me.OK.TabIndex = 63
        Me.OK.Text = "OK"
        Me.OK.UseVisualStyleBackColor = False
        '
        'Series_List
        '
        Me.Series_List.BackColor = System.Drawing.SystemColors.Window
        Me.Series_List.Cursor = System.Windows.Forms.Cursors.Default
        Me.Series_List.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Series_List.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Series_List.ItemHeight = 15
        Me.Series_List.Location = New System.Drawing.Point(6, 64)
        Me.Series_List.Name = "Series_List"
        Me.Series_List.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Series_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Series_List.Size = New System.Drawing.Size(169, 349)
        Me.Series_List.TabIndex = 61
        '
        'Axes_Frame
        '
        Me.Axes_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Axes_Frame.Controls.Add(Me.SecYMajor)
        Me.Axes_Frame.Controls.Add(Me.SecYMinor)
        Me.Axes_Frame.Controls.Add(Me.SecYMin)
        Me.Axes_Frame.Controls.Add(Me.SecYMax)
        Me.Axes_Frame.Controls.Add(Me.XMajor)
        Me.Axes_Frame.Controls.Add(Me.XMinor)
        Me.Axes_Frame.Controls.Add(Me.YMajor)
        Me.Axes_Frame.Controls.Add(Me.YMinor)
        Me.Axes_Frame.Controls.Add(Me.XMin)
        Me.Axes_Frame.Controls.Add(Me.YMin)
        Me.Axes_Frame.Controls.Add(Me.XMax)
        Me.Axes_Frame.Controls.Add(Me.YMax)
        Me.Axes_Frame.Controls.Add(Me.SecY)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMin)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMax)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMajor)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMinor)
        Me.Axes_Frame.Controls.Add(Me.X)
        Me.Axes_Frame.Controls.Add(Me.Y)
        Me.Axes_Frame.Controls.Add(Me.Label_Xmin)
        Me.Axes_Frame.Controls.Add(Me.Label_XMax)
        Me.Axes_Frame.Controls.Add(Me.Label_XMajor)
        Me.Axes_Frame.Controls.Add(Me.Label_XMinor)
        Me.Axes_Frame.Controls.Add(Me.Label_YMin)
        Me.Axes_Frame.Controls.Add(Me.Label_YMax)
        Me.Axes_Frame.Controls.Add(Me.Label_YMajor)
        Me.Axes_Frame.Controls.Add(Me.Label_YMinor)
        Me.Axes_Frame.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Axes_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Axes_Frame.Location = New System.Drawing.Point(472, 40)
        Me.Axes_Frame.Name = "Axes_Frame"
        Me.Axes_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Axes_Frame.Size = New System.Drawing.Size(201, 434)
        Me.Axes_Frame.TabIndex = 1
        Me.Axes_Frame.TabStop = False
        Me.Axes_Frame.Text = "Axes Properties"
        '
        'SecYMajor
        '
        Me.SecYMajor.AcceptsReturn = True
        Me.SecYMajor.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SecYMajor.Enabled = False
        Me.SecYMajor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMajor.Location = New System.Drawing.Point(100, 369)
        Me.SecYMajor.MaxLength = 0
        Me.SecYMajor.Name = "SecYMajor"
        Me.SecYMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMajor.Size = New System.Drawing.Size(89, 21)
        Me.SecYMajor.TabIndex = 28
        Me.SecYMajor.Text = "5"
        '
        'SecYMinor
        '
        Me.SecYMinor.AcceptsReturn = True
        Me.SecYMinor.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMinor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SecYMinor.Enabled = False
        Me.SecYMinor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMinor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMinor.Location = New System.Drawing.Point(100, 393)
        Me.SecYMinor.MaxLength = 0
        Me.SecYMinor.Name = "SecYMinor"
        Me.SecYMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMinor.Size = New System.Drawing.Size(89, 21)
        Me.SecYMinor.TabIndex = 30
        Me.SecYMinor.Text = "1"
        '
        'SecYMin
        '
        Me.SecYMin.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecYMin.Enabled = False
        Me.SecYMin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMin.Items.AddRange(New Object() {"Default Min", "Default Max"})
        Me.SecYMin.Location = New System.Drawing.Point(100, 321)
        Me.SecYMin.Name = "SecYMin"
        Me.SecYMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMin.Size = New System.Drawing.Size(89, 23)
        Me.SecYMin.TabIndex = 24
        Me.SecYMin.Text = "Default Min"
        '
        'SecYMax
        '
        Me.SecYMax.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecYMax.Enabled = False
        Me.SecYMax.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMax.Items.AddRange(New Object() {"Default Min", "Default Max"})
        Me.SecYMax.Location = New System.Drawing.Point(100, 345)
        Me.SecYMax.Name = "SecYMax"
        Me.SecYMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMax.Size = New System.Drawing.Size(89, 23)
        Me.SecYMax.TabIndex = 26
        Me.SecYMax.Text = "Default Max"
        '
        'XMajor
        '
        Me.XMajor.AcceptsReturn = True
        Me.XMajor.BackColor = System.Drawing.SystemColors.Window
        Me.XMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XMajor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMajor.Location = New System.Drawing.Point(100, 96)
        Me.XMajor.MaxLength = 0
        Me.XMajor.Name = "XMajor"
        Me.XMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMajor.Size = New System.Drawing.Size(89, 21)
        Me.XMajor.TabIndex = 10
        Me.XMajor.Text = "1000"
        '
        'XMinor
        '
        Me.XMinor.AcceptsReturn = True
        Me.XMinor.BackColor = System.Drawing.SystemColors.Window
        Me.XMinor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XMinor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMinor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMinor.Location = New System.Drawing.Point(100, 120)
        Me.XMinor.MaxLength = 0
        Me.XMinor.Name = "XMinor"
        Me.XMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMinor.Size = New System.Drawing.Size(89, 21)
        Me.XMinor.TabIndex = 12
        Me.XMinor.Text = "200"
        '
        'YMajor
        '
        Me.YMajor.AcceptsReturn = True
        Me.YMajor.BackColor = System.Drawing.SystemColors.Window
        Me.YMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YMajor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMajor.Location = New System.Drawing.Point(100, 233)
        Me.YMajor.MaxLength = 0
        Me.YMajor.Name = "YMajor"
        Me.YMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMajor.Size = New System.Drawing.Size(89, 21)
        Me.YMajor.TabIndex = 19
        Me.YMajor.Text = "1000"
        '
        'YMinor
        '
        Me.YMinor.AcceptsReturn = True
        Me.YMinor.BackColor = System.Drawing.SystemColors.Window
        Me.YMinor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YMinor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMinor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMinor.Location = New System.Drawing.Point(100, 257)
        Me.YMinor.MaxLength = 0
        Me.YMinor.Name = "YMinor"
        Me.YMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMinor.Size = New System.Drawing.Size(89, 21)
        Me.YMinor.TabIndex = 21
        Me.YMinor.Text = "200"
        '
        'XMin
        '
        Me.XMin.BackColor = System.Drawing.SystemColors.Window
        Me.XMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.XMin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMin.Items.AddRange(New Object() {"Default Min", "Default Max"})
        Me.XMin.Location = New System.Drawing.Point(100, 48)
        Me.XMin.Name = "XMin"
        Me.XMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMin.Size = New System.Drawing.Size(89, 23)
        Me.XMin.TabIndex = 6
        Me.XMin.Text = "Default Min"
        '
        'YMin
        '
        Me.YMin.BackColor = System.Drawing.SystemColors.Window
        Me.YMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.YMin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMin.Items.AddRange(New Object() {"Default Min", "Default Max"})
        Me.YMin.Location = New System.Drawing.Point(100, 185)
        Me.YMin.Name = "YMin"
        Me.YMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMin.Size = New System.Drawing.Size(89, 23)
        Me.YMin.TabIndex = 15
        Me.YMin.Text = "Default Min"
        '
        'XMax
        '
        Me.XMax.BackColor = System.Drawing.SystemColors.Window
        Me.XMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.XMax.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMax.Items.AddRange(New Object() {"Default Min", "Default Max"})
        Me.XMax.Location = New System.Drawing.Point(100, 72)
        Me.XMax.Name = "XMax"
        Me.XMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMax.Size = New System.Drawing.Size(89, 23)
        Me.XMax.TabIndex = 8
        Me.XMax.Text = "Default Max"
        '
        'YMax
        '
        Me.YMax.BackColor = System.Drawing.SystemColors.Window
        Me.YMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.YMax.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMax.Items.AddRange(New Object() {"Default Min", "Default Max"})
        Me.YMax.Location = New System.Drawing.Point(100, 209)
        Me.YMax.Name = "YMax"
        Me.YMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMax.Size = New System.Drawing.Size(89, 23)
        Me.YMax.TabIndex = 17
        Me.YMax.Text = "Default Max"
        '
        'SecY
        '
        Me.SecY.BackColor = System.Drawing.SystemColors.Control
        Me.SecY.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecY.Enabled = False
        Me.SecY.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecY.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SecY.Location = New System.Drawing.Point(16, 297)
        Me.SecY.Name = "SecY"
        Me.SecY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecY.Size = New System.Drawing.Size(169, 17)
        Me.SecY.TabIndex = 22
        Me.SecY.Text = "S&econdary Y-Axis"
        Me.SecY.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label_SecYMin
        '
        Me.Label_SecYMin.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMin.Enabled = False
        Me.Label_SecYMin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMin.Location = New System.Drawing.Point(12, 321)
        Me.Label_SecYMin.Name = "Label_SecYMin"
        Me.Label_SecYMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMin.Size = New System.Drawing.Size(86, 17)
        Me.Label_SecYMin.TabIndex = 23
        Me.Label_SecYMin.Text = "Minimum"
        Me.Label_SecYMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_SecYMax
        '
        Me.Label_SecYMax.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMax.Enabled = False
        Me.Label_SecYMax.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMax.Location = New System.Drawing.Point(12, 345)
        Me.Label_SecYMax.Name = "Label_SecYMax"
        Me.Label_SecYMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMax.Size = New System.Drawing.Size(86, 17)
        Me.Label_SecYMax.TabIndex = 25
        Me.Label_SecYMax.Text = "Maximum"
        Me.Label_SecYMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_SecYMajor
        '
        Me.Label_SecYMajor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMajor.Enabled = False
        Me.Label_SecYMajor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMajor.Location = New System.Drawing.Point(13, 369)
        Me.Label_SecYMajor.Name = "Label_SecYMajor"
        Me.Label_SecYMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMajor.Size = New System.Drawing.Size(87, 17)
        Me.Label_SecYMajor.TabIndex = 27
        Me.Label_SecYMajor.Text = "Major Division"
        Me.Label_SecYMajor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_SecYMinor
        '
        Me.Label_SecYMinor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMinor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMinor.Enabled = False
        Me.Label_SecYMinor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMinor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMinor.Location = New System.Drawing.Point(13, 393)
        Me.Label_SecYMinor.Name = "Label_SecYMinor"
        Me.Label_SecYMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMinor.Size = New System.Drawing.Size(87, 17)
        Me.Label_SecYMinor.TabIndex = 29
        Me.Label_SecYMinor.Text = "Minor Division"
        Me.Label_SecYMinor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.BackColor = System.Drawing.SystemColors.Control
        Me.X.Cursor = System.Windows.Forms.Cursors.Default
        Me.X.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X.ForeColor = System.Drawing.SystemColors.ControlText
        Me.X.Location = New System.Drawing.Point(16, 24)
        Me.X.Name = "X"
        Me.X.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.X.Size = New System.Drawing.Size(169, 17)
        Me.X.TabIndex = 4
        Me.X.Text = "&X-Axis"
        Me.X.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.SystemColors.Control
        Me.Y.Cursor = System.Windows.Forms.Cursors.Default
        Me.Y.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Y.Location = New System.Drawing.Point(16, 161)
        Me.Y.Name = "Y"
        Me.Y.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Y.Size = New System.Drawing.Size(169, 17)
        Me.Y.TabIndex = 13
        Me.Y.Text = "Primary &Y-Axis"
        Me.Y.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label_Xmin
        '
        Me.Label_Xmin.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Xmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Xmin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Xmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Xmin.Location = New System.Drawing.Point(12, 48)
        Me.Label_Xmin.Name = "Label_Xmin"
        Me.Label_Xmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Xmin.Size = New System.Drawing.Size(86, 17)
        Me.Label_Xmin.TabIndex = 5
        Me.Label_Xmin.Text = "Minimum"
        Me.Label_Xmin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_XMax
        '
        Me.Label_XMax.BackColor = System.Drawing.SystemColors.Control
        Me.Label_XMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_XMax.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_XMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_XMax.Location = New System.Drawing.Point(12, 72)
        Me.Label_XMax.Name = "Label_XMax"
        Me.Label_XMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_XMax.Size = New System.Drawing.Size(86, 17)
        Me.Label_XMax.TabIndex = 7
        Me.Label_XMax.Text = "Maximum"
        Me.Label_XMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_XMajor
        '
        Me.Label_XMajor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_XMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_XMajor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_XMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_XMajor.Location = New System.Drawing.Point(13, 96)
        Me.Label_XMajor.Name = "Label_XMajor"
        Me.Label_XMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_XMajor.Size = New System.Drawing.Size(87, 17)
        Me.Label_XMajor.TabIndex = 8
        Me.Label_XMajor.Text = "Major Division"
        Me.Label_XMajor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_XMinor
        '
        Me.Label_XMinor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_XMinor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_XMinor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_XMinor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_XMinor.Location = New System.Drawing.Point(13, 120)
        Me.Label_XMinor.Name = "Label_XMinor"
        Me.Label_XMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_XMinor.Size = New System.Drawing.Size(87, 17)
        Me.Label_XMinor.TabIndex = 11
        Me.Label_XMinor.Text = "Minor Division"
        Me.Label_XMinor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMin
        '
        Me.Label_YMin.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMin.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMin.Location = New System.Drawing.Point(12, 185)
        Me.Label_YMin.Name = "Label_YMin"
        Me.Label_YMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMin.Size = New System.Drawing.Size(86, 17)
        Me.Label_YMin.TabIndex = 14
        Me.Label_YMin.Text = "Minimum"
        Me.Label_YMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMax
        '
        Me.Label_YMax.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMax.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMax.Location = New System.Drawing.Point(12, 209)
        Me.Label_YMax.Name = "Label_YMax"
        Me.Label_YMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMax.Size = New System.Drawing.Size(86, 17)
        Me.Label_YMax.TabIndex = 16
        Me.Label_YMax.Text = "Maximum"
        Me.Label_YMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMajor
        '
        Me.Label_YMajor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMajor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMajor.Location = New System.Drawing.Point(7, 233)
        Me.Label_YMajor.Name = "Label_YMajor"
        Me.Label_YMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMajor.Size = New System.Drawing.Size(93, 17)
        Me.Label_YMajor.TabIndex = 18
        Me.Label_YMajor.Text = "Major Division"
        Me.Label_YMajor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMinor
        '
        Me.Label_YMinor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMinor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMinor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMinor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMinor.Location = New System.Drawing.Point(7, 257)
        Me.Label_YMinor.Name = "Label_YMinor"
        Me.Label_YMinor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMinor.Size = New System.Drawing.Size(93, 19)
        Me.Label_YMinor.TabIndex = 20
        Me.Label_YMinor.Text = "Minor Division"
        Me.Label_YMinor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Apply_Series_To_All
        '
        Me.Apply_Series_To_All.BackColor = System.Drawing.SystemColors.Control
        Me.Apply_Series_To_All.Cursor = System.Windows.Forms.Cursors.Default
        Me.Apply_Series_To_All.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Apply_Series_To_All.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Apply_Series_To_All.Location = New System.Drawing.Point(185, 480)
        Me.Apply_Series_To_All.Name = "Apply_Series_To_All"
        Me.Apply_Series_To_All.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Apply_Series_To_All.Size = New System.Drawing.Size(277, 25)
        Me.Apply_Series_To_All.TabIndex = 59
        Me.Apply_Series_To_All.Text = "Apply Series Properties to All Plots"
        Me.Apply_Series_To_All.UseVisualStyleBackColor = False
        '
        'Apply_axes_to_All
        '
        Me.Apply_axes_to_All.BackColor = System.Drawing.SystemColors.Control
        Me.Apply_axes_to_All.Cursor = System.Windows.Forms.Cursors.Default
        Me.Apply_axes_to_All.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Apply_axes_to_All.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Apply_axes_to_All.Location = New System.Drawing.Point(472, 480)
        Me.Apply_axes_to_All.Name = "Apply_axes_to_All"
        Me.Apply_axes_to_All.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Apply_axes_to_All.Size = New System.Drawing.Size(201, 25)
        Me.Apply_axes_to_All.TabIndex = 31
        Me.Apply_axes_to_All.Text = "Apply Axes Properties to All Plots"
        Me.Apply_axes_to_All.UseVisualStyleBackColor = False
        '
        'Series_Frame
        '
        Me.Series_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Series_Frame.Controls.Add(Me.ShowInLegend)
        Me.Series_Frame.Controls.Add(Me.LabelText)
        Me.Series_Frame.Controls.Add(Me.Label2)
        Me.Series_Frame.Controls.Add(Me.Line_Style)
        Me.Series_Frame.Controls.Add(Me.Line_Color)
        Me.Series_Frame.Controls.Add(Me.Line_Weight)
        Me.Series_Frame.Controls.Add(Me.Marker_Symbol)
        Me.Series_Frame.Controls.Add(Me.Marker_ForeColor)
        Me.Series_Frame.Controls.Add(Me.Marker_BackColor)
        Me.Series_Frame.Controls.Add(Me.Marker_Freq)
        Me.Series_Frame.Controls.Add(Me.Marker_Size)
        Me.Series_Frame.Controls.Add(Me.Source)
        Me.Series_Frame.Controls.Add(Me.Secondary_Axis)
        Me.Series_Frame.Controls.Add(Me.Shadow)
        Me.Series_Frame.Controls.Add(Me.Marker_Series)
        Me.Series_Frame.Controls.Add(Me.Set_Back_to_None_for_NonFillable)
        Me.Series_Frame.Controls.Add(Me.Marker_Back_Same_As_Fore)
        Me.Series_Frame.Controls.Add(Me.Marker_Color_Same_As_Line)
        Me.Series_Frame.Controls.Add(Me.Label_Source)
        Me.Series_Frame.Controls.Add(Me._Series_Labels_0)
        Me.Series_Frame.Controls.Add(Me._Series_Labels_2)
        Me.Series_Frame.Controls.Add(Me.Label11)
        Me.Series_Frame.Controls.Add(Me.Label10)
        Me.Series_Frame.Controls.Add(Me.Label9)
        Me.Series_Frame.Controls.Add(Me.Label8)
        Me.Series_Frame.Controls.Add(Me.Label_fore_color)
        Me.Series_Frame.Controls.Add(Me.Label_back_color)
        Me.Series_Frame.Controls.Add(Me.Label_symbol)
        Me.Series_Frame.Controls.Add(Me._Series_Labels_1)
        Me.Series_Frame.Controls.Add(Me.Label_Style)
        Me.Series_Frame.Controls.Add(Me.Label_Color)
        Me.Series_Frame.Controls.Add(Me.Label_Weight)
        Me.Series_Frame.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Series_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Series_Frame.Location = New System.Drawing.Point(185, 39)
        Me.Series_Frame.Name = "Series_Frame"
        Me.Series_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Series_Frame.Size = New System.Drawing.Size(277, 435)
        Me.Series_Frame.TabIndex = 7
        Me.Series_Frame.TabStop = False
        Me.Series_Frame.Text = "Series Properties"
        '
        'ShowInLegend
        '
        Me.ShowInLegend.BackColor = System.Drawing.SystemColors.Control
        Me.ShowInLegend.Cursor = System.Windows.Forms.Cursors.Default
        Me.ShowInLegend.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ShowInLegend.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ShowInLegend.Location = New System.Drawing.Point(87, 108)
        Me.ShowInLegend.Name = "ShowInLegend"
        Me.ShowInLegend.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInLegend.Size = New System.Drawing.Size(179, 17)
        Me.ShowInLegend.TabIndex = 64
        Me.ShowInLegend.Text = "Show in Legend"
        Me.ShowInLegend.UseVisualStyleBackColor = False
        '
        'LabelText
        '
        Me.LabelText.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelText.Location = New System.Drawing.Point(88, 64)
        Me.LabelText.Name = "LabelText"
        Me.LabelText.Size = New System.Drawing.Size(176, 21)
        Me.LabelText.TabIndex = 63
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 64)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(72, 17)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "&LabelText:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Line_Style
        '
        Me.Line_Style.BackColor = System.Drawing.SystemColors.Window
        Me.Line_Style.Cursor = System.Windows.Forms.Cursors.Default
        Me.Line_Style.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Line_Style.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Line_Style.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line_Style.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Line_Style.Location = New System.Drawing.Point(88, 148)
        Me.Line_Style.Name = "Line_Style"
        Me.Line_Style.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Line_Style.Size = New System.Drawing.Size(179, 22)
        Me.Line_Style.TabIndex = 38
        '
        'Line_Color
        '
        Me.Line_Color.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Line_Color.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Line_Color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line_Color.Location = New System.Drawing.Point(88, 172)
        Me.Line_Color.Name = "Line_Color"
        Me.Line_Color.Size = New System.Drawing.Size(179, 22)
        Me.Line_Color.TabIndex = 40
        '
        'Line_Weight
        '
        Me.Line_Weight.BackColor = System.Drawing.SystemColors.Window
        Me.Line_Weight.Cursor = System.Windows.Forms.Cursors.Default
        Me.Line_Weight.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Line_Weight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Line_Weight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line_Weight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Line_Weight.Location = New System.Drawing.Point(88, 196)
        Me.Line_Weight.Name = "Line_Weight"
        Me.Line_Weight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Line_Weight.Size = New System.Drawing.Size(179, 22)
        Me.Line_Weight.TabIndex = 42
        '
        'Marker_Symbol
        '
        Me.Marker_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Marker_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Marker_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_Symbol.Location = New System.Drawing.Point(87, 242)
        Me.Marker_Symbol.Name = "Marker_Symbol"
        Me.Marker_Symbol.Size = New System.Drawing.Size(179, 22)
        Me.Marker_Symbol.TabIndex = 45
        '
        'Marker_ForeColor
        '
        Me.Marker_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Marker_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Marker_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_ForeColor.Location = New System.Drawing.Point(87, 266)
        Me.Marker_ForeColor.Name = "Marker_ForeColor"
        Me.Marker_ForeColor.Size = New System.Drawing.Size(179, 22)
        Me.Marker_ForeColor.TabIndex = 47
        '
        'Marker_BackColor
        '
        Me.Marker_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Marker_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Marker_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_BackColor.Location = New System.Drawing.Point(87, 291)
        Me.Marker_BackColor.Name = "Marker_BackColor"
        Me.Marker_BackColor.Size = New System.Drawing.Size(179, 22)
        Me.Marker_BackColor.TabIndex = 49
        '
        'Marker_Freq
        '
        Me.Marker_Freq.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_Freq.Location = New System.Drawing.Point(87, 339)
        Me.Marker_Freq.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Marker_Freq.Name = "Marker_Freq"
        Me.Marker_Freq.Size = New System.Drawing.Size(46, 21)
        Me.Marker_Freq.TabIndex = 54
        Me.Marker_Freq.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Marker_Size
        '
        Me.Marker_Size.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_Size.Location = New System.Drawing.Point(87, 316)
        Me.Marker_Size.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Marker_Size.Name = "Marker_Size"
        Me.Marker_Size.Size = New System.Drawing.Size(46, 21)
        Me.Marker_Size.TabIndex = 51
        Me.Marker_Size.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Source
        '
        Me.Source.BackColor = System.Drawing.SystemColors.Window
        Me.Source.Cursor = System.Windows.Forms.Cursors.Default
        Me.Source.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Source.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Source.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Source.Location = New System.Drawing.Point(87, 40)
        Me.Source.Name = "Source"
        Me.Source.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Source.Size = New System.Drawing.Size(180, 23)
        Me.Source.TabIndex = 34
        '
        'Secondary_Axis
        '
        Me.Secondary_Axis.BackColor = System.Drawing.SystemColors.Control
        Me.Secondary_Axis.Cursor = System.Windows.Forms.Cursors.Default
        Me.Secondary_Axis.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Secondary_Axis.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Secondary_Axis.Location = New System.Drawing.Point(88, 88)
        Me.Secondary_Axis.Name = "Secondary_Axis"
        Me.Secondary_Axis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Secondary_Axis.Size = New System.Drawing.Size(179, 17)
        Me.Secondary_Axis.TabIndex = 35
        Me.Secondary_Axis.Text = "&Plot on Secondary Axis"
        Me.Secondary_Axis.UseVisualStyleBackColor = False
        '
        'Shadow
        '
        Me.Shadow.BackColor = System.Drawing.SystemColors.Control
        Me.Shadow.Cursor = System.Windows.Forms.Cursors.Default
        Me.Shadow.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Shadow.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Shadow.Location = New System.Drawing.Point(189, 316)
        Me.Shadow.Name = "Shadow"
        Me.Shadow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Shadow.Size = New System.Drawing.Size(78, 17)
        Me.Shadow.TabIndex = 52
        Me.Shadow.Text = "S&hadow"
        Me.Shadow.UseVisualStyleBackColor = False
        '
        'Marker_Series
        '
        Me.Marker_Series.BackColor = System.Drawing.SystemColors.Control
        Me.Marker_Series.Checked = True
        Me.Marker_Series.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Marker_Series.Cursor = System.Windows.Forms.Cursors.Default
        Me.Marker_Series.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_Series.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Marker_Series.Location = New System.Drawing.Point(8, 416)
        Me.Marker_Series.Name = "Marker_Series"
        Me.Marker_Series.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Marker_Series.Size = New System.Drawing.Size(245, 17)
        Me.Marker_Series.TabIndex = 58
        Me.Marker_Series.Text = "Apply Size/Freq changes to all Series"
        Me.Marker_Series.UseVisualStyleBackColor = False
        '
        'Set_Back_to_None_for_NonFillable
        '
        Me.Set_Back_to_None_for_NonFillable.BackColor = System.Drawing.SystemColors.Control
        Me.Set_Back_to_None_for_NonFillable.Checked = True
        Me.Set_Back_to_None_for_NonFillable.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Set_Back_to_None_for_NonFillable.Cursor = System.Windows.Forms.Cursors.Default
        Me.Set_Back_to_None_for_NonFillable.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Set_Back_to_None_for_NonFillable.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Set_Back_to_None_for_NonFillable.Location = New System.Drawing.Point(8, 400)
        Me.Set_Back_to_None_for_NonFillable.Name = "Set_Back_to_None_for_NonFillable"
        Me.Set_Back_to_None_for_NonFillable.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Set_Back_to_None_for_NonFillable.Size = New System.Drawing.Size(265, 17)
        Me.Set_Back_to_None_for_NonFillable.TabIndex = 57
        Me.Set_Back_to_None_for_NonFillable.Text = "Set BackColor to None for Non-Fillable Markers"
        Me.Set_Back_to_None_for_NonFillable.UseVisualStyleBackColor = False
        '
        'Marker_Back_Same_As_Fore
        '
        Me.Marker_Back_Same_As_Fore.BackColor = System.Drawing.SystemColors.Control
        Me.Marker_Back_Same_As_Fore.Checked = True
        Me.Marker_Back_Same_As_Fore.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Marker_Back_Same_As_Fore.Cursor = System.Windows.Forms.Cursors.Default
        Me.Marker_Back_Same_As_Fore.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_Back_Same_As_Fore.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Marker_Back_Same_As_Fore.Location = New System.Drawing.Point(8, 384)
        Me.Marker_Back_Same_As_Fore.Name = "Marker_Back_Same_As_Fore"
        Me.Marker_Back_Same_As_Fore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Marker_Back_Same_As_Fore.Size = New System.Drawing.Size(245, 17)
        Me.Marker_Back_Same_As_Fore.TabIndex = 56
        Me.Marker_Back_Same_As_Fore.Text = "Marker has same Back Color as Fore Color"
        Me.Marker_Back_Same_As_Fore.UseVisualStyleBackColor = False
        '
        'Marker_Color_Same_As_Line
        '
        Me.Marker_Color_Same_As_Line.BackColor = System.Drawing.SystemColors.Control
        Me.Marker_Color_Same_As_Line.Checked = True
        Me.Marker_Color_Same_As_Line.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Marker_Color_Same_As_Line.Cursor = System.Windows.Forms.Cursors.Default
        Me.Marker_Color_Same_As_Line.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Marker_Color_Same_As_Line.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Marker_Color_Same_As_Line.Location = New System.Drawing.Point(8, 368)
        Me.Marker_Color_Same_As_Line.Name = "Marker_Color_Same_As_Line"
        Me.Marker_Color_Same_As_Line.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Marker_Color_Same_As_Line.Size = New System.Drawing.Size(245, 17)
        Me.Marker_Color_Same_As_Line.TabIndex = 55
        Me.Marker_Color_Same_As_Line.Text = "Marker has same Fore Color as Line"
        Me.Marker_Color_Same_As_Line.UseVisualStyleBackColor = False
        '
        'Label_Source
        '
        Me.Label_Source.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Source.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Source.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Source.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Source.Location = New System.Drawing.Point(8, 40)
        Me.Label_Source.Name = "Label_Source"
        Me.Label_Source.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Source.Size = New System.Drawing.Size(72, 17)
        Me.Label_Source.TabIndex = 33
        Me.Label_Source.Text = "Source:"
        Me.Label_Source.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_Series_Labels_0
        '
        Me._Series_Labels_0.BackColor = System.Drawing.SystemColors.Control
        Me._Series_Labels_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Series_Labels_0.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Series_Labels_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Series_Labels_0.Location = New System.Drawing.Point(8, 20)
        Me._Series_Labels_0.Name = "_Series_Labels_0"
        Me._Series_Labels_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Series_Labels_0.Size = New System.Drawing.Size(265, 17)
        Me._Series_Labels_0.TabIndex = 32
        Me._Series_Labels_0.Text = "Data"
        Me._Series_Labels_0.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        '_Series_Labels_2
        '
        Me._Series_Labels_2.BackColor = System.Drawing.SystemColors.Control
        Me._Series_Labels_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._Series_Labels_2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Series_Labels_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Series_Labels_2.Location = New System.Drawing.Point(8, 224)
        Me._Series_Labels_2.Name = "_Series_Labels_2"
        Me._Series_Labels_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Series_Labels_2.Size = New System.Drawing.Size(265, 17)
        Me._Series_Labels_2.TabIndex = 43
        Me._Series_Labels_2.Text = "Marker"
        Me._Series_Labels_2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(130, 316)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(41, 17)
        Me.Label11.TabIndex = 61
        Me.Label11.Text = " pts"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(8, 316)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(72, 17)
        Me.Label10.TabIndex = 50
        Me.Label10.Text = "Mar&ker Size"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(129, 340)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(78, 17)
        Me.Label9.TabIndex = 59
        Me.Label9.Text = " data points"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label8.Location = New System.Drawing.Point(8, 340)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(72, 17)
        Me.Label8.TabIndex = 53
        Me.Label8.Text = "Mark e&very"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_fore_color
        '
        Me.Label_fore_color.BackColor = System.Drawing.SystemColors.Control
        Me.Label_fore_color.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_fore_color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_fore_color.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_fore_color.Location = New System.Drawing.Point(8, 268)
        Me.Label_fore_color.Name = "Label_fore_color"
        Me.Label_fore_color.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_fore_color.Size = New System.Drawing.Size(72, 17)
        Me.Label_fore_color.TabIndex = 46
        Me.Label_fore_color.Text = "&Fore Color:"
        Me.Label_fore_color.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_back_color
        '
        Me.Label_back_color.BackColor = System.Drawing.SystemColors.Control
        Me.Label_back_color.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_back_color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_back_color.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_back_color.Location = New System.Drawing.Point(8, 292)
        Me.Label_back_color.Name = "Label_back_color"
        Me.Label_back_color.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_back_color.Size = New System.Drawing.Size(72, 17)
        Me.Label_back_color.TabIndex = 48
        Me.Label_back_color.Text = "&Back Color:"
        Me.Label_back_color.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_symbol
        '
        Me.Label_symbol.BackColor = System.Drawing.SystemColors.Control
        Me.Label_symbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_symbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_symbol.Location = New System.Drawing.Point(8, 244)
        Me.Label_symbol.Name = "Label_symbol"
        Me.Label_symbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_symbol.Size = New System.Drawing.Size(72, 17)
        Me.Label_symbol.TabIndex = 44
        Me.Label_symbol.Text = "Sy&mbol:"
        Me.Label_symbol.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '_Series_Labels_1
        '
        Me._Series_Labels_1.BackColor = System.Drawing.SystemColors.Control
        Me._Series_Labels_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Series_Labels_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Series_Labels_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Series_Labels_1.Location = New System.Drawing.Point(8, 128)
        Me._Series_Labels_1.Name = "_Series_Labels_1"
        Me._Series_Labels_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Series_Labels_1.Size = New System.Drawing.Size(265, 17)
        Me._Series_Labels_1.TabIndex = 26
        Me._Series_Labels_1.Text = "Line"
        Me._Series_Labels_1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label_Style
        '
        Me.Label_Style.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Style.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Style.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Style.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Style.Location = New System.Drawing.Point(16, 148)
        Me.Label_Style.Name = "Label_Style"
        Me.Label_Style.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Style.Size = New System.Drawing.Size(72, 17)
        Me.Label_Style.TabIndex = 37
        Me.Label_Style.Text = "&Style:"
        Me.Label_Style.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_Color
        '
        Me.Label_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Color.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Color.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Color.Location = New System.Drawing.Point(16, 172)
        Me.Label_Color.Name = "Label_Color"
        Me.Label_Color.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Color.Size = New System.Drawing.Size(72, 18)
        Me.Label_Color.TabIndex = 39
        Me.Label_Color.Text = "&Color:"
        Me.Label_Color.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_Weight
        '
        Me.Label_Weight.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Weight.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Weight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Weight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Weight.Location = New System.Drawing.Point(16, 196)
        Me.Label_Weight.Name = "Label_Weight"
        Me.Label_Weight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Weight.Size = New System.Drawing.Size(72, 17)
        Me.Label_Weight.TabIndex = 41
        Me.Label_Weight.Text = "&Weight:"
        Me.Label_Weight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Plot_Sheet
        '
        Me.Plot_Sheet.AcceptsReturn = True
        Me.Plot_Sheet.BackColor = System.Drawing.SystemColors.Window
        Me.Plot_Sheet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Plot_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Plot_Sheet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Plot_Sheet.Location = New System.Drawing.Point(854, 10)
        Me.Plot_Sheet.MaxLength = 0
        Me.Plot_Sheet.Name = "Plot_Sheet"
        Me.Plot_Sheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Plot_Sheet.Size = New System.Drawing.Size(106, 21)
        Me.Plot_Sheet.TabIndex = 3
        '
        'Plot_Title
        '
        Me.Plot_Title.AcceptsReturn = True
        Me.Plot_Title.BackColor = System.Drawing.SystemColors.Window
        Me.Plot_Title.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Plot_Title.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Plot_Title.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Plot_Title.Location = New System.Drawing.Point(67, 10)
        Me.Plot_Title.MaxLength = 0
        Me.Plot_Title.Name = "Plot_Title"
        Me.Plot_Title.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Plot_Title.Size = New System.Drawing.Size(721, 21)
        Me.Plot_Title.TabIndex = 1
        '
        'Series_List_Label
        '
        Me.Series_List_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Series_List_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Series_List_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Series_List_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Series_List_Label.Location = New System.Drawing.Point(9, 44)
        Me.Series_List_Label.Name = "Series_List_Label"
        Me.Series_List_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Series_List_Label.Size = New System.Drawing.Size(157, 17)
        Me.Series_List_Label.TabIndex = 60
        Me.Series_List_Label.Text = "Se&ries List"
        Me.Series_List_Label.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(794, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(60, 19)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "X&L Sheet"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_Plot_Labels_1
        '
        Me._Plot_Labels_1.BackColor = System.Drawing.SystemColors.Control
        Me._Plot_Labels_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Plot_Labels_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Plot_Labels_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Plot_Labels_1.Location = New System.Drawing.Point(8, 10)
        Me._Plot_Labels_1.Name = "_Plot_Labels_1"
        Me._Plot_Labels_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Plot_Labels_1.Size = New System.Drawing.Size(73, 19)
        Me._Plot_Labels_1.TabIndex = 0
        Me._Plot_Labels_1.Text = "Plot T&itle"
        Me._Plot_Labels_1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LineColorImages
        '
        Me.LineColorImages.ImageStream = CType(resources.GetObject("LineColorImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LineColorImages.TransparentColor = System.Drawing.Color.Transparent
        Me.LineColorImages.Images.SetKeyName(0, "")
        Me.LineColorImages.Images.SetKeyName(1, "")
        Me.LineColorImages.Images.SetKeyName(2, "")
        Me.LineColorImages.Images.SetKeyName(3, "")
        Me.LineColorImages.Images.SetKeyName(4, "")
        Me.LineColorImages.Images.SetKeyName(5, "")
        Me.LineColorImages.Images.SetKeyName(6, "")
        Me.LineColorImages.Images.SetKeyName(7, "")
        Me.LineColorImages.Images.SetKeyName(8, "")
        Me.LineColorImages.Images.SetKeyName(9, "")
        Me.LineColorImages.Images.SetKeyName(10, "")
        Me.LineColorImages.Images.SetKeyName(11, "")
        Me.LineColorImages.Images.SetKeyName(12, "")
        Me.LineColorImages.Images.SetKeyName(13, "")
        Me.LineColorImages.Images.SetKeyName(14, "")
        Me.LineColorImages.Images.SetKeyName(15, "")
        Me.LineColorImages.Images.SetKeyName(16, "")
        Me.LineColorImages.Images.SetKeyName(17, "")
        Me.LineColorImages.Images.SetKeyName(18, "")
        Me.LineColorImages.Images.SetKeyName(19, "")
        Me.LineColorImages.Images.SetKeyName(20, "")
        Me.LineColorImages.Images.SetKeyName(21, "")
        Me.LineColorImages.Images.SetKeyName(22, "")
        Me.LineColorImages.Images.SetKeyName(23, "")
        Me.LineColorImages.Images.SetKeyName(24, "")
        Me.LineColorImages.Images.SetKeyName(25, "")
        Me.LineColorImages.Images.SetKeyName(26, "")
        Me.LineColorImages.Images.SetKeyName(27, "")
        Me.LineColorImages.Images.SetKeyName(28, "")
        Me.LineColorImages.Images.SetKeyName(29, "")
        Me.LineColorImages.Images.SetKeyName(30, "")
        Me.LineColorImages.Images.SetKeyName(31, "")
        Me.LineColorImages.Images.SetKeyName(32, "")
        Me.LineColorImages.Images.SetKeyName(33, "")
        Me.LineColorImages.Images.SetKeyName(34, "")
        Me.LineColorImages.Images.SetKeyName(35, "")
        Me.LineColorImages.Images.SetKeyName(36, "")
        Me.LineColorImages.Images.SetKeyName(37, "")
        Me.LineColorImages.Images.SetKeyName(38, "")
        Me.LineColorImages.Images.SetKeyName(39, "")
        Me.LineColorImages.Images.SetKeyName(40, "")
        Me.LineColorImages.Images.SetKeyName(41, "")
        Me.LineColorImages.Images.SetKeyName(42, "")
        Me.LineColorImages.Images.SetKeyName(43, "")
        Me.LineColorImages.Images.SetKeyName(44, "")
        Me.LineColorImages.Images.SetKeyName(45, "")
        Me.LineColorImages.Images.SetKeyName(46, "")
        Me.LineColorImages.Images.SetKeyName(47, "")
        Me.LineColorImages.Images.SetKeyName(48, "")
        Me.LineColorImages.Images.SetKeyName(49, "")
        Me.LineColorImages.Images.SetKeyName(50, "")
        Me.LineColorImages.Images.SetKeyName(51, "")
        Me.LineColorImages.Images.SetKeyName(52, "")
        Me.LineColorImages.Images.SetKeyName(53, "")
        Me.LineColorImages.Images.SetKeyName(54, "")
        Me.LineColorImages.Images.SetKeyName(55, "")
        Me.LineColorImages.Images.SetKeyName(56, "")
        '
        'LineTypeImages
        '
        Me.LineTypeImages.ImageStream = CType(resources.GetObject("LineTypeImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.LineTypeImages.TransparentColor = System.Drawing.Color.Transparent
        Me.LineTypeImages.Images.SetKeyName(0, "")
        Me.LineTypeImages.Images.SetKeyName(1, "")
        Me.LineTypeImages.Images.SetKeyName(2, "")
        Me.LineTypeImages.Images.SetKeyName(3, "")
        Me.LineTypeImages.Images.SetKeyName(4, "")
        Me.LineTypeImages.Images.SetKeyName(5, "")
        Me.LineTypeImages.Images.SetKeyName(6, "")
        Me.LineTypeImages.Images.SetKeyName(7, "")
        '
        'SymbolImages
        '
        Me.SymbolImages.ImageStream = CType(resources.GetObject("SymbolImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.SymbolImages.TransparentColor = System.Drawing.Color.Transparent
        Me.SymbolImages.Images.SetKeyName(0, "")
        Me.SymbolImages.Images.SetKeyName(1, "")
        Me.SymbolImages.Images.SetKeyName(2, "")
        Me.SymbolImages.Images.SetKeyName(3, "")
        Me.SymbolImages.Images.SetKeyName(4, "")
        Me.SymbolImages.Images.SetKeyName(5, "")
        Me.SymbolImages.Images.SetKeyName(6, "")
        Me.SymbolImages.Images.SetKeyName(7, "")
        Me.SymbolImages.Images.SetKeyName(8, "")
        Me.SymbolImages.Images.SetKeyName(9, "")
        '
        'WeightImages
        '
        Me.WeightImages.ImageStream = CType(resources.GetObject("WeightImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.WeightImages.TransparentColor = System.Drawing.Color.Transparent
        Me.WeightImages.Images.SetKeyName(0, "")
        Me.WeightImages.Images.SetKeyName(1, "")
        Me.WeightImages.Images.SetKeyName(2, "")
        Me.WeightImages.Images.SetKeyName(3, "")
        '
        'MarkerColorImages
        '
        Me.MarkerColorImages.ImageStream = CType(resources.GetObject("MarkerColorImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.MarkerColorImages.TransparentColor = System.Drawing.Color.Transparent
        Me.MarkerColorImages.Images.SetKeyName(0, "")
        Me.MarkerColorImages.Images.SetKeyName(1, "")
        Me.MarkerColorImages.Images.SetKeyName(2, "")
        Me.MarkerColorImages.Images.SetKeyName(3, "")
        Me.MarkerColorImages.Images.SetKeyName(4, "")
        Me.MarkerColorImages.Images.SetKeyName(5, "")
        Me.MarkerColorImages.Images.SetKeyName(6, "")
        Me.MarkerColorImages.Images.SetKeyName(7, "")
        Me.MarkerColorImages.Images.SetKeyName(8, "")
        Me.MarkerColorImages.Images.SetKeyName(9, "")
        Me.MarkerColorImages.Images.SetKeyName(10, "")
        Me.MarkerColorImages.Images.SetKeyName(11, "")
        Me.MarkerColorImages.Images.SetKeyName(12, "")
        Me.MarkerColorImages.Images.SetKeyName(13, "")
        Me.MarkerColorImages.Images.SetKeyName(14, "")
        Me.MarkerColorImages.Images.SetKeyName(15, "")
        Me.MarkerColorImages.Images.SetKeyName(16, "")
        Me.MarkerColorImages.Images.SetKeyName(17, "")
        Me.MarkerColorImages.Images.SetKeyName(18, "")
        Me.MarkerColorImages.Images.SetKeyName(19, "")
        Me.MarkerColorImages.Images.SetKeyName(20, "")
        Me.MarkerColorImages.Images.SetKeyName(21, "")
        Me.MarkerColorImages.Images.SetKeyName(22, "")
        Me.MarkerColorImages.Images.SetKeyName(23, "")
        Me.MarkerColorImages.Images.SetKeyName(24, "")
        Me.MarkerColorImages.Images.SetKeyName(25, "")
        Me.MarkerColorImages.Images.SetKeyName(26, "")
        Me.MarkerColorImages.Images.SetKeyName(27, "")
        Me.MarkerColorImages.Images.SetKeyName(28, "")
        Me.MarkerColorImages.Images.SetKeyName(29, "")
        Me.MarkerColorImages.Images.SetKeyName(30, "")
        Me.MarkerColorImages.Images.SetKeyName(31, "")
        Me.MarkerColorImages.Images.SetKeyName(32, "")
        Me.MarkerColorImages.Images.SetKeyName(33, "")
        Me.MarkerColorImages.Images.SetKeyName(34, "")
        Me.MarkerColorImages.Images.SetKeyName(35, "")
        Me.MarkerColorImages.Images.SetKeyName(36, "")
        Me.MarkerColorImages.Images.SetKeyName(37, "")
        Me.MarkerColorImages.Images.SetKeyName(38, "")
        Me.MarkerColorImages.Images.SetKeyName(39, "")
        Me.MarkerColorImages.Images.SetKeyName(40, "")
        Me.MarkerColorImages.Images.SetKeyName(41, "")
        Me.MarkerColorImages.Images.SetKeyName(42, "")
        Me.MarkerColorImages.Images.SetKeyName(43, "")
        Me.MarkerColorImages.Images.SetKeyName(44, "")
        Me.MarkerColorImages.Images.SetKeyName(45, "")
        Me.MarkerColorImages.Images.SetKeyName(46, "")
        Me.MarkerColorImages.Images.SetKeyName(47, "")
        Me.MarkerColorImages.Images.SetKeyName(48, "")
        Me.MarkerColorImages.Images.SetKeyName(49, "")
        Me.MarkerColorImages.Images.SetKeyName(50, "")
        Me.MarkerColorImages.Images.SetKeyName(51, "")
        Me.MarkerColorImages.Images.SetKeyName(52, "")
        Me.MarkerColorImages.Images.SetKeyName(53, "")
        Me.MarkerColorImages.Images.SetKeyName(54, "")
        Me.MarkerColorImages.Images.SetKeyName(55, "")
        Me.MarkerColorImages.Images.SetKeyName(56, "")
        Me.MarkerColorImages.Images.SetKeyName(57, "")
        '
        'MakeDefaults
        '
        Me.MakeDefaults.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MakeDefaults.Location = New System.Drawing.Point(6, 437)
        Me.MakeDefaults.Name = "MakeDefaults"
        Me.MakeDefaults.Size = New System.Drawing.Size(169, 40)
        Me.MakeDefaults.TabIndex = 62
        Me.MakeDefaults.Text = "Set Current Line/Marker Properties as &Default"
        '
        'UseDescAsLabels
        '
        Me.UseDescAsLabels.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.UseDescAsLabels.Location = New System.Drawing.Point(6, 417)
        Me.UseDescAsLabels.Name = "UseDescAsLabels"
        Me.UseDescAsLabels.Size = New System.Drawing.Size(169, 20)
        Me.UseDescAsLabels.TabIndex = 65
        Me.UseDescAsLabels.Text = "Use Descriptions as Labels"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.Event_Name)
        Me.GroupBox1.Controls.Add(Me.Event_Time)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Event_LineStyle)
        Me.GroupBox1.Controls.Add(Me.Event_LineColor)
        Me.GroupBox1.Controls.Add(Me.Event_LineWeight)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.lblEvent)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.Label19)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(683, 283)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(277, 191)
        Me.GroupBox1.TabIndex = 66
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Event Properties"
        '
        'Event_Name
        '
        Me.Event_Name.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Event_Name.Location = New System.Drawing.Point(88, 39)
        Me.Event_Name.Name = "Event_Name"
        Me.Event_Name.Size = New System.Drawing.Size(176, 21)
        Me.Event_Name.TabIndex = 63
        '
        'Event_Time
        '
        Me.Event_Time.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Event_Time.Location = New System.Drawing.Point(88, 64)
        Me.Event_Time.Name = "Event_Time"
        Me.Event_Time.Size = New System.Drawing.Size(176, 21)
        Me.Event_Time.TabIndex = 63
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(80, 21)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Event Time:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Event_LineStyle
        '
        Me.Event_LineStyle.BackColor = System.Drawing.SystemColors.Window
        Me.Event_LineStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.Event_LineStyle.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Event_LineStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Event_LineStyle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Event_LineStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Event_LineStyle.Location = New System.Drawing.Point(88, 108)
        Me.Event_LineStyle.Name = "Event_LineStyle"
        Me.Event_LineStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Event_LineStyle.Size = New System.Drawing.Size(179, 22)
        Me.Event_LineStyle.TabIndex = 38
        '
        'Event_LineColor
        '
        Me.Event_LineColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Event_LineColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Event_LineColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Event_LineColor.Location = New System.Drawing.Point(88, 132)
        Me.Event_LineColor.Name = "Event_LineColor"
        Me.Event_LineColor.Size = New System.Drawing.Size(179, 22)
        Me.Event_LineColor.TabIndex = 40
        '
        'Event_LineWeight
        '
        Me.Event_LineWeight.BackColor = System.Drawing.SystemColors.Window
        Me.Event_LineWeight.Cursor = System.Windows.Forms.Cursors.Default
        Me.Event_LineWeight.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Event_LineWeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Event_LineWeight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Event_LineWeight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Event_LineWeight.Location = New System.Drawing.Point(88, 156)
        Me.Event_LineWeight.Name = "Event_LineWeight"
        Me.Event_LineWeight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Event_LineWeight.Size = New System.Drawing.Size(179, 22)
        Me.Event_LineWeight.TabIndex = 42
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(80, 20)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Event Name:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEvent
        '
        Me.lblEvent.BackColor = System.Drawing.SystemColors.Control
        Me.lblEvent.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEvent.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEvent.Location = New System.Drawing.Point(8, 20)
        Me.lblEvent.Name = "lblEvent"
        Me.lblEvent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEvent.Size = New System.Drawing.Size(265, 17)
        Me.lblEvent.TabIndex = 32
        Me.lblEvent.Text = "Event"
        Me.lblEvent.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label18.Location = New System.Drawing.Point(8, 88)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(265, 17)
        Me.Label18.TabIndex = 26
        Me.Label18.Text = "Event Line"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label19.Location = New System.Drawing.Point(16, 108)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(72, 17)
        Me.Label19.TabIndex = 37
        Me.Label19.Text = "&Style:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(16, 132)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(72, 18)
        Me.Label20.TabIndex = 39
        Me.Label20.Text = "&Color:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label21.Location = New System.Drawing.Point(16, 156)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(72, 17)
        Me.Label21.TabIndex = 41
        Me.Label21.Text = "&Weight:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Add_Event
        '
        Me.Add_Event.BackColor = System.Drawing.SystemColors.Control
        Me.Add_Event.Cursor = System.Windows.Forms.Cursors.Default
        Me.Add_Event.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Add_Event.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Add_Event.Location = New System.Drawing.Point(734, 252)
        Me.Add_Event.Name = "Add_Event"
        Me.Add_Event.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Add_Event.Size = New System.Drawing.Size(84, 25)
        Me.Add_Event.TabIndex = 63
        Me.Add_Event.Text = "Add Event"
        Me.Add_Event.UseVisualStyleBackColor = False
        '
        'Delete_Event
        '
        Me.Delete_Event.BackColor = System.Drawing.SystemColors.Control
        Me.Delete_Event.Cursor = System.Windows.Forms.Cursors.Default
        Me.Delete_Event.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Delete_Event.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Delete_Event.Location = New System.Drawing.Point(824, 252)
        Me.Delete_Event.Name = "Delete_Event"
        Me.Delete_Event.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Delete_Event.Size = New System.Drawing.Size(84, 25)
        Me.Delete_Event.TabIndex = 63
        Me.Delete_Event.Text = "Delete Event"
        Me.Delete_Event.UseVisualStyleBackColor = False
        '
        'Event_List
        '
        Me.Event_List.BackColor = System.Drawing.SystemColors.Window
        Me.Event_List.Cursor = System.Windows.Forms.Cursors.Default
        Me.Event_List.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Event_List.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Event_List.ItemHeight = 15
        Me.Event_List.Location = New System.Drawing.Point(683, 62)
        Me.Event_List.Name = "Event_List"
        Me.Event_List.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Event_List.Size = New System.Drawing.Size(277, 184)
        Me.Event_List.TabIndex = 61
        '
        'Apply_Events_To_All
        '
        Me.Apply_Events_To_All.BackColor = System.Drawing.SystemColors.Control
        Me.Apply_Events_To_All.Cursor = System.Windows.Forms.Cursors.Default
        Me.Apply_Events_To_All.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Apply_Events_To_All.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Apply_Events_To_All.Location = New System.Drawing.Point(683, 480)
        Me.Apply_Events_To_All.Name = "Apply_Events_To_All"
        Me.Apply_Events_To_All.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Apply_Events_To_All.Size = New System.Drawing.Size(277, 25)
        Me.Apply_Events_To_All.TabIndex = 59
        Me.Apply_Events_To_All.Text = "Apply Event Properties to All Plots"
        Me.Apply_Events_To_All.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(680, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(276, 17)
        Me.Label6.TabIndex = 60
        Me.Label6.Text = "Event List"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tarpPlot_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(975, 517)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.UseDescAsLabels)
        Me.Controls.Add(Me.MakeDefaults)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Delete_Event)
        Me.Controls.Add(Me.Add_Event)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Event_List)
        Me.Controls.Add(Me.Series_List)
        Me.Controls.Add(Me.Axes_Frame)
        Me.Controls.Add(Me.Apply_Events_To_All)
        Me.Controls.Add(Me.Apply_Series_To_All)
        Me.Controls.Add(Me.Apply_axes_to_All)
        Me.Controls.Add(Me.Series_Frame)
        Me.Controls.Add(Me.Plot_Sheet)
        Me.Controls.Add(Me.Plot_Title)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Series_List_Label)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._Plot_Labels_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "tarpPlot_Properties"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Current Properties for Plot: "
        Me.Axes_Frame.ResumeLayout(False)
        Me.Axes_Frame.PerformLayout()
        Me.Series_Frame.ResumeLayout(False)
        Me.Series_Frame.PerformLayout()
        CType(Me.Marker_Freq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Marker_Size, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
