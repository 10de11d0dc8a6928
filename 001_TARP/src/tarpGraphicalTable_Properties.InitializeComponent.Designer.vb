Namespace TARP
Partial Class tarpGraphicalTable_Properties
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpGraphicalTable_Properties))
        Me.OuterLimitLow = New System.Windows.Forms.ListBox()
        Me.InnerLimitLow = New System.Windows.Forms.ListBox()
        Me.MinSheet = New System.Windows.Forms.ListBox()
        Me.MaxSheet = New System.Windows.Forms.ListBox()
        Me.OuterLimitHigh = New System.Windows.Forms.ListBox()
        Me.InnerLimitHigh = New System.Windows.Forms.ListBox()
        Me.lblOuterLimitLow = New System.Windows.Forms.Label()
        Me.lblLowerInnerLimit = New System.Windows.Forms.Label()
        Me.LowerTemperature = New System.Windows.Forms.Label()
        Me.lblUpperInnerLimit = New System.Windows.Forms.Label()
        Me.lblMaxSheet = New System.Windows.Forms.Label()
        Me.lblUpperOuterLimit = New System.Windows.Forms.Label()
        Me.Plot_Sheet = New System.Windows.Forms.TextBox()
        Me.Plot_Title = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._Plot_Labels_1 = New System.Windows.Forms.Label()
        Me.LineColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Line_Style = New System.Windows.Forms.ComboBox()
        Me.LineTypeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Line_Color = New System.Windows.Forms.ComboBox()
        Me.Line_Weight = New System.Windows.Forms.ComboBox()
        Me.Label_Style = New System.Windows.Forms.Label()
        Me.WeightImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Label_Color = New System.Windows.Forms.Label()
        Me.Label_Weight = New System.Windows.Forms.Label()
        Me.SymbolImages = New System.Windows.Forms.ImageList(Me.components)
        Me.UP1_ForeColor = New System.Windows.Forms.ComboBox()
        Me.lbl_UP1 = New System.Windows.Forms.Label()
        Me.lbl_UP_Color = New System.Windows.Forms.Label()
        Me.lbl_UP_Symbol = New System.Windows.Forms.Label()
        Me.UP1_Symbol = New System.Windows.Forms.ComboBox()
        Me.lbl_UP_Sheet = New System.Windows.Forms.Label()
        Me.UP1_Sheet = New System.Windows.Forms.ComboBox()
        Me.UP2_Sheet = New System.Windows.Forms.ComboBox()
        Me.UP2_Symbol = New System.Windows.Forms.ComboBox()
        Me.UP2_ForeColor = New System.Windows.Forms.ComboBox()
        Me.UP3_Sheet = New System.Windows.Forms.ComboBox()
        Me.UP3_Symbol = New System.Windows.Forms.ComboBox()
        Me.UP3_ForeColor = New System.Windows.Forms.ComboBox()
        Me.UP4_Sheet = New System.Windows.Forms.ComboBox()
        Me.UP4_Symbol = New System.Windows.Forms.ComboBox()
        Me.UP4_ForeColor = New System.Windows.Forms.ComboBox()
        Me.UP5_Sheet = New System.Windows.Forms.ComboBox()
        Me.UP5_Symbol = New System.Windows.Forms.ComboBox()
        Me.UP5_ForeColor = New System.Windows.Forms.ComboBox()
        Me.UP6_Sheet = New System.Windows.Forms.ComboBox()
        Me.UP6_Symbol = New System.Windows.Forms.ComboBox()
        Me.UP6_ForeColor = New System.Windows.Forms.ComboBox()
        Me.lbl_UP2 = New System.Windows.Forms.Label()
        Me.lbl_UP3 = New System.Windows.Forms.Label()
        Me.lbl_UP4 = New System.Windows.Forms.Label()
        Me.lbl_UP5 = New System.Windows.Forms.Label()
        Me.lbl_UP6 = New System.Windows.Forms.Label()
        Me.UP6_Timestep = New System.Windows.Forms.ComboBox()
        Me.UP5_Timestep = New System.Windows.Forms.ComboBox()
        Me.UP4_Timestep = New System.Windows.Forms.ComboBox()
        Me.UP3_Timestep = New System.Windows.Forms.ComboBox()
        Me.UP2_Timestep = New System.Windows.Forms.ComboBox()
        Me.lbl_UP_Timestep = New System.Windows.Forms.Label()
        Me.UP1_Timestep = New System.Windows.Forms.ComboBox()
        Me.UP1_Description = New System.Windows.Forms.TextBox()
        Me.UP1_BackColor = New System.Windows.Forms.ComboBox()
        Me.UP1_Size = New System.Windows.Forms.NumericUpDown()
        Me.UP1_Shadow = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.UP2_Description = New System.Windows.Forms.TextBox()
        Me.UP3_Description = New System.Windows.Forms.TextBox()
        Me.UP4_Description = New System.Windows.Forms.TextBox()
        Me.UP5_Description = New System.Windows.Forms.TextBox()
        Me.UP6_Description = New System.Windows.Forms.TextBox()
        Me.UP2_BackColor = New System.Windows.Forms.ComboBox()
        Me.Up3_BackColor = New System.Windows.Forms.ComboBox()
        Me.UP4_BackColor = New System.Windows.Forms.ComboBox()
        Me.UP5_BackColor = New System.Windows.Forms.ComboBox()
        Me.UP6_BackColor = New System.Windows.Forms.ComboBox()
        Me.UP2_Shadow = New System.Windows.Forms.CheckBox()
        Me.UP2_Size = New System.Windows.Forms.NumericUpDown()
        Me.UP3_Shadow = New System.Windows.Forms.CheckBox()
        Me.UP3_Size = New System.Windows.Forms.NumericUpDown()
        Me.UP4_Shadow = New System.Windows.Forms.CheckBox()
        Me.UP4_Size = New System.Windows.Forms.NumericUpDown()
        Me.UP5_Shadow = New System.Windows.Forms.CheckBox()
        Me.UP5_Size = New System.Windows.Forms.NumericUpDown()
        Me.UP6_Shadow = New System.Windows.Forms.CheckBox()
        Me.UP6_Size = New System.Windows.Forms.NumericUpDown()
        Me.MarkerColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.UP1_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP2_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP3_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP4_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP5_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UP6_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OuterLimitLow
        '
        Me.OuterLimitLow.Location = New System.Drawing.Point(7, 69)
        Me.OuterLimitLow.Name = "OuterLimitLow"
        Me.OuterLimitLow.Size = New System.Drawing.Size(83, 82)
        Me.OuterLimitLow.TabIndex = 2
        '
        'InnerLimitLow
        '
        Me.InnerLimitLow.Location = New System.Drawing.Point(100, 69)
        Me.InnerLimitLow.Name = "InnerLimitLow"
        Me.InnerLimitLow.Size = New System.Drawing.Size(83, 82)
        Me.InnerLimitLow.TabIndex = 3
        '
        'MinSheet
        '
        Me.MinSheet.Location = New System.Drawing.Point(200, 69)
        Me.MinSheet.Name = "MinSheet"
        Me.MinSheet.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.MinSheet.Size = New System.Drawing.Size(83, 82)
        Me.MinSheet.TabIndex = 4
        '
        'MaxSheet
        '
        Me.MaxSheet.Location = New System.Drawing.Point(293, 69)
        Me.MaxSheet.Name = "MaxSheet"
        Me.MaxSheet.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.MaxSheet.Size = New System.Drawing.Size(84, 82)
        Me.MaxSheet.TabIndex = 5
        '
        'OuterLimitHigh
        '
        Me.OuterLimitHigh.Location = New System.Drawing.Point(485, 69)
        Me.OuterLimitHigh.Name = "OuterLimitHigh"
        Me.OuterLimitHigh.Size = New System.Drawing.Size(83, 82)
        Me.OuterLimitHigh.TabIndex = 7
        '
        'InnerLimitHigh
        '
        Me.InnerLimitHigh.Location = New System.Drawing.Point(393, 69)
        Me.InnerLimitHigh.Name = "InnerLimitHigh"
        Me.InnerLimitHigh.Size = New System.Drawing.Size(84, 82)
        Me.InnerLimitHigh.TabIndex = 6
        '
        'lblOuterLimitLow
        '
        Me.lblOuterLimitLow.BackColor = System.Drawing.Color.Red
        Me.lblOuterLimitLow.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOuterLimitLow.ForeColor = System.Drawing.Color.White
        Me.lblOuterLimitLow.Location = New System.Drawing.Point(7, 42)
        Me.lblOuterLimitLow.Name = "lblOuterLimitLow"
        Me.lblOuterLimitLow.Size = New System.Drawing.Size(83, 27)
        Me.lblOuterLimitLow.TabIndex = 9
        Me.lblOuterLimitLow.Text = "Lower Outer Limit"
        Me.lblOuterLimitLow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLowerInnerLimit
        '
        Me.lblLowerInnerLimit.BackColor = System.Drawing.Color.Yellow
        Me.lblLowerInnerLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLowerInnerLimit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblLowerInnerLimit.Location = New System.Drawing.Point(100, 42)
        Me.lblLowerInnerLimit.Name = "lblLowerInnerLimit"
        Me.lblLowerInnerLimit.Size = New System.Drawing.Size(83, 27)
        Me.lblLowerInnerLimit.TabIndex = 10
        Me.lblLowerInnerLimit.Text = "Lower Inner Limit"
        Me.lblLowerInnerLimit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LowerTemperature
        '
        Me.LowerTemperature.BackColor = System.Drawing.Color.White
        Me.LowerTemperature.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LowerTemperature.Location = New System.Drawing.Point(200, 42)
        Me.LowerTemperature.Name = "LowerTemperature"
        Me.LowerTemperature.Size = New System.Drawing.Size(83, 27)
        Me.LowerTemperature.TabIndex = 11
        Me.LowerTemperature.Text = "Lower Temperature"
        Me.LowerTemperature.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUpperInnerLimit
        '
        Me.lblUpperInnerLimit.BackColor = System.Drawing.Color.Yellow
        Me.lblUpperInnerLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpperInnerLimit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUpperInnerLimit.Location = New System.Drawing.Point(393, 42)
        Me.lblUpperInnerLimit.Name = "lblUpperInnerLimit"
        Me.lblUpperInnerLimit.Size = New System.Drawing.Size(84, 27)
        Me.lblUpperInnerLimit.TabIndex = 12
        Me.lblUpperInnerLimit.Text = "Upper Inner Limit"
        Me.lblUpperInnerLimit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMaxSheet
        '
        Me.lblMaxSheet.BackColor = System.Drawing.Color.White
        Me.lblMaxSheet.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMaxSheet.Location = New System.Drawing.Point(293, 42)
        Me.lblMaxSheet.Name = "lblMaxSheet"
        Me.lblMaxSheet.Size = New System.Drawing.Size(84, 27)
        Me.lblMaxSheet.TabIndex = 13
        Me.lblMaxSheet.Text = "Upper Temperature"
        Me.lblMaxSheet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblUpperOuterLimit
        '
        Me.lblUpperOuterLimit.BackColor = System.Drawing.Color.Red
        Me.lblUpperOuterLimit.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUpperOuterLimit.ForeColor = System.Drawing.Color.White
        Me.lblUpperOuterLimit.Location = New System.Drawing.Point(485, 42)
        Me.lblUpperOuterLimit.Name = "lblUpperOuterLimit"
        Me.lblUpperOuterLimit.Size = New System.Drawing.Size(83, 27)
        Me.lblUpperOuterLimit.TabIndex = 14
        Me.lblUpperOuterLimit.Text = "Upper Outer Limit"
        Me.lblUpperOuterLimit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Plot_Sheet
        '
        Me.Plot_Sheet.AcceptsReturn = True
        Me.Plot_Sheet.BackColor = System.Drawing.SystemColors.Window
        Me.Plot_Sheet.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Plot_Sheet.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Plot_Sheet.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Plot_Sheet.Location = New System.Drawing.Point(487, 7)
        Me.Plot_Sheet.MaxLength = 0
        Me.Plot_Sheet.Name = "Plot_Sheet"
        Me.Plot_Sheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Plot_Sheet.Size = New System.Drawing.Size(86, 20)
        Me.Plot_Sheet.TabIndex = 1
        '
        'Plot_Title
        '
        Me.Plot_Title.AcceptsReturn = True
        Me.Plot_Title.BackColor = System.Drawing.SystemColors.Window
        Me.Plot_Title.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Plot_Title.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Plot_Title.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Plot_Title.Location = New System.Drawing.Point(77, 7)
        Me.Plot_Title.MaxLength = 0
        Me.Plot_Title.Name = "Plot_Title"
        Me.Plot_Title.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Plot_Title.Size = New System.Drawing.Size(346, 20)
        Me.Plot_Title.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(431, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(60, 21)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "XL Sheet"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '_Plot_Labels_1
        '
        Me._Plot_Labels_1.BackColor = System.Drawing.SystemColors.Control
        Me._Plot_Labels_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Plot_Labels_1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me._Plot_Labels_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._Plot_Labels_1.Location = New System.Drawing.Point(13, 7)
        Me._Plot_Labels_1.Name = "_Plot_Labels_1"
        Me._Plot_Labels_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Plot_Labels_1.Size = New System.Drawing.Size(73, 21)
        Me._Plot_Labels_1.TabIndex = 17
        Me._Plot_Labels_1.Text = "Table Title"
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
        'Line_Style
        '
        Me.Line_Style.BackColor = System.Drawing.SystemColors.Window
        Me.Line_Style.Cursor = System.Windows.Forms.Cursors.Default
        Me.Line_Style.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Line_Style.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Line_Style.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line_Style.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Line_Style.Location = New System.Drawing.Point(80, 189)
        Me.Line_Style.Name = "Line_Style"
        Me.Line_Style.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Line_Style.Size = New System.Drawing.Size(173, 22)
        Me.Line_Style.TabIndex = 8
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
        'Line_Color
        '
        Me.Line_Color.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Line_Color.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Line_Color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line_Color.Location = New System.Drawing.Point(260, 189)
        Me.Line_Color.Name = "Line_Color"
        Me.Line_Color.Size = New System.Drawing.Size(134, 22)
        Me.Line_Color.TabIndex = 9
        '
        'Line_Weight
        '
        Me.Line_Weight.BackColor = System.Drawing.SystemColors.Window
        Me.Line_Weight.Cursor = System.Windows.Forms.Cursors.Default
        Me.Line_Weight.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Line_Weight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Line_Weight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Line_Weight.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Line_Weight.Location = New System.Drawing.Point(400, 189)
        Me.Line_Weight.Name = "Line_Weight"
        Me.Line_Weight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Line_Weight.Size = New System.Drawing.Size(168, 22)
        Me.Line_Weight.TabIndex = 10
        '
        'Label_Style
        '
        Me.Label_Style.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Style.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Style.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Style.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Style.Location = New System.Drawing.Point(80, 168)
        Me.Label_Style.Name = "Label_Style"
        Me.Label_Style.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Style.Size = New System.Drawing.Size(173, 17)
        Me.Label_Style.TabIndex = 43
        Me.Label_Style.Text = "Style"
        Me.Label_Style.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'Label_Color
        '
        Me.Label_Color.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Color.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Color.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Color.Location = New System.Drawing.Point(260, 168)
        Me.Label_Color.Name = "Label_Color"
        Me.Label_Color.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Color.Size = New System.Drawing.Size(134, 17)
        Me.Label_Color.TabIndex = 45
        Me.Label_Color.Text = "Color"
        Me.Label_Color.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_Weight
        '
        Me.Label_Weight.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Weight.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Weight.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Weight.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Weight.Location = New System.Drawing.Point(400, 168)
        Me.Label_Weight.Name = "Label_Weight"
        Me.Label_Weight.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Weight.Size = New System.Drawing.Size(168, 17)
        Me.Label_Weight.TabIndex = 47
        Me.Label_Weight.Text = "Weight"
        Me.Label_Weight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        'UP1_ForeColor
        '
        Me.UP1_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP1_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP1_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP1_ForeColor.Location = New System.Drawing.Point(373, 247)
        Me.UP1_ForeColor.Name = "UP1_ForeColor"
        Me.UP1_ForeColor.Size = New System.Drawing.Size(147, 22)
        Me.UP1_ForeColor.TabIndex = 13
        '
        'lbl_UP1
        '
        Me.lbl_UP1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP1.Location = New System.Drawing.Point(0, 261)
        Me.lbl_UP1.Name = "lbl_UP1"
        Me.lbl_UP1.Size = New System.Drawing.Size(73, 21)
        Me.lbl_UP1.TabIndex = 53
        Me.lbl_UP1.Text = "User Point 1"
        '
        'lbl_UP_Color
        '
        Me.lbl_UP_Color.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_UP_Color.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_UP_Color.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP_Color.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_UP_Color.Location = New System.Drawing.Point(373, 216)
        Me.lbl_UP_Color.Name = "lbl_UP_Color"
        Me.lbl_UP_Color.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_UP_Color.Size = New System.Drawing.Size(140, 13)
        Me.lbl_UP_Color.TabIndex = 54
        Me.lbl_UP_Color.Text = "Fore Color (top)"
        Me.lbl_UP_Color.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_UP_Symbol
        '
        Me.lbl_UP_Symbol.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_UP_Symbol.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_UP_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP_Symbol.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_UP_Symbol.Location = New System.Drawing.Point(260, 230)
        Me.lbl_UP_Symbol.Name = "lbl_UP_Symbol"
        Me.lbl_UP_Symbol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_UP_Symbol.Size = New System.Drawing.Size(107, 13)
        Me.lbl_UP_Symbol.TabIndex = 56
        Me.lbl_UP_Symbol.Text = "Symbol (bottom)"
        Me.lbl_UP_Symbol.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UP1_Symbol
        '
        Me.UP1_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP1_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP1_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP1_Symbol.Location = New System.Drawing.Point(260, 275)
        Me.UP1_Symbol.Name = "UP1_Symbol"
        Me.UP1_Symbol.Size = New System.Drawing.Size(107, 22)
        Me.UP1_Symbol.TabIndex = 16
        '
        'lbl_UP_Sheet
        '
        Me.lbl_UP_Sheet.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_UP_Sheet.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_UP_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP_Sheet.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_UP_Sheet.Location = New System.Drawing.Point(80, 216)
        Me.lbl_UP_Sheet.Name = "lbl_UP_Sheet"
        Me.lbl_UP_Sheet.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_UP_Sheet.Size = New System.Drawing.Size(167, 13)
        Me.lbl_UP_Sheet.TabIndex = 58
        Me.lbl_UP_Sheet.Text = "Sheet Name (top)"
        Me.lbl_UP_Sheet.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UP1_Sheet
        '
        Me.UP1_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP1_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP1_Sheet.Location = New System.Drawing.Point(80, 247)
        Me.UP1_Sheet.Name = "UP1_Sheet"
        Me.UP1_Sheet.Size = New System.Drawing.Size(173, 23)
        Me.UP1_Sheet.TabIndex = 11
        '
        'UP2_Sheet
        '
        Me.UP2_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP2_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP2_Sheet.Location = New System.Drawing.Point(80, 303)
        Me.UP2_Sheet.Name = "UP2_Sheet"
        Me.UP2_Sheet.Size = New System.Drawing.Size(173, 23)
        Me.UP2_Sheet.TabIndex = 19
        '
        'UP2_Symbol
        '
        Me.UP2_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP2_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP2_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP2_Symbol.Location = New System.Drawing.Point(260, 330)
        Me.UP2_Symbol.Name = "UP2_Symbol"
        Me.UP2_Symbol.Size = New System.Drawing.Size(107, 22)
        Me.UP2_Symbol.TabIndex = 24
        '
        'UP2_ForeColor
        '
        Me.UP2_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP2_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP2_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP2_ForeColor.Location = New System.Drawing.Point(373, 303)
        Me.UP2_ForeColor.Name = "UP2_ForeColor"
        Me.UP2_ForeColor.Size = New System.Drawing.Size(147, 22)
        Me.UP2_ForeColor.TabIndex = 21
        '
        'UP3_Sheet
        '
        Me.UP3_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP3_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP3_Sheet.Location = New System.Drawing.Point(80, 358)
        Me.UP3_Sheet.Name = "UP3_Sheet"
        Me.UP3_Sheet.Size = New System.Drawing.Size(173, 23)
        Me.UP3_Sheet.TabIndex = 27
        '
        'UP3_Symbol
        '
        Me.UP3_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP3_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP3_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP3_Symbol.Location = New System.Drawing.Point(260, 386)
        Me.UP3_Symbol.Name = "UP3_Symbol"
        Me.UP3_Symbol.Size = New System.Drawing.Size(107, 22)
        Me.UP3_Symbol.TabIndex = 32
        '
        'UP3_ForeColor
        '
        Me.UP3_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP3_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP3_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP3_ForeColor.Location = New System.Drawing.Point(373, 358)
        Me.UP3_ForeColor.Name = "UP3_ForeColor"
        Me.UP3_ForeColor.Size = New System.Drawing.Size(147, 22)
        Me.UP3_ForeColor.TabIndex = 29
        '
        'UP4_Sheet
        '
        Me.UP4_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP4_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP4_Sheet.Location = New System.Drawing.Point(80, 414)
        Me.UP4_Sheet.Name = "UP4_Sheet"
        Me.UP4_Sheet.Size = New System.Drawing.Size(173, 23)
        Me.UP4_Sheet.TabIndex = 35
        '
        'UP4_Symbol
        '
        Me.UP4_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP4_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP4_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP4_Symbol.Location = New System.Drawing.Point(260, 441)
        Me.UP4_Symbol.Name = "UP4_Symbol"
        Me.UP4_Symbol.Size = New System.Drawing.Size(107, 22)
        Me.UP4_Symbol.TabIndex = 40
        '
        'UP4_ForeColor
        '
        Me.UP4_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP4_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP4_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP4_ForeColor.Location = New System.Drawing.Point(373, 414)
        Me.UP4_ForeColor.Name = "UP4_ForeColor"
        Me.UP4_ForeColor.Size = New System.Drawing.Size(147, 22)
        Me.UP4_ForeColor.TabIndex = 37
        '
        'UP5_Sheet
        '
        Me.UP5_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP5_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP5_Sheet.Location = New System.Drawing.Point(80, 469)
        Me.UP5_Sheet.Name = "UP5_Sheet"
        Me.UP5_Sheet.Size = New System.Drawing.Size(173, 23)
        Me.UP5_Sheet.TabIndex = 43
        '
        'UP5_Symbol
        '
        Me.UP5_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP5_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP5_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP5_Symbol.Location = New System.Drawing.Point(260, 497)
        Me.UP5_Symbol.Name = "UP5_Symbol"
        Me.UP5_Symbol.Size = New System.Drawing.Size(107, 22)
        Me.UP5_Symbol.TabIndex = 48
        '
        'UP5_ForeColor
        '
        Me.UP5_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP5_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP5_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP5_ForeColor.Location = New System.Drawing.Point(373, 469)
        Me.UP5_ForeColor.Name = "UP5_ForeColor"
        Me.UP5_ForeColor.Size = New System.Drawing.Size(147, 22)
        Me.UP5_ForeColor.TabIndex = 45
        '
        'UP6_Sheet
        '
        Me.UP6_Sheet.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP6_Sheet.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP6_Sheet.Location = New System.Drawing.Point(80, 524)
        Me.UP6_Sheet.Name = "UP6_Sheet"
        Me.UP6_Sheet.Size = New System.Drawing.Size(173, 23)
        Me.UP6_Sheet.TabIndex = 51
        '
        'UP6_Symbol
        '
        Me.UP6_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP6_Symbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP6_Symbol.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP6_Symbol.Location = New System.Drawing.Point(260, 552)
        Me.UP6_Symbol.Name = "UP6_Symbol"
        Me.UP6_Symbol.Size = New System.Drawing.Size(107, 22)
        Me.UP6_Symbol.TabIndex = 56
        '
        'UP6_ForeColor
        '
        Me.UP6_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP6_ForeColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP6_ForeColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP6_ForeColor.Location = New System.Drawing.Point(373, 524)
        Me.UP6_ForeColor.Name = "UP6_ForeColor"
        Me.UP6_ForeColor.Size = New System.Drawing.Size(147, 22)
        Me.UP6_ForeColor.TabIndex = 53
        '
        'lbl_UP2
        '
        Me.lbl_UP2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP2.Location = New System.Drawing.Point(0, 316)
        Me.lbl_UP2.Name = "lbl_UP2"
        Me.lbl_UP2.Size = New System.Drawing.Size(73, 21)
        Me.lbl_UP2.TabIndex = 74
        Me.lbl_UP2.Text = "User Point 2"
        '
        'lbl_UP3
        '
        Me.lbl_UP3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP3.Location = New System.Drawing.Point(0, 372)
        Me.lbl_UP3.Name = "lbl_UP3"
        Me.lbl_UP3.Size = New System.Drawing.Size(73, 21)
        Me.lbl_UP3.TabIndex = 75
        Me.lbl_UP3.Text = "User Point 3"
        '
        'lbl_UP4
        '
        Me.lbl_UP4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP4.Location = New System.Drawing.Point(0, 427)
        Me.lbl_UP4.Name = "lbl_UP4"
        Me.lbl_UP4.Size = New System.Drawing.Size(73, 21)
        Me.lbl_UP4.TabIndex = 76
        Me.lbl_UP4.Text = "User Point 4"
        '
        'lbl_UP5
        '
        Me.lbl_UP5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP5.Location = New System.Drawing.Point(0, 483)
        Me.lbl_UP5.Name = "lbl_UP5"
        Me.lbl_UP5.Size = New System.Drawing.Size(73, 21)
        Me.lbl_UP5.TabIndex = 77
        Me.lbl_UP5.Text = "User Point 5"
        '
        'lbl_UP6
        '
        Me.lbl_UP6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP6.Location = New System.Drawing.Point(0, 538)
        Me.lbl_UP6.Name = "lbl_UP6"
        Me.lbl_UP6.Size = New System.Drawing.Size(73, 21)
        Me.lbl_UP6.TabIndex = 78
        Me.lbl_UP6.Text = "User Point 6"
        '
        'UP6_Timestep
        '
        Me.UP6_Timestep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP6_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP6_Timestep.Location = New System.Drawing.Point(260, 524)
        Me.UP6_Timestep.Name = "UP6_Timestep"
        Me.UP6_Timestep.Size = New System.Drawing.Size(107, 23)
        Me.UP6_Timestep.TabIndex = 52
        '
        'UP5_Timestep
        '
        Me.UP5_Timestep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP5_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP5_Timestep.Location = New System.Drawing.Point(260, 469)
        Me.UP5_Timestep.Name = "UP5_Timestep"
        Me.UP5_Timestep.Size = New System.Drawing.Size(107, 23)
        Me.UP5_Timestep.TabIndex = 44
        '
        'UP4_Timestep
        '
        Me.UP4_Timestep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP4_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP4_Timestep.Location = New System.Drawing.Point(260, 414)
        Me.UP4_Timestep.Name = "UP4_Timestep"
        Me.UP4_Timestep.Size = New System.Drawing.Size(107, 23)
        Me.UP4_Timestep.TabIndex = 36
        '
        'UP3_Timestep
        '
        Me.UP3_Timestep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP3_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP3_Timestep.Location = New System.Drawing.Point(260, 358)
        Me.UP3_Timestep.Name = "UP3_Timestep"
        Me.UP3_Timestep.Size = New System.Drawing.Size(107, 23)
        Me.UP3_Timestep.TabIndex = 28
        '
        'UP2_Timestep
        '
        Me.UP2_Timestep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP2_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP2_Timestep.Location = New System.Drawing.Point(260, 303)
        Me.UP2_Timestep.Name = "UP2_Timestep"
        Me.UP2_Timestep.Size = New System.Drawing.Size(107, 23)
        Me.UP2_Timestep.TabIndex = 20
        '
        'lbl_UP_Timestep
        '
        Me.lbl_UP_Timestep.BackColor = System.Drawing.SystemColors.Control
        Me.lbl_UP_Timestep.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl_UP_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_UP_Timestep.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_UP_Timestep.Location = New System.Drawing.Point(260, 216)
        Me.lbl_UP_Timestep.Name = "lbl_UP_Timestep"
        Me.lbl_UP_Timestep.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl_UP_Timestep.Size = New System.Drawing.Size(107, 13)
        Me.lbl_UP_Timestep.TabIndex = 80
        Me.lbl_UP_Timestep.Text = "Timestep (top)"
        Me.lbl_UP_Timestep.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UP1_Timestep
        '
        Me.UP1_Timestep.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP1_Timestep.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP1_Timestep.Location = New System.Drawing.Point(260, 247)
        Me.UP1_Timestep.Name = "UP1_Timestep"
        Me.UP1_Timestep.Size = New System.Drawing.Size(107, 23)
        Me.UP1_Timestep.TabIndex = 12
        '
        'UP1_Description
        '
        Me.UP1_Description.Location = New System.Drawing.Point(80, 275)
        Me.UP1_Description.Name = "UP1_Description"
        Me.UP1_Description.Size = New System.Drawing.Size(173, 20)
        Me.UP1_Description.TabIndex = 15
        Me.UP1_Description.Text = "User Point 1"
        '
        'UP1_BackColor
        '
        Me.UP1_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP1_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP1_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP1_BackColor.Location = New System.Drawing.Point(373, 275)
        Me.UP1_BackColor.Name = "UP1_BackColor"
        Me.UP1_BackColor.Size = New System.Drawing.Size(147, 22)
        Me.UP1_BackColor.TabIndex = 17
        '
        'UP1_Size
        '
        Me.UP1_Size.Location = New System.Drawing.Point(527, 247)
        Me.UP1_Size.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UP1_Size.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.UP1_Size.Name = "UP1_Size"
        Me.UP1_Size.Size = New System.Drawing.Size(40, 20)
        Me.UP1_Size.TabIndex = 14
        Me.UP1_Size.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'UP1_Shadow
        '
        Me.UP1_Shadow.Location = New System.Drawing.Point(540, 275)
        Me.UP1_Shadow.Name = "UP1_Shadow"
        Me.UP1_Shadow.Size = New System.Drawing.Size(20, 22)
        Me.UP1_Shadow.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(373, 230)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(140, 13)
        Me.Label4.TabIndex = 91
        Me.Label4.Text = "Back Color (bottom)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(520, 216)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(53, 13)
        Me.Label5.TabIndex = 92
        Me.Label5.Text = "Size"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(520, 230)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(53, 13)
        Me.Label6.TabIndex = 93
        Me.Label6.Text = "Shadow"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(80, 230)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(167, 13)
        Me.Label7.TabIndex = 94
        Me.Label7.Text = "Description (bottom)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'UP2_Description
        '
        Me.UP2_Description.Location = New System.Drawing.Point(80, 330)
        Me.UP2_Description.Name = "UP2_Description"
        Me.UP2_Description.Size = New System.Drawing.Size(173, 20)
        Me.UP2_Description.TabIndex = 23
        Me.UP2_Description.Text = "User Point 2"
        '
        'UP3_Description
        '
        Me.UP3_Description.Location = New System.Drawing.Point(80, 386)
        Me.UP3_Description.Name = "UP3_Description"
        Me.UP3_Description.Size = New System.Drawing.Size(173, 20)
        Me.UP3_Description.TabIndex = 31
        Me.UP3_Description.Text = "User Point 3"
        '
        'UP4_Description
        '
        Me.UP4_Description.Location = New System.Drawing.Point(80, 441)
        Me.UP4_Description.Name = "UP4_Description"
        Me.UP4_Description.Size = New System.Drawing.Size(173, 20)
        Me.UP4_Description.TabIndex = 39
        Me.UP4_Description.Text = "User Point 4"
        '
        'UP5_Description
        '
        Me.UP5_Description.Location = New System.Drawing.Point(80, 497)
        Me.UP5_Description.Name = "UP5_Description"
        Me.UP5_Description.Size = New System.Drawing.Size(173, 20)
        Me.UP5_Description.TabIndex = 47
        Me.UP5_Description.Text = "User Point 5"
        '
        'UP6_Description
        '
        Me.UP6_Description.Location = New System.Drawing.Point(80, 552)
        Me.UP6_Description.Name = "UP6_Description"
        Me.UP6_Description.Size = New System.Drawing.Size(173, 20)
        Me.UP6_Description.TabIndex = 55
        Me.UP6_Description.Text = "User Point 6"
        '
        'UP2_BackColor
        '
        Me.UP2_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP2_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP2_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP2_BackColor.Location = New System.Drawing.Point(373, 330)
        Me.UP2_BackColor.Name = "UP2_BackColor"
        Me.UP2_BackColor.Size = New System.Drawing.Size(147, 22)
        Me.UP2_BackColor.TabIndex = 25
        '
        'Up3_BackColor
        '
        Me.Up3_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.Up3_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Up3_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Up3_BackColor.Location = New System.Drawing.Point(373, 386)
        Me.Up3_BackColor.Name = "Up3_BackColor"
        Me.Up3_BackColor.Size = New System.Drawing.Size(147, 22)
        Me.Up3_BackColor.TabIndex = 33
        '
        'UP4_BackColor
        '
        Me.UP4_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP4_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP4_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP4_BackColor.Location = New System.Drawing.Point(373, 441)
        Me.UP4_BackColor.Name = "UP4_BackColor"
        Me.UP4_BackColor.Size = New System.Drawing.Size(147, 22)
        Me.UP4_BackColor.TabIndex = 41
        '
        'UP5_BackColor
        '
        Me.UP5_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP5_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP5_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP5_BackColor.Location = New System.Drawing.Point(373, 497)
        Me.UP5_BackColor.Name = "UP5_BackColor"
        Me.UP5_BackColor.Size = New System.Drawing.Size(147, 22)
        Me.UP5_BackColor.TabIndex = 49
        '
        'UP6_BackColor
        '
        Me.UP6_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.UP6_BackColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UP6_BackColor.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UP6_BackColor.Location = New System.Drawing.Point(373, 552)
        Me.UP6_BackColor.Name = "UP6_BackColor"
        Me.UP6_BackColor.Size = New System.Drawing.Size(147, 22)
        Me.UP6_BackColor.TabIndex = 57
        '
        'UP2_Shadow
        '
        Me.UP2_Shadow.Location = New System.Drawing.Point(540, 330)
        Me.UP2_Shadow.Name = "UP2_Shadow"
        Me.UP2_Shadow.Size = New System.Drawing.Size(20, 22)
        Me.UP2_Shadow.TabIndex = 26
        '
        'UP2_Size
        '
        Me.UP2_Size.Location = New System.Drawing.Point(527, 303)
        Me.UP2_Size.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UP2_Size.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.UP2_Size.Name = "UP2_Size"
        Me.UP2_Size.Size = New System.Drawing.Size(40, 20)
        Me.UP2_Size.TabIndex = 22
        Me.UP2_Size.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'UP3_Shadow
        '
        Me.UP3_Shadow.Location = New System.Drawing.Point(540, 386)
        Me.UP3_Shadow.Name = "UP3_Shadow"
        Me.UP3_Shadow.Size = New System.Drawing.Size(20, 21)
        Me.UP3_Shadow.TabIndex = 34
        '
        'UP3_Size
        '
        Me.UP3_Size.Location = New System.Drawing.Point(527, 358)
        Me.UP3_Size.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UP3_Size.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.UP3_Size.Name = "UP3_Size"
        Me.UP3_Size.Size = New System.Drawing.Size(40, 20)
        Me.UP3_Size.TabIndex = 30
        Me.UP3_Size.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'UP4_Shadow
        '
        Me.UP4_Shadow.Location = New System.Drawing.Point(540, 441)
        Me.UP4_Shadow.Name = "UP4_Shadow"
        Me.UP4_Shadow.Size = New System.Drawing.Size(20, 22)
        Me.UP4_Shadow.TabIndex = 42
        '
        'UP4_Size
        '
        Me.UP4_Size.Location = New System.Drawing.Point(527, 414)
        Me.UP4_Size.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UP4_Size.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.UP4_Size.Name = "UP4_Size"
        Me.UP4_Size.Size = New System.Drawing.Size(40, 20)
        Me.UP4_Size.TabIndex = 38
        Me.UP4_Size.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'UP5_Shadow
        '
        Me.UP5_Shadow.Location = New System.Drawing.Point(540, 497)
        Me.UP5_Shadow.Name = "UP5_Shadow"
        Me.UP5_Shadow.Size = New System.Drawing.Size(20, 21)
        Me.UP5_Shadow.TabIndex = 50
        '
        'UP5_Size
        '
        Me.UP5_Size.Location = New System.Drawing.Point(527, 469)
        Me.UP5_Size.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UP5_Size.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.UP5_Size.Name = "UP5_Size"
        Me.UP5_Size.Size = New System.Drawing.Size(40, 20)
        Me.UP5_Size.TabIndex = 46
        Me.UP5_Size.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'UP6_Shadow
        '
        Me.UP6_Shadow.Location = New System.Drawing.Point(540, 552)
        Me.UP6_Shadow.Name = "UP6_Shadow"
        Me.UP6_Shadow.Size = New System.Drawing.Size(20, 22)
        Me.UP6_Shadow.TabIndex = 58
        '
        'UP6_Size
        '
        Me.UP6_Size.Location = New System.Drawing.Point(527, 524)
        Me.UP6_Size.Maximum = New Decimal(New Integer() {15, 0, 0, 0})
        Me.UP6_Size.Minimum = New Decimal(New Integer() {3, 0, 0, 0})
        Me.UP6_Size.Name = "UP6_Size"
        Me.UP6_Size.Size = New System.Drawing.Size(40, 20)
        Me.UP6_Size.TabIndex = 54
        Me.UP6_Size.Value = New Decimal(New Integer() {5, 0, 0, 0})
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
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(10, 189)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(63, 21)
        Me.Label8.TabIndex = 115
        Me.Label8.Text = "Error Bar"
        '
        'tarpGraphicalTable_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1254, 1057)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.UP6_Shadow)
        Me.Controls.Add(Me.UP6_Size)
        Me.Controls.Add(Me.UP5_Shadow)
        Me.Controls.Add(Me.UP5_Size)
        Me.Controls.Add(Me.UP4_Shadow)
        Me.Controls.Add(Me.UP4_Size)
        Me.Controls.Add(Me.UP3_Shadow)
        Me.Controls.Add(Me.UP3_Size)
        Me.Controls.Add(Me.UP2_Shadow)
        Me.Controls.Add(Me.UP2_Size)
        Me.Controls.Add(Me.UP6_BackColor)
        Me.Controls.Add(Me.UP5_BackColor)
        Me.Controls.Add(Me.UP4_BackColor)
        Me.Controls.Add(Me.Up3_BackColor)
        Me.Controls.Add(Me.UP2_BackColor)
        Me.Controls.Add(Me.UP6_Description)
        Me.Controls.Add(Me.UP5_Description)
        Me.Controls.Add(Me.UP4_Description)
        Me.Controls.Add(Me.UP3_Description)
        Me.Controls.Add(Me.UP2_Description)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.UP1_Shadow)
        Me.Controls.Add(Me.UP1_Size)
        Me.Controls.Add(Me.UP1_BackColor)
        Me.Controls.Add(Me.UP1_Description)
        Me.Controls.Add(Me.UP6_Timestep)
        Me.Controls.Add(Me.UP5_Timestep)
        Me.Controls.Add(Me.UP4_Timestep)
        Me.Controls.Add(Me.UP3_Timestep)
        Me.Controls.Add(Me.UP2_Timestep)
        Me.Controls.Add(Me.lbl_UP_Timestep)
        Me.Controls.Add(Me.UP1_Timestep)
        Me.Controls.Add(Me.lbl_UP6)
        Me.Controls.Add(Me.lbl_UP5)
        Me.Controls.Add(Me.lbl_UP4)
        Me.Controls.Add(Me.lbl_UP3)
        Me.Controls.Add(Me.lbl_UP2)
        Me.Controls.Add(Me.UP6_Sheet)
        Me.Controls.Add(Me.UP6_Symbol)
        Me.Controls.Add(Me.UP6_ForeColor)
        Me.Controls.Add(Me.UP5_Sheet)
        Me.Controls.Add(Me.UP5_Symbol)
        Me.Controls.Add(Me.UP5_ForeColor)
        Me.Controls.Add(Me.UP4_Sheet)
        Me.Controls.Add(Me.UP4_Symbol)
        Me.Controls.Add(Me.UP4_ForeColor)
        Me.Controls.Add(Me.UP3_Sheet)
        Me.Controls.Add(Me.UP3_Symbol)
        Me.Controls.Add(Me.UP3_ForeColor)
        Me.Controls.Add(Me.UP2_Sheet)
        Me.Controls.Add(Me.UP2_Symbol)
        Me.Controls.Add(Me.UP2_ForeColor)
        Me.Controls.Add(Me.lbl_UP_Sheet)
        Me.Controls.Add(Me.UP1_Sheet)
        Me.Controls.Add(Me.lbl_UP_Symbol)
        Me.Controls.Add(Me.UP1_Symbol)
        Me.Controls.Add(Me.lbl_UP_Color)
        Me.Controls.Add(Me.lbl_UP1)
        Me.Controls.Add(Me.UP1_ForeColor)
        Me.Controls.Add(Me.Label_Style)
        Me.Controls.Add(Me.Label_Color)
        Me.Controls.Add(Me.Label_Weight)
        Me.Controls.Add(Me.Plot_Sheet)
        Me.Controls.Add(Me.Plot_Title)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._Plot_Labels_1)
        Me.Controls.Add(Me.lblUpperOuterLimit)
        Me.Controls.Add(Me.lblMaxSheet)
        Me.Controls.Add(Me.lblUpperInnerLimit)
        Me.Controls.Add(Me.LowerTemperature)
        Me.Controls.Add(Me.lblLowerInnerLimit)
        Me.Controls.Add(Me.lblOuterLimitLow)
        Me.Controls.Add(Me.OuterLimitHigh)
        Me.Controls.Add(Me.InnerLimitHigh)
        Me.Controls.Add(Me.MaxSheet)
        Me.Controls.Add(Me.MinSheet)
        Me.Controls.Add(Me.InnerLimitLow)
        Me.Controls.Add(Me.OuterLimitLow)
        Me.Controls.Add(Me.Line_Style)
        Me.Controls.Add(Me.Line_Color)
        Me.Controls.Add(Me.Line_Weight)
        Me.Name = "tarpGraphicalTable_Properties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "tarpGraphicalTable_Properties"
        CType(Me.UP1_Size, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP2_Size, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP3_Size, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP4_Size, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP5_Size, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UP6_Size, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
