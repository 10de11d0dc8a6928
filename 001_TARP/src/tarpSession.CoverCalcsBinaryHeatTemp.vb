' Builds time series of heat flow between two named groups at a chosen grouping level, and links
' each TMM network conductor to its entries in the node and conductor data. MakeHeatFlowTransient
' reads one of six four-dimensional arrays indexed as (component, time step, group i, group j) and
' returns a matrix of components by time step. MakeCondLinks sizes and fills the shared CondLinks
' and CondNode* arrays, and it can pass the upper half of the conductors to MakeCondLinksPt2 on a
' background thread. It waits for that thread before it sorts the J keys and merges both threads'
' lists of submodels with unresolved nodes into one warning. MakeCondLinksPt2 writes into arrays
' it does not allocate, so it must start only after MakeCondLinks has sized them.
Imports System.Math
Imports TARP.myExtensions
Imports Microsoft.VisualBasic.FileIO
Imports System.IO.Compression
Imports System.Threading

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase


        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Returns a matrix with rows 0 to 6 and one column per time step, summed over every
            ''' (i, j) pair whose names match GroupI and GroupJ, ignoring case. GroupLevel 0 to 5
            ''' picks the Major, Minor, Sub, Sub2, Sub3 or MajorSubmodel arrays. If no name matches,
            ''' or GroupLevel is outside 0 to 5, the return value is never assigned and the function
            ''' returns Nothing, so callers must check for that. Repeated names add into the same
            ''' array, so every matching pair is included in the result.
            ''' </summary>
            Function MakeHeatFlowTransient(GroupLevel As Byte, GroupI As String, GroupJ As String) As Single(,)

                Dim i, j, tmmTime As Integer
                Dim TotalHeatFlows(,) As Single

                ' Every case follows the same steps and differs only in which names array and heat
                ' flow array it reads.
                Select Case GroupLevel
                    Case 0
                        ' ReDim with an upper bound of 6 gives seven rows. Rows 0 to 5 are cleared
                        ' and filled below, and row 6 keeps the default value of 0 that ReDim
                        ' gives it.
                        ReDim TotalHeatFlows(6, MajorGroupHeatFlows.GetUpperBound(1))
                        For tmmTime = 0 To MajorGroupHeatFlows.GetUpperBound(1)
                            TotalHeatFlows(0, tmmTime) = 0
                            TotalHeatFlows(1, tmmTime) = 0
                            TotalHeatFlows(2, tmmTime) = 0
                            TotalHeatFlows(3, tmmTime) = 0
                            TotalHeatFlows(4, tmmTime) = 0
                            TotalHeatFlows(5, tmmTime) = 0

                        Next tmmTime

                        ' The names array's position i is also the third index of the heat flow
                        ' array. For example, with SubGroupNames {"A","b","C"}, GroupI "B" and
                        ' GroupJ "c", the pair i=1, j=2 is summed.
                        For i = 0 To MajorGroupNames.GetUpperBound(0)

                            If MajorGroupNames(i).ToUpper = GroupI.ToUpper Then
                                For j = 0 To MajorGroupNames.GetUpperBound(0)
                                    If MajorGroupNames(j).ToUpper = GroupJ.ToUpper Then
                                        For tmmTime = 0 To MajorGroupHeatFlows.GetUpperBound(1)

                                            ' Source components are reordered on output: output
                                            ' row 0 takes source row 1, row 1 takes 3, row 2 takes
                                            ' 0, and row 3 takes 2. Rows 4 and 5 keep their
                                            ' positions.
                                            TotalHeatFlows(0, tmmTime) += MajorGroupHeatFlows(1, tmmTime, i, j)
                                            TotalHeatFlows(1, tmmTime) += MajorGroupHeatFlows(3, tmmTime, i, j)
                                            TotalHeatFlows(2, tmmTime) += MajorGroupHeatFlows(0, tmmTime, i, j)
                                            TotalHeatFlows(3, tmmTime) += MajorGroupHeatFlows(2, tmmTime, i, j)
                                            TotalHeatFlows(4, tmmTime) += MajorGroupHeatFlows(4, tmmTime, i, j)
                                            TotalHeatFlows(5, tmmTime) += MajorGroupHeatFlows(5, tmmTime, i, j)

                                        Next tmmTime

                                        ' Assigning here, inside the match, means the result stays
                                        ' Nothing unless at least one pair matches. Later matches
                                        ' keep adding into the same array reference.
                                        MakeHeatFlowTransient = TotalHeatFlows
                                    End If
                                Next
                            End If
                        Next i
                    ' The minor-group level uses the same steps as level 0, with MinorGroupNames
                    ' and MinorGroupHeatFlows.
                    Case 1
                        ReDim TotalHeatFlows(6, MinorGroupHeatFlows.GetUpperBound(1))
                        For tmmTime = 0 To MinorGroupHeatFlows.GetUpperBound(1)
                            TotalHeatFlows(0, tmmTime) = 0
                            TotalHeatFlows(1, tmmTime) = 0
                            TotalHeatFlows(2, tmmTime) = 0
                            TotalHeatFlows(3, tmmTime) = 0
                            TotalHeatFlows(4, tmmTime) = 0
                            TotalHeatFlows(5, tmmTime) = 0

                        Next tmmTime

                        For i = 0 To MinorGroupNames.GetUpperBound(0)

                            If MinorGroupNames(i).ToUpper = GroupI.ToUpper Then
                                For j = 0 To MinorGroupNames.GetUpperBound(0)
                                    If MinorGroupNames(j).ToUpper = GroupJ.ToUpper Then
                                        For tmmTime = 0 To MinorGroupHeatFlows.GetUpperBound(1)

                                            TotalHeatFlows(0, tmmTime) += MinorGroupHeatFlows(1, tmmTime, i, j)
                                            TotalHeatFlows(1, tmmTime) += MinorGroupHeatFlows(3, tmmTime, i, j)
                                            TotalHeatFlows(2, tmmTime) += MinorGroupHeatFlows(0, tmmTime, i, j)
                                            TotalHeatFlows(3, tmmTime) += MinorGroupHeatFlows(2, tmmTime, i, j)
                                            TotalHeatFlows(4, tmmTime) += MinorGroupHeatFlows(4, tmmTime, i, j)
                                            TotalHeatFlows(5, tmmTime) += MinorGroupHeatFlows(5, tmmTime, i, j)

                                        Next tmmTime

                                        MakeHeatFlowTransient = TotalHeatFlows
                                    End If
                                Next
                            End If
                        Next i
                    ' The subgroup level uses the same steps, with SubGroupNames and
                    ' SubGroupHeatFlows.
                    Case 2
                        ReDim TotalHeatFlows(6, SubGroupHeatFlows.GetUpperBound(1))
                        For tmmTime = 0 To SubGroupHeatFlows.GetUpperBound(1)
                            TotalHeatFlows(0, tmmTime) = 0
                            TotalHeatFlows(1, tmmTime) = 0
                            TotalHeatFlows(2, tmmTime) = 0
                            TotalHeatFlows(3, tmmTime) = 0
                            TotalHeatFlows(4, tmmTime) = 0
                            TotalHeatFlows(5, tmmTime) = 0

                        Next tmmTime

                        For i = 0 To SubGroupNames.GetUpperBound(0)

                            If SubGroupNames(i).ToUpper = GroupI.ToUpper Then
                                For j = 0 To SubGroupNames.GetUpperBound(0)
                                    If SubGroupNames(j).ToUpper = GroupJ.ToUpper Then
                                        For tmmTime = 0 To SubGroupHeatFlows.GetUpperBound(1)

                                            TotalHeatFlows(0, tmmTime) += SubGroupHeatFlows(1, tmmTime, i, j)
                                            TotalHeatFlows(1, tmmTime) += SubGroupHeatFlows(3, tmmTime, i, j)
                                            TotalHeatFlows(2, tmmTime) += SubGroupHeatFlows(0, tmmTime, i, j)
                                            TotalHeatFlows(3, tmmTime) += SubGroupHeatFlows(2, tmmTime, i, j)
                                            TotalHeatFlows(4, tmmTime) += SubGroupHeatFlows(4, tmmTime, i, j)
                                            TotalHeatFlows(5, tmmTime) += SubGroupHeatFlows(5, tmmTime, i, j)

                                        Next tmmTime

                                        MakeHeatFlowTransient = TotalHeatFlows
                                    End If
                                Next
                            End If
                        Next i
                    ' The second subgroup level uses the same steps, with Sub2GroupNames and
                    ' Sub2GroupHeatFlows.
                    Case 3
                        ReDim TotalHeatFlows(6, Sub2GroupHeatFlows.GetUpperBound(1))
                        For tmmTime = 0 To Sub2GroupHeatFlows.GetUpperBound(1)
                            TotalHeatFlows(0, tmmTime) = 0
                            TotalHeatFlows(1, tmmTime) = 0
                            TotalHeatFlows(2, tmmTime) = 0
                            TotalHeatFlows(3, tmmTime) = 0
                            TotalHeatFlows(4, tmmTime) = 0
                            TotalHeatFlows(5, tmmTime) = 0

                        Next tmmTime

                        For i = 0 To Sub2GroupNames.GetUpperBound(0)

                            If Sub2GroupNames(i).ToUpper = GroupI.ToUpper Then
                                For j = 0 To Sub2GroupNames.GetUpperBound(0)
                                    If Sub2GroupNames(j).ToUpper = GroupJ.ToUpper Then
                                        For tmmTime = 0 To Sub2GroupHeatFlows.GetUpperBound(1)

                                            TotalHeatFlows(0, tmmTime) += Sub2GroupHeatFlows(1, tmmTime, i, j)
                                            TotalHeatFlows(1, tmmTime) += Sub2GroupHeatFlows(3, tmmTime, i, j)
                                            TotalHeatFlows(2, tmmTime) += Sub2GroupHeatFlows(0, tmmTime, i, j)
                                            TotalHeatFlows(3, tmmTime) += Sub2GroupHeatFlows(2, tmmTime, i, j)
                                            TotalHeatFlows(4, tmmTime) += Sub2GroupHeatFlows(4, tmmTime, i, j)
                                            TotalHeatFlows(5, tmmTime) += Sub2GroupHeatFlows(5, tmmTime, i, j)

                                        Next tmmTime

                                        MakeHeatFlowTransient = TotalHeatFlows
                                    End If
                                Next
                            End If
                        Next i
                    ' The third subgroup level uses the same steps, with Sub3GroupNames and
                    ' Sub3GroupHeatFlows.
                    Case 4
                        ReDim TotalHeatFlows(6, Sub3GroupHeatFlows.GetUpperBound(1))
                        For tmmTime = 0 To Sub3GroupHeatFlows.GetUpperBound(1)
                            TotalHeatFlows(0, tmmTime) = 0
                            TotalHeatFlows(1, tmmTime) = 0
                            TotalHeatFlows(2, tmmTime) = 0
                            TotalHeatFlows(3, tmmTime) = 0
                            TotalHeatFlows(4, tmmTime) = 0
                            TotalHeatFlows(5, tmmTime) = 0

                        Next tmmTime

                        For i = 0 To Sub3GroupNames.GetUpperBound(0)

                            If Sub3GroupNames(i).ToUpper = GroupI.ToUpper Then
                                For j = 0 To Sub3GroupNames.GetUpperBound(0)
                                    If Sub3GroupNames(j).ToUpper = GroupJ.ToUpper Then
                                        For tmmTime = 0 To Sub3GroupHeatFlows.GetUpperBound(1)

                                            TotalHeatFlows(0, tmmTime) += Sub3GroupHeatFlows(1, tmmTime, i, j)
                                            TotalHeatFlows(1, tmmTime) += Sub3GroupHeatFlows(3, tmmTime, i, j)
                                            TotalHeatFlows(2, tmmTime) += Sub3GroupHeatFlows(0, tmmTime, i, j)
                                            TotalHeatFlows(3, tmmTime) += Sub3GroupHeatFlows(2, tmmTime, i, j)
                                            TotalHeatFlows(4, tmmTime) += Sub3GroupHeatFlows(4, tmmTime, i, j)
                                            TotalHeatFlows(5, tmmTime) += Sub3GroupHeatFlows(5, tmmTime, i, j)

                                        Next tmmTime

                                        MakeHeatFlowTransient = TotalHeatFlows
                                    End If
                                Next
                            End If
                        Next i
                    ' The major-submodel level uses the same steps, with MajorSubmodelGroupNames
                    ' and MajorSubmodelGroupHeatFlows.
                    Case 5
                        ReDim TotalHeatFlows(6, MajorSubmodelGroupHeatFlows.GetUpperBound(1))
                        For tmmTime = 0 To MajorSubmodelGroupHeatFlows.GetUpperBound(1)
                            TotalHeatFlows(0, tmmTime) = 0
                            TotalHeatFlows(1, tmmTime) = 0
                            TotalHeatFlows(2, tmmTime) = 0
                            TotalHeatFlows(3, tmmTime) = 0
                            TotalHeatFlows(4, tmmTime) = 0
                            TotalHeatFlows(5, tmmTime) = 0

                        Next tmmTime

                        For i = 0 To MajorSubmodelGroupNames.GetUpperBound(0)

                            If MajorSubmodelGroupNames(i).ToUpper = GroupI.ToUpper Then
                                For j = 0 To MajorSubmodelGroupNames.GetUpperBound(0)
                                    If MajorSubmodelGroupNames(j).ToUpper = GroupJ.ToUpper Then
                                        For tmmTime = 0 To MajorSubmodelGroupHeatFlows.GetUpperBound(1)

                                            TotalHeatFlows(0, tmmTime) += MajorSubmodelGroupHeatFlows(1, tmmTime, i, j)
                                            TotalHeatFlows(1, tmmTime) += MajorSubmodelGroupHeatFlows(3, tmmTime, i, j)
                                            TotalHeatFlows(2, tmmTime) += MajorSubmodelGroupHeatFlows(0, tmmTime, i, j)
                                            TotalHeatFlows(3, tmmTime) += MajorSubmodelGroupHeatFlows(2, tmmTime, i, j)
                                            TotalHeatFlows(4, tmmTime) += MajorSubmodelGroupHeatFlows(4, tmmTime, i, j)
                                            TotalHeatFlows(5, tmmTime) += MajorSubmodelGroupHeatFlows(5, tmmTime, i, j)

                                        Next tmmTime

                                        MakeHeatFlowTransient = TotalHeatFlows
                                    End If
                                Next
                            End If
                        Next i
                End Select
            End Function

            ''' <summary>
            ''' For each TMM conductor, builds "Submodel.Node" keys for both ends, resolves them to
            ''' indices through Temps.GetNodeIndex, resolves the conductor's own key through
            ''' Conds.GetNodeIndex, and stores a numeric type code. Any lookup that returns -1
            ''' records the conductor's Submodel once, and one message box then lists all such
            ''' submodels.
            ''' </summary>
            Sub MakeCondLinks()
                Dim RiskSubmodelIndex As Integer
                Dim CondTimeIndex As Integer
                Dim bCondJIsReversed As Boolean = False
                Dim ErrorFound As Boolean = False
                ' Upper bound 100 gives room for 101 distinct submodel names before the merge step
                ' below resizes the array.
                Dim RiskSubmodels(100) As String
                Dim RiskSubmodelCount As Integer = 0

                ' Returns early, before any shared array is resized, when there is no network or
                ' node heat flows are turned off. PercentCompleteNetwork is reset only after these
                ' two checks pass.
                If IsNothing(TMMNetwork) Then Exit Sub
                If HFCalculateNodes = False Then Exit Sub
                PercentCompleteNetwork = 0
                If TMMNetwork.tmmConductors.Count = 0 Then Exit Sub
                With TMMNetwork
                    ' All five arrays are indexed by conductor position, 0 to Count-1.
                    ' MakeCondLinksPt2 relies on these allocations being in place before it
                    ' starts.
                    ReDim CondLinks(.tmmConductors.Count - 1)
                    ReDim CondNodeIMaster(.tmmConductors.Count - 1)
                    ReDim CondNodeICondIndex(.tmmConductors.Count - 1)
                    ReDim CondNodeJMaster(.tmmConductors.Count - 1)
                    ReDim CondNodeJCondIndex(.tmmConductors.Count - 1)
                    ' J-side ordering is detected from the first two conductors only. If both have
                    ' a nonzero IndexForNodeJ, each conductor's J key is stored at that index
                    ' instead of at its own position, and the later sort is skipped. With fewer
                    ' than two conductors the mode is never reversed.
                    If .tmmConductors.Count > 1 AndAlso .tmmConductors(0).IndexForNodeJ <> 0 AndAlso .tmmConductors(1).IndexForNodeJ <> 0 Then
                        bCondJIsReversed = True
                    End If

                    ' In threaded mode this thread handles positions 0 to Int((Count-1)/2) and
                    ' MakeCondLinksPt2 handles the rest. For example, with Count 10 this thread
                    ' handles 0 to 4 and the other handles 5 to 9; with Count 11 this thread
                    ' handles 0 to 5 and the other handles 6 to 10.
                    If tarpPreference.ProcessHeatFlowsWithThreads Then
                        Dim SecondHalfThread As New System.Threading.Thread(AddressOf MakeCondLinksPt2)
                        SecondHalfThread.IsBackground = True
                        SecondHalfThread.Priority = Threading.ThreadPriority.Highest
                        SecondHalfThread.Start()
                        For CondTimeIndex = 0 To Int((.tmmConductors.Count - 1) / 2)
                            ' Progress is measured against this thread's half. The guard
                            ' CondTimeIndex > 1, evaluated first by AndAlso, keeps the division
                            ' from running when the half-range is 0. The 100L literal makes the
                            ' multiply use Long. Progress rises by at most 1 per conductor. For
                            ' example, with Count 201 the half is 100 and progress reaches 1 at
                            ' index 2.
                            If CondTimeIndex > 1 AndAlso CSng(CondTimeIndex * 100L / Int((.tmmConductors.Count - 1) / 2)) > PercentCompleteNetwork Then
                                PercentCompleteNetwork += CByte(1)
                                If PercentCompleteNetwork > 100 Then PercentCompleteNetwork = 100
                            End If
                            ' The key is the submodel name with dots removed and ends trimmed,
                            ' then ".", then the node number with any minus sign removed. For
                            ' example, SubmodelI "WALL " with NodeI -12 gives "WALL.12".
                            CondNodeIMaster(CondTimeIndex) = .tmmConductors(CondTimeIndex).SubmodelI.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).NodeI.ToString.Replace("-", "")
                            CondNodeICondIndex(CondTimeIndex) = CondTimeIndex
                            ' In reversed mode the J key and its conductor index go to slot
                            ' IndexForNodeJ. The J lookup below reads that same slot, so it finds
                            ' the key just written.
                            If bCondJIsReversed = True Then
                                CondNodeJMaster(.tmmConductors(CondTimeIndex).IndexForNodeJ) = .tmmConductors(CondTimeIndex).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).NodeJ.ToString.Replace("-", "")
                                CondNodeJCondIndex(.tmmConductors(CondTimeIndex).IndexForNodeJ) = CondTimeIndex
                            Else
                                CondNodeJMaster(CondTimeIndex) = .tmmConductors(CondTimeIndex).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).NodeJ.ToString.Replace("-", "")
                                CondNodeJCondIndex(CondTimeIndex) = CondTimeIndex
                            End If

                            ' The conductor key uses the conductor's own Submodel, not SubmodelI
                            ' or SubmodelJ, and keeps any minus sign in CondNo.
                            CondLinks(CondTimeIndex).CondNo = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).CondNo.ToString
                            CondLinks(CondTimeIndex).NodeIIndex = Temps.GetNodeIndex(CondNodeIMaster(CondTimeIndex).Replace("-", ""))
                            ' Temps.GetNodeIndex returns -1 when no node matches. The submodel is
                            ' then added to RiskSubmodels only if it is not already there, so each
                            ' name appears once.
                            If CondLinks(CondTimeIndex).NodeIIndex = -1 Then
                                ErrorFound = True
                                If RiskSubmodelCount = 0 Then
                                    RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                    RiskSubmodelCount += 1
                                Else
                                    For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                        If RiskSubmodels(RiskSubmodelIndex) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim Then Exit For
                                    Next
                                    ' A VB For loop that runs to its end leaves the counter one
                                    ' past the last value. RiskSubmodelIndex equals RiskSubmodelCount
                                    ' only when no entry matched and Exit For was not taken, so
                                    ' the submodel is new and is appended.
                                    If RiskSubmodelIndex = RiskSubmodelCount Then
                                        RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                        RiskSubmodelCount += 1
                                    End If
                                End If
                            End If

                            If bCondJIsReversed = True Then
                                CondLinks(CondTimeIndex).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(.tmmConductors(CondTimeIndex).IndexForNodeJ))
                            Else
                                CondLinks(CondTimeIndex).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(CondTimeIndex).Replace("-", ""))
                            End If
                            ' The J-side miss is recorded the same way as the I-side miss, so a
                            ' conductor with both ends missing still adds its submodel only once.
                            If CondLinks(CondTimeIndex).NodeJIndex = -1 Then
                                ErrorFound = True
                                If RiskSubmodelCount = 0 Then
                                    RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                    RiskSubmodelCount += 1
                                Else
                                    For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                        If RiskSubmodels(RiskSubmodelIndex) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim Then Exit For
                                    Next
                                    If RiskSubmodelIndex = RiskSubmodelCount Then
                                        RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                        RiskSubmodelCount += 1
                                    End If
                                End If
                            End If
                            ' The first lookup removes minus signs. If it misses, the second
                            ' lookup removes spaces from the key instead and keeps any minus sign.
                            CondLinks(CondTimeIndex).CondIndex = Conds.GetNodeIndex(CondLinks(CondTimeIndex).CondNo.Replace("-", ""))
                            If CondLinks(CondTimeIndex).CondIndex = -1 Then CondLinks(CondTimeIndex).CondIndex = Conds.GetNodeIndex(CondLinks(CondTimeIndex).CondNo.Replace(" ", ""))
                            ' For "L", the code starts at 0 and becomes 1 when NodeI is negative
                            ' or 2 when only NodeJ is negative. NodeI is tested first, so both
                            ' ends negative gives 1. "R" gives 5 and "Rk" gives 10. Any other type
                            ' string leaves CondType as it was.
                            If .tmmConductors(CondTimeIndex).CondType = "L" Then
                                CondLinks(CondTimeIndex).CondType = 0
                                If .tmmConductors(CondTimeIndex).NodeI < 0 Then
                                    CondLinks(CondTimeIndex).CondType = 1
                                ElseIf .tmmConductors(CondTimeIndex).NodeJ < 0 Then
                                    CondLinks(CondTimeIndex).CondType = 2
                                End If
                            ElseIf .tmmConductors(CondTimeIndex).CondType = "R" Then
                                CondLinks(CondTimeIndex).CondType = 5
                            ElseIf .tmmConductors(CondTimeIndex).CondType = "Rk" Then
                                CondLinks(CondTimeIndex).CondType = 10
                            End If

                        Next
                        ' Spins until MakeCondLinksPt2 finishes. Only after that are the upper
                        ' half of the arrays and RiskSubmodelsPt2 complete, which the sort and the
                        ' error merge below depend on.
                        Do While SecondHalfThread.IsAlive
                            'await until SecondHalfThread.IsAlive = False
                        Loop
                        ' MakeCondLinksPt2 trims RiskSubmodelsPt2 to the number of names it found,
                        ' so a nonzero length means the other thread had at least one lookup miss.
                        If RiskSubmodelsPt2.Length > 0 Then ErrorFound = True
                    Else
                        ' The single-thread path does the same per-conductor work over all
                        ' positions, with progress measured against Count-1.
                        For CondTimeIndex = 0 To .tmmConductors.Count - 1
                            If CondTimeIndex > 1 AndAlso CSng(CondTimeIndex * 100L / (TMMNetwork.tmmConductors.Count - 1)) > PercentCompleteNetwork Then
                                PercentCompleteNetwork += CByte(1)
                                If PercentCompleteNetwork > 100 Then PercentCompleteNetwork = 100
                            End If
                            CondNodeIMaster(CondTimeIndex) = .tmmConductors(CondTimeIndex).SubmodelI.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).NodeI.ToString.Replace("-", "")
                            CondNodeICondIndex(CondTimeIndex) = CondTimeIndex
                            If bCondJIsReversed = True Then
                                CondNodeJMaster(.tmmConductors(CondTimeIndex).IndexForNodeJ) = .tmmConductors(CondTimeIndex).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).NodeJ.ToString.Replace("-", "")
                                CondNodeJCondIndex(.tmmConductors(CondTimeIndex).IndexForNodeJ) = CondTimeIndex
                            Else
                                CondNodeJMaster(CondTimeIndex) = .tmmConductors(CondTimeIndex).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).NodeJ.ToString.Replace("-", "")
                                CondNodeJCondIndex(CondTimeIndex) = CondTimeIndex
                            End If

                            CondLinks(CondTimeIndex).CondNo = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim & "." & .tmmConductors(CondTimeIndex).CondNo.ToString
                            CondLinks(CondTimeIndex).NodeIIndex = Temps.GetNodeIndex(CondNodeIMaster(CondTimeIndex))
                            If CondLinks(CondTimeIndex).NodeIIndex = -1 Then
                                ErrorFound = True
                                If RiskSubmodelCount = 0 Then
                                    RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                    RiskSubmodelCount += 1
                                Else
                                    For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                        If RiskSubmodels(RiskSubmodelIndex) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim Then Exit For
                                    Next
                                    If RiskSubmodelIndex = RiskSubmodelCount Then
                                        RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                        RiskSubmodelCount += 1
                                    End If
                                End If
                            End If

                            If bCondJIsReversed = True Then
                                CondLinks(CondTimeIndex).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(.tmmConductors(CondTimeIndex).IndexForNodeJ))
                            Else
                                CondLinks(CondTimeIndex).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(CondTimeIndex))
                            End If
                            If CondLinks(CondTimeIndex).NodeJIndex = -1 Then
                                ErrorFound = True
                                If RiskSubmodelCount = 0 Then
                                    RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                    RiskSubmodelCount += 1
                                Else
                                    For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                        If RiskSubmodels(RiskSubmodelIndex) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim Then Exit For
                                    Next
                                    If RiskSubmodelIndex = RiskSubmodelCount Then
                                        RiskSubmodels(RiskSubmodelCount) = .tmmConductors(CondTimeIndex).Submodel.Replace(".", "").Trim
                                        RiskSubmodelCount += 1
                                    End If
                                End If
                            End If
                            CondLinks(CondTimeIndex).CondIndex = Conds.GetNodeIndex(CondLinks(CondTimeIndex).CondNo.Replace("-", ""))
                            If CondLinks(CondTimeIndex).CondIndex = -1 Then CondLinks(CondTimeIndex).CondIndex = Conds.GetNodeIndex(CondLinks(CondTimeIndex).CondNo.Replace(" ", ""))
                            If .tmmConductors(CondTimeIndex).CondType = "L" Then
                                CondLinks(CondTimeIndex).CondType = 0
                                If .tmmConductors(CondTimeIndex).NodeI < 0 Then
                                    CondLinks(CondTimeIndex).CondType = 1
                                ElseIf .tmmConductors(CondTimeIndex).NodeJ < 0 Then
                                    CondLinks(CondTimeIndex).CondType = 2
                                End If
                            ElseIf .tmmConductors(CondTimeIndex).CondType = "R" Then
                                CondLinks(CondTimeIndex).CondType = 5
                            ElseIf .tmmConductors(CondTimeIndex).CondType = "Rk" Then
                                CondLinks(CondTimeIndex).CondType = 10
                            End If

                        Next
                    End If

                    ' In normal mode the J keys sit in conductor order, so they are sorted over
                    ' the full range with CondNodeJCondIndex passed as the companion array. The
                    ' NodeJIndex lookups above have already used the unsorted keys, and
                    ' CondNodeIMaster is not sorted.
                    If bCondJIsReversed = False Then
                        QuickSort(CondNodeJMaster, 0, .tmmConductors.Count - 1, True, CompareOptions.LongThenString, CondNodeJCondIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeCondLinks", False)
                    End If

                    If ErrorFound = True Then
                        Dim ErrorMsg As String = vbCrLf
                        ' Merges the other thread's names into RiskSubmodels, skipping duplicates.
                        ' ReDim Preserve sizes the array to exactly RiskSubmodelCount+1 before
                        ' each append.
                        If tarpPreference.ProcessHeatFlowsWithThreads Then
                            For CondTimeIndex = 0 To RiskSubmodelsPt2.GetUpperBound(0)
                                For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                    If RiskSubmodels(RiskSubmodelIndex) = RiskSubmodelsPt2(CondTimeIndex) Then Exit For
                                Next
                                If RiskSubmodelIndex = RiskSubmodelCount Then
                                    ReDim Preserve RiskSubmodels(RiskSubmodelCount)
                                    RiskSubmodels(RiskSubmodelCount) = RiskSubmodelsPt2(CondTimeIndex)
                                    RiskSubmodelCount += 1
                                End If
                            Next

                        End If
                        ' Each submodel goes on its own line after the leading line break in
                        ' ErrorMsg.
                        For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                            ErrorMsg = ErrorMsg & RiskSubmodels(RiskSubmodelIndex) & vbCrLf
                        Next
                        MsgBox("WARNING: The following Submodels were found in the TMM Conductor Blocks and referenced nodes that were not found in node data:" & ErrorMsg & "This could be an indication of inconsistent Input/Output files specified, Unbuilt Submodels, or an error in COVeR")
                    End If
                End With
            End Sub


            ''' <summary>
            ''' Runs on the background thread started by MakeCondLinks and does the same
            ''' per-conductor work for positions Int((Count-1)/2)+1 to Count-1. It writes into the
            ''' shared arrays without allocating them, does not update progress, and collects its
            ''' misses in the shared RiskSubmodelsPt2 array.
            ''' </summary>
            Sub MakeCondLinksPt2()
                Dim RiskSubmodelIndex As Integer
                Dim ConductorIndex As Integer
                Dim bCondJIsReversed As Boolean = False
                Dim ErrorFound As Boolean = False
                Dim RiskSubmodelCount As Integer = 0
                ' Allocated fresh on each run, with 101 slots, so names from an earlier run do not
                ' carry over.
                ReDim RiskSubmodelsPt2(100)
                With TMMNetwork

                    ' The reversed-mode test is repeated here from the same two conductors, so
                    ' this thread makes the same choice as MakeCondLinks.
                    If .tmmConductors.Count > 1 AndAlso .tmmConductors(0).IndexForNodeJ <> 0 AndAlso .tmmConductors(1).IndexForNodeJ <> 0 Then
                        bCondJIsReversed = True
                    End If

                    ' The start position is one past the last position handled by MakeCondLinks.
                    ' For example, with Count 10 this thread handles 5 to 9.
                    For ConductorIndex = (Int((.tmmConductors.Count - 1) / 2) + 1) To .tmmConductors.Count - 1
                        CondNodeIMaster(ConductorIndex) = .tmmConductors(ConductorIndex).SubmodelI.Replace(".", "").Trim & "." & .tmmConductors(ConductorIndex).NodeI.ToString.Replace("-", "")
                        CondNodeICondIndex(ConductorIndex) = ConductorIndex
                        If bCondJIsReversed = True Then
                            CondNodeJMaster(.tmmConductors(ConductorIndex).IndexForNodeJ) = .tmmConductors(ConductorIndex).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(ConductorIndex).NodeJ.ToString.Replace("-", "")
                            CondNodeJCondIndex(.tmmConductors(ConductorIndex).IndexForNodeJ) = ConductorIndex
                        Else
                            CondNodeJMaster(ConductorIndex) = .tmmConductors(ConductorIndex).SubmodelJ.Replace(".", "").Trim & "." & .tmmConductors(ConductorIndex).NodeJ.ToString.Replace("-", "")
                            CondNodeJCondIndex(ConductorIndex) = ConductorIndex
                        End If

                        CondLinks(ConductorIndex).CondNo = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim & "." & .tmmConductors(ConductorIndex).CondNo.ToString
                        CondLinks(ConductorIndex).NodeIIndex = Temps.GetNodeIndex(CondNodeIMaster(ConductorIndex).Replace("-", ""))
                        ' Misses are deduplicated within this thread only. MakeCondLinks removes
                        ' duplicates across both threads when it merges the lists.
                        If CondLinks(ConductorIndex).NodeIIndex = -1 Then
                            ErrorFound = True
                            If RiskSubmodelCount = 0 Then
                                RiskSubmodelsPt2(RiskSubmodelCount) = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim
                                RiskSubmodelCount += 1
                            Else
                                For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                    If RiskSubmodelsPt2(RiskSubmodelIndex) = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim Then Exit For
                                Next
                                If RiskSubmodelIndex = RiskSubmodelCount Then
                                    RiskSubmodelsPt2(RiskSubmodelCount) = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim
                                    RiskSubmodelCount += 1
                                End If
                            End If
                        End If

                        If bCondJIsReversed = True Then
                            CondLinks(ConductorIndex).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(.tmmConductors(ConductorIndex).IndexForNodeJ))
                        Else
                            CondLinks(ConductorIndex).NodeJIndex = Temps.GetNodeIndex(CondNodeJMaster(ConductorIndex).Replace("-", ""))
                        End If
                        If CondLinks(ConductorIndex).NodeJIndex = -1 Then
                            ErrorFound = True
                            If RiskSubmodelCount = 0 Then
                                RiskSubmodelsPt2(RiskSubmodelCount) = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim
                                RiskSubmodelCount += 1
                            Else
                                For RiskSubmodelIndex = 0 To RiskSubmodelCount - 1
                                    If RiskSubmodelsPt2(RiskSubmodelIndex) = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim Then Exit For
                                Next
                                If RiskSubmodelIndex = RiskSubmodelCount Then
                                    RiskSubmodelsPt2(RiskSubmodelCount) = .tmmConductors(ConductorIndex).Submodel.Replace(".", "").Trim
                                    RiskSubmodelCount += 1
                                End If
                            End If
                        End If
                        ' The conductor key is resolved with the same two-step lookup as in
                        ' MakeCondLinks, first without minus signs and then without spaces.
                        CondLinks(ConductorIndex).CondIndex = Conds.GetNodeIndex(CondLinks(ConductorIndex).CondNo.Replace("-", ""))
                        If CondLinks(ConductorIndex).CondIndex = -1 Then CondLinks(ConductorIndex).CondIndex = Conds.GetNodeIndex(CondLinks(ConductorIndex).CondNo.Replace(" ", ""))
                        ' The type codes are assigned by the same rules as in MakeCondLinks.
                        If .tmmConductors(ConductorIndex).CondType = "L" Then
                            CondLinks(ConductorIndex).CondType = 0
                            If .tmmConductors(ConductorIndex).NodeI < 0 Then
                                CondLinks(ConductorIndex).CondType = 1
                            ElseIf .tmmConductors(ConductorIndex).NodeJ < 0 Then
                                CondLinks(ConductorIndex).CondType = 2
                            End If
                        ElseIf .tmmConductors(ConductorIndex).CondType = "R" Then
                            CondLinks(ConductorIndex).CondType = 5
                        ElseIf .tmmConductors(ConductorIndex).CondType = "Rk" Then
                            CondLinks(ConductorIndex).CondType = 10
                        End If

                    Next
                End With
                ' Trims the array to the names actually found. With no misses the upper bound is
                ' -1, which gives an empty array, so MakeCondLinks sees Length 0.
                ReDim Preserve RiskSubmodelsPt2(RiskSubmodelCount - 1)
            End Sub
        End Class
    End Class

End Class
End Namespace
