Imports System.Windows.Forms
Namespace TARP
Partial Class tarpRadkManipulation_Properties
    Inherits System.Windows.Forms.Form

    Friend WithEvents SubstitutionFile As TextBox
    Public WithEvents SubstituteSelectFile As System.Windows.Forms.Button
    Friend WithEvents ActionSubstitute As System.Windows.Forms.RadioButton
    Friend Shared CurrentRadk As TARP.tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents RangeI As System.Windows.Forms.TextBox
    Friend WithEvents RangeJ As System.Windows.Forms.TextBox
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents ActionRenumber As System.Windows.Forms.RadioButton
    Friend WithEvents ActionScale As System.Windows.Forms.RadioButton
    Friend WithEvents ActionSum As System.Windows.Forms.RadioButton
    Friend WithEvents ActionListToExcel As System.Windows.Forms.RadioButton
    Friend WithEvents ActionListToFile As System.Windows.Forms.RadioButton
    Friend WithEvents ActionDelete As System.Windows.Forms.RadioButton
    Friend WithEvents ActionRemoveSubmodel As System.Windows.Forms.RadioButton
    Friend WithEvents ActionCommentOut As System.Windows.Forms.RadioButton
    Friend WithEvents ActionFrame As System.Windows.Forms.GroupBox
    Friend WithEvents ScaleFactor As System.Windows.Forms.TextBox
    Friend WithEvents ListSheetName As System.Windows.Forms.TextBox
    Friend WithEvents ListFilename As System.Windows.Forms.TextBox
    Friend WithEvents StartingCondNo As System.Windows.Forms.TextBox
    Friend WithEvents RangeFrame As System.Windows.Forms.GroupBox
    Friend WithEvents FormattingFrame As System.Windows.Forms.GroupBox
    Friend WithEvents ActionList As System.Windows.Forms.ListBox
    Friend WithEvents AddAction As System.Windows.Forms.Button
    Friend WithEvents ModifyAction As System.Windows.Forms.Button
    Friend WithEvents DeleteAction As System.Windows.Forms.Button
    Public WithEvents lblInputRadkFile As System.Windows.Forms.Label
    Public WithEvents InputBrowse As System.Windows.Forms.Button
    Public WithEvents OutputBrowse As System.Windows.Forms.Button
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Public WithEvents InputFile As System.Windows.Forms.TextBox
    Public WithEvents OutputFile As System.Windows.Forms.TextBox
    Public WithEvents InputView As System.Windows.Forms.Button
    Public WithEvents OutputView As System.Windows.Forms.Button
    Friend WithEvents lblNodeJRange As System.Windows.Forms.Label
    Friend WithEvents lblNodeIRange As System.Windows.Forms.Label
    Friend WithEvents ValueWidth As System.Windows.Forms.TextBox
    Friend WithEvents NodeJWidth As System.Windows.Forms.TextBox
    Friend WithEvents NodeIWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblValueWidth As System.Windows.Forms.Label
    Friend WithEvents lblNodeJWidth As System.Windows.Forms.Label
    Friend WithEvents lblNodeIWidth As System.Windows.Forms.Label
    Friend WithEvents lblCondNoWidth As System.Windows.Forms.Label
    Friend WithEvents CondNoWidth As System.Windows.Forms.TextBox
    Public WithEvents lblRadkOutputFile As System.Windows.Forms.Label
    Public WithEvents ListBrowse As System.Windows.Forms.Button
    Friend WithEvents CondDataOnly As System.Windows.Forms.CheckBox
    Friend WithEvents CommentNodeData As System.Windows.Forms.CheckBox
    Friend WithEvents CommentConductorData As System.Windows.Forms.CheckBox
    Friend WithEvents CommentOutLabel As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(tarpRadkManipulation_Properties))
        Me.ActionFrame = New System.Windows.Forms.GroupBox()
        Me.SubstitutionFile = New System.Windows.Forms.TextBox()
        Me.SubstituteSelectFile = New System.Windows.Forms.Button()
        Me.ActionSubstitute = New System.Windows.Forms.RadioButton()
        Me.ScaleFactor = New System.Windows.Forms.TextBox()
        Me.ListSheetName = New System.Windows.Forms.TextBox()
        Me.ListFilename = New System.Windows.Forms.TextBox()
        Me.StartingCondNo = New System.Windows.Forms.TextBox()
        Me.ListBrowse = New System.Windows.Forms.Button()
        Me.ActionRenumber = New System.Windows.Forms.RadioButton()
        Me.ActionScale = New System.Windows.Forms.RadioButton()
        Me.ActionSum = New System.Windows.Forms.RadioButton()
        Me.ActionListToExcel = New System.Windows.Forms.RadioButton()
        Me.ActionListToFile = New System.Windows.Forms.RadioButton()
        Me.ActionDelete = New System.Windows.Forms.RadioButton()
        Me.ActionRemoveSubmodel = New System.Windows.Forms.RadioButton()
        Me.ActionCommentOut = New System.Windows.Forms.RadioButton()
        Me.RangeFrame = New System.Windows.Forms.GroupBox()
        Me.RangeJ = New System.Windows.Forms.TextBox()
        Me.lblNodeJRange = New System.Windows.Forms.Label()
        Me.RangeI = New System.Windows.Forms.TextBox()
        Me.lblNodeIRange = New System.Windows.Forms.Label()
        Me.FormattingFrame = New System.Windows.Forms.GroupBox()
        Me.CommentOutLabel = New System.Windows.Forms.Label()
        Me.CommentConductorData = New System.Windows.Forms.CheckBox()
        Me.CommentNodeData = New System.Windows.Forms.CheckBox()
        Me.CondDataOnly = New System.Windows.Forms.CheckBox()
        Me.ValueWidth = New System.Windows.Forms.TextBox()
        Me.NodeJWidth = New System.Windows.Forms.TextBox()
        Me.NodeIWidth = New System.Windows.Forms.TextBox()
        Me.lblValueWidth = New System.Windows.Forms.Label()
        Me.lblNodeJWidth = New System.Windows.Forms.Label()
        Me.lblNodeIWidth = New System.Windows.Forms.Label()
        Me.lblCondNoWidth = New System.Windows.Forms.Label()
        Me.CondNoWidth = New System.Windows.Forms.TextBox()
        Me.ActionList = New System.Windows.Forms.ListBox()
        Me.AddAction = New System.Windows.Forms.Button()
        Me.ModifyAction = New System.Windows.Forms.Button()
        Me.DeleteAction = New System.Windows.Forms.Button()
        Me.InputFile = New System.Windows.Forms.TextBox()
        Me.InputView = New System.Windows.Forms.Button()
        Me.InputBrowse = New System.Windows.Forms.Button()
        Me.lblInputRadkFile = New System.Windows.Forms.Label()
        Me.OutputFile = New System.Windows.Forms.TextBox()
        Me.OutputView = New System.Windows.Forms.Button()
        Me.OutputBrowse = New System.Windows.Forms.Button()
        Me.lblRadkOutputFile = New System.Windows.Forms.Label()
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ActionFrame.SuspendLayout()
        Me.RangeFrame.SuspendLayout()
        Me.FormattingFrame.SuspendLayout()
        Me.SuspendLayout()
        '
        'ActionFrame
        '
        Me.ActionFrame.Controls.Add(Me.SubstitutionFile)
        Me.ActionFrame.Controls.Add(Me.SubstituteSelectFile)
        Me.ActionFrame.Controls.Add(Me.ActionSubstitute)
        Me.ActionFrame.Controls.Add(Me.ScaleFactor)
        Me.ActionFrame.Controls.Add(Me.ListSheetName)
        Me.ActionFrame.Controls.Add(Me.ListFilename)
        Me.ActionFrame.Controls.Add(Me.StartingCondNo)
        Me.ActionFrame.Controls.Add(Me.ListBrowse)
        Me.ActionFrame.Controls.Add(Me.ActionRenumber)
        Me.ActionFrame.Controls.Add(Me.ActionScale)
        Me.ActionFrame.Controls.Add(Me.ActionSum)
        Me.ActionFrame.Controls.Add(Me.ActionListToExcel)
        Me.ActionFrame.Controls.Add(Me.ActionListToFile)
        Me.ActionFrame.Controls.Add(Me.ActionDelete)
        Me.ActionFrame.Controls.Add(Me.ActionRemoveSubmodel)
        Me.ActionFrame.Controls.Add(Me.ActionCommentOut)
        Me.ActionFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionFrame.Location = New System.Drawing.Point(7, 69)
        Me.ActionFrame.Name = "ActionFrame"
        Me.ActionFrame.Size = New System.Drawing.Size(466, 138)
        Me.ActionFrame.TabIndex = 7
        Me.ActionFrame.TabStop = False
        Me.ActionFrame.Text = "1. What To Do"
        '
        'SubstitutionFile
        '
        Me.SubstitutionFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstitutionFile.Location = New System.Drawing.Point(333, 108)
        Me.SubstitutionFile.Name = "SubstitutionFile"
        Me.SubstitutionFile.Size = New System.Drawing.Size(100, 21)
        Me.SubstitutionFile.TabIndex = 82
        '
        'SubstituteSelectFile
        '
        Me.SubstituteSelectFile.BackColor = System.Drawing.SystemColors.Control
        Me.SubstituteSelectFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.SubstituteSelectFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubstituteSelectFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SubstituteSelectFile.Image = CType(resources.GetObject("SubstituteSelectFile.Image"), System.Drawing.Image)
        Me.SubstituteSelectFile.Location = New System.Drawing.Point(435, 108)
        Me.SubstituteSelectFile.Name = "SubstituteSelectFile"
        Me.SubstituteSelectFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SubstituteSelectFile.Size = New System.Drawing.Size(25, 23)
        Me.SubstituteSelectFile.TabIndex = 81
        Me.SubstituteSelectFile.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.SubstituteSelectFile.UseVisualStyleBackColor = False
        '
        'ActionSubstitute
        '
        Me.ActionSubstitute.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionSubstitute.Location = New System.Drawing.Point(173, 111)
        Me.ActionSubstitute.Name = "ActionSubstitute"
        Me.ActionSubstitute.Size = New System.Drawing.Size(167, 21)
        Me.ActionSubstitute.TabIndex = 80
        Me.ActionSubstitute.Text = "Substitute Node Nos..."
        '
        'ScaleFactor
        '
        Me.ScaleFactor.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ScaleFactor.Location = New System.Drawing.Point(333, 66)
        Me.ScaleFactor.Name = "ScaleFactor"
        Me.ScaleFactor.Size = New System.Drawing.Size(100, 21)
        Me.ScaleFactor.TabIndex = 79
        Me.ScaleFactor.Text = "1.0"
        '
        'ListSheetName
        '
        Me.ListSheetName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListSheetName.Location = New System.Drawing.Point(333, 45)
        Me.ListSheetName.Name = "ListSheetName"
        Me.ListSheetName.Size = New System.Drawing.Size(100, 21)
        Me.ListSheetName.TabIndex = 78
        '
        'ListFilename
        '
        Me.ListFilename.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListFilename.Location = New System.Drawing.Point(333, 24)
        Me.ListFilename.Name = "ListFilename"
        Me.ListFilename.Size = New System.Drawing.Size(100, 21)
        Me.ListFilename.TabIndex = 77
        '
        'StartingCondNo
        '
        Me.StartingCondNo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.StartingCondNo.Location = New System.Drawing.Point(333, 87)
        Me.StartingCondNo.Name = "StartingCondNo"
        Me.StartingCondNo.Size = New System.Drawing.Size(100, 21)
        Me.StartingCondNo.TabIndex = 76
        Me.StartingCondNo.Text = "1"
        '
        'ListBrowse
        '
        Me.ListBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.ListBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.ListBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ListBrowse.Image = CType(resources.GetObject("ListBrowse.Image"), System.Drawing.Image)
        Me.ListBrowse.Location = New System.Drawing.Point(435, 24)
        Me.ListBrowse.Name = "ListBrowse"
        Me.ListBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ListBrowse.Size = New System.Drawing.Size(25, 23)
        Me.ListBrowse.TabIndex = 75
        Me.ListBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ListBrowse.UseVisualStyleBackColor = False
        '
        'ActionRenumber
        '
        Me.ActionRenumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionRenumber.Location = New System.Drawing.Point(173, 90)
        Me.ActionRenumber.Name = "ActionRenumber"
        Me.ActionRenumber.Size = New System.Drawing.Size(167, 21)
        Me.ActionRenumber.TabIndex = 14
        Me.ActionRenumber.Text = "Renumber starting with.."
        '
        'ActionScale
        '
        Me.ActionScale.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionScale.Location = New System.Drawing.Point(173, 69)
        Me.ActionScale.Name = "ActionScale"
        Me.ActionScale.Size = New System.Drawing.Size(167, 21)
        Me.ActionScale.TabIndex = 13
        Me.ActionScale.Text = "Scale by.."
        '
        'ActionSum
        '
        Me.ActionSum.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionSum.Location = New System.Drawing.Point(13, 90)
        Me.ActionSum.Name = "ActionSum"
        Me.ActionSum.Size = New System.Drawing.Size(134, 21)
        Me.ActionSum.TabIndex = 12
        Me.ActionSum.Text = "Sum"
        '
        'ActionListToExcel
        '
        Me.ActionListToExcel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionListToExcel.Location = New System.Drawing.Point(173, 49)
        Me.ActionListToExcel.Name = "ActionListToExcel"
        Me.ActionListToExcel.Size = New System.Drawing.Size(167, 20)
        Me.ActionListToExcel.TabIndex = 11
        Me.ActionListToExcel.Text = "List to Excel Sheet.."
        '
        'ActionListToFile
        '
        Me.ActionListToFile.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionListToFile.Location = New System.Drawing.Point(173, 28)
        Me.ActionListToFile.Name = "ActionListToFile"
        Me.ActionListToFile.Size = New System.Drawing.Size(167, 21)
        Me.ActionListToFile.TabIndex = 10
        Me.ActionListToFile.Text = "List to File.."
        '
        'ActionDelete
        '
        Me.ActionDelete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionDelete.Location = New System.Drawing.Point(13, 69)
        Me.ActionDelete.Name = "ActionDelete"
        Me.ActionDelete.Size = New System.Drawing.Size(134, 21)
        Me.ActionDelete.TabIndex = 9
        Me.ActionDelete.Text = "Delete"
        '
        'ActionRemoveSubmodel
        '
        Me.ActionRemoveSubmodel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionRemoveSubmodel.Location = New System.Drawing.Point(13, 28)
        Me.ActionRemoveSubmodel.Name = "ActionRemoveSubmodel"
        Me.ActionRemoveSubmodel.Size = New System.Drawing.Size(134, 21)
        Me.ActionRemoveSubmodel.TabIndex = 7
        Me.ActionRemoveSubmodel.Text = "Remove Submodel"
        '
        'ActionCommentOut
        '
        Me.ActionCommentOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionCommentOut.Location = New System.Drawing.Point(13, 49)
        Me.ActionCommentOut.Name = "ActionCommentOut"
        Me.ActionCommentOut.Size = New System.Drawing.Size(134, 20)
        Me.ActionCommentOut.TabIndex = 8
        Me.ActionCommentOut.Text = "Comment Out"
        '
        'RangeFrame
        '
        Me.RangeFrame.Controls.Add(Me.RangeJ)
        Me.RangeFrame.Controls.Add(Me.lblNodeJRange)
        Me.RangeFrame.Controls.Add(Me.RangeI)
        Me.RangeFrame.Controls.Add(Me.lblNodeIRange)
        Me.RangeFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RangeFrame.Location = New System.Drawing.Point(7, 213)
        Me.RangeFrame.Name = "RangeFrame"
        Me.RangeFrame.Size = New System.Drawing.Size(466, 76)
        Me.RangeFrame.TabIndex = 20
        Me.RangeFrame.TabStop = False
        Me.RangeFrame.Text = "2. Conductors on which to Act"
        '
        'RangeJ
        '
        Me.RangeJ.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RangeJ.Location = New System.Drawing.Point(240, 42)
        Me.RangeJ.Name = "RangeJ"
        Me.RangeJ.Size = New System.Drawing.Size(213, 21)
        Me.RangeJ.TabIndex = 14
        Me.RangeJ.Text = "*"
        '
        'lblNodeJRange
        '
        Me.lblNodeJRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeJRange.Location = New System.Drawing.Point(240, 21)
        Me.lblNodeJRange.Name = "lblNodeJRange"
        Me.lblNodeJRange.Size = New System.Drawing.Size(213, 21)
        Me.lblNodeJRange.TabIndex = 13
        Me.lblNodeJRange.Text = "And Node j/i is in:"
        '
        'RangeI
        '
        Me.RangeI.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RangeI.Location = New System.Drawing.Point(13, 42)
        Me.RangeI.Name = "RangeI"
        Me.RangeI.Size = New System.Drawing.Size(214, 21)
        Me.RangeI.TabIndex = 12
        Me.RangeI.Text = "*"
        '
        'lblNodeIRange
        '
        Me.lblNodeIRange.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeIRange.Location = New System.Drawing.Point(13, 21)
        Me.lblNodeIRange.Name = "lblNodeIRange"
        Me.lblNodeIRange.Size = New System.Drawing.Size(214, 21)
        Me.lblNodeIRange.TabIndex = 11
        Me.lblNodeIRange.Text = "On Conductors where Node i/j is in:"
        '
        'FormattingFrame
        '
        Me.FormattingFrame.Controls.Add(Me.CommentOutLabel)
        Me.FormattingFrame.Controls.Add(Me.CommentConductorData)
        Me.FormattingFrame.Controls.Add(Me.CommentNodeData)
        Me.FormattingFrame.Controls.Add(Me.CondDataOnly)
        Me.FormattingFrame.Controls.Add(Me.ValueWidth)
        Me.FormattingFrame.Controls.Add(Me.NodeJWidth)
        Me.FormattingFrame.Controls.Add(Me.NodeIWidth)
        Me.FormattingFrame.Controls.Add(Me.lblValueWidth)
        Me.FormattingFrame.Controls.Add(Me.lblNodeJWidth)
        Me.FormattingFrame.Controls.Add(Me.lblNodeIWidth)
        Me.FormattingFrame.Controls.Add(Me.lblCondNoWidth)
        Me.FormattingFrame.Controls.Add(Me.CondNoWidth)
        Me.FormattingFrame.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormattingFrame.Location = New System.Drawing.Point(7, 455)
        Me.FormattingFrame.Name = "FormattingFrame"
        Me.FormattingFrame.Size = New System.Drawing.Size(466, 95)
        Me.FormattingFrame.TabIndex = 21
        Me.FormattingFrame.TabStop = False
        Me.FormattingFrame.Text = "3. Formatting Options"
        '
        'CommentOutLabel
        '
        Me.CommentOutLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommentOutLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CommentOutLabel.Location = New System.Drawing.Point(280, 21)
        Me.CommentOutLabel.Name = "CommentOutLabel"
        Me.CommentOutLabel.Size = New System.Drawing.Size(167, 21)
        Me.CommentOutLabel.TabIndex = 31
        Me.CommentOutLabel.Text = "Comment Out HEADER.."
        Me.CommentOutLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CommentConductorData
        '
        Me.CommentConductorData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommentConductorData.Location = New System.Drawing.Point(293, 62)
        Me.CommentConductorData.Name = "CommentConductorData"
        Me.CommentConductorData.Size = New System.Drawing.Size(154, 21)
        Me.CommentConductorData.TabIndex = 30
        Me.CommentConductorData.Text = "..CONDUCTOR DATA"
        '
        'CommentNodeData
        '
        Me.CommentNodeData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommentNodeData.Location = New System.Drawing.Point(293, 42)
        Me.CommentNodeData.Name = "CommentNodeData"
        Me.CommentNodeData.Size = New System.Drawing.Size(154, 20)
        Me.CommentNodeData.TabIndex = 29
        Me.CommentNodeData.Text = "..NODE DATA"
        '
        'CondDataOnly
        '
        Me.CondDataOnly.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CondDataOnly.Location = New System.Drawing.Point(13, 69)
        Me.CondDataOnly.Name = "CondDataOnly"
        Me.CondDataOnly.Size = New System.Drawing.Size(234, 21)
        Me.CondDataOnly.TabIndex = 28
        Me.CondDataOnly.Text = "Only output CONDUCTOR DATA"
        '
        'ValueWidth
        '
        Me.ValueWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ValueWidth.Location = New System.Drawing.Point(193, 42)
        Me.ValueWidth.Name = "ValueWidth"
        Me.ValueWidth.Size = New System.Drawing.Size(60, 21)
        Me.ValueWidth.TabIndex = 27
        Me.ValueWidth.Text = "20"
        Me.ValueWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NodeJWidth
        '
        Me.NodeJWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeJWidth.Location = New System.Drawing.Point(133, 42)
        Me.NodeJWidth.Name = "NodeJWidth"
        Me.NodeJWidth.Size = New System.Drawing.Size(60, 21)
        Me.NodeJWidth.TabIndex = 26
        Me.NodeJWidth.Text = "20"
        Me.NodeJWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'NodeIWidth
        '
        Me.NodeIWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NodeIWidth.Location = New System.Drawing.Point(73, 42)
        Me.NodeIWidth.Name = "NodeIWidth"
        Me.NodeIWidth.Size = New System.Drawing.Size(60, 21)
        Me.NodeIWidth.TabIndex = 25
        Me.NodeIWidth.Text = "20"
        Me.NodeIWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblValueWidth
        '
        Me.lblValueWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblValueWidth.Location = New System.Drawing.Point(193, 21)
        Me.lblValueWidth.Name = "lblValueWidth"
        Me.lblValueWidth.Size = New System.Drawing.Size(60, 21)
        Me.lblValueWidth.TabIndex = 24
        Me.lblValueWidth.Text = "Value"
        Me.lblValueWidth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNodeJWidth
        '
        Me.lblNodeJWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeJWidth.Location = New System.Drawing.Point(133, 21)
        Me.lblNodeJWidth.Name = "lblNodeJWidth"
        Me.lblNodeJWidth.Size = New System.Drawing.Size(60, 21)
        Me.lblNodeJWidth.TabIndex = 23
        Me.lblNodeJWidth.Text = "Node J"
        Me.lblNodeJWidth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblNodeIWidth
        '
        Me.lblNodeIWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNodeIWidth.Location = New System.Drawing.Point(73, 21)
        Me.lblNodeIWidth.Name = "lblNodeIWidth"
        Me.lblNodeIWidth.Size = New System.Drawing.Size(60, 21)
        Me.lblNodeIWidth.TabIndex = 22
        Me.lblNodeIWidth.Text = "Node I"
        Me.lblNodeIWidth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblCondNoWidth
        '
        Me.lblCondNoWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCondNoWidth.Location = New System.Drawing.Point(13, 21)
        Me.lblCondNoWidth.Name = "lblCondNoWidth"
        Me.lblCondNoWidth.Size = New System.Drawing.Size(60, 21)
        Me.lblCondNoWidth.TabIndex = 21
        Me.lblCondNoWidth.Text = "CondNo"
        Me.lblCondNoWidth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CondNoWidth
        '
        Me.CondNoWidth.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CondNoWidth.Location = New System.Drawing.Point(13, 42)
        Me.CondNoWidth.Name = "CondNoWidth"
        Me.CondNoWidth.Size = New System.Drawing.Size(60, 21)
        Me.CondNoWidth.TabIndex = 20
        Me.CondNoWidth.Text = "20"
        Me.CondNoWidth.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ActionList
        '
        Me.ActionList.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ActionList.HorizontalScrollbar = True
        Me.ActionList.ItemHeight = 15
        Me.ActionList.Location = New System.Drawing.Point(7, 324)
        Me.ActionList.Name = "ActionList"
        Me.ActionList.Size = New System.Drawing.Size(466, 124)
        Me.ActionList.TabIndex = 22
        '
        'AddAction
        '
        Me.AddAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.AddAction.Location = New System.Drawing.Point(153, 296)
        Me.AddAction.Name = "AddAction"
        Me.AddAction.Size = New System.Drawing.Size(60, 21)
        Me.AddAction.TabIndex = 23
        Me.AddAction.Text = "Add"
        '
        'ModifyAction
        '
        Me.ModifyAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ModifyAction.Location = New System.Drawing.Point(220, 296)
        Me.ModifyAction.Name = "ModifyAction"
        Me.ModifyAction.Size = New System.Drawing.Size(60, 21)
        Me.ModifyAction.TabIndex = 24
        Me.ModifyAction.Text = "Modify"
        '
        'DeleteAction
        '
        Me.DeleteAction.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DeleteAction.Location = New System.Drawing.Point(287, 296)
        Me.DeleteAction.Name = "DeleteAction"
        Me.DeleteAction.Size = New System.Drawing.Size(60, 21)
        Me.DeleteAction.TabIndex = 25
        Me.DeleteAction.Text = "Delete"
        '
        'InputFile
        '
        Me.InputFile.AcceptsReturn = True
        Me.InputFile.BackColor = System.Drawing.SystemColors.Window
        Me.InputFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InputFile.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InputFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InputFile.Location = New System.Drawing.Point(93, 10)
        Me.InputFile.MaxLength = 0
        Me.InputFile.Name = "InputFile"
        Me.InputFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InputFile.Size = New System.Drawing.Size(327, 22)
        Me.InputFile.TabIndex = 28
        Me.InputFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InputView
        '
        Me.InputView.BackColor = System.Drawing.SystemColors.Control
        Me.InputView.Cursor = System.Windows.Forms.Cursors.Default
        Me.InputView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InputView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InputView.Image = CType(resources.GetObject("InputView.Image"), System.Drawing.Image)
        Me.InputView.Location = New System.Drawing.Point(447, 10)
        Me.InputView.Name = "InputView"
        Me.InputView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InputView.Size = New System.Drawing.Size(25, 22)
        Me.InputView.TabIndex = 27
        Me.InputView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.InputView.UseVisualStyleBackColor = False
        '
        'InputBrowse
        '
        Me.InputBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.InputBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.InputBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.InputBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.InputBrowse.Image = CType(resources.GetObject("InputBrowse.Image"), System.Drawing.Image)
        Me.InputBrowse.Location = New System.Drawing.Point(420, 10)
        Me.InputBrowse.Name = "InputBrowse"
        Me.InputBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InputBrowse.Size = New System.Drawing.Size(25, 22)
        Me.InputBrowse.TabIndex = 26
        Me.InputBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.InputBrowse.UseVisualStyleBackColor = False
        '
        'lblInputRadkFile
        '
        Me.lblInputRadkFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblInputRadkFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblInputRadkFile.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInputRadkFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblInputRadkFile.Location = New System.Drawing.Point(7, 14)
        Me.lblInputRadkFile.Name = "lblInputRadkFile"
        Me.lblInputRadkFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblInputRadkFile.Size = New System.Drawing.Size(73, 18)
        Me.lblInputRadkFile.TabIndex = 29
        Me.lblInputRadkFile.Text = "Radk Input"
        '
        'OutputFile
        '
        Me.OutputFile.AcceptsReturn = True
        Me.OutputFile.BackColor = System.Drawing.SystemColors.Window
        Me.OutputFile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OutputFile.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputFile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OutputFile.Location = New System.Drawing.Point(93, 37)
        Me.OutputFile.MaxLength = 0
        Me.OutputFile.Name = "OutputFile"
        Me.OutputFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputFile.Size = New System.Drawing.Size(327, 22)
        Me.OutputFile.TabIndex = 32
        Me.OutputFile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OutputView
        '
        Me.OutputView.BackColor = System.Drawing.SystemColors.Control
        Me.OutputView.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutputView.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutputView.Image = CType(resources.GetObject("OutputView.Image"), System.Drawing.Image)
        Me.OutputView.Location = New System.Drawing.Point(447, 37)
        Me.OutputView.Name = "OutputView"
        Me.OutputView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputView.Size = New System.Drawing.Size(25, 23)
        Me.OutputView.TabIndex = 31
        Me.OutputView.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.OutputView.UseVisualStyleBackColor = False
        '
        'OutputBrowse
        '
        Me.OutputBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.OutputBrowse.Cursor = System.Windows.Forms.Cursors.Default
        Me.OutputBrowse.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OutputBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OutputBrowse.Image = CType(resources.GetObject("OutputBrowse.Image"), System.Drawing.Image)
        Me.OutputBrowse.Location = New System.Drawing.Point(420, 37)
        Me.OutputBrowse.Name = "OutputBrowse"
        Me.OutputBrowse.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OutputBrowse.Size = New System.Drawing.Size(25, 23)
        Me.OutputBrowse.TabIndex = 30
        Me.OutputBrowse.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.OutputBrowse.UseVisualStyleBackColor = False
        '
        'lblRadkOutputFile
        '
        Me.lblRadkOutputFile.BackColor = System.Drawing.SystemColors.Control
        Me.lblRadkOutputFile.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRadkOutputFile.Font = New System.Drawing.Font("Arial", 9.6!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRadkOutputFile.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRadkOutputFile.Location = New System.Drawing.Point(7, 42)
        Me.lblRadkOutputFile.Name = "lblRadkOutputFile"
        Me.lblRadkOutputFile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRadkOutputFile.Size = New System.Drawing.Size(86, 18)
        Me.lblRadkOutputFile.TabIndex = 33
        Me.lblRadkOutputFile.Text = "Radk Output"
        '
        'tarpRadkManipulation_Properties
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(575, 617)
        Me.Controls.Add(Me.OutputFile)
        Me.Controls.Add(Me.InputFile)
        Me.Controls.Add(Me.OutputView)
        Me.Controls.Add(Me.OutputBrowse)
        Me.Controls.Add(Me.lblRadkOutputFile)
        Me.Controls.Add(Me.InputView)
        Me.Controls.Add(Me.InputBrowse)
        Me.Controls.Add(Me.lblInputRadkFile)
        Me.Controls.Add(Me.DeleteAction)
        Me.Controls.Add(Me.ModifyAction)
        Me.Controls.Add(Me.AddAction)
        Me.Controls.Add(Me.ActionList)
        Me.Controls.Add(Me.FormattingFrame)
        Me.Controls.Add(Me.RangeFrame)
        Me.Controls.Add(Me.ActionFrame)
        Me.Name = "tarpRadkManipulation_Properties"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "tarpRadkManipulation_Properties"
        Me.ActionFrame.ResumeLayout(False)
        Me.ActionFrame.PerformLayout()
        Me.RangeFrame.ResumeLayout(False)
        Me.RangeFrame.PerformLayout()
        Me.FormattingFrame.ResumeLayout(False)
        Me.FormattingFrame.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
