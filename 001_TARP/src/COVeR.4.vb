#If NOTPocketPc Then
Imports System.IO.Compression
#End If
Imports System.Xml.Serialization
Imports System.Threading

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents ShowSuperSubCanvas As System.Windows.Forms.MenuItem
    Friend WithEvents ShowSuperSub2Canvas As System.Windows.Forms.MenuItem
    Friend WithEvents ShowSuperSub3Canvas As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MakeSuperGroupCanvases As System.Windows.Forms.MenuItem
    Friend WithEvents NetworkReport As System.Windows.Forms.ToolBarButton
    Friend WithEvents BtnNetworkReport As System.Windows.Forms.ToolBarButton
    Friend WithEvents ResetBoxDisplayToGlobal As System.Windows.Forms.MenuItem
    Friend WithEvents ShowBoxEnvironment As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowEnvironment As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayTempAndHeat As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayHeat As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayTemperature As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayTmax As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayTmin As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayImbalance As System.Windows.Forms.MenuItem
    Friend WithEvents GHMGlobalBoxSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayEnvironment As System.Windows.Forms.MenuItem
    Friend WithEvents RemoveEnvFromHeatToSpace As System.Windows.Forms.CheckBox
    Friend WithEvents ShowRdkNothing As System.Windows.Forms.MenuItem
    Friend WithEvents GHMLocalBoxSeparator As System.Windows.Forms.MenuItem
    Friend WithEvents SetBoxDisplayNothing As System.Windows.Forms.MenuItem
    Friend WithEvents ShowNothing As System.Windows.Forms.MenuItem
    Friend WithEvents ShowBoxNothing As System.Windows.Forms.ToolBarButton
    Friend WithEvents ShowConnectorNothing As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBarButton1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents AddNodesToTree As System.Windows.Forms.MenuItem
    Friend WithEvents GHMConnectorGlobalSeparator As System.Windows.Forms.MenuItem
    Public Sub New()
        MyBase.New()

        ' These flags are set before InitializeComponent, so any handler it raises already sees
        ' them.
        Dragging = False
        ShowingPlot = True
        InAnimation = False

        InitializeComponent()
        ' TempTree is built after InitializeComponent because TempTab must already exist to take
        ' it. Moving this above InitializeComponent would add it to a tab that is still Nothing.
        TempTree = New MSTreeView
        Me.TempTab.Controls.Add(TempTree)
        With TempTree
            ' With Dock set to Fill, the tab decides the final bounds, so the Location and Size
            ' below are only starting values.
            .Dock = System.Windows.Forms.DockStyle.Fill
            ' An index of -1 means tree entries show no image from an image list.
            .ImageIndex = -1
            .Location = New System.Drawing.Point(0, 0)
            .Name = "TempTree"
            .SelectedImageIndex = -1
            .Size = New System.Drawing.Size(216, 770)
            .TabIndex = 6
            ' The three roots are added in this order, so index 0 is Nodes, 1 is Groups and 2 is
            ' SuperGroups.
            .Nodes.Add("Nodes")
            .Nodes.Add("Groups")
            .Nodes.Add("SuperGroups")
            ' NodeGroupSelectorContext comes from InitializeComponent. If it were still Nothing
            ' here, the tree would show no context menu.
            .ContextMenu = NodeGroupSelectorContext
        End With


    End Sub
    ''' <summary>
    ''' Only the designer's components container is disposed here, and only when disposing is True.
    ''' On the finalizer path, managed objects are left alone.
    ''' </summary>
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents FileOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ButtonImages As System.Windows.Forms.ImageList
    Friend WithEvents LoadOutputFile As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TempTab As System.Windows.Forms.TabPage
    Friend WithEvents ChartPanel As System.Windows.Forms.Panel
    Friend WithEvents Plot_Grid_Splitter As System.Windows.Forms.Splitter
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents TempStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents HeatStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents CondStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents CapStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents NetworkStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents EnvHeatStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents BLStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SinkStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents OptionsPanel As System.Windows.Forms.Panel
    Friend WithEvents ShowQ As System.Windows.Forms.CheckBox
    Friend WithEvents ShowG As System.Windows.Forms.CheckBox
    Friend WithEvents DrawSpecialHeatToSpace As System.Windows.Forms.CheckBox
    Friend WithEvents CombineStructureAndInsulationBoxes As System.Windows.Forms.CheckBox
#End Region

End Class
End Namespace
