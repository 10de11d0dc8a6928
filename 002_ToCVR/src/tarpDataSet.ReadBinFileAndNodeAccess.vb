Option Strict On
Option Explicit On
Imports System.IO

Partial Public Class tarpDataSet

    Public Sub ReadDataFromBINFile(ByVal FileName As String, Optional ByVal Location As Integer = 0)

        ' A Nothing file name returns with no field changed.
        If IsNothing(FileName) Then GoTo Quit1
        Dim FS As System.IO.FileStream
        FS = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim BinReader As System.IO.BinaryReader
        BinReader = New System.IO.BinaryReader(FS)
        Try
        ' Location is the byte offset of this block's header within the file.
        BinReader.BaseStream.Position = CLng(Location)
        Dim FileType As Byte, FileDataType As Byte, NoSubmodels As Byte, NoFixedNodes As Integer, NoVaryingNodes As Integer
        ' This Short local hides Me.NoTimesteps until it is copied across below, so the header
        ' allows at most 32767 steps.
        Dim NoTimesteps As Short
        FileType = BinReader.ReadByte : FileDataType = BinReader.ReadByte : NoSubmodels = BinReader.ReadByte
        NoFixedNodes = BinReader.ReadInt32 : NoVaryingNodes = BinReader.ReadInt32 : NoTimesteps = BinReader.ReadInt16
        If Not HeaderCountsFit(BinReader.BaseStream, NoFixedNodes, NoVaryingNodes, NoTimesteps, True) Then
            BinReader.Close()
            FS.Close()
            Throw New InvalidDataException("The node and time step counts in the BIN file header do not match the file length.")
        End If

        ' These arrays are 1-based: the upper bound equals the count and element 0 stays unused,
        ' matching the read loops that start at 1.
        Dim SubmodelList(NoSubmodels) As String, NodeSubmodels(NoFixedNodes) As Byte, NodeNos(NoFixedNodes) As Integer
        Dim VaryingNodeSubmodels(NoVaryingNodes) As Byte, VaryingNodeNos(NoVaryingNodes) As Integer

        ' File type 11 and any value outside 0 to 15 leave SourceParameter as set by an earlier
        ' read. Types 1 and 13 both give "Q".
        Select Case FileType
            Case 0
                SourceParameter = "T"
            Case 1
                SourceParameter = "Q"
            Case 2
                SourceParameter = "G"
            Case 3
                SourceParameter = "QS"
            Case 4
                SourceParameter = "QA"
            Case 5
                SourceParameter = "QE"
            Case 6
                SourceParameter = "QR"
            Case 7
                SourceParameter = "QI"
            Case 8
                SourceParameter = "GL"
            Case 9
                SourceParameter = "GR"
            Case 10
                ' The doubled quote makes this the string Q followed by a quote mark.
                SourceParameter = "Q"""
            Case 11
                'currently nothing in ATHY that uses this
            Case 12
                SourceParameter = "C"
            Case 13
                SourceParameter = "Q"
            Case 14
                SourceParameter = "BL"
            Case 15
                SourceParameter = "Sink"
        End Select

        Dim Times() As Single, ConData() As Single, VaryData(,) As Single
        Dim TimesD() As Double, ConDataD() As Double, VaryDataD(,) As Double
        If FileDataType = 0 Or FileDataType = 2 Then 'single
            ReDim Times(NoTimesteps) : ReDim ConData(NoFixedNodes) : ReDim VaryData(NoVaryingNodes, NoTimesteps)
        Else 'double
            ReDim TimesD(NoTimesteps) : ReDim ConDataD(NoFixedNodes) : ReDim VaryDataD(NoVaryingNodes, NoTimesteps)
        End If

        'read SubmodelList
        Dim k As Integer
        For k = 1 To NoSubmodels
            SubmodelList(k) = BinReader.ReadString
        Next

        'read NodeSubmodels, and NodeNos
        For k = 1 To NoFixedNodes
            NodeSubmodels(k) = BinReader.ReadByte
            NodeNos(k) = BinReader.ReadInt32
        Next

        'read VaryingNodeSubmodels, and VaryingNodeNos
        For k = 1 To NoVaryingNodes
            VaryingNodeSubmodels(k) = BinReader.ReadByte
            VaryingNodeNos(k) = BinReader.ReadInt32
        Next

        'read Times
        If FileDataType = 0 Or FileDataType = 2 Then 'single
            Times(0) = BinReader.ReadSingle
        ElseIf FileDataType = 1 Or FileDataType = 3 Then 'double
            TimesD(0) = BinReader.ReadDouble
        End If

        'read ConData, VaryData at Time=0
        For k = 1 To NoFixedNodes + NoVaryingNodes
            ' At time 0 the file holds every constant value followed by every varying value. A k
            ' above NoFixedNodes is shifted down to a 1-based VaryData row.
            If (FileDataType = 0 Or FileDataType = 2) And k <= NoFixedNodes Then 'single
                ConData(k) = BinReader.ReadSingle
            ElseIf (FileDataType = 1 Or FileDataType = 3) And k <= NoFixedNodes Then 'double
                ConDataD(k) = BinReader.ReadDouble
            ElseIf (FileDataType = 0 Or FileDataType = 2) And k > NoFixedNodes Then 'single
                VaryData(k - NoFixedNodes, 0) = BinReader.ReadSingle
            ElseIf (FileDataType = 1 Or FileDataType = 3) And k > NoFixedNodes Then 'double
                VaryDataD(k - NoFixedNodes, 0) = BinReader.ReadDouble
            End If
        Next
        'now read Times and VaryData for the remaining times (constant data doesn't change with time)
        For i As Integer = 1 To NoTimesteps - 1
            ' Later steps hold one time followed by only the varying values, so each step is
            ' NoVaryingNodes + 1 values. With 0 or 1 steps this loop does not run.
            If FileDataType = 0 Or FileDataType = 2 Then 'single 
                Times(i) = BinReader.ReadSingle
            ElseIf FileDataType = 1 Or FileDataType = 3 Then 'double
                TimesD(i) = BinReader.ReadDouble
            End If
            For k = 1 To NoVaryingNodes
                If FileDataType = 0 Or FileDataType = 2 Then 'single
                    VaryData(k, i) = BinReader.ReadSingle
                ElseIf FileDataType = 1 Or FileDataType = 3 Then 'double
                    VaryDataD(k, i) = BinReader.ReadDouble
                End If
            Next
        Next

        BinReader.Close()
        FS.Close()

        'set NodeNosStr (i.e. NodeNames), NOTE - the first NoFixedNodes indexes of the NodeNos array correspond to the
        'ConData indexes (also indexed by NoFixedNodes), whereas the last NoVaryingNodes of the NodeNos array
        'correspond to the VaryData indexes
        ReDim NodeList(NoVaryingNodes + NoFixedNodes - 1)
        ' Names take the form "submodel.number", with fixed nodes first and varying nodes after,
        ' both in file order. The submodel byte indexes the 1-based SubmodelList.
        For i As Integer = 1 To NoFixedNodes + NoVaryingNodes
            If i <= NoFixedNodes Then
                NodeList(i - 1) = SubmodelList(CInt(NodeSubmodels(i))).Trim & "." & NodeNos(i).ToString
            Else
                NodeList(i - 1) = SubmodelList(CInt(VaryingNodeSubmodels(i - NoFixedNodes))).Trim & "." & VaryingNodeNos(i - NoFixedNodes).ToString
            End If
        Next
        Me.NoNodes = NoFixedNodes + NoVaryingNodes

        'set Times
        ReDim TimeSteps(NoTimesteps)
        Me.NoTimesteps = NoTimesteps
        For i As Integer = 0 To NoTimesteps
            If FileDataType = 0 Or FileDataType = 2 Then 'single
                TimeSteps(i) = CStr(Times(i))
            ElseIf FileDataType = 1 Or FileDataType = 3 Then 'double
                TimeSteps(i) = CStr(TimesD(i))
            End If
        Next

        'store data in ConstantNodeStrIndexes, ConstantData, VaryingNodeIndexes, VaryingData
