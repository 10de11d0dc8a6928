Partial Public Class tarpDataSet
    ''Source file name

    '' OUTPUT_1=EXCEL | OUTPUT_3_RPT=RPT  | OUTPUT_3_VB=VBDB

    '' Output parameter
    '' True - Use formula, False - Use tabular values

    '' 0 - time in sec, 1 - min, 2 - hrs, 3 - day, 4 - wk, 5 - 30-day Mo, 6 - 360-day Mo, 7 - year, 8 - 365-day year
    '' See list of parameters
    '' See list of parameters
    '' See ConvertTimeFrom
    '' See ConvertParam1From
    '' See ConvertParam2From

    '' Filter out visible nodes

    '' True - Filter Output , False - Don't filter output
    '' FilterCriteria - 'Text equals to True/False', 'Text</=/> True/False', 'Text substring true/false', 
    '' 'Text like "Text1", 'Text is blank/not blank', 'Text equals "Text1, Text2, Text3 ..."', 
    '' My Filter 1 or My Filter 2 or ..., My Filter 1 and My Filter 2 and ... 

    '' True - Transpose, False - Don't transpose

    '' Array of output time steps including values and descriptors

    ''27Jun12 begin - tarp performance improvment
    ''27Jun12 end

    Public Function Clone() As tarpDataSet
        ' Builds an independent copy with new arrays. Both time step arrays must already be
        ' allocated, since GetUpperBound on an unset array throws.
        Dim tmpTDS As New tarpDataSet
        Dim i As Long

        With tmpTDS
            .SourceFile = SourceFile
            .SourceFormat = SourceFormat
            .SourceParameter = SourceParameter
            .SheetName = SheetName
            .UseFormulaForConversion = UseFormulaForConversion
            .ConvertTimeFrom = ConvertTimeFrom
            .ConvertParam1From = ConvertParam1From
            .ConvertParam2From = ConvertParam2From
            .ConvertTimeTo = ConvertTimeTo
            .ConvertParam1To = ConvertParam1To
            .ConvertParam2To = ConvertParam2To
            .ReferencedNodesOnly = ReferencedNodesOnly
            .FilterOutput = FilterOutput
            .FilterCriteria = FilterCriteria
            .TransposeOutput = TransposeOutput
            .IncludeMin = IncludeMin
            .IncludeMax = IncludeMax
            .IncludeAvg = IncludeAvg
            .IncludeTimeMin = IncludeTimeMin
            .IncludeTimeMax = IncludeTimeMax
            .IncludeDelta = IncludeDelta
            ''27Jun12 begin tarp performance improvement
            ReDim .OutputTimeStepsBool(OutputTimeStepsBool.GetUpperBound(0))
            ' The copy keeps the source length of TimeSteps, but the loop below fills only indices
            ' up to the Boolean array's upper bound, so any later entries stay Nothing.
            ReDim .TimeSteps(TimeSteps.GetUpperBound(0))
            For i = 0 To OutputTimeStepsBool.GetUpperBound(0)
                .OutputTimeStepsBool(i) = OutputTimeStepsBool(i)
                ' TimeSteps may be shorter than OutputTimeStepsBool, and this check stops reading
                ' past its end. With bounds 9 for the flags and 4 for TimeSteps, all ten flags and
                ' TimeSteps 0 to 4 are copied.
                If i <= TimeSteps.GetUpperBound(0) Then
                    .TimeSteps(i) = TimeSteps(i)
                End If
            Next i
            ''27Jun12 end
        End With
        Return tmpTDS
    End Function
    ''' <summary>
    ''' Reads SourceFile through TARP's data set reader (tarpDataSet.GetCSVData) and takes over
    ''' the node lists, timesteps and data it read. ToCVR's "SINDA85" is the reader's "C&amp;R_OUT".
    ''' ToDataFile and FileHeader are kept for the callers' form; the reader writes no file.
    ''' </summary>
    Public Sub GetCSVData(Optional ByVal DataToGet As ValidData = ValidData.AllData, Optional ByVal ToDataFile As Boolean = True, Optional ByVal FileHeader As String = "")
        Dim Reader As New TARP.tarpSession.tarpDataSetCollection.tarpDataSet

        Reader.SourceFile = SourceFile
        Reader.SourceFormat = If(SourceFormat = "SINDA85", "C&R_OUT", SourceFormat)
        Reader.SourceParameter = SourceParameter
        Reader.SheetName = SheetName
        Reader.GetCSVData(CType(DataToGet, TARP.tarpSession.tarpDataSetCollection.tarpDataSet.ValidData))
        SourceParameter = Reader.SourceParameter
        TimeSteps = Reader.TimeSteps
        NodeList = Reader.NodeList
        NodeTypeList = Reader.NodeTypeList
        NodeListSorted = Reader.NodeListSorted
        OutputTimeStepsBool = Reader.OutputTimeStepsBool
        NodeNosI = Reader.NodeNosI
        NodeSubmodelsI = Reader.NodeSubmodelsI
        NodeTypes = Reader.NodeTypes
        SubmodelList = Reader.SubmodelList
        ConstantNodeList = Reader.ConstantNodeList
        ConstantNodeIndexes = Reader.ConstantNodeIndexes
        ConstantData = Reader.ConstantData
        VaryingNodeList = Reader.VaryingNodeList
        VaryingNodeIndexes = Reader.VaryingNodeIndexes
        VaryingData = Reader.VaryingData
        NodeWeighting = Reader.NodeWeighting
        NoTimesteps = Reader.NoTimesteps
        NoNodes = Reader.NoNodes
        SSIndex = Reader.SSIndex
        LastCycleStart = Reader.LastCycleStart
        LastCycleEnd = Reader.LastCycleEnd
    End Sub
    ''' <summary>
    ''' No member has the value 0, so an unassigned ValidData variable matches none of these names.
    ''' </summary>
    Public Enum ValidData
        NodesOnly = 1
        TimestepsOnly = 2
        NodesAndTimestepsOnly = 3
        AllData = 4
    End Enum

End Class
