Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tarpGroup_Properties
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

    Friend WithEvents Apply As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button
    Friend WithEvents lblCurrentFilter As System.Windows.Forms.Label
    Friend WithEvents CurrentFilter As System.Windows.Forms.TextBox
    Friend WithEvents Resolve As System.Windows.Forms.Button
    Friend WithEvents Import As System.Windows.Forms.Button
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Export As System.Windows.Forms.Button
    Friend WithEvents FileSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents GroupFilters As System.Windows.Forms.DataGridView
    Friend WithEvents GroupFilter As System.Windows.Forms.DataGridViewTextBoxColumn
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Apply = New System.Windows.Forms.Button
        Me.Cancel = New System.Windows.Forms.Button
        Me.CurrentFilter = New System.Windows.Forms.TextBox
        Me.lblCurrentFilter = New System.Windows.Forms.Label
        Me.Resolve = New System.Windows.Forms.Button
        Me.Import = New System.Windows.Forms.Button
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog
        Me.Export = New System.Windows.Forms.Button
        Me.FileSave = New System.Windows.Forms.SaveFileDialog
        Me.GroupFilters = New System.Windows.Forms.DataGridView
        Me.GroupFilter = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.GroupFilters, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Apply
        '
        Me.Apply.Location = New System.Drawing.Point(136, 430)
        Me.Apply.Name = "Apply"
        Me.Apply.Size = New System.Drawing.Size(60, 28)
        Me.Apply.TabIndex = 1
        Me.Apply.Text = "Apply"
        '
        'Cancel
        '
        Me.Cancel.Location = New System.Drawing.Point(264, 430)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(60, 28)
        Me.Cancel.TabIndex = 2
        Me.Cancel.Text = "Cancel"
        '
        'CurrentFilter
        '
        Me.CurrentFilter.Location = New System.Drawing.Point(107, 402)
        Me.CurrentFilter.Name = "CurrentFilter"
        Me.CurrentFilter.Size = New System.Drawing.Size(500, 20)
        Me.CurrentFilter.TabIndex = 3
        '
        'lblCurrentFilter
        '
        Me.lblCurrentFilter.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCurrentFilter.Location = New System.Drawing.Point(13, 402)
        Me.lblCurrentFilter.Name = "lblCurrentFilter"
        Me.lblCurrentFilter.Size = New System.Drawing.Size(100, 21)
        Me.lblCurrentFilter.TabIndex = 4
        Me.lblCurrentFilter.Text = "Current Filter"
        '
        'Resolve
        '
        Me.Resolve.Location = New System.Drawing.Point(200, 430)
        Me.Resolve.Name = "Resolve"
        Me.Resolve.Size = New System.Drawing.Size(60, 28)
        Me.Resolve.TabIndex = 5
        Me.Resolve.Text = "Resolve"
        '
        'Import
        '
        Me.Import.Enabled = False
        Me.Import.Location = New System.Drawing.Point(328, 430)
        Me.Import.Name = "Import"
        Me.Import.Size = New System.Drawing.Size(60, 28)
        Me.Import.TabIndex = 6
        Me.Import.Text = "Import"
        '
        'Export
        '
        Me.Export.Enabled = False
        Me.Export.Location = New System.Drawing.Point(390, 430)
        Me.Export.Name = "Export"
        Me.Export.Size = New System.Drawing.Size(60, 28)
        Me.Export.TabIndex = 7
        Me.Export.Text = "Export"
        '
        'GroupFilters
        '
        Me.GroupFilters.AllowUserToAddRows = False
        Me.GroupFilters.AllowUserToDeleteRows = False
        Me.GroupFilters.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GroupFilters.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.GroupFilter})
        Me.GroupFilters.Location = New System.Drawing.Point(16, 7)
        Me.GroupFilters.MultiSelect = False
        Me.GroupFilters.Name = "GroupFilters"
        Me.GroupFilters.ReadOnly = True
        Me.GroupFilters.RowHeadersWidth = 200
        Me.GroupFilters.Size = New System.Drawing.Size(588, 387)
        Me.GroupFilters.TabIndex = 8
        '
        'GroupFilter
        '
        Me.GroupFilter.HeaderText = "GroupFilter"
        Me.GroupFilter.Name = "GroupFilter"
        Me.GroupFilter.ReadOnly = True
        Me.GroupFilter.Width = 375
        '
        'tarpGroup_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(739, 537)
        Me.Controls.Add(Me.GroupFilters)
        Me.Controls.Add(Me.Export)
        Me.Controls.Add(Me.Import)
        Me.Controls.Add(Me.Resolve)
        Me.Controls.Add(Me.CurrentFilter)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Apply)
        Me.Controls.Add(Me.lblCurrentFilter)
        Me.Name = "tarpGroup_Properties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "tarpGroup_Properties"
        CType(Me.GroupFilters, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
