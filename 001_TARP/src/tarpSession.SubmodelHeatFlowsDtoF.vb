Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Class tarpBinaryHeatMapCollection
        Inherits CollectionBase
        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Sums conductance and heat flow across group boundaries for the fourth tenth of
            ''' tmmConductors into Sub3SubmodelGroupHeatFlowsD. It writes only the D array, so it
            ''' never adds into cells that E or F fill. The array must already span rows 0 to 5,
            ''' every output step, and every group index including the last.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsDofJ()
                'This function takes Submodel HeatFlows and puts them into the correct Sub3HeatFlows locations
                Dim TableDefinitions() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' Any runtime error below jumps to L0, and the remaining conductors in this slice
                ' are not processed.
                On Error GoTo L0
                Dim Index As Int32
                Dim k As Int32
                Dim ConductorHF As Single
                Dim ConductorValue As Single
                Dim Qi As Single
                Dim Qj As Single
                Dim ts As Int32
                Dim NodeKeyI As String = ""
                Dim NodeKeyJ As String = ""
                Dim I As Int32
                Dim J As Int32
                Dim CN As Int32
                Dim IGroup As Int32
                Dim JGroup As Int32
                Dim Insubmodel As String = ""

                Dim BinaryLocationI As Integer
                Dim BinaryLocationJ As Integer

                ' Holds one slot per node index, 0 to NoNodes; -1 means that node's group is not
                ' resolved yet. The cache is local, so D, E and F each resolve groups on their
                ' own.
                Dim InPlace(Temps.NoNodes) As Integer
                'set all inplaces to -1, or not found in the lookup
                For Index = 0 To Temps.NoNodes
                    InPlace(Index) = -1
                Next

                If Not IsNothing(TMMNetwork) Then
                    ' Covers conductors from just past (Count - 1) * 3 / 10 to (Count - 1) * 4 /
                    ' 10, the fourth tenth of the list. The division gives a Double, and CLng
                    ' rounds it to nearest with halves going to even. With Count = 26, 2.5 * 3 =
                    ' 7.5 rounds to 8, so this loop runs 9 to 10. The E routine starts one past
                    ' this end using the same expression, so the slices meet with no overlap and
                    ' no gap.
                    For Index = CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 3) + 1 To CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 4)
                        Dim tmp = TMMNetwork.tmmConductors(Index)
                        'reset the end of conductor with a negative nodenumber on this pass

                        Dim Iends As Boolean = False
                        Dim Jends As Boolean = False
                        ' This is an ElseIf, so when NodeI is negative NodeJ is not checked; at
                        ' most one end is flagged per conductor.
                        If tmp.NodeI < 0 Then
                            Iends = True
                        ElseIf tmp.NodeJ < 0 Then
                            Jends = True
                        End If
                        ' The minus sign is dropped so a one-way end finds the same temperature
                        ' entry as the plain node. Submodel WALL with node -12 gives WALL12.
                        NodeKeyI = tmp.SubmodelI.Trim & tmp.NodeI.ToString.Replace("-", "")
                        NodeKeyJ = tmp.SubmodelJ.Trim & tmp.NodeJ.ToString.Replace("-", "")
                        'If we are changing Submodels, get new index
                        If Insubmodel <> NodeKeyI Then
                            I = Temps.GetNodeIndex(NodeKeyI)
                            Insubmodel = ""
                        End If
                        'Find the index of the Known locationJ if possible, right after the I node
                        If J + 1 <> Temps.NoNodes Then
                            ' This tries the node right after the previous J first, which matches
                            ' when conductors are listed in node order; otherwise it falls back to
                            ' a full lookup. J starts at 0, and a failed lookup leaves -1, so the
                            ' next guess tests index 0. The NoNodes check above keeps the guess
                            ' from asking for the name at index NoNodes.
                            If NodeKeyJ = Temps.GetNodeStr(J + 1) Then
                                J = J + 1
                            Else
                                J = Temps.GetNodeIndex(NodeKeyJ)
                            End If
                        Else
                            J = Temps.GetNodeIndex(NodeKeyJ)
                        End If
                        If I <> -1 And J <> -1 Then
                            'get the group (IGroup) of the individual NodeKeyI submodel/node
                            'Only once, faster
                            If Insubmodel <> NodeKeyI Then
                                If InPlace(I) = -1 Then
                                    BinaryLocationI = BinarySearch(NodeKeyI, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If BinaryLocationI <> -1 Then
                                        IGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(BinaryLocationI))
                                    Else
                                        ' A node whose name is not in NodeSubmodelGroupNames goes
                                        ' to the last entry of Sub3SubmodelGroupNames. That entry
                                        ' collects every unassigned node.
                                        IGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    InPlace(I) = IGroup
                                Else
                                    IGroup = InPlace(I)
                                End If
                                Insubmodel = NodeKeyI
                            End If
                            'get the group (JGroup) of the individual NodeKeyJ submodel/node
                            'Only twice, faster
                            If InPlace(J) = -1 Then
                                BinaryLocationJ = BinarySearch(NodeKeyJ, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If BinaryLocationJ <> -1 Then
                                    JGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(BinaryLocationJ))
                                Else
                                    JGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                InPlace(J) = JGroup
                            Else
                                JGroup = InPlace(J)
                            End If
                            'If the submodels are the same, we want to skip this or we will get differences.... since we will be adding and subtracting their own values
                            'and not cancelling out....
                            If IGroup <> JGroup Then
                                'Does not currently take into account surface effects.... may be a problem...
                                CN = Conds.GetNodeIndex(tmp.Submodel.Trim() & Math.Abs(tmp.CondNo))
                                ' The conductor name is tried first with the absolute number, then
                                ' with the signed one. If both fail, the message is shown and the
                                ' conductor is skipped.
                                If CN = -1 Then
                                    CN = Conds.GetNodeIndex(tmp.Submodel.Trim() & tmp.CondNo)
                                End If
                                If CN = -1 Then
                                    MsgBox("Conductor: " & tmp.Submodel.Trim() & tmp.CondNo & " not found...")
                                    Continue For
                                End If
                                'For each timestep (that is outputted to BLAST)
                                ts = 0
                                ' ts counts only the steps flagged in OutputTimeStepsBool, while k
                                ' counts every step. Data are read and stored at ts. With flags
                                ' True, False, True, k = 0 and k = 2 write ts 0 and ts 1. ts
                                ' restarts at 0 for each conductor.
                                For k = 0 To Temps.NoTimesteps - 1
                                    'For this Submodel get the Qji value at this timestep
                                    'and add to node assignments for this timestep
                                    'Only calculate Qij if outputting this timestep, same as BLAST
                                    If Temps.OutputTimeStepsBool(k) Then
                                        'Qi,= is just a place holder for when Qj is calculated at the same time
                                        Qi = Temps.GetDataPoint(I, ts).ToString()
                                        ' The temperatures pass through ToString and are converted
                                        ' back to Single by the late conversion that Option Strict
                                        ' Off allows.
                                        Qj = Temps.GetDataPoint(J, ts).ToString()
                                        ' This compares ts, the column read, with
                                        ' Conds.NoTimesteps. Once ts reaches it, column 0 is
                                        ' reused, so a conductor table with one step acts as a
                                        ' constant conductance. With NoTimesteps = 1, every ts
                                        ' reads column 0.
                                        If ts >= Conds.NoTimesteps Then
                                            ConductorValue = Conds.GetDataPoint(CN, 0)
                                        Else
                                            ConductorValue = Conds.GetDataPoint(CN, ts)
                                        End If
                                        If tmp.CondType = "L" Then
                                            'Note, the true direction does not matter for a 0,j conductor
                                            'but will  b a problem if there is more than 2 submodels....
                                            'gets complicated..... much easier to always do all potential nodes....
                                            ConductorHF = -ConductorValue * (Qi - Qj)
                                            ' ConductorHF equals G * (Tj - Ti). With G = 2, Ti =
                                            ' 300 and Tj = 290 it is -20: cell (IGroup, JGroup)
                                            ' gets -20 and cell (JGroup, IGroup) gets +20. A cell
                                            ' (A, B) grows when B is hotter than A, and each
                                            ' conductor adds opposite flows to the two mirrored
                                            ' cells. The end flagged by a negative node gets
                                            ' neither conductance nor flow; only the other side's
                                            ' cells change.
                                            If Not Iends Then
                                                Sub3SubmodelGroupHeatFlowsD(0, ts, IGroup, JGroup) += ConductorValue
                                            End If
                                            If Not Iends Then
                                                Sub3SubmodelGroupHeatFlowsD(1, ts, IGroup, JGroup) += ConductorHF
                                            End If
                                            If Not Jends Then
                                                Sub3SubmodelGroupHeatFlowsD(0, ts, JGroup, IGroup) += ConductorValue
                                            End If
                                            If Not Jends Then
                                                Sub3SubmodelGroupHeatFlowsD(1, ts, JGroup, IGroup) -= ConductorHF
                                            End If
                                        ElseIf tmp.CondType = "R" Then
                                            If (Iends Or Jends) And ts = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            'Adjust by the Ti/Tj, flow is still i to j
                                            ConductorHF = -ConductorValue * SigmaVal * (((Qi + Toffset) ^ 4) - ((Qj + Toffset) ^ 4))
                                            ' Unlike linear conductors, both mirrored cells are
                                            ' always updated here; a one-way end only raises the
                                            ' message above and does not skip the sums.
                                            Sub3SubmodelGroupHeatFlowsD(2, ts, IGroup, JGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsD(3, ts, IGroup, JGroup) += ConductorHF
                                            Sub3SubmodelGroupHeatFlowsD(2, ts, JGroup, IGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsD(3, ts, JGroup, IGroup) -= ConductorHF
                                        ElseIf tmp.CondType = "Rk" Then
                                            If (Iends Or Jends) And ts = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            'Adjust by the Ti/Tj, flow is still i to j
                                            'Also note does not take into account sink location..... meaningless for HeatMapping
                                            ConductorHF = -ConductorValue * SigmaVal * ((Qi + Toffset) ^ 4 - (Qj + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsD(4, ts, IGroup, JGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsD(5, ts, IGroup, JGroup) += ConductorHF
                                            Sub3SubmodelGroupHeatFlowsD(4, ts, JGroup, IGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsD(5, ts, JGroup, IGroup) -= ConductorHF
                                        End If
                                        ' This advances for every output step whatever CondType
                                        ' holds. A conductor of any other type adds nothing but
                                        ' still steps through the same ts values.
                                        ts += 1
                                    End If
                                Next
                            End If
                        End If
                        tmp = Nothing
                    Next
                End If
                SubmodelDofJDone = True
                Exit Sub
L0:
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsDofJ" & Err.Description)
                ' The flag is also set here, so it means the routine ended, not that it succeeded.
                ' Sums added before the error stay in Sub3SubmodelGroupHeatFlowsD.
                SubmodelDofJDone = True
            End Sub
            ''' <summary>
            ''' Same steps as MakeSubmodelHeatFlowsDofJ, for the fifth tenth of the conductors,
            ''' writing only Sub3SubmodelGroupHeatFlowsE.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsEofJ()
                'This function takes Submodel HeatFlows and puts them into the correct Sub3HeatFlows locations
                Dim TableDefinitions() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                On Error GoTo L0
                Dim Index As Int32
                Dim k As Int32
                Dim ConductorHF As Single
                Dim ConductorValue As Single
                Dim Qi As Single
                Dim Qj As Single
                Dim ts As Int32
                Dim NodeKeyI As String = ""
                Dim NodeKeyJ As String = ""
                Dim I As Int32
                Dim J As Int32
                Dim CN As Int32
                Dim IGroup As Int32
                Dim JGroup As Int32
                Dim Insubmodel As String = ""

                Dim BinaryLocationI As Integer
                Dim BinaryLocationJ As Integer

                Dim InPlace(Temps.NoNodes) As Integer
                'set all inplaces to -1, or not found in the lookup
                For Index = 0 To Temps.NoNodes
                    InPlace(Index) = -1
                Next

                If Not IsNothing(TMMNetwork) Then
                    ' Starts one past the end of the DofJ slice. With Count = 26 this runs 11 to
                    ' 12, because CLng rounds 12.5 to the even 12.
                    For Index = CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 4) + 1 To CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 5)
                        Dim tmp = TMMNetwork.tmmConductors(Index)
                        'reset the end of conductor with a negative nodenumber on this pass

                        Dim Iends As Boolean = False
                        Dim Jends As Boolean = False
                        If tmp.NodeI < 0 Then
                            Iends = True
                        ElseIf tmp.NodeJ < 0 Then
                            Jends = True
                        End If
                        NodeKeyI = tmp.SubmodelI.Trim & tmp.NodeI.ToString.Replace("-", "")
                        NodeKeyJ = tmp.SubmodelJ.Trim & tmp.NodeJ.ToString.Replace("-", "")
                        'If we are changing Submodels, get new index
                        If Insubmodel <> NodeKeyI Then
                            I = Temps.GetNodeIndex(NodeKeyI)
                            Insubmodel = ""
                        End If
                        'Find the index of the Known locationJ if possible, right after the I node
                        If J + 1 <> Temps.NoNodes Then
                            If NodeKeyJ = Temps.GetNodeStr(J + 1) Then
                                J = J + 1
                            Else
                                J = Temps.GetNodeIndex(NodeKeyJ)
                            End If
                        Else
                            J = Temps.GetNodeIndex(NodeKeyJ)
                        End If
                        If I <> -1 And J <> -1 Then
                            'get the group (IGroup) of the individual NodeKeyI submodel/node
                            'Only once, faster
                            If Insubmodel <> NodeKeyI Then
                                If InPlace(I) = -1 Then
                                    BinaryLocationI = BinarySearch(NodeKeyI, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If BinaryLocationI <> -1 Then
                                        IGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(BinaryLocationI))
                                    Else
                                        IGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    InPlace(I) = IGroup
                                Else
                                    IGroup = InPlace(I)
                                End If
                                Insubmodel = NodeKeyI
                            End If
                            'get the group (JGroup) of the individual NodeKeyJ submodel/node
                            'Only twice, faster
                            If InPlace(J) = -1 Then
                                BinaryLocationJ = BinarySearch(NodeKeyJ, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If BinaryLocationJ <> -1 Then
                                    JGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(BinaryLocationJ))
                                Else
                                    JGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                InPlace(J) = JGroup
                            Else
                                JGroup = InPlace(J)
                            End If
                            'If the submodels are the same, we want to skip this or we will get differences.... since we will be adding and subtracting their own values
                            'and not cancelling out....
                            If IGroup <> JGroup Then
                                'Does not currently take into account surface effects.... may be a problem...
                                CN = Conds.GetNodeIndex(tmp.Submodel.Trim() & Math.Abs(tmp.CondNo))
                                If CN = -1 Then
                                    CN = Conds.GetNodeIndex(tmp.Submodel.Trim() & tmp.CondNo)
                                End If
                                If CN = -1 Then
                                    MsgBox("Conductor: " & tmp.Submodel.Trim() & tmp.CondNo & " not found...")
                                    Continue For
                                End If
                                'For each timestep (that is outputted to BLAST)
                                ts = 0
                                ' As in DofJ, ts counts only flagged output steps and restarts at
                                ' 0 for each conductor.
                                For k = 0 To Temps.NoTimesteps - 1
                                    'For this Submodel get the Qji value at this timestep
                                    'and add to node assignments for this timestep
                                    'Only calculate Qij if outputting this timestep, same as BLAST
                                    If Temps.OutputTimeStepsBool(k) Then
                                        'Qi,= is just a place holder for when Qj is calculated at the same time
                                        Qi = Temps.GetDataPoint(I, ts).ToString()
                                        Qj = Temps.GetDataPoint(J, ts).ToString()
                                        ' Once ts reaches Conds.NoTimesteps, column 0 is reused as
                                        ' a constant conductance.
                                        If ts >= Conds.NoTimesteps Then
                                            ConductorValue = Conds.GetDataPoint(CN, 0)
                                        Else
                                            ConductorValue = Conds.GetDataPoint(CN, ts)
                                        End If
                                        If tmp.CondType = "L" Then
                                            'Note, the true direction does not matter for a 0,j conductor
                                            'but will  b a problem if there is more than 2 submodels....
                                            'gets complicated..... much easier to always do all potential nodes....
                                            ConductorHF = -ConductorValue * (Qi - Qj)
                                            ' The end flagged by a negative node gets neither
                                            ' conductance nor flow for linear conductors.
                                            If Not Iends Then
                                                Sub3SubmodelGroupHeatFlowsE(0, ts, IGroup, JGroup) += ConductorValue
                                            End If
                                            If Not Iends Then
                                                Sub3SubmodelGroupHeatFlowsE(1, ts, IGroup, JGroup) += ConductorHF
                                            End If
                                            If Not Jends Then
                                                Sub3SubmodelGroupHeatFlowsE(0, ts, JGroup, IGroup) += ConductorValue
                                            End If
                                            If Not Jends Then
                                                Sub3SubmodelGroupHeatFlowsE(1, ts, JGroup, IGroup) -= ConductorHF
                                            End If
                                        ElseIf tmp.CondType = "R" Then
                                            If (Iends Or Jends) And ts = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            'Adjust by the Ti/Tj, flow is still i to j
                                            ConductorHF = -ConductorValue * SigmaVal * (((Qi + Toffset) ^ 4) - ((Qj + Toffset) ^ 4))
                                            Sub3SubmodelGroupHeatFlowsE(2, ts, IGroup, JGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsE(3, ts, IGroup, JGroup) += ConductorHF
                                            Sub3SubmodelGroupHeatFlowsE(2, ts, JGroup, IGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsE(3, ts, JGroup, IGroup) -= ConductorHF
                                        ElseIf tmp.CondType = "Rk" Then
                                            If (Iends Or Jends) And ts = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            'Adjust by the Ti/Tj, flow is still i to j
                                            'Also note does not take into account sink location..... meaningless for HeatMapping
                                            ConductorHF = -ConductorValue * SigmaVal * ((Qi + Toffset) ^ 4 - (Qj + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsE(4, ts, IGroup, JGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsE(5, ts, IGroup, JGroup) += ConductorHF
                                            Sub3SubmodelGroupHeatFlowsE(4, ts, JGroup, IGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsE(5, ts, JGroup, IGroup) -= ConductorHF
                                        End If
                                        ts += 1
                                    End If
                                Next
                            End If
                        End If
                        tmp = Nothing
                    Next
                End If
                SubmodelEofJDone = True
                Exit Sub
L0:
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsEofJ" & Err.Description)
                ' Set on the error path too, so it marks the routine as ended; sums added before
                ' the error stay in the E array.
                SubmodelEofJDone = True
            End Sub
            ''' <summary>
            ''' Same steps as MakeSubmodelHeatFlowsDofJ, for the sixth tenth of the conductors,
            ''' writing only Sub3SubmodelGroupHeatFlowsF.
            ''' </summary>
            Public Sub MakeSubmodelHeatFlowsFofJ()
                'This function takes Submodel HeatFlows and puts them into the correct Sub3HeatFlows locations
                Dim TableDefinitions() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                PercentCompleteSubmodel = 0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                On Error GoTo L0
                Dim Index As Int32
                Dim k As Int32
                Dim ConductorHF As Single
                Dim ConductorValue As Single
                Dim Qi As Single
                Dim Qj As Single
                Dim ts As Int32
                Dim NodeKeyI As String = ""
                Dim NodeKeyJ As String = ""
                Dim I As Int32
                Dim J As Int32
                Dim CN As Int32
                Dim IGroup As Int32
                Dim JGroup As Int32
                Dim Insubmodel As String = ""

                Dim BinaryLocationI As Integer
                Dim BinaryLocationJ As Integer

                Dim InPlace(Temps.NoNodes) As Integer
                'set all inplaces to -1, or not found in the lookup
                For Index = 0 To Temps.NoNodes
                    InPlace(Index) = -1
                Next

                If Not IsNothing(TMMNetwork) Then
                    ' With Count = 26 this runs 13 to 15: 12.5 rounds to 12 for the start, and 15
                    ' stays 15.
                    For Index = CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 5) + 1 To CLng((TMMNetwork.tmmConductors.Count - 1) / 10 * 6)
                        Dim tmp = TMMNetwork.tmmConductors(Index)
                        'reset the end of conductor with a negative nodenumber on this pass

                        Dim Iends As Boolean = False
                        Dim Jends As Boolean = False
                        If tmp.NodeI < 0 Then
                            Iends = True
                        ElseIf tmp.NodeJ < 0 Then
                            Jends = True
                        End If
                        NodeKeyI = tmp.SubmodelI.Trim & tmp.NodeI.ToString.Replace("-", "")
                        NodeKeyJ = tmp.SubmodelJ.Trim & tmp.NodeJ.ToString.Replace("-", "")
                        'If we are changing Submodels, get new index
                        If Insubmodel <> NodeKeyI Then
                            I = Temps.GetNodeIndex(NodeKeyI)
                            Insubmodel = ""
                        End If
                        'Find the index of the Known locationJ if possible, right after the I node
                        If J + 1 <> Temps.NoNodes Then
                            If NodeKeyJ = Temps.GetNodeStr(J + 1) Then
                                J = J + 1
                            Else
                                J = Temps.GetNodeIndex(NodeKeyJ)
                            End If
                        Else
                            J = Temps.GetNodeIndex(NodeKeyJ)
                        End If
                        If I <> -1 And J <> -1 Then
                            'get the group (IGroup) of the individual NodeKeyI submodel/node
                            'Only once, faster
                            If Insubmodel <> NodeKeyI Then
                                If InPlace(I) = -1 Then
                                    BinaryLocationI = BinarySearch(NodeKeyI, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If BinaryLocationI <> -1 Then
                                        IGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(BinaryLocationI))
                                    Else
                                        IGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                    End If
                                    InPlace(I) = IGroup
                                Else
                                    IGroup = InPlace(I)
                                End If
                                Insubmodel = NodeKeyI
                            End If
                            'get the group (JGroup) of the individual NodeKeyJ submodel/node
                            'Only twice, faster
                            If InPlace(J) = -1 Then
                                BinaryLocationJ = BinarySearch(NodeKeyJ, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If BinaryLocationJ <> -1 Then
                                    JGroup = NodeSubmodelGroupAssignments(4, NodeSubmodelGroupIndexes(BinaryLocationJ))
                                Else
                                    JGroup = Sub3SubmodelGroupNames.GetUpperBound(0)
                                End If
                                InPlace(J) = JGroup
                            Else
                                JGroup = InPlace(J)
                            End If
                            'If the submodels are the same, we want to skip this or we will get differences.... since we will be adding and subtracting their own values
                            'and not cancelling out....
                            If IGroup <> JGroup Then
                                'Does not currently take into account surface effects.... may be a problem...
                                CN = Conds.GetNodeIndex(tmp.Submodel.Trim() & Math.Abs(tmp.CondNo))
                                If CN = -1 Then
                                    CN = Conds.GetNodeIndex(tmp.Submodel.Trim() & tmp.CondNo)
                                End If
                                If CN = -1 Then
                                    MsgBox("Conductor: " & tmp.Submodel.Trim() & tmp.CondNo & " not found...")
                                    Continue For
                                End If
                                'For each timestep (that is outputted to BLAST)
                                ts = 0
                                ' As in DofJ, ts counts only flagged output steps and restarts at
                                ' 0 for each conductor.
                                For k = 0 To Temps.NoTimesteps - 1
                                    'For this Submodel get the Qji value at this timestep
                                    'and add to node assignments for this timestep
                                    'Only calculate Qij if outputting this timestep, same as BLAST
                                    If Temps.OutputTimeStepsBool(k) Then
                                        'Qi,= is just a place holder for when Qj is calculated at the same time
                                        Qi = Temps.GetDataPoint(I, ts).ToString()
                                        Qj = Temps.GetDataPoint(J, ts).ToString()
                                        ' Once ts reaches Conds.NoTimesteps, column 0 is reused as
                                        ' a constant conductance.
                                        If ts >= Conds.NoTimesteps Then
                                            ConductorValue = Conds.GetDataPoint(CN, 0)
                                        Else
                                            ConductorValue = Conds.GetDataPoint(CN, ts)
                                        End If
                                        If tmp.CondType = "L" Then
                                            'Note, the true direction does not matter for a 0,j conductor
                                            'but will  b a problem if there is more than 2 submodels....
                                            'gets complicated..... much easier to always do all potential nodes....
                                            ConductorHF = -ConductorValue * (Qi - Qj)
                                            ' The end flagged by a negative node gets neither
                                            ' conductance nor flow for linear conductors.
                                            If Not Iends Then
                                                Sub3SubmodelGroupHeatFlowsF(0, ts, IGroup, JGroup) += ConductorValue
                                            End If
                                            If Not Iends Then
                                                Sub3SubmodelGroupHeatFlowsF(1, ts, IGroup, JGroup) += ConductorHF
                                            End If
                                            If Not Jends Then
                                                Sub3SubmodelGroupHeatFlowsF(0, ts, JGroup, IGroup) += ConductorValue
                                            End If
                                            If Not Jends Then
                                                Sub3SubmodelGroupHeatFlowsF(1, ts, JGroup, IGroup) -= ConductorHF
                                            End If
                                        ElseIf tmp.CondType = "R" Then
                                            If (Iends Or Jends) And ts = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            'Adjust by the Ti/Tj, flow is still i to j
                                            ConductorHF = -ConductorValue * SigmaVal * (((Qi + Toffset) ^ 4) - ((Qj + Toffset) ^ 4))
                                            Sub3SubmodelGroupHeatFlowsF(2, ts, IGroup, JGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsF(3, ts, IGroup, JGroup) += ConductorHF
                                            Sub3SubmodelGroupHeatFlowsF(2, ts, JGroup, IGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsF(3, ts, JGroup, IGroup) -= ConductorHF
                                        ElseIf tmp.CondType = "Rk" Then
                                            If (Iends Or Jends) And ts = 0 Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            'Adjust by the Ti/Tj, flow is still i to j
                                            'Also note does not take into account sink location..... meaningless for HeatMapping
                                            ConductorHF = -ConductorValue * SigmaVal * ((Qi + Toffset) ^ 4 - (Qj + Toffset) ^ 4)
                                            Sub3SubmodelGroupHeatFlowsF(4, ts, IGroup, JGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsF(5, ts, IGroup, JGroup) += ConductorHF
                                            Sub3SubmodelGroupHeatFlowsF(4, ts, JGroup, IGroup) += ConductorValue
                                            Sub3SubmodelGroupHeatFlowsF(5, ts, JGroup, IGroup) -= ConductorHF
                                        End If
                                        ts += 1
                                    End If
                                Next
                            End If
                        End If
                        tmp = Nothing
                    Next
                End If
                SubmodelFofJDone = True
                Exit Sub
L0:
                MsgBox("Error in BHF.MakeSubmodelHeatFlowsFofJ" & Err.Description)
                ' Set on the error path too, so it marks the routine as ended; sums added before
                ' the error stay in the F array.
                SubmodelFofJDone = True
            End Sub
        End Class
    End Class
End Class
End Namespace
