Imports System.Windows.Forms
Imports TARP

''' <summary>
''' SPREAD's jobs, run through its own window: the toolbar buttons open the element dialogs, which
''' a timer fills and closes as a user would; the session file is written and read by the calls
''' that the Save and Load buttons make.
''' </summary>
Public Class SpreadTests

    ''' <summary>
    ''' Fills the next modal dialog ("Box=Value", True/False for a check box) and closes it.
    ''' </summary>
    Private Shared Sub Answer(ParamArray values() As String)
        ' A Windows Forms timer ticks on the UI thread, and a modal dialog runs its own message
        ' loop, so ticks still arrive while the caller's button press is blocked inside the
        ' dialog. That is why the timer is started before the press. Until a modal form exists,
        ' each tick does nothing and the timer keeps polling every 50 ms.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If f.Modal Then
                        ' Stopping before filling means each call answers one dialog; every later
                        ' dialog needs its own Answer call.
                        t.Stop()
                        For Each v In values
                            ' Find also searches nested containers, so boxes inside panels or tabs
                            ' are reached; a name with no control gives an empty array, and
                            ' indexing it throws. Only the text before the first "=" names the
                            ' box, and only the part between the first and second "=" is used as
                            ' the value, so "TRL=" sets an empty text and a value containing "="
                            ' is cut short.
                            Dim c As Control = f.Controls.Find(v.Split("="c)(0), True)(0)
                            ' Check boxes take a Boolean parsed by CBool, so "True" ticks and
                            ' "False" clears; every other control, combo boxes included, gets the
                            ' value as its Text.
                            If TypeOf c Is CheckBox Then DirectCast(c, CheckBox).Checked = CBool(v.Split("="c)(1)) Else c.Text = v.Split("="c)(1)
                        Next
                        f.Close()
                        ' Leaving the tick handler here ends the scan of OpenForms once one dialog
                        ' has been answered.
                        Exit Sub
                    End If
                Next
            End Sub
        ' Returning at once lets the caller go on to press the button that opens the dialog.
        t.Start()
    End Sub

    ''' <summary>
    ''' Answers the next file dialog: types the path and presses Open, or cancels when path is Nothing.
    ''' </summary>
    Private Shared Sub AnswerFile(path As String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                ' Forms of type spreadModel are skipped, so when a file dialog opens from inside
                ' an element dialog that is itself modal, the file dialog is picked rather than
                ' its parent.
                Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal AndAlso Not TypeOf x Is spreadModel)
                If f Is Nothing Then Exit Sub
                t.Stop()
                ' Closing without pressing Open is how the cancel is made.
                If path Is Nothing Then f.Close() : Exit Sub
                ' The lambda calls itself through the variable it is assigned to, which works
                ' because it is first called only after the assignment; it lists every descendant
                ' control depth-first, each parent before its own children.
                Dim all As Func(Of Control, IEnumerable(Of Control)) = Function(c) c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(all(x)))
                ' The path goes into the editable combo box whose exact type is ComboBox, so
                ' derived combo box types and drop-down-list boxes are passed over; First throws
                ' if none matches.
                all(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                ' Ampersands are stripped because a mnemonic marker such as "&Open" would
                ' otherwise fail the comparison.
                all(f).OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
            End Sub
        t.Start()
    End Sub

    ''' <summary>
    ''' Finds a control by name anywhere under the form and casts it; a missing name throws on the
    ''' empty array, and a wrong type throws on the cast.
    ''' </summary>
    Private Shared Function Ctl(Of T As Control)(w As Form, name As String) As T
        Return DirectCast(w.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Notes the choices and text of the named combo boxes of the next modal dialog
    ''' ("Item,Item|Text"), then names the element and closes it.
    ''' </summary>
    Private Shared Sub Peek(name As String, shown As List(Of String), ParamArray boxes() As String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                ' Unlike AnswerFile, this takes any modal form, so it suits only places where the
                ' next modal form is the element dialog.
                Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(x) x.Modal)
                If f Is Nothing Then Exit Sub
                t.Stop()
                For Each b In boxes
                    Dim c = Ctl(Of ComboBox)(f, b)
                    ' Each box adds one entry: its items joined by commas, a bar, then its text.
                    ' Four area units with m^2 shown give "m^2,cm^2,ft^2,in^2|m^2", and a box
                    ' offering one coating with none chosen gives "WhitePaint|".
                    shown.Add(String.Join(",", c.Items.Cast(Of Object)) & "|" & c.Text)
                Next
                ' The name is filled before closing, and the tests then find the element added
                ' under that name.
                Ctl(Of TextBox)(f, "ComponentName").Text = name
                f.Close()
            End Sub
        t.Start()
    End Sub

    Private Shared Sub Press(w As Form, bar As String, button As String)
        ' Items is indexed by each item's Name; an unknown name gives Nothing, and the click then
        ' throws.
        Ctl(Of ToolStrip)(w, bar).Items(button).PerformClick()
    End Sub

    ''' <summary>
    ''' Raises a control's event as the mouse would, through its protected On... method (Mono's
    ''' PerformClick raises a tool bar item's Click but not the bar's ItemClicked).
    ''' </summary>
    Private Shared Sub Raise(target As Control, onEvent As String, e As EventArgs)
        ' NonPublic with Instance also returns protected methods inherited from base classes, such
        ' as ToolStrip.OnItemClicked and DataGridView.OnCellDoubleClick, so the event goes through
        ' the control's own handlers; a misspelt name gives Nothing, and Invoke throws.
        target.GetType().GetMethod(onEvent, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, {e})
    End Sub

    Private Shared Function OpenSpread() As SPREAD
        Dim w As New SPREAD
        ' Show is modeless, so the test keeps running; DoEvents then handles the messages queued
        ' by showing the window before its controls are looked up.
        w.Show()
        Application.DoEvents()
        Return w
    End Function

    Private Shared Sub Save(file As String)
        ' Disposing the writer flushes it, so the file is complete before it is compared or read
        ' back.
        Using ws As New StreamWriter(file)
            ' The session lives in the shared SpreadGlobals.SpreadData rather than in the window,
            ' so saving needs no form.
            SpreadGlobals.SpreadData.WriteToSession(ws)
        End Using
    End Sub

    Private Shared Function TreeText(nodes As TreeNodeCollection) As String
        ' Each node becomes its text followed by its children in parentheses, recursively, joined
        ' by commas. A root "A" holding "B" and "C" gives "A(B(),C())", and an empty collection
        ' gives "". Two trees compare equal only if both names and nesting match.
        Return String.Join(",", nodes.Cast(Of TreeNode).Select(Function(n) n.Text & "(" & TreeText(n.Nodes) & ")"))
    End Function

    Private Shared Function Rows(view As ListView) As String()
        ' The first sub-item holds the item's own text, so a row reads like "Area|1.5|m2": label,
        ' value, then units where the view has them.
        Return view.Items.Cast(Of ListViewItem).Select(Function(i) String.Join("|", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray
    End Function

    <Fact>
    Public Sub ElementsAddedThroughDialogsSaveAndLoadBackEqual()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree")
        ' Each Answer is set up before its Press because the press blocks until the dialog it
        ' opens is closed.
        Answer("ComponentName=CDH", "OpHigh=45") : Press(w, "Tree_Toolbar", "AddRequirement")
        Answer("ComponentName=WhitePaint", "BOL_Solar_Absorptivity=0.2") : Press(w, "Tree_Toolbar", "AddCoating")
        Answer("ComponentName=Rad1", "Coating=WhitePaint", "HasEmbeddedHeatpipes=True") : Press(w, "Tree_Toolbar", "AddRadiator")
        Answer("ComponentName=HP1", "WorkingFluid=Ammonia", "Diameter=0.01") : Press(w, "Tree_Toolbar", "AddHeatpipe")
        Answer("ComponentName=Heater Bus A", "Max_Voltage=34") : Press(w, "Tree_Toolbar", "AddHeaterBus")
        ' Group 1's fourth child holds heater buses, and its first node is Heater Bus A; selecting
        ' it before AddHeater is what puts Htr1 under that bus, as checked below.
        tree.SelectedNode = tree.Nodes(1).Nodes(3).Nodes(0)
        Answer("ComponentName=Htr1", "ControlType=Software PID", "HeaterType=WireWound", "Redundancy=Quad Redundant") : Press(w, "Tree_Toolbar", "AddHeater")
        Answer("ComponentName=Therm1", "SensorType=PRT") : Press(w, "Tree_Toolbar", "AddSensor")
        Answer("ComponentName=MLI1", "MaxEStar=0.03") : Press(w, "Tree_Toolbar", "AddInsulation")
        Answer("ComponentName=Gap1", "Material=Nusil") : Press(w, "Tree_Toolbar", "AddIFMaterial")
        Answer("ComponentName=Dblr1", "Gradient=3", "Stability=1") : Press(w, "Tree_Toolbar", "AddDoubler")
        Answer("ComponentName=Orbit1", "ModelFile=orbit.dwg", "MaterialsFile=mat.tdp") : Press(w, "Tree_Toolbar", "AddAnalysis")

        ' One element of each kind under its own group, the heater under its circuit.
        Assert.Equal("CDH", tree.Nodes(0).Nodes(0).Text)
        ' Group 2 holds analyses, so Orbit1 sits apart from both requirements and designs.
        Assert.Equal("Orbit1", tree.Nodes(2).Nodes(0).Text)
        ' The indices give the group order: coatings, radiators, heat pipes, heater buses,
        ' sensors, insulation, the AddIFMaterial element, doublers. Single fails if a group holds
        ' more than one node; the bus group still holds just one, since Htr1 sits one level
        ' deeper.
        Assert.Equal({"WhitePaint", "Rad1", "HP1", "Heater Bus A", "Therm1", "MLI1", "Gap1", "Dblr1"},
                     Enumerable.Range(0, 8).Select(Function(i) tree.Nodes(1).Nodes(i).Nodes.Cast(Of TreeNode).Single.Text))
        Assert.Equal("Htr1", tree.Nodes(1).Nodes(3).Nodes(0).Nodes(0).Text)
        Dim shown = TreeText(tree.Nodes)

        Dim file1 = Path.Combine(Path.GetTempPath(), "SpreadTests1.spd"), file2 = Path.Combine(Path.GetTempPath(), "SpreadTests2.spd")
        Save(file1)
        ' Cancelling the load dialog keeps the session as it is.
        AnswerFile(Nothing) : Press(w, "MainToolStrip", "LoadSession")
        Assert.Equal(shown, TreeText(tree.Nodes))
        ' Nine designs are the eight group elements plus Htr1; the requirement and the analysis
        ' are held in their own lists, not in Designs.
        Assert.Equal(9, SpreadGlobals.SpreadData.Designs.Count)
        Press(w, "MainToolStrip", "NewSession")
        Assert.Empty(SpreadGlobals.SpreadData.Designs)
        ' NewSession empties the tree as well as the data, shown by the heater bus group having no
        ' nodes left.
        Assert.Empty(tree.Nodes(1).Nodes(3).Nodes)
        Using sr As New StreamReader(file1)
            SpreadGlobals.SpreadData.ReadFromSession(sr)
        End Using
        ' The tree is rebuilt from the loaded data here, so the check against shown below tests
        ' both the read and the rebuild.
        SpreadGlobals.SpreadData.PopulateTree()
        Save(file2)

        Assert.Equal(shown, TreeText(tree.Nodes))
        ' Saving the reloaded session must reproduce the first file exactly, so any field dropped
        ' or reformatted by the round trip shows up as a text difference.
        Assert.Equal(File.ReadAllText(file1), File.ReadAllText(file2))
        Dim heater = SpreadGlobals.SpreadData.Designs.Single(Function(d) d.DesignElementType = "Heater").ToHeater
        ' ControlMethod and HeaterType are lists; Single requires exactly one entry after the
        ' reload, the enum value that the dialog text "Software PID" became.
        Assert.Equal(SpreadObjects.HeaterControlMethod.SoftwarePID, heater.ControlMethod.Single)
        Assert.Equal(SpreadObjects.HeaterType.WireWound, heater.HeaterType.Single)
        Assert.True(SpreadGlobals.SpreadData.Designs.Single(Function(d) d.DesignElementType = "Radiator").ToRadiator.HasEmbeddedHeatPipes)
        w.Close()
    End Sub

    <Fact>
    Public Sub CoatingAndAreaBoxesOfferCoatingsAndAreaUnits()
        Dim w = OpenSpread(), shown As New List(Of String)
        Answer("ComponentName=WhitePaint") : Press(w, "Tree_Toolbar", "AddCoating")
        ' The radiator dialog is read first and the insulation dialog second, so shown ends with
        ' four entries in that order.
        Peek("Rad1", shown, "Coating", "RadAreaUnits") : Press(w, "Tree_Toolbar", "AddRadiator")
        Peek("MLI1", shown, "Coating", "AreaUnits") : Press(w, "Tree_Toolbar", "AddInsulation")

        ' The session's coatings are offered, none chosen; an area takes area units.
        Assert.Equal({"WhitePaint|", "m^2,cm^2,ft^2,in^2|m^2", "WhitePaint|", "m^2,cm^2,ft^2,in^2|m^2"}, shown)
        ' With no coating chosen, Coating holds one empty string rather than no entries.
        Assert.Equal("", SpreadGlobals.SpreadData.Designs.Single(Function(d) d.DesignElementType = "Radiator").ToRadiator.Coating.Single)
        Assert.Equal("", SpreadGlobals.SpreadData.Designs.Single(Function(d) d.DesignElementType = "Insulation").ToInsulation.OuterLayer.Single)
        w.Close()
    End Sub

    <Fact>
    Public Sub HeaterBusReloadedKeepsAlwaysEnabled()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree"), props = Ctl(Of ListView)(w, "PropertyData")
        Answer("ComponentName=BUS28", "AlwaysEnabled=True") : Press(w, "Tree_Toolbar", "AddHeaterBus")
        Dim file1 = Path.Combine(Path.GetTempPath(), "SpreadTests3.spd")
        Save(file1)
        Press(w, "MainToolStrip", "NewSession")
        Using sr As New StreamReader(file1)
            SpreadGlobals.SpreadData.ReadFromSession(sr)
        End Using
        SpreadGlobals.SpreadData.PopulateTree()

        ' Selecting the bus node fills PropertyData, which Rows reads back; the check box set
        ' before saving must come back as True.
        tree.SelectedNode = tree.Nodes(1).Nodes(3).Nodes(0)
        Assert.Contains("Always Enabled|True", Rows(props))
        w.Close()
    End Sub

    <Fact>
    Public Sub RequirementModifiedKeepsEachRevision()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree")
        Answer("ComponentName=CDH", "OpHigh=40") : Press(w, "Tree_Toolbar", "AddRequirement")
        tree.SelectedNode = tree.Nodes(0).Nodes(0)
        ' What a double-click on the requirement's node calls.
        Answer("OpHigh=35", "MassUnits=g")
        ' The element kind and node text are passed directly; Answer then sets new values in the
        ' dialog this opens.
        SpreadGlobals.SpreadData.AddOrModifyObject("Requirement", tree.SelectedNode.Text)

        Dim req = SpreadGlobals.SpreadData.Requirements.Single
        ' A modify appends rather than overwrites: OpHigh keeps 40 from the add and 35 from the
        ' change, and DateModified gets one entry per revision, while MassUnits holds just its
        ' latest value.
        Assert.Equal({40.0F, 35.0F}, req.OpHigh)
        Assert.Equal(2, req.DateModified.Count)
        Assert.Equal("g", req.MassUnits)
        ' The modify reuses the existing node instead of adding a second one.
        Assert.Equal(1, tree.Nodes(0).Nodes.Count)
        w.Close()
    End Sub

    <Fact>
    Public Sub RequirementWithBlankTRLIsNotHalfAdded()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree")
        ' "TRL=" leaves the TRL box empty; the test then expects neither a requirement nor its
        ' node to be recorded.
        Answer("ComponentName=CDH", "TRL=") : Press(w, "Tree_Toolbar", "AddRequirement")

        Assert.Empty(SpreadGlobals.SpreadData.Requirements)
        Assert.Empty(tree.Nodes(0).Nodes)
        w.Close()
    End Sub

    <Fact>
    Public Sub TreeSelectionShowsProperties()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree"), props = Ctl(Of ListView)(w, "PropertyData")
        Answer("ComponentName=CDH", "CBE_Dissipation=12", "SurvLow=-30") : Press(w, "Tree_Toolbar", "AddRequirement")
        Answer("ComponentName=WhitePaint", "BOL_Solar_SpecReflPercent=3", "BOL_Solar_SpecTransPercent=7", "BOL_IR_SpecTransPercent=9") : Press(w, "Tree_Toolbar", "AddCoating")
        Answer("ComponentName=Rad1", "RadArea=1.5", "RadAreaUnits=m2") : Press(w, "Tree_Toolbar", "AddRadiator")
        Answer("ComponentName=Heater Bus A", "Max_Voltage=34") : Press(w, "Tree_Toolbar", "AddHeaterBus")

        ' Group 0 holds requirements; under group 1, index 0 is coatings, 1 radiators and 3 heater
        ' buses.
        tree.SelectedNode = tree.Nodes(0).Nodes(0)
        ' Properties with units give three parts; the coating percentages give two.
        Assert.Contains("Survival Low Limit|-30|C", Rows(props))
        Assert.Contains("CBE Dissipation|12|W", Rows(props))
        tree.SelectedNode = tree.Nodes(1).Nodes(0).Nodes(0)
        Assert.Contains("BOL Sol % Specular Reflectance|3", Rows(props))
        Assert.Contains("BOL Sol % Specular Transmittance|7", Rows(props))
        Assert.Contains("BOL IR % Specular Transmittance|9", Rows(props))
        tree.SelectedNode = tree.Nodes(1).Nodes(1).Nodes(0)
        Assert.Contains("Area|1.5|m2", Rows(props))
        tree.SelectedNode = tree.Nodes(1).Nodes(3).Nodes(0)
        Assert.Contains("Maximum Voltage|34|V", Rows(props))
        w.Close()
    End Sub

    <Fact>
    Public Sub LimitTableListsRequirementsAndDesigns()
        Dim w = OpenSpread()
        Answer("ComponentName=CDH", "Gradient=4") : Press(w, "Tree_Toolbar", "AddRequirement")
        Answer("ComponentName=Rad1", "OpHigh=60", "Stability=2") : Press(w, "Tree_Toolbar", "AddRadiator")
        Answer("ComponentName=WhitePaint") : Press(w, "Tree_Toolbar", "AddCoating")
        Answer("ComponentName=Dblr1", "Gradient=3") : Press(w, "Tree_Toolbar", "AddDoubler")

        ' The table is filled when the Temperatures tab is chosen.
        Dim tabs = Ctl(Of TabControl)(w, "Display"), grid = Ctl(Of DataGridView)(w, "LimitGrid")
        ' Setting 0 while 0 is already selected raises no change, so the selection moves to tab 1
        ' first; the return to 0 is then a real change, and that fills the table.
        tabs.SelectedIndex = 1
        tabs.SelectedIndex = 0
        ' IsNewRow filters out the blank entry row a grid shows when adding rows is allowed; each
        ' remaining row becomes its cell values joined by bars.
        Dim table = grid.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Select(Function(c) CStr(c.Value)))).ToArray
        ' Values from the dialogs replace defaults: Rad1's OpHigh=60 is in the fourth column and
        ' its Stability=2 in the last; CDH's Gradient=4 and Dblr1's Gradient=3 are in the sixth.
        ' The coating gets no row.
        Assert.Equal({"CDH|-20|-10|40|50|4|0", "Rad1|-20|-10|60|50|0|2", "Dblr1|-20|-10|40|50|3|0"}, table)
        w.Close()
    End Sub

    <Fact>
    Public Sub AnalysisAddedAndComponentsLinkedToTDEntities()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree"), props = Ctl(Of ListView)(w, "PropertyData")
        Dim links = Ctl(Of DataGridView)(w, "ComponentLinks")
        Answer("ComponentName=CDH") : Press(w, "Tree_Toolbar", "AddRequirement")
        Answer("ComponentName=Rad1") : Press(w, "Tree_Toolbar", "AddRadiator")
        ' The drawing holds three surfaces, two of them selected.
        Dim dwg = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "spread", "model.dwg")
        Answer("ComponentName=Orbit1", "ModelFile=" & dwg, "BOLOpticsFile=bol.rco", "EOLOpticsFile=eol.rco", "MaterialsFile=mat.tdp")
        Press(w, "Tree_Toolbar", "AddAnalysis")
        Assert.Equal("Orbit1", tree.Nodes(2).Nodes(0).Text)

        ' Choosing the analysis shows its files and lists the components that can be linked.
        tree.SelectedNode = tree.Nodes(2).Nodes(0)
        Assert.Contains("Model File|" & dwg, Rows(props))
        Assert.Contains("Materials|mat.tdp", Rows(props))
        ' Each row pairs the element's name in cell 0 with its kind in cell 1.
        Assert.Equal({"CDH|Requirement", "Rad1|Radiator"}, links.Rows.Cast(Of DataGridViewRow).Where(Function(r) Not r.IsNewRow).
            Select(Function(r) r.Cells(0).Value & "|" & r.Cells(1).Value))

        ' Add Handles links the selected entities to the chosen row, in handle order.
        links.Rows(1).Selected = True
        Dim bar = Ctl(Of ToolStrip)(w, "ComponentToolbar")
        Raise(bar, "OnItemClicked", New ToolStripItemClickedEventArgs(bar.Items("tbAddHandles")))
        ' The two selected entities of the drawing show in cell 2 as "1A2,1B0" and are stored as a
        ' list at index 0 of DesignElementsHandles, the slot of the only design.
        Assert.Equal("1A2,1B0", links.Rows(1).Cells(2).Value)
        Assert.Equal({"1A2", "1B0"}, SpreadGlobals.SpreadData.Analysis(0).DesignElementsHandles(0))
        ' A double-click on a requirement's Handles cell links them to the requirement.
        Raise(links, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 0))
        Assert.Equal("1A2,1B0", links.Rows(0).Cells(2).Value)
        Assert.Equal({"1A2", "1B0"}, SpreadGlobals.SpreadData.Analysis(0).RequirementsHandles(0))
        ' Remove Handles unlinks them from the selected row and empties its cell.
        Raise(bar, "OnItemClicked", New ToolStripItemClickedEventArgs(bar.Items("tbRemoveHandles")))
        Assert.Equal("", links.Rows(1).Cells(2).Value)
        ' With no row selected, the buttons act on the first row, a requirement.
        links.ClearSelection()
        Raise(bar, "OnItemClicked", New ToolStripItemClickedEventArgs(bar.Items("tbAddHandles")))
        Assert.Equal("1A2,1B0", links.Rows(0).Cells(2).Value)
        Raise(bar, "OnItemClicked", New ToolStripItemClickedEventArgs(bar.Items("tbRemoveHandles")))
        Assert.Equal("", links.Rows(0).Cells(2).Value)
        ' With nothing selected in the drawing, a double-click links nothing.
        SpreadGlobals.SpreadData.Analysis(0).TD.SetSelection(New List(Of String))
        Raise(links, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 0))
        Raise(links, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 1))
        Assert.Equal({"", ""}, {links.Rows(0).Cells(2).Value, links.Rows(1).Cells(2).Value})
        w.Close()
    End Sub

    ''' <summary>
    ''' Choosing the second analysis after the first connects the second to its drawing, so a
    ''' double-click on the requirement's Handles cell links the selected entities to the second
    ''' analysis and leaves the first alone.
    ''' </summary>
    <Fact>
    Public Sub SecondAnalysisChosenIsTheOneLinked()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree"), links = Ctl(Of DataGridView)(w, "ComponentLinks")
        Dim dwg = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "spread", "model.dwg")
        Answer("ComponentName=CDH") : Press(w, "Tree_Toolbar", "AddRequirement")
        Answer("ComponentName=Orbit1", "ModelFile=" & dwg) : Press(w, "Tree_Toolbar", "AddAnalysis")
        Answer("ComponentName=Orbit2", "ModelFile=" & dwg) : Press(w, "Tree_Toolbar", "AddAnalysis")

        tree.SelectedNode = tree.Nodes(2).Nodes(0)
        ' The first analysis is chosen before the second, so the second choice has to take over
        ' from a drawing that is already connected.
        tree.SelectedNode = tree.Nodes(2).Nodes(1)
        Raise(links, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 0))
        Assert.Equal("1A2,1B0", links.Rows(0).Cells(2).Value)
        Assert.Equal({"1A2", "1B0"}, SpreadGlobals.SpreadData.Analysis(1).RequirementsHandles(0))
        ' The first analysis still has a slot at index 0, but it holds no handles.
        Assert.Empty(SpreadGlobals.SpreadData.Analysis(0).RequirementsHandles(0))
        w.Close()
    End Sub

    <Fact>
    Public Sub HeatpipeAddedWithDefaultsHasFluidAndLengthUnits()
        Dim w = OpenSpread(), tree = Ctl(Of TreeView)(w, "SPREAD_Tree"), props = Ctl(Of ListView)(w, "PropertyData")
        Answer("ComponentName=HP1") : Press(w, "Tree_Toolbar", "AddHeatpipe")

        ' Group 1's third child holds heat pipes.
        tree.SelectedNode = tree.Nodes(1).Nodes(2).Nodes(0)
        Assert.Contains("Working Fluid|Ammonia", Rows(props))
        ' With no length typed, Length shows 0, with m as its units.
        Assert.Contains("Length|0|m", Rows(props))
        w.Close()
    End Sub

    <Fact>
    Public Sub AnalysisFilePickerCancelledKeepsItsBoxEmpty()
        Dim w = OpenSpread()
        Dim dwg = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "spread", "model.dwg")
        ' This timer waits for a spreadModel dialog only, unlike Answer, which takes any modal
        ' form.
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                Dim f = Application.OpenForms.OfType(Of spreadModel).FirstOrDefault(Function(x) x.Modal)
                If f Is Nothing Then Exit Sub
                t.Stop()
                Ctl(Of TextBox)(f, "ComponentName").Text = "Orbit1"
                ' Each AnswerFile starts its timer before the click, because the click opens the
                ' file dialog modally inside this tick and blocks until it closes; AnswerFile
                ' skips spreadModel, so it finds the file dialog and not this one.
                AnswerFile(dwg) : Ctl(Of Button)(f, "btnOpenMaterials").PerformClick()
                AnswerFile(Nothing) : Ctl(Of Button)(f, "btnOpenBOLOptics").PerformClick()
                ' The element dialog is closed only after both file dialogs have returned.
                f.Close()
            End Sub
        t.Start()
        ' Press comes after the timer starts because it blocks until the element dialog closes.
        Press(w, "Tree_Toolbar", "AddAnalysis")

        Assert.Equal(dwg, SpreadGlobals.SpreadData.Analysis.Single.MaterialsFile)
        ' The BOL optics picker feeds BOLCoatingsFile, which stays an empty string after the
        ' cancel.
        Assert.Equal("", SpreadGlobals.SpreadData.Analysis.Single.BOLCoatingsFile)
        w.Close()
    End Sub

End Class
