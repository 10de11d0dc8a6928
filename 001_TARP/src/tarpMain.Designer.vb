Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class tarpMain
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
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents FileMenu As System.Windows.Forms.MenuItem
    Friend WithEvents FileNew As System.Windows.Forms.MenuItem
    Friend WithEvents FileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents FileSave As System.Windows.Forms.MenuItem
    Friend WithEvents FileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents FileSep As System.Windows.Forms.MenuItem
    Friend WithEvents FileExit As System.Windows.Forms.MenuItem
    Friend WithEvents AddMenu As System.Windows.Forms.MenuItem
    Friend WithEvents AddDataSetItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddDerivedDataSetItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddMinMaxDataSetItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddUserDataSetItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddGroupItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddGroupAlbumItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddPlotItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddDynamicPlotItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddStripChartItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddTableItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddGraphicalTableItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddRadkManipulationItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddRadkCompareItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddBinaryHeatMapItem As System.Windows.Forms.MenuItem
    Friend WithEvents AddStaticHeatMapItem As System.Windows.Forms.MenuItem
    Friend WithEvents RunMenu As System.Windows.Forms.MenuItem
    Friend WithEvents ExcelOutput As System.Windows.Forms.MenuItem
    Friend WithEvents CheckDefinitionsItem As System.Windows.Forms.MenuItem
    Friend WithEvents MakeWorkbookItem As System.Windows.Forms.MenuItem
    Friend WithEvents ToolsMenu As System.Windows.Forms.MenuItem
    Friend WithEvents OpenCOVeR As System.Windows.Forms.MenuItem
    Friend WithEvents OpenSPREAD As System.Windows.Forms.MenuItem
    Friend WithEvents OpenWeightingFunction As System.Windows.Forms.MenuItem
    Friend WithEvents Session_Tree As System.Windows.Forms.TreeView
    Friend WithEvents SheetNameLabel As System.Windows.Forms.Label
    Friend WithEvents UserSheetName As System.Windows.Forms.TextBox
    Friend WithEvents ExcelOutputLabel As System.Windows.Forms.Label
    Friend WithEvents ExcelOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents ExcelOutputBrowse As System.Windows.Forms.Button
    Friend WithEvents Make_Workbook As System.Windows.Forms.Button
    Friend WithEvents Get_Nodes As System.Windows.Forms.Button
    Friend WithEvents Working_Node_List As System.Windows.Forms.ListBox
    Friend WithEvents Progress As System.Windows.Forms.ProgressBar
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents StatusBarPanel1 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel2 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents StatusBarPanel3 As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SessionOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SessionSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ExcelSave As System.Windows.Forms.SaveFileDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.FileMenu = New System.Windows.Forms.MenuItem()
        Me.FileNew = New System.Windows.Forms.MenuItem()
        Me.FileOpen = New System.Windows.Forms.MenuItem()
        Me.FileSave = New System.Windows.Forms.MenuItem()
        Me.FileSaveAs = New System.Windows.Forms.MenuItem()
        Me.FileSep = New System.Windows.Forms.MenuItem()
        Me.FileExit = New System.Windows.Forms.MenuItem()
        Me.AddMenu = New System.Windows.Forms.MenuItem()
        Me.AddDataSetItem = New System.Windows.Forms.MenuItem()
        Me.AddDerivedDataSetItem = New System.Windows.Forms.MenuItem()
        Me.AddMinMaxDataSetItem = New System.Windows.Forms.MenuItem()
        Me.AddUserDataSetItem = New System.Windows.Forms.MenuItem()
        Me.AddGroupItem = New System.Windows.Forms.MenuItem()
        Me.AddGroupAlbumItem = New System.Windows.Forms.MenuItem()
        Me.AddPlotItem = New System.Windows.Forms.MenuItem()
        Me.AddDynamicPlotItem = New System.Windows.Forms.MenuItem()
        Me.AddStripChartItem = New System.Windows.Forms.MenuItem()
        Me.AddTableItem = New System.Windows.Forms.MenuItem()
        Me.AddGraphicalTableItem = New System.Windows.Forms.MenuItem()
        Me.AddRadkManipulationItem = New System.Windows.Forms.MenuItem()
        Me.AddRadkCompareItem = New System.Windows.Forms.MenuItem()
        Me.AddBinaryHeatMapItem = New System.Windows.Forms.MenuItem()
        Me.AddStaticHeatMapItem = New System.Windows.Forms.MenuItem()
        Me.RunMenu = New System.Windows.Forms.MenuItem()
        Me.ExcelOutput = New System.Windows.Forms.MenuItem()
        Me.CheckDefinitionsItem = New System.Windows.Forms.MenuItem()
        Me.MakeWorkbookItem = New System.Windows.Forms.MenuItem()
        Me.ToolsMenu = New System.Windows.Forms.MenuItem()
        Me.OpenCOVeR = New System.Windows.Forms.MenuItem()
        Me.OpenSPREAD = New System.Windows.Forms.MenuItem()
        Me.OpenWeightingFunction = New System.Windows.Forms.MenuItem()
        Me.Session_Tree = New TARP.tarpSession.SessionTreeView()
        Me.SheetNameLabel = New System.Windows.Forms.Label()
        Me.UserSheetName = New System.Windows.Forms.TextBox()
        Me.ExcelOutputLabel = New System.Windows.Forms.Label()
        Me.ExcelOutputFile = New System.Windows.Forms.TextBox()
        Me.ExcelOutputBrowse = New System.Windows.Forms.Button()
        Me.Make_Workbook = New System.Windows.Forms.Button()
        Me.Get_Nodes = New System.Windows.Forms.Button()
        Me.Working_Node_List = New System.Windows.Forms.ListBox()
        Me.Progress = New System.Windows.Forms.ProgressBar()
        Me.Status = New System.Windows.Forms.StatusBar()
        Me.StatusBarPanel1 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel2 = New System.Windows.Forms.StatusBarPanel()
        Me.StatusBarPanel3 = New System.Windows.Forms.StatusBarPanel()
        Me.SessionOpen = New System.Windows.Forms.OpenFileDialog()
        Me.SessionSave = New System.Windows.Forms.SaveFileDialog()
        Me.ExcelSave = New System.Windows.Forms.SaveFileDialog()
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileMenu, Me.AddMenu, Me.RunMenu, Me.ToolsMenu})
        '
        'FileMenu
        '
        Me.FileMenu.Index = 0
        Me.FileMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.FileNew, Me.FileOpen, Me.FileSave, Me.FileSaveAs, Me.FileSep, Me.FileExit})
        Me.FileMenu.Text = "&File"
        '
        'FileNew
        '
        Me.FileNew.Index = 0
        Me.FileNew.Text = "&New"
        Me.FileNew.Shortcut = System.Windows.Forms.Shortcut.CtrlN
        '
        'FileOpen
        '
        Me.FileOpen.Index = 1
        Me.FileOpen.Text = "&Open..."
        Me.FileOpen.Shortcut = System.Windows.Forms.Shortcut.CtrlO
        '
        'FileSave
        '
        Me.FileSave.Index = 2
        Me.FileSave.Text = "&Save"
        Me.FileSave.Shortcut = System.Windows.Forms.Shortcut.CtrlS
        '
        'FileSaveAs
        '
        Me.FileSaveAs.Index = 3
        Me.FileSaveAs.Text = "Save &As..."
        '
        'FileSep
        '
        Me.FileSep.Index = 4
        Me.FileSep.Text = "-"
        '
        'FileExit
        '
        Me.FileExit.Index = 5
        Me.FileExit.Text = "E&xit"
        '
        'AddMenu
        '
        Me.AddMenu.Index = 1
        Me.AddMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddDataSetItem, Me.AddDerivedDataSetItem, Me.AddMinMaxDataSetItem, Me.AddUserDataSetItem, Me.AddGroupItem, Me.AddGroupAlbumItem, Me.AddPlotItem, Me.AddDynamicPlotItem, Me.AddStripChartItem, Me.AddTableItem, Me.AddGraphicalTableItem, Me.AddRadkManipulationItem, Me.AddRadkCompareItem, Me.AddBinaryHeatMapItem, Me.AddStaticHeatMapItem})
        Me.AddMenu.Text = "&Add"
        '
        'AddDataSetItem
        '
        Me.AddDataSetItem.Index = 0
        Me.AddDataSetItem.Tag = "DataSets"
        Me.AddDataSetItem.Text = "Data Set"
        '
        'AddDerivedDataSetItem
        '
        Me.AddDerivedDataSetItem.Index = 1
        Me.AddDerivedDataSetItem.Tag = "DerivedDataSets"
        Me.AddDerivedDataSetItem.Text = "Derived Data Set"
        '
        'AddMinMaxDataSetItem
        '
        Me.AddMinMaxDataSetItem.Index = 2
        Me.AddMinMaxDataSetItem.Tag = "MinMaxDataSets"
        Me.AddMinMaxDataSetItem.Text = "Min/Max Data Set"
        '
        'AddUserDataSetItem
        '
        Me.AddUserDataSetItem.Index = 3
        Me.AddUserDataSetItem.Tag = "UserDataSets"
        Me.AddUserDataSetItem.Text = "User Data Set"
        '
        'AddGroupItem
        '
        Me.AddGroupItem.Index = 4
        Me.AddGroupItem.Tag = "Groups"
        Me.AddGroupItem.Text = "Group"
        '
        'AddGroupAlbumItem
        '
        Me.AddGroupAlbumItem.Index = 5
        Me.AddGroupAlbumItem.Tag = "GroupAlbums"
        Me.AddGroupAlbumItem.Text = "Group Album"
        '
        'AddPlotItem
        '
        Me.AddPlotItem.Index = 6
        Me.AddPlotItem.Tag = "Plots"
        Me.AddPlotItem.Text = "Plot"
        '
        'AddDynamicPlotItem
        '
        Me.AddDynamicPlotItem.Index = 7
        Me.AddDynamicPlotItem.Tag = "DynamicPlots"
        Me.AddDynamicPlotItem.Text = "Dynamic Plot"
        '
        'AddStripChartItem
        '
        Me.AddStripChartItem.Index = 8
        Me.AddStripChartItem.Tag = "StripCharts"
        Me.AddStripChartItem.Text = "Strip Chart"
        '
        'AddTableItem
        '
        Me.AddTableItem.Index = 9
        Me.AddTableItem.Tag = "Tables"
        Me.AddTableItem.Text = "Table"
        '
        'AddGraphicalTableItem
        '
        Me.AddGraphicalTableItem.Index = 10
        Me.AddGraphicalTableItem.Tag = "GraphicalTables"
        Me.AddGraphicalTableItem.Text = "Graphical Table"
        '
        'AddRadkManipulationItem
        '
        Me.AddRadkManipulationItem.Index = 11
        Me.AddRadkManipulationItem.Tag = "RadkManipulations"
        Me.AddRadkManipulationItem.Text = "Radk Manipulation"
        '
        'AddRadkCompareItem
        '
        Me.AddRadkCompareItem.Index = 12
        Me.AddRadkCompareItem.Tag = "RadkCompares"
        Me.AddRadkCompareItem.Text = "Radk Compare"
        '
        'AddBinaryHeatMapItem
        '
        Me.AddBinaryHeatMapItem.Index = 13
        Me.AddBinaryHeatMapItem.Tag = "BinaryHeatMaps"
        Me.AddBinaryHeatMapItem.Text = "Binary Heat Map"
        '
        'AddStaticHeatMapItem
        '
        Me.AddStaticHeatMapItem.Index = 14
        Me.AddStaticHeatMapItem.Tag = "StaticHeatMaps"
        Me.AddStaticHeatMapItem.Text = "Static Heat Map"
        '
        'RunMenu
        '
        Me.RunMenu.Index = 2
        Me.RunMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ExcelOutput, Me.CheckDefinitionsItem, Me.MakeWorkbookItem})
        Me.RunMenu.Text = "&Run"
        '
        'ExcelOutput
        '
        Me.ExcelOutput.Index = 0
        Me.ExcelOutput.Text = "&Excel Output File..."
        '
        'CheckDefinitionsItem
        '
        Me.CheckDefinitionsItem.Index = 1
        Me.CheckDefinitionsItem.Text = "&Check Definitions"
        '
        'MakeWorkbookItem
        '
        Me.MakeWorkbookItem.Index = 2
        Me.MakeWorkbookItem.Text = "&Make Workbook"
        '
        'ToolsMenu
        '
        Me.ToolsMenu.Index = 3
        Me.ToolsMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.OpenCOVeR, Me.OpenSPREAD, Me.OpenWeightingFunction})
        Me.ToolsMenu.Text = "&Tools"
        '
        'OpenCOVeR
        '
        Me.OpenCOVeR.Index = 0
        Me.OpenCOVeR.Text = "&COVeR"
        '
        'OpenSPREAD
        '
        Me.OpenSPREAD.Index = 1
        Me.OpenSPREAD.Text = "&SPREAD"
        '
        'OpenWeightingFunction
        '
        Me.OpenWeightingFunction.Index = 2
        Me.OpenWeightingFunction.Text = "&Weighting Function"
        '
        'Session_Tree
        '
        Me.Session_Tree.Dock = System.Windows.Forms.DockStyle.Left
        Me.Session_Tree.HideSelection = False
        Me.Session_Tree.Location = New System.Drawing.Point(0, 0)
        Me.Session_Tree.Name = "Session_Tree"
        Me.Session_Tree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("DataSets"), New System.Windows.Forms.TreeNode("DerivedDataSets"), New System.Windows.Forms.TreeNode("MinMaxDataSets"), New System.Windows.Forms.TreeNode("UserDataSets"), New System.Windows.Forms.TreeNode("Groups"), New System.Windows.Forms.TreeNode("Parameters"), New System.Windows.Forms.TreeNode("Plots"), New System.Windows.Forms.TreeNode("DynamicPlots"), New System.Windows.Forms.TreeNode("StripCharts"), New System.Windows.Forms.TreeNode("Tables"), New System.Windows.Forms.TreeNode("GraphicalTables"), New System.Windows.Forms.TreeNode("RadkManipulations"), New System.Windows.Forms.TreeNode("RadkCompares"), New System.Windows.Forms.TreeNode("Backloads"), New System.Windows.Forms.TreeNode("BinaryHeatMaps"), New System.Windows.Forms.TreeNode("StaticHeatMaps"), New System.Windows.Forms.TreeNode("GroupAlbums")})
        Me.Session_Tree.Size = New System.Drawing.Size(300, 518)
        Me.Session_Tree.TabIndex = 0
        '
        'SheetNameLabel
        '
        Me.SheetNameLabel.Location = New System.Drawing.Point(310, 12)
        Me.SheetNameLabel.Name = "SheetNameLabel"
        Me.SheetNameLabel.Size = New System.Drawing.Size(110, 20)
        Me.SheetNameLabel.TabIndex = 1
        Me.SheetNameLabel.Text = "Sheet Name"
        '
        'UserSheetName
        '
        Me.UserSheetName.Location = New System.Drawing.Point(420, 10)
        Me.UserSheetName.Name = "UserSheetName"
        Me.UserSheetName.ReadOnly = True
        Me.UserSheetName.Size = New System.Drawing.Size(260, 20)
        Me.UserSheetName.TabIndex = 2
        '
        'ExcelOutputLabel
        '
        Me.ExcelOutputLabel.Location = New System.Drawing.Point(310, 42)
        Me.ExcelOutputLabel.Name = "ExcelOutputLabel"
        Me.ExcelOutputLabel.Size = New System.Drawing.Size(110, 20)
        Me.ExcelOutputLabel.TabIndex = 3
        Me.ExcelOutputLabel.Text = "Excel Output File"
        '
        'ExcelOutputFile
        '
        Me.ExcelOutputFile.Location = New System.Drawing.Point(420, 40)
        Me.ExcelOutputFile.Name = "ExcelOutputFile"
        Me.ExcelOutputFile.Size = New System.Drawing.Size(230, 20)
        Me.ExcelOutputFile.TabIndex = 4
        '
        'ExcelOutputBrowse
        '
        Me.ExcelOutputBrowse.Location = New System.Drawing.Point(654, 39)
        Me.ExcelOutputBrowse.Name = "ExcelOutputBrowse"
        Me.ExcelOutputBrowse.Size = New System.Drawing.Size(26, 22)
        Me.ExcelOutputBrowse.TabIndex = 5
        Me.ExcelOutputBrowse.Text = "..."
        '
        'Make_Workbook
        '
        Me.Make_Workbook.Location = New System.Drawing.Point(420, 70)
        Me.Make_Workbook.Name = "Make_Workbook"
        Me.Make_Workbook.Size = New System.Drawing.Size(125, 26)
        Me.Make_Workbook.TabIndex = 6
        Me.Make_Workbook.Text = "Make Workbook"
        '
        'Get_Nodes
        '
        Me.Get_Nodes.Location = New System.Drawing.Point(555, 70)
        Me.Get_Nodes.Name = "Get_Nodes"
        Me.Get_Nodes.Size = New System.Drawing.Size(125, 26)
        Me.Get_Nodes.TabIndex = 7
        Me.Get_Nodes.Text = "Get Nodes"
        '
        'Working_Node_List
        '
        Me.Working_Node_List.Location = New System.Drawing.Point(310, 106)
        Me.Working_Node_List.Name = "Working_Node_List"
        Me.Working_Node_List.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.Working_Node_List.Size = New System.Drawing.Size(370, 368)
        Me.Working_Node_List.TabIndex = 8
        '
        'Progress
        '
        Me.Progress.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Progress.Location = New System.Drawing.Point(300, 478)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(390, 18)
        Me.Progress.TabIndex = 9
        Me.Progress.Visible = False
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 518)
        Me.Status.Name = "Status"
        Me.Status.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.StatusBarPanel1, Me.StatusBarPanel2, Me.StatusBarPanel3})
        Me.Status.ShowPanels = True
        Me.Status.Size = New System.Drawing.Size(690, 22)
        Me.Status.TabIndex = 10
        '
        'StatusBarPanel1
        '
        Me.StatusBarPanel1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.StatusBarPanel1.Name = "StatusBarPanel1"
        '
        'StatusBarPanel2
        '
        Me.StatusBarPanel2.Name = "StatusBarPanel2"
        Me.StatusBarPanel2.Width = 200
        '
        'StatusBarPanel3
        '
        Me.StatusBarPanel3.Name = "StatusBarPanel3"
        Me.StatusBarPanel3.Width = 60
        '
        'SessionOpen
        '
        Me.SessionOpen.Filter = "TARP Session (*.trp)|*.trp|All Files (*.*)|*.*"
        Me.SessionOpen.Title = "Open TARP Session"
        '
        'SessionSave
        '
        Me.SessionSave.DefaultExt = "trp"
        Me.SessionSave.Filter = "TARP Session (*.trp)|*.trp|All Files (*.*)|*.*"
        Me.SessionSave.Title = "Save TARP Session"
        '
        'ExcelSave
        '
        Me.ExcelSave.DefaultExt = "xlsx"
        Me.ExcelSave.Filter = "Excel Workbook (*.xlsx;*.xlsm)|*.xlsx;*.xlsm|All Files (*.*)|*.*"
        Me.ExcelSave.OverwritePrompt = False
        Me.ExcelSave.Title = "Excel Output File"
        '
        'tarpMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(690, 540)
        Me.Controls.Add(Me.Working_Node_List)
        Me.Controls.Add(Me.Get_Nodes)
        Me.Controls.Add(Me.Make_Workbook)
        Me.Controls.Add(Me.ExcelOutputBrowse)
        Me.Controls.Add(Me.ExcelOutputFile)
        Me.Controls.Add(Me.ExcelOutputLabel)
        Me.Controls.Add(Me.UserSheetName)
        Me.Controls.Add(Me.SheetNameLabel)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.Session_Tree)
        Me.Controls.Add(Me.Status)
        Me.Menu = Me.MainMenu1
        Me.Name = "tarpMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "TARP"
        CType(Me.StatusBarPanel1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StatusBarPanel3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
