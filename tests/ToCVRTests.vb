Imports TARP

''' <summary>
''' ToCVR's conversion steps behind its licence check, as its main runs them: the solver output and
''' the model input become blocks of a .cvr file, which TARP's own reader reads back.
''' </summary>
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
        DataSet.WriteDataToBINFile(Cvr, Written, True, NeedsUpdate)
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
        Converted(Folder, "Q", Cvr, True)
        Dim Model As New ToCVR.ThermalModel
        Model.FileName = Path.Combine(Folder, "model.inp")
        Model.FileType = "SINDA85"
        Model.ReadModel(True, True, True)
        Model.WriteToBinaryFile(Cvr, New FileInfo(Cvr).Length, Nothing, Nothing, True)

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
