' Builds group-to-group conductance and heat-flow tables, one per output time step, at five
' nesting levels of node groups. It works from a conductor network and from node temperature and
' conductance histories. It first collects and sorts the group names for each level and adds a
' trailing "Misc" bucket. It then records, for every grouped node, the index of its group or
' ancestor at each level, and sorts the node names together with their column numbers so they can
' be binary searched. Each conductor's two end nodes are then mapped to group indices, and
' conductance and signed heat flow are added into five four-dimensional arrays, with separate
' slots for the L, R and Rk conductor types. MakeAverageGroupHeatFlows runs only after all
' conductors are added, and any runtime error ends the method through a message box.
#Region "Imports"

Imports System.IO.Compression
Imports System.Data.OleDb
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Excel.XlColorIndex

#End Region

Namespace TARP

    Partial Public Class tarpSession
        Inherits Control

#Region " tarpBinaryHeatMapCollection class"

        ''' <summary>
        ''' Collection of <see cref="tarpBinaryHeatMap">BinaryHeatMap</see> objects
        ''' </summary>
        Partial Public Class tarpBinaryHeatMapCollection
            Inherits CollectionBase

            Partial Public Class tarpBinaryHeatMap

                ''' <summary>
                ''' Computes conductances and heatflows between node groups at five group levels
                ''' </summary>    
                Public Sub MakeGroupHeatFlows()
                    'Group Heatflows
                    Dim Groups, LocalGroup As New tarpGroupCollection
                    Dim DSI As Integer, DSJ As Integer, CondType As Integer
                    ' icount to Mcount first act as fill counters for the five name arrays, then
                    ' hold looked-up group indices for a group, and later hold sorted name
                    ' positions for a conductor's two end nodes.
                    Dim icount As Integer, jcount As Integer, kcount As Integer, Lcount As Integer, Mcount As Integer
                    Dim ControlResult As String = ""

                    ' Any runtime error, such as an index outside an array, jumps to ErrorHandler,
                    ' which shows a message and leaves the method without calling
                    ' MakeAverageGroupHeatFlows or writing the completion log line; the arrays
                    ' stay as far as they were filled.
                    On Error GoTo ErrorHandler

                    ' Progress starts at zero and is reset again just before the conductor loop
                    ' that advances it.
                    PercentCompleteGroup = 0
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        ' The log line is written only when a log stream is open, and it is
                        ' flushed at once so it is written out even if a later step fails.
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlows")
                        coverGlobals.CoverLogStream.Flush()
                    End If

                    icount = 0
                    jcount = 0
                    kcount = 0
                    Lcount = 0
                    Mcount = 0

                    ' Each group supplies a level, a name, a parent name and a NodesInGroup array
                    ' whose nodes are read from index 1; groups whose level is outside 1 to 5 get
                    ' no name entry.
                    Groups = Temps.LocalGroups


                    ControlResult = "Getting list of Groups at 5 levels"
                    ' An upper bound of Groups.Count gives Count + 1 slots: at most one entry per
                    ' group (at its own level or copied from a shallower level) plus the Misc
                    ' entry, so no level can overflow before the trim below.
                    ReDim MajorGroupNames(Groups.Count)
                    ReDim MinorGroupNames(Groups.Count)
                    ReDim SubGroupNames(Groups.Count)
                    ReDim Sub2GroupNames(Groups.Count)
                    ReDim Sub3GroupNames(Groups.Count)

                    ' First pass: each group's name goes into the array of its own level, counted
                    ' by icount to Mcount.
                    For p As Integer = 0 To Groups.Count - 1
                        Select Case Groups.Item(p).GroupLevel
                            Case 1
                                MajorGroupNames(icount) = Groups.Item(p).GroupName
                                icount += 1
                            Case 2
                                MinorGroupNames(jcount) = Groups.Item(p).GroupName
                                jcount += 1
                            Case 3
                                SubGroupNames(kcount) = Groups.Item(p).GroupName
                                kcount += 1
                            Case 4
                                Sub2GroupNames(Lcount) = Groups.Item(p).GroupName
                                Lcount += 1
                            Case 5
                                Sub3GroupNames(Mcount) = Groups.Item(p).GroupName
                                Mcount += 1
                        End Select


                        ' A group that directly holds nodes is also listed at every deeper level,
                        ' so its nodes have a bucket of their own there; for example, a level-2
                        ' group with nodes appears in the Minor, Sub, Sub2 and Sub3 arrays but not
                        ' in Major.
                        If Groups.Item(p).NodesInGroup.GetUpperBound(0) > 0 Then
                            For j As Integer = Groups.Item(p).GroupLevel + 1 To 5
                                Select Case j
                                    Case 1
                                        MajorGroupNames(icount) = Groups.Item(p).GroupName
                                        icount += 1
                                    Case 2
                                        MinorGroupNames(jcount) = Groups.Item(p).GroupName
                                        jcount += 1
                                    Case 3
                                        SubGroupNames(kcount) = Groups.Item(p).GroupName
                                        kcount += 1
                                    Case 4
                                        Sub2GroupNames(Lcount) = Groups.Item(p).GroupName
                                        Lcount += 1
                                    Case 5
                                        Sub3GroupNames(Mcount) = Groups.Item(p).GroupName
                                        Mcount += 1
                                End Select
                            Next
                        End If
                    Next

                    ' Misc goes at the index equal to each level's count, the last slot after
                    ' trimming, so GetUpperBound(0) always names the Misc bucket; with three
                    ' level-1 groups, Major holds indices 0 to 2 and Misc sits at 3.
                    MajorGroupNames(icount) = "Misc"
                    MinorGroupNames(jcount) = "Misc"
                    SubGroupNames(kcount) = "Misc"
                    Sub2GroupNames(Lcount) = "Misc"
                    Sub3GroupNames(Mcount) = "Misc"

                    'trim to the smallest possible array size
                    ReDim Preserve MajorGroupNames(icount)
                    ReDim Preserve MinorGroupNames(jcount)
                    ReDim Preserve SubGroupNames(kcount)
                    ReDim Preserve Sub2GroupNames(Lcount)
                    ReDim Preserve Sub3GroupNames(Mcount)
                    ControlResult = "Sorting list of Groups at 5 levels"
                    ' With no level-1 group the method returns here, before the heat-flow arrays
                    ' are dimensioned, before MakeAverageGroupHeatFlows is called and without the
                    ' completion log line.
                    If icount = 0 Then
                        Exit Sub
                    End If
                    ' Each sort covers 0 to UpperBound - 1, so Misc stays fixed at the last index;
                    ' the binary searches below use the same range and the same LongThenString
                    ' comparison.
                    QuickSort(MajorGroupNames, 0, MajorGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                    QuickSort(MinorGroupNames, 0, MinorGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                    QuickSort(SubGroupNames, 0, SubGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                    QuickSort(Sub2GroupNames, 0, Sub2GroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                    QuickSort(Sub3GroupNames, 0, Sub3GroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)

                    ControlResult = "Dimensioning HeatFlow Arrays"

                    ' The dimensions are (type slot 0 to 7, output step 0 to NoTimesteps,
                    ' from-group, to-group), and each group range runs 0 to count, with count
                    ' being the Misc index. ReDim without Preserve creates zeroed arrays, so the
                    ' += accumulation below starts from zero on each call.
                    ReDim MajorGroupHeatFlows(7, Temps.NoTimesteps, icount, icount)
                    ReDim MinorGroupHeatFlows(7, Temps.NoTimesteps, jcount, jcount)
                    ReDim SubGroupHeatFlows(7, Temps.NoTimesteps, kcount, kcount)
                    ReDim Sub2GroupHeatFlows(7, Temps.NoTimesteps, Lcount, Lcount)
                    ReDim Sub3GroupHeatFlows(7, Temps.NoTimesteps, Mcount, Mcount)

                    ' The node lookup tables start with 1001 slots: column k of
                    ' NodeGroupAssignments holds one node's group index at levels 0 (Major) to 4
                    ' (Sub3), NodeGroupNames(k) holds its name and NodeGroupIndexes(k) holds k
                    ' itself.
                    ReDim NodeGroupAssignments(4, 1000)
                    ReDim NodeGroupNames(1000)
                    ReDim NodeGroupIndexes(1000)

                    ' icount0 counts the nodes recorded so far and is also the next free column.
                    Dim icount0 As Integer = 0

                    ' Second pass: for each group that has nodes, find the index at each of the
                    ' five levels of the group itself or of its ancestor at that level.
                    For p As Integer = 0 To Groups.Count - 1


                        If Groups.Item(p).NodesInGroup.GetUpperBound(0) > 0 Then
                            ' A group's own name is searched at its level and at every deeper
                            ' level, matching the copies made in the first pass; shallower levels
                            ' are reached by following ParentGroup once per level up. For a
                            ' level-3 group, Sub uses its own name, Minor its parent's name and
                            ' Major its parent's parent.
                            Select Case Groups.Item(p).GroupLevel
                                Case 1
                                    ' The search range stops at UpperBound - 1, the same span that
                                    ' was sorted, so Misc is never a result; a result of -1 is
                                    ' treated as not found.
                                    icount = BinarySearch(Groups.Item(p).GroupName, MajorGroupNames, CompareOptions.LongThenString, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)
                                    jcount = BinarySearch(Groups.Item(p).GroupName, MinorGroupNames, CompareOptions.LongThenString, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)
                                    kcount = BinarySearch(Groups.Item(p).GroupName, SubGroupNames, CompareOptions.LongThenString, -1, SubGroupNames.GetUpperBound(0) - 1, -1)
                                    Lcount = BinarySearch(Groups.Item(p).GroupName, Sub2GroupNames, CompareOptions.LongThenString, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                    Mcount = BinarySearch(Groups.Item(p).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)
                                Case 2
                                    icount = BinarySearch(Groups.Item(p).ParentGroup, MajorGroupNames, CompareOptions.LongThenString, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)
                                    jcount = BinarySearch(Groups.Item(p).GroupName, MinorGroupNames, CompareOptions.LongThenString, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)
                                    kcount = BinarySearch(Groups.Item(p).GroupName, SubGroupNames, CompareOptions.LongThenString, -1, SubGroupNames.GetUpperBound(0) - 1, -1)
                                    Lcount = BinarySearch(Groups.Item(p).GroupName, Sub2GroupNames, CompareOptions.LongThenString, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                    Mcount = BinarySearch(Groups.Item(p).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)
                                Case 3
                                    ' Groups.Item is called with the parent's name as held in
                                    ' ParentGroup, and the chain repeats that step once per level
                                    ' climbed.
                                    icount = BinarySearch(Groups.Item(Groups.Item(p).ParentGroup).ParentGroup, MajorGroupNames, CompareOptions.LongThenString, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)
                                    jcount = BinarySearch(Groups.Item(p).ParentGroup, MinorGroupNames, CompareOptions.LongThenString, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)
                                    kcount = BinarySearch(Groups.Item(p).GroupName, SubGroupNames, CompareOptions.LongThenString, -1, SubGroupNames.GetUpperBound(0) - 1, -1)
                                    Lcount = BinarySearch(Groups.Item(p).GroupName, Sub2GroupNames, CompareOptions.LongThenString, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                    Mcount = BinarySearch(Groups.Item(p).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)
                                Case 4
                                    icount = BinarySearch(Groups.Item(Groups.Item(Groups.Item(p).ParentGroup).ParentGroup).ParentGroup, MajorGroupNames, CompareOptions.LongThenString, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)
                                    jcount = BinarySearch(Groups.Item(Groups.Item(p).ParentGroup).ParentGroup, MinorGroupNames, CompareOptions.LongThenString, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)
                                    kcount = BinarySearch(Groups.Item(p).ParentGroup, SubGroupNames, CompareOptions.LongThenString, -1, SubGroupNames.GetUpperBound(0) - 1, -1)
                                    Lcount = BinarySearch(Groups.Item(p).GroupName, Sub2GroupNames, CompareOptions.LongThenString, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                    Mcount = BinarySearch(Groups.Item(p).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)
                                Case 5
                                    icount = BinarySearch(Groups.Item(Groups.Item(Groups.Item(Groups.Item(p).ParentGroup).ParentGroup).ParentGroup).ParentGroup, MajorGroupNames, CompareOptions.LongThenString, -1, MajorGroupNames.GetUpperBound(0) - 1, -1)
                                    jcount = BinarySearch(Groups.Item(Groups.Item(Groups.Item(p).ParentGroup).ParentGroup).ParentGroup, MinorGroupNames, CompareOptions.LongThenString, -1, MinorGroupNames.GetUpperBound(0) - 1, -1)
                                    kcount = BinarySearch(Groups.Item(Groups.Item(p).ParentGroup).ParentGroup, SubGroupNames, CompareOptions.LongThenString, -1, SubGroupNames.GetUpperBound(0) - 1, -1)
                                    Lcount = BinarySearch(Groups.Item(p).ParentGroup, Sub2GroupNames, CompareOptions.LongThenString, -1, Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                    Mcount = BinarySearch(Groups.Item(p).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)
                            End Select
                        End If


                        ' Each node of the group, from index 1, gets one column; a group without
                        ' nodes runs no iterations here.
                        For q As Integer = 1 To Groups.Item(p).NodesInGroup.GetUpperBound(0)
                            ' Only the Major lookup decides the fallback: if the top-level
                            ' ancestor is not found, all five levels point to Misc; otherwise the
                            ' five looked-up indices are stored as they are.
                            If icount = -1 Then
                                NodeGroupAssignments(0, icount0) = MajorGroupNames.GetUpperBound(0)
                                NodeGroupAssignments(1, icount0) = MinorGroupNames.GetUpperBound(0)
                                NodeGroupAssignments(2, icount0) = SubGroupNames.GetUpperBound(0)
                                NodeGroupAssignments(3, icount0) = Sub2GroupNames.GetUpperBound(0)
                                NodeGroupAssignments(4, icount0) = Sub3GroupNames.GetUpperBound(0)
                                NodeGroupNames(icount0) = Groups.Item(p).NodesInGroup(q)
                                ' The column number is saved so it can still be found after the
                                ' name sort below reorders the names.
                                NodeGroupIndexes(icount0) = icount0
                            Else
                                NodeGroupAssignments(0, icount0) = icount
                                NodeGroupAssignments(1, icount0) = jcount
                                NodeGroupAssignments(2, icount0) = kcount
                                NodeGroupAssignments(3, icount0) = Lcount
                                NodeGroupAssignments(4, icount0) = Mcount
                                NodeGroupNames(icount0) = Groups.Item(p).NodesInGroup(q)
                                NodeGroupIndexes(icount0) = icount0
                            End If

                            icount0 += 1

                            ' When the next free column passes the upper bound, all three arrays
                            ' grow together and their columns stay aligned; after column 1000 is
                            ' filled, icount0 is 1001 and the new bound is 2001.
                            If icount0 > NodeGroupAssignments.GetUpperBound(1) Then
                                ReDim Preserve NodeGroupAssignments(4, icount0 + 1000)
                                ReDim Preserve NodeGroupNames(icount0 + 1000)
                                ReDim Preserve NodeGroupIndexes(icount0 + 1000)
                            End If
                        Next
                    Next

                    ' Trim to exactly icount0 columns, so the last column holds the last recorded
                    ' node.
                    ReDim Preserve NodeGroupAssignments(4, icount0 - 1)
                    ReDim Preserve NodeGroupNames(icount0 - 1)
                    ReDim Preserve NodeGroupIndexes(icount0 - 1)


                    ' The lookups below read NodeGroupIndexes at the position found in
                    ' NodeGroupNames, which depends on this sort reordering NodeGroupIndexes in
                    ' step with the names; NodeGroupAssignments itself is not reordered.
                    QuickSort(NodeGroupNames, 0, NodeGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, NodeGroupIndexes, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)

                    Dim Qval As Single, Cval As Single, TI As Single, TJ As Single, ControlType As String()
                    Dim iMajor As Integer, iMinor As Integer, iSub As Integer, iSub2 As Integer, iSub3 As Integer
                    Dim jMajor As Integer, jMinor As Integer, jSub As Integer, jSub2 As Integer, jSub3 As Integer

                    ControlType = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}

                    ' Without a network nothing is accumulated, the arrays stay zero, and
                    ' MakeAverageGroupHeatFlows still runs.
                    If IsNothing(TMMNetwork) = False Then

                        PercentCompleteGroup = 0
                        For p As Integer = 0 To TMMNetwork.tmmConductors.Count - 1
                            ' Progress rises by at most one point per conductor, only while the
                            ' true percentage is ahead of it, and is capped at 100; with 201
                            ' conductors, p = 2 gives 1 percent against 0, so the value becomes 1.
                            ' Skipping p = 0 and 1 also means a single conductor never divides by
                            ' Count - 1 = 0.
                            If p > 1 Then
                                If CSng(p * 100 / (TMMNetwork.tmmConductors.Count - 1)) > PercentCompleteGroup Then
                                    PercentCompleteGroup += 1
                                    If PercentCompleteGroup > 100 Then PercentCompleteGroup = 100
                                End If
                            End If

                            With TMMNetwork.tmmConductors.Item(p)
                                ' A negative node number marks a one-way end: INodeCase is set if
                                ' NodeI is negative, otherwise JNodeCase is set if NodeJ is; the
                                ' two are never both set.
                                Dim INodeCase = False, JNodeCase = False

                                If .NodeI < 0 Then
                                    INodeCase = True
                                Else
                                    If .NodeJ < 0 Then
                                        JNodeCase = True
                                    End If
                                End If

                                ' A node key joins the trimmed submodel name with the node number
                                ' stripped of its minus sign, so NodeI = -12 in submodel WALL
                                ' gives the same key, WALL12, as node 12.
                                DSI = Temps.GetNodeIndex(.SubmodelI.Trim & .NodeI.ToString.Replace("-", ""))
                                DSJ = Temps.GetNodeIndex(.SubmodelJ.Trim & .NodeJ.ToString.Replace("-", ""))
                                ' The conductor's conductance series is looked up by submodel and
                                ' absolute conductor number first, then by the signed number if
                                ' that fails.
                                CondType = Conds.GetNodeIndex(.Submodel.Trim & CStr(Math.Abs(.CondNo)))
                                If CondType = -1 Then
                                    CondType = Conds.GetNodeIndex(.Submodel.Trim & CStr(.CondNo))
                                End If

                                ' A conductor missing the temperature series of either end, or its
                                ' conductance series, is skipped entirely.
                                If DSI <> -1 And DSJ <> -1 And CondType <> -1 Then
                                    ' An end found in no group (result -1) falls back to the Misc
                                    ' index at all five levels below.
                                    icount = BinarySearch(.SubmodelI.Trim & .NodeI.ToString.Replace("-", ""), NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    jcount = BinarySearch(.SubmodelJ.Trim & .NodeJ.ToString.Replace("-", ""), NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)


                                    ' NodeGroupIndexes maps the sorted name position back to the
                                    ' node's column in NodeGroupAssignments.
                                    If icount <> -1 Then
                                        iMajor = NodeGroupAssignments(0, NodeGroupIndexes(icount))
                                        iMinor = NodeGroupAssignments(1, NodeGroupIndexes(icount))
                                        iSub = NodeGroupAssignments(2, NodeGroupIndexes(icount))
                                        iSub2 = NodeGroupAssignments(3, NodeGroupIndexes(icount))
                                        iSub3 = NodeGroupAssignments(4, NodeGroupIndexes(icount))
                                    Else
                                        iMajor = MajorGroupNames.GetUpperBound(0)
                                        iMinor = MinorGroupNames.GetUpperBound(0)
                                        iSub = SubGroupNames.GetUpperBound(0)
                                        iSub2 = Sub2GroupNames.GetUpperBound(0)
                                        iSub3 = Sub3GroupNames.GetUpperBound(0)
                                    End If

                                    If jcount <> -1 Then
                                        jMajor = NodeGroupAssignments(0, NodeGroupIndexes(jcount))
                                        jMinor = NodeGroupAssignments(1, NodeGroupIndexes(jcount))
                                        jSub = NodeGroupAssignments(2, NodeGroupIndexes(jcount))
                                        jSub2 = NodeGroupAssignments(3, NodeGroupIndexes(jcount))
                                        jSub3 = NodeGroupAssignments(4, NodeGroupIndexes(jcount))
                                    Else
                                        jMajor = MajorGroupNames.GetUpperBound(0)
                                        jMinor = MinorGroupNames.GetUpperBound(0)
                                        jSub = SubGroupNames.GetUpperBound(0)
                                        jSub2 = Sub2GroupNames.GetUpperBound(0)
                                        jSub3 = Sub3GroupNames.GetUpperBound(0)
                                    End If


                                    ' kcount0 numbers only the output time steps, so the time
                                    ' index is packed: with OutputTimeStepsBool of True, False,
                                    ' True, steps 0 and 2 fill slots 0 and 1. It restarts at 0 for
                                    ' each conductor, so all conductors add into the same slots.
                                    Dim kcount0 As Integer = 0
                                    For j As Integer = 0 To Temps.NoTimesteps - 1
                                        ' Steps not flagged for output are read from neither Temps
                                        ' nor Conds and take no slot.
                                        If Temps.OutputTimeStepsBool(j) Then
                                            ' Temperatures pass through ToString and CSng, so
                                            ' whatever GetDataPoint returns is converted to
                                            ' Single.
                                            TI = CSng(Temps.GetDataPoint(DSI, j).ToString)
                                            TJ = CSng(Temps.GetDataPoint(DSJ, j).ToString)
                                            ' For steps at or beyond Conds.NoTimesteps, the conductance
                                            ' of step 0 is used.
                                            If j >= Conds.NoTimesteps Then
                                                Cval = Conds.GetDataPoint(CondType, 0)
                                            Else
                                                Cval = Conds.GetDataPoint(CondType, j)
                                            End If
                                            ' The conductor's CondType string picks the slot pair,
                                            ' each used as (conductance, heat flow): L uses 0 and
                                            ' 1, R uses 2 and 3, Rk uses 4 and 5. Any other type
                                            ' adds nothing but still uses up a time slot.
                                            Select Case .CondType
                                                Case "L"
                                                    Qval = -Cval * (TI - TJ)

                                                    ' The I-side cell (iGroup, jGroup) gains Cval and
                                                    ' Qval, while the J-side cell (jGroup, iGroup) gains
                                                    ' Cval and loses Qval, so heat flow is antisymmetric
                                                    ' and conductance symmetric. When both ends share a
                                                    ' group, the diagonal nets zero heat but counts the
                                                    ' conductance twice. A one-way conductor skips the
                                                    ' side of its negative end: INodeCase drops the
                                                    ' I-side cell and JNodeCase drops the J-side cell.
                                                    If Not INodeCase Then MajorGroupHeatFlows(0, kcount0, iMajor, jMajor) += Cval
                                                    If Not INodeCase Then MajorGroupHeatFlows(1, kcount0, iMajor, jMajor) += Qval

                                                    If Not JNodeCase Then MajorGroupHeatFlows(0, kcount0, jMajor, iMajor) += Cval
                                                    If Not JNodeCase Then MajorGroupHeatFlows(1, kcount0, jMajor, iMajor) -= Qval


                                                    If Not INodeCase Then MinorGroupHeatFlows(0, kcount0, iMinor, jMinor) += Cval
                                                    If Not INodeCase Then MinorGroupHeatFlows(1, kcount0, iMinor, jMinor) += Qval

                                                    If Not JNodeCase Then MinorGroupHeatFlows(0, kcount0, jMinor, iMinor) += Cval
                                                    If Not JNodeCase Then MinorGroupHeatFlows(1, kcount0, jMinor, iMinor) -= Qval


                                                    If Not INodeCase Then SubGroupHeatFlows(0, kcount0, iSub, jSub) += Cval
                                                    If Not INodeCase Then SubGroupHeatFlows(1, kcount0, iSub, jSub) += Qval

                                                    If Not JNodeCase Then SubGroupHeatFlows(0, kcount0, jSub, iSub) += Cval
                                                    If Not JNodeCase Then SubGroupHeatFlows(1, kcount0, jSub, iSub) -= Qval

                                                    If Not INodeCase Then Sub2GroupHeatFlows(0, kcount0, iSub2, jSub2) += Cval
                                                    If Not INodeCase Then Sub2GroupHeatFlows(1, kcount0, iSub2, jSub2) += Qval

                                                    If Not JNodeCase Then Sub2GroupHeatFlows(0, kcount0, jSub2, iSub2) += Cval
                                                    If Not JNodeCase Then Sub2GroupHeatFlows(1, kcount0, jSub2, iSub2) -= Qval

                                                    If Not INodeCase Then Sub3GroupHeatFlows(0, kcount0, iSub3, jSub3) += Cval
                                                    If Not INodeCase Then Sub3GroupHeatFlows(1, kcount0, iSub3, jSub3) += Qval

                                                    If Not JNodeCase Then Sub3GroupHeatFlows(0, kcount0, jSub3, iSub3) += Cval
                                                    If Not JNodeCase Then Sub3GroupHeatFlows(1, kcount0, jSub3, iSub3) -= Qval

                                                Case "R"
                                                    ' One-way R conductors raise a message box but are
                                                    ' still added in both directions below.
                                                    If INodeCase Or JNodeCase Then
                                                        MsgBox("Error Processing one-way conductors")
                                                    End If
                                                    ' Radiative exchange uses the difference of the
                                                    ' fourth powers of the temperatures after adding
                                                    ' Toffset, scaled by SigmaVal and the conductance;
                                                    ' the sign follows the L case and is positive when J
                                                    ' is hotter.
                                                    Qval = -Cval * SigmaVal * ((TI + Toffset) ^ 4 - (TJ + Toffset) ^ 4)
                                                    MajorGroupHeatFlows(2, kcount0, iMajor, jMajor) += Cval
                                                    MajorGroupHeatFlows(3, kcount0, iMajor, jMajor) += Qval

                                                    MajorGroupHeatFlows(2, kcount0, jMajor, iMajor) += Cval
                                                    MajorGroupHeatFlows(3, kcount0, jMajor, iMajor) -= Qval

                                                    MinorGroupHeatFlows(2, kcount0, iMinor, jMinor) += Cval
                                                    MinorGroupHeatFlows(3, kcount0, iMinor, jMinor) += Qval

                                                    MinorGroupHeatFlows(2, kcount0, jMinor, iMinor) += Cval
                                                    MinorGroupHeatFlows(3, kcount0, jMinor, iMinor) -= Qval

                                                    SubGroupHeatFlows(2, kcount0, iSub, jSub) += Cval
                                                    SubGroupHeatFlows(3, kcount0, iSub, jSub) += Qval

                                                    SubGroupHeatFlows(2, kcount0, jSub, iSub) += Cval
                                                    SubGroupHeatFlows(3, kcount0, jSub, iSub) -= Qval

                                                    Sub2GroupHeatFlows(2, kcount0, iSub2, jSub2) += Cval
                                                    Sub2GroupHeatFlows(3, kcount0, iSub2, jSub2) += Qval

                                                    Sub2GroupHeatFlows(2, kcount0, jSub2, iSub2) += Cval
                                                    Sub2GroupHeatFlows(3, kcount0, jSub2, iSub2) -= Qval

                                                    Sub3GroupHeatFlows(2, kcount0, iSub3, jSub3) += Cval
                                                    Sub3GroupHeatFlows(3, kcount0, iSub3, jSub3) += Qval

                                                    Sub3GroupHeatFlows(2, kcount0, jSub3, iSub3) += Cval
                                                    Sub3GroupHeatFlows(3, kcount0, jSub3, iSub3) -= Qval

                                                ' Rk uses the same formula, one-way message and
                                                ' two-direction bookkeeping as R, kept apart in
                                                ' slots 4 and 5.
                                                Case "Rk"
                                                    If INodeCase Or JNodeCase Then
                                                        MsgBox("Error Processing one-way conductors")
                                                    End If
                                                    Qval = -Cval * SigmaVal * ((TI + Toffset) ^ 4 - (TJ + Toffset) ^ 4)
                                                    MajorGroupHeatFlows(4, kcount0, iMajor, jMajor) += Cval
                                                    MajorGroupHeatFlows(5, kcount0, iMajor, jMajor) += Qval

                                                    MajorGroupHeatFlows(4, kcount0, jMajor, iMajor) += Cval
                                                    MajorGroupHeatFlows(5, kcount0, jMajor, iMajor) -= Qval

                                                    MinorGroupHeatFlows(4, kcount0, iMinor, jMinor) += Cval
                                                    MinorGroupHeatFlows(5, kcount0, iMinor, jMinor) += Qval

                                                    MinorGroupHeatFlows(4, kcount0, jMinor, iMinor) += Cval
                                                    MinorGroupHeatFlows(5, kcount0, jMinor, iMinor) -= Qval

                                                    SubGroupHeatFlows(4, kcount0, iSub, jSub) += Cval
                                                    SubGroupHeatFlows(5, kcount0, iSub, jSub) += Qval

                                                    SubGroupHeatFlows(4, kcount0, jSub, iSub) += Cval
                                                    SubGroupHeatFlows(5, kcount0, jSub, iSub) -= Qval

                                                    Sub2GroupHeatFlows(4, kcount0, iSub2, jSub2) += Cval
                                                    Sub2GroupHeatFlows(5, kcount0, iSub2, jSub2) += Qval

                                                    Sub2GroupHeatFlows(4, kcount0, jSub2, iSub2) += Cval
                                                    Sub2GroupHeatFlows(5, kcount0, jSub2, iSub2) -= Qval

                                                    Sub3GroupHeatFlows(4, kcount0, iSub3, jSub3) += Cval
                                                    Sub3GroupHeatFlows(5, kcount0, iSub3, jSub3) += Qval

                                                    Sub3GroupHeatFlows(4, kcount0, jSub3, iSub3) += Cval
                                                    Sub3GroupHeatFlows(5, kcount0, jSub3, iSub3) -= Qval

                                            End Select

                                            ' The packed slot advances on every output step,
                                            ' whatever the conductor type.
                                            kcount0 += 1
                                        End If

                                    Next
                                End If
                            End With
                        Next

                    End If


                    ' This call comes only after every conductor has been added, so it sees the
                    ' complete per-step arrays; it is not reached when there are no level-1 groups
                    ' or after an error.
                    MakeAverageGroupHeatFlows()



                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Completed Making BHF Group HeatFlows")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                    ' Exit Sub keeps normal completion from falling through into ErrorHandler.
                    Exit Sub
ErrorHandler:
                    MsgBox("Error in MakeGroupHeatFlows:" & vbCrLf & Err.Description)
                End Sub
            End Class


        End Class
#End Region


    End Class


End Namespace
