' Holds the settings and results of one data conversion: where the source is and its format, unit
' conversion choices, output options (min, max, average, filter, transpose), node and timestep
' lists, and per-node, group and submodel arrays with their last-cycle extremes. The constructor
' and Clear put the settings into the same starting state, with counts and cycle indexes at -1.
' The constructor also builds the unit conversion table. GetBinDataAndWriteToFile first gathers
' the data through GetCSVData in binary mode, then writes the file only when NoNodes is nonzero.
Partial Public Class tarpDataSet
    Public SourceFile As String
    Public SourceFormat As String
    Public SourceParameter As String
    Public SheetName As String
    Public UseFormulaForConversion As Boolean
    Public ConvertTimeFrom As Short
    Public ConvertParam1From As Short
    Public ConvertParam2From As Short
    Public ConvertTimeTo As Short
    Public ConvertParam1To As Short
    Public ConvertParam2To As Short
    ''' <summary>
    ''' Field initializers run before the constructor body, and the constructor sets this back to
    ''' False, so a new instance starts with False despite the True here.
    ''' </summary>
    Public ReferencedNodesOnly As Boolean = True
    Public FilterOutput As Boolean
    Public FilterCriteria As String
    Public TransposeOutput As Boolean
    Public IncludeMin As Boolean
    Public IncludeMax As Boolean
    Public IncludeAvg As Boolean
    Public IncludeTimeMin As Boolean
    Public IncludeTimeMax As Boolean
    Public IncludeDelta As Boolean
    Public TimeSteps() As String
    Public NodeList() As String
    Public NodeTypeList() As String
    Public NodeListSorted() As String
    Public OutputTimeStepsBool() As Boolean
    Public OutputTimeSteps() As String
    Public OutputNodeList() As String
    Public OutputNodeIndexes() As Integer
    Public NodeNosI() As Integer
    Public NodeNosJ() As Integer
    Public NodeSubmodelsI() As Short
    Public NodeSubmodelsJ() As Short
    Public NodeTypes() As Byte
    Public SubmodelList() As String
    ''' <summary>
    ''' Declaring with (0) gives these arrays one element from the start, so code can read their
    ''' bounds before any ReDim without meeting Nothing.
    ''' </summary>
    Public ConstantNodeList(0) As String
    Public ConstantNodeIndexes(0) As Integer
    Public ConstantData(0) As Single
    Public VaryingNodeList(0) As String
    Public VaryingNodeIndexes(0) As Integer
    Public VaryingData(0, 0) As Single
    Public MaxOverLastCycle() As Single
    Public NodeWeighting() As Single
    Public MinOverLastCycle() As Single
    Public NodeStrIndexes() As String
    Public LocalGroupList() As String
    Public LocalGroupLevel() As Byte
    Public LocalParameterList() As String
    Public LocalGroupData(0, 0) As Single
    Public LocalGroupDataAvg(0, 0) As Single
    Public LocalParameterData(0, 0) As Single
    Public LocalGroupMaxOverLastCycle() As Single
    Public LocalGroupMinOverLastCycle() As Single
    Public LocalParamMaxOverLastCycle() As Single
    Public LocalParamMinOverLastCycle() As Single
    Public LocalSubmodelList() As String
    Public LocalSubmodelLevel() As Byte
    Public LocalSubmodelParameterList() As String
    Public LocalSubmodelData(0, 0) As Single
    Public LocalSubmodelDataAvg(0, 0) As Single
    Public LocalSubmodelParameterData(0, 0) As Single
    Public LocalSubmodelMaxOverLastCycle() As Single
    Public LocalSubmodelMinOverLastCycle() As Single
    Public LocalSubmodelParamMaxOverLastCycle() As Single
    Public LocalSubmodelParamMinOverLastCycle() As Single

    Public DataFormat As String
    Public NoTimesteps As Integer
    Public TimestepOutputInterval As Integer
    Public TimestepSkipInterval As Integer
    Public NoNodes As Integer
    Public NoOutputTimeSteps As Integer
    Public NoOutputNodes As Integer
    Public SSIndex As Integer
    Public LastCycleStart As Integer
    Public LastCycleEnd As Integer
    Public SSIndexFiltered As Integer
    Public LastCycleStartFiltered As Integer
    Public LastCycleEndFiltered As Integer
    Public DebugDataset As Boolean = False
    Public Reload As Boolean
    ''' <summary>
    ''' Four indexes. The constructor sizes it to (5, 10, 10, 1), which gives 6 × 11 × 11 × 2
    ''' entries.
    ''' </summary>
    Public ConversionArray(0, 0, 0, 0) As Single
    Public ConversionUnits(0, 0) As String

    Public Sub New()
        Dim ObjFSO As New Common.FSO2

        ' Each list starts with a single empty slot, so UBound is 0 rather than an error on
        ' Nothing.
        ReDim NodeList(0)
        ReDim LocalGroupList(0)
        ReDim LocalParameterList(0)
        ReDim TimeSteps(0)
        ReDim OutputTimeStepsBool(0)
        ReDim OutputTimeSteps(0)
        ReDim OutputNodeList(0)
        Dim I As Integer
        Dim J As Integer
        ' The message shows only when DebugDataset is True, and its initializer has already set it
        ' False by this point.
        If DebugDataset Then MsgBox("Creating TARP DataSet")
        SourceFile = ""
        SourceFormat = ""
        SourceParameter = ""
        SheetName = ""
        ConvertTimeFrom = 0
        ConvertParam1From = 0
        ConvertParam2From = 0
        ConvertTimeTo = 0
        ConvertParam1To = 0
        ConvertParam2To = 0
        IncludeMin = True
        IncludeMax = True
        IncludeAvg = True
        IncludeTimeMin = True
        IncludeTimeMax = True
        IncludeDelta = False
        ReferencedNodesOnly = False
        FilterOutput = False
        FilterCriteria = ""
        TransposeOutput = False
        ' -1 is the starting value for these counts and for the steady-state and last-cycle
        ' indexes, both plain and filtered.
        NoOutputTimeSteps = -1
        NoTimesteps = -1
        SSIndex = -1
        LastCycleStart = -1
        LastCycleEnd = -1
        SSIndexFiltered = -1
        LastCycleStartFiltered = -1
        LastCycleEndFiltered = -1

        ' ReDim without Preserve zeroes every entry before the loop below fills in the diagonal.
        ReDim ConversionArray(5, 10, 10, 1)
        ReDim ConversionUnits(5, 10)
        For I = 0 To 5
            For J = 0 To 9
                ConversionArray(I, J, J, 0) = 1.0
                ConversionArray(I, J, J, 1) = 0.0
            Next
        Next

        If DebugDataset Then MsgBox("TARP DataSet Created")
    End Sub

    ''' <summary>
    ''' Resets the same settings as the constructor but leaves OutputNodeList, ConversionArray,
    ''' ConversionUnits and the data arrays as they are, so the unit tables built in New survive a
    ''' Clear.
    ''' </summary>
    Public Sub Clear()
        ReDim NodeList(0)
        ReDim LocalGroupList(0)
        ReDim LocalParameterList(0)
        ReDim TimeSteps(0)
        ReDim OutputTimeStepsBool(0)
        ReDim OutputTimeSteps(0)
        SourceFile = ""
        SourceFormat = ""
        SourceParameter = ""
        SheetName = ""
        ConvertTimeFrom = 0
        ConvertParam1From = 0
        ConvertParam2From = 0
        ConvertTimeTo = 0
        ConvertParam1To = 0
        ConvertParam2To = 0
        IncludeMin = True
        IncludeMax = True
        IncludeAvg = True
        IncludeTimeMin = True
        IncludeTimeMax = True
        IncludeDelta = False
        ReferencedNodesOnly = False
        FilterOutput = False
        FilterCriteria = ""
        TransposeOutput = False
        NoOutputTimeSteps = -1
        NoTimesteps = -1
        SSIndex = -1
        LastCycleStart = -1
        LastCycleEnd = -1
        SSIndexFiltered = -1
        LastCycleStartFiltered = -1
        LastCycleEndFiltered = -1
    End Sub

    Public Sub GetBinDataAndWriteToFile()

        'After converting the DataSet to a BIN CE/COVER file, this routine will write the data to the file
        Dim dataToSave As tarpDataSet.ValidData = tarpDataSet.ValidData.AllData 'Indicates data selection for output
        Dim DATAtoFILE As Boolean = True 'False=CSV  True=BIN
        Dim WriteFileHeader As String = ""            'Openning or closing file header
        ' The selection, the binary flag and the empty header string go to GetCSVData whatever
        ' NoNodes holds.
        GetCSVData(dataToSave, DATAtoFILE, WriteFileHeader)

        ' NoNodes is an Integer used as a Boolean: 0 skips the write, and any nonzero value,
        ' negative included, runs it.
        If NoNodes Then
            ' FileWritten is passed with its earlier value and becomes True only after
            ' WriteDataToBINFile returns.
            WriteDataToBINFile(CoverFilename, FileWritten, False, Nothing)
            FileWritten = True
        End If

    End Sub

End Class
