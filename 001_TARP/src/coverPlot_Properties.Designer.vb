Namespace TARP
Partial Class coverPlot_Properties

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileSave As System.Windows.Forms.SaveFileDialog
    Public WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbDisplay As System.Windows.Forms.ComboBox
    Friend WithEvents lblDisplay As System.Windows.Forms.Label
    Friend WithEvents lstGroupList As System.Windows.Forms.ListBox
    Friend WithEvents rdoGroup As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSubmodel As System.Windows.Forms.RadioButton
    Friend WithEvents rdoNode As System.Windows.Forms.RadioButton
    Friend WithEvents cmbGroupJ As System.Windows.Forms.ComboBox
    Friend WithEvents cmbGroupI As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSubmodelJ As System.Windows.Forms.ComboBox
    Friend WithEvents cmbSubmodelI As System.Windows.Forms.ComboBox
    Friend WithEvents lstSeries As System.Windows.Forms.ListBox
    Friend WithEvents LoadSeries As System.Windows.Forms.Button
    Friend WithEvents SaveSeries As System.Windows.Forms.Button
    Friend WithEvents DeleteSeries As System.Windows.Forms.Button
    Friend WithEvents ModifySeries As System.Windows.Forms.Button
    Friend WithEvents AddSeries As System.Windows.Forms.Button
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents cmbNodeJ As System.Windows.Forms.ComboBox
    Friend WithEvents lblNodeGroupJ As System.Windows.Forms.Label
    Friend WithEvents cmbNodeI As System.Windows.Forms.ComboBox
    Friend WithEvents lblNodeGroupI As System.Windows.Forms.Label
    Friend WithEvents cmbDataType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbAxis As System.Windows.Forms.ComboBox
    Friend WithEvents cmbLineType As System.Windows.Forms.ComboBox
    Friend WithEvents cmbColor As System.Windows.Forms.ComboBox
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents lblDataType As System.Windows.Forms.Label
    Friend WithEvents lblAxis As System.Windows.Forms.Label
    Friend WithEvents Label_PlotTitle As System.Windows.Forms.Label
    Friend WithEvents PlotTitle As System.Windows.Forms.TextBox
    Friend WithEvents AutoScaleSecY As System.Windows.Forms.CheckBox
    Friend WithEvents AutoScaleY As System.Windows.Forms.CheckBox
    Friend WithEvents AutoScaleX As System.Windows.Forms.CheckBox
    Public WithEvents XMin As System.Windows.Forms.TextBox
    Public WithEvents XMax As System.Windows.Forms.TextBox
    Public WithEvents YMax As System.Windows.Forms.TextBox
    Public WithEvents YMin As System.Windows.Forms.TextBox
    Public WithEvents SecYMin As System.Windows.Forms.TextBox
    Public WithEvents SecYMax As System.Windows.Forms.TextBox
    Friend WithEvents lblLineType As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public WithEvents Axes_Frame As System.Windows.Forms.GroupBox
    Public WithEvents SecYMajor As System.Windows.Forms.TextBox
    Public WithEvents YMajor As System.Windows.Forms.TextBox
    Public WithEvents SecY As System.Windows.Forms.Label
    Public WithEvents Label_SecYMin As System.Windows.Forms.Label
    Public WithEvents Label_SecYMax As System.Windows.Forms.Label
    Public WithEvents Label_SecYMajor As System.Windows.Forms.Label
    Public WithEvents Y As System.Windows.Forms.Label
    Public WithEvents Label_YMin As System.Windows.Forms.Label
    Public WithEvents Label_YMax As System.Windows.Forms.Label
    Public WithEvents Label_YMajor As System.Windows.Forms.Label
    Public WithEvents XMajor As System.Windows.Forms.TextBox
    Public WithEvents X As System.Windows.Forms.Label
    Public WithEvents Label_Xmin As System.Windows.Forms.Label
    Public WithEvents Label_XMax As System.Windows.Forms.Label
    Public WithEvents Label_XMajor As System.Windows.Forms.Label
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents Apply As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Axes_Frame = New System.Windows.Forms.GroupBox()
        Me.SecYMax = New System.Windows.Forms.TextBox()
        Me.SecYMin = New System.Windows.Forms.TextBox()
        Me.YMax = New System.Windows.Forms.TextBox()
        Me.YMin = New System.Windows.Forms.TextBox()
        Me.XMax = New System.Windows.Forms.TextBox()
        Me.XMin = New System.Windows.Forms.TextBox()
        Me.AutoScaleSecY = New System.Windows.Forms.CheckBox()
        Me.AutoScaleY = New System.Windows.Forms.CheckBox()
        Me.AutoScaleX = New System.Windows.Forms.CheckBox()
        Me.SecYMajor = New System.Windows.Forms.TextBox()
        Me.XMajor = New System.Windows.Forms.TextBox()
        Me.YMajor = New System.Windows.Forms.TextBox()
        Me.SecY = New System.Windows.Forms.Label()
        Me.Label_SecYMin = New System.Windows.Forms.Label()
        Me.Label_SecYMax = New System.Windows.Forms.Label()
        Me.Label_SecYMajor = New System.Windows.Forms.Label()
        Me.X = New System.Windows.Forms.Label()
        Me.Y = New System.Windows.Forms.Label()
        Me.Label_Xmin = New System.Windows.Forms.Label()
        Me.Label_XMax = New System.Windows.Forms.Label()
        Me.Label_XMajor = New System.Windows.Forms.Label()
        Me.Label_YMin = New System.Windows.Forms.Label()
        Me.Label_YMax = New System.Windows.Forms.Label()
        Me.Label_YMajor = New System.Windows.Forms.Label()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.Apply = New System.Windows.Forms.Button()
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.FileSave = New System.Windows.Forms.SaveFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbDisplay = New System.Windows.Forms.ComboBox()
        Me.lblDisplay = New System.Windows.Forms.Label()
        Me.lstGroupList = New System.Windows.Forms.ListBox()
        Me.rdoGroup = New System.Windows.Forms.RadioButton()
        Me.rdoSubmodel = New System.Windows.Forms.RadioButton()
        Me.rdoNode = New System.Windows.Forms.RadioButton()
        Me.cmbGroupJ = New System.Windows.Forms.ComboBox()
        Me.cmbGroupI = New System.Windows.Forms.ComboBox()
        Me.cmbSubmodelJ = New System.Windows.Forms.ComboBox()
        Me.cmbSubmodelI = New System.Windows.Forms.ComboBox()
        Me.lstSeries = New System.Windows.Forms.ListBox()
        Me.LoadSeries = New System.Windows.Forms.Button()
        Me.SaveSeries = New System.Windows.Forms.Button()
        Me.DeleteSeries = New System.Windows.Forms.Button()
        Me.ModifySeries = New System.Windows.Forms.Button()
        Me.AddSeries = New System.Windows.Forms.Button()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.cmbNodeJ = New System.Windows.Forms.ComboBox()
        Me.lblNodeGroupJ = New System.Windows.Forms.Label()
        Me.cmbNodeI = New System.Windows.Forms.ComboBox()
        Me.lblNodeGroupI = New System.Windows.Forms.Label()
        Me.cmbDataType = New System.Windows.Forms.ComboBox()
        Me.cmbAxis = New System.Windows.Forms.ComboBox()
        Me.cmbLineType = New System.Windows.Forms.ComboBox()
        Me.cmbColor = New System.Windows.Forms.ComboBox()
        Me.lblColor = New System.Windows.Forms.Label()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lblDataType = New System.Windows.Forms.Label()
        Me.lblAxis = New System.Windows.Forms.Label()
        Me.lblLineType = New System.Windows.Forms.Label()
        Me.Label_PlotTitle = New System.Windows.Forms.Label()
        Me.PlotTitle = New System.Windows.Forms.TextBox()
        Me.Axes_Frame.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Axes_Frame
        '
        Me.Axes_Frame.BackColor = System.Drawing.SystemColors.Control
        Me.Axes_Frame.Controls.Add(Me.SecYMax)
        Me.Axes_Frame.Controls.Add(Me.SecYMin)
        Me.Axes_Frame.Controls.Add(Me.YMax)
        Me.Axes_Frame.Controls.Add(Me.YMin)
        Me.Axes_Frame.Controls.Add(Me.XMax)
        Me.Axes_Frame.Controls.Add(Me.XMin)
        Me.Axes_Frame.Controls.Add(Me.AutoScaleSecY)
        Me.Axes_Frame.Controls.Add(Me.AutoScaleY)
        Me.Axes_Frame.Controls.Add(Me.AutoScaleX)
        Me.Axes_Frame.Controls.Add(Me.SecYMajor)
        Me.Axes_Frame.Controls.Add(Me.XMajor)
        Me.Axes_Frame.Controls.Add(Me.YMajor)
        Me.Axes_Frame.Controls.Add(Me.SecY)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMin)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMax)
        Me.Axes_Frame.Controls.Add(Me.Label_SecYMajor)
        Me.Axes_Frame.Controls.Add(Me.X)
        Me.Axes_Frame.Controls.Add(Me.Y)
        Me.Axes_Frame.Controls.Add(Me.Label_Xmin)
        Me.Axes_Frame.Controls.Add(Me.Label_XMax)
        Me.Axes_Frame.Controls.Add(Me.Label_XMajor)
        Me.Axes_Frame.Controls.Add(Me.Label_YMin)
        Me.Axes_Frame.Controls.Add(Me.Label_YMax)
        Me.Axes_Frame.Controls.Add(Me.Label_YMajor)
        Me.Axes_Frame.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Axes_Frame.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Axes_Frame.Location = New System.Drawing.Point(8, 36)
        Me.Axes_Frame.Name = "Axes_Frame"
        Me.Axes_Frame.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Axes_Frame.Size = New System.Drawing.Size(648, 147)
        Me.Axes_Frame.TabIndex = 2
        Me.Axes_Frame.TabStop = False
        Me.Axes_Frame.Text = "Axes Properties"
        '
        'SecYMax
        '
        Me.SecYMax.AcceptsReturn = True
        Me.SecYMax.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SecYMax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMax.Location = New System.Drawing.Point(529, 73)
        Me.SecYMax.MaxLength = 0
        Me.SecYMax.Name = "SecYMax"
        Me.SecYMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMax.Size = New System.Drawing.Size(100, 22)
        Me.SecYMax.TabIndex = 34
        Me.SecYMax.Text = "1000"
        '
        'SecYMin
        '
        Me.SecYMin.AcceptsReturn = True
        Me.SecYMin.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SecYMin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMin.Location = New System.Drawing.Point(529, 49)
        Me.SecYMin.MaxLength = 0
        Me.SecYMin.Name = "SecYMin"
        Me.SecYMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMin.Size = New System.Drawing.Size(100, 22)
        Me.SecYMin.TabIndex = 33
        Me.SecYMin.Text = "1000"
        '
        'YMax
        '
        Me.YMax.AcceptsReturn = True
        Me.YMax.BackColor = System.Drawing.SystemColors.Window
        Me.YMax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YMax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMax.Location = New System.Drawing.Point(310, 73)
        Me.YMax.MaxLength = 0
        Me.YMax.Name = "YMax"
        Me.YMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMax.Size = New System.Drawing.Size(100, 22)
        Me.YMax.TabIndex = 32
        Me.YMax.Text = "1000"
        '
        'YMin
        '
        Me.YMin.AcceptsReturn = True
        Me.YMin.BackColor = System.Drawing.SystemColors.Window
        Me.YMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YMin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMin.Location = New System.Drawing.Point(310, 49)
        Me.YMin.MaxLength = 0
        Me.YMin.Name = "YMin"
        Me.YMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMin.Size = New System.Drawing.Size(100, 22)
        Me.YMin.TabIndex = 31
        Me.YMin.Text = "1000"
        '
        'XMax
        '
        Me.XMax.AcceptsReturn = True
        Me.XMax.BackColor = System.Drawing.SystemColors.Window
        Me.XMax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XMax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMax.Location = New System.Drawing.Point(83, 73)
        Me.XMax.MaxLength = 0
        Me.XMax.Name = "XMax"
        Me.XMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMax.Size = New System.Drawing.Size(100, 22)
        Me.XMax.TabIndex = 30
        Me.XMax.Text = "1000"
        '
        'XMin
        '
        Me.XMin.AcceptsReturn = True
        Me.XMin.BackColor = System.Drawing.SystemColors.Window
        Me.XMin.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XMin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMin.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMin.Location = New System.Drawing.Point(83, 49)
        Me.XMin.MaxLength = 0
        Me.XMin.Name = "XMin"
        Me.XMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMin.Size = New System.Drawing.Size(100, 22)
        Me.XMin.TabIndex = 29
        Me.XMin.Text = "1000"
        '
        'AutoScaleSecY
        '
        Me.AutoScaleSecY.AutoSize = True
        Me.AutoScaleSecY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleSecY.Location = New System.Drawing.Point(527, 122)
        Me.AutoScaleSecY.Name = "AutoScaleSecY"
        Me.AutoScaleSecY.Size = New System.Drawing.Size(86, 20)
        Me.AutoScaleSecY.TabIndex = 28
        Me.AutoScaleSecY.Text = "AutoScale"
        Me.AutoScaleSecY.UseVisualStyleBackColor = True
        '
        'AutoScaleY
        '
        Me.AutoScaleY.AutoSize = True
        Me.AutoScaleY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleY.Location = New System.Drawing.Point(310, 122)
        Me.AutoScaleY.Name = "AutoScaleY"
        Me.AutoScaleY.Size = New System.Drawing.Size(86, 20)
        Me.AutoScaleY.TabIndex = 28
        Me.AutoScaleY.Text = "AutoScale"
        Me.AutoScaleY.UseVisualStyleBackColor = True
        '
        'AutoScaleX
        '
        Me.AutoScaleX.AutoSize = True
        Me.AutoScaleX.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AutoScaleX.Location = New System.Drawing.Point(83, 120)
        Me.AutoScaleX.Name = "AutoScaleX"
        Me.AutoScaleX.Size = New System.Drawing.Size(86, 20)
        Me.AutoScaleX.TabIndex = 28
        Me.AutoScaleX.Text = "AutoScale"
        Me.AutoScaleX.UseVisualStyleBackColor = True
        '
        'SecYMajor
        '
        Me.SecYMajor.AcceptsReturn = True
        Me.SecYMajor.BackColor = System.Drawing.SystemColors.Window
        Me.SecYMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SecYMajor.Enabled = False
        Me.SecYMajor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecYMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SecYMajor.Location = New System.Drawing.Point(529, 96)
        Me.SecYMajor.MaxLength = 0
        Me.SecYMajor.Name = "SecYMajor"
        Me.SecYMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecYMajor.Size = New System.Drawing.Size(100, 22)
        Me.SecYMajor.TabIndex = 8
        Me.SecYMajor.Text = "5"
        '
        'XMajor
        '
        Me.XMajor.AcceptsReturn = True
        Me.XMajor.BackColor = System.Drawing.SystemColors.Window
        Me.XMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.XMajor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.XMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.XMajor.Location = New System.Drawing.Point(83, 96)
        Me.XMajor.MaxLength = 0
        Me.XMajor.Name = "XMajor"
        Me.XMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.XMajor.Size = New System.Drawing.Size(100, 22)
        Me.XMajor.TabIndex = 2
        Me.XMajor.Text = "1000"
        '
        'YMajor
        '
        Me.YMajor.AcceptsReturn = True
        Me.YMajor.BackColor = System.Drawing.SystemColors.Window
        Me.YMajor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.YMajor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.YMajor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.YMajor.Location = New System.Drawing.Point(310, 96)
        Me.YMajor.MaxLength = 0
        Me.YMajor.Name = "YMajor"
        Me.YMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.YMajor.Size = New System.Drawing.Size(100, 22)
        Me.YMajor.TabIndex = 5
        Me.YMajor.Text = "1000"
        '
        'SecY
        '
        Me.SecY.BackColor = System.Drawing.SystemColors.Control
        Me.SecY.Cursor = System.Windows.Forms.Cursors.Default
        Me.SecY.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SecY.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SecY.Location = New System.Drawing.Point(455, 24)
        Me.SecY.Name = "SecY"
        Me.SecY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SecY.Size = New System.Drawing.Size(171, 21)
        Me.SecY.TabIndex = 22
        Me.SecY.Text = "S&econdary Y-Axis"
        Me.SecY.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label_SecYMin
        '
        Me.Label_SecYMin.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMin.Location = New System.Drawing.Point(452, 48)
        Me.Label_SecYMin.Name = "Label_SecYMin"
        Me.Label_SecYMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMin.Size = New System.Drawing.Size(76, 17)
        Me.Label_SecYMin.TabIndex = 23
        Me.Label_SecYMin.Text = "Minimum"
        Me.Label_SecYMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_SecYMax
        '
        Me.Label_SecYMax.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMax.Location = New System.Drawing.Point(449, 72)
        Me.Label_SecYMax.Name = "Label_SecYMax"
        Me.Label_SecYMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMax.Size = New System.Drawing.Size(79, 17)
        Me.Label_SecYMax.TabIndex = 25
        Me.Label_SecYMax.Text = "Maximum"
        Me.Label_SecYMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_SecYMajor
        '
        Me.Label_SecYMajor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_SecYMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_SecYMajor.Enabled = False
        Me.Label_SecYMajor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_SecYMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_SecYMajor.Location = New System.Drawing.Point(446, 96)
        Me.Label_SecYMajor.Name = "Label_SecYMajor"
        Me.Label_SecYMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_SecYMajor.Size = New System.Drawing.Size(83, 17)
        Me.Label_SecYMajor.TabIndex = 27
        Me.Label_SecYMajor.Text = "Subdivision"
        Me.Label_SecYMajor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'X
        '
        Me.X.BackColor = System.Drawing.SystemColors.Control
        Me.X.Cursor = System.Windows.Forms.Cursors.Default
        Me.X.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X.ForeColor = System.Drawing.SystemColors.ControlText
        Me.X.Location = New System.Drawing.Point(13, 24)
        Me.X.Name = "X"
        Me.X.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.X.Size = New System.Drawing.Size(188, 21)
        Me.X.TabIndex = 4
        Me.X.Text = "&X-Axis"
        Me.X.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.SystemColors.Control
        Me.Y.Cursor = System.Windows.Forms.Cursors.Default
        Me.Y.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Y.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Y.Location = New System.Drawing.Point(240, 24)
        Me.Y.Name = "Y"
        Me.Y.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Y.Size = New System.Drawing.Size(174, 21)
        Me.Y.TabIndex = 13
        Me.Y.Text = "Primary &Y-Axis"
        Me.Y.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label_Xmin
        '
        Me.Label_Xmin.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Xmin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_Xmin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Xmin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_Xmin.Location = New System.Drawing.Point(10, 48)
        Me.Label_Xmin.Name = "Label_Xmin"
        Me.Label_Xmin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_Xmin.Size = New System.Drawing.Size(67, 17)
        Me.Label_Xmin.TabIndex = 5
        Me.Label_Xmin.Text = "Minimum"
        Me.Label_Xmin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_XMax
        '
        Me.Label_XMax.BackColor = System.Drawing.SystemColors.Control
        Me.Label_XMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_XMax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_XMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_XMax.Location = New System.Drawing.Point(10, 72)
        Me.Label_XMax.Name = "Label_XMax"
        Me.Label_XMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_XMax.Size = New System.Drawing.Size(67, 17)
        Me.Label_XMax.TabIndex = 7
        Me.Label_XMax.Text = "Maximum"
        Me.Label_XMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_XMajor
        '
        Me.Label_XMajor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_XMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_XMajor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_XMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_XMajor.Location = New System.Drawing.Point(5, 96)
        Me.Label_XMajor.Name = "Label_XMajor"
        Me.Label_XMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_XMajor.Size = New System.Drawing.Size(73, 17)
        Me.Label_XMajor.TabIndex = 8
        Me.Label_XMajor.Text = "Subdivision"
        Me.Label_XMajor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMin
        '
        Me.Label_YMin.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMin.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMin.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMin.Location = New System.Drawing.Point(245, 48)
        Me.Label_YMin.Name = "Label_YMin"
        Me.Label_YMin.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMin.Size = New System.Drawing.Size(63, 17)
        Me.Label_YMin.TabIndex = 14
        Me.Label_YMin.Text = "Minimum"
        Me.Label_YMin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMax
        '
        Me.Label_YMax.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMax.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMax.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMax.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMax.Location = New System.Drawing.Point(229, 72)
        Me.Label_YMax.Name = "Label_YMax"
        Me.Label_YMax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMax.Size = New System.Drawing.Size(79, 17)
        Me.Label_YMax.TabIndex = 16
        Me.Label_YMax.Text = "Maximum"
        Me.Label_YMax.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label_YMajor
        '
        Me.Label_YMajor.BackColor = System.Drawing.SystemColors.Control
        Me.Label_YMajor.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label_YMajor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_YMajor.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label_YMajor.Location = New System.Drawing.Point(237, 96)
        Me.Label_YMajor.Name = "Label_YMajor"
        Me.Label_YMajor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label_YMajor.Size = New System.Drawing.Size(73, 17)
        Me.Label_YMajor.TabIndex = 18
        Me.Label_YMajor.Text = "Subdivision"
        Me.Label_YMajor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(333, 507)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(72, 24)
        Me.Cancel.TabIndex = 10
        Me.Cancel.Text = "Cancel"
        '
        'Apply
        '
        Me.Apply.Location = New System.Drawing.Point(261, 507)
        Me.Apply.Name = "Apply"
        Me.Apply.Size = New System.Drawing.Size(72, 24)
        Me.Apply.TabIndex = 9
        Me.Apply.Text = "Update"
        '
        'FileOpen
        '
        Me.FileOpen.FileName = "OpenFileDialog1"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.cmbDisplay)
        Me.GroupBox1.Controls.Add(Me.lblDisplay)
        Me.GroupBox1.Controls.Add(Me.lstGroupList)
        Me.GroupBox1.Controls.Add(Me.rdoGroup)
        Me.GroupBox1.Controls.Add(Me.rdoSubmodel)
        Me.GroupBox1.Controls.Add(Me.rdoNode)
        Me.GroupBox1.Controls.Add(Me.cmbGroupJ)
        Me.GroupBox1.Controls.Add(Me.cmbGroupI)
        Me.GroupBox1.Controls.Add(Me.cmbSubmodelJ)
        Me.GroupBox1.Controls.Add(Me.cmbSubmodelI)
        Me.GroupBox1.Controls.Add(Me.lstSeries)
        Me.GroupBox1.Controls.Add(Me.LoadSeries)
        Me.GroupBox1.Controls.Add(Me.SaveSeries)
        Me.GroupBox1.Controls.Add(Me.DeleteSeries)
        Me.GroupBox1.Controls.Add(Me.ModifySeries)
        Me.GroupBox1.Controls.Add(Me.AddSeries)
        Me.GroupBox1.Controls.Add(Me.txtLabel)
        Me.GroupBox1.Controls.Add(Me.cmbNodeJ)
        Me.GroupBox1.Controls.Add(Me.lblNodeGroupJ)
        Me.GroupBox1.Controls.Add(Me.cmbNodeI)
        Me.GroupBox1.Controls.Add(Me.lblNodeGroupI)
        Me.GroupBox1.Controls.Add(Me.cmbDataType)
        Me.GroupBox1.Controls.Add(Me.cmbAxis)
        Me.GroupBox1.Controls.Add(Me.cmbLineType)
        Me.GroupBox1.Controls.Add(Me.cmbColor)
        Me.GroupBox1.Controls.Add(Me.lblColor)
        Me.GroupBox1.Controls.Add(Me.lblLabel)
        Me.GroupBox1.Controls.Add(Me.lblDataType)
        Me.GroupBox1.Controls.Add(Me.lblAxis)
        Me.GroupBox1.Controls.Add(Me.lblLineType)
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox1.Location = New System.Drawing.Point(8, 184)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox1.Size = New System.Drawing.Size(648, 318)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Series Properties"
        '
        'cmbDisplay
        '
        Me.cmbDisplay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDisplay.FormattingEnabled = True
        Me.cmbDisplay.Items.AddRange(New Object() {"Yes", "No"})
        Me.cmbDisplay.Location = New System.Drawing.Point(107, 111)
        Me.cmbDisplay.Name = "cmbDisplay"
        Me.cmbDisplay.Size = New System.Drawing.Size(226, 24)
        Me.cmbDisplay.TabIndex = 78
        Me.cmbDisplay.Text = "Yes"
        '
        'lblDisplay
        '
        Me.lblDisplay.AutoSize = True
        Me.lblDisplay.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDisplay.Location = New System.Drawing.Point(7, 113)
        Me.lblDisplay.Name = "lblDisplay"
        Me.lblDisplay.Size = New System.Drawing.Size(50, 16)
        Me.lblDisplay.TabIndex = 77
        Me.lblDisplay.Text = "Display"
        '
        'lstGroupList
        '
        Me.lstGroupList.FormattingEnabled = True
        Me.lstGroupList.HorizontalScrollbar = True
        Me.lstGroupList.ItemHeight = 18
        Me.lstGroupList.Location = New System.Drawing.Point(462, 28)
        Me.lstGroupList.Name = "lstGroupList"
        Me.lstGroupList.Size = New System.Drawing.Size(163, 148)
        Me.lstGroupList.TabIndex = 76
        Me.lstGroupList.Visible = False
        '
        'rdoGroup
        '
        Me.rdoGroup.AutoSize = True
        Me.rdoGroup.Checked = True
        Me.rdoGroup.Location = New System.Drawing.Point(265, 27)
        Me.rdoGroup.Name = "rdoGroup"
        Me.rdoGroup.Size = New System.Drawing.Size(71, 22)
        Me.rdoGroup.TabIndex = 73
        Me.rdoGroup.TabStop = True
        Me.rdoGroup.Text = "Group"
        Me.rdoGroup.UseVisualStyleBackColor = True
        '
        'rdoSubmodel
        '
        Me.rdoSubmodel.AutoSize = True
        Me.rdoSubmodel.Location = New System.Drawing.Point(169, 27)
        Me.rdoSubmodel.Name = "rdoSubmodel"
        Me.rdoSubmodel.Size = New System.Drawing.Size(97, 22)
        Me.rdoSubmodel.TabIndex = 74
        Me.rdoSubmodel.Text = "Submodel"
        Me.rdoSubmodel.UseVisualStyleBackColor = True
        '
        'rdoNode
        '
        Me.rdoNode.AutoSize = True
        Me.rdoNode.Location = New System.Drawing.Point(107, 27)
        Me.rdoNode.Name = "rdoNode"
        Me.rdoNode.Size = New System.Drawing.Size(64, 22)
        Me.rdoNode.TabIndex = 75
        Me.rdoNode.Text = "Node"
        Me.rdoNode.UseVisualStyleBackColor = True
        '
        'cmbGroupJ
        '
        Me.cmbGroupJ.Enabled = False
        Me.cmbGroupJ.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbGroupJ.FormattingEnabled = True
        Me.cmbGroupJ.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbGroupJ.Location = New System.Drawing.Point(106, 80)
        Me.cmbGroupJ.Name = "cmbGroupJ"
        Me.cmbGroupJ.Size = New System.Drawing.Size(226, 24)
        Me.cmbGroupJ.TabIndex = 72
        '
        'cmbGroupI
        '
        Me.cmbGroupI.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbGroupI.FormattingEnabled = True
        Me.cmbGroupI.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbGroupI.Location = New System.Drawing.Point(106, 53)
        Me.cmbGroupI.Name = "cmbGroupI"
        Me.cmbGroupI.Size = New System.Drawing.Size(226, 24)
        Me.cmbGroupI.TabIndex = 71
        '
        'cmbSubmodelJ
        '
        Me.cmbSubmodelJ.Enabled = False
        Me.cmbSubmodelJ.FormattingEnabled = True
        Me.cmbSubmodelJ.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbSubmodelJ.Location = New System.Drawing.Point(106, 83)
        Me.cmbSubmodelJ.Name = "cmbSubmodelJ"
        Me.cmbSubmodelJ.Size = New System.Drawing.Size(226, 26)
        Me.cmbSubmodelJ.TabIndex = 70
        Me.cmbSubmodelJ.Visible = False
        '
        'cmbSubmodelI
        '
        Me.cmbSubmodelI.FormattingEnabled = True
        Me.cmbSubmodelI.Items.AddRange(New Object() {"Node", "Group"})
        Me.cmbSubmodelI.Location = New System.Drawing.Point(106, 56)
        Me.cmbSubmodelI.Name = "cmbSubmodelI"
        Me.cmbSubmodelI.Size = New System.Drawing.Size(226, 26)
        Me.cmbSubmodelI.TabIndex = 69
        Me.cmbSubmodelI.Visible = False
        '
        'lstSeries
        '
        Me.lstSeries.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstSeries.FormattingEnabled = True
        Me.lstSeries.HorizontalExtent = 10000
        Me.lstSeries.HorizontalScrollbar = True
        Me.lstSeries.ItemHeight = 16
        Me.lstSeries.Location = New System.Drawing.Point(338, 28)
        Me.lstSeries.MultiColumn = True
        Me.lstSeries.Name = "lstSeries"
        Me.lstSeries.ScrollAlwaysVisible = True
        Me.lstSeries.Size = New System.Drawing.Size(291, 260)
        Me.lstSeries.TabIndex = 68
        '
        'LoadSeries
        '
        Me.LoadSeries.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LoadSeries.Location = New System.Drawing.Point(263, 280)
        Me.LoadSeries.Name = "LoadSeries"
        Me.LoadSeries.Size = New System.Drawing.Size(54, 23)
        Me.LoadSeries.TabIndex = 65
        Me.LoadSeries.Text = "Load"
        Me.LoadSeries.UseVisualStyleBackColor = True
        '
        'SaveSeries
        '
        Me.SaveSeries.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SaveSeries.Location = New System.Drawing.Point(203, 280)
        Me.SaveSeries.Name = "SaveSeries"
        Me.SaveSeries.Size = New System.Drawing.Size(54, 23)
        Me.SaveSeries.TabIndex = 64
        Me.SaveSeries.Text = "Save"
        Me.SaveSeries.UseVisualStyleBackColor = True
        '
        'DeleteSeries
        '
        Me.DeleteSeries.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeleteSeries.Location = New System.Drawing.Point(143, 280)
        Me.DeleteSeries.Name = "DeleteSeries"
        Me.DeleteSeries.Size = New System.Drawing.Size(54, 23)
        Me.DeleteSeries.TabIndex = 67
        Me.DeleteSeries.Text = "Delete"
        Me.DeleteSeries.UseVisualStyleBackColor = True
        '
        'ModifySeries
        '
        Me.ModifySeries.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModifySeries.Location = New System.Drawing.Point(83, 280)
        Me.ModifySeries.Name = "ModifySeries"
        Me.ModifySeries.Size = New System.Drawing.Size(54, 23)
        Me.ModifySeries.TabIndex = 66
        Me.ModifySeries.Text = "Modify"
        Me.ModifySeries.UseVisualStyleBackColor = True
        '
        'AddSeries
        '
        Me.AddSeries.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddSeries.Location = New System.Drawing.Point(23, 280)
        Me.AddSeries.Name = "AddSeries"
        Me.AddSeries.Size = New System.Drawing.Size(54, 23)
        Me.AddSeries.TabIndex = 63
        Me.AddSeries.Text = "Add"
        Me.AddSeries.UseVisualStyleBackColor = True
        '
        'txtLabel
        '
        Me.txtLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.Location = New System.Drawing.Point(106, 249)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(226, 22)
        Me.txtLabel.TabIndex = 62
        '
        'cmbNodeJ
        '
        Me.cmbNodeJ.Enabled = False
        Me.cmbNodeJ.FormattingEnabled = True
        Me.cmbNodeJ.Location = New System.Drawing.Point(106, 82)
        Me.cmbNodeJ.Name = "cmbNodeJ"
        Me.cmbNodeJ.Size = New System.Drawing.Size(226, 26)
        Me.cmbNodeJ.TabIndex = 61
        Me.cmbNodeJ.Visible = False
        '
        'lblNodeGroupJ
        '
        Me.lblNodeGroupJ.AutoSize = True
        Me.lblNodeGroupJ.Enabled = False
        Me.lblNodeGroupJ.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeGroupJ.Location = New System.Drawing.Point(6, 82)
        Me.lblNodeGroupJ.Name = "lblNodeGroupJ"
        Me.lblNodeGroupJ.Size = New System.Drawing.Size(86, 16)
        Me.lblNodeGroupJ.TabIndex = 60
        Me.lblNodeGroupJ.Text = "Node/Group J"
        '
        'cmbNodeI
        '
        Me.cmbNodeI.FormattingEnabled = True
        Me.cmbNodeI.Location = New System.Drawing.Point(106, 55)
        Me.cmbNodeI.Name = "cmbNodeI"
        Me.cmbNodeI.Size = New System.Drawing.Size(226, 26)
        Me.cmbNodeI.TabIndex = 59
        Me.cmbNodeI.Visible = False
        '
        'lblNodeGroupI
        '
        Me.lblNodeGroupI.AutoSize = True
        Me.lblNodeGroupI.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeGroupI.Location = New System.Drawing.Point(6, 55)
        Me.lblNodeGroupI.Name = "lblNodeGroupI"
        Me.lblNodeGroupI.Size = New System.Drawing.Size(83, 16)
        Me.lblNodeGroupI.TabIndex = 58
        Me.lblNodeGroupI.Text = "Node/Group I"
        '
        'cmbDataType
        '
        Me.cmbDataType.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDataType.FormattingEnabled = True
        Me.cmbDataType.Items.AddRange(New Object() {"Temperature", "Min Temperature", "Max Temperature", "Heat Load", "Env Heat Load", "Capacitance", "Backload", "Eq Sink", "Heat Flow", "Lin Heat Flow", "Rad Heat Flow", "Rdk Heat Flow"})
        Me.cmbDataType.Location = New System.Drawing.Point(106, 140)
        Me.cmbDataType.Name = "cmbDataType"
        Me.cmbDataType.Size = New System.Drawing.Size(226, 24)
        Me.cmbDataType.TabIndex = 57
        Me.cmbDataType.Text = "Temperature"
        '
        'cmbAxis
        '
        Me.cmbAxis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbAxis.FormattingEnabled = True
        Me.cmbAxis.Items.AddRange(New Object() {"Pri", "Sec"})
        Me.cmbAxis.Location = New System.Drawing.Point(106, 222)
        Me.cmbAxis.Name = "cmbAxis"
        Me.cmbAxis.Size = New System.Drawing.Size(226, 24)
        Me.cmbAxis.TabIndex = 56
        Me.cmbAxis.Text = "Pri"
        '
        'cmbLineType
        '
        Me.cmbLineType.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLineType.FormattingEnabled = True
        Me.cmbLineType.Items.AddRange(New Object() {"Solid", "Dashed", "Dotted", "Ditted", "DashDot", "DashDit", "DashDotDot", "DashDitDit"})
        Me.cmbLineType.Location = New System.Drawing.Point(106, 194)
        Me.cmbLineType.Name = "cmbLineType"
        Me.cmbLineType.Size = New System.Drawing.Size(226, 24)
        Me.cmbLineType.TabIndex = 54
        Me.cmbLineType.Text = "Solid"
        '
        'cmbColor
        '
        Me.cmbColor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbColor.FormattingEnabled = True
        Me.cmbColor.Items.AddRange(New Object() {"Black", "Red", "Green", "Blue", "Yellow", "Turquoise", "Pink", "Orange", "Brown", "White"})
        Me.cmbColor.Location = New System.Drawing.Point(106, 167)
        Me.cmbColor.Name = "cmbColor"
        Me.cmbColor.Size = New System.Drawing.Size(226, 24)
        Me.cmbColor.TabIndex = 55
        Me.cmbColor.Text = "Black"
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblColor.Location = New System.Drawing.Point(6, 169)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(37, 16)
        Me.lblColor.TabIndex = 50
        Me.lblColor.Text = "Color"
        '
        'lblLabel
        '
        Me.lblLabel.AutoSize = True
        Me.lblLabel.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.Location = New System.Drawing.Point(6, 251)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(38, 16)
        Me.lblLabel.TabIndex = 49
        Me.lblLabel.Text = "Label"
        '
        'lblDataType
        '
        Me.lblDataType.AutoSize = True
        Me.lblDataType.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDataType.Location = New System.Drawing.Point(6, 142)
        Me.lblDataType.Name = "lblDataType"
        Me.lblDataType.Size = New System.Drawing.Size(65, 16)
        Me.lblDataType.TabIndex = 53
        Me.lblDataType.Text = "Data Type"
        '
        'lblAxis
        '
        Me.lblAxis.AutoSize = True
        Me.lblAxis.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAxis.Location = New System.Drawing.Point(6, 224)
        Me.lblAxis.Name = "lblAxis"
        Me.lblAxis.Size = New System.Drawing.Size(33, 16)
        Me.lblAxis.TabIndex = 52
        Me.lblAxis.Text = "Axis"
        '
        'lblLineType
        '
        Me.lblLineType.AutoSize = True
        Me.lblLineType.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLineType.Location = New System.Drawing.Point(6, 196)
        Me.lblLineType.Name = "lblLineType"
        Me.lblLineType.Size = New System.Drawing.Size(56, 16)
        Me.lblLineType.TabIndex = 51
        Me.lblLineType.Text = "Linetype"
        '
        'Label_PlotTitle
        '
        Me.Label_PlotTitle.AutoSize = True
        Me.Label_PlotTitle.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_PlotTitle.Location = New System.Drawing.Point(15, 9)
        Me.Label_PlotTitle.Name = "Label_PlotTitle"
        Me.Label_PlotTitle.Size = New System.Drawing.Size(72, 18)
        Me.Label_PlotTitle.TabIndex = 50
        Me.Label_PlotTitle.Text = "Plot Title"
        '
        'PlotTitle
        '
        Me.PlotTitle.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlotTitle.Location = New System.Drawing.Point(93, 7)
        Me.PlotTitle.Name = "PlotTitle"
        Me.PlotTitle.Size = New System.Drawing.Size(563, 22)
        Me.PlotTitle.TabIndex = 51
        '
        'coverPlot_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(671, 535)
        Me.Controls.Add(Me.PlotTitle)
        Me.Controls.Add(Me.Label_PlotTitle)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Axes_Frame)
        Me.Controls.Add(Me.Apply)
        Me.Name = "coverPlot_Properties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "coverPlot_Properties"
        Me.Axes_Frame.ResumeLayout(False)
        Me.Axes_Frame.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
