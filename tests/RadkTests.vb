Imports System.Globalization
Imports System.Windows.Forms
Imports TARP

''' <summary>
''' The radk tools, backloads and sinks, heat maps, group album, weighting factors and the model
''' readers. Each job is set up in a session file (data/radk/*.trp, %DIR% the data folder, %WORK%
''' a scratch folder) that the main window opens, and made by Make Workbook, so it runs the code
''' the workbook run calls; the written files and the workbook the Excel stand-in saves are read
''' back. The rules behind them follow.
''' </summary>
Public Class RadkTests

    Private Shared ReadOnly DataDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "radk")
    Private Const Sigma As Double = 0.0000000567, Toffset As Double = 273.15

    ''' <summary>
    ''' A scratch folder holding copies of the test files, and the session Name.trp in it.
    ''' </summary>
    Private Shared Function NewWork(ByVal Name As String) As String
        Dim Work As String = Path.Combine(Path.GetTempPath(), "RadkTests_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Work)
        For Each f In Directory.GetFiles(DataDir)
            File.Copy(f, Path.Combine(Work, Path.GetFileName(f)))
        Next
        If Name <> "" Then File.WriteAllText(Path.Combine(Work, Name & ".trp"), File.ReadAllText(Path.Combine(DataDir, Name & ".trp")).Replace("%DIR%", DataDir).Replace("%WORK%", Work))
        Return Work
    End Function

    ''' <summary>
    ''' Starts the main window, shown as the program shows it, with the debug message boxes off,
    ''' and opens the session when one is named.
    ''' </summary>
    Private Shared Function StartMain(Optional ByVal Work As String = "", Optional ByVal Name As String = "") As tarpMain
        Dim Main As New tarpMain
        tarpSession.tarpPreference.DebugGUI = 0
        tarpSession.tarpPreference.DebugDataset = 0
        tarpSession.tarpPreference.DebugTable = 0
        Main.Show()
        Application.DoEvents()
        If Name <> "" Then Main.OpenSession(Path.Combine(Work, Name & ".trp"))
        Return Main
    End Function

    ''' <summary>
    ''' Make Workbook, with the TARP.xlsm and HeatMap.xlsm templates a run opens installed in a
    ''' scratch application data folder. Returns the saved workbook, sheet by sheet (none when the
    ''' session has nothing to put in a workbook).
    ''' </summary>
    Private Shared Function MakeWorkbook(ByVal Work As String) As Dictionary(Of String, List(Of String()))
        Dim Config As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Dim Book As New Dictionary(Of String, List(Of String()))
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Work, "config"))
        Try
            Directory.CreateDirectory(Path.Combine(Work, "config", "BRIRENEX"))
            File.WriteAllLines(Path.Combine(Work, "config", "BRIRENEX", "TARP.xlsm"), {"[Sheet1]"})
            File.WriteAllLines(Path.Combine(Work, "config", "BRIRENEX", "HeatMap.xlsm"), {"[Map1]", "[Map2]"})
            tarpGlobals.SessionChanged = False
            tarpGlobals.CurSession.CreateWorkbook()
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
        Assert.False(tarpGlobals.ErrorEncountered)
        If Not File.Exists(tarpSession.AdditionalFiles.ExcelOutputFile) Then Return Book
        Return ReadBook(tarpSession.AdditionalFiles.ExcelOutputFile)
    End Function

    ''' <summary>Row (from 1) of a saved sheet, its cells from column First (from 1) on.</summary>
    Private Shared Function Cells(ByVal Sheet As List(Of String()), ByVal Row As Integer, ByVal First As Integer, ByVal Count As Integer) As String()
        Return Enumerable.Range(First - 1, Count).Select(Function(c) If(c < Sheet(Row - 1).Length, Sheet(Row - 1)(c), "")).ToArray
    End Function

    ''' <summary>The values on the line after "$ Title" in a backload or sink file.</summary>
    Private Shared Function ArrayAfter(ByVal FileName As String, ByVal Title As String) As Double()
        Dim Lines() As String = File.ReadAllLines(FileName)
        Dim i As Integer = Array.FindIndex(Lines, Function(l) l.EndsWith("$ " & Title))
        Assert.True(i >= 0, Title & " not in " & FileName)
        Return Lines(i + 1).Split(","c).Select(Function(v) Double.Parse(v.Trim, CultureInfo.InvariantCulture)).ToArray
    End Function

    ''' <summary>sigma * G * (T + offset)^4, the radiation a backload node gets from one far node.</summary>
    Private Shared Function Rad(ByVal G As Double, ByVal T As Double) As Double
        Return Sigma * G * (T + Toffset) ^ 4
    End Function

    Private Shared Function SinkOf(ByVal Q As Double, ByVal CondSum As Double) As Double
        Return (Q / CondSum / Sigma) ^ 0.25 - Toffset
    End Function

