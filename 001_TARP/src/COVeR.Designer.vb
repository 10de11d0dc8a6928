Namespace TARP
Partial Class COVeR
    Inherits System.Windows.Forms.Form

    Friend WithEvents ShowT As System.Windows.Forms.CheckBox
    Friend WithEvents MinHeat As System.Windows.Forms.RadioButton
    Friend WithEvents MinHeatValue As System.Windows.Forms.TextBox
    Friend WithEvents MinPercent As System.Windows.Forms.RadioButton
    Friend WithEvents MinPercentageValue As System.Windows.Forms.TextBox
    Friend WithEvents Flter As System.Windows.Forms.Label
    Friend WithEvents Display As System.Windows.Forms.Label
    Friend WithEvents SortBy As System.Windows.Forms.Label
    Friend WithEvents SortByValue As System.Windows.Forms.ComboBox
    Friend WithEvents GroupTab As System.Windows.Forms.TabPage
    Friend WithEvents GroupList As System.Windows.Forms.TreeView
    Friend WithEvents GroupToolbar As System.Windows.Forms.ToolBar
    Friend WithEvents NodesInGroup As System.Windows.Forms.ListView
    Friend WithEvents GroupToolBarImages As System.Windows.Forms.ImageList
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TreeView_Splitter As System.Windows.Forms.Splitter
    Friend WithEvents HeatFlowGrid_Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents HeatFlowGrid_Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TempTabTB_Add As System.Windows.Forms.ToolBarButton
    Friend WithEvents TempTabTB_Show As System.Windows.Forms.ToolBarButton
    Friend WithEvents TempTabTB_Load As System.Windows.Forms.ToolBarButton
    Friend WithEvents TempTabTB_Clear As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton13 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton14 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton15 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton16 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton17 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton18 As System.Windows.Forms.ToolBarButton
    Friend WithEvents HeatTree As MSTreeView
    Friend WithEvents TempTree As MSTreeView
    Friend WithEvents CapTree As MSTreeView
    Friend WithEvents CondTree As MSTreeView
    Friend WithEvents CanvasToolBar As System.Windows.Forms.ToolBar
    Friend WithEvents PrefTab As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents SigmaComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents Print As System.Windows.Forms.ToolBarButton
    Friend WithEvents PrintPreview As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents ExportToExcel As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator0 As System.Windows.Forms.ToolBarButton
    Friend WithEvents NodeGroupSelectorContext As System.Windows.Forms.ContextMenu
    Friend WithEvents AddAllMajorGroups As System.Windows.Forms.MenuItem
    Friend WithEvents AddSelectedGroup As System.Windows.Forms.MenuItem
    Friend WithEvents PicBoxTimer As System.Windows.Forms.Timer
    Friend WithEvents Separator3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents SaveLayout As System.Windows.Forms.ToolBarButton
    Friend WithEvents LoadLayout As System.Windows.Forms.ToolBarButton
    Friend WithEvents FileSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents AddAllMinorGroups As System.Windows.Forms.MenuItem
    Friend WithEvents AddAllSubGroups As System.Windows.Forms.MenuItem

End Class
End Namespace
