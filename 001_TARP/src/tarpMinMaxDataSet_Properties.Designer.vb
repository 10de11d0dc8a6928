Namespace TARP
Partial Class tarpMinMaxDataSet_Properties
    Inherits System.Windows.Forms.Form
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
	Friend WithEvents FilesToProcess As System.Windows.Forms.ListBox
	Public WithEvents lblOutputFiles As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DirectoryStr As System.Windows.Forms.TextBox
    Friend WithEvents AddSelected As System.Windows.Forms.Button
    Friend WithEvents AddUser As System.Windows.Forms.Button
    Friend WithEvents PatternStr As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Include_notimesteps As System.Windows.Forms.TextBox
    Public WithEvents Skip_notimesteps As System.Windows.Forms.TextBox
    Public WithEvents Include_notimesteps_UpDown As System.Windows.Forms.Label
    Public WithEvents Skip_notimesteps_UpDown As System.Windows.Forms.Label
    Public WithEvents UserFormat As System.Windows.Forms.ComboBox
    Public WithEvents UserSheetName As System.Windows.Forms.ComboBox
    Public WithEvents UserFileBrowse As System.Windows.Forms.Button
    Public WithEvents lblAvailableFiles As System.Windows.Forms.Label
    Public WithEvents lblUserFormat As System.Windows.Forms.Label
    Public WithEvents lblUserSheetName As System.Windows.Forms.Label
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
	Friend WithEvents AvailableFile_List As System.Windows.Forms.ListBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpMinMaxDataSet_Properties))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.UserFormat = New System.Windows.Forms.ComboBox
        Me.UserSheetName = New System.Windows.Forms.ComboBox
        Me.UserFileBrowse = New System.Windows.Forms.Button
        Me.lblAvailableFiles = New System.Windows.Forms.Label
        Me.lblUserFormat = New System.Windows.Forms.Label
        Me.lblUserSheetName = New System.Windows.Forms.Label
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog
        Me.AvailableFile_List = New System.Windows.Forms.ListBox
        Me.FilesToProcess = New System.Windows.Forms.ListBox
        Me.lblOutputFiles = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.DirectoryStr = New System.Windows.Forms.TextBox
        Me.AddSelected = New System.Windows.Forms.Button
        Me.AddUser = New System.Windows.Forms.Button
        Me.PatternStr = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'UserFormat
        '
        Me.UserFormat.BackColor = System.Drawing.SystemColors.Window
        Me.UserFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.UserFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.UserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.UserFormat.Location = New System.Drawing.Point(62, 31)
        Me.UserFormat.Name = "UserFormat"
        Me.UserFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFormat.Size = New System.Drawing.Size(147, 24)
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
        Me.UserSheetName.Size = New System.Drawing.Size(297, 24)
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
        Me.UserFileBrowse.Location = New System.Drawing.Point(552, 93)
        Me.UserFileBrowse.Name = "UserFileBrowse"
        Me.UserFileBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.UserFileBrowse.Size = New System.Drawing.Size(25, 21)
        Me.UserFileBrowse.TabIndex = 2
        Me.UserFileBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.UserFileBrowse.UseVisualStyleBackColor = False
        '
        'lblAvailableFiles
        '
        Me.lblAvailableFiles.BackColor = System.Drawing.SystemColors.Control
        Me.lblAvailableFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAvailableFiles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAvailableFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAvailableFiles.Location = New System.Drawing.Point(8, 72)
        Me.lblAvailableFiles.Name = "lblAvailableFiles"
        Me.lblAvailableFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAvailableFiles.Size = New System.Drawing.Size(569, 19)
        Me.lblAvailableFiles.TabIndex = 28
        Me.lblAvailableFiles.Text = "Available Files"
        Me.lblAvailableFiles.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblUserFormat
        '
        Me.lblUserFormat.BackColor = System.Drawing.SystemColors.Control
        Me.lblUserFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUserFormat.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblUserFormat.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblUserFormat.Location = New System.Drawing.Point(5, 34)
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
        Me.lblUserSheetName.Size = New System.Drawing.Size(105, 20)
        Me.lblUserSheetName.TabIndex = 6
        Me.lblUserSheetName.Text = "&XL Sheet"
        '
        'AvailableFile_List
        '
        Me.AvailableFile_List.ItemHeight = 14
        Me.AvailableFile_List.Location = New System.Drawing.Point(8, 148)
        Me.AvailableFile_List.Name = "AvailableFile_List"
        Me.AvailableFile_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.AvailableFile_List.Size = New System.Drawing.Size(565, 214)
        Me.AvailableFile_List.TabIndex = 29
        '
        'FilesToProcess
        '
        Me.FilesToProcess.ItemHeight = 14
        Me.FilesToProcess.Location = New System.Drawing.Point(8, 424)
        Me.FilesToProcess.Name = "FilesToProcess"
        Me.FilesToProcess.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.FilesToProcess.Size = New System.Drawing.Size(565, 130)
        Me.FilesToProcess.TabIndex = 31
        '
        'lblOutputFiles
        '
        Me.lblOutputFiles.BackColor = System.Drawing.SystemColors.Control
        Me.lblOutputFiles.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblOutputFiles.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOutputFiles.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblOutputFiles.Location = New System.Drawing.Point(8, 404)
        Me.lblOutputFiles.Name = "lblOutputFiles"
        Me.lblOutputFiles.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblOutputFiles.Size = New System.Drawing.Size(565, 17)
        Me.lblOutputFiles.TabIndex = 30
        Me.lblOutputFiles.Text = "Files to Process"
        Me.lblOutputFiles.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(9, 95)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(64, 25)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "Directory"
        '
        'DirectoryStr
        '
        Me.DirectoryStr.Location = New System.Drawing.Point(67, 94)
        Me.DirectoryStr.Name = "DirectoryStr"
        Me.DirectoryStr.Size = New System.Drawing.Size(479, 20)
        Me.DirectoryStr.TabIndex = 33
        '
        'AddSelected
        '
        Me.AddSelected.Location = New System.Drawing.Point(148, 368)
        Me.AddSelected.Name = "AddSelected"
        Me.AddSelected.Size = New System.Drawing.Size(132, 26)
        Me.AddSelected.TabIndex = 34
        Me.AddSelected.Text = "Add Selected Files"
        Me.AddSelected.UseVisualStyleBackColor = True
        '
        'AddUser
        '
        Me.AddUser.Location = New System.Drawing.Point(286, 368)
        Me.AddUser.Name = "AddUser"
        Me.AddUser.Size = New System.Drawing.Size(132, 26)
        Me.AddUser.TabIndex = 35
        Me.AddUser.Text = "Add User File"
        Me.AddUser.UseVisualStyleBackColor = True
        '
        'PatternStr
        '
        Me.PatternStr.Location = New System.Drawing.Point(67, 120)
        Me.PatternStr.Name = "PatternStr"
        Me.PatternStr.Size = New System.Drawing.Size(479, 20)
        Me.PatternStr.TabIndex = 36
        Me.PatternStr.Text = "*.out, *.sav, *.sot, *.tmg, *.tempf, SIZES"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(53, 25)
        Me.Label2.TabIndex = 37
        Me.Label2.Text = "Pattern"
        '
        'tarpMinMaxDataSet_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(585, 558)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PatternStr)
        Me.Controls.Add(Me.AddUser)
        Me.Controls.Add(Me.AddSelected)
        Me.Controls.Add(Me.DirectoryStr)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.FilesToProcess)
        Me.Controls.Add(Me.lblOutputFiles)
        Me.Controls.Add(Me.AvailableFile_List)
        Me.Controls.Add(Me.UserFormat)
        Me.Controls.Add(Me.UserSheetName)
        Me.Controls.Add(Me.UserFileBrowse)
        Me.Controls.Add(Me.lblAvailableFiles)
        Me.Controls.Add(Me.lblUserFormat)
        Me.Controls.Add(Me.lblUserSheetName)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(4, 24)
        Me.Name = "tarpMinMaxDataSet_Properties"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DataSet Properties"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
