' Reads a binary file of submodel names, nodes and radk records into the shared tmmNodes and
' tmmConductors collections and the sorted key list tarpGlobals.tmmRadkNodeList. It also grows a
' subnetwork of nodes and conductors around chosen seeds, and can trim tmmConductors down to that
' subnetwork. Nodes and conductors are identified by string keys made of a submodel name followed
' by a number. Every lookup is a BinarySearch over arrays kept sorted by QuickSort with the
' LongThenString comparison, so each array is resorted after it is extended. FindSubNetwork
' returns sorted node and conductor key arrays built from tmmConductors; CompressSubNetwork takes
' that conductor array and removes every conductor not in it, so it runs after FindSubNetwork.
' Progress and cancellation go through the optional StatusBar and ProgressBar and the shared
' IsRunning flag.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility

Namespace TARP
Partial Public Class ThermalModel

  ' PURPOSE: This routine reads a binary radk file and returns the data in
  ' the existing thermal model arrays (tmmConductors, tmmNodes, etc.)

  '
  '                  Node Information
  '             1 byte or 2 bytes - unsigned char/short int  - for 255/65535 SubModels
  '             4 bytes - <long int>   - for node number
  '             4 byte  - <float> - capacitance value in calories
  Function ReadRadksFromBinaryFile(ByVal FileName As String, _
                                   Optional ByVal Location As Long = 1, _
                                   Optional ByVal FormOutput As Boolean = False, _
                                   Optional ByVal Status As StatusBar = Nothing, _
                                   Optional ByVal Progress As ProgressBar = Nothing) As Long
    ' Reads the header, the submodel names and the node records once, then makes two passes over
    ' the radk records. The first pass collects every distinct endpoint key into
    ' tarpGlobals.tmmRadkNodeList and sorts it; the second rereads the same bytes to build
    ' tmmConductors with endpoint positions into that sorted list. The function result is never
    ' assigned, so it returns 0 on every path.
    Dim ModelName As String
    Dim SubModels() As String
    Dim i As Integer
    Dim NodeI, NodeJ, CondI, CondJ As Integer
    Dim RadkRecordsStart As Long
    Dim PrevPercent, Increment As Byte
    Dim tarp_file As IO.FileStream
    Dim binary_reader As IO.BinaryReader
    On Error GoTo ShitOn
    Dim ShortSubForm As Boolean = False
    Dim FileVer As Integer

    ' Staging buffer of 5000 unsorted new endpoint keys, of which TempCount are filled; batching
    ' keeps the large list from being resorted after every single key.
    Dim YoBabyString() As String = New String(4999) {}
    Dim TempCount As Integer
    Dim NumNodesinList As Integer

    ' The three outputs are emptied first, so a cancel or error leaves them holding only what was
    ' read before it.
    ReDim tarpGlobals.tmmRadkNodeList(0)

    tmmConductors.Clear()
    tmmNodes.Clear()

    ReDim SubModels(0)
    SubModels(0) = ""

    PrevPercent = 0
    Increment = 5

    If Not IsNothing(Progress) Then Progress.Visible = True

    If Not IsRunning Then GoTo bye

    tarp_file = New IO.FileStream(FileName, IO.FileMode.Open)

    binary_reader = New IO.BinaryReader(tarp_file)
    Dim SubmodelNameLength As Short
    Dim SubModelNumInFile As Short
    Dim NumNodesInFile As Integer
    Dim NumRadksInFile As Integer
    Dim NumSubmodelsInFile As Integer
    Dim ModelNodeCapVal As Single
    Dim ModelRadkVal As Single

    SubmodelNameLength = 8
    SubmodelNameLength = 256

    ' The header starts at byte offset Location, so with the default of 1 the byte at offset 0 is
    ' never read.
    tarp_file.Position = Location

    ' Header: a version byte, then a one-byte submodel count.
    FileVer = binary_reader.ReadByte
    NumSubmodelsInFile = binary_reader.ReadByte

    ' A zero count byte means the real count follows as a 16-bit value and every submodel index in
    ' the node and radk records is two bytes wide instead of one; for example the bytes 00 2C 01
    ' give 300 submodels.
    If NumSubmodelsInFile = 0 Then
      NumSubmodelsInFile = binary_reader.ReadInt16
      ShortSubForm = True
    End If

    NumNodesInFile = binary_reader.ReadInt32
    NumRadksInFile = binary_reader.ReadInt32

    ' The sign of the radk count chooses the name width: a header value of -1200 means 1200
    ' records with names kept to 256 characters, while 1200 means names kept to 8 characters.
    If NumRadksInFile < 0 Then
      SubmodelNameLength = 256
      NumRadksInFile = -NumRadksInFile
    Else
      SubmodelNameLength = 8
    End If

    If Not IsRunning Then GoTo bye

    ' SubModels is zero-based, so every submodel index in the records must be below NumSubmodelsInFile
    ' or the lookup raises an error into the handler.
    ReDim SubModels(NumSubmodelsInFile - 1)

    For i = 1 To NumSubmodelsInFile
      ' BinaryReader.ReadString reads a length-prefixed string. Padding and then trimming leaves
      ' only the cut to SubmodelNameLength and the loss of outer spaces, so with width 8 the name
      ' ABCDEFGHIJ becomes ABCDEFGH.
      ModelName = binary_reader.ReadString

      If ModelName.Length > SubmodelNameLength Then
        ModelName = ModelName.Substring(0, SubmodelNameLength)
      Else
        ModelName &= Space(SubmodelNameLength - ModelName.Length)
      End If
      SubModels(i - 1) = ModelName.Trim
    Next

    PrevPercent = 0
    Increment = 5

    If Not IsRunning Then GoTo bye
    ' Each node record is a submodel index, a 32-bit node number and a 32-bit float capacitance.
    For i = 1 To NumNodesInFile
      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If

      NodeI = binary_reader.ReadInt32
      ModelNodeCapVal = binary_reader.ReadSingle()

      ' Nodes are keyed by submodel name and signed node number, so node 12 of submodel WALL
      ' becomes WALL12.
      tmmNodes.Add(SubModels(SubModelNumInFile) & NodeI.ToString)
      tmmNodes.Item(tmmNodes.Count - 1).Submodel = SubModels(SubModelNumInFile)
      tmmNodes.Item(tmmNodes.Count - 1).NodeNo = NodeI
      tmmNodes.Item(tmmNodes.Count - 1).CapValue = ModelNodeCapVal
    Next

    ReDim tarpGlobals.tmmRadkNodeList(0)
    Dim FNodeRadkString As String
    Dim TNodeRadkString As String
    Dim Duplicate As Boolean
    Dim Counter2 As Integer

    NumNodesinList = 0

    ' Remembered so the second pass can seek back and parse the radk records again.
    RadkRecordsStart = tarp_file.Position

    ' Each radk record holds three pairs of submodel index and 32-bit number, then a float value
    ' and a closing 32-bit number. This pass uses only the second and third pairs, the two
    ' endpoint nodes; the rest is read just to keep the stream aligned.
    For i = 1 To NumRadksInFile
      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If
      NodeI = binary_reader.ReadInt32

      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If
      NodeJ = binary_reader.ReadInt32

      ' Minus signs are removed, so nodes -15 and 15 of submodel WALL both become the key WALL15
      ' and count as one endpoint.
      FNodeRadkString = SubModels(SubModelNumInFile) & NodeJ.ToString.Replace("---", "").Replace("-", "")
      Duplicate = False
      ' The sorted list is searched only once at least one batch has been flushed into it; before
      ' that it holds a single empty slot.
      If NumNodesinList > 0 Then
        If BinarySearch(FNodeRadkString, tarpGlobals.tmmRadkNodeList, Common.CompareOptions.LongThenString, -1, 0, -1) <> -1 Then
          Duplicate = True
        End If
      End If
      If Not Duplicate Then
        ' Keys not yet flushed sit unsorted in the buffer and are compared one by one.
        For Counter2 = 0 To TempCount - 1
          If FNodeRadkString = YoBabyString(Counter2) Then
            Duplicate = True
            Exit For
          End If
        Next Counter2
      End If
      If Not Duplicate Then
        YoBabyString(TempCount) = FNodeRadkString
        TempCount += 1

        ' The buffer is full at 5000 keys. The first flush grows the list from upper bound 0 to
        ' 4999, the second from 4999 to 9999, each time adding exactly 5000 slots that start at
        ' index NumNodesinList.
        If TempCount > YoBabyString.GetUpperBound(0) Then
          ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 4999 + IIf(NumNodesinList <> 0, 1, 0))
          For Counter2 = 1 To 5000
            tarpGlobals.tmmRadkNodeList(NumNodesinList + Counter2 - 1) = YoBabyString(Counter2 - 1)
          Next Counter2
          NumNodesinList = tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 1
          TempCount = 0
          YoBabyString = New String(4999) {}
          ' The whole list is resorted after each flush so the BinarySearch calls above stay
          ' valid.
          QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
        End If
      End If

      ' The far endpoint goes through the same duplicate check and batching as the first.
      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If
      NodeJ = binary_reader.ReadInt32
      TNodeRadkString = SubModels(SubModelNumInFile) & NodeJ.ToString.Replace("---", "").Replace("-", "")
      Duplicate = False
      If NumNodesinList > 0 Then
        If BinarySearch(TNodeRadkString, tarpGlobals.tmmRadkNodeList, Common.CompareOptions.LongThenString, -1, 0, -1) <> -1 Then
          Duplicate = True
        End If
      End If
      If Not Duplicate Then
        For Counter2 = 0 To TempCount - 1
          If TNodeRadkString = YoBabyString(Counter2) Then
            Duplicate = True
            Exit For
          End If
        Next Counter2
      End If
      If Not Duplicate Then
        YoBabyString(TempCount) = TNodeRadkString
        TempCount += 1

        If TempCount > YoBabyString.GetUpperBound(0) Then
          ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 4999 + IIf(NumNodesinList <> 0, 1, 0))
          For Counter2 = 1 To 5000
            tarpGlobals.tmmRadkNodeList(NumNodesinList + Counter2 - 1) = YoBabyString(Counter2 - 1)
          Next Counter2
          NumNodesinList = tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 1
          TempCount = 0
          YoBabyString = New String(4999) {}
          QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
        End If
      End If
      ' Read only to move past the end of the record; the second pass stores these values.
      ModelRadkVal = binary_reader.ReadSingle()
      CondI = binary_reader.ReadInt32

      If FormOutput Then
        ' Progress moves in steps of 5 percent; with 1000 records the first step is taken at
        ' record 101, where 10.1 exceeds 0 plus 5.
        If (i * 100L) / NumRadksInFile > PrevPercent + Increment Then
          PrevPercent = PrevPercent + Increment
          If Not IsNothing(Progress) Then
            Progress.Value = PrevPercent
            Progress.Refresh()
          End If
          If Not IsNothing(Status) Then
            MainForm.Refresh()
            Status.Panels(0).Text = "Reading Nodes from binary file.."
            Status.Panels(2).text = PrevPercent.ToString & "%"
            Status.Refresh()
          End If
          ' DoEvents lets the form handle input, which is how a cancel can clear IsRunning before
          ' it is tested.
          System.Windows.Forms.Application.DoEvents()
          If Not IsRunning Then
            If Not IsNothing(LogStream) Then
              LogStream.WriteLine("User Cancelled operation")
            End If
            ' Cancelling in this pass skips the final sort and the second pass, leaving
            ' tmmConductors empty and tmmRadkNodeList holding only flushed batches.
            GoTo bye
          End If
        End If
      End If

    Next

    ' Keys left in the buffer after the last record are appended and the list is sorted a last
    ' time; every lookup in the second pass depends on this sort. With no endpoints at all the
    ' list stays as one empty slot.
    If TempCount > 0 Then
      ReDim Preserve tarpGlobals.tmmRadkNodeList(NumNodesinList + TempCount - 1)
      For Counter2 = 1 To TempCount
        tarpGlobals.tmmRadkNodeList(NumNodesinList + Counter2 - 1) = YoBabyString(Counter2 - 1)
      Next Counter2
      QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
    End If

    ' Rewinds to the first radk record so the same bytes are parsed again, now into conductors.
    tarp_file.Position = RadkRecordsStart
    For i = 1 To NumRadksInFile
      ' Conductors are keyed by their 1-based record order, not by the conductor number read from
      ' the record.
      tmmConductors.Add(i.ToString)
      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If
      CondI = binary_reader.ReadInt32
      tmmConductors.Item(tmmConductors.Count - 1).CondNo = CondI
      ' The submodel of the conductor is stored as its raw index into the name table, not as the
      ' name.
      tmmConductors.Item(tmmConductors.Count - 1).SubmodelIndex = SubModelNumInFile
      tmmConductors.Item(tmmConductors.Count - 1).CondType = "K"

      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If
      NodeI = binary_reader.ReadInt32

      FNodeRadkString = SubModels(SubModelNumInFile) & NodeI.ToString.Replace("---", "").Replace("-", "")
      ' NodeIIndex is the position of the endpoint key in the sorted tmmRadkNodeList. The key is
      ' built as in the first pass, so the search finds it; these positions hold only while that
      ' list is not reordered.
      tmmConductors.Item(tmmConductors.Count - 1).NodeIIndex = BinarySearch(FNodeRadkString, tarpGlobals.tmmRadkNodeList, Common.CompareOptions.LongThenString, -1, 0, -1)

      If ShortSubForm = True Then
        SubModelNumInFile = binary_reader.ReadInt16
      Else
        SubModelNumInFile = binary_reader.ReadByte
      End If
      NodeJ = binary_reader.ReadInt32
      TNodeRadkString = SubModels(SubModelNumInFile) & NodeJ.ToString.Replace("---", "").Replace("-", "")
      tmmConductors.Item(tmmConductors.Count - 1).NodeJIndex = BinarySearch(TNodeRadkString, tarpGlobals.tmmRadkNodeList, Common.CompareOptions.LongThenString, -1, 0, -1)

      ModelRadkVal = binary_reader.ReadSingle()
      tmmConductors.Item(tmmConductors.Count - 1).CondValue = ModelRadkVal
      CondJ = binary_reader.ReadInt32
      ' The closing 32-bit number of the record is kept as IndexForNodeJ.
      tmmConductors.Item(tmmConductors.Count - 1).IndexForNodeJ = CondJ
      If FormOutput Then
        If (i * 100L) / NumRadksInFile > PrevPercent + Increment Then
          PrevPercent = PrevPercent + Increment
          If Not IsNothing(Progress) Then
            Progress.Value = PrevPercent
            Progress.Refresh()
          End If
          If Not IsNothing(Status) Then
            MainForm.Refresh()
            Status.Panels(0).Text = "Reading Radk definitions from binary file.."
            Status.Panels(2).text = PrevPercent.ToString & "%"
            Status.Refresh()
          End If
          System.Windows.Forms.Application.DoEvents()
          If Not IsRunning Then
            If Not IsNothing(LogStream) Then
              LogStream.WriteLine("User Cancelled operation")
            End If
            ' Leaving the loop falls into the cleanup below; conductors already added stay in
            ' tmmConductors.
            Exit For
          End If
        End If
      End If
    Next i
