Imports TARP
Imports System.Windows.Forms

''' <summary>
''' ToCVR's conversion steps behind its licence check, as its main runs them: the solver output and
''' the model input become blocks of a .cvr file, which TARP's own reader reads back.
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

    Private Shared Function Converted(Folder As String, Parameter As String, Cvr As String, Written As Boolean) As ToCVR.tarpDataSet
        Dim DataSet As New ToCVR.tarpDataSet
        Dim NeedsUpdate() As Boolean
        DataSet.SourceFile = Path.Combine(Folder, "model.out")
        DataSet.SourceFormat = "SINDA85"
        DataSet.SourceParameter = Parameter
        DataSet.GetCSVData(ToCVR.tarpDataSet.ValidData.AllData, True, "")
        ReDim NeedsUpdate(DataSet.NoTimesteps)
        For i As Integer = 1 To DataSet.NoTimesteps
            NeedsUpdate(i) = True
        Next
        ' As in main, a parameter the output lacks writes no block (COVeR's LoadFile would not step past an empty one).
        If DataSet.NoNodes <> 0 Then DataSet.WriteDataToBINFile(Cvr, Written, True, NeedsUpdate)
        Return DataSet
    End Function

    Private Shared Function ReadBack(Cvr As String, Parameter As String) As tarpSession.tarpDataSetCollection.tarpDataSet
        Dim DataSet As New tarpSession.tarpDataSetCollection.tarpDataSet
        DataSet.SourceFile = Cvr
        DataSet.SourceFormat = "COVER"
        DataSet.SourceParameter = Parameter
        DataSet.GetCSVData()
        Return DataSet
    End Function

    <Fact>
    Public Sub Conversion_OutputAndModelToCvr_ReadsBack()
        Dim Folder As String = Inputs()
        Dim Cvr As String = Path.Combine(Folder, "model.cvr")
        Dim Temps As ToCVR.tarpDataSet = Converted(Folder, "T", Cvr, False)
        Dim Model As New ToCVR.ThermalModel
        Model.FileName = Path.Combine(Folder, "model.inp")
        Model.FileType = "SINDA85"
        Model.ReadModel(True, True, True)
        ToCVR.IsRunning = True
        Model.WriteToBinaryFile(Cvr, New FileInfo(Cvr).Length, Nothing, Nothing, True)
        ToCVR.IsRunning = False
        Dim Heats As ToCVR.tarpDataSet = Converted(Folder, "Q", Cvr, True)

        ' The heats stand after the network block, which the reader steps over.
        Assert.Equal(Heats.GetDataPoint(Heats.GetNodeIndex("PANEL.10"), 1), ReadBack(Cvr, "Q").GetDataPoint(ReadBack(Cvr, "Q").GetNodeIndex("PANEL.10"), 1))
        Dim Back = ReadBack(Cvr, "T")
        Assert.Equal(Temps.NoNodes, Back.NoNodes)
        Assert.Equal(Temps.NoTimesteps, Back.NoTimesteps)
        Assert.Equal(Temps.TimeSteps(1), Back.TimeSteps(1))
        For Each Node In Temps.NodeList
            Assert.Equal(Temps.GetDataPoint(Temps.GetNodeIndex(Node), 1), Back.GetDataPoint(Back.GetNodeIndex(Node), 1))
        Next
    End Sub

    <Fact>
    Public Sub BackloadsAndSinks_FromRadkTempsAndHeats_ReadBack()
        Dim Folder As String = Inputs()
        Dim Cvr As String = Path.Combine(Folder, "model.cvr")
        Dim Temps As ToCVR.tarpDataSet = Converted(Folder, "T", Cvr, False)
        CalculateBackloads(Folder, Temps)

        ' PANEL.10 sees BOX.10 (0.002, 30 then 31 C) and SPACE.1 (0.03, -270 C), and takes heat
        ' rates 2 and 4 from heat.csv; its radk conductors sum to 0.032.
        Dim BL() As Double = {Rad(0.002, 30) + Rad(0.03, -270), Rad(0.002, 31) + Rad(0.03, -270)}
        Dim Backloads As ToCVR.tarpDataSet = Converted(Folder, "Temp.bl", "BL", Cvr)
        Dim Sinks As ToCVR.tarpDataSet = Converted(Folder, "Temp.snk", "Sink", Cvr)

        Dim Back = ReadBack(Cvr, "BL")
        Assert.Equal(5, Back.NoNodes)
        Assert.Equal(BL(0), Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 0), 5)
        Assert.Equal(BL(1), Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 1), 5)
        Back = ReadBack(Cvr, "Sink")
        Assert.Equal(((BL(1) + 4) / 0.032 / 0.0000000567) ^ 0.25 - 273.15, Back.GetDataPoint(Back.GetNodeIndex("PANEL.10"), 1), 2)
    End Sub

    ''' <summary>
    ''' The backload step of ToCVR's -B and -S: Temp.bl and Temp.snk beside the inputs, from the
    ''' output's temperatures, model.rdk and heat.csv.
    ''' </summary>
    Private Shared Sub CalculateBackloads(Folder As String, Temps As ToCVR.tarpDataSet)
        Dim Backload As New ToCVR.tarpBackload
        With Backload
            .TempFilename = Temps.SourceFile
            .TempFormat = Temps.SourceFormat
            .TempDataSet.SourceFile = Temps.SourceFile
            .TempDataSet.SourceFormat = Temps.SourceFormat
            .TempDataSet.SourceParameter = "T"
            .TempDataSet.GetCSVData(ToCVR.tarpDataSet.ValidData.NodesAndTimestepsOnly, True, "")
            ReDim .BLNodes(.TempDataSet.NoNodes)
            For i As Integer = 0 To .TempDataSet.NoNodes - 1
                .BLNodes(i + 1) = .TempDataSet.NodeListSorted(i)
            Next
            .RadkFilename = Path.Combine(Folder, "model.rdk")
            .RadkFormat = "Desktop"
            .HeatRateFilename1 = Path.Combine(Folder, "heat.csv")
            .HeatRateFormat1 = "CSV"
            .OutputFilename = Path.Combine(Folder, "Temp.bl")
            .OutputFormat = Temps.SourceFormat
            .IgnoreSelfView = False
            .Calculate()
            .OutputBackload()
            .OutputEqSinks()
        End With
    End Sub

    ''' <summary>
    ''' COVeR opens the .cvr that ToCVR's steps write (T, Q, G, C, the network, backloads and
    ''' sinks) as a user picks it in its data selection dialog (answered from a timer): the
    ''' network holds the model's conductors, a node's plot shows its temperatures, heats,
    ''' capacitances, backloads and sinks, and its heat flow grid the flows over its conductors.
    ''' </summary>
    <Fact>
    Public Sub Cover_OpensToCvrFile_ShowsItsValues()
        Dim Folder As String = Inputs()
        Dim Cvr As String = Path.Combine(Folder, "model.cvr")
        Dim Temps As ToCVR.tarpDataSet = Converted(Folder, "T", Cvr, False)
        For Each Parameter As String In {"Q", "G", "C"}
            Converted(Folder, Parameter, Cvr, True)
        Next
        Dim Model As New ToCVR.ThermalModel
        Model.FileName = Path.Combine(Folder, "model.inp") : Model.FileType = "SINDA85"
        Model.ReadModel(True, True, True)
        ToCVR.IsRunning = True
        Model.WriteToBinaryFile(Cvr, New FileInfo(Cvr).Length, Nothing, Nothing, True)
        ToCVR.IsRunning = False
        CalculateBackloads(Folder, Temps)
        Dim Backloads As ToCVR.tarpDataSet = Converted(Folder, "Temp.bl", "BL", Cvr)
        Dim Sinks As ToCVR.tarpDataSet = Converted(Folder, "Temp.snk", "Sink", Cvr)

        If tarpGlobals.MainForm Is Nothing Then
            Dim Main As New tarpMain()
        End If
        tarpSession.NoOpen = True
        If Not File.Exists(tarpSession.tarpPreferences.PreferenceFile) Then tarpSession.tarpPreferences.SavePreferences()
        Directory.SetCurrentDirectory(Folder)
        Dim Cover As New COVeR, Answer As New Timer With {.Interval = 200}
        coverGlobals.CoverForm = Cover
        coverGlobals.CoverPlot = New Plotting
        AddHandler Answer.Tick, Sub()
                                    If coverGlobals.LoadForm Is Nothing OrElse Not coverGlobals.LoadForm.Visible Then Exit Sub
                                    Answer.Stop()
                                    coverGlobals.LoadForm.LoadCoverFile("", "", "", "", "", Cvr)
                                    coverGlobals.LoadForm.Close()
                                End Sub
        Answer.Start()
        Cover.Show()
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
            ' As in the backload test: PANEL.10's backload and sink at time 50.
            Dim BL As Double = Rad(0.002, 31) + Rad(0.03, -270)
            With coverGlobals.CoverPlot
                Assert.Equal({"20.0000", "22.0000"}, .Series(0).YData.Take(2).ToArray)
                Assert.Equal({"5.0000", "6.0000"}, .Series(1).YData.Take(2).ToArray)
                Assert.Equal("1.5000", .Series(2).YData(0))
                Assert.Equal(BL, CDbl(.Series(4).YData(1)), 3)
                Assert.Equal(((BL + 4) / 0.032 / 0.0000000567) ^ 0.25 - 273.15, CDbl(.Series(5).YData(1)), 1)
            End With
            ' The conductors from the G block and the network: BOX.2 (0.25) to BOX.10 at 30 C,
            ' radk 1002 (0.03) to SPACE.1 at -270 C, at time 0.
            Dim Flows As DataGridView = CoverControl(Cover, "HeatFlowGrid"), Row As Integer = FlowRow(Flows, "BOX.10", "L")
            Assert.Equal(2.5, CDbl(GridCell(Flows, Row, 7)), 3)
            Row = FlowRow(Flows, "SPACE.1", "R")
            Assert.Equal(0.03, CDbl(GridCell(Flows, Row, 6)), 5)
            Assert.Equal(Rad(0.03, -270) - Rad(0.03, 20), CDbl(GridCell(Flows, Row, 7)), 1)
        Finally
            CloseCover(Cover)
        End Try
    End Sub

    ''' <summary>sigma * G * (T + 273.15)^4, the radiation a node gets from one far node.</summary>
    Private Shared Function Rad(G As Double, T As Double) As Double
        Return 0.0000000567 * G * (T + 273.15) ^ 4
    End Function

    ''' <summary>
    ''' Reads a backload or sink file written in TARP's array layout and appends it to the .cvr,
    ''' as ToCVR's main does with -B and -S.
    ''' </summary>
    Private Shared Function Converted(Folder As String, Name As String, Parameter As String, Cvr As String) As ToCVR.tarpDataSet
        Dim DataSet As New ToCVR.tarpDataSet
        DataSet.SourceFile = Path.Combine(Folder, Name) : DataSet.SourceFormat = "TARP" : DataSet.SourceParameter = Parameter
        DataSet.GetCSVData(ToCVR.tarpDataSet.ValidData.AllData, True, "")
        DataSet.WriteDataToBINFile(Cvr, True, True, Nothing)
        Return DataSet
    End Function
End Class
