Imports System.IO
Imports TARP

''' <summary>
''' Shared start for the data core tests: the main window as the program creates it (it makes the
''' session), an empty session and a scratch folder holding copies of the hand-made solver outputs
''' in data/data (two submodels PANEL and BOX, times 0 and 10; twosub2.out differs in some
''' temperatures).
''' </summary>
Public Module DataTestRun
    Public Function NewRun() As String
        ' A window another test closed is replaced, as its tree is gone.
        If tarpGlobals.MainForm Is Nothing OrElse tarpGlobals.MainForm.IsDisposed Then
            Dim Main As New tarpMain()
        End If
        tarpGlobals.MainForm.NewSession()
        tarpSession.tarpPreference.DebugGUI = 0
        tarpSession.NoOpen = True
        tarpGlobals.ValidLicense = False
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "DataTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        For Each DataFile As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "data"))
            File.Copy(DataFile, Path.Combine(Folder, Path.GetFileName(DataFile)))
        Next
        If Not File.Exists(tarpSession.tarpPreferences.PreferenceFile) Then tarpSession.tarpPreferences.SavePreferences()
        Directory.SetCurrentDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' Runs the workbook as the main window's Make Workbook button does and reads back the text
    ''' the Excel stand-in saved: sheet name to rows of tab-separated cells.
    ''' </summary>
    Public Function MakeWorkbook(ByVal Folder As String) As Dictionary(Of String, List(Of String()))
        tarpSession.AdditionalFiles.ExcelOutputFile = "run.xlsx"
        tarpGlobals.SessionChanged = False
        tarpGlobals.CurSession.CreateWorkbook()
        Return ReadBook(Path.Combine(Folder, tarpSession.AdditionalFiles.ExcelOutputFile))
    End Function

    ''' <summary>MakeWorkbook with the message boxes of the run answered and kept in Messages.</summary>
    Public Function MakeWorkbookAnswered(ByVal Folder As String) As Dictionary(Of String, List(Of String()))
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        Try
            Return MakeWorkbook(Folder)
        Finally
            Answer.Stop()
        End Try
    End Function

    ''' <summary>The text the Excel stand-in saved: sheet name to rows of tab-separated cells.</summary>
    Public Function ReadBook(ByVal Saved As String) As Dictionary(Of String, List(Of String()))
        Dim Book As New Dictionary(Of String, List(Of String())), Sheet As List(Of String()) = Nothing
        For Each Line As String In File.ReadAllLines(Saved)
            If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                Sheet = New List(Of String())
                Book(Line.Substring(1, Line.Length - 2)) = Sheet
            ElseIf Sheet IsNot Nothing Then
                Sheet.Add(Line.Split(ControlChars.Tab))
            End If
        Next
        Return Book
    End Function

    ''' <summary>
    ''' The cells after Name in the first row of the sheet that holds it, read as numbers.
    ''' </summary>
    Public Function RowValues(ByVal Sheet As List(Of String()), ByVal Name As String, ByVal Count As Integer) As Double()
        For Each Row As String() In Sheet
            Dim i As Integer = Array.FindIndex(Row, Function(Cell) Cell.Trim = Name)
            If i <> -1 Then Return Row.Skip(i + 1).Take(Count).Select(Function(Cell) CDbl(Cell.TrimStart("="c))).ToArray
        Next
        Throw New Xunit.Sdk.XunitException(Name & " not found in sheet")
    End Function

    ''' <summary>
    ''' Adds a temperature data set as its dialog does: the file's nodes and timesteps are read
    ''' when it is chosen.
    ''' </summary>
    Public Function AddDataSet(ByVal SheetName As String, ByVal FileName As String) As tarpSession.tarpDataSetCollection.tarpDataSet
        tarpSession.tarpDataSets.Add(SheetName)
        AddDataSet = tarpSession.tarpDataSets(SheetName)
        AddDataSet.SourceFile = FileName : AddDataSet.SourceFormat = "C&R_OUT" : AddDataSet.SourceParameter = "T"
        AddDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
    End Function

    ''' <summary>
    ''' Adds the min/max data set Temps over twosub.out and twosub2.out as its dialog does.
    ''' </summary>
    Public Sub AddMinMaxDataSet(ByVal Folder As String)
        tarpSession.tarpMinMaxDataSets.Add("Temps")
        With tarpSession.tarpMinMaxDataSets("Temps")
            .SourceFiles = New String() {Path.Combine(Folder, "twosub.out"), Path.Combine(Folder, "twosub2.out")}
            .SourceFile = .SourceFiles(0)
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
        End With
    End Sub

    ''' <summary>
    ''' Adds the derived data set Diff, twosub.out - twosub2.out, as its dialog does.
    ''' </summary>
    Public Sub AddDerivedDifference(ByVal Folder As String)
        tarpSession.tarpDerivedDataSets.Add("Diff")
        With tarpSession.tarpDerivedDataSets("Diff")
            .SourceFileA = Path.Combine(Folder, "twosub.out") : .SourceFileB = Path.Combine(Folder, "twosub2.out")
            .SourceFile = .SourceFileA : .SourceFormat = "C&R_OUT" : .SourceParameter = "T"
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
        End With
    End Sub

    Public Function ReadOutput(ByVal Folder As String, ByVal FileName As String, ByVal Parameter As String) As tarpSession.tarpDataSetCollection.tarpDataSet
        Dim Result As New tarpSession.tarpDataSetCollection.tarpDataSet
        Result.SourceFile = Path.Combine(Folder, FileName)
        Result.SourceFormat = "C&R_OUT"
        Result.SourceParameter = Parameter
        Result.GetCSVData()
        Return Result
    End Function
End Module

''' <summary>
''' One run of each data job through CreateWorkbook, read back from the saved workbook.
''' </summary>
<Collection("TARP session")>
Public Class DataJobTests
    <Fact>
    Public Sub DataSetSheetHoldsTheSolverValuesAndTheLogTheSession()
        Dim Folder As String = NewRun()
        AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
        Dim Book = MakeWorkbook(Folder)
        Assert.Equal(New Double() {20, 22}, RowValues(Book("Temps"), "PANEL.1", 2))
        Assert.Equal(New Double() {30, 30}, RowValues(Book("Temps"), "PANEL.2", 2))
        Assert.Equal(New Double() {50, 55}, RowValues(Book("Temps"), "BOX.10", 2))
        ' The log, session first, is kept in the workbook's hidden TARP_LOG sheet.
        Dim Log As String = String.Join(vbLf, Book("TARP_LOG").Select(Function(Row) String.Join(" ", Row)))
        Assert.Contains("[DataSet]", Log)
        Assert.Contains("SheetName = Temps", Log)
    End Sub

    ''' <summary>
    ''' With opening on, a finished run opens the saved workbook once in the Excel program set in
    ''' the preferences (here a script that notes each call).
    ''' </summary>
    <Fact>
    Public Sub AFinishedRunOpensTheWorkbookOnce()
        Dim Folder As String = NewRun(), ExcelPath As String = tarpSession.tarpPreference.ExcelPath
        Dim Opened As String = Path.Combine(Folder, "opened")
        File.WriteAllText(Path.Combine(Folder, "excel.sh"), "#!/bin/sh" & vbLf & "printf '%s\n' ""$1"" >> " & Opened & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & Path.Combine(Folder, "excel.sh")).WaitForExit()
        AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
        tarpSession.tarpPreference.ExcelPath = Path.Combine(Folder, "excel.sh")
        tarpSession.NoOpen = False
        Try
            MakeWorkbook(Folder)
        Finally
            tarpSession.tarpPreference.ExcelPath = ExcelPath
            tarpSession.NoOpen = True
        End Try
        ' The program runs on its own, so a second call is given time to arrive.
        Threading.Thread.Sleep(2000)
        Assert.EndsWith("run.xlsx", Assert.Single(File.ReadAllLines(Opened)))
    End Sub

    ''' <summary>
    ''' A run that meets an error (here a plot name longer than the 31 characters Excel allows a
    ''' sheet) ends, once its log is closed, by pointing the user to the log.
    ''' </summary>
    <Fact>
    Public Sub ARunWithAnErrorPointsToItsLog()
        Dim Folder As String = NewRun()
        AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
        tarpSession.tarpPlots.Add("Panel temperatures over the whole orbit")
        tarpSession.tarpPlots(0).SeriesData = {Nothing, Series("Temps", "PANEL.3")}
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        Try
            MakeWorkbook(Folder)
            ' The last message comes from its own thread, so it is waited for.
            Dim Start As Date = Now
            Do While Messages.Count < 2 AndAlso (Now - Start).TotalSeconds < 5
                Windows.Forms.Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
        Finally
            Answer.Stop()
        End Try
        Assert.StartsWith("Error in tarpSession.CreateXLPlots", Messages(0))
        Assert.Equal({"Error encountered during processing." & vbCrLf & "Please check log file: " & tarpGlobals.LogFile}, Messages.Skip(1))
    End Sub

    ''' <summary>
    ''' A compare heat map on data sets, with fewer than the six it asks for and a second model of
    ''' no known type, still gives the data set's sheet.
    ''' </summary>
    <Fact>
    Public Sub ACompareHeatMapOnTooFewDataSetsKeepsTheirSheets()
        Dim Folder As String = NewRun(), Config As String = InstallTemplate(Folder), Model As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "cover", "model.inp")
        Try
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HeatMap.xlsm"), Path.Combine(Folder, "config", "BRIRENEX", "HeatMap.xlsm"))
            AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
            tarpSession.tarpWorkBookProperties.CompareHeatMap = True
            tarpSession.AdditionalFiles.InputFileA = Model : tarpSession.AdditionalFiles.InputFileB = Model
            Dim Book = MakeWorkbookAnswered(Folder)
            Assert.DoesNotContain(Messages, Function(Message) Message.StartsWith("Error in MakeXL"))
            Assert.Equal(New Double() {20, 22}, RowValues(Book("Temps"), "PANEL.1", 2))
        Finally
            tarpSession.tarpWorkBookProperties.CompareHeatMap = False
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
    End Sub

    <Fact>
    Public Sub DerivedDataSetsSubtractAndDifferentiate()
        Dim Folder As String = NewRun()
        AddDerivedDifference(Folder)
        tarpSession.tarpDerivedDataSets.Add("Rate")
        With tarpSession.tarpDerivedDataSets("Rate")
            .DerivedType = "dT/dt" : .SourceFileA = Path.Combine(Folder, "twosub.out")
        End With
        Dim Book = MakeWorkbook(Folder)
        Assert.Equal(New Double() {-4, 1}, RowValues(Book("Diff"), "PANEL.1", 2))
        Assert.Equal(New Double() {5, -4}, RowValues(Book("Diff"), "PANEL.3", 2))
        Assert.Equal(0.2, RowValues(Book("Rate"), "PANEL.1", 2)(1), 5)
        Assert.Equal(0.5, RowValues(Book("Rate"), "BOX.10", 2)(1), 5)
    End Sub

    <Fact>
    Public Sub ParameterRowsAndTheNodeInfoSheetFollowTheGroups()
        Dim Folder As String = NewRun()
        Dim Config As String = InstallTemplate(Folder)
        Try
            AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
            tarpSession.tarpGroups.Add("Panel")
            tarpSession.tarpGroups("Panel").NodesInGroup = New String() {"", "PANEL.1"}
            tarpSession.tarpGroups.Add("Hot", "Panel")
            tarpSession.tarpGroups("Hot").NodesInGroup = New String() {"", "PANEL.3"}
            tarpSession.tarpParameters.Add("Spread", tarpSession.ParameterTypes.Difference)
            tarpSession.tarpParameters("Spread").NodesInParameter = New String() {"", "PANEL.3", "PANEL.1"}
            tarpSession.tarpParameters.Add("Top", tarpSession.ParameterTypes.MaxGroup)
            tarpSession.tarpParameters("Top").NodesInParameter = New String() {"", "Panel"}
            Dim Book = MakeWorkbook(Folder)
            ' The parameter rows come after the group rows; Top takes the largest node of Panel
            ' and the group below it.
            Assert.Equal(New Double() {40, 43}, RowValues(Book("Temps"), "Top", 2))
            Assert.Equal(New Double() {20, 21}, RowValues(Book("Temps"), "Spread", 2))
            Assert.Equal({"Panel", "Hot"}, Book("NodeInfo").First(Function(Row) Row(2) = "PANEL.3").Skip(3).Take(2))
            Assert.Equal("1", Book("NodeInfo").First(Function(Row) Row(2) = "PANEL.3")(9))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
    End Sub

    ''' <summary>
    ''' A single parameter gets its row on data set and derived data set sheets alike.
    ''' </summary>
    <Fact>
    Public Sub ASingleParameterGetsItsRowOnDataSetAndDerivedSheets()
        Dim Folder As String = NewRun()
        Dim Config As String = InstallTemplate(Folder)
        Try
            AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
            AddDerivedDifference(Folder)
            tarpSession.tarpParameters.Add("Spread", tarpSession.ParameterTypes.Difference)
            tarpSession.tarpParameters("Spread").NodesInParameter = New String() {"", "PANEL.3", "PANEL.1"}
            Dim Book = MakeWorkbook(Folder)
            Assert.Equal(New Double() {20, 21}, RowValues(Book("Temps"), "Spread", 2))
            Assert.Equal(New Double() {9, -5}, RowValues(Book("Diff"), "Spread", 2))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
    End Sub

    ''' <summary>
    ''' A node listed twice in its only group stays in that group once.
    ''' </summary>
    <Fact>
    Public Sub ANodeListedTwiceInItsOnlyGroupStaysInIt()
        Dim Folder As String = NewRun()
        Dim Config As String = InstallTemplate(Folder)
        Try
            AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
            tarpSession.tarpGroups.Add("Panel")
            tarpSession.tarpGroups("Panel").NodesInGroup = New String() {"", "PANEL.1", "PANEL.1"}
            Assert.Equal(New Double() {20, 22}, RowValues(MakeWorkbook(Folder)("Temps"), "PANEL", 2))
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
    End Sub

    <Fact>
    Public Sub MinMaxDataSetIsTheEnvelopeOverTheOutputFiles()
        Dim Folder As String = NewRun()
        AddMinMaxDataSet(Folder)
        Dim Book = MakeWorkbook(Folder)
        Assert.Equal(New Double() {22, 24}, RowValues(Book("MaxTemps"), "PANEL.1", 2))
        Assert.Equal(New Double() {20, 21}, RowValues(Book("MinTemps"), "PANEL.1", 2))
        Assert.Equal(New Double() {43, 47}, RowValues(Book("MaxTemps"), "PANEL.3", 2))
    End Sub

    ''' <summary>
    ''' A min/max set over a single output file holds that file's envelope.
    ''' </summary>
    <Fact>
    Public Sub MinMaxDataSetOverOneFileIsItsEnvelope()
        Dim Folder As String = NewRun(), Book As Dictionary(Of String, List(Of String()))
        tarpSession.tarpMinMaxDataSets.Add("Temps")
        With tarpSession.tarpMinMaxDataSets("Temps")
            .SourceFiles = New String() {Path.Combine(Folder, "twosub.out")}
            .SourceFile = .SourceFiles(0)
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
        End With
        Book = MakeWorkbookAnswered(Folder)
        Assert.Equal(New Double() {22}, RowValues(Book("MaxTemps"), "PANEL.1", 1))
        Assert.Equal(New Double() {20}, RowValues(Book("MinTemps"), "PANEL.1", 1))
    End Sub

    ''' <summary>
    ''' Each file is cut to the chosen timesteps, both the files read on the workbook's thread and
    ''' those read on the second one: by a time window, or by a selection of one flag per
    ''' timestep as a session keeps it. A node a file lacks leaves its cell blank.
    ''' </summary>
    <Fact>
    Public Sub MinMaxDataSetKeepsTheChosenTimestepsOfEveryFile()
        Dim Folder As String = NewRun()
        Dim Short2 = File.ReadAllLines(Path.Combine(Folder, "twosub2.out")).Select(Function(Line) If(Line.Contains("T    10="), Line.Substring(0, Line.IndexOf("     T    11")), Line))
        File.WriteAllLines(Path.Combine(Folder, "few.out"), Short2)
        File.WriteAllLines(Path.Combine(Folder, "few2.out"), Short2)
        tarpSession.tarpMinMaxDataSets.Add("Temps")
        With tarpSession.tarpMinMaxDataSets("Temps")
            .SourceFiles = New String() {Path.Combine(Folder, "twosub.out"), Path.Combine(Folder, "few.out"), Path.Combine(Folder, "few2.out")}
            .SourceFile = .SourceFiles(0)
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
            .StartTime = "5"
        End With
        Dim Book = MakeWorkbook(Folder)
        Assert.Equal(New Double() {22, 21, 21}, RowValues(Book("MinTemps"), "PANEL.1", 3))
        Assert.Equal(New String() {"61", "", ""}, Book("MaxTemps").First(Function(Row) Row.Contains("BOX.11")).Skip(7).Take(3))

        Folder = NewRun()
        tarpSession.tarpMinMaxDataSets.Add("Temps")
        With tarpSession.tarpMinMaxDataSets("Temps")
            .SourceFiles = New String() {Path.Combine(Folder, "twosub.out"), Path.Combine(Folder, "twosub2.out")}
            .SourceFile = .SourceFiles(0)
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
            .OutputTimeStepsBool = New Boolean() {False, True}
            .OutputTimeSteps = New String() {"10"}
            .NoOutputTimeSteps = 1
        End With
        Book = MakeWorkbook(Folder)
        Assert.Equal(New Double() {22, 21}, RowValues(Book("MaxTemps"), "PANEL.1", 2))
    End Sub

    ''' <summary>
    ''' A plot series on a node the data set lacks is reported and left out; the series after it
    ''' keep their styles and legend settings, and the plot is made whole.
    ''' </summary>
    <Fact>
    Public Sub APlotLeavesOutASeriesWhoseNodeIsMissing()
        Dim Folder As String = NewRun(), Book As Dictionary(Of String, List(Of String()))
        AddTemps(Folder)
        tarpSession.tarpPlots.Add("Plot1")
        tarpSession.tarpPlots("Plot1").SeriesData = {Nothing, Series("Temps", "PANEL.9"), Series("Temps", "PANEL.3"), Series("Temps", "BOX.10")}
        tarpSession.tarpPlots("Plot1").SeriesData(3).DontShowInLegend = 1
        Book = MakeWorkbookAnswered(Folder)
        Assert.Equal({"DataSet was found, but specified node (PANEL.9) was not found in DataSet (Temps)"}, Messages)
        Assert.Equal({"Temps:PANEL.3", "Temps:BOX.10"}, ChartSeries(Book("Chart: Plot1")).Select(Function(Row) Row(0)))
    End Sub
End Class

''' <summary>
''' The rules the data jobs rest on: format detection, the readers, derived arithmetic and the
''' group and parameter values.
''' </summary>
<Collection("TARP session")>
Public Class DataRuleTests
    <Fact>
    Public Sub FormatIsDetectedFromTheFileBanner()
        Dim Folder As String = NewRun()
        Assert.Equal("C&R_OUT-T", Common.AutoDetermineFormat(Path.Combine(Folder, "twosub.out")))
        File.WriteAllLines(Path.Combine(Folder, "heat.hrt"), {"C ***************** HEATRATE ARRAY DATA *****************"})
        Assert.Equal("TSS-Q", Common.AutoDetermineFormat(Path.Combine(Folder, "heat.hrt")))
        File.WriteAllLines(Path.Combine(Folder, "other.txt"), {"nothing here"})
        Assert.Equal("-", Common.AutoDetermineFormat(Path.Combine(Folder, "other.txt")))
    End Sub

    <Fact>
    Public Sub SolverOutputReadsEachParameterWithConstantAndVaryingNodes()
        Dim Folder As String = NewRun()
        Dim Temps = ReadOutput(Folder, "twosub.out", "T"), Caps = ReadOutput(Folder, "twosub.out", "C"), Conds = ReadOutput(Folder, "twosub.out", "G")
        Assert.Equal(5, Temps.NoNodes)
        Assert.Equal(2, Temps.NoTimesteps)
        Assert.Equal(New String() {"0", "10"}, Temps.TimeSteps.Take(2).ToArray)
        Assert.Equal(43.0F, Temps.GetDataPoint(Temps.GetNodeIndex("PANEL.3"), 1))
        Assert.Equal(30.0F, Temps.GetDataPoint(Temps.GetNodeIndex("PANEL.2"), 1))
        Assert.Contains("PANEL.2", Temps.ConstantNodeList)
        ' Without a steady state row the whole run is the last cycle.
        Assert.Equal(New Integer() {-1, 0, 1}, {Temps.SSIndex, Temps.LastCycleStart, Temps.LastCycleEnd})
        Assert.Equal(5, Caps.ConstantNodeList.Length)
        Assert.Equal(60.0F, Caps.GetDataPoint(Caps.GetNodeIndex("BOX.11"), 1))
        Assert.Equal(0.9F, Conds.GetDataPoint(Conds.GetNodeIndex("PANEL.2"), 1))
        Assert.Equal("L", Conds.NodeTypeList(Array.IndexOf(Conds.NodeList, "BOX.10")))
    End Sub

    ''' <summary>
    ''' The 2D searches given no column look in the first one, a tree search (in a TreeView and in
    ''' an MSTreeView) passes a sibling that shares the first sibling's text, and a search among
    ''' names that share a prefix and end in words takes them in text order: each ends and gives
    ''' what it looks for. A search of a tree without nodes finds nothing, and a group level list
    ''' is not equal to a longer one it starts.
    ''' </summary>
    <Fact>
    Public Sub SearchesWithoutAColumnAndTreesWithRepeatedNamesEnd()
        Dim Names(,) As String = {{"A", "x"}, {"B", "y"}, {"C", "z"}}, Numbers(,) As Integer = {{1, 9}, {2, 8}, {3, 7}}, Tree As New System.Windows.Forms.TreeView, MSTree As New MSTreeView
        Tree.Nodes.Add("A") : Tree.Nodes.Add("B") : Tree.Nodes.Add("A").Nodes.Add("C")
        MSTree.Nodes.Add("A") : MSTree.Nodes.Add("B") : MSTree.Nodes.Add("A").Nodes.Add("C")
        Dim Searches = System.Threading.Tasks.Task.Run(Function() Common.BinarySearch("C", Names) & " " & Common.BinarySearch(2, Numbers) & " " &
                                    Common.GetNodeFromName("C", Tree).FullPath & " " & IsNothing(Common.GetNodeFromName("D", Tree)) & " " &
                                    Common.GetNodeFromName("C", MSTree).FullPath & " " & IsNothing(Common.GetNodeFromName("D", MSTree)) & " " &
                                    Common.BinarySearch("N.B", {"N.A", "N.B", "N.C"}) & " " & IsNothing(Common.GetNodeFromName("C", New System.Windows.Forms.TreeView)) & " " &
                                    IsNothing(Common.GetNodeFromName("C", New MSTreeView)) & " " &
                                    Common.CompareValues("1,2", "1,2,3", "=", CompareOptions.CommaSeparatedHeirarchy) & " " & Common.CompareValues("1,2", "1,2,3", "<>", CompareOptions.CommaSeparatedHeirarchy))
        Assert.True(Searches.Wait(10000))
        Assert.Equal("2 1 A\C True A\C True 1 True True False True", Searches.Result)
    End Sub

    ''' <summary>
    ''' A node list longer than 2,000,000 names is sorted by QuickSortMT, which sorts the left part
    ''' on a second thread: the list is whole and sorted when it returns. Here the largest name
    ''' sits at the pivot, so the second thread gets all but one name.
    ''' </summary>
    <Fact>
    Public Sub TheThreadedNodeSortReturnsTheWholeListSorted()
        NewRun()
        Dim Names(4999) As String
        For i As Integer = 0 To 4998
            Names(If(i < 2500, i, i + 1)) = "PANEL." & CStr((i * 7919) Mod 4999 + 1)
        Next
        Names(2500) = "PANEL.5000"
        Common.QuickSortMT(Names, 0, 4999, True, CompareOptions.LongThenString, "DataTests")
        Assert.Equal(Enumerable.Range(1, 5000).Select(Function(n) "PANEL." & CStr(n)).ToArray, Names)
    End Sub

    ''' <summary>
    ''' An output with a single submodel: each time starts with the submodel the last one ended with.
    ''' </summary>
    <Fact>
    Public Sub ASolverOutputWithOneSubmodelReadsEachTime()
        Dim Folder As String = NewRun(), Output As String = Path.Combine(Folder, "onesub.out")
        Dim Lines As New List(Of String) From {"                     S I N D A / F L U I N T   (hand-made test output)", " TRANSIENT"}
        For Each Time As String() In {({"0.000000", "15", "18", "12"}), ({"100.0000", "16", "20", "13"}), ({"200.0000", "17", "21", "14"})}
            Lines.AddRange({" PROBLEM TIME =  " & Time(0) & "     VS. TIMEND =  200.0000", " SUBMODEL NAME = WALL", " DIFFUSION NODES IN ASCENDING NODE NUMBER ORDER",
                            " T     1=   " & Time(1) & ".00000     T     2=   " & Time(2) & ".00000     T     3=   " & Time(3) & ".00000"})
        Next
        File.WriteAllText(Output, String.Join(vbLf, Lines) & vbLf)
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False), Temps As List(Of String())
        Try
            AddDataSet("Temps", Output)
            Temps = MakeWorkbook(Folder)("Temps")
        Finally
            Answer.Stop()
        End Try
        Assert.Empty(Messages)
        Assert.Equal(New Double() {15, 16, 17}, RowValues(Temps, "WALL.1", 3))
        Assert.Equal(New Double() {18, 20, 21}, RowValues(Temps, "WALL.2", 3))
        Assert.Equal(New Double() {12, 13, 14}, RowValues(Temps, "WALL.3", 3))
    End Sub

    ''' <summary>
    ''' An arithmetic node listed after diffusion nodes of higher numbers: each node keeps
    ''' its own values once the submodel's nodes are sorted, and a node that comes back to its
    ''' first value reads that value again.
    ''' </summary>
    <Fact>
    Public Sub NodesListedOutOfNumberOrderKeepTheirValues()
        Dim Folder As String = NewRun(), Output As String = Path.Combine(Folder, "order.out")
        Dim Lines As New List(Of String) From {" TRANSIENT"}
        For Each Time As String() In {({"0.000000", "15", "18"}), ({"100.0000", "16", "20"}), ({"200.0000", "15", "21"})}
            Lines.AddRange({" PROBLEM TIME =  " & Time(0) & "     VS. TIMEND =  200.0000", " SUBMODEL NAME = WALL", " DIFFUSION NODES IN ASCENDING NODE NUMBER ORDER",
                            " T     5=   " & Time(1) & ".00000     T     6=   " & Time(2) & ".00000", " ARITHMETIC NODES IN ASCENDING NODE NUMBER ORDER", " T     1=   30.00000"})
        Next
        File.WriteAllText(Output, String.Join(vbLf, Lines) & vbLf)
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False), Temps As List(Of String())
        Try
            AddDataSet("Temps", Output)
            Temps = MakeWorkbook(Folder)("Temps")
        Finally
            Answer.Stop()
        End Try
        Assert.Equal(New Double() {30, 30, 30}, RowValues(Temps, "WALL.1", 3))
        Assert.Equal(New Double() {15, 16, 15}, RowValues(Temps, "WALL.5", 3))
        Assert.Equal(New Double() {18, 20, 21}, RowValues(Temps, "WALL.6", 3))
    End Sub

    <Fact>
    Public Sub TablesAndBackloadFilesReadBack()
        Dim Folder As String = NewRun()
        File.WriteAllLines(Path.Combine(Folder, "t.csv"), {"Node,0,10", "A.1,1.5,=2.5", "A.2,3"})
        File.WriteAllLines(Path.Combine(Folder, "t.tr"), {"Time" & vbTab & "A.1" & vbTab & "A.2", "0" & vbTab & "1.5" & vbTab & "3", "10" & vbTab & "2.5" & vbTab & "0"})
        Dim Table As New tarpSession.tarpDataSetCollection.tarpDataSet, Transposed As New tarpSession.tarpDataSetCollection.tarpDataSet
        Table.SourceFile = Path.Combine(Folder, "t.csv") : Table.SourceFormat = "CSV" : Table.SourceParameter = "T"
        Transposed.SourceFile = Path.Combine(Folder, "t.tr") : Transposed.SourceFormat = "TAB_TR" : Transposed.SourceParameter = "T"
        Table.GetCSVData() : Transposed.GetCSVData()
        For Each Read In {Table, Transposed}
            Assert.Equal(New String() {"0", "10"}, Read.TimeSteps)
            Assert.Equal(2.5F, Read.GetDataPoint(Read.GetNodeIndex("A.1"), 1))
            Assert.Equal(0.0F, Read.GetDataPoint(Read.GetNodeIndex("A.2"), 1))
        Next

        ' A backload file as OutputBackload writes it: steady values, the time array, node arrays
        ' and heat rate arrays that are not backloads.
        Dim Lines As New List(Of String)
        Lines.Add("C Backloads generated by TARP")
        Lines.Add(Common.FormatArray(New Object() {"0.0", "10.0", Nothing}, 2, 100, "Backload Time Array"))
        Lines.Add(Common.FormatArray(New Object() {1.25, 2.5}, 2, 101, "Backload Array for Node PANEL.1"))
        Lines.Add(Common.FormatArray(New Object() {7.0, 8.0}, 2, 102, "Heat1 Array for Node PANEL.1"))
        Lines.Add("M     IF(NSOL.LE.1) THEN    $ Steady State Backloads")
        Lines.Add("C Steady State Backloads from Radk File: x.rdk")
        Lines.Add("M       PANEL.Q1 = 3.75")
        Lines.Add("M       BOX.Q10 = 0.5")
        Lines.Add("M     ELSE                  $ Transient Backloads")
        Lines.Add("M       CALL DA11MC(10, TIMEN, A100, A101, 1.0, PANEL.Q1)")
        File.WriteAllLines(Path.Combine(Folder, "run.bl"), Lines)
        Dim Backloads As New tarpSession.tarpDataSetCollection.tarpDataSet
        Backloads.SourceFile = Path.Combine(Folder, "run.bl") : Backloads.SourceFormat = "TARP" : Backloads.SourceParameter = "BL"
        Backloads.GetCSVData()
        Assert.Equal(New String() {"SS", "0.00", "10.00"}, Backloads.TimeSteps)
        Assert.Equal(New Single() {3.75F, 1.25F, 2.5F}, Enumerable.Range(0, 3).Select(Function(t) Backloads.GetDataPoint(Backloads.GetNodeIndex("PANEL.1"), t)).ToArray)
        Assert.Equal(New Single() {0.5F, 0, 0}, Enumerable.Range(0, 3).Select(Function(t) Backloads.GetDataPoint(Backloads.GetNodeIndex("BOX.10"), t)).ToArray)
        Assert.Equal(New Integer() {0, 1, 2}, {Backloads.SSIndex, Backloads.LastCycleStart, Backloads.LastCycleEnd})
    End Sub

    ''' <summary>
    ''' A backload's sink sheet, made as the workbook run makes it, takes each node's weighting from
    ''' the conductor sums of its sink file, also where a comment follows a sum directly (data/radk's
    ''' backload: PANEL.10 0.032, PANEL.20 0.026).
    ''' </summary>
    <Fact>
    Public Sub SinkSheetWeightingsKeepSumsWithACommentRightAfterThem()
        Dim Folder As String = NewRun(), Radk As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "radk"), Sinks As String = Path.Combine(Folder, "case.snk")
        For Each Name In {"model.rdk", "model.out", "heat.csv"}
            File.Copy(Path.Combine(Radk, Name), Path.Combine(Folder, Name))
        Next
        File.WriteAllText(Path.Combine(Folder, "backload.trp"), File.ReadAllText(Path.Combine(Radk, "backload.trp")).Replace("%DIR%", Folder).Replace("%WORK%", Folder))
        tarpGlobals.MainForm.OpenSession(Path.Combine(Folder, "backload.trp"))
        tarpSession.tarpBackloads(0).Calculate()
        tarpSession.tarpBackloads(0).OutputEqSinks()
        File.WriteAllLines(Sinks, File.ReadAllLines(Sinks).Select(Function(Line) If(Line Like "*PANEL.#0,*", Line.TrimEnd & "$ sum", Line)))
        Dim Book = New Microsoft.Office.Interop.Excel.Application().Workbooks.Add()
        tarpGlobals.LogFile = Path.Combine(Folder, "run.log")
        tarpGlobals.LogStream = New Common.StreamWriterPlus(tarpGlobals.LogFile)
        tarpSession.tarpDataSets.Add("Panel_Snk")
        With tarpSession.tarpDataSets("Panel_Snk")
            .SourceFile = Sinks : .SourceParameter = "Sink" : .SourceFormat = "TARP"
            .GetCSVData()
            .WriteDataToExcel(Book, 0, 6, True, True)
            .LocalGroups = tarpSession.tarpGroups.Clone
            .CreateGroupsOnBLSinkDataSetSheetsSinks(Book, tarpSession.tarpDataSets.Count - 1, True, False, Nothing, Nothing, 6)
        End With
        tarpGlobals.LogStream.Close()
        tarpGlobals.LogStream = Nothing
        Assert.Equal({"PANEL.10", "0.032", "PANEL.20", "0.026"}, {3, 4}.SelectMany(Function(Row) {7, 6}.Select(Function(Column) CStr(Book.Worksheets("Panel_Snk").Cells(Row, Column).Value))))
    End Sub

    <Fact>
    Public Sub OutputTimestepSelectionSurvivesARereadAndFiltersTheSheetRows()
        Dim Folder As String = NewRun()
        Dim Temps = ReadOutput(Folder, "twosub.out", "T")
        Temps.OutputTimeStepsBool(0) = False
        Temps.FilterOutput = True
        Temps.FilterCriteria = "BOX.*"
        Temps.LastCycleStart = 1
        Temps.GetCSVData()
        Assert.False(Temps.OutputTimeStepsBool(0))
        Assert.Equal(New Integer() {1, 1}, {Temps.LastCycleStart, Temps.LastCycleEnd})
        Temps.WriteDataToCSVFile(Path.Combine(Folder, "out.csv"))
        ' With a timestep left out the values are written as conversion formulas.
        Assert.Equal(New String() {"Node#,10", "BOX.10,=55 * 1 + 0", "BOX.11,=61 * 1 + 0"}, File.ReadAllLines(Path.Combine(Folder, "out.csv")))
    End Sub

    <Fact>
    Public Sub DerivedArithmeticWorksOnEveryNode()
        Dim Folder As String = NewRun()
        tarpSession.tarpDerivedDataSets.Add("Shift")
        With tarpSession.tarpDerivedDataSets("Shift")
            .DerivedType = "T(t) - T(0)" : .SourceFileA = Path.Combine(Folder, "twosub.out") : .LastCycleStart = 0
            .DeriveData(False, Nothing, Nothing)
            Assert.Equal(New Single() {0, 3}, { .GetDataPoint(.GetNodeIndex("PANEL.3"), 0), .GetDataPoint(.GetNodeIndex("PANEL.3"), 1)})
        End With
        tarpSession.tarpDerivedDataSets.Add("Mean")
        With tarpSession.tarpDerivedDataSets("Mean")
            .DerivedType = "T(t) - T(Avg)" : .SourceFileA = Path.Combine(Folder, "twosub.out")
            .DeriveData(False, Nothing, Nothing)
            Assert.Equal(New Single() {-2.5, 2.5}, { .GetDataPoint(.GetNodeIndex("BOX.10"), 0), .GetDataPoint(.GetNodeIndex("BOX.10"), 1)})
        End With
    End Sub

    <Fact>
    Public Sub GroupsAverageTheirNodesTheNodesBelowAndTheNodesTheirFilterTakes()
        Dim Folder As String = NewRun()
        tarpSession.tarpDataSets.Add("Temps")
        Dim Temps = tarpSession.tarpDataSets("Temps")
        Temps.SourceFile = Path.Combine(Folder, "twosub.out") : Temps.SourceFormat = "C&R_OUT" : Temps.SourceParameter = "T"
        Temps.GetCSVData()
        tarpSession.tarpGroups.Add("Panel")
        tarpSession.tarpGroups("Panel").NodesInGroup = New String() {"", "PANEL.1"}
        tarpSession.tarpGroups.Add("Hot", "Panel")
        tarpSession.tarpGroups("Hot").NodesInGroup = New String() {"", "PANEL.3"}
        tarpSession.tarpGroups.Add("Boxes")
        tarpSession.tarpGroups("Boxes").Filter = "BOX.*"
        tarpGlobals.CurSession.ResolveGroupFilterDefinitions()
        tarpSession.tarpParameters.Add("Spread", tarpSession.ParameterTypes.Difference)
        tarpSession.tarpParameters("Spread").NodesInParameter = New String() {"", "PANEL.3", "PANEL.1"}
        tarpSession.tarpParameters.Add("Top", tarpSession.ParameterTypes.MaxGroup)
        tarpSession.tarpParameters("Top").NodesInParameter = New String() {"", "Panel"}
        Temps.LocalGroups = tarpSession.tarpGroups.Clone
        Temps.LocalParameters = tarpSession.tarpParameters
        Temps.LastCycleStart = 0 : Temps.LastCycleEnd = 1
        Temps.CalculateLocalGroupsAndParameters(False, Nothing, Nothing)
        ' Panel takes levels 0 to 4 (the first with Hot's node too), Hot levels 1 to 4, Boxes 0 to 4.
        Assert.Equal(New String() {"Panel", "Panel", "Panel", "Panel", "Panel", "Hot", "Hot", "Hot", "Hot", "Boxes", "Boxes", "Boxes", "Boxes", "Boxes"}, Temps.LocalGroupList)
        Assert.Equal(New Byte() {0, 1, 2, 3, 4, 1, 2, 3, 4, 0, 1, 2, 3, 4}, Temps.LocalGroupLevel)
        Assert.Equal(New Single() {30, 32.5, 31.25}, {Temps.LocalGroupData(0, 0), Temps.LocalGroupData(0, 1), Temps.LocalGroupData(0, 2)})
        Assert.Equal(20.0F, Temps.LocalGroupData(1, 0))
        Assert.Equal(43.0F, Temps.LocalGroupData(5, 1))
        Assert.Equal(New Single() {55, 58}, {Temps.LocalGroupData(9, 0), Temps.LocalGroupData(9, 1)})
        Assert.Equal(New Single() {20, 21}, {Temps.LocalParameterData(0, 0), Temps.LocalParameterData(0, 1)})
        Assert.Equal(New Single() {40, 43}, {Temps.LocalParameterData(1, 0), Temps.LocalParameterData(1, 1)})

        ' A data set that holds nothing, as COVeR makes one for a block its file lacks, gets the
        ' group lists on the calculation's own thread, without a message.
        Dim Empty As New tarpSession.tarpDataSetCollection.tarpDataSet With {.LocalGroups = tarpSession.tarpGroups.Clone}
        Dim Calc As New Threading.Thread(AddressOf Empty.CalculateLocalGroupsAndParameters) With {.IsBackground = True}
        Calc.Start()
        Assert.True(Calc.Join(10000))
        Assert.Equal(Temps.LocalGroupList, Empty.LocalGroupList)
    End Sub

    ''' <summary>
    ''' A difference of two temperatures converted from C to F takes the scale but not the offset.
    ''' </summary>
    <Fact>
    Public Sub ADifferenceParameterTakesTheUnitScaleButNotTheOffset()
        Dim Folder As String = NewRun(), Temps = ReadOutput(Folder, "twosub.out", "T")
        tarpSession.tarpParameters.Add("Spread", tarpSession.ParameterTypes.Difference)
        tarpSession.tarpParameters("Spread").NodesInParameter = New String() {"", "PANEL.3", "PANEL.1"}
        Temps.LocalParameters = tarpSession.tarpParameters
        Temps.ConvertParam1From = 0 : Temps.ConvertParam1To = 1
        Temps.CalculateLocalGroupsAndParameters(False, Nothing, Nothing)
        Assert.Equal("°F", Temps.ConversionUnits(1, 1))
        Assert.Equal(36.0, Temps.LocalParameterData(0, 0), 3)
        Assert.Equal(37.8, Temps.LocalParameterData(0, 1), 3)
    End Sub

    ''' <summary>
    ''' A run that has nothing to put in a workbook still closes its log, so the next run can
    ''' write the session into it; a min/max set stored without files reads back with one empty
    ''' entry, which opening the session looks at.
    ''' </summary>
    <Fact>
    Public Sub ARunClosesItsLogAndAMinMaxSetWithoutFilesReadsBack()
        Dim Folder As String = NewRun()
        tarpSession.AdditionalFiles.ExcelOutputFile = "run.xlsx"
        tarpGlobals.CurSession.CreateWorkbook()
        Assert.Null(tarpGlobals.LogStream)

        File.WriteAllLines(Path.Combine(Folder, "minmax.trp"), {"  SourceFiles=", "  SheetName = Temps", ""})
        Dim Reader As New tarpSession.StreamReaderPlus(Path.Combine(Folder, "minmax.trp"))
        Dim MinMax As New tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet
        MinMax.ReadFromSession(Reader)
        Reader.Close()
        Assert.Equal(New String() {Nothing}, MinMax.SourceFiles)
    End Sub
End Class

''' <summary>
''' The user data set job on the small model in data/cover (model.out at times 0 and 50, model.inp
''' with its INSERTed model.rdk): rows set in the data set's dialog as the main window opens it,
''' the heat flows calculated through COVeR's data object and read back from the workbook.
''' Calculate lies behind the licence check, which the job test passes for its own run only.
''' </summary>
<Collection("TARP session")>
Public Class UserDataSetTests
    ''' <summary>
    ''' Radiation from a to b over G with the dialog's Sigma and the offset for Celsius.
    ''' </summary>
    Private Shared Function Rad(ByVal G As Double, ByVal Ta As Double, ByVal Tb As Double) As Double
        Return 0.0000000567 * G * ((Ta + 273.15) ^ 4 - (Tb + 273.15) ^ 4)
    End Function

    ''' <summary>
    ''' The sheet of a user data set whose dialog was given the model and these rows, in a session
    ''' whose groups PANELS and BOXES hold the panel and box nodes (PANELS' subgroup HOT holds
    ''' PANEL.20), or Nothing when the run made none; the messages are in Messages.
    ''' </summary>
    Private Shared Function UserDataSetSheet(ByVal Rows() As String) As List(Of String())
        Dim Folder As String = NewRun(), Model As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "cover")
        tarpSession.SessionFilename = Path.Combine(Folder, "flows.trp")
        tarpSession.tarpGroups.Add("PANELS")
        tarpSession.tarpGroups("PANELS").NodesInGroup = New String() {"", "PANEL.10", "PANEL.20"}
        tarpSession.tarpGroups.Add("BOXES")
        tarpSession.tarpGroups("BOXES").NodesInGroup = New String() {"", "BOX.10", "BOX.20"}
        tarpSession.tarpGroups.Add("HOT", "PANELS")
        tarpSession.tarpGroups("HOT").NodesInGroup = New String() {"", "PANEL.20"}
        Dim DataSet = tarpSession.tarpUserDataSets(tarpGlobals.MainForm.AddItem("UserDataSets"))
        Dim Dialog As System.Windows.Forms.Form = Activator.CreateInstance(GetType(tarpMain).Assembly.GetType("TARP.tarpUserDataSet_Properties"), DataSet, tarpSession.tarpPreferences)
        Dim Ctl = Function(Name As String) Dialog.Controls.Find(Name, True)(0)
        Dialog.Show()
        Ctl("OutputFile").Text = Path.Combine(Model, "model.out")
        Ctl("InputFile").Text = Path.Combine(Model, "model.inp")
        For Each Row As String In Rows
            Ctl("UserInput").Text = Row
            CType(Ctl("AddToListUser"), System.Windows.Forms.Button).PerformClick()
        Next
        Dialog.Close()
        Dim Book As Dictionary(Of String, List(Of String()))
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Form) False)
        tarpGlobals.ValidLicense = True
        Try
            Book = MakeWorkbook(Folder)
            AwaitAFailedRunsLastMessage()
        Finally
            tarpGlobals.ValidLicense = False
            Answer.Stop()
        End Try
        Return If(Book.ContainsKey(DataSet.SheetName), Book(DataSet.SheetName), Nothing)
    End Function

    ''' <summary>
    ''' After a run that met an error, waits for its last message, which comes from its own thread.
    ''' </summary>
    Private Shared Sub AwaitAFailedRunsLastMessage()
        Dim Start As Date = Now
        Do While tarpGlobals.ErrorEncountered AndAlso Not Messages.Any(Function(M) M.StartsWith("Error encountered")) AndAlso (Now - Start).TotalSeconds < 5
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    <Fact>
    Public Sub UserDataSetSheetHoldsTheHeatFlowsBetweenNodesSubmodelsAndGroups()
        Dim Sheet = UserDataSetSheet({"NOD:HFL(BOX.10|PANEL.10)", "NOD:HFR(BOX.10|PANEL.10)", "SUB:HFL(PANEL|BOX)", "GRP:HF(PANELS|BOXES)"})
        Assert.Empty(Messages)

        ' Node and group flows are into I from J: G(Tj - Ti) over BOX.2 (G 0.25), Rad over the radk
        ' conductors 1001 (PANEL.10-BOX.10, 0.002) and 1003 (PANEL.20-BOX.20, 0.001). Submodel
        ' flows are written out of I.
        Dim Expected As New Dictionary(Of String, Double()) From {
            {"NOD:HFL(BOX.10|PANEL.10)", {0.25 * (20 - 30), 0.25 * (22 - 31)}},
            {"NOD:HFR(BOX.10|PANEL.10)", {Rad(0.002, 20, 30), Rad(0.002, 22, 31)}},
            {"SUB:HFL(PANEL|BOX)", {0.25 * (20 - 30), 0.25 * (22 - 31)}},
            {"GRP:HF(PANELS|BOXES)", {0.25 * (30 - 20) + Rad(0.002, 30, 20) + Rad(0.001, 35, 25), 0.25 * (31 - 22) + Rad(0.002, 31, 22) + Rad(0.001, 36, 27)}}}
        For Each Row In Expected
            Dim Values As Double() = RowValues(Sheet, Row.Key, 2)
            Assert.Equal(Row.Value(0), Values(0), 5)
            Assert.Equal(Row.Value(1), Values(1), 5)
        Next
        ' The session's tree is joined again after the calculation.
        Assert.NotNull(tarpSession.TreeView)
    End Sub

    ''' <summary>
    ''' TMIN rows give each group's lowest temperature, the last group's too (its MinBOXES is the
    ''' last parameter): PANELS 20 and 22, BOXES 30 and 31, with no message.
    ''' </summary>
    <Fact>
    Public Sub UserDataSetMinimaReachTheLastGroup()
        Dim Sheet = UserDataSetSheet({"GRP:TMIN(PANELS)", "GRP:TMIN(BOXES)"})
        Assert.Empty(Messages)
        Assert.Equal(New Double() {20, 22}, RowValues(Sheet, "GRP:TMIN(PANELS)", 2))
        Assert.Equal(New Double() {30, 31}, RowValues(Sheet, "GRP:TMIN(BOXES)", 2))
    End Sub

    ''' <summary>
    ''' Each row is read at its own group level: PANELS after a row on its subgroup HOT (which
    ''' holds PANEL.20), and after a row whose "|" named HOT, gives the whole group, not the part
    ''' outside HOT (PANEL.10 alone), with no message.
    ''' </summary>
    <Fact>
    Public Sub UserDataSetRowsTakeTheirOwnGroupLevel()
        Dim Sheet = UserDataSetSheet({"GRP:TEMP(HOT)", "GRP:TEMP(PANELS)", "GRP:HF(BOXES|HOT)", "GRP:HEAT(PANELS)"})
        Assert.Empty(Messages)
        Assert.Equal(New Double() {25, 27}, RowValues(Sheet, "GRP:TEMP(HOT)", 2))
        Assert.Equal(New Double() {22.5, 24.5}, RowValues(Sheet, "GRP:TEMP(PANELS)", 2))
        Assert.Equal(New Double() {9, 10}, RowValues(Sheet, "GRP:HEAT(PANELS)", 2))
    End Sub

    ''' <summary>
    ''' Rows of one kind alone give their values with no message: heats (PANEL.10 5 and 6,
    ''' PANELS 9 and 10), and the conductances between their nodes (BOX.2 0.25 and the radk
    ''' conductor 1001 0.002).
    ''' </summary>
    <Fact>
    Public Sub UserDataSetRowsOfOneKindAloneGiveTheirValues()
        Dim Sheet = UserDataSetSheet({"NOD:HEAT(PANEL.10)", "GRP:HEAT(PANELS)"})
        Assert.Empty(Messages)
        Assert.Equal(New Double() {5, 6}, RowValues(Sheet, "NOD:HEAT(PANEL.10)", 2))
        Assert.Equal(New Double() {9, 10}, RowValues(Sheet, "GRP:HEAT(PANELS)", 2))

        Sheet = UserDataSetSheet({"NOD:GL(BOX.10|PANEL.10)", "NOD:GR(BOX.10|PANEL.10)"})
        Assert.Empty(Messages)
        Assert.Equal(New Double() {0.25, 0.25}, RowValues(Sheet, "NOD:GL(BOX.10|PANEL.10)", 2))
        Assert.Equal(New Double() {0.002, 0.002}, RowValues(Sheet, "NOD:GR(BOX.10|PANEL.10)", 2))
    End Sub

    ''' <summary>
    ''' A row whose variable is not in the list is named in a message and filled as a node that is
    ''' not found, while the other rows keep their values. A row without its parenthesis ends the
    ''' calculation with a message (the run then fails on the empty set), and the session's tree is
    ''' joined again.
    ''' </summary>
    <Fact>
    Public Sub UserDataSetRowsThatCannotBeReadAreReported()
        Dim Sheet = UserDataSetSheet({"NOD:TEMP(PANEL.10)", "NOD:TMP(PANEL.10)"})
        Assert.Equal({"Variable in NOD:TMP(PANEL.10) not found"}, Messages)
        Assert.Equal(New Double() {20, 22}, RowValues(Sheet, "NOD:TEMP(PANEL.10)", 2))
        Assert.Equal(New Double() {9.9999E+36, 9.9999E+36}, RowValues(Sheet, "NOD:TMP(PANEL.10)", 2))

        UserDataSetSheet({"NOD:TEMP PANEL.10"})
        Assert.StartsWith("Error in UserDataSet.Calculate method", Messages(0))
        Assert.NotNull(tarpSession.TreeView)
    End Sub

    ''' <summary>
    ''' A new user data set leaves the session's data sets and heat maps alone, and is written to
    ''' the session before its dialog has given it rows, with the dialog's radiation constants.
    ''' </summary>
    <Fact>
    Public Sub ANewUserDataSetKeepsTheSessionAndIsWrittenWithoutRows()
        Dim Folder As String = NewRun()
        AddDataSet("Temps", Path.Combine(Folder, "twosub.out"))
        Dim DataSet = tarpSession.tarpUserDataSets(tarpGlobals.MainForm.AddItem("UserDataSets"))
        Assert.Equal(1, tarpSession.tarpDataSets.Count)
        Assert.Equal(0, tarpSession.tarpBinaryHeatmaps.Count)
        Dim Text As New MemoryStream, Writer As New StreamWriter(Text)
        DataSet.WriteToSession(Writer)
        Writer.Flush()
        Dim Written As String = System.Text.Encoding.UTF8.GetString(Text.ToArray)
        Assert.Contains("Sigma = 5.67E-8", Written)
        Assert.Contains("Toffset = 273.15", Written)
        Assert.DoesNotContain("UserRow", Written)
    End Sub

    ''' <summary>
    ''' A user data set read from a session file as TARP writes it, with no heat or radk file, gives
    ''' its flows in Make Workbook with no message. The rig (data/userflows): WALL.1-WALL.2 G 0.8,
    ''' WALL.2-RACK.5 G 0.3, radk WALL.1-RACK.5 0.005, times 0, 100 and 200. With its output file
    ''' gone, the next run says so first and gives no sheet, not the last run's flows.
    ''' </summary>
    <Fact>
    Public Sub AUserDataSetReadFromASessionWithoutAHeatFileGivesItsFlows()
        Dim Folder As String = NewRun(), Book, Again As Dictionary(Of String, List(Of String())), First As List(Of String)
        For Each Name As String In {"rig.out", "rig.inp", "rig.rdk"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "userflows", Name), Path.Combine(Folder, Name))
        Next
        File.WriteAllText(Path.Combine(Folder, "rig.trp"), String.Join(vbLf, {"[UserDataSet]", "  OutputFile = " & Path.Combine(Folder, "rig.out"), "  InputFile = " & Path.Combine(Folder, "rig.inp"), "  EnvHeatFile = ", "  RadkFile = ", "  Format = C&R_OUT", "  SheetName = Flows", "  Sigma = 5.67E-8", "  Toffset = 273.15", "  Output Timesteps = ", "  UserRow = NOD:HFL(WALL.1|WALL.2)", "  UserRow = NOD:HFR(WALL.1|RACK.5)", "  UserRow = SUB:HFL(WALL|RACK)", ""}))
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        tarpGlobals.ValidLicense = True
        Try
            tarpGlobals.MainForm.OpenSession(Path.Combine(Folder, "rig.trp"))
            Book = MakeWorkbook(Folder)
            First = Messages.ToList
            File.Delete(Path.Combine(Folder, "rig.out")) : File.Delete(Path.Combine(Folder, "run.xlsx"))
            Again = MakeWorkbook(Folder)
            AwaitAFailedRunsLastMessage()
        Finally
            tarpGlobals.ValidLicense = False
            Answer.Stop()
        End Try
        Assert.Empty(First)
        Assert.Equal("Source File not specified for UserDataSet...exiting", Messages(0))
        Assert.False(Again.ContainsKey("Flows"))
        Assert.NotNull(tarpSession.TreeView)
        Assert.Equal(New Double() {2.4, 3.2, 3.2}, RowValues(Book("Flows"), "NOD:HFL(WALL.1|WALL.2)", 3).Select(Function(V) Math.Round(V, 4)))
        Assert.Equal(New Double() {0.7718, 0.8148, 0.7519}, RowValues(Book("Flows"), "NOD:HFR(WALL.1|RACK.5)", 3).Select(Function(V) Math.Round(V, 4)))
        Assert.Equal(New Double() {-6.6, -6.6, -6}, RowValues(Book("Flows"), "SUB:HFL(WALL|RACK)", 3).Select(Function(V) Math.Round(V, 4)))
    End Sub
End Class

''' <summary>
''' A session saved and opened again by the main window, which reads its data sets again with the
''' window's progress bar, as Make Workbook then does. A message box on opening is closed and kept.
''' </summary>
<Collection("TARP session")>
Public Class DataSessionTests
    Private Shared Sub Reopen(ByVal Folder As String)
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        tarpSession.AdditionalFiles.ExcelOutputFile = Path.Combine(Folder, "run.xlsx")
        Try
            tarpGlobals.MainForm.SaveSession(Path.Combine(Folder, "run.trp"))
            tarpGlobals.MainForm.OpenSession(Path.Combine(Folder, "run.trp"))
        Finally
            Answer.Stop()
        End Try
        Assert.Empty(Messages)
    End Sub

    ''' <summary>
    ''' A solver output written here, with LF line ends: one node a line, so the lines are short.
    ''' </summary>
    <Fact>
    Public Sub ADataSetOnAnLFSolverOutputReadsWithTheProgressBar()
        Dim Folder As String = NewRun(), Output As String = Path.Combine(Folder, "lf.out")
        File.WriteAllText(Output, String.Join(vbLf, {" TRANSIENT", " PROBLEM TIME =  0.000000     VS. TIMEND =  10.00000", " SUBMODEL NAME = PANEL", " DIFFUSION NODES IN ASCENDING NODE NUMBER ORDER"}.Concat(Enumerable.Range(1, 40).Select(Function(n) " T" & n.ToString.PadLeft(6) & "=   " & n & ".5"))) & vbLf)
        AddDataSet("Temps", Output)
        Reopen(Folder)
        Assert.Equal(40, tarpSession.tarpDataSets("Temps").NoNodes)
        Assert.Equal(New Double() {40.5}, RowValues(MakeWorkbook(Folder)("Temps"), "PANEL.40", 1))
    End Sub

    ''' <summary>
    ''' A data set on a file in a folder named after the solver reopens on that file.
    ''' </summary>
    <Fact>
    Public Sub ADataSetInASolverNamedFolderReopensOnItsFile()
        Dim Folder As String = NewRun(), Solver As String = Path.Combine(Folder, "SINDA85")
        Directory.CreateDirectory(Solver)
        File.Move(Path.Combine(Folder, "twosub.out"), Path.Combine(Solver, "twosub.out"))
        AddDataSet("Temps", Path.Combine(Solver, "twosub.out"))
        Reopen(Folder)
        Assert.Equal(5, tarpSession.tarpDataSets("Temps").NoNodes)
    End Sub

    ''' <summary>
    ''' A plot title that ends in "=" reopens whole.
    ''' </summary>
    <Fact>
    Public Sub PlotTitlesEndingInAnEqualsSignReopen()
        Dim Folder As String = NewRun()
        tarpSession.tarpPlots.Add("Plot")
        tarpSession.tarpPlots("Plot").Title = "Temperature at t="
        tarpSession.tarpDynamicPlots.Add("Dyn")
        tarpSession.tarpDynamicPlots("Dyn").Title = "Heat at t="
        Reopen(Folder)
        Assert.Equal("Temperature at t=", tarpSession.tarpPlots("Plot").Title)
        Assert.Equal("Heat at t=", tarpSession.tarpDynamicPlots("Dyn").Title)
    End Sub

    <Fact>
    Public Sub AMinMaxDataSetReopensWithItsFiles()
        Dim Folder As String = NewRun()
        AddMinMaxDataSet(Folder)
        Reopen(Folder)
        Assert.Equal(5, tarpSession.tarpMinMaxDataSets("Temps").NoNodes)
        Assert.Equal(New Double() {22, 24}, RowValues(MakeWorkbook(Folder)("MaxTemps"), "PANEL.1", 2))
    End Sub

    ''' <summary>
    ''' A session whose only group chain runs five levels deep opens whole: the plot after the
    ''' groups is found in the session tree.
    ''' </summary>
    <Fact>
    Public Sub ASessionWithGroupsFiveLevelsDeepOpensWhole()
        Dim Folder As String = NewRun(), Lines As New List(Of String)
        For Each Pair As String() In {({"A", "Root"}), ({"B", "A"}), ({"C", "B"}), ({"D", "C"}), ({"E", "D"})}
            Lines.AddRange({"[Group]", "  GroupName=" & Pair(0), "  ParentName=" & Pair(1), "  Nodes=", ""})
        Next
        File.WriteAllLines(Path.Combine(Folder, "deep.trp"), Lines.Concat({"[Plot]", "  SheetName = Deep", ""}))
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        Try
            tarpGlobals.MainForm.OpenSession(Path.Combine(Folder, "deep.trp"))
        Finally
            Answer.Stop()
        End Try
        Assert.Empty(Messages)
        Assert.Equal({"Deep"}, tarpSession.tarpPlots.Cast(Of tarpSession.tarpPlotCollection.tarpPlot).Select(Function(Plot) Plot.SheetName))
    End Sub
End Class
