Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports TARP

''' <summary>
''' Opens COVeR through the main window's Tools > COVeR and loads the .cvr its data selection dialog builds from
''' the small model in data/cover: model.out (submodels PANEL, BOX, SPACE and the RADK
''' conductors; times 0 and 50), model.inp with its INSERTed model.rdk, and groups.grp (STRUCTURE
''' holding PANELS and BOXES, and SPACE), or the .cvr given. The dialog is answered from a timer,
''' as a user would.
''' </summary>
Public Module CoverTestRun
    Public Function OpenCover(ByRef Folder As String, Optional ByVal Cvr As String = "") As COVeR
        If tarpGlobals.MainForm Is Nothing Then
            Dim Main As New tarpMain()
        End If
        tarpSession.tarpPreference.DebugGUI = 0
        tarpSession.NoOpen = True
        Folder = Path.Combine(Path.GetTempPath(), "CoverTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        For Each DataFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "cover"))
            File.Copy(DataFile, Path.Combine(Folder, Path.GetFileName(DataFile)))
        Next
        If Not File.Exists(tarpSession.tarpPreferences.PreferenceFile) Then tarpSession.tarpPreferences.SavePreferences()
        Directory.SetCurrentDirectory(Folder)

        Dim Answer As New Timer With {.Interval = 200}, Dir As String = Folder
        AddHandler Answer.Tick, Sub()
                                    If coverGlobals.LoadForm Is Nothing OrElse Not coverGlobals.LoadForm.Visible Then Exit Sub
                                    Answer.Stop()
                                    If Cvr <> "" Then
                                        coverGlobals.LoadForm.LoadCoverFile("", "", "", "", "", Cvr)
                                    Else
                                        coverGlobals.LoadForm.LoadCoverFile(Path.Combine(Dir, "model.out"), Path.Combine(Dir, "model.inp"), "", Path.Combine(Dir, "model.rdk"), Path.Combine(Dir, "groups.grp"), "")
                                    End If
                                    coverGlobals.LoadForm.Close()
                                End Sub
        Answer.Start()
        CType(Member(tarpGlobals.MainForm, "OpenCOVeR"), MenuItem).PerformClick()
        Return coverGlobals.CoverForm
    End Function

    ''' <summary>
    ''' Closes COVeR and empties the session collections its data object filled outside the
    ''' session tree (its BHF heat map, data sets and groups), so a later New Session has nothing
    ''' to look for in the tree.
    ''' </summary>
    Public Sub CloseCover(ByVal Cover As COVeR)
        Cover.Close()
        tarpSession.tarpBinaryHeatmaps.Clear()
        tarpSession.tarpDataSets.Clear()
        tarpSession.tarpGroups.Clear()
    End Sub

    ''' <summary>
    ''' A control of the form by its designer name.
    ''' </summary>
    Public Function CoverControl(ByVal Cover As COVeR, ByVal Name As String) As Object
        Return GetType(COVeR).GetProperty(Name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(Cover)
    End Function

    ''' <summary>
    ''' Selects the tree entry at Path ("Nodes\BOX") as a click on it does.
    ''' </summary>
    Public Sub SelectEntry(ByVal Cover As COVeR, ByVal EntryPath As String)
        Dim Tree As MSTreeView = CoverControl(Cover, "TempTree"), Entry As TreeNode = Nothing, Entries As TreeNodeCollection
        Tree.ExpandAll()
        Entries = Tree.Nodes
        For Each Part As String In EntryPath.Split("\"c)
            Entry = Entries.Cast(Of TreeNode).First(Function(n) n.Text = Part)
            Entries = Entry.Nodes
        Next
        Tree.SelectedNodes = {Entry}
        Tree.SelectedNode = Entry
        Application.DoEvents()
    End Sub

    Public Function GridCell(ByVal Grid As DataGridView, ByVal Row As Integer, ByVal Column As Integer) As String
        Return CStr(Grid.Rows(Row).Cells(Column).Value)
    End Function

    ''' <summary>
    ''' The heat flow grid row (from row 7) whose node column and type column match.
    ''' </summary>
    Public Function FlowRow(ByVal Grid As DataGridView, ByVal Name As String, ByVal Type As String) As Integer
        For Row As Integer = 7 To Grid.Rows.Count - 1
            If GridCell(Grid, Row, 3) = Name And GridCell(Grid, Row, 4) = Type Then Return Row
        Next
        Return -1
    End Function

    Public Messages As New List(Of String)

    ''' <summary>
    ''' Answers the dialogs a job opens from a timer, as a user would: a message box is closed and
    ''' its text kept in Messages; any other form but COVeR is handed to Answer, which returns True
    ''' once it has dealt with it. Stop the timer when the job is done.
    ''' </summary>
    Public Function AnswerDialogs(ByVal Answer As Func(Of Form, Boolean)) As Timer
        Dim Watch As New Timer With {.Interval = 200}
        Messages.Clear()
        AddHandler Watch.Tick, Sub()
                                   Watch.Stop()
                                   For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray
                                       If Dialog.GetType.Name = "MessageBoxForm" Then
                                           Messages.Add(CStr(Dialog.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Dialog)))
                                           Dialog.Close()
                                       End If
                                   Next
                                   For Each Dialog As Form In Application.OpenForms.Cast(Of Form).ToArray
                                       If Not TypeOf Dialog Is COVeR AndAlso Dialog.Visible AndAlso Answer(Dialog) Then Exit For
                                   Next
                                   Watch.Start()
                               End Sub
        Watch.Start()
        Return Watch
    End Function

    ''' <summary>
    ''' A member of a form that its class keeps to itself, by name.
    ''' </summary>
    Public Function Member(ByVal Owner As Object, ByVal Name As String) As Object
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        If Owner.GetType.GetProperty(Name, Flags) IsNot Nothing Then Return Owner.GetType.GetProperty(Name, Flags).GetValue(Owner)
        Return Owner.GetType.GetField(Name, Flags).GetValue(Owner)
    End Function

    ''' <summary>
    ''' Clicks the toolbar button of that name.
    ''' </summary>
    Public Sub ClickToolBar(ByVal Cover As COVeR, ByVal Name As String)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(CoverControl(Cover, "ToolBar1"), {New ToolBarButtonClickEventArgs(CoverControl(Cover, Name))})
    End Sub

    ''' <summary>
    ''' Presses ("OnMouseDown") or releases ("OnMouseUp") the left button over the picture box.
    ''' </summary>
    Public Sub Mouse(ByVal Cover As COVeR, ByVal Action As String, ByVal X As Integer, ByVal Y As Integer)
        GetType(Control).GetMethod(Action, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(CoverControl(Cover, "PictureBox1"), {New MouseEventArgs(MouseButtons.Left, 1, X, Y, 0)})
    End Sub
End Module

<Collection("TARP session")>
Public Class CoverTests

    ''' <summary>
    ''' The .cvr built from the output and the model input loads back with the output's values,
    ''' the model's conductors and the group file's groups, and the tree lists them.
    ''' </summary>
    <Fact>
    Public Sub BuildsAndLoadsCoverFile()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            Assert.True(File.Exists(Path.Combine(Folder, "model.cvr")))
            Assert.Equal(Path.Combine(Folder, "model.cvr"), coverGlobals.CoverFilename.Replace("\", "/"))
            With coverGlobals.CoverData
                Assert.Equal(5, .Temps.NoNodes)
                Assert.Equal(22.0!, .Temps.GetDataPoint(.Temps.GetNodeIndex("PANEL.10"), 1))
                Assert.Equal(2.0!, .Heats.GetDataPoint(.Heats.GetNodeIndex("BOX.20"), 0))
                Assert.Equal(8, .BHF.TMMNetwork.tmmConductors.Count)
                Assert.Equal({"STRUCTURE", "SPACE", "PANELS", "BOXES"}, .Groups.Cast(Of tarpSession.tarpGroupCollection.tarpGroup).Select(Function(g) g.GroupName).ToArray)
            End With
            Dim Tree As MSTreeView = CoverControl(Cover, "TempTree")
            Assert.Equal({"SPACE", "BOX", "PANEL"}, Tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray)
            Assert.Equal("STRUCTURE", Tree.Nodes(1).Nodes(0).Text)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A solver output file named without an extension builds a .cvr like model.out does.
    ''' </summary>
    <Fact>
    Public Sub BuildsCoverFileFromOutputWithoutExtension()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Dim Watch As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            File.Copy(Path.Combine(Folder, "model.out"), Path.Combine(Folder, "OUTPUT"))
            Dim Data As New coverDataObject With {.OutputFile = Path.Combine(Folder, "OUTPUT"), .CoverFilename = Path.Combine(Folder, "output.cvr"),
                                                  .ProcessTemps = True, .ProcessHeats = True, .ProcessCaps = True}
            Data.CreateFile(Nothing)
            Watch.Stop()
            Assert.Empty(Messages)
            Data.LoadFile(Data.CoverFilename, False)
            Assert.Equal(22.0!, Data.Temps.GetDataPoint(Data.Temps.GetNodeIndex("PANEL.10"), 1))
        Finally
            Watch.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Selecting a submodel, one of its nodes and a group plots their temperatures and heats and
    ''' fills the heat flow grid with the flows to their neighbours.
    ''' </summary>
    <Fact>
    Public Sub BrowsesSubmodelNodeAndGroup()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            Dim Flows As DataGridView = CoverControl(Cover, "HeatFlowGrid"), Row As Integer
            SelectEntry(Cover, "Nodes\BOX")
            Assert.Equal({"32.5000", "33.5000", "33.0000"}, coverGlobals.CoverPlot.Series(0).YData)
            Row = FlowRow(Flows, "PANEL", "L")
            ' BOX.10 (30) to PANEL.10 (20) over G = 0.25 at time 0.
            Assert.Equal(-2.5, CDbl(GridCell(Flows, Row, 7)), 3)

            CType(CoverControl(Cover, "AddNodesToTree"), MenuItem).PerformClick()
            SelectEntry(Cover, "Nodes\BOX\20")
            Assert.Equal("BOX.20", coverGlobals.CurNodeOrGroup)
            Assert.Equal({"35.0000", "36.0000"}, coverGlobals.CoverPlot.Series(0).YData.Take(2).ToArray)

            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Assert.Equal(3, coverGlobals.CurSelectionType)
            Assert.Equal({"22.5000", "24.5000", "23.5000"}, coverGlobals.CoverPlot.Series(0).YData)
            Assert.Equal({"9.0000", "10.0000", "9.5000"}, coverGlobals.CoverPlot.Series(3).YData)
            Row = FlowRow(Flows, "SPACE", "Rk")
            Assert.True(Row > 0)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' With env heats taken out of the heat to space, the heat flow matrix of a submodel at the
    ''' time step picked in the plot grid fills the grid without an error box.
    ''' </summary>
    <Fact>
    Public Sub SubmodelHeatFlowMatrixWithEnvRemoved()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        Dim Remove As CheckBox = CoverControl(Cover, "RemoveEnvFromHeatToSpace"), View As ComboBox = CoverControl(Cover, "OutputMatrixOptions")
        Dim WasRemoved As Boolean = Remove.Checked, WasView As Integer = View.SelectedIndex
        Try
            SelectEntry(Cover, "Nodes\BOX")
            Dim Plot As DataGridView = CoverControl(Cover, "PlotDataGrid"), Flows As DataGridView = CoverControl(Cover, "HeatFlowGrid")
            Plot.CurrentCell = Plot.Rows(7).Cells(1)
            Remove.Checked = True
            View.SelectedIndex = 2
            Application.DoEvents()
            Assert.Empty(Messages)
            Assert.Equal("Show Heat Flow Matrix", View.Text)
            Assert.True(Flows.Rows.Count > 9)
        Finally
            View.SelectedIndex = WasView
            Remove.Checked = WasRemoved
            Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A drag that starts on blank space below the tree entries and ends on a submodel selects
    ''' that submodel and plots it, and the arrow key past the last entry leaves the selection as
    ''' it is.
    ''' </summary>
    <Fact>
    Public Sub DragFromBlankSpaceAndArrowPastLastEntry()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            Dim Tree As MSTreeView = CoverControl(Cover, "TempTree"), Last As TreeNode
            Dim Press As Action(Of String, TreeNode, Integer) =
                Sub(Action, Entry, Y) GetType(Control).GetMethod(Action, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tree, {New MouseEventArgs(MouseButtons.Left, 1, Entry.Bounds.Left + 2, Y, 0)})
            Tree.ExpandAll()
            Application.DoEvents()
            Last = Tree.Nodes(0)
            Do While Last.NextVisibleNode IsNot Nothing : Last = Last.NextVisibleNode : Loop
            Assert.Null(Tree.GetNodeAt(Last.Bounds.Left + 2, Last.Bounds.Bottom + 4))
            Dim Box As TreeNode = Tree.Nodes(0).Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "BOX")
            Press("OnMouseDown", Last, Last.Bounds.Bottom + 4)
            Press("OnMouseUp", Box, (Box.Bounds.Top + Box.Bounds.Bottom) \ 2)
            Application.DoEvents()
            Assert.Equal({Box}, Tree.SelectedNodes)
            Assert.Equal({"32.5000", "33.5000", "33.0000"}, coverGlobals.CoverPlot.Series(0).YData)

            Press("OnMouseDown", Last, (Last.Bounds.Top + Last.Bounds.Bottom) \ 2)
            Press("OnMouseUp", Last, (Last.Bounds.Top + Last.Bounds.Bottom) \ 2)
            GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Tree, {New KeyEventArgs(Keys.Down)})
            Assert.Equal({Last}, Tree.SelectedNodes)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Add Nodes to Tree on a node (not a submodel or group) leaves the tree as it is.
    ''' </summary>
    <Fact>
    Public Sub AddNodesToTreeOnNodeLeavesTree()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            SelectEntry(Cover, "Nodes\BOX")
            CType(CoverControl(Cover, "AddNodesToTree"), MenuItem).PerformClick()
            SelectEntry(Cover, "Nodes\BOX\20")
            CType(CoverControl(Cover, "AddNodesToTree"), MenuItem).PerformClick()
            Assert.Empty(CType(CoverControl(Cover, "TempTree"), MSTreeView).SelectedNode.Nodes)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A group canvas gets a box per group and connectors with the group heat flows; a layout
    ''' saved after moving a box brings the box back there on a new canvas, and undo restores the
    ''' canvas before the move.
    ''' </summary>
    <Fact>
    Public Sub CanvasLayoutSavesLoadsAndUndoes()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Dim Canvas As GraphicalHMObjects = coverGlobals.CurrentGHM
            Assert.Same(coverGlobals.MinorGHM, Canvas)
            Assert.Equal(22.5!, Canvas.HMBoxes.Item("PANELS").Temperature)
            Assert.Equal(2.5!, Canvas.HMConnectors.Item("PANELS-STRUCTURE").LinHeatFlow)

            Dim Box As GraphicalHMObjects.HMBoxCollection.HMBox = Canvas.HMBoxes.Item("PANELS")
            Dim Left As Single = Box.Left
            Box.Left += 40 : Box.Right += 40
            Cover.UpdateUndoList()
            Canvas.SaveLayout(Path.Combine(Folder, "model.clo"))

            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Assert.Equal(Left, coverGlobals.CurrentGHM.HMBoxes.Item("PANELS").Left)
            coverGlobals.CurrentGHM.LoadLayout(Path.Combine(Folder, "model.clo"), True)
            Assert.Equal(Left + 40, coverGlobals.CurrentGHM.HMBoxes.Item("PANELS").Left)

            Cover.UpdateUndoList()
            coverGlobals.MinorGHM.HMBoxes.Item("PANELS").Left = 0
            Cover.UpdateUndoList()
            Cover.RestoreUndo()
            Assert.Equal(Left + 40, coverGlobals.MinorGHM.HMBoxes.Item("PANELS").Left)

            ' A layout file cut short raises its read error to the caller.
            Dim Layout() As Byte = File.ReadAllBytes(Path.Combine(Folder, "model.clo"))
            File.WriteAllBytes(Path.Combine(Folder, "cut.clo"), Layout.Take(Layout.Length \ 2).ToArray)
            Assert.Throws(Of EndOfStreamException)(Sub() coverGlobals.CurrentGHM.LoadLayout(Path.Combine(Folder, "cut.clo"), True))
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Show Nothing (Connector) redraws a group canvas without an error box, although the
    ''' connector labels then start with "*".
    ''' </summary>
    <Fact>
    Public Sub CanvasDrawsWithConnectorValuesHidden()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Answer = AnswerDialogs(Function(Dialog) False)
            CType(CoverControl(Cover, "ShowRdkNothing"), MenuItem).PerformClick()
            Assert.StartsWith("*", coverGlobals.CurrentGHM.HMConnectors.Item("PANELS-STRUCTURE").TextStr)
            Assert.Empty(Messages)
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Clear All Canvases after a group canvas leaves an empty canvas, without an error box.
    ''' </summary>
    <Fact>
    Public Sub ClearAllCanvasesAfterGroupCanvas()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing, Rescue As Timer = Nothing
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Answer = AnswerDialogs(Function(Dialog) False)
            ' Should the canvas keep connectors without boxes, each repaint opens another error
            ' box; this ends that loop so the test fails instead of hanging.
            Rescue = New Timer With {.Interval = 1000}
            AddHandler Rescue.Tick, Sub() If Messages.Count > 0 Then coverGlobals.CurrentGHM.HMConnectors.Clear()
            Rescue.Start()
            CType(CoverControl(Cover, "ClearCanvases"), MenuItem).PerformClick()
            Assert.Empty(Messages)
            Assert.Equal(0, coverGlobals.CurrentGHM.HMConnectors.Count)
            Assert.Equal(0, coverGlobals.MinorGHM.HMBoxes.Count)
        Finally
            If Rescue IsNot Nothing Then Rescue.Stop()
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Show Summary on a minor group canvas, with no major canvas made yet, turns the summary on
    ''' without an error box.
    ''' </summary>
    <Fact>
    Public Sub ShowSummaryWithoutMajorCanvas()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Dim Shown As Boolean = coverGlobals.MinorGHM.ShowSummary
            Answer = AnswerDialogs(Function(Dialog) False)
            CType(CoverControl(Cover, "ShowSummary"), MenuItem).PerformClick()
            Assert.Empty(Messages)
            Assert.Equal(Not Shown, coverGlobals.MinorGHM.ShowSummary)
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A font size chosen while only some canvases are made reaches the boxes of those made,
    ''' without an error box.
    ''' </summary>
    <Fact>
    Public Sub FontSizeReachesTheCanvasesMade()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        Dim Size As ComboBox = CoverControl(Cover, "TextFontSize")
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Size.Text = "12"
            Assert.Equal(12.0!, coverGlobals.MinorGHM.HMBoxes.Item("PANELS").TextFont.Size)
            CType(CoverControl(Cover, "AddAllMajorGroups"), MenuItem).PerformClick()
            Size.Text = "11"
            Assert.Empty(Messages)
            Assert.Equal(11.0!, coverGlobals.MinorGHM.HMBoxes.Item("PANELS").TextFont.Size)
        Finally
            Size.Text = "10"
            Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A major group's box counts each node once: STRUCTURE's heat at time 0 is that of its four
    ''' nodes (5 + 4 + 0 + 2), which its child groups PANELS and BOXES hold again.
    ''' </summary>
    <Fact>
    Public Sub GroupCountsEachNodeOnce()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            CType(CoverControl(Cover, "AddAllMajorGroups"), MenuItem).PerformClick()
            Assert.Equal(11.0!, coverGlobals.MajorGHM.HMBoxes.Item("STRUCTURE").HeatApplied)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' COVeR opened again after one that made the major group canvas starts without it: no
    ''' message box while it is built, and All Major Groups draws its boxes on a new canvas.
    ''' </summary>
    <Fact>
    Public Sub ReopenedCoverStartsWithoutEarlierCanvases()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing, First As GraphicalHMObjects
        Try
            CType(CoverControl(Cover, "AddAllMajorGroups"), MenuItem).PerformClick()
            First = coverGlobals.MajorGHM
            CloseCover(Cover)
            Answer = AnswerDialogs(Function(Dialog) False)
            Cover = OpenCover(Folder)
            Assert.Empty(Messages)
            CType(CoverControl(Cover, "AddAllMajorGroups"), MenuItem).PerformClick()
            Assert.NotSame(First, coverGlobals.MajorGHM)
            Assert.Same(coverGlobals.MajorGHM, coverGlobals.CurrentGHM)
            Assert.Equal(11.0!, coverGlobals.MajorGHM.HMBoxes.Item("STRUCTURE").HeatApplied)
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Export to a text file writes the plot data and the heat flow grid of the selection; export
    ''' to Excel puts them on a data sheet and a heat map sheet named after the selection.
    ''' </summary>
    <Fact>
    Public Sub ExportsSelectionToTextAndExcel()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            With coverGlobals.CoverData.OutputProperties
                .WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToTextFile
                .TextFileName = Path.Combine(Folder, "export.txt")
                .OutputPlotData = True
                .OutputHeatFlows = True
            End With
            coverGlobals.CoverData.OutputData(False)
            Dim Lines() As String = File.ReadAllLines(Path.Combine(Folder, "export.txt"))
            Assert.StartsWith("PLOT DATA", Lines(0))
            Assert.Contains("1,50,24.5000,22.0000,27.0000,10.0000,,,,", Lines)
            Assert.Contains(Lines, Function(l) l.StartsWith("STRUCTURE,L,27.5,0.25,2.5,"))

            With coverGlobals.CoverData.OutputProperties
                .WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToExcel
                .ExcelFileName = Path.Combine(Folder, "export.xlsx")
                .SheetBaseName = "PANELS"
            End With
            coverGlobals.CoverData.OutputData(False)
            Dim Book As String = File.ReadAllText(Path.Combine(Folder, "export.xlsx"))
            Assert.Contains("[Data_PANELS]", Book)
            Assert.Contains("[HeatMap_PANELS]", Book)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' The box and connector dialogs show only what they are told: the unselected box, and the
    ''' connectors not between the two chosen boxes, are hidden.
    ''' </summary>
    <Fact>
    Public Sub BoxAndConnectorDialogsFilterCanvas()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Dim Canvas As GraphicalHMObjects = coverGlobals.CurrentGHM
            Dim Boxes As New coverBoxes, Connectors As New coverConnectors
            Boxes.Show() : Connectors.Show()
            Dim List As ListBox = GetType(coverBoxes).GetProperty("VisibleBoxes", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Boxes)
            For i As Integer = 0 To Canvas.HMBoxes.Count - 1
                List.Items.Add(Canvas.HMBoxes.Item(i).Name)
                List.SetSelected(i, Canvas.HMBoxes.Item(i).Name <> "SPACE")
            Next
            CType(GetType(coverBoxes).GetProperty("OK", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Boxes), Button).PerformClick()
            Assert.False(Canvas.HMBoxes.Item("SPACE").Visible)
            Assert.True(Canvas.HMBoxes.Item("PANELS").Visible)

            CType(GetType(coverConnectors).GetProperty("cmbConnectedToI", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connectors), ComboBox).Text = "STRUCTURE"
            CType(GetType(coverConnectors).GetProperty("cmbConnectedToJ", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connectors), ComboBox).Text = "*"
            CType(GetType(coverConnectors).GetProperty("OK", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connectors), Button).PerformClick()
            Assert.True(Canvas.HMConnectors.Item("PANELS-STRUCTURE").Visible)
            Assert.False(Canvas.HMConnectors.Item("BOXES-PANELS").Visible)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Heat of connectors the connector dialog hid is listed in the box summary as Not Shown, in
    ''' the direction it flows, as the shown Radk heat is: PANELS (22.5) radiates 23.8 to SPACE
    ''' (-270) and takes 0.06 from BOXES (32.5).
    ''' </summary>
    <Fact>
    Public Sub HiddenConnectorHeatShowsAsNotShownInItsDirection()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Dim Canvas As GraphicalHMObjects = coverGlobals.CurrentGHM
            Dim Connectors As New coverConnectors
            Connectors.Show()
            CType(GetType(coverConnectors).GetProperty("cmbConnectedToI", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connectors), ComboBox).Text = "STRUCTURE"
            CType(GetType(coverConnectors).GetProperty("cmbConnectedToJ", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connectors), ComboBox).Text = "*"
            CType(GetType(coverConnectors).GetProperty("OK", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Connectors), Button).PerformClick()
            Assert.False(Canvas.HMConnectors.Item("PANELS-SPACE").Visible)

            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Dim Plot As DataGridView = CoverControl(Cover, "PlotDataGrid")
            Plot.CurrentCell = Plot.Rows(6).Cells(1)
            CType(CoverControl(Cover, "ResynchHeatFlows"), MenuItem).PerformClick()
            Dim Summary As String() = CStr(Canvas.HMBoxes.Item("PANELS").Tag).Split({vbNewLine}, StringSplitOptions.None)
            Assert.Contains("Radk Heat In: 0.12", Summary)
            Assert.Contains("Rad+Rdk Heat In (Not Shown):0.06", Summary)
            Assert.Contains("Rad+Rdk Heat Out (Not Shown):23.8", Summary)
            Summary = CStr(Canvas.HMBoxes.Item("SPACE").Tag).Split({vbNewLine}, StringSplitOptions.None)
            Assert.Contains("Rad+Rdk Heat In (Not Shown):23.8", Summary)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' The rules the displays rest on: the display units come from Unit_Conversion.csv (°C to °F
    ''' is 1.8 and 32 and shows in the plot), and a group's heat flow rows add up to the group's
    ''' linear and radiative totals in the grid header.
    ''' </summary>
    <Fact>
    Public Sub UnitConversionAndHeatFlowSums()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Dim Flows As DataGridView = CoverControl(Cover, "HeatFlowGrid"), Row As Integer, Linear As Double, Radiative As Double
            For Row = 7 To Flows.Rows.Count - 1
                If GridCell(Flows, Row, 4) = "L" Then Linear += CDbl(GridCell(Flows, Row, 7))
                If GridCell(Flows, Row, 4) = "Rk" Then Radiative += CDbl(GridCell(Flows, Row, 7))
            Next
            Assert.Equal(2.5, Linear, 3)
            Assert.Equal(CDbl(GridCell(Flows, 2, 7)) - CDbl(GridCell(Flows, 3, 7)), Linear, 1)
            Assert.Equal(-23.76329 + 0.06320245 + 0.120254, Radiative, 1)

            CType(CoverControl(Cover, "TempUnitsTo"), ComboBox).Text = "°F"
            Assert.Equal(1.8!, coverGlobals.TemperatureMultiplier)
            Assert.Equal(32.0!, coverGlobals.TemperatureOffset)
            SelectEntry(Cover, "Groups\STRUCTURE\BOXES")
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Assert.Equal("72.5000", coverGlobals.CoverPlot.Series(0).YData(0))
            CType(CoverControl(Cover, "TempUnitsTo"), ComboBox).Text = "°C"
            Assert.Equal(1.0!, coverGlobals.TemperatureMultiplier)
            Assert.Equal(0.0!, coverGlobals.TemperatureOffset)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A drag over the plot zooms into the dragged rectangle; the plot menu's Edit Axes dialog
    ''' sets the limits and divisions typed into it.
    ''' </summary>
    <Fact>
    Public Sub PlotZoomAndAxesDialog()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing
        Try
            SelectEntry(Cover, "Nodes\BOX")
            Cover.Refresh()
            Dim P1() As Single = coverGlobals.CoverData.GetPlotCoords(300, 200), P2() As Single = coverGlobals.CoverData.GetPlotCoords(700, 400)
            Mouse(Cover, "OnMouseDown", 300, 200)
            Mouse(Cover, "OnMouseUp", 700, 400)
            With coverGlobals.CoverPlot
                Assert.InRange(P1(0), .XAxis.StartValue, P2(0))
                Assert.InRange(P2(0), P1(0), .XAxis.EndValue)
                Assert.True(.XAxis.EndValue - .XAxis.StartValue < 50)
                Assert.InRange(P2(1), .YAxis.StartValue, P1(1))
            End With

            Answer = AnswerDialogs(Function(Dialog)
                                       If Not TypeOf Dialog Is coverPlot_Properties Then Return False
                                       With CType(Dialog, coverPlot_Properties)
                                           .XMin.Text = "10" : .XMax.Text = "40" : .XMajor.Text = "10"
                                           .YMin.Text = "30" : .YMax.Text = "40" : .YMajor.Text = "2"
                                       End With
                                       CType(Member(Dialog, "Apply"), Button).PerformClick()
                                       Return True
                                   End Function)
            CType(CoverControl(Cover, "EditAxes"), MenuItem).PerformClick()
            With coverGlobals.CoverPlot
                Assert.Equal({10.0!, 40.0!, 10.0!}, {.XAxis.StartValue, .XAxis.EndValue, .XAxis.MajorDivision})
                Assert.Equal({30.0!, 40.0!, 2.0!}, {.YAxis.StartValue, .YAxis.EndValue, .YAxis.MajorDivision})
            End With
            Assert.Empty(Messages)
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Update in the Edit Axes dialog with the X division field emptied sets the X limits typed
    ''' and computes the division, as with 0.
    ''' </summary>
    <Fact>
    Public Sub AxesDialogTakesEmptyDivision()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing, Failed As Exception = Nothing
        Try
            SelectEntry(Cover, "Nodes\BOX")
            Answer = AnswerDialogs(Function(Dialog)
                                       If Not TypeOf Dialog Is coverPlot_Properties Then Return False
                                       With CType(Dialog, coverPlot_Properties)
                                           .XMin.Text = "10" : .XMax.Text = "40" : .XMajor.Text = ""
                                       End With
                                       Try
                                           CType(Member(Dialog, "Apply"), Button).PerformClick()
                                       Catch Ex As Exception
                                           Failed = Ex : Dialog.Close()
                                       End Try
                                       Return True
                                   End Function)
            CType(CoverControl(Cover, "EditAxes"), MenuItem).PerformClick()
            Assert.Null(Failed)
            Assert.Equal({10.0!, 40.0!}, {Cover.PlotX1, Cover.PlotX2})
            Assert.Equal(3.0, coverGlobals.CoverPlot.XAxis.MajorDivision, 4)
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' On a group canvas, Plot Group opens a plot window with the clicked box's Tmin, T, Tmax and
    ''' heat, and Plot Linear Heat Flow one with a connector's end temperatures and its linear heat
    ''' flow; the plot fills the window when it is resized.
    ''' </summary>
    <Fact>
    Public Sub PlotWindowShowsGroupAndConnector()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            Dim Box As GraphicalHMObjects.HMBoxCollection.HMBox = coverGlobals.CurrentGHM.HMBoxes.Item("PANELS")
            Mouse(Cover, "OnMouseDown", CInt((Box.Left + Box.Right) / 2), CInt((Box.Top + Box.Bottom) / 2))
            Mouse(Cover, "OnMouseUp", CInt((Box.Left + Box.Right) / 2), CInt((Box.Top + Box.Bottom) / 2))
            CType(CoverControl(Cover, "PlotGroup"), MenuItem).PerformClick()
            Dim Window As coverPlotDisplay = Application.OpenForms.OfType(Of coverPlotDisplay).Last, Plot As Plotting = Member(Window, "myPlot")
            Assert.Equal("GroupBox: PANELS", Plot.PlotTitle)
            Assert.Equal({"20.0000", "22.5000", "25.0000", "9.0000"}, Plot.Series.Select(Function(Series) Series.YData(0)).ToArray)
            Window.Close()

            coverGlobals.CurrentGHM.SelectedType = "Connector"
            coverGlobals.CurrentGHM.SelectedObject = "PANELS-STRUCTURE"
            CType(CoverControl(Cover, "PlotLinHeatFlow"), MenuItem).PerformClick()
            Window = Application.OpenForms.OfType(Of coverPlotDisplay).Last
            Plot = Member(Window, "myPlot")
            Assert.Equal({"27.5000", "22.5000"}, {Plot.Series(0).YData(0), Plot.Series(1).YData(0)})
            ' G 0.25 over the 10 degrees between BOX.10 (in STRUCTURE) and PANEL.10.
            Assert.Equal({"HFL", "STRUCTURE->PANELS", "-2.5000"}, {Plot.Series(2).DataType, Plot.Series(2).Source, Plot.Series(2).YData(0)})
            For Wait As Integer = 1 To 10
                Application.DoEvents() : Threading.Thread.Sleep(50)
            Next
            Window.Size = New Drawing.Size(900, 600)
            Application.DoEvents()
            Assert.Equal(Window.ClientSize, CType(Member(Window, "PictureBox1"), PictureBox).Size)
            Window.Close()
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' The plot menu's Copy to Clipboard redraws the plot into a bitmap the size of the picture
    ''' box, keeps it in COVeR's scratch folder and puts it on the clipboard. (Mono's clipboard
    ''' tells that it holds an image but does not hand one back.)
    ''' </summary>
    <Fact>
    Public Sub CopiesPlotImageToClipboard()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Clipboard.SetText("no image")
            Dim Started As Date = Now.AddSeconds(-1)
            CType(CoverControl(Cover, "CopyPlotToClipboard"), MenuItem).PerformClick()
            Assert.True(Clipboard.ContainsImage())
            Dim Saved As String = Directory.GetFiles(tarpGlobals.COVeRScratchDirectory, "CoverImage*.bmp").OrderBy(Function(f) File.GetLastWriteTime(f)).Last
            Assert.True(File.GetLastWriteTime(Saved) >= Started)
            Using Copy As New Drawing.Bitmap(Saved)
                Assert.Equal(CType(CoverControl(Cover, "PictureBox1"), PictureBox).Size, Copy.Size)
            End Using
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Print Preview opens the preview of a document holding the plot data, the heat flow table
    ''' and images of the plot and the canvas. Mono draws no preview pages without an installed
    ''' printer (it says so in a message box), so the document is checked instead of the pages.
    ''' </summary>
    <Fact>
    Public Sub PrintPreviewShowsPlotAndHeatFlows()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing, Document As Drawing.Printing.PrintDocument = Nothing
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Answer = AnswerDialogs(Function(Dialog)
                                       If Not TypeOf Dialog Is PrintPreviewDialog Then Return False
                                       Document = CType(Dialog, PrintPreviewDialog).Document
                                       Dialog.Close()
                                       Return True
                                   End Function)
            ClickToolBar(Cover, "PrintPreview")
            Assert.IsType(Of coverDataObject.CoverPrint)(Document)
            With CType(Document, coverDataObject.CoverPrint)
                Assert.Equal({"Source", "0", "22.5000"}, {.PlotData(0, 1), .PlotData(6, 1), .PlotData(6, 2)})
                Assert.Equal(coverGlobals.CoverData.BHF.HeatFlowData.Length, .HeatFlowData.Length)
                Assert.True(File.Exists(.PlotImage) And File.Exists(.HeatMapImage))
            End With
            Assert.DoesNotContain(Messages, Function(Message) Message.StartsWith("Error"))
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Animate asks for the delay and redraws the canvas at each time step with that step's
    ''' values, before any tree selection too, then clears the legend range.
    ''' </summary>
    <Fact>
    Public Sub AnimatesCanvasOverTimeSteps()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing, Frames As New List(Of String)
        Try
            CType(CoverControl(Cover, "AddAllMinorGroups"), MenuItem).PerformClick()
            AddHandler CType(CoverControl(Cover, "PictureBox1"), PictureBox).Paint, Sub() Frames.Add(coverGlobals.CurrentGHM.CurTimeStep & ":" & coverGlobals.CurrentGHM.HMBoxes.Item("PANELS").Temperature)
            Answer = AnswerDialogs(Function(Dialog)
                                       If Dialog.Text <> "Enter Delay for Animation" Then Return False
                                       Dialog.Controls.OfType(Of TextBox).First.Text = "1"
                                       Dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                       Return True
                                   End Function)
            ClickToolBar(Cover, "Animate")
            Assert.Equal({"0:22.5", "50:24.5"}, Frames.Where(Function(f) Not f.StartsWith(":")).Distinct.ToArray)
            Assert.Equal(0.0!, coverGlobals.CurrentGHM.LegendMax)
            Assert.Empty(Messages)
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Set Average over the cycle picked in the plot grid (the step at 50) puts that step's values
    ''' in the Avg row and keeps every output step in the heat flow grid of a later selection.
    ''' </summary>
    <Fact>
    Public Sub SetAverageThenSelectShowsAveragedFlows()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = Nothing
        Try
            Answer = AnswerDialogs(Function(Dialog) False)
            SelectEntry(Cover, "Nodes\BOX")
            Dim Plot As DataGridView = CoverControl(Cover, "PlotDataGrid"), Flows As DataGridView = CoverControl(Cover, "HeatFlowGrid")
            Plot.ClearSelection()
            Plot.Rows(7).Cells(1).Selected = True
            CType(CoverControl(Cover, "SetAverage"), Button).PerformClick()
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Assert.Empty(Messages)
            Assert.Equal({"Avg", "24.5", "10"}, {GridCell(Plot, 8, 1), GridCell(Plot, 8, 2), GridCell(Plot, 8, 5)})
            ' The BOXES-PANELS average slot takes the 2.25 at step 50, not the mean with step 0's 2.5.
            Assert.Equal(2.25!, coverGlobals.CoverData.BHF.MinorGroupHeatFlows(1, 2, 1, 3))
            ' The submodels' average slot takes the mean over the output steps, -2.5 and -2.25.
            Assert.Equal(-2.375!, coverGlobals.CoverData.BHF.MajorSubmodelGroupHeatFlows(1, 2, 0, 1))
            Dim Row As Integer = FlowRow(Flows, "STRUCTURE", "L")
            Assert.Equal({"0", "50"}, {GridCell(Flows, 0, 5), GridCell(Flows, 0, 8)})
            Assert.Equal({"2.5", "2.3"}, {GridCell(Flows, Row, 7), GridCell(Flows, Row, 10)})
            ' A selection down to the first data row (step 0) averages from there: PANELS' 22.5 and 24.5.
            Plot.ClearSelection()
            Plot.Rows(6).Cells(1).Selected = True
            Plot.Rows(7).Cells(1).Selected = True
            CType(CoverControl(Cover, "SetAverage"), Button).PerformClick()
            Assert.Equal({"Avg", "23.5", "9.5"}, {GridCell(Plot, 8, 1), GridCell(Plot, 8, 2), GridCell(Plot, 8, 5)})
        Finally
            If Answer IsNot Nothing Then Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A .cvr whose radk block holds a single conductor, and whose file record names a folder with
    ''' an accented letter, loads to its end; a file of no blocks loads nothing.
    ''' </summary>
    <Fact>
    Public Sub LoadsRadkBlockOfOneConductorFromAccentedFolder()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            Dim Accented As String = Directory.CreateDirectory(Path.Combine(Folder, "Donn" & ChrW(233) & "es")).FullName
            File.WriteAllText(Path.Combine(Accented, "one.rdk"), "HEADER CONDUCTOR DATA, RADK" & vbLf & "     -1001, PANEL.10, BOX.10, 0.0020" & vbLf)
            Dim Data As New coverDataObject With {.OutputFile = Path.Combine(Folder, "model.out"), .RadkFile = Path.Combine(Accented, "one.rdk"), .CoverFilename = Path.Combine(Accented, "one.cvr"),
                                                  .ProcessTemps = True, .ProcessHeats = True, .ProcessRadks = True}
            Data.CreateFile(Nothing)
            Dim Loaded As New coverDataObject
            Loaded.LoadFile(Data.CoverFilename, False)
            Assert.Empty(Messages)
            Assert.Equal(5, Loaded.Temps.NoNodes)
            Assert.Equal(1, Loaded.Radks.tmmConductors.Count)
            Assert.Equal(Path.Combine(Accented, "one.rdk"), Loaded.RadkFile)
            ' A file that holds no blocks, picked as the .cvr, loads nothing.
            Loaded.LoadFile(Path.Combine(Folder, "model.out"), False)
            Assert.Equal(0, Loaded.Temps.NoNodes)
        Finally
            Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' With a radk file given, the input's conductors that it lists are stored as radks even when
    ''' the input holds them itself rather than through an INSERT; radks the input lacks are passed
    ''' over.
    ''' </summary>
    <Fact>
    Public Sub TagsInputConductorsListedInRadkFile()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            Dim Input As String = File.ReadAllText(Path.Combine(Folder, "model.inp"))
            File.WriteAllText(Path.Combine(Folder, "inline.inp"), Input.Replace("INSERT ./model.rdk", File.ReadAllText(Path.Combine(Folder, "model.rdk"))))
            File.WriteAllText(Path.Combine(Folder, "noradk.inp"), Input.Replace("INSERT ./model.rdk", ""))
            For Each Name As String In {"inline", "noradk"}
                Dim Data As New coverDataObject With {.OutputFile = Path.Combine(Folder, "model.out"), .InputFile = Path.Combine(Folder, Name & ".inp"), .RadkFile = Path.Combine(Folder, "model.rdk"),
                                                      .CoverFilename = Path.Combine(Folder, Name & ".cvr"), .ProcessTemps = True, .ProcessHeats = True, .ProcessConds = True, .ProcessHeatFlows = True, .ProcessRadks = True}
                Data.CreateFile(Nothing)
                Assert.Empty(Messages)
                Data.LoadFile(Data.CoverFilename, False)
                Messages.Clear()
                Assert.Equal(If(Name = "inline", 5, 0), Data.BHF.TMMNetwork.tmmConductors.Cast(Of Object).Count(Function(c) c.CondType = "Rk"))
                Assert.Equal(If(Name = "inline", 8, 3), Data.BHF.TMMNetwork.tmmConductors.Count)
            Next
        Finally
            Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Filtered for the network on the one node PANEL.10 at one level, the .cvr keeps that node's
    ''' neighbours and not BOX.20, two conductors away. The filter lists hold their entries below
    ''' their upper bound.
    ''' </summary>
    <Fact>
    Public Sub CoverFileFilteredOnOneNodeKeepsItsSubnetwork()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            Dim Data As New coverDataObject With {.OutputFile = Path.Combine(Folder, "model.out"), .InputFile = Path.Combine(Folder, "model.inp"), .CoverFilename = Path.Combine(Folder, "sub.cvr"),
                                                  .ProcessTemps = True, .ProcessHeats = True, .ProcessCaps = True, .ProcessConds = True, .ProcessHeatFlows = True,
                                                  .TurnOnFilter = True, .FilterOnlyForTMM = True, .SubNetworkLevels = 1,
                                                  .FilterByNodes = {"PANEL.10", ""}, .Boundaries = {"SPACE.1", ""}, .FilterByTimesteps = {True, True, False}}
            Data.CreateFile(Nothing)
            Assert.Empty(Messages)
            Data.LoadFile(Data.CoverFilename, False)
            Assert.Equal(2, Data.Temps.NoTimesteps)
            Assert.NotEqual(-1, Data.Temps.GetNodeIndex("PANEL.20"))
            Assert.Equal(-1, Data.Temps.GetNodeIndex("BOX.20"))
            Assert.Equal(-1, Data.Heats.GetNodeIndex("BOX.20"))
        Finally
            Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Assigning the heat flows of the group selected on the major group canvas takes the major
    ''' group level: STRUCTURE's box shows its heat at the time step picked in the plot grid.
    ''' </summary>
    <Fact>
    Public Sub AssignBijForSelectedGroupUsesCanvasLevel()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            CType(CoverControl(Cover, "AddAllMajorGroups"), MenuItem).PerformClick()
            SelectEntry(Cover, "Groups\STRUCTURE")
            Assert.Equal(2, coverGlobals.CurSelectionType)
            Dim Plot As DataGridView = CoverControl(Cover, "PlotDataGrid")
            Plot.CurrentCell = Plot.Rows(7).Cells(1)
            GetType(COVeR).GetMethod("AssignBijforSelectedGroup", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Cover, {CoverControl(Cover, "MajorGroupHM"), EventArgs.Empty})
            Assert.Empty(Messages)
            ' The heats of STRUCTURE's nodes at time 50: 6 + 4 + 1 + 2.
            Assert.Equal(13.0!, coverGlobals.MajorGHM.HMBoxes.Item("STRUCTURE").HeatApplied)
        Finally
            Answer.Stop()
            CloseCover(Cover)
        End Try
    End Sub
End Class
