' Prepares the data shared by ten worker methods and runs them: five sorted, level-by-level lists
' of submodel group names, each ending in "Misc", and a node-name table that maps every grouped
' node to a slot in the level-5 list. It then sizes ten four-dimensional arrays, one per worker,
' and starts all ten together. It waits for them to finish and adds the nine lettered arrays B
' through J into the unlettered Sub3SubmodelGroupHeatFlows. The total is handed on to
' PopulateSubmodelHFMatrixUp and then MakeAverageSubmodelHeatFlows, in that order. Importing
' System.Double lets Double's shared members be used without qualification.
Imports System.Double

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase

#Region "BHM Members"
        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Runs in three phases: build the name lists and node table, run the ten workers, then
            ''' combine their arrays. Every array it fills is a member of the enclosing class, not a
            ''' local, so the workers and the follow-on methods can all reach the same data.
            ''' </summary>
            Sub MakeSubmodelHeatFlowsAthruJ()
                Dim thisSubmodelGroups As tarpGroupCollection
                Dim MajorGroupCount As Int32
                Dim MinorGroupCount As Int32
                Dim SubGroupCount As Int32
                Dim Sub2GroupCount As Int32
                Dim Sub3GroupCount As Int32
                Dim GroupIndex As Int32
                Dim TimestepIndex As Int32
                Dim MajorIndex As Int32
                Dim MinorIndex As Int32
                Dim SubIndex As Int32
                Dim Sub2Index As Int32
                Dim Sub3Index As Int32

                Dim SubNodeIndex As Int32

                Dim DurStopWatch As New Stopwatch

                DurStopWatch.Reset()
                ' ExecStopWatch starts running here and is never read or stopped. DurStopWatch is
                ' stopped at the end of the method, but its elapsed time is not used here.
                Dim ExecStopWatch As Stopwatch = Stopwatch.StartNew()
                DurStopWatch.Start()

                ' With no conductors the method returns at once, before any name list or heat-flow
                ' array is resized, so data from an earlier call is left unchanged.
                If IsNothing(TMMNetwork.tmmConductors) Then Exit Sub
                If TMMNetwork.tmmConductors.Count < 1 Then Exit Sub

                ' The progress value is reset before work begins, so a reading taken during this
                ' run starts from zero.
                PercentCompleteSubmodel = 0

                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If

                ' The group list is read straight from Temps, so the group count and each
                ' GroupLevel come from there. Only levels 1 through 5 are placed in a list.
                thisSubmodelGroups = Temps.LocalSubmodelGroups

                MajorGroupCount = 0
                MinorGroupCount = 0
                SubGroupCount = 0
                Sub2GroupCount = 0
                Sub3GroupCount = 0

                ' The upper bound is set to the group count, which gives one more slot than there
                ' are groups. Each group adds at most one name to any one level list, so a list
                ' holds at most Count names and still has room for "Misc" at index Count.
                ReDim MajorSubmodelGroupNames(thisSubmodelGroups.Count)
                ReDim MinorSubmodelGroupNames(thisSubmodelGroups.Count)
                ReDim SubSubmodelGroupNames(thisSubmodelGroups.Count)
                ReDim Sub2SubmodelGroupNames(thisSubmodelGroups.Count)
                ReDim Sub3SubmodelGroupNames(thisSubmodelGroups.Count)

                ' Each group goes into its own level's list. If it has nodes, it is also copied
                ' into every deeper level. For example, a level-2 group with nodes appears in the
                ' Minor, Sub, Sub2 and Sub3 lists. This keeps every node-bearing group present in
                ' the level-5 list, which the node table below depends on.
                For GroupIndex = 0 To thisSubmodelGroups.Count - 1
                    'Increment group count based on Group Level
                    Select Case thisSubmodelGroups(GroupIndex).GroupLevel
                        Case 1
                            MajorSubmodelGroupNames(MajorGroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                            MajorGroupCount += 1
                        Case 2
                            MinorSubmodelGroupNames(MinorGroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                            MinorGroupCount += 1
                        Case 3
                            SubSubmodelGroupNames(SubGroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                            SubGroupCount += 1
                        Case 4
                            Sub2SubmodelGroupNames(Sub2GroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                            Sub2GroupCount += 1
                        Case 5
                            Sub3SubmodelGroupNames(Sub3GroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                            Sub3GroupCount += 1
                    End Select
                    'assign all lower level groups to  to this group's group
                    If thisSubmodelGroups(GroupIndex).NodesInGroup.GetUpperBound(0) > 0 Then
                        ' NodesInGroup is read as 1-based, so an upper bound above 0 means at
                        ' least one node. The loop starts one level below the group's own level
                        ' and runs to 5. For a level-5 group it does not run at all.
                        For SubIndex = thisSubmodelGroups(GroupIndex).GroupLevel + 1 To 5
                            Select Case SubIndex
                                Case 1
                                    MajorSubmodelGroupNames(MajorGroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                                    MajorGroupCount += 1
                                Case 2
                                    MinorSubmodelGroupNames(MinorGroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                                    MinorGroupCount += 1
                                Case 3
                                    SubSubmodelGroupNames(SubGroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                                    SubGroupCount += 1
                                Case 4
                                    Sub2SubmodelGroupNames(Sub2GroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                                    Sub2GroupCount += 1
                                Case 5
                                    Sub3SubmodelGroupNames(Sub3GroupCount) = thisSubmodelGroups(GroupIndex).GroupName
                                    Sub3GroupCount += 1
                            End Select
                        Next
                    End If
                Next

                ' "Misc" is written just past the last real name. The ReDim Preserve below then
                ' trims each list so that "Misc" is its last element. For example, with 3 Sub3
                ' names, "Misc" sits at index 3 and the upper bound is 3.
                MajorSubmodelGroupNames(MajorGroupCount) = "Misc"
                MinorSubmodelGroupNames(MinorGroupCount) = "Misc"
                SubSubmodelGroupNames(SubGroupCount) = "Misc"
                Sub2SubmodelGroupNames(Sub2GroupCount) = "Misc"
                Sub3SubmodelGroupNames(Sub3GroupCount) = "Misc"

                'Execute Quick Sort of Submodel group names

                ReDim Preserve MajorSubmodelGroupNames(MajorGroupCount)
                ReDim Preserve MinorSubmodelGroupNames(MinorGroupCount)
                ReDim Preserve SubSubmodelGroupNames(SubGroupCount)
                ReDim Preserve Sub2SubmodelGroupNames(Sub2GroupCount)
                ReDim Preserve Sub3SubmodelGroupNames(Sub3GroupCount)

                ' Each sort stops at GetUpperBound(0) - 1, so "Misc" is left out and stays last.
                ' With 3 names plus Misc, indexes 0 to 2 are sorted and index 3 is not touched.
                ' The binary searches below depend on this sorted order.
                QuickSort(MajorSubmodelGroupNames, 0, MajorSubmodelGroupNames.GetUpperBound(0) - 1,
                      True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlowsAofD", False)
                QuickSort(MinorSubmodelGroupNames, 0, MinorSubmodelGroupNames.GetUpperBound(0) - 1,
                      True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlowsAofD", False)
                QuickSort(SubSubmodelGroupNames, 0, SubSubmodelGroupNames.GetUpperBound(0) - 1,
                      True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlowsAofD", False)
                QuickSort(Sub2SubmodelGroupNames, 0, Sub2SubmodelGroupNames.GetUpperBound(0) - 1,
                      True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlowsAofD", False)
                QuickSort(Sub3SubmodelGroupNames, 0, Sub3SubmodelGroupNames.GetUpperBound(0) - 1,
                      True, CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeSubmodelHeatFlowsAofF", False)


                ' There is one array per worker, each sized (8, NoTimesteps + 1, n + 1, n + 1),
                ' where n is Sub3GroupCount. The last two dimensions therefore include the "Misc"
                ' slot. The ReDim clears every array, so each call starts from zero in all ten.
                ReDim Sub3SubmodelGroupHeatFlows(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsB(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsC(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsD(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsE(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsF(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsG(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsH(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsI(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3SubmodelGroupHeatFlowsJ(7, (Temps.NoTimesteps), Sub3GroupCount, Sub3GroupCount)
                ' The node table starts with room for 1001 entries and grows in steps of 1000 as
                ' needed. Only row 4 of NodeSubmodelGroupAssignments, the level-5 slot, is filled
                ' in this method.
                ReDim NodeSubmodelGroupAssignments(4, 1000)
                ReDim NodeSubmodelGroupNames(1000)
                ReDim NodeSubmodelGroupIndexes(1000)
                SubNodeIndex = 0

                ' Walks each group's nodes in order and records, for each node, its name, its
                ' position in the table, and the index of its group in the sorted level-5 list.
                For GroupIndex = 0 To thisSubmodelGroups.Count - 1
                    If thisSubmodelGroups(GroupIndex).NodesInGroup.GetUpperBound(0) > 0 Then
                        Select Case thisSubmodelGroups(GroupIndex).GroupLevel
                            Case 1
                                ' All five branches search the same list in the same way: the
                                ' group's own name in the level-5 list, excluding "Misc". This
                                ' works because the first loop copied every node-bearing group
                                ' into that list. A result of -1 sends the group's nodes to
                                ' "Misc".
                                Sub3Index = BinarySearch(thisSubmodelGroups(GroupIndex).GroupName, Sub3SubmodelGroupNames,
                                        CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            Case 2
                                Sub3Index = BinarySearch(thisSubmodelGroups(GroupIndex).GroupName, Sub3SubmodelGroupNames,
                                        CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            Case 3
                                Sub3Index = BinarySearch(thisSubmodelGroups(GroupIndex).GroupName, Sub3SubmodelGroupNames,
                                                CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            Case 4
                                Sub3Index = BinarySearch(thisSubmodelGroups(GroupIndex).GroupName, Sub3SubmodelGroupNames,
                                                    CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                            Case 5
                                Sub3Index = BinarySearch(thisSubmodelGroups(GroupIndex).GroupName, Sub3SubmodelGroupNames,
                                                        CompareOptions.LongThenString, -1, Sub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                        End Select
                    End If
                    ' For a group with no nodes the upper bound is 0 or less, so this loop does
                    ' not run and the Sub3Index left over from an earlier group is never used.
                    For SubIndex = 1 To thisSubmodelGroups(GroupIndex).NodesInGroup.GetUpperBound(0)
                        ' A name that was not found maps to the last index of the level-5 list,
                        ' which is "Misc". For example, with 3 real names, an unmatched node is
                        ' assigned slot 3.
                        If Sub3Index = -1 Then
                            NodeSubmodelGroupAssignments(4, SubNodeIndex) = Sub3SubmodelGroupNames.GetUpperBound(0)
                            NodeSubmodelGroupNames(SubNodeIndex) = thisSubmodelGroups(GroupIndex).NodesInGroup(SubIndex)
                            NodeSubmodelGroupIndexes(SubNodeIndex) = SubNodeIndex
                        Else
                            NodeSubmodelGroupAssignments(4, SubNodeIndex) = Sub3Index
                            NodeSubmodelGroupNames(SubNodeIndex) = thisSubmodelGroups(GroupIndex).NodesInGroup(SubIndex)
                            NodeSubmodelGroupIndexes(SubNodeIndex) = SubNodeIndex
                        End If
                        SubNodeIndex += 1
                        ' Growth happens once the next write position passes the current upper
                        ' bound. All three arrays are grown together so they stay the same length
                        ' and share one index.
                        If SubNodeIndex > NodeSubmodelGroupAssignments.GetUpperBound(1) Then
                            ReDim Preserve NodeSubmodelGroupAssignments(4, SubNodeIndex + 1000)
                            ReDim Preserve NodeSubmodelGroupNames(SubNodeIndex + 1000)
                            ReDim Preserve NodeSubmodelGroupIndexes(SubNodeIndex + 1000)
                        End If
                    Next
                Next
                ' The arrays are trimmed so the last entry is the last node written. After this,
                ' all three arrays have upper bound SubNodeIndex - 1.
                ReDim Preserve NodeSubmodelGroupAssignments(4, SubNodeIndex - 1)
                ReDim Preserve NodeSubmodelGroupNames(SubNodeIndex - 1)
                ReDim Preserve NodeSubmodelGroupIndexes(SubNodeIndex - 1)

                'leaves nodelabels sorted
                QuickSort(NodeSubmodelGroupNames, 0, NodeSubmodelGroupNames.GetUpperBound(0),
                      True, CompareOptions.LongThenString, NodeSubmodelGroupIndexes, Nothing, Nothing, Nothing, -1, False,
                      "tarpBinaryHeatMap.MakeSubmodelHeatFlowsAofD", False)

                Dim Directions() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim FourthIndex As Int32 = 0
                Dim NameSoFar As String = ""
                Dim OldName As String = ""
                Dim NewName As String = ""
                Dim fParallelRun As Boolean = True

                ' The guard requires a first conductor as well as a conductor list. If it fails,
                ' no worker runs, but the summing and follow-on calls below still run on the
                ' freshly cleared arrays.
                If Not IsNothing(TMMNetwork) AndAlso Not IsNothing(TMMNetwork.tmmConductors) AndAlso Not IsNothing(TMMNetwork.tmmConductors(0)) Then

                    'Create the 10 Threads for Updating this Binary Heat Map

                    SubmodelAofJDone = False
                    ' All ten done flags are cleared before any worker starts. The wait loop below
                    ' spins until every flag reads True, so this stops a True left over from an
                    ' earlier call from ending the wait too early.
                    SubmodelBofJDone = False
                    SubmodelCofJDone = False
                    SubmodelDofJDone = False
                    SubmodelEofJDone = False
                    SubmodelFofJDone = False
                    SubmodelGofJDone = False
                    SubmodelHofJDone = False
                    SubmodelIofJDone = False
                    SubmodelJofJDone = False

                    ' fParallelRun is set to True just above, so this branch is the one taken.
                    ' Parallel.Invoke returns only after all ten actions have finished.
                    If fParallelRun Then
                        Parallel.Invoke(Sub() MakeSubmodelHeatFlowsAofJ(),
                            Sub() MakeSubmodelHeatFlowsBofJ(),
                            Sub() MakeSubmodelHeatFlowsCofJ(),
                            Sub() MakeSubmodelHeatFlowsDofJ(),
                            Sub() MakeSubmodelHeatFlowsEofJ(),
                            Sub() MakeSubmodelHeatFlowsFofJ(),
                            Sub() MakeSubmodelHeatFlowsGofJ(),
                            Sub() MakeSubmodelHeatFlowsHofJ(),
                            Sub() MakeSubmodelHeatFlowsIofJ(),
                            Sub() MakeSubmodelHeatFlowsJofJ())
                    Else
                        ' Each thread runs one of the ten workers. The thread objects are class
                        ' members so that the Join calls below can reach them.
                        FirstSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsAofJ))
                        SecondSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsBofJ))
                        ThirdSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsCofJ))
                        FourthSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsDofJ))
                        FifthSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsEofJ))
                        SixthSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsFofJ))
                        SeventhSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsGofJ))
                        EighthSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsHofJ))
                        NinthSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsIofJ))
                        TenthSubmodelHFThread = New System.Threading.Thread(New System.Threading.ThreadStart(AddressOf MakeSubmodelHeatFlowsJofJ))

                        ' Background threads do not keep the process alive at exit. Highest
                        ' priority asks the scheduler to favour these threads over the others in
                        ' the process.
                        FirstSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        FirstSubmodelHFThread.IsBackground = True
                        ' BeginThreadAffinity acts on the thread that calls it, here the thread
                        ' running this method. It is called ten times in this branch, and that
                        ' count must match the ten EndThreadAffinity calls made after the joins.
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        FirstSubmodelHFThread.Start()

                        SecondSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        SecondSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        SecondSubmodelHFThread.Start()

                        ThirdSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        ThirdSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        ThirdSubmodelHFThread.Start()

                        FourthSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        FourthSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        FourthSubmodelHFThread.Start()

                        FifthSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        FifthSubmodelHFThread.IsBackground = True
                        FifthSubmodelHFThread.Start()
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core

                        SixthSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        SixthSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        SixthSubmodelHFThread.Start()

                        SeventhSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        SeventhSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        SeventhSubmodelHFThread.Start()

                        EighthSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        EighthSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        EighthSubmodelHFThread.Start()


                        NinthSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        NinthSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        NinthSubmodelHFThread.Start()

                        TenthSubmodelHFThread.Priority = Threading.ThreadPriority.Highest
                        TenthSubmodelHFThread.IsBackground = True
                        Threading.Thread.BeginThreadAffinity()          'Allow this thread to be assigned to its own processor core
                        TenthSubmodelHFThread.Start()

                    End If
                End If
                If fParallelRun Then
                    ' Spins until all ten done flags are True. The loop body does no work, so this
                    ' thread stays busy the whole time it waits.
                    Do While Not (SubmodelAofJDone AndAlso SubmodelBofJDone AndAlso SubmodelCofJDone AndAlso SubmodelDofJDone AndAlso SubmodelEofJDone AndAlso SubmodelFofJDone AndAlso SubmodelGofJDone AndAlso SubmodelHofJDone AndAlso SubmodelIofJDone) OrElse Not SubmodelJofJDone
                        'wait for all threads to end before skipping past this loop 
                        Dim FinishAllWorkBeforeContinuing As Int32 = 1
                    Loop
                Else
                    ' Join blocks until each thread has finished, so the summing below only reads
                    ' arrays that no worker is still writing.
                    FirstSubmodelHFThread.Join()
                    SecondSubmodelHFThread.Join()
                    ThirdSubmodelHFThread.Join()
                    FourthSubmodelHFThread.Join()
                    FifthSubmodelHFThread.Join()
                    SixthSubmodelHFThread.Join()
                    SeventhSubmodelHFThread.Join()
                    EighthSubmodelHFThread.Join()
                    NinthSubmodelHFThread.Join()
                    TenthSubmodelHFThread.Join()
                    ' Ten calls, to balance the ten BeginThreadAffinity calls made while the
                    ' threads were being started.
                    For AffinityCount As Integer = 1 To 10
                        Threading.Thread.EndThreadAffinity()
                    Next
                End If
                'Add up each thread's Heatflow matices to make total in Submodel HeatflowsA of J
                For TimestepIndex = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(0)
                    ' The loop variable names do not match the dimensions they walk. The outer
                    ' loop covers the first dimension, 0 to 7. This one covers the second, 0 to
                    ' NoTimesteps - 1. The two inner loops cover the group-by-group dimensions,
                    ' including the "Misc" slot at index n.
                    For Sub3Index = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(1) - 1
                        For MajorIndex = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(2)
                            For MinorIndex = 0 To Sub3SubmodelGroupHeatFlows.GetUpperBound(3)

                                ' Each worker writes its own array, so all ten could run without
                                ' sharing a target. Adding B through J into the unlettered array
                                ' leaves it holding the combined total.
                                Sub3SubmodelGroupHeatFlows(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) += (
                                                        Sub3SubmodelGroupHeatFlowsB(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsC(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsD(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsE(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsF(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsG(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsH(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsI(TimestepIndex, Sub3Index, MajorIndex, MinorIndex) _
                                                        + Sub3SubmodelGroupHeatFlowsJ(TimestepIndex, Sub3Index, MajorIndex, MinorIndex))

                            Next MinorIndex
                        Next MajorIndex
                    Next Sub3Index
                Next TimestepIndex
                ' Runs only after the combine step, so any read it makes of
                ' Sub3SubmodelGroupHeatFlows sees the combined values.
                ' MakeAverageSubmodelHeatFlows is called after it.
                PopulateSubmodelHFMatrixUp()
                MakeAverageSubmodelHeatFlows()

                ' The completion line is written only when a log stream exists, as at the start.
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Submodel HeatFlows")
                    CoverLogStream.Flush()
                End If
                ' Stopping the timer is the last step of the method.
                DurStopWatch.Stop()

            End Sub


        End Class

#End Region

    End Class


End Class
End Namespace
