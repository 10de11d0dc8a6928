Option Strict Off
Option Explicit On

Imports System.Math
Imports System.IO
Imports System.Array
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office.Interop
Imports System.Threading

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(COVeR))
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("item")
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Not In Group")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Groups")
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Status = New System.Windows.Forms.StatusBar()
        Me.TempStatus = New System.Windows.Forms.StatusBarPanel()
        Me.HeatStatus = New System.Windows.Forms.StatusBarPanel()
        Me.CondStatus = New System.Windows.Forms.StatusBarPanel()
        Me.CapStatus = New System.Windows.Forms.StatusBarPanel()
        Me.NetworkStatus = New System.Windows.Forms.StatusBarPanel()
        Me.EnvHeatStatus = New System.Windows.Forms.StatusBarPanel()
        Me.SinkStatus = New System.Windows.Forms.StatusBarPanel()
        Me.BLStatus = New System.Windows.Forms.StatusBarPanel()
        Me.SubmodelTempCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.SubmodelHeatCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.SubmodelCapCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.GroupTempCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.GroupHeatCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.GroupCapCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.GroupEnvHeatCalc = New System.Windows.Forms.StatusBarPanel()
        Me.GroupSinkCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.GroupBLCalcStatus = New System.Windows.Forms.StatusBarPanel()
        Me.NodeHeatFlowCalcs = New System.Windows.Forms.StatusBarPanel()
        Me.SubmodelHeatFlowCalcs = New System.Windows.Forms.StatusBarPanel()
        Me.GroupHeatFlowCalcs = New System.Windows.Forms.StatusBarPanel()
        Me.Coords = New System.Windows.Forms.StatusBarPanel()
        Me.FileOpen = New System.Windows.Forms.OpenFileDialog()
        Me.ButtonImages = New System.Windows.Forms.ImageList(Me.components)
        Me.LoadOutputFile = New System.Windows.Forms.ToolBarButton()
        Me.ToolBar1 = New System.Windows.Forms.ToolBar()
        Me.Separator0 = New System.Windows.Forms.ToolBarButton()
        Me.Separator1 = New System.Windows.Forms.ToolBarButton()
        Me.Print = New System.Windows.Forms.ToolBarButton()
        Me.PrintPreview = New System.Windows.Forms.ToolBarButton()
        Me.Separator2 = New System.Windows.Forms.ToolBarButton()
        Me.ExportToExcel = New System.Windows.Forms.ToolBarButton()
        Me.Separator3 = New System.Windows.Forms.ToolBarButton()
        Me.SaveLayout = New System.Windows.Forms.ToolBarButton()
        Me.LoadLayout = New System.Windows.Forms.ToolBarButton()
        Me.Separator4 = New System.Windows.Forms.ToolBarButton()
        Me.tbShowAll = New System.Windows.Forms.ToolBarButton()
        Me.tbShowConnectors = New System.Windows.Forms.ToolBarButton()
        Me.tbShowConnectorsAboveMin = New System.Windows.Forms.ToolBarButton()
        Me.tbHide = New System.Windows.Forms.ToolBarButton()
        Me.tbHideMinimal = New System.Windows.Forms.ToolBarButton()
        Me.tbHideMinimalConnectors = New System.Windows.Forms.ToolBarButton()
        Me.tbFilterBoxes = New System.Windows.Forms.ToolBarButton()
        Me.ConnectorQuery = New System.Windows.Forms.ToolBarButton()
        Me.RealignVisible = New System.Windows.Forms.ToolBarButton()
        Me.Separator5 = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxTQApplied = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxQApplied = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxEnvironment = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxTemperature = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxTMax = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxTMin = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxImbalance = New System.Windows.Forms.ToolBarButton()
        Me.ShowBoxNothing = New System.Windows.Forms.ToolBarButton()
        Me.Separator6 = New System.Windows.Forms.ToolBarButton()
        Me.ShowQTotal = New System.Windows.Forms.ToolBarButton()
        Me.ShowQLin = New System.Windows.Forms.ToolBarButton()
        Me.ShowQRad = New System.Windows.Forms.ToolBarButton()
        Me.ShowQRdk = New System.Windows.Forms.ToolBarButton()
        Me.ShowGLin = New System.Windows.Forms.ToolBarButton()
        Me.ShowGRad = New System.Windows.Forms.ToolBarButton()
        Me.ShowGRdk = New System.Windows.Forms.ToolBarButton()
        Me.ShowConnectorNothing = New System.Windows.Forms.ToolBarButton()
        Me.Separator7 = New System.Windows.Forms.ToolBarButton()
        Me.ShowLinUnconnected = New System.Windows.Forms.ToolBarButton()
        Me.ShowRadUnconnected = New System.Windows.Forms.ToolBarButton()
        Me.Separator7A = New System.Windows.Forms.ToolBarButton()
        Me.HideToolTip = New System.Windows.Forms.ToolBarButton()
        Me.LockToolTip = New System.Windows.Forms.ToolBarButton()
        Me.FloatToolTip = New System.Windows.Forms.ToolBarButton()
        Me.Separator8 = New System.Windows.Forms.ToolBarButton()
        Me.ColorBar = New System.Windows.Forms.ToolBarButton()
        Me.Separator9 = New System.Windows.Forms.ToolBarButton()
        Me.tbNumericFormat = New System.Windows.Forms.ToolBarButton()
        Me.NumericFormat = New System.Windows.Forms.ContextMenu()
        Me.NoDecimal = New System.Windows.Forms.MenuItem()
        Me.OneDecimal = New System.Windows.Forms.MenuItem()
        Me.TwoDecimals = New System.Windows.Forms.MenuItem()
        Me.ThreeDecimals = New System.Windows.Forms.MenuItem()
        Me.Separator10 = New System.Windows.Forms.ToolBarButton()
        Me.Animate = New System.Windows.Forms.ToolBarButton()
        Me.Separator11 = New System.Windows.Forms.ToolBarButton()
        Me.MoveLeft = New System.Windows.Forms.ToolBarButton()
        Me.MoveRight = New System.Windows.Forms.ToolBarButton()
        Me.MoveUp = New System.Windows.Forms.ToolBarButton()
        Me.MoveDown = New System.Windows.Forms.ToolBarButton()
        Me.Separator12 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton1 = New System.Windows.Forms.ToolBarButton()
        Me.Help = New System.Windows.Forms.ToolBarButton()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TempTab = New System.Windows.Forms.TabPage()
        Me.CanvasToolBar = New System.Windows.Forms.ToolBar()
        Me.CanvasTB_LoadGroups = New System.Windows.Forms.ToolBarButton()
        Me.CanvasTB_Sep1 = New System.Windows.Forms.ToolBarButton()
        Me.CanvasTB_AddGroups = New System.Windows.Forms.ToolBarButton()
        Me.CanvasesForAdding = New System.Windows.Forms.ContextMenu()
        Me.AddAllMajorGroupsTB = New System.Windows.Forms.MenuItem()
        Me.AddAllMinorGroupsTB = New System.Windows.Forms.MenuItem()
        Me.AddAllSubGroupsTB = New System.Windows.Forms.MenuItem()
        Me.AddAllSub2GroupsTB = New System.Windows.Forms.MenuItem()
        Me.AddAllSub3GroupsTB = New System.Windows.Forms.MenuItem()
        Me.AddGroupsTB_Sep = New System.Windows.Forms.MenuItem()
        Me.AddSelMajorGroup = New System.Windows.Forms.MenuItem()
        Me.AddSelMinorGroup = New System.Windows.Forms.MenuItem()
        Me.AddSelSubGroup = New System.Windows.Forms.MenuItem()
        Me.AddSelSub2Group = New System.Windows.Forms.MenuItem()
        Me.AddSelSub3Group = New System.Windows.Forms.MenuItem()
        Me.MenuItem3 = New System.Windows.Forms.MenuItem()
        Me.MakeSuperGroupCanvases = New System.Windows.Forms.MenuItem()
        Me.CanvasTB_ClearGroups = New System.Windows.Forms.ToolBarButton()
        Me.CanvasesForClearing = New System.Windows.Forms.ContextMenu()
        Me.ClearMajorCanvas = New System.Windows.Forms.MenuItem()
        Me.ClearMinorCanvas = New System.Windows.Forms.MenuItem()
        Me.ClearSubCanvas = New System.Windows.Forms.MenuItem()
        Me.ClearSub2Canvas = New System.Windows.Forms.MenuItem()
        Me.ClearSub3Canvas = New System.Windows.Forms.MenuItem()
        Me.CanvasTB_ShowCanvas = New System.Windows.Forms.ToolBarButton()
        Me.CanvasesForShowing = New System.Windows.Forms.ContextMenu()
        Me.ShowMajorCanvas = New System.Windows.Forms.MenuItem()
        Me.ShowMinorCanvas = New System.Windows.Forms.MenuItem()
        Me.ShowSubCanvas = New System.Windows.Forms.MenuItem()
        Me.ShowSub2Canvas = New System.Windows.Forms.MenuItem()
        Me.ShowSub3Canvas = New System.Windows.Forms.MenuItem()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.ShowSuperMinorCanvas = New System.Windows.Forms.MenuItem()
        Me.ShowSuperSubCanvas = New System.Windows.Forms.MenuItem()
        Me.ShowSuperSub2Canvas = New System.Windows.Forms.MenuItem()
        Me.ShowSuperSub3Canvas = New System.Windows.Forms.MenuItem()
        Me.CanvasTB_Sep2 = New System.Windows.Forms.ToolBarButton()
        Me.CanvasTB_Toggle = New System.Windows.Forms.ToolBarButton()
        Me.GroupToolBarImages = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupTab = New System.Windows.Forms.TabPage()
        Me.txtFilter = New System.Windows.Forms.TextBox()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.NodesInGroup = New System.Windows.Forms.ListView()
        Me.GroupToolbar = New System.Windows.Forms.ToolBar()
        Me.GTB_Add = New System.Windows.Forms.ToolBarButton()
        Me.GTB_Delete = New System.Windows.Forms.ToolBarButton()
        Me.GTB_MakeList = New System.Windows.Forms.ToolBarButton()
        Me.GTB_SubToGroup = New System.Windows.Forms.ToolBarButton()
        Me.GTB_Load = New System.Windows.Forms.ToolBarButton()
        Me.GTB_Save = New System.Windows.Forms.ToolBarButton()
        Me.GroupList = New System.Windows.Forms.TreeView()
        Me.PrefTab = New System.Windows.Forms.TabPage()
        Me.CombineStructureAndInsulationBoxes = New System.Windows.Forms.CheckBox()
        Me.DrawSpecialHeatToSpace = New System.Windows.Forms.CheckBox()
        Me.RemoveEnvFromHeatToSpace = New System.Windows.Forms.CheckBox()
        Me.CompactToolTip = New System.Windows.Forms.CheckBox()
        Me.AutoSaveInterval = New System.Windows.Forms.ComboBox()
        Me.lblAutoSaveInterval = New System.Windows.Forms.Label()
        Me.DrawCompoundConnectors = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.HighlightVisibleConnectors = New System.Windows.Forms.CheckBox()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.RadCondUnitsTo = New System.Windows.Forms.ComboBox()
        Me.RadCondUnitsFrom = New System.Windows.Forms.ComboBox()
        Me.LinCondUnitsTo = New System.Windows.Forms.ComboBox()
        Me.LinCondUnitsFrom = New System.Windows.Forms.ComboBox()
        Me.CapUnitsTo = New System.Windows.Forms.ComboBox()
        Me.CapUnitsFrom = New System.Windows.Forms.ComboBox()
        Me.HeatUnitsTo = New System.Windows.Forms.ComboBox()
        Me.HeatUnitsFrom = New System.Windows.Forms.ComboBox()
        Me.TempUnitsTo = New System.Windows.Forms.ComboBox()
        Me.TempUnitsFrom = New System.Windows.Forms.ComboBox()
        Me.TimeUnitsTo = New System.Windows.Forms.ComboBox()
        Me.TimeUnitsFrom = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.OutputMatrixOptions = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TextFont = New System.Windows.Forms.ComboBox()
        Me.SaveUndoActions = New System.Windows.Forms.CheckBox()
        Me.LinkCanvasAndTreeSelection = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SigmaComboBox = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lb = New System.Windows.Forms.Label()
        Me.l = New System.Windows.Forms.Label()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.TextFontSize = New System.Windows.Forms.ComboBox()
        Me.lbl = New System.Windows.Forms.Label()
        Me.lblRadCond = New System.Windows.Forms.Label()
        Me.Capacit = New System.Windows.Forms.Label()
        Me.DecimalPlaces = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.IncludeTemp = New System.Windows.Forms.CheckBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.IncludeHeat = New System.Windows.Forms.CheckBox()
        Me.IncludeEnv = New System.Windows.Forms.CheckBox()
        Me.IncludeSink = New System.Windows.Forms.CheckBox()
        Me.IncludeBL = New System.Windows.Forms.CheckBox()
        Me.IncludeCap = New System.Windows.Forms.CheckBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TreeView_Splitter = New System.Windows.Forms.Splitter()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.HeatFlowGrid = New System.Windows.Forms.DataGridView()
        Me.HeatFlowGrid_Splitter2 = New System.Windows.Forms.Splitter()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.SetAverage = New System.Windows.Forms.Button()
        Me.ShowQ = New System.Windows.Forms.CheckBox()
        Me.ShowG = New System.Windows.Forms.CheckBox()
        Me.ShowT = New System.Windows.Forms.CheckBox()
        Me.ShowRadMap = New System.Windows.Forms.CheckBox()
        Me.SortByValue = New System.Windows.Forms.ComboBox()
        Me.SortBy = New System.Windows.Forms.Label()
        Me.Display = New System.Windows.Forms.Label()
        Me.Flter = New System.Windows.Forms.Label()
        Me.MinPercentageValue = New System.Windows.Forms.TextBox()
        Me.MinPercent = New System.Windows.Forms.RadioButton()
        Me.MinHeatValue = New System.Windows.Forms.TextBox()
        Me.MinHeat = New System.Windows.Forms.RadioButton()
        Me.PictureBox1Focus = New System.Windows.Forms.TextBox()
        Me.HeatFlowGrid_Splitter1 = New System.Windows.Forms.Splitter()
        Me.ChartPanel = New System.Windows.Forms.Panel()
        Me.PlotDataGrid = New System.Windows.Forms.DataGridView()
        Me.Time = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Temperature = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Plot_Grid_Splitter = New System.Windows.Forms.Splitter()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.ToolBarButton13 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton14 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton15 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton16 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton17 = New System.Windows.Forms.ToolBarButton()
        Me.ToolBarButton18 = New System.Windows.Forms.ToolBarButton()
        Me.NodeGroupSelectorContext = New System.Windows.Forms.ContextMenu()
        Me.AddNodesToTree = New System.Windows.Forms.MenuItem()
        Me.AddAllMajorGroups = New System.Windows.Forms.MenuItem()
        Me.AddAllMinorGroups = New System.Windows.Forms.MenuItem()
        Me.AddAllSubGroups = New System.Windows.Forms.MenuItem()
        Me.AddAllSub2Groups = New System.Windows.Forms.MenuItem()
        Me.AddAllSub3Groups = New System.Windows.Forms.MenuItem()
        Me.AddSelectedGroup = New System.Windows.Forms.MenuItem()
        Me.ClearCanvases = New System.Windows.Forms.MenuItem()
        Me.MakeGHMforGroup = New System.Windows.Forms.MenuItem()
        Me.MajorGroupHM = New System.Windows.Forms.MenuItem()
        Me.MinorGroupHM = New System.Windows.Forms.MenuItem()
        Me.SubGroupHM = New System.Windows.Forms.MenuItem()
        Me.Sub2GroupHM = New System.Windows.Forms.MenuItem()
        Me.Sub3GroupHM = New System.Windows.Forms.MenuItem()
        Me.PicBoxTimer = New System.Windows.Forms.Timer(Me.components)
        Me.FileSave = New System.Windows.Forms.SaveFileDialog()
        Me.BoxMenu = New System.Windows.Forms.ContextMenu()
        Me.GHMGlobalBoxSeparator = New System.Windows.Forms.MenuItem()
        Me.ShowTempAndHeat = New System.Windows.Forms.MenuItem()
        Me.ShowAppliedHeat = New System.Windows.Forms.MenuItem()
        Me.ShowEnvironment = New System.Windows.Forms.MenuItem()
        Me.ShowTemperature = New System.Windows.Forms.MenuItem()
        Me.ShowTMax = New System.Windows.Forms.MenuItem()
        Me.ShowTmin = New System.Windows.Forms.MenuItem()
        Me.ShowHeatImbalance = New System.Windows.Forms.MenuItem()
        Me.ShowNothing = New System.Windows.Forms.MenuItem()
        Me.GHMSummarySeparator = New System.Windows.Forms.MenuItem()
        Me.ShowSummary = New System.Windows.Forms.MenuItem()
        Me.GHMConnectorGlobalSeparator = New System.Windows.Forms.MenuItem()
        Me.ShowTotHeatFlow = New System.Windows.Forms.MenuItem()
        Me.ShowLinHeatFlow = New System.Windows.Forms.MenuItem()
        Me.ShowRadHeatFlow = New System.Windows.Forms.MenuItem()
        Me.ShowRdkHeatFlow = New System.Windows.Forms.MenuItem()
        Me.ShowLinCond = New System.Windows.Forms.MenuItem()
        Me.ShowRadCond = New System.Windows.Forms.MenuItem()
        Me.ShowRdkCond = New System.Windows.Forms.MenuItem()
        Me.ShowRdkNothing = New System.Windows.Forms.MenuItem()
        Me.GHMLocalBoxSeparator = New System.Windows.Forms.MenuItem()
        Me.ResetBoxDisplayToGlobal = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayTempAndHeat = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayHeat = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayEnvironment = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayTemperature = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayTmax = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayTmin = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayImbalance = New System.Windows.Forms.MenuItem()
        Me.SetBoxDisplayNothing = New System.Windows.Forms.MenuItem()
        Me.GHMLocalResidualSeparator = New System.Windows.Forms.MenuItem()
        Me.GHMShowLinUnconnected = New System.Windows.Forms.MenuItem()
        Me.GHMShowRadUnconnected = New System.Windows.Forms.MenuItem()
        Me.GHMGeneralActionsSeparator = New System.Windows.Forms.MenuItem()
        Me.ResynchHeatFlows = New System.Windows.Forms.MenuItem()
        Me.CopyToClipboard = New System.Windows.Forms.MenuItem()
        Me.GHMBoxActionsSeparator = New System.Windows.Forms.MenuItem()
        Me.PlotGroup = New System.Windows.Forms.MenuItem()
        Me.MakeClone = New System.Windows.Forms.MenuItem()
        Me.GHMConnectorActionsSeparator = New System.Windows.Forms.MenuItem()
        Me.ConResetToAutoDraw = New System.Windows.Forms.MenuItem()
        Me.conSetColor = New System.Windows.Forms.MenuItem()
        Me.SelectColor = New System.Windows.Forms.MenuItem()
        Me.sepSelectColor = New System.Windows.Forms.MenuItem()
        Me.Black = New System.Windows.Forms.MenuItem()
        Me.Red = New System.Windows.Forms.MenuItem()
        Me.BrightGreen = New System.Windows.Forms.MenuItem()
        Me.Blue = New System.Windows.Forms.MenuItem()
        Me.Yellow = New System.Windows.Forms.MenuItem()
        Me.Turquoise = New System.Windows.Forms.MenuItem()
        Me.Orange = New System.Windows.Forms.MenuItem()
        Me.Brown = New System.Windows.Forms.MenuItem()
        Me.conSetLinetype = New System.Windows.Forms.MenuItem()
        Me.SelectLinetype = New System.Windows.Forms.MenuItem()
        Me.sepSelectLinetype = New System.Windows.Forms.MenuItem()
        Me.Solid = New System.Windows.Forms.MenuItem()
        Me.Dashed = New System.Windows.Forms.MenuItem()
        Me.Dotted = New System.Windows.Forms.MenuItem()
        Me.DashDot = New System.Windows.Forms.MenuItem()
        Me.conSetWeight = New System.Windows.Forms.MenuItem()
        Me.SelectWeight = New System.Windows.Forms.MenuItem()
        Me.sepSelectWeight = New System.Windows.Forms.MenuItem()
        Me.Weight1 = New System.Windows.Forms.MenuItem()
        Me.Weight2 = New System.Windows.Forms.MenuItem()
        Me.Weight3 = New System.Windows.Forms.MenuItem()
        Me.Weight4 = New System.Windows.Forms.MenuItem()
        Me.RadOnly_SetLinetype = New System.Windows.Forms.MenuItem()
        Me.RadOnly_SelectLinetype = New System.Windows.Forms.MenuItem()
        Me.sepRadOnly_SelectLinteype = New System.Windows.Forms.MenuItem()
        Me.RadOnly_Solid = New System.Windows.Forms.MenuItem()
        Me.RadOnly_Dashed = New System.Windows.Forms.MenuItem()
        Me.RadOnly_Dotted = New System.Windows.Forms.MenuItem()
        Me.RadOnly_DashDot = New System.Windows.Forms.MenuItem()
        Me.RdkOnly_SetLinetype = New System.Windows.Forms.MenuItem()
        Me.Rdk_SelectLinetype = New System.Windows.Forms.MenuItem()
        Me.sepRdk_SelectLinetype = New System.Windows.Forms.MenuItem()
        Me.RdkOnly_Solid = New System.Windows.Forms.MenuItem()
        Me.RdkOnly_Dashed = New System.Windows.Forms.MenuItem()
        Me.RdkOnly_Dotted = New System.Windows.Forms.MenuItem()
        Me.RdkOnly_DashDot = New System.Windows.Forms.MenuItem()
        Me.AttachToClone = New System.Windows.Forms.MenuItem()
        Me.DetachFromClone = New System.Windows.Forms.MenuItem()
        Me.GHMConnectorPlotSeparator = New System.Windows.Forms.MenuItem()
        Me.PlotTotHeatFlow = New System.Windows.Forms.MenuItem()
        Me.PlotLinHeatFlow = New System.Windows.Forms.MenuItem()
        Me.PlotRadHeatFlow = New System.Windows.Forms.MenuItem()
        Me.PlotRadkHeatFlow = New System.Windows.Forms.MenuItem()
        Me.PlotMenu = New System.Windows.Forms.ContextMenu()
        Me.EditAxes = New System.Windows.Forms.MenuItem()
        Me.CopyPlotToClipboard = New System.Windows.Forms.MenuItem()
        CType(Me.TempStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HeatStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CondStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CapStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NetworkStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EnvHeatStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SinkStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BLStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubmodelTempCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubmodelHeatCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubmodelCapCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupTempCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupHeatCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupCapCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupEnvHeatCalc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupSinkCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupBLCalcStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NodeHeatFlowCalcs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SubmodelHeatFlowCalcs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupHeatFlowCalcs, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Coords, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TempTab.SuspendLayout()
        Me.GroupTab.SuspendLayout()
        Me.PrefTab.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.HeatFlowGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsPanel.SuspendLayout()
        Me.ChartPanel.SuspendLayout()
        CType(Me.PlotDataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 869)
        Me.Status.Name = "Status"
        Me.Status.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.TempStatus, Me.HeatStatus, Me.CondStatus, Me.CapStatus, Me.NetworkStatus, Me.EnvHeatStatus, Me.SinkStatus, Me.BLStatus, Me.SubmodelTempCalcStatus, Me.SubmodelHeatCalcStatus, Me.SubmodelCapCalcStatus, Me.GroupTempCalcStatus, Me.GroupHeatCalcStatus, Me.GroupCapCalcStatus, Me.GroupEnvHeatCalc, Me.GroupSinkCalcStatus, Me.GroupBLCalcStatus, Me.NodeHeatFlowCalcs, Me.SubmodelHeatFlowCalcs, Me.GroupHeatFlowCalcs, Me.Coords})
        Me.Status.ShowPanels = True
        Me.Status.Size = New System.Drawing.Size(1705, 15)
        Me.Status.TabIndex = 3
        Me.Status.Text = "StatusBar1"
        '
        'TempStatus
        '
        Me.TempStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.TempStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.TempStatus.Name = "TempStatus"
        Me.TempStatus.Text = "Node T"
        Me.TempStatus.Width = 51
        '
        'HeatStatus
        '
        Me.HeatStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.HeatStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.HeatStatus.Name = "HeatStatus"
        Me.HeatStatus.Text = "Node Q"
        Me.HeatStatus.Width = 53
        '
        'CondStatus
        '
        Me.CondStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.CondStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.CondStatus.Name = "CondStatus"
        Me.CondStatus.Text = "Node G"
        Me.CondStatus.Width = 53
        '
        'CapStatus
        '
        Me.CapStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.CapStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.CapStatus.Name = "CapStatus"
        Me.CapStatus.Text = "Node C"
        Me.CapStatus.Width = 52
        '
        'NetworkStatus
        '
        Me.NetworkStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.NetworkStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.NetworkStatus.Name = "NetworkStatus"
        Me.NetworkStatus.Text = "NodeNetwork"
        Me.NetworkStatus.Width = 83
        '
        'EnvHeatStatus
        '
        Me.EnvHeatStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.EnvHeatStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.EnvHeatStatus.Name = "EnvHeatStatus"
        Me.EnvHeatStatus.Text = "NodeEnv"
        Me.EnvHeatStatus.Width = 61
        '
        'SinkStatus
        '
        Me.SinkStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SinkStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SinkStatus.Name = "SinkStatus"
        Me.SinkStatus.Text = "NodeSinks"
        Me.SinkStatus.Width = 69
        '
        'BLStatus
        '
        Me.BLStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.BLStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.BLStatus.Name = "BLStatus"
        Me.BLStatus.Text = "NodeBLs"
        Me.BLStatus.Width = 61
        '
        'SubmodelTempCalcStatus
        '
        Me.SubmodelTempCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SubmodelTempCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SubmodelTempCalcStatus.Name = "SubmodelTempCalcStatus"
        Me.SubmodelTempCalcStatus.Text = "Sub T"
        Me.SubmodelTempCalcStatus.Width = 44
        '
        'SubmodelHeatCalcStatus
        '
        Me.SubmodelHeatCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SubmodelHeatCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SubmodelHeatCalcStatus.Name = "SubmodelHeatCalcStatus"
        Me.SubmodelHeatCalcStatus.Text = "Sub Q"
        Me.SubmodelHeatCalcStatus.Width = 46
        '
        'SubmodelCapCalcStatus
        '
        Me.SubmodelCapCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SubmodelCapCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SubmodelCapCalcStatus.Name = "SubmodelCapCalcStatus"
        Me.SubmodelCapCalcStatus.Text = "Sub C"
        Me.SubmodelCapCalcStatus.Width = 46
        '
        'GroupTempCalcStatus
        '
        Me.GroupTempCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupTempCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupTempCalcStatus.Name = "GroupTempCalcStatus"
        Me.GroupTempCalcStatus.Text = "Grp T"
        Me.GroupTempCalcStatus.Width = 43
        '
        'GroupHeatCalcStatus
        '
        Me.GroupHeatCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupHeatCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupHeatCalcStatus.Name = "GroupHeatCalcStatus"
        Me.GroupHeatCalcStatus.Text = "Grp Q"
        Me.GroupHeatCalcStatus.Width = 45
        '
        'GroupCapCalcStatus
        '
        Me.GroupCapCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupCapCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupCapCalcStatus.Name = "GroupCapCalcStatus"
        Me.GroupCapCalcStatus.Text = "Grp C"
        Me.GroupCapCalcStatus.Width = 44
        '
        'GroupEnvHeatCalc
        '
        Me.GroupEnvHeatCalc.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupEnvHeatCalc.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupEnvHeatCalc.Name = "GroupEnvHeatCalc"
        Me.GroupEnvHeatCalc.Text = "Grp Env"
        Me.GroupEnvHeatCalc.Width = 56
        '
        'GroupSinkCalcStatus
        '
        Me.GroupSinkCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupSinkCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupSinkCalcStatus.Name = "GroupSinkCalcStatus"
        Me.GroupSinkCalcStatus.Text = "Grp Sinks"
        Me.GroupSinkCalcStatus.Width = 64
        '
        'GroupBLCalcStatus
        '
        Me.GroupBLCalcStatus.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupBLCalcStatus.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupBLCalcStatus.Name = "GroupBLCalcStatus"
        Me.GroupBLCalcStatus.Text = "Grp BLs"
        Me.GroupBLCalcStatus.Width = 56
        '
        'NodeHeatFlowCalcs
        '
        Me.NodeHeatFlowCalcs.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.NodeHeatFlowCalcs.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.NodeHeatFlowCalcs.MinWidth = 112
        Me.NodeHeatFlowCalcs.Name = "NodeHeatFlowCalcs"
        Me.NodeHeatFlowCalcs.Text = "NodeHeatFlow"
        Me.NodeHeatFlowCalcs.Width = 112
        '
        'SubmodelHeatFlowCalcs
        '
        Me.SubmodelHeatFlowCalcs.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.SubmodelHeatFlowCalcs.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.SubmodelHeatFlowCalcs.MinWidth = 106
        Me.SubmodelHeatFlowCalcs.Name = "SubmodelHeatFlowCalcs"
        Me.SubmodelHeatFlowCalcs.Text = "SubHeatFlow"
        Me.SubmodelHeatFlowCalcs.Width = 106
        '
        'GroupHeatFlowCalcs
        '
        Me.GroupHeatFlowCalcs.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.GroupHeatFlowCalcs.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.GroupHeatFlowCalcs.MinWidth = 106
        Me.GroupHeatFlowCalcs.Name = "GroupHeatFlowCalcs"
        Me.GroupHeatFlowCalcs.Text = "GrpHeatFlow"
        Me.GroupHeatFlowCalcs.Width = 106
        '
        'Coords
        '
        Me.Coords.Alignment = System.Windows.Forms.HorizontalAlignment.Center
        Me.Coords.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents
        Me.Coords.Name = "Coords"
        Me.Coords.Text = "Coords"
        Me.Coords.Width = 51
        '
        'ButtonImages
        '
        Me.ButtonImages.ImageStream = CType(resources.GetObject("ButtonImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ButtonImages.TransparentColor = System.Drawing.Color.Transparent
        Me.ButtonImages.Images.SetKeyName(0, "")
        Me.ButtonImages.Images.SetKeyName(1, "")
        Me.ButtonImages.Images.SetKeyName(2, "")
        Me.ButtonImages.Images.SetKeyName(3, "")
        Me.ButtonImages.Images.SetKeyName(4, "")
        Me.ButtonImages.Images.SetKeyName(5, "")
        Me.ButtonImages.Images.SetKeyName(6, "")
        Me.ButtonImages.Images.SetKeyName(7, "")
        Me.ButtonImages.Images.SetKeyName(8, "")
        Me.ButtonImages.Images.SetKeyName(9, "")
        Me.ButtonImages.Images.SetKeyName(10, "")
        Me.ButtonImages.Images.SetKeyName(11, "")
        Me.ButtonImages.Images.SetKeyName(12, "")
        Me.ButtonImages.Images.SetKeyName(13, "")
        Me.ButtonImages.Images.SetKeyName(14, "")
        Me.ButtonImages.Images.SetKeyName(15, "")
        Me.ButtonImages.Images.SetKeyName(16, "")
        Me.ButtonImages.Images.SetKeyName(17, "")
        Me.ButtonImages.Images.SetKeyName(18, "")
        Me.ButtonImages.Images.SetKeyName(19, "")
        Me.ButtonImages.Images.SetKeyName(20, "")
        Me.ButtonImages.Images.SetKeyName(21, "")
        Me.ButtonImages.Images.SetKeyName(22, "")
        Me.ButtonImages.Images.SetKeyName(23, "")
        Me.ButtonImages.Images.SetKeyName(24, "")
        Me.ButtonImages.Images.SetKeyName(25, "")
        Me.ButtonImages.Images.SetKeyName(26, "")
        Me.ButtonImages.Images.SetKeyName(27, "")
        Me.ButtonImages.Images.SetKeyName(28, "")
        Me.ButtonImages.Images.SetKeyName(29, "")
        Me.ButtonImages.Images.SetKeyName(30, "")
        Me.ButtonImages.Images.SetKeyName(31, "")
        Me.ButtonImages.Images.SetKeyName(32, "")
        Me.ButtonImages.Images.SetKeyName(33, "")
        Me.ButtonImages.Images.SetKeyName(34, "")
        Me.ButtonImages.Images.SetKeyName(35, "")
        Me.ButtonImages.Images.SetKeyName(36, "")
        Me.ButtonImages.Images.SetKeyName(37, "")
        Me.ButtonImages.Images.SetKeyName(38, "")
        Me.ButtonImages.Images.SetKeyName(39, "")
        Me.ButtonImages.Images.SetKeyName(40, "")
        Me.ButtonImages.Images.SetKeyName(41, "")
        Me.ButtonImages.Images.SetKeyName(42, "")
        Me.ButtonImages.Images.SetKeyName(43, "")
        Me.ButtonImages.Images.SetKeyName(44, "")
        Me.ButtonImages.Images.SetKeyName(45, "")
        Me.ButtonImages.Images.SetKeyName(46, "")
        Me.ButtonImages.Images.SetKeyName(47, "")
        Me.ButtonImages.Images.SetKeyName(48, "")
        Me.ButtonImages.Images.SetKeyName(49, "")
        Me.ButtonImages.Images.SetKeyName(50, "")
        Me.ButtonImages.Images.SetKeyName(51, "")
        Me.ButtonImages.Images.SetKeyName(52, "Modify_Connectors.bmp")
        Me.ButtonImages.Images.SetKeyName(53, "MoveDown.bmp")
        Me.ButtonImages.Images.SetKeyName(54, "MoveLeft.bmp")
        Me.ButtonImages.Images.SetKeyName(55, "MoveRight.bmp")
        Me.ButtonImages.Images.SetKeyName(56, "MoveUp.bmp")
        Me.ButtonImages.Images.SetKeyName(57, "Help.bmp")
        Me.ButtonImages.Images.SetKeyName(58, "Modify_Connectors2.bmp")
        Me.ButtonImages.Images.SetKeyName(59, "Modify_Boxes.bmp")
        Me.ButtonImages.Images.SetKeyName(60, "Show_Tmax.bmp")
        Me.ButtonImages.Images.SetKeyName(61, "Show_Tmin.bmp")
        Me.ButtonImages.Images.SetKeyName(62, "Show_LinUnconnected.bmp")
        Me.ButtonImages.Images.SetKeyName(63, "Show_RadUnconnected.bmp")
        Me.ButtonImages.Images.SetKeyName(64, "Show_TQapplied.bmp")
        Me.ButtonImages.Images.SetKeyName(65, "FileInfo.bmp")
        Me.ButtonImages.Images.SetKeyName(66, "Show_Env.bmp")
        Me.ButtonImages.Images.SetKeyName(67, "Show_Nothing_Box.bmp")
        Me.ButtonImages.Images.SetKeyName(68, "Show_Nothing_Rdk.bmp")
        '
        'LoadOutputFile
        '
        Me.LoadOutputFile.ImageIndex = 4
        Me.LoadOutputFile.Name = "LoadOutputFile"
        Me.LoadOutputFile.Tag = "LoadOutputFile"
        Me.LoadOutputFile.ToolTipText = "Load/Create COVeR file"
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.Separator0, Me.LoadOutputFile, Me.Separator1, Me.Print, Me.PrintPreview, Me.Separator2, Me.ExportToExcel, Me.Separator3, Me.SaveLayout, Me.LoadLayout, Me.Separator4, Me.tbShowAll, Me.tbShowConnectors, Me.tbShowConnectorsAboveMin, Me.tbHide, Me.tbHideMinimal, Me.tbHideMinimalConnectors, Me.tbFilterBoxes, Me.ConnectorQuery, Me.RealignVisible, Me.Separator5, Me.ShowBoxTQApplied, Me.ShowBoxQApplied, Me.ShowBoxEnvironment, Me.ShowBoxTemperature, Me.ShowBoxTMax, Me.ShowBoxTMin, Me.ShowBoxImbalance, Me.ShowBoxNothing, Me.Separator6, Me.ShowQTotal, Me.ShowQLin, Me.ShowQRad, Me.ShowQRdk, Me.ShowGLin, Me.ShowGRad, Me.ShowGRdk, Me.ShowConnectorNothing, Me.Separator7, Me.ShowLinUnconnected, Me.ShowRadUnconnected, Me.Separator7A, Me.HideToolTip, Me.LockToolTip, Me.FloatToolTip, Me.Separator8, Me.ColorBar, Me.Separator9, Me.tbNumericFormat, Me.Separator10, Me.Animate, Me.Separator11, Me.MoveLeft, Me.MoveRight, Me.MoveUp, Me.MoveDown, Me.Separator12, Me.ToolBarButton1, Me.Help})
        Me.ToolBar1.ButtonSize = New System.Drawing.Size(31, 30)
        Me.ToolBar1.DropDownArrows = True
        Me.ToolBar1.ImageList = Me.ButtonImages
        Me.ToolBar1.Location = New System.Drawing.Point(0, 0)
        Me.ToolBar1.Name = "ToolBar1"
        Me.ToolBar1.ShowToolTips = True
        Me.ToolBar1.Size = New System.Drawing.Size(1705, 44)
        Me.ToolBar1.TabIndex = 0
        '
        'Separator0
        '
        Me.Separator0.Name = "Separator0"
        Me.Separator0.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.Separator0.Text = "-"
        '
        'Separator1
        '
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Print
        '
        Me.Print.ImageIndex = 25
        Me.Print.Name = "Print"
        Me.Print.Tag = "Print"
        Me.Print.ToolTipText = "Print"
        '
        'PrintPreview
        '
        Me.PrintPreview.ImageIndex = 26
        Me.PrintPreview.Name = "PrintPreview"
        Me.PrintPreview.Tag = "PrintPreview"
        Me.PrintPreview.ToolTipText = "Print Preview"
        '
        'Separator2
        '
        Me.Separator2.Name = "Separator2"
        Me.Separator2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ExportToExcel
        '
        Me.ExportToExcel.ImageIndex = 14
        Me.ExportToExcel.Name = "ExportToExcel"
        Me.ExportToExcel.Tag = "ExportToExcel"
        Me.ExportToExcel.ToolTipText = "Export to File"
        '
        'Separator3
        '
        Me.Separator3.Name = "Separator3"
        Me.Separator3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'SaveLayout
        '
        Me.SaveLayout.ImageIndex = 28
        Me.SaveLayout.Name = "SaveLayout"
        Me.SaveLayout.Tag = "SaveLayout"
        Me.SaveLayout.ToolTipText = "Save Layout"
        '
        'LoadLayout
        '
        Me.LoadLayout.ImageIndex = 27
        Me.LoadLayout.Name = "LoadLayout"
        Me.LoadLayout.Tag = "LoadLayout"
        Me.LoadLayout.ToolTipText = "Load Layout"
        '
        'Separator4
        '
        Me.Separator4.Name = "Separator4"
        Me.Separator4.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.Separator4.Text = "-"
        '
        'tbShowAll
        '
        Me.tbShowAll.ImageIndex = 37
        Me.tbShowAll.Name = "tbShowAll"
        Me.tbShowAll.Tag = "ShowAll"
        Me.tbShowAll.ToolTipText = "Show All Objects"
        Me.tbShowAll.Visible = False
        '
        'tbShowConnectors
        '
        Me.tbShowConnectors.ImageIndex = 38
        Me.tbShowConnectors.Name = "tbShowConnectors"
        Me.tbShowConnectors.Tag = "ShowConnectors"
        Me.tbShowConnectors.ToolTipText = "Show Connections to Selected Object"
        Me.tbShowConnectors.Visible = False
        '
        'tbShowConnectorsAboveMin
        '
        Me.tbShowConnectorsAboveMin.ImageIndex = 46
        Me.tbShowConnectorsAboveMin.Name = "tbShowConnectorsAboveMin"
        Me.tbShowConnectorsAboveMin.Tag = "ShowConnectorsAboveMin"
        Me.tbShowConnectorsAboveMin.ToolTipText = "Show Connectors Above Minimum Value for Selected Object"
        Me.tbShowConnectorsAboveMin.Visible = False
        '
        'tbHide
        '
        Me.tbHide.ImageIndex = 39
        Me.tbHide.Name = "tbHide"
        Me.tbHide.Tag = "Hide"
        Me.tbHide.ToolTipText = "Hide Selected Object"
        Me.tbHide.Visible = False
        '
        'tbHideMinimal
        '
        Me.tbHideMinimal.ImageIndex = 40
        Me.tbHideMinimal.Name = "tbHideMinimal"
        Me.tbHideMinimal.Tag = "HideMinimal"
        Me.tbHideMinimal.ToolTipText = "Hide Minimal Connectors"
        Me.tbHideMinimal.Visible = False
        '
        'tbHideMinimalConnectors
        '
        Me.tbHideMinimalConnectors.ImageIndex = 41
        Me.tbHideMinimalConnectors.Name = "tbHideMinimalConnectors"
        Me.tbHideMinimalConnectors.Tag = "HideMinimalConnectors"
        Me.tbHideMinimalConnectors.ToolTipText = "Hide Minimal Connectors for Selected Object"
        Me.tbHideMinimalConnectors.Visible = False
        '
        'tbFilterBoxes
        '
        Me.tbFilterBoxes.ImageIndex = 59
        Me.tbFilterBoxes.Name = "tbFilterBoxes"
        Me.tbFilterBoxes.Tag = "FilterBoxes"
        '
        'ConnectorQuery
        '
        Me.ConnectorQuery.ImageIndex = 58
        Me.ConnectorQuery.Name = "ConnectorQuery"
        Me.ConnectorQuery.Tag = "ConnectorQuery"
        Me.ConnectorQuery.ToolTipText = "Modify Connectors Based on Properties"
        '
        'RealignVisible
        '
        Me.RealignVisible.ImageIndex = 49
        Me.RealignVisible.Name = "RealignVisible"
        Me.RealignVisible.Tag = "RealignVisible"
        Me.RealignVisible.ToolTipText = "Realign All Visible Boxes"
        '
        'Separator5
        '
        Me.Separator5.Name = "Separator5"
        Me.Separator5.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        Me.Separator5.Tag = ""
        '
        'ShowBoxTQApplied
        '
        Me.ShowBoxTQApplied.ImageIndex = 64
        Me.ShowBoxTQApplied.Name = "ShowBoxTQApplied"
        Me.ShowBoxTQApplied.Pushed = True
        Me.ShowBoxTQApplied.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowBoxTQApplied.Tag = "ShowBoxTQApplied"
        Me.ShowBoxTQApplied.ToolTipText = "Display Temperature and Applied Heat"
        '
        'ShowBoxQApplied
        '
        Me.ShowBoxQApplied.ImageIndex = 34
        Me.ShowBoxQApplied.Name = "ShowBoxQApplied"
        Me.ShowBoxQApplied.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowBoxQApplied.Tag = "ShowBoxQApplied"
        Me.ShowBoxQApplied.ToolTipText = "Display Applied Heat"
        '
        'ShowBoxEnvironment
        '
        Me.ShowBoxEnvironment.ImageIndex = 66
        Me.ShowBoxEnvironment.Name = "ShowBoxEnvironment"
        Me.ShowBoxEnvironment.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowBoxEnvironment.Tag = "ShowBoxEnvironment"
        Me.ShowBoxEnvironment.ToolTipText = "Display Environment"
        '
        'ShowBoxTemperature
        '
        Me.ShowBoxTemperature.ImageIndex = 35
        Me.ShowBoxTemperature.Name = "ShowBoxTemperature"
        Me.ShowBoxTemperature.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowBoxTemperature.Tag = "ShowBoxTemperature"
        Me.ShowBoxTemperature.ToolTipText = "Display Temperature"
        '
        'ShowBoxTMax
        '
        Me.ShowBoxTMax.ImageIndex = 60
        Me.ShowBoxTMax.Name = "ShowBoxTMax"
        Me.ShowBoxTMax.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowBoxTMax.Tag = "ShowBoxTMax"
        '
        'ShowBoxTMin
        '
        Me.ShowBoxTMin.ImageIndex = 61
        Me.ShowBoxTMin.Name = "ShowBoxTMin"
        Me.ShowBoxTMin.Tag = "ShowBoxTMin"
        '
        'ShowBoxImbalance
        '
        Me.ShowBoxImbalance.ImageIndex = 36
        Me.ShowBoxImbalance.Name = "ShowBoxImbalance"
        Me.ShowBoxImbalance.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowBoxImbalance.Tag = "ShowBoxImbalance"
        Me.ShowBoxImbalance.ToolTipText = "Display Heat Imbalance"
        '
        'ShowBoxNothing
        '
        Me.ShowBoxNothing.ImageIndex = 67
        Me.ShowBoxNothing.Name = "ShowBoxNothing"
        Me.ShowBoxNothing.Tag = "ShowBoxNothing"
        '
        'Separator6
        '
        Me.Separator6.Name = "Separator6"
        Me.Separator6.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ShowQTotal
        '
        Me.ShowQTotal.ImageIndex = 29
        Me.ShowQTotal.Name = "ShowQTotal"
        Me.ShowQTotal.Pushed = True
        Me.ShowQTotal.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowQTotal.Tag = "ShowQTotal"
        Me.ShowQTotal.ToolTipText = "Display Total Heat Flow"
        '
        'ShowQLin
        '
        Me.ShowQLin.ImageIndex = 30
        Me.ShowQLin.Name = "ShowQLin"
        Me.ShowQLin.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowQLin.Tag = "ShowQLin"
        Me.ShowQLin.ToolTipText = "Display Linear Heat Flow"
        '
        'ShowQRad
        '
        Me.ShowQRad.ImageIndex = 31
        Me.ShowQRad.Name = "ShowQRad"
        Me.ShowQRad.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowQRad.Tag = "ShowQRad"
        Me.ShowQRad.ToolTipText = "Display Radiative Heat Flow"
        '
        'ShowQRdk
        '
        Me.ShowQRdk.ImageIndex = 51
        Me.ShowQRdk.Name = "ShowQRdk"
        Me.ShowQRdk.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowQRdk.Tag = "ShowQRdk"
        Me.ShowQRdk.ToolTipText = "Display Radk Heat Flow"
        '
        'ShowGLin
        '
        Me.ShowGLin.ImageIndex = 32
        Me.ShowGLin.Name = "ShowGLin"
        Me.ShowGLin.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowGLin.Tag = "ShowGLin"
        Me.ShowGLin.ToolTipText = "Display Linear Conductance"
        '
        'ShowGRad
        '
        Me.ShowGRad.ImageIndex = 33
        Me.ShowGRad.Name = "ShowGRad"
        Me.ShowGRad.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowGRad.Tag = "ShowGRad"
        Me.ShowGRad.ToolTipText = "Display Radiative Conductance"
        '
        'ShowGRdk
        '
        Me.ShowGRdk.ImageIndex = 50
        Me.ShowGRdk.Name = "ShowGRdk"
        Me.ShowGRdk.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowGRdk.Tag = "ShowGRdk"
        Me.ShowGRdk.ToolTipText = "Display Radk Conductance"
        '
        'ShowConnectorNothing
        '
        Me.ShowConnectorNothing.ImageIndex = 68
        Me.ShowConnectorNothing.Name = "ShowConnectorNothing"
        Me.ShowConnectorNothing.Tag = "ShowConnectorNothing"
        '
        'Separator7
        '
        Me.Separator7.Name = "Separator7"
        Me.Separator7.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ShowLinUnconnected
        '
        Me.ShowLinUnconnected.ImageIndex = 62
        Me.ShowLinUnconnected.Name = "ShowLinUnconnected"
        Me.ShowLinUnconnected.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowLinUnconnected.Tag = "ShowLinUnconnected"
        '
        'ShowRadUnconnected
        '
        Me.ShowRadUnconnected.ImageIndex = 63
        Me.ShowRadUnconnected.Name = "ShowRadUnconnected"
        Me.ShowRadUnconnected.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ShowRadUnconnected.Tag = "ShowRadUnconnected"
        '
        'Separator7A
        '
        Me.Separator7A.Name = "Separator7A"
        Me.Separator7A.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'HideToolTip
        '
        Me.HideToolTip.ImageIndex = 42
        Me.HideToolTip.Name = "HideToolTip"
        Me.HideToolTip.Tag = "HideToolTip"
        Me.HideToolTip.ToolTipText = "Hide ToolTip"
        '
        'LockToolTip
        '
        Me.LockToolTip.ImageIndex = 44
        Me.LockToolTip.Name = "LockToolTip"
        Me.LockToolTip.Pushed = True
        Me.LockToolTip.Tag = "LockToolTip"
        Me.LockToolTip.ToolTipText = "Lock ToolTip in TopRight"
        '
        'FloatToolTip
        '
        Me.FloatToolTip.ImageIndex = 43
        Me.FloatToolTip.Name = "FloatToolTip"
        Me.FloatToolTip.Tag = "FloatToolTip"
        Me.FloatToolTip.ToolTipText = "Allow ToolTip to Float"
        Me.FloatToolTip.Visible = False
        '
        'Separator8
        '
        Me.Separator8.Name = "Separator8"
        Me.Separator8.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ColorBar
        '
        Me.ColorBar.ImageIndex = 45
        Me.ColorBar.Name = "ColorBar"
        Me.ColorBar.Pushed = True
        Me.ColorBar.Style = System.Windows.Forms.ToolBarButtonStyle.ToggleButton
        Me.ColorBar.Tag = "ColorBar"
        Me.ColorBar.ToolTipText = "Show ColorBar Legend"
        '
        'Separator9
        '
        Me.Separator9.Name = "Separator9"
        Me.Separator9.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbNumericFormat
        '
        Me.tbNumericFormat.DropDownMenu = Me.NumericFormat
        Me.tbNumericFormat.ImageIndex = 47
        Me.tbNumericFormat.Name = "tbNumericFormat"
        Me.tbNumericFormat.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.tbNumericFormat.Tag = "NumericFormat"
        Me.tbNumericFormat.ToolTipText = "Set Numeric Display"
        '
        'NumericFormat
        '
        Me.NumericFormat.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.NoDecimal, Me.OneDecimal, Me.TwoDecimals, Me.ThreeDecimals})
        '
        'NoDecimal
        '
        Me.NoDecimal.Index = 0
        Me.NoDecimal.Text = "0"
        '
        'OneDecimal
        '
        Me.OneDecimal.Checked = True
        Me.OneDecimal.Index = 1
        Me.OneDecimal.Text = "0.0"
        '
        'TwoDecimals
        '
        Me.TwoDecimals.Index = 2
        Me.TwoDecimals.Text = "0.00"
        '
        'ThreeDecimals
        '
        Me.ThreeDecimals.Index = 3
        Me.ThreeDecimals.Text = "0.000"
        '
        'Separator10
        '
        Me.Separator10.Name = "Separator10"
        Me.Separator10.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'Animate
        '
        Me.Animate.ImageIndex = 48
        Me.Animate.Name = "Animate"
        Me.Animate.Tag = "Animate"
        Me.Animate.ToolTipText = "Animate through Time"
        '
        'Separator11
        '
        Me.Separator11.Name = "Separator11"
        Me.Separator11.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'MoveLeft
        '
        Me.MoveLeft.ImageIndex = 54
        Me.MoveLeft.Name = "MoveLeft"
        Me.MoveLeft.Tag = "MoveLeft"
        Me.MoveLeft.ToolTipText = "Move Entire HeatMap Left"
        '
        'MoveRight
        '
        Me.MoveRight.ImageIndex = 55
        Me.MoveRight.Name = "MoveRight"
        Me.MoveRight.Tag = "MoveRight"
        Me.MoveRight.ToolTipText = "Move Entire HeatMap Right"
        '
        'MoveUp
        '
        Me.MoveUp.ImageIndex = 56
        Me.MoveUp.Name = "MoveUp"
        Me.MoveUp.Tag = "MoveUp"
        Me.MoveUp.ToolTipText = "Move Entire HeatMap Up"
        '
        'MoveDown
        '
        Me.MoveDown.ImageIndex = 53
        Me.MoveDown.Name = "MoveDown"
        Me.MoveDown.Tag = "MoveDown"
        Me.MoveDown.ToolTipText = "Move Entire HeatMap Down"
        '
        'Separator12
        '
        Me.Separator12.Name = "Separator12"
        Me.Separator12.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'ToolBarButton1
        '
        Me.ToolBarButton1.ImageIndex = 65
        Me.ToolBarButton1.Name = "ToolBarButton1"
        Me.ToolBarButton1.Tag = "NetworkReport"
        '
        'Help
        '
        Me.Help.ImageIndex = 57
        Me.Help.Name = "Help"
        Me.Help.Tag = "Help"
        Me.Help.ToolTipText = "Display Help"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TempTab)
        Me.TabControl1.Controls.Add(Me.GroupTab)
        Me.TabControl1.Controls.Add(Me.PrefTab)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TabControl1.Location = New System.Drawing.Point(0, 44)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(224, 825)
        Me.TabControl1.TabIndex = 0
        '
        'TempTab
        '
        Me.TempTab.Controls.Add(Me.CanvasToolBar)
        Me.TempTab.Location = New System.Drawing.Point(4, 22)
        Me.TempTab.Name = "TempTab"
        Me.TempTab.Size = New System.Drawing.Size(216, 799)
        Me.TempTab.TabIndex = 0
        Me.TempTab.Text = "Temp"
        '
        'CanvasToolBar
        '
        Me.CanvasToolBar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.CanvasTB_LoadGroups, Me.CanvasTB_Sep1, Me.CanvasTB_AddGroups, Me.CanvasTB_ClearGroups, Me.CanvasTB_ShowCanvas, Me.CanvasTB_Sep2, Me.CanvasTB_Toggle})
        Me.CanvasToolBar.ButtonSize = New System.Drawing.Size(31, 30)
        Me.CanvasToolBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CanvasToolBar.DropDownArrows = True
        Me.CanvasToolBar.ImageList = Me.GroupToolBarImages
        Me.CanvasToolBar.Location = New System.Drawing.Point(0, 763)
        Me.CanvasToolBar.Name = "CanvasToolBar"
        Me.CanvasToolBar.ShowToolTips = True
        Me.CanvasToolBar.Size = New System.Drawing.Size(216, 36)
        Me.CanvasToolBar.TabIndex = 5
        '
        'CanvasTB_LoadGroups
        '
        Me.CanvasTB_LoadGroups.ImageIndex = 5
        Me.CanvasTB_LoadGroups.Name = "CanvasTB_LoadGroups"
        Me.CanvasTB_LoadGroups.Tag = "LoadGroups"
        Me.CanvasTB_LoadGroups.ToolTipText = "Load Groups from File"
        '
        'CanvasTB_Sep1
        '
        Me.CanvasTB_Sep1.Name = "CanvasTB_Sep1"
        Me.CanvasTB_Sep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CanvasTB_AddGroups
        '
        Me.CanvasTB_AddGroups.DropDownMenu = Me.CanvasesForAdding
        Me.CanvasTB_AddGroups.ImageIndex = 7
        Me.CanvasTB_AddGroups.Name = "CanvasTB_AddGroups"
        Me.CanvasTB_AddGroups.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.CanvasTB_AddGroups.Tag = "AddGroupsToCanvas"
        Me.CanvasTB_AddGroups.ToolTipText = "Add Groups to Canvas"
        '
        'CanvasesForAdding
        '
        Me.CanvasesForAdding.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddAllMajorGroupsTB, Me.AddAllMinorGroupsTB, Me.AddAllSubGroupsTB, Me.AddAllSub2GroupsTB, Me.AddAllSub3GroupsTB, Me.AddGroupsTB_Sep, Me.AddSelMajorGroup, Me.AddSelMinorGroup, Me.AddSelSubGroup, Me.AddSelSub2Group, Me.AddSelSub3Group, Me.MenuItem3, Me.MakeSuperGroupCanvases})
        '
        'AddAllMajorGroupsTB
        '
        Me.AddAllMajorGroupsTB.Index = 0
        Me.AddAllMajorGroupsTB.Text = "All Major Groups"
        '
        'AddAllMinorGroupsTB
        '
        Me.AddAllMinorGroupsTB.Index = 1
        Me.AddAllMinorGroupsTB.Text = "All Minor Groups"
        '
        'AddAllSubGroupsTB
        '
        Me.AddAllSubGroupsTB.Index = 2
        Me.AddAllSubGroupsTB.Text = "All Sub Groups"
        '
        'AddAllSub2GroupsTB
        '
        Me.AddAllSub2GroupsTB.Index = 3
        Me.AddAllSub2GroupsTB.Text = "All Sub2 Groups"
        '
        'AddAllSub3GroupsTB
        '
        Me.AddAllSub3GroupsTB.Index = 4
        Me.AddAllSub3GroupsTB.Text = "All Sub3 Groups"
        '
        'AddGroupsTB_Sep
        '
        Me.AddGroupsTB_Sep.Index = 5
        Me.AddGroupsTB_Sep.Text = "-"
        '
        'AddSelMajorGroup
        '
        Me.AddSelMajorGroup.Index = 6
        Me.AddSelMajorGroup.Text = "Selected Major Group"
        '
        'AddSelMinorGroup
        '
        Me.AddSelMinorGroup.Index = 7
        Me.AddSelMinorGroup.Text = "Selected Minor Group"
        '
        'AddSelSubGroup
        '
        Me.AddSelSubGroup.Index = 8
        Me.AddSelSubGroup.Text = "Selected Sub Group"
        '
        'AddSelSub2Group
        '
        Me.AddSelSub2Group.Index = 9
        Me.AddSelSub2Group.Text = "Selected Sub2 Group"
        '
        'AddSelSub3Group
        '
        Me.AddSelSub3Group.Index = 10
        Me.AddSelSub3Group.Text = "Selected Sub3 Group"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = 11
        Me.MenuItem3.Text = "-"
        '
        'MakeSuperGroupCanvases
        '
        Me.MakeSuperGroupCanvases.Index = 12
        Me.MakeSuperGroupCanvases.Text = "Make SuperGroup Canvases"
        '
        'CanvasTB_ClearGroups
        '
        Me.CanvasTB_ClearGroups.DropDownMenu = Me.CanvasesForClearing
        Me.CanvasTB_ClearGroups.ImageIndex = 8
        Me.CanvasTB_ClearGroups.Name = "CanvasTB_ClearGroups"
        Me.CanvasTB_ClearGroups.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.CanvasTB_ClearGroups.Tag = "ClearCanvas"
        Me.CanvasTB_ClearGroups.ToolTipText = "Clear Selected Canvas"
        '
        'CanvasesForClearing
        '
        Me.CanvasesForClearing.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ClearMajorCanvas, Me.ClearMinorCanvas, Me.ClearSubCanvas, Me.ClearSub2Canvas, Me.ClearSub3Canvas})
        '
        'ClearMajorCanvas
        '
        Me.ClearMajorCanvas.Index = 0
        Me.ClearMajorCanvas.Text = "Major Groups"
        '
        'ClearMinorCanvas
        '
        Me.ClearMinorCanvas.Index = 1
        Me.ClearMinorCanvas.Text = "Minor Groups"
        '
        'ClearSubCanvas
        '
        Me.ClearSubCanvas.Index = 2
        Me.ClearSubCanvas.Text = "Sub Groups"
        '
        'ClearSub2Canvas
        '
        Me.ClearSub2Canvas.Index = 3
        Me.ClearSub2Canvas.Text = "Sub2 Groups"
        '
        'ClearSub3Canvas
        '
        Me.ClearSub3Canvas.Index = 4
        Me.ClearSub3Canvas.Text = "Sub3 Groups"
        '
        'CanvasTB_ShowCanvas
        '
        Me.CanvasTB_ShowCanvas.DropDownMenu = Me.CanvasesForShowing
        Me.CanvasTB_ShowCanvas.ImageIndex = 9
        Me.CanvasTB_ShowCanvas.Name = "CanvasTB_ShowCanvas"
        Me.CanvasTB_ShowCanvas.Style = System.Windows.Forms.ToolBarButtonStyle.DropDownButton
        Me.CanvasTB_ShowCanvas.Tag = "ShowCanvas"
        Me.CanvasTB_ShowCanvas.ToolTipText = "Display Selected Canvas"
        '
        'CanvasesForShowing
        '
        Me.CanvasesForShowing.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.ShowMajorCanvas, Me.ShowMinorCanvas, Me.ShowSubCanvas, Me.ShowSub2Canvas, Me.ShowSub3Canvas, Me.MenuItem1, Me.ShowSuperMinorCanvas, Me.ShowSuperSubCanvas, Me.ShowSuperSub2Canvas, Me.ShowSuperSub3Canvas})
        '
        'ShowMajorCanvas
        '
        Me.ShowMajorCanvas.Index = 0
        Me.ShowMajorCanvas.Text = "Major Groups"
        '
        'ShowMinorCanvas
        '
        Me.ShowMinorCanvas.Index = 1
        Me.ShowMinorCanvas.Text = "Minor Groups"
        '
        'ShowSubCanvas
        '
        Me.ShowSubCanvas.Index = 2
        Me.ShowSubCanvas.Text = "Sub Groups"
        '
        'ShowSub2Canvas
        '
        Me.ShowSub2Canvas.Index = 3
        Me.ShowSub2Canvas.Text = "Sub2 Groups"
        '
        'ShowSub3Canvas
        '
        Me.ShowSub3Canvas.Index = 4
        Me.ShowSub3Canvas.Text = "Sub3 Groups"
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 5
        Me.MenuItem1.Text = "-"
        '
        'ShowSuperMinorCanvas
        '
        Me.ShowSuperMinorCanvas.Index = 6
        Me.ShowSuperMinorCanvas.Text = "Super Minor Groups"
        '
        'ShowSuperSubCanvas
        '
        Me.ShowSuperSubCanvas.Index = 7
        Me.ShowSuperSubCanvas.Text = "Super Sub Groups"
        '
        'ShowSuperSub2Canvas
        '
        Me.ShowSuperSub2Canvas.Index = 8
        Me.ShowSuperSub2Canvas.Text = "Super Sub2 Groups"
        '
        'ShowSuperSub3Canvas
        '
        Me.ShowSuperSub3Canvas.Index = 9
        Me.ShowSuperSub3Canvas.Text = "Super Sub3 Groups"
        '
        'CanvasTB_Sep2
        '
        Me.CanvasTB_Sep2.Name = "CanvasTB_Sep2"
        Me.CanvasTB_Sep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'CanvasTB_Toggle
        '
        Me.CanvasTB_Toggle.ImageIndex = 10
        Me.CanvasTB_Toggle.Name = "CanvasTB_Toggle"
        Me.CanvasTB_Toggle.Tag = "Toggle"
        Me.CanvasTB_Toggle.ToolTipText = "Toggle Between Plot and Graphical HeatMap"
        '
        'GroupToolBarImages
        '
        Me.GroupToolBarImages.ImageStream = CType(resources.GetObject("GroupToolBarImages.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.GroupToolBarImages.TransparentColor = System.Drawing.Color.Transparent
        Me.GroupToolBarImages.Images.SetKeyName(0, "")
        Me.GroupToolBarImages.Images.SetKeyName(1, "")
        Me.GroupToolBarImages.Images.SetKeyName(2, "")
        Me.GroupToolBarImages.Images.SetKeyName(3, "")
        Me.GroupToolBarImages.Images.SetKeyName(4, "")
        Me.GroupToolBarImages.Images.SetKeyName(5, "")
        Me.GroupToolBarImages.Images.SetKeyName(6, "")
        Me.GroupToolBarImages.Images.SetKeyName(7, "AddGroups_To_Canvas.bmp")
        Me.GroupToolBarImages.Images.SetKeyName(8, "Clear_Canvas.bmp")
        Me.GroupToolBarImages.Images.SetKeyName(9, "Show_Canvas.bmp")
        Me.GroupToolBarImages.Images.SetKeyName(10, "Toggle_Plot_GHM.bmp")
        '
        'GroupTab
        '
        Me.GroupTab.Controls.Add(Me.txtFilter)
        Me.GroupTab.Controls.Add(Me.lblFilter)
        Me.GroupTab.Controls.Add(Me.NodesInGroup)
        Me.GroupTab.Controls.Add(Me.GroupToolbar)
        Me.GroupTab.Controls.Add(Me.GroupList)
        Me.GroupTab.Location = New System.Drawing.Point(4, 22)
        Me.GroupTab.Name = "GroupTab"
        Me.GroupTab.Size = New System.Drawing.Size(216, 799)
        Me.GroupTab.TabIndex = 4
        Me.GroupTab.Text = "Groups"
        '
        'txtFilter
        '
        Me.txtFilter.Location = New System.Drawing.Point(37, 770)
        Me.txtFilter.Name = "txtFilter"
        Me.txtFilter.Size = New System.Drawing.Size(168, 20)
        Me.txtFilter.TabIndex = 6
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(8, 773)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblFilter.TabIndex = 5
        Me.lblFilter.Text = "Filter"
        '
        'NodesInGroup
        '
        Me.NodesInGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.NodesInGroup.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.NodesInGroup.HideSelection = False
        Me.NodesInGroup.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1})
        Me.NodesInGroup.LabelWrap = False
        Me.NodesInGroup.Location = New System.Drawing.Point(8, 515)
        Me.NodesInGroup.Name = "NodesInGroup"
        Me.NodesInGroup.Size = New System.Drawing.Size(200, 248)
        Me.NodesInGroup.TabIndex = 5
        Me.NodesInGroup.UseCompatibleStateImageBehavior = False
        Me.NodesInGroup.View = System.Windows.Forms.View.Details
        '
        'GroupToolbar
        '
        Me.GroupToolbar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupToolbar.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.GTB_Add, Me.GTB_Delete, Me.GTB_MakeList, Me.GTB_SubToGroup, Me.GTB_Load, Me.GTB_Save})
        Me.GroupToolbar.ButtonSize = New System.Drawing.Size(31, 30)
        Me.GroupToolbar.Divider = False
        Me.GroupToolbar.Dock = System.Windows.Forms.DockStyle.None
        Me.GroupToolbar.DropDownArrows = True
        Me.GroupToolbar.ImageList = Me.GroupToolBarImages
        Me.GroupToolbar.Location = New System.Drawing.Point(8, 388)
        Me.GroupToolbar.Name = "GroupToolbar"
        Me.GroupToolbar.ShowToolTips = True
        Me.GroupToolbar.Size = New System.Drawing.Size(200, 34)
        Me.GroupToolbar.TabIndex = 4
        '
        'GTB_Add
        '
        Me.GTB_Add.ImageIndex = 0
        Me.GTB_Add.Name = "GTB_Add"
        Me.GTB_Add.Tag = "Add"
        '
        'GTB_Delete
        '
        Me.GTB_Delete.ImageIndex = 1
        Me.GTB_Delete.Name = "GTB_Delete"
        Me.GTB_Delete.Tag = "Delete"
        '
        'GTB_MakeList
        '
        Me.GTB_MakeList.ImageIndex = 6
        Me.GTB_MakeList.Name = "GTB_MakeList"
        Me.GTB_MakeList.Tag = "GroupsFromList"
        '
        'GTB_SubToGroup
        '
        Me.GTB_SubToGroup.ImageIndex = 4
        Me.GTB_SubToGroup.Name = "GTB_SubToGroup"
        Me.GTB_SubToGroup.Tag = "SubmodelsToGroups"
        '
        'GTB_Load
        '
        Me.GTB_Load.ImageIndex = 5
        Me.GTB_Load.Name = "GTB_Load"
        Me.GTB_Load.Tag = "Load"
        '
        'GTB_Save
        '
        Me.GTB_Save.ImageIndex = 3
        Me.GTB_Save.Name = "GTB_Save"
        Me.GTB_Save.Tag = "Save"
        '
        'GroupList
        '
        Me.GroupList.AllowDrop = True
        Me.GroupList.HideSelection = False
        Me.GroupList.LabelEdit = True
        Me.GroupList.Location = New System.Drawing.Point(8, 3)
        Me.GroupList.Name = "GroupList"
        TreeNode1.Name = ""
        TreeNode1.Text = "Not In Group"
        TreeNode2.Name = ""
        TreeNode2.Text = "Groups"
        Me.GroupList.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2})
        Me.GroupList.Size = New System.Drawing.Size(200, 379)
        Me.GroupList.TabIndex = 3
        '
        'PrefTab
        '
        Me.PrefTab.Controls.Add(Me.CombineStructureAndInsulationBoxes)
        Me.PrefTab.Controls.Add(Me.DrawSpecialHeatToSpace)
        Me.PrefTab.Controls.Add(Me.RemoveEnvFromHeatToSpace)
        Me.PrefTab.Controls.Add(Me.CompactToolTip)
        Me.PrefTab.Controls.Add(Me.AutoSaveInterval)
        Me.PrefTab.Controls.Add(Me.lblAutoSaveInterval)
        Me.PrefTab.Controls.Add(Me.DrawCompoundConnectors)
        Me.PrefTab.Controls.Add(Me.Label5)
        Me.PrefTab.Controls.Add(Me.HighlightVisibleConnectors)
        Me.PrefTab.Controls.Add(Me.lblTo)
        Me.PrefTab.Controls.Add(Me.lblFrom)
        Me.PrefTab.Controls.Add(Me.RadCondUnitsTo)
        Me.PrefTab.Controls.Add(Me.RadCondUnitsFrom)
        Me.PrefTab.Controls.Add(Me.LinCondUnitsTo)
        Me.PrefTab.Controls.Add(Me.LinCondUnitsFrom)
        Me.PrefTab.Controls.Add(Me.CapUnitsTo)
        Me.PrefTab.Controls.Add(Me.CapUnitsFrom)
        Me.PrefTab.Controls.Add(Me.HeatUnitsTo)
        Me.PrefTab.Controls.Add(Me.HeatUnitsFrom)
        Me.PrefTab.Controls.Add(Me.TempUnitsTo)
        Me.PrefTab.Controls.Add(Me.TempUnitsFrom)
        Me.PrefTab.Controls.Add(Me.TimeUnitsTo)
        Me.PrefTab.Controls.Add(Me.TimeUnitsFrom)
        Me.PrefTab.Controls.Add(Me.Label12)
        Me.PrefTab.Controls.Add(Me.OutputMatrixOptions)
        Me.PrefTab.Controls.Add(Me.Label11)
        Me.PrefTab.Controls.Add(Me.TextFont)
        Me.PrefTab.Controls.Add(Me.SaveUndoActions)
        Me.PrefTab.Controls.Add(Me.LinkCanvasAndTreeSelection)
        Me.PrefTab.Controls.Add(Me.Label2)
        Me.PrefTab.Controls.Add(Me.Label1)
        Me.PrefTab.Controls.Add(Me.SigmaComboBox)
        Me.PrefTab.Controls.Add(Me.Label3)
        Me.PrefTab.Controls.Add(Me.Label4)
        Me.PrefTab.Controls.Add(Me.lb)
        Me.PrefTab.Controls.Add(Me.l)
        Me.PrefTab.Controls.Add(Me.lblTime)
        Me.PrefTab.Controls.Add(Me.TextFontSize)
        Me.PrefTab.Controls.Add(Me.lbl)
        Me.PrefTab.Controls.Add(Me.lblRadCond)
        Me.PrefTab.Controls.Add(Me.Capacit)
        Me.PrefTab.Controls.Add(Me.DecimalPlaces)
        Me.PrefTab.Controls.Add(Me.Label13)
        Me.PrefTab.Controls.Add(Me.Label14)
        Me.PrefTab.Controls.Add(Me.IncludeTemp)
        Me.PrefTab.Controls.Add(Me.Label15)
        Me.PrefTab.Controls.Add(Me.IncludeHeat)
        Me.PrefTab.Controls.Add(Me.IncludeEnv)
        Me.PrefTab.Controls.Add(Me.IncludeSink)
        Me.PrefTab.Controls.Add(Me.IncludeBL)
        Me.PrefTab.Controls.Add(Me.IncludeCap)
        Me.PrefTab.Controls.Add(Me.Label16)
        Me.PrefTab.Location = New System.Drawing.Point(4, 22)
        Me.PrefTab.Name = "PrefTab"
        Me.PrefTab.Size = New System.Drawing.Size(216, 799)
        Me.PrefTab.TabIndex = 5
        Me.PrefTab.Text = "Preferences"
        '
        'CombineStructureAndInsulationBoxes
        '
        Me.CombineStructureAndInsulationBoxes.AutoSize = True
        Me.CombineStructureAndInsulationBoxes.Location = New System.Drawing.Point(8, 610)
        Me.CombineStructureAndInsulationBoxes.Name = "CombineStructureAndInsulationBoxes"
        Me.CombineStructureAndInsulationBoxes.Size = New System.Drawing.Size(201, 17)
        Me.CombineStructureAndInsulationBoxes.TabIndex = 37
        Me.CombineStructureAndInsulationBoxes.Text = "Combine Structure / Insulation Boxes"
        Me.CombineStructureAndInsulationBoxes.UseVisualStyleBackColor = True
        '
        'DrawSpecialHeatToSpace
        '
        Me.DrawSpecialHeatToSpace.AutoSize = True
        Me.DrawSpecialHeatToSpace.Location = New System.Drawing.Point(8, 590)
        Me.DrawSpecialHeatToSpace.Name = "DrawSpecialHeatToSpace"
        Me.DrawSpecialHeatToSpace.Size = New System.Drawing.Size(191, 17)
        Me.DrawSpecialHeatToSpace.TabIndex = 36
        Me.DrawSpecialHeatToSpace.Text = "Draw Special Connector to SPACE"
        Me.DrawSpecialHeatToSpace.UseVisualStyleBackColor = True
        '
        'RemoveEnvFromHeatToSpace
        '
        Me.RemoveEnvFromHeatToSpace.AutoSize = True
        Me.RemoveEnvFromHeatToSpace.Location = New System.Drawing.Point(8, 570)
        Me.RemoveEnvFromHeatToSpace.Name = "RemoveEnvFromHeatToSpace"
        Me.RemoveEnvFromHeatToSpace.Size = New System.Drawing.Size(183, 17)
        Me.RemoveEnvFromHeatToSpace.TabIndex = 35
        Me.RemoveEnvFromHeatToSpace.Text = "Remove Env from Heat to Space"
        Me.RemoveEnvFromHeatToSpace.UseVisualStyleBackColor = True
        '
        'CompactToolTip
        '
        Me.CompactToolTip.AutoSize = True
        Me.CompactToolTip.Location = New System.Drawing.Point(8, 710)
        Me.CompactToolTip.Name = "CompactToolTip"
        Me.CompactToolTip.Size = New System.Drawing.Size(110, 17)
        Me.CompactToolTip.TabIndex = 34
        Me.CompactToolTip.Text = "Compact Tool Tip"
        Me.CompactToolTip.UseVisualStyleBackColor = True
        '
        'AutoSaveInterval
        '
        Me.AutoSaveInterval.FormattingEnabled = True
        Me.AutoSaveInterval.Items.AddRange(New Object() {"0", "5", "10", "15", "20", "30", "60"})
        Me.AutoSaveInterval.Location = New System.Drawing.Point(142, 524)
        Me.AutoSaveInterval.Name = "AutoSaveInterval"
        Me.AutoSaveInterval.Size = New System.Drawing.Size(58, 21)
        Me.AutoSaveInterval.TabIndex = 33
        '
        'lblAutoSaveInterval
        '
        Me.lblAutoSaveInterval.AutoSize = True
        Me.lblAutoSaveInterval.Location = New System.Drawing.Point(11, 529)
        Me.lblAutoSaveInterval.Name = "lblAutoSaveInterval"
        Me.lblAutoSaveInterval.Size = New System.Drawing.Size(127, 13)
        Me.lblAutoSaveInterval.TabIndex = 32
        Me.lblAutoSaveInterval.Text = "Layout AutoSave Interval"
        '
        'DrawCompoundConnectors
        '
        Me.DrawCompoundConnectors.Checked = True
        Me.DrawCompoundConnectors.CheckState = System.Windows.Forms.CheckState.Checked
        Me.DrawCompoundConnectors.Location = New System.Drawing.Point(8, 550)
        Me.DrawCompoundConnectors.Name = "DrawCompoundConnectors"
        Me.DrawCompoundConnectors.Size = New System.Drawing.Size(194, 17)
        Me.DrawCompoundConnectors.TabIndex = 31
        Me.DrawCompoundConnectors.Text = "Draw Compound Connectors"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(25, 690)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(77, 13)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "Flow Data Grid"
        '
        'HighlightVisibleConnectors
        '
        Me.HighlightVisibleConnectors.AutoSize = True
        Me.HighlightVisibleConnectors.Location = New System.Drawing.Point(8, 670)
        Me.HighlightVisibleConnectors.Name = "HighlightVisibleConnectors"
        Me.HighlightVisibleConnectors.Size = New System.Drawing.Size(194, 17)
        Me.HighlightVisibleConnectors.TabIndex = 29
        Me.HighlightVisibleConnectors.Text = "Highlight Visible Connectors in Heat"
        Me.HighlightVisibleConnectors.UseVisualStyleBackColor = True
        '
        'lblTo
        '
        Me.lblTo.Location = New System.Drawing.Point(141, 109)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(60, 16)
        Me.lblTo.TabIndex = 28
        Me.lblTo.Text = "To"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblFrom
        '
        Me.lblFrom.Location = New System.Drawing.Point(81, 109)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(60, 16)
        Me.lblFrom.TabIndex = 27
        Me.lblFrom.Text = "From"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RadCondUnitsTo
        '
        Me.RadCondUnitsTo.FormattingEnabled = True
        Me.RadCondUnitsTo.Location = New System.Drawing.Point(142, 247)
        Me.RadCondUnitsTo.Name = "RadCondUnitsTo"
        Me.RadCondUnitsTo.Size = New System.Drawing.Size(60, 21)
        Me.RadCondUnitsTo.TabIndex = 26
        '
        'RadCondUnitsFrom
        '
        Me.RadCondUnitsFrom.FormattingEnabled = True
        Me.RadCondUnitsFrom.Location = New System.Drawing.Point(81, 247)
        Me.RadCondUnitsFrom.Name = "RadCondUnitsFrom"
        Me.RadCondUnitsFrom.Size = New System.Drawing.Size(60, 21)
        Me.RadCondUnitsFrom.TabIndex = 25
        '
        'LinCondUnitsTo
        '
        Me.LinCondUnitsTo.FormattingEnabled = True
        Me.LinCondUnitsTo.Location = New System.Drawing.Point(142, 223)
        Me.LinCondUnitsTo.Name = "LinCondUnitsTo"
        Me.LinCondUnitsTo.Size = New System.Drawing.Size(60, 21)
        Me.LinCondUnitsTo.TabIndex = 24
        '
        'LinCondUnitsFrom
        '
        Me.LinCondUnitsFrom.FormattingEnabled = True
        Me.LinCondUnitsFrom.Location = New System.Drawing.Point(81, 223)
        Me.LinCondUnitsFrom.Name = "LinCondUnitsFrom"
        Me.LinCondUnitsFrom.Size = New System.Drawing.Size(60, 21)
        Me.LinCondUnitsFrom.TabIndex = 23
        '
        'CapUnitsTo
        '
        Me.CapUnitsTo.FormattingEnabled = True
        Me.CapUnitsTo.Location = New System.Drawing.Point(142, 200)
        Me.CapUnitsTo.Name = "CapUnitsTo"
        Me.CapUnitsTo.Size = New System.Drawing.Size(60, 21)
        Me.CapUnitsTo.TabIndex = 22
        '
        'CapUnitsFrom
        '
        Me.CapUnitsFrom.FormattingEnabled = True
        Me.CapUnitsFrom.Location = New System.Drawing.Point(81, 200)
        Me.CapUnitsFrom.Name = "CapUnitsFrom"
        Me.CapUnitsFrom.Size = New System.Drawing.Size(60, 21)
        Me.CapUnitsFrom.TabIndex = 21
        '
        'HeatUnitsTo
        '
        Me.HeatUnitsTo.FormattingEnabled = True
        Me.HeatUnitsTo.Location = New System.Drawing.Point(142, 176)
        Me.HeatUnitsTo.Name = "HeatUnitsTo"
        Me.HeatUnitsTo.Size = New System.Drawing.Size(60, 21)
        Me.HeatUnitsTo.TabIndex = 20
        '
        'HeatUnitsFrom
        '
        Me.HeatUnitsFrom.FormattingEnabled = True
        Me.HeatUnitsFrom.Location = New System.Drawing.Point(81, 176)
        Me.HeatUnitsFrom.Name = "HeatUnitsFrom"
        Me.HeatUnitsFrom.Size = New System.Drawing.Size(60, 21)
        Me.HeatUnitsFrom.TabIndex = 19
        '
        'TempUnitsTo
        '
        Me.TempUnitsTo.FormattingEnabled = True
        Me.TempUnitsTo.Location = New System.Drawing.Point(142, 152)
        Me.TempUnitsTo.Name = "TempUnitsTo"
        Me.TempUnitsTo.Size = New System.Drawing.Size(60, 21)
        Me.TempUnitsTo.TabIndex = 18
        '
        'TempUnitsFrom
        '
        Me.TempUnitsFrom.FormattingEnabled = True
        Me.TempUnitsFrom.Location = New System.Drawing.Point(81, 152)
        Me.TempUnitsFrom.Name = "TempUnitsFrom"
        Me.TempUnitsFrom.Size = New System.Drawing.Size(60, 21)
        Me.TempUnitsFrom.TabIndex = 17
        '
        'TimeUnitsTo
        '
        Me.TimeUnitsTo.FormattingEnabled = True
        Me.TimeUnitsTo.Location = New System.Drawing.Point(142, 128)
        Me.TimeUnitsTo.Name = "TimeUnitsTo"
        Me.TimeUnitsTo.Size = New System.Drawing.Size(60, 21)
        Me.TimeUnitsTo.TabIndex = 16
        '
        'TimeUnitsFrom
        '
        Me.TimeUnitsFrom.FormattingEnabled = True
        Me.TimeUnitsFrom.Location = New System.Drawing.Point(81, 128)
        Me.TimeUnitsFrom.Name = "TimeUnitsFrom"
        Me.TimeUnitsFrom.Size = New System.Drawing.Size(60, 21)
        Me.TimeUnitsFrom.TabIndex = 5
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic) _
            Or System.Drawing.FontStyle.Underline, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(12, 85)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(192, 16)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Unit Preferences"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OutputMatrixOptions
        '
        Me.OutputMatrixOptions.FormattingEnabled = True
        Me.OutputMatrixOptions.Items.AddRange(New Object() {"Show Transient", "Show Selected Timestep", "Show Heat Flow Matrix", "Show Lin Heat Flow Matrix", "Show Rad Heat Flow Matrix", "Show Rdk Heat Flow Matrix", "Show Lin Conductance Matrix", "Show Rad Conductance Matrix", "Show Rdk Conductance Matrix"})
        Me.OutputMatrixOptions.Location = New System.Drawing.Point(8, 426)
        Me.OutputMatrixOptions.Name = "OutputMatrixOptions"
        Me.OutputMatrixOptions.Size = New System.Drawing.Size(192, 21)
        Me.OutputMatrixOptions.TabIndex = 5
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic) _
            Or System.Drawing.FontStyle.Underline, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(12, 402)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(192, 16)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "Heat Flow Table Preferences"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextFont
        '
        Me.TextFont.Items.AddRange(New Object() {"Arial", "Calibri", "Courier New", "Times New Roman"})
        Me.TextFont.Location = New System.Drawing.Point(112, 475)
        Me.TextFont.Name = "TextFont"
        Me.TextFont.Size = New System.Drawing.Size(88, 21)
        Me.TextFont.TabIndex = 12
        Me.TextFont.Text = "Arial"
        '
        'SaveUndoActions
        '
        Me.SaveUndoActions.Checked = True
        Me.SaveUndoActions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SaveUndoActions.Location = New System.Drawing.Point(8, 650)
        Me.SaveUndoActions.Name = "SaveUndoActions"
        Me.SaveUndoActions.Size = New System.Drawing.Size(194, 17)
        Me.SaveUndoActions.TabIndex = 4
        Me.SaveUndoActions.Text = "Save Undo Actions"
        '
        'LinkCanvasAndTreeSelection
        '
        Me.LinkCanvasAndTreeSelection.Checked = True
        Me.LinkCanvasAndTreeSelection.CheckState = System.Windows.Forms.CheckState.Checked
        Me.LinkCanvasAndTreeSelection.Location = New System.Drawing.Point(8, 630)
        Me.LinkCanvasAndTreeSelection.Name = "LinkCanvasAndTreeSelection"
        Me.LinkCanvasAndTreeSelection.Size = New System.Drawing.Size(194, 17)
        Me.LinkCanvasAndTreeSelection.TabIndex = 4
        Me.LinkCanvasAndTreeSelection.Text = "Link Canvas and Tree Selection"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Decimal Places"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Stefan Boltzmann"
        '
        'SigmaComboBox
        '
        Me.SigmaComboBox.Items.AddRange(New Object() {"5.67E-8", "5.67E-12", "5.67E-14", "3.66E-11", "1.71E-9"})
        Me.SigmaComboBox.Location = New System.Drawing.Point(112, 32)
        Me.SigmaComboBox.Name = "SigmaComboBox"
        Me.SigmaComboBox.Size = New System.Drawing.Size(88, 21)
        Me.SigmaComboBox.TabIndex = 0
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 475)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 16)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Text Font"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 499)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 16)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Text Font Size"
        '
        'lb
        '
        Me.lb.Location = New System.Drawing.Point(8, 152)
        Me.lb.Name = "lb"
        Me.lb.Size = New System.Drawing.Size(70, 16)
        Me.lb.TabIndex = 3
        Me.lb.Text = "Temperature"
        '
        'l
        '
        Me.l.Location = New System.Drawing.Point(8, 176)
        Me.l.Name = "l"
        Me.l.Size = New System.Drawing.Size(70, 16)
        Me.l.TabIndex = 3
        Me.l.Text = "Heat"
        '
        'lblTime
        '
        Me.lblTime.Location = New System.Drawing.Point(8, 128)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(70, 16)
        Me.lblTime.TabIndex = 3
        Me.lblTime.Text = "Time"
        '
        'TextFontSize
        '
        Me.TextFontSize.Items.AddRange(New Object() {"9", "10", "11", "12", "14"})
        Me.TextFontSize.Location = New System.Drawing.Point(112, 499)
        Me.TextFontSize.Name = "TextFontSize"
        Me.TextFontSize.Size = New System.Drawing.Size(88, 21)
        Me.TextFontSize.TabIndex = 13
        Me.TextFontSize.Text = "10"
        '
        'lbl
        '
        Me.lbl.Location = New System.Drawing.Point(8, 226)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(70, 16)
        Me.lbl.TabIndex = 3
        Me.lbl.Text = "Lin Cond"
        '
        'lblRadCond
        '
        Me.lblRadCond.Location = New System.Drawing.Point(8, 250)
        Me.lblRadCond.Name = "lblRadCond"
        Me.lblRadCond.Size = New System.Drawing.Size(70, 16)
        Me.lblRadCond.TabIndex = 3
        Me.lblRadCond.Text = "Rad Cond"
        '
        'Capacit
        '
        Me.Capacit.Location = New System.Drawing.Point(8, 202)
        Me.Capacit.Name = "Capacit"
        Me.Capacit.Size = New System.Drawing.Size(70, 16)
        Me.Capacit.TabIndex = 3
        Me.Capacit.Text = "Capacitance"
        '
        'DecimalPlaces
        '
        Me.DecimalPlaces.Items.AddRange(New Object() {"0", "0.0", "0.00", "0.000", "0.0000"})
        Me.DecimalPlaces.Location = New System.Drawing.Point(112, 56)
        Me.DecimalPlaces.Name = "DecimalPlaces"
        Me.DecimalPlaces.Size = New System.Drawing.Size(88, 21)
        Me.DecimalPlaces.TabIndex = 1
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic) _
            Or System.Drawing.FontStyle.Underline, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(8, 452)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(192, 16)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Graphics Preferences"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic) _
            Or System.Drawing.FontStyle.Underline, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(8, 276)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(192, 16)
        Me.Label14.TabIndex = 3
        Me.Label14.Text = "Plot Data Table Preferences"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IncludeTemp
        '
        Me.IncludeTemp.Checked = True
        Me.IncludeTemp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeTemp.Location = New System.Drawing.Point(8, 332)
        Me.IncludeTemp.Name = "IncludeTemp"
        Me.IncludeTemp.Size = New System.Drawing.Size(96, 18)
        Me.IncludeTemp.TabIndex = 6
        Me.IncludeTemp.Text = "Temperature"
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(8, 292)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(192, 32)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Include Selected Parameters when selecting Node / Group:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IncludeHeat
        '
        Me.IncludeHeat.Checked = True
        Me.IncludeHeat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeHeat.Location = New System.Drawing.Point(8, 356)
        Me.IncludeHeat.Name = "IncludeHeat"
        Me.IncludeHeat.Size = New System.Drawing.Size(96, 16)
        Me.IncludeHeat.TabIndex = 7
        Me.IncludeHeat.Text = "Heat Load"
        '
        'IncludeEnv
        '
        Me.IncludeEnv.Checked = True
        Me.IncludeEnv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeEnv.Location = New System.Drawing.Point(8, 380)
        Me.IncludeEnv.Name = "IncludeEnv"
        Me.IncludeEnv.Size = New System.Drawing.Size(96, 16)
        Me.IncludeEnv.TabIndex = 8
        Me.IncludeEnv.Text = "Env Heat"
        '
        'IncludeSink
        '
        Me.IncludeSink.Checked = True
        Me.IncludeSink.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeSink.Location = New System.Drawing.Point(112, 380)
        Me.IncludeSink.Name = "IncludeSink"
        Me.IncludeSink.Size = New System.Drawing.Size(96, 16)
        Me.IncludeSink.TabIndex = 11
        Me.IncludeSink.Text = "Eq Sink"
        '
        'IncludeBL
        '
        Me.IncludeBL.Checked = True
        Me.IncludeBL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeBL.Location = New System.Drawing.Point(112, 356)
        Me.IncludeBL.Name = "IncludeBL"
        Me.IncludeBL.Size = New System.Drawing.Size(96, 16)
        Me.IncludeBL.TabIndex = 10
        Me.IncludeBL.Text = "Backload"
        '
        'IncludeCap
        '
        Me.IncludeCap.Checked = True
        Me.IncludeCap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.IncludeCap.Location = New System.Drawing.Point(112, 332)
        Me.IncludeCap.Name = "IncludeCap"
        Me.IncludeCap.Size = New System.Drawing.Size(96, 18)
        Me.IncludeCap.TabIndex = 9
        Me.IncludeCap.Text = "Capacitance"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic) _
            Or System.Drawing.FontStyle.Underline, System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(8, 8)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(192, 16)
        Me.Label16.TabIndex = 3
        Me.Label16.Text = "General Preferences"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TreeView_Splitter
        '
        Me.TreeView_Splitter.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.TreeView_Splitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TreeView_Splitter.Location = New System.Drawing.Point(224, 44)
        Me.TreeView_Splitter.Name = "TreeView_Splitter"
        Me.TreeView_Splitter.Size = New System.Drawing.Size(4, 825)
        Me.TreeView_Splitter.TabIndex = 5
        Me.TreeView_Splitter.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.HeatFlowGrid)
        Me.Panel1.Controls.Add(Me.HeatFlowGrid_Splitter2)
        Me.Panel1.Controls.Add(Me.OptionsPanel)
        Me.Panel1.Controls.Add(Me.HeatFlowGrid_Splitter1)
        Me.Panel1.Controls.Add(Me.ChartPanel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(228, 44)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1477, 825)
        Me.Panel1.TabIndex = 6
        '
        'HeatFlowGrid
        '
        Me.HeatFlowGrid.AllowUserToAddRows = False
        Me.HeatFlowGrid.AllowUserToDeleteRows = False
        Me.HeatFlowGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.HeatFlowGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HeatFlowGrid.Location = New System.Drawing.Point(0, 640)
        Me.HeatFlowGrid.Name = "HeatFlowGrid"
        Me.HeatFlowGrid.ReadOnly = True
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.Color.Black
        Me.HeatFlowGrid.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.HeatFlowGrid.Size = New System.Drawing.Size(1477, 185)
        Me.HeatFlowGrid.TabIndex = 11
        '
        'HeatFlowGrid_Splitter2
        '
        Me.HeatFlowGrid_Splitter2.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeatFlowGrid_Splitter2.Location = New System.Drawing.Point(0, 636)
        Me.HeatFlowGrid_Splitter2.Name = "HeatFlowGrid_Splitter2"
        Me.HeatFlowGrid_Splitter2.Size = New System.Drawing.Size(1477, 4)
        Me.HeatFlowGrid_Splitter2.TabIndex = 10
        Me.HeatFlowGrid_Splitter2.TabStop = False
        Me.HeatFlowGrid_Splitter2.Visible = False
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.SetAverage)
        Me.OptionsPanel.Controls.Add(Me.ShowQ)
        Me.OptionsPanel.Controls.Add(Me.ShowG)
        Me.OptionsPanel.Controls.Add(Me.ShowT)
        Me.OptionsPanel.Controls.Add(Me.ShowRadMap)
        Me.OptionsPanel.Controls.Add(Me.SortByValue)
        Me.OptionsPanel.Controls.Add(Me.SortBy)
        Me.OptionsPanel.Controls.Add(Me.Display)
        Me.OptionsPanel.Controls.Add(Me.Flter)
        Me.OptionsPanel.Controls.Add(Me.MinPercentageValue)
        Me.OptionsPanel.Controls.Add(Me.MinPercent)
        Me.OptionsPanel.Controls.Add(Me.MinHeatValue)
        Me.OptionsPanel.Controls.Add(Me.MinHeat)
        Me.OptionsPanel.Controls.Add(Me.PictureBox1Focus)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsPanel.Location = New System.Drawing.Point(0, 604)
        Me.OptionsPanel.Name = "OptionsPanel"
        Me.OptionsPanel.Size = New System.Drawing.Size(1477, 32)
        Me.OptionsPanel.TabIndex = 2
        '
        'SetAverage
        '
        Me.SetAverage.ForeColor = System.Drawing.Color.Blue
        Me.SetAverage.Location = New System.Drawing.Point(957, 6)
        Me.SetAverage.Name = "SetAverage"
        Me.SetAverage.Size = New System.Drawing.Size(53, 21)
        Me.SetAverage.TabIndex = 15
        Me.SetAverage.Text = "Set Avg"
        Me.SetAverage.UseVisualStyleBackColor = True
        '
        'ShowQ
        '
        Me.ShowQ.Checked = True
        Me.ShowQ.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowQ.Location = New System.Drawing.Point(328, 8)
        Me.ShowQ.Name = "ShowQ"
        Me.ShowQ.Size = New System.Drawing.Size(80, 16)
        Me.ShowQ.TabIndex = 2
        Me.ShowQ.Text = "HeatFlows"
        '
        'ShowG
        '
        Me.ShowG.Checked = True
        Me.ShowG.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowG.Location = New System.Drawing.Point(232, 8)
        Me.ShowG.Name = "ShowG"
        Me.ShowG.Size = New System.Drawing.Size(120, 16)
        Me.ShowG.TabIndex = 1
        Me.ShowG.Text = "Conductances"
        '
        'ShowT
        '
        Me.ShowT.Checked = True
        Me.ShowT.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowT.Location = New System.Drawing.Point(136, 8)
        Me.ShowT.Name = "ShowT"
        Me.ShowT.Size = New System.Drawing.Size(128, 16)
        Me.ShowT.TabIndex = 0
        Me.ShowT.Text = "Temperatures"
        '
        'ShowRadMap
        '
        Me.ShowRadMap.Checked = True
        Me.ShowRadMap.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowRadMap.Location = New System.Drawing.Point(64, 8)
        Me.ShowRadMap.Name = "ShowRadMap"
        Me.ShowRadMap.Size = New System.Drawing.Size(78, 16)
        Me.ShowRadMap.TabIndex = 12
        Me.ShowRadMap.Text = "RadMap"
        '
        'SortByValue
        '
        Me.SortByValue.Items.AddRange(New Object() {"Type then Node", "Type then Cond", "Type then Temp", "Type then Heat"})
        Me.SortByValue.Location = New System.Drawing.Point(824, 6)
        Me.SortByValue.Name = "SortByValue"
        Me.SortByValue.Size = New System.Drawing.Size(128, 21)
        Me.SortByValue.TabIndex = 11
        Me.SortByValue.Text = "Type then Heat"
        '
        'SortBy
        '
        Me.SortBy.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SortBy.Location = New System.Drawing.Point(760, 8)
        Me.SortBy.Name = "SortBy"
        Me.SortBy.Size = New System.Drawing.Size(58, 16)
        Me.SortBy.TabIndex = 10
        Me.SortBy.Text = "Sort By"
        '
        'Display
        '
        Me.Display.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Display.Location = New System.Drawing.Point(3, 8)
        Me.Display.Name = "Display"
        Me.Display.Size = New System.Drawing.Size(64, 16)
        Me.Display.TabIndex = 9
        Me.Display.Text = "Display"
        '
        'Flter
        '
        Me.Flter.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Flter.Location = New System.Drawing.Point(408, 8)
        Me.Flter.Name = "Flter"
        Me.Flter.Size = New System.Drawing.Size(80, 16)
        Me.Flter.TabIndex = 8
        Me.Flter.Text = "Heat Filter"
        '
        'MinPercentageValue
        '
        Me.MinPercentageValue.Location = New System.Drawing.Point(712, 6)
        Me.MinPercentageValue.Name = "MinPercentageValue"
        Me.MinPercentageValue.Size = New System.Drawing.Size(40, 20)
        Me.MinPercentageValue.TabIndex = 7
        Me.MinPercentageValue.Text = "1"
        '
        'MinPercent
        '
        Me.MinPercent.Location = New System.Drawing.Point(608, 8)
        Me.MinPercent.Name = "MinPercent"
        Me.MinPercent.Size = New System.Drawing.Size(112, 16)
        Me.MinPercent.TabIndex = 6
        Me.MinPercent.Text = "Min Percentage:"
        '
        'MinHeatValue
        '
        Me.MinHeatValue.Location = New System.Drawing.Point(560, 6)
        Me.MinHeatValue.Name = "MinHeatValue"
        Me.MinHeatValue.Size = New System.Drawing.Size(40, 20)
        Me.MinHeatValue.TabIndex = 5
        Me.MinHeatValue.Text = "0.001"
        '
        'MinHeat
        '
        Me.MinHeat.Checked = True
        Me.MinHeat.Location = New System.Drawing.Point(488, 8)
        Me.MinHeat.Name = "MinHeat"
        Me.MinHeat.Size = New System.Drawing.Size(104, 16)
        Me.MinHeat.TabIndex = 4
        Me.MinHeat.TabStop = True
        Me.MinHeat.Text = "Min Heat:"
        '
        'PictureBox1Focus
        '
        Me.PictureBox1Focus.Location = New System.Drawing.Point(924, 6)
        Me.PictureBox1Focus.Name = "PictureBox1Focus"
        Me.PictureBox1Focus.Size = New System.Drawing.Size(28, 20)
        Me.PictureBox1Focus.TabIndex = 14
        Me.PictureBox1Focus.TabStop = False
        '
        'HeatFlowGrid_Splitter1
        '
        Me.HeatFlowGrid_Splitter1.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.HeatFlowGrid_Splitter1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.HeatFlowGrid_Splitter1.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeatFlowGrid_Splitter1.Location = New System.Drawing.Point(0, 600)
        Me.HeatFlowGrid_Splitter1.Name = "HeatFlowGrid_Splitter1"
        Me.HeatFlowGrid_Splitter1.Size = New System.Drawing.Size(1477, 4)
        Me.HeatFlowGrid_Splitter1.TabIndex = 1
        Me.HeatFlowGrid_Splitter1.TabStop = False
        '
        'ChartPanel
        '
        Me.ChartPanel.Controls.Add(Me.PlotDataGrid)
        Me.ChartPanel.Controls.Add(Me.Plot_Grid_Splitter)
        Me.ChartPanel.Controls.Add(Me.PictureBox1)
        Me.ChartPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChartPanel.Location = New System.Drawing.Point(0, 0)
        Me.ChartPanel.Name = "ChartPanel"
        Me.ChartPanel.Size = New System.Drawing.Size(1477, 600)
        Me.ChartPanel.TabIndex = 0
        '
        'PlotDataGrid
        '
        Me.PlotDataGrid.AllowUserToAddRows = False
        Me.PlotDataGrid.AllowUserToDeleteRows = False
        Me.PlotDataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PlotDataGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Time, Me.Temperature})
        Me.PlotDataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlotDataGrid.Location = New System.Drawing.Point(876, 0)
        Me.PlotDataGrid.Name = "PlotDataGrid"
        Me.PlotDataGrid.ReadOnly = True
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.PlotDataGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlotDataGrid.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.PlotDataGrid.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.PlotDataGrid.Size = New System.Drawing.Size(601, 600)
        Me.PlotDataGrid.TabIndex = 4
        '
        'Time
        '
        Me.Time.Frozen = True
        Me.Time.HeaderText = "Time"
        Me.Time.Name = "Time"
        Me.Time.ReadOnly = True
        '
        'Temperature
        '
        Me.Temperature.Frozen = True
        Me.Temperature.HeaderText = "Temp"
        Me.Temperature.Name = "Temperature"
        Me.Temperature.ReadOnly = True
        '
        'Plot_Grid_Splitter
        '
        Me.Plot_Grid_Splitter.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Plot_Grid_Splitter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Plot_Grid_Splitter.Location = New System.Drawing.Point(872, 0)
        Me.Plot_Grid_Splitter.Name = "Plot_Grid_Splitter"
        Me.Plot_Grid_Splitter.Size = New System.Drawing.Size(4, 600)
        Me.Plot_Grid_Splitter.TabIndex = 1
        Me.Plot_Grid_Splitter.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(872, 600)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 500
        '
        'ToolBarButton13
        '
        Me.ToolBarButton13.ImageIndex = 0
        Me.ToolBarButton13.Name = "ToolBarButton13"
        Me.ToolBarButton13.Tag = "Add"
        '
        'ToolBarButton14
        '
        Me.ToolBarButton14.ImageIndex = 1
        Me.ToolBarButton14.Name = "ToolBarButton14"
        Me.ToolBarButton14.Tag = "Delete"
        '
        'ToolBarButton15
        '
        Me.ToolBarButton15.ImageIndex = 2
        Me.ToolBarButton15.Name = "ToolBarButton15"
        Me.ToolBarButton15.Tag = "Load"
        '
        'ToolBarButton16
        '
        Me.ToolBarButton16.ImageIndex = 3
        Me.ToolBarButton16.Name = "ToolBarButton16"
        Me.ToolBarButton16.Tag = "Save"
        '
        'ToolBarButton17
        '
        Me.ToolBarButton17.ImageIndex = 4
        Me.ToolBarButton17.Name = "ToolBarButton17"
        Me.ToolBarButton17.Tag = "SubmodelsToGroups"
        '
        'ToolBarButton18
        '
        Me.ToolBarButton18.Name = "ToolBarButton18"
        '
        'NodeGroupSelectorContext
        '
        Me.NodeGroupSelectorContext.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.AddNodesToTree, Me.AddAllMajorGroups, Me.AddAllMinorGroups, Me.AddAllSubGroups, Me.AddAllSub2Groups, Me.AddAllSub3Groups, Me.AddSelectedGroup, Me.ClearCanvases, Me.MakeGHMforGroup})
        '
        'AddNodesToTree
        '
        Me.AddNodesToTree.Index = 0
        Me.AddNodesToTree.Text = "Add Nodes to Tree for Group/Submodel"
        '
        'AddAllMajorGroups
        '
        Me.AddAllMajorGroups.Index = 1
        Me.AddAllMajorGroups.Text = "Show Major Groups on Canvas"
        '
        'AddAllMinorGroups
        '
        Me.AddAllMinorGroups.Index = 2
        Me.AddAllMinorGroups.Text = "Show Minor Groups on Canvas"
        '
        'AddAllSubGroups
        '
        Me.AddAllSubGroups.Index = 3
        Me.AddAllSubGroups.Text = "Show Sub Groups on Canvas"
        '
        'AddAllSub2Groups
        '
        Me.AddAllSub2Groups.Index = 4
        Me.AddAllSub2Groups.Text = "Show Sub2 Groups on Canvas"
        '
        'AddAllSub3Groups
        '
        Me.AddAllSub3Groups.Index = 5
        Me.AddAllSub3Groups.Text = "Show Sub3 Groups on Canvas"
        '
        'AddSelectedGroup
        '
        Me.AddSelectedGroup.Index = 6
        Me.AddSelectedGroup.Text = "Add Selected Group to Canvas"
        '
        'ClearCanvases
        '
        Me.ClearCanvases.Index = 7
        Me.ClearCanvases.Text = "Clear All Canvases"
        '
        'MakeGHMforGroup
        '
        Me.MakeGHMforGroup.Index = 8
        Me.MakeGHMforGroup.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MajorGroupHM, Me.MinorGroupHM, Me.SubGroupHM, Me.Sub2GroupHM, Me.Sub3GroupHM})
        Me.MakeGHMforGroup.Text = "Make HeatMap for Selected Group"
        '
        'MajorGroupHM
        '
        Me.MajorGroupHM.Index = 0
        Me.MajorGroupHM.Text = "on Major Canvas"
        '
        'MinorGroupHM
        '
        Me.MinorGroupHM.Index = 1
        Me.MinorGroupHM.Text = "on Minor Canvas"
        '
        'SubGroupHM
        '
        Me.SubGroupHM.Index = 2
        Me.SubGroupHM.Text = "on Sub Canvas"
        '
        'Sub2GroupHM
        '
        Me.Sub2GroupHM.Index = 3
        Me.Sub2GroupHM.Text = "on Sub2 Canvas"
        '
        'Sub3GroupHM
        '
        Me.Sub3GroupHM.Index = 4
        Me.Sub3GroupHM.Text = "on Sub3 Canvas"
        '
        'PicBoxTimer
        '
        Me.PicBoxTimer.Enabled = True
        '
        'BoxMenu
        '
        Me.BoxMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.GHMGlobalBoxSeparator, Me.ShowTempAndHeat, Me.ShowAppliedHeat, Me.ShowEnvironment, Me.ShowTemperature, Me.ShowTMax, Me.ShowTmin, Me.ShowHeatImbalance, Me.ShowNothing, Me.GHMSummarySeparator, Me.ShowSummary, Me.GHMConnectorGlobalSeparator, Me.ShowTotHeatFlow, Me.ShowLinHeatFlow, Me.ShowRadHeatFlow, Me.ShowRdkHeatFlow, Me.ShowLinCond, Me.ShowRadCond, Me.ShowRdkCond, Me.ShowRdkNothing, Me.GHMLocalBoxSeparator, Me.ResetBoxDisplayToGlobal, Me.SetBoxDisplayTempAndHeat, Me.SetBoxDisplayHeat, Me.SetBoxDisplayEnvironment, Me.SetBoxDisplayTemperature, Me.SetBoxDisplayTmax, Me.SetBoxDisplayTmin, Me.SetBoxDisplayImbalance, Me.SetBoxDisplayNothing, Me.GHMLocalResidualSeparator, Me.GHMShowLinUnconnected, Me.GHMShowRadUnconnected, Me.GHMGeneralActionsSeparator, Me.ResynchHeatFlows, Me.CopyToClipboard, Me.GHMBoxActionsSeparator, Me.PlotGroup, Me.MakeClone, Me.GHMConnectorActionsSeparator, Me.ConResetToAutoDraw, Me.conSetColor, Me.conSetLinetype, Me.conSetWeight, Me.RadOnly_SetLinetype, Me.RdkOnly_SetLinetype, Me.AttachToClone, Me.DetachFromClone, Me.GHMConnectorPlotSeparator, Me.PlotTotHeatFlow, Me.PlotLinHeatFlow, Me.PlotRadHeatFlow, Me.PlotRadkHeatFlow})
        '
        'GHMGlobalBoxSeparator
        '
        Me.GHMGlobalBoxSeparator.Index = 0
        Me.GHMGlobalBoxSeparator.Text = "-"
        '
        'ShowTempAndHeat
        '
        Me.ShowTempAndHeat.Checked = True
        Me.ShowTempAndHeat.Index = 1
        Me.ShowTempAndHeat.Text = "Show Temp and Heat"
        '
        'ShowAppliedHeat
        '
        Me.ShowAppliedHeat.Index = 2
        Me.ShowAppliedHeat.Text = "Show Applied Heat"
        '
        'ShowEnvironment
        '
        Me.ShowEnvironment.Index = 3
        Me.ShowEnvironment.Text = "Show Environment"
        '
        'ShowTemperature
        '
        Me.ShowTemperature.Index = 4
        Me.ShowTemperature.Text = "Show Temperature"
        '
        'ShowTMax
        '
        Me.ShowTMax.Index = 5
        Me.ShowTMax.Text = "Show Tmax"
        '
        'ShowTmin
        '
        Me.ShowTmin.Index = 6
        Me.ShowTmin.Text = "Show Tmin"
        '
        'ShowHeatImbalance
        '
        Me.ShowHeatImbalance.Index = 7
        Me.ShowHeatImbalance.Text = "Show Heat Imbalance"
        '
        'ShowNothing
        '
        Me.ShowNothing.Index = 8
        Me.ShowNothing.Text = "Show Nothing (GroupBox)"
        '
        'GHMSummarySeparator
        '
        Me.GHMSummarySeparator.Index = 9
        Me.GHMSummarySeparator.Text = "-"
        '
        'ShowSummary
        '
        Me.ShowSummary.Checked = True
        Me.ShowSummary.Index = 10
        Me.ShowSummary.Text = "Show Summary"
        '
        'GHMConnectorGlobalSeparator
        '
        Me.GHMConnectorGlobalSeparator.Index = 11
        Me.GHMConnectorGlobalSeparator.Text = "-"
        '
        'ShowTotHeatFlow
        '
        Me.ShowTotHeatFlow.Checked = True
        Me.ShowTotHeatFlow.Index = 12
        Me.ShowTotHeatFlow.Text = "Show Total Heat Flow"
        '
        'ShowLinHeatFlow
        '
        Me.ShowLinHeatFlow.Index = 13
        Me.ShowLinHeatFlow.Text = "Show Linear Heat Flow"
        '
        'ShowRadHeatFlow
        '
        Me.ShowRadHeatFlow.Index = 14
        Me.ShowRadHeatFlow.Text = "Show Radiative Heat Flow"
        '
        'ShowRdkHeatFlow
        '
        Me.ShowRdkHeatFlow.Index = 15
        Me.ShowRdkHeatFlow.Text = "Show Radk Heat Flow"
        '
        'ShowLinCond
        '
        Me.ShowLinCond.Index = 16
        Me.ShowLinCond.Text = "Show Linear Conductance"
        '
        'ShowRadCond
        '
        Me.ShowRadCond.Index = 17
        Me.ShowRadCond.Text = "Show Radiative Conductance"
        '
        'ShowRdkCond
        '
        Me.ShowRdkCond.Index = 18
        Me.ShowRdkCond.Text = "Show Radk Conductance"
        '
        'ShowRdkNothing
        '
        Me.ShowRdkNothing.Index = 19
        Me.ShowRdkNothing.Text = "Show Nothing (Connector)"
        '
        'GHMLocalBoxSeparator
        '
        Me.GHMLocalBoxSeparator.Index = 20
        Me.GHMLocalBoxSeparator.Text = "-"
        '
        'ResetBoxDisplayToGlobal
        '
        Me.ResetBoxDisplayToGlobal.Index = 21
        Me.ResetBoxDisplayToGlobal.Text = "Reset This Box Display to Global"
        '
        'SetBoxDisplayTempAndHeat
        '
        Me.SetBoxDisplayTempAndHeat.Index = 22
        Me.SetBoxDisplayTempAndHeat.Text = "Set This Box Display to Temp and Heat"
        '
        'SetBoxDisplayHeat
        '
        Me.SetBoxDisplayHeat.Index = 23
        Me.SetBoxDisplayHeat.Text = "Set This Box Display to Applied Heat"
        '
        'SetBoxDisplayEnvironment
        '
        Me.SetBoxDisplayEnvironment.Index = 24
        Me.SetBoxDisplayEnvironment.Text = "Set This Box Display to Environment"
        '
        'SetBoxDisplayTemperature
        '
        Me.SetBoxDisplayTemperature.Index = 25
        Me.SetBoxDisplayTemperature.Text = "Set This Box Display to Temperature"
        '
        'SetBoxDisplayTmax
        '
        Me.SetBoxDisplayTmax.Index = 26
        Me.SetBoxDisplayTmax.Text = "Set This Box Display to Tmax"
        '
        'SetBoxDisplayTmin
        '
        Me.SetBoxDisplayTmin.Index = 27
        Me.SetBoxDisplayTmin.Text = "Set This Box Display to Tmin"
        '
        'SetBoxDisplayImbalance
        '
        Me.SetBoxDisplayImbalance.Index = 28
        Me.SetBoxDisplayImbalance.Text = "Set This Box Display to Imbalance"
        '
        'SetBoxDisplayNothing
        '
        Me.SetBoxDisplayNothing.Index = 29
        Me.SetBoxDisplayNothing.Text = "Set This Box Display to Nothing"
        '
        'GHMLocalResidualSeparator
        '
        Me.GHMLocalResidualSeparator.Index = 30
        Me.GHMLocalResidualSeparator.Text = "-"
        '
        'GHMShowLinUnconnected
        '
        Me.GHMShowLinUnconnected.Index = 31
        Me.GHMShowLinUnconnected.Text = "Show Lin Unconnected"
        '
        'GHMShowRadUnconnected
        '
        Me.GHMShowRadUnconnected.Index = 32
        Me.GHMShowRadUnconnected.Text = "Show Rad+Rdk Unconnected"
        '
        'GHMGeneralActionsSeparator
        '
        Me.GHMGeneralActionsSeparator.Index = 33
        Me.GHMGeneralActionsSeparator.Text = "-"
        '
        'ResynchHeatFlows
        '
        Me.ResynchHeatFlows.Index = 34
        Me.ResynchHeatFlows.Text = "Resynchronize Heat Flows"
        '
        'CopyToClipboard
        '
        Me.CopyToClipboard.Index = 35
        Me.CopyToClipboard.Text = "Copy Image to Clipboard (Ctrl-C)"
        '
        'GHMBoxActionsSeparator
        '
        Me.GHMBoxActionsSeparator.Index = 36
        Me.GHMBoxActionsSeparator.Text = "-"
        '
        'PlotGroup
        '
        Me.PlotGroup.Index = 37
        Me.PlotGroup.Text = "Plot Group"
        '
        'MakeClone
        '
        Me.MakeClone.Index = 38
        Me.MakeClone.Text = "Make Clone"
        '
        'GHMConnectorActionsSeparator
        '
        Me.GHMConnectorActionsSeparator.Index = 39
        Me.GHMConnectorActionsSeparator.Text = "-"
        '
        'ConResetToAutoDraw
        '
        Me.ConResetToAutoDraw.Index = 40
        Me.ConResetToAutoDraw.Text = "Reset to AutoDraw"
        '
        'conSetColor
        '
        Me.conSetColor.Index = 41
        Me.conSetColor.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SelectColor, Me.sepSelectColor, Me.Black, Me.Red, Me.BrightGreen, Me.Blue, Me.Yellow, Me.Turquoise, Me.Orange, Me.Brown})
        Me.conSetColor.Text = "Set Color"
        '
        'SelectColor
        '
        Me.SelectColor.Index = 0
        Me.SelectColor.Text = "Select Color"
        '
        'sepSelectColor
        '
        Me.sepSelectColor.Index = 1
        Me.sepSelectColor.Text = "-"
        '
        'Black
        '
        Me.Black.Index = 2
        Me.Black.Text = "Black"
        '
        'Red
        '
        Me.Red.Index = 3
        Me.Red.Text = "Red"
        '
        'BrightGreen
        '
        Me.BrightGreen.Index = 4
        Me.BrightGreen.Text = "Green"
        '
        'Blue
        '
        Me.Blue.Index = 5
        Me.Blue.Text = "Blue"
        '
        'Yellow
        '
        Me.Yellow.Index = 6
        Me.Yellow.Text = "Yellow"
        '
        'Turquoise
        '
        Me.Turquoise.Index = 7
        Me.Turquoise.Text = "Turquoise"
        '
        'Orange
        '
        Me.Orange.Index = 8
        Me.Orange.Text = "Orange"
        '
        'Brown
        '
        Me.Brown.Index = 9
        Me.Brown.Text = "Brown"
        '
        'conSetLinetype
        '
        Me.conSetLinetype.Index = 42
        Me.conSetLinetype.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SelectLinetype, Me.sepSelectLinetype, Me.Solid, Me.Dashed, Me.Dotted, Me.DashDot})
        Me.conSetLinetype.Text = "Set Linetype"
        '
        'SelectLinetype
        '
        Me.SelectLinetype.Index = 0
        Me.SelectLinetype.Text = "Select Linetype"
        '
        'sepSelectLinetype
        '
        Me.sepSelectLinetype.Index = 1
        Me.sepSelectLinetype.Text = "-"
        '
        'Solid
        '
        Me.Solid.Index = 2
        Me.Solid.Text = "Solid"
        '
        'Dashed
        '
        Me.Dashed.Index = 3
        Me.Dashed.Text = "Dashed"
        '
        'Dotted
        '
        Me.Dotted.Index = 4
        Me.Dotted.Text = "Dotted"
        '
        'DashDot
        '
        Me.DashDot.Index = 5
        Me.DashDot.Text = "Dash-Dot"
        '
        'conSetWeight
        '
        Me.conSetWeight.Index = 43
        Me.conSetWeight.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.SelectWeight, Me.sepSelectWeight, Me.Weight1, Me.Weight2, Me.Weight3, Me.Weight4})
        Me.conSetWeight.Text = "Set Weight"
        '
        'SelectWeight
        '
        Me.SelectWeight.Index = 0
        Me.SelectWeight.Text = "Select Weight"
        '
        'sepSelectWeight
        '
        Me.sepSelectWeight.Index = 1
        Me.sepSelectWeight.Text = "-"
        '
        'Weight1
        '
        Me.Weight1.Index = 2
        Me.Weight1.Text = "1"
        '
        'Weight2
        '
        Me.Weight2.Index = 3
        Me.Weight2.Text = "2"
        '
        'Weight3
        '
        Me.Weight3.Index = 4
        Me.Weight3.Text = "3"
        '
        'Weight4
        '
        Me.Weight4.Index = 5
        Me.Weight4.Text = "4"
        '
        'RadOnly_SetLinetype
        '
        Me.RadOnly_SetLinetype.Index = 44
        Me.RadOnly_SetLinetype.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.RadOnly_SelectLinetype, Me.sepRadOnly_SelectLinteype, Me.RadOnly_Solid, Me.RadOnly_Dashed, Me.RadOnly_Dotted, Me.RadOnly_DashDot})
        Me.RadOnly_SetLinetype.Text = "Set Radiative Only Linetype"
        '
        'RadOnly_SelectLinetype
        '
        Me.RadOnly_SelectLinetype.Index = 0
        Me.RadOnly_SelectLinetype.Text = "Select Linetype"
        '
        'sepRadOnly_SelectLinteype
        '
        Me.sepRadOnly_SelectLinteype.Index = 1
        Me.sepRadOnly_SelectLinteype.Text = "-"
        '
        'RadOnly_Solid
        '
        Me.RadOnly_Solid.Index = 2
        Me.RadOnly_Solid.Text = "Solid"
        '
        'RadOnly_Dashed
        '
        Me.RadOnly_Dashed.Index = 3
        Me.RadOnly_Dashed.Text = "Dashed"
        '
        'RadOnly_Dotted
        '
        Me.RadOnly_Dotted.Index = 4
        Me.RadOnly_Dotted.Text = "Dotted"
        '
        'RadOnly_DashDot
        '
        Me.RadOnly_DashDot.Index = 5
        Me.RadOnly_DashDot.Text = "Dash-Dot"
        '
        'RdkOnly_SetLinetype
        '
        Me.RdkOnly_SetLinetype.Index = 45
        Me.RdkOnly_SetLinetype.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.Rdk_SelectLinetype, Me.sepRdk_SelectLinetype, Me.RdkOnly_Solid, Me.RdkOnly_Dashed, Me.RdkOnly_Dotted, Me.RdkOnly_DashDot})
        Me.RdkOnly_SetLinetype.Text = "Set Radk Only Linetype"
        '
        'Rdk_SelectLinetype
        '
        Me.Rdk_SelectLinetype.Index = 0
        Me.Rdk_SelectLinetype.Text = "Select Linetype"
        '
        'sepRdk_SelectLinetype
        '
        Me.sepRdk_SelectLinetype.Index = 1
        Me.sepRdk_SelectLinetype.Text = "-"
        '
        'RdkOnly_Solid
        '
        Me.RdkOnly_Solid.Index = 2
        Me.RdkOnly_Solid.Text = "Solid"
        '
        'RdkOnly_Dashed
        '
        Me.RdkOnly_Dashed.Index = 3
        Me.RdkOnly_Dashed.Text = "Dashed"
        '
        'RdkOnly_Dotted
        '
        Me.RdkOnly_Dotted.Index = 4
        Me.RdkOnly_Dotted.Text = "Dotted"
        '
        'RdkOnly_DashDot
        '
        Me.RdkOnly_DashDot.Index = 5
        Me.RdkOnly_DashDot.Text = "Dash-Dot"
        '
        'AttachToClone
        '
        Me.AttachToClone.Index = 46
        Me.AttachToClone.Text = "Attach to Clone"
        '
        'DetachFromClone
        '
        Me.DetachFromClone.Index = 47
        Me.DetachFromClone.Text = "Detach from Clone"
        '
        'GHMConnectorPlotSeparator
        '
        Me.GHMConnectorPlotSeparator.Index = 48
        Me.GHMConnectorPlotSeparator.Text = "-"
        '
        'PlotTotHeatFlow
        '
        Me.PlotTotHeatFlow.Index = 49
        Me.PlotTotHeatFlow.Text = "Plot Total Heat Flow"
        '
        'PlotLinHeatFlow
        '
        Me.PlotLinHeatFlow.Index = 50
        Me.PlotLinHeatFlow.Text = "Plot Linear Heat Flow"
        '
        'PlotRadHeatFlow
        '
        Me.PlotRadHeatFlow.Index = 51
        Me.PlotRadHeatFlow.Text = "Plot Radiative Heat Flow"
        '
        'PlotRadkHeatFlow
        '
        Me.PlotRadkHeatFlow.Index = 52
        Me.PlotRadkHeatFlow.Text = "Plot Radk Heat Flow"
        '
        'PlotMenu
        '
        Me.PlotMenu.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.EditAxes, Me.CopyPlotToClipboard})
        '
        'EditAxes
        '
        Me.EditAxes.Index = 0
        Me.EditAxes.Text = "Edit Axes Properties"
        '
        'CopyPlotToClipboard
        '
        Me.CopyPlotToClipboard.Index = 1
        Me.CopyPlotToClipboard.Text = "Copy to Clipboard"
        '
        'COVeR
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1705, 884)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TreeView_Splitter)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Controls.Add(Me.Status)
        Me.KeyPreview = True
        Me.Name = "COVeR"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "COVeR: [C]apture [O]utput and [Ve]rify [R]esults"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.TempStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HeatStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CondStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CapStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NetworkStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EnvHeatStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SinkStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BLStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubmodelTempCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubmodelHeatCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubmodelCapCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupTempCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupHeatCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupCapCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupEnvHeatCalc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupSinkCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupBLCalcStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NodeHeatFlowCalcs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SubmodelHeatFlowCalcs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupHeatFlowCalcs, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Coords, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TempTab.ResumeLayout(False)
        Me.TempTab.PerformLayout()
        Me.GroupTab.ResumeLayout(False)
        Me.GroupTab.PerformLayout()
        Me.PrefTab.ResumeLayout(False)
        Me.PrefTab.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.HeatFlowGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsPanel.ResumeLayout(False)
        Me.OptionsPanel.PerformLayout()
        Me.ChartPanel.ResumeLayout(False)
        CType(Me.PlotDataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
End Namespace
