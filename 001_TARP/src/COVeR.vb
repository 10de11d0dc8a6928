' Declares the shared state of the COVeR form: public flags for held modifier keys and the pressed
' mouse button, bookkeeping for dragging and grouping nodes on the canvas, the bounds of the
' current plot, and Friend WithEvents references to the form's menus, toolbar buttons, grids,
' combo boxes and status panels. No methods are declared here, so other members of the class read
' and write these fields by name, and the public ones are open to any code that holds the form.
' Because the controls are WithEvents fields, handlers attach to them through Handles clauses.
' Every value field starts at its default (False, 0 or Nothing) until code sets it.
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region "  Variable Declarations" 

    ''' <summary>
    ''' As a Boolean field it starts False, so the form assumes no modifier is held until a key
    ''' event sets the flag; the three modifier flags are tracked separately and may be set
    ''' together.
    ''' </summary>
    Public CtrlDown As Boolean  'indicates whether the 'CTRL' key is being held down
    Public AltDown As Boolean   'indicates whether the 'ALT' key is being held down
    Public ShiftDown As Boolean   'indicates whether the 'SHIFT' key is being held down


    ''' <summary>
    ''' A Byte starts at 0, which the existing scheme also uses for the left button, so an untouched
    ''' field reads the same as a left click.
    ''' </summary>
    Public CursorDown As Byte 'holds the value of the mouse button being clicked: "0" = left button, "1" = right button, "2" = middle button 
    ''' <summary>
    ''' A dynamic array that stays Nothing until it is sized with ReDim, so indexing it before the
    ''' first drag raises a NullReferenceException; its length should match the number of boxes
    ''' whose state it records.
    ''' </summary>
    Public InitialSelectionState() As Integer 'holds the selection state (in this case SELECTED) of all BOXES BEFORE their selection state has been modified to "IN-GROUP,SELECTED "during a drag event -- used to determine whether any nodes have "entered" the bounding box during a mouse move -- added v6.03

    ''' <summary>
    ''' Starts False; code that reads it can tell a keyboard move from no move at all only after the
    ''' flag has been set and, between moves, cleared.
    ''' </summary>
    Public NodesInGroup_HasMoved As Boolean 'flag indicates whether nodes on canvas have been moved via the arrow keys -- added v6.03
    ''' <summary>
    ''' Starts False, so a mouse move with no button held is treated as a plain hover.
    ''' </summary>
    Public Dragging As Boolean 'true if the mouse button is being held down and the cursor is moving

    ''' <summary>
    ''' Starts False, meaning a freshly created form treats the grouping as unchanged.
    ''' </summary>
    Public GroupsChanged As Boolean 'indicated whether the grouping has been changed -- used to determine whether temperatures should be marked as not updated -- modified v6.04

#End Region

#Region " Listview - Listbox Drag and Drop variables "
    ''' <summary>
    ''' ListViewItem and TreeNode are reference types, so these three fields point at live items in
    ''' their controls rather than copies; each is Nothing until set.
    ''' </summary>
    Private oStart As ListViewItem
    Private oEnd As ListViewItem
    Private oTVStart As TreeNode
