Imports System.IO
Imports TARP

''' <summary>
''' Shared steps of the sheet writer tests: a temperature data set on the hand-made solver output
''' (data/data/twosub.out) as its dialog leaves it, the workbook run as Make Workbook starts it,
''' and the workbook the Excel stand-in saved, read back by sheet ("Chart: Name" for chart sheets).
''' </summary>
Public Module SheetsTestRun
    ''' <summary>
    ''' The dialog reads the file's nodes and time steps and keeps the chosen last cycle (both time
    ''' steps here).
    ''' </summary>
    Public Function AddTemps(ByVal Folder As String) As tarpSession.tarpDataSetCollection.tarpDataSet
        tarpSession.tarpDataSets.Add("Temps")
        With tarpSession.tarpDataSets("Temps")
            .SourceFile = Path.Combine(Folder, "twosub.out") : .SourceFormat = "C&R_OUT" : .SourceParameter = "T"
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
            .LastCycleStart = 0 : .LastCycleEnd = 1
        End With
        Return tarpSession.tarpDataSets("Temps")
    End Function

    Public Function Series(ByVal Sheet As String, ByVal Node As String, Optional ByVal Location As Byte = 0) As tarpSession.tarpPlotCollection.tarpPlotSeries
        Return New tarpSession.tarpPlotCollection.tarpPlotSeries With {.SourceSheetName = Sheet, .NodeNo = Node, .PrimaryAxis = True, .ChartLocation = Location}
    End Function

    ''' <summary>
    ''' Group and parameter runs open the TARP.xlsm template installed in the application data
    ''' folder; a one-sheet workbook stands for it in a scratch one. Returns the setting to restore.
    ''' </summary>
    Public Function InstallTemplate(ByVal Folder As String) As String
        Dim Config As String = Environment.GetEnvironmentVariable("XDG_CONFIG_HOME")
        Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(Folder, "config"))
        Directory.CreateDirectory(Path.Combine(Folder, "config", "BRIRENEX"))
        File.WriteAllLines(Path.Combine(Folder, "config", "BRIRENEX", "TARP.xlsm"), {"[Sheet1]"})
        Return Config
    End Function

    ''' <summary>The saved text of the cell at Row, Col (both from 1); "" when empty.</summary>
    Public Function Cell(ByVal Sheet As List(Of String()), ByVal Row As Integer, ByVal Col As Integer) As String
        If Row > Sheet.Count OrElse Col > Sheet(Row - 1).Length Then Return ""
        Return Sheet(Row - 1)(Col - 1)
    End Function

    ''' <summary>The row (from 1) of the first cell holding Text.</summary>
    Public Function RowOf(ByVal Sheet As List(Of String()), ByVal Text As String) As Integer
        For r As Integer = 0 To Sheet.Count - 1
            If Array.IndexOf(Sheet(r), Text) <> -1 Then Return r + 1
        Next
        Throw New Xunit.Sdk.XunitException(Text & " not found in sheet")
    End Function

    ''' <summary>The column (from 1) of Text in the data set sheet's header row 2.</summary>
    Public Function ColOf(ByVal Sheet As List(Of String()), ByVal Text As String) As Integer
        Return Array.IndexOf(Sheet(1), Text) + 1
    End Function

    ''' <summary>A column of rows FirstRow to LastRow on a sheet, as formulas refer to it ("'Temps'!$G$3:$G$9").</summary>
    Public Function Column(ByVal Sheet As String, ByVal Col As Integer, ByVal FirstRow As Integer, ByVal LastRow As Integer) As String
        Dim Letter As String = ChrW(AscW("A"c) + Col - 1)
        Return "'" & Sheet & "'!$" & Letter & "$" & FirstRow & ":$" & Letter & "$" & LastRow
    End Function

    ''' <summary>The Series lines of a chart: name, x values, values.</summary>
    Public Function ChartSeries(ByVal Chart As List(Of String())) As String()()
        Return Chart.Where(Function(Row) Row(0) = "Series").Select(Function(Row) Row.Skip(1).ToArray).ToArray
    End Function

    ''' <summary>The R1C1 reference to columns From:To of Row on a sheet, as the writers build it.</summary>
    Public Function Ref(ByVal Sheet As String, ByVal Row As Integer, ByVal FromCol As Integer, ByVal ToCol As Integer) As String
        Return "='" & Sheet & "'!R" & Row & "C" & FromCol & ":R" & Row & "C" & ToCol
    End Function
End Module

''' <summary>
''' One run of each sheet writer job through CreateWorkbook, read back from the saved workbook.
''' </summary>
<Collection("TARP session")>
Public Class SheetJobTests
    <Fact>
    Public Sub PlotSeriesReadTheirNodeRowsOverTheLastCycle()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpPlots.Add("Plot1")
        tarpSession.tarpPlots("Plot1").Title = "Panel and box"
        tarpSession.tarpPlots("Plot1").SeriesData = {Nothing, Series("Temps", "PANEL.3"), Series("Temps", "BOX.10")}
        tarpSession.tarpPlots("Plot1").SeriesData(2).PrimaryAxis = False
        tarpSession.tarpPlots("Plot1").SeriesData(2).LabelText = "Box"
        Dim Book = MakeWorkbook(Folder), Temps = Book("Temps")
        Dim T0 As Integer = ColOf(Temps, "0"), T1 As Integer = ColOf(Temps, "10")
        Assert.Equal({"Panel and box"}, Book("Chart: Plot1").Where(Function(Row) Row(0) = "Title").Select(Function(Row) Row(1)))
        Assert.Equal({"Temps:PANEL.3", Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "PANEL.3"), T0, T1)}, ChartSeries(Book("Chart: Plot1"))(0))
        Assert.Equal({"Box", Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "BOX.10"), T0, T1)}, ChartSeries(Book("Chart: Plot1"))(1))
        Assert.Equal("43", Cell(Temps, RowOf(Temps, "PANEL.3"), T1))
    End Sub

    <Fact>
    Public Sub TableColumnsLookUpTheChosenStatisticOfEachNode()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpTables.Add("Table1")
        With tarpSession.tarpTables("Table1")
            .NodeNos = {"", "PANEL.1", "BOX.10"}
            .Parameters = {"", "Max", "Min"}
            .SourceSheets = {"", "Temps", "Temps"}
            .Conditional1 = {"", "", ""} : .Conditional2 = {"", "", ""} : .Conditional3 = {"", "", ""}
        End With
        Dim Book = MakeWorkbook(Folder), Temps = Book("Temps"), Table = Book("Table1")
        Dim NodeCol As Integer = ColOf(Temps, "Node#"), MaxCol As Integer = ColOf(Temps, "Max"), MinCol As Integer = ColOf(Temps, "Min")
        ' Equal sheet names over neighbouring columns are merged, so only the first keeps its text.
        Assert.Equal({"Sheet: ", "Temps", ""}, {Cell(Table, 1, 1), Cell(Table, 1, 2), Cell(Table, 1, 3)})
        Assert.Equal({"Parameter: ", "Max", "Min"}, Table(1).Take(3))
        Assert.Equal({"PANEL.1", "BOX.10"}, {Cell(Table, 4, 1), Cell(Table, 5, 1)})
        ' Each column sums the value column of rows whose node column holds the row's node.
        Assert.StartsWith("=(SUMIF(" & Column("Temps", NodeCol, 3, 431072) & ",", Cell(Table, 4, 2))
        Assert.EndsWith("," & Column("Temps", MaxCol, 3, 431072) & "))", Cell(Table, 4, 2))
        Assert.EndsWith("," & Column("Temps", MinCol, 3, 431072) & "))", Cell(Table, 4, 3))
        ' The Max column takes a node's "Max" key where the sheet holds one, as the Min column its "Min" key.
        Assert.Contains("""Max"" & TRIM($A4))<>0),""Max"" & TRIM($A4)", Cell(Table, 4, 2))
        Assert.Contains("""Min"" & TRIM($A4))<>0),""Min"" & TRIM($A4)", Cell(Table, 4, 3))
    End Sub

    <Fact>
    Public Sub GraphicalTableBarsSpanTheNodesMinimumToMaximum()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpGraphicalTables.Add("Ranges")
        With tarpSession.tarpGraphicalTables("Ranges")
            .Title = "Temperature ranges"
            .NodeNos = {"", "PANEL.1", "BOX.10"}
            .MinSheets = {"", "Temps"} : .MaxSheets = {"", "Temps"}
        End With
        Dim Book = MakeWorkbook(Folder), Temps = Book("Temps"), Data = Book("GraphicalTableData")
        Assert.Equal({"PANEL.1", "BOX.10"}, {Cell(Data, 2, 2), Cell(Data, 3, 2)})
        Assert.Equal({"Minimum Temperature", "Maximum Temperature"}, {Cell(Data, 1, 5), Cell(Data, 1, 6)})
        Assert.StartsWith("=MIN(SUMIF(" & Column("Temps", ColOf(Temps, "Node#"), 3, 431072), Cell(Data, 2, 5))
        Assert.EndsWith(Column("Temps", ColOf(Temps, "Min"), 3, 431072) & "))", Cell(Data, 2, 5))
        Assert.EndsWith(Column("Temps", ColOf(Temps, "Max"), 3, 213072) & "))", Cell(Data, 2, 6))
        ' Sixteen stacked bars from columns N to AC; the first takes column A's descriptions as
        ' its categories.
        Dim Bars = ChartSeries(Book("Chart: Ranges"))
        Assert.Equal(16, Bars.Length)
        Assert.Equal({"='GraphicalTableData'!$A$2:$A$3", "='GraphicalTableData'!$N$2:$N$3"}, Bars(0).Skip(1))
        Assert.Equal("='GraphicalTableData'!$AC$2:$AC$3", Bars(15)(2))
    End Sub

    <Fact>
    Public Sub StripChartStacksOneChartPerLocation()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpStripCharts.Add("Strips")
        tarpSession.tarpStripCharts("Strips").Title = "Panel over box"
        tarpSession.tarpStripCharts("Strips").SeriesData = {Nothing, Series("Temps", "PANEL.3", 1), Series("Temps", "BOX.10", 2), Series("Temps", "BOX.11", 2)}
        Dim Book = MakeWorkbook(Folder), Temps = Book("Temps")
        Dim T0 As Integer = ColOf(Temps, "0"), T1 As Integer = ColOf(Temps, "10")
        Assert.Equal("Panel over box", Cell(Book("Strips"), 1, 1))
        Dim Charts = Book.Keys.Where(Function(Name) Name.StartsWith("ChartObject: ") AndAlso Name.EndsWith(" on Strips")).ToArray
        Assert.Equal(2, Charts.Length)
        Assert.Equal({"Temps:PANEL.3", Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "PANEL.3"), T0, T1)}, ChartSeries(Book(Charts(0))).Single)
        ' Both series of the second location stay on its chart.
        Dim Boxes = ChartSeries(Book(Charts(1)))
        Assert.Equal(2, Boxes.Length)
        Assert.Equal({"Temps:BOX.10", Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "BOX.10"), T0, T1)}, Boxes(0))
        Assert.Equal({"Temps:BOX.11", Ref("Temps", 2, T0, T1), Ref("Temps", RowOf(Temps, "BOX.11"), T0, T1)}, Boxes(1))
    End Sub

    ''' <summary>A strip chart series on a node the data set lacks is reported and left out.</summary>
    <Fact>
    Public Sub StripChartReportsASeriesWhoseNodeIsMissing()
        Dim Folder As String = NewRun(), Book As Dictionary(Of String, List(Of String()))
        AddTemps(Folder)
        tarpSession.tarpStripCharts.Add("Strips")
        tarpSession.tarpStripCharts("Strips").SeriesData = {Nothing, Series("Temps", "PANEL.9", 1), Series("Temps", "PANEL.3", 1)}
        Book = MakeWorkbookAnswered(Folder)
        Assert.Equal({"DataSet was found, but specified node (PANEL.9) was not found in DataSet (Temps)"}, Messages)
        Dim Chart = Book.Keys.First(Function(Name) Name.StartsWith("ChartObject: ") AndAlso Name.EndsWith(" on Strips"))
        Assert.Equal({"Temps:PANEL.3"}, ChartSeries(Book(Chart)).Select(Function(Row) Row(0)))
    End Sub

    ''' <summary>
    ''' Two data sets in seconds shown in minutes: the strip chart's and the plot's time axes run
    ''' one step past the longer one's 10 min, though the shorter one's 300 s exceeds 10 before it
    ''' is converted.
    ''' </summary>
    <Fact>
    Public Sub StripChartTimeAxisSpansEveryDataSetInShownUnits()
        Dim Folder As String = NewRun()
        For Each Name As String In {"Long", "Short"}
            File.WriteAllLines(Path.Combine(Folder, Name & ".csv"), {"Node,0," & If(Name = "Long", "600", "300"), "N.1,20,22"})
            tarpSession.tarpDataSets.Add(Name)
            With tarpSession.tarpDataSets(Name)
                .SourceFile = Path.Combine(Folder, Name & ".csv") : .SourceFormat = "CSV" : .SourceParameter = "T" : .ConvertTimeTo = 1
                .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
                .LastCycleStart = 0 : .LastCycleEnd = 1
            End With
        Next
        tarpSession.tarpStripCharts.Add("Strips")
        tarpSession.tarpStripCharts("Strips").SeriesData = {Nothing, Series("Long", "N.1", 1), Series("Short", "N.1", 1)}
        tarpSession.tarpPlots.Add("Plot")
        tarpSession.tarpPlots("Plot").SeriesData = {Nothing, Series("Long", "N.1"), Series("Short", "N.1")}
        MakeWorkbook(Folder)
        ' The axis limits are not in the saved text, so the sheet is made once more in a new book.
        tarpSession.xlApp = New Microsoft.Office.Interop.Excel.Application
        Dim Book = tarpSession.xlApp.Workbooks.Add()
        tarpGlobals.LogStream = New Common.StreamWriterPlus(Path.Combine(Folder, "strips.log"))
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        Try
            tarpGlobals.CurSession.CreateXLStripCharts(Book)
            tarpGlobals.CurSession.CreateXLPlots(Book)
        Finally
            Answer.Stop()
            tarpGlobals.LogStream.Close()
            tarpGlobals.LogStream = Nothing
            tarpSession.xlApp = Nothing
        End Try
        ' The stand-in keeps a sheet's embedded charts out of its public members.
        Dim Axis = Member(Member(Book.Worksheets("Strips"), "ChartObjects"), "Items")(0).Chart.Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory)
        Assert.Empty(Messages)
        Assert.Equal("11.00000", CStr(Axis.MaximumScale))
        Assert.Equal("11.00000", CStr(Book.Charts("Plot").Axes(Microsoft.Office.Interop.Excel.XlAxisType.xlCategory).MaximumScale))
    End Sub

    <Fact>
    Public Sub DynamicPlotDrawsWhatItsDataSheetLooksUp()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpDynamicPlots.Add("Dyn")
        tarpSession.tarpDynamicPlots("Dyn").SeriesData = {Nothing, Series("Temps", "PANEL.3")}
        tarpSession.tarpDynamicPlots("Dyn").SeriesData(1).Color = "Red"
        Dim Book = MakeWorkbook(Folder), Data = Book("Dyn_Data")
        ' The input block holds the series' sheet and node; row 10 hands them to the lookups.
        Assert.Equal({"1", "Temps", "PANEL.3"}, Data(2).Take(3))
        Assert.Equal({"=B3", "=C3"}, Data(9).Take(2))
        Assert.Equal("=MATCH(""Node#"",INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),0)", Cell(Data, 12, 1))
        ' Nine series always, each named by row 13 and drawn from its column pair below row 14.
        Dim Lines = ChartSeries(Book("Chart: Dyn"))
        Assert.Equal(9, Lines.Length)
        Assert.Equal({"='Dyn_Data'!A13", "='Dyn_Data'!A15:A20000", "='Dyn_Data'!B15:B20000"}, Lines(0))
        Assert.Equal({"='Dyn_Data'!Q13", "='Dyn_Data'!Q15:Q20000", "='Dyn_Data'!R15:R20000"}, Lines(8))
        Assert.Equal("=IF(E3<>"""",E3,B3 & "":"" & C3)", Cell(Data, 13, 1))
        ' The 20000 filled rows make a large workbook text.
        File.Delete(Path.Combine(Folder, "run.xlsx"))
    End Sub

    ''' <summary>
    ''' Groups (one by its filter, one below another) get the node's group columns and one row per
    ''' level with their values, below the node rows.
    ''' </summary>
    <Fact>
    Public Sub GroupRowsFollowTheNodesWithTheirHierarchyAndValues()
        Dim Folder As String = NewRun()
        Dim Config As String = InstallTemplate(Folder)
        Try
            AddTemps(Folder)
            tarpSession.tarpGroups.Add("Panel")
            tarpSession.tarpGroups("Panel").NodesInGroup = {Nothing, "PANEL.1"}
            tarpSession.tarpGroups.Add("Hot", "Panel")
            tarpSession.tarpGroups("Hot").NodesInGroup = {Nothing, "PANEL.3"}
            tarpSession.tarpGroups.Add("Boxes")
            tarpSession.tarpGroups("Boxes").Filter = "BOX.*"
            tarpGlobals.CurSession.ResolveGroupFilterDefinitions()
            Dim Book = MakeWorkbook(Folder), Temps = Book("Temps")
            Assert.Equal("run.xlsm", tarpSession.AdditionalFiles.ExcelOutputFile)
            Dim NodeCol As Integer = ColOf(Temps, "Node#")
            Assert.Equal({"MajorGroup", "MinorGroup", "SubGroup", "Sub2Group", "Sub3Group", "Weighting"}, Temps(1).Take(6))
            Assert.Equal({"Panel", "Hot", "Hot", "Hot", "Hot", "1"}, Temps(RowOf(Temps, "PANEL.3") - 1).Take(6))
            Assert.Equal({"Boxes", "Boxes", "Boxes", "Boxes", "Boxes", "1"}, Temps(RowOf(Temps, "BOX.11") - 1).Take(6))
            ' Below the five node rows, each group takes a row per level from its own down.
            Dim Rows = Temps.Skip(7).Select(Function(Row) String.Join("|", Row.Skip(NodeCol - 2).Take(4))).ToArray
            Assert.Equal({"Major|PANEL|30|32.5", "Minor|  PANEL|20|22", "Sub|    PANEL|20|22", "Sub2|      PANEL|20|22", "Sub3|        PANEL|20|22",
                          "Minor|  HOT|40|43", "Sub|    HOT|40|43", "Sub2|      HOT|40|43", "Sub3|        HOT|40|43",
                          "Major|BOXES|55|58", "Minor|  BOXES|55|58", "Sub|    BOXES|55|58", "Sub2|      BOXES|55|58", "Sub3|        BOXES|55|58"}, Rows)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
    End Sub
End Class

''' <summary>
''' The rules the sheet writers rest on: axis limits and lookups of plot series, the formula shapes
''' of table columns, user points of graphical tables and parameter rows below the groups.
''' </summary>
<Collection("TARP session")>
Public Class SheetRuleTests
    ''' <summary>
    ''' The primary axis is snapped outward to its major division (40..43 by 5 gives 35..45), and
    ''' an event line is drawn at its time over those limits.
    ''' </summary>
    <Fact>
    Public Sub PlotEventLinesSpanTheSnappedPrimaryAxis()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpPlots.Add("Plot1")
        With tarpSession.tarpPlots("Plot1")
            .SeriesData = {Nothing, Series("Temps", "PANEL.3")}
            .EventData = {Nothing, New tarpSession.tarpPlotCollection.tarpPlotSeries With {.LabelText = "Switch", .NodeNo = "5"}}
        End With
        Dim Book = MakeWorkbook(Folder)
        Assert.Equal({"Switch", "={5,5}", "={35,45}"}, ChartSeries(Book("Chart: Plot1"))(1))
    End Sub

    ''' <summary>
    ''' A series named "DerivedDataSet:Name" is looked up among the derived data sets and drawn from
    ''' that sheet; the plot keeps the prefixed name.
    ''' </summary>
    <Fact>
    Public Sub PlotSeriesOfADerivedDataSetReadTheDerivedSheet()
        Dim Folder As String = NewRun()
        AddDerivedDifference(Folder)
        With tarpSession.tarpDerivedDataSets("Diff")
            .LastCycleStart = 0 : .LastCycleEnd = 1
        End With
        tarpSession.tarpPlots.Add("Plot1")
        tarpSession.tarpPlots("Plot1").SeriesData = {Nothing, Series("DerivedDataSet:Diff", "PANEL.3")}
        Dim Book = MakeWorkbook(Folder), Diff = Book("Diff")
        Dim T0 As Integer = ColOf(Diff, "0"), T1 As Integer = ColOf(Diff, "10")
        Assert.Equal({"Diff:PANEL.3", Ref("Diff", 2, T0, T1), Ref("Diff", RowOf(Diff, "PANEL.3"), T0, T1)}, ChartSeries(Book("Chart: Plot1")).Single)
        Assert.Equal("DerivedDataSet:Diff", tarpSession.tarpPlots("Plot1").SeriesData(1).SourceSheetName)
    End Sub

    ''' <summary>
    ''' "Min(A;B)" takes the smaller of the sheets' lookups, "A - B" with "Max - Max" their difference;
    ''' a "--- name ---" entry becomes a heading row above the nodes after it.
    ''' </summary>
    <Fact>
    Public Sub TableColumnsCombineSheetsAndHeadingsBecomeRows()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        tarpSession.tarpDataSets.Add("Temps2")
        With tarpSession.tarpDataSets("Temps2")
            .SourceFile = Path.Combine(Folder, "twosub2.out") : .SourceFormat = "C&R_OUT" : .SourceParameter = "T"
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
            .LastCycleStart = 0 : .LastCycleEnd = 1
        End With
        tarpSession.tarpTables.Add("Table1")
        With tarpSession.tarpTables("Table1")
            .NodeNos = {"", "--- Panels ---", "PANEL.1", "PANEL.3"}
            .Parameters = {"", "Max", "Max - Max"}
            .SourceSheets = {"", "Min(Temps;Temps2)", "Temps - Temps2"}
            .Conditional1 = {"", "", ""} : .Conditional2 = {"", "", ""} : .Conditional3 = {"", "", ""}
        End With
        Dim Book = MakeWorkbook(Folder), Table = Book("Table1")
        Dim Max As String = Column("", ColOf(Book("Temps"), "Max"), 3, 431072).Substring(1) & ")"
        Assert.Equal({"Panels", "PANEL.1", "PANEL.3"}, {Cell(Table, 4, 1), Cell(Table, 5, 1), Cell(Table, 6, 1)})
        Dim MinOf As String = Cell(Table, 5, 2), DiffOf As String = Cell(Table, 5, 3)
        Assert.StartsWith("=MIN(SUMIF('Temps'!", MinOf)
        Assert.Contains("'Temps" & Max & ",SUMIF('Temps2'!", MinOf)
        Assert.EndsWith("'Temps2" & Max & ")", MinOf)
        Assert.StartsWith("=(SUMIF('Temps'!", DiffOf)
        Assert.Contains("'Temps" & Max & "-SUMIF('Temps2'!", DiffOf)
        Assert.EndsWith("'Temps2" & Max & ")", DiffOf)
    End Sub

    ''' <summary>
    ''' "Min(A;B)" and "A - B" columns after a derived data set's column read their data sets' Max
    ''' column, with no message.
    ''' </summary>
    <Fact>
    Public Sub ColumnsAfterADerivedColumnReadTheirDataSets()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        AddDerivedDifference(Folder)
        tarpSession.tarpDerivedDataSets("Diff").LastCycleStart = 0 : tarpSession.tarpDerivedDataSets("Diff").LastCycleEnd = 1
        tarpSession.tarpTables.Add("Table1")
        With tarpSession.tarpTables("Table1")
            .NodeNos = {"", "PANEL.1"}
            .Parameters = {"", "Max", "Max", "Max - Max"} : .SourceSheets = {"", "Diff", "Min(Temps;Temps)", "Temps - Temps"}
            .Conditional1 = {"", "", "", ""} : .Conditional2 = {"", "", "", ""} : .Conditional3 = {"", "", "", ""}
        End With
        Dim Book = MakeWorkbookAnswered(Folder), Max As String = Column("Temps", ColOf(Book("Temps"), "Max"), 3, 431072) & "))"
        Assert.Empty(Messages)
        Assert.EndsWith(Max, Cell(Book("Table1"), 4, 3))
        Assert.EndsWith(Max, Cell(Book("Table1"), 4, 4))
    End Sub

    ''' <summary>
    ''' A Sheet+Row table over one data sheet is told it falls back to the normal layout; it and
    ''' the tables after it are made.
    ''' </summary>
    <Fact>
    Public Sub ASheetRowTableThatFallsBackIsStillMade()
        Dim Folder As String = NewRun(), Book As Dictionary(Of String, List(Of String()))
        AddTemps(Folder)
        For Each Name As String In {"Table1", "Table2"}
            tarpSession.tarpTables.Add(Name)
            With tarpSession.tarpTables(Name)
                .UseNodeSheetRowFormat = (Name = "Table1")
                .NodeNos = {"", "PANEL.1"} : .Parameters = {"", "Max", "Min"} : .SourceSheets = {"", "Temps", "Temps"}
                .Conditional1 = {"", "", ""} : .Conditional2 = {"", "", ""} : .Conditional3 = {"", "", ""}
            End With
        Next
        Book = MakeWorkbookAnswered(Folder)
        Assert.Contains("reverting to normal layout", Messages.Single)
        Assert.Equal({"Max", "Min", "Max", "Min"}, Book("Table1")(1).Skip(1).Take(2).Concat(Book("Table2")(1).Skip(1).Take(2)))
    End Sub

    ''' <summary>
    ''' A parameter is removed from the session also when the tree has no Parameters node to show
    ''' it under.
    ''' </summary>
    <Fact>
    Public Sub AParameterOutsideTheTreeIsRemoved()
        NewRun()
        Dim Tree As Windows.Forms.TreeView = tarpSession.TreeView
        Try
            tarpSession.TreeView = New tarpSession.SessionTreeView
            tarpSession.TreeView.Nodes.Add("DataSets")
            tarpSession.tarpParameters.Add("Top", tarpSession.ParameterTypes.MaxGroup, True)
            tarpSession.tarpParameters.Remove("Top")
            Assert.Equal(0, tarpSession.tarpParameters.Count)
        Finally
            tarpSession.TreeView = Tree
            tarpSession.tarpParameters.Clear()
        End Try
    End Sub

    ''' <summary>
    ''' A derived rate of heats (dQ/dt) gets its max and min over the last cycle like the others:
    ''' PANEL.2 goes from 6 to 8 in 10 s, and the first step keeps its value.
    ''' </summary>
    <Fact>
    Public Sub DerivedHeatRatesGetTheirMaxAndMinOverTheLastCycle()
        Dim Folder As String = NewRun()
        tarpSession.tarpDerivedDataSets.Add("Rate")
        With tarpSession.tarpDerivedDataSets("Rate")
            .DerivedType = "dT/dt" : .SourceFileA = Path.Combine(Folder, "twosub.out") : .SourceParameterA = "Q" : .SourceParameterB = "Q"
        End With
        MakeWorkbook(Folder)
        With tarpSession.tarpDerivedDataSets("Rate")
            Assert.Equal("DQ/DT", .SourceParameter)
            Assert.Equal({6, 0.2}, {Math.Round(.MaxOverLastCycle(.GetNodeIndex("PANEL.2")), 5), Math.Round(.MinOverLastCycle(.GetNodeIndex("PANEL.2")), 5)})
        End With
    End Sub

    ''' <summary>
    ''' Parameters get rows below the groups, differences last; the nodes' group columns follow
    ''' the groups of this run (the group job test gives PANEL.3 another group).
    ''' </summary>
    <Fact>
    Public Sub ParameterRowsFollowTheGroupRows()
        Dim Folder As String = NewRun()
        Dim Config As String = InstallTemplate(Folder)
        Try
            AddTemps(Folder)
            tarpSession.tarpGroups.Add("Panel")
            tarpSession.tarpGroups("Panel").NodesInGroup = {Nothing, "PANEL.1", "PANEL.3"}
            tarpSession.tarpParameters.Add("Spread", tarpSession.ParameterTypes.Difference)
            tarpSession.tarpParameters("Spread").NodesInParameter = {"", "PANEL.3", "PANEL.1"}
            tarpSession.tarpParameters.Add("Top", tarpSession.ParameterTypes.MaxGroup)
            tarpSession.tarpParameters("Top").NodesInParameter = {"", "Panel"}
            Dim Book = MakeWorkbook(Folder), Temps = Book("Temps")
            Dim NodeCol As Integer = ColOf(Temps, "Node#")
            Assert.Equal({"Panel", "Panel", "Panel", "Panel", "Panel"}, Temps(RowOf(Temps, "PANEL.3") - 1).Take(5))
            Dim Rows = Temps.Skip(12).Select(Function(Row) String.Join("|", Row.Skip(NodeCol - 2).Take(4))).ToArray
            Assert.Equal({"MaxGroup(Panel)|Top|40|43", "Difference(PANEL.3,PANEL.1)|Spread|20|21"}, Rows)
        Finally
            Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Config)
        End Try
    End Sub

    ''' <summary>
    ''' A user point at time step TS(n), n counting the output time steps from 0 as its dialog
    ''' lists them, sums the node's value in that time step's column, one at Max in the Max column
    ''' (after Min and Avg); each adds a marker series over the bars.
    ''' </summary>
    <Fact>
    Public Sub GraphicalTableUserPointsReadTheirTimeStep()
        Dim Folder As String = NewRun()
        Dim Temps = AddTemps(Folder)
        tarpSession.tarpGraphicalTables.Add("Ranges")
        With tarpSession.tarpGraphicalTables("Ranges")
            .NodeNos = {"", "PANEL.1", "BOX.10"}
            .MinSheets = {"", "Temps"} : .MaxSheets = {"", "Temps"}
            .UserPoint1.SheetName = "Temps" : .UserPoint1.TimeStep = "TS(1)" : .UserPoint1.Description = "End" : .UserPoint1.Symbol = "Circle"
            .UserPoint2.SheetName = "Temps" : .UserPoint2.TimeStep = "Max"
        End With
        Dim Book = MakeWorkbook(Folder), Data = Book("GraphicalTableData")
        Dim T1 As Integer = ColOf(Book("Temps"), "10")
        Assert.StartsWith("=SUMIF(" & Column("Temps", ColOf(Book("Temps"), "Node#"), 3, 213072), Cell(Data, 2, 32))
        Assert.EndsWith("," & Column("Temps", T1, 3, 213072) & ")", Cell(Data, 2, 32))
        Assert.EndsWith("," & Column("Temps", ColOf(Book("Temps"), "Max"), 3, 213072) & ")", Cell(Data, 2, 33))
        Dim Points = ChartSeries(Book("Chart: Ranges"))
        Assert.Equal(18, Points.Length)
        Assert.Equal({"=""End""", "=GraphicalTableData!R2C32:R3C32", "=GraphicalTableData!R2C31:R3C31"}, Points(16))
    End Sub

    ''' <summary>
    ''' The derived data set Diff, a.csv - B, as its dialog leaves it.
    ''' </summary>
    Private Shared Sub AddDifference(ByVal Folder As String, ByVal FileB As String, ByVal FormatB As String)
        tarpSession.tarpDerivedDataSets.Add("Diff")
        With tarpSession.tarpDerivedDataSets("Diff")
            .SourceFileA = Path.Combine(Folder, "a.csv") : .SourceFileB = Path.Combine(Folder, FileB)
            .SourceFormatA = "CSV" : .SourceFormatB = FormatB
            .SourceFile = .SourceFileA : .SourceFormat = "CSV" : .SourceParameter = "T"
            .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly)
        End With
    End Sub

    ''' <summary>
    ''' A derived A - B whose B has other time steps takes B at A's times on straight lines
    ''' between B's steps, from its first step on: B at 0 and 150 gives 10, 12 and 16 at A's 0, 50
    ''' and 150.
    ''' </summary>
    <Fact>
    Public Sub DerivedDifferenceInterpolatesBAtTheTimeStepsOfA()
        Dim Folder As String = NewRun()
        File.WriteAllLines(Path.Combine(Folder, "a.csv"), {"Node,0,50,150", "N.1,20,22,26"})
        File.WriteAllLines(Path.Combine(Folder, "b.csv"), {"Node,0,150", "N.1,10,16"})
        AddDifference(Folder, "b.csv", "CSV")
        Assert.Equal(New Double() {10, 10, 10}, RowValues(MakeWorkbook(Folder)("Diff"), "N.1", 3))
    End Sub

    ''' <summary>
    ''' B's solver output starts with its steady record at time 0 (5 C everywhere), so B reads with
    ''' times 0, 0 and 150; at A's time 0 B is its transient record at 0, not the steady one.
    ''' </summary>
    <Fact>
    Public Sub DerivedDifferenceInterpolatesBPastItsSteadyRecord()
        Dim Folder As String = NewRun(), Lines As New List(Of String)
        For Each Rec In {"0|5|NLOOPS|5 5|5", "0|3|NLOOPT|10 20|20", "150|4|NLOOPT|16 23|23"}.Select(Function(r) r.Split("|"c))
            For Each Submodel In {"N", "M"}
                Lines.AddRange({" SUBMODEL NAME = " & Submodel, " PROBLEM TIME = " & Rec(0) & " VS. TIMEND = 150", " NUMBER OF ITERATIONS = " & Rec(1) & " VS. " & Rec(2) & "= 100", " DIFFUSION NODES",
                                String.Concat(Rec(If(Submodel = "N", 3, 4)).Split(" "c).Select(Function(T, n) " T     " & (n + 1) & "=   " & T))})
            Next
        Next
        File.WriteAllText(Path.Combine(Folder, "b.out"), String.Join(vbLf, Lines) & vbLf)
        File.WriteAllLines(Path.Combine(Folder, "a.csv"), {"Node,0,50,150", "N.1,20,22,26", "N.2,30,31,33", "M.1,40,41,43"})
        AddDifference(Folder, "b.out", "C&R_OUT")
        Dim Sheet = MakeWorkbook(Folder)("Diff")
        Assert.Equal(New Double() {10, 10, 20}, {"N.1", "N.2", "M.1"}.Select(Function(Node) RowValues(Sheet, Node, 1)(0)))
    End Sub

    ''' <summary>
    ''' A limit or time-to-limit column one of whose limits the limit file lacks stays blank; the
    ''' table and its other columns are still made.
    ''' </summary>
    <Fact>
    Public Sub ColumnsWhoseLimitTheLimitFileLacksStayBlank()
        Dim Folder As String = NewRun(), Table As List(Of String())
        AddTemps(Folder)
        File.WriteAllLines(Path.Combine(Folder, "limits.csv"), {"Node,Hot,Cold", "PANEL.1,100,-20"})
        tarpSession.AdditionalFiles.LimitFile = Path.Combine(Folder, "limits.csv")
        tarpSession.tarpTables.Add("Table1")
        With tarpSession.tarpTables("Table1")
            .NodeNos = {"", "PANEL.1"}
            .Parameters = {"", "TimeToHigh Warm", "TimeTo Hot|Warm", "Warm", "TimeToHigh Hot"} : .SourceSheets = {"", "Temps", "Temps", "NodeInfo", "Temps"}
            .Conditional1 = {"", "", "", "", ""} : .Conditional2 = {"", "", "", "", ""} : .Conditional3 = {"", "", "", "", ""}
        End With
        Dim Answer As Windows.Forms.Timer = AnswerDialogs(Function(Dialog) False)
        Try
            Table = MakeWorkbook(Folder)("Table1")
        Finally
            Answer.Stop()
            tarpSession.AdditionalFiles.LimitFile = ""
        End Try
        Assert.Empty(Messages)
        Assert.Equal({"", "", ""}, {Cell(Table, 4, 2), Cell(Table, 4, 3), Cell(Table, 4, 4)})
        Assert.StartsWith("=FINDTIMETOHIGHLIMIT(", Cell(Table, 4, 5))
    End Sub

    ''' <summary>
    ''' Two graphical tables with their own limits: the lower end segment (column X) of a node with
    ''' no limits (Case 0) reaches the rounded axis minimum like the upper one (column Y), and each
    ''' table's formulas read their own rows; the second table keeps its own limit formulas from its
    ''' first row on.
    ''' </summary>
    <Fact>
    Public Sub EachGraphicalTableReadsItsOwnCaseAndLimits()
        Dim Folder As String = NewRun()
        AddTemps(Folder)
        For Each Name As String In {"Panels", "Boxes"}
            tarpSession.tarpGraphicalTables.Add(Name)
            With tarpSession.tarpGraphicalTables(Name)
                .NodeNos = If(Name = "Panels", {"", "PANEL.1", "PANEL.3"}, {"", "BOX.10", "BOX.11"})
                .MinSheets = {"", "Temps"} : .MaxSheets = {"", "Temps"}
                .LowerOuterLimit = Name & "Low" : .UpperOuterLimit = Name & "High"
            End With
        Next
        Dim Data = MakeWorkbook(Folder)("GraphicalTableData")
        For Each Row As Integer In {2, 4}
            Dim X As String = Cell(Data, Row, 24)
            Assert.StartsWith("=IF(K" & Row & "=0,IF(MIN($C$" & Row & ":", X)
            Assert.Contains("- IF(AND(K" & Row & "=0,P" & Row & "<0),P" & Row & ",0)", X)
            Assert.StartsWith("=IF(K" & Row & "=0,IF(MAX($C$" & Row & ":", Cell(Data, Row, 25))
        Next
        For Each Row As Integer In {4, 5}
            Assert.Contains("MATCH(""BoxesLow""", Cell(Data, Row, 3))
            Assert.Contains("MATCH(""BoxesHigh""", Cell(Data, Row, 8))
            Assert.StartsWith("=IF(AND(C" & Row & "="""",D" & Row & "=""""", Cell(Data, Row, 10))
        Next
    End Sub

    ''' <summary>
    ''' Global conditional formats with a blank one between them (1 and 3 set) are all added; the
    ''' table is made without an error.
    ''' </summary>
    <Fact>
    Public Sub GlobalConditionalsWithAGapAreAdded()
        Dim Folder As String = NewRun(), Table As List(Of String())
        AddTemps(Folder)
        tarpSession.tarpTables.Add("Table1")
        With tarpSession.tarpTables("Table1")
            .NodeNos = {"", "PANEL.1"} : .Parameters = {"", "Max"} : .SourceSheets = {"", "Temps"}
            .Conditional1 = {"", ""} : .Conditional2 = {"", ""} : .Conditional3 = {"", ""}
            .GlobalConditional1 = ">=Hot+0=3;6" : .GlobalConditional3 = "<=Cold+0=5;4"
        End With
        Table = MakeWorkbookAnswered(Folder)("Table1")
        Assert.Empty(Messages)
        Assert.StartsWith("=(SUMIF('Temps'!", Cell(Table, 4, 2))
    End Sub
End Class
