' Adds up conductance and heat flow between node groups for two slices of the conductor list: the
' E method takes the fifth tenth and the F method the sixth, writing into Sub3GroupHeatFlowsE and
' Sub3GroupHeatFlowsF. For each conductor whose two end nodes both have temperature rows and lie
' in different groups, temperatures come from Temps and conductance from Conds at every flagged
' output step. The values are added for both directions into layers 0/1 (type L), 2/3 (R) or 4/5
' (Rk). The two methods differ only in slice, target array and progress counter. Both only add to
' their arrays and never clear them, so the arrays must already be sized and zeroed for six
' layers, the flagged output steps and every group index up to the upper bound of Sub3GroupNames.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports Microsoft.Office.Interop
Imports System.Threading.Thread
Imports OpenTD.Thermal
Imports OpenTD.ThermalTools
Imports System.Math
Namespace TARP
Partial Public Class tarpSession
Inherits Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase

        Partial Public Class tarpBinaryHeatMap
            ''' <summary>
            ''' Covers conductor indexes in the fifth tenth of TMMNetwork.tmmConductors and adds
            ''' into Sub3GroupHeatFlowsE; needs TMMNetwork, Temps, Conds and the node group tables
            ''' to be filled first.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3EofJ()
                'Description: Makes heat flow objects between groups within each J(ij) numbered submodel.
                Dim StartTime As Date = Now
                ' Any runtime error jumps to L0, which shows a message and ends the method; sums
                ' already added to Sub3GroupHeatFlowsE stay in place.
                On Error GoTo L0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3EofJ")
                    CoverLogStream.Flush()
                End If
                Dim i, Timestep, gi, gj As Integer
                Dim CondValue As Single
                Dim TotalHeat As Single
                Dim CondName() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim SubI, SubJ, CondI As Integer
                Dim GroupIndexI, GroupIndexJ As Integer
                Dim TempI, TempJ As Single
                Dim LastCondModelI, CondModelI, CondModelJ As String
                Dim OutputStepIndex As Integer
                LastCondModelI = ""
                CondModelI = ""
                CondModelJ = ""
                ' Per-node cache of group numbers, indexed like Temps rows; -1 means the group has
                ' not been looked up yet, so each node is binary-searched at most once per call.
                Dim GroupII(Temps.NoNodes) As Integer
                For i = 0 To Temps.NoNodes : GroupII(i) = -1 : Next i

                'loop through conductors
                If Not IsNothing(TMMNetwork) Then
                    ' VB "/" divides as floating point and Int truncates, so with 101 conductors
                    ' this runs i from 41 to 50; with 96 it runs 39 to 47, and the F method then
                    ' starts at 48, so neighbouring slices meet without overlap.
                    For i = Int(((TMMNetwork.tmmConductors.Count - 1) / 10) * 4) + 1 To Int(((TMMNetwork.tmmConductors.Count - 1) / 10) * 5)
                        ' With 101 conductors the divisor is 10, so i = 41 gives 100 * 2 / 10 =
                        ' 20, which beats 0 + 5 and sets the counter to 5; the counter climbs at
                        ' most 5 per conductor and continues from whatever value
                        ' FifthGroupProgress already holds.
                        If Int(100 * (i - Int(((TMMNetwork.tmmConductors.Count - 1) / 10) * 4) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > FifthGroupProgress + 5 Then
                            FifthGroupProgress += 5
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3EofJ:" & FifthGroupProgress.ToString & "%")
                                CoverLogStream.Flush()
                            End If
                        End If
                        Dim TC As ThermalModel.tmmConductorsCollection.tmmConductor
                        TC = TMMNetwork.tmmConductors.Item(i)
                        Dim ignoreNodeI As Boolean = False
                        Dim ignoreNodeJ As Boolean = False
                        ' A negative node number marks a boundary end whose own heat entry is
                        ' skipped for L conductors; because of ElseIf, only NodeI is flagged when
                        ' both ends are negative.
                        If TC.NodeI < 0 Then
                            ignoreNodeI = True
                        ElseIf TC.NodeJ < 0 Then
                            ignoreNodeJ = True
                        End If
                        If TC.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And TC.SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB." Or _
                           TC.SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And TC.SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB." Then
                            i = i
                        End If
                        ' Builds the Temps key as trimmed submodel plus node number without its
                        ' sign, so submodel "ABC." with NodeI -12 gives "ABC.12".
                        CondModelI = TC.SubmodelI.Trim & TC.NodeI.ToString.Replace("-", "")
                        CondModelJ = TC.SubmodelJ.Trim & TC.NodeJ.ToString.Replace("-", "")
                        If LastCondModelI <> CondModelI Then
                            SubI = Temps.GetNodeIndex(CondModelI)
                            LastCondModelI = ""
                        End If
                        ' Tries the row right after the previous SubJ before a full search, which
                        ' pays off when consecutive conductors go to consecutive J nodes; if SubJ
                        ' was 7 and row 8 has CondModelJ, row 8 is used. The NoNodes check keeps
                        ' the guess inside the table.
                        If SubJ + 1 <> Temps.NoNodes AndAlso CondModelJ = Temps.GetNodeStr(SubJ + 1) Then
                            SubJ = SubJ + 1
                        Else
                            SubJ = Temps.GetNodeIndex(CondModelJ)
                        End If
                        ' Conductors with either end missing from Temps add nothing to the arrays.
                        If Not SubI = -1 And Not SubJ = -1 Then
                            If LastCondModelI <> CondModelI Then
                                If GroupII(SubI) = -1 Then
                                    ' NodeGroupNames must be sorted in LongThenString order for
                                    ' this search; a node found in no group falls into the last
                                    ' index of Sub3GroupNames, and its group comes from row 4 of
                                    ' NodeGroupAssignments.
                                    GroupIndexI = Common.BinarySearch(CondModelI, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If Not GroupIndexI = -1 Then
                                        gi = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndexI))
                                    Else
                                        gi = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    GroupII(SubI) = gi
                                Else
                                    gi = GroupII(SubI)
                                End If
                                LastCondModelI = CondModelI
                            End If
                            ' The J side is not tied to the previous conductor, so it always goes
                            ' through the GroupII cache.
                            If GroupII(SubJ) = -1 Then
                                GroupIndexJ = Common.BinarySearch(CondModelJ, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If Not GroupIndexJ = -1 Then
                                    gj = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndexJ))
                                Else
                                    gj = Sub3GroupNames.GetUpperBound(0)
                                End If
                                GroupII(SubJ) = gj
                            Else
                                gj = GroupII(SubJ)
                            End If
                            ' Heat between nodes of the same group is left out, so only flows
                            ' crossing group borders are summed.
                            If gi <> gj Then
                                ' The conductor row is first looked up with the unsigned conductor
                                ' number, then with the number as it stands.
                                CondI = Conds.GetNodeIndex(TC.Submodel.Trim & Abs(TC.CondNo))
                                If CondI = -1 Then CondI = Conds.GetNodeIndex(TC.Submodel.Trim & TC.CondNo)
                                ' Continue For moves to the next conductor, so an unknown
                                ' conductor adds nothing at any time step.
                                If CondI = -1 Then MsgBox("Conductor: " & TC.Submodel.Trim & TC.CondNo & " not found...") : Continue For


                                ' OutputStepIndex counts only the steps flagged in
                                ' OutputTimeStepsBool, so the second array dimension needs one slot
                                ' per output step, not per time step.
                                OutputStepIndex = 0
                                For Timestep = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(Timestep) Then
                                        ' Both temperatures are converted through their string
                                        ' form into Single before use.
                                        TempI = CSng(Temps.GetDataPoint(SubI, Timestep).ToString)
                                        TempJ = CSng(Temps.GetDataPoint(SubJ, Timestep).ToString)
                                        ' Steps at or beyond Conds.NoTimesteps read the conductance at
                                        ' step 0, so a conductance set with fewer steps than the
                                        ' temperatures still gives a value.
                                        If Timestep >= Conds.NoTimesteps Then
                                            CondValue = Conds.GetDataPoint(CondI, 0)
                                        Else
                                            CondValue = Conds.GetDataPoint(CondI, Timestep)
                                        End If
                                        ' A CondType other than L, R or Rk adds nothing, yet
                                        ' OutputStepIndex still advances below, so steps stay
                                        ' aligned.
                                        If TC.CondType = "L" Then
                                            ' Equals CondValue * (TempJ - TempI), the heat flowing
                                            ' from J into I. With CondValue = 2, TempI = 100 and
                                            ' TempJ = 50 this is -100, so the (gi, gj) entry gets
                                            ' -100 and the (gj, gi) entry gets +100.
                                            TotalHeat = -CondValue * (TempI - TempJ)
                                            'Don't add the heat in on the boundary nodes because the heat gets
                                            'added elsewhere
                                            If ignoreNodeI = False Then
                                                ' Entry (a, b) holds what group a receives from
                                                ' group b; it is skipped when the node on the a side
                                                ' is a boundary node.
                                                Sub3GroupHeatFlowsE(0, OutputStepIndex, gi, gj) += CondValue
                                                Sub3GroupHeatFlowsE(1, OutputStepIndex, gi, gj) += TotalHeat
                                            End If
                                            If ignoreNodeJ = False Then
                                                Sub3GroupHeatFlowsE(0, OutputStepIndex, gj, gi) += CondValue
                                                Sub3GroupHeatFlowsE(1, OutputStepIndex, gj, gi) -= TotalHeat
                                            End If
                                        ElseIf TC.CondType = "R" Then
                                            ' The message is shown at every flagged step for such
                                            ' a conductor, and both directions are still added
                                            ' below.
                                            If ignoreNodeI = True Or ignoreNodeJ = True Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            TotalHeat = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                            ' Layer 2 sums conductance and layer 3 sums heat for R
                                            ' conductors, with the reverse entry getting the
                                            ' opposite heat so each pair cancels.
                                            Sub3GroupHeatFlowsE(2, OutputStepIndex, gi, gj) += CondValue
                                            Sub3GroupHeatFlowsE(3, OutputStepIndex, gi, gj) += TotalHeat
                                            Sub3GroupHeatFlowsE(2, OutputStepIndex, gj, gi) += CondValue
                                            Sub3GroupHeatFlowsE(3, OutputStepIndex, gj, gi) -= TotalHeat
                                        ElseIf TC.CondType = "Rk" Then 'everything for the K type conductors
                                            If ignoreNodeI = True Or ignoreNodeJ = True Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            TotalHeat = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                            ' Rk conductors use the same radiation formula as R
                                            ' but go to layers 4 and 5, so the two kinds can be
                                            ' reported apart.
                                            Sub3GroupHeatFlowsE(4, OutputStepIndex, gi, gj) += CondValue
                                            Sub3GroupHeatFlowsE(5, OutputStepIndex, gi, gj) += TotalHeat
                                            Sub3GroupHeatFlowsE(4, OutputStepIndex, gj, gi) += CondValue
                                            Sub3GroupHeatFlowsE(5, OutputStepIndex, gj, gi) -= TotalHeat
                                        End If
                                        ' Advanced once for every flagged step, whatever the
                                        ' conductor type, so the second index runs from 0 up to
                                        ' the count of flagged steps minus one.
                                        OutputStepIndex += 1
                                    End If
                                Next Timestep
                            End If
                        End If
                        TC = Nothing
                    Next i
                End If

                ' Reached only when the loop ends without a runtime error.
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Completed Making BHF Group HeatFlowsSub3EofJ")
                    CoverLogStream.Flush()
                End If


                ' Keeps a normal run from falling into the error handler below.
                Exit Sub