#End Region


    ''' <summary>
    ''' Both names on this line share the Single type; they start at 0, and dividing by a Single 0
    ''' gives Infinity or NaN instead of raising an error, so they must be set before any conversion
    ''' uses them.
    ''' </summary>
    Public TwipsPerPixelX As Single, TwipsPerPixelY As Single
    ''' <summary>
    ''' Stays Nothing until sized, so its Length cannot be read before the first assignment; it
    ''' holds keys, not the TreeNode objects themselves.
    ''' </summary>
    Public SelectedNodesInTreeView() As String 'holds the keys of the selected nodes


    ''' <summary>
    ''' In Visual Basic .NET one As clause types every name in the list, so WindowP1 and WindowP2
    ''' are both String and both start as Nothing.
    ''' </summary>
    Public WindowP1, WindowP2 As String
    ''' <summary>
    ''' All three names are Single and start at 0, so a plot range such as PlotX1 = PlotX2 = 0 has
    ''' zero width until real bounds are stored; the Y fields on the next line follow the same rule.
    ''' </summary>
    Public PlotX1, PlotX2, PlotXSub As Single
    Public PlotY1, PlotY2, PlotYSub As Single

    Public ShowingPlot As Boolean
    ''' <summary>
    ''' Declared with no As clause, so its type is Object and it starts as Nothing; converting
    ''' Nothing to Boolean gives False, and any value stored here is boxed.
    ''' </summary>
    Public InAnimation

    ''' <summary>
    ''' Holds an object of type PictureBox1_Refresh and is Nothing until code assigns one.
    ''' </summary>
    Public _Refresh As PictureBox1_Refresh

    ''' <summary>
    ''' WithEvents means that assigning a different control to one of these fields detaches its
    ''' Handles-bound handlers from the old object and attaches them to the new one; Friend keeps
    ''' the fields visible within the assembly only.
    ''' </summary>
    Friend WithEvents PlotDataGrid As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' Time and Temperature are DataGridViewTextBoxColumn objects, so their cells hold and display
    ''' values as text.
    ''' </summary>
    Friend WithEvents Time As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Temperature As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HeatFlowGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ClearCanvases As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' ToolBarButton raises no click event of its own; a click comes through the owning ToolBar's
    ''' ButtonClick event with the button in e.Button, so code tells buttons apart by comparing
    ''' against fields such as this one.
    ''' </summary>
    Friend WithEvents ModifyConnectors As System.Windows.Forms.ToolBarButton
    ''' <summary>
    ''' A ContextMenu appears only when it is shown or assigned to a control; the MenuItem fields
    ''' that follow raise Click on their own, unlike toolbar buttons.
    ''' </summary>
    Friend WithEvents CanvasesForAdding As System.Windows.Forms.ContextMenu
    Friend WithEvents AddAllMajorGroupsTB As System.Windows.Forms.MenuItem
    Friend WithEvents AddAllMinorGroupsTB As System.Windows.Forms.MenuItem
    Friend WithEvents CanvasTB_Sep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasTB_Sep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasTB_LoadGroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasTB_ClearGroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasTB_AddGroups As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasTB_ShowCanvas As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasTB_Toggle As System.Windows.Forms.ToolBarButton
    Friend WithEvents CanvasesForClearing As System.Windows.Forms.ContextMenu
    Friend WithEvents ClearMajorCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ClearMinorCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ClearSubCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ClearSub2Canvas As System.Windows.Forms.MenuItem
    Friend WithEvents ClearSub3Canvas As System.Windows.Forms.MenuItem
    Friend WithEvents CanvasesForShowing As System.Windows.Forms.ContextMenu
    Friend WithEvents ShowMajorCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ShowMinorCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ShowSubCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ShowSub3Canvas As System.Windows.Forms.MenuItem
    Friend WithEvents AddGroupsTB_Sep As System.Windows.Forms.MenuItem
    Friend WithEvents AddSelMajorGroup As System.Windows.Forms.MenuItem
    Friend WithEvents AddSelMinorGroup As System.Windows.Forms.MenuItem
    Friend WithEvents AddSelSubGroup As System.Windows.Forms.MenuItem
    Friend WithEvents AddSelSub2Group As System.Windows.Forms.MenuItem
    Friend WithEvents AddSelSub3Group As System.Windows.Forms.MenuItem
    Friend WithEvents ShowSub2Canvas As System.Windows.Forms.MenuItem
    Friend WithEvents AddAllSubGroupsTB As System.Windows.Forms.MenuItem
    Friend WithEvents AddAllSub2GroupsTB As System.Windows.Forms.MenuItem
    Friend WithEvents AddAllSub3GroupsTB As System.Windows.Forms.MenuItem
    Friend WithEvents PlotRadkHeatFlow As System.Windows.Forms.MenuItem
    Friend WithEvents Separator11 As System.Windows.Forms.ToolBarButton
    Friend WithEvents MoveLeft As System.Windows.Forms.ToolBarButton
    Friend WithEvents MoveRight As System.Windows.Forms.ToolBarButton
    Friend WithEvents MoveUp As System.Windows.Forms.ToolBarButton
    Friend WithEvents MoveDown As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator12 As System.Windows.Forms.ToolBarButton
    Friend WithEvents Help As System.Windows.Forms.ToolBarButton
    Friend WithEvents PictureBox1Focus As System.Windows.Forms.TextBox
    ''' <summary>
    ''' The unit combo boxes come in From and To pairs, one pair per quantity; nothing in these
    ''' declarations links the two members of a pair, so any conversion must read both boxes.
    ''' </summary>
    Friend WithEvents OutputMatrixOptions As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents RadCondUnitsTo As System.Windows.Forms.ComboBox
    Friend WithEvents RadCondUnitsFrom As System.Windows.Forms.ComboBox
    Friend WithEvents LinCondUnitsTo As System.Windows.Forms.ComboBox
    Friend WithEvents LinCondUnitsFrom As System.Windows.Forms.ComboBox
    Friend WithEvents CapUnitsTo As System.Windows.Forms.ComboBox
    Friend WithEvents CapUnitsFrom As System.Windows.Forms.ComboBox
    Friend WithEvents HeatUnitsTo As System.Windows.Forms.ComboBox
    Friend WithEvents HeatUnitsFrom As System.Windows.Forms.ComboBox
    Friend WithEvents TempUnitsTo As System.Windows.Forms.ComboBox
    Friend WithEvents TempUnitsFrom As System.Windows.Forms.ComboBox
    Friend WithEvents TimeUnitsTo As System.Windows.Forms.ComboBox
    Friend WithEvents TimeUnitsFrom As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LinkCanvasAndTreeSelection As System.Windows.Forms.CheckBox
    Friend WithEvents SaveUndoActions As System.Windows.Forms.CheckBox
    Friend WithEvents txtFilter As System.Windows.Forms.TextBox
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents tbModifyBoxes As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbFilterBoxes As System.Windows.Forms.ToolBarButton
    Friend WithEvents ConnectorQuery As System.Windows.Forms.ToolBarButton
    Friend WithEvents SetAverage As System.Windows.Forms.Button
    Friend WithEvents conSetWeight As System.Windows.Forms.MenuItem
    Friend WithEvents SelectWeight As System.Windows.Forms.MenuItem
    Friend WithEvents sepSelectWeight As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Four weight items are declared, so any choice among them is limited to these four entries.
    ''' </summary>
    Friend WithEvents Weight1 As System.Windows.Forms.MenuItem
    Friend WithEvents Weight2 As System.Windows.Forms.MenuItem
    Friend WithEvents Weight3 As System.Windows.Forms.MenuItem
    Friend WithEvents Weight4 As System.Windows.Forms.MenuItem
    Friend WithEvents MakeGHMforGroup As System.Windows.Forms.MenuItem
    Friend WithEvents MajorGroupHM As System.Windows.Forms.MenuItem
    Friend WithEvents MinorGroupHM As System.Windows.Forms.MenuItem
    Friend WithEvents SubGroupHM As System.Windows.Forms.MenuItem
    Friend WithEvents Sub2GroupHM As System.Windows.Forms.MenuItem
    Friend WithEvents Sub3GroupHM As System.Windows.Forms.MenuItem
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HighlightVisibleConnectors As System.Windows.Forms.CheckBox
    Friend WithEvents DrawCompoundConnectors As System.Windows.Forms.CheckBox
    Friend WithEvents ShowBoxTMax As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowBoxTMin As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowTMax As System.Windows.Forms.MenuItem
    Friend WithEvents ShowTmin As System.Windows.Forms.MenuItem
    Friend WithEvents PlotGroup As System.Windows.Forms.MenuItem
    Friend WithEvents ShowLinUnconnected As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowRadUnconnected As System.Windows.Forms.ToolBarButton
    Friend WithEvents Separator7A As System.Windows.Forms.ToolBarButton
    Friend WithEvents GHMShowLinUnconnected As System.Windows.Forms.MenuItem
    Friend WithEvents GHMShowRadUnconnected As System.Windows.Forms.MenuItem
    Friend WithEvents GHMGeneralActionsSeparator As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A ComboBox gives its choice as SelectedItem or Text, so any interval taken from it has to be
    ''' converted to a number before use.
    ''' </summary>
    Friend WithEvents AutoSaveInterval As System.Windows.Forms.ComboBox
    Friend WithEvents lblAutoSaveInterval As System.Windows.Forms.Label
    Friend WithEvents ShowBoxTQApplied As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowTempAndHeat As System.Windows.Forms.MenuItem
    Friend WithEvents CompactToolTip As System.Windows.Forms.CheckBox
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents ShowSuperMinorCanvas As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' These MenuItem fields are typed without a namespace, unlike the earlier ones; the short name
    ''' must resolve to the same System.Windows.Forms type for the Handles clauses to match.
    ''' </summary>
    Friend WithEvents ShowSuperSubCanvas As MenuItem
    Friend WithEvents ShowSuperSub2Canvas As MenuItem
    Friend WithEvents ShowSuperSub3Canvas As MenuItem
    Friend WithEvents MenuItem3 As MenuItem
    Friend WithEvents MakeSuperGroupCanvases As MenuItem

    ''' <summary>
    ''' A Byte stores 0 to 255, and it starts at 0 before any branch calculation runs.
    ''' </summary>
    Public LastTempTreeGroupLevel As Byte  'tracks the last grouping level of the temp tree that went through an "Order Branch Calculation" -- added v6.04 
    Friend WithEvents NetworkReport As ToolBarButton
    Friend WithEvents BtnNetworkReport As ToolBarButton
    Friend WithEvents ResetBoxDisplayToGlobal As MenuItem
    Friend WithEvents ShowBoxEnvironment As ToolBarButton
    Friend WithEvents ShowEnvironment As MenuItem
    Friend WithEvents SetBoxDisplayTempAndHeat As MenuItem
    Friend WithEvents SetBoxDisplayHeat As MenuItem
    Friend WithEvents SetBoxDisplayTemperature As MenuItem
    Friend WithEvents SetBoxDisplayTmax As MenuItem
    Friend WithEvents SetBoxDisplayTmin As MenuItem
    Friend WithEvents SetBoxDisplayImbalance As MenuItem
    Friend WithEvents GHMGlobalBoxSeparator As MenuItem
    Friend WithEvents SetBoxDisplayEnvironment As MenuItem
    Friend WithEvents RemoveEnvFromHeatToSpace As CheckBox
    Friend WithEvents ShowRdkNothing As MenuItem
    Friend WithEvents GHMLocalBoxSeparator As MenuItem
    Friend WithEvents SetBoxDisplayNothing As MenuItem
    Friend WithEvents ShowNothing As MenuItem
    Friend WithEvents ShowBoxNothing As ToolBarButton
    Friend WithEvents ShowConnectorNothing As ToolBarButton
    Friend WithEvents ToolBarButton1 As ToolBarButton
    Friend WithEvents AddNodesToTree As MenuItem
    Friend WithEvents GHMConnectorGlobalSeparator As MenuItem
    Friend WithEvents DrawSpecialHeatToSpace As CheckBox
    Friend WithEvents CombineStructureAndInsulationBoxes As CheckBox

    ''' <summary>
    ''' A Byte like LastTempTreeGroupLevel, starting at 0; with integer overflow checking on,
    ''' assigning a level above 255 raises an OverflowException.
    ''' </summary>
    Public LastTempTreeSuperGroupLevel As Byte 

