Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tarpGroupAlbum_Properties
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpGroupAlbum_Properties))
        Me.txtAlbumName = New System.Windows.Forms.TextBox()
        Me.lblAlbumName = New System.Windows.Forms.Label()
        Me.lstAvailableGroupList = New System.Windows.Forms.ListBox()
        Me.lblAvailableGroupList = New System.Windows.Forms.Label()
        Me.txtDwgFilename = New System.Windows.Forms.TextBox()
        Me.lblDwgFilename = New System.Windows.Forms.Label()
        Me.grpCurGroupView = New System.Windows.Forms.GroupBox()
        Me.btnRemoveGroup = New System.Windows.Forms.Button()
        Me.btnAddGroupsToView = New System.Windows.Forms.Button()
        Me.txtViewName = New System.Windows.Forms.TextBox()
        Me.lblViewName = New System.Windows.Forms.Label()
        Me.btnGetFromACAD = New System.Windows.Forms.Button()
        Me.lstViewGroupList = New System.Windows.Forms.ListBox()
        Me.txtViewSize = New System.Windows.Forms.TextBox()
        Me.txtTargetZ = New System.Windows.Forms.TextBox()
        Me.lblViewSize = New System.Windows.Forms.Label()
        Me.lblTargetZ = New System.Windows.Forms.Label()
        Me.txtCameraZ = New System.Windows.Forms.TextBox()
        Me.txtViewTwist = New System.Windows.Forms.TextBox()
        Me.txtTargetY = New System.Windows.Forms.TextBox()
        Me.lblViewTwist = New System.Windows.Forms.Label()
        Me.lblCameraZ = New System.Windows.Forms.Label()
        Me.lblTargetY = New System.Windows.Forms.Label()
        Me.txtCameraY = New System.Windows.Forms.TextBox()
        Me.txtTargetX = New System.Windows.Forms.TextBox()
        Me.lblCameraY = New System.Windows.Forms.Label()
        Me.lblTargetX = New System.Windows.Forms.Label()
        Me.txtCameraX = New System.Windows.Forms.TextBox()
        Me.lblCameraX = New System.Windows.Forms.Label()
        Me.lstViewList = New System.Windows.Forms.ListBox()
        Me.lblGroupViews = New System.Windows.Forms.Label()
        Me.btnAddGroupView = New System.Windows.Forms.Button()
        Me.btnDeleteGroupView = New System.Windows.Forms.Button()
        Me.chkOutputToPPT = New System.Windows.Forms.CheckBox()
        Me.chkOutputToXL = New System.Windows.Forms.CheckBox()
        Me.btnShow = New System.Windows.Forms.Button()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.btnDwgFilename = New System.Windows.Forms.Button()
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.chkOutputToPNGs = New System.Windows.Forms.CheckBox()
        Me.grpCurGroupView.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtAlbumName
        '
        Me.txtAlbumName.AcceptsReturn = True
        Me.txtAlbumName.BackColor = System.Drawing.SystemColors.Window
        Me.txtAlbumName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtAlbumName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAlbumName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtAlbumName.Location = New System.Drawing.Point(104, 24)
        Me.txtAlbumName.MaxLength = 0
        Me.txtAlbumName.Name = "txtAlbumName"
        Me.txtAlbumName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtAlbumName.Size = New System.Drawing.Size(464, 21)
        Me.txtAlbumName.TabIndex = 64
        '
        'lblAlbumName
        '
        Me.lblAlbumName.BackColor = System.Drawing.SystemColors.Control
        Me.lblAlbumName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAlbumName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlbumName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAlbumName.Location = New System.Drawing.Point(12, 26)
        Me.lblAlbumName.Name = "lblAlbumName"
        Me.lblAlbumName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAlbumName.Size = New System.Drawing.Size(86, 17)
        Me.lblAlbumName.TabIndex = 62
        Me.lblAlbumName.Text = "Album Name"
        Me.lblAlbumName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lstAvailableGroupList
        '
        Me.lstAvailableGroupList.BackColor = System.Drawing.SystemColors.Window
        Me.lstAvailableGroupList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstAvailableGroupList.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstAvailableGroupList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstAvailableGroupList.HorizontalScrollbar = True
        Me.lstAvailableGroupList.ItemHeight = 15
        Me.lstAvailableGroupList.Location = New System.Drawing.Point(15, 126)
        Me.lstAvailableGroupList.Name = "lstAvailableGroupList"
        Me.lstAvailableGroupList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstAvailableGroupList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAvailableGroupList.Size = New System.Drawing.Size(169, 259)
        Me.lstAvailableGroupList.TabIndex = 66
        '
        'lblAvailableGroupList
        '
        Me.lblAvailableGroupList.BackColor = System.Drawing.SystemColors.Control
        Me.lblAvailableGroupList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAvailableGroupList.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAvailableGroupList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAvailableGroupList.Location = New System.Drawing.Point(12, 104)
        Me.lblAvailableGroupList.Name = "lblAvailableGroupList"
        Me.lblAvailableGroupList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAvailableGroupList.Size = New System.Drawing.Size(172, 17)
        Me.lblAvailableGroupList.TabIndex = 65
        Me.lblAvailableGroupList.Text = "Available Group List"
        Me.lblAvailableGroupList.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'txtDwgFilename
        '
        Me.txtDwgFilename.AcceptsReturn = True
        Me.txtDwgFilename.BackColor = System.Drawing.SystemColors.Window
        Me.txtDwgFilename.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtDwgFilename.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDwgFilename.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtDwgFilename.Location = New System.Drawing.Point(104, 51)
        Me.txtDwgFilename.MaxLength = 0
        Me.txtDwgFilename.Name = "txtDwgFilename"
        Me.txtDwgFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtDwgFilename.Size = New System.Drawing.Size(432, 21)
        Me.txtDwgFilename.TabIndex = 68
        '
        'lblDwgFilename
        '
        Me.lblDwgFilename.BackColor = System.Drawing.SystemColors.Control
        Me.lblDwgFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblDwgFilename.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDwgFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblDwgFilename.Location = New System.Drawing.Point(12, 53)
        Me.lblDwgFilename.Name = "lblDwgFilename"
        Me.lblDwgFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblDwgFilename.Size = New System.Drawing.Size(86, 17)
        Me.lblDwgFilename.TabIndex = 67
        Me.lblDwgFilename.Text = "Dwg Name"
        Me.lblDwgFilename.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grpCurGroupView
        '
        Me.grpCurGroupView.Controls.Add(Me.btnRemoveGroup)
        Me.grpCurGroupView.Controls.Add(Me.btnAddGroupsToView)
        Me.grpCurGroupView.Controls.Add(Me.txtViewName)
        Me.grpCurGroupView.Controls.Add(Me.lblViewName)
        Me.grpCurGroupView.Controls.Add(Me.btnGetFromACAD)
        Me.grpCurGroupView.Controls.Add(Me.lstViewGroupList)
        Me.grpCurGroupView.Controls.Add(Me.txtViewSize)
        Me.grpCurGroupView.Controls.Add(Me.txtTargetZ)
        Me.grpCurGroupView.Controls.Add(Me.lblViewSize)
        Me.grpCurGroupView.Controls.Add(Me.lblTargetZ)
        Me.grpCurGroupView.Controls.Add(Me.txtCameraZ)
        Me.grpCurGroupView.Controls.Add(Me.txtViewTwist)
        Me.grpCurGroupView.Controls.Add(Me.txtTargetY)
        Me.grpCurGroupView.Controls.Add(Me.lblViewTwist)
        Me.grpCurGroupView.Controls.Add(Me.lblCameraZ)
        Me.grpCurGroupView.Controls.Add(Me.lblTargetY)
        Me.grpCurGroupView.Controls.Add(Me.txtCameraY)
        Me.grpCurGroupView.Controls.Add(Me.txtTargetX)
        Me.grpCurGroupView.Controls.Add(Me.lblCameraY)
        Me.grpCurGroupView.Controls.Add(Me.lblTargetX)
        Me.grpCurGroupView.Controls.Add(Me.txtCameraX)
        Me.grpCurGroupView.Controls.Add(Me.lblCameraX)
        Me.grpCurGroupView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpCurGroupView.Location = New System.Drawing.Point(190, 108)
        Me.grpCurGroupView.Name = "grpCurGroupView"
        Me.grpCurGroupView.Size = New System.Drawing.Size(378, 307)
        Me.grpCurGroupView.TabIndex = 73
        Me.grpCurGroupView.TabStop = False
        Me.grpCurGroupView.Text = "Current Group View"
        '
        'btnRemoveGroup
        '
        Me.btnRemoveGroup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemoveGroup.Location = New System.Drawing.Point(115, 275)
        Me.btnRemoveGroup.Name = "btnRemoveGroup"
        Me.btnRemoveGroup.Size = New System.Drawing.Size(102, 26)
        Me.btnRemoveGroup.TabIndex = 89
        Me.btnRemoveGroup.Text = "Remove Group(s)"
        Me.btnRemoveGroup.UseVisualStyleBackColor = True
        '
        'btnAddGroupsToView
        '
        Me.btnAddGroupsToView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddGroupsToView.Location = New System.Drawing.Point(11, 275)
        Me.btnAddGroupsToView.Name = "btnAddGroupsToView"
        Me.btnAddGroupsToView.Size = New System.Drawing.Size(102, 26)
        Me.btnAddGroupsToView.TabIndex = 89
        Me.btnAddGroupsToView.Text = "Add Group(s)"
        Me.btnAddGroupsToView.UseVisualStyleBackColor = True
        '
        'txtViewName
        '
        Me.txtViewName.AcceptsReturn = True
        Me.txtViewName.BackColor = System.Drawing.SystemColors.Window
        Me.txtViewName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtViewName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtViewName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtViewName.Location = New System.Drawing.Point(84, 26)
        Me.txtViewName.MaxLength = 0
        Me.txtViewName.Name = "txtViewName"
        Me.txtViewName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtViewName.Size = New System.Drawing.Size(288, 21)
        Me.txtViewName.TabIndex = 88
        '
        'lblViewName
        '
        Me.lblViewName.BackColor = System.Drawing.SystemColors.Control
        Me.lblViewName.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblViewName.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewName.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblViewName.Location = New System.Drawing.Point(6, 28)
        Me.lblViewName.Name = "lblViewName"
        Me.lblViewName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblViewName.Size = New System.Drawing.Size(72, 19)
        Me.lblViewName.TabIndex = 87
        Me.lblViewName.Text = "View Name"
        Me.lblViewName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btnGetFromACAD
        '
        Me.btnGetFromACAD.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetFromACAD.Location = New System.Drawing.Point(228, 275)
        Me.btnGetFromACAD.Name = "btnGetFromACAD"
        Me.btnGetFromACAD.Size = New System.Drawing.Size(144, 26)
        Me.btnGetFromACAD.TabIndex = 86
        Me.btnGetFromACAD.Text = "Get from ACAD"
        Me.btnGetFromACAD.UseVisualStyleBackColor = True
        '
        'lstViewGroupList
        '
        Me.lstViewGroupList.BackColor = System.Drawing.SystemColors.Window
        Me.lstViewGroupList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstViewGroupList.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstViewGroupList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstViewGroupList.ItemHeight = 15
        Me.lstViewGroupList.Location = New System.Drawing.Point(11, 55)
        Me.lstViewGroupList.Name = "lstViewGroupList"
        Me.lstViewGroupList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstViewGroupList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstViewGroupList.Size = New System.Drawing.Size(205, 214)
        Me.lstViewGroupList.TabIndex = 85
        '
        'txtViewSize
        '
        Me.txtViewSize.AcceptsReturn = True
        Me.txtViewSize.BackColor = System.Drawing.SystemColors.Window
        Me.txtViewSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtViewSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtViewSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtViewSize.Location = New System.Drawing.Point(299, 248)
        Me.txtViewSize.MaxLength = 0
        Me.txtViewSize.Name = "txtViewSize"
        Me.txtViewSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtViewSize.Size = New System.Drawing.Size(72, 21)
        Me.txtViewSize.TabIndex = 79
        '
        'txtTargetZ
        '
        Me.txtTargetZ.AcceptsReturn = True
        Me.txtTargetZ.BackColor = System.Drawing.SystemColors.Window
        Me.txtTargetZ.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTargetZ.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargetZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTargetZ.Location = New System.Drawing.Point(299, 194)
        Me.txtTargetZ.MaxLength = 0
        Me.txtTargetZ.Name = "txtTargetZ"
        Me.txtTargetZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTargetZ.Size = New System.Drawing.Size(72, 21)
        Me.txtTargetZ.TabIndex = 79
        '
        'lblViewSize
        '
        Me.lblViewSize.BackColor = System.Drawing.SystemColors.Control
        Me.lblViewSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblViewSize.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblViewSize.Location = New System.Drawing.Point(231, 250)
        Me.lblViewSize.Name = "lblViewSize"
        Me.lblViewSize.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblViewSize.Size = New System.Drawing.Size(62, 19)
        Me.lblViewSize.TabIndex = 73
        Me.lblViewSize.Text = "View Size"
        Me.lblViewSize.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTargetZ
        '
        Me.lblTargetZ.BackColor = System.Drawing.SystemColors.Control
        Me.lblTargetZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTargetZ.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTargetZ.Location = New System.Drawing.Point(241, 196)
        Me.lblTargetZ.Name = "lblTargetZ"
        Me.lblTargetZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTargetZ.Size = New System.Drawing.Size(52, 19)
        Me.lblTargetZ.TabIndex = 73
        Me.lblTargetZ.Text = "Target Z"
        Me.lblTargetZ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCameraZ
        '
        Me.txtCameraZ.AcceptsReturn = True
        Me.txtCameraZ.BackColor = System.Drawing.SystemColors.Window
        Me.txtCameraZ.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCameraZ.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCameraZ.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCameraZ.Location = New System.Drawing.Point(299, 111)
        Me.txtCameraZ.MaxLength = 0
        Me.txtCameraZ.Name = "txtCameraZ"
        Me.txtCameraZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCameraZ.Size = New System.Drawing.Size(72, 21)
        Me.txtCameraZ.TabIndex = 80
        '
        'txtViewTwist
        '
        Me.txtViewTwist.AcceptsReturn = True
        Me.txtViewTwist.BackColor = System.Drawing.SystemColors.Window
        Me.txtViewTwist.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtViewTwist.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtViewTwist.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtViewTwist.Location = New System.Drawing.Point(299, 221)
        Me.txtViewTwist.MaxLength = 0
        Me.txtViewTwist.Name = "txtViewTwist"
        Me.txtViewTwist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtViewTwist.Size = New System.Drawing.Size(72, 21)
        Me.txtViewTwist.TabIndex = 81
        '
        'txtTargetY
        '
        Me.txtTargetY.AcceptsReturn = True
        Me.txtTargetY.BackColor = System.Drawing.SystemColors.Window
        Me.txtTargetY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTargetY.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargetY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTargetY.Location = New System.Drawing.Point(299, 167)
        Me.txtTargetY.MaxLength = 0
        Me.txtTargetY.Name = "txtTargetY"
        Me.txtTargetY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTargetY.Size = New System.Drawing.Size(72, 21)
        Me.txtTargetY.TabIndex = 81
        '
        'lblViewTwist
        '
        Me.lblViewTwist.BackColor = System.Drawing.SystemColors.Control
        Me.lblViewTwist.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblViewTwist.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewTwist.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblViewTwist.Location = New System.Drawing.Point(225, 223)
        Me.lblViewTwist.Name = "lblViewTwist"
        Me.lblViewTwist.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblViewTwist.Size = New System.Drawing.Size(68, 19)
        Me.lblViewTwist.TabIndex = 75
        Me.lblViewTwist.Text = "View Twist"
        Me.lblViewTwist.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblCameraZ
        '
        Me.lblCameraZ.BackColor = System.Drawing.SystemColors.Control
        Me.lblCameraZ.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCameraZ.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCameraZ.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCameraZ.Location = New System.Drawing.Point(227, 113)
        Me.lblCameraZ.Name = "lblCameraZ"
        Me.lblCameraZ.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCameraZ.Size = New System.Drawing.Size(66, 17)
        Me.lblCameraZ.TabIndex = 74
        Me.lblCameraZ.Text = "Camera Z"
        Me.lblCameraZ.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTargetY
        '
        Me.lblTargetY.BackColor = System.Drawing.SystemColors.Control
        Me.lblTargetY.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTargetY.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetY.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTargetY.Location = New System.Drawing.Point(241, 169)
        Me.lblTargetY.Name = "lblTargetY"
        Me.lblTargetY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTargetY.Size = New System.Drawing.Size(52, 19)
        Me.lblTargetY.TabIndex = 75
        Me.lblTargetY.Text = "Target Y"
        Me.lblTargetY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCameraY
        '
        Me.txtCameraY.AcceptsReturn = True
        Me.txtCameraY.BackColor = System.Drawing.SystemColors.Window
        Me.txtCameraY.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCameraY.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCameraY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCameraY.Location = New System.Drawing.Point(299, 84)
        Me.txtCameraY.MaxLength = 0
        Me.txtCameraY.Name = "txtCameraY"
        Me.txtCameraY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCameraY.Size = New System.Drawing.Size(72, 21)
        Me.txtCameraY.TabIndex = 82
        '
        'txtTargetX
        '
        Me.txtTargetX.AcceptsReturn = True
        Me.txtTargetX.BackColor = System.Drawing.SystemColors.Window
        Me.txtTargetX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTargetX.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTargetX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTargetX.Location = New System.Drawing.Point(299, 140)
        Me.txtTargetX.MaxLength = 0
        Me.txtTargetX.Name = "txtTargetX"
        Me.txtTargetX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtTargetX.Size = New System.Drawing.Size(72, 21)
        Me.txtTargetX.TabIndex = 83
        '
        'lblCameraY
        '
        Me.lblCameraY.BackColor = System.Drawing.SystemColors.Control
        Me.lblCameraY.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCameraY.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCameraY.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCameraY.Location = New System.Drawing.Point(227, 86)
        Me.lblCameraY.Name = "lblCameraY"
        Me.lblCameraY.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCameraY.Size = New System.Drawing.Size(66, 17)
        Me.lblCameraY.TabIndex = 76
        Me.lblCameraY.Text = "Camera Y"
        Me.lblCameraY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTargetX
        '
        Me.lblTargetX.BackColor = System.Drawing.SystemColors.Control
        Me.lblTargetX.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTargetX.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTargetX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTargetX.Location = New System.Drawing.Point(241, 142)
        Me.lblTargetX.Name = "lblTargetX"
        Me.lblTargetX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTargetX.Size = New System.Drawing.Size(52, 19)
        Me.lblTargetX.TabIndex = 77
        Me.lblTargetX.Text = "Target X"
        Me.lblTargetX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtCameraX
        '
        Me.txtCameraX.AcceptsReturn = True
        Me.txtCameraX.BackColor = System.Drawing.SystemColors.Window
        Me.txtCameraX.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCameraX.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCameraX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCameraX.Location = New System.Drawing.Point(299, 57)
        Me.txtCameraX.MaxLength = 0
        Me.txtCameraX.Name = "txtCameraX"
        Me.txtCameraX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCameraX.Size = New System.Drawing.Size(72, 21)
        Me.txtCameraX.TabIndex = 84
        '
        'lblCameraX
        '
        Me.lblCameraX.BackColor = System.Drawing.SystemColors.Control
        Me.lblCameraX.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCameraX.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCameraX.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCameraX.Location = New System.Drawing.Point(227, 59)
        Me.lblCameraX.Name = "lblCameraX"
        Me.lblCameraX.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCameraX.Size = New System.Drawing.Size(66, 17)
        Me.lblCameraX.TabIndex = 78
        Me.lblCameraX.Text = "Camera X"
        Me.lblCameraX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lstViewList
        '
        Me.lstViewList.BackColor = System.Drawing.SystemColors.Window
        Me.lstViewList.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstViewList.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstViewList.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstViewList.ItemHeight = 15
        Me.lstViewList.Location = New System.Drawing.Point(579, 23)
        Me.lstViewList.Name = "lstViewList"
        Me.lstViewList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstViewList.Size = New System.Drawing.Size(145, 364)
        Me.lstViewList.TabIndex = 74
        '
        'lblGroupViews
        '
        Me.lblGroupViews.BackColor = System.Drawing.SystemColors.Control
        Me.lblGroupViews.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblGroupViews.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblGroupViews.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblGroupViews.Location = New System.Drawing.Point(579, 4)
        Me.lblGroupViews.Name = "lblGroupViews"
        Me.lblGroupViews.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblGroupViews.Size = New System.Drawing.Size(145, 17)
        Me.lblGroupViews.TabIndex = 88
        Me.lblGroupViews.Text = "Group Views"
        Me.lblGroupViews.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'btnAddGroupView
        '
        Me.btnAddGroupView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddGroupView.Location = New System.Drawing.Point(578, 389)
        Me.btnAddGroupView.Name = "btnAddGroupView"
        Me.btnAddGroupView.Size = New System.Drawing.Size(46, 26)
        Me.btnAddGroupView.TabIndex = 89
        Me.btnAddGroupView.Text = "Add"
        Me.btnAddGroupView.UseVisualStyleBackColor = True
        '
        'btnDeleteGroupView
        '
        Me.btnDeleteGroupView.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDeleteGroupView.Location = New System.Drawing.Point(628, 389)
        Me.btnDeleteGroupView.Name = "btnDeleteGroupView"
        Me.btnDeleteGroupView.Size = New System.Drawing.Size(46, 26)
        Me.btnDeleteGroupView.TabIndex = 89
        Me.btnDeleteGroupView.Text = "Delete"
        Me.btnDeleteGroupView.UseVisualStyleBackColor = True
        '
        'chkOutputToPPT
        '
        Me.chkOutputToPPT.Location = New System.Drawing.Point(104, 78)
        Me.chkOutputToPPT.Name = "chkOutputToPPT"
        Me.chkOutputToPPT.Size = New System.Drawing.Size(143, 19)
        Me.chkOutputToPPT.TabIndex = 90
        Me.chkOutputToPPT.Text = "Output to PowerPoint"
        '
        'chkOutputToXL
        '
        Me.chkOutputToXL.Location = New System.Drawing.Point(245, 78)
        Me.chkOutputToXL.Name = "chkOutputToXL"
        Me.chkOutputToXL.Size = New System.Drawing.Size(129, 19)
        Me.chkOutputToXL.TabIndex = 90
        Me.chkOutputToXL.Text = "Output to Excel"
        '
        'btnShow
        '
        Me.btnShow.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnShow.Location = New System.Drawing.Point(678, 389)
        Me.btnShow.Name = "btnShow"
        Me.btnShow.Size = New System.Drawing.Size(46, 26)
        Me.btnShow.TabIndex = 89
        Me.btnShow.Text = "Show"
        Me.btnShow.UseVisualStyleBackColor = True
        '
        'txtFilter
        '
        Me.txtFilter.AcceptsReturn = True
        Me.txtFilter.BackColor = System.Drawing.SystemColors.Window
        Me.txtFilter.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFilter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFilter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFilter.Location = New System.Drawing.Point(50, 389)
        Me.txtFilter.MaxLength = 0
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFilter.Size = New System.Drawing.Size(134, 21)
        Me.txtFilter.TabIndex = 92
        '
        'lblFilter
        '
        Me.lblFilter.BackColor = System.Drawing.SystemColors.Control
        Me.lblFilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFilter.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFilter.Location = New System.Drawing.Point(16, 390)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFilter.Size = New System.Drawing.Size(36, 19)
        Me.lblFilter.TabIndex = 91
        Me.lblFilter.Text = "Filter"
        Me.lblFilter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnDwgFilename
        '
        Me.btnDwgFilename.BackColor = System.Drawing.SystemColors.Control
        Me.btnDwgFilename.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnDwgFilename.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnDwgFilename.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnDwgFilename.Image = CType(resources.GetObject("btnDwgFilename.Image"), System.Drawing.Image)
        Me.btnDwgFilename.Location = New System.Drawing.Point(543, 50)
        Me.btnDwgFilename.Name = "btnDwgFilename"
        Me.btnDwgFilename.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.btnDwgFilename.Size = New System.Drawing.Size(25, 22)
        Me.btnDwgFilename.TabIndex = 93
        Me.btnDwgFilename.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btnDwgFilename.UseVisualStyleBackColor = False
        '
        'chkOutputToPNGs
        '
        Me.chkOutputToPNGs.Location = New System.Drawing.Point(354, 78)
        Me.chkOutputToPNGs.Name = "chkOutputToPNGs"
        Me.chkOutputToPNGs.Size = New System.Drawing.Size(129, 19)
        Me.chkOutputToPNGs.TabIndex = 90
        Me.chkOutputToPNGs.Text = "Output to PNGs"
        '
        'tarpGroupAlbum_Properties
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(733, 420)
        Me.Controls.Add(Me.btnDwgFilename)
        Me.Controls.Add(Me.txtFilter)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.chkOutputToPNGs)
        Me.Controls.Add(Me.chkOutputToXL)
        Me.Controls.Add(Me.chkOutputToPPT)
        Me.Controls.Add(Me.btnDeleteGroupView)
        Me.Controls.Add(Me.btnShow)
        Me.Controls.Add(Me.btnAddGroupView)
        Me.Controls.Add(Me.lblGroupViews)
        Me.Controls.Add(Me.lstViewList)
        Me.Controls.Add(Me.grpCurGroupView)
        Me.Controls.Add(Me.txtDwgFilename)
        Me.Controls.Add(Me.lblDwgFilename)
        Me.Controls.Add(Me.txtAlbumName)
        Me.Controls.Add(Me.lblAlbumName)
        Me.Controls.Add(Me.lstAvailableGroupList)
        Me.Controls.Add(Me.lblAvailableGroupList)
        Me.Name = "tarpGroupAlbum_Properties"
        Me.Text = "tarpGroupAlbum"
        Me.grpCurGroupView.ResumeLayout(False)
        Me.grpCurGroupView.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents txtAlbumName As System.Windows.Forms.TextBox
    Public WithEvents lblAlbumName As System.Windows.Forms.Label
    Public WithEvents lstAvailableGroupList As ListBox
    Public WithEvents lblAvailableGroupList As Label
    Public WithEvents txtDwgFilename As System.Windows.Forms.TextBox
    Public WithEvents lblDwgFilename As Label
    Friend WithEvents grpCurGroupView As System.Windows.Forms.GroupBox
    Public WithEvents lstViewGroupList As ListBox
    Public WithEvents txtTargetZ As TextBox
    Public WithEvents lblTargetZ As Label
    Public WithEvents txtCameraZ As TextBox
    Public WithEvents txtTargetY As TextBox
    Public WithEvents lblCameraZ As Label
    Public WithEvents lblTargetY As Label
    Public WithEvents txtCameraY As TextBox
    Public WithEvents txtTargetX As TextBox
    Public WithEvents lblCameraY As Label
    Public WithEvents lblTargetX As Label
    Public WithEvents txtCameraX As TextBox
    Public WithEvents lblCameraX As Label
    Public WithEvents txtViewSize As TextBox
    Public WithEvents lblViewSize As Label
    Public WithEvents txtViewTwist As TextBox
    Public WithEvents lblViewTwist As Label
    Friend WithEvents btnGetFromACAD As Button
    Public WithEvents lstViewList As ListBox
    Public WithEvents lblGroupViews As Label
    Friend WithEvents btnAddGroupView As Button
    Friend WithEvents btnDeleteGroupView As Button
    Public WithEvents txtViewName As TextBox
    Public WithEvents lblViewName As Label
    Friend WithEvents chkOutputToPPT As CheckBox
    Friend WithEvents chkOutputToXL As CheckBox
    Friend WithEvents btnShow As Button
    Public WithEvents txtFilter As TextBox
    Public WithEvents lblFilter As Label
    Public WithEvents btnDwgFilename As Button
    Friend WithEvents FileOpen As OpenFileDialog
    Friend WithEvents btnRemoveGroup As Button
    Friend WithEvents btnAddGroupsToView As Button
    Friend WithEvents chkOutputToPNGs As CheckBox
End Class
End Namespace
