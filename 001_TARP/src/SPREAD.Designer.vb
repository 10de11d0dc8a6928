Namespace TARP
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SPREAD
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SPREAD))
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Requirements")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Coatings")
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Radiators")
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Heatpipes")
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Heater Bus")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sensors")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Insulation")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("I/F Materials")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Doubler/Spreader")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Coolers")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Other")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Design", New System.Windows.Forms.TreeNode() {TreeNode10, TreeNode11, TreeNode12, TreeNode13, TreeNode14, TreeNode15, TreeNode16, TreeNode17, TreeNode18, TreeNode19})
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Analysis")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Performance")
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewSession = New System.Windows.Forms.ToolStripButton()
        Me.LoadSession = New System.Windows.Forms.ToolStripButton()
        Me.SaveSession = New System.Windows.Forms.ToolStripButton()
        Me.VerticalSplitter = New System.Windows.Forms.SplitContainer()
        Me.HorizontalSplitter = New System.Windows.Forms.SplitContainer()
        Me.SPREAD_Tree = New System.Windows.Forms.TreeView()
        Me.Tree_Toolbar = New System.Windows.Forms.ToolStrip()
        Me.AddRequirement = New System.Windows.Forms.ToolStripButton()
        Me.ReqDesignSep = New System.Windows.Forms.ToolStripSeparator()
        Me.AddCoating = New System.Windows.Forms.ToolStripButton()
        Me.AddRadiator = New System.Windows.Forms.ToolStripButton()
        Me.AddHeatpipe = New System.Windows.Forms.ToolStripButton()
        Me.AddHeaterBus = New System.Windows.Forms.ToolStripButton()
        Me.AddHeater = New System.Windows.Forms.ToolStripButton()
        Me.AddSensor = New System.Windows.Forms.ToolStripButton()
        Me.AddInsulation = New System.Windows.Forms.ToolStripButton()
        Me.AddIFMaterial = New System.Windows.Forms.ToolStripButton()
        Me.AddDoubler = New System.Windows.Forms.ToolStripButton()
        Me.DesignPerfSep = New System.Windows.Forms.ToolStripSeparator()
        Me.AddAnalysis = New System.Windows.Forms.ToolStripButton()
        Me.PropertyData = New System.Windows.Forms.ListView()
        Me.NameCol = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ValueCol = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.UnitCol = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Display = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.LimitGrid = New System.Windows.Forms.DataGridView()
        Me.Component = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SurvLow = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpLow = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OpHigh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SurvHigh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Gradient = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Stability = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.ComponentLinks = New System.Windows.Forms.DataGridView()
        Me.ComponentName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ComponentType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasHandles = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HasNodes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ComponentToolbar = New System.Windows.Forms.ToolStrip()
        Me.tbAddHandles = New System.Windows.Forms.ToolStripButton()
        Me.tbRemoveHandles = New System.Windows.Forms.ToolStripButton()
        Me.tbDisplay = New System.Windows.Forms.ToolStripButton()
        Me.tbDisplayOnly = New System.Windows.Forms.ToolStripButton()
        Me.tbUnDisplay = New System.Windows.Forms.ToolStripButton()
        Me.ToolBar_Images = New System.Windows.Forms.ImageList(Me.components)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MainToolStrip.SuspendLayout()
        CType(Me.VerticalSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.VerticalSplitter.Panel1.SuspendLayout()
        Me.VerticalSplitter.Panel2.SuspendLayout()
        Me.VerticalSplitter.SuspendLayout()
        CType(Me.HorizontalSplitter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HorizontalSplitter.Panel1.SuspendLayout()
        Me.HorizontalSplitter.Panel2.SuspendLayout()
        Me.HorizontalSplitter.SuspendLayout()
        Me.Tree_Toolbar.SuspendLayout()
        Me.Display.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.LimitGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.ComponentLinks, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ComponentToolbar.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStrip
        '
        Me.MainToolStrip.AutoSize = False
        Me.MainToolStrip.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewSession, Me.LoadSession, Me.SaveSession})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(1509, 50)
        Me.MainToolStrip.TabIndex = 0
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'NewSession
        '
        Me.NewSession.AutoSize = False
        Me.NewSession.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewSession.Image = CType(resources.GetObject("NewSession.Image"), System.Drawing.Image)
        Me.NewSession.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewSession.Name = "NewSession"
        Me.NewSession.Size = New System.Drawing.Size(32, 32)
        Me.NewSession.Text = "New"
        '
        'LoadSession
        '
        Me.LoadSession.AutoSize = False
        Me.LoadSession.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.LoadSession.Image = CType(resources.GetObject("LoadSession.Image"), System.Drawing.Image)
        Me.LoadSession.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.LoadSession.Name = "LoadSession"
        Me.LoadSession.Size = New System.Drawing.Size(32, 32)
        Me.LoadSession.Text = "Load Session"
        Me.LoadSession.ToolTipText = "Load Session"
        '
        'SaveSession
        '
        Me.SaveSession.AutoSize = False
        Me.SaveSession.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveSession.Image = CType(resources.GetObject("SaveSession.Image"), System.Drawing.Image)
        Me.SaveSession.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveSession.Name = "SaveSession"
        Me.SaveSession.Size = New System.Drawing.Size(32, 32)
        Me.SaveSession.Text = "SaveSession"
        Me.SaveSession.ToolTipText = "Save Session"
        '
        'VerticalSplitter
        '
        Me.VerticalSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.VerticalSplitter.Location = New System.Drawing.Point(0, 50)
        Me.VerticalSplitter.Name = "VerticalSplitter"
        '
        'VerticalSplitter.Panel1
        '
        Me.VerticalSplitter.Panel1.Controls.Add(Me.HorizontalSplitter)
        '
        'VerticalSplitter.Panel2
        '
        Me.VerticalSplitter.Panel2.Controls.Add(Me.Display)
        Me.VerticalSplitter.Size = New System.Drawing.Size(1509, 643)
        Me.VerticalSplitter.SplitterDistance = 503
        Me.VerticalSplitter.TabIndex = 1
        '
        'HorizontalSplitter
        '
        Me.HorizontalSplitter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.HorizontalSplitter.Location = New System.Drawing.Point(0, 0)
        Me.HorizontalSplitter.Name = "HorizontalSplitter"
        Me.HorizontalSplitter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'HorizontalSplitter.Panel1
        '
        Me.HorizontalSplitter.Panel1.Controls.Add(Me.SPREAD_Tree)
        Me.HorizontalSplitter.Panel1.Controls.Add(Me.Tree_Toolbar)
        '
        'HorizontalSplitter.Panel2
        '
        Me.HorizontalSplitter.Panel2.Controls.Add(Me.PropertyData)
        Me.HorizontalSplitter.Size = New System.Drawing.Size(503, 643)
        Me.HorizontalSplitter.SplitterDistance = 432
        Me.HorizontalSplitter.TabIndex = 0
        '
        'SPREAD_Tree
        '
        Me.SPREAD_Tree.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPREAD_Tree.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SPREAD_Tree.Location = New System.Drawing.Point(50, 0)
        Me.SPREAD_Tree.Name = "SPREAD_Tree"
        TreeNode9.Name = "Requirements"
        TreeNode9.Text = "Requirements"
        TreeNode10.Name = "Coatings"
        TreeNode10.Text = "Coatings"
        TreeNode11.Name = "Radiators"
        TreeNode11.Text = "Radiators"
        TreeNode12.Name = "Heatpipes"
        TreeNode12.Text = "Heatpipes"
        TreeNode13.Name = "HeaterBus"
        TreeNode13.Text = "Heater Bus"
        TreeNode14.Name = "Sensors"
        TreeNode14.Text = "Sensors"
        TreeNode15.Name = "Insulation"
        TreeNode15.Text = "Insulation"
        TreeNode16.Name = "IFMaterials"
        TreeNode16.Text = "I/F Materials"
        TreeNode17.Name = "DoublersSpreaders"
        TreeNode17.Text = "Doubler/Spreader"
        TreeNode18.Name = "Coolers"
        TreeNode18.Text = "Coolers"
        TreeNode19.Name = "Other"
        TreeNode19.Text = "Other"
        TreeNode20.Name = "Design"
        TreeNode20.Text = "Design"
        TreeNode21.Name = "Analysis"
        TreeNode21.Text = "Analysis"
        TreeNode22.Name = "Performance"
        TreeNode22.Text = "Performance"
        Me.SPREAD_Tree.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode9, TreeNode20, TreeNode21, TreeNode22})
        Me.SPREAD_Tree.Size = New System.Drawing.Size(453, 432)
        Me.SPREAD_Tree.TabIndex = 1
        '
        'Tree_Toolbar
        '
        Me.Tree_Toolbar.AutoSize = False
        Me.Tree_Toolbar.Dock = System.Windows.Forms.DockStyle.Left
        Me.Tree_Toolbar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.Tree_Toolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRequirement, Me.ReqDesignSep, Me.AddCoating, Me.AddRadiator, Me.AddHeatpipe, Me.AddHeaterBus, Me.AddHeater, Me.AddSensor, Me.AddInsulation, Me.AddIFMaterial, Me.AddDoubler, Me.DesignPerfSep, Me.AddAnalysis})
        Me.Tree_Toolbar.Location = New System.Drawing.Point(0, 0)
        Me.Tree_Toolbar.Name = "Tree_Toolbar"
        Me.Tree_Toolbar.Size = New System.Drawing.Size(50, 432)
        Me.Tree_Toolbar.TabIndex = 0
        Me.Tree_Toolbar.Text = "Tree_Toolbar"
        '
        'AddRequirement
        '
        Me.AddRequirement.AutoSize = False
        Me.AddRequirement.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddRequirement.Image = CType(resources.GetObject("AddRequirement.Image"), System.Drawing.Image)
        Me.AddRequirement.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddRequirement.Name = "AddRequirement"
        Me.AddRequirement.Size = New System.Drawing.Size(32, 32)
        Me.AddRequirement.Text = "ToolStripButton4"
        Me.AddRequirement.ToolTipText = "Add Requirement"
        '
        'ReqDesignSep
        '
        Me.ReqDesignSep.Name = "ReqDesignSep"
        Me.ReqDesignSep.Size = New System.Drawing.Size(48, 6)
        '
        'AddCoating
        '
        Me.AddCoating.AutoSize = False
        Me.AddCoating.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddCoating.Image = CType(resources.GetObject("AddCoating.Image"), System.Drawing.Image)
        Me.AddCoating.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddCoating.Name = "AddCoating"
        Me.AddCoating.Size = New System.Drawing.Size(32, 32)
        Me.AddCoating.Text = "AddCoating"
        '
        'AddRadiator
        '
        Me.AddRadiator.AutoSize = False
        Me.AddRadiator.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddRadiator.Image = CType(resources.GetObject("AddRadiator.Image"), System.Drawing.Image)
        Me.AddRadiator.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddRadiator.Name = "AddRadiator"
        Me.AddRadiator.Size = New System.Drawing.Size(32, 32)
        Me.AddRadiator.Text = "ToolStripButton4"
        Me.AddRadiator.ToolTipText = "Add Radiator"
        '
        'AddHeatpipe
        '
        Me.AddHeatpipe.AutoSize = False
        Me.AddHeatpipe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddHeatpipe.Image = CType(resources.GetObject("AddHeatpipe.Image"), System.Drawing.Image)
        Me.AddHeatpipe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddHeatpipe.Name = "AddHeatpipe"
        Me.AddHeatpipe.Size = New System.Drawing.Size(30, 30)
        Me.AddHeatpipe.Text = "ToolStripButton8"
        Me.AddHeatpipe.ToolTipText = "Add Heatpipe"
        '
        'AddHeaterBus
        '
        Me.AddHeaterBus.AutoSize = False
        Me.AddHeaterBus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddHeaterBus.Image = CType(resources.GetObject("AddHeaterBus.Image"), System.Drawing.Image)
        Me.AddHeaterBus.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddHeaterBus.Name = "AddHeaterBus"
        Me.AddHeaterBus.Size = New System.Drawing.Size(32, 32)
        Me.AddHeaterBus.Text = "ToolStripButton5"
        Me.AddHeaterBus.ToolTipText = "Add Heater Circuit"
        '
        'AddHeater
        '
        Me.AddHeater.AutoSize = False
        Me.AddHeater.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddHeater.Image = CType(resources.GetObject("AddHeater.Image"), System.Drawing.Image)
        Me.AddHeater.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddHeater.Name = "AddHeater"
        Me.AddHeater.Size = New System.Drawing.Size(32, 32)
        Me.AddHeater.Text = "ToolStripButton6"
        Me.AddHeater.ToolTipText = "Add Heater"
        '
        'AddSensor
        '
        Me.AddSensor.AutoSize = False
        Me.AddSensor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddSensor.Image = CType(resources.GetObject("AddSensor.Image"), System.Drawing.Image)
        Me.AddSensor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddSensor.Name = "AddSensor"
        Me.AddSensor.Size = New System.Drawing.Size(32, 32)
        Me.AddSensor.Text = "ToolStripButton7"
        Me.AddSensor.ToolTipText = "Add Sensor"
        '
        'AddInsulation
        '
        Me.AddInsulation.AutoSize = False
        Me.AddInsulation.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddInsulation.Image = CType(resources.GetObject("AddInsulation.Image"), System.Drawing.Image)
        Me.AddInsulation.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddInsulation.Name = "AddInsulation"
        Me.AddInsulation.Size = New System.Drawing.Size(32, 32)
        Me.AddInsulation.Text = "ToolStripButton5"
        Me.AddInsulation.ToolTipText = "Add Insulation"
        '
        'AddIFMaterial
        '
        Me.AddIFMaterial.AutoSize = False
        Me.AddIFMaterial.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddIFMaterial.Image = CType(resources.GetObject("AddIFMaterial.Image"), System.Drawing.Image)
        Me.AddIFMaterial.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddIFMaterial.Name = "AddIFMaterial"
        Me.AddIFMaterial.Size = New System.Drawing.Size(32, 32)
        Me.AddIFMaterial.Text = "ToolStripButton6"
        Me.AddIFMaterial.ToolTipText = "Add I/F Material"
        '
        'AddDoubler
        '
        Me.AddDoubler.AutoSize = False
        Me.AddDoubler.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddDoubler.Image = CType(resources.GetObject("AddDoubler.Image"), System.Drawing.Image)
        Me.AddDoubler.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddDoubler.Name = "AddDoubler"
        Me.AddDoubler.Size = New System.Drawing.Size(32, 32)
        Me.AddDoubler.Text = "ToolStripButton4"
        Me.AddDoubler.ToolTipText = "Add Doubler/Spreader"
        '
        'DesignPerfSep
        '
        Me.DesignPerfSep.Name = "DesignPerfSep"
        Me.DesignPerfSep.Size = New System.Drawing.Size(48, 6)
        '
        'AddAnalysis
        '
        Me.AddAnalysis.AutoSize = False
        Me.AddAnalysis.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddAnalysis.Image = CType(resources.GetObject("AddAnalysis.Image"), System.Drawing.Image)
        Me.AddAnalysis.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.AddAnalysis.Name = "AddAnalysis"
        Me.AddAnalysis.Size = New System.Drawing.Size(32, 32)
        Me.AddAnalysis.Text = "Add Performance"
        '
        'PropertyData
        '
        Me.PropertyData.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameCol, Me.ValueCol, Me.UnitCol})
        Me.PropertyData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PropertyData.FullRowSelect = True
        Me.PropertyData.GridLines = True
        Me.PropertyData.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.PropertyData.HideSelection = False
        Me.PropertyData.Location = New System.Drawing.Point(0, 0)
        Me.PropertyData.MultiSelect = False
        Me.PropertyData.Name = "PropertyData"
        Me.PropertyData.ShowGroups = False
        Me.PropertyData.Size = New System.Drawing.Size(503, 207)
        Me.PropertyData.TabIndex = 0
        Me.PropertyData.UseCompatibleStateImageBehavior = False
        Me.PropertyData.View = System.Windows.Forms.View.Details
        '
        'NameCol
        '
        Me.NameCol.Text = "Property"
        Me.NameCol.Width = 200
        '
        'ValueCol
        '
        Me.ValueCol.Text = "Value"
        Me.ValueCol.Width = 200
        '
        'UnitCol
        '
        Me.UnitCol.Text = "Units"
        '
        'Display
        '
        Me.Display.Controls.Add(Me.TabPage1)
        Me.Display.Controls.Add(Me.TabPage2)
        Me.Display.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Display.Location = New System.Drawing.Point(0, 0)
        Me.Display.Name = "Display"
        Me.Display.SelectedIndex = 0
        Me.Display.Size = New System.Drawing.Size(1002, 643)
        Me.Display.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LimitGrid)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(994, 617)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Temperatures"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'LimitGrid
        '
        Me.LimitGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.LimitGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Component, Me.SurvLow, Me.OpLow, Me.OpHigh, Me.SurvHigh, Me.Gradient, Me.Stability})
        Me.LimitGrid.Location = New System.Drawing.Point(3, 3)
        Me.LimitGrid.Name = "LimitGrid"
        Me.LimitGrid.Size = New System.Drawing.Size(988, 611)
        Me.LimitGrid.TabIndex = 0
        '
        'Component
        '
        Me.Component.HeaderText = "Component"
        Me.Component.Name = "Component"
        '
        'SurvLow
        '
        Me.SurvLow.HeaderText = "SurvLow"
        Me.SurvLow.Name = "SurvLow"
        '
        'OpLow
        '
        Me.OpLow.HeaderText = "OpLow"
        Me.OpLow.Name = "OpLow"
        '
        'OpHigh
        '
        Me.OpHigh.HeaderText = "OpHigh"
        Me.OpHigh.Name = "OpHigh"
        '
        'SurvHigh
        '
        Me.SurvHigh.HeaderText = "SurvHigh"
        Me.SurvHigh.Name = "SurvHigh"
        '
        'Gradient
        '
        Me.Gradient.HeaderText = "Gradient"
        Me.Gradient.Name = "Gradient"
        '
        'Stability
        '
        Me.Stability.HeaderText = "Stability"
        Me.Stability.Name = "Stability"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.ComponentLinks)
        Me.TabPage2.Controls.Add(Me.ComponentToolbar)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(994, 617)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Components"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'ComponentLinks
        '
        Me.ComponentLinks.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ComponentLinks.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ComponentName, Me.ComponentType, Me.HasHandles, Me.HasNodes})
        Me.ComponentLinks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComponentLinks.Location = New System.Drawing.Point(3, 42)
        Me.ComponentLinks.Name = "ComponentLinks"
        Me.ComponentLinks.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.ComponentLinks.Size = New System.Drawing.Size(988, 572)
        Me.ComponentLinks.TabIndex = 201
        '
        'ComponentName
        '
        Me.ComponentName.HeaderText = "Component"
        Me.ComponentName.Name = "ComponentName"
        '
        'ComponentType
        '
        Me.ComponentType.HeaderText = "Type"
        Me.ComponentType.Name = "ComponentType"
        '
        'HasHandles
        '
        Me.HasHandles.HeaderText = "Handles?"
        Me.HasHandles.Name = "HasHandles"
        '
        'HasNodes
        '
        Me.HasNodes.HeaderText = "Nodes?"
        Me.HasNodes.Name = "HasNodes"
        '
        'ComponentToolbar
        '
        Me.ComponentToolbar.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ComponentToolbar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tbAddHandles, Me.tbRemoveHandles, Me.tbDisplay, Me.tbDisplayOnly, Me.tbUnDisplay})
        Me.ComponentToolbar.Location = New System.Drawing.Point(3, 3)
        Me.ComponentToolbar.Name = "ComponentToolbar"
        Me.ComponentToolbar.Size = New System.Drawing.Size(988, 39)
        Me.ComponentToolbar.TabIndex = 2
        Me.ComponentToolbar.Text = "ToolStrip1"
        '
        'tbAddHandles
        '
        Me.tbAddHandles.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbAddHandles.Image = CType(resources.GetObject("tbAddHandles.Image"), System.Drawing.Image)
        Me.tbAddHandles.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbAddHandles.Name = "tbAddHandles"
        Me.tbAddHandles.Size = New System.Drawing.Size(36, 36)
        Me.tbAddHandles.Text = "Add Handles"
        '
        'tbRemoveHandles
        '
        Me.tbRemoveHandles.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbRemoveHandles.Image = CType(resources.GetObject("tbRemoveHandles.Image"), System.Drawing.Image)
        Me.tbRemoveHandles.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbRemoveHandles.Name = "tbRemoveHandles"
        Me.tbRemoveHandles.Size = New System.Drawing.Size(36, 36)
        Me.tbRemoveHandles.Text = "Remove Handles"
        '
        'tbDisplay
        '
        Me.tbDisplay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDisplay.Image = CType(resources.GetObject("tbDisplay.Image"), System.Drawing.Image)
        Me.tbDisplay.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDisplay.Name = "tbDisplay"
        Me.tbDisplay.Size = New System.Drawing.Size(36, 36)
        Me.tbDisplay.Text = "Display"
        '
        'tbDisplayOnly
        '
        Me.tbDisplayOnly.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbDisplayOnly.Image = CType(resources.GetObject("tbDisplayOnly.Image"), System.Drawing.Image)
        Me.tbDisplayOnly.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbDisplayOnly.Name = "tbDisplayOnly"
        Me.tbDisplayOnly.Size = New System.Drawing.Size(36, 36)
        Me.tbDisplayOnly.Text = "Display Only"
        '
        'tbUnDisplay
        '
        Me.tbUnDisplay.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tbUnDisplay.Image = CType(resources.GetObject("tbUnDisplay.Image"), System.Drawing.Image)
        Me.tbUnDisplay.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tbUnDisplay.Name = "tbUnDisplay"
        Me.tbUnDisplay.Size = New System.Drawing.Size(36, 36)
        Me.tbUnDisplay.Text = "UnDisplay"
        '
        'ToolBar_Images
        '
        Me.ToolBar_Images.ImageStream = CType(resources.GetObject("ToolBar_Images.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ToolBar_Images.TransparentColor = System.Drawing.Color.Transparent
        Me.ToolBar_Images.Images.SetKeyName(0, "New_Button.bmp")
        Me.ToolBar_Images.Images.SetKeyName(1, "Open_Button.bmp")
        Me.ToolBar_Images.Images.SetKeyName(2, "Save_Button.bmp")
        Me.ToolBar_Images.Images.SetKeyName(3, "Requirement.bmp")
        Me.ToolBar_Images.Images.SetKeyName(4, "Coating.bmp")
        Me.ToolBar_Images.Images.SetKeyName(5, "Radiator.bmp")
        Me.ToolBar_Images.Images.SetKeyName(6, "HeatPipe.bmp")
        Me.ToolBar_Images.Images.SetKeyName(7, "HeaterBus.bmp")
        Me.ToolBar_Images.Images.SetKeyName(8, "Heater.bmp")
        Me.ToolBar_Images.Images.SetKeyName(9, "Sensor.bmp")
        Me.ToolBar_Images.Images.SetKeyName(10, "Insulation.bmp")
        Me.ToolBar_Images.Images.SetKeyName(11, "Interface Material.bmp")
        Me.ToolBar_Images.Images.SetKeyName(12, "Doubler.bmp")
        Me.ToolBar_Images.Images.SetKeyName(13, "SpaceCraft.bmp")
        Me.ToolBar_Images.Images.SetKeyName(14, "Add.bmp")
        Me.ToolBar_Images.Images.SetKeyName(15, "Remove.bmp")
        Me.ToolBar_Images.Images.SetKeyName(16, "ShowInTD.bmp")
        Me.ToolBar_Images.Images.SetKeyName(17, "ShowOnlyInTD.bmp")
        Me.ToolBar_Images.Images.SetKeyName(18, "HideInTD.bmp")
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'SPREAD
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1509, 693)
        Me.Controls.Add(Me.VerticalSplitter)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Name = "SPREAD"
        Me.Text = "SPREAD: System Performance & Requirements Evaluation Analysis Database"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.VerticalSplitter.Panel1.ResumeLayout(False)
        Me.VerticalSplitter.Panel2.ResumeLayout(False)
        CType(Me.VerticalSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.VerticalSplitter.ResumeLayout(False)
        Me.HorizontalSplitter.Panel1.ResumeLayout(False)
        Me.HorizontalSplitter.Panel2.ResumeLayout(False)
        CType(Me.HorizontalSplitter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HorizontalSplitter.ResumeLayout(False)
        Me.Tree_Toolbar.ResumeLayout(False)
        Me.Tree_Toolbar.PerformLayout()
        Me.Display.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.LimitGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.ComponentLinks, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ComponentToolbar.ResumeLayout(False)
        Me.ComponentToolbar.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainToolStrip As ToolStrip
    Friend WithEvents VerticalSplitter As SplitContainer
    Friend WithEvents HorizontalSplitter As SplitContainer
    Friend WithEvents PropertyData As ListView
    Friend WithEvents LoadSession As ToolStripButton
    Friend WithEvents NewSession As ToolStripButton
    Friend WithEvents SaveSession As ToolStripButton
    Friend WithEvents NameCol As ColumnHeader
    Friend WithEvents ValueCol As ColumnHeader
    Friend WithEvents SPREAD_Tree As TreeView
    Friend WithEvents Tree_Toolbar As ToolStrip
    Friend WithEvents AddRequirement As ToolStripButton
    Friend WithEvents ReqDesignSep As ToolStripSeparator
    Friend WithEvents AddRadiator As ToolStripButton
    Friend WithEvents AddHeatpipe As ToolStripButton
    Friend WithEvents AddHeaterBus As ToolStripButton
    Friend WithEvents AddHeater As ToolStripButton
    Friend WithEvents AddSensor As ToolStripButton
    Friend WithEvents AddInsulation As ToolStripButton
    Friend WithEvents AddIFMaterial As ToolStripButton
    Friend WithEvents AddDoubler As ToolStripButton
    Friend WithEvents DesignPerfSep As ToolStripSeparator
    Friend WithEvents AddAnalysis As ToolStripButton
    Friend WithEvents AddCoating As ToolStripButton
    Friend WithEvents UnitCol As ColumnHeader
    Friend WithEvents ToolBar_Images As ImageList
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Display As TabControl
    Friend WithEvents TabPage1 As TabPage
    Friend WithEvents LimitGrid As DataGridView
    Friend WithEvents Component As DataGridViewTextBoxColumn
    Friend WithEvents SurvLow As DataGridViewTextBoxColumn
    Friend WithEvents OpLow As DataGridViewTextBoxColumn
    Friend WithEvents OpHigh As DataGridViewTextBoxColumn
    Friend WithEvents SurvHigh As DataGridViewTextBoxColumn
    Friend WithEvents Gradient As DataGridViewTextBoxColumn
    Friend WithEvents Stability As DataGridViewTextBoxColumn
    Friend WithEvents TabPage2 As TabPage
    Friend WithEvents ComponentToolbar As ToolStrip
    Friend WithEvents tbAddHandles As ToolStripButton
    Friend WithEvents tbRemoveHandles As ToolStripButton
    Friend WithEvents tbDisplay As ToolStripButton
    Friend WithEvents tbDisplayOnly As ToolStripButton
    Friend WithEvents tbUnDisplay As ToolStripButton
    Friend WithEvents ComponentLinks As DataGridView
    Friend WithEvents ComponentName As DataGridViewTextBoxColumn
    Friend WithEvents ComponentType As DataGridViewTextBoxColumn
    Friend WithEvents HasHandles As DataGridViewTextBoxColumn
    Friend WithEvents HasNodes As DataGridViewTextBoxColumn
End Class
End Namespace