bye:
    If Not IsNothing(binary_reader) Then binary_reader.Close()
    If Not IsNothing(tarp_file) Then tarp_file.Close()
    Exit Function
' Any runtime error, such as reading past the end of the stream, lands here; the stream is closed
' and the partly filled collections are left as they are.
ShitOn:
    If Not IsNothing(binary_reader) Then binary_reader.Close()
    If Not IsNothing(tarp_file) Then tarp_file.Close()
    MsgBox("Error in ThermalModel.ReadRadksFromBinaryFile")
    Exit Function

  End Function

  Sub FindSubNetwork(ByVal NodeSubNetwork() As String, _
                    ByVal SubNetworkLevels As Byte, ByVal BoundaryNodes() As String, _
                    ByRef NodesToOutput() As String, _
                    ByRef CondsToOutput() As String, _
                    ByVal LocalGroups As tarpSession.tarpGroupCollection, _
                    Optional ByRef FormOutput As Boolean = False, _
                    Optional ByRef Status As StatusBar = Nothing, _
                    Optional ByRef Progress As ProgressBar = Nothing)
    '---------------------------------------------------------------------------------------------------
    ' PURPOSE: This routine takes a list of node numbers and the levels of the optimizing network
    ' around which you want a network generated as input.
    ' The output is a list of unique nodes numbers and conductor numbers which
    ' can be used in creating an output file.
    ' NOTE: If the Status bar control is passed, then status messages are filled
    ' in as it does the calling.
    ' __________________________________________________________________________________________________
    Dim SubNetwork2Nodes(), FixedNodesOnBorder() As String
    ' Works in two stages. The entries of NodeSubNetwork, read from index 1, become a sorted list
    ' of seed node keys. Each level then scans every conductor once, keeps those touching the
    ' current node list and collects their far ends as nodes for the next level; boundary nodes
    ' are kept in the output but never grown from.
    Dim FoundNodes() As String
    Dim StringTemp, StringINode1, StringJNode2, StringKCond As String
    Dim ReallyMembers As Boolean
    Dim NodeCounter, ModelCounter, LevelsCounter, FNodeCounter, CondCounter As Integer
    Dim GroupCounter, FoundNode As Integer
    Dim StartingPoint As Integer
    Dim NumNodesinOutputArray As Integer
    Dim NumCondinOutputArray As Integer
    Dim NumCondsBeforeLevel As Integer
    Dim temp1, temp2, temp3 As Integer
    Dim BoundaryNodesCounter As Integer
    ' Define percentage points at which to update progress bar      '
    Dim Increment As Integer   ' given number represents how often (percent  '
    Dim TempINode, TempJNode As Integer
    ' Unsorted, duplicate-free seed list with NumNodesinOutputArray filled slots; it grows by
    ' about 100 slots whenever it fills.
    ReDim SubNetwork2Nodes(100)
    On Error GoTo ErrorhandlerStart
    Increment = 5 '# added to Increment every time percentage is reported.'
    ReDim FixedNodesOnBorder(0)
    ' An entry names a group when it equals the group name or is a whole colon-separated part of
    ' its full name, so X matches A:X:B, A:X and X:B; the nodes of every such group, read from
    ' index 1, are added.
    For NodeCounter = 1 To NodeSubNetwork.GetUpperBound(0)
      StringTemp = NodeSubNetwork(NodeCounter)
      ReallyMembers = False
      For GroupCounter = 0 To LocalGroups.Count - 1
        If StringTemp = LocalGroups.Item(GroupCounter).GroupName Or LocalGroups.Item(GroupCounter).FullGroupName.IndexOf(":" & StringTemp & ":") <> -1 Or LocalGroups.Item(GroupCounter).FullGroupName Like "*:" & StringTemp Or LocalGroups.Item(GroupCounter).FullGroupName Like StringTemp & ":*" Then
          ReallyMembers = True
          For FNodeCounter = 1 To LocalGroups.Item(GroupCounter).NodesInGroup.GetUpperBound(0)
            StringINode1 = LocalGroups.Item(GroupCounter).NodesInGroup(FNodeCounter)
            For ModelCounter = 0 To NumNodesinOutputArray - 1
              ' Jumping out leaves ModelCounter below the count, which the test below reads as
              ' already present.
              If StringINode1 = SubNetwork2Nodes(ModelCounter) Then GoTo TerminateModel1
            Next ModelCounter
