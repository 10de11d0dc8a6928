Option Explicit On

Namespace TARP
Partial Class tarpRadkCompare_Properties
#Region "Windows Form Designer generated code "
    Private components As System.ComponentModel.IContainer

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpRadkCompare_Properties))
        Me.RadkFileB = New System.Windows.Forms.TextBox()
        Me.RadkFileA = New System.Windows.Forms.TextBox()
        Me.ViewRadkFileB = New System.Windows.Forms.Button()
        Me.BrowseRadkFileB = New System.Windows.Forms.Button()
        Me.lblRadkFileB = New System.Windows.Forms.Label()
        Me.ViewRadkFileA = New System.Windows.Forms.Button()
        Me.BrowseRadkFileA = New System.Windows.Forms.Button()
        Me.lblRadkFileA = New System.Windows.Forms.Label()
        Me.SortByMaxDelta = New System.Windows.Forms.RadioButton()
        Me.SortByMaxPercentDelta = New System.Windows.Forms.RadioButton()
        Me.SortByMaxDeltaTimesPercentDelta = New System.Windows.Forms.RadioButton()
        Me.MaxDeltaTimesPercentDelta = New System.Windows.Forms.TextBox()
        Me.MaxPercentDelta = New System.Windows.Forms.TextBox()
        Me.MaxDelta = New System.Windows.Forms.TextBox()
        Me.lblSortBy = New System.Windows.Forms.Label()
        Me.lblBracket = New System.Windows.Forms.Label()
        Me.MinimumRadk = New System.Windows.Forms.TextBox()
        Me.lblMinimumRadk = New System.Windows.Forms.Label()
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.SuspendLayout()
        '
        'RadkFileB
        '
        Me.RadkFileB.AcceptsReturn = True
        Me.RadkFileB.BackColor = System.Drawing.SystemColors.Window
        Me.RadkFileB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RadkFileB.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadkFileB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadkFileB.Location = New System.Drawing.Point(104, 40)
        Me.RadkFileB.MaxLength = 0
        Me.RadkFileB.Name = "RadkFileB"
        Me.RadkFileB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadkFileB.Size = New System.Drawing.Size(408, 26)
        Me.RadkFileB.TabIndex = 40
        Me.RadkFileB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RadkFileA
        '
        Me.RadkFileA.AcceptsReturn = True
        Me.RadkFileA.BackColor = System.Drawing.SystemColors.Window
        Me.RadkFileA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RadkFileA.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadkFileA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RadkFileA.Location = New System.Drawing.Point(104, 8)
        Me.RadkFileA.MaxLength = 0
        Me.RadkFileA.Name = "RadkFileA"
        Me.RadkFileA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RadkFileA.Size = New System.Drawing.Size(408, 25)
        Me.RadkFileA.TabIndex = 36
        Me.RadkFileA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ViewRadkFileB
        '
        Me.ViewRadkFileB.BackColor = System.Drawing.SystemColors.Control
        Me.ViewRadkFileB.Cursor = System.Windows.Forms.Cursors.Default
        Me.ViewRadkFileB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewRadkFileB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ViewRadkFileB.Image = CType(resources.GetObject("ViewRadkFileB.Image"), System.Drawing.Image)
        Me.ViewRadkFileB.Location = New System.Drawing.Point(544, 40)
        Me.ViewRadkFileB.Name = "ViewRadkFileB"
        Me.ViewRadkFileB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ViewRadkFileB.Size = New System.Drawing.Size(30, 26)
        Me.ViewRadkFileB.TabIndex = 39
        Me.ViewRadkFileB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ViewRadkFileB.UseVisualStyleBackColor = False
        '
        'BrowseRadkFileB
        '
        Me.BrowseRadkFileB.BackColor = System.Drawing.SystemColors.Control
        Me.BrowseRadkFileB.Cursor = System.Windows.Forms.Cursors.Default
        Me.BrowseRadkFileB.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseRadkFileB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BrowseRadkFileB.Image = CType(resources.GetObject("BrowseRadkFileB.Image"), System.Drawing.Image)
        Me.BrowseRadkFileB.Location = New System.Drawing.Point(512, 40)
        Me.BrowseRadkFileB.Name = "BrowseRadkFileB"
        Me.BrowseRadkFileB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BrowseRadkFileB.Size = New System.Drawing.Size(30, 26)
        Me.BrowseRadkFileB.TabIndex = 38
        Me.BrowseRadkFileB.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BrowseRadkFileB.UseVisualStyleBackColor = False
        '
        'lblRadkFileB
        '
        Me.lblRadkFileB.BackColor = System.Drawing.SystemColors.Control
        Me.lblRadkFileB.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRadkFileB.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRadkFileB.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRadkFileB.Location = New System.Drawing.Point(8, 40)
        Me.lblRadkFileB.Name = "lblRadkFileB"
        Me.lblRadkFileB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRadkFileB.Size = New System.Drawing.Size(104, 21)
        Me.lblRadkFileB.TabIndex = 41
        Me.lblRadkFileB.Text = "Radk File B"
        '
        'ViewRadkFileA
        '
        Me.ViewRadkFileA.BackColor = System.Drawing.SystemColors.Control
        Me.ViewRadkFileA.Cursor = System.Windows.Forms.Cursors.Default
        Me.ViewRadkFileA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ViewRadkFileA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ViewRadkFileA.Image = CType(resources.GetObject("ViewRadkFileA.Image"), System.Drawing.Image)
        Me.ViewRadkFileA.Location = New System.Drawing.Point(544, 8)
        Me.ViewRadkFileA.Name = "ViewRadkFileA"
        Me.ViewRadkFileA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ViewRadkFileA.Size = New System.Drawing.Size(30, 25)
        Me.ViewRadkFileA.TabIndex = 35
        Me.ViewRadkFileA.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ViewRadkFileA.UseVisualStyleBackColor = False
        '
        'BrowseRadkFileA
        '
        Me.BrowseRadkFileA.BackColor = System.Drawing.SystemColors.Control
        Me.BrowseRadkFileA.Cursor = System.Windows.Forms.Cursors.Default
        Me.BrowseRadkFileA.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BrowseRadkFileA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BrowseRadkFileA.Image = CType(resources.GetObject("BrowseRadkFileA.Image"), System.Drawing.Image)
        Me.BrowseRadkFileA.Location = New System.Drawing.Point(512, 8)
        Me.BrowseRadkFileA.Name = "BrowseRadkFileA"
        Me.BrowseRadkFileA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BrowseRadkFileA.Size = New System.Drawing.Size(30, 25)
        Me.BrowseRadkFileA.TabIndex = 34
        Me.BrowseRadkFileA.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BrowseRadkFileA.UseVisualStyleBackColor = False
        '
        'lblRadkFileA
        '
        Me.lblRadkFileA.BackColor = System.Drawing.SystemColors.Control
        Me.lblRadkFileA.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRadkFileA.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRadkFileA.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRadkFileA.Location = New System.Drawing.Point(8, 8)
        Me.lblRadkFileA.Name = "lblRadkFileA"
        Me.lblRadkFileA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRadkFileA.Size = New System.Drawing.Size(96, 21)
        Me.lblRadkFileA.TabIndex = 37
        Me.lblRadkFileA.Text = "Radk File A"
        '
        'SortByMaxDelta
        '
        Me.SortByMaxDelta.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.SortByMaxDelta.Location = New System.Drawing.Point(104, 112)
        Me.SortByMaxDelta.Name = "SortByMaxDelta"
        Me.SortByMaxDelta.Size = New System.Drawing.Size(408, 32)
        Me.SortByMaxDelta.TabIndex = 42
        Me.SortByMaxDelta.Text = "Maximum Allowable Difference"
        Me.SortByMaxDelta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SortByMaxPercentDelta
        '
        Me.SortByMaxPercentDelta.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.SortByMaxPercentDelta.Location = New System.Drawing.Point(104, 144)
        Me.SortByMaxPercentDelta.Name = "SortByMaxPercentDelta"
        Me.SortByMaxPercentDelta.Size = New System.Drawing.Size(408, 33)
        Me.SortByMaxPercentDelta.TabIndex = 42
        Me.SortByMaxPercentDelta.Text = "Maximum Allowable Percent Difference"
        Me.SortByMaxPercentDelta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SortByMaxDeltaTimesPercentDelta
        '
        Me.SortByMaxDeltaTimesPercentDelta.Checked = True
        Me.SortByMaxDeltaTimesPercentDelta.Font = New System.Drawing.Font("Arial", 9.6!)
        Me.SortByMaxDeltaTimesPercentDelta.Location = New System.Drawing.Point(104, 177)
        Me.SortByMaxDeltaTimesPercentDelta.Name = "SortByMaxDeltaTimesPercentDelta"
        Me.SortByMaxDeltaTimesPercentDelta.Size = New System.Drawing.Size(408, 31)
        Me.SortByMaxDeltaTimesPercentDelta.TabIndex = 42
        Me.SortByMaxDeltaTimesPercentDelta.TabStop = True
        Me.SortByMaxDeltaTimesPercentDelta.Text = "Maximum Allowable Difference * Percent Difference"
        Me.SortByMaxDeltaTimesPercentDelta.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxDeltaTimesPercentDelta
        '
        Me.MaxDeltaTimesPercentDelta.AcceptsReturn = True
        Me.MaxDeltaTimesPercentDelta.BackColor = System.Drawing.SystemColors.Window
        Me.MaxDeltaTimesPercentDelta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MaxDeltaTimesPercentDelta.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxDeltaTimesPercentDelta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MaxDeltaTimesPercentDelta.Location = New System.Drawing.Point(512, 177)
        Me.MaxDeltaTimesPercentDelta.MaxLength = 0
        Me.MaxDeltaTimesPercentDelta.Name = "MaxDeltaTimesPercentDelta"
        Me.MaxDeltaTimesPercentDelta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MaxDeltaTimesPercentDelta.Size = New System.Drawing.Size(64, 25)
        Me.MaxDeltaTimesPercentDelta.TabIndex = 43
        Me.MaxDeltaTimesPercentDelta.Text = "0.01"
        Me.MaxDeltaTimesPercentDelta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxPercentDelta
        '
        Me.MaxPercentDelta.AcceptsReturn = True
        Me.MaxPercentDelta.BackColor = System.Drawing.SystemColors.Window
        Me.MaxPercentDelta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MaxPercentDelta.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxPercentDelta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MaxPercentDelta.Location = New System.Drawing.Point(512, 144)
        Me.MaxPercentDelta.MaxLength = 0
        Me.MaxPercentDelta.Name = "MaxPercentDelta"
        Me.MaxPercentDelta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MaxPercentDelta.Size = New System.Drawing.Size(64, 26)
        Me.MaxPercentDelta.TabIndex = 44
        Me.MaxPercentDelta.Text = "0.01"
        Me.MaxPercentDelta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'MaxDelta
        '
        Me.MaxDelta.AcceptsReturn = True
        Me.MaxDelta.BackColor = System.Drawing.SystemColors.Window
        Me.MaxDelta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MaxDelta.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MaxDelta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MaxDelta.Location = New System.Drawing.Point(512, 112)
        Me.MaxDelta.MaxLength = 0
        Me.MaxDelta.Name = "MaxDelta"
        Me.MaxDelta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MaxDelta.Size = New System.Drawing.Size(64, 26)
        Me.MaxDelta.TabIndex = 45
        Me.MaxDelta.Text = "0.1"
        Me.MaxDelta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSortBy
        '
        Me.lblSortBy.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSortBy.Location = New System.Drawing.Point(24, 120)
        Me.lblSortBy.Name = "lblSortBy"
        Me.lblSortBy.Size = New System.Drawing.Size(48, 72)
        Me.lblSortBy.TabIndex = 46
        Me.lblSortBy.Text = "Sort By"
        Me.lblSortBy.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblBracket
        '
        Me.lblBracket.Font = New System.Drawing.Font("Arial", 56.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblBracket.Location = New System.Drawing.Point(56, 104)
        Me.lblBracket.Name = "lblBracket"
        Me.lblBracket.Size = New System.Drawing.Size(40, 108)
        Me.lblBracket.TabIndex = 47
        Me.lblBracket.Text = "{"
        '
        'MinimumRadk
        '
        Me.MinimumRadk.AcceptsReturn = True
        Me.MinimumRadk.BackColor = System.Drawing.SystemColors.Window
        Me.MinimumRadk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MinimumRadk.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MinimumRadk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MinimumRadk.Location = New System.Drawing.Point(512, 80)
        Me.MinimumRadk.MaxLength = 0
        Me.MinimumRadk.Name = "MinimumRadk"
        Me.MinimumRadk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MinimumRadk.Size = New System.Drawing.Size(64, 26)
        Me.MinimumRadk.TabIndex = 43
        Me.MinimumRadk.Text = "1.0E-5"
        Me.MinimumRadk.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMinimumRadk
        '
        Me.lblMinimumRadk.BackColor = System.Drawing.SystemColors.Control
        Me.lblMinimumRadk.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblMinimumRadk.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMinimumRadk.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblMinimumRadk.Location = New System.Drawing.Point(296, 80)
        Me.lblMinimumRadk.Name = "lblMinimumRadk"
        Me.lblMinimumRadk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblMinimumRadk.Size = New System.Drawing.Size(216, 32)
        Me.lblMinimumRadk.TabIndex = 41
        Me.lblMinimumRadk.Text = "Ignore Couplings Less Than"
        Me.lblMinimumRadk.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'tarpRadkCompare_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 15)
        Me.ClientSize = New System.Drawing.Size(579, 207)
        Me.Controls.Add(Me.lblSortBy)
        Me.Controls.Add(Me.lblBracket)
        Me.Controls.Add(Me.MaxDelta)
        Me.Controls.Add(Me.MaxPercentDelta)
        Me.Controls.Add(Me.MaxDeltaTimesPercentDelta)
        Me.Controls.Add(Me.SortByMaxDelta)
        Me.Controls.Add(Me.RadkFileB)
        Me.Controls.Add(Me.RadkFileA)
        Me.Controls.Add(Me.ViewRadkFileB)
        Me.Controls.Add(Me.BrowseRadkFileB)
        Me.Controls.Add(Me.lblRadkFileB)
        Me.Controls.Add(Me.ViewRadkFileA)
        Me.Controls.Add(Me.BrowseRadkFileA)
        Me.Controls.Add(Me.lblRadkFileA)
        Me.Controls.Add(Me.SortByMaxPercentDelta)
        Me.Controls.Add(Me.SortByMaxDeltaTimesPercentDelta)
        Me.Controls.Add(Me.MinimumRadk)
        Me.Controls.Add(Me.lblMinimumRadk)
        Me.Name = "tarpRadkCompare_Properties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "tarpRadkCompare_Properties"
        Me.ResumeLayout(False)

	End Sub
    Public WithEvents RadkFileB As System.Windows.Forms.TextBox
    Public WithEvents RadkFileA As System.Windows.Forms.TextBox
    Public WithEvents ViewRadkFileB As System.Windows.Forms.Button
    Public WithEvents BrowseRadkFileB As System.Windows.Forms.Button
    Public WithEvents lblRadkFileB As System.Windows.Forms.Label
    Public WithEvents ViewRadkFileA As System.Windows.Forms.Button
    Public WithEvents BrowseRadkFileA As System.Windows.Forms.Button
    Public WithEvents lblRadkFileA As System.Windows.Forms.Label
    Friend WithEvents SortByMaxDelta As System.Windows.Forms.RadioButton
    Friend WithEvents SortByMaxPercentDelta As System.Windows.Forms.RadioButton
    Public WithEvents MaxDeltaTimesPercentDelta As System.Windows.Forms.TextBox
    Public WithEvents MaxPercentDelta As System.Windows.Forms.TextBox
    Public WithEvents MaxDelta As System.Windows.Forms.TextBox
    Friend WithEvents lblSortBy As System.Windows.Forms.Label
    Friend WithEvents lblBracket As System.Windows.Forms.Label
    Public WithEvents MinimumRadk As System.Windows.Forms.TextBox
    Public WithEvents lblMinimumRadk As System.Windows.Forms.Label
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SortByMaxDeltaTimesPercentDelta As System.Windows.Forms.RadioButton
#End Region 
End Class
End Namespace