If True Then
zzz312:
        'bug in VS renders some sections of code unbreakable, 
        'setting breakpoint on start of code gets around that
        ReDim ConstantNodeList(NoFixedNodes - 1)
        ' With a zero count, ReDim to -1 gives an empty array whose upper bound is -1, which the
        ' later loops and the lookups rely on.
        ReDim ConstantNodeIndexes(NoFixedNodes - 1)
        ReDim ConstantData(NoFixedNodes - 1)
        ReDim VaryingNodeList(NoVaryingNodes - 1)
        ReDim VaryingNodeIndexes(NoVaryingNodes - 1)
        ' VaryingData is 0-based in both dimensions, and row i comes from VaryData row i + 1.
        ReDim VaryingData(NoVaryingNodes - 1, NoTimesteps - 1)

        For i As Integer = 0 To NoFixedNodes - 1
            ConstantNodeList(i) = NodeList(i)
            ConstantNodeIndexes(i) = i
            If FileDataType = 0 Or FileDataType = 2 Then 'single 
                ConstantData(i) = ConData(i + 1)
            Else
                ' Double files are stored as Single from here on, so any precision beyond Single
                ' is dropped.
                ConstantData(i) = CSng(ConDataD(i + 1))
            End If
        Next

        For i As Integer = 0 To NoVaryingNodes - 1
            VaryingNodeList(i) = NodeList(i + NoFixedNodes)
            VaryingNodeIndexes(i) = i
            For j As Integer = 0 To NoTimesteps - 1
                If FileDataType = 0 Or FileDataType = 2 Then 'single
                    VaryingData(i, j) = VaryData(i + 1, j)
                Else
                    VaryingData(i, j) = CSng(VaryDataD(i + 1, j))
                End If
            Next
        Next


        'sort all varying and constant data so they are in the same order as the NodeList
        'this is very important for other parts of this application
        'first sort varying data, and constant data
        If NoVaryingNodes > 0 Then QuickSort(VaryingNodeList, 0, NoVaryingNodes - 1, True, CompareOptions.LongThenString, _
         VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False)
        ' VaryingNodeIndexes is passed with the varying sort and ConstantData with the constant
        ' sort. VaryingData rows keep file order, so a sorted VaryingNodeList position must go
        ' through VaryingNodeIndexes to reach its row.
        If NoFixedNodes > 0 Then QuickSort(ConstantNodeList, 0, NoFixedNodes - 1, True, CompareOptions.LongThenString, ConstantData, _
         Nothing, Nothing, Nothing, -1, False)


        'create new global NodeList(), and NodeListSorted() arrays that are in the same order as the constant and varying arrays
        Dim VaryingNodeCounter As Integer = 0
        Dim ConstantNodeCounter As Integer = 0
        Dim AllNodeCounter As Integer = 0
        ReDim NodeListSorted(NodeList.GetUpperBound(0))
        ' Merges the two sorted lists into NodeListSorted. It ends once both are used up, having
        ' written exactly NoNodes names.
        Do
            If VaryingNodeCounter > NoVaryingNodes - 1 And ConstantNodeCounter > NoFixedNodes - 1 Then Exit Do
            If VaryingNodeCounter > NoVaryingNodes - 1 Then
                NodeListSorted(AllNodeCounter) = ConstantNodeList(ConstantNodeCounter)
                ConstantNodeCounter = ConstantNodeCounter + 1
                AllNodeCounter = AllNodeCounter + 1
            ElseIf ConstantNodeCounter > NoFixedNodes - 1 Then
                NodeListSorted(AllNodeCounter) = VaryingNodeList(VaryingNodeCounter)
                VaryingNodeCounter = VaryingNodeCounter + 1
                AllNodeCounter = AllNodeCounter + 1
            ElseIf CompareValues(ConstantNodeList(ConstantNodeCounter), _
             VaryingNodeList(VaryingNodeCounter), "<", CompareOptions.LongThenString) Then 'this is neccessary to check for < rather than > 
                ' Because of the strict "<", a constant name and a varying name that compare equal
                ' put the varying one first.
                NodeListSorted(AllNodeCounter) = ConstantNodeList(ConstantNodeCounter)
                ConstantNodeCounter = ConstantNodeCounter + 1
                AllNodeCounter = AllNodeCounter + 1
            Else
                NodeListSorted(AllNodeCounter) = VaryingNodeList(VaryingNodeCounter)
                VaryingNodeCounter = VaryingNodeCounter + 1
                AllNodeCounter = AllNodeCounter + 1
            End If
        Loop

        'current output is set to all nodes and timesteps, in non-heirachical order
        ReDim OutputTimeStepsBool(Me.NoTimesteps)
        ReDim OutputTimeSteps(Me.NoTimesteps)
        ' Every step from 0 to NoTimesteps is marked for output.
        For i As Integer = 0 To Me.NoTimesteps
            OutputTimeStepsBool(i) = True
            OutputTimeSteps(i) = TimeSteps(i)
        Next
        ReDim OutputNodeList(NoNodes - 1)
        For i As Integer = 0 To NoNodes - 1
            OutputNodeList(i) = NodeList(i)
        Next