TerminateModel1:
            If ModelCounter = NumNodesinOutputArray Then
              SubNetwork2Nodes(NumNodesinOutputArray) = StringINode1
              NumNodesinOutputArray = NumNodesinOutputArray + 1
              If NumNodesinOutputArray > SubNetwork2Nodes.GetUpperBound(0) Then
                ReDim Preserve SubNetwork2Nodes(NumNodesinOutputArray + 100)
              End If

            End If
          Next FNodeCounter
        End If
      Next GroupCounter
      ' An entry that matched no group is taken as a node key itself.
      If Not ReallyMembers Then
        For ModelCounter = 0 To NumNodesinOutputArray - 1
          If StringTemp = SubNetwork2Nodes(ModelCounter) Then
            Exit For
          End If
        Next ModelCounter
        If ModelCounter = NumNodesinOutputArray Then
          SubNetwork2Nodes(NumNodesinOutputArray) = StringTemp
          NumNodesinOutputArray = NumNodesinOutputArray + 1
          If NumNodesinOutputArray > SubNetwork2Nodes.GetUpperBound(0) Then
            ReDim Preserve SubNetwork2Nodes(NumNodesinOutputArray + 100)
          End If
        End If
      End If
    Next NodeCounter

    ' Trims to the filled slots; with no seeds this gives an empty array, and the Else branch then
    ' returns single empty slots.
    ReDim Preserve SubNetwork2Nodes(NumNodesinOutputArray - 1)
    If SubNetwork2Nodes.GetUpperBound(0) >= 0 Then
      ReDim NodesToOutput(SubNetwork2Nodes.GetUpperBound(0))
      For NodeCounter = 0 To SubNetwork2Nodes.GetUpperBound(0)
        NodesToOutput(NodeCounter) = SubNetwork2Nodes(NodeCounter)
      Next NodeCounter
      ' Seeds are sorted so BinarySearch can test membership for each conductor end.
      QuickSort(NodesToOutput, 0, NodesToOutput.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)

      ' Go through the Number of Levels of connectivity
      For LevelsCounter = 1 To SubNetworkLevels
        ReDim FoundNodes(0)
        ' CondsToOutput is 1-based with slot 0 left empty. Its first size allows ten conductors
        ' per entry, so 5 entries give 41 slots, and it grows by about 1000 slots when full.
        If LevelsCounter = 1 Then ReDim CondsToOutput(10 * (NodeSubNetwork.GetUpperBound(0) - 1)) '  Go through all conductors and nodes, checking for connectivity and  '
        ' If connected, add this new node to our list and this new interconnect
        ' to list.  Check each node to see if it's already on our list of nodes or
        ' conductors. If not on the list, add it in the first avaliable space.
        FoundNode = 0
        ' Only the conductors of earlier levels, slots 1 to NumCondsBeforeLevel, are sorted and
        ' searched; the other slots are empty or not yet sorted.
        NumCondsBeforeLevel = NumCondinOutputArray

        ' With FormOutput set, Status and Progress are used without a Nothing check, so both must
        ' be passed.
        If FormOutput Then
          Status.Panels(0).Text = "Finding subnetwork at level " & LevelsCounter
          Status.Panels(2).Text = "0%"
          Progress.Value = 0

        End If

        For CondCounter = 0 To tmmConductors.Count - 1

          ' Keys are the submodel name followed by the absolute number, or just the absolute
          ' number when the submodel is blank, so node -15 in WALL becomes WALL15.
          If tmmConductors.Item(CondCounter).SubmodelI.Trim = "" Then
            TempINode = Abs(tmmConductors.Item(CondCounter).NodeI)
            StringINode1 = TempINode.ToString
          Else
            StringINode1 = tmmConductors.Item(CondCounter).SubmodelI & Abs(tmmConductors.Item(CondCounter).NodeI)
          End If

          If tmmConductors.Item(CondCounter).SubmodelJ.Trim = "" Then
            TempJNode = Abs(tmmConductors.Item(CondCounter).NodeJ)
            StringJNode2 = TempJNode.ToString
          Else
            StringJNode2 = tmmConductors.Item(CondCounter).SubmodelJ & Abs(tmmConductors.Item(CondCounter).NodeJ)
          End If

          If tmmConductors.Item(CondCounter).Submodel.Trim = "" Then
            TempINode = Abs(tmmConductors.Item(CondCounter).CondNo)
            StringKCond = TempINode.ToString
          Else
            StringKCond = tmmConductors.Item(CondCounter).Submodel & Abs(tmmConductors.Item(CondCounter).CondNo)
          End If

          ' temp1 and temp2 are the positions of the two ends in the current node list and temp3
          ' that of the conductor among earlier levels, with -1 for not found.
          temp1 = BinarySearch(StringINode1, NodesToOutput, Common.CompareOptions.LongThenString, -1, 0, -1)
          temp2 = BinarySearch(StringJNode2, NodesToOutput, Common.CompareOptions.LongThenString, -1, 0, -1)
          temp3 = If(NumCondsBeforeLevel = 0, -1, BinarySearch(StringKCond, CondsToOutput, Common.CompareOptions.LongThenString, -1, NumCondsBeforeLevel, -1))

          ' Only nodes known at the start of the level are tested, so each level reaches one
          ' conductor further: with seed A and conductors A-B and B-C, level 1 adds A-B and finds
          ' B, and only level 2 adds B-C and finds C.
          If ((temp1) = -1 And (temp2) = -1) Or ((temp3) <> -1) Then
            'Neither of nodes on list or conductor already on list, go to next item'
          Else
            'Add conductor to list as one of output conductors to store'
            NumCondinOutputArray = NumCondinOutputArray + 1
            If NumCondinOutputArray > CondsToOutput.GetUpperBound(0) Then
              ReDim Preserve CondsToOutput(999 + NumCondinOutputArray)
            End If
            CondsToOutput(NumCondinOutputArray) = StringKCond
            ' Both ends already in the list means no new node, so only the conductor is kept.
            If temp1 <> -1 And temp2 <> -1 Then
              'This condtion is satisfied for the first loop, so go to the next'
              GoTo TerminateCond
            ElseIf temp1 <> -1 Then
              ' A far end already found at this level is not added twice; FoundNodes is 1-based
              ' and kept sorted over slots 1 to FoundNode.
              If BinarySearch(StringJNode2, FoundNodes, Common.CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                'One node not on list as a SubNetwork node, as a fixed node on boundary'
                ' need to check to see if it's a boundary node'
                For BoundaryNodesCounter = 0 To BoundaryNodes.GetUpperBound(0)
                  If StringJNode2 = BoundaryNodes(BoundaryNodesCounter) Then
                    ' on a boundary, don't put on the list.'
                    Exit For
                  End If
                Next BoundaryNodesCounter
                ' The loop ran to its end, so the node is not a boundary node and joins the next
                ' level's list.
                If BoundaryNodesCounter = BoundaryNodes.GetUpperBound(0) + 1 Then
                  FoundNode = FoundNode + 1
                  If FoundNode > FoundNodes.GetUpperBound(0) Then
                    ReDim Preserve FoundNodes(FoundNode)
                  End If
                  FoundNodes(FoundNode) = StringJNode2
                  QuickSort(FoundNodes, 1, FoundNode, True, Common.CompareOptions.LongThenString, "Unknown", False)
                Else
                  ' A boundary node is stored once in FixedNodesOnBorder, also 1-based, to be
                  ' added to the output after all levels without being grown from.
                  For BoundaryNodesCounter = 1 To FixedNodesOnBorder.GetUpperBound(0)
                    If FixedNodesOnBorder(BoundaryNodesCounter) = StringJNode2 Then Exit For
                  Next BoundaryNodesCounter
                  If BoundaryNodesCounter = FixedNodesOnBorder.GetUpperBound(0) + 1 Then
                    ReDim Preserve FixedNodesOnBorder(FixedNodesOnBorder.GetUpperBound(0) + 1)
                    FixedNodesOnBorder(FixedNodesOnBorder.GetUpperBound(0)) = StringJNode2
                  End If
                End If
              End If
            ElseIf temp2 <> -1 Then
              If BinarySearch(StringINode1, FoundNodes, Common.CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                'One node not on list as a SubNetwork node, as a fixed node on boundary'
                ' need to check to see if it's a boundary node'
                For BoundaryNodesCounter = 0 To BoundaryNodes.GetUpperBound(0)
                  If StringINode1 = BoundaryNodes(BoundaryNodesCounter) Then
                    ' on a boundary, don't put on the list.'
                    Exit For
                  End If
                Next BoundaryNodesCounter
                If BoundaryNodesCounter = BoundaryNodes.GetUpperBound(0) + 1 Then
                  FoundNode = FoundNode + 1
                  If FoundNode > FoundNodes.GetUpperBound(0) Then
                    ReDim Preserve FoundNodes(FoundNode)
                  End If
                  FoundNodes(FoundNode) = StringINode1
                  QuickSort(FoundNodes, 1, FoundNode, True, Common.CompareOptions.LongThenString, "Unknown", False)
                Else
                  For BoundaryNodesCounter = 1 To FixedNodesOnBorder.GetUpperBound(0)
                    If FixedNodesOnBorder(BoundaryNodesCounter) = StringINode1 Then
                      Exit For
                    End If
                  Next BoundaryNodesCounter
                  If BoundaryNodesCounter = FixedNodesOnBorder.GetUpperBound(0) + 1 Then
                    ReDim Preserve FixedNodesOnBorder(FixedNodesOnBorder.GetUpperBound(0) + 1)
                    FixedNodesOnBorder(FixedNodesOnBorder.GetUpperBound(0)) = StringINode1
                  End If
                End If
              End If
            End If
          End If
TerminateCond:
          If FormOutput Then
            If (CondCounter * 100 / tmmConductors.Count > (Int(Progress.Value) + Increment)) Then
              Progress.Value = (CondCounter * 100 / tmmConductors.Count)
              Status.Panels(2).Text = Format(CInt(CondCounter * 100 / tmmConductors.Count), "") & "%"
            End If
          End If
        Next CondCounter
        ' Trims to the conductors found so far and sorts slots 1 to NumCondinOutputArray, which
        ' the next level's conductor search relies on.
        ReDim Preserve CondsToOutput(NumCondinOutputArray)
        QuickSort(CondsToOutput, 1, NumCondinOutputArray, True, Common.CompareOptions.LongThenString, "Unknown", False)

        StartingPoint = NodesToOutput.GetUpperBound(0)
        ' The new nodes are appended and the whole list resorted so the next level can search it.
        ReDim Preserve NodesToOutput(FoundNode + NodesToOutput.GetUpperBound(0))
        For NodeCounter = 1 To FoundNode
          NodesToOutput(StartingPoint + NodeCounter) = FoundNodes(NodeCounter)
        Next NodeCounter
        ReDim FoundNodes(0)
        QuickSort(NodesToOutput, 0, NodesToOutput.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
      Next LevelsCounter

      StartingPoint = NodesToOutput.GetUpperBound(0)
      ' Boundary nodes are appended only here, after the last level.
      ReDim Preserve NodesToOutput(StartingPoint + FixedNodesOnBorder.GetUpperBound(0))
      For NodeCounter = 1 To FixedNodesOnBorder.GetUpperBound(0)
        NodesToOutput(StartingPoint + NodeCounter) = FixedNodesOnBorder(NodeCounter)

      Next NodeCounter
      QuickSort(NodesToOutput, 0, NodesToOutput.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)

      ' Both outputs leave sorted, so CompressSubNetwork can search CondsToOutput with
      ' BinarySearch.
      QuickSort(CondsToOutput, 0, CondsToOutput.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)

    Else
      ReDim NodesToOutput(0)
      ReDim CondsToOutput(0)
    End If
    Exit Sub
' On any error the ByRef outputs keep whatever they held when it occurred.
ErrorhandlerStart:
    MsgBox("Error encountered in ThermalModel.FindSubNetwork")
  End Sub

  Sub CompressSubNetwork(ByVal CondsToOutput() As String)
    ' Keeps in tmmConductors only the conductors whose keys appear in CondsToOutput, which must be
    ' sorted for BinarySearch, as FindSubNetwork leaves it. The loop runs backwards so RemoveAt
    ' never shifts an item still to be visited.
    Dim Foundit As Boolean
    Dim temp1 As Integer = 0
    Dim i As Integer
    Dim temp2 As String
    For i = tmmConductors.Count - 1 To 0 Step -1
      ' An upper bound of 0 means the array holds no key past its empty slot 0, and every
      ' conductor is then kept.
      If CondsToOutput.GetUpperBound(0) <> 0 Then
        If tmmConductors.Item(i).Submodel.Trim = "" Then
          ' The signed number is tried first and the absolute one second, matching the unsigned
          ' keys FindSubNetwork builds; for conductor -7 the keys tried are -7 and then 7.
          temp2 = tmmConductors.Item(i).CondNo.ToString
          temp1 = BinarySearch(temp2, CondsToOutput, Common.CompareOptions.LongThenString, -1, 0, -1)
          If temp1 <> -1 Then
            Foundit = True
          Else
            temp2 = Abs(tmmConductors.Item(i).CondNo).ToString
            temp1 = BinarySearch(temp2, CondsToOutput, Common.CompareOptions.LongThenString, -1, 0, -1)
            If temp1 <> -1 Then
              Foundit = True
            Else
              Foundit = False
            End If
          End If
        Else
          ' The same two tries with the submodel prefix, for example WALL-7 and then WALL7.
          temp2 = tmmConductors.Item(i).Submodel & tmmConductors.Item(i).CondNo
          temp1 = BinarySearch(temp2, CondsToOutput, Common.CompareOptions.LongThenString, -1, 0, -1)
          If temp1 <> -1 Then
            Foundit = True
          Else
            temp2 = tmmConductors.Item(i).Submodel & Abs(tmmConductors.Item(i).CondNo)
            temp1 = BinarySearch(temp2, CondsToOutput, Common.CompareOptions.LongThenString, -1, 0, -1)
            If temp1 <> -1 Then
              Foundit = True
            Else
              Foundit = False
            End If
          End If
        End If
      Else
        Foundit = True
      End If
      If Not Foundit Then
        tmmConductors.RemoveAt(i)
      End If
    Next
  End Sub


End Class
End Namespace
