' Accumulates conductance and heat flow between groups of thermal-network nodes, at five nesting
' levels of a group hierarchy, for every output timestep. First it builds a sorted name list for
' each level from Temps.LocalSubmodelGroups, each list ending in a "Misc" bucket. It then builds a
' sorted node-name table that maps each node to its group index at every level. Next it walks each
' conductor in TMMNetwork, reads node temperatures from Temps and conductance from Conds, and
' computes a linear or radiative flow. Each flow is added into five four-dimensional arrays, with
' the opposite sign in the mirrored cell. MakeAverageSubmodelHeatFlows is called only after all
' conductors have been added, and runtime errors are routed to a message-box handler.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase

        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Rebuilds all five levels' group names, node-to-group tables and heat flow arrays on
            ''' each call, replacing earlier results. Temps, Conds and coverGlobals must already be
            ''' set, while TMMNetwork may be Nothing. In each heat flow array, slots 0 and 1 hold
            ''' linear conductance and flow, slots 2 and 3 the "R" type, and slots 4 and 5 the "Rk"
            ''' type.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlows()

                'Loop thru all components....both BHFs with outputs (i.e. outputment heat flows) and BHFs that only have inputs (i.e. thermal mass)

                Dim j As Integer
                Dim CompGroups As New tarpGroupCollection
                Dim ComponentGroups As New tarpGroupCollection
                Dim GroupNo As Integer
                Dim MajorGroupCount As Integer
                Dim MinorGroupCount As Integer
                Dim SubGroupCount As Integer
                Dim Sub2GroupCount As Integer
                Dim Sub3GroupCount As Integer
                Dim Index As Integer
                Dim ComponentSearchName As String

                'Loop thru all conductor heat flows
                Dim ICNodeIndex, JCNodeIndex As Integer
                Dim ICMajorNode, ICMinorNode, ICSubNode, ICSub2Node, ICSub3Node As Integer
                Dim JCMajorNode, JCMinorNode, JCSubNode, JCSub2Node, JCSub3Node As Integer

                Dim ConductorNo As Integer
                Dim Conductor As ThermalModel.tmmConductorsCollection.tmmConductor
                Dim ConductorHeatFlow As Single
                Dim CondValue As Single
                Dim TC1 As Single
                Dim TC2 As Single
                ' ConductorI and ConductorJ are row indexes into Temps, and ConductorK is a row
                ' index into Conds; each is -1 when the key is not found.
                Dim ConductorI As Integer
                Dim ConductorJ As Integer
                Dim ConductorK As Integer

                Dim ConductorTypes As String()
                Dim DataPosition As Integer
                Dim OneWayI As Boolean
                Dim OneWayJ As Boolean

                ' Progress value, reset here and raised in steps of one as conductors are
                ' processed, capped at 100.
                PercentCompleteSubmodel = 0

                ' Writes a timestamped start entry only when a log stream is open. Flushing at
                ' once keeps the entry even if the run later fails.
                If Not (IsNothing(coverGlobals.CoverLogStream)) Then
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                End If

                ' From here on, any runtime error jumps to ErrHandler, which shows a message and
                ' leaves the method. Arrays built up to that point stay as they are, and the
                ' completion log entry is not written.
                On Error GoTo ErrHandler

                'Build out list of all Component Groups across all levels for use in HeatFlow Calcs

                'Added GroupLevel to accomodate sub groups
                ComponentGroups = Temps.LocalSubmodelGroups

                ' These counters first count the names at each level. Further down they are reused
                ' to hold the looked-up index at each level for the current group.
                MajorGroupCount = 0
                MinorGroupCount = 0
                SubGroupCount = 0
                Sub2GroupCount = 0
                Sub3GroupCount = 0

                ' Each group adds at most one name per level, either at its own level or as a copy
                ' into deeper levels. So Count names plus the Misc entry fit in Count+1 slots,
                ' which means an upper bound of Count.
                ReDim MajorSubmodelGroupNames(ComponentGroups.Count) 'Upper bound is 1 more than required so that we can accomodate Misc
                ReDim MinorSubmodelGroupNames(ComponentGroups.Count)
                ReDim SubSubmodelGroupNames(ComponentGroups.Count)
                ReDim Sub2SubmodelGroupNames(ComponentGroups.Count)
                ReDim Sub3SubmodelGroupNames(ComponentGroups.Count)

                ' Worked example: group A at level 1 and group B at level 2 under A, both holding
                ' nodes. Major gets A, while Minor, Sub, Sub2 and Sub3 each get A and B. A group
                ' with nodes thus appears at its own level and every deeper one; a GroupLevel
                ' outside 1 to 5 matches no case.
                For GroupNo = 0 To ComponentGroups.Count - 1
                    Select Case ComponentGroups.Item(GroupNo).GroupLevel
                        Case 1
                            MajorSubmodelGroupNames(MajorGroupCount) = ComponentGroups.Item(GroupNo).GroupName
                            MajorGroupCount = MajorGroupCount + 1
                        Case 2
                            MinorSubmodelGroupNames(MinorGroupCount) = ComponentGroups.Item(GroupNo).GroupName
                            MinorGroupCount = MinorGroupCount + 1
                        Case 3
                            SubSubmodelGroupNames(SubGroupCount) = ComponentGroups.Item(GroupNo).GroupName
                            SubGroupCount = SubGroupCount + 1
                        Case 4
                            Sub2SubmodelGroupNames(Sub2GroupCount) = ComponentGroups.Item(GroupNo).GroupName
                            Sub2GroupCount = Sub2GroupCount + 1
                        Case 5
                            Sub3SubmodelGroupNames(Sub3GroupCount) = ComponentGroups.Item(GroupNo).GroupName
                            Sub3GroupCount = Sub3GroupCount + 1
                    End Select 'CASE statement

                    ' A group counts as holding nodes only if NodesInGroup has an entry at index 1
                    ' or higher, because index 0 is never read as a node. Such a group is also
                    ' copied into every level below its own.
                    If ComponentGroups.Item(GroupNo).NodesInGroup.GetUpperBound(0) > 0 Then
                        For groupLevel As Integer = ComponentGroups.Item(GroupNo).GroupLevel + 1 To 5
                            Select Case groupLevel
                                Case Is = 1
                                    MajorSubmodelGroupNames(MajorGroupCount) = ComponentGroups.Item(GroupNo).GroupName
                                    MajorGroupCount = MajorGroupCount + 1
                                Case Is = 2
                                    MinorSubmodelGroupNames(MinorGroupCount) = ComponentGroups.Item(GroupNo).GroupName
                                    MinorGroupCount = MinorGroupCount + 1
                                Case Is = 3
                                    SubSubmodelGroupNames(SubGroupCount) = ComponentGroups.Item(GroupNo).GroupName
                                    SubGroupCount = SubGroupCount + 1
                                Case Is = 4
                                    Sub2SubmodelGroupNames(Sub2GroupCount) = ComponentGroups.Item(GroupNo).GroupName
                                    Sub2GroupCount = Sub2GroupCount + 1
                                Case Is = 5
                                    Sub3SubmodelGroupNames(Sub3GroupCount) = ComponentGroups.Item(GroupNo).GroupName
                                    Sub3GroupCount = Sub3GroupCount + 1
                            End Select 'CASE statement
                        Next groupLevel
                    End If
                Next GroupNo

                'Add "Misc" groups
                MajorSubmodelGroupNames(MajorGroupCount) = "Misc"
                ' Misc takes the slot after the last real name at each level and collects nodes
                ' not found in any group.
                MinorSubmodelGroupNames(MinorGroupCount) = "Misc"
                SubSubmodelGroupNames(SubGroupCount) = "Misc"
                Sub2SubmodelGroupNames(Sub2GroupCount) = "Misc"
                Sub3SubmodelGroupNames(Sub3GroupCount) = "Misc"

                ' Trimming to the count leaves the upper bound equal to the count. Misc therefore
                ' sits at GetUpperBound(0), and later code relies on that bound being the Misc
                ' index.
                ReDim Preserve MajorSubmodelGroupNames(MajorGroupCount)
                ReDim Preserve MinorSubmodelGroupNames(MinorGroupCount)
                ReDim Preserve SubSubmodelGroupNames(SubGroupCount)
                ReDim Preserve Sub2SubmodelGroupNames(Sub2GroupCount)
                ReDim Preserve Sub3SubmodelGroupNames(Sub3GroupCount)

                ' Without any level-1 group the method returns here. The heat flow arrays are not
                ' allocated, MakeAverageSubmodelHeatFlows is not called, and no completion entry
                ' is logged.
                If MajorGroupCount = 0 Then
                    'Case Single Component, no groupsing structure
                    Exit Sub
                End If

                'Sort Groups into Sequence
                QuickSort(MajorSubmodelGroupNames, 0, MajorSubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlows", False)
                ' Each sort covers 0 to upper bound minus 1, so Misc stays last. The binary
                ' searches below use the same range and comparison option, which they need in
                ' order to find names in this order.
                QuickSort(MinorSubmodelGroupNames, 0, MinorSubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlows", False)
                QuickSort(SubSubmodelGroupNames, 0, SubSubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlows", False)
                QuickSort(Sub2SubmodelGroupNames, 0, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlows", False)
                QuickSort(Sub3SubmodelGroupNames, 0, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlows", False)

                ' The first index is the quantity slot (0 to 7), the second the output data
                ' position (0 to NoTimesteps), then the from-group and to-group. Each group index
                ' runs from 0 to the level's count, so Misc is included; for example, 3 major
                ' groups give a 4 by 4 grid per slot and position.
                ReDim MajorSubmodelGroupHeatFlows(7, Temps.NoTimesteps, MajorGroupCount, MajorGroupCount)
                ReDim MinorSubmodelGroupHeatFlows(7, Temps.NoTimesteps, MinorGroupCount, MinorGroupCount)
                ReDim SubSubmodelGroupHeatFlows(7, Temps.NoTimesteps, SubGroupCount, SubGroupCount)
                ReDim Sub2SubmodelGroupHeatFlows(7, Temps.NoTimesteps, Sub2GroupCount, Sub2GroupCount)
                ReDim Sub3SubmodelGroupHeatFlows(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)

                ' The node tables start with room for 1001 entries and grow by 1000 as needed.
                ' Column k of the assignments holds the five level indexes of the node named at
                ' entry k.
                ReDim NodeSubmodelGroupAssignments(4, 1000)
                ReDim NodeSubmodelGroupNames(1000)
                ReDim NodeSubmodelGroupIndexes(1000)

                'Make array of all components in group used for matching data connection names to internal names (and vice versa)

                Index = 0

                ' Second pass over the same groups. For each group holding nodes, it finds the
                ' group's index at every level, then writes one assignment column per node.
                For GroupNo = 0 To ComponentGroups.Count - 1

                    ' Groups without nodes skip the lookups. Their node loop below has no
                    ' iterations, so the indexes left from the previous group are never written
                    ' for them.
                    If ComponentGroups.Item(GroupNo).NodesInGroup.GetUpperBound(0) > 0 Then

                        'Retrieve Indexes for all parent levels for the current group 
                        Select Case ComponentGroups.Item(GroupNo).GroupLevel
                            ' A level-1 group was copied into every deeper list, so it is looked
                            ' up by its own name at all five levels.
                            Case 1
                                MajorGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, MajorSubmodelGroupNames, CompareOptions.LongThenString, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                MinorGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, MinorSubmodelGroupNames, CompareOptions.LongThenString, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                SubGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, SubSubmodelGroupNames, CompareOptions.LongThenString, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub2GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub2SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub3GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub3SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            ' Deeper groups use their ancestors at shallower levels, reached by
                            ' passing each ParentGroup value back into ComponentGroups.Item. A
                            ' level-2 group uses its parent for Major and its own name for Minor
                            ' through Sub3.
                            Case 2
                                MajorGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).ParentGroup, MajorSubmodelGroupNames, CompareOptions.LongThenString, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                MinorGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, MinorSubmodelGroupNames, CompareOptions.LongThenString, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                SubGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, SubSubmodelGroupNames, CompareOptions.LongThenString, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub2GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub2SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub3GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub3SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            ' A level-3 group uses its grandparent for Major, its parent for
                            ' Minor, and its own name from Sub down. Levels 4 and 5 extend the
                            ' chain by one more ParentGroup step each.
                            Case 3
                                MajorGroupCount = BinarySearch(ComponentGroups.Item(ComponentGroups.Item(GroupNo).ParentGroup).ParentGroup, MajorSubmodelGroupNames, CompareOptions.LongThenString, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                MinorGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).ParentGroup, MinorSubmodelGroupNames, CompareOptions.LongThenString, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                SubGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, SubSubmodelGroupNames, CompareOptions.LongThenString, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub2GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub2SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub3GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub3SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            Case 4
                                MajorGroupCount = BinarySearch(ComponentGroups.Item(ComponentGroups.Item(ComponentGroups.Item(GroupNo).ParentGroup).ParentGroup).ParentGroup, MajorSubmodelGroupNames, CompareOptions.LongThenString, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                MinorGroupCount = BinarySearch(ComponentGroups.Item(ComponentGroups.Item(GroupNo).ParentGroup).ParentGroup, MinorSubmodelGroupNames, CompareOptions.LongThenString, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                SubGroupCount = BinarySearch(ComponentGroups.Item(GroupNo).ParentGroup, SubSubmodelGroupNames, CompareOptions.LongThenString, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub2GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub2SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub3GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub3SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            Case 5
                                MajorGroupCount = BinarySearch(ComponentGroups.Item(ComponentGroups.Item(ComponentGroups.Item(ComponentGroups.Item(GroupNo).ParentGroup).ParentGroup).ParentGroup).ParentGroup, MajorSubmodelGroupNames, CompareOptions.LongThenString, -1, MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                MinorGroupCount = BinarySearch(ComponentGroups.Item(ComponentGroups.Item(ComponentGroups.Item(GroupNo).ParentGroup).ParentGroup).ParentGroup, MinorSubmodelGroupNames, CompareOptions.LongThenString, -1, MinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                SubGroupCount = BinarySearch(ComponentGroups.Item(ComponentGroups.Item(GroupNo).ParentGroup).ParentGroup, SubSubmodelGroupNames, CompareOptions.LongThenString, -1, SubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub2GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).ParentGroup, Sub2SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                Sub3GroupCount = BinarySearch(ComponentGroups.Item(GroupNo).GroupName, Sub3SubmodelGroupNames, CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                        End Select 'CASE statement

                    End If

                    'Now assign each component in the current component group to the group names array 
                    For j = 1 To ComponentGroups.Item(GroupNo).NodesInGroup.GetUpperBound(0)
                        ' Only the major lookup is tested. If it returned -1, every level of this
                        ' node goes to Misc; otherwise the five found indexes are stored
                        ' unchanged.
                        If MajorGroupCount = -1 Then
                            NodeSubmodelGroupAssignments(0, Index) = MajorSubmodelGroupNames.GetUpperBound(0)
                            NodeSubmodelGroupAssignments(1, Index) = MinorSubmodelGroupNames.GetUpperBound(0)
                            NodeSubmodelGroupAssignments(2, Index) = SubSubmodelGroupNames.GetUpperBound(0)
                            NodeSubmodelGroupAssignments(3, Index) = Sub2SubmodelGroupNames.GetUpperBound(0)
                            NodeSubmodelGroupAssignments(4, Index) = Sub3SubmodelGroupNames.GetUpperBound(0)
                            NodeSubmodelGroupNames(Index) = ComponentGroups.Item(GroupNo).NodesInGroup(j)
                            ' Before sorting, each entry holds its own column number.
                            NodeSubmodelGroupIndexes(Index) = Index
                        Else
                            NodeSubmodelGroupAssignments(0, Index) = MajorGroupCount
                            NodeSubmodelGroupAssignments(1, Index) = MinorGroupCount
                            NodeSubmodelGroupAssignments(2, Index) = SubGroupCount
                            NodeSubmodelGroupAssignments(3, Index) = Sub2GroupCount
                            NodeSubmodelGroupAssignments(4, Index) = Sub3GroupCount
                            NodeSubmodelGroupNames(Index) = ComponentGroups.Item(GroupNo).NodesInGroup(j)
                            NodeSubmodelGroupIndexes(Index) = Index
                        End If

                        ' The three tables grow together once Index passes the last column. For
                        ' example, with an upper bound of 1000, reaching Index 1001 resizes them
                        ' to an upper bound of 2001.
                        Index = Index + 1
                        'Make sure arrays have room for next component... changed subscript to redim preserve of actual array
                        'If component index is calling for a redim, then increment all array values by 1000
                        If Index > NodeSubmodelGroupAssignments.GetUpperBound(1) Then
                            ReDim Preserve NodeSubmodelGroupAssignments(4, Index + 1000)
                            ReDim Preserve NodeSubmodelGroupNames(Index + 1000)
                            ReDim Preserve NodeSubmodelGroupIndexes(Index + 1000)
                        End If
                    Next j

                Next GroupNo

                ' Trims the tables to exactly Index entries, giving an upper bound of Index minus
                ' 1.
                ReDim Preserve NodeSubmodelGroupAssignments(4, Index - 1)
                ReDim Preserve NodeSubmodelGroupNames(Index - 1)
                ReDim Preserve NodeSubmodelGroupIndexes(Index - 1)

                ' Sorting the names lets the conductor loop binary-search them.
                ' NodeSubmodelGroupIndexes is passed alongside, and the lookups below read it to
                ' reach the original assignment column of each sorted name.
                QuickSort(NodeSubmodelGroupNames, 0, NodeSubmodelGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, NodeSubmodelGroupIndexes, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeSubmodelHeatFlows", False)

                ConductorTypes = New String() {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                DataPosition = 0

                If Not IsNothing(TMMNetwork) Then
                    ' Each conductor adds to all five levels at every output timestep. Conductors
                    ' whose nodes or conductance cannot be found are skipped.
                    For ConductorNo = 0 To TMMNetwork.tmmConductors.Count - 1
                        If ConductorNo > 1 Then
                            ' The percentage rises by at most one per conductor, when the
                            ' completed fraction passes it. Starting at ConductorNo 2 keeps the
                            ' divisor Count minus 1 at 2 or more; for example, with 401 conductors
                            ' the fraction at ConductorNo 100 is 25.
                            If ConductorNo * 100 / (TMMNetwork.tmmConductors.Count - 1) > PercentCompleteSubmodel Then
                                PercentCompleteSubmodel += 1
                                If PercentCompleteSubmodel > 100 Then
                                    PercentCompleteSubmodel = 100
                                End If
                            End If
                        End If
                        Conductor = TMMNetwork.tmmConductors(ConductorNo)
                        ' A negative NodeI sets OneWayI. A negative NodeJ is checked only when
                        ' NodeI is not negative, so at most one flag ends up true.
                        OneWayI = False
                        OneWayJ = False

                        'Set Flag to Track Ambient Conductors
                        If Conductor.NodeI < 0 Then
                            OneWayI = True
                        ElseIf Conductor.NodeJ < 0 Then
                            OneWayJ = True
                        End If

                        ' Node keys are the trimmed submodel name followed by the node number
                        ' without its minus sign. For example, submodel "WALL" with node -12 gives
                        ' "WALL12".
                        ConductorI = Temps.GetNodeIndex(Conductor.SubmodelI.Trim & Conductor.NodeI.ToString.Replace("-", ""))
                        ConductorJ = Temps.GetNodeIndex(Conductor.SubmodelJ.Trim & Conductor.NodeJ.ToString.Replace("-", ""))
                        ' The conductance key tries the absolute conductor number first, then
                        ' falls back to the signed number. For example, CondNo -5 tries Submodel &
                        ' "5" and then Submodel & "-5".
                        ConductorK = Conds.GetNodeIndex(Conductor.Submodel.Trim & Math.Abs(Conductor.CondNo))
                        If ConductorK = -1 Then
                            ConductorK = Conds.GetNodeIndex(Conductor.Submodel.Trim & Conductor.CondNo)
                        End If

                        ' All three series must exist; otherwise the conductor adds nothing at any
                        ' level.
                        If ConductorI <> -1 And ConductorJ <> -1 And ConductorK <> -1 Then
                            ComponentSearchName = Conductor.SubmodelI.Trim & Conductor.NodeI.ToString.Replace("-", "")
                            ' Uses the same key as the temperature lookup, so a node found in
                            ' Temps but in no group falls to Misc below.
                            ICNodeIndex = BinarySearch(ComponentSearchName, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                            ComponentSearchName = Conductor.SubmodelJ.Trim & Conductor.NodeJ.ToString.Replace("-", "")
                            JCNodeIndex = BinarySearch(ComponentSearchName, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)

                            ' The sorted position is mapped back through NodeSubmodelGroupIndexes
                            ' to the assignment column written for that node.
                            If ICNodeIndex <> -1 Then
                                ICMajorNode = NodeSubmodelGroupAssignments(0, NodeSubmodelGroupIndexes(ICNodeIndex))
                                ICMinorNode = NodeSubmodelGroupAssignments(1, NodeSubmodelGroupIndexes(ICNodeIndex))
                                ICSubNode = NodeSubmodelGroupAssignments(2, NodeSubmodelGroupIndexes(ICNodeIndex))
                                ICSub2Node = NodeSubmodelGroupAssignments(3, NodeSubmodelGroupIndexes(ICNodeIndex))
                                ICSub3Node = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(ICNodeIndex))
                            Else
                                ' The node is not in any group, so each level's Misc index is
                                ' used, which equals the upper bound of that level's name list.
                                ICMajorNode = MajorSubmodelGroupNames.GetUpperBound(0)
                                ICMinorNode = MinorSubmodelGroupNames.GetUpperBound(0)
                                ICSubNode = SubSubmodelGroupNames.GetUpperBound(0)
                                ICSub2Node = Sub2SubmodelGroupNames.GetUpperBound(0)
                                ICSub3Node = Sub3SubmodelGroupNames.GetUpperBound(0)
                            End If

                            If JCNodeIndex <> -1 Then
                                JCMajorNode = NodeSubmodelGroupAssignments(0, NodeSubmodelGroupIndexes(JCNodeIndex))
                                JCMinorNode = NodeSubmodelGroupAssignments(1, NodeSubmodelGroupIndexes(JCNodeIndex))
                                JCSubNode = NodeSubmodelGroupAssignments(2, NodeSubmodelGroupIndexes(JCNodeIndex))
                                JCSub2Node = NodeSubmodelGroupAssignments(3, NodeSubmodelGroupIndexes(JCNodeIndex))
                                JCSub3Node = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(JCNodeIndex))
                            Else
                                JCMajorNode = MajorSubmodelGroupNames.GetUpperBound(0)
                                JCMinorNode = MinorSubmodelGroupNames.GetUpperBound(0)
                                JCSubNode = SubSubmodelGroupNames.GetUpperBound(0)
                                JCSub2Node = Sub2SubmodelGroupNames.GetUpperBound(0)
                                JCSub3Node = Sub3SubmodelGroupNames.GetUpperBound(0)
                            End If

                            ' DataPosition restarts for each conductor and advances only on output
                            ' timesteps, so results are stored by output position. For example,
                            ' flags True, False, True put timesteps 0 and 2 at positions 0 and 1.
                            DataPosition = 0
                            For TimeStepNo As Integer = 0 To Temps.NoTimesteps - 1
                                If Temps.OutputTimeStepsBool(TimeStepNo) Then
                                    ' Temperatures are read by output position and converted to
                                    ' Single through their string form.
                                    TC1 = CSng(Temps.GetDataPoint(ConductorI, DataPosition).ToString)
                                    TC2 = CSng(Temps.GetDataPoint(ConductorJ, DataPosition).ToString)
                                    ' When Conds has fewer positions than Temps, positions past
                                    ' its end reuse its first value. A single-value conductance
                                    ' series therefore gives the same conductance at every
                                    ' position.
                                    If DataPosition >= Conds.NoTimesteps Then
                                        CondValue = Conds.GetDataPoint(ConductorK, 0)
                                    Else
                                        CondValue = Conds.GetDataPoint(ConductorK, DataPosition)
                                    End If
                                    ' CondType selects the quantity slots: "L" fills 0 and 1, "R"
                                    ' fills 2 and 3, and "Rk" fills 4 and 5. Any other type adds
                                    ' nothing, but DataPosition still advances.
                                    If Conductor.CondType = "L" Then
                                        ' Worked example: CondValue 2, TC1 30 and TC2 20 give a
                                        ' flow of -20. The I-to-J cell gets +CondValue and +flow,
                                        ' and the J-to-I cell gets +CondValue and -flow. When both
                                        ' nodes share a group, both adds land in the same diagonal
                                        ' cell, doubling the conductance and cancelling the flow.
                                        ConductorHeatFlow = -CondValue * (TC1 - TC2)
                                        ' A negative NodeI skips the I-side cell at every level,
                                        ' so only the J-side row receives the conductance and
                                        ' flow. A negative NodeJ does the reverse.
                                        If Not (OneWayI) Then
                                            MajorSubmodelGroupHeatFlows(0, DataPosition, ICMajorNode, JCMajorNode) += CondValue
                                            MajorSubmodelGroupHeatFlows(1, DataPosition, ICMajorNode, JCMajorNode) += ConductorHeatFlow
                                        End If
                                        If Not (OneWayJ) Then
                                            MajorSubmodelGroupHeatFlows(0, DataPosition, JCMajorNode, ICMajorNode) += CondValue
                                            MajorSubmodelGroupHeatFlows(1, DataPosition, JCMajorNode, ICMajorNode) -= ConductorHeatFlow
                                        End If

                                        If Not (OneWayI) Then
                                            MinorSubmodelGroupHeatFlows(0, DataPosition, ICMinorNode, JCMinorNode) += CondValue
                                            MinorSubmodelGroupHeatFlows(1, DataPosition, ICMinorNode, JCMinorNode) += ConductorHeatFlow
                                        End If
                                        If Not (OneWayJ) Then
                                            MinorSubmodelGroupHeatFlows(0, DataPosition, JCMinorNode, ICMinorNode) += CondValue
                                            MinorSubmodelGroupHeatFlows(1, DataPosition, JCMinorNode, ICMinorNode) -= ConductorHeatFlow
                                        End If

                                        If Not (OneWayI) Then
                                            SubSubmodelGroupHeatFlows(0, DataPosition, ICSubNode, JCSubNode) += CondValue
                                            SubSubmodelGroupHeatFlows(1, DataPosition, ICSubNode, JCSubNode) += ConductorHeatFlow
                                        End If
                                        If Not (OneWayJ) Then
                                            SubSubmodelGroupHeatFlows(0, DataPosition, JCSubNode, ICSubNode) += CondValue
                                            SubSubmodelGroupHeatFlows(1, DataPosition, JCSubNode, ICSubNode) -= ConductorHeatFlow
                                        End If

                                        If Not (OneWayI) Then
                                            Sub2SubmodelGroupHeatFlows(0, DataPosition, ICSub2Node, JCSub2Node) += CondValue
                                            Sub2SubmodelGroupHeatFlows(1, DataPosition, ICSub2Node, JCSub2Node) += ConductorHeatFlow
                                        End If
                                        If Not (OneWayJ) Then
                                            Sub2SubmodelGroupHeatFlows(0, DataPosition, JCSub2Node, ICSub2Node) += CondValue
                                            Sub2SubmodelGroupHeatFlows(1, DataPosition, JCSub2Node, ICSub2Node) -= ConductorHeatFlow
                                        End If

                                        If Not (OneWayI) Then
                                            Sub3SubmodelGroupHeatFlows(0, DataPosition, ICSub3Node, JCSub3Node) += CondValue
                                            Sub3SubmodelGroupHeatFlows(1, DataPosition, ICSub3Node, JCSub3Node) += ConductorHeatFlow
                                        End If
                                        If Not (OneWayJ) Then
                                            Sub3SubmodelGroupHeatFlows(0, DataPosition, JCSub3Node, ICSub3Node) += CondValue
                                            Sub3SubmodelGroupHeatFlows(1, DataPosition, JCSub3Node, ICSub3Node) -= ConductorHeatFlow
                                        End If
                                    ElseIf Conductor.CondType = "R" Then
                                        ' If either node is one-way, a message is shown, and the
                                        ' conductor is still added in both directions.
                                        If OneWayI Or OneWayJ Then
                                            MsgBox("Error Processing one-way conductors")
                                        End If
                                        ConductorHeatFlow = -CondValue * coverGlobals.SigmaVal * ((TC1 + coverGlobals.Toffset) ^ 4 - (TC2 + coverGlobals.Toffset) ^ 4)

                                        ' Follows the same mirrored pattern as the linear case, in
                                        ' slots 2 (conductance) and 3 (flow), but with no one-way
                                        ' skipping.
                                        MajorSubmodelGroupHeatFlows(2, DataPosition, ICMajorNode, JCMajorNode) += CondValue
                                        MajorSubmodelGroupHeatFlows(3, DataPosition, ICMajorNode, JCMajorNode) += ConductorHeatFlow
                                        MajorSubmodelGroupHeatFlows(2, DataPosition, JCMajorNode, ICMajorNode) += CondValue
                                        MajorSubmodelGroupHeatFlows(3, DataPosition, JCMajorNode, ICMajorNode) -= ConductorHeatFlow

                                        MinorSubmodelGroupHeatFlows(2, DataPosition, ICMinorNode, JCMinorNode) += CondValue
                                        MinorSubmodelGroupHeatFlows(3, DataPosition, ICMinorNode, JCMinorNode) += ConductorHeatFlow
                                        MinorSubmodelGroupHeatFlows(2, DataPosition, JCMinorNode, ICMinorNode) += CondValue
                                        MinorSubmodelGroupHeatFlows(3, DataPosition, JCMinorNode, ICMinorNode) -= ConductorHeatFlow

                                        SubSubmodelGroupHeatFlows(2, DataPosition, ICSubNode, JCSubNode) += CondValue
                                        SubSubmodelGroupHeatFlows(3, DataPosition, ICSubNode, JCSubNode) += ConductorHeatFlow
                                        SubSubmodelGroupHeatFlows(2, DataPosition, JCSubNode, ICSubNode) += CondValue
                                        SubSubmodelGroupHeatFlows(3, DataPosition, JCSubNode, ICSubNode) -= ConductorHeatFlow

                                        Sub2SubmodelGroupHeatFlows(2, DataPosition, ICSub2Node, JCSub2Node) += CondValue
                                        Sub2SubmodelGroupHeatFlows(3, DataPosition, ICSub2Node, JCSub2Node) += ConductorHeatFlow
                                        Sub2SubmodelGroupHeatFlows(2, DataPosition, JCSub2Node, ICSub2Node) += CondValue
                                        Sub2SubmodelGroupHeatFlows(3, DataPosition, JCSub2Node, ICSub2Node) -= ConductorHeatFlow

                                        Sub3SubmodelGroupHeatFlows(2, DataPosition, ICSub3Node, JCSub3Node) += CondValue
                                        Sub3SubmodelGroupHeatFlows(3, DataPosition, ICSub3Node, JCSub3Node) += ConductorHeatFlow
                                        Sub3SubmodelGroupHeatFlows(2, DataPosition, JCSub3Node, ICSub3Node) += CondValue
                                        Sub3SubmodelGroupHeatFlows(3, DataPosition, JCSub3Node, ICSub3Node) -= ConductorHeatFlow

                                    ElseIf Conductor.CondType = "Rk" Then

                                        If OneWayI Or OneWayJ Then
                                            MsgBox("Error Processing one-way conductors")
                                        End If

                                        ' "Rk" uses the same formula as "R" but accumulates into
                                        ' slots 4 and 5.
                                        ConductorHeatFlow = -CondValue * coverGlobals.SigmaVal * ((TC1 + coverGlobals.Toffset) ^ 4 - (TC2 + coverGlobals.Toffset) ^ 4)

                                        MajorSubmodelGroupHeatFlows(4, DataPosition, ICMajorNode, JCMajorNode) += CondValue
                                        MajorSubmodelGroupHeatFlows(5, DataPosition, ICMajorNode, JCMajorNode) += ConductorHeatFlow
                                        MajorSubmodelGroupHeatFlows(4, DataPosition, JCMajorNode, ICMajorNode) += CondValue
                                        MajorSubmodelGroupHeatFlows(5, DataPosition, JCMajorNode, ICMajorNode) -= ConductorHeatFlow

                                        MinorSubmodelGroupHeatFlows(4, DataPosition, ICMinorNode, JCMinorNode) += CondValue
                                        MinorSubmodelGroupHeatFlows(5, DataPosition, ICMinorNode, JCMinorNode) += ConductorHeatFlow
                                        MinorSubmodelGroupHeatFlows(4, DataPosition, JCMinorNode, ICMinorNode) += CondValue
                                        MinorSubmodelGroupHeatFlows(5, DataPosition, JCMinorNode, ICMinorNode) -= ConductorHeatFlow

                                        SubSubmodelGroupHeatFlows(4, DataPosition, ICSubNode, JCSubNode) += CondValue
                                        SubSubmodelGroupHeatFlows(5, DataPosition, ICSubNode, JCSubNode) += ConductorHeatFlow
                                        SubSubmodelGroupHeatFlows(4, DataPosition, JCSubNode, ICSubNode) += CondValue
                                        SubSubmodelGroupHeatFlows(5, DataPosition, JCSubNode, ICSubNode) -= ConductorHeatFlow

                                        Sub2SubmodelGroupHeatFlows(4, DataPosition, ICSub2Node, JCSub2Node) += CondValue
                                        Sub2SubmodelGroupHeatFlows(5, DataPosition, ICSub2Node, JCSub2Node) += ConductorHeatFlow
                                        Sub2SubmodelGroupHeatFlows(4, DataPosition, JCSub2Node, ICSub2Node) += CondValue
                                        Sub2SubmodelGroupHeatFlows(5, DataPosition, JCSub2Node, ICSub2Node) -= ConductorHeatFlow

                                        Sub3SubmodelGroupHeatFlows(4, DataPosition, ICSub3Node, JCSub3Node) += CondValue
                                        Sub3SubmodelGroupHeatFlows(5, DataPosition, ICSub3Node, JCSub3Node) += ConductorHeatFlow
                                        Sub3SubmodelGroupHeatFlows(4, DataPosition, JCSub3Node, ICSub3Node) += CondValue
                                        Sub3SubmodelGroupHeatFlows(5, DataPosition, JCSub3Node, ICSub3Node) -= ConductorHeatFlow

                                    End If
                                    ' Advances after every processed output timestep, whatever the
                                    ' conductor type.
                                    DataPosition += 1
                                End If
                            Next TimeStepNo 'Timestep
                        End If
                        Conductor = Nothing
                    Next ConductorNo
                End If

                'Calculate Average Submodel Heat Flows
                MakeAverageSubmodelHeatFlows()

                ' This entry is written only on the error-free path, after
                ' MakeAverageSubmodelHeatFlows returns.
                If Not (IsNothing(coverGlobals.CoverLogStream)) Then
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Submodel HeatFlows")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                End If

                ' Keeps a normal finish from falling through into the error handler.
                Exit Sub

ErrHandler:
                ' Appends Err.Description directly to the fixed text. The method then ends without
                ' rethrowing, so callers see no sign of the failure beyond the message box.
                MsgBox("Error in BHF.MakeSubmodelHeatFlows" & Err.Description)

            End Sub

        End Class

    End Class

End Class
End Namespace
