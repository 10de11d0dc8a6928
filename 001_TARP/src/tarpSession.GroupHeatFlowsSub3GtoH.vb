' Accumulates group-to-group conductance and heat-flow totals for two tenths of the thermal
' model's conductor list. One method fills Sub3GroupHeatFlowsG and the other fills
' Sub3GroupHeatFlowsH. Each method walks its slice of TMMNetwork.tmmConductors and resolves both
' end nodes to Temps rows and to Sub3 groups through NodeGroupNames, NodeGroupIndexes and
' NodeGroupAssignments. For each conductor joining two different groups, it reads the conductance
' from Conds and, at every output time step, adds conductance and heat flow into a
' four-dimensional array indexed by quantity, compacted output step, from-group and to-group.
' Progress is logged to CoverLogStream through the shared SeventhGroupProgress and
' EighthGroupProgress counters, and both arrays must already be sized before either method runs.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports System.IO.Compression
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Data.OleDb
Imports System.Runtime.InteropServices

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase

        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Covers the seventh tenth of the conductor list, and its slice ends exactly where the
            ''' MakeGroupHeatFlowsSub3HofJ slice begins, so the two never share a conductor. Results
            ''' are added onto Sub3GroupHeatFlowsG and never cleared here, so a repeated call adds
            ''' the same totals again.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3GofJ()
                Dim NodeIIndex As Integer, NodeJIndex As Integer, GroupAIndex As Integer, GroupBIndex As Integer
                Dim startTime As Date = Now
                ' Any run-time error jumps to eh, which shows a message and leaves whatever was
                ' already accumulated in the array in place.
                On Error GoTo eh
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" + "Making BHF Group HeatFlowsSub3GofJ")
                    CoverLogStream.Flush()
                End If
                ' NodeIndexMap caches the Sub3 group found for each Temps node index, and -1 means
                ' that node is not yet resolved.
                Dim NodeIndexMap(Temps.NoNodes), CondAIndex As Integer
                Dim ITimeStep As Integer, TimeStep As Integer, TempA As Single, TempB As Single
                Dim cLNodeI As String = "", cLNodeJ As String = "", NodeIndexA As String = ""
                Dim i As Integer, curCon As ThermalModel.tmmConductorsCollection.tmmConductor
                Dim HeatFlow As Single, CondValue As Single
                Dim EL1 = "L,L,L,L,L,R,R,R,R,R,Rk,Rk,Rk,Rk,Rk".Split(","c)
                ' Marks every cached group as unresolved before the scan starts.
                For i = 0 To Temps.NoNodes
                    NodeIndexMap(i) = -1
                Next
                ' With no network loaded nothing is accumulated, but the start and completion log
                ' lines are still written.
                If Not IsNothing(TMMNetwork) Then
                    ' The slice runs from Int(n/10*6)+1 to Int(n/10*7), where n is Count-1 and Int
                    ' floors. Example: Count 101 gives n 100, so conductors 61 to 70. Count 96
                    ' gives n 95, so 57+1 = 58 up to Int(66.5) = 66.
                    For i = Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 6) + 1 To Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 7)
                        ' Progress is 100 times the position within the slice over the slice width
                        ' Int(n/10), counted from the unshifted lower bound, so the first
                        ' conductor already scores 2. Example: Count 101 and i 61 give 100*2/10 =
                        ' 20, which exceeds 0+5, so the counter steps to 5. Because it rises by
                        ' only 5 per conductor, it catches up over the following conductors. The
                        ' counter is not reset here.
                        If Int(100 * (i - Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 6) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > SeventhGroupProgress + 5 Then
                            SeventhGroupProgress += 5
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" + "Making BHF Group HeatFlowsSub3GofJ:" & SeventhGroupProgress.ToString & "%")
                                CoverLogStream.Flush()
                            End If
                        End If
                        curCon = TMMNetwork.tmmConductors.Item(i)
                        Dim bINode As Boolean = False
                        Dim bJNode As Boolean = False
                        ' A negative node number flags that end. NodeJ is only checked when NodeI
                        ' is not negative, so at most one flag is set per conductor.
                        If curCon.NodeI < 0 Then
                            bINode = True
                        Else
                            If curCon.NodeJ < 0 Then
                                bJNode = True
                            End If
                        End If
                        If (curCon.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And curCon.SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB.") Or
                           (curCon.SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And curCon.SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB.") Then
                            i = i
                        End If
                        ' Node keys are the trimmed submodel name followed by the node number
                        ' without its minus sign. For example, submodel "ABC." and node -12 give
                        ' "ABC.12", so a flagged node finds the same Temps row as its positive
                        ' form.
                        cLNodeI = curCon.SubmodelI.Trim & curCon.NodeI.ToString.Replace("-", "")
                        cLNodeJ = curCon.SubmodelJ.Trim & curCon.NodeJ.ToString.Replace("-", "")
                        If NodeIndexA <> cLNodeI Then
                            NodeIIndex = Temps.GetNodeIndex(cLNodeI)
                            NodeIndexA = ""
                        End If
                        ' Tries the row after the previous J match first, which hits when
                        ' consecutive conductors list J nodes in Temps order. On a miss, or when
                        ' the next row would equal NoNodes, it falls back to GetNodeIndex.
                        ' NodeJIndex starts at 0, so the first probe is row 1.
                        If NodeJIndex + 1 <> Temps.NoNodes AndAlso cLNodeJ = Temps.GetNodeStr(NodeJIndex + 1) Then
                            NodeJIndex = NodeJIndex + 1
                        Else
                            NodeJIndex = Temps.GetNodeIndex(cLNodeJ)
                        End If
                        ' Conductors with either end missing from Temps are skipped entirely.
                        If NodeIIndex <> -1 And NodeJIndex <> -1 Then
                            If NodeIndexA <> cLNodeI Then
                                ' Each group is resolved once per Temps node and cached in
                                ' NodeIndexMap. A name found in NodeGroupNames maps through
                                ' NodeGroupIndexes to a column of NodeGroupAssignments, whose row
                                ' 4 gives the Sub3 group. A node that is not found goes to the
                                ' last Sub3 slot, Sub3GroupNames.GetUpperBound(0).
                                If NodeIndexMap(NodeIIndex) = -1 Then
                                    GroupAIndex = BinarySearch(cLNodeI, NodeGroupNames, CompareOptions.ExactMatchOnly)
                                    If GroupAIndex <> -1 Then
                                        GroupAIndex = NodeGroupAssignments(4, NodeGroupIndexes(GroupAIndex))
                                    Else
                                        GroupAIndex = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    NodeIndexMap(NodeIIndex) = GroupAIndex
                                Else
                                    GroupAIndex = NodeIndexMap(NodeIIndex)
                                End If
                                NodeIndexA = cLNodeI
                            End If
                            ' The J end uses the same cache and fallback, but it is resolved for
                            ' every conductor because it has no key cache of its own.
                            If NodeIndexMap(NodeJIndex) = -1 Then
                                GroupBIndex = BinarySearch(cLNodeJ, NodeGroupNames, CompareOptions.ExactMatchOnly)
                                If GroupBIndex <> -1 Then
                                    GroupBIndex = NodeGroupAssignments(4, NodeGroupIndexes(GroupBIndex))
                                Else
                                    GroupBIndex = Sub3GroupNames.GetUpperBound(0)
                                End If
                                NodeIndexMap(NodeJIndex) = GroupBIndex
                            Else
                                GroupBIndex = NodeIndexMap(NodeJIndex)
                            End If
                            ' Only conductors joining two different groups contribute, so flows
                            ' inside one group are ignored.
                            If GroupAIndex <> GroupBIndex Then
                                ' The conductance row is looked up first by submodel plus the
                                ' absolute conductor number, then by the signed number. Example:
                                ' CondNo -7 in "ABC." tries "ABC.7", then "ABC.-7".
                                CondAIndex = Conds.GetNodeIndex(curCon.Submodel.Trim & Abs(curCon.CondNo))
                                If CondAIndex = -1 Then
                                    CondAIndex = Conds.GetNodeIndex(curCon.Submodel.Trim & curCon.CondNo)
                                End If
                                ' If neither key exists, the user is told and the conductor is
                                ' skipped with no values added for it.
                                If CondAIndex = -1 Then
                                    MsgBox("Conductor: " & curCon.Submodel.Trim & curCon.CondNo & " not found...")
                                    Continue For
                                End If
                                ' ITimeStep counts only output steps, so the second array index is
                                ' compacted. For example, with OutputTimeStepsBool True, False,
                                ' True, steps 0 and 2 land in slots 0 and 1.
                                ITimeStep = 0
                                For TimeStep = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(TimeStep) Then
                                        TempA = Temps.GetDataPoint(NodeIIndex, TimeStep).ToString
                                        TempB = Temps.GetDataPoint(NodeJIndex, TimeStep).ToString
                                        ' When TimeStep is at or beyond Conds.NoTimesteps, the
                                        ' conductance at step 0 is used.
                                        If TimeStep >= Conds.NoTimesteps Then
                                            CondValue = Conds.GetDataPoint(CondAIndex, 0)
                                        Else
                                            CondValue = Conds.GetDataPoint(CondAIndex, TimeStep)
                                        End If
                                        ' Linear conductors write quantity 0 (conductance) and
                                        ' quantity 1 (flow), where flow is -G*(TA-TB), stored with
                                        ' opposite signs in the two directions. Example: G 2, TA
                                        ' 10 and TB 4 give -12 at (A,B) and +12 at (B,A). A
                                        ' flagged end gets no entries in its own row, so the flow
                                        ' appears only from the other group's side.
                                        If curCon.CondType = "L" Then
                                            HeatFlow = (-CondValue * (TempA - TempB))
                                            If Not bINode Then Sub3GroupHeatFlowsG(0, ITimeStep, GroupAIndex, GroupBIndex) += CondValue
                                            If Not bINode Then Sub3GroupHeatFlowsG(1, ITimeStep, GroupAIndex, GroupBIndex) += HeatFlow
                                            If Not bJNode Then Sub3GroupHeatFlowsG(0, ITimeStep, GroupBIndex, GroupAIndex) += CondValue
                                            If Not bJNode Then Sub3GroupHeatFlowsG(1, ITimeStep, GroupBIndex, GroupAIndex) -= HeatFlow
                                        ElseIf curCon.CondType = "R" Then
                                            If bINode Or bJNode Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            HeatFlow = (-CondValue * SigmaVal * ((TempA + Toffset) ^ 4 - (TempB + Toffset) ^ 4))
                                            Sub3GroupHeatFlowsG(2, ITimeStep, GroupAIndex, GroupBIndex) += CondValue
                                            Sub3GroupHeatFlowsG(3, ITimeStep, GroupAIndex, GroupBIndex) += HeatFlow
                                            Sub3GroupHeatFlowsG(2, ITimeStep, GroupBIndex, GroupAIndex) += CondValue
                                            Sub3GroupHeatFlowsG(3, ITimeStep, GroupBIndex, GroupAIndex) -= HeatFlow
                                        ElseIf curCon.CondType = "Rk" Then
                                            If bINode Or bJNode Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            HeatFlow = (-CondValue * SigmaVal * ((TempA + Toffset) ^ 4 - (TempB + Toffset) ^ 4))
                                            Sub3GroupHeatFlowsG(4, ITimeStep, GroupAIndex, GroupBIndex) += CondValue
                                            Sub3GroupHeatFlowsG(5, ITimeStep, GroupAIndex, GroupBIndex) += HeatFlow
                                            Sub3GroupHeatFlowsG(4, ITimeStep, GroupBIndex, GroupAIndex) += CondValue
                                            Sub3GroupHeatFlowsG(5, ITimeStep, GroupBIndex, GroupAIndex) -= HeatFlow
                                        End If
                                        ITimeStep += 1
                                    End If
                                Next
                            End If
                        End If
                        curCon = Nothing
                    Next
                End If
                ' Reached only when no error occurred, since the handler below writes no log line.
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" + "Completed Making BHF Group HeatFlowsSub3GofJ")
                    CoverLogStream.Flush()
                End If
                Exit Sub
eh:
                MsgBox("Error in MakeGroupHeatFlowsSub3GofJ:" + vbCrLf + Err.Description)
                Exit Sub
            End Sub
            ''' <summary>
            ''' Same procedure as MakeGroupHeatFlowsSub3GofJ, applied to the eighth tenth of the
            ''' conductor list. It accumulates into Sub3GroupHeatFlowsH with EighthGroupProgress as
            ''' its counter. Like the G method, it only adds onto the array.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3HofJ()
                Dim NodeIIndex As Integer, NodeJIndex As Integer, GroupAIndex As Integer, GroupBIndex As Integer
                Dim startTime As Date = Now
                ' An error anywhere in the loop jumps to eh, which reports it and exits with
                ' partial totals left in Sub3GroupHeatFlowsH.
                On Error GoTo eh
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" + "Making BHF Group HeatFlowsSub3HofJ")
                    CoverLogStream.Flush()
                End If
                ' This cache is local, so groups already resolved by the G method are looked up
                ' again here.
                Dim NodeIndexMap(Temps.NoNodes), CondAIndex As Integer
                Dim ITimeStep As Integer, TimeStep As Integer, TempA As Single, TempB As Single
                Dim cLNodeI As String = "", cLNodeJ As String = "", NodeIndexA As String = ""
                Dim i As Integer, curCon As ThermalModel.tmmConductorsCollection.tmmConductor
                Dim HeatFlow As Single, CondValue As Single
                Dim EL1 = "L,L,L,L,L,R,R,R,R,R,Rk,Rk,Rk,Rk,Rk".Split(","c)
                For i = 0 To Temps.NoNodes
                    NodeIndexMap(i) = -1
                Next
                If Not IsNothing(TMMNetwork) Then
                    ' The slice is Int(n/10*7)+1 to Int(n/10*8), with n = Count-1. For Count 101
                    ' that is 71 to 80, starting one past where the G slice ends.
                    For i = Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 7) + 1 To Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 8)
                        ' Uses the same percentage scheme as the G method, measured from
                        ' Int(n/10*7). For example, Count 101 and i 75 give 100*(75-70+1)/10 = 60.
                        If Int(100 * (i - Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 7) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > EighthGroupProgress + 5 Then
                            EighthGroupProgress += 5
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" + "Making BHF Group HeatFlowsSub3HofJ:" & EighthGroupProgress.ToString & "%")
                                CoverLogStream.Flush()
                            End If
                        End If
                        curCon = TMMNetwork.tmmConductors.Item(i)
                        Dim bINode As Boolean = False
                        Dim bJNode As Boolean = False
                        If curCon.NodeI < 0 Then
                            bINode = True
                        Else
                            If curCon.NodeJ < 0 Then
                                bJNode = True
                            End If
                        End If
                        If (curCon.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And curCon.SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB.") Or
                           (curCon.SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And curCon.SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB.") Then
                            i = i
                        End If
                        cLNodeI = curCon.SubmodelI.Trim & curCon.NodeI.ToString.Replace("-", "")
                        cLNodeJ = curCon.SubmodelJ.Trim & curCon.NodeJ.ToString.Replace("-", "")
                        If NodeIndexA <> cLNodeI Then
                            NodeIIndex = Temps.GetNodeIndex(cLNodeI)
                            NodeIndexA = ""
                        End If
                        ' Makes a sequential guess for the J row before falling back to a full
                        ' lookup.
                        If NodeJIndex + 1 <> Temps.NoNodes AndAlso cLNodeJ = Temps.GetNodeStr(NodeJIndex + 1) Then
                            NodeJIndex = NodeJIndex + 1
                        Else
                            NodeJIndex = Temps.GetNodeIndex(cLNodeJ)
                        End If
                        If NodeIIndex <> -1 And NodeJIndex <> -1 Then
                            If NodeIndexA <> cLNodeI Then
                                If NodeIndexMap(NodeIIndex) = -1 Then
                                    GroupAIndex = BinarySearch(cLNodeI, NodeGroupNames, CompareOptions.ExactMatchOnly)
                                    If GroupAIndex <> -1 Then
                                        GroupAIndex = NodeGroupAssignments(4, NodeGroupIndexes(GroupAIndex))
                                    Else
                                        GroupAIndex = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    NodeIndexMap(NodeIIndex) = GroupAIndex
                                Else
                                    GroupAIndex = NodeIndexMap(NodeIIndex)
                                End If
                                NodeIndexA = cLNodeI
                            End If
                            If NodeIndexMap(NodeJIndex) = -1 Then
                                GroupBIndex = BinarySearch(cLNodeJ, NodeGroupNames, CompareOptions.ExactMatchOnly)
                                If GroupBIndex <> -1 Then
                                    GroupBIndex = NodeGroupAssignments(4, NodeGroupIndexes(GroupBIndex))
                                Else
                                    GroupBIndex = Sub3GroupNames.GetUpperBound(0)
                                End If
                                NodeIndexMap(NodeJIndex) = GroupBIndex
                            Else
                                GroupBIndex = NodeIndexMap(NodeJIndex)
                            End If
                            ' Intra-group conductors are skipped before any Conds lookup, so
                            ' missing conductance rows for them are never reported.
                            If GroupAIndex <> GroupBIndex Then
                                CondAIndex = Conds.GetNodeIndex(curCon.Submodel.Trim & Abs(curCon.CondNo))
                                If CondAIndex = -1 Then
                                    CondAIndex = Conds.GetNodeIndex(curCon.Submodel.Trim & curCon.CondNo)
                                End If
                                If CondAIndex = -1 Then
                                    MsgBox("Conductor: " & curCon.Submodel.Trim & curCon.CondNo & " not found...")
                                    Continue For
                                End If
                                ITimeStep = 0
                                For TimeStep = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(TimeStep) Then
                                        TempA = Temps.GetDataPoint(NodeIIndex, TimeStep).ToString
                                        TempB = Temps.GetDataPoint(NodeJIndex, TimeStep).ToString
                                        ' Steps beyond the Conds history reuse its step-0
                                        ' conductance. For example, with Conds.NoTimesteps 1,
                                        ' every step reads column 0.
                                        If TimeStep >= Conds.NoTimesteps Then
                                            CondValue = Conds.GetDataPoint(CondAIndex, 0)
                                        Else
                                            CondValue = Conds.GetDataPoint(CondAIndex, TimeStep)
                                        End If
                                        ' Quantities are 0 and 1 here, 2 and 3 for R, and 4 and 5
                                        ' for Rk, in the same layout as the G array.
                                        If curCon.CondType = "L" Then
                                            HeatFlow = (-CondValue * (TempA - TempB))
                                            If Not bINode Then Sub3GroupHeatFlowsH(0, ITimeStep, GroupAIndex, GroupBIndex) += CondValue
                                            If Not bINode Then Sub3GroupHeatFlowsH(1, ITimeStep, GroupAIndex, GroupBIndex) += HeatFlow
                                            If Not bJNode Then Sub3GroupHeatFlowsH(0, ITimeStep, GroupBIndex, GroupAIndex) += CondValue
                                            If Not bJNode Then Sub3GroupHeatFlowsH(1, ITimeStep, GroupBIndex, GroupAIndex) -= HeatFlow
                                        ElseIf curCon.CondType = "R" Then
                                            ' This message can appear once per output step for the
                                            ' same conductor, because it sits inside the time-step
                                            ' loop.
                                            If bINode Or bJNode Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            HeatFlow = (-CondValue * SigmaVal * ((TempA + Toffset) ^ 4 - (TempB + Toffset) ^ 4))
                                            Sub3GroupHeatFlowsH(2, ITimeStep, GroupAIndex, GroupBIndex) += CondValue
                                            Sub3GroupHeatFlowsH(3, ITimeStep, GroupAIndex, GroupBIndex) += HeatFlow
                                            Sub3GroupHeatFlowsH(2, ITimeStep, GroupBIndex, GroupAIndex) += CondValue
                                            Sub3GroupHeatFlowsH(3, ITimeStep, GroupBIndex, GroupAIndex) -= HeatFlow
                                        ElseIf curCon.CondType = "Rk" Then
                                            If bINode Or bJNode Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            HeatFlow = (-CondValue * SigmaVal * ((TempA + Toffset) ^ 4 - (TempB + Toffset) ^ 4))
                                            Sub3GroupHeatFlowsH(4, ITimeStep, GroupAIndex, GroupBIndex) += CondValue
                                            Sub3GroupHeatFlowsH(5, ITimeStep, GroupAIndex, GroupBIndex) += HeatFlow
                                            Sub3GroupHeatFlowsH(4, ITimeStep, GroupBIndex, GroupAIndex) += CondValue
                                            Sub3GroupHeatFlowsH(5, ITimeStep, GroupBIndex, GroupAIndex) -= HeatFlow
                                        End If
                                        ' Advances on every output step whatever the CondType,
                                        ' keeping the slot aligned with the OutputTimeStepsBool
                                        ' count.
                                        ITimeStep += 1
                                    End If
                                Next
                            End If
                        End If
                        curCon = Nothing
                    Next
                End If
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" + "Completed Making BHF Group HeatFlowsSub3HofJ")
                    CoverLogStream.Flush()
                End If
                Exit Sub
eh:
                MsgBox("Error in MakeGroupHeatFlowsSub3HofJ:" + vbCrLf + Err.Description)
                Exit Sub
            End Sub

        End Class

    End Class

End Class
End Namespace
