Imports OpenTDv63
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap
            ''' <summary>
            ''' Sums group-to-group conductance and heat flow for the first tenth of the conductor
            ''' list into Sub3SubmodelGroupHeatFlows. The B and C passes do the next two tenths,
            ''' each into its own array, so no pass writes another's accumulators.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsAofJ()
                Dim PrevSubI As String = "", SubIStr As String = "", SubJIstr As String = "", TimeStepNo As Integer = 0, TempI, TempJ, CondValue As Single, HeatFlowI As Single
                Dim indexisub, IJSub, indexjsub As Integer, isubgroup, jsubgroup As Integer
                Dim NSubIndex() As Integer
                ' k5 starts at 0, so the first fast-path test compares the J key with the node
                ' string at index 1.
                Dim i3, j4, k5 As Integer
                ' Every pass sets this shared progress value back to 0 when it starts, so what is
                ' shown is whichever reset or increment ran last.
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    ' All three passes write this same text, so the log does not show which pass
                    ' made the entry.
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' Any runtime error below jumps to errhandler, which reports it and still sets the
                ' done flag.
                On Error GoTo errhandler
                ' One slot per node index, from 0 to NoNodes. -1 means the node's group has not
                ' been resolved yet; any other value caches it, so each node is searched for at
                ' most once.
                ReDim NSubIndex(Temps.NoNodes)
                ' The loop includes NoNodes itself, which fills the last slot that the ReDim bound
                ' creates.
                For i3 = 0 To Temps.NoNodes
                    NSubIndex(i3) = -1
                Next i3

                PercentCompleteSubmodel = 0
                ' With no network loaded, no sums are made, but the done flag below is still set.
                If Not IsNothing(TMMNetwork) Then

                    ' This pass covers conductor indexes 0 to (Count-1)/10, rounded by CInt. With
                    ' Count = 101 it covers 0 to 10, B covers 11 to 20 and C covers 21 to 30. The
                    ' later passes start at CLng of the same quotient plus one, so the slices meet
                    ' without overlap.
                    For i3 = CInt(((TMMNetwork.tmmConductors.Count - 1) / 10 * 0)) To CInt(((TMMNetwork.tmmConductors.Count - 1) / 10))
                        ' Progress is not changed for conductor indexes 0 and 1.
                        If i3 > 1 Then
                            ' The slice is one tenth of the list, so the fraction is scaled by 10
                            ' to read 0 to 100 over the slice. With Count-1 = 1000 and i3 = 50,
                            ' 50/1000*100*10 = 50. The value rises by at most one per conductor,
                            ' so it trails the true figure and then catches up.
                            If CLng((((i3) / (TMMNetwork.tmmConductors.Count - 1)) * 100 * 10)) > PercentCompleteSubmodel Then
                                PercentCompleteSubmodel += 1
                                ' The slice end is rounded up or down by CInt, so the scaled ratio
                                ' for the last conductors can pass 100; this cap keeps the value
                                ' within 0 to 100.
                                If PercentCompleteSubmodel > 100 Then PercentCompleteSubmodel = 100
                            End If
                        End If
                        ' Inside the With block, every member starting with a dot refers to the
                        ' current conductor.
                        With TMMNetwork.tmmConductors(i3)
                            Dim iNode As Boolean = False
                            Dim jNode As Boolean = False
                            ' The two flags are exclusive because of ElseIf. If both node numbers
                            ' are negative, only iNode is set, and the J side is treated as
                            ' two-way.
                            If (.NodeI < 0) Then
                                iNode = True
                            ElseIf (.NodeJ < 0) Then
                                jNode = True
                            End If
                            ' Node keys are the trimmed submodel name followed by the node number
                            ' with its minus sign removed. One-way conductors therefore find the
                            ' same temperature row as ordinary ones.
                            SubIStr = .SubmodelI.Trim & .NodeI.ToString.Replace("-", "")
                            SubJIstr = .SubmodelJ.Trim & (.NodeJ).ToString.Replace("-", "")
                            If PrevSubI <> SubIStr Then j4 = Temps.GetNodeIndex(SubIStr)
                            ' Fast path: if this J node is the node right after the previous J in
                            ' Temps, step k5 by one instead of searching. This pays off when
                            ' conductors are listed in the same node order as Temps. The check
                            ' against NoNodes keeps k5+1 inside the node list.
                            If ((k5 + 1) <> Temps.NoNodes AndAlso SubJIstr = Temps.GetNodeStr(k5 + 1)) Then
                                k5 += 1
                            Else
                                k5 = Temps.GetNodeIndex(SubJIstr)
                            End If
                            If j4 = -1 Or k5 = -1 Then PrevSubI = ""
                            If (((j4 <> -1) And (k5 <> -1))) Then
                                If PrevSubI <> SubIStr Then
                                    If NSubIndex(j4) = -1 Then
                                        ' Binary search, so NodeSubmodelGroupNames must be sorted
                                        ' with the same comparison. A result of -1 is treated as
                                        ' not found.
                                        indexisub = Common.BinarySearch(SubIStr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                        If indexisub <> -1 Then
                                            ' Row 4 of the assignment table holds the group index
                                            ' used for these sums.
                                            isubgroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(indexisub))
                                        Else
                                            ' Nodes with no group assignment go into the last
                                            ' group, so their flows are still counted.
                                            isubgroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                        End If
                                        ' The cached value can be the catch-all last group, so a
                                        ' node that is not found is never searched for again.
                                        NSubIndex(j4) = isubgroup
                                    Else
                                        isubgroup = NSubIndex(j4)
                                    End If
                                    ' PrevSubI is updated only after isubgroup is settled, so a
                                    ' matching key always means the group is already resolved.
                                    PrevSubI = SubIStr
                                End If
                                ' The J side has no previous-key shortcut; it relies only on the
                                ' per-node cache.
                                If NSubIndex(k5) = -1 Then
                                    indexjsub = Common.BinarySearch(SubJIstr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                    If indexjsub <> -1 Then
                                        jsubgroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(indexjsub))
                                    Else
                                        jsubgroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    NSubIndex(k5) = jsubgroup
                                Else
                                    jsubgroup = NSubIndex(k5)
                                End If

                                ' Only conductors joining two different groups add to the sums;
                                ' flow inside one group is skipped.
                                If isubgroup <> jsubgroup Then
                                    ' The conductor key is tried with the absolute conductor
                                    ' number first, then with the signed number.
                                    IJSub = Conds.GetNodeIndex(.Submodel.Trim & Math.Abs(.CondNo))
                                    ' When CondNo is positive, this key is the same as the first
                                    ' one, so the second lookup only matters for negative
                                    ' conductor numbers.
                                    If IJSub = -1 Then IJSub = Conds.GetNodeIndex(.Submodel.Trim & .CondNo)
                                    If IJSub = -1 Then
                                        ' A modal message appears for each missing conductor.
                                        ' Continue For then moves on to the next i3, because the
                                        ' time loop has not started yet.
                                        MsgBox("Conductor: " & .Submodel.Trim & .CondNo & " not found...")
                                        Continue For
                                    End If
                                    ' The output-step counter restarts for each conductor, so
                                    ' every conductor writes from column 0 of the result arrays.
                                    TimeStepNo = 0
                                    ' Tloop walks every stored time step, but TimeStepNo counts
                                    ' only output steps. It indexes both the data and the result
                                    ' arrays. With OutputTimeStepsBool = True, False, True, Tloop
                                    ' 0 and 2 map to TimeStepNo 0 and 1.
                                    For Tloop As Integer = 0 To Temps.NoTimesteps - 1
                                        ' Steps that are not flagged add nothing and do not
                                        ' advance TimeStepNo.
                                        If Temps.OutputTimeStepsBool(Tloop) Then

                                            ' Values pass through their string form before
                                            ' conversion to Single.
                                            TempI = CSng(Temps.GetDataPoint(j4, TimeStepNo).ToString)
                                            TempJ = CSng(Temps.GetDataPoint(k5, TimeStepNo).ToString)
                                            ' Past the last conductance time step, the first
                                            ' column is used, so the conductance is held constant
                                            ' from then on.
                                            If TimeStepNo >= Conds.NoTimesteps Then
                                                ' With Conds.NoTimesteps = 3, output steps 3, 4 and
                                                ' so on all read column 0.
                                                CondValue = Conds.GetDataPoint(IJSub, 0)
                                            Else
                                                CondValue = Conds.GetDataPoint(IJSub, TimeStepNo)
                                            End If
                                            If .CondType = "L" Then
                                                ' HeatFlowI equals CondValue*(TempJ-TempI). With
                                                ' CondValue = 2, TempI = 10 and TempJ = 30, it is
                                                ' 40; entry (i,j) gains 40 and entry (j,i) loses 40.
                                                ' So a positive (i,j) value means flow from group j
                                                ' into group i.
                                                HeatFlowI = -CondValue * (TempI - TempJ)
                                                If Not iNode Then Sub3SubmodelGroupHeatFlows(0, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                If Not iNode Then Sub3SubmodelGroupHeatFlows(1, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                ' iNode and jNode are never both true, so at least
                                                ' one direction of a linear conductor is always
                                                ' recorded.
                                                If Not jNode Then Sub3SubmodelGroupHeatFlows(0, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                If Not jNode Then Sub3SubmodelGroupHeatFlows(1, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            ElseIf .CondType = "R" Then
                                                ' For radiation the one-way flags only raise a
                                                ' message. Both directions are still accumulated
                                                ' below.
                                                If (iNode Or jNode) And TimeStepNo = 0 Then
                                                    MsgBox("Error Processing one-way conductors")
                                                End If
                                                ' The formula uses the fourth powers of the offset
                                                ' temperatures. For example, with CondValue = 1 and
                                                ' offset temperatures of 300 and 200, HeatFlowI =
                                                ' -SigmaVal*(8.1e9 - 1.6e9). The ^ result is Double
                                                ' and is narrowed to Single on assignment.
                                                HeatFlowI = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                                ' In the first index, even slots hold conductance
                                                ' sums and odd slots hold heat-flow sums: 0/1 for
                                                ' "L", 2/3 for "R" and 4/5 for "Rk". Any other
                                                ' CondType adds nothing.
                                                Sub3SubmodelGroupHeatFlows(2, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlows(3, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                Sub3SubmodelGroupHeatFlows(2, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlows(3, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            ' Same radiation formula as "R", kept apart in slots 4
                                            ' and 5.
                                            ElseIf .CondType = "Rk" Then
                                                If (iNode Or jNode) And TimeStepNo = 0 Then
                                                    MsgBox("Error Processing one-way conductors")
                                                End If
                                                HeatFlowI = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                                Sub3SubmodelGroupHeatFlows(4, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlows(5, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                Sub3SubmodelGroupHeatFlows(4, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlows(5, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            End If
                                            ' The counter advances only inside the output-step
                                            ' branch, which keeps it aligned with the flagged
                                            ' columns.
                                            TimeStepNo += 1
                                        End If
                                    Next Tloop
                                End If
                            End If
                        End With
                    Next i3
                End If
                ' The done flag is set on both the normal and the error path, so anything waiting
                ' on it always sees the pass finish.
                SubmodelAofJDone = True
                ' Exit Sub keeps the normal path from falling through into the error handler.
                Exit Sub
errhandler:
                ' The error stops the conductor loop part way, and any sums already added stay in
                ' the array.
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsAofJ" & Err.Description)
                ' Set here too, so a failed pass still counts as finished.
                SubmodelAofJDone = True
            End Sub
            ''' <summary>
            ''' Same work as the A pass for the second tenth of the conductors, writing only
            ''' Sub3SubmodelGroupHeatFlowsB.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsBofJ()
                ' Locals are the same as in the A pass. Being local, PrevSubI, j4 and k5 start
                ' fresh in this pass and carry no state from A.
                Dim PrevSubI As String = "", SubIStr As String = "", SubJIstr As String = "", TimeStepNo As Integer = 0, TempI, TempJ, CondValue As Single, HeatFlowI As Single
                Dim indexisub, IJSub, indexjsub As Integer, isubgroup, jsubgroup As Integer
                Dim NSubIndex() As Integer
                Dim i3, j4, k5 As Integer
                ' Only the A pass advances PercentCompleteSubmodel; here it stays at 0.
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    ' The log text is identical to the A pass's.
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' Any error jumps to the handler below, which shows the message and still sets
                ' SubmodelBofJDone.
                On Error GoTo errhandler
                ' This cache belongs to this pass alone, so a node resolved by A is searched for
                ' again here.
                ReDim NSubIndex(Temps.NoNodes)
                For i3 = 0 To Temps.NoNodes
                    NSubIndex(i3) = -1
                Next i3

                ' A missing network leaves the B array untouched, but the B done flag is still
                ' set.
                If Not IsNothing(TMMNetwork) Then

                    ' Second tenth of the conductor list, starting one past the end of the A
                    ' slice. With Count = 101 this is 11 to 20.
                    For i3 = CInt(CLng((TMMNetwork.tmmConductors.Count - 1) / 10) + 1) To CInt(((TMMNetwork.tmmConductors.Count - 1) / 10 * 2))
                        ' When Count is 1, the range here is 1 to 0, so the loop body never runs
                        ' and only the done flag is set.
                        With TMMNetwork.tmmConductors(i3)
                            Dim iNode As Boolean = False
                            Dim jNode As Boolean = False
                            If (.NodeI < 0) Then
                                iNode = True
                            ElseIf (.NodeJ < 0) Then
                                jNode = True
                            End If
                            SubIStr = .SubmodelI.Trim & .NodeI.ToString.Replace("-", "")
                            SubJIstr = .SubmodelJ.Trim & (.NodeJ).ToString.Replace("-", "")
                            ' j4 begins at 0, but the empty PrevSubI forces a real lookup before
                            ' it is used.
                            If PrevSubI <> SubIStr Then j4 = Temps.GetNodeIndex(SubIStr)
                            ' The fast path starts from k5 = 0 in this pass, whatever slice is
                            ' being read.
                            If ((k5 + 1) <> Temps.NoNodes AndAlso SubJIstr = Temps.GetNodeStr(k5 + 1)) Then
                                k5 += 1
                            Else
                                k5 = Temps.GetNodeIndex(SubJIstr)
                            End If
                            If j4 = -1 Or k5 = -1 Then PrevSubI = ""
                            If (((j4 <> -1) And (k5 <> -1))) Then
                                If PrevSubI <> SubIStr Then
                                    If NSubIndex(j4) = -1 Then
                                        indexisub = Common.BinarySearch(SubIStr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                        If indexisub <> -1 Then
                                            isubgroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(indexisub))
                                        Else
                                            isubgroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                        End If
                                        NSubIndex(j4) = isubgroup
                                    Else
                                        isubgroup = NSubIndex(j4)
                                    End If
                                    PrevSubI = SubIStr
                                End If
                                If NSubIndex(k5) = -1 Then
                                    indexjsub = Common.BinarySearch(SubJIstr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                    If indexjsub <> -1 Then
                                        jsubgroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(indexjsub))
                                    Else
                                        jsubgroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    NSubIndex(k5) = jsubgroup
                                Else
                                    jsubgroup = NSubIndex(k5)
                                End If

                                ' Same-group conductors are skipped before any conductor lookup,
                                ' so a missing conductor between two nodes of one group raises no
                                ' message.
                                If isubgroup <> jsubgroup Then
                                    IJSub = Conds.GetNodeIndex(.Submodel.Trim & Math.Abs(.CondNo))
                                    If IJSub = -1 Then IJSub = Conds.GetNodeIndex(.Submodel.Trim & .CondNo)
                                    If IJSub = -1 Then
                                        ' Continue For skips to the next conductor in the B slice.
                                        MsgBox("Conductor: " & .Submodel.Trim & .CondNo & " not found...")
                                        Continue For
                                    End If
                                    TimeStepNo = 0
                                    For Tloop As Integer = 0 To Temps.NoTimesteps - 1
                                        If Temps.OutputTimeStepsBool(Tloop) Then

                                            ' The node data column is the output-step counter, as
                                            ' in A.
                                            TempI = CSng(Temps.GetDataPoint(j4, TimeStepNo).ToString)
                                            TempJ = CSng(Temps.GetDataPoint(k5, TimeStepNo).ToString)
                                            ' Past the last conductance step, column 0 is used, as
                                            ' in A.
                                            If TimeStepNo >= Conds.NoTimesteps Then
                                                CondValue = Conds.GetDataPoint(IJSub, 0)
                                            Else
                                                CondValue = Conds.GetDataPoint(IJSub, TimeStepNo)
                                            End If
                                            ' Only Sub3SubmodelGroupHeatFlowsB is written in this
                                            ' pass.
                                            If .CondType = "L" Then
                                                HeatFlowI = -CondValue * (TempI - TempJ)
                                                If Not iNode Then Sub3SubmodelGroupHeatFlowsB(0, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                If Not iNode Then Sub3SubmodelGroupHeatFlowsB(1, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                If Not jNode Then Sub3SubmodelGroupHeatFlowsB(0, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                If Not jNode Then Sub3SubmodelGroupHeatFlowsB(1, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            ElseIf .CondType = "R" Then
                                                If (iNode Or jNode) And TimeStepNo = 0 Then
                                                    MsgBox("Error Processing one-way conductors")
                                                End If
                                                HeatFlowI = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                                Sub3SubmodelGroupHeatFlowsB(2, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsB(3, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                Sub3SubmodelGroupHeatFlowsB(2, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsB(3, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            ElseIf .CondType = "Rk" Then
                                                If (iNode Or jNode) And TimeStepNo = 0 Then
                                                    MsgBox("Error Processing one-way conductors")
                                                End If
                                                HeatFlowI = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                                Sub3SubmodelGroupHeatFlowsB(4, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsB(5, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                Sub3SubmodelGroupHeatFlowsB(4, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsB(5, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            End If
                                            TimeStepNo += 1
                                        End If
                                    Next Tloop
                                End If
                            End If
                        End With
                    Next i3
                End If
                ' The B flag is set on the normal path; the handler below sets it on the error
                ' path.
                SubmodelBofJDone = True
                Exit Sub
errhandler:
                ' Reports the error and stops the B loop; partial sums in the B array are kept.
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsBofJ" & Err.Description)
                SubmodelBofJDone = True
            End Sub
            ''' <summary>
            ''' Same work as the A pass for the third tenth of the conductors, writing only
            ''' Sub3SubmodelGroupHeatFlowsC.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsCofJ()
                ' Locals are the same as in the A pass and start fresh for this pass.
                Dim PrevSubI As String = "", SubIStr As String = "", SubJIstr As String = "", TimeStepNo As Integer = 0, TempI, TempJ, CondValue As Single, HeatFlowI As Single
                Dim indexisub, IJSub, indexjsub As Integer, isubgroup, jsubgroup As Integer
                Dim NSubIndex() As Integer
                Dim i3, j4, k5 As Integer
                ' Like B, this sets the shared progress back to 0; a C pass that starts after A
                ' has advanced it drops the value back to 0.
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' Any error jumps to the handler below, which shows the message and still sets
                ' SubmodelCofJDone.
                On Error GoTo errhandler
                ' This is a separate per-pass cache, rebuilt for the C slice.
                ReDim NSubIndex(Temps.NoNodes)
                For i3 = 0 To Temps.NoNodes
                    NSubIndex(i3) = -1
                Next i3

                ' A missing network leaves the C array untouched but still sets the C done flag.
                If Not IsNothing(TMMNetwork) Then

                    ' Third tenth of the conductor list, starting one past the end of the B slice.
                    ' With Count = 101 this is 21 to 30.
                    For i3 = CInt(CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 2) + 1) To CInt(((TMMNetwork.tmmConductors.Count - 1) / 10 * 3))
                        ' With Count = 106, (Count-1)/10 is 10.5. CInt and CLng both round to
                        ' even, so A ends at 10, B runs 11 to 21 and C runs 22 to 32. The matching
                        ' rounding is why the slices do not overlap.
                        With TMMNetwork.tmmConductors(i3)
                            Dim iNode As Boolean = False
                            Dim jNode As Boolean = False
                            If (.NodeI < 0) Then
                                iNode = True
                            ElseIf (.NodeJ < 0) Then
                                jNode = True
                            End If
                            SubIStr = .SubmodelI.Trim & .NodeI.ToString.Replace("-", "")
                            SubJIstr = .SubmodelJ.Trim & (.NodeJ).ToString.Replace("-", "")
                            If PrevSubI <> SubIStr Then j4 = Temps.GetNodeIndex(SubIStr)
                            ' Sequential J keys step k5 by one, avoiding a search.
                            If ((k5 + 1) <> Temps.NoNodes AndAlso SubJIstr = Temps.GetNodeStr(k5 + 1)) Then
                                k5 += 1
                            Else
                                k5 = Temps.GetNodeIndex(SubJIstr)
                            End If
                            If j4 = -1 Or k5 = -1 Then PrevSubI = ""
                            If (((j4 <> -1) And (k5 <> -1))) Then
                                If PrevSubI <> SubIStr Then
                                    If NSubIndex(j4) = -1 Then
                                        indexisub = Common.BinarySearch(SubIStr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                        If indexisub <> -1 Then
                                            isubgroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(indexisub))
                                        Else
                                            isubgroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                        End If
                                        NSubIndex(j4) = isubgroup
                                    Else
                                        isubgroup = NSubIndex(j4)
                                    End If
                                    PrevSubI = SubIStr
                                End If
                                ' The J group is cached per node index, so it is found once per
                                ' node in this pass.
                                If NSubIndex(k5) = -1 Then
                                    indexjsub = Common.BinarySearch(SubJIstr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                    If indexjsub <> -1 Then
                                        jsubgroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(indexjsub))
                                    Else
                                        jsubgroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    NSubIndex(k5) = jsubgroup
                                Else
                                    jsubgroup = NSubIndex(k5)
                                End If

                                ' Only conductors between different groups reach the conductor
                                ' lookup and the time loop.
                                If isubgroup <> jsubgroup Then
                                    IJSub = Conds.GetNodeIndex(.Submodel.Trim & Math.Abs(.CondNo))
                                    If IJSub = -1 Then IJSub = Conds.GetNodeIndex(.Submodel.Trim & .CondNo)
                                    If IJSub = -1 Then
                                        MsgBox("Conductor: " & .Submodel.Trim & .CondNo & " not found...")
                                        ' Continue For skips to the next conductor in the C slice.
                                        Continue For
                                    End If
                                    ' Each conductor writes from output column 0 onward.
                                    TimeStepNo = 0
                                    For Tloop As Integer = 0 To Temps.NoTimesteps - 1
                                        If Temps.OutputTimeStepsBool(Tloop) Then

                                            ' The node data column is the output-step counter, not
                                            ' the raw step.
                                            TempI = CSng(Temps.GetDataPoint(j4, TimeStepNo).ToString)
                                            TempJ = CSng(Temps.GetDataPoint(k5, TimeStepNo).ToString)
                                            If TimeStepNo >= Conds.NoTimesteps Then
                                                CondValue = Conds.GetDataPoint(IJSub, 0)
                                            Else
                                                CondValue = Conds.GetDataPoint(IJSub, TimeStepNo)
                                            End If
                                            ' Only Sub3SubmodelGroupHeatFlowsC is written in this
                                            ' pass, so A, B and C can be summed afterwards without
                                            ' double counting.
                                            If .CondType = "L" Then
                                                HeatFlowI = -CondValue * (TempI - TempJ)
                                                If Not iNode Then Sub3SubmodelGroupHeatFlowsC(0, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                If Not iNode Then Sub3SubmodelGroupHeatFlowsC(1, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                If Not jNode Then Sub3SubmodelGroupHeatFlowsC(0, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                If Not jNode Then Sub3SubmodelGroupHeatFlowsC(1, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            ElseIf .CondType = "R" Then
                                                ' As in the other passes, a one-way radiation
                                                ' conductor only raises a message on the first
                                                ' output step and is still summed both ways.
                                                If (iNode Or jNode) And TimeStepNo = 0 Then
                                                    MsgBox("Error Processing one-way conductors")
                                                End If
                                                HeatFlowI = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                                Sub3SubmodelGroupHeatFlowsC(2, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsC(3, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                Sub3SubmodelGroupHeatFlowsC(2, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsC(3, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            ElseIf .CondType = "Rk" Then
                                                If (iNode Or jNode) And TimeStepNo = 0 Then
                                                    MsgBox("Error Processing one-way conductors")
                                                End If
                                                HeatFlowI = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                                ' C's "Rk" sums go to slots 4 and 5, matching A and
                                                ' B, so the three arrays line up slot by slot.
                                                Sub3SubmodelGroupHeatFlowsC(4, TimeStepNo, isubgroup, jsubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsC(5, TimeStepNo, isubgroup, jsubgroup) += HeatFlowI
                                                Sub3SubmodelGroupHeatFlowsC(4, TimeStepNo, jsubgroup, isubgroup) += CondValue
                                                Sub3SubmodelGroupHeatFlowsC(5, TimeStepNo, jsubgroup, isubgroup) -= HeatFlowI
                                            End If
                                            TimeStepNo += 1
                                        End If
                                    Next Tloop
                                End If
                            End If
                        End With
                    Next i3
                End If
                ' The C flag is set on the normal path; the handler below sets it on the error
                ' path.
                SubmodelCofJDone = True
                Exit Sub
errhandler:
                ' Reports the error and stops the C loop; the C array keeps whatever was added
                ' before the failure.
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsCofJ" & Err.Description)
                SubmodelCofJDone = True
            End Sub
        End Class
    End Class
End Class
End Namespace
