' Adds up, for two late slices of the network's conductor list, the conductance and heat rate
' passing between each pair of sub3 node groups at every output time step. Each method walks its
' slice of TMMNetwork.tmmConductors and maps both end nodes to rows in Temps. It then maps those
' rows to group indexes through NodeGroupNames, NodeGroupIndexes and NodeGroupAssignments, reads
' the conductor's per-step value from Conds, and adds into a four-dimensional array indexed by
' (quantity layer, output step, group, group). MakeGroupHeatFlowsSub3IofJ covers the ninth tenth
' of the list into Sub3GroupHeatFlowsI; MakeGroupHeatFlowsSub3JofJ covers the last tenth into
' Sub3GroupHeatFlowsJ, each with its own progress counter. Both arrays must already be sized, and
' Temps, Conds and the group tables already loaded, before either method runs.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Windows.Forms
Imports System.Math
Imports System.IO.Compression

Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase
        Partial Public Class tarpBinaryHeatMap
#Region "Public Variables"

#End Region
#Region "Private Variables"

#End Region
#Region "BHFDisplays"
            ''' <summary>
            ''' Adds this slice's flows between different groups into Sub3GroupHeatFlowsI. A
            ''' conductor adds nothing when both ends fall in the same group or when either node is
            ''' missing from Temps.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3IofJ()
                ' Any runtime error jumps to E, which ends the method; sums already added for
                ' earlier conductors stay in Sub3GroupHeatFlowsI.
                On Error GoTo E

                Dim Ti As Date
                Ti = Now
                ' Each log line is flushed at once, so progress shows in the file while the loop
                ' is still running.
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3IofJ")
                    CoverLogStream.Flush()
                End If


                Dim Ti2() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim SearchIndexI As Integer                     'Index of Node I in the node group names
                Dim SearchIndexJ As Integer                     'Index of Node J in the node group names
                Dim TimeIndex As Integer                        'Index in to the tarpdataset.
                Dim GIndexI As Integer                          'Submodel Node of Node I (index into datamatrix)
                Dim GIndexJ As Integer                          'Submodel node of Node J (index into datamatrix)
                Dim GroupIndexI As Integer                      'Group Index of Node I (group index into heat flow matrix)
                Dim GroupIndexJ As Integer                      'Group Index of Node J (group index into heat flow matrix)
                Dim CondIndex As Integer                        'Index of the conductor in the tarpdataset
                Dim curNodeI As String = ""
                Dim curNodeJ As String = ""
                Dim CurCon As String = ""                      'current conductor
                Dim CondValue As Single                         'Conductance of the conductor for timestep
                Dim HeatFlow As Single                          'Heat rate for conductor for given timestep
                Dim Ti3 As Single                               'Temps of node I
                Dim Tj3 As Single                               'Temps of node J
                Dim GGIndex() As Integer

                ' GGIndex caches the group index of each Temps row, with -1 meaning not yet looked
                ' up. It is local, so every call starts empty and performs each node's binary
                ' search once. ReDim with upper bound NoNodes gives NoNodes + 1 slots.
                ReDim GGIndex(Temps.NoNodes)
                For i As Integer = 0 To Temps.NoNodes
                    GGIndex(i) = -1 'initialize symmetric array
                Next

                ' With no network loaded the loop is skipped and only the start and end log lines
                ' are written.
                If Not IsNothing(TMMNetwork) Then
                    ' The slice runs from Int(0.8·(Count − 1)) + 1 to Int(0.9·(Count − 1)).
                    ' Example: Count = 101 gives 81 to 90, so MakeGroupHeatFlowsSub3JofJ starts at
                    ' the next index. For a short list the bounds can cross, e.g. Count = 5 gives
                    ' 4 to 3, and the body never runs.
                    For j As Integer = Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 8) + 1 To Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 9)
                        ' Progress is 100·(j − Int(0.8·(Count − 1)) + 1) divided by Int((Count −
                        ' 1)/10). With Count = 101, the first conductor (j = 81) already reads 20.
                        ' NinthGroupProgress rises by only 5 per conductor, so it catches up in 5%
                        ' steps. It is not reset here, so a second call starts from the previous
                        ' value.
                        If Int(100 * (j - Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 8) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > NinthGroupProgress + 5 Then
                            NinthGroupProgress = NinthGroupProgress + 5
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3IofJ" & ":" & NinthGroupProgress.ToString & "%")
                                CoverLogStream.Flush()
                            End If
                        End If
                        With (TMMNetwork.tmmConductors(j))
                            Dim nodeIisgrounded As Boolean = False
                            Dim nodeJisgrounded As Boolean = False
                            ' A negative node number marks that end as grounded. Only one end is
                            ' flagged: when NodeI is negative, NodeJ is not checked.
                            If .NodeI < 0 Then
                                nodeIisgrounded = True
                            ElseIf .NodeJ < 0 Then
                                nodeJisgrounded = True
                            End If
                            If (.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And .SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB." Or .SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And .SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB.") Then
                                j = j
                            End If
                            ' A node key is the trimmed submodel name followed by the node number
                            ' with any minus sign removed, so a grounded node is looked up under
                            ' the same name as its positive number.
                            curNodeI = .SubmodelI.Trim & .NodeI.ToString.Replace("-", "")
                            curNodeJ = .SubmodelJ.Trim & .NodeJ.ToString.Replace("-", "")
                            If curNodeI <> CurCon Then 'NodeI different than previous node... 
                                GIndexI = Me.Temps.GetNodeIndex(curNodeI)
                                CurCon = ""
                            End If

                            ' GIndexJ keeps its value from the previous conductor (0 before the
                            ' first). If the next Temps row holds curNodeJ, that row is used
                            ' without a search, which pays off when J nodes come in Temps order.
                            ' The bound check stops the peek at the last row, and a mismatch falls
                            ' back to a full lookup. Example: previous J at row 41 and row 42
                            ' equal to curNodeJ gives GIndexJ = 42.
                            If GIndexJ + 1 <> Temps.NoNodes Then
                                If curNodeJ = Temps.GetNodeStr(GIndexJ + 1) Then
                                    GIndexJ = GIndexJ + 1
                                Else    'J node changed from last node
                                    GIndexJ = Me.Temps.GetNodeIndex(curNodeJ)
                                End If
                            Else
                                GIndexJ = Me.Temps.GetNodeIndex(curNodeJ)
                            End If

                            ' Conductors with either node missing from Temps are skipped entirely
                            ' and leave the group cache as it is.
                            If GIndexI <> -1 And GIndexJ <> -1 Then
                                'Find Group Indeces and place data
                                'Group Indeces are found through a search of the Node index file

                                If curNodeI <> CurCon Then
                                    ' A node seen before in this call reuses its cached group.
                                    ' Otherwise NodeGroupNames is binary searched, which relies on
                                    ' that list being sorted in LongThenString order.
                                    If GGIndex(GIndexI) = -1 Then
                                        SearchIndexI = BinarySearch(curNodeI, Me.NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                        ' A found name maps through NodeGroupIndexes to a column
                                        ' of NodeGroupAssignments, and row 4 of that column is
                                        ' used as the group index. A node in no group goes to the
                                        ' last index of Sub3GroupNames, so all ungrouped nodes are
                                        ' pooled into one group.
                                        GroupIndexI = If(SearchIndexI <> -1, Me.NodeGroupAssignments(4, Me.NodeGroupIndexes(SearchIndexI)), Me.Sub3GroupNames.GetUpperBound(0))
                                        GGIndex(GIndexI) = GroupIndexI
                                    Else
                                        GroupIndexI = GGIndex(GIndexI)
                                    End If
                                    CurCon = curNodeI
                                End If

                                ' The J group is resolved for every conductor, not only when the
                                ' node changes, but the GGIndex cache keeps this to one binary
                                ' search per node.
                                If GGIndex(GIndexJ) = -1 Then
                                    SearchIndexJ = BinarySearch(curNodeJ, Me.NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    GroupIndexJ = If(SearchIndexJ <> -1, Me.NodeGroupAssignments(4, Me.NodeGroupIndexes(SearchIndexJ)), Me.Sub3GroupNames.GetUpperBound(0))
                                    GGIndex(GIndexJ) = GroupIndexJ
                                Else
                                    GroupIndexJ = GGIndex(GIndexJ)
                                End If

                                ' Conductors inside one group are left out, so diagonal entries of
                                ' the array gain nothing here.
                                If GroupIndexI <> GroupIndexJ Then
                                    ' The conductor is first looked up in Conds by submodel plus
                                    ' its absolute conductor number, then by the signed number, so
                                    ' either stored form is matched.
                                    CondIndex = Me.Conds.GetNodeIndex(.Submodel.Trim & Math.Abs(.CondNo))
                                    If CondIndex = -1 Then    'no reference conductor found
                                        CondIndex = Me.Conds.GetNodeIndex(.Submodel.Trim & .CondNo)
                                    End If
                                    ' After the message the conductor is skipped.
                                    If CondIndex = -1 Then
                                        MsgBox("Conductor: " & .Submodel.Trim & .CondNo & " not found...")
                                        Continue For
                                    End If
                                    ' TimeIndex restarts for each conductor and counts only output
                                    ' steps, so the second array dimension is the position among
                                    ' output steps, not the raw step number. Example: with steps
                                    ' 0, 2 and 5 marked for output, step 5 lands at TimeIndex 2.
                                    TimeIndex = 0
                                    For i As Integer = 0 To Temps.NoTimesteps - 1
                                        If Me.Temps.OutputTimeStepsBool(i) Then 'skip steps that aren't output
                                            Ti3 = Me.Temps.GetDataPoint(GIndexI, i).ToString
                                            Tj3 = Me.Temps.GetDataPoint(GIndexJ, i).ToString

                                            ' Steps at or beyond Conds.NoTimesteps reuse the
                                            ' conductor value from step 0.
                                            If (i) >= Me.Conds.NoTimesteps Then
                                                CondValue = Me.Conds.GetDataPoint(CondIndex, 0)
                                            Else
                                                CondValue = Me.Conds.GetDataPoint(CondIndex, i)
                                            End If

                                            ' Layer 0 sums linear conductance and layer 1 sums
                                            ' linear heat rate. Each conductor is stored at (I,J)
                                            ' and mirrored at (J,I) with the opposite sign.
                                            ' Example: G = 2, Ti3 = 300, Tj3 = 310 gives HeatFlow
                                            ' = 20 at (I,J) and -20 at (J,I).
                                            If .CondType = "L" Then
                                                HeatFlow = -CondValue * (Ti3 - Tj3) 'heat rate through conductor
                                                If nodeIisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsI(0, TimeIndex, GroupIndexI, GroupIndexJ) += CondValue
                                                End If
                                                If nodeIisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsI(1, TimeIndex, GroupIndexI, GroupIndexJ) += HeatFlow
                                                End If
                                                If nodeJisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsI(0, TimeIndex, GroupIndexJ, GroupIndexI) += CondValue
                                                End If
                                                If nodeJisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsI(1, TimeIndex, GroupIndexJ, GroupIndexI) -= HeatFlow
                                                End If
                                            ElseIf .CondType = "R" Then
                                                ' Radiation conductors fill layers 2 and 3 (R) or 4
                                                ' and 5 (Rk). A grounded end here only raises a
                                                ' message box, once per output step, and both
                                                ' directions are still recorded.
                                                If nodeIisgrounded Or nodeJisgrounded Then MsgBox("Error Processing one-way conductors")
                                                HeatFlow = -CondValue * SigmaVal * ((Ti3 + Toffset) ^ 4 - (Tj3 + Toffset) ^ 4)
                                                Me.Sub3GroupHeatFlowsI(2, TimeIndex, GroupIndexI, GroupIndexJ) += CondValue
                                                Me.Sub3GroupHeatFlowsI(3, TimeIndex, GroupIndexI, GroupIndexJ) += HeatFlow

                                                Me.Sub3GroupHeatFlowsI(2, TimeIndex, GroupIndexJ, GroupIndexI) += CondValue
                                                Me.Sub3GroupHeatFlowsI(3, TimeIndex, GroupIndexJ, GroupIndexI) -= HeatFlow
                                            ' Rk uses the same formula as R and differs only in
                                            ' the layers it fills, so the two kinds keep separate
                                            ' totals.
                                            ElseIf .CondType = "Rk" Then
                                                If nodeIisgrounded Or nodeJisgrounded Then MsgBox("Error Processing one-way conductors")
                                                HeatFlow = -CondValue * SigmaVal * ((Ti3 + Toffset) ^ 4 - (Tj3 + Toffset) ^ 4)
                                                Me.Sub3GroupHeatFlowsI(4, TimeIndex, GroupIndexI, GroupIndexJ) += CondValue
                                                Me.Sub3GroupHeatFlowsI(5, TimeIndex, GroupIndexI, GroupIndexJ) += HeatFlow

                                                Me.Sub3GroupHeatFlowsI(4, TimeIndex, GroupIndexJ, GroupIndexI) += CondValue
                                                Me.Sub3GroupHeatFlowsI(5, TimeIndex, GroupIndexJ, GroupIndexI) -= HeatFlow
                                            End If
                                            ' A CondType other than L, R or Rk adds nothing but
                                            ' still advances TimeIndex.
                                            TimeIndex += 1
                                        End If
                                    Next
                                End If
                            End If 'index <> -1
                        End With 'TMM network
                    Next
                End If

                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Completed Making BHF Group HeatFlowsSub3IofJ")
                    CoverLogStream.Flush()

                End If
                ' Exit Sub keeps the normal path from falling into the error handler below.
                Exit Sub
E:
                ' The error is shown with a line break after the method name and is not raised
                ' further, so the caller continues as if the sums were complete.
                MsgBox("Error in MakeGroupHeatFlowsSub3IofJ:" & Chr(13) & Chr(10) & Err.Description)
            End Sub

            ''' <summary>
            ''' Does the same work as MakeGroupHeatFlowsSub3IofJ for the last tenth of the conductor
            ''' list, adding into Sub3GroupHeatFlowsJ and counting progress in TenthGroupProgress.
            ''' The two methods share no local state, and each builds its own GGIndex cache.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3JofJ()
                ' Errors end the method at E and leave partial sums in Sub3GroupHeatFlowsJ.
                On Error GoTo E

                Dim Ti As Date
                Ti = Now
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3JofJ")
                    CoverLogStream.Flush()
                End If


                Dim Ti2() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim SearchIndexI As Integer                     'Index of Node I in the node group names
                Dim SearchIndexJ As Integer                     'Index of Node J in the node group names
                Dim TimeIndex As Integer                        'Index in to the tarpdataset.
                Dim GIndexI As Integer                          'Submodel Node of Node I (index into datamatrix)
                Dim GIndexJ As Integer                          'Submodel node of Node J (index into datamatrix)
                Dim GroupIndexI As Integer                      'Group Index of Node I (group index into heat flow matrix)
                Dim GroupIndexJ As Integer                      'Group Index of Node J (group index into heat flow matrix)
                Dim CondIndex As Integer                        'Index of the conductor in the tarpdataset
                Dim curNodeI As String = ""
                Dim curNodeJ As String = ""
                Dim CurCon As String = ""                      'current conductor
                Dim CondValue As Single                         'Conductance of the conductor for timestep
                Dim HeatFlow As Single                          'Heat rate for conductor for given timestep
                Dim Ti3 As Single                               'Temps of node I
                Dim Tj3 As Single                               'Temps of node J
                Dim GGIndex() As Integer

                ' This is a fresh per-call cache of the group index for each Temps row, where -1
                ' marks a node not yet searched.
                ReDim GGIndex(Temps.NoNodes)
                For i As Integer = 0 To Temps.NoNodes
                    GGIndex(i) = -1 'initialize symmetric array
                Next

                If Not IsNothing(TMMNetwork) Then
                    ' The range starts one past the end of the ninth tenth and runs to the last
                    ' conductor. Example: Count = 101 gives 91 to 100. Rounding puts any remainder
                    ' of an uneven split here: Count = 106 gives Int(94.5) + 1 = 95 to 105, which
                    ' is eleven conductors.
                    For j As Integer = Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 9) + 1 To Int(TMMNetwork.tmmConductors.Count - 1)
                        ' The percentage uses the same formula as the ninth tenth, divided by
                        ' Int((Count − 1)/10). When this range is longer than that divisor, the
                        ' value exceeds 100 near the end, reaching 120 at j = 105 for Count = 106.
                        If Int(100 * (j - Int((TMMNetwork.tmmConductors.Count - 1) / 10 * 9) + 1) / Int((TMMNetwork.tmmConductors.Count - 1) / 10)) > TenthGroupProgress + 5 Then
                            TenthGroupProgress = TenthGroupProgress + 5
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlowsSub3JofJ" & ":" & TenthGroupProgress.ToString & "%")
                                CoverLogStream.Flush()
                            End If
                        End If
                        With (TMMNetwork.tmmConductors(j))
                            Dim nodeIisgrounded As Boolean = False
                            Dim nodeJisgrounded As Boolean = False
                            If .NodeI < 0 Then
                                nodeIisgrounded = True
                            ElseIf .NodeJ < 0 Then
                                nodeJisgrounded = True
                            End If
                            If (.SubmodelI.Trim = "XMA_R1_M10_CRADLE." And .SubmodelJ.Trim.ToUpper = "XMA_R1_M10_PB." Or .SubmodelJ.Trim = "XMA_R1_M10_CRADLE." And .SubmodelI.Trim.ToUpper = "XMA_R1_M10_PB.") Then
                                j = j
                            End If
                            curNodeI = .SubmodelI.Trim & .NodeI.ToString.Replace("-", "")
                            curNodeJ = .SubmodelJ.Trim & .NodeJ.ToString.Replace("-", "")
                            If curNodeI <> CurCon Then 'NodeI different than previous node... 
                                GIndexI = Me.Temps.GetNodeIndex(curNodeI)
                                CurCon = ""
                            End If

                            ' The Temps row after the previous J node is tried first, before
                            ' falling back to a name lookup.
                            If GIndexJ + 1 <> Temps.NoNodes Then
                                If curNodeJ = Temps.GetNodeStr(GIndexJ + 1) Then
                                    GIndexJ = GIndexJ + 1
                                Else    'J node changed from last node
                                    GIndexJ = Me.Temps.GetNodeIndex(curNodeJ)
                                End If
                            Else
                                GIndexJ = Me.Temps.GetNodeIndex(curNodeJ)
                            End If

                            If GIndexI <> -1 And GIndexJ <> -1 Then
                                'Find Group Indeces and place data
                                'Group Indeces are found through a search of the Node index file

                                If curNodeI <> CurCon Then
                                    If GGIndex(GIndexI) = -1 Then
                                        SearchIndexI = BinarySearch(curNodeI, Me.NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                        ' Nodes missing from NodeGroupNames are assigned the last
                                        ' Sub3GroupNames index.
                                        GroupIndexI = If(SearchIndexI <> -1, Me.NodeGroupAssignments(4, Me.NodeGroupIndexes(SearchIndexI)), Me.Sub3GroupNames.GetUpperBound(0))
                                        GGIndex(GIndexI) = GroupIndexI
                                    Else
                                        GroupIndexI = GGIndex(GIndexI)
                                    End If
                                    CurCon = curNodeI
                                End If

                                ' The J group comes from the cache or from a single binary search
                                ' per node.
                                If GGIndex(GIndexJ) = -1 Then
                                    SearchIndexJ = BinarySearch(curNodeJ, Me.NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                    GroupIndexJ = If(SearchIndexJ <> -1, Me.NodeGroupAssignments(4, Me.NodeGroupIndexes(SearchIndexJ)), Me.Sub3GroupNames.GetUpperBound(0))
                                    GGIndex(GIndexJ) = GroupIndexJ
                                Else
                                    GroupIndexJ = GGIndex(GIndexJ)
                                End If

                                ' Conductors whose two ends are in the same group are skipped.
                                If GroupIndexI <> GroupIndexJ Then
                                    ' The lookup tries the absolute conductor number first, then
                                    ' the signed number.
                                    CondIndex = Me.Conds.GetNodeIndex(.Submodel.Trim & Math.Abs(.CondNo))
                                    If CondIndex = -1 Then    'no reference conductor found
                                        CondIndex = Me.Conds.GetNodeIndex(.Submodel.Trim & .CondNo)
                                    End If
                                    ' For a missing conductor, Continue For moves on to the next
                                    ' j, since the time loop has not begun yet.
                                    If CondIndex = -1 Then
                                        MsgBox("Conductor: " & .Submodel.Trim & .CondNo & " not found...")
                                        Continue For
                                    End If
                                    ' Output steps are packed from 0 for each conductor.
                                    TimeIndex = 0
                                    For i As Integer = 0 To Temps.NoTimesteps - 1
                                        If Me.Temps.OutputTimeStepsBool(i) Then 'skip steps that aren't output
                                            Ti3 = Me.Temps.GetDataPoint(GIndexI, i).ToString
                                            Tj3 = Me.Temps.GetDataPoint(GIndexJ, i).ToString

                                            ' When Conds holds fewer steps than Temps, later steps
                                            ' reuse the conductor value from step 0.
                                            If (i) >= Me.Conds.NoTimesteps Then
                                                CondValue = Me.Conds.GetDataPoint(CondIndex, 0)
                                            Else
                                                CondValue = Me.Conds.GetDataPoint(CondIndex, i)
                                            End If

                                            ' Layers 0 and 1 hold linear conductance and heat
                                            ' rate. Each (I,J) addition is mirrored at (J,I) with
                                            ' heat of opposite sign, so the two entries stay equal
                                            ' and opposite when neither end is grounded.
                                            If .CondType = "L" Then
                                                HeatFlow = -CondValue * (Ti3 - Tj3) 'heat rate through conductor
                                                If nodeIisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsJ(0, TimeIndex, GroupIndexI, GroupIndexJ) += CondValue
                                                End If
                                                If nodeIisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsJ(1, TimeIndex, GroupIndexI, GroupIndexJ) += HeatFlow
                                                End If
                                                If nodeJisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsJ(0, TimeIndex, GroupIndexJ, GroupIndexI) += CondValue
                                                End If
                                                If nodeJisgrounded = False Then
                                                    Me.Sub3GroupHeatFlowsJ(1, TimeIndex, GroupIndexJ, GroupIndexI) -= HeatFlow
                                                End If
                                            ElseIf .CondType = "R" Then
                                                ' This check only warns; both directions are still
                                                ' added.
                                                If nodeIisgrounded Or nodeJisgrounded Then MsgBox("Error Processing one-way conductors")
                                                ' HeatFlow is the radiative exchange on absolute
                                                ' temperatures and is positive when node J is
                                                ' hotter.
                                                HeatFlow = -CondValue * SigmaVal * ((Ti3 + Toffset) ^ 4 - (Tj3 + Toffset) ^ 4)
                                                Me.Sub3GroupHeatFlowsJ(2, TimeIndex, GroupIndexI, GroupIndexJ) += CondValue
                                                Me.Sub3GroupHeatFlowsJ(3, TimeIndex, GroupIndexI, GroupIndexJ) += HeatFlow

                                                Me.Sub3GroupHeatFlowsJ(2, TimeIndex, GroupIndexJ, GroupIndexI) += CondValue
                                                Me.Sub3GroupHeatFlowsJ(3, TimeIndex, GroupIndexJ, GroupIndexI) -= HeatFlow
                                            ' Rk fills layers 4 and 5 using the same formula as R.
                                            ElseIf .CondType = "Rk" Then
                                                If nodeIisgrounded Or nodeJisgrounded Then MsgBox("Error Processing one-way conductors")
                                                HeatFlow = -CondValue * SigmaVal * ((Ti3 + Toffset) ^ 4 - (Tj3 + Toffset) ^ 4)
                                                Me.Sub3GroupHeatFlowsJ(4, TimeIndex, GroupIndexI, GroupIndexJ) += CondValue
                                                Me.Sub3GroupHeatFlowsJ(5, TimeIndex, GroupIndexI, GroupIndexJ) += HeatFlow

                                                Me.Sub3GroupHeatFlowsJ(4, TimeIndex, GroupIndexJ, GroupIndexI) += CondValue
                                                Me.Sub3GroupHeatFlowsJ(5, TimeIndex, GroupIndexJ, GroupIndexI) -= HeatFlow
                                            End If
                                            ' Only output steps advance the packed index.
                                            TimeIndex += 1
                                        End If
                                    Next
                                End If
                            End If 'index <> -1
                        End With 'TMM network
                    Next
                End If

                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Completed Making BHF Group HeatFlowsSub3JofJ")
                    CoverLogStream.Flush()

                End If
                ' This keeps the success path out of the handler at E.
                Exit Sub
E:
                ' The error is shown and the method returns normally.
                MsgBox("Error in MakeGroupHeatFlowsSub3JofJ:" & Chr(13) & Chr(10) & Err.Description)
            End Sub
#End Region
        End Class

    End Class


End Class
End Namespace