#Region "Jobs"
    <Fact>
    Public Sub RadkManipulation_ScalesAndRenumbersTheRadkFile()
        Dim Work As String = NewWork("radk"), Main As tarpMain = StartMain(Work, "radk")
        MakeWorkbook(Work)
        Main.Dispose()
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Work, "out.rdk"))
        Assert.Equal("C    SCALE BY 2 for all conductors where Node I/J is in range: PANEL.10 and Node J/I is in range: *", Lines(1))
        Assert.Equal({"   -500, PANEL.10,   BOX.10, 0.0020 * 2",
                      "   -501, PANEL.10,  SPACE.1, 0.0300 * 2$ panel to space",
                      "   -502, PANEL.20,   BOX.20, 0.0010",
                      "   -503, PANEL.20,  SPACE.1, 0.0250",
                      "   -504,   BOX.10,   BOX.20, 0.0005"}, Lines.Skip(Array.IndexOf(Lines, "HEADER CONDUCTOR DATA, RADK") + 1))
    End Sub

    ''' <summary>
    ''' A session group named in a manipulation's range, in other letter case than the group,
    ''' takes in the group's nodes.
    ''' </summary>
    <Fact>
    Public Sub RadkManipulation_RangeNamesAGroup()
        Dim Work As String = NewWork("")
        File.WriteAllText(Path.Combine(Work, "group.trp"), File.ReadAllText(Path.Combine(DataDir, "radk.trp")).Replace("%DIR%", DataDir).Replace("%WORK%", Work) _
            .Replace("[RadkManipulation]", "[Group]" & vbCrLf & "  GroupName=Panel" & vbCrLf & "  ParentName=Root" & vbCrLf & "  ViewInfo=0,0,0,1,1,1,0,1" & vbCrLf & "  Filter=" & vbCrLf & "  Nodes=PANEL.10,PANEL.20" & vbCrLf & vbCrLf & "[RadkManipulation]") _
            .Replace("NodeI/J=PANEL.10", "NodeI/J=PANEL"))
        Dim Main As tarpMain = StartMain(Work, "group")
        MakeWorkbook(Work)
        Main.Dispose()
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Work, "out.rdk"))
        Assert.Equal({"   -500, PANEL.10,   BOX.10, 0.0020 * 2",
                      "   -501, PANEL.10,  SPACE.1, 0.0300 * 2$ panel to space",
                      "   -502, PANEL.20,   BOX.20, 0.0010 * 2",
                      "   -503, PANEL.20,  SPACE.1, 0.0250 * 2",
                      "   -504,   BOX.10,   BOX.20, 0.0005"}, Lines.Skip(Array.IndexOf(Lines, "HEADER CONDUCTOR DATA, RADK") + 1))
    End Sub

    ''' <summary>
    ''' A conductor written J,I in one file matches its I,J twin; equal values are not listed,
    ''' differing ones are listed largest difference first.
    ''' </summary>
    <Fact>
    Public Sub RadkCompare_ListsOnlyAndDifferingConductors()
        Dim Work As String = NewWork("compare"), Main As tarpMain = StartMain(Work, "compare")
        Dim Sheet = MakeWorkbook(Work)("Compare")
        Main.Dispose()
        Assert.Equal(Path.Combine(DataDir, "model.rdk"), Cells(Sheet, 1, 2, 1)(0))
        Assert.Equal({"-1004", "PANEL.20", "SPACE.1", "0.025"}, Cells(Sheet, 6, 1, 4))
        Assert.Equal({"-2006", "BOX.20", "SPACE.1", "0.01"}, Cells(Sheet, 6, 6, 4))
        Assert.Equal({"-1003", "-2003", "BOX.20", "PANEL.20", "0.001", "0.0175"}, Cells(Sheet, 6, 11, 6))
        Assert.Equal({"-1002", "-2002", "PANEL.10", "SPACE.1", "0.03", "0.04"}, Cells(Sheet, 7, 11, 6))
        Assert.Equal(7, Sheet.Count)
    End Sub

    ''' <summary>
    ''' Check Definitions reports a compare file named by a full path that is not there.
    ''' </summary>
    <Fact>
    Public Sub RadkCompare_AMissingFileByFullPathIsReported()
        Dim Work As String = NewWork("compare"), Main As tarpMain = StartMain(Work, "compare")
        tarpSession.tarpRadkCompares(0).RadkFilenameA = Work & "\missing.rdk"
        Dim Result As String = tarpGlobals.CurSession.CheckDefinitions(True)
        Main.Dispose()
        Assert.Contains("RADKCOMPARE Compare: RadkFileA " & Work & "\missing.rdk not found" & vbCrLf, Result)
    End Sub

    ''' <summary>
    ''' Run without a workbook, a compare with conductors only in the second file and differing
    ''' ones reports no error and leaves no text file behind.
    ''' </summary>
    <Fact>
    Public Sub RadkCompare_WithoutAWorkbookLeavesNoTextFiles()
        Dim Work As String = NewWork("compare"), Main As tarpMain = StartMain(Work, "compare"), Messages As New List(Of String)
        Dim Answering As Timer = CoverGroupTests.Answer("", Messages)
        tarpSession.tarpRadkCompares(0).OutputRadkCompare()
        Answering.Stop()
        Main.Dispose()
        Assert.Empty(Messages)
        Assert.Empty(Directory.GetFiles(Work, "*.txt"))
    End Sub

    <Fact>
    Public Sub Backload_WritesBackloadAndSinkFilesAndTheBackloadSheet()
        Dim Work As String = NewWork("backload"), Main As tarpMain = StartMain(Work, "backload")
        Dim Book = MakeWorkbook(Work)
        Main.Dispose()
        ' PANEL.10 sees BOX.10 (0.002, 30 then 31 C) and SPACE.1 (0.03, -270 C); its heat rate
        ' is 2 and 4 at the two times.
        Dim BL() As Double = {Rad(0.002, 30) + Rad(0.03, -270), Rad(0.002, 31) + Rad(0.03, -270)}
        Dim Backload() As Double = ArrayAfter(Path.Combine(Work, "case.bl"), "Backload Array for Node PANEL.10")
        Assert.Equal(BL(0), Backload(0), 5)
        Assert.Equal(BL(1), Backload(1), 5)
        Assert.Equal({0.0, 50.0}, ArrayAfter(Path.Combine(Work, "case.bl"), "Backload Time Array"))
        Dim Sink() As Double = ArrayAfter(Path.Combine(Work, "case.snk"), "Eq Sink Array for Node PANEL.10")
        Assert.Equal(SinkOf(BL(0) + 2, 0.032), Sink(0), 2)
        Assert.Equal(SinkOf(BL(1) + 4, 0.032), Sink(1), 2)
        Assert.Contains("M     PANEL.Q10 = PANEL.Q10 + HT5", File.ReadAllLines(Path.Combine(Work, "case.bl")))
        Dim Row = Book("Panel_BL").First(Function(r) r.Contains("PANEL.10"))
        Assert.Equal(BL(0), Double.Parse(Row(7), CultureInfo.InvariantCulture), 5)
        ' On the sink sheet the group of both nodes takes the fourth-power mean of their sinks,
        ' weighted by their conductor sums (0.032 and 0.026).
        Dim Sink20() As Double = ArrayAfter(Path.Combine(Work, "case.snk"), "Eq Sink Array for Node PANEL.20")
        Row = Book("Panel_Snk").First(Function(r) r.Length > 7 AndAlso r(5) = "Minor")
        Assert.Equal(((0.032 * (Sink(0) + Toffset) ^ 4 + 0.026 * (Sink20(0) + Toffset) ^ 4) / 0.058) ^ 0.25 - Toffset, Double.Parse(Row(7), CultureInfo.InvariantCulture), 2)
    End Sub

    ''' <summary>
    ''' The same heat file as Heat1 and Heat2; PANEL.10 has no steady-state heat but heats later,
    ''' PANEL.20 is constant. Each heat node keeps its transient call, which pairs its heat time
    ''' array with the node's own array.
    ''' </summary>
    <Fact>
    Public Sub Backload_EachHeatNodeKeepsItsCall()
        Dim Work As String = NewWork("backload"), Trp As String = Path.Combine(Work, "backload.trp")
        File.WriteAllLines(Path.Combine(Work, "heat.csv"), {"Node,SS,0,50", "PANEL.10,0.0,2.0,4.0", "PANEL.20,1.0,1.0,1.0"})
        File.WriteAllText(Trp, File.ReadAllText(Trp).Replace(DataDir & "/heat.csv", Work & "/heat.csv").Replace("HeatRateFilename2=", "HeatRateFilename2=" & Work & "/heat.csv").Replace("HeatRateFormat2=", "HeatRateFormat2=CSV"))
        Dim Main As tarpMain = StartMain(Work, "backload")
        MakeWorkbook(Work)
        Main.Dispose()
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Work, "case.bl"))
        Dim Calls = Lines.Where(Function(l) l.Contains("DA11MC") And l.Contains(", HT")).Select(Function(l) String.Join(" ", l.Substring(l.IndexOf("TIMEN, ") + 7).Split({" "c}, StringSplitOptions.RemoveEmptyEntries)))
        Assert.Equal({"A4, A5, 1.0, HT5) $ Node PANEL.10", "A4, A6, 1.0, HT6) $ Node PANEL.20", "A7, A8, 1.0, HT8) $ Node PANEL.10", "A7, A9, 1.0, HT9) $ Node PANEL.20"}, Calls)
        Assert.Contains("M     PANEL.Q10 = PANEL.Q10 + HT5 + HT8", Lines)
    End Sub

    ''' <summary>
    ''' The .bhf holds temperatures, heats, conductances and the network, and reads back.
    ''' </summary>
    <Fact>
    Public Sub BinaryHeatMap_WritesAHeatMapFileThatReadsBack()
        Dim Work As String = NewWork("bhf"), Main As tarpMain = StartMain(Work, "bhf")
        Dim Book = MakeWorkbook(Work)
        Main.Dispose()
        Assert.Empty(Book("Map1"))
        Dim Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        Map.LoadBHFData(Path.Combine(Work, "model.bhf"))
        Assert.Equal(22.0F, Map.Temps.GetDataPoint(Map.Temps.GetNodeIndex("PANEL.10"), 1))
        Assert.Equal(2.0F, Map.Heats.GetDataPoint(Map.Heats.GetNodeIndex("BOX.20"), 0))
        Assert.Equal(0.03F, Map.Conds.GetDataPoint(Map.Conds.GetNodeIndex("RADK.1002"), 0))
        Dim Links = Enumerable.Range(0, Map.TMMNetwork.tmmConductors.Count).Select(Function(i) Map.TMMNetwork.tmmConductors(i)) _
            .Select(Function(c) c.Submodel & c.CondNo & " " & c.SubmodelI & c.NodeI & "-" & c.SubmodelJ & c.NodeJ & " " & c.CondType).ToArray
        Assert.Equal(8, Links.Length)
        Assert.Contains("BOX.2 BOX.10-PANEL.10 L", Links)
        Assert.Contains("RADK.-1002 PANEL.10-SPACE.1 R", Links)
    End Sub

    ''' <summary>
    ''' Filtered to the one node PANEL.10 at one level, the .bhf keeps that node's neighbours
    ''' and not BOX.20, two conductors away.
    ''' </summary>
    <Fact>
    Public Sub BinaryHeatMap_FilterOnOneNodeKeepsItsSubnetwork()
        Dim Work As String = NewWork("bhf")
        File.WriteAllText(Path.Combine(Work, "bhf.trp"), File.ReadAllText(Path.Combine(Work, "bhf.trp")).Replace("NodeSubNetwork=", "NodeSubNetwork=PANEL.10"))
        Dim Main As tarpMain = StartMain(Work, "bhf")
        MakeWorkbook(Work)
        Main.Dispose()
        Dim Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        Map.LoadBHFData(Path.Combine(Work, "model.bhf"))
        Assert.NotEqual(-1, Map.Temps.GetNodeIndex("PANEL.20"))
        Assert.Equal(-1, Map.Temps.GetNodeIndex("BOX.20"))
    End Sub

    ''' <summary>
    ''' Heat, temperature and conductance tables of the Panel group's links, heat into Panel.
    ''' </summary>
    <Fact>
    Public Sub StaticHeatMap_TablesTheGroupsLinksOnItsSheet()
        Dim Work As String = NewWork("heatmap"), Main As tarpMain = StartMain(Work, "heatmap")
        Dim Sheet = MakeWorkbook(Work)("HM_Panel")
        Main.Dispose()
        Dim Panel10 As Double = Rad(0.03, 20) - Rad(0.03, -270), Panel20 As Double = Rad(0.025, 25) - Rad(0.025, -270)
        Assert.Equal({"Temp/Source:", "", "9", "10"}, Cells(Sheet, 2, 1, 4))
        Assert.Equal({"Box", "L", "2.5", "2.25"}, Cells(Sheet, 8, 1, 4))
        Assert.Equal({"Space", "R"}, Cells(Sheet, 9, 1, 2))
        Assert.Equal(-(Panel10 + Panel20), Double.Parse(Cells(Sheet, 9, 3, 1)(0), CultureInfo.InvariantCulture), 3)
        Dim Temps As Integer = Sheet.FindIndex(Function(r) r.Contains("Temp j")) + 1
        Assert.Equal({"Box", "L", "32.5", "33.5"}, Cells(Sheet, Temps + 1, 1, 4))
        Dim Conds As Integer = Sheet.FindIndex(Function(r) r.Contains("Cond j")) + 1
        Assert.Equal({"Space", "R", "0.055", "0.055"}, Cells(Sheet, Conds + 2, 1, 4))
    End Sub

    ''' <summary>
    ''' Each view is shown in the Thermal Desktop stand-in and captured; the album gets a slide per
    ''' view with its picture, and the camera and groups in the notes.
    ''' </summary>
    <Fact>
    Public Sub GroupAlbum_MakesSlidesAndPicturesOfTheViews()
        Dim Work As String = NewWork("album"), Main As tarpMain = StartMain(Work, "album")
        MakeWorkbook(Work)
        Main.Dispose()
        Dim Slides() As String = File.ReadAllLines(Path.Combine(Work, "Views.pptx"))
        Assert.Equal("[Slide 1]", Slides(0))
        Assert.Equal("Text" & vbTab & "PanelOnly", Slides(1))
        Assert.Contains("Notes" & vbTab & "Text" & vbTab & "Camera:0.0000, 10.0000, 5.0000 | Target:0.0000, 0.0000, 0.0000 | Twist:15.0000 | Size:4.0000 | Groups:Panel,Box,", Slides)
        Assert.Contains("Picture" & vbTab & Work & "\Both.png", Slides)
        Assert.True(File.Exists(Path.Combine(Work, "Both.png")))
    End Sub

    ''' <summary>
    ''' The weighting window as the main window opens it: a user file fills the grid sorted by
    ''' node, and closing it makes that file the session's weighting file.
    ''' </summary>
    <Fact>
    Public Sub WeightingFactors_ReadAUserFileIntoTheSession()
        Dim Main As tarpMain = StartMain()
        Dim Weights As New tarpWeightingFunction(tarpSession.AdditionalFiles.WeightingFile)
        Weights.Show()
        Weights.Controls.Find("UserFilename", True)(0).Text = Path.Combine(DataDir, "weights.csv")
        Dim Grid As DataGridView = DirectCast(Weights.Controls.Find("WeightingFactors", True)(0), DataGridView)
        Assert.Equal({"BOX.10=0.5", "PANEL.10=1.5", "PANEL.20=2.0"}, Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells(0).Value & "=" & r.Cells(1).Value))
        Weights.Close()
        Assert.Equal(Path.Combine(DataDir, "weights.csv"), tarpSession.AdditionalFiles.WeightingFile)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' The model input as COVeR reads it: both submodels and the inserted radk file, the
    ''' conductors' nodes from the sorted node list, a binary round trip, and the radk file's
    ''' conductance sums per node.
    ''' </summary>
    <Fact>
    Public Sub ModelInput_ReadsNodesConductorsAndRadks()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork("")
        Dim Model As New ThermalModel With {.FileName = Path.Combine(Work, "model.inp"), .FileType = "C&R_OUT"}
        tarpGlobals.IsRunning = True
        Model.ReadModel(True, True)
        Assert.Equal({"BOX.10", "BOX.20", "PANEL.10", "PANEL.20", "SPACE.1"}, tarpGlobals.tmmNodeList)
        Assert.Equal("B", Model.tmmNodes("SPACE.1").NodeType)
        Model.SortOnNodeIJ()
        File.WriteAllBytes(Path.Combine(Work, "model.cvr"), {})
        Model.WriteToBinaryFile(Path.Combine(Work, "model.cvr"), 0)
        Dim Copy As New ThermalModel
        Copy.ReadFromBinaryFile(Path.Combine(Work, "model.cvr"), 0)
        tarpGlobals.IsRunning = False
        For Each M As ThermalModel In {Model, Copy}
            Dim Links = Enumerable.Range(0, M.tmmConductors.Count).Select(Function(i) M.tmmConductors(i)) _
                .Select(Function(c) c.Submodel & c.CondNo & " " & c.SubmodelI & c.NodeI & "-" & c.SubmodelJ & c.NodeJ & " " & c.CondType).ToArray
            Assert.Equal({"BOX.1 BOX.10-BOX.20 L", "BOX.2 BOX.10-PANEL.10 L", "PANEL.1 PANEL.10-PANEL.20 L", "RADK.-1001 PANEL.10-BOX.10 R",
                          "RADK.-1002 PANEL.10-SPACE.1 R", "RADK.-1003 PANEL.20-BOX.20 R", "RADK.-1004 PANEL.20-SPACE.1 R", "RADK.-1005 BOX.10-BOX.20 R"}, Links.OrderBy(Function(l) l, StringComparer.Ordinal))
        Next
        Dim Radks As New ThermalModel With {.FileName = Path.Combine(Work, "model.rdk"), .FileType = "C&R_OUT"}
        Radks.ReadRadkFile()
        Assert.Equal(0.032F, Radks.tmmNodes("PANEL.10").CapValue, 5)
        Assert.Equal(0.0015F, Radks.tmmNodes("BOX.20").CapValue, 5)
        Assert.Equal("PANEL.20 BOX.20 K", Radks.tmmConductors(2).SubmodelI & Radks.tmmConductors(2).NodeI & " " & Radks.tmmConductors(2).SubmodelJ & Radks.tmmConductors(2).NodeJ & " " & Radks.tmmConductors(2).CondType)
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' An INSERT with a line range splices only those lines: ", 2:3" takes BOX.10 and BOX.20 of
    ''' box.inc's four node lines, and ", 2" PANEL's first two lines of three.
    ''' </summary>
    <Fact>
    Public Sub ModelInput_InsertWithALineRangeTakesOnlyThoseLines()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork(""), Inp As String = Path.Combine(Work, "model.inp")
        File.WriteAllText(Path.Combine(Work, "box.inc"), String.Join(vbLf, {5, 10, 20, 30}.Select(Function(n) "       " & n & ", 30.0, 2.0")) & vbLf)
        File.WriteAllText(Path.Combine(Work, "panel.inc"), String.Join(vbLf, {10, 20, 30}.Select(Function(n) "       " & n & ", 20.0, 1.5")) & vbLf)
        File.WriteAllText(Inp, File.ReadAllText(Inp).Replace("       10, 30.0, 2.0" & vbLf & "       20, 35.0, 2.0", "INSERT ./box.inc, 2:3") _
                          .Replace("       10, 20.0, 1.5" & vbLf & "       20, 25.0, 1.5", "INSERT ./panel.inc, 2"))
        Dim Model As New ThermalModel With {.FileName = Inp, .FileType = "C&R_OUT"}
        tarpGlobals.IsRunning = True
        Model.ReadModel(True, True)
        tarpGlobals.IsRunning = False
        Main.Dispose()
        Assert.Equal({"BOX.10", "BOX.20", "PANEL.10", "PANEL.20", "SPACE.1"}, tarpGlobals.tmmNodeList)
    End Sub

    ''' <summary>
    ''' A conductor that follows a one-way conductor (node J written -20) gets its own nodes.
    ''' </summary>
    <Fact>
    Public Sub ModelInput_ConductorAfterAOneWayConductorKeepsItsNodes()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork("")
        File.WriteAllText(Path.Combine(Work, "model.inp"), File.ReadAllText(Path.Combine(Work, "model.inp")).Replace("        1, 10, 20, 0.5", "        1, 10, -20, 0.5" & vbLf & "        2, 20, 10, 0.1"))
        Dim Model As New ThermalModel With {.FileName = Path.Combine(Work, "model.inp"), .FileType = "C&R_OUT"}
        tarpGlobals.IsRunning = True
        Model.ReadModel(True, True)
        tarpGlobals.IsRunning = False
        Main.Dispose()
        Dim C = Model.tmmConductors(1)
        Assert.Equal("PANEL.2 PANEL.20-PANEL.10", C.Submodel & C.CondNo & " " & C.SubmodelI & C.NodeI & "-" & C.SubmodelJ & C.NodeJ)
    End Sub

    ''' <summary>
    ''' A C&amp;R_CSR model (SIZES, NODTRE and CONDTRE: submodel WALL, nodes 1 and 2, conductor 5)
    ''' whose CONDTRE holds bytes after its conductors reads to its end.
    ''' </summary>
    <Fact>
    Public Sub ModelInput_ReadsACsrModelWithBytesAfterItsConductors()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork("")
        For Each F In {({"SIZES", 1, 0, 0, 0, 0, 0, 0, 2, 1}.Concat(Enumerable.Repeat(Of Object)(0, 22))).ToArray,
                       New Object() {"NODTRE", 0, "WALL", 2, 0, 0, 0, 1, 1, 2, 2}, New Object() {"CONDTRE", 0, "WALL", 1, 0, 5, 0, 1, 2, 0}}
            Using W As New BinaryWriter(File.Create(Path.Combine(Work, CStr(F(0)))))
                For Each V In F.Skip(1)
                    If TypeOf V Is String Then W.Write(CStr(V).PadRight(32).ToCharArray) Else W.Write(CLng(V))
                Next
            End Using
        Next
        Dim Model As New ThermalModel With {.FileName = Path.Combine(Work, "SIZES"), .FileType = "C&R_CSR"}
        Model.ReadModel(True, True)
        Main.Dispose()
        Dim C = Model.tmmConductors(0)
        Assert.Equal("WALL.5 WALL.1-WALL.2 1", C.Submodel & C.CondNo & " " & C.SubmodelI & C.NodeI & "-" & C.SubmodelJ & C.NodeJ & " " & Model.tmmConductors.Count)
    End Sub

    ''' <summary>
    ''' A radk file whose conductors all end on SPACE.1 reads too: SPACE.1 sums both of them.
    ''' </summary>
    <Fact>
    Public Sub RadkFile_ConductorsAllToOneNodeSumOnIt()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork("")
        File.WriteAllLines(Path.Combine(Work, "space.rdk"), {"HEADER CONDUCTOR DATA, RADK", "     -1, PANEL.10, SPACE.1, 0.0300", "     -2, BOX.10, SPACE.1, 0.0100"})
        Dim Radks As New ThermalModel With {.FileName = Path.Combine(Work, "space.rdk"), .FileType = "C&R_OUT"}
        Radks.ReadRadkFile()
        Main.Dispose()
        Assert.Equal(3, Radks.tmmNodes.Count)
        Assert.Equal(0.03F, Radks.tmmNodes("PANEL.10").CapValue, 5)
        Assert.Equal(0.04F, Radks.tmmNodes("SPACE.1").CapValue, 5)
    End Sub

    ''' <summary>
    ''' A SINDA/G radk file starts its conductors with a BCD 3 header, which is read as its header:
    ''' SPACE.1 sums both conductors.
    ''' </summary>
    <Fact>
    Public Sub RadkFile_SindaGHeaderIsReadAsHeader()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork(""), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        File.WriteAllLines(Path.Combine(Work, "sindag.rdk"), {"       BCD 3CONDUCTOR DATA, RADK", "     -1, PANEL.10, SPACE.1, 0.0300", "     -2, BOX.10, SPACE.1, 0.0100"})
        Dim Radks As New ThermalModel With {.FileName = Path.Combine(Work, "sindag.rdk"), .FileType = "SINDA/G"}
        Try
            Radks.ReadRadkFile()
        Finally
            Answer.Stop()
            Main.Dispose()
        End Try
        Assert.Empty(Messages)
        Assert.Equal(0.04F, Radks.tmmNodes("SPACE.1").CapValue, 5)
    End Sub
#End Region

#Region "Rules"
    ''' <summary>
    ''' Actions run in order on each conductor line: a delete drops it, a comment keeps it behind
    ''' a "C", a listed conductor goes to the sheet, substitutions from the .nod file are noted in
    ''' the comment, and the sum of what reaches it is written at the end. An in-place edit keeps
    ''' the original as .bak and the edited radk under its own name.
    ''' </summary>
    <Fact>
    Public Sub RadkActions_ApplyInOrderAndInPlace()
        Dim Work As String = NewWork("actions"), Main As tarpMain = StartMain(Work, "actions")
        File.Copy(Path.Combine(Work, "model.rdk"), Path.Combine(Work, "copy.rdk"))
        Dim Sheet = MakeWorkbook(Work)("Panel")
        Main.Dispose()
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Work, "edits.rdk"))
        Assert.Equal({"  -1001,  PANEL.110,     BOX.10, 0.0020  $ PANEL.10 replaced with PANEL.110",
                      "  -1002,  PANEL.110,    SPACE.1, 0.0300  $ PANEL.10 replaced with PANEL.110",
                      "  -1003,   PANEL.20,    BOX.120, 0.0010  $ BOX.20 replaced with BOX.120",
                      "C  -1005,    BOX.10,     BOX.20, 0.0005",
                      "C   Sum of Radks where Node I/J is in range PANEL.10-20 and Node J/I is in range * is 0.001"}, Lines.Skip(Array.IndexOf(Lines, "HEADER CONDUCTOR DATA, RADK") + 1))
        Assert.Equal({"CondNo", "Node I", "Node J", "CondVal"}, Sheet(0))
        Assert.Equal({"-1001", "PANEL.10", "BOX.10", "0.002"}, Sheet(1))
        Assert.Equal({"-1002", "PANEL.10", "SPACE.1", "0.03"}, Sheet(2))
        Assert.Contains("  -1004,         20,          1, 0.0250", File.ReadAllLines(Path.Combine(Work, "copy.rdk")))
        Assert.Equal(File.ReadAllText(Path.Combine(Work, "model.rdk")), File.ReadAllText(Path.Combine(Work, "copy.bak")))
        Assert.False(File.Exists(Path.Combine(Work, "copy.rdkbak")))
    End Sub

    ''' <summary>
    ''' Two actions listing to one sheet share its csv file: the second adds to it and the run
    ''' goes on.
    ''' </summary>
    <Fact>
    Public Sub RadkActions_TwoListsToOneSheetShareIt()
        Dim Work As String = NewWork("actions"), Answer As Timer = AnswerDialogs(Function(Dialog) False), Sheet As List(Of String())
        File.WriteAllText(Path.Combine(Work, "actions.trp"), File.ReadAllText(Path.Combine(Work, "actions.trp")).Replace("  Action=SUBSTITUTE", "  Action=LIST To EXCEL Panel For conductors With NodeI/J=BOX.10 And NodeJ/I=*" & vbLf & "  Action=SUBSTITUTE"))
        File.Copy(Path.Combine(Work, "model.rdk"), Path.Combine(Work, "copy.rdk"))
        Dim Main As tarpMain = StartMain(Work, "actions")
        Try
            Sheet = MakeWorkbook(Work)("Panel")
        Finally
            Answer.Stop()
            Main.Dispose()
        End Try
        Assert.Empty(Messages)
        Assert.Equal({"-1001", "PANEL.10", "BOX.10", "0.002"}, Sheet(1))
        Assert.Equal({"-1002", "PANEL.10", "SPACE.1", "0.03"}, Sheet(2))
    End Sub

    ''' <summary>
    ''' A renumbered conductor is renumbered in VARIABLES too, in both branches, with or without a
    ''' space before its "=", and a call that grows past 72 characters goes on a continuation line.
    ''' </summary>
    <Fact>
    Public Sub RadkManipulation_RenumbersTheVariablesToo()
        Dim Work As String = NewWork(""), Answer As Timer = AnswerDialogs(Function(Dialog) False)
        File.WriteAllLines(Path.Combine(Work, "vars.rdk"), {"HEADER CONDUCTOR DATA, RADK", "     -1001, PANEL.10, BOX.10, 0.0020", "     -1002, PANEL.10, SPACE.1, 0.0300",
                                                           "HEADER VARIABLES 1, RADK", "      IF(NSOL.LE.1) THEN", "M       G1001= 0.0020", "      ELSE", "M       G1001 = 0.0020",
                                                           "M       CALL DA11MC(TIMEN, PANEL.10, SPACE.1, 0.0300, ARRAY1002, G1002 )", "      ENDIF"})
        File.WriteAllText(Path.Combine(Work, "vars.trp"), File.ReadAllText(Path.Combine(DataDir, "radk.trp")).Replace("%DIR%/model.rdk", "%WORK%/vars.rdk").Replace("%WORK%", Work).Replace("OutputOnlyConductorData=True", "OutputOnlyConductorData=False"))
        Dim Main As tarpMain = StartMain(Work, "vars")
        Try
            MakeWorkbook(Work)
        Finally
            Answer.Stop()
            Main.Dispose()
        End Try
        Assert.Empty(Messages)
        Dim Lines() As String = File.ReadAllLines(Path.Combine(Work, "out.rdk"))
        Assert.Equal({"M          IF(NSOL.LE.1) THEN", "M            G500= 0.0020 * 2", "M          ELSE", "M            G500= 0.0020 * 2",
                      "M            CALL DA11MC(TIMEN,PANEL.10, SPACE.1, 0.0300, ", "M    1                  ARRAY1002 * 2, G501 )", "M          ENDIF"}, Lines.Skip(Array.IndexOf(Lines, "HEADER VARIABLES 1, RADK") + 1))
    End Sub

    ''' <summary>
    ''' The sink is (sum of backload and heat over sigma times the conductor sum)^1/4; ignored
    ''' nodes leave both the backload and the sum, and a degraded emissivity takes the node's own
    ''' radiation back out: T^4 = (Tsink^4 + (e - 1) Tnode^4) / e.
    ''' </summary>
    <Fact>
    Public Sub SinkTemperatures_FollowIgnoredNodesAndEmissivity()
        Dim Main As tarpMain = StartMain(), Work As String = NewWork("")
        Dim Sinks As New List(Of Double())
        tarpGlobals.IsRunning = True
        For Each Setting In {"", "Ignore", "Emissivity"}
            Dim BL As New tarpSession.tarpBackloadCollection.tarpBackload With {
                .BLNodes = {Nothing, "PANEL.10"}, .RadkFilename = Path.Combine(Work, "model.rdk"), .RadkFormat = "C&R_OUT",
                .TempFilename = Path.Combine(Work, "model.out"), .TempFormat = "C&R_OUT", .OutputFilename = Path.Combine(Work, Setting & "case.out"),
                .HeatRateFilename1 = Path.Combine(Work, "heat.csv"), .HeatRateFormat1 = "CSV"}
            If Setting = "Ignore" Then BL.IgnoreNodes = {Nothing, "SPACE.1"}
            If Setting = "Emissivity" Then BL.DegradedEmissivity = 0.8
            BL.Calculate()
            BL.OutputEqSinks()
            Assert.Equal(If(Setting = "Ignore", 0.002F, 0.032F), BL.CondSums(0), 6)
            Sinks.Add(ArrayAfter(Path.Combine(Work, Setting & "case.snk"), "Eq Sink Array for Node PANEL.10"))
        Next
        tarpGlobals.IsRunning = False
        Main.Dispose()
        Dim Full As Double = SinkOf(Rad(0.002, 30) + Rad(0.03, -270) + 2, 0.032)
        Assert.Equal(Full, Sinks(0)(0), 2)
        Assert.Equal(SinkOf(Rad(0.002, 30) + 2, 0.002), Sinks(1)(0), 2)
        Assert.Equal(((1 / 0.8) * ((Full + Toffset) ^ 4 + (0.8 - 1) * (20 + Toffset) ^ 4)) ^ 0.25 - Toffset, Sinks(2)(0), 2)
    End Sub

    ''' <summary>
    ''' Heat rates from a CSV whose first column is time 0 (no SS column) count from that time on:
    ''' HULL.1 sees WALL.1 (0.01, 40 then 45 C) and SPACE.1 (0.05, -270 C) at times 0 and 100, so
    ''' its sinks are SinkOf(Rad(0.01, 40) + Rad(0.05, -270) + 1.5, 0.06) and the like at 100.
    ''' </summary>
    <Fact>
    Public Sub SinkTemperatures_TakeHeatRatesWithoutASteadyColumn()
        Dim Work As String = NewWork("hull")
        File.WriteAllLines(Path.Combine(Work, "hull.csv"), {"Node,0,100", "HULL.1,1.5,2.5"})
        Dim Main As tarpMain = StartMain(Work, "hull")
        MakeWorkbook(Work)
        Main.Dispose()
        Dim Sink() As Double = ArrayAfter(Path.Combine(Work, "sinks.snk"), "Eq Sink Array for Node HULL.1")
        Assert.Equal(-60.5315, Sink(0), 4)
        Assert.Equal(-50.8419, Sink(1), 4)
    End Sub

    ''' <summary>
    ''' COVeR's heat-flow grid of a group: one row per other group and link type, sorted by type,
    ''' heat into the group and its totals; the matrix views hold heat into the column's group from
    ''' the row's (so row and column swap sign) and conductances symmetric.
    ''' </summary>
    <Fact>
    Public Sub HeatFlowData_ListsAndMatricesTheGroupFlows()
        Dim Work As String = NewWork("heatmap"), Main As tarpMain = StartMain(Work, "heatmap")
        Dim Map = tarpSession.tarpStaticHeatmaps(0).HeatMapData, Shown() As Boolean = {coverGlobals.ShowTemperatures, coverGlobals.ShowConductances, coverGlobals.ShowHeatFlows}
        tarpGlobals.IsRunning = True
        Map.LoadData(True, tarpGlobals.CurSession.Status, tarpGlobals.CurSession.Progress)
        Map.MakeCondLinks(True)
        Map.MakeGroupHeatFlows()
        Map.Temps.CalculateLocalGroupsAndParameters(False, Nothing, Nothing)
        tarpGlobals.IsRunning = False
        Try
            coverGlobals.ShowTemperatures = False : coverGlobals.ShowConductances = True : coverGlobals.ShowHeatFlows = True
            Map.SetHeatFlowData("", "", "Box", 1, "Type then Node", 0, True, 0)
            Dim H(,) As String = Map.HeatFlowData
            Assert.Equal({"Cond j", "Heat j", "Cond j", "Heat j"}, {H(6, 5), H(6, 6), H(6, 7), H(6, 8)})
            Assert.Equal({"Panel", "L", "0.25", "-2.5"}, {H(7, 3), H(7, 4), H(7, 5), H(7, 6)})
            Assert.Equal({"Panel", "R", "0.003"}, {H(8, 3), H(8, 4), H(8, 5)})
            Assert.Equal(8, H.GetUpperBound(0))
            Assert.Equal({"0", "-2.5"}, {H(2, 6), H(3, 6)})
            Map.MakeHeatFlowMatrix(1, 1)
            Map.SetHeatFlowData("", "", "Panel", 1, "Type then Heat", 0, True, 2)
            H = Map.HeatFlowData
            Dim Box As Integer = Enumerable.Range(2, H.GetUpperBound(1) - 1).First(Function(c) H(9, c) = "Box")
            Dim Panel As Integer = Enumerable.Range(2, H.GetUpperBound(1) - 1).First(Function(c) H(9, c) = "Panel")
            Assert.Equal("Panel", H(Panel + 8, 1))
            Assert.Equal(2.25 + Rad(0.002, 31) - Rad(0.002, 22) + Rad(0.001, 36) - Rad(0.001, 27), CDbl(H(Box + 8, Panel)), 4)
            Assert.Equal(-CDbl(H(Box + 8, Panel)), CDbl(H(Panel + 8, Box)), 5)
            Assert.Equal("2.25", H(1, Panel))
            Map.SetHeatFlowData("", "", "Panel", 1, "Type then Heat", 0, True, 7)
            Assert.Equal({"0.003", "0.003"}, {Map.HeatFlowData(Box + 8, Panel), Map.HeatFlowData(Panel + 8, Box)})
            ' A node's grid lists every link of the node, also when the node's run in the sorted
            ' conductor ends starts at entry 1: BOX.20 is only a J end, after BOX.10.
            Map.SetHeatFlowData("BOX.20", "", "", 0, "Type then Node", 0, True, 0)
            H = Map.HeatFlowData
            Assert.Equal(9, H.GetUpperBound(0))
            Assert.Equal({"BOX.10", "L", "1.00000", "-5.000"}, {H(7, 3), H(7, 4), H(7, 5), H(7, 6)})
            Assert.Equal({"BOX.10", "R", "PANEL.20", "R"}, {H(8, 3), H(8, 4), H(9, 3), H(9, 4)})
        Finally
            coverGlobals.ShowTemperatures = Shown(0) : coverGlobals.ShowConductances = Shown(1) : coverGlobals.ShowHeatFlows = Shown(2)
        End Try
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' COVeR links a network of a single conductor.
    ''' </summary>
    <Fact>
    Public Sub CondLinks_LinkANetworkOfOneConductor()
        Dim Work As String = NewWork("heatmap"), Main As tarpMain = StartMain(Work, "heatmap")
        Dim Map = tarpSession.tarpStaticHeatmaps(0).HeatMapData, Nodes As Boolean = coverGlobals.HFCalculateNodes
        File.WriteAllLines(Path.Combine(Work, "one.inp"), {"HEADER NODE DATA, PANEL", "       10, 20.0, 1.5", "       20, 25.0, 1.5", "HEADER CONDUCTOR DATA, PANEL", "        1, 10, 20, 0.5"})
        Map.TMMInputFile = Path.Combine(Work, "one.inp")
        tarpGlobals.IsRunning = True
        Map.LoadData(True, tarpGlobals.CurSession.Status, tarpGlobals.CurSession.Progress)
        tarpGlobals.IsRunning = False
        Assert.Equal(1, Map.TMMNetwork.tmmConductors.Count)
        Try
            coverGlobals.HFCalculateNodes = True
            Map.MakeCondLinks()
        Finally
            coverGlobals.HFCalculateNodes = Nodes
        End Try
        Main.Dispose()
    End Sub
#End Region
End Class
