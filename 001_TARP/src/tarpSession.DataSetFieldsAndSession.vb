Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic
Imports System.Math
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO
Imports OpenTDv63
Imports Common

Namespace TARP
Partial Public Class tarpSession
	Inherits System.Windows.Forms.Control
    Partial Public Class tarpDataSetCollection
        Inherits System.Collections.CollectionBase

        ''' Subclass to hold all actual data within a given dataset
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
            Public FilterOutput As Boolean
            Public FilterCriteria As String
            Public IncludeMin As Boolean
            Public IncludeMax As Boolean
            Public IncludeAvg As Boolean
            Public IncludeTimeMin As Boolean
            Public IncludeTimeMax As Boolean
            Public IncludeDelta As Boolean
            Public DoNotOutputNodalData As Boolean
            Public TimeSteps() As String
            Public NodeList() As String
            Public NodeTypeList() As String
            Public OutputTimeStepsBool() As Boolean
            Public NodeNosI() As Integer
            Public NodeSubmodelsI() As Short
            Public NodeTypes() As Byte
            Public NoTimesteps As Integer
            Public TimestepOutputInterval As Integer
            Public TimestepSkipInterval As Integer
            Public NoNodes As Integer
            Public SSIndex As Integer
            Public LastCycleStart As Integer
            Public LastCycleEnd As Integer

            ''' <summary>
            ''' Method to extract all nodal information for only those nodes in "NodesToOutput" and discard data for all other nodes in DataSet
            ''' </summary>
            ''' <param name="NodesToOutput">Array of user specified nodes to output</param>
            Public Sub MakeNodeSubset(ByVal NodesToOutput() As String)
                ''' This subroutine will perform two very important functions.  First, it will extract all nodal information for only
                ''' the nodes indicated in the passed parameter "NodesToOutput" indicating those nodes that should be output by the user.
                ''' The second function performed by this routine will be to sort output data into the dataset based on whether a node
                ''' has constant data for the entire run, or contains varying data.

                If NodesToOutput.GetUpperBound(0) <> 0 Then
                    ' Only reached when the upper bound of NodesToOutput is not zero, so a
                    ' one-element list leaves the dataset unchanged.
                    Dim i, j As Integer
                    Dim NodeIndex As Integer = 0 ''' Index of the current node in the constant or varying node list
                    Dim ConstNodeCnt As Integer = 0 ''' Contains the number on constant nodes to be output for each Cycle and DataSet
                    Dim VaryingNodeCnt As Integer = 0 ''' Contains the number on varying nodes to be output for each Cycle and DataSet
                    Dim Node As String
                    Dim TmpConstData() As Single
                    Dim TmpVaryData(,) As Single
                    Dim TmpConstNodeList() As String
                    Dim TmpConstNodeIndex() As Integer
                    Dim TmpVaryNodeList() As String
                    Dim TmpVaryNodeIndex() As Integer
                    ' The temporary arrays take the full old sizes, the most the subset can hold.
                    ' The second dimension of TmpVaryData is the timestep count of VaryingData.
                    ReDim TmpConstNodeList(ConstantNodeList.GetUpperBound(0))
                    ReDim TmpConstNodeIndex(ConstantNodeList.GetUpperBound(0))
                    ReDim TmpConstData(ConstantNodeList.GetUpperBound(0))
                    ReDim TmpVaryNodeList(VaryingNodeList.GetUpperBound(0))
                    ReDim TmpVaryNodeIndex(VaryingNodeList.GetUpperBound(0))
                    ReDim TmpVaryData(VaryingNodeList.GetUpperBound(0), VaryingData.GetUpperBound(1))
                    For i = 0 To NodeList.GetUpperBound(0) ''' Cycle through all nodes in dataset
                        ''' Remove preceding"-" to search arrays for node
                        Node = IIf(NodeList(i).Substring(0, 1) = "-", NodeList(i).Substring(1), NodeList(i))
                        ' A result of -1 is taken as not found. Such nodes are dropped along with
                        ' their data.
                        If BinarySearch(Node, NodesToOutput, CompareOptions.LongThenString, -1, 0, -1) = -1 Then Continue For ''' Skip nodes that are not to be output
                        ''' this is a bit tricky.  Once there can be a mixture of - and + nodes in the list, which will mix the order of
                        ''' indexes.  The index for constant nodes might be greater than the index for varying nodes for example.  Because
                        ''' of this, a node first is tested to see if it belongs in the constant node list.  If it is not in this list,
                        ''' then it must be in the varying node list.  If not, we have serious error, so break the debugger here.
                        NodeIndex = BinarySearch(Node, ConstantNodeList, CompareOptions.LongThenString, -1, 0, -1)
                        ' Retry with the name as stored, leading "-" included, since the constant
                        ' list may hold either form.
                        If NodeIndex = -1 Then NodeIndex = BinarySearch(NodeList(i), ConstantNodeList, CompareOptions.LongThenString, -1, 0, -1)
                        If NodeIndex <> -1 Then ''' We have a constant node
                            TmpConstNodeList(ConstNodeCnt) = ConstantNodeList(NodeIndex)
                            ' Maps the list position to the data position. From here NodeIndex
                            ' addresses ConstantData, not the search result.
                            NodeIndex = ConstantNodeIndexes(NodeIndex)
                            TmpConstData(ConstNodeCnt) = ConstantData(NodeIndex)
                            ' Indexes are renumbered to the new positions. After the call
                            ' ConstantNodeIndexes and VaryingNodeIndexes map each entry to itself
                            ' (0, 1, 2 ...), matching the compacted ConstantData and VaryingData.
                            TmpConstNodeIndex(ConstNodeCnt) = ConstNodeCnt
                            ' Compacts the node arrays in place. The write position ConstNodeCnt +
                            ' VaryingNodeCnt never exceeds i, so no entry is overwritten before it
                            ' is read, and kept nodes stay in their original order. These arrays
                            ' are not shrunk, so entries at or past the new NoNodes are leftovers.
                            NodeList(ConstNodeCnt + VaryingNodeCnt) = NodeList(i)
                            NodeTypes(ConstNodeCnt + VaryingNodeCnt) = NodeTypes(i)
                            NodeTypeList(ConstNodeCnt + VaryingNodeCnt) = NodeTypeList(i)
                            NodeNosI(ConstNodeCnt + VaryingNodeCnt) = NodeNosI(i)
                            NodeSubmodelsI(ConstNodeCnt + VaryingNodeCnt) = NodeSubmodelsI(i)
                            ConstNodeCnt += 1
                        Else ''' We have a varying node
                            NodeIndex = BinarySearch(Node, VaryingNodeList, CompareOptions.LongThenString, -1, 0, -1)
                            ' Same fallback for the varying list: first the name without "-", then
                            ' as stored.
                            If NodeIndex = -1 Then NodeIndex = BinarySearch(NodeList(i), VaryingNodeList, CompareOptions.LongThenString, -1, 0, -1)
                            ' A node in neither list halts here; going on would index
                            ' VaryingNodeIndexes with -1.
                            If NodeIndex = -1 Then Stop
                            NodeIndex = VaryingNodeIndexes(NodeIndex) ''' Get Data Index
                            ' The varying list keeps the name without its leading "-". The
                            ' constant branch copies the entry as it stands in ConstantNodeList.
                            TmpVaryNodeList(VaryingNodeCnt) = IIf(NodeList(i).Substring(0, 1) = "-", NodeList(i).Substring(1), NodeList(i))
                            TmpVaryNodeIndex(VaryingNodeCnt) = VaryingNodeCnt
                            For j = 0 To VaryingData.GetUpperBound(1) ''' cycle though data for all timesteps
                                TmpVaryData(VaryingNodeCnt, j) = VaryingData(NodeIndex, j)
                            Next
                            NodeList(ConstNodeCnt + VaryingNodeCnt) = NodeList(i)
                            NodeTypes(ConstNodeCnt + VaryingNodeCnt) = NodeTypes(i)
                            NodeTypeList(ConstNodeCnt + VaryingNodeCnt) = NodeTypeList(i)
                            NodeNosI(ConstNodeCnt + VaryingNodeCnt) = NodeNosI(i)
                            NodeSubmodelsI(ConstNodeCnt + VaryingNodeCnt) = NodeSubmodelsI(i)
                            VaryingNodeCnt += 1
                        End If
                    Next
                    ''' Redimension ConstantNodeList to ConstNodeCnt and rebuild with new constant nodes.
                    ReDim ConstantNodeList(ConstNodeCnt - 1)
                    ' With a count of zero, ReDim to -1 gives an empty array rather than Nothing.
                    ReDim ConstantNodeIndexes(ConstNodeCnt - 1)
                    ReDim ConstantData(ConstNodeCnt - 1)
                    ''' Redimension VaryingNodeList to VaryingNodeCnt and rebuild with new varying nodes.
                    ReDim VaryingNodeList(VaryingNodeCnt - 1)
                    ReDim VaryingNodeIndexes(VaryingNodeCnt - 1)
                    ' The timestep bound is read from the old VaryingData before ReDim replaces
                    ' it, so the second dimension keeps its size. ReDim drops all contents, which
                    ' is why the kept rows were first copied into TmpVaryData.
                    ReDim VaryingData(VaryingNodeCnt - 1, VaryingData.GetUpperBound(1))

                    For i = 0 To ConstNodeCnt - 1
                        ConstantNodeList(i) = TmpConstNodeList(i)
                        ConstantNodeIndexes(i) = TmpConstNodeIndex(i)
                        ConstantData(i) = TmpConstData(i)
                    Next
                    For i = 0 To VaryingNodeCnt - 1
                        VaryingNodeList(i) = TmpVaryNodeList(i)
                        VaryingNodeIndexes(i) = TmpVaryNodeIndex(i)
                        For j = 0 To TmpVaryData.GetUpperBound(1)
                            VaryingData(i, j) = TmpVaryData(i, j)
                        Next
                    Next
                    ''' Cleanup
                    TmpConstNodeList = Nothing
                    TmpConstNodeIndex = Nothing
                    TmpConstData = Nothing
                    TmpVaryNodeList = Nothing
                    TmpVaryNodeIndex = Nothing
                    TmpVaryData = Nothing
                    ' From here NoNodes, not the length of NodeList and its parallel arrays, gives
                    ' the node count.
                    NoNodes = ConstNodeCnt + VaryingNodeCnt
                End If
            End Sub

            ''' <summary>
            ''' Routine to write out the DataSet definition to the session file.
            ''' </summary>
            ''' <param name="SessionTextStream">Reference to StreamWriter holding the session definition file</param>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                ' With no stream nothing is written, and the caller gets no error, only the
                ' message.
                If IsNothing(SessionTextStream) Then ''' First do some error trapping
                    MsgBox("Session Text Stream is not valid.  Exiting")
                Else
                    '''''''''''''''
                    ''' Section to output final dataset
                    Dim i, j As Integer
                    Dim TimestepOutput As String
                    ' ''Save Data to specified text file
                    Dim msg As String = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Beginning DataSet output to TextStream"
                    If DebugDataset Then MsgBox(msg)
                    With SessionTextStream
                        .WriteLine("[DataSet]")
                        .WriteLine("  File = " & SourceFile)
                        .WriteLine("  Format = " & SourceFormat)
                        .WriteLine("  Parameter = " & SourceParameter)
                        .WriteLine("  SheetName = " & SheetName)
                        .WriteLine("  Convert Time From = " & ConvertTimeFrom)
                        .WriteLine("  Convert Time To = " & ConvertTimeTo)
                        .WriteLine("  Convert Param1 From = " & ConvertParam1From)
                        .WriteLine("  Convert Param1 To = " & ConvertParam1To)
                        .WriteLine("  Convert Param2 From = " & ConvertParam2From)
                        .WriteLine("  Convert Param2 To = " & ConvertParam2To)
                        ' Booleans are written as True or False text, which CBool reads back.
                        .WriteLine("  Filter = " & FilterOutput)
                        .WriteLine("  FilterCriteria = " & FilterCriteria)
                        .WriteLine("  ReferencedNodes = " & ReferencedNodesOnly)
                        .WriteLine("  IncludeMin = " & IncludeMin)
                        .WriteLine("  IncludeAvg = " & IncludeAvg)
                        .WriteLine("  IncludeMax = " & IncludeMax)
                        .WriteLine("  IncludeTimeMin = " & IncludeTimeMin)
                        .WriteLine("  IncludeTimeMax = " & IncludeTimeMax)
                        .WriteLine("  IncludeDelta = " & IncludeDelta)
                        .WriteLine("  DoNotOutputNodalData = " & DoNotOutputNodalData)
                        .WriteLine("  SS Timestep Index = " & SSIndex)
                        .WriteLine("  TR Timestep Start Index = " & LastCycleStart)
                        .WriteLine("  TR Timestep End Index = " & LastCycleEnd)
                        TimestepOutput = "  Output Timesteps = "

                        ' With no flags or no timesteps the line is written with an empty value.
                        ' ReadFromSession skips empty values, so its own setting stays unchanged.
                        If Not (IsNothing(OutputTimeStepsBool)) And NoTimesteps > 0 Then ''' Run only if user object to all timesteps
                            Dim Repeatflag As Boolean = True ''' Assume true unless we find different T/F values.
                            For i = 0 To NoTimesteps - 1
                                ' One False is enough to rule out "All".
                                If OutputTimeStepsBool(i) = False Then Repeatflag = False : Exit For
                            Next
                            If Not (Repeatflag) Then ''' Set to false if we find one
                                Dim MaxConsTimesteps, TStepsBetweenGroup As Integer
                                Dim DataBeingRead As Boolean
                                MaxConsTimesteps = 0
                                TStepsBetweenGroup = 0
                                DataBeingRead = True
                                ' If the first flag is False the compact form is ruled out.
                                ' MaxConsTimesteps stays 0, the check loop below is skipped, and
                                ' the T/F list is written.
                                For i = 0 To NoTimesteps - 1
                                    ''' Determine if we are having a repeating pattern here
                                    ''' If the first timestep is false then we are not having a repeating pattern
                                    If MaxConsTimesteps = 0 And OutputTimeStepsBool(i) = False Then DataBeingRead = False : Exit For
                                    ''' The first Timstep is true, find out what the pattern is by checking
                                    ''' the next set of timesteps.  They must have the same pattern.
                                    If OutputTimeStepsBool(i) = True And MaxConsTimesteps = 0 And TStepsBetweenGroup = 0 Then
                                        If i < NoTimesteps - 1 Then
                                            If OutputTimeStepsBool(i + 1) = False Then
                                                ''' We got the max number of True timesteps
                                                MaxConsTimesteps = i + 1
                                            End If
                                        End If
                                    ElseIf OutputTimeStepsBool(i) = False And MaxConsTimesteps <> 0 And TStepsBetweenGroup = 0 Then
                                        If i < NoTimesteps - 1 Then
                                            ' All flags before the first False are True, so i + 1
                                            ' - MaxConsTimesteps counts the False steps. For
                                            ' TTFFFT, at i = 4 this gives 5 - 2 = 3.
                                            If OutputTimeStepsBool(i + 1) = True Then
                                                ''' We got the max number of False timesteps
                                                TStepsBetweenGroup = i + 1 - MaxConsTimesteps
                                            End If
                                        End If
                                    ElseIf MaxConsTimesteps <> 0 And TStepsBetweenGroup <> 0 Then
                                        Exit For
                                    End If
                                Next
                                ''' Now we have the Min and Max Number of T steps
                                ''' loop through the rest of the timesteps to test if we our pattern continues

                                i = 0
                                ' Walks the whole array and checks every group against the
                                ' pattern. Reaching NoTimesteps in the middle of a group still
                                ' counts as a match. If the False run reaches the end,
                                ' TStepsBetweenGroup stays 0 and the second True group fails the
                                ' check, so TTFFF is written as "TTFFF".
                                Do While MaxConsTimesteps <> 0
                                    For j = 1 To MaxConsTimesteps
                                        If OutputTimeStepsBool(i) = False Then DataBeingRead = False : GoTo FoundEnd
                                        i += 1
                                        If i = NoTimesteps Then GoTo FoundEnd
                                    Next
                                    For j = 1 To TStepsBetweenGroup
                                        If OutputTimeStepsBool(i) = True Then DataBeingRead = False : GoTo FoundEnd
                                        i += 1
                                        If i = NoTimesteps Then GoTo FoundEnd
                                    Next
                                Loop

