Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports TARP

''' <summary>
''' COVeR's group editing and group loading, the heat-flow cache, the network report, the
''' display boxes and the main window's tree after a load, run on the small model that
''' CoverTests builds (data/cover). A dialog a command opens is answered from a timer, as a user
''' would answer it.
''' </summary>
<Collection("TARP session")>
Public Class CoverGroupTests

    ''' <summary>
    ''' Answers each modal dialog that opens while the returned timer runs: a file dialog gets the
    ''' file name and Open, the list dialog gets the lines and OK, a message box is read into
    ''' Messages and answered Yes (or OK).
    ''' </summary>
    Public Shared Function Answer(ByVal FileName As String, ByVal Messages As List(Of String), Optional ByVal Lines As String = "") As Timer
        Dim T As New Timer With {.Interval = 200}
        AddHandler T.Tick, Sub()
                               For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
                                   If Not F.Modal Then Continue For
                                   Dim Buttons = Controls(F).OfType(Of Button)()
                                   If F.GetType.Name = "MessageBoxForm" Then
                                       Messages.Add(CStr(F.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(F)))
                                       Buttons.First(Function(b) b.Text.Replace("&", "") = "Yes" OrElse b.Text = "OK").PerformClick()
                                   ElseIf TypeOf F Is tarpAddMultiple Then
                                       Controls(F).OfType(Of TextBox).Single.Text = Lines
                                       Buttons.First(Function(b) b.Text = "OK").PerformClick()
                                   ElseIf Buttons.Any(Function(b) b.Text = "Open") Then
                                       Controls(F).OfType(Of ComboBox).First(Function(c) c.Text = "").Text = FileName
                                       Buttons.First(Function(b) b.Text = "Open").PerformClick()
                                   End If
                               Next
                           End Sub
        T.Start()
        Return T
    End Function

    Private Shared Function Controls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Controls(c)))
    End Function

    ''' <summary>
    ''' Clicks a toolbar button as a user does.
    ''' </summary>
    Private Shared Sub Press(ByVal Cover As COVeR, ByVal Bar As String, ByVal Button As String)
        GetType(ToolBar).GetMethod("OnButtonClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(CoverControl(Cover, Bar), {New ToolBarButtonClickEventArgs(CoverControl(Cover, Button))})
        Application.DoEvents()
    End Sub

    Private Shared Sub ShowTab(ByVal Cover As COVeR, ByVal Tab As String)
        CType(CoverControl(Cover, "TabControl1"), TabControl).SelectedTab = CoverControl(Cover, Tab)
        Application.DoEvents()
        Do While coverGlobals.CoverData.QueryThreads <> 0
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    Private Shared Function Names(ByVal Entries As TreeNodeCollection) As String()
        Return Entries.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray
    End Function

    ''' <summary>
    ''' Loading a group file from the Groups tab (removing the groups there were) puts its groups
    ''' in the tree with their values; renaming one in the group list renames it, with its
    ''' subgroup, in the tree and keeps its values; groups made from a list join the tree at
    ''' their levels.
    ''' </summary>
    <Fact>
    Public Sub LoadsRenamesAndAddsGroups()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Messages As New List(Of String)
        Dim Answering As Timer = Answer(Path.Combine(Folder, "groups2.grp"), Messages, "WARM" & vbCrLf & "  SPOT")
        Try
            ShowTab(Cover, "GroupTab")
            Press(Cover, "GroupToolbar", "GTB_Load")
            Assert.Equal({"Do you wish to remove existing groups prior to import?  No will append"}, Messages)
            Assert.Equal({"HOT", "COOL", "EDGE"}, coverGlobals.CoverData.Groups.Cast(Of tarpSession.tarpGroupCollection.tarpGroup).Select(Function(g) g.GroupName).ToArray)
            ShowTab(Cover, "TempTab")
            Dim Tree As MSTreeView = CoverControl(Cover, "TempTree")
            Assert.Equal({"HOT", "COOL"}, Names(Tree.Nodes(1).Nodes))
            SelectEntry(Cover, "Groups\HOT")
            Assert.Equal({"32.5000", "33.5000", "33.0000"}, coverGlobals.CoverPlot.Series(0).YData)

            ShowTab(Cover, "GroupTab")
            Dim List As TreeView = CoverControl(Cover, "GroupList")
            Assert.Equal({"HOT", "COOL"}, Names(List.Nodes(1).Nodes))
            List.SelectedNode = List.Nodes(1).Nodes(1)
            GetType(TreeView).GetMethod("OnAfterLabelEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(List, {New NodeLabelEditEventArgs(List.SelectedNode, "COLD")})
            ShowTab(Cover, "TempTab")
            Assert.Equal({"HOT", "COLD"}, Names(Tree.Nodes(1).Nodes))
            Assert.Equal("EDGE", Tree.Nodes(1).Nodes(1).Nodes(0).Text)
            SelectEntry(Cover, "Groups\COLD\EDGE")
            Assert.Equal({"25.0000", "27.0000", "26.0000"}, coverGlobals.CoverPlot.Series(0).YData)

            ShowTab(Cover, "GroupTab")
            List.SelectedNode = List.Nodes(0)
            Press(Cover, "GroupToolbar", "GTB_MakeList")
            Assert.Equal({"HOT", "COLD", "WARM"}, Names(Tree.Nodes(1).Nodes))
            Assert.Equal("SPOT", Tree.Nodes(1).Nodes(2).Nodes(0).Text)
            Assert.Empty(Messages.Skip(1))
        Finally
            Answering.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Add in the group list names a new top-level group after the highest GroupN there is, past
    ''' Group9 too: eleven adds make Group1 to Group11.
    ''' </summary>
    <Fact>
    Public Sub AddNamesGroupsPastGroup9()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            ShowTab(Cover, "GroupTab")
            Dim List As TreeView = CoverControl(Cover, "GroupList")
            List.SelectedNode = List.Nodes(0)
            For i As Integer = 1 To 11
                Press(Cover, "GroupToolbar", "GTB_Add")
            Next
            Assert.Equal(Enumerable.Range(1, 11).Select(Function(i) "Group" & i).ToArray, coverGlobals.CoverData.Groups.Cast(Of tarpSession.tarpGroupCollection.tarpGroup).Select(Function(g) g.GroupName).Where(Function(n) n.StartsWith("Group")).ToArray)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A sweep with the left button and Ctrl held over a group's node list selects the swept
    ''' nodes without an error box; Enter in the filter box then, with no group selected, leaves
    ''' the list as it is.
    ''' </summary>
    <Fact>
    Public Sub CtrlSweepSelectsGroupNodes()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Answering As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            ShowTab(Cover, "GroupTab")
            Dim List As TreeView = CoverControl(Cover, "GroupList"), Nodes As ListView = CoverControl(Cover, "NodesInGroup")
            List.SelectedNode = List.Nodes.Cast(Of TreeNode).SelectMany(Function(n) n.Nodes.Cast(Of TreeNode)).First(Function(n) n.Text = "STRUCTURE")
            Application.DoEvents()
            Assert.Equal(4, Nodes.Items.Count)
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Cover, {New KeyEventArgs(Keys.ControlKey Or Keys.Control)})
            Dim Mouse = Sub(Action As String, Item As Integer) GetType(Control).GetMethod(Action, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Nodes, {New MouseEventArgs(MouseButtons.Left, 1, Nodes.Items(Item).Bounds.Left + 5, Nodes.Items(Item).Bounds.Top + Nodes.Items(Item).Bounds.Height \ 2, 0)})
            Mouse("OnMouseDown", 0)
            Mouse("OnMouseMove", 1)
            Mouse("OnMouseMove", 2)
            Mouse("OnMouseUp", 2)
            Assert.Empty(Messages)
            Assert.Equal({0, 1, 2}, Nodes.SelectedIndices.Cast(Of Integer).ToArray)
            List.SelectedNode = Nothing
            GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(CoverControl(Cover, "txtFilter"), {New KeyEventArgs(Keys.Enter)})
            Assert.Equal(4, Nodes.Items.Count)
        Finally
            Answering.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A click on the idle group (submodel) heat flow panel writes the computed heat flows to the
    ''' .chf (Sub.chf) file; on the next load, a click while they are being computed reads them
    ''' back instead, with the values that were written.
    ''' </summary>
    <Fact>
    Public Sub HeatFlowCacheReadsBackWrittenValues()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Messages As New List(Of String)
        Dim Answering As Timer = Answer("", Messages), Status As StatusBar = CoverControl(Cover, "Status")
        Dim Click = Sub(Panel As Integer) GetType(StatusBar).GetMethod("OnPanelClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Status, {New StatusBarPanelClickEventArgs(Status.Panels(Panel), MouseButtons.Left, 1, 0, 0)})
        Dim Minor(,,,) As Single, MajorSub(,,,) As Single
        Try
            Assert.Equal("GrpHeatFlow", Status.Panels(19).Text)
            Click(19)
            Click(18)
            Minor = coverGlobals.CoverData.BHF.MinorGroupHeatFlows.Clone
            MajorSub = coverGlobals.CoverData.BHF.MajorSubmodelGroupHeatFlows.Clone
            Assert.StartsWith("Calculated HeatFlows written to:", Messages(0))
            Assert.True(File.Exists(Path.Combine(Folder, "model.chf")) And File.Exists(Path.Combine(Folder, "modelSub.chf")))
        Finally
            CloseCover(Cover)
        End Try
        Dim Written As String = Folder
        Cover = OpenCover(Folder)
        Status = CoverControl(Cover, "Status")
        Try
            File.Copy(Path.Combine(Written, "model.chf"), Path.Combine(Folder, "model.chf"))
            File.Copy(Path.Combine(Written, "modelSub.chf"), Path.Combine(Folder, "modelSub.chf"))
            With coverGlobals.CoverData.BHF
                ReDim .MinorGroupHeatFlows(0, 0, 0, 0)
                ' While they are computed the panels show the progress.
                Status.Panels(19).Text = "GrpHeatFlow 50%"
                Click(19)
                ReDim .MajorSubmodelGroupHeatFlows(0, 0, 0, 0)
                Status.Panels(18).Text = "SubHeatFlow 50%"
                Click(18)
                Assert.StartsWith("Calculated HeatFlows for Groups read from:", Messages(2))
                ' The 2.5 W from BOX.10 to PANEL.10 over G = 0.25 at time 0, between BOXES and PANELS.
                Assert.Equal(2.5!, .MinorGroupHeatFlows(1, 0, 1, 3))
                Dim Differ As New List(Of String)
                For Each Pair In {({Minor, .MinorGroupHeatFlows}), ({MajorSub, .MajorSubmodelGroupHeatFlows})}
                    For c As Integer = 0 To 5 : For t As Integer = 0 To .Temps.NoTimesteps - 1 : For i As Integer = 0 To Pair(0).GetUpperBound(2) : For j As Integer = 0 To Pair(0).GetUpperBound(3)
                        If Pair(0)(c, t, i, j) <> Pair(1)(c, t, i, j) Then Differ.Add(c & "," & t & "," & i & "," & j & ": " & Pair(0)(c, t, i, j) & " " & Pair(1)(c, t, i, j))
                    Next : Next : Next : Next
                Next
                Assert.Empty(Differ)
            End With
        Finally
            Answering.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' A conductor whose J node has no temperatures is skipped, and the next conductor from the
    ''' node before it still takes that node's temperatures and groups. After one PANEL.1 inside
    ''' PANEL, the 31 conductors put BOX.2 (BOX.10 to PANEL.10, G = 0.25), PANEL.1 from PANEL.20
    ''' to a node the output lacks, then BOX.2 again in each slice of workers A to J, for the
    ''' submodel and for the group heat flows.
    ''' </summary>
    <Fact>
    Public Sub HeatFlowsAfterASkippedConductor()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Nodes() As String = tarpGlobals.tmmNodeList
        Try
            Dim Load As Threading.Thread = Member(coverGlobals.CoverData, "MakeSubmodelHeatFlowsThread")
            If Load IsNot Nothing Then Load.Join()
            With coverGlobals.CoverData.BHF
                Dim Conductors = .TMMNetwork.tmmConductors.Cast(Of ThermalModel.tmmConductorsCollection.tmmConductor).ToArray
                Dim Box2 = Conductors.First(Function(c) c.Submodel = "BOX." And c.CondNo = 2), Panel1 = Conductors.First(Function(c) c.Submodel = "PANEL." And c.CondNo = 1)
                tarpGlobals.tmmNodeList = Nodes.Concat({"BOX.99"}).ToArray
                Dim Lost As New ThermalModel.tmmConductorsCollection.tmmConductor With {.SubmodelIndex = Panel1.SubmodelIndex, .CondNo = 1, .CondType = "L", .NodeIIndex = Panel1.NodeJIndex, .NodeJIndex = Nodes.Length}
                .TMMNetwork.tmmConductors.Clear()
                For i As Integer = 0 To 30
                    CType(.TMMNetwork.tmmConductors, IList).Add(If(i = 0, Panel1, {Box2, Lost, Box2}((i - 1) Mod 3)))
                Next
                .MakeSubmodelHeatFlowsAthruJ()
                .MakeGroupHeatFlowsSub3AthruJ()
                ' 20 times the 2.5 W from BOX.10 (30) to PANEL.10 (20) at time 0: from submodel
                ' PANEL to BOX, and from group BOXES to PANELS.
                Assert.Equal(-50.0!, .MajorSubmodelGroupHeatFlows(1, 0, 0, 1))
                Assert.Equal(50.0!, .MinorGroupHeatFlows(1, 0, 1, 3))
            End With
        Finally
            tarpGlobals.tmmNodeList = Nodes
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' Opens data/radk's backload session, with or without the T^4 average, in the shown main
    ''' window, from a new run folder that holds its files; calculates the backload and returns
    ''' the folder.
    ''' </summary>
    Private Shared Function OpenBackload(ByVal UseT4Average As Boolean) As String
        Dim Folder As String = NewRun(), Radk As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "radk")
        For Each Name In {"model.rdk", "model.out", "heat.csv"}
            File.Copy(Path.Combine(Radk, Name), Path.Combine(Folder, Name))
        Next
        File.WriteAllText(Path.Combine(Folder, "backload.trp"), File.ReadAllText(Path.Combine(Radk, "backload.trp")).Replace("%DIR%", Folder).Replace("%WORK%", Folder).Replace("UseT^4Average=True", "UseT^4Average=" & UseT4Average))
        tarpSession.tarpPreference.DebugDataset = 0
        tarpGlobals.MainForm.Show()
        tarpGlobals.MainForm.OpenSession(Path.Combine(Folder, "backload.trp"))
        tarpSession.tarpBackloads(0).Calculate()
        Return Folder
    End Function

    ''' <summary>
    ''' A backload that does not use the T^4 average gives its sink sheet's groups the plain
    ''' weighted mean of their nodes' sinks, and the run leaves the radk file free.
    ''' </summary>
    <Fact>
    Public Sub BackloadWithoutT4Average()
        Dim Folder As String = OpenBackload(False)
        Using Again As New FileStream(Path.Combine(Folder, "model.rdk"), FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        Dim Book = MakeWorkbook(Folder)
        tarpGlobals.MainForm.NewSession()
        tarpGlobals.MainForm.Hide()
        Assert.Contains("<>0,(SUMPRODUCTIF(", Book("Panel_Snk").SelectMany(Function(r) r).First(Function(c) c.Contains("SUMPRODUCT")))
    End Sub

    ''' <summary>
    ''' Without column-number headers (node rows from row 2) and the six left columns of the
    ''' workbook run, the sink and backload sheets' group lookups match the node name in column 7
    ''' at every level, and the sink sheet's group formula sums the node rows 2 to 3 only, not its
    ''' own group row 4.
    ''' </summary>
    <Fact>
    Public Sub SinkAndBackloadGroupsWithoutColumnNumberHeaders()
        Dim Folder As String = OpenBackload(True)
        tarpSession.tarpBackloads(0).OutputBackload()
        tarpSession.tarpBackloads(0).OutputEqSinks()
        Dim Book = New Microsoft.Office.Interop.Excel.Application().Workbooks.Add()
        tarpGlobals.LogFile = Path.Combine(Folder, "run.log")
        tarpGlobals.LogStream = New Common.StreamWriterPlus(tarpGlobals.LogFile)
        Dim Formula As String, Answering As Timer = AnswerDialogs(Function(Dialog) False)
        Try
            For Each Kind In {"Snk", "BL"}
                tarpSession.tarpDataSets.Add("Panel_" & Kind)
                With tarpSession.tarpDataSets("Panel_" & Kind)
                    .SourceFile = Path.Combine(Folder, "case." & Kind.ToLower) : .SourceParameter = If(Kind = "BL", "BL", "Sink") : .SourceFormat = "TARP"
                    .GetCSVData()
                    .WriteDataToExcel(Book, 0, 6, True, False)
                    .LocalGroups = tarpSession.tarpGroups.Clone
                    If Kind = "BL" Then .CreateGroupsOnBLSinkDataSetSheetsBL(Book, tarpSession.tarpDataSets.Count - 1, False, False, Nothing, Nothing, 6)
                    If Kind = "Snk" Then .CreateGroupsOnBLSinkDataSetSheetsSinks(Book, tarpSession.tarpDataSets.Count - 1, False, False, Nothing, Nothing, 6)
                End With
                For Column As Integer = 1 To 5
                    Assert.DoesNotContain("MATCH($D2,", CStr(Book.Worksheets("Panel_" & Kind).Cells(2, Column).FormulaR1C1))
                Next
            Next
            Formula = CStr(Book.Worksheets("Panel_Snk").Cells(4, 8).FormulaR1C1)
        Finally
            Answering.Stop()
            tarpGlobals.LogStream.Close()
            tarpGlobals.LogStream = Nothing
            tarpGlobals.MainForm.NewSession()
            tarpGlobals.MainForm.Hide()
        End Try
        Assert.Empty(Messages)
        Assert.Contains("SUMIF($B$2:$B$3,", Formula)
        Assert.DoesNotContain("$4", Formula)
    End Sub

    ''' <summary>
    ''' Appending a group file whose top-level group has the name of a group under another parent
    ''' (PANELS, under STRUCTURE) adds no second group of that name.
    ''' </summary>
    <Fact>
    Public Sub AppendedGroupOfAnExistingName()
        Dim Folder As String = NewRun(), Answering As Timer = AnswerDialogs(Function(Dialog) False)
        File.WriteAllLines(Path.Combine(Folder, "more.grp"), {"[Group]", "  GroupName=PANELS", "  ParentName=Root", "  Nodes=SPACE.1", ""})
        Try
            tarpSession.tarpGroups.LoadGroupsFromFile(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "cover", "groups.grp"))
            tarpSession.tarpGroups.LoadGroupsFromFile(Path.Combine(Folder, "more.grp"))
            Assert.Equal({"Do you wish to remove existing groups prior to import?  No will append"}, Messages)
            Assert.Equal({"STRUCTURE", "SPACE", "PANELS", "BOXES"}, tarpSession.tarpGroups.Cast(Of tarpSession.tarpGroupCollection.tarpGroup).Select(Function(g) g.GroupName).ToArray)
        Finally
            Answering.Stop()
            tarpGlobals.MainForm.NewSession()
        End Try
    End Sub

    ''' <summary>
    ''' A clone of a group album, named as the album dialog names it, makes the album with the
    ''' views of the one it was cloned from.
    ''' </summary>
    <Fact>
    Public Sub AlbumFromAClone()
        Dim Folder As String = NewRun(), Radk As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "radk")
        File.Copy(Path.Combine(Radk, "model.dwg"), Path.Combine(Folder, "model.dwg"))
        File.WriteAllText(Path.Combine(Folder, "album.trp"), File.ReadAllText(Path.Combine(Radk, "album.trp")).Replace("%DIR%", Radk).Replace("%WORK%", Folder))
        tarpGlobals.MainForm.OpenSession(Path.Combine(Folder, "album.trp"))
        Dim Copy = tarpSession.tarpGroupAlbums(0).Clone
        Copy.AlbumName = "Copy"
        Try
            Copy.MakeAlbum(Folder)
        Finally
            tarpGlobals.MainForm.NewSession()
        End Try
        Dim Slides() As String = File.ReadAllLines(Path.Combine(Folder, "Copy.pptx"))
        Assert.Equal({"Text" & vbTab & "PanelOnly", "Text" & vbTab & "Both"}, Slides.Where(Function(l) l.StartsWith("Text" & vbTab)))
    End Sub

    ''' <summary>
    ''' A .chf file cut short fails to read back, and is then free to be written again.
    ''' </summary>
    <Fact>
    Public Sub HeatFlowCacheCutShortIsReleased()
        Dim Chf As String = Path.Combine(Path.GetTempPath(), "CoverGroupTests_" & Guid.NewGuid.ToString("N") & ".chf")
        Dim Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        Map.Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
        File.WriteAllBytes(Chf, BitConverter.GetBytes(1).Concat(BitConverter.GetBytes(0)).ToArray)
        Assert.ThrowsAny(Of Exception)(Sub() Map.ReadGroupHeatFlowsFromBINSparse(Chf))
        Using Again As New FileStream(Chf, FileMode.Open, FileAccess.ReadWrite, FileShare.None)
        End Using
        File.Delete(Chf)
    End Sub

    ''' <summary>
    ''' A .cvr file whose extension is in capitals (MODEL.CVR) keeps its contents when the idle
    ''' group and submodel heat flow panels are clicked: the heat flows go to MODEL.chf and
    ''' MODELSub.chf beside it.
    ''' </summary>
    <Fact>
    Public Sub HeatFlowCacheKeepsUpperCaseCoverFile()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Messages As New List(Of String)
        CloseCover(Cover)
        Dim Cvr As String = Path.Combine(Folder, "MODEL.CVR")
        File.Copy(Path.Combine(Folder, "model.cvr"), Cvr)
        Dim Before() As Byte = File.ReadAllBytes(Cvr)
        Cover = OpenCover(Folder, Cvr)
        Dim Answering As Timer = Answer("", Messages), Status As StatusBar = CoverControl(Cover, "Status")
        Dim Click = Sub(Panel As Integer) GetType(StatusBar).GetMethod("OnPanelClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Status, {New StatusBarPanelClickEventArgs(Status.Panels(Panel), MouseButtons.Left, 1, 0, 0)})
        Try
            Click(19)
            Click(18)
            Assert.Equal(Before, File.ReadAllBytes(Cvr))
            Assert.True(File.Exists(Path.ChangeExtension(Cvr, ".chf")) And File.Exists(Path.Combine(Path.GetDirectoryName(Cvr), "MODELSub.chf")))
        Finally
            Answering.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' The network report lists the files the .cvr was built from and the model's counts.
    ''' </summary>
    <Fact>
    Public Sub NetworkReportListsFilesAndCounts()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder), Messages As New List(Of String)
        Dim Answering As Timer = Answer("", Messages)
        Try
            Press(Cover, "ToolBar1", "ToolBarButton1")
            Dim Report() As String = Messages.Single.Split({vbCrLf}, StringSplitOptions.None)
            Assert.Equal({"Output File:", "  Path: " & Folder, "  File: model.out"}, Report.Take(3))
            Assert.Contains("  File: groups.grp", Report)
            Assert.Equal({"No Timesteps: 2", "No Nodes: 5", "No Conds: 8", "No TMM Nodes: 5", "No TMM Conds: 8", "No TMM Lin Conds: 3", "No TMM Rad Conds: 5"}, Report.Skip(Report.Length - 7))
        Finally
            Answering.Stop()
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' The heat flow grid shows the temperature columns as long as the Temperatures box is
    ''' checked, and a new COVeR window starts with the boxes and the display agreeing.
    ''' </summary>
    <Fact>
    Public Sub HeatFlowGridFollowsShowBoxes()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Dim Header = Function() Enumerable.Range(5, CType(CoverControl(Cover, "HeatFlowGrid"), DataGridView).ColumnCount - 5).Select(Function(c) GridCell(CoverControl(Cover, "HeatFlowGrid"), 6, c)).ToArray
        Try
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Assert.Equal({"Temp j", "Cond j", "Heat j", "Temp j", "Cond j", "Heat j"}, Header())
            CType(CoverControl(Cover, "ShowT"), CheckBox).Checked = False
            Assert.Equal({"Cond j", "Heat j", "Cond j", "Heat j"}, Header())
            Assert.Equal("2.5", GridCell(CoverControl(Cover, "HeatFlowGrid"), FlowRow(CoverControl(Cover, "HeatFlowGrid"), "STRUCTURE", "L"), 6))
            ' With the heat flows hidden too, a node still gets a row for each of its conductors.
            SelectEntry(Cover, "Nodes\BOX")
            CType(CoverControl(Cover, "AddNodesToTree"), MenuItem).PerformClick()
            SelectEntry(Cover, "Nodes\BOX\10")
            CType(CoverControl(Cover, "ShowQ"), CheckBox).Checked = False
            Dim Grid As DataGridView = CoverControl(Cover, "HeatFlowGrid")
            Dim Far = Enumerable.Range(7, Grid.Rows.Count - 7).Select(Function(r) GridCell(Grid, r, 3) & " " & GridCell(Grid, r, 4)).ToArray
            Assert.Equal({"Cond j", "Cond j"}, Header())
            Assert.Contains("BOX.20 L", Far)
            Assert.Contains("PANEL.10 L", Far)
        Finally
            CloseCover(Cover)
        End Try
        Cover = OpenCover(Folder)
        Try
            Assert.True(CType(CoverControl(Cover, "ShowT"), CheckBox).Checked)
            SelectEntry(Cover, "Groups\STRUCTURE\PANELS")
            Assert.Equal({"Temp j", "Cond j", "Heat j", "Temp j", "Cond j", "Heat j"}, Header())
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' After a load the main window's tree lists the session's groups once and none of COVeR's
    ''' own parameters or submodel groups, so File>New leaves nothing behind.
    ''' </summary>
    <Fact>
    Public Sub LoadLeavesSessionTreeToSessionGroups()
        If tarpGlobals.MainForm Is Nothing Then
            Dim Main As New tarpMain()
        End If
        ' The tree starts empty; the other tests' windows leave their groups there.
        Dim Tree As TreeView = GetType(tarpMain).GetProperty("Session_Tree", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(tarpGlobals.MainForm)
        Dim Groups As TreeNode = Tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Groups"), Parameters As TreeNode = Tree.Nodes.Cast(Of TreeNode).First(Function(n) n.Text = "Parameters")
        Groups.Nodes.Clear()
        Parameters.Nodes.Clear()
        Dim Folder As String = Nothing, Cover As COVeR = OpenCover(Folder)
        Try
            Assert.Equal({"STRUCTURE", "SPACE"}, Names(Groups.Nodes))
            Assert.Equal({"PANELS", "BOXES"}, Names(Groups.Nodes(0).Nodes))
            Assert.Empty(Parameters.Nodes)
            tarpGlobals.MainForm.NewSession()
            Assert.Empty(Groups.Nodes)
        Finally
            CloseCover(Cover)
        End Try
    End Sub
End Class