End If
        Finally
            BinReader.Close()
            FS.Close()
        End Try
        Exit Sub
Quit1:
    End Sub

    Public Function ReadHeaderFromBINFile(ByVal FileName As String, Optional ByVal Location As Integer = 0) As Integer

        If IsNothing(FileName) Then GoTo Quit1
        Dim FS As System.IO.FileStream
        FS = New FileStream(FileName, FileMode.Open, FileAccess.Read, FileShare.Read)
        Dim BinReader As System.IO.BinaryReader
        BinReader = New System.IO.BinaryReader(FS)
        Try
        BinReader.BaseStream.Position = Location
        Dim FileType As Byte, FileDataType As Byte, NoSubmodels As Byte, NoFixedNodes As Integer, NoVaryingNodes As Integer
        Dim NoTimesteps As Short
        FileType = BinReader.ReadByte : FileDataType = BinReader.ReadByte : NoSubmodels = BinReader.ReadByte
        NoFixedNodes = BinReader.ReadInt32 : NoVaryingNodes = BinReader.ReadInt32 : NoTimesteps = BinReader.ReadInt16
        If Not HeaderCountsFit(BinReader.BaseStream, NoFixedNodes, NoVaryingNodes, NoTimesteps, False) Then
            BinReader.Close()
            FS.Close()
            Throw New InvalidDataException("The node and time step counts in the BIN file header do not match the file length.")
        End If

        Dim StartODataBlockPos As Long
        ' Subtracts the 13 header bytes, so this equals Location.
        StartODataBlockPos = BinReader.BaseStream.Position - 1 - 1 - 4 - 4 - 2 'length of header
        Dim TotalLength As Long
        TotalLength = 13 'length of required PASTFH block
        'if this file is being read by an obsolete version of the BINRES program then
        'make sure that the block length of the PASTFH block is the length of the required block (=13)
        '(required PASTFH block shouldn't get changed, because it has only gotten longer so far, never shorter)
        If FileDataType < 2 Then
            ' Each submodel name counts as 9 bytes for data types 0 and 1 and as 258 bytes for
            ' types 2 and 3. Types 4 and above add nothing here.
            TotalLength = TotalLength + NoSubmodels * 9
        ElseIf FileDataType < 4 Then
            TotalLength = TotalLength + NoSubmodels * 258
        End If
        TotalLength = TotalLength + (NoFixedNodes + NoVaryingNodes) * 5
        ' Value size is 4*(1 + FileDataType Mod 2), which is 4 bytes for types 0 and 2 and 8 bytes
        ' for types 1 and 3. Example: type 1 with 2 submodels, 3 fixed nodes, 4 varying nodes and
        ' 5 steps gives 13 + 18 + 35 + 64 + 4*40 = 290 bytes.
        TotalLength = TotalLength + (NoFixedNodes + NoVaryingNodes + 1) * (4 * (1 + FileDataType Mod 2)) 'this is for the time at i=0 and Constant data at i = 0

        For i As Integer = 1 To NoTimesteps - 1
            TotalLength = TotalLength + (NoVaryingNodes + 1) * (4 * (1 + FileDataType Mod 2)) 'this is for the time and Varying data at i = 1:nTimesteps-1
        Next

        Select Case FileType
            Case 0
                SourceParameter = "T"
            Case 1
                SourceParameter = "Q"
            Case 2
                SourceParameter = "G"
            Case 3
                SourceParameter = "QS"
            Case 4
                SourceParameter = "QA"
            Case 5
                SourceParameter = "QE"
            Case 6
                SourceParameter = "QR"
            Case 7
                SourceParameter = "QI"
            Case 8
                SourceParameter = "GL"
            Case 9
                SourceParameter = "GR"
            Case 10
                SourceParameter = "Q"""
            Case 11
                'currently nothing in ATHY that uses this
            Case 12
                SourceParameter = "C"
            Case 13
                SourceParameter = "Q"
            Case 14
                SourceParameter = "BL"
            Case 15
                SourceParameter = "Sink"
        End Select

        ReDim TimeSteps(NoTimesteps)
        ReDim SubmodelList(NoSubmodels)
        Dim NodeSubmodels(NoFixedNodes) As Byte, NodeNos(NoFixedNodes) As Integer
        Dim VaryingNodeSubmodels(NoVaryingNodes) As Byte, VaryingNodeNos(NoVaryingNodes) As Integer

        'read in SubmodelList
        For i As Integer = 1 To NoSubmodels
            SubmodelList(i) = BinReader.ReadString
        Next

        'read in NodeSubmodel and NodeNos
        For i As Integer = 1 To NoFixedNodes
            NodeSubmodels(i) = BinReader.ReadByte
            NodeNos(i) = BinReader.ReadInt32
        Next

        'read in VaryingNodeSubmodel and VaryingNodeNos
        For i As Integer = 1 To NoVaryingNodes
            VaryingNodeSubmodels(i) = BinReader.ReadByte
            VaryingNodeNos(i) = BinReader.ReadInt32
        Next

        Dim ValueSize As Integer = CInt(IIf(FileDataType = 1 Or FileDataType = 3, 8, 4))
        TimeSteps(0) = ReadTimeStr(BinReader, ValueSize)
        'set the BinReader pointer after all the Constant Data at i = 0
        BinReader.BaseStream.Position = BinReader.BaseStream.Position + (NoFixedNodes + NoVaryingNodes) * ValueSize
        'read in time data at i = 1:NoTimesteps-1 only (Constant data doesn't change with time)

        For i As Integer = 1 To NoTimesteps - 1
            TimeSteps(i) = ReadTimeStr(BinReader, ValueSize)
            'move the BinReader pointer after the Varying data only 
            'because the Constant data doesn't change with time
            BinReader.BaseStream.Position = BinReader.BaseStream.Position + NoVaryingNodes * ValueSize
        Next

        'close the file (if file is open for a long time, may run into command line length
        'errors or something)
        BinReader.BaseStream.Position = StartODataBlockPos
        BinReader.BaseStream.Close()
        BinReader.Close()
        FS.Close()

        'set NodeNosStr (i.e. NodeNames), NOTE - the first NoFixedNodes indexes of the NodeNos array correspond to the
        'ConData indexes (also indexed by NoFixedNodes), whereas the last NoVaryingNodes of the NodeNos array
        'correspond to the VaryData indexes
        ReDim NodeList(NoVaryingNodes + NoFixedNodes - 1)
        'some node have been found that have times in them and therefore a VaryingNode
        'when NoFixedNodes should be. Assume the NoFixedNodes are the correct nodes and rest are VaryingNodes
        ReDim NodeListSorted(NoVaryingNodes + NoFixedNodes - 1)
        For i As Integer = 1 To NoFixedNodes + NoVaryingNodes
            If i <= NoFixedNodes Then
                NodeList(i - 1) = SubmodelList(CInt(NodeSubmodels(i))).Trim & "." & NodeNos(i).ToString
                NodeListSorted(i - 1) = SubmodelList(CInt(NodeSubmodels(i))).Trim & "." & NodeNos(i).ToString
            Else
                NodeList(i - 1) = SubmodelList(CInt(VaryingNodeSubmodels(i - NoFixedNodes))).Trim & "." & VaryingNodeNos(i - NoFixedNodes).ToString
                NodeListSorted(i - 1) = SubmodelList(CInt(VaryingNodeSubmodels(i - NoFixedNodes))).Trim & "." & VaryingNodeNos(i - NoFixedNodes).ToString
            End If
        Next
        ' Only NodeListSorted is sorted here, and NodeList stays in file order. This function does
        ' not build the constant and varying lists.
        QuickSort(NodeListSorted, 0, NodeListSorted.GetUpperBound(0), True, CompareOptions.LongThenString)

        Me.NoNodes = NoFixedNodes + NoVaryingNodes
        Me.NoTimesteps = NoTimesteps

        If True Then
            Dim ii As Integer, i As Integer, j As Integer, k As Integer

            j = 0
            i = 0
            k = 0

            ReDim OutputTimeStepsBool(Me.NoTimesteps)
            ReDim OutputTimeSteps(Me.NoTimesteps)
            For ii = 0 To Me.NoTimesteps
                OutputTimeStepsBool(ii) = True
                OutputTimeSteps(ii) = TimeSteps(ii)
            Next
            ReDim OutputNodeList(NoNodes - 1)
            For ii = 0 To NoNodes - 1
                OutputNodeList(ii) = NodeList(ii)
            Next
        End If
        ' The result is the block length in bytes measured from Location. A result of 0 means
        ' FileName was Nothing and nothing was read.
        ReadHeaderFromBINFile = CInt(TotalLength)
        Finally
            BinReader.Close()
            FS.Close()
        End Try
        Exit Function
