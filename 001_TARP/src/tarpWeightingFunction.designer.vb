Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tarpWeightingFunction
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents UserFileBrowse As System.Windows.Forms.Button
    Public WithEvents UserFileView As System.Windows.Forms.Button
    Public WithEvents UserFilename As System.Windows.Forms.TextBox
    Friend WithEvents UserWeightingFile As System.Windows.Forms.RadioButton
    Friend WithEvents SteadyState As System.Windows.Forms.RadioButton
    Friend WithEvents TransientAverage As System.Windows.Forms.RadioButton
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents FileSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents Progress As System.Windows.Forms.ProgressBar
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents WeightingFactors As System.Windows.Forms.DataGridView
    Friend WithEvents Node As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Weighting As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel

    'This call is required by the Windows Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpWeightingFunction))
        Me.UserWeightingFile = New System.Windows.Forms.RadioButton
        Me.SteadyState = New System.Windows.Forms.RadioButton
        Me.UserFileBrowse = New System.Windows.Forms.Button
        Me.UserFileView = New System.Windows.Forms.Button
        Me.UserFilename = New System.Windows.Forms.TextBox
        Me.TransientAverage = New System.Windows.Forms.RadioButton
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog
        Me.FileSave = New System.Windows.Forms.SaveFileDialog
        Me.Progress = New System.Windows.Forms.ProgressBar
        Me.Status = New System.Windows.Forms.StatusBar
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel
        Me.WeightingFactors = New System.Windows.Forms.DataGridView
        Me.Node = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Weighting = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.WeightingFactors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UserWeightingFile
        '
        Me.UserWeightingFile.Checked = True
        Me.UserWeightingFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserWeightingFile.Location = New System.Drawing.Point(7, 31)
        Me.UserWeightingFile.Name = "UserWeightingFile"
        Me.UserWeightingFile.Size = New System.Drawing.Size(333, 28)
        Me.UserWeightingFile.TabIndex = 0
        Me.UserWeightingFile.TabStop = True
        Me.UserWeightingFile.Text = "User defined weighting file"
        '
        'SteadyState
        '
        Me.SteadyState.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SteadyState.Location = New System.Drawing.Point(7, 55)
        Me.SteadyState.Name = "SteadyState"
        Me.SteadyState.Size = New System.Drawing.Size(333, 28)
        Me.SteadyState.TabIndex = 1
        Me.SteadyState.Text = "Steady-State Capacitance from TMM Output file"
        '
        'UserFileBrowse
        '
        Me.UserFileBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.UserFileBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFileBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFileBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UserFileBrowse.Image = CType(resources.GetObject("UserFileBrowse.Image"), System.Drawing.Image)
        Me.UserFileBrowse.Location = New System.Drawing.Point(287, 7)
        Me.UserFileBrowse.Name = "UserFileBrowse"
        Me.UserFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFileBrowse.Size = New System.Drawing.Size(25, 22)
        Me.UserFileBrowse.TabIndex = 5
        Me.UserFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UserFileBrowse.UseVisualStyleBackColor = False
        '
        'UserFileView
        '
        Me.UserFileView.BackColor = System.Drawing.SystemColors.Control
        Me.UserFileView.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFileView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFileView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.UserFileView.Image = CType(resources.GetObject("UserFileView.Image"), System.Drawing.Image)
        Me.UserFileView.Location = New System.Drawing.Point(314, 7)
        Me.UserFileView.Name = "UserFileView"
        Me.UserFileView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFileView.Size = New System.Drawing.Size(25, 22)
        Me.UserFileView.TabIndex = 6
        Me.UserFileView.Text = "    &Preview"
        Me.UserFileView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UserFileView.UseVisualStyleBackColor = False
        '
        'UserFilename
        '
        Me.UserFilename.AcceptsReturn = True
        Me.UserFilename.BackColor = System.Drawing.SystemColors.Window
        Me.UserFilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.UserFilename.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserFilename.Location = New System.Drawing.Point(7, 7)
        Me.UserFilename.MaxLength = 0
        Me.UserFilename.Name = "UserFilename"
        Me.UserFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFilename.Size = New System.Drawing.Size(280, 22)
        Me.UserFilename.TabIndex = 4
        Me.UserFilename.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TransientAverage
        '
        Me.TransientAverage.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TransientAverage.Location = New System.Drawing.Point(7, 81)
        Me.TransientAverage.Name = "TransientAverage"
        Me.TransientAverage.Size = New System.Drawing.Size(340, 28)
        Me.TransientAverage.TabIndex = 7
        Me.TransientAverage.Text = "Transient Avg Capacitance from TMM Output file"
        '
        'FileOpen
        '
        '
        'FileSave
        '
        '
        'Progress
        '
        Me.Progress.Location = New System.Drawing.Point(7, 458)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(333, 13)
        Me.Progress.TabIndex = 8
        Me.Progress.Visible = False
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 563)
        Me.Status.Name = "Status"
        Me.Status.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.Status.Size = New System.Drawing.Size(418, 27)
        Me.Status.TabIndex = 9
        Me.Status.Text = "StatusBar1"
        Me.Status.Visible = False
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        Me.StatusBarPanel1.Text = "StatusBarPanel1"
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Text = "StatusBarPanel2"
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Text = "StatusBarPanel3"
        '
        'WeightingFactors
        '
        Me.WeightingFactors.AllowUserToAddRows = False
        Me.WeightingFactors.AllowUserToDeleteRows = False
        Me.WeightingFactors.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.WeightingFactors.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Node, Me.Weighting})
        Me.WeightingFactors.Location = New System.Drawing.Point(7, 108)
        Me.WeightingFactors.Name = "WeightingFactors"
        Me.WeightingFactors.ReadOnly = True
        Me.WeightingFactors.RowHeadersVisible = False
        Me.WeightingFactors.Size = New System.Drawing.Size(333, 332)
        Me.WeightingFactors.TabIndex = 10
        '
        'Node
        '
        Me.Node.HeaderText = "Node"
        Me.Node.Name = "Node"
        Me.Node.ReadOnly = True
        Me.Node.Width = 200
        '
        'Weighting
        '
        Me.Weighting.HeaderText = "Weighting"
        Me.Weighting.Name = "Weighting"
        Me.Weighting.ReadOnly = True
        Me.Weighting.Width = 120
        '
        'tarpWeightingFunction
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(418, 590)
        Me.Controls.Add(Me.WeightingFactors)
        Me.Controls.Add(Me.Status)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.TransientAverage)
        Me.Controls.Add(Me.UserFileBrowse)
        Me.Controls.Add(Me.UserFileView)
        Me.Controls.Add(Me.UserFilename)
        Me.Controls.Add(Me.SteadyState)
        Me.Controls.Add(Me.UserWeightingFile)
        Me.Name = "tarpWeightingFunction"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Weighting Function Selection"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.WeightingFactors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
