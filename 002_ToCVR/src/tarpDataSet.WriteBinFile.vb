' Writes the data set's node names, submodel names, timestep times and node values to a binary
' file as one block. A BinaryWriter over a FileStream writes a fixed header, then the padded
' submodel names, then one record per node, then one record per selected timestep. The method
' first counts the selected timesteps and builds a sorted copy of SubmodelList for lookups. When
' asked, it sorts the node lists together with their data indexes, and then writes the parts in
' that order. It reassigns class arrays such as ConstantData and ConstantNodeIndexes while
' sorting, so those changes remain after the call. Runtime errors raised after the handler is set
' close the file and are reported in a message box.
Imports System.IO
Partial Public Class tarpDataSet

#Region "Write Data (Ascii .CVR or .tdms, or BINARY .BIN, .TDM)"

    'Save Data to a BINARY file (May be preferable for large datasets, smaller size, loads faster)
    Public Sub WriteDataToBINFile(Optional ByRef Filename As String = "", Optional ByVal Append As Boolean = False, Optional ByRef SortData As Boolean = False, Optional ByVal BoolTimestepsToOutput() As Boolean = Nothing)

        ' The Half1/Half2 arrays hold the two halves of a node list and its data indexes, used
        ' when the lists are sorted as two halves and merged while writing.
        Dim ConstantNodeIndexesHalf1() As Integer
        Dim ConstantNodeIndexesHalf2() As Integer
        Dim ConstantNodeListHalf1() As String
        Dim ConstantNodeListHalf2() As String
        Dim ParameterIndex As Byte 'Code for Parameter written to .CVR file. If ParameterIndex=0, Parameter = Temperature. If ParameterIndex=1, Parameter = Heat Input to Node.
        Dim VaryingNodeIndexesHalf1() As Integer
        Dim VaryingNodeIndexesHalf2() As Integer
        Dim VaryingNodeListHalf1() As String
        Dim VaryingNodeListHalf2() As String
        Dim j As Long
        Dim k As Long 'j loops nodes, k loops timesteps
        Dim s As FileStream
        ' Counts the timesteps actually exported; it goes into the header as a 16-bit value.
        Dim TimeStepCount As Integer
        ' Sets the fixed width that every submodel name is padded or cut to before it is written.
        Dim SubNodeCodeLength As Short
        Dim NoConstantNodesRead As Boolean = False
        Dim SortPriorToWriting As Boolean = False
        Dim BinDataCode As Byte 'Bin data Code. 0 = Single precision, 1 = double precision.
        Dim ParameterCode As Byte 'ID Code for Parameter
        Dim FileHasVariableTimeSteps As Boolean = True
        ' Holds the submodel part of a node name such as "MAIN.101", which is the text before the
        ' first ".", with any "-" removed.
        Dim CurrentNode As String
        ' Starts as a position in the sorted submodel copy, then becomes the byte index written
        ' with each node record.
        Dim SubmodelIndex As Integer
        Dim bw As System.IO.BinaryWriter

        'Open a binary file for writing to
        ' Filename is ByRef, so the caller's variable also receives this default path.
        If Filename = "" Then Filename = "c:\data.bin"
        ' OpenOrCreate keeps any bytes already in the file, so the Append test below either moves
        ' to the end or truncates. The file is opened before On Error is set, so an exception here
        ' goes to the caller rather than to L0.
        s = New FileStream(Filename, FileMode.OpenOrCreate)
        bw = New BinaryWriter(s)

        SubNodeCodeLength = 8 'If no submodels are in data then use default node code length of 8. If submodel are present, expand as necessary to widest submodel name

        BinDataCode = 0

        ' From here on, any runtime error, including overflow in the CType conversions below,
        ' jumps to L0.
        On Error GoTo L0

        TimeStepCount = NoTimeSteps

        'Determine No of Timesteps that will be exported
        If Not IsNothing(BoolTimestepsToOutput) Then
            ' The flag array is read from index 1, matching the timestep loop below, and index 0
            ' is ignored. For example, with flags(1)=True, flags(2)=False and flags(3)=True,
            ' TimeStepCount is 2.
            TimeStepCount = 0
            For j = 1 To BoolTimestepsToOutput.GetUpperBound(0)
                If BoolTimestepsToOutput(j) Then TimeStepCount += 1
            Next
        Else 'Assume All timesteps are to be exported
            ' With no selection given, a flag array with indexes 0..NoTimeSteps is built and
            ' entries 1..NoTimeSteps are set True, so every timestep is counted and written.
            ReDim BoolTimestepsToOutput(TimeStepCount)
            For j = 1 To BoolTimestepsToOutput.GetUpperBound(0)
                BoolTimestepsToOutput(j) = True
            Next
        End If

        SubNodeCodeLength = 8
        ' The final value of 256 sets the padded name width written below, and it also makes
        ' BinDataCode become 2.
        SubNodeCodeLength = 256

        ' Makes a copy of SubmodelList plus a map of original positions, so the copy can be sorted
        ' for BinarySearch while SubmodelList keeps the order in which the names are written to
        ' the file.
        Dim TempSubmodelList(SubmodelList.GetUpperBound(0)) As String
        Dim TempSubmodelListX(SubmodelList.GetUpperBound(0)) As Integer
        For j = 0 To SubmodelList.GetUpperBound(0)
            TempSubmodelList(j) = SubmodelList(j)
            TempSubmodelListX(j) = j
        Next
        ' TempSubmodelListX is passed as the companion array, so after sorting,
        ' TempSubmodelListX(i) gives the original SubmodelList position of TempSubmodelList(i).
        QuickSort(TempSubmodelList, 0, SubmodelList.GetUpperBound(0), True, CompareOptions.LongThenString, TempSubmodelListX, Nothing, Nothing, Nothing, -1, False)

        '=======================================================
        'Determine ID Code for Parameter To write to CVR.
        '=======================================================
        ParameterCode = 255
        Select Case SourceFormat
            Case "SINDA/G", "SINDA85", "ESABLK", "TAK2000"
        End Select


        'Default BIN Ascii Data Code is 0 for single precision (offers same result as text .cvr ascii file)
        BinDataCode = 0

        ' Codes 0 and 2 write each time and value as a 4-byte Single, and codes 1 and 3 write an
        ' 8-byte Double. Since SubNodeCodeLength is 256 here, the code written is 2.
        If SubNodeCodeLength = 256 Then BinDataCode = 2 'Same as .15f i.e. single precision

        'Move to the end of the file before appending data
        If Append Then
            ' Appending places a new, complete header-and-data block after whatever the file
            ' already holds.
            s.Position = s.Length
        Else
            ' Without this truncation, a shorter new write would leave stale bytes from the old
            ' file after the new data.
            s.SetLength(0)
        End If

        ' FileHeader collects the stream offset after each stage as text; for a new file it starts
        ' as "Start:0".
        Dim FileHeader As String = "Start:" & s.Position

        'Write File Header to BINARY file
        Dim ConstantNodeCount As Integer

        ConstantNodeCount = 0

        'ConstantData Counting
        Dim NodeNumbersContainedInNodeStrings(NodeNosI.GetUpperBound(0)) As Byte
        If ConstantData.GetUpperBound(0) > 1 Then
            ConstantNodeCount = ConstantNodeList.GetUpperBound(0) + 1
        End If

        ' With both flags set, each node of NodeNosI goes to the varying list when its byte in
        ' NodeNumbersContainedInNodeStrings is nonzero, and to the constant list otherwise. The
        ' position j is kept as the node's data index.
        If SortData And NoConstantNodesRead Then        'Sort the VaryingNodeLists into Lists Of Nodes For Which Data Is Available and Lists of Nodes For Which Data Is Not Available
            ReDim VaryingNodeList(NodeNosI.GetUpperBound(0) - ConstantNodeCount)
            ReDim ConstantNodeList(ConstantNodeCount)
            Dim ConstantNodeCount2 As Integer = 0
            Dim VaryingNodeCount2 As Integer = 0
            For j = 0 To NodeNosI.GetUpperBound(0)
                If NodeNumbersContainedInNodeStrings(j) Then         'If there is VaryingData for a node
                    VaryingNodeList(VaryingNodeCount2) = NodeNosI(j)
                    VaryingNodeIndexes(VaryingNodeCount2) = j
                    VaryingNodeCount2 += 1
                Else
                    ConstantNodeList(ConstantNodeCount2) = NodeNosI(j)
                    ConstantNodeIndexes(ConstantNodeCount2) = j
                    ConstantNodeCount2 += 1
                End If
            Next
        Else
            If SortData Then
                ' ConstantData is rebuilt in list order. For example, a list {"B.2","A.1"} with
                ' indexes {5,3} turns ConstantData into {data5,data3} and the indexes into {0,1}.
                ' ConstantData is then trimmed to the list length.
                Dim ConstantSorted(ConstantNodeList.GetUpperBound(0)) As Single
                For j = 0 To ConstantNodeList.GetUpperBound(0)
                    ConstantSorted(j) = ConstantData(ConstantNodeIndexes(j))
                    ConstantNodeIndexes(j) = j
                Next
                For j = 0 To ConstantNodeList.GetUpperBound(0)
                    ConstantData(j) = ConstantSorted(j)
                Next
                ReDim Preserve ConstantNodeIndexes(ConstantNodeList.GetUpperBound(0))
                ReDim Preserve ConstantData(ConstantNodeList.GetUpperBound(0))
            End If
        End If

        'Sort The Node Lists and their Indexes
        If SortData Then
            If Not SortPriorToWriting Then
                ' Each node list is sorted together with its index array. The writes below read
                ' ConstantData and VaryingData through those indexes, so each index must stay
                ' paired with its node name.
                If ConstantNodeList.Length > 0 Then QuickSort(ConstantNodeList, 0, ConstantNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, ConstantNodeIndexes, Nothing, Nothing, Nothing, -1, False)
                If VaryingNodeList.Length > 0 Then QuickSort(VaryingNodeList, 0, VaryingNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False)
            Else
                ' In the split path, each list is cut into two halves that are sorted separately.
                ' The halves are merged later, at write time.
                Dim l2 As Integer
                Dim l3 As Integer
                ' A list with one entry goes wholly into Half1. Half2 gets a single empty slot,
                ' which the merge start skips.
                If ConstantNodeList.GetUpperBound(0) = 0 Then
                    ReDim ConstantNodeListHalf1(Int(ConstantNodeList.GetUpperBound(0)))
                    ReDim ConstantNodeIndexesHalf1(Int(ConstantNodeList.GetUpperBound(0)))
                    ReDim ConstantNodeListHalf2(0)
                    ReDim ConstantNodeIndexesHalf2(0)
                    For l2 = 0 To Int(ConstantNodeList.GetUpperBound(0))
                        ConstantNodeListHalf1(l2) = ConstantNodeList(l2)
                        ConstantNodeIndexesHalf1(l2) = ConstantNodeIndexes(l2)
                    Next
                Else
                    ReDim ConstantNodeListHalf1(Int(ConstantNodeList.GetUpperBound(0) / 2))
                    ReDim ConstantNodeIndexesHalf1(Int(ConstantNodeList.GetUpperBound(0) / 2))
                    ' Half2 is dimensioned one slot larger than the entries copied into it. For
                    ' upper bound 4, Half1 gets entries 0..2 and Half2 gets entries 3..4 in slots
                    ' 0..1, leaving slot 2 empty.
                    ReDim ConstantNodeListHalf2(ConstantNodeList.GetUpperBound(0) - Int(ConstantNodeList.GetUpperBound(0) / 2))
                    ReDim ConstantNodeIndexesHalf2(ConstantNodeList.GetUpperBound(0) - Int(ConstantNodeList.GetUpperBound(0) / 2))
                    For l2 = 0 To Int(ConstantNodeList.GetUpperBound(0) / 2)
                        ConstantNodeListHalf1(l2) = ConstantNodeList(l2)
                        ConstantNodeIndexesHalf1(l2) = ConstantNodeIndexes(l2)
                    Next
                    For l3 = Int(ConstantNodeList.GetUpperBound(0) / 2) + 1 To ConstantNodeList.GetUpperBound(0)
                        ConstantNodeListHalf2(l3 - Int(ConstantNodeList.GetUpperBound(0) / 2) - 1) = ConstantNodeList(l3)
                        ConstantNodeIndexesHalf2(l3 - Int(ConstantNodeList.GetUpperBound(0) / 2) - 1) = ConstantNodeIndexes(l3)
                    Next
                    ' Removes the trailing empty slot left by the sizing above, so the merge does
                    ' not read a Nothing name.
                    If IsNothing(ConstantNodeListHalf2(ConstantNodeListHalf2.GetUpperBound(0))) Then
                        ReDim Preserve ConstantNodeListHalf2(ConstantNodeListHalf2.GetUpperBound(0) - 1)
                        ReDim Preserve ConstantNodeIndexesHalf2(ConstantNodeIndexesHalf2.GetUpperBound(0) - 1)
                    End If
                    QuickSort(ConstantNodeListHalf1, 0, ConstantNodeListHalf1.GetUpperBound(0), True, CompareOptions.LongThenString, ConstantNodeIndexesHalf1, Nothing, Nothing, Nothing, -1, False)
                    QuickSort(ConstantNodeListHalf2, 0, ConstantNodeListHalf2.GetUpperBound(0), True, CompareOptions.LongThenString, ConstantNodeIndexesHalf2, Nothing, Nothing, Nothing, -1, False)
                End If

                ' The varying list is split and sorted in the same way as the constant list above.
                If VaryingNodeList.GetUpperBound(0) = 0 Then
                    ReDim VaryingNodeListHalf1(Int(VaryingNodeList.GetUpperBound(0)))
                    ReDim VaryingNodeIndexesHalf1(Int(VaryingNodeList.GetUpperBound(0)))
                    ReDim VaryingNodeListHalf2(0)
                    ReDim VaryingNodeIndexesHalf2(0)
                    For l2 = 0 To Int(VaryingNodeList.GetUpperBound(0))
                        VaryingNodeListHalf1(l2) = VaryingNodeList(l2)
                        VaryingNodeIndexesHalf1(l2) = VaryingNodeIndexes(l2)
                    Next
                Else
                    ReDim VaryingNodeListHalf1(Int(VaryingNodeList.GetUpperBound(0) / 2))
                    ReDim VaryingNodeIndexesHalf1(Int(VaryingNodeList.GetUpperBound(0) / 2))
                    ReDim VaryingNodeListHalf2(VaryingNodeList.GetUpperBound(0) - Int(VaryingNodeList.GetUpperBound(0) / 2))
                    ReDim VaryingNodeIndexesHalf2(VaryingNodeList.GetUpperBound(0) - Int(VaryingNodeList.GetUpperBound(0) / 2))
                    For l2 = 0 To Int(VaryingNodeList.GetUpperBound(0) / 2)
                        VaryingNodeListHalf1(l2) = VaryingNodeList(l2)
                        VaryingNodeIndexesHalf1(l2) = VaryingNodeIndexes(l2)
                    Next
                    For l3 = Int(VaryingNodeList.GetUpperBound(0) / 2) + 1 To VaryingNodeList.GetUpperBound(0)
                        VaryingNodeListHalf2(l3 - Int(VaryingNodeList.GetUpperBound(0) / 2) - 1) = VaryingNodeList(l3)
                        VaryingNodeIndexesHalf2(l3 - Int(VaryingNodeList.GetUpperBound(0) / 2) - 1) = VaryingNodeIndexes(l3)
                    Next
                    If IsNothing(VaryingNodeListHalf2(VaryingNodeListHalf2.GetUpperBound(0))) Then
                        ReDim Preserve VaryingNodeListHalf2(VaryingNodeListHalf2.GetUpperBound(0) - 1)
                        ReDim Preserve VaryingNodeIndexesHalf2(VaryingNodeIndexesHalf2.GetUpperBound(0) - 1)
                    End If
                    QuickSort(VaryingNodeListHalf1, 0, VaryingNodeListHalf1.GetUpperBound(0), True, CompareOptions.LongThenString, VaryingNodeIndexesHalf1, Nothing, Nothing, Nothing, -1, False)
                    QuickSort(VaryingNodeListHalf2, 0, VaryingNodeListHalf2.GetUpperBound(0), True, CompareOptions.LongThenString, VaryingNodeIndexesHalf2, Nothing, Nothing, Nothing, -1, False)
                End If
            End If
        End If


        ' SourceParameter values not listed leave ParameterIndex at 0, the same code as "T". No
        ' value maps to 11.
        Select Case SourceParameter 'Select ParameterIndex to fill header
            Case "T" : ParameterIndex = 0
            Case "Q" : ParameterIndex = 1
            Case "G" : ParameterIndex = 2
            Case "QS" : ParameterIndex = 3
            Case "QA" : ParameterIndex = 4
            Case "QE" : ParameterIndex = 5
            Case "QR" : ParameterIndex = 6
            Case "QI" : ParameterIndex = 7
            Case "GL" : ParameterIndex = 8
            Case "GR" : ParameterIndex = 9
            Case "Q""" : ParameterIndex = 10
            Case "C" : ParameterIndex = 12
        End Select

        ' Specific format and parameter pairs override the code above. For example, "Q" from "TSS"
        ' is first set to 1 and then to 13.
        If SourceParameter = "Q" And (SourceFormat = "Desktop" Or SourceFormat = "TSS") Then
            ParameterIndex = 13
        End If

        If SourceParameter = "BL" And SourceFormat = "TARP" Then
            ParameterIndex = 14
        End If

        If SourceParameter = "Sink" And SourceFormat = "TARP" Then
            ParameterIndex = 15
        End If


        'File Header Information.
        ConstantNodeCount = ConstantNodeList.GetUpperBound(0) + 1
        bw.Write(ParameterIndex) 'ColorCount/ParCode. 1st record. Byte. Parameter Code. If ParameterIndex=0, Parameter = Temperature. If ParameterIndex=1, Parameter = Heat Input to Node.
        bw.Write(BinDataCode) '2nd record. Bin data Code. 0 = Single precision, 1 = double precision.
        ' The value written is the upper bound of SubmodelList, not its length. Because the name
        ' loop starts at index 1, an upper bound of 3 writes 3 names. Above 255 the conversion
        ' overflows and control goes to L0.
        bw.Write(CType(SubmodelList.GetUpperBound(0), Byte)) '3rd record: Byte. Upper bound of the Submodel list
        bw.Write(ConstantNodeCount) '4th record: Integer. Constant NodeCount
        ' An empty varying list is replaced by one "" entry, so the later VaryingNodeList(0)
        ' checks have an element to test. Both this case and a lone "" entry are written as a
        ' count of 0.
        If VaryingNodeList.GetUpperBound(0) = -1 Then
            bw.Write(0) '5th record: Integer. Varying NodeCount (0 if there are no varying nodes).
            ReDim VaryingNodeList(0)
            VaryingNodeList(0) = ""
        Else 'Varying NodeList has entries
            If VaryingNodeList(0) = "" And VaryingNodeList.GetUpperBound(0) = 0 Then
                bw.Write(0)
            Else
                bw.Write(VaryingNodeList.GetUpperBound(0) + 1) '5th record: Integer. Varying NodeCount.
            End If
        End If
        ' The header stores the count as a Short, so more than 32767 selected timesteps overflow
        ' and end at L0.
        bw.Write(CType(TimeStepCount, Short)) '6th & last record: 16-bit integer with number of timesteps.

        FileHeader &= vbCrLf & "After Header:" & s.Position

        'Write Each Submodel to the BIN file
        Dim k2 As String ' Submodel Name as string
        ' Index 0 of SubmodelList is not written. BinaryWriter.Write(String) puts a length prefix
        ' before the text, so a 256-character ASCII name takes 258 bytes.
        For j = 1 To SubmodelList.GetUpperBound(0)
            k2 = SubmodelList(j)

            'If submodel name is longer than Max allowed name length, then truncate it
            'Otherwise If the submodule name is shorter than SubNodeCodeLength, then append sufficient spaces to equal SubNodeCodeLength
            If k2.Length > SubNodeCodeLength Then
                k2 = k2.Substring(0, SubNodeCodeLength)
            Else
                ' Padding with spaces gives every name the same character width, so a reader can
                ' treat the name table as fixed-size entries.
                k2 &= Space(SubNodeCodeLength - k2.Length)
            End If
            bw.Write(k2) ' Write submodel name as a string
        Next j

        FileHeader &= vbCrLf & "After SubmodelList:" & s.Position

        ' Each node record is a submodel index byte, then the node number as a 4-byte Integer,
        ' plus the NodeWeighting value when ParameterIndex is 15.
        If SortData Or (FileHasVariableTimeSteps) Then 'If the data was sorted, or the number of output times is variable, then include both the submodel & node for each entry
            'For each node, write the node submodel (indexed) followed by the node number (integer format)
            For j = 0 To ConstantNodeList.GetUpperBound(0)
                ' Each node name must contain "."; otherwise Substring receives a length of -1,
                ' which throws and goes to L0.
                CurrentNode = ConstantNodeList(j).Substring(0, ConstantNodeList(j).IndexOf(".")).Replace("-", "")
                ' The lookup runs on the sorted copy, and TempSubmodelListX then turns the hit
                ' back into the name's position in SubmodelList. The names were written from
                ' SubmodelList(1), so one less is its position in the name list written above.
                SubmodelIndex = BinarySearch(CurrentNode, TempSubmodelList, CompareOptions.LongThenString, -1, 0)
                If SubmodelIndex = -1 Then
                    Stop
                End If
                ' A hit on SubmodelList(0) gives -1, which cannot convert to Byte and sends
                ' control to L0.
                SubmodelIndex = TempSubmodelListX(SubmodelIndex) - 1
                bw.Write(CType(SubmodelIndex, Byte))
                ' The text after the first "." must convert to an Integer, for example "101" from
                ' "MAIN.101".
                bw.Write(CType(ConstantNodeList(j).Substring(ConstantNodeList(j).IndexOf(".") + 1), Integer))
                ' Sink records carry the node's weight, constant nodes' first in NodeWeighting.
                If ParameterIndex = 15 Then bw.Write(NodeWeighting(j))
            Next

            For j = 0 To VaryingNodeList.GetUpperBound(0)
                ' Skips the single "" placeholder entry that stands for an empty varying list.
                If VaryingNodeList(0) <> "" Then
                    CurrentNode = VaryingNodeList(j).Substring(0, VaryingNodeList(j).IndexOf(".")).Replace("-", "")
                    SubmodelIndex = BinarySearch(CurrentNode, TempSubmodelList, CompareOptions.LongThenString, -1, 0)
                    If SubmodelIndex = -1 Then
                        Stop
                    End If
                    SubmodelIndex = TempSubmodelListX(SubmodelIndex) - 1
                    bw.Write(CType(SubmodelIndex, Byte))
                    bw.Write(CType(VaryingNodeList(j).Substring(VaryingNodeList(j).IndexOf(".") + 1), Integer))
                    ' Varying nodes' weights follow the constant nodes' weights in NodeWeighting,
                    ' so their offset is j plus the constant node count.
                    If ParameterIndex = 15 Then bw.Write(NodeWeighting(j + ConstantNodeList.GetUpperBound(0) + 1))
                End If
            Next
        Else
            ' In this layout, records come from NodeSubmodelsI and NodeNosI by position j.
            ' Constant nodes not found in VaryingNodeList are written first, then those that are
            ' found.
            For j = 0 To ConstantNodeList.GetUpperBound(0)
                If BinarySearch(ConstantNodeList(j), VaryingNodeList, CompareOptions.LongThenString, -1, 0) = -1 Then
                    bw.Write(CType(NodeSubmodelsI(j), Byte))
                    bw.Write(CType(NodeNosI(j), Integer))
                End If
            Next

            For j = 0 To ConstantNodeList.GetUpperBound(0)
                If BinarySearch(ConstantNodeList(j), VaryingNodeList, CompareOptions.LongThenString, -1, 0) <> -1 Then
                    bw.Write(CType(NodeSubmodelsI(j), Byte))
                    bw.Write(CType(NodeNosI(j), Integer))
                End If
            Next
        End If

        FileHeader &= vbCrLf & "After Nodes:" & s.Position

        ' False only until the first selected timestep has been written. Constant node values are
        ' therefore written once, in that first block, and later blocks hold only the time and the
        ' varying values.
        Dim NeedToWriteTimes As Boolean = False

        'Write Times & Data across all nodes for each timestep
        For k = 1 To NoTimeSteps
            'Write Each Timestep & All Node Data for Each Timestep
            If BoolTimestepsToOutput(k) Then
                ' A time that fails IsNumericPlus is written as -99999 in the current precision,
                ' so every block still starts with a time value.
                If IsNumericPlus(TimeSteps(k - 1)) Then
                    If BinDataCode = 0 Then bw.Write(CType(TimeSteps(k - 1), Single))
                    If BinDataCode = 1 Then bw.Write(CType(TimeSteps(k - 1), Double))
                    If BinDataCode = 2 Then bw.Write(CType(TimeSteps(k - 1), Single))
                    If BinDataCode = 3 Then bw.Write(CType(TimeSteps(k - 1), Double))
                Else
                    If BinDataCode = 0 Then bw.Write(CType(-99999, Single))
                    If BinDataCode = 1 Then bw.Write(CType(-99999, Double))
                    If BinDataCode = 2 Then bw.Write(CType(-99999, Single))
                    If BinDataCode = 3 Then bw.Write(CType(-99999, Double))
                End If

                Dim l As Integer
                Dim m As Integer
                'Constant Data Results Output
                If SortPriorToWriting And Not NeedToWriteTimes Then
                    ' Each half starts at slot 1 when slot 0 is empty, which covers the one-entry
                    ' case where Half2 holds only Nothing.
                    If Not IsNothing(ConstantNodeListHalf1(0)) Then
                        l = 0
                    Else
                        l = 1
                    End If
                    If Not IsNothing(ConstantNodeListHalf2(0)) Then
                        m = 0
                    Else
                        m = 1
                    End If
                    ' Merges the two sorted halves. Each step writes the value of whichever head
                    ' name is not greater, and Half1 wins ties. For example, Half1 {n1,n3} and
                    ' Half2 {n2}, with n1<n2<n3, write n1, n2, n3.
                    Do Until l > ConstantNodeListHalf1.GetUpperBound(0) And m > ConstantNodeListHalf2.GetUpperBound(0)        'Print out the output values in the correct order from the node arrangements and data indexes
                        ' Once one half is used up, the rest of the other half is written in
                        ' order.
                        If l > ConstantNodeListHalf1.GetUpperBound(0) Then
                            If Not NeedToWriteTimes Then
                                If BinDataCode = 0 Then
                                    bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Single)) 'Node Value
                                End If
                                If BinDataCode = 1 Then
                                    bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Double)) 'Node Value
                                End If
                                If BinDataCode = 2 Then
                                    bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Single)) 'Node Value
                                End If
                                If BinDataCode = 3 Then
                                    bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Double)) 'Node Value
                                End If
                            End If
                            m += 1
                        Else
                            If m > ConstantNodeListHalf2.GetUpperBound(0) Then
                                If Not NeedToWriteTimes Then
                                    If BinDataCode = 0 Then
                                        bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Single)) 'Node Value
                                    End If
                                    If BinDataCode = 1 Then
                                        bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Double)) 'Node Value
                                    End If
                                    If BinDataCode = 2 Then
                                        bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Single)) 'Node Value
                                    End If
                                    If BinDataCode = 3 Then
                                        bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Double)) 'Node Value
                                    End If
                                End If
                                l += 1
                            Else
                                If CompareValues(ConstantNodeListHalf1(l), ConstantNodeListHalf2(m), ">", CompareOptions.LongThenString) Then
                                    If Not NeedToWriteTimes Then
                                        If BinDataCode = 0 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Single)) 'Node Value
                                        End If
                                        If BinDataCode = 1 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Double)) 'Node Value
                                        End If
                                        If BinDataCode = 2 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Single)) 'Node Value
                                        End If
                                        If BinDataCode = 3 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf2(m)), Double)) 'Node Value
                                        End If
                                    End If
                                    m += 1
                                Else
                                    If Not NeedToWriteTimes Then
                                        If BinDataCode = 0 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Single)) 'Node Value
                                        End If
                                        If BinDataCode = 1 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Double)) 'Node Value
                                        End If
                                        If BinDataCode = 2 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Single)) 'Node Value
                                        End If
                                        If BinDataCode = 3 Then
                                            bw.Write(CType(ConstantData(ConstantNodeIndexesHalf1(l)), Double)) 'Node Value
                                        End If
                                    End If
                                    l += 1
                                End If
                            End If
                        End If
                    Loop
                Else
                    ' Writes the constant values in list order, looked up through
                    ' ConstantNodeIndexes. Nothing is written once NeedToWriteTimes is True.
                    For j = 0 To ConstantNodeList.GetUpperBound(0)
                        If Not NeedToWriteTimes Then
                            If BinDataCode = 0 Then
                                bw.Write(CType(ConstantData(ConstantNodeIndexes(j)), Single)) 'Node Value
                            End If
                            If BinDataCode = 1 Then
                                bw.Write(CType(ConstantData(ConstantNodeIndexes(j)), Double)) 'Node Value
                            End If
                            If BinDataCode = 2 Then
                                bw.Write(CType(ConstantData(ConstantNodeIndexes(j)), Single)) 'Node Value
                            End If
                            If BinDataCode = 3 Then
                                bw.Write(CType(ConstantData(ConstantNodeIndexes(j)), Double)) 'Node Value
                            End If
                        End If
                    Next
                End If

                'Varying Data Results Output
                If Not IsNothing(VaryingNodeList(0)) Then
                    ' The varying values are written for every selected timestep, taken from
                    ' column k-1 of VaryingData. This matches the 0-based TimeSteps array and the
                    ' 1-based flag array.
                    If VaryingNodeList(0) <> "" Then
                        If SortPriorToWriting Then
                            Dim lv As Integer
                            Dim mv As Integer
                            lv = 0
                            mv = 0
                            ' Performs the same two-half merge as for the constant nodes, but both
                            ' halves start at slot 0 and it runs for every selected timestep.
                            Do Until lv > VaryingNodeListHalf1.GetUpperBound(0) And mv > VaryingNodeListHalf2.GetUpperBound(0) 'Print out the output values in the correct order from the node arrangements and data indexes
                                If lv > VaryingNodeListHalf1.GetUpperBound(0) Then
                                    If BinDataCode = 0 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Single)) 'Node Value
                                    If BinDataCode = 1 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Double)) 'Node Value
                                    If BinDataCode = 2 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Single)) 'Node Value
                                    If BinDataCode = 3 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Double)) 'Node Value
                                    mv += 1
                                Else
                                    If mv > VaryingNodeListHalf2.GetUpperBound(0) Then
                                        If BinDataCode = 0 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Single)) 'Node Value
                                        If BinDataCode = 1 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Double)) 'Node Value
                                        If BinDataCode = 2 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Single)) 'Node Value
                                        If BinDataCode = 3 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Double)) 'Node Value
                                        lv += 1
                                    Else
                                        If CompareValues(VaryingNodeListHalf1(lv), VaryingNodeListHalf2(mv), ">", CompareOptions.LongThenString) Then
                                            If BinDataCode = 0 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Single)) 'Node Value
                                            If BinDataCode = 1 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Double)) 'Node Value
                                            If BinDataCode = 2 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Single)) 'Node Value
                                            If BinDataCode = 3 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf2(mv), k - 1), Double)) 'Node Value
                                            mv += 1
                                        Else
                                            If BinDataCode = 0 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Single)) 'Node Value
                                            If BinDataCode = 1 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Double)) 'Node Value
                                            If BinDataCode = 2 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Single)) 'Node Value
                                            If BinDataCode = 3 Then bw.Write(CType(VaryingData(VaryingNodeIndexesHalf1(lv), k - 1), Double)) 'Node Value
                                            lv += 1
                                        End If
                                    End If
                                End If
                            Loop
                        Else
                            ' Writes the values in VaryingNodeList order, so they match the
                            ' varying node records written earlier in the file.
                            For j = 0 To VaryingNodeList.GetUpperBound(0)
                                If VaryingNodeList(0) <> "" Then
                                    If BinDataCode = 0 Then bw.Write(CType(VaryingData(VaryingNodeIndexes(j), k - 1), Single)) 'Node Value
                                    If BinDataCode = 1 Then bw.Write(CType(VaryingData(VaryingNodeIndexes(j), k - 1), Double)) 'Node Value
                                    If BinDataCode = 2 Then bw.Write(CType(VaryingData(VaryingNodeIndexes(j), k - 1), Single)) 'Node Value
                                    If BinDataCode = 3 Then bw.Write(CType(VaryingData(VaryingNodeIndexes(j), k - 1), Double)) 'Node Value
                                End If
                            Next
                        End If
                    End If
                End If
                ' Records the offset after each timestep. For example, a first block with 2
                ' constant and 3 varying Single values plus its time ends 24 bytes after "After
                ' Nodes".
                FileHeader &= vbCrLf & "After Timestep " & k.ToString & ":" & s.Position
                ' Set after every written block, so only the first selected timestep's block
                ' contains the constant values.
                NeedToWriteTimes = True
            End If
        Next k

        ' Closing the writer flushes any buffered bytes, and the file is complete only after this.
        If Not IsNothing(bw) Then bw.Close()
        If Not IsNothing(s) Then s.Close()

        Exit Sub
L0:
        ' The error path closes the file and shows Err.Description. The method then returns
        ' normally, so the caller receives no exception, and the partly written file stays on
        ' disk.
        If Not IsNothing(bw) Then bw.Close()
        If Not IsNothing(s) Then s.Close()
        MsgBox("Error in WriteDataToBINFile Method of DataSet object:" & vbCrLf & Err.Description)
        Exit Sub
        Stop
        Resume
    End Sub

#End Region

End Class
