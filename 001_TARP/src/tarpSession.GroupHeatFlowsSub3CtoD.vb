Option Strict Off
Option Explicit On
Imports OpenTD
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap
            ' Group downselect variables

            '--------------------------------------------------------------------------------------------------------
            Public Sub MakeGroupHeatFlowsSub3CofJ()
                ' Adds each cross-group conductor's conductance and heat into Sub3GroupHeatFlowsC.
                ' Values are added with += and never reset here, so the array must be sized and
                ' zeroed before the call, and a second call doubles the totals.
                Dim i, j, k, n1, n2, n3 As Integer
                ' All four values are Single, while the radiation formulas below work in Double
                ' because of the ^ operator and are narrowed back with CSng before they are added.
                Dim cond, tempsI, tempsJ, QI As Single
                ' c holds one conductor for a single pass of the j loop and is replaced on the
                ' next pass.
                Dim c As ThermalModel.tmmConductorsCollection.tmmConductor
                Dim ISI, ISJ, ICI, ICJ As Integer
                Dim LastSubI, LastNodeI, LastNodeJ As String
                ' Any runtime error jumps back to L0, where the nonzero Err.Number shows a message
                ' and ends the method. Sums already added stay in the array.
                On Error GoTo L0
' The On Error statement just above leaves Err.Number at 0, so the first pass takes the Else
' branch. After an error, control lands here again, shows the message and skips all the work.
L0:
                If Err.Number <> 0 Then
                    MsgBox("Error in MakeGroupHeatFlowsSub3CofJ:" & vbCrLf & Err.Description)
                Else
                    If Not IsNothing(CoverLogStream) Then
                        ' Each log line is flushed at once, so the log shows how far the method
                        ' got even if it stops early.
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3CofJ")
                        CoverLogStream.Flush()
                    End If
                    LastSubI = ""
                    LastNodeI = ""
                    LastNodeJ = ""
                    ' Cache indexed by Temps node index, with -1 meaning the group is not resolved
                    ' yet. Its size of NoNodes+1 also fits index NoNodes. It is local to this
                    ' call, so group lookups are redone by each slice method.
                    Dim GroupIDI(0 To Temps.NoNodes) As Integer
                    For k = 0 To Temps.NoNodes
                        GroupIDI(k) = -1
                    Next k
                    ' With no network, only the start and end log lines are written and
                    ' Sub3GroupHeatFlowsC is left unchanged.
                    If Not IsNothing(TMMNetwork) Then
                        ' Covers only the third of ten slices of the conductor indexes. With 101
                        ' conductors, (101-1)/10*2 = 20 and (101-1)/10*3 = 30, so this call
                        ' handles items 21 to 30.
                        For j = Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 2) + 1 To Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 3)
                            ' This is the percent through this slice. Progress rises by at most 5
                            ' per conductor, so the logged value can trail the true position.
                            If Int(100 * (j - Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 2) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > ThirdGroupProgress + 5 Then
                                ' With 101 conductors the slice width is 10 and its start is 20.
                                ' So j = 21 gives Int(100*2/10) = 20, which exceeds 0+5, and the
                                ' field moves only to 5. ThirdGroupProgress is a field that this
                                ' method never resets.
                                ThirdGroupProgress += 5
                                If Not IsNothing(CoverLogStream) Then
                                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3CofJ:" & ThirdGroupProgress.ToString & "%")
                                    CoverLogStream.Flush()
                                End If
                            End If
                            c = TMMNetwork.tmmConductors.Item(j)
                            Dim bRCondI As Boolean = False
                            Dim bRCondJ As Boolean = False
                            ' Because of the ElseIf, only bRCondI is set when both node numbers
                            ' are negative, so an L conductor still adds its J-to-I direction.
                            If c.NodeI < 0 Then
                                bRCondI = True
                            ElseIf c.NodeJ < 0 Then
                                bRCondJ = True
                            End If
                            ' Keys are the trimmed submodel name plus the node number without its
                            ' sign.
                            LastNodeI = c.SubmodelI.Trim & c.NodeI.ToString.Replace("-", "")
                            ' For example, SubmodelI "SUB." with NodeI -5 gives "SUB.5". Both keys
                            ' are then matched against Temps as plain strings.
                            LastNodeJ = c.SubmodelJ.Trim & c.NodeJ.ToString.Replace("-", "")
                            If LastSubI <> LastNodeI Then
                                ISI = Temps.GetNodeIndex(LastNodeI)
                                ' Emptying LastSubI forces the group block below to set ICI for
                                ' this newly found ISI.
                                LastSubI = ""
                            End If
                            ' First tries the index after the previous J, which hits when J nodes
                            ' arrive in Temps order, and falls back to a full lookup otherwise.
                            ' The guard keeps ISJ+1 below NoNodes. ISJ starts at 0, so the first
                            ' guess is index 1.
                            If (ISJ + 1) <> Temps.NoNodes Then
                                If LastNodeJ = Temps.GetNodeStr(ISJ + 1) Then
                                    ISJ = ISJ + 1
                                Else
                                    ISJ = Temps.GetNodeIndex(LastNodeJ)
                                End If
                            Else
                                ISJ = Temps.GetNodeIndex(LastNodeJ)
                            End If
                            ' Conductors with either end missing from Temps are skipped, and
                            ' LastSubI is then left empty if ISI was just looked up.
                            If ISI <> -1 And ISJ <> -1 Then
                                If LastSubI <> LastNodeI Then
                                    If GroupIDI(ISI) = -1 Then
                                        ' This is a binary search, so NodeGroupNames must be
                                        ' sorted. Row 4 of NodeGroupAssignments holds the group
                                        ' number used for this grouping.
                                        n1 = BinarySearch(LastNodeI, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                        If n1 <> -1 Then
                                            ' NodeGroupIndexes maps a position in the sorted
                                            ' NodeGroupNames to the column of NodeGroupAssignments
                                            ' that belongs to that node.
                                            ICI = NodeGroupAssignments(4, NodeGroupIndexes(n1))
                                        Else
                                            ' Nodes in no group go to the last Sub3GroupNames
                                            ' entry.
                                            ICI = Sub3GroupNames.GetUpperBound(0)
                                        End If
                                        ' Caching by Temps index means each node's binary search
                                        ' runs at most once per call, however many conductors
                                        ' touch it.
                                        GroupIDI(ISI) = ICI
                                    Else
                                        ICI = GroupIDI(ISI)
                                    End If
                                    LastSubI = LastNodeI
                                End If

                                If GroupIDI(ISJ) = -1 Then
                                    n2 = BinarySearch(LastNodeJ, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If n2 <> -1 Then
                                        ICJ = NodeGroupAssignments(4, NodeGroupIndexes(n2))
                                    Else
                                        ICJ = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    GroupIDI(ISJ) = ICJ
                                Else
                                    ICJ = GroupIDI(ISJ)
                                End If
                                ' Conductors inside one group are not counted.
                                If ICI <> ICJ Then
                                    ' The unsigned conductor number is tried first, then the
                                    ' signed one.
                                    n3 = Conds.GetNodeIndex(c.Submodel.Trim & Math.Abs(c.CondNo))
                                    If n3 = -1 Then n3 = Conds.GetNodeIndex(c.Submodel.Trim & c.CondNo)
                                    ' This Continue For resumes the conductor loop, because the
                                    ' step loop has not started. The message box halts processing
                                    ' until it is closed, once for each conductor that is not
                                    ' found.
                                    If n3 = -1 Then MsgBox("Conductor: " & c.Submodel.Trim & c.CondNo & " not found...") : Continue For
                                    ' k counts only output timesteps, so the second array index is
                                    ' the output step number, not i.
                                    k = 0
                                    ' Every Temps time step is visited, but only those flagged in
                                    ' OutputTimeStepsBool write entries.
                                    For i = 0 To Temps.NoTimesteps - 1
                                        If Temps.OutputTimeStepsBool(i) Then
                                            ' Each data point is turned into text and then
                                            ' converted to Single.
                                            tempsI = CSng(Temps.GetDataPoint(ISI, i).ToString)
                                            tempsJ = CSng(Temps.GetDataPoint(ISJ, i).ToString)
                                            ' Past the saved conductance steps, the first step's
                                            ' conductance is used.
                                            If i >= Conds.NoTimesteps Then
                                                cond = Conds.GetDataPoint(n3, 0)
                                            Else
                                                cond = Conds.GetDataPoint(n3, i)
                                            End If
                                            ' Type matching is exact and case-sensitive. A
                                            ' conductor of any other type adds nothing, yet k
                                            ' still advances, so later steps keep their slots.
                                            If c.CondType = "L" Then
                                                ' This is the heat into I. With G = 2, Ti = 30 and
                                                ' Tj = 10, QI = -40. The reverse entry gets -QI, so
                                                ' each entry holds heat into its first group. A
                                                ' flagged one-way end drops only its own direction.
                                                QI = -cond * (tempsI - tempsJ)
                                                ' Layout shown by these writes: the first index is
                                                ' the quantity (0 and 1 are L conductance and heat,
                                                ' 2 and 3 the same for R, 4 and 5 for Rk), the
                                                ' second is the output step, then the from-group and
                                                ' the to-group.
                                                If Not bRCondI Then Sub3GroupHeatFlowsC(0, k, ICI, ICJ) += cond
                                                If Not bRCondI Then Sub3GroupHeatFlowsC(1, k, ICI, ICJ) += QI

                                                If Not bRCondJ Then Sub3GroupHeatFlowsC(0, k, ICJ, ICI) += cond
                                                If Not bRCondJ Then Sub3GroupHeatFlowsC(1, k, ICJ, ICI) -= QI
                                            Else
                                                If c.CondType = "R" Then
                                                    ' The message sits inside the step loop, so it
                                                    ' appears once per output step for such a conductor.
                                                    If (bRCondI Or bRCondJ) Then MsgBox("Error Processing one-way conductors")
                                                    ' Fourth-power radiation law, so Toffset must bring
                                                    ' the temperatures to an absolute scale. Radiative
                                                    ' conductors always add both directions, even after
                                                    ' the one-way message.
                                                    QI = CSng(-cond * SigmaVal * ((tempsI + Toffset) ^ 4 - (tempsJ + Toffset) ^ 4))
                                                    Sub3GroupHeatFlowsC(2, k, ICI, ICJ) += cond
                                                    Sub3GroupHeatFlowsC(3, k, ICI, ICJ) += QI

                                                    Sub3GroupHeatFlowsC(2, k, ICJ, ICI) += cond
                                                    Sub3GroupHeatFlowsC(3, k, ICJ, ICI) -= QI
                                                Else
                                                    If c.CondType = "Rk" Then
                                                        ' Rk conductors get the same one-way warning as R,
                                                        ' and they too still add both directions.
                                                        If (bRCondI Or bRCondJ) Then MsgBox("Error Processing one-way conductors")
                                                        QI = CSng(-cond * SigmaVal * ((tempsI + Toffset) ^ 4 - (tempsJ + Toffset) ^ 4))
                                                        Sub3GroupHeatFlowsC(4, k, ICI, ICJ) += cond
                                                        Sub3GroupHeatFlowsC(5, k, ICI, ICJ) += QI

                                                        Sub3GroupHeatFlowsC(4, k, ICJ, ICI) += cond
                                                        Sub3GroupHeatFlowsC(5, k, ICJ, ICI) -= QI
                                                    End If
                                                End If
                                            End If
                                            ' k starts again at 0 for each conductor, so all
                                            ' conductors write the same slot for the same time
                                            ' step and their sums line up.
                                            k += 1
                                        End If
                                    Next i
                                End If
                            End If
                            ' A conductor skipped by Continue For never reaches this line, so c
                            ' keeps it until the next assignment.
                            c = Nothing
                        Next j
                    End If
                    ' The completion line is written only on the normal path. After an error, only
                    ' the message box appears.
                    If Not IsNothing(CoverLogStream) Then
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Group HeatFlowsSub3CofJ")
                        CoverLogStream.Flush()
                    End If
                End If
            End Sub
            ''' <summary>
            ''' Same accumulation as MakeGroupHeatFlowsSub3CofJ, but over the fourth conductor
            ''' slice. It writes to Sub3GroupHeatFlowsD and advances FourthGroupProgress.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3DofJ()
                Dim i, j, k, n1, n2, n3 As Integer
                Dim cond, tempsI, tempsJ, QI As Single
                Dim c As ThermalModel.tmmConductorsCollection.tmmConductor
                Dim ISI, ISJ, ICI, ICJ As Integer
                Dim LastSubI, LastNodeI, LastNodeJ As String
                ' Same jump-back handling as the C method. An error partway through leaves partial
                ' sums in Sub3GroupHeatFlowsD, and a later call adds on top of them.
                On Error GoTo L0
L0:
                If Err.Number <> 0 Then
                    MsgBox("Error in MakeGroupHeatFlowsSub3DofJ:" & vbCrLf & Err.Description)
                Else
                    If Not IsNothing(CoverLogStream) Then
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSub3DofJ")
                        CoverLogStream.Flush()
                    End If
                    LastSubI = ""
                    LastNodeI = ""
                    LastNodeJ = ""
                    ' A fresh cache for this call, with every entry set to -1 (unresolved).
                    ' Nothing carries over from the C method.
                    Dim GroupIDI(0 To Temps.NoNodes) As Integer
                    For k = 0 To Temps.NoNodes
                        GroupIDI(k) = -1
                    Next k
                    If Not IsNothing(TMMNetwork) Then
                        ' Fourth slice of ten: with 101 conductors this handles items 31 to 40.
                        For j = Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 3) + 1 To Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 4)
                            ' With 101 conductors this slice starts after index 30, so j = 31
                            ' gives Int(100*2/10) = 20. FourthGroupProgress then climbs by 5 per
                            ' conductor until it catches up.
                            If Int(100 * (j - Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 3) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > FourthGroupProgress + 5 Then
                                FourthGroupProgress += 5
                                If Not IsNothing(CoverLogStream) Then
                                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlowsSubDCofJ:" & FourthGroupProgress.ToString & "%")
                                    CoverLogStream.Flush()
                                End If
                            End If
                            c = TMMNetwork.tmmConductors.Item(j)
                            Dim bRCondI As Boolean = False
                            Dim bRCondJ As Boolean = False
                            If c.NodeI < 0 Then
                                bRCondI = True
                            ElseIf c.NodeJ < 0 Then
                                bRCondJ = True
                            End If
                            LastNodeI = c.SubmodelI.Trim & c.NodeI.ToString.Replace("-", "")
                            LastNodeJ = c.SubmodelJ.Trim & c.NodeJ.ToString.Replace("-", "")
                            If LastSubI <> LastNodeI Then
                                ISI = Temps.GetNodeIndex(LastNodeI)
                                LastSubI = ""
                            End If
                            ' Look-ahead on the J index: a match at ISJ+1 avoids a full
                            ' GetNodeIndex search.
                            If (ISJ + 1) <> Temps.NoNodes Then
                                If LastNodeJ = Temps.GetNodeStr(ISJ + 1) Then
                                    ISJ = ISJ + 1
                                Else
                                    ISJ = Temps.GetNodeIndex(LastNodeJ)
                                End If
                            Else
                                ISJ = Temps.GetNodeIndex(LastNodeJ)
                            End If
                            If ISI <> -1 And ISJ <> -1 Then
                                If LastSubI <> LastNodeI Then
                                    If GroupIDI(ISI) = -1 Then
                                        ' The result is a position in NodeGroupNames, which is
                                        ' turned into a NodeGroupAssignments column through
                                        ' NodeGroupIndexes.
                                        n1 = BinarySearch(LastNodeI, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                        If n1 <> -1 Then
                                            ICI = NodeGroupAssignments(4, NodeGroupIndexes(n1))
                                        Else
                                            ' Any node absent from NodeGroupNames lands in the
                                            ' last Sub3GroupNames entry, so many ungrouped nodes
                                            ' share one group.
                                            ICI = Sub3GroupNames.GetUpperBound(0)
                                        End If
                                        GroupIDI(ISI) = ICI
                                    Else
                                        ICI = GroupIDI(ISI)
                                    End If
                                    LastSubI = LastNodeI
                                End If

                                If GroupIDI(ISJ) = -1 Then
                                    n2 = BinarySearch(LastNodeJ, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If n2 <> -1 Then
                                        ICJ = NodeGroupAssignments(4, NodeGroupIndexes(n2))
                                    Else
                                        ICJ = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    GroupIDI(ISJ) = ICJ
                                Else
                                    ICJ = GroupIDI(ISJ)
                                End If
                                If ICI <> ICJ Then
                                    ' For example, Submodel "A." with CondNo -3 tries "A.3" first,
                                    ' then "A.-3".
                                    n3 = Conds.GetNodeIndex(c.Submodel.Trim & Math.Abs(c.CondNo))
                                    If n3 = -1 Then n3 = Conds.GetNodeIndex(c.Submodel.Trim & c.CondNo)
                                    ' The message appears once for each missing conductor, and the
                                    ' loop then moves to the next j.
                                    If n3 = -1 Then MsgBox("Conductor: " & c.Submodel.Trim & c.CondNo & " not found...") : Continue For
                                    ' Output-step counter for this conductor. It indexes the
                                    ' second dimension of Sub3GroupHeatFlowsD.
                                    k = 0
                                    For i = 0 To Temps.NoTimesteps - 1
                                        If Temps.OutputTimeStepsBool(i) Then
                                            tempsI = CSng(Temps.GetDataPoint(ISI, i).ToString)
                                            tempsJ = CSng(Temps.GetDataPoint(ISJ, i).ToString)
                                            ' Conductance steps run out before temperature steps
                                            ' here, so step 0's value is used for the rest.
                                            If i >= Conds.NoTimesteps Then
                                                cond = Conds.GetDataPoint(n3, 0)
                                            Else
                                                cond = Conds.GetDataPoint(n3, i)
                                            End If
                                            ' QI is heat into I. With cond = 0.5, Ti = 15 and Tj =
                                            ' 25, QI = 5, so (ICI, ICJ) gains 5 and (ICJ, ICI)
                                            ' loses 5.
                                            If c.CondType = "L" Then
                                                QI = -cond * (tempsI - tempsJ)
                                                If Not bRCondI Then Sub3GroupHeatFlowsD(0, k, ICI, ICJ) += cond
                                                If Not bRCondI Then Sub3GroupHeatFlowsD(1, k, ICI, ICJ) += QI
                                                If Not bRCondJ Then Sub3GroupHeatFlowsD(0, k, ICJ, ICI) += cond
                                                If Not bRCondJ Then Sub3GroupHeatFlowsD(1, k, ICJ, ICI) -= QI
                                            Else
                                                If c.CondType = "R" Then
                                                    ' This check runs inside the step loop, so a flagged
                                                    ' radiative conductor raises the message once per
                                                    ' output step.
                                                    If (bRCondI Or bRCondJ) Then MsgBox("Error Processing one-way conductors")
                                                    ' Toffset shifts stored temperatures onto the
                                                    ' absolute scale that the fourth-power law needs.
                                                    ' Equal temperatures give zero heat.
                                                    QI = CSng(-cond * SigmaVal * ((tempsI + Toffset) ^ 4 - (tempsJ + Toffset) ^ 4))
                                                    Sub3GroupHeatFlowsD(2, k, ICI, ICJ) += cond
                                                    Sub3GroupHeatFlowsD(3, k, ICI, ICJ) += QI
                                                    Sub3GroupHeatFlowsD(2, k, ICJ, ICI) += cond
                                                    Sub3GroupHeatFlowsD(3, k, ICJ, ICI) -= QI
                                                Else
                                                    ' Types other than L, R and Rk fall past this test
                                                    ' and add nothing.
                                                    If c.CondType = "Rk" Then
                                                        If (bRCondI Or bRCondJ) Then MsgBox("Error Processing one-way conductors")
                                                        QI = CSng(-cond * SigmaVal * ((tempsI + Toffset) ^ 4 - (tempsJ + Toffset) ^ 4))
                                                        Sub3GroupHeatFlowsD(4, k, ICI, ICJ) += cond
                                                        Sub3GroupHeatFlowsD(5, k, ICI, ICJ) += QI
                                                        Sub3GroupHeatFlowsD(4, k, ICJ, ICI) += cond
                                                        Sub3GroupHeatFlowsD(5, k, ICJ, ICI) -= QI
                                                    End If
                                                End If
                                            End If
                                            ' Only flagged output steps advance k, so k ends at
                                            ' the number of output steps.
                                            k += 1
                                        End If
                                    Next i
                                End If
                            End If
                            ' Drops the conductor reference before the next pass.
                            c = Nothing
                        Next j
                    End If
                    ' Reached only when no error occurred. Partial runs end at the message box
                    ' instead.
                    If Not IsNothing(CoverLogStream) Then
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Group HeatFlowsSub3DofJ")
                        CoverLogStream.Flush()
                    End If
                End If
            End Sub
        End Class
    End Class
End Class
End Namespace
