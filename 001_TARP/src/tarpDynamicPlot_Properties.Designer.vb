Namespace TARP
Partial Class tarpDynamicPlot_Properties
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpDynamicPlot_Properties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Cancel = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.Series_List = New System.Windows.Forms.ListBox()
        Me.Apply_Series_To_All = New System.Windows.Forms.Button()
        Me.Series_Frame = New System.Windows.Forms.GroupBox()
        Me.ShowInLegend = New System.Windows.Forms.CheckBox()
        Me.LabelText = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Line_Style = New System.Windows.Forms.ComboBox()
        Me.Line_Color = New System.Windows.Forms.ComboBox()
        Me.Line_Weight = New System.Windows.Forms.ComboBox()
        Me.Marker_Symbol = New System.Windows.Forms.ComboBox()
        Me.Marker_ForeColor = New System.Windows.Forms.ComboBox()
        Me.Marker_BackColor = New System.Windows.Forms.ComboBox()
        Me.Marker_Freq = New System.Windows.Forms.NumericUpDown()
        Me.Marker_Size = New System.Windows.Forms.NumericUpDown()
        Me.Source = New System.Windows.Forms.ComboBox()
        Me.Secondary_Axis = New System.Windows.Forms.CheckBox()
        Me.Shadow = New System.Windows.Forms.CheckBox()
        Me.Marker_Series = New System.Windows.Forms.CheckBox()
        Me.Set_Back_to_None_for_NonFillable = New System.Windows.Forms.CheckBox()
        Me.Marker_Back_Same_As_Fore = New System.Windows.Forms.CheckBox()
        Me.Marker_Color_Same_As_Line = New System.Windows.Forms.CheckBox()
        Me.Label_Source = New System.Windows.Forms.Label()
        Me._Series_Labels_0 = New System.Windows.Forms.Label()
        Me._Series_Labels_2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label_fore_color = New System.Windows.Forms.Label()
        Me.Label_back_color = New System.Windows.Forms.Label()
        Me.Label_symbol = New System.Windows.Forms.Label()
        Me._Series_Labels_1 = New System.Windows.Forms.Label()
        Me.Label_Style = New System.Windows.Forms.Label()
        Me.Label_Color = New System.Windows.Forms.Label()
        Me.Label_Weight = New System.Windows.Forms.Label()
        Me.Plot_Sheet = New System.Windows.Forms.TextBox()
        Me.Plot_Title = New System.Windows.Forms.TextBox()
        Me.Series_List_Label = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._Plot_Labels_1 = New System.Windows.Forms.Label()
        Me.LineColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.LineTypeImages = New System.Windows.Forms.ImageList(Me.components)
        Me.SymbolImages = New System.Windows.Forms.ImageList(Me.components)
        Me.WeightImages = New System.Windows.Forms.ImageList(Me.components)
        Me.MarkerColorImages = New System.Windows.Forms.ImageList(Me.components)
        Me.Series_Frame.SuspendLayout()
        CType(Me.Marker_Freq, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Marker_Size, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Cancel
        '
        Me.Cancel.BackColor = System.Drawing.SystemColors.Control
        Me.Cancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.Cancel.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Cancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Cancel.Location = New System.Drawing.Point(389, 508)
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
        Me.OK.Location = New System.Drawing.Point(297, 508)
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
        Me.Series_List.Location = New System.Drawing.Point(297, 74)
        Me.Series_List.Name = "Series_List"
        Me.Series_List.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Series_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Series_List.Size = New System.Drawing.Size(173, 424)
        Me.Series_List.TabIndex = 61
        '
        'Apply_Series_To_All
        '
        Me.Apply_Series_To_All.BackColor = System.Drawing.SystemColors.Control
        Me.Apply_Series_To_All.Cursor = System.Windows.Forms.Cursors.Default
        Me.Apply_Series_To_All.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Apply_Series_To_All.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Apply_Series_To_All.Location = New System.Drawing.Point(28, 508)
        Me.Apply_Series_To_All.Name = "Apply_Series_To_All"
        Me.Apply_Series_To_All.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Apply_Series_To_All.Size = New System.Drawing.Size(234, 25)
        Me.Apply_Series_To_All.TabIndex = 59
        Me.Apply_Series_To_All.Text = "Apply Series Properties to All Plots"
        Me.Apply_Series_To_All.UseVisualStyleBackColor = False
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
        Me.Series_Frame.Location = New System.Drawing.Point(9, 67)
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
        Me.Plot_Sheet.Location = New System.Drawing.Point(67, 37)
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
        Me.Plot_Title.Size = New System.Drawing.Size(403, 21)
        Me.Plot_Title.TabIndex = 1
        '
        'Series_List_Label
        '
        Me.Series_List_Label.BackColor = System.Drawing.SystemColors.Control
        Me.Series_List_Label.Cursor = System.Windows.Forms.Cursors.Default
        Me.Series_List_Label.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Series_List_Label.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Series_List_Label.Location = New System.Drawing.Point(300, 54)
        Me.Series_List_Label.Name = "Series_List_Label"
        Me.Series_List_Label.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Series_List_Label.Size = New System.Drawing.Size(166, 17)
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
        Me.Label1.Location = New System.Drawing.Point(7, 37)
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
        'tarpDynamicPlot_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(482, 541)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Series_List)
        Me.Controls.Add(Me.Apply_Series_To_All)
        Me.Controls.Add(Me.Series_Frame)
        Me.Controls.Add(Me.Plot_Sheet)
        Me.Controls.Add(Me.Plot_Title)
        Me.Controls.Add(Me.Series_List_Label)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me._Plot_Labels_1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Name = "tarpDynamicPlot_Properties"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Current Properties for DynamicPlot: "
        Me.Series_Frame.ResumeLayout(False)
        Me.Series_Frame.PerformLayout()
        CType(Me.Marker_Freq, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Marker_Size, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents ShowInLegend As System.Windows.Forms.CheckBox
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Cancel As System.Windows.Forms.Button
    Public WithEvents OK As System.Windows.Forms.Button
    Public WithEvents Series_List As System.Windows.Forms.ListBox
    Public WithEvents Apply_Series_To_All As System.Windows.Forms.Button
    Public WithEvents Source As System.Windows.Forms.ComboBox
    Public WithEvents Secondary_Axis As System.Windows.Forms.CheckBox
    Public WithEvents Shadow As System.Windows.Forms.CheckBox
    Public WithEvents Marker_Series As System.Windows.Forms.CheckBox
    Public WithEvents Label_Source As System.Windows.Forms.Label
    Public WithEvents _Series_Labels_0 As System.Windows.Forms.Label
    Public WithEvents _Series_Labels_2 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label_fore_color As System.Windows.Forms.Label
    Public WithEvents Label_back_color As System.Windows.Forms.Label
    Public WithEvents Label_symbol As System.Windows.Forms.Label
    Public WithEvents _Series_Labels_1 As System.Windows.Forms.Label
    Public WithEvents Label_Style As System.Windows.Forms.Label
    Public WithEvents Label_Color As System.Windows.Forms.Label
    Public WithEvents Label_Weight As System.Windows.Forms.Label
    Public WithEvents Plot_Sheet As System.Windows.Forms.TextBox
    Public WithEvents Plot_Title As System.Windows.Forms.TextBox
    Public WithEvents Series_List_Label As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents _Plot_Labels_1 As System.Windows.Forms.Label
    Friend WithEvents Marker_Freq As System.Windows.Forms.NumericUpDown
	Friend WithEvents Marker_Size As System.Windows.Forms.NumericUpDown
    Public WithEvents Series_Frame As System.Windows.Forms.GroupBox
    Friend WithEvents LineTypeImages As System.Windows.Forms.ImageList
    Friend WithEvents SymbolImages As System.Windows.Forms.ImageList
    Friend WithEvents WeightImages As System.Windows.Forms.ImageList
    Public WithEvents Line_Style As System.Windows.Forms.ComboBox
    Friend WithEvents Line_Color As System.Windows.Forms.ComboBox
    Public WithEvents Line_Weight As System.Windows.Forms.ComboBox
    Friend WithEvents Marker_Symbol As System.Windows.Forms.ComboBox
    Friend WithEvents Marker_ForeColor As System.Windows.Forms.ComboBox
    Friend WithEvents Marker_BackColor As System.Windows.Forms.ComboBox
    Friend WithEvents LineColorImages As System.Windows.Forms.ImageList
    Friend WithEvents MarkerColorImages As System.Windows.Forms.ImageList
    Public WithEvents Set_Back_to_None_for_NonFillable As System.Windows.Forms.CheckBox
    Public WithEvents Marker_Back_Same_As_Fore As System.Windows.Forms.CheckBox
    Public WithEvents Marker_Color_Same_As_Line As System.Windows.Forms.CheckBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents LabelText As System.Windows.Forms.TextBox
#End Region
End Class
End Namespace
