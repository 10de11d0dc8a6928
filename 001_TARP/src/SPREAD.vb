' Drives the main window for a set of requirements, design components and analysis models, all
' held in one shared SpreadObjects instance kept in SpreadGlobals.SpreadData. The form creates
' that instance, replaces it for new or loaded sessions, and asks it to rebuild the tree. The
' tree's current selection decides what the property list and the component-link grid show. Add
' buttons and input dialogs append objects to the shared Requirements, Designs or Analysis lists
' and add tree nodes with the same names, and every lookup matches tree text against object names,
' so the two must stay in step. The link-grid handlers find the model whose name matches the
' selected tree node and show its handles, joined by commas, in the grid's third column.
Namespace TARP
Public Class SPREAD

    ''' <summary>
    ''' SpreadObjects is constructed with SPREAD_Tree, so the tree control must already exist, which
    ''' is why this runs after InitializeComponent. Every other handler reads
    ''' SpreadGlobals.SpreadData without checking for Nothing and relies on this assignment having
    ''' run before the form is shown.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SpreadGlobals.SpreadData = New SpreadObjects(SPREAD_Tree) 'Initialize SPREAD global spreadsheet database object


    End Sub
    ''' <summary>
    ''' Nodes.Item(1) is the second root node, chosen by position, so changing the order of the root
    ''' nodes changes which branch opens on load. The rest of the handler only attaches images and
    ''' sets no data.
    ''' </summary>
    Private Sub SPREAD_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        'Expand design node to show top level design component types
        SPREAD_Tree.Nodes.Item(1).Expand()

        'Add images to toolstrips
        MainToolStrip.ImageList = ToolBar_Images
        ' All three tool strips share ToolBar_Images, so each ImageIndex is a position in that one
        ' list: 0 to 2 for the session buttons, 3 to 13 for the tree buttons and 14 to 18 for the
        ' component buttons. Inserting an image into the list shifts every index after it.
        NewSession.ImageIndex = 0
        LoadSession.ImageIndex = 1
        SaveSession.ImageIndex = 2
        Tree_Toolbar.ImageList = ToolBar_Images
        AddRequirement.ImageIndex = 3
        AddCoating.ImageIndex = 4
        AddRadiator.ImageIndex = 5
        AddHeatpipe.ImageIndex = 6
        AddHeaterBus.ImageIndex = 7
        AddHeater.ImageIndex = 8
        AddSensor.ImageIndex = 9
        AddInsulation.ImageIndex = 10
        AddIFMaterial.ImageIndex = 11
        AddDoubler.ImageIndex = 12
        AddAnalysis.ImageIndex = 13

        ComponentToolbar.ImageList = ToolBar_Images
        tbAddHandles.ImageIndex = 14
        tbRemoveHandles.ImageIndex = 15
        tbDisplay.ImageIndex = 16
        tbDisplayOnly.ImageIndex = 17
        tbUnDisplay.ImageIndex = 18

    End Sub
    ''' <summary>
    ''' The current data is dropped without saving and replaced by a freshly constructed
    ''' SpreadObjects bound to the same tree. PopulateTree must follow, or the tree would keep
    ''' showing the previous session's nodes while SpreadData no longer holds those objects.
    ''' </summary>
    Private Sub NewSession_Click(sender As System.Object, e As System.EventArgs) Handles NewSession.Click

        SpreadGlobals.SpreadData = New SpreadObjects(SPREAD_Tree)
        SpreadGlobals.SpreadData.PopulateTree()


    End Sub
    Private Sub LoadSession_Click(sender As System.Object, e As System.EventArgs) Handles LoadSession.Click
        'Initialize varibales
        With OpenFileDialog1
            'Show the Open File Dialog Window
            .Title = "Please Select SPREAD File..."
            .Filter = "SPREAD Files (*.spd)|*.spd|All Files (*.*)|*.*"
            .InitialDirectory = "C:\Temp"
            .FilterIndex = 0
            .FileName = ""
            ' The dialog result is not checked. FileName was cleared just above, so a cancelled
            ' dialog leaves it empty, and File.Exists returns False for an empty path, which skips
            ' loading.
            .ShowDialog()

            'If a file is selected then read it
            If System.IO.File.Exists(.FileName) Then
                ' The current data is replaced only once a file has been chosen, so a cancel
                ' keeps it.
                SpreadGlobals.SpreadData = New SpreadObjects(SPREAD_Tree)
                ' The reader is closed in Finally even when ReadFromSession throws. The exception
                ' still leaves this handler, so PopulateTree is skipped and SpreadData keeps
                ' whatever was read before the failure.
                Dim sr As New IO.StreamReader(.FileName)
                Try
                    SpreadGlobals.SpreadData.ReadFromSession(sr)
                Finally
                    sr.Close()
                End Try

                ' The tree is rebuilt only after the reader is closed, so its nodes come from the
                ' data as fully read.
                SpreadGlobals.SpreadData.PopulateTree()
            End If
        End With


    End Sub
    Private Sub SaveSession_Click(sender As System.Object, e As System.EventArgs) Handles SaveSession.Click
        'Initialize varibales
        With SaveFileDialog1
            'Show the Save File Dialog Window
            .Title = "Please Select SPREAD File..."
            .Filter = "SPREAD Files (*.spd)|*.spd|All Files (*.*)|*.*"
            .InitialDirectory = "C:\Temp"
            .FilterIndex = 0
            .FileName = ""
            ' Cancel is recognised by the file name still being the empty string set just above,
            ' not by the dialog result.
            .ShowDialog()

            'If the user hits cancel then don't write a file
            If .FileName = "" Then Exit Sub

            ' A StreamWriter opened on a path creates the file, or overwrites an existing one, so
            ' saving onto an existing session file replaces its whole contents. Close flushes the
            ' buffered text, so the file is complete only once Close returns.
            Dim ws As New IO.StreamWriter(.FileName)
            SpreadGlobals.SpreadData.WriteToSession(ws)
            ws.Close()


        End With


    End Sub
    ''' <summary>
    ''' Rebuilds the property list for the clicked node, then refreshes the component-link grid. The
    ''' branch is chosen by the node's own text or its parent's text. The object is found by name,
    ''' so with duplicate names only the first match is ever shown. A root node returns before
    ''' anything is cleared, which leaves the previous list and grid in place.
    ''' </summary>
    Private Sub SPREAD_Tree_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles SPREAD_Tree.AfterSelect
        'Called when user clicks on a node in the SPREAD Tree

        'Make sure a node is selected
        If IsNothing(e.Node) Then Exit Sub

        'If the user selected the top level walk then exit subroutine
        If IsNothing(e.Node.Parent) Then Exit Sub

        'If the user selects the Requirements Node then clear the list view
        If e.Node.Text = "Requirements" Then
            'Clear the list view
            PropertyData.Items.Clear()

            'Else if the user selected an item in the Requirements sub-branch then display it's properties
        ElseIf e.Node.Parent.Text = "Requirements" Then
            'Clear existing data from the list view
            PropertyData.Items.Clear()

            'set the current requirement to the value of the selected tree branch
            'get the most recont date modified
            Dim curReq As SpreadObjects.SpreadRequirements
            ' Requirements are scanned in list order and the loop ends at the first name match. If
            ' no requirement has the node's name, the list stays empty.
            For Each curReq In SpreadGlobals.SpreadData.Requirements
                If curReq.ComponentName = e.Node.Text Then
                    ' Each object keeps one DateModified entry per revision and parallel lists for
                    ' every property, so Count - 1 indexes the newest revision. With three
                    ' revisions lastrevix is 2, and the third value of every list is shown. At
                    ' least one revision is assumed.
                    Dim lastrevix = curReq.DateModified.Count - 1

                    'Populate listview with requirements data

                    PropertyData.Items.Add("Survival Low Limit").SubItems.Add(curReq.SurvLow(lastrevix).ToString)
                    ' Item(n) addresses the row added on the line before, because the list was
                    ' cleared first and rows 0 to 5 are added in order. Each units string becomes
                    ' the third column of its row.
                    PropertyData.Items.Item(0).SubItems.Add(curReq.SurvLowUnits.ToString)
                    PropertyData.Items.Add("Operational Low Limit").SubItems.Add(curReq.OpLow(lastrevix).ToString)
                    PropertyData.Items.Item(1).SubItems.Add(curReq.OpLowUnits.ToString)
                    PropertyData.Items.Add("Operational High Limit").SubItems.Add(curReq.OpHigh(lastrevix).ToString)
                    PropertyData.Items.Item(2).SubItems.Add(curReq.OpHighUnits.ToString)
                    PropertyData.Items.Add("Survival High Limit").SubItems.Add(curReq.SurvHigh(lastrevix).ToString)
                    PropertyData.Items.Item(3).SubItems.Add(curReq.SurvHighUnits.ToString)
                    PropertyData.Items.Add("CBE Dissipation").SubItems.Add(curReq.CBE_Dissipation(lastrevix).ToString)
                    PropertyData.Items.Item(4).SubItems.Add(curReq.CBE_DissipationUnits.ToString)
                    PropertyData.Items.Add("MEV Dissipation").SubItems.Add(curReq.MEV_Dissipation(lastrevix).ToString)
                    PropertyData.Items.Item(5).SubItems.Add(curReq.MEV_DissipationUnits.ToString)

                    Exit For
                End If
            Next curReq

        ElseIf e.Node.Parent.Text = "Analysis" Then
            'Clear existing data from the list view
            PropertyData.Items.Clear()

            'set the current analysis to the value of the selected tree branch
            Dim curAn As SpreadObjects.SpreadModel
            ' Analysis models are matched by ModelName in the same first-match way. Their file
            ' fields are single values rather than per-revision lists, so no index is needed.
            For Each curAn In SpreadGlobals.SpreadData.Analysis
                If curAn.ModelName = e.Node.Text Then
                    PropertyData.Items.Add("Model File").SubItems.Add(curAn.ModelFile.ToString)
                    PropertyData.Items.Add("BOL Optics").SubItems.Add(curAn.BOLCoatingsFile.ToString)
                    PropertyData.Items.Add("EOL Optics").SubItems.Add(curAn.EOLCoatingsFile.ToString)
                    PropertyData.Items.Add("Materials").SubItems.Add(curAn.MaterialsFile.ToString)
                    ' Selecting an analysis node has side effects: each selection connects the
                    ' model through ConnectToTD and passes it the current Requirements and Designs
                    ' lists, so every click on the node repeats both steps.
                    curAn.ConnectToTD()
                    curAn.AssignRequirementsAndDesignElements(SpreadGlobals.SpreadData.Requirements, SpreadGlobals.SpreadData.Designs)
                    Exit For
                End If

            Next curAn

            'Else if the user selected an item in the Design sub-branch then display it's properties
        Else
            'Clear existing data from the list view
            PropertyData.Items.Clear()

            'set the current design element to the value of the selected tree branch
            'get the most recont date modified
            Dim curCompo As SpreadObjects.SpreadDesigns
            ' Every node that is not a root, a requirement or an analysis model lands here,
            ' including branch nodes such as a heater circuit. Design components share one Designs
            ' list and are told apart by DesignElementType. Each case casts to the subclass for
            ' that type string, so an object whose type string names a different class would make
            ' CType throw.
            For Each curCompo In SpreadGlobals.SpreadData.Designs
                If curCompo.DesignElementName = e.Node.Text Then
                    Dim curindex As Integer
                    Select Case curCompo.DesignElementType
                        'display coating properties
                        Case "Coating"
                            Dim CurCoat = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadCoating)
                            ' Coating rows carry no units, so each row has just a name and a
                            ' value, for the newest revision.
                            curindex = CurCoat.DateModified.Count - 1

                            PropertyData.Items.Add("BOL Sol Absorptivity").SubItems.Add(CurCoat.BOL_Sol_Absorptivity(curindex).ToString)
                            PropertyData.Items.Add("BOL Sol Transmissivity").SubItems.Add(CurCoat.BOL_Sol_Transmissivity(curindex).ToString)
                            PropertyData.Items.Add("BOL Sol % Specular Reflectance").SubItems.Add(CurCoat.BOL_Sol_PercentSpecularReflection(curindex).ToString)
                            PropertyData.Items.Add("BOL Sol % Specular Transmittance").SubItems.Add(CurCoat.BOL_Sol_PercentSpecularTransmission(curindex).ToString)

                            PropertyData.Items.Add("BOL IR Emissivity").SubItems.Add(CurCoat.BOL_IR_Emissivity(curindex).ToString)
                            PropertyData.Items.Add("BOL IR Transmissivity").SubItems.Add(CurCoat.BOL_IR_Transmissivity(curindex).ToString)
                            PropertyData.Items.Add("BOL IR % Specular Reflectance").SubItems.Add(CurCoat.BOL_IR_PercentSpecularReflection(curindex).ToString)
                            PropertyData.Items.Add("BOL IR % Specular Transmittance").SubItems.Add(CurCoat.BOL_IR_PercentSpecularTransmission(curindex).ToString)

                            PropertyData.Items.Add("EOL Sol Absorptivity").SubItems.Add(CurCoat.EOL_Sol_Absorptivity(curindex).ToString)
                            PropertyData.Items.Add("EOL Sol Transmissivity").SubItems.Add(CurCoat.EOL_Sol_Transmissivity(curindex).ToString)
                            PropertyData.Items.Add("EOL Sol % Specular Reflectance").SubItems.Add(CurCoat.EOL_Sol_PercentSpecularReflection(curindex).ToString)
                            PropertyData.Items.Add("EOL Sol % Specular Transmittance").SubItems.Add(CurCoat.EOL_Sol_PercentSpecularTransmission(curindex).ToString)

                            PropertyData.Items.Add("EOL IR Emissivity").SubItems.Add(CurCoat.EOL_IR_Emissivity(curindex).ToString)
                            PropertyData.Items.Add("EOL IR Transmissivity").SubItems.Add(CurCoat.EOL_IR_Transmissivity(curindex).ToString)
                            PropertyData.Items.Add("EOL IR % Specular Reflectance").SubItems.Add(CurCoat.EOL_IR_PercentSpecularReflection(curindex).ToString)
                            PropertyData.Items.Add("EOL IR % Specular Transmittance").SubItems.Add(CurCoat.EOL_IR_PercentSpecularTransmission(curindex).ToString)
                            CurCoat = Nothing


                        Case "Radiator"
                            Dim curradiator = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadRadiator)
                            curindex = curradiator.DateModified.Count - 1

                            'Populate listview with radiator data
                            PropertyData.Items.Add("Survival Low Limit").SubItems.Add(curradiator.SurvLow(curindex).ToString)
                            ' Coating is row 4 and has no units, so Area lands in row 5 and Mass
                            ' in row 6. Adding or removing a row above them means renumbering
                            ' these Item indices.
                            PropertyData.Items.Item(0).SubItems.Add(curradiator.SurvLowUnits.ToString)
                            PropertyData.Items.Add("Operational Low Limit").SubItems.Add(curradiator.OpLow(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add(curradiator.OpLowUnits.ToString)
                            PropertyData.Items.Add("Operational High Limit").SubItems.Add(curradiator.OpHigh(curindex).ToString)
                            PropertyData.Items.Item(2).SubItems.Add(curradiator.OpHighUnits.ToString)
                            PropertyData.Items.Add("Survival High Limit").SubItems.Add(curradiator.SurvHigh(curindex).ToString)
                            PropertyData.Items.Item(3).SubItems.Add(curradiator.SurvHighUnits.ToString)

                            PropertyData.Items.Add("Coating").SubItems.Add(curradiator.Coating(curindex).ToString)
                            PropertyData.Items.Add("Area").SubItems.Add(curradiator.Area(curindex).ToString)
                            PropertyData.Items.Item(5).SubItems.Add(curradiator.AreaUnits.ToString)
                            PropertyData.Items.Add("Mass").SubItems.Add(curradiator.Mass(curindex).ToString)
                            PropertyData.Items.Item(6).SubItems.Add(curradiator.MassUnits.ToString)
                            curradiator = Nothing

                        Case "Heatpipe"
                            Dim curheatpipe = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadHeatPipe)
                            ' curCompo and curheatpipe refer to the same object, so reading
                            ' DateModified through either gives the same count.
                            curindex = curCompo.DateModified.Count - 1

                            'Populate listview with heatpipe data
                            PropertyData.Items.Add("Survival Low Limit").SubItems.Add(curheatpipe.SurvLow(curindex).ToString)
                            PropertyData.Items.Item(0).SubItems.Add(curheatpipe.SurvLowUnits.ToString)
                            PropertyData.Items.Add("Operational Low Limit").SubItems.Add(curheatpipe.OpLow(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add(curheatpipe.OpLowUnits.ToString)
                            PropertyData.Items.Add("Operational High Limit").SubItems.Add(curheatpipe.OpHigh(curindex).ToString)
                            PropertyData.Items.Item(2).SubItems.Add(curheatpipe.OpHighUnits.ToString)
                            PropertyData.Items.Add("Survival High Limit").SubItems.Add(curheatpipe.SurvHigh(curindex).ToString)
                            PropertyData.Items.Item(3).SubItems.Add(curheatpipe.SurvHighUnits.ToString)

                            PropertyData.Items.Add("Working Fluid").SubItems.Add(curheatpipe.WorkingFluid(curindex).ToString)
                            PropertyData.Items.Add("Length").SubItems.Add(curheatpipe.Length(curindex).ToString)
                            ' Working Fluid is row 4 and Dual Bore row 7, and neither has units.
                            ' That is why units go to rows 5, 6, 8, 9 and 10.
                            PropertyData.Items.Item(5).SubItems.Add(curheatpipe.LengthUnits.ToString)
                            PropertyData.Items.Add("Diameter").SubItems.Add(curheatpipe.HeatpipeDiameter(curindex).ToString)
                            PropertyData.Items.Item(6).SubItems.Add(curheatpipe.HeatpipeDiameterUnits.ToString)
                            PropertyData.Items.Add("Dual Bore").SubItems.Add(curheatpipe.DualBore(curindex).ToString)
                            PropertyData.Items.Add("Flange Width").SubItems.Add(curheatpipe.FlangeWidth(curindex).ToString)
                            PropertyData.Items.Item(8).SubItems.Add(curheatpipe.FlangeWidthUnits.ToString)
                            PropertyData.Items.Add("Flange Thickness").SubItems.Add(curheatpipe.FlangeThickness(curindex).ToString)
                            PropertyData.Items.Item(9).SubItems.Add(curheatpipe.FlangethicknessUnits.ToString)
                            PropertyData.Items.Add("Mass").SubItems.Add(curheatpipe.Mass(curindex).ToString)
                            PropertyData.Items.Item(10).SubItems.Add(curheatpipe.MassUnits.ToString)
                            curheatpipe = Nothing

                        Case "HeaterBus"
                            Dim curheaterbus = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadHeaterBus)
                            curindex = curheaterbus.DateModified.Count - 1
                            PropertyData.Items.Add("Minimum Voltage").SubItems.Add(curheaterbus.MinimumVoltage(curindex).ToString)
                            ' Heater bus voltages get a fixed V units string instead of a stored
                            ' units field. Always Enabled shows the Boolean's text with no units.
                            PropertyData.Items.Item(0).SubItems.Add("V")
                            PropertyData.Items.Add("Maximum Voltage").SubItems.Add(curheaterbus.MaximumVoltage(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add("V")
                            PropertyData.Items.Add("Always Enabled").SubItems.Add(curheaterbus.AlwaysEnabled(curindex).ToString)
                            curheaterbus = Nothing


                        Case "Sensor"
                            Dim cursensor = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadSensor)
                            curindex = cursensor.DateModified.Count - 1

                            'Populate listview with sensor data
                            PropertyData.Items.Add("Survival Low Limit").SubItems.Add(cursensor.SurvLow(curindex).ToString)
                            PropertyData.Items.Item(0).SubItems.Add(cursensor.SurvLowUnits.ToString)
                            PropertyData.Items.Add("Operational Low Limit").SubItems.Add(cursensor.OpLow(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add(cursensor.OpLowUnits.ToString)
                            PropertyData.Items.Add("Operational High Limit").SubItems.Add(cursensor.OpHigh(curindex).ToString)
                            PropertyData.Items.Item(2).SubItems.Add(cursensor.OpHighUnits.ToString)
                            PropertyData.Items.Add("Survival High Limit").SubItems.Add(cursensor.SurvHigh(curindex).ToString)
                            PropertyData.Items.Item(3).SubItems.Add(cursensor.SurvHighUnits.ToString)
                            PropertyData.Items.Add("Stability").SubItems.Add(cursensor.Stability(curindex).ToString)
                            ' Stability is row 4. Sensor Type and Mnemonic follow as rows 5 and 6
                            ' without units.
                            PropertyData.Items.Item(4).SubItems.Add(cursensor.StabilityUnits.ToString)

                            PropertyData.Items.Add("Sensor Type").SubItems.Add(cursensor.SensorType(curindex).ToString)
                            PropertyData.Items.Add("Mnemonic").SubItems.Add(cursensor.Mnemonic(curindex).ToString)
                            cursensor = Nothing

                        Case "Insulation"

                            Dim curinsulation = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadInsulation)
                            curindex = curinsulation.DateModified.Count - 1

                            'Populate listview with insulation data
                            PropertyData.Items.Add("Survival Low Limit").SubItems.Add(curinsulation.SurvLow(curindex).ToString)
                            PropertyData.Items.Item(0).SubItems.Add(curinsulation.SurvLowUnits.ToString)
                            PropertyData.Items.Add("Operational Low Limit").SubItems.Add(curinsulation.OpLow(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add(curinsulation.OpLowUnits.ToString)
                            PropertyData.Items.Add("Operational High Limit").SubItems.Add(curinsulation.OpHigh(curindex).ToString)
                            PropertyData.Items.Item(2).SubItems.Add(curinsulation.OpHighUnits.ToString)
                            PropertyData.Items.Add("Survival High Limit").SubItems.Add(curinsulation.SurvHigh(curindex).ToString)
                            PropertyData.Items.Item(3).SubItems.Add(curinsulation.SurvHighUnits.ToString)
                            PropertyData.Items.Add("Area").SubItems.Add(curinsulation.Area(curindex).ToString)
                            ' Area is row 4. The outer-layer and emissivity rows that follow have
                            ' no units column.
                            PropertyData.Items.Item(4).SubItems.Add(curinsulation.AreaUnits.ToString)

                            PropertyData.Items.Add("Outer Layer").SubItems.Add(curinsulation.OuterLayer(curindex).ToString)
                            PropertyData.Items.Add("Effective Emissivity Low").SubItems.Add(curinsulation.EffectiveEmissivityLow(curindex).ToString)
                            PropertyData.Items.Add("Effective Emissivity High").SubItems.Add(curinsulation.EffectiveEmissivityHigh(curindex).ToString)
                            curinsulation = Nothing

                        Case "InterfaceMaterial"
                            Dim curif = CType(curCompo, SpreadObjects.SpreadDesigns.SpreadInterfaceMaterial)
                            curindex = curif.DateModified.Count - 1

                            'Populate listview with interface material data
                            PropertyData.Items.Add("Heat Transfer Coefficient").SubItems.Add(curif.HeatTransferCoefficient(curindex).ToString)
                            ' Only rows 0 and 1 carry units. Material, row 2, shows its value
                            ' alone.
                            PropertyData.Items.Item(0).SubItems.Add(curif.HeatTransferCoefficientUnits.ToString)

                            PropertyData.Items.Add("Thickness").SubItems.Add(curif.Thickness(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add(curif.ThicknessUnits.ToString)

                            PropertyData.Items.Add("Material").SubItems.Add(curif.Material(curindex).ToString)
                            curif = Nothing


                        Case "Doubler/Spreader"
                            Dim curds = CType(curCompo, SpreadObjects.SpreadDesigns.spreadDoublerOrSpreader)
                            curindex = curds.DateModified.Count - 1

                            'Populate listview with doubler/spreader data
                            PropertyData.Items.Add("Survival Low Limit").SubItems.Add(curds.SurvLow(curindex).ToString)
                            PropertyData.Items.Item(0).SubItems.Add(curds.SurvLowUnits.ToString)
                            PropertyData.Items.Add("Operational Low Limit").SubItems.Add(curds.OpLow(curindex).ToString)
                            PropertyData.Items.Item(1).SubItems.Add(curds.OpLowUnits.ToString)
                            PropertyData.Items.Add("Operational High Limit").SubItems.Add(curds.OpHigh(curindex).ToString)
                            PropertyData.Items.Item(2).SubItems.Add(curds.OpHighUnits.ToString)
                            PropertyData.Items.Add("Survival High Limit").SubItems.Add(curds.SurvHigh(curindex).ToString)
                            PropertyData.Items.Item(3).SubItems.Add(curds.SurvHighUnits.ToString)

                            PropertyData.Items.Add("Length").SubItems.Add(curds.Length(curindex).ToString)
                            ' Length and Width are rows 4 and 5. Material, row 6, has no units.
                            PropertyData.Items.Item(4).SubItems.Add(curds.LengthUnits.ToString)
                            PropertyData.Items.Add("Width").SubItems.Add(curds.Width(curindex).ToString)
                            PropertyData.Items.Item(5).SubItems.Add(curds.WidthUnits.ToString)
                            PropertyData.Items.Add("Material").SubItems.Add(curds.Material(curindex).ToString)
                            curds = Nothing

                        ' Cooler and Other, like any type string with no case here, such as a
                        ' heater or a circuit, leave the list empty. The search still stops at the
                        ' first name match.
                        Case "Cooler"

                        Case "Other"

                    End Select
                    ' Stopping at the first match means a later design with the same name is never
                    ' displayed.
                    Exit For
                End If
            Next curCompo
        End If

        ' Runs for every non-root selection, whatever branch was taken, so the link grid follows
        ' the tree selection. Root selections returned earlier and keep the previous grid.
        SpreadGlobals.SpreadData.PopulateComponentLinks(ComponentLinks)

    End Sub
    ''' <summary>
    ''' One handler serves eight Add buttons and tells them apart by control name. sender is typed
    ''' Object, so Name is resolved at run time. The second argument is empty here, while the tree
    ''' double-click passes the selected requirement's name to the same method.
    ''' </summary>
    Private Sub AddRequirement_Click(sender As System.Object, e As System.EventArgs) Handles AddRequirement.Click, AddCoating.Click, AddRadiator.Click, AddHeatpipe.Click, AddSensor.Click, AddInsulation.Click, AddIFMaterial.Click, AddDoubler.Click
        Select Case sender.Name
            Case "AddRequirement"
                SpreadGlobals.SpreadData.AddOrModifyObject("Requirement", "")
            Case "AddCoating"
                SpreadGlobals.SpreadData.AddOrModifyObject("Coating", "")
            Case "AddRadiator"
                SpreadGlobals.SpreadData.AddOrModifyObject("Radiator", "")
            Case "AddHeatpipe"
                SpreadGlobals.SpreadData.AddOrModifyObject("Heatpipe", "")
            Case "AddHeaterBus"
                SpreadGlobals.SpreadData.AddOrModifyObject("HeaterBus", "")
            Case "AddHeater"
                SpreadGlobals.SpreadData.AddOrModifyObject("Heater", "")
            Case "AddSensor"
                SpreadGlobals.SpreadData.AddOrModifyObject("Sensor", "")
            Case "AddInsulation"
                SpreadGlobals.SpreadData.AddOrModifyObject("Insulation", "")
            Case "AddIFMaterial"
                SpreadGlobals.SpreadData.AddOrModifyObject("I/F Material", "")
            Case "AddDoubler"
                SpreadGlobals.SpreadData.AddOrModifyObject("DoublerOrSpreader", "")
        End Select
    End Sub

    ''' <summary>
    ''' Heater circuits are built here from their own dialog instead of through AddOrModifyObject.
    ''' The new node is added, by position, to the fourth child of the second root node, so
    ''' reordering those nodes changes where circuits appear.
    ''' </summary>
    Private Sub AddHeaterCircuit_Click(sender As System.Object, e As System.EventArgs) Handles AddHeaterBus.Click
        'User wants to add a heater circuit
        Dim InputForm As New spreadHeaterCircuitForm
        ' The date box is filled with the current time and read back with CDate below. Text edited
        ' into something that is not a date makes CDate throw.
        InputForm.DateModified.Text = Now.ToString
        InputForm.ShowDialog()

        'If the user hits cancel then don't add a component
        If InputForm.ComponentName.Text.Trim = "" Then Exit Sub

        'First add the heater circuit to the spreadObject's total list.  This actually creates the object
        SpreadGlobals.SpreadData.Designs.Add(New SpreadObjects.SpreadDesigns.SpreadHeaterBus(InputForm.ComponentName.Text.Trim))

        'Then create a variable to hold all the properties specific to the current spreadobject type
        Dim curheaterbus As SpreadObjects.SpreadDesigns.SpreadHeaterBus
        ' The object just added is the last element of Designs, so Count - 1 retrieves it, and
        ' ToHeaterBus gives the typed view. Each list below gets exactly one value, making this
        ' revision 0, which keeps the lists as long as DateModified for the selection handler's
        ' Count - 1 index.
        curheaterbus = SpreadGlobals.SpreadData.Designs(SpreadGlobals.SpreadData.Designs.Count - 1).ToHeaterBus
        curheaterbus.DateModified.Add(CDate(InputForm.DateModified.Text))
        ' CSng throws on text that is not a number, including an empty box, so both voltage boxes
        ' must hold numbers.
        curheaterbus.MinimumVoltage.Add(CSng(InputForm.Min_Voltage.Text))
        curheaterbus.MaximumVoltage.Add(CSng(InputForm.Max_Voltage.Text))
        curheaterbus.AlwaysEnabled.Add(InputForm.AlwaysEnabled.Checked)
        ' The circuit form has no mass, cost or TRL boxes; the session reader's defaults stand in.
        curheaterbus.Mass.Add(0)
        curheaterbus.Cost.Add(0)
        curheaterbus.TRL.Add(9)

        'Dereference property data
        curheaterbus = Nothing
        'Add item to tree
        SPREAD_Tree.Nodes(1).Nodes(3).Nodes.Add(InputForm.ComponentName.Text.Trim)
    End Sub

    ''' <summary>
    ''' A heater needs a circuit, found from the current tree selection. Its tree node and its
    ''' HeaterBus entry both come from that selection, which cannot change while the modal dialog is
    ''' open.
    ''' </summary>
    Private Sub AddHeater_Click(sender As System.Object, e As System.EventArgs) Handles AddHeater.Click
        'Only allow the user to add a heater if a heater circuit is selected


        Dim CircuitSelect As Boolean
        ' Accepts either a circuit, whose parent is Heater Bus, or a node under a circuit, whose
        ' grandparent is Heater Bus. Each level is tested for Nothing before its Text is read, so
        ' a root or top-level selection cannot fail here.
        If Not IsNothing(SPREAD_Tree.SelectedNode) AndAlso Not IsNothing(SPREAD_Tree.SelectedNode.Parent) Then
            If SPREAD_Tree.SelectedNode.Parent.Text = "Heater Bus" Then
                CircuitSelect = True
            ElseIf Not IsNothing(SPREAD_Tree.SelectedNode.Parent.Parent) _
               AndAlso SPREAD_Tree.SelectedNode.Parent.Parent.Text = "Heater Bus" Then
                CircuitSelect = True
            End If
        End If

        ' CircuitSelect starts False, so any other selection, or none, only shows the message.
        If Not CircuitSelect Then
            MsgBox("A Heater Circuit must be selected to add a Heater")
            Exit Sub
        End If

        ' Nothing is added to Designs until the dialog closes with a name, so a rejected selection
        ' or a cancel leaves the data untouched.
        Dim InputForm As New spreadHeaterForm
        InputForm.DateModified.Text = Now.ToString
        InputForm.ShowDialog()

        'If the user hits cancel then don't add a component
        If InputForm.ComponentName.Text.Trim = "" Then Exit Sub

        'First add the heater to the spreadObject's total list.  This actually creates the object
        SpreadGlobals.SpreadData.Designs.Add(New SpreadObjects.SpreadDesigns.SpreadHeater(InputForm.ComponentName.Text.Trim))

        'Then create a variable to hold all the properties specific to the current spreadobject type
        Dim curheat As SpreadObjects.SpreadDesigns.SpreadHeater
        ' As with circuits, the new heater is the last element of Designs, and ToHeater gives the
        ' typed view whose lists receive revision 0.
        curheat = SpreadGlobals.SpreadData.Designs((SpreadGlobals.SpreadData.Designs.Count - 1)).ToHeater

        'Add values of thermal property variables to the spreadObject element
        curheat.DateModified.Add(CDate(InputForm.DateModified.Text))
        ' The dialog has one low and one high set point. Each fills both its P and its R list, so
        ' each pair starts out equal.
        curheat.SetPointLowP.Add(CSng(InputForm.SetPointLow.Text))
        curheat.SetPointHighR.Add(CSng(InputForm.SetPointHigh.Text))
        curheat.SetPointLowR.Add(CSng(InputForm.SetPointLow.Text))
        curheat.SetPointHighP.Add(CSng(InputForm.SetPointHigh.Text))
        curheat.P_Gain.Add(CSng(InputForm.PGain.Text))
        curheat.I_Gain.Add(CSng(InputForm.IGain.Text))
        curheat.D_Gain.Add(CSng(InputForm.DGain.Text))
        curheat.Length.Add(CSng(InputForm.Length.Text))
        curheat.Width.Add(CSng(InputForm.Width.Text))

        curheat.HeaterDesignation.Add(InputForm.CircuitDesignation.Text)
        ' The heater belongs to the selected circuit, or to the circuit above the selected node.
        curheat.HeaterBus.Add(If(SPREAD_Tree.SelectedNode.Parent.Text = "Heater Bus", SPREAD_Tree.SelectedNode.Text, SPREAD_Tree.SelectedNode.Parent.Text))
        curheat.ResistanceInOhms.Add(CSng(InputForm.Resistance.Text))
        curheat.Mass.Add(CSng(InputForm.Mass.Text))
        curheat.Cost.Add(CSng(InputForm.Cost.Text))
        ' CByte takes whole values from 0 to 255. TRL text outside that range throws
        ' OverflowException, and fractional text is rounded to a whole number.
        curheat.TRL.Add(CByte(InputForm.TRL.Text))


        'Now have to set enumerated values based on combobox text
        Select Case InputForm.ControlType.Text
            ' None of these three Select Case blocks has a Case Else. Combo text that matches no
            ' case adds nothing to that list, leaving it one entry shorter than DateModified.
            Case "Mechanical Thermostat"
                curheat.ControlMethod.Add(SpreadObjects.HeaterControlMethod.MechanicalThermostat)
            Case "Electrical Thermostat"
                curheat.ControlMethod.Add(SpreadObjects.HeaterControlMethod.ElectricalThermostat)
            Case "Software Thermostatic"
                curheat.ControlMethod.Add(SpreadObjects.HeaterControlMethod.SoftwareThermostatic)
            Case "Software Proportional"
                curheat.ControlMethod.Add(SpreadObjects.HeaterControlMethod.SoftwareProportional)
            Case "Software PI"
                curheat.ControlMethod.Add(SpreadObjects.HeaterControlMethod.SoftwarePI)
            Case "Software PID"
                curheat.ControlMethod.Add(SpreadObjects.HeaterControlMethod.SoftwarePID)
        End Select
        Select Case InputForm.HeaterType.Text
            Case "SingleTrace ThinFilm"
                curheat.HeaterType.Add(SpreadObjects.HeaterType.SingleTrace_ThinFilm)
            Case "DualTrace ThinFilm"
                curheat.HeaterType.Add(SpreadObjects.HeaterType.DualTrace_ThinFilm)
            Case "WireWound"
                curheat.HeaterType.Add(SpreadObjects.HeaterType.WireWound)
            Case "Bar Heater"
                curheat.HeaterType.Add(SpreadObjects.HeaterType.Bar_Heater)
            Case "CartridgeHeater"
                curheat.HeaterType.Add(SpreadObjects.HeaterType.CartridgeHeater)
            Case "Other"
                curheat.HeaterType.Add(SpreadObjects.HeaterType.Other)
        End Select
        Select Case InputForm.Redundancy.Text
            Case "Single String"
                curheat.ControlRedundancy.Add(SpreadObjects.HeaterRedundancy.SingleString)
            Case "Series Redundant"
                curheat.ControlRedundancy.Add(SpreadObjects.HeaterRedundancy.SeriesRedundant)
            Case "Quad Redundant"
                curheat.ControlRedundancy.Add(SpreadObjects.HeaterRedundancy.QuadRedundant)
        End Select

        'Dereference the curheat variable in order to add properties to another item

        curheat = Nothing

        'The add the tree node to the list
        SPREAD_Tree.SelectedNode.Nodes.Add(InputForm.ComponentName.Text.Trim)

    End Sub

    ''' <summary>
    ''' Analysis models have single-valued properties rather than revision lists, so they are set
    ''' directly on the new object. ArchiveFile starts empty, and the tree node goes under the third
    ''' root node, by position.
    ''' </summary>
    Private Sub AddAnalysis_Click(sender As System.Object, e As System.EventArgs) Handles AddAnalysis.Click
        'User wants to add a new analysis model
        Dim InputForm As New spreadModel
        InputForm.DateModified.Text = Now.ToString
        InputForm.ShowDialog()

        'If the user hits cancel then don't add a component
        If InputForm.ComponentName.Text.Trim = "" Then Exit Sub

        ' As with designs, the new model is the last element of Analysis, so Count - 1 below
        ' retrieves it.
        SpreadGlobals.SpreadData.Analysis.Add(New SpreadObjects.SpreadModel(InputForm.ComponentName.Text.Trim))

        'Add parameters and dereference new object
        Dim curAnalysis As SpreadObjects.SpreadModel = SpreadGlobals.SpreadData.Analysis(SpreadGlobals.SpreadData.Analysis.Count - 1)
        curAnalysis.ModelFile = InputForm.ModelFile.Text
        curAnalysis.BOLCoatingsFile = InputForm.BOLOpticsFile.Text
        curAnalysis.EOLCoatingsFile = InputForm.EOLOpticsFile.Text
        curAnalysis.MaterialsFile = InputForm.MaterialsFile.Text
        curAnalysis.ArchiveFile = ""
        curAnalysis = Nothing

        SPREAD_Tree.Nodes(2).Nodes.Add(InputForm.ComponentName.Text.Trim)

    End Sub

    Private Sub Display_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles Display.SelectedIndexChanged

        ' Only the first display choice acts. Any other index leaves the limit grid as it was.
        If Display.SelectedIndex = 0 Then
            Dim TempLimits(,) As String
            ' GetTempLimits returns a two-dimensional array: the first index picks one of seven
            ' columns, 0 to 6, and the second picks a row. Both loops skip row 0. Array row i goes
            ' to grid row i - 1, so an upper bound of 4 fills grid rows 0 to 3 from array rows 1
            ' to 4, and an upper bound of 0 leaves the grid empty.
            TempLimits = SpreadGlobals.SpreadData.GetTempLimits()

            'add rows to datagrid based on spreadobject table limits for analysis

            LimitGrid.Rows.Clear()
            ' All rows are added before any cell is written, so the indexed writes in the next
            ' loop always find their row.
            For i As Integer = 1 To TempLimits.GetUpperBound(1)
                LimitGrid.Rows.Add()
            Next
            For i As Integer = 1 To TempLimits.GetUpperBound(1)
                LimitGrid.Rows(i - 1).Cells(0).Value = TempLimits(0, i)
                LimitGrid.Rows(i - 1).Cells(1).Value = TempLimits(1, i)
                LimitGrid.Rows(i - 1).Cells(2).Value = TempLimits(2, i)
                LimitGrid.Rows(i - 1).Cells(3).Value = TempLimits(3, i)
                LimitGrid.Rows(i - 1).Cells(4).Value = TempLimits(4, i)
                LimitGrid.Rows(i - 1).Cells(5).Value = TempLimits(5, i)
                LimitGrid.Rows(i - 1).Cells(6).Value = TempLimits(6, i)
            Next

            LimitGrid.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Double-clicking a requirement opens it for editing through AddOrModifyObject with its name.
    ''' Root nodes and model nodes do nothing.
    ''' </summary>
    Private Sub SPREAD_Tree_DoubleClick(sender As Object, e As System.EventArgs) Handles SPREAD_Tree.DoubleClick
        'Verify that a selectednode node exists
        If IsNothing(SPREAD_Tree.SelectedNode) Then Exit Sub

        ' The three root names are rejected by text first. The Parent test below also stops any
        ' other node without a parent.
        Select Case SPREAD_Tree.SelectedNode.Text 'if the node is a top level node then exit
            Case "Requirements", "Design", "Analysis"
                Exit Sub
        End Select
        If IsNothing(SPREAD_Tree.SelectedNode.Parent) Then Exit Sub

        'check to see if node is a requirement.  If so, then call the add requirement button
        Select Case SPREAD_Tree.SelectedNode.Parent.Text
            Case "Requirements"
                ' The node text is the requirement name, the same key the selection handler uses
                ' to find it.
                SpreadGlobals.SpreadData.AddOrModifyObject("Requirement", SPREAD_Tree.SelectedNode.Text)
            Case "Analysis"

        End Select


    End Sub
    ''' <summary>
    ''' Double-clicking a handle cell refreshes it from the model selected in the tree. The third
    ''' argument, False, is the value the toolbar passes for Add Handles.
    ''' </summary>
    Private Sub ComponentLinks_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ComponentLinks.CellDoubleClick
        'double click checks
        ' -Verify that a cell in coulumm 2 has been selected
        ' -Check to see if analysis increment has been selected
        Dim i As Integer
        Dim curcomp As String
        ' Only the handle column, index 2, reacts. RowIndex is -1 for the header row, which the
        ' second test excludes.
        If e.ColumnIndex = 2 And e.RowIndex > -1 Then
            For i = 0 To SpreadGlobals.SpreadData.Analysis.Count - 1
                Dim curhandle As String = ""
                curcomp = CType(ComponentLinks.Rows(e.RowIndex).Cells(0).Value, String)
                ' The selected tree node is taken to be the analysis model, and its text is
                ' compared with each model name ignoring case. SelectedNode must not be Nothing
                ' here. Every matching model is processed, not just the first.
                If SpreadGlobals.SpreadData.Analysis(i).ModelName.ToUpper = SPREAD_Tree.SelectedNode.Text.ToUpper Then
                    Dim myhandle As String  'string that represents the TD handle
                    ' Column 1 holds the row's kind. Requirement rows read handles from the
                    ' requirement lists, and all other rows read from the design-element lists.
                    If ComponentLinks.Rows(e.RowIndex).Cells(1).Value = "Requirement" Then
                        Dim analysis As SpreadObjects.SpreadModel = SpreadGlobals.SpreadData.Analysis(i)
                        analysis.AssignHandles(curcomp, "", False)
                        ' IndexOf finds the component's position in RequirementsName, so the
                        ' component must be in that list after AssignHandles. Each handle is
                        ' appended after a comma: for handles A and B the string becomes ,A,B, and
                        ' Mid from position 2 gives A,B. With no handles, Mid returns an empty
                        ' string.
                        For Each myhandle In analysis.RequirementsHandles(analysis.RequirementsName.IndexOf(curcomp))
                            curhandle = curhandle + "," + myhandle
                        Next
                        ComponentLinks.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Mid(curhandle, 2)

                        analysis = Nothing
                    Else
                        Dim analysis As SpreadObjects.SpreadModel = SpreadGlobals.SpreadData.Analysis(i)
                        SpreadGlobals.SpreadData.Analysis(i).AssignHandles("", curcomp, False)
                        ' Design elements are joined the same way, using DesignElementsName to
                        ' find the component's handle list.
                        For Each myhandle In analysis.DesignElementsHandles(analysis.DesignElementsName.IndexOf(curcomp))
                            curhandle = curhandle + "," + myhandle
                        Next
                        ComponentLinks.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = Mid(curhandle, 2)
                        analysis = Nothing
                    End If
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The Add Handles and Remove Handles buttons change the selected row's handles on the model
    ''' selected in the tree. Display has no action yet.
    ''' </summary>
    Private Sub ComponentToolbar_ItemClicked(sender As Object, e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles ComponentToolbar.ItemClicked
        Dim i As Integer
        Dim myrow As Integer
        Dim curcomp As String
        ' Without a selected row, myrow stays 0 and the first grid row is used. Otherwise, the row
        ' of the first selected cell is taken.
        If ComponentLinks.SelectedRows.Count > 0 Then
            myrow = ComponentLinks.SelectedCells(0).RowIndex
        End If
        If e.ClickedItem.Text = "Add Handles" Or e.ClickedItem.Text = "Remove Handles" Then
            ' Only one row can be handled at a time. A multi-row selection only shows the message
            ' and changes no handles.
            If ComponentLinks.SelectedRows.Count > 1 Then
                MsgBox("TD selection is only available for single row selections")
            Else
                For i = 0 To SpreadGlobals.SpreadData.Analysis.Count - 1
                    curcomp = CType(ComponentLinks.Rows(myrow).Cells(0).Value, String)
                    Dim curhandle As String = ""
                    ' Models are matched to the selected tree node by name, ignoring case, as in
                    ' the double-click handler, and SelectedNode must not be Nothing.
                    If SpreadGlobals.SpreadData.Analysis(i).ModelName.ToUpper = SPREAD_Tree.SelectedNode.Text.ToUpper Then
                        Dim myhandle As String  'string that represents the TD handle

                        If ComponentLinks.Rows(myrow).Cells(1).Value = "Requirement" Then
                            Dim analysis As SpreadObjects.SpreadModel = SpreadGlobals.SpreadData.Analysis(i)
                            If e.ClickedItem.Text = "Add Handles" Then
                                analysis.AssignHandles(curcomp, "", False)
                            Else
                                ' True asks AssignHandles to remove handles and False to add them,
                                ' so this button's text alone picks the mode.
                                analysis.AssignHandles(curcomp, "", True)
                            End If
                            For Each myhandle In analysis.RequirementsHandles(analysis.RequirementsName.IndexOf(curcomp))
                                curhandle = curhandle + "," + myhandle
                            Next
                            ' No handles leaves an empty string; the cell is emptied and returning
                            ' here skips Substring(1), which would fail on it, and leaves any later
                            ' models untouched.
                            If curhandle.Length < 1 Then
                                ComponentLinks.Rows(myrow).Cells(2).Value = ""
                                Exit Sub
                            End If
                            ' Substring(1) drops the leading comma, just as Mid does in the
                            ' double-click handler, so handles A and B show as A,B.
                            ComponentLinks.Rows(myrow).Cells(2).Value = curhandle.Substring(1)
                            analysis = Nothing
                        Else
                            Dim analysis As SpreadObjects.SpreadModel = SpreadGlobals.SpreadData.Analysis(i)
                            If e.ClickedItem.Text = "Add Handles" Then
                                SpreadGlobals.SpreadData.Analysis(i).AssignHandles("", curcomp, False)
                            Else
                                ' Removing design-element handles mirrors the requirement branch.
                                ' The result is read back from DesignElementsHandles at the
                                ' component's position in DesignElementsName.
                                SpreadGlobals.SpreadData.Analysis(i).AssignHandles("", curcomp, True)
                            End If
                            For Each myhandle In analysis.DesignElementsHandles(analysis.DesignElementsName.IndexOf(curcomp))
                                curhandle = curhandle + "," + myhandle
                            Next
                            If curhandle.Length < 1 Then
                                ComponentLinks.Rows(myrow).Cells(2).Value = ""
                                Exit Sub
                            End If
                            ' Same as the requirement branch: the leading comma is dropped and the
                            ' joined handles replace the cell's previous text.
                            ComponentLinks.Rows(myrow).Cells(2).Value = curhandle.Substring(1)
                            analysis = Nothing
                        End If
                    End If
                Next
            End If
        ElseIf e.ClickedItem.Text = "Display" Then


        End If
    End Sub

End Class
End Namespace
