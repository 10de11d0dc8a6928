' Combines conductor-level results into heat flow totals between groups of nodes, and turns
' per-step group totals into averages over the selected output steps. MakeSubmodelHeatFlowsJofJ
' walks a range of conductors of the thermal network. It resolves each end node to a row of the
' node temperature set and to a group ID. For pairs in different groups, it adds conductance and
' heat flow per selected output step into Sub3SubmodelGroupHeatFlowsJ, split by conductor type,
' and then sets SubmodelJofJDone. MakeAverageSubmodelHeatFlows fills the extra time column at
' index NoTimesteps of the Major, Minor, Sub, Sub2 and Sub3 group heat flow arrays with the mean
' over the selected steps, and does not read the J array. Both methods depend on Temps.NoTimesteps
' and Temps.OutputTimeStepsBool being loaded first.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO.Compression
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Region "Subclasses..."
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap

#Region "Variables..."
#End Region

#Region "Types..."
#Region "Submodel Subgroup Variables..."
#End Region
#End Region

#Region "Methods..."
            ''' <summary>
            ''' Accumulates, for each pair of node groups and each selected output step, the summed
            ''' conductance and heat flow of the conductors joining them. The result array has six
            ''' rows: 0 and 1 for type "L", 2 and 3 for "R", and 4 and 5 for "Rk". Even rows hold
            ''' conductance and odd rows hold heat flow. The last two indexes are the from-group and
            ''' to-group IDs. Values are added with += and -=, so whatever the array holds on entry
            ''' is added to, not replaced.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsJofJ()
                'Creates J of J Heat Flows by Combining Submodel Heat Flows...
                PercentCompleteSubmodel = 0
                ' Logging is skipped when no log stream is open; the flush writes the line out at
                ' once.
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Submodel HeatFlows")
                    coverGlobals.CoverLogStream.Flush()
                End If
                ' Any runtime error from here on jumps to Err_Renamed, which reports it and still
                ' sets SubmodelJofJDone.
                On Error GoTo Err_Renamed

                Dim i, j, k As Integer
                Dim Cond, TempI, TempJ, HeatFlow As Single
                Dim CondTypes() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim JnodeSubID, FnodeSubID, JnodeSubIndex, FnodeSubIndex, JnodeIndex, FnodeIndex As Integer
                Dim OutputStepIndex As Integer = 0
                Dim LastFnodestr As String = ""
                Dim FnodeStr As String = ""
                Dim JnodeStr As String = ""
                ' Cache of group IDs per row of the node temperature set, indexed 0 to NoNodes; -1
                ' means the row's group has not been resolved yet. Each row's group is therefore
                ' searched for at most once per call.
                Dim FinalJnodeSubGroup(Temps.NoNodes) As Integer

                'Initialize FinalSubmodelGroup Array...
                For i = 0 To Temps.NoNodes
                    FinalJnodeSubGroup(i) = -1
                Next i

                ' Without a network nothing is accumulated, but SubmodelJofJDone is still set
                ' below.
                If Not IsNothing(TMMNetwork) Then
                    ' The bounds cover only the last tenth of the conductor indexes. With Count =
                    ' 101 the range is CLng(90) + 1 = 91 to CLng(100) = 100. With Count = 21 it is
                    ' 19 to 20, and with Count = 1 it is 1 to 0, so no conductor is visited. CLng
                    ' rounds quotients that are not whole; Count = 12 gives CLng(9.9) + 1 = 11 to
                    ' 11.
                    For i = CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 9) + 1 To CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 10)
                        ' Now dealing with next conductor...
                        Dim Conductor As ThermalModel.tmmConductorsCollection.tmmConductor = TMMNetwork.tmmConductors.Item(i)
                        ' A negative node number marks a one-way conductor. NodeI is tested first,
                        ' so when both numbers are negative only ONE_WAY_FROM is set.
                        Dim ONE_WAY_FROM As Boolean = False
                        Dim ONE_WAY_TO As Boolean = False
                        If Conductor.NodeI < 0 Then
                            ONE_WAY_FROM = True
                        ElseIf Conductor.NodeJ < 0 Then
                            ONE_WAY_TO = True
                        End If
                        'Initialize Node strings in case not all are populated for each conductor.  Needed when calling GetNodeIndex method...
                        FnodeStr = Conductor.SubmodelI.Trim & Conductor.NodeI.ToString.Replace("-", "")
                        JnodeStr = Conductor.SubmodelJ.Trim & Conductor.NodeJ.ToString.Replace("-", "")

                        ' LastFnodestr remembers the previous conductor's from-node, so
                        ' consecutive conductors with the same from-node skip both this lookup and
                        ' the group resolution below. Clearing it forces the group block to run,
                        ' and that block sets it back only when both nodes were found.
                        If LastFnodestr <> FnodeStr Then
                            FnodeIndex = Temps.GetNodeIndex(FnodeStr)
                            LastFnodestr = ""
                        End If
                        'Next check to see if next J node index may be the next index position to start...
                        If JnodeIndex + 1 <> Temps.NoNodes Then
                            If JnodeStr = Temps.GetNodeStr(JnodeIndex + 1) Then
                                JnodeIndex = JnodeIndex + 1
                            Else
                                JnodeIndex = Temps.GetNodeIndex(JnodeStr)
                            End If
                        Else
                            JnodeIndex = Temps.GetNodeIndex(JnodeStr)
                        End If

                        ' A conductor with either end node absent from the temperature set (-1)
                        ' contributes nothing at any time step.
                        If FnodeIndex <> -1 And JnodeIndex <> -1 Then
                            'Only process submodel heat flows for nodes that are not the same submodel and if we found nodes present in shell temperature input array...
                            If LastFnodestr <> FnodeStr Then
                                ' A binary search for the key in NodeSubmodelGroupNames gives a
                                ' position. NodeSubmodelGroupIndexes maps that position to a
                                ' column of NodeSubmodelGroupAssignments, and row 4 of that column
                                ' is the group ID. The ID indexes the last two dimensions of
                                ' Sub3SubmodelGroupHeatFlowsJ.
                                If FinalJnodeSubGroup(FnodeIndex) = -1 Then
                                    'Must find FnodeSubID...
                                    FnodeSubIndex = Common.BinarySearch(FnodeStr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                    If FnodeSubIndex <> -1 Then
                                        FnodeSubID = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(FnodeSubIndex))
                                    Else
                                        ' A key not found in the names goes to the last index of
                                        ' Sub3SubmodelGroupNames, so all unassigned nodes share
                                        ' that one group.
                                        FnodeSubID = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    FinalJnodeSubGroup(FnodeIndex) = FnodeSubID
                                Else
                                    FnodeSubID = FinalJnodeSubGroup(FnodeIndex)
                                End If
                                ' Set only on this found path, so a from-node whose index lookup
                                ' failed is looked up again for the next conductor.
                                LastFnodestr = FnodeStr
                            End If
                            ' The to-node is resolved like the from-node but without the
                            ' LastFnodestr shortcut; only the per-row cache spares repeat
                            ' searches.
                            If FinalJnodeSubGroup(JnodeIndex) = -1 Then
                                'Must find JnodeSubID...
                                JnodeSubIndex = Common.BinarySearch(JnodeStr, NodeSubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)
                                If JnodeSubIndex <> -1 Then
                                    JnodeSubID = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(JnodeSubIndex))
                                Else
                                    'Make unknown group...
                                    JnodeSubID = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                FinalJnodeSubGroup(JnodeIndex) = JnodeSubID
                            Else
                                JnodeSubID = FinalJnodeSubGroup(JnodeIndex)
                            End If

                            ' Conductors inside one group add nothing, so every filled cell has
                            ' different from-group and to-group IDs.
                            If FnodeSubID <> JnodeSubID Then 'Only perform heat flow calc when the nodes are in different submodels...
                                ' Find the conductance first...
                                k = Conds.GetNodeIndex(Conductor.Submodel.Trim & Math.Abs(Conductor.CondNo))
                                If k = -1 Then
                                    k = Conds.GetNodeIndex(Conductor.Submodel.Trim & Conductor.CondNo)
                                End If
                                ' A missing conductance shows a modal message, once per missing
                                ' conductor, and the pass waits until the user closes it.
                                If k = -1 Then
                                    MsgBox("Conductor: " & Conductor.Submodel.Trim & Conductor.CondNo & " not found...")
                                    ' Continue For here continues the conductor loop, so Conductor
                                    ' = Nothing is not reached for this conductor.
                                    Continue For
                                End If
                                'Now initiate loop through time...
                                OutputStepIndex = 0
                                ' OutputStepIndex counts only selected output steps and is the time
                                ' column used for Temps, Conds and the result array, so the data
                                ' sets are read as holding the selected steps packed together. With
                                ' selections {True, False, True}, step j = 2 uses column 1.
                                ' OutputStepIndex restarts at 0 for each conductor.
                                For j = 0 To Temps.NoTimesteps - 1
                                    ' Unselected steps are skipped without advancing
                                    ' OutputStepIndex.
                                    If Not Temps.OutputTimeStepsBool(j) Then Continue For
                                    ' The node temperatures are converted to Single through their
                                    ' string form.
                                    TempI = CSng(Temps.GetDataPoint(FnodeIndex, OutputStepIndex).ToString) 'User node being investigated.
                                    TempJ = CSng(Temps.GetDataPoint(JnodeIndex, OutputStepIndex).ToString) 'Available node (present in input arrays)...

                                    ' The time column OutputStepIndex is compared with the
                                    ' conductance set's step count. From that count on, column 0 is
                                    ' used as a constant value.
                                    If OutputStepIndex >= Conds.NoTimesteps Then
                                        Cond = Conds.GetDataPoint(k, 0) 'Cond time varying - use element value if extends beyond last time step...
                                    Else
                                        Cond = Conds.GetDataPoint(k, OutputStepIndex)
                                    End If

                                    ' Linear link: HeatFlow = -Cond * (TempI - TempJ). With Cond
                                    ' 2, TempI 30 and TempJ 20 this gives -20 in cell (F, J) and
                                    ' +20 in cell (J, F), so heat flow rows are antisymmetric and
                                    ' conductance rows symmetric. A CondType other than "L", "R"
                                    ' or "Rk" adds nothing but still advances the step.
                                    If Conductor.CondType = "L" Then
                                        HeatFlow = -Cond * (TempI - TempJ)
                                        ' ONE_WAY_FROM leaves cell (F, J) untouched and ONE_WAY_TO
                                        ' leaves cell (J, F) untouched, so a one-way link only
                                        ' writes one side.
                                        If Not ONE_WAY_FROM Then
                                            Sub3SubmodelGroupHeatFlowsJ(0, OutputStepIndex, FnodeSubID, JnodeSubID) += Cond
                                        End If
                                        If Not ONE_WAY_FROM Then
                                            Sub3SubmodelGroupHeatFlowsJ(1, OutputStepIndex, FnodeSubID, JnodeSubID) += HeatFlow
                                        End If
                                        If Not ONE_WAY_TO Then
                                            Sub3SubmodelGroupHeatFlowsJ(0, OutputStepIndex, JnodeSubID, FnodeSubID) += Cond
                                        End If
                                        If Not ONE_WAY_TO Then
                                            Sub3SubmodelGroupHeatFlowsJ(1, OutputStepIndex, JnodeSubID, FnodeSubID) -= HeatFlow
                                        End If
                                    ElseIf Conductor.CondType = "R" Then
                                        ' Radiant links ignore the one-way flags and write both
                                        ' cells. For a one-way conductor, the message shows once
                                        ' per conductor, at the first selected step.
                                        If (ONE_WAY_FROM Or ONE_WAY_TO) And OutputStepIndex = 0 Then MsgBox("Error Processing one-way conductors")
                                        'Radiant Link
                                        HeatFlow = -Cond * coverGlobals.SigmaVal * ((TempI + coverGlobals.Toffset) ^ 4 - (TempJ + coverGlobals.Toffset) ^ 4)
                                        ' Rows 2 and 3 receive conductance and heat flow in both
                                        ' directions, with the same symmetric and antisymmetric
                                        ' pattern as rows 0 and 1.
                                        Sub3SubmodelGroupHeatFlowsJ(2, OutputStepIndex, FnodeSubID, JnodeSubID) += Cond
                                        Sub3SubmodelGroupHeatFlowsJ(3, OutputStepIndex, FnodeSubID, JnodeSubID) += HeatFlow
                                        Sub3SubmodelGroupHeatFlowsJ(2, OutputStepIndex, JnodeSubID, FnodeSubID) += Cond
                                        Sub3SubmodelGroupHeatFlowsJ(3, OutputStepIndex, JnodeSubID, FnodeSubID) -= HeatFlow
                                    ElseIf Conductor.CondType = "Rk" Then
                                        ' "Rk" uses the same formula and checks as "R" but is kept
                                        ' apart in rows 4 and 5.
                                        If (ONE_WAY_FROM Or ONE_WAY_TO) And OutputStepIndex = 0 Then MsgBox("Error Processing one-way conductors")
                                        'Radiant Link
                                        HeatFlow = -Cond * coverGlobals.SigmaVal * ((TempI + coverGlobals.Toffset) ^ 4 - (TempJ + coverGlobals.Toffset) ^ 4)
                                        Sub3SubmodelGroupHeatFlowsJ(4, OutputStepIndex, FnodeSubID, JnodeSubID) += Cond
                                        Sub3SubmodelGroupHeatFlowsJ(5, OutputStepIndex, FnodeSubID, JnodeSubID) += HeatFlow
                                        Sub3SubmodelGroupHeatFlowsJ(4, OutputStepIndex, JnodeSubID, FnodeSubID) += Cond
                                        Sub3SubmodelGroupHeatFlowsJ(5, OutputStepIndex, JnodeSubID, FnodeSubID) -= HeatFlow
                                    End If
                                    ' ................................................ finished this element/timestep
                                    OutputStepIndex = OutputStepIndex + 1
                                Next j
                            End If
                        End If
                        ' Releases the reference before the next conductor is fetched.
                        Conductor = Nothing
                    Next i
                End If
                ' Set on normal completion; the error path below sets it as well, so the flag
                ' reads the same either way.
                coverGlobals.SubmodelJofJDone = True
                Exit Sub
' Reached through On Error from anywhere after that statement; totals added before the error stay
' in the array.
Err_Renamed:
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsJofJ" & Err.Description)
                coverGlobals.SubmodelJofJDone = True
            End Sub

            ''' <summary>
            ''' Fills the average slot, time index NoTimesteps, of each of the five group-level heat
            ''' flow arrays with the mean of the selected steps, for every row 0 to 5 and every
            ''' group pair. The time dimension of each array must reach index NoTimesteps. Only
            ''' MajorSubmodelGroupHeatFlows is tested for Nothing; the other four are used directly.
            ''' </summary>
            Public Sub MakeAverageSubmodelHeatFlows()
                If IsNothing(MajorSubmodelGroupHeatFlows) Then Exit Sub
                ' The selection flags must hold the NoTimesteps steps and the average slot, as the
                ' .cvr reader sizes them (the group average tests the same), otherwise nothing is
                ' averaged.
                If Temps.OutputTimeStepsBool.GetUpperBound(0) <> Temps.NoTimesteps Then Exit Sub
                ' i and d walk the two group dimensions of a cell, and f walks the time steps.
                Dim i, d, f As Integer
                Dim AvgN As Integer = 0
                'HEAT FLOW-------------------------------------------------
                'Convert Heat flow totals to averages for cell entries by dividing by Number of time steps being averaged...
                'Major Groups...
                For i = 0 To MajorSubmodelGroupHeatFlows.GetUpperBound(2)

                    ' Each (i, d) pair is averaged on its own; rows 0 to 5 are handled together in
                    ' the same pass.
                    For d = 0 To MajorSubmodelGroupHeatFlows.GetUpperBound(3)
                        AvgN = 0
                        ' The average slot is zeroed first, so a repeated call sums the steps
                        ' afresh instead of adding onto the previous average.
                        MajorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = 0
                        MajorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = 0
                        MajorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = 0
                        MajorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = 0
                        MajorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = 0
                        MajorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = 0
                        ' Here the time column is the raw step index f, unlike the packed
                        ' OutputStepIndex column in MakeSubmodelHeatFlowsJofJ. Example: values 4
                        ' at step 0 and 8 at step 2, with step 1 unselected, give an average of 6.
                        For f = 0 To Temps.NoTimesteps - 1
                            If Not Temps.OutputTimeStepsBool(f) Then Continue For
                            ' AvgN counts only selected steps and is the divisor below. It depends
                            ' only on the flags, so it comes out the same for every cell.
                            AvgN = AvgN + 1
                            MajorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) + MajorSubmodelGroupHeatFlows(0, f, i, d)
                            MajorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) + MajorSubmodelGroupHeatFlows(1, f, i, d)
                            MajorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) + MajorSubmodelGroupHeatFlows(2, f, i, d)
                            MajorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) + MajorSubmodelGroupHeatFlows(3, f, i, d)
                            MajorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) + MajorSubmodelGroupHeatFlows(4, f, i, d)
                            MajorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) + MajorSubmodelGroupHeatFlows(5, f, i, d)
                        Next f
                        ' With no step selected, AvgN stays 0 and the slot keeps the zero written
                        ' above instead of being divided.
                        If AvgN <> 0 Then
                            MajorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) / AvgN
                            MajorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) / AvgN
                            MajorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) / AvgN
                            MajorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) / AvgN
                            MajorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) / AvgN
                            MajorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = MajorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) / AvgN
                        End If
                    Next d
                Next i

                'Minor Groups...
                For i = 0 To MinorSubmodelGroupHeatFlows.GetUpperBound(2)
                    ' Minor groups go through the same zero, sum and divide steps as the major
                    ' groups, over the array's own group bounds.
                    For d = 0 To MinorSubmodelGroupHeatFlows.GetUpperBound(3)
                        AvgN = 0
                        MinorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = 0
                        MinorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = 0
                        MinorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = 0
                        MinorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = 0
                        MinorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = 0
                        MinorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = 0
                        ' The same selected steps are summed as for the major groups, so all
                        ' levels average over an identical set of steps.
                        For f = 0 To Temps.NoTimesteps - 1
                            If Not Temps.OutputTimeStepsBool(f) Then Continue For
                            AvgN = AvgN + 1
                            MinorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) + MinorSubmodelGroupHeatFlows(0, f, i, d)
                            MinorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) + MinorSubmodelGroupHeatFlows(1, f, i, d)
                            MinorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) + MinorSubmodelGroupHeatFlows(2, f, i, d)
                            MinorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) + MinorSubmodelGroupHeatFlows(3, f, i, d)
                            MinorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) + MinorSubmodelGroupHeatFlows(4, f, i, d)
                            MinorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) + MinorSubmodelGroupHeatFlows(5, f, i, d)
                        Next f
                        If AvgN <> 0 Then
                            MinorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) / AvgN
                            MinorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) / AvgN
                            MinorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) / AvgN
                            MinorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) / AvgN
                            MinorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) / AvgN
                            MinorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = MinorSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) / AvgN
                        End If
                    Next d
                Next i

                'Sub Groups...
                For i = 0 To SubSubmodelGroupHeatFlows.GetUpperBound(2)
                    ' Sub groups use the same steps; their group bounds come from this array, not
                    ' from the major array.
                    For d = 0 To SubSubmodelGroupHeatFlows.GetUpperBound(3)
                        AvgN = 0
                        SubSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = 0
                        SubSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = 0
                        SubSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = 0
                        SubSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = 0
                        SubSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = 0
                        SubSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = 0
                        For f = 0 To Temps.NoTimesteps - 1
                            If Not Temps.OutputTimeStepsBool(f) Then Continue For
                            AvgN = AvgN + 1
                            SubSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) + SubSubmodelGroupHeatFlows(0, f, i, d)
                            SubSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) + SubSubmodelGroupHeatFlows(1, f, i, d)
                            SubSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) + SubSubmodelGroupHeatFlows(2, f, i, d)
                            SubSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) + SubSubmodelGroupHeatFlows(3, f, i, d)
                            SubSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) + SubSubmodelGroupHeatFlows(4, f, i, d)
                            SubSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) + SubSubmodelGroupHeatFlows(5, f, i, d)
                        Next f
                        If AvgN <> 0 Then
                            SubSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) / AvgN
                            SubSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) / AvgN
                            SubSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) / AvgN
                            SubSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) / AvgN
                            SubSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) / AvgN
                            SubSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = SubSubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) / AvgN
                        End If
                    Next d
                Next i

                'Sub2 Groups...
                For i = 0 To Sub2SubmodelGroupHeatFlows.GetUpperBound(2)
                    ' Sub2 groups use the same steps over their own group bounds.
                    For d = 0 To Sub2SubmodelGroupHeatFlows.GetUpperBound(3)
                        AvgN = 0
                        Sub2SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = 0
                        Sub2SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = 0
                        Sub2SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = 0
                        Sub2SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = 0
                        Sub2SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = 0
                        Sub2SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = 0
                        For f = 0 To Temps.NoTimesteps - 1
                            If Not Temps.OutputTimeStepsBool(f) Then Continue For
                            AvgN = AvgN + 1
                            Sub2SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) + Sub2SubmodelGroupHeatFlows(0, f, i, d)
                            Sub2SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) + Sub2SubmodelGroupHeatFlows(1, f, i, d)
                            Sub2SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) + Sub2SubmodelGroupHeatFlows(2, f, i, d)
                            Sub2SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) + Sub2SubmodelGroupHeatFlows(3, f, i, d)
                            Sub2SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) + Sub2SubmodelGroupHeatFlows(4, f, i, d)
                            Sub2SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) + Sub2SubmodelGroupHeatFlows(5, f, i, d)
                        Next f
                        If AvgN <> 0 Then
                            Sub2SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) / AvgN
                            Sub2SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) / AvgN
                            Sub2SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) / AvgN
                            Sub2SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) / AvgN
                            Sub2SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) / AvgN
                            Sub2SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = Sub2SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) / AvgN
                        End If
                    Next d
                Next i

                'Sub3 Groups...
                For i = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(2)
                    ' This Sub3 array is separate from Sub3SubmodelGroupHeatFlowsJ, which
                    ' MakeSubmodelHeatFlowsJofJ fills and which is not averaged here.
                    For d = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(3)
                        AvgN = 0
                        Sub3SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = 0
                        Sub3SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = 0
                        Sub3SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = 0
                        Sub3SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = 0
                        Sub3SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = 0
                        Sub3SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = 0
                        For f = 0 To Temps.NoTimesteps - 1
                            If Not Temps.OutputTimeStepsBool(f) Then Continue For
                            AvgN = AvgN + 1
                            Sub3SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) + Sub3SubmodelGroupHeatFlows(0, f, i, d)
                            Sub3SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) + Sub3SubmodelGroupHeatFlows(1, f, i, d)
                            Sub3SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) + Sub3SubmodelGroupHeatFlows(2, f, i, d)
                            Sub3SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) + Sub3SubmodelGroupHeatFlows(3, f, i, d)
                            Sub3SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) + Sub3SubmodelGroupHeatFlows(4, f, i, d)
                            Sub3SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) + Sub3SubmodelGroupHeatFlows(5, f, i, d)
                        Next f
                        ' As at every level, cells are divided only when at least one step was
                        ' selected.
                        If AvgN <> 0 Then
                            Sub3SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(0, Temps.NoTimesteps, i, d) / AvgN
                            Sub3SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(1, Temps.NoTimesteps, i, d) / AvgN
                            Sub3SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(2, Temps.NoTimesteps, i, d) / AvgN
                            Sub3SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(3, Temps.NoTimesteps, i, d) / AvgN
                            Sub3SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(4, Temps.NoTimesteps, i, d) / AvgN
                            Sub3SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) = Sub3SubmodelGroupHeatFlows(5, Temps.NoTimesteps, i, d) / AvgN
                        End If
                    Next d
                Next i

            End Sub

#End Region
        End Class

    End Class

#End Region

End Class
End Namespace