' Reports the error text; nothing is rolled back or logged to CoverLogStream here.
L0:
                MsgBox("Error in MakeGroupHeatFlowsSub3EofJ:" & vbNewLine & Err.Description)
            End Sub
            ''' <summary>
            ''' Same steps as MakeGroupHeatFlowsSub3EofJ but over the sixth tenth of the conductor
            ''' list, adding into Sub3GroupHeatFlowsF and advancing SixthGroupProgress.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3FofJ()
                'Description: Makes heat flow objects between groups within each J(ij) numbered submodel.
                Dim StartTime As Date = Now
                ' On any runtime error control goes to L0, which shows a message and leaves the
                ' partly filled Sub3GroupHeatFlowsF as is.
                On Error GoTo L0
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3FofJ")
                    CoverLogStream.Flush()
                End If
                Dim i, Timestep, gi, gj As Integer
                Dim CondValue As Single
                Dim TotalHeat As Single
                Dim CondName() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim SubI, SubJ, CondI As Integer
                Dim GroupIndexI, GroupIndexJ As Integer
                Dim TempI, TempJ As Single
                Dim LastCondModelI, CondModelI, CondModelJ As String
                Dim OutputStepIndex As Integer
                LastCondModelI = ""
                CondModelI = ""
                CondModelJ = ""
                ' Group cache for this call only; it is rebuilt here and not shared with the E
                ' method.
                Dim GroupII(Temps.NoNodes) As Integer
                For i = 0 To Temps.NoNodes : GroupII(i) = -1 : Next i

                'loop through conductors
                If Not IsNothing(TMMNetwork) Then
                    ' With 101 conductors this runs i from 51 to 60; with 96 it runs 48 to 57,
                    ' right after the E slice.
                    For i = Int(((TMMNetwork.tmmConductors.Count - 1) / 10) * 5) + 1 To Int(((TMMNetwork.tmmConductors.Count - 1) / 10) * 6)
                        ' The counter rises by at most 5 per conductor and starts from the value
                        ' SixthGroupProgress already holds.
                        If Int(100 * (i - Int(((TMMNetwork.tmmConductors.Count - 1) / 10) * 5) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > SixthGroupProgress + 5 Then
                            SixthGroupProgress += 5
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3FofJ:" & SixthGroupProgress.ToString & "%")
                                CoverLogStream.Flush()
                            End If
                        End If
                        Dim TC As ThermalModel.tmmConductorsCollection.tmmConductor
                        TC = TMMNetwork.tmmConductors.Item(i)
                        Dim ignoreNodeI As Boolean = False
                        Dim ignoreNodeJ As Boolean = False
                        ' Only one end can be flagged; if both node numbers are negative, only
                        ' NodeI counts as a boundary node.
                        If TC.NodeI < 0 Then
                            ignoreNodeI = True
                        ElseIf TC.NodeJ < 0 Then
                            ignoreNodeJ = True
                        End If
                        If TC.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And TC.SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB." Or _
                           TC.SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And TC.SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB." Then
                            i = i
                        End If
                        ' Same key format as Temps rows: submodel "ABC." and NodeJ -7 give
                        ' "ABC.7".
                        CondModelI = TC.SubmodelI.Trim & TC.NodeI.ToString.Replace("-", "")
                        CondModelJ = TC.SubmodelJ.Trim & TC.NodeJ.ToString.Replace("-", "")
                        If LastCondModelI <> CondModelI Then
                            SubI = Temps.GetNodeIndex(CondModelI)
                            LastCondModelI = ""
                        End If
                        ' Checks the next Temps row before searching, which avoids a search for
                        ' each conductor when J nodes come in row order.
                        If SubJ + 1 <> Temps.NoNodes AndAlso CondModelJ = Temps.GetNodeStr(SubJ + 1) Then
                            SubJ = SubJ + 1
                        Else
                            SubJ = Temps.GetNodeIndex(CondModelJ)
                        End If
                        If Not SubI = -1 And Not SubJ = -1 Then
                            If LastCondModelI <> CondModelI Then
                                If GroupII(SubI) = -1 Then
                                    ' Needs NodeGroupNames sorted in LongThenString order;
                                    ' unmatched nodes go to the last group, the upper bound of
                                    ' Sub3GroupNames.
                                    GroupIndexI = Common.BinarySearch(CondModelI, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    If Not GroupIndexI = -1 Then
                                        gi = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndexI))
                                    Else
                                        gi = Sub3GroupNames.GetUpperBound(0)
                                    End If
                                    GroupII(SubI) = gi
                                Else
                                    gi = GroupII(SubI)
                                End If
                                LastCondModelI = CondModelI
                            End If
                            If GroupII(SubJ) = -1 Then
                                GroupIndexJ = Common.BinarySearch(CondModelJ, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                If Not GroupIndexJ = -1 Then
                                    gj = NodeGroupAssignments(4, NodeGroupIndexes(GroupIndexJ))
                                Else
                                    gj = Sub3GroupNames.GetUpperBound(0)
                                End If
                                GroupII(SubJ) = gj
                            Else
                                gj = GroupII(SubJ)
                            End If
                            ' Flows inside one group are not summed.
                            If gi <> gj Then
                                CondI = Conds.GetNodeIndex(TC.Submodel.Trim & Abs(TC.CondNo))
                                If CondI = -1 Then CondI = Conds.GetNodeIndex(TC.Submodel.Trim & TC.CondNo)
                                ' An unknown conductor is reported and skipped as a whole.
                                If CondI = -1 Then MsgBox("Conductor: " & TC.Submodel.Trim & TC.CondNo & " not found...") : Continue For


                                ' Restarts at 0 for every conductor so each one fills the same
                                ' output-step slots.
                                OutputStepIndex = 0
                                For Timestep = 0 To Temps.NoTimesteps - 1
                                    If Temps.OutputTimeStepsBool(Timestep) Then
                                        TempI = CSng(Temps.GetDataPoint(SubI, Timestep).ToString)
                                        TempJ = CSng(Temps.GetDataPoint(SubJ, Timestep).ToString)
                                        ' When Conds holds fewer steps than Temps, the later steps
                                        ' read Conds step 0.
                                        If Timestep >= Conds.NoTimesteps Then
                                            CondValue = Conds.GetDataPoint(CondI, 0)
                                        Else
                                            CondValue = Conds.GetDataPoint(CondI, Timestep)
                                        End If
                                        If TC.CondType = "L" Then
                                            TotalHeat = -CondValue * (TempI - TempJ)
                                            'Don't add the heat in on the boundary nodes because the heat gets
                                            'added elsewhere
                                            If ignoreNodeI = False Then
                                                Sub3GroupHeatFlowsF(0, OutputStepIndex, gi, gj) += CondValue
                                                Sub3GroupHeatFlowsF(1, OutputStepIndex, gi, gj) += TotalHeat
                                            End If
                                            If ignoreNodeJ = False Then
                                                Sub3GroupHeatFlowsF(0, OutputStepIndex, gj, gi) += CondValue
                                                Sub3GroupHeatFlowsF(1, OutputStepIndex, gj, gi) -= TotalHeat
                                            End If
                                        ElseIf TC.CondType = "R" Then
                                            If ignoreNodeI = True Or ignoreNodeJ = True Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            ' Radiation heat from the fourth powers of both
                                            ' temperatures after each is shifted by Toffset,
                                            ' scaled by SigmaVal.
                                            TotalHeat = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                            Sub3GroupHeatFlowsF(2, OutputStepIndex, gi, gj) += CondValue
                                            Sub3GroupHeatFlowsF(3, OutputStepIndex, gi, gj) += TotalHeat
                                            Sub3GroupHeatFlowsF(2, OutputStepIndex, gj, gi) += CondValue
                                            Sub3GroupHeatFlowsF(3, OutputStepIndex, gj, gi) -= TotalHeat
                                        ElseIf TC.CondType = "Rk" Then 'everything for the K type conductors
                                            If ignoreNodeI = True Or ignoreNodeJ = True Then
                                                MsgBox("Error Processing one-way conductors")
                                            End If
                                            TotalHeat = -CondValue * SigmaVal * ((TempI + Toffset) ^ 4 - (TempJ + Toffset) ^ 4)
                                            ' Rk sums go to layers 4 and 5, apart from the R sums
                                            ' in layers 2 and 3.
                                            Sub3GroupHeatFlowsF(4, OutputStepIndex, gi, gj) += CondValue
                                            Sub3GroupHeatFlowsF(5, OutputStepIndex, gi, gj) += TotalHeat
                                            Sub3GroupHeatFlowsF(4, OutputStepIndex, gj, gi) += CondValue
                                            Sub3GroupHeatFlowsF(5, OutputStepIndex, gj, gi) -= TotalHeat
                                        End If
                                        ' One slot per flagged step, matching the second dimension
                                        ' of Sub3GroupHeatFlowsF.
                                        OutputStepIndex += 1
                                    End If
                                Next Timestep
                            End If
                        End If
                        TC = Nothing
                    Next i
                End If

                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Completed Making BHF Group HeatFlowsSub3FofJ")
                    CoverLogStream.Flush()
                End If


                ' Stops a normal run here so the handler at L0 runs only after an error.
                Exit Sub

L0:
                ' Shows the error description; whatever was added before the error stays in
                ' Sub3GroupHeatFlowsF.
                MsgBox("Error in MakeGroupHeatFlowsSub3FofJ:" & vbNewLine & Err.Description)
            End Sub
        End Class
    End Class
End Class

End Namespace
