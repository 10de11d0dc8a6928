' Computes group-to-group conductance and heat-flow totals from a thermal conductor network for
' each output timestep. It first builds Sub3GroupNames from the groups in Temps.LocalGroups, sorts
' it and keeps a trailing "Misc" slot. It then maps every listed node to one of those group
' indexes through a node-name list that is sorted together with each entry's original position.
' Each conductor's end nodes are resolved to groups, and its conductance and heat flow are added
' into Sub3GroupHeatFlows in both directions, by conductor type. PopulateHFMatrixUp and then
' MakeAverageGroupHeatFlows run on the filled array.
Option Strict Off
Option Explicit On


Imports OpenTDv63
Imports Microsoft.Office.Interop

Namespace TARP
    Partial Public Class tarpSession
        Inherits System.Windows.Forms.Control

        Partial Public Class tarpBinaryHeatMapCollection
            Inherits CollectionBase

            Partial Public Class tarpBinaryHeatMap

                ''' <summary>
                ''' Fills Sub3GroupNames, NodeGroupAssignments, NodeGroupNames, NodeGroupIndexes and
                ''' Sub3GroupHeatFlows in that order, because each step searches the arrays built by
                ''' the earlier ones. Timing for each phase is appended to Timestring.
                ''' </summary>
                Public Sub MakeGroupHeatFlowsSub3()
                    Dim Groups As New tarpGroupCollection
                    Dim EndGroups As New tarpGroupCollection
                    Dim groupCount As Integer
                    Dim Timestring As String = ""
                    Dim CurrentStep As String
                    Dim timer As DateTime = Now

                    ' Any runtime error jumps back to L0 with Err set, so the Else branch is
                    ' skipped, a message box is shown and the sub ends without calling the later
                    ' propagation steps.
                    On Error GoTo L0
L0:
                    ' On the first pass Err.Number is 0, so normal processing runs in the Else
                    ' branch.
                    If Err.Number <> 0 Then
                        MsgBox("Error in MakeGroupHeatFlowsSub3:" & vbCrLf & Err.Description)
                    Else
                        ' Resets the progress value that the conductor loop below raises in steps
                        ' of one.
                        PercentCompleteGroup = 0

                        ' Writes a timestamped start line to the cover log and flushes it, so the
                        ' line is on disk even if a later step fails.
                        If Not IsNothing(CoverLogStream) Then
                            If Not IsNothing(CoverLogStream) Then CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows")
                            CoverLogStream.Flush()
                        End If

                        'GROUPS
                        '*****************************
                        '*****************************

                        Dim GroupIndex As Integer
                        groupCount = 0
                        Groups = Temps.LocalGroups
                        CurrentStep = "Getting list of Groups at 5 levels"

                        Dim i As Integer
                        Dim ii As Integer
                        Dim j As Integer
                        Dim NodeI As Integer
                        Dim NodeJ As Integer
                        Dim CondNo As Integer
                        Dim myGroupIndexI As Integer
                        Dim myGroupIndexJ As Integer
                        Dim Adjustment As Integer
                        Dim HeatFlow As Single
                        Dim CondValue As Single
                        Dim NodeTempI As Single
                        Dim NodeTempJ As Single
                        Dim ValueStr As Single
                        ' Sized to Groups.Count, which gives Groups.Count + 1 slots. Each group
                        ' adds at most one name and "Misc" needs one more slot, so the array
                        ' cannot overflow.
                        ReDim Sub3GroupNames(Groups.Count)
                        For i = 0 To Groups.Count - 1
                            ' Level-5 groups are always listed, whether or not they hold nodes.
                            Select Case Groups.Item(i).GroupLevel
                                Case 1
                                Case 2
                                Case 3
                                Case 4
                                Case 5
                                    Sub3GroupNames(groupCount) = Groups.Item(i).GroupName
                                    groupCount += 1
                                Case Else
                            End Select
                            ' A group below level 5 that holds nodes gets its name added once,
                            ' when ii reaches 5. For a level-5 group the loop runs from 6 to 5, so
                            ' it adds nothing a second time. Example: a level-3 group with nodes
                            ' runs ii = 4, 5 and adds one name.
                            If Groups.Item(i).NodesInGroup.GetUpperBound(0) > 0 Then
                                For ii = Groups.Item(i).GroupLevel + 1 To 5
                                    Select Case ii
                                        Case 1
                                        Case 2
                                        Case 3
                                        Case 4
                                        Case 5
                                            Sub3GroupNames(groupCount) = Groups.Item(i).GroupName
                                            groupCount += 1
                                        Case Else
                                    End Select
                                Next ii
                            End If
                        Next i

                        ' "Misc" takes the last index, groupCount. Nodes whose group is not found
                        ' are assigned there.
                        Sub3GroupNames(groupCount) = "Misc"
                        ' Trims the array to groupCount + 1 entries, so GetUpperBound(0) is the
                        ' Misc index used further down.
                        ReDim Preserve Sub3GroupNames(groupCount)

                        'Need to build a search based groupIndex System
                        'Important that list is shorter than page limits and all on one sheet
                        Timestring = "Time to make Group List:" & CStr(DateDiff(DateInterval.Second, timer, Now))

                        timer = Now
                        CurrentStep = "Sorting list of Groups at 5 levels"

                        ' Without any named group there is nothing to accumulate. The sub ends
                        ' here, so the later arrays are never dimensioned and the propagation
                        ' steps never run.
                        If (groupCount = 0) Then Exit Sub

                        ' The sort range stops at upper bound - 1, so "Misc" stays in the last
                        ' slot while the named groups are ordered for the binary searches below.
                        Common.QuickSort(Sub3GroupNames, 0, Sub3GroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                        Timestring = Timestring & vbCrLf & "Time to sort Group List:" & CStr(DateDiff(DateInterval.Second, timer, Now))

                        timer = Now
                        CurrentStep = "Dimensioning HeatFlow Arrays"
                        ' Indexes are plane (0 to 6), output step, from-group and to-group. The
                        ' group dimensions run 0 to groupCount, so the Misc index fits in both.
                        ReDim Sub3GroupHeatFlows(6, Temps.NoTimesteps, groupCount, groupCount)

                        ' Initial room for 1001 node entries. Only row 4 of NodeGroupAssignments
                        ' is written in this sub.
                        ReDim NodeGroupAssignments(4, 1000)
                        ReDim NodeGroupNames(1000)
                        ReDim NodeGroupIndexes(1000)
                        Dim NodeGroupTotCount As Integer = 0
                        Dim NodeGroupCount As Integer
                        ' GroupIndex is set only for groups that hold nodes. A group without nodes
                        ' keeps the previous value, but its node loop below does not run.
                        For i = 0 To Groups.Count - 1
                            If Groups.Item(i).NodesInGroup.GetUpperBound(0) > 0 Then
                                Select Case Groups.Item(i).GroupLevel
                                    Case 1
                                        GroupIndex = Common.BinarySearch(Groups.Item(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, groupCount - 1, -1)
                                    Case 2
                                        GroupIndex = Common.BinarySearch(Groups.Item(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, groupCount - 1, -1)
                                    Case 3
                                        GroupIndex = Common.BinarySearch(Groups.Item(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, groupCount - 1, -1)
                                    Case 4
                                        GroupIndex = Common.BinarySearch(Groups.Item(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, groupCount - 1, -1)
                                    Case 5
                                        GroupIndex = Common.BinarySearch(Groups.Item(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, groupCount - 1, -1)
                                    Case Else
                                End Select
                            End If

                            ' Nodes are read from index 1 up to the upper bound, so slot 0 of
                            ' NodesInGroup is never used as a node.
                            NodeGroupCount = Groups.Item(i).NodesInGroup.GetUpperBound(0)
                            For ii = 1 To NodeGroupCount
                                ' A name not found in Sub3GroupNames sends all of that group's
                                ' nodes to the Misc index.
                                If GroupIndex = -1 Then
                                    NodeGroupAssignments(4, NodeGroupTotCount) = Sub3GroupNames.GetUpperBound(0)
                                    NodeGroupNames(NodeGroupTotCount) = Groups.Item(i).NodesInGroup(ii)
                                    ' Stores the entry's original position, so the sort below can
                                    ' carry it along with the name.
                                    NodeGroupIndexes(NodeGroupTotCount) = NodeGroupTotCount
                                Else
                                    NodeGroupAssignments(4, NodeGroupTotCount) = GroupIndex
                                    NodeGroupNames(NodeGroupTotCount) = Groups.Item(i).NodesInGroup(ii)
                                    NodeGroupIndexes(NodeGroupTotCount) = NodeGroupTotCount
                                End If
                                NodeGroupTotCount += 1
                                ' Grows all three arrays by 1000 together once the count passes
                                ' the current bound, so they stay the same length.
                                If NodeGroupTotCount > NodeGroupAssignments.GetUpperBound(1) Then
                                    ReDim Preserve NodeGroupAssignments(4, NodeGroupTotCount + 1000)
                                    ReDim Preserve NodeGroupNames(NodeGroupTotCount + 1000)
                                    ReDim Preserve NodeGroupIndexes(NodeGroupTotCount + 1000)
                                End If
                            Next ii
                        Next i
                        ' Trims the assignment table to the entries actually written.
                        ReDim Preserve NodeGroupAssignments(4, NodeGroupTotCount - 1)
                        Timestring = Timestring & vbCrLf & "Time to make Node Group Assignments:" & CStr(DateDiff(DateInterval.Second, timer, Now))

                        timer = Now

                        ' Sorts the node names and moves NodeGroupIndexes with them. After the
                        ' sort, NodeGroupIndexes(k) is the original position of the k-th name in
                        ' NodeGroupAssignments.
                        Common.QuickSort(NodeGroupNames, 0, NodeGroupNames.GetUpperBound(0), True, Common.CompareOptions.LongThenString, NodeGroupIndexes, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                        Timestring = Timestring & vbCrLf & "Time to sort Node Group Assignments:" & CStr(DateDiff(DateInterval.Second, timer, Now))

                        timer = Now


                        Dim Names() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}

                        ' With no network loaded, no flows are accumulated, but propagation and
                        ' averaging still run on the zeroed array.
                        If Not IsNothing(TMMNetwork) Then ' Sorts heat flows for output to excel
                            PercentCompleteGroup = 0
                            For i = 0 To TMMNetwork.tmmConductors.Count - 1
                                ' Progress rises by at most one point per conductor, and only
                                ' while i * 100 / (count - 1) exceeds it. It is capped at 100.
                                If i > 1 Then
                                    ' sets the percentage complete
                                    If ((i * 100) / (TMMNetwork.tmmConductors.Count - 1)) > PercentCompleteGroup Then
                                        PercentCompleteGroup = PercentCompleteGroup + 1
                                        If PercentCompleteGroup > 100 Then PercentCompleteGroup = 100
                                    End If
                                End If


                                Dim Cond As ThermalModel.tmmConductorsCollection.tmmConductor
                                Cond = TMMNetwork.tmmConductors(i)
                                Dim NodeZeroI As Boolean = False
                                Dim NodeZeroJ As Boolean = False

                                If Cond.NodeI < 0 Then
                                    NodeZeroI = True
                                ElseIf Cond.NodeJ < 0 Then
                                    NodeZeroJ = True
                                End If

                                'EndNodes
                                NodeI = Temps.GetNodeIndex(Cond.SubmodelI.Trim & Cond.NodeI.ToString.Replace("-", ""))
                                NodeJ = Temps.GetNodeIndex(Cond.SubmodelJ.Trim & Cond.NodeJ.ToString.Replace("-", ""))
                                'Get Conductor array index (barring any mistakes)
                                CondNo = Conds.GetNodeIndex(Cond.Submodel.Trim & Math.Abs(Cond.CondNo))
                                If CondNo = -1 Then CondNo = Conds.GetNodeIndex(Cond.Submodel.Trim & Cond.CondNo)

                                'Get group index

                                If NodeI <> -1 And NodeJ <> -1 And CondNo <> -1 Then

                                    Dim CurrentMonth As Integer
                                    Dim GroupI As Integer
                                    Dim GroupJ As Integer

                                    ' Looks up each end's node key in the sorted node names.
                                    ' NodeGroupIndexes then maps the hit back to the unsorted
                                    ' assignment row.
                                    GroupI = Common.BinarySearch(Cond.SubmodelI.Trim & Cond.NodeI.ToString.Replace("-", ""), NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    GroupJ = Common.BinarySearch(Cond.SubmodelJ.Trim & Cond.NodeJ.ToString.Replace("-", ""), NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If GroupI <> -1 Then
                                        myGroupIndexI = NodeGroupAssignments(4, NodeGroupIndexes(GroupI))
                                    Else
                                        ' An end node that belongs to no listed group falls into
                                        ' Misc.
                                        myGroupIndexI = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    If GroupJ <> -1 Then
                                        myGroupIndexJ = NodeGroupAssignments(4, NodeGroupIndexes(GroupJ))
                                    Else
                                        myGroupIndexJ = Sub3GroupNames.GetUpperBound(0)
                                    End If

                                    ' Sets Adjustment to 1 for an "L" conductor between the "OB
                                    ' WALL" and "ENC STRUCTURE" entries of MinorGroupNames.
                                    ' Adjustment is not read again in this sub.
                                    If (MinorGroupNames(myGroupIndexI).ToUpper = "OB WALL" And
MinorGroupNames(myGroupIndexJ).ToUpper = "ENC STRUCTURE") OrElse (MinorGroupNames(myGroupIndexJ).ToUpper = "ENC STRUCTURE" And MinorGroupNames(myGroupIndexI).ToUpper = "OB WALL") Then
                                        If Cond.CondType = "L" Then
                                            Adjustment = 1
                                        End If
                                    End If

                                    ' CurrentMonth counts only the timesteps flagged for output,
                                    ' so the second index of Sub3GroupHeatFlows is dense. For
                                    ' flags T, F, T, timesteps 0 and 2 go to slots 0 and 1.
                                    CurrentMonth = 0
                                    For j = 0 To Temps.NoTimesteps - 1
                                        If Temps.OutputTimeStepsBool(j) Then
                                            'Deterimine the Temps at the nodes for the given timestep
                                            'depends on whether it is a parttype, zone, or other group
                                            ValueStr = Temps.GetDataPoint(NodeI, j) 'DATASETCHANGE
                                            NodeTempI = CType(ValueStr.ToString, Single)
                                            ValueStr = Temps.GetDataPoint(NodeJ, j) 'DATASETCHANGE
                                            NodeTempJ = CType(ValueStr.ToString, Single)
                                            ' When the conductor data has fewer timesteps than the
                                            ' temperatures, the value at timestep 0 is used for
                                            ' the later steps.
                                            If j >= Conds.NoTimesteps Then
                                                CondValue = Conds.GetDataPoint(CondNo, 0) 'DATASETCHANGE
                                            Else
                                                CondValue = Conds.GetDataPoint(CondNo, j) 'DATASETCHANGE
                                            End If
                                            'check for calc of Transmissivity vs. Overall Heat Transfer Coeff.
                                            If Cond.CondType = "L" Then
                                                ' Linear conductor: the flow is -G(Ti - Tj).
                                                ' Example: G = 2, Ti = 30, Tj = 20 gives -20. The
                                                ' cell (I, J) gets -20 and the cell (J, I) gets +20.
                                                HeatFlow = -CondValue * (NodeTempI - NodeTempJ)
                                                ' Planes 0 and 1 hold the summed conductance and
                                                ' heat flow. An end with a negative node number gets
                                                ' no entry, so such a conductor is recorded in one
                                                ' direction only.
                                                If (Not NodeZeroI) Then Sub3GroupHeatFlows(0, CurrentMonth, myGroupIndexI, myGroupIndexJ) += CondValue
                                                If (Not NodeZeroI) Then Sub3GroupHeatFlows(1, CurrentMonth, myGroupIndexI, myGroupIndexJ) += HeatFlow
                                                ' The reverse cell gets the opposite flow, so the
                                                ' matrix stays antisymmetric. When both ends are in
                                                ' the same group, the conductance is added twice and
                                                ' the two flow entries cancel.
                                                If (Not NodeZeroJ) Then Sub3GroupHeatFlows(0, CurrentMonth, myGroupIndexJ, myGroupIndexI) += CondValue
                                                If (Not NodeZeroJ) Then Sub3GroupHeatFlows(1, CurrentMonth, myGroupIndexJ, myGroupIndexI) -= HeatFlow
                                            ElseIf Cond.CondType = "R" Then
                                                ' One-way ends are only reported here; the radiative
                                                ' flow is still recorded in both directions.
                                                If NodeZeroI Or NodeZeroJ Then MsgBox("Error Processing one-way conductors")
                                                ' Radiative flow is -G·SigmaVal·((Ti + Toffset)^4 -
                                                ' (Tj + Toffset)^4). Toffset shifts the stored
                                                ' temperatures before they are raised to the fourth
                                                ' power. Planes 2 and 3 hold these sums.
                                                HeatFlow = -CondValue * SigmaVal * ((NodeTempI + Toffset) ^ 4 - (NodeTempJ + Toffset) ^ 4)
                                                Sub3GroupHeatFlows(2, CurrentMonth, myGroupIndexI, myGroupIndexJ) += CondValue
                                                Sub3GroupHeatFlows(3, CurrentMonth, myGroupIndexI, myGroupIndexJ) += HeatFlow
                                                Sub3GroupHeatFlows(2, CurrentMonth, myGroupIndexJ, myGroupIndexI) += CondValue
                                                Sub3GroupHeatFlows(3, CurrentMonth, myGroupIndexJ, myGroupIndexI) -= HeatFlow
                                            ElseIf Cond.CondType = "Rk" Then
                                                If NodeZeroI Or NodeZeroJ Then MsgBox("Error Processing one-way conductors")
                                                HeatFlow = -CondValue * SigmaVal * ((NodeTempI + Toffset) ^ 4 - (NodeTempJ + Toffset) ^ 4)
                                                ' "Rk" conductors use the same radiative formula but
                                                ' go to planes 4 and 5. Plane 6 is not written in
                                                ' this sub.
                                                Sub3GroupHeatFlows(4, CurrentMonth, myGroupIndexI, myGroupIndexJ) += CondValue
                                                Sub3GroupHeatFlows(5, CurrentMonth, myGroupIndexI, myGroupIndexJ) += HeatFlow
                                                Sub3GroupHeatFlows(4, CurrentMonth, myGroupIndexJ, myGroupIndexI) += CondValue
                                                Sub3GroupHeatFlows(5, CurrentMonth, myGroupIndexJ, myGroupIndexI) -= HeatFlow
                                            End If
                                            'Increment month
                                            CurrentMonth = CurrentMonth + 1
                                        End If
                                    Next j
                                End If
                                Cond = Nothing
                            Next i
                        End If

                        ' Propagation and averaging are timed after all conductors have been
                        ' accumulated, since both run on the finished array.
                        Timestring = Timestring & vbCrLf & "Time to calculate heat flows:" & CStr(DateDiff(DateInterval.Second, timer, Now))

                        timer = Now
                        ' Called only after Sub3GroupHeatFlows is fully accumulated.
                        PopulateHFMatrixUp()

                        Timestring = Timestring & vbCrLf & "Time to propagate heat flows:" & CStr(DateDiff(DateInterval.Second, timer, Now))

                        timer = Now
                        ' Runs after PopulateHFMatrixUp.
                        MakeAverageGroupHeatFlows()

                        If Not IsNothing(CoverLogStream) Then
                            ' Writes and flushes a timestamped completion line to the cover log.
                            If Not IsNothing(CoverLogStream) Then CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Group HeatFlows")
                            CoverLogStream.Flush()
                        End If
                    End If
                End Sub

            End Class


        End Class

    End Class
End Namespace
