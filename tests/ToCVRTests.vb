Imports TARP
Imports System.Windows.Forms

''' <summary>
''' ToCVR's conversion as its main runs it behind its licence check (ConvertFiles): the solver
''' output, the model input, the heat rates and the radks become blocks of a .cvr file, which
''' TARP's own readers read back.
''' </summary>
<Collection("TARP session")>
Public Class ToCVRTests

    ''' <summary>
    ''' Copies the shared test inputs to a fresh folder, so each test writes its own .cvr.
    ''' </summary>
    Private Shared Function Inputs() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "ToCVRTests_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        For Each Name In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "tocvr"))
            File.Copy(Name, Path.Combine(Folder, Path.GetFileName(Name)))
        Next
        Return Folder
    End Function

    ''' <summary>
    ''' Runs ToCVR on README's example command line over the inputs in Folder, with main's
    ''' scratch folder (for Temp.bl and Temp.snk) set to Folder, and gives the .cvr it writes.
    ''' </summary>
    Private Shared Function Converted(Folder As String) As String
        ToCVR.ToCVR.COVeRScratchDirectory = Folder
        ToCVR.ToCVR.ConvertFiles(String.Format("-TQGC {0}model.out -N {0}model.inp -H {0}model.hrt -R {0}model.rdk -BS", Folder & Path.DirectorySeparatorChar))
        Return Path.Combine(Folder, "model.cvr")
    End Function

    Private Shared Function ReadBack(Cvr As String, Parameter As String) As tarpSession.tarpDataSetCollection.tarpDataSet
        Dim DataSet As New tarpSession.tarpDataSetCollection.tarpDataSet
        DataSet.SourceFile = Cvr
        DataSet.SourceFormat = "COVER"
        DataSet.SourceParameter = Parameter
        DataSet.GetCSVData()
        Return DataSet
    End Function

    ''' <summary>
    ''' The .cvr beside model.out holds, in the order TARP's binary heat map reads them, the
    ''' output's temperatures, heats, conductances and capacitances and the model's network,
    ''' and then PANEL.10's backloads and sinks: it sees BOX.10 (0.002, 30 then 31 C) and SPACE.1
    ''' (0.031, -270 C, its $ comment right after the value), takes heat rates 2 then 4 from
    ''' model.hrt's transient, and its radk conductors sum to 0.033.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_ReadmeCommandLine_WritesBlocks()
        Dim Cvr As String = Converted(Inputs()), Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        Map.LoadBHFData(Cvr)
        Assert.Equal(22.0F, Map.Temps.GetDataPoint(Map.Temps.GetNodeIndex("PANEL.10"), 1))
        Assert.Equal(6.0F, Map.Heats.GetDataPoint(Map.Heats.GetNodeIndex("PANEL.10"), 1))
        Assert.Equal(0.25F, Map.Conds.GetDataPoint(Map.Conds.GetNodeIndex("BOX.2"), 1))
        Assert.Equal(1.5F, Map.Caps.GetDataPoint(Map.Caps.GetNodeIndex("PANEL.10"), 1))
        Assert.Equal(8, Map.TMMNetwork.tmmConductors.Count)
        Dim BL() As Double = {Rad(0.002, 30) + Rad(0.031, -270), Rad(0.002, 31) + Rad(0.031, -270)}
        Dim Back = ReadBack(Cvr, "BL")
        Assert.Equal(BL(0), Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 0), 5)
        Assert.Equal(BL(1), Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 1), 5)
        Back = ReadBack(Cvr, "Sink")
        Assert.Equal(((BL(0) + 2) / 0.033 / 0.0000000567) ^ 0.25 - 273.15, Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 0), 2)
        Assert.Equal(((BL(1) + 4) / 0.033 / 0.0000000567) ^ 0.25 - 273.15, Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 1), 2)
    End Sub

    ''' <summary>
    ''' An output of one node (one.out: RACK.5, T 20 then 25, Q 3 then 4) gives one-node
    ''' temperature and heat blocks: the heat block after the temperatures still reads back.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_OneNodeOutput_ReadsBackEveryBlock()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar, Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        ToCVR.ToCVR.COVeRScratchDirectory = Folder
        ToCVR.ToCVR.ConvertFiles(String.Format("-TQ {0}one.out", Folder))
        Map.LoadBHFData(Folder & "one.cvr")
        Assert.Equal(25.0F, Map.Temps.GetDataPoint(Map.Temps.GetNodeIndex("RACK.5"), 1))
        Assert.Equal(4.0F, Map.Heats.GetDataPoint(Map.Heats.GetNodeIndex("RACK.5"), 1))
    End Sub

    ''' <summary>
    ''' A conductor line that starts in column one and carries a $ comment keeps its number:
    ''' BOX's conductor 10 is in the network.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_ConductorInColumnOneWithComment_IsInTheNetwork()
        Dim Folder As String = Inputs(), Inp As String = Path.Combine(Folder, "model.inp")
        File.WriteAllText(Inp, File.ReadAllText(Inp).Replace("        2, 10, PANEL.10, 0.25" & vbLf, "        2, 10, PANEL.10, 0.25" & vbLf & "10, 20, PANEL.20, 0.1 $ column one" & vbLf))
        Dim Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        Map.LoadBHFData(Converted(Folder))
        Assert.Contains(10, Enumerable.Range(0, Map.TMMNetwork.tmmConductors.Count).Select(Function(i) Map.TMMNetwork.tmmConductors(i).CondNo))
    End Sub

    ''' <summary>
    ''' An INSERT with a line range splices only those lines: BOX's conductors 1 and 2 of the
    ''' three in box.inc, so the network keeps its 8 conductors.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_InsertWithALineRange_TakesOnlyThoseLines()
        Dim Folder As String = Inputs(), Inp As String = Path.Combine(Folder, "model.inp")
        File.WriteAllText(Path.Combine(Folder, "box.inc"), "        1, 10, 20, 1.0" & vbLf & "        2, 10, PANEL.10, 0.25" & vbLf & "        3, 20, PANEL.20, 0.5" & vbLf)
        File.WriteAllText(Inp, File.ReadAllText(Inp).Replace("        1, 10, 20, 1.0" & vbLf & "        2, 10, PANEL.10, 0.25" & vbLf, "INSERT ./box.inc, 1:2" & vbLf))
        Dim Map As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
        Map.LoadBHFData(Converted(Folder))
        Assert.Equal(8, Map.TMMNetwork.tmmConductors.Count)
    End Sub

    ''' <summary>
    ''' A data set written, not appended, over a longer file leaves only its own block there.
    ''' </summary>
    <Fact>
    Public Sub WriteDataToBINFile_OverALongerFile_LeavesOnlyTheNewBlock()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar, Temps As New ToCVR.tarpDataSet With {.SourceFile = Folder & "one.out", .SourceFormat = "SINDA85", .SourceParameter = "T"}
        ToCVR.ToCVR.IsRunning = True
        Temps.GetCSVData()
        ToCVR.ToCVR.IsRunning = False
        Temps.WriteDataToBINFile(Folder & "new.cvr")
        File.WriteAllBytes(Folder & "old.cvr", New Byte(99999) {})
        Temps.WriteDataToBINFile(Folder & "old.cvr")
        Assert.Equal(File.ReadAllBytes(Folder & "new.cvr"), File.ReadAllBytes(Folder & "old.cvr"))
    End Sub

    ''' <summary>
    ''' A blank line and a line of only a $ comment among model.rdk's conductors are passed
    ''' over: PANEL.10's backload still sums BOX.10 and SPACE.1.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_BlankRadkLines_KeepTheBackloads()
        Dim Folder As String = Inputs(), Rdk As String = Path.Combine(Folder, "model.rdk")
        File.WriteAllText(Rdk, File.ReadAllText(Rdk).Replace("HEADER CONDUCTOR DATA, RADK" & vbLf, "HEADER CONDUCTOR DATA, RADK" & vbLf & vbLf & "$ panel conductors" & vbLf))
        Dim Back = ReadBack(Converted(Folder), "BL")
        Assert.Equal(Rad(0.002, 30) + Rad(0.031, -270), Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 0), 5)
    End Sub

    ''' <summary>
    ''' Radk conductors from and to PANEL.10 whose far node the output lacks (BOX.99, BOX.98) are
    ''' left out, as TARP's backload leaves them: PANEL.10's backload and sink are those of
    ''' BOX.10 and SPACE.1 alone.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_RadkToANodeWithoutTemperatures_IsLeftOut()
        Dim Folder As String = Inputs(), Rdk As String = Path.Combine(Folder, "model.rdk")
        File.AppendAllLines(Rdk, {"     -1006, PANEL.10, BOX.99, 0.0100", "     -1007, BOX.98, PANEL.10, 0.0100"})
        Dim Cvr As String = Converted(Folder), BL As Double = Rad(0.002, 30) + Rad(0.031, -270)
        Dim Back = ReadBack(Cvr, "BL")
        Assert.Equal(BL, Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 0), 5)
        Back = ReadBack(Cvr, "Sink")
        Assert.Equal(((BL + 2) / 0.033 / 0.0000000567) ^ 0.25 - 273.15, Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 0), 2)
    End Sub

    ''' <summary>
    ''' A data set written with no file name goes to the default c:\data.bin, which the call
    ''' hands back. Under Mono that name is c:/data.bin in the current folder, so the test
    ''' works in a folder that holds c:.
    ''' </summary>
    <Fact>
    Public Sub WriteDataToBINFile_NoFileName_WritesTheDefaultFile()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar, Temps As New ToCVR.tarpDataSet With {.SourceFile = Folder & "one.out", .SourceFormat = "SINDA85", .SourceParameter = "T"}, Name As String = ""
        ToCVR.ToCVR.IsRunning = True
        Temps.GetCSVData()
        ToCVR.ToCVR.IsRunning = False
        Directory.SetCurrentDirectory(Folder)
        Directory.CreateDirectory("c:")
        Temps.WriteDataToBINFile(Name)
        Assert.Equal("c:\data.bin", Name)
        Assert.True(File.Exists(Folder & "c:/data.bin"))
    End Sub

    ''' <summary>
    ''' A heat rate output whose records start at time 0 with no steady record (rack.hrt: RACK.5's
    ''' Q 10, 12, 14 at 0, 100, 200) counts from its first record: RACK.5 sees WALL.1 (rack.rdk,
    ''' 0.005) at 15, 16, 17 C, so its sink at 0 is ((Rad(0.005, 15) + 10) / 0.005 / sigma)^1/4
    ''' - 273.15.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_HeatRatesWithoutASteadyRecord_GiveTheSinks()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar
        ToCVR.ToCVR.COVeRScratchDirectory = Folder
        ToCVR.ToCVR.ConvertFiles(String.Format("-T {0}rack.out -H {0}rack.hrt -R {0}rack.rdk -BS", Folder))
        Dim Sinks = ReadBack(Path.Combine(Folder, "rack.cvr"), "Sink")
        Assert.Equal({180.002, 198.101, 214.328}, Enumerable.Range(0, 3).Select(Function(t) Math.Round(CDbl(Sinks.GetDataPoint(Sinks.GetNodeIndex("RACK.5"), t)), 3)))
    End Sub

    ''' <summary>
    ''' A radk file whose one conductor (RACK.5 to SPACE.9) reaches no node with temperatures stops
    ''' the backload calculation: ToCVR says so and writes no backloads or sinks.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_BackloadCalculationFails_SaysSo()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar, Out As TextWriter = Console.Out, Written As New StringWriter
        File.WriteAllText(Folder & "rack.rdk", File.ReadAllText(Folder & "rack.rdk").Replace("WALL.1", "SPACE.9"))
        ToCVR.ToCVR.COVeRScratchDirectory = Folder
        Console.SetOut(Written)
        Try
            ToCVR.ToCVR.ConvertFiles(String.Format("-T {0}rack.out -H {0}rack.hrt -R {0}rack.rdk -BS", Folder))
        Finally
            Console.SetOut(Out)
        End Try
        Assert.Contains("ERROR: Backloads and sinks could not be calculated", Written.ToString)
        Assert.DoesNotContain("Sinks written to", Written.ToString)
    End Sub

    ''' <summary>
    ''' A file name that is last on the command line and does not exist is left out: the run
    ''' goes on with the other files (rack.out's temperatures still make rack.cvr).
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_MissingLastFile_ConvertsTheOthers()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar
        ToCVR.ToCVR.COVeRScratchDirectory = Folder
        ToCVR.ToCVR.ConvertFiles(String.Format("-T {0}missing.out", Folder))
        ToCVR.ToCVR.ConvertFiles(String.Format("-T {0}rack.out -R {0}missing.rdk", Folder))
        Assert.True(File.Exists(Path.Combine(Folder, "rack.cvr")))
    End Sub

    ''' <summary>
    ''' An empty command line and the help switches print the usage.
    ''' </summary>
    <Fact>
    Public Sub ConvertFiles_NoParametersOrHelp_PrintsUsage()
        Dim Out As TextWriter = Console.Out
        Try
            For Each Line In {"", "-h", "/h", "/?"}
                Dim Written As New StringWriter
                Console.SetOut(Written)
                ToCVR.ToCVR.ConvertFiles(Line)
                Assert.Contains("Usage: ToCSV.exe", Written.ToString)
            Next
        Finally
            Console.SetOut(Out)
        End Try
    End Sub

    ''' <summary>
    ''' COVeR opens the .cvr that ToCVR writes as a user picks it in its data selection dialog
    ''' (answered from a timer): the network holds the model's conductors, a node's plot shows
    ''' its temperatures, capacitances, backloads and sinks, and its heat flow grid the flows
    ''' over its conductors.
    ''' </summary>
    <Fact>
    Public Sub Cover_OpensToCvrFile_ShowsItsValues()
        Dim Cvr As String = Converted(Inputs()), Folder As String = Nothing, Cover As COVeR = OpenCover(Folder, Cvr)
        Try
            With coverGlobals.CoverData
                Assert.Equal(5, .Temps.NoNodes)
                Assert.Equal(8, .BHF.TMMNetwork.tmmConductors.Count)
                Assert.Equal(8, .Conds.NoNodes)
                Assert.Equal(5, .Backloads.NoNodes)
                Assert.Equal(5, .EqSinks.NoNodes)
            End With
            SelectEntry(Cover, "Nodes\PANEL")
            CType(CoverControl(Cover, "AddNodesToTree"), MenuItem).PerformClick()
            SelectEntry(Cover, "Nodes\PANEL\10")
            ' As in the conversion test: PANEL.10's backload and sink at time 50.
            Dim BL As Double = Rad(0.002, 31) + Rad(0.031, -270)
            With coverGlobals.CoverPlot
                Assert.Equal({"20.0000", "22.0000"}, .Series(0).YData.Take(2).ToArray)
                Assert.Equal("1.5000", .Series(2).YData(0))
                Assert.Equal(BL, CDbl(.Series(4).YData(1)), 3)
                Assert.Equal(((BL + 4) / 0.033 / 0.0000000567) ^ 0.25 - 273.15, CDbl(.Series(5).YData(1)), 1)
            End With
            ' The conductors from the G block and the network: BOX.2 (0.25) to BOX.10 at 30 C,
            ' radk 1002 (0.031) to SPACE.1 at -270 C, at time 0.
            Dim Flows As DataGridView = CoverControl(Cover, "HeatFlowGrid"), Row As Integer = FlowRow(Flows, "BOX.10", "L")
            Assert.Equal(2.5, CDbl(GridCell(Flows, Row, 7)), 3)
            Row = FlowRow(Flows, "SPACE.1", "R")
            Assert.Equal(0.031, CDbl(GridCell(Flows, Row, 6)), 5)
            Assert.Equal(Rad(0.031, -270) - Rad(0.031, 20), CDbl(GridCell(Flows, Row, 7)), 1)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>
    ''' COVeR opens the .cvr of a one-node output (one.out) and reads its heat block, which
    ''' follows the one-node temperature block.
    ''' </summary>
    <Fact>
    Public Sub Cover_OpensOneNodeCvrFile_ReadsEveryBlock()
        Dim Folder As String = Inputs() & Path.DirectorySeparatorChar
        ToCVR.ToCVR.COVeRScratchDirectory = Folder
        ToCVR.ToCVR.ConvertFiles(String.Format("-TQ {0}one.out", Folder))
        Dim Cover As COVeR = OpenCover(Nothing, Folder & "one.cvr")
        Try
            Assert.Equal(4.0F, coverGlobals.CoverData.Heats.GetDataPoint(coverGlobals.CoverData.Heats.GetNodeIndex("RACK.5"), 1))
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>sigma * G * (T + 273.15)^4, the radiation a node gets from one far node.</summary>
    Private Shared Function Rad(G As Double, T As Double) As Double
        Return 0.0000000567 * G * (T + 273.15) ^ 4
    End Function
End Class
