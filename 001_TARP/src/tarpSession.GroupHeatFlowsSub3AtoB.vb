' Accumulates conductances and heat flows between node groups, per output time step, for
' conductors of a thermal network. One method writes into Sub3GroupHeatFlows and the other into
' Sub3GroupHeatFlowsB. Each method walks its own slice of TMMNetwork.tmmConductors and builds a
' name for each conductor end from the submodel and node number. It resolves each name to a Temps
' node index and a group number, and caches the group per node. Only conductors that link two
' different groups read temperatures from Temps and conductance from Conds, then add linear or
' radiative flow. Both methods rely on the shared fields being filled before the call: TMMNetwork,
' Temps, Conds, the group tables, SigmaVal, Toffset and the progress counters. Neither method
' clears its output array.
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Covers conductor indices 0 through Int((Count - 1) / 10); with 101 conductors that
            ''' is k = 0..10. Results are added into Sub3GroupHeatFlows(slot, step, groupA, groupB).
            ''' Slots 0 and 1 hold linear conductance and flow, 2 and 3 radiative R, and 4 and 5
            ''' radiative Rk.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3AofJ()
                'AofJ = All Positive heat flows <=Groups J X Positive heat flows <= Groups I
                '  Note:  Positive heat flow is FROM I TO J
                'Application:  Used to solve adiabatic wall ambient between Groups J(=Inner Region such as Cabin, ISS) and I(=Outer Region such as space)


                Dim StartTime As Date = Now
                ' The label sits right after this statement, so on normal entry execution falls
                ' through the check with Err.Number = 0. Any later runtime error jumps back to L0,
                ' shows the message and leaves the method with whatever was already added to the
                ' arrays.
                On Error GoTo L0
L0:
                If Err.Number <> 0 Then
                    MsgBox("Error in MakeGroupHeatFlowsSub3AofJ:" & vbCrLf & Err.Description)
                    Exit Sub
                End If

                ' PercentCompleteGroup is reset for this pass, but FirstGroupProgress is not, so
                ' its value carries over from any earlier call.
                PercentCompleteGroup = 0

                ' Every log write is skipped when CoverLogStream is Nothing, and each write is
                ' flushed at once.
                If IsNothing(CoverLogStream) = False Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3AofJ")
                    CoverLogStream.flush()
                End If

                Dim k, j As Integer
                Dim CondValue, HeatFlow As Single
                Dim TdI, TdJ As Single
                Dim CondType() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}

                Dim GroupIndex, NodeIGroupNo, NodeJGroupNo, CondIndex, m As Integer
                Dim FromNodeIGroupName As Integer
                Dim PreviousNodeIGroupName As String = ""
                Dim NodeIGroupName As String = ""
                Dim NodeJGroupName As String = ""
                'ver 1.5061.  Sort Conductor Name results in random order for submodel njodes.  Init array to 
                'store processed nodes so the same node won't be processed twice
                Dim NodesProcessed(Temps.NoNodes) As Integer
                ' NodesProcessed is indexed by Temps node index (0..NoNodes) and caches each
                ' node's group number; -1 means not yet resolved.
                For k = 0 To Temps.NoNodes
                    NodesProcessed(k) = -1
                Next
                ' With no network loaded nothing is accumulated; only the start and end log lines
                ' are written.
                If IsNothing(TMMNetwork) = False Then
                    'BHF Conductor Group Processing
                    PercentCompleteGroup = 0
                    For k = 0 To CInt(Int((TMMNetwork.tmmConductors.Count - 1) / 10))
                        ' Logs progress in 5 percent steps relative to this slice. With a slice
                        ' bound of 10, k = 1 gives Int(100 * 1 / 10) = 10 > 0 + 5, so
                        ' FirstGroupProgress becomes 5. Because it grows by at most 5 per
                        ' conductor, it can lag the true share.
                        If Int((100 * k) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > FirstGroupProgress + 5 Then
                            FirstGroupProgress = FirstGroupProgress + 5
                            If IsNothing(CoverLogStream) = False Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3AofJ:" & FirstGroupProgress.ToString & "%")
                                CoverLogStream.flush()
                            End If
                        End If

                        If k > 1 Then
                            ' PercentCompleteGroup counts tenths of a percent of the whole
                            ' conductor list, rising by at most 1 per conductor and capped at 100.
                            ' With 1001 conductors, k = 5 gives CLng(5 / 1000 * 100 * 10) = 5,
                            ' which exceeds 0, so the count becomes 1.
                            If CLng((k / (TMMNetwork.tmmConductors.Count - 1) * 100) * 10) > PercentCompleteGroup Then
                                PercentCompleteGroup += 1
                                If PercentCompleteGroup > 100 Then
                                    PercentCompleteGroup = 100
                                End If
                            End If
                        End If
                        Dim Cond As ThermalModel.tmmConductorsCollection.tmmConductor = TMMNetwork.tmmConductors(k)
                        Dim NNIGrp As Boolean = False
                        Dim NNJGrp As Boolean = False
                        ' A negative node number flags a one-sided end. NodeI is checked first, so
                        ' when both ends are negative only NNIGrp is set.
                        If Cond.NodeI < 0 Then
                            NNIGrp = True
                        Else
                            If Cond.NodeJ < 0 Then NNJGrp = True
                        End If
                        'Debug
                        '----------------------
                        If (Cond.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And Cond.SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB.") Or
                              (Cond.SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And Cond.SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB.") Then
                            k = k 'Debug
                        End If
                        '----------------------
                        NodeIGroupName = Cond.SubmodelI.Trim & Cond.NodeI.ToString.Replace("-", "")
                        NodeJGroupName = Cond.SubmodelJ.Trim & Cond.NodeJ.ToString.Replace("-", "")
                        If NodeIGroupName = "SPACE.1" Then
                            NodeIGroupName = NodeIGroupName
                        End If
                        If NodeJGroupName = "SPACE.1" Then
                            NodeJGroupName = NodeJGroupName
                        End If
                        If PreviousNodeIGroupName <> NodeIGroupName Then
                            'Removed NodeGroup lookup...Using Submodel names now instead 20111201(v15014)
                            FromNodeIGroupName = Temps.GetNodeIndex(NodeIGroupName)
                            PreviousNodeIGroupName = ""
                        End If
                        ' m keeps the J-node index from the previous conductor (0 before the
                        ' first). If the next node in Temps carries the wanted name, the index is
                        ' advanced by one instead of searched. At the last node, or on a mismatch,
                        ' a full lookup runs. After a failed lookup m is -1, so the guess tries
                        ' node 0.
                        If (m + 1) <> Temps.NoNodes Then
                            If NodeJGroupName = Temps.GetNodeStr(m + 1) Then
                                m += 1
                            Else
                                m = Temps.GetNodeIndex(NodeJGroupName)
                            End If
                        Else
                            m = Temps.GetNodeIndex(NodeJGroupName)
                        End If
                        If FromNodeIGroupName <> -1 And m <> -1 Then
                            'Make Assignments to heat flows based on group no
                            If PreviousNodeIGroupName <> NodeIGroupName Then
                                ' The binary search needs NodeGroupNames sorted. A hit is mapped
                                ' through NodeGroupIndexes into row 4 of NodeGroupAssignments, and
                                ' names not found fall into the last index of Sub3GroupNames. The
                                ' result is cached in NodesProcessed, so each node is searched at
                                ' most once per call.
                                If NodesProcessed(FromNodeIGroupName) = -1 Then
                                    GroupIndex = BinarySearch(NodeIGroupName, NodeGroupNames)
                                    If GroupIndex <> -1 Then
                                        NodeIGroupNo = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndex))
                                    Else
                                        NodeIGroupNo = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    NodesProcessed(FromNodeIGroupName) = NodeIGroupNo
                                Else
                                    NodeIGroupNo = NodesProcessed(FromNodeIGroupName)
                                End If
                                PreviousNodeIGroupName = NodeIGroupName
                            End If
                            If NodesProcessed(m) = -1 Then
                                GroupIndex = BinarySearch(NodeJGroupName, NodeGroupNames)
                                If GroupIndex <> -1 Then
                                    NodeJGroupNo = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndex))
                                Else
                                    NodeJGroupNo = Sub3GroupNames.GetUpperBound(0)
                                End If
                                NodesProcessed(m) = NodeJGroupNo
                            Else
                                NodeJGroupNo = NodesProcessed(m)
                            End If
                            'Only Process If Group no is different
                            If NodeIGroupNo <> NodeJGroupNo Then
                                'Process abs value of Conductor for possible Adjustment Conductor
                                CondIndex = Conds.GetNodeIndex(Cond.Submodel.Trim & Math.Abs(Cond.CondNo))
                                ' The conductor is first looked up in Conds by its absolute
                                ' number, then by its signed number. If neither exists, a message
                                ' is shown and the conductor is skipped without touching the
                                ' arrays.
                                If CondIndex = -1 Then CondIndex = Conds.GetNodeIndex(Cond.Submodel.Trim & Cond.CondNo)
                                If CondIndex = -1 Then
                                    MsgBox("Conductor: " & Cond.Submodel.Trim & Cond.CondNo & " not found...")
                                    Continue For
                                End If
                                'ver1.5062 
                                Dim HeatFlowListIndex As Integer = 0
                                ' HeatFlowListIndex counts only steps flagged in
                                ' OutputTimeStepsBool, so the second array index is the compacted
                                ' output-step number. With flags True, False, True, steps 0 and 2
                                ' land in indices 0 and 1.
                                For j = 0 To Temps.NoTimesteps - 1
                                    'Skip extra time steps when No TimeSteps > No TimeSteps in conductors
                                    If Temps.OutputTimeStepsBool(j) Then
                                        ' Temperatures are converted to Single through their
                                        ' string form.
                                        TdI = CSng(Temps.GetDataPoint(FromNodeIGroupName, j).ToString)
                                        TdJ = CSng(Temps.GetDataPoint(m, j).ToString)
                                        ' When j is at or beyond Conds.NoTimesteps, the conductor
                                        ' value from step 0 is used for that step.
                                        If j >= Conds.NoTimesteps Then
                                            CondValue = Conds.GetDataPoint(CondIndex, 0)
                                        Else
                                            CondValue = Conds.GetDataPoint(CondIndex, j)
                                        End If
                                        ' For a linear conductor the flow is -G * (TI - TJ). With
                                        ' G = 2, TI = 100 and TJ = 80 it is -40, added at (I, J)
                                        ' and subtracted at (J, I) to give +40, so the two entries
                                        ' stay equal and opposite. Conductance is added to both. A
                                        ' negative node end suppresses the pair of entries whose
                                        ' first group index is that end's group.
                                        If Cond.CondType = "L" Then
                                            HeatFlow = -CondValue * (TdI - TdJ)
                                            If NNIGrp = False Then Sub3GroupHeatFlows(0, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += CondValue
                                            If NNIGrp = False Then Sub3GroupHeatFlows(1, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += HeatFlow
                                            If NNJGrp = False Then Sub3GroupHeatFlows(0, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) += CondValue
                                            If NNJGrp = False Then Sub3GroupHeatFlows(1, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) -= HeatFlow
                                        ElseIf Cond.CondType = "R" Then
                                            ' Radiative conductors with a negative node only raise
                                            ' a message; both directions are still accumulated.
                                            If NNIGrp Or NNJGrp Then MsgBox("Error Processing one-way conductors")
                                            ' The flow uses the difference of the fourth powers of
                                            ' the temperatures shifted by Toffset, scaled by
                                            ' SigmaVal and the conductance. Equal temperatures
                                            ' give zero flow, and the sign convention matches the
                                            ' linear case.
                                            HeatFlow = -CondValue * SigmaVal * ((TdI + Toffset) ^ 4 - (TdJ + Toffset) ^ 4)
                                            Sub3GroupHeatFlows(2, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += CondValue
                                            Sub3GroupHeatFlows(3, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += HeatFlow
                                            Sub3GroupHeatFlows(2, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) += CondValue
                                            Sub3GroupHeatFlows(3, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) -= HeatFlow
                                        ElseIf Cond.CondType = "Rk" Then
                                            If NNIGrp Or NNJGrp Then MsgBox("Error Processing one-way conductors")
                                            HeatFlow = -CondValue * SigmaVal * ((TdI + Toffset) ^ 4 - (TdJ + Toffset) ^ 4)
                                            Sub3GroupHeatFlows(4, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += CondValue
                                            Sub3GroupHeatFlows(5, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += HeatFlow
                                            Sub3GroupHeatFlows(4, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) += CondValue
                                            Sub3GroupHeatFlows(5, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) -= HeatFlow
                                        End If
                                        ' Advanced only for flagged steps, after any conductor
                                        ' type, so the step index stays aligned across conductors.
                                        ' A CondType other than L, R or Rk adds nothing but still
                                        ' consumes an index.
                                        HeatFlowListIndex += 1
                                    End If
                                Next
                            End If
                        End If
                        Cond = Nothing
                    Next
                End If
                ' Written only when the loop finishes; an error exit skips it.
                If IsNothing(CoverLogStream) = False Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Group HeatFlowsSub3AofJ")
                    CoverLogStream.flush()
                End If
            End Sub

            ''' <summary>
            ''' Same pass as MakeGroupHeatFlowsSub3AofJ over the next slice of conductors, writing
            ''' into Sub3GroupHeatFlowsB with the same slot layout. It does not touch
            ''' PercentCompleteGroup and drives SecondGroupProgress instead.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3BofJ()
                'BofJ = Complement of AofJ = All Negative heat flows <=Groups J X All Heat flows Sub 3AofJ heat flows
                ' NOte:  Positive heat flow is FROM I TO J
                'Application:  Used to solve adiabatic wall ambient between Groups J(=Inner Region such as Cabin, ISS) and I(=Outer Region such as space)


                Dim StartTime As Date = Now
                ' Same fall-through error label as the A method: an error shows a message and
                ' exits, leaving partial sums in Sub3GroupHeatFlowsB.
                On Error GoTo L0
L0:
                If Err.Number <> 0 Then
                    MsgBox("Error in MakeGroupHeatFlowsSub3BofJ:" & vbCrLf & Err.Description)
                    Exit Sub
                End If


                If IsNothing(CoverLogStream) = False Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3BofJ")
                    CoverLogStream.flush()
                End If

                Dim k, j As Integer
                Dim CondValue, HeatFlow As Single
                Dim TdI, TdJ As Single
                Dim CondType() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}

                Dim GroupIndex, NodeIGroupNo, NodeJGroupNo, CondIndex, m As Integer
                Dim FromNodeIGroupName As Integer
                Dim PreviousNodeIGroupName As String = ""
                Dim NodeIGroupName As String = ""
                Dim NodeJGroupName As String = ""
                ' The node-to-group cache is local, so this pass resolves group numbers again
                ' rather than reusing those found by the A pass.
                Dim NodesProcessed(Temps.NoNodes) As Integer
                For k = 0 To Temps.NoNodes
                    NodesProcessed(k) = -1
                Next
                If IsNothing(TMMNetwork) = False Then
                    'BHF Conductor Group Processing
                    For k = CInt(Int((TMMNetwork.tmmConductors.Count - 1) / 10) + 1) To CInt(Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 2))
                        ' Progress is measured from the slice start. With a slice bound of 10, k =
                        ' 11 gives Int(100 * (11 - 10 + 1) / 10) = 20 > 0 + 5, so
                        ' SecondGroupProgress becomes 5.
                        If Int(100 * (k - Int((TMMNetwork.tmmConductors.Count - 1) / 10) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > SecondGroupProgress + 5 Then
                            SecondGroupProgress = SecondGroupProgress + 5
                            If IsNothing(CoverLogStream) = False Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3BofJ:" & SecondGroupProgress.ToString & "%")
                                CoverLogStream.flush()
                            End If
                        End If
                        Dim Cond As ThermalModel.tmmConductorsCollection.tmmConductor = TMMNetwork.tmmConductors(k)
                        Dim NNIGrp As Boolean = False
                        Dim NNJGrp As Boolean = False
                        ' As in the A pass, NodeI is tested first, so only one end is ever
                        ' flagged.
                        If Cond.NodeI < 0 Then
                            NNIGrp = True
                        Else
                            If Cond.NodeJ < 0 Then NNJGrp = True
                        End If
                        'Debug
                        '----------------------
                        If (Cond.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And Cond.SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB.") Or
                              (Cond.SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And Cond.SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB.") Then
                            k = k 'Debug
                        End If
                        '----------------------
                        NodeIGroupName = Cond.SubmodelI.Trim & Cond.NodeI.ToString.Replace("-", "")
                        NodeJGroupName = Cond.SubmodelJ.Trim & Cond.NodeJ.ToString.Replace("-", "")
                        'Removed NodeGroup lookup...Using Submodel names now instead 20111201(v15014)
                        If PreviousNodeIGroupName <> NodeIGroupName Then
                            FromNodeIGroupName = Temps.GetNodeIndex(NodeIGroupName)
                            PreviousNodeIGroupName = ""
                        End If
                        ' Sequential guess for the J index, falling back to a full lookup at the
                        ' last node or on a mismatch.
                        If (m + 1) <> Temps.NoNodes Then
                            If NodeJGroupName = Temps.GetNodeStr(m + 1) Then
                                m += 1
                            Else
                                m = Temps.GetNodeIndex(NodeJGroupName)
                            End If
                        Else
                            m = Temps.GetNodeIndex(NodeJGroupName)
                        End If
                        If FromNodeIGroupName <> -1 And m <> -1 Then
                            'Make Assignments to heat flows based on group no
                            If PreviousNodeIGroupName <> NodeIGroupName Then
                                ' Group numbers are resolved as in the A pass and cached per node
                                ' index for this call only.
                                If NodesProcessed(FromNodeIGroupName) = -1 Then
                                    GroupIndex = BinarySearch(NodeIGroupName, NodeGroupNames)
                                    If GroupIndex <> -1 Then
                                        NodeIGroupNo = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndex))
                                    Else
                                        NodeIGroupNo = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    NodesProcessed(FromNodeIGroupName) = NodeIGroupNo
                                Else
                                    NodeIGroupNo = NodesProcessed(FromNodeIGroupName)
                                End If
                                PreviousNodeIGroupName = NodeIGroupName
                            End If
                            If NodesProcessed(m) = -1 Then
                                GroupIndex = BinarySearch(NodeJGroupName, NodeGroupNames)
                                If GroupIndex <> -1 Then
                                    NodeJGroupNo = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndex))
                                Else
                                    NodeJGroupNo = Sub3GroupNames.GetUpperBound(0)
                                End If
                                NodesProcessed(m) = NodeJGroupNo
                            Else
                                NodeJGroupNo = NodesProcessed(m)
                            End If
                            'Only Process If Group no is different
                            If NodeIGroupNo <> NodeJGroupNo Then
                                'Process abs value of Conductor for possible Adjustment Conductor
                                CondIndex = Conds.GetNodeIndex(Cond.Submodel.Trim & Math.Abs(Cond.CondNo))
                                ' A conductor missing under both its absolute and signed number
                                ' raises a message and is skipped.
                                If CondIndex = -1 Then CondIndex = Conds.GetNodeIndex(Cond.Submodel.Trim & Cond.CondNo)
                                If CondIndex = -1 Then
                                    MsgBox("Conductor: " & Cond.Submodel.Trim & Cond.CondNo & " not found...")
                                    Continue For
                                End If
                                'ver1.5062 
                                Dim HeatFlowListIndex As Integer = 0
                                ' The second array index is the compacted output-step number, as
                                ' in the A pass.
                                For j = 0 To Temps.NoTimesteps - 1
                                    'Skip extra time steps when No TimeSteps > No TimeSteps in conductors
                                    If Temps.OutputTimeStepsBool(j) Then
                                        TdI = CSng(Temps.GetDataPoint(FromNodeIGroupName, j).ToString)
                                        TdJ = CSng(Temps.GetDataPoint(m, j).ToString)
                                        ' Steps beyond the conductor data reuse step 0's
                                        ' conductance.
                                        If j >= Conds.NoTimesteps Then
                                            CondValue = Conds.GetDataPoint(CondIndex, 0)
                                        Else
                                            CondValue = Conds.GetDataPoint(CondIndex, j)
                                        End If
                                        ' Linear flows: entries (I, J) and (J, I) get equal and
                                        ' opposite flow, skipped on the side whose node is
                                        ' negative.
                                        If Cond.CondType = "L" Then
                                            HeatFlow = -CondValue * (TdI - TdJ)
                                            If NNIGrp = False Then Sub3GroupHeatFlowsB(0, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += CondValue
                                            If NNIGrp = False Then Sub3GroupHeatFlowsB(1, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += HeatFlow
                                            If NNJGrp = False Then Sub3GroupHeatFlowsB(0, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) += CondValue
                                            If NNJGrp = False Then Sub3GroupHeatFlowsB(1, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) -= HeatFlow
                                        ElseIf Cond.CondType = "R" Then
                                            ' Radiative R flows go to slots 2 and 3, computed as
                                            ' in the A pass.
                                            If NNIGrp Or NNJGrp Then MsgBox("Error Processing one-way conductors")
                                            HeatFlow = -CondValue * SigmaVal * ((TdI + Toffset) ^ 4 - (TdJ + Toffset) ^ 4)
                                            Sub3GroupHeatFlowsB(2, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += CondValue
                                            Sub3GroupHeatFlowsB(3, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += HeatFlow
                                            Sub3GroupHeatFlowsB(2, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) += CondValue
                                            Sub3GroupHeatFlowsB(3, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) -= HeatFlow
                                        ElseIf Cond.CondType = "Rk" Then
                                            ' Rk flows go to slots 4 and 5 with the same radiative
                                            ' formula.
                                            If NNIGrp Or NNJGrp Then MsgBox("Error Processing one-way conductors")
                                            HeatFlow = -CondValue * SigmaVal * ((TdI + Toffset) ^ 4 - (TdJ + Toffset) ^ 4)
                                            Sub3GroupHeatFlowsB(4, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += CondValue
                                            Sub3GroupHeatFlowsB(5, HeatFlowListIndex, NodeIGroupNo, NodeJGroupNo) += HeatFlow
                                            Sub3GroupHeatFlowsB(4, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) += CondValue
                                            Sub3GroupHeatFlowsB(5, HeatFlowListIndex, NodeJGroupNo, NodeIGroupNo) -= HeatFlow
                                        End If
                                        HeatFlowListIndex += 1
                                    End If
                                Next
                            End If
                        End If
                        Cond = Nothing
                    Next
                End If
                ' Written only after the slice completes; an error exit skips it.
                If IsNothing(CoverLogStream) = False Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Group HeatFlowsSub3BofJ")
                    CoverLogStream.flush()
                End If
            End Sub

        End Class
    End Class
End Class
End Namespace