#Region " Windows Form Designer generated code "

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' ShowDialog on this dialog returns a DialogResult, and FileName is meaningful only when that
    ''' result is OK.
    ''' </summary>
    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    ''' <summary>
    ''' Images in an ImageList are addressed by index or key, so moving images in the list changes
    ''' which picture a button that points at it shows.
    ''' </summary>
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents LoadOutputFile As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TempTab As System.Windows.Forms.TabPage
    Friend WithEvents ChartPanel As System.Windows.Forms.Panel
    Friend WithEvents Plot_Grid_Splitter As System.Windows.Forms.Splitter
    ''' <summary>
    ''' A StatusBar shows its StatusBarPanel objects only while its ShowPanels property is True;
    ''' otherwise only its own Text appears.
    ''' </summary>
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents TempStatus As StatusBarPanel
    Friend WithEvents HeatStatus As StatusBarPanel
    Friend WithEvents CondStatus As StatusBarPanel
    Friend WithEvents CapStatus As StatusBarPanel
    Friend WithEvents NetworkStatus As StatusBarPanel
    Friend WithEvents EnvHeatStatus As StatusBarPanel
    Friend WithEvents BLStatus As StatusBarPanel
    Friend WithEvents SinkStatus As StatusBarPanel
    ''' <summary>
    ''' A Timer raises Tick on each interval only while Enabled is True.
    ''' </summary>
    Friend WithEvents Timer1 As Timer
    Friend WithEvents OptionsPanel As Panel
    Friend WithEvents ShowQ As CheckBox
    Friend WithEvents ShowG As CheckBox
    Friend WithEvents AddAllSub2Groups As MenuItem
    Friend WithEvents AddAllSub3Groups As MenuItem
    Friend WithEvents BoxMenu As ContextMenu
    Friend WithEvents conSetColor As MenuItem
    Friend WithEvents ConResetToAutoDraw As MenuItem
    Friend WithEvents conSetLinetype As MenuItem
    Friend WithEvents SelectColor As MenuItem
    Friend WithEvents sepSelectColor As MenuItem
    ''' <summary>
    ''' Eight color items are declared, Black through Brown, each a separate MenuItem with its own
    ''' Click event.
    ''' </summary>
    Friend WithEvents Black As MenuItem
    Friend WithEvents Red As MenuItem
    Friend WithEvents BrightGreen As MenuItem
    Friend WithEvents Blue As MenuItem
    Friend WithEvents Yellow As MenuItem
    Friend WithEvents Turquoise As MenuItem
    Friend WithEvents Orange As MenuItem
    Friend WithEvents Brown As MenuItem
    Friend WithEvents SelectLinetype As MenuItem
    Friend WithEvents sepSelectLinetype As MenuItem
    ''' <summary>
    ''' Four line type items are declared; System.Drawing.Drawing2D.DashStyle, imported above, has
    ''' members named Solid, Dash, Dot and DashDot.
    ''' </summary>
    Friend WithEvents Solid As MenuItem
    Friend WithEvents Dashed As MenuItem
    Friend WithEvents Dotted As MenuItem
    Friend WithEvents DashDot As MenuItem
    Friend WithEvents ResynchHeatFlows As MenuItem
    Friend WithEvents ShowTotHeatFlow As MenuItem
    Friend WithEvents ShowLinHeatFlow As MenuItem
    Friend WithEvents ShowRadHeatFlow As MenuItem
    Friend WithEvents ShowLinCond As MenuItem
    Friend WithEvents ShowRadCond As MenuItem
    Friend WithEvents GHMLocalResidualSeparator As MenuItem
    Friend WithEvents ShowSummary As MenuItem
    Friend WithEvents ShowAppliedHeat As MenuItem
    Friend WithEvents ShowTemperature As MenuItem
    Friend WithEvents ShowHeatImbalance As MenuItem
    Friend WithEvents GHMSummarySeparator As MenuItem
    Friend WithEvents GHMBoxActionsSeparator As MenuItem
    Friend WithEvents Separator4 As ToolBarButton
    Friend WithEvents ShowQTotal As ToolBarButton
    Friend WithEvents ShowQLin As ToolBarButton
    Friend WithEvents ShowQRad As ToolBarButton
    Friend WithEvents ShowGLin As ToolBarButton
    Friend WithEvents ShowGRad As ToolBarButton
    Friend WithEvents ShowBoxQApplied As ToolBarButton
    Friend WithEvents ShowBoxTemperature As ToolBarButton
    Friend WithEvents ShowBoxImbalance As ToolBarButton
    Friend WithEvents Separator5 As ToolBarButton
    ''' <summary>
    ''' As toolbar buttons, these show and hide entries report clicks only through the toolbar's
    ''' ButtonClick event.
    ''' </summary>
    Friend WithEvents tbShowAll As ToolBarButton
    Friend WithEvents tbHide As ToolBarButton
    Friend WithEvents tbHideMinimal As ToolBarButton
    Friend WithEvents Separator6 As ToolBarButton
    Friend WithEvents tbShowConnectors As ToolBarButton
    Friend WithEvents Separator7 As ToolBarButton
    Friend WithEvents HideToolTip As ToolBarButton
    Friend WithEvents LockToolTip As ToolBarButton
    Friend WithEvents FloatToolTip As ToolBarButton
    Friend WithEvents Separator8 As ToolBarButton
    Friend WithEvents ColorBar As ToolBarButton
    Friend WithEvents tbHideMinimalConnectors As ToolBarButton
    Friend WithEvents tbShowConnectorsAboveMin As ToolBarButton
    ''' <summary>
    ''' NumericFormat offers two items, NoDecimal and OneDecimal, for picking how many decimal
    ''' places a number shows.
    ''' </summary>
    Friend WithEvents NumericFormat As ContextMenu
    Friend WithEvents NoDecimal As MenuItem
    Friend WithEvents OneDecimal As MenuItem
    ''' <summary>
    ''' A CheckBox reports its state in Checked, which is False until the user or code sets it.
    ''' </summary>
    Friend WithEvents IncludeEnv As CheckBox
    Friend WithEvents IncludeSink As CheckBox
    Friend WithEvents IncludeBL As CheckBox
    Friend WithEvents IncludeCap As CheckBox
    ''' <summary>
    ''' The GTB_ buttons are told apart, like the other toolbar buttons, by comparing e.Button
    ''' against these fields in a ButtonClick handler.
    ''' </summary>
    Friend WithEvents GTB_Add As ToolBarButton
    Friend WithEvents GTB_Delete As ToolBarButton
    Friend WithEvents GTB_Load As ToolBarButton
    Friend WithEvents GTB_Save As ToolBarButton
    Friend WithEvents GTB_SubToGroup As ToolBarButton
    Friend WithEvents GTB_MakeList As ToolBarButton
    ''' <summary>
    ''' PlotMenu's items, such as CopyPlotToClipboard and EditAxes, raise their own Click events
    ''' when chosen.
    ''' </summary>
    Friend WithEvents PlotMenu As ContextMenu
    Friend WithEvents CopyPlotToClipboard As MenuItem
    Friend WithEvents EditAxes As MenuItem
    Friend WithEvents MakeClone As MenuItem
    Friend WithEvents GHMConnectorActionsSeparator As MenuItem
    ''' <summary>
    ''' AttachToClone and DetachFromClone are separate items, so each has its own Click event.
    ''' </summary>
    Friend WithEvents AttachToClone As MenuItem
    Friend WithEvents DetachFromClone As MenuItem
#End Region

End Class

End Namespace