FoundEnd:
                                If DataBeingRead Then
                                    ' Compact form "(on,off)": on is the leading run of True
                                    ' flags, off the following run of False. For TTFFFTTFFFTT,
                                    ' MaxConsTimesteps is 2 and TStepsBetweenGroup is 3, written
                                    ' "(2,3)". A partial last group is accepted.
                                    TimestepOutput += "(" & MaxConsTimesteps & "," & TStepsBetweenGroup & ")"
                                Else
                                    For i = 0 To NoTimesteps - 1
                                        TimestepOutput = TimestepOutput & IIf(OutputTimeStepsBool(i), "T", "F")
                                    Next
                                End If
                            Else
                                TimestepOutput = TimestepOutput & "All"
                            End If
                        End If
                        .WriteLine(TimestepOutput)
                        ' The blank line has no "=", which is what ends the reading loop of
                        ' ReadFromSession for this dataset.
                        .WriteLine("")
                    End With
                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": DataSet written output to TextStream"
                    If DebugDataset Then MsgBox(msg)
                End If
            End Sub

            ''' <summary>
            ''' Routine to read in the DataSet definition from the session file.
            ''' </summary>
            ''' <param name="SessionTextStream">Reference to Textstream holding the session definition file</param>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)
                Dim tmpArr() As Boolean
                If IsNothing(SessionTextStream) Then ''' First do some error trapping
                    MsgBox("Session Text Stream is not valid.  Exiting")
                Else
                    Dim i As Integer
                    Dim key, CurLine, ParamValue As String
                    Dim msg As String = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Beginning DataSet input from TextStream"
                    If DebugDataset Then MsgBox(msg)
                    Do
                        CurLine = SessionTextStream.ReadLine
                        If IsNothing(CurLine) Then Exit Do ''' End of the file, no need to read any further.
                        ' Any line without "=", such as the blank line WriteToSession writes after
                        ' each dataset or the next section header, ends this dataset.
                        If CurLine.IndexOf("=") = -1 Then Exit Do ''' Start of a new parameter, no need to read any further.
                        ''' now  get the parameter name and input value
                        key = CurLine.Substring(0, CurLine.IndexOf("=")).Trim

                        If CurLine.Substring(CurLine.IndexOf("=") + 1).Trim = "" Then ''' No value given
                            ParamValue = ""
                        Else
                            ParamValue = CurLine.Substring(CurLine.IndexOf("=") + 1).Trim
                        End If
                        ' Every value but the file name is read with SINDA85 replaced by
                        ' C&R_OUT.
                        If key <> "File" Then ParamValue = ParamValue.Replace("SINDA85", "C&R_OUT")
                        ' Empty values are skipped, so the field keeps whatever it held before.
                        If ParamValue = "" Then Continue Do
                        ''Evalute provided value and load proper variable
                        Select Case key
                            Case "File" ''This is the filename
                                SourceFile = ParamValue
                            Case "Format"
                                SourceFormat = ParamValue
                            Case "Parameter"
                                SourceParameter = ParamValue
                            Case "SheetName" ''This is the excel sheet name
                                SheetName = ParamValue
                            Case "Convert Time From" 'This is the Current  time conversion switch
                                ' CInt is narrowed into a Short field under Option Strict Off. A
                                ' value outside the Short range throws an OverflowException.
                                ConvertTimeFrom = CInt(ParamValue)
                            Case "Convert Param1 From" 'This is the current Param1 conversion switch
                                ConvertParam1From = CInt(ParamValue)
                            Case "Convert Param2 From" 'This is the current Param2 conversion switch
                                ConvertParam2From = CInt(ParamValue)
                            Case "Convert Time To" 'This is the Current  time conversion switch
                                ConvertTimeTo = CInt(ParamValue)
                            Case "Convert Param1 To" 'This is the current Param1 conversion switch
                                ConvertParam1To = CInt(ParamValue)
                            Case "Convert Param2 To" 'This is the current Param2 conversion switch
                                ConvertParam2To = CInt(ParamValue)
                            Case "Filter" 'This is the presence of  a filter
                                FilterOutput = CBool(ParamValue)
                            Case "FilterCriteria" 'This is the current filter
                                FilterCriteria = ParamValue
                            Case "ReferencedNodes"
                                ReferencedNodesOnly = CBool(ParamValue)
                            Case "IncludeMin"
                                IncludeMin = CBool(ParamValue)
                            Case "IncludeAvg"
                                IncludeAvg = CBool(ParamValue)
                            Case "IncludeMax"
                                IncludeMax = CBool(ParamValue)
                            Case "IncludeTimeMin"
                                IncludeTimeMin = CBool(ParamValue)
                            Case "IncludeTimeMax"
                                IncludeTimeMax = CBool(ParamValue)
                            Case "IncludeDelta"
                                IncludeDelta = CBool(ParamValue)
                            Case "DoNotOutputNodalData"
                                DoNotOutputNodalData = CBool(ParamValue)
                            Case "SS Timestep Index" 'This is the user specified SS timestep index
                                SSIndex = CInt(ParamValue)
                            Case "TR Timestep Start Index" ''This is the user specified first transient index
                                LastCycleStart = CInt(ParamValue)
                            Case "TR Timestep End Index" 'This is the user specified last transient index
                                LastCycleEnd = CInt(ParamValue)
                            Case "Output Timesteps" 'This is the user specified list of output timesteps
                                ' "All" and "(on,off)" set only the two interval fields.
                                ' OutputTimeStepsBool is filled only from a T/F list.
                                If ParamValue = "All" Then
                                    TimestepOutputInterval = 1
                                    TimestepSkipInterval = 0
                                ElseIf ParamValue.Substring(0, 1) = "(" Then
                                    ''This is a brief listing of options
                                    TimestepOutputInterval = CInt(ParamValue.Substring(1, ParamValue.IndexOf(",") - 1))
                                    ' For "(2,3)" the comma is at index 2. Substring(1, 1) gives
                                    ' "2", and Substring(3, 5 - 2 - 2) gives "3".
                                    TimestepSkipInterval = CInt(ParamValue.Substring(ParamValue.IndexOf(",") + 1, ParamValue.Length - ParamValue.IndexOf(",") - 2))
                                Else
                                    ReDim Preserve tmpArr(Len(ParamValue) - 1)
                                    For i = 0 To Len(ParamValue) - 1
                                        ' Any character other than "T" becomes False.
                                        tmpArr(i) = IIf(ParamValue.Substring(i, 1) = "T", True, False)
                                    Next
                                    OutputTimeStepsBool = tmpArr
                                End If
                            Case Else
                                ' An unknown key is reported, and reading goes on with the next
                                ' line.
                                MsgBox("Unknown parameter " & key & " found.")
                        End Select
                    Loop
                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": DataSet created from TextStream"
                    If DebugDataset Then MsgBox(msg)
                End If
            End Sub

            ''' <summary>
            ''' Method to Copy one dataset to another
            ''' </summary>
            ''' <returns>A clone of a dataset to another</returns>
            Public Function Clone() As tarpDataSet
                Dim NewDataset As New tarpDataSet
                Dim ni As Long
                With NewDataset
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
                    .IncludeMin = IncludeMin
                    .IncludeMax = IncludeMax
                    .IncludeAvg = IncludeAvg
                    .IncludeTimeMin = IncludeTimeMin
                    .IncludeTimeMax = IncludeTimeMax
                    .IncludeDelta = IncludeDelta
                    .DoNotOutputNodalData = DoNotOutputNodalData
                    .SSIndex = SSIndex
                    .LastCycleStart = LastCycleStart
                    .LastCycleEnd = LastCycleEnd
                    .TimestepOutputInterval = TimestepOutputInterval
                    .TimestepSkipInterval = TimestepSkipInterval
                    ' Node lists, node data and counts keep the new object's defaults.
                    ' GetUpperBound throws if OutputTimeStepsBool or TimeSteps is Nothing.
                    ReDim .OutputTimeStepsBool(OutputTimeStepsBool.GetUpperBound(0))
                    ReDim .TimeSteps(TimeSteps.GetUpperBound(0))
                    For ni = 0 To OutputTimeStepsBool.GetUpperBound(0)
                        ' Element-wise copies give the clone its own arrays, so changing its flags
                        ' leaves this dataset as it is.
                        .OutputTimeStepsBool(ni) = OutputTimeStepsBool(ni)
                        ' TimeSteps may be shorter than the flag array, and names past its end are
                        ' not copied. If it is longer, its extra entries are copied after this
                        ' loop.
                        If ni <= TimeSteps.GetUpperBound(0) Then .TimeSteps(ni) = TimeSteps(ni)
                    Next
                    For ni = OutputTimeStepsBool.GetUpperBound(0) + 1 To TimeSteps.GetUpperBound(0)
                        .TimeSteps(ni) = TimeSteps(ni)
                    Next
                End With
                Return NewDataset
            End Function

'   Section to hold all submodel data for a given dataset
            Public Class SubmodelData
                Public SubmodelName As String '   HOLD CURRENT SUBMODEL NAME
                Public IDList() As String
                Public IDIndexList() As String
                Public NoConstantIDs As Integer
                Public NoVaryingIDs As Integer
                Public DataList() As Data
                Public Class Data
                    Public IDType As Byte '   HOLD ID TYPE FOR EACH SUBMODEL NODE
                    Public WeightingFactor As Single '   HOLD Weighting Factor FOR EACH SUBMODEL NODE
                    Public ConstantData As Single = -99999.0F
                    Public VaryingData() As Single = Nothing
                    Public MinOverCycle As Single = -99999.0F
                    Public AvgOverCycle As Single = -99999.0F
                    Public MaxOverCycle As Single = -99999.0F
                End Class
            End Class

            Partial Public Class GroupAndParamCalculationWithArguments
                Public Toffset As Single
                Public WeightingFile As String
                Public UseT4Calculation As Boolean
                Public DataSet As tarpDataSet
            End Class
        End Class

    End Class
End Class
End Namespace
