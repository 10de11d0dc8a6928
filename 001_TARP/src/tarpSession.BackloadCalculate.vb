' Computes radiative backloads and sink temperatures for a set of backload nodes, from a
' temperature results file, a radk conductor file and up to two optional heat rate files.
' Calculate first expands the configured names into a sorted list of distinct nodes and reads the
' temperature data, finding the steady state step and the last cycle that make up the output
' steps. It then parses each radk conductor that touches a backload node and sums StefanBoltzman ×
' conductance × (far node temperature + TempOffset)^4 per node and output step. Heat rates are
' added, and each sum becomes a sink temperature, with an optional degraded emissivity correction.
' Results land in fields indexed in BLNodeList's sorted order.
Imports System.IO
Imports TARP.Common

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBackloadCollection
        Inherits CollectionBase

        Partial Public Class tarpBackload

            ''' <summary>
            ''' Status panel 0 shows the stage and panel 2 the percent. FormOutput turns on progress
            ''' updates, Application.DoEvents calls and the IsRunning cancel check, which are all
            ''' skipped when it is False.
            ''' </summary>
            Public Sub Calculate(Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As System.Windows.Forms.StatusBar = Nothing, Optional ByRef Progress As System.Windows.Forms.ProgressBar = Nothing)
                Dim oFSO As New FSO2
                Dim aRadkFile As StreamReaderPlus, aOutStream As StreamWriterPlus
                Dim RadkLine As String
                Dim IsSource As Boolean, IsTarget As Boolean, IsValid As Boolean
                Dim TempNodeIndex As String, SinkNode As String
                Dim CondOrNodeIndex As Integer, GroupCount2 As Integer, BLIndex1 As Integer, BLIndex2 As Integer
                Dim TotalRecALength As Long, CurrentRecALength As Long, OutputCount As Long
                Dim ProgressCount As Integer, DeltaProgress As Integer
                Dim GroupIndex As Integer, MemberIndex As Integer, nodeFound As Boolean, aNode As String, MemberNode As String
                Dim DerefNodes As Integer = 1
                Dim nrRange As New NodeRange, IgnoreList As String = ""
                Dim aCount As Integer
                Dim thisElapsed As Single, AllElapsed As Single, aCondExpression As String
                Dim LoopIndex As Integer
                ' Builds the ignore ranges that later drop conductors whose far end is an ignored
                ' node. When an entry is empty, or there are no entries, a fixed node name is
                ' stored in its place, so StoreRange is called at least once.
                If IgnoreNodes.GetUpperBound(0) >= 0 Then
                    For aCount = 0 To IgnoreNodes.GetUpperBound(0)
                        If Not IsNothing(IgnoreNodes(aCount)) AndAlso IgnoreNodes(aCount) <> "" Then
                            IgnoreList &= "," & IgnoreNodes(aCount)
                            ' IgnoreList keeps growing, so each call gets every name so far, with
                            ' Substring(1) dropping the leading comma. For entries "A" and "B" the
                            ' calls receive "A" and then "A,B".
                            nrRange.StoreRange(IgnoreList.Substring(1), Nothing)
                        Else
                            nrRange.StoreRange("DOESNOTEXIST.999999999999", Nothing)
                        End If
                    Next
                Else
                    nrRange.StoreRange("DOESNOTEXIST.999999999999", Nothing)
                End If
                ' Only errors raised from here on go to sub_exit; the ignore list setup above is
                ' not covered.
                On Error GoTo sub_exit
                ' The session file's folder is given to the FSO as an alternate directory for the
                ' FileExists and GetFile calls below.
                oFSO.CheckAlternateDirectories = True
                If Not IsNothing(tarpSession.SessionFilename) AndAlso tarpSession.SessionFilename <> "" Then
                    ReDim oFSO.AlternateDirectories(0)
                    oFSO.AlternateDirectories(0) = oFSO.GetParentFolderName(tarpSession.SessionFilename)
                End If
                ' Slot 0 stays empty; DerefNodes is the next free slot, starting at 1. The extra
                ' 100 slots give room for group members before a resize is needed.
                ReDim DereferencedBLNodes(BLNodes.GetUpperBound(0) + 100)
                DerefNodes = 1
                ' BLNodes is read from index 1, so its slot 0 is not used.
                For LoopIndex = 1 To BLNodes.GetUpperBound(0)
                    aNode = BLNodes(LoopIndex)
                    nodeFound = False
                    For GroupIndex = 0 To tarpSession.tarpGroups.Count - 1
                        ' A name matches a group by its short name, or by any colon-separated
                        ' segment of the full name. For full name "A:B:C", "B" matches through
                        ' IndexOf(":B:"), "C" through Like "*:C" and "A" through Like "A:*". A
                        ' name that holds Like wildcard characters is matched as a pattern.
                        If aNode = tarpGroups(GroupIndex).GroupName Or tarpGroups(GroupIndex).FullGroupName.IndexOf(":" & aNode & ":") <> -1 Or _
                        tarpGroups(GroupIndex).FullGroupName Like "*:" & aNode Or _
                        tarpGroups(GroupIndex).FullGroupName Like aNode & ":*" Then
                            'Deref Group (or single node
                            nodeFound = True
                            ' Members are read from index 1. Every member of every matching group
                            ' is added once, in first-seen order.
                            For MemberIndex = 1 To tarpGroups(GroupIndex).NodesInGroup.GetUpperBound(0)
                                MemberNode = tarpGroups(GroupIndex).NodesInGroup(MemberIndex)
                                ' The search includes the still-empty next slot. A completed For
                                ' leaves BLIndex1 at DerefNodes + 1, which means no duplicate
                                ' was found.
                                For BLIndex1 = 1 To DerefNodes
                                    If MemberNode = DereferencedBLNodes(BLIndex1) Then
                                        Exit For
                                    End If
                                Next
                                ' The slot written is the one the search just compared, so the
                                ' list stays packed with no gaps.
                                If BLIndex1 = DerefNodes + 1 Then
                                    'new Node
                                    DereferencedBLNodes(DerefNodes) = MemberNode
                                    DerefNodes += 1
                                    ' When the next free slot would pass the upper bound, the
                                    ' array grows by another 100 slots.
                                    If DerefNodes > DereferencedBLNodes.GetUpperBound(0) Then
                                        ReDim Preserve DereferencedBLNodes(DerefNodes + 100)
                                    End If
                                End If
                            Next
                        End If
                    Next
                    ' A name that matches no group is taken as a node itself and goes through the
                    ' same duplicate check.
                    If Not nodeFound Then
                        For BLIndex1 = 1 To DerefNodes
                            If aNode = DereferencedBLNodes(BLIndex1) Then
                                Exit For
                            End If
                        Next
                        If BLIndex1 = DerefNodes + 1 Then
                            'new Node
                            DereferencedBLNodes(DerefNodes) = aNode
                            DerefNodes += 1
                            If DerefNodes > DereferencedBLNodes.GetUpperBound(0) Then
                                ReDim Preserve DereferencedBLNodes(DerefNodes + 100)
                            End If
                        End If
                    End If
                Next LoopIndex
                ' Trimming leaves the upper bound equal to the node count, because slot 0 is
                ' empty. With three distinct nodes the array is (0..3).
                ReDim Preserve DereferencedBLNodes(DerefNodes - 1)
                ' The three data sets and the thermal model are replaced on each call, so
                ' conductors and data from an earlier run are not carried over.
                TempDataSet = New tarpDataSetCollection.tarpDataSet
                Heat1DataSet = New tarpDataSetCollection.tarpDataSet
                Heat2DataSet = New tarpDataSetCollection.tarpDataSet
                TMM = New ThermalModel
                If FormOutput Then
                    If Not IsNothing(Progress) Then Progress.Visible = True
                    If Not IsNothing(Status) Then Status.Panels(0).Text = SheetName & ":Getting data" & vbNewLine & vbNewLine & "for " & SheetName & ":Radk File"
                    If Not IsNothing(Status) Then Status.Panels(2).Text = "0%"
                    If Not IsNothing(Status) Then Status.Refresh()
                End If
                If Not oFSO.FileExists(RadkFilename) Then
                    MsgBox("Radk File: " & RadkFilename & " not found")
                    Exit Sub
                End If
                If Not oFSO.FileExists(TempFilename) Then
                    MsgBox("Temperature File: " & TempFilename & " not found")
                    Exit Sub
                End If

                ' The validation file is optional. If it cannot be opened, aOutStream stays
                ' Nothing and every validation write below is skipped.
                If Not IsNothing(ValidationFilename) AndAlso ValidationFilename.Trim <> "" Then
                    aOutStream = OpenStreamWriter(ValidationFilename, True, True, True)
                    If IsNothing(aOutStream) Then
                        MsgBox("Error creating TextStream for creating Backloads:" & vbNewLine & ValidationFilename & vbNewLine & "Attempting to continue")
                    End If
                End If
                ' Each array is sized to the node count. With nodes in slots 1..3, the bound 3 - 1
                ' gives arrays (0..2).
                ReDim BLNodeList(DereferencedBLNodes.GetUpperBound(0) - 1), CondSums(DereferencedBLNodes.GetUpperBound(0) - 1), BLHeats(DereferencedBLNodes.GetUpperBound(0) - 1)

                For LoopIndex = 1 To DereferencedBLNodes.GetUpperBound(0)
                    BLNodeList(LoopIndex - 1) = DereferencedBLNodes(LoopIndex)
                Next LoopIndex
                ' The sort makes BinarySearch on BLNodeList work. From here on, rows of CondSums,
                ' BLValueList and SinkValueList follow this sorted order, not the order of
                ' BLNodes.
                Common.QuickSort(BLNodeList, 0, BLNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Backload.Calculate", False)

                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " Reading Backload Temp File")
                With TempDataSet
                    .SheetName = SheetName & ":Temp"
                    .SourceFile = TempFilename
                    .SourceFormat = TempFormat
                    .SourceParameter = "T"
                    ' Loads node names, time step labels and values from the temperature file. The
                    ' steps below read NoNodes, NodeList, NoTimesteps, TimeSteps, SSIndex and the
                    ' cycle bounds.
                    .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)

                    ' TempIndexList starts as 0..n-1 and is passed to the sort together with the
                    ' names, so each sorted name is paired with its original position.
                    ReDim TempIndexList(.NoNodes - 1), TempNodeList(.NoNodes - 1)
                    For LoopIndex = 0 To .NoNodes - 1
                        TempNodeList(LoopIndex) = .NodeList(LoopIndex)
                        TempIndexList(LoopIndex) = LoopIndex
                    Next LoopIndex
                    QuickSort(TempNodeList, 0, .NoNodes - 1, True, CompareOptions.LongThenString, TempIndexList, Nothing, Nothing, Nothing, True, False, "tarpBackload.Calculate", False)

                    ' And binds tighter than Or, so this reads SSIndex <> -1 Or (LastCycleStart <>
                    ' -1 And LastCycleEnd <> -1). The scan runs only when the data set has neither a
                    ' steady state index nor a complete cycle, and its result is handed to the data set.
                    If Not (.SSIndex <> -1 Or .LastCycleStart <> -1 And .LastCycleEnd <> -1) Then
                        'Need to determine SS Index and last cycle
                        SSIndex = -1 : LastCycleStart = -1 : LastCycleEnd = -1
                        ' Inside the With, the unqualified SSIndex, LastCycleStart and
                        ' LastCycleEnd are this backload's own fields. The scan walks backward
                        ' from the last step: a numeric last step is the cycle end, and the first
                        ' backward step that is smaller in time than the one before it is the
                        ' cycle start.
                        For LoopIndex = .NoTimesteps - 1 To 0 Step -1
                            If LastCycleEnd = -1 Then
                                'look for endpoint
                                If IsNumericPlus(.TimeSteps(LoopIndex)) Then
                                    LastCycleEnd = LoopIndex
                                Else
                                    ' A non-numeric final step, such as "SS", means there is no
                                    ' cycle; that step becomes the steady state index.
                                    LastCycleEnd = -1 : LastCycleStart = -1 : SSIndex = LoopIndex : Exit For
                                End If
                            ElseIf LastCycleStart = -1 AndAlso IsNumericPlus(.TimeSteps(LoopIndex)) Then
                                'look forward for wraparound
                                If LoopIndex > 0 AndAlso IsNumericPlus(.TimeSteps(LoopIndex - 1)) Then
                                    ' Example labels SS,0,10,20,0,10,20 at indices 0..6. The end
                                    ' is 6. At index 4, 0 < 20 sets the start to 4. The scan
                                    ' continues back to index 0, where "SS" sets SSIndex to 0,
                                    ' giving a cycle of 4..6.
                                    If CType(.TimeSteps(LoopIndex), Single) < CType(.TimeSteps(LoopIndex - 1), Single) Then
                                        LastCycleStart = LoopIndex
                                    End If
                                Else
                                    'this is a special case all of the units of time are numbers
                                    If LoopIndex = 0 And IsNumericPlus(.TimeSteps(LoopIndex)) Then LastCycleStart = LoopIndex : SSIndex = -1
                                End If
                            ElseIf .TimeSteps(LoopIndex).ToUpper = "SS" Then
                                ' When every step back to the SS step is numeric with no
                                ' wraparound, the cycle starts just after SS. For SS,0,10,20 that
                                ' gives a cycle of 1..3 and SSIndex 0.
                                If LastCycleStart = -1 And LastCycleEnd <> -1 Then LastCycleStart = LoopIndex + 1
                                SSIndex = LoopIndex
                                Exit For
                            ElseIf .TimeSteps(LoopIndex).ToUpper = "INITIAL" Then
                                ' Unlike the SS case, the start is the INITIAL step's own index,
                                ' so that step is part of the cycle.
                                If LastCycleStart = -1 And LastCycleEnd <> -1 Then LastCycleStart = LoopIndex
                                Exit For
                            End If
                        Next LoopIndex
                        ' The scan results are handed back to the data set, which later steps
                        ' read.
                        .SSIndex = SSIndex : .LastCycleStart = LastCycleStart : .LastCycleEnd = LastCycleEnd
                    End If
                End With

                With TempDataSet
                    ' Flags each output step: the steady state step plus every step from
                    ' LastCycleStart to LastCycleEnd. When both bounds are -1, no cycle step is
                    ' flagged.
                    ReDim .OutputTimeSteps(.NoTimesteps - 1)
                    .NoOutputTimeSteps = 0
                    For LoopIndex = 0 To .NoTimesteps - 1
                        .OutputTimeSteps(LoopIndex) = False
                        If LoopIndex = .SSIndex Then
                            .OutputTimeSteps(LoopIndex) = True
                            .NoOutputTimeSteps += 1
                        End If
                        If LoopIndex >= .LastCycleStart And LoopIndex <= .LastCycleEnd Then
                            .OutputTimeSteps(LoopIndex) = True
                            .NoOutputTimeSteps += 1
                        End If
                    Next LoopIndex
                End With

                'First Pass through Radk File...Getting Nodes
                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " First Pass through Radk File (Nodes)")
                ' This pass reads no radk lines; it builds the submodel list from the temperature
                ' node names. The file length is read again before the conductor pass.
                TotalRecALength = New FileInfo(RadkFilename).Length
                IsValid = True
                ReDim tmmNodeList(TempDataSet.NoNodes - 1)
                For LoopIndex = 0 To TempDataSet.NoNodes - 1
                    tmmNodeList(LoopIndex) = TempDataSet.NodeList(LoopIndex)
                Next LoopIndex
                Common.QuickSort(tmmNodeList, 0, tmmNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)

                Dim Node1 As String = ""
                Dim Node2 As String = ""
                Dim LastSubmodelIndex As Integer

                LastSubmodelIndex = 0
                ReDim tmmSubmodels(1000)
                ' The submodel is the text before the first "." of each sorted name. A name
                ' without a "." raises an error here, which goes to sub_exit.
                tmmSubmodels(0) = tmmNodeList(0).Substring(0, tmmNodeList(0).IndexOf("."))
                For LoopIndex = 1 To tmmNodeList.GetUpperBound(0)
                    ' Each prefix is compared only with the last one stored, so a run of equal
                    ' prefixes is stored once. There are 1001 slots, and the array is trimmed to
                    ' the used count afterward.
                    If tmmSubmodels(LastSubmodelIndex) <> tmmNodeList(LoopIndex).Substring(0, tmmNodeList(LoopIndex).IndexOf(".")) Then
                        LastSubmodelIndex += 1
                        tmmSubmodels(LastSubmodelIndex) = tmmNodeList(LoopIndex).Substring(0, tmmNodeList(LoopIndex).IndexOf("."))
                    End If
                Next LoopIndex
                ReDim Preserve tmmSubmodels(LastSubmodelIndex)

                'Second Pass through Radk File...Getting Conductors
                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " Pass through Radk File (Conds)")
                aRadkFile = OpenStreamReader(RadkFilename, True, True, True)
                If IsNothing(aRadkFile) Then
                    MsgBox("Error creating TextStream for creating Backloads:" & vbNewLine & RadkFilename)
                    Exit Sub
                End If
                TotalRecALength = oFSO.GetFile(aRadkFile.Filename).Size
                CurrentRecALength = 0 : ProgressCount = -1 : DeltaProgress = 1
                If FormOutput Then
                    Progress.Visible = True
                    Status.Panels(0).Text = SheetName & ":Processing RadkFile: Cond Pass"
                    Status.Panels(2).Text = "0%"
                    Progress.Value = 0
                End If
                ' Reads the radk file line by line until ReadLine returns Nothing. Each qualifying
                ' conductor is handed to TMM.GetConductor, which receives the reader as well as
                ' the line.
                Do While True
                    RadkLine = aRadkFile.ReadLine
                    If IsNothing(RadkLine) Then Exit Do
                    ' The bytes the reader has taken from the file, whatever its line ends; the
                    ' count only drives progress, so it need not be exact.
                    CurrentRecALength = aRadkFile.BaseStream.Position
                    'Watch for comment:
                    If RadkLine.IndexOf("$") <> -1 Then
                        ' Everything from the first "$" on is a comment and is cut off. By the
                        ' time of the Split, no "$" remains.
                        RadkLine = RadkLine.Substring(0, RadkLine.IndexOf("$"))
                    End If
                    'Monitor empty or comment Lines
                    If RadkLine.Length = 0 OrElse RadkLine.Substring(0, 1).ToUpper = "C" Then
                    ElseIf SubstringCount(RadkLine, ",") = 3 Then
                        Dim newRecord() As String, valid As Boolean
                        valid = True
                        newRecord = RadkLine.Replace("$", ",").Split(",")
                        SinkNode = newRecord(1).Trim
                        ' A conductor is kept when either end is a backload node. Node 1 is
                        ' checked first, and node 2 is searched only if node 1 is not found.
                        If BinarySearch(SinkNode, BLNodeList, , True, 0, True) = -1 Then
                            SinkNode = newRecord(2).Trim
                            If BinarySearch(SinkNode, BLNodeList, , True, 0, True) <> -1 Then
                                'get the conductor
                                TMM.GetConductor(RadkLine, aRadkFile, "", "", False, Nothing, False)
                            End If
                        Else
                            TMM.GetConductor(RadkLine, aRadkFile, "", "", False, Nothing, False)
                        End If
                    End If
                    'Monitor our progress
                    If FormOutput Then
                        ' ProgressCount starts at -1, so the first update fires as soon as the
                        ' position passes 0%. For example, 30 of 2000 bytes is 1.5% > 0, which
                        ' sets the count to 0; the next update needs more than 1%.
                        If CDbl(CurrentRecALength) / TotalRecALength * 100 > (ProgressCount + DeltaProgress) Then
                            ProgressCount += DeltaProgress
                            If Not IsNothing(Progress) Then
                                Progress.Value = ProgressCount
                                Progress.Refresh()
                                MainForm.Refresh()
                            End If
                            Application.DoEvents()
                            Status.Panels(2).Text = ProgressCount.ToString & "%"
                            ' IsRunning is checked after DoEvents, so a cancel made in the UI is
                            ' seen here. That path skips every remaining step and goes to the
                            ' cleanup label.
                            If Not IsRunning Then
                                If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                                GoTo garbage_collection_and_exit
                            End If
                        End If
                    End If
                Loop
                '------------------------------------------------------------------------------------------------------
                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " Reading Backload Heat 1 File")
                ' Each heat file is optional. When a file is missing, its data set stays empty and
                ' the heat step below is skipped.
                If oFSO.FileExists(HeatRateFilename1) Then
                    With Heat1DataSet
                        .SheetName = SheetName & ":Heat1"
                        .SourceFile = HeatRateFilename1
                        .SourceFormat = HeatRateFormat1
                        .SourceParameter = "Q"
                        .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)

                        ' The check reads TempFormat, not the heat file's format. For SINDA/G the
                        ' text up to the first "." is removed from each heat node name.
                        If TempFormat = "SINDA/G" Then
                            For LoopIndex = 0 To Heat1DataSet.NoNodes - 1
                                Heat1DataSet.NodeList(LoopIndex) = Heat1DataSet.NodeList(LoopIndex).Substring(Heat1DataSet.NodeList(LoopIndex).IndexOf(".") + 1)
                            Next
                        End If
                    End With
                End If
                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " Reading Backload Heat 2 File")
                If oFSO.FileExists(HeatRateFilename2) Then
                    With Heat2DataSet
                        .SheetName = SheetName & ":Heat2"
                        .SourceFile = HeatRateFilename2
                        .SourceFormat = HeatRateFormat2
                        .SourceParameter = "Q"
                        .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)

                        If TempFormat = "SINDA/G" Then
                            For LoopIndex = 0 To Heat2DataSet.NoNodes - 1
                                Heat2DataSet.NodeList(LoopIndex) = Heat2DataSet.NodeList(LoopIndex).Substring(Heat2DataSet.NodeList(LoopIndex).IndexOf(".") + 1)
                            Next
                        End If
                    End With
                End If
                ' One row per backload node and one column per temperature step. Only the first
                ' OutputCount columns are filled, and the array is trimmed to them later.
                ReDim BLValueList(DereferencedBLNodes.GetUpperBound(0) - 1, TempDataSet.NoTimesteps - 1)

                If FormOutput Then
                    ' Progress moves in steps of 5%, or in steps of 2% or 1% for more than 1000 or
                    ' more than 10000 nodes.
                    ProgressCount = 0 : DeltaProgress = 5
                    Status.Panels(0).Text = SheetName & ":Calculating " & SheetName & ":Loads/Sinks"
                    Progress.Visible = True
                    If BLValueList.GetUpperBound(0) > 10000 Then
                        DeltaProgress = 1
                    ElseIf BLValueList.GetUpperBound(0) > 1000 Then
                        DeltaProgress = 2
                    End If
                End If

                'Version 8...Validation file
                If Not IsNothing(aOutStream) Then
                    ' The header gets one T and BL column pair per output step, numbered from 1.
                    ' With SSIndex 0 and a cycle of 4..6 it ends
                    ' ",T(1),BL(1),T(5),BL(5),T(6),BL(6),T(7),BL(7)".
                    RadkLine = "Node i,Node j,Cond"
                    For LoopIndex = 0 To TempDataSet.NoTimesteps - 1
                        If LoopIndex = TempDataSet.SSIndex Or (LoopIndex >= TempDataSet.LastCycleStart And LoopIndex <= TempDataSet.LastCycleEnd) Then
                            RadkLine &= ",T(" & (LoopIndex + 1).ToString & "),BL(" & (LoopIndex + 1).ToString & ")"
                        End If
                    Next LoopIndex
                    aOutStream.WriteLine(RadkLine)
                End If
                If FormOutput Then
                    ' This check reuses the byte counts left from the radk pass, not the conductor
                    ' count.
                    If CInt(CDbl(CurrentRecALength) / CDbl(TotalRecALength) * 100) > ProgressCount + DeltaProgress Then
                        ProgressCount += DeltaProgress
                        Status.Panels(0).Text = SheetName & ":Calculating BLs/Sinks"
                        Status.Panels(2).Text = ProgressCount
                        Progress.Value = ProgressCount
                    End If
                End If
                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " Computing BL Values")
                For CondOrNodeIndex = 0 To TMM.tmmConductors.Count - 1
                    With TMM.tmmConductors(CondOrNodeIndex)
                        ' With a submodel the full name is submodel followed by node, so it can
                        ' match names in BLNodeList and the temperature data.
                        If .SubmodelI = "" Then
                            Node1 = .NodeI
                            Node2 = .NodeJ
                        Else
                            Node1 = .SubmodelI & .NodeI
                            Node2 = .SubmodelJ & .NodeJ
                        End If
                    End With
                    BLIndex1 = BinarySearch(Node1, BLNodeList, , True, 0, True)
                    BLIndex2 = BinarySearch(Node2, BLNodeList, , True, 0, True)
                    IsSource = False : IsTarget = False
                    If IgnoreSelfView And BLIndex1 <> -1 And BLIndex2 <> -1 Then
                        'Do nothing
                    ElseIf IgnoreSelfView And BLIndex1 <> -1 And BLIndex2 = -1 Then
                        IsSource = True
                    ElseIf IgnoreSelfView And BLIndex1 = -1 And BLIndex2 <> -1 Then
                        IsTarget = True
                    ElseIf Not IgnoreSelfView And (BLIndex1 <> -1 Or BLIndex2 <> -1) Then
                        If BLIndex1 <> -1 Then IsSource = True
                        If BLIndex2 <> -1 Then IsTarget = True
                    End If

                    If IsSource Then
                        ' The far end is checked against the ignore ranges, and a conductor
                        ' reaching an ignored node adds nothing to this node.
                        If nrRange.CheckRange(Node2, True) Then
                            IsSource = False
                        End If
                    End If
                    If IsTarget Then
                        If nrRange.CheckRange(Node1, True) Then
                            IsTarget = False
                        End If
                    End If

                    If IsSource Then
                        With TMM.tmmConductors(CondOrNodeIndex)
                            If IsNumericPlus(.CondExpression) Then
                                .CondValue = CType(.CondExpression, Single)
                            Else
                                ' The expression is converted under Resume Next. On failure the
                                ' message is shown and CondValue keeps whatever it held before,
                                ' and that value is still summed below.
                                On Error Resume Next
                                .CondValue = CType(.CondExpression, Single)
                                If Err.Number <> 0 Then
                                    MsgBox("Error evaluating expression " & .CondExpression)
                                    Err.Clear()
                                End If
                                On Error GoTo sub_exit
                            End If
                            ' CondSums collects the total conductance per node, which later
                            ' divides the summed load to give a sink temperature.
                            CondSums(BLIndex1) += .CondValue
                            RadkLine = Node1.Replace("-", "") & "," & Node2.Replace("-", "") & "," & CStr(.CondValue)
                            'Get SinkNode
                            OutputCount = 0
                            ' The far node's position in the temperature data. Its temperatures,
                            ' not the backload node's own, feed the load.
                            TempNodeIndex = TempDataSet.GetNodeIndex(Node2)
                            If TempNodeIndex = -1 Then Stop
                            For LoopIndex = 0 To TempDataSet.NoTimesteps - 1
                                If LoopIndex = TempDataSet.SSIndex Or (LoopIndex >= TempDataSet.LastCycleStart And LoopIndex <= TempDataSet.LastCycleEnd) Then
                                    ' OutputCount turns the time step into a packed output column.
                                    ' For example, with G = 0.5, far temperature 27 and TempOffset
                                    ' 273, the addition is StefanBoltzman × 0.5 × 300^4 =
                                    ' StefanBoltzman × 4.05e9.
                                    BLValueList(BLIndex1, OutputCount) += StefanBoltzman * .CondValue * (TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex) + TempOffset) ^ 4
                                    If Not IsNothing(aOutStream) Then
                                        RadkLine = RadkLine & "," & TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex).ToString & "," & FormatPlus(StefanBoltzman * .CondValue * (TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex) + TempOffset) ^ 4, "0.0000E+00")
                                    End If
                                    OutputCount += 1
                                End If
                            Next LoopIndex
                            If Not IsNothing(aOutStream) Then aOutStream.WriteLine(RadkLine)
                        End With
                    End If
                    If IsTarget Then
                        ' Without IgnoreSelfView, both ends can be backload nodes; then the value
                        ' was already set in the source branch.
                        If Not IsSource Then 'Code Safety Net (Present, but cond value should be set)
                            With TMM.tmmConductors(CondOrNodeIndex)
                                If IsNumericPlus(.CondExpression) Then
                                    .CondValue = CType(.CondExpression, Single)
                                Else
                                    On Error Resume Next
                                    .CondValue = CType(.CondExpression, Single)
                                    If Err.Number <> 0 Then
                                        MsgBox("Error evaluating expression " & .CondExpression)
                                        Err.Clear()
                                    End If
                                    On Error GoTo sub_exit
                                End If
                            End With
                        End If
                        ' The same as the source branch with the roles swapped: the row is node
                        ' J's, and node I's temperatures supply the load.
                        CondSums(BLIndex2) += TMM.tmmConductors(CondOrNodeIndex).CondValue
                        RadkLine = Node2.Replace("-", "") & "," & Node1.Replace("-", "") & "," & CStr(TMM.tmmConductors(CondOrNodeIndex).CondValue)
                        OutputCount = 0
                        'Get SinkNode
                        TempNodeIndex = TempDataSet.GetNodeIndex(Node1)
                        If TempNodeIndex = -1 Then Stop
                        For LoopIndex = 0 To TempDataSet.NoTimesteps - 1
                            If LoopIndex = TempDataSet.SSIndex Or (LoopIndex >= TempDataSet.LastCycleStart And LoopIndex <= TempDataSet.LastCycleEnd) Then
                                BLValueList(BLIndex2, OutputCount) += StefanBoltzman * TMM.tmmConductors(CondOrNodeIndex).CondValue * (TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex) + TempOffset) ^ 4
                                If Not IsNothing(aOutStream) Then
                                    RadkLine = RadkLine & "," & TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex).ToString & "," & FormatPlus(StefanBoltzman * TMM.tmmConductors(CondOrNodeIndex).CondValue * (TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex) + TempOffset) ^ 4, "0.0000E+00")
                                End If
                                OutputCount += 1
                            End If
                        Next LoopIndex
                        If Not IsNothing(aOutStream) Then aOutStream.WriteLine(RadkLine)
                    End If

                    If FormOutput Then
                        ' Progress here follows the conductor index rather than file bytes.
                        If CondOrNodeIndex * 100 / (TMM.tmmConductors.Count - 1) > (ProgressCount + DeltaProgress) Then
                            ProgressCount += DeltaProgress
                            If Not IsNothing(Progress) Then
                                Progress.Value = ProgressCount
                                Progress.Refresh()
                                MainForm.Refresh()
                            End If
                            Status.Panels(2).Text = ProgressCount.ToString & "%"
                            Application.DoEvents()
                            If Not IsRunning Then
                                If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                                GoTo garbage_collection_and_exit
                            End If
                        End If
                    End If
                Next CondOrNodeIndex
                'Sink Temperatures/Loads                To get heat rates -> Need decision on how to adjust
                'Q = Coeff * StefannBoltsmanConstant * (Sum[K*Area*T^4] + Extra[K*Area]Tsink^4)
                'Where K = Heat Rate / StefannBoltsmanConstant / Sigma(Area*K)
                'So Q is determined by Coeff * Sigma(Area*K) * Tsink^4 - Sink Temperature is determined by
                'Q(ToData) = SIgma(Area*K) * Tsink^4.
                'Sink temperature = Sigma(Area*K,To_Data) = 1/Coeff * Sigma(Area*K, To_Model)
                'In other words, Sink Temperature =  (1/Coeff * Sigma(Area*K, To_Model))^(1/4).

                If Not IsNothing(LogStream) Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & " Computing Sink Temperatures")
                ' OutputCount still holds the output step count from the last conductor that was
                ' counted, so both arrays keep exactly that many columns.
                ReDim SinkValueList(BLNodeList.GetUpperBound(0), OutputCount - 1)
                ReDim Preserve BLValueList(BLNodeList.GetUpperBound(0), OutputCount - 1)
                ' Non-numeric scale texts are replaced with "1.0" before the CDbl conversions
                ' below.
                If Not IsNumericPlus(BLScale) Then BLScale = "1.0"
                If Not IsNumericPlus(HeatRateScale1) Then HeatRateScale1 = "1.0"
                If Not IsNumericPlus(HeatRateScale2) Then HeatRateScale2 = "1.0"
                ' Each sink sum starts as the conductor load times BLScale, in the same packed
                ' columns.
                For CondOrNodeIndex = 0 To BLNodeList.GetUpperBound(0)
                    For LoopIndex = 0 To OutputCount - 1
                        SinkValueList(CondOrNodeIndex, LoopIndex) = BLValueList(CondOrNodeIndex, LoopIndex) * CDbl(BLScale)
                    Next
                Next
                If oFSO.FileExists(HeatRateFilename1) Then
                    For CondOrNodeIndex = 0 To Heat1DataSet.NoNodes - 1
                        OutputCount = 0
                        ' Heat nodes that are not backload nodes are skipped. SinkNode, a String,
                        ' here holds the heat data set's own node index.
                        BLIndex1 = BinarySearch(Heat1DataSet.NodeList(CondOrNodeIndex), BLNodeList, , True, 0, True)
                        SinkNode = Heat1DataSet.GetNodeIndex(Heat1DataSet.NodeList(CondOrNodeIndex))
                        If BLIndex1 <> -1 Then
                            For LoopIndex = 0 To TempDataSet.NoTimesteps - 1
                                If LoopIndex = TempDataSet.SSIndex Or (LoopIndex >= TempDataSet.LastCycleStart And LoopIndex <= TempDataSet.LastCycleEnd) Then
                                    ' The steady state column takes the heat file's steady state
                                    ' value. Other columns interpolate the heat data at the
                                    ' numeric time label; the third argument is True for heat set
                                    ' 1 and False for heat set 2.
                                    If TempDataSet.TimeSteps(LoopIndex) = "SS" Then
                                        SinkValueList(BLIndex1, OutputCount) += Heat1DataSet.GetDataPoint(SinkNode, Heat1DataSet.SSIndex) * CDbl(HeatRateScale1)
                                    ElseIf TempDataSet.TimeSteps(LoopIndex) <> "SS" Then
                                        SinkValueList(BLIndex1, OutputCount) += InterpolateInHeatArray(SinkNode, CType(TempDataSet.TimeSteps(LoopIndex), Single), True) * CDbl(HeatRateScale1)
                                    End If
                                    OutputCount += 1
                                End If
                            Next LoopIndex
                        End If
                    Next CondOrNodeIndex
                End If
                If oFSO.FileExists(HeatRateFilename2) Then
                    For CondOrNodeIndex = 0 To Heat2DataSet.NoNodes - 1
                        OutputCount = 0
                        BLIndex1 = BinarySearch(Heat2DataSet.NodeList(CondOrNodeIndex), BLNodeList, , True, 0, True)
                        SinkNode = Heat2DataSet.GetNodeIndex(Heat2DataSet.NodeList(CondOrNodeIndex))
                        If BLIndex1 <> -1 Then
                            For LoopIndex = 0 To TempDataSet.NoTimesteps - 1
                                If LoopIndex = TempDataSet.SSIndex Or (LoopIndex >= TempDataSet.LastCycleStart And LoopIndex <= TempDataSet.LastCycleEnd) Then
                                    If TempDataSet.TimeSteps(LoopIndex) = "SS" Then
                                        SinkValueList(BLIndex1, OutputCount) += Heat2DataSet.GetDataPoint(SinkNode, Heat2DataSet.SSIndex) * CDbl(HeatRateScale2)
                                    ElseIf TempDataSet.TimeSteps(LoopIndex) <> "SS" Then
                                        SinkValueList(BLIndex1, OutputCount) += InterpolateInHeatArray(SinkNode, CType(TempDataSet.TimeSteps(LoopIndex), Single), False) * CDbl(HeatRateScale2)
                                    End If
                                    OutputCount += 1
                                End If
                            Next LoopIndex
                        End If
                    Next CondOrNodeIndex
                End If
                For CondOrNodeIndex = 0 To BLNodeList.GetUpperBound(0)
                    For LoopIndex = 0 To SinkValueList.GetUpperBound(1)
                        ' Sink temperature = (sum / CondSums / StefanBoltzman)^0.25 - TempOffset.
                        ' A quotient of 8.1e9 gives 300, and with TempOffset 273 the result is 27.
                        SinkValueList(CondOrNodeIndex, LoopIndex) = (SinkValueList(CondOrNodeIndex, LoopIndex) / CondSums(CondOrNodeIndex) / StefanBoltzman) ^ 0.25 - TempOffset
                    Next LoopIndex
                Next CondOrNodeIndex

                Dim NodeNotFound As String = "", temp2 As Single, tempEM As Single
                ' The correction runs when emissivity is below 1 or a lower limit above absolute
                ' zero is set. Backload nodes missing from the temperature data are collected for
                ' one message.
                If DegradedEmissivity < 1 Or LowerTemperatureConstraint > -TempOffset Then
                    For CondOrNodeIndex = 0 To BLNodeList.GetUpperBound(0)
                        OutputCount = 0
                        TempNodeIndex = TempDataSet.GetNodeIndex(BLNodeList(CondOrNodeIndex))
                        If TempNodeIndex = -1 Then
                            NodeNotFound &= vbNewLine & BLNodeList(CondOrNodeIndex)
                        Else
                            For LoopIndex = 0 To TempDataSet.NoTimesteps - 1
                                If LoopIndex = TempDataSet.SSIndex Or (LoopIndex >= TempDataSet.LastCycleStart And LoopIndex <= TempDataSet.LastCycleEnd) Then
                                    temp2 = TempDataSet.GetDataPoint(TempNodeIndex, LoopIndex)
                                    ' tempEM = (Ts^4 + (e - 1) × Tn^4) / e, in offset units, where
                                    ' Tn is the node's own temperature. For e = 0.8, Ts = 300 and
                                    ' Tn = 250 this gives 9.148e9, and the new sink is about 309.3
                                    ' before the offset is removed.
                                    tempEM = 1 / DegradedEmissivity * ((SinkValueList(CondOrNodeIndex, OutputCount) + TempOffset) ^ 4 + (DegradedEmissivity - 1) * (temp2 + TempOffset) ^ 4)
                                    ' A negative tempEM has no fourth root, so the lower
                                    ' temperature constraint is used for that step.
                                    If tempEM < 0 Then
                                        SinkValueList(CondOrNodeIndex, OutputCount) = LowerTemperatureConstraint
                                    Else
                                        SinkValueList(CondOrNodeIndex, OutputCount) = tempEM ^ 0.25 - TempOffset
                                    End If
                                    OutputCount += 1
                                End If
                            Next LoopIndex
                        End If
                    Next CondOrNodeIndex
                End If
                If NodeNotFound <> "" Then MsgBox("The following nodes were not found in the output...please verify their existence" & NodeNotFound)
' Reached at normal completion and on cancel: closes the validation and radk files and resets
' the status bar.
garbage_collection_and_exit:

                ' Reached at normal completion and on cancel. The Exit Sub below keeps that path
                ' out of the error handler.
                If Not IsNothing(aOutStream) Then aOutStream.Close()
                If Not IsNothing(aRadkFile) Then aRadkFile.Close()
                If FormOutput Then
                    Status.Panels(0).Text = "" : Status.Panels(2).Text = ""
                    Progress.Visible = False
                    Application.DoEvents()
                End If
                Exit Sub

' This path shows a message and closes the files, skipping the rest of the cleanup block above.
sub_exit:
                ' Errors go to this handler from any step after On Error GoTo sub_exit, including
                ' the radk pass and the calculations. The result fields keep whatever values they
                ' held when the error was raised.
                MsgBox("Error encountered in Backload.Calculate")
                If Not IsNothing(aOutStream) Then aOutStream.Close()
                If Not IsNothing(aRadkFile) Then aRadkFile.Close()
            End Sub

        End Class
    End Class
End Class
End Namespace