Quit1:
        ReadHeaderFromBINFile = 0
    End Function

    Private Shared Function ReadTimeStr(ByVal BinReader As BinaryReader, ByVal ValueSize As Integer) As String
        If ValueSize = 8 Then Return CStr(BinReader.ReadDouble)
        Return CStr(BinReader.ReadSingle)
    End Function

    ''' <summary>
    ''' Minimum byte count that the header's counts imply, checked before any array is sized from
    ''' them. Each node entry takes 5 bytes (a Byte and an Int32) and each value is counted at 4
    ''' bytes. Submodel names are not counted, so passing does not prove the file is long enough.
    ''' Example: 3 fixed nodes, 4 varying nodes and 5 steps, with step data included, need 7*5 + 8*4
    ''' + 4*5*4 = 147 bytes.
    ''' </summary>
    Private Shared Function HeaderCountsFit(ByVal Stream As Stream, ByVal NoFixedNodes As Integer, ByVal NoVaryingNodes As Integer, _
     ByVal NoTimesteps As Short, ByVal IncludeTimestepData As Boolean) As Boolean
        ' Negative counts are rejected outright so they never reach a ReDim.
        If NoFixedNodes < 0 OrElse NoVaryingNodes < 0 OrElse NoTimesteps < 0 Then Return False
        Dim Remaining As Long = Stream.Length - Stream.Position
        ' CLng before the sum keeps two large Int32 counts from overflowing.
        Dim Required As Long = (CLng(NoFixedNodes) + NoVaryingNodes) * 5
        If IncludeTimestepData Then
            Required += (CLng(NoFixedNodes) + NoVaryingNodes + 1) * 4
            If NoTimesteps > 1 Then Required += (CLng(NoTimesteps) - 1) * (CLng(NoVaryingNodes) + 1) * 4
        End If
        Return Required <= Remaining
    End Function

#Region "overhead "

    ''' <summary>
    ''' Node indexes put constant nodes first: 0 up to the ConstantData upper bound are constants,
    ''' and anything above is a VaryingData row. Example: with 3 constants, index 5 reads
    ''' VaryingData row 2. TimeStepIndex is ignored for constants.
    ''' </summary>
    Public Function GetDataPoint(ByVal NodeIndex As Integer, ByVal TimeStepIndex As Integer) As Single
        If NodeIndex > ConstantData.GetUpperBound(0) Then
            Return VaryingData(NodeIndex - ConstantData.GetUpperBound(0) - 1, TimeStepIndex)
        Else
            Return ConstantData(NodeIndex)
        End If
    End Function

    Public Sub SetDataPoint(ByVal NodeIndex As Integer, ByVal TimeStepIndex As Integer, ByVal Value As Single)
        If NodeIndex > ConstantData.GetUpperBound(0) Then
            VaryingData(NodeIndex - ConstantData.GetUpperBound(0) - 1, TimeStepIndex) = Value
        Else
            ConstantData(NodeIndex) = Value
        End If
    End Sub

    ''' <summary>
    ''' Returns an index in the GetDataPoint numbering, or -1 if nothing matches. Each list is tried
    ''' with the name as given and then with "-" in front. A varying match is mapped through
    ''' VaryingNodeIndexes and offset by the constant count. A constant match is used as its sorted
    ''' position directly.
    ''' </summary>
    Public Function GetNodeIndex(ByVal NodeStr As String) As Integer
        Dim NodeIndex As Integer = -1

        ' ESABLK data whose parameter starts with G is searched with Text comparison, and the
        ' other paths use LongThenString. A binary search only finds names if the list is ordered
        ' under the same comparison.
        If SourceFormat = "ESABLK" And _
        SourceParameter.Substring(0, 1) = "G" Then 'Q(c or v) are ESABLK formatted and have the wrong indexes (I think even for TARP formatted?) 
            If VaryingNodeList.GetUpperBound(0) >= 0 Then
                NodeIndex = BinarySearch(NodeStr, VaryingNodeList, CompareOptions.Text, -1, 0)
                If NodeIndex = -1 Then
                    NodeIndex = BinarySearch("-" & NodeStr, VaryingNodeList, CompareOptions.Text, -1, 0)
                Else
                    NodeIndex = VaryingNodeIndexes(NodeIndex) + ConstantNodeIndexes.GetUpperBound(0) + 1
                    Return NodeIndex
                End If
            End If
            If ConstantNodeList.GetUpperBound(0) >= 0 Then
                If NodeIndex = -1 Then
                    NodeIndex = BinarySearch(NodeStr, ConstantNodeList, CompareOptions.Text, -1, 0)
                Else
                    ' Reached when the "-" retry on VaryingNodeList matched, so the result is
                    ' mapped as a varying node.
                    NodeIndex = VaryingNodeIndexes(NodeIndex) + ConstantNodeIndexes.GetUpperBound(0) + 1
                    Return NodeIndex
                End If
                If NodeIndex = -1 Then
                    NodeIndex = BinarySearch("-" & NodeStr, ConstantNodeList, CompareOptions.Text, -1, 0)
                End If
            End If
        Else
            If VaryingNodeList.GetUpperBound(0) >= 0 Then
                NodeIndex = BinarySearch(NodeStr, VaryingNodeList, CompareOptions.LongThenString, -1, 0)
                If NodeIndex = -1 Then
                    NodeIndex = BinarySearch("-" & NodeStr, VaryingNodeList, CompareOptions.LongThenString, -1, 0)
                Else
                    NodeIndex = VaryingNodeIndexes(NodeIndex) + ConstantNodeIndexes.GetUpperBound(0) + 1
                    Return NodeIndex
                End If
            End If
            If ConstantNodeList.GetUpperBound(0) >= 0 Then
                If NodeIndex = -1 Then
                    NodeIndex = BinarySearch(NodeStr, ConstantNodeList, CompareOptions.LongThenString, -1, 0)
                Else
                    NodeIndex = VaryingNodeIndexes(NodeIndex) + ConstantNodeIndexes.GetUpperBound(0) + 1
                    Return NodeIndex
                End If
                If NodeIndex = -1 Then
                    NodeIndex = BinarySearch("-" & NodeStr, ConstantNodeList, CompareOptions.LongThenString, -1, 0)
                End If
            End If
        End If

        Return NodeIndex
    End Function

    ''' <summary>
    ''' NodeStrIndexes is a reverse map that is built once and rebuilt only when its size no longer
    ''' matches NodeList. Names that GetNodeIndex cannot find leave their slot as Nothing.
    ''' </summary>
    Public Function GetNodeStr(ByVal NodeIndex As Integer) As String
        If IsNothing(NodeStrIndexes) OrElse NodeStrIndexes.GetUpperBound(0) <> NodeList.GetUpperBound(0) Then
            Dim NodeIndexTemp As Integer
            ReDim NodeStrIndexes(NodeList.GetUpperBound(0))
            For i As Integer = 0 To NodeList.GetUpperBound(0)
                NodeIndexTemp = GetNodeIndex(NodeList(i))
                If NodeIndexTemp <> -1 Then
                    NodeStrIndexes(NodeIndexTemp) = NodeList(i)
                End If
            Next
        End If
        Return NodeStrIndexes(NodeIndex)
    End Function

    ''' <summary>
    ''' Keeps only the nodes named in NodesToOutput, which must be sorted for BinarySearch. A
    ''' leading "-" on a NodeList name is dropped before matching.
    ''' </summary>
    Public Sub MakeNodeSubset(ByVal NodesToOutput() As String)
        'ePlot module   Make Node Subset 


        On Error GoTo Quiterr

        ' A single-element list (upper bound 0) leaves the data set unchanged.
        If NodesToOutput.GetUpperBound(0) = 0 Then Exit Sub

        With Me
            'need extra bracket in case values need to be changed to negative when seaching through 
            'NodesToOutput List

            Dim ii As Integer
            Dim j As Integer
            Dim k As Integer
            Dim ConstantCounter As Integer = 0
            Dim VaryingCounter As Integer = 0
            Dim j1 As Integer

            Dim NewConstantNodeList() As String
            ReDim NewConstantNodeList(.ConstantNodeList.GetUpperBound(0))

            Dim NewConstantNodeIndexes() As Integer
            ReDim NewConstantNodeIndexes(.ConstantNodeList.GetUpperBound(0))

            Dim NewConstantData() As Single
            ReDim NewConstantData(.ConstantNodeList.GetUpperBound(0))

            Dim NewVaryingNodeList() As String
            ReDim NewVaryingNodeList(.VaryingNodeList.GetUpperBound(0))

            Dim NewVaryingNodeIndexes() As Integer
            ReDim NewVaryingNodeIndexes(.VaryingNodeList.GetUpperBound(0))

            Dim NewVaryingData(,) As Single
            ReDim NewVaryingData(.VaryingNodeList.GetUpperBound(0), .VaryingData.GetUpperBound(1))

            Dim tempNodeStr As String

            'loooop through the .NodeList (Note: this NodeList corresponds to the NodesToOutputList noting that the minus sign, if  any
            'in front of the NodeName has been removed in the NodesToOutput list
            For ii = 0 To .NoNodes - 1
                tempNodeStr = CStr(IIf(.NodeList(ii).Substring(0, 1) = "-", _
                 .NodeList(ii).Substring(1), .NodeList(ii)))
                If Not BinarySearch(tempNodeStr, NodesToOutput) = -1 Then
                    'BinarySearch returns -1 if did not find match
                    'i.e. node name does match a node in NodeToOutputs

                    'find variables SortedNodeListIndex, VaryingNodeListIndex, that correspond to the nth NodeList Index in all the lists
                    tempNodeStr = CStr(IIf(.NodeList(ii).Substring(0, 1) = "-", _
                     .NodeList(ii).Substring(1), .NodeList(ii)))
                    j = BinarySearch(tempNodeStr, .ConstantNodeList)
                    If j = -1 Then j = BinarySearch(.NodeList(ii), .ConstantNodeList)

                    If j <> -1 Then
                        'BinarySearch returns -1 if did not find match
                        'i.e. node name does match a node in FixedNodeList
                        j = .ConstantNodeIndexes(j)
                        'increase ConstantCounter AFTER j's value is set noting that j corresponds to the ConstantCounter and not the loop counter, ii
                        NewConstantNodeList(ConstantCounter) = .ConstantNodeList(j)
                        NewConstantNodeIndexes(ConstantCounter) = ConstantCounter
                        NewConstantData(ConstantCounter) = .ConstantData(j)

                        'need to shift node arrays by the constant counter index because the constant arrays are a subset of the node arrays
                        ' and if the node is removed then it was because the constants aint there
                        .NodeList(ConstantCounter + VaryingCounter) = .NodeList(ii)
                        ' In both branches the write position ConstantCounter + VaryingCounter
                        ' never exceeds ii, so compacting in place only overwrites entries already
                        ' visited. NodeTypes, NodeTypeList, NodeNosI and NodeSubmodelsI must be at
                        ' least as long as NodeList, or the resulting error goes to Quiterr.
                        .NodeTypes(ConstantCounter + VaryingCounter) = .NodeTypes(ii)
                        .NodeTypeList(ConstantCounter + VaryingCounter) = .NodeTypeList(ii)
                        .NodeNosI(ConstantCounter + VaryingCounter) = .NodeNosI(ii)
                        .NodeSubmodelsI(ConstantCounter + VaryingCounter) = .NodeSubmodelsI(ii)

                        'get next ConstantCounter
                        ConstantCounter = ConstantCounter + 1
                    Else
                        tempNodeStr = CStr(IIf(.NodeList(ii).Substring(0, 1) = "-", _
                         .NodeList(ii).Substring(1), .NodeList(ii)))
                        k = BinarySearch(tempNodeStr, .VaryingNodeList)
                        If k = -1 Then k = BinarySearch(.NodeList(ii), .VaryingNodeList)

                        If k = -1 Then
                            'always try converting the negative to positive
                            Stop
                        End If

                        k = .VaryingNodeIndexes(k)
                        'increment counters AFTER index values are set, maybe NewNodeArray() = OldNodeArray( should not even be in loop!!
                        NewVaryingNodeList(VaryingCounter) = CStr(IIf(.NodeList(ii).Substring(0, 1) = "-", _
                         .NodeList(ii).Substring(1), .NodeList(ii)))
                        ' The kept nodes get fresh indexes 0 to n-1 in the order they were kept.
                        NewVaryingNodeIndexes(VaryingCounter) = VaryingCounter
                        For j1 = 0 To .VaryingData.GetUpperBound(1)
                            NewVaryingData(VaryingCounter, j1) = .VaryingData(k, j1)

                        Next

                        .NodeList(ConstantCounter + VaryingCounter) = .NodeList(ii)
                        .NodeTypes(ConstantCounter + VaryingCounter) = .NodeTypes(ii)
                        .NodeTypeList(ConstantCounter + VaryingCounter) = .NodeTypeList(ii)
                        .NodeNosI(ConstantCounter + VaryingCounter) = .NodeNosI(ii)
                        .NodeSubmodelsI(ConstantCounter + VaryingCounter) = .NodeSubmodelsI(ii)
                        'get next VaryingCounter
                        VaryingCounter = VaryingCounter + 1
                    End If
                End If

            Next


            ' With nothing kept, ReDim to -1 leaves these arrays empty.
            ReDim .ConstantNodeList(ConstantCounter - 1)
            ReDim .ConstantNodeIndexes(ConstantCounter - 1)
            ReDim .ConstantData(ConstantCounter - 1)
            ReDim .VaryingNodeList(VaryingCounter - 1)
            ReDim .VaryingNodeIndexes(VaryingCounter - 1)
            ReDim .VaryingData(VaryingCounter - 1, .VaryingData.GetUpperBound(1))

            For ii = 0 To ConstantCounter - 1
                .ConstantNodeList(ii) = NewConstantNodeList(ii)
                .ConstantNodeIndexes(ii) = NewConstantNodeIndexes(ii)
                .ConstantData(ii) = NewConstantData(ii)
            Next

            For ii = 0 To VaryingCounter - 1
                .VaryingNodeList(ii) = NewVaryingNodeList(ii)
                .VaryingNodeIndexes(ii) = NewVaryingNodeIndexes(ii)
                For j = 0 To NewVaryingData.GetUpperBound(1)
                    .VaryingData(ii, j) = NewVaryingData(ii, j)
                Next
            Next

            If VaryingCounter > 0 Then QuickSort(.VaryingNodeList, 0, VaryingCounter - 1, True, CompareOptions.LongThenString, _
             .VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False)
            If ConstantCounter > 0 Then QuickSort(.ConstantNodeList, 0, ConstantCounter - 1, True, CompareOptions.LongThenString, .ConstantData, _
             Nothing, Nothing, Nothing, -1, False)

            NewConstantNodeList = Nothing
            NewConstantNodeIndexes = Nothing
            NewConstantData = Nothing


            NewVaryingNodeList = Nothing
            NewVaryingNodeIndexes = Nothing
            NewVaryingData = Nothing
            ' NodeList and its parallel arrays keep their old length, and only their first NoNodes
            ' entries are meaningful after this.
            .NoNodes = ConstantCounter + VaryingCounter
            NodeStrIndexes = Nothing
        End With
        Exit Sub
Quiterr:
        ' Any runtime error ends here, and arrays changed before the error stay changed.
        MsgBox("Error encountered in tarpDataSet.MakeNodeSubset")
    End Sub

#End Region

End Class
