' Builds sorted group-name lists for five group levels, assigns every listed node to a level-5
' group index, then sizes ten same-shaped heat-flow arrays and runs ten tasks concurrently before
' adding their arrays into Sub3GroupHeatFlows. Names come from Temps.LocalGroups, and any group
' that holds nodes is copied into every deeper level, so its nodes can always find their group's
' name at level 5. Each level list ends with a "Misc" entry, which takes nodes whose group name is
' not found. The fields below are the state shared with the task methods, so they are filled
' before the tasks start. After the sum, PopulateHFMatrixUp, PopulateHFSuperMatrixUp and
' MakeAverageGroupHeatFlows run strictly in that order.
Imports System
Imports System.Math
Imports System.Threading

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpBinaryHeatMap
            ''' <summary>
            ''' Set to 0 at the start of each group build; as a Byte it can only hold 0 to 255.
            ''' </summary>
            Public PercentCompleteGroup As Byte

            ''' <summary>
            ''' The second index is a node slot and the first runs 0 to 4; this method writes only
            ''' row 4, which holds the slot's index into Sub3GroupNames.
            ''' </summary>
            Private NodeGroupAssignments(,) As Integer
            ''' <summary>
            ''' Filled with 0 to k-1 in collection order before the sort, so each entry starts equal
            ''' to its own position.
            ''' </summary>
            Private NodeGroupIndexes() As Integer  'An index of nodes already in alphabetical group sequence
            ''' <summary>
            ''' One node name per slot, listed once for each group that lists it, then sorted.
            ''' </summary>
            Private NodeGroupNames() As String
            ''' <summary>
            ''' Each level array holds its level's names sorted, and the last element is always
            ''' "Misc", which stays outside the sorted range.
            ''' </summary>
            Public MajorGroupNames() As String
            Public MinorGroupNames() As String
            Public SubGroupNames() As String
            Public Sub2GroupNames() As String
            Public Sub3GroupNames() As String
            ''' <summary>
            ''' Shape is (0..7, timestep 0..NoTimesteps, level-5 group, level-5 group); group index
            ''' Sub3GroupCount is the "Misc" entry. After the tasks finish it holds the total of all
            ''' ten arrays.
            ''' </summary>
            Public Sub3GroupHeatFlows(,,,) As Single
            ''' <summary>
            ''' Each of B to J has the same shape as Sub3GroupHeatFlows and is added into it element
            ''' by element once every task has ended.
            ''' </summary>
            Public Sub3GroupHeatFlowsB(,,,) As Single
            Private Sub3GroupHeatFlowsC(,,,) As Single
            Private Sub3GroupHeatFlowsD(,,,) As Single
            Private Sub3GroupHeatFlowsE(,,,) As Single
            Private Sub3GroupHeatFlowsF(,,,) As Single
            Private Sub3GroupHeatFlowsG(,,,) As Single
            Private Sub3GroupHeatFlowsH(,,,) As Single
            Private Sub3GroupHeatFlowsI(,,,) As Single
            Private Sub3GroupHeatFlowsJ(,,,) As Single



            ''' <summary>
            ''' Order matters: the name lists, then node assignments, then array sizing, then the
            ''' parallel tasks, the sum, and finally the populate and average steps that use the
            ''' summed array.
            ''' </summary>
            Public Sub MakeGroupHeatFlowsSub3AthruJ()
                Dim MajorGroupCount As Integer
                Dim MinorGroupCount As Integer
                Dim SubGroupCount As Integer
                Dim Sub2GroupCount As Integer
                Dim Sub3GroupCount As Integer
                Dim Sub3GroupIndex As Integer
                Dim k As Integer
                Dim MessageText As String = ""
                Dim LogMessage As String
                Dim Clock2 As System.Diagnostics.Stopwatch
                Dim GroupList As New tarpGroupCollection
                Dim NodeGroups As New tarpGroupCollection

                ' Second counts for the log are taken from ClockTime differences, not from Clock2.
                Clock2 = New System.Diagnostics.Stopwatch
                Clock2.Reset()
                Stopwatch.StartNew()
                Clock2.Start()
                Dim ClockTime As Date
                ClockTime = Now
                ' With no conductors there is nothing to build, so all fields keep their earlier
                ' contents.
                If IsNothing(TMMNetwork.tmmConductors) Then Exit Sub
                If TMMNetwork.tmmConductors.Count < 1 Then Exit Sub

                ' A nonzero Err.Number here aborts with a message box before any field is changed.
                If Err.Number <> 0 Then
                    MsgBox("Error in MakeGroupHeatFlowsSub3AthruJ:" & vbCrLf & Err.Description)
                    Exit Sub
                End If
                PercentCompleteGroup = 0

                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows")
                    coverGlobals.CoverLogStream.Flush()
                End If

                Sub3GroupCount = 0

                ' GroupList now refers to Temps.LocalGroups, so the empty collection created at
                ' its declaration is not used.
                GroupList = Temps.LocalGroups
                LogMessage = "Getting list of Groups at 5 levels"
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows:" & LogMessage)
                    coverGlobals.CoverLogStream.Flush()
                End If

                ' Count + 1 slots per level leaves room for "Misc" even if every group lands at
                ' one level.
                ReDim MajorGroupNames(GroupList.Count)
                ReDim MinorGroupNames(GroupList.Count)
                ReDim SubGroupNames(GroupList.Count)
                ReDim Sub2GroupNames(GroupList.Count)
                ReDim Sub3GroupNames(GroupList.Count)
                For i = 0 To GroupList.Count - 1
                    Select Case GroupList(i).GroupLevel
                        Case Is = 1
                            MajorGroupNames(MajorGroupCount) = GroupList(i).GroupName
                            MajorGroupCount += 1
                        Case Is = 2
                            MinorGroupNames(MinorGroupCount) = GroupList(i).GroupName
                            MinorGroupCount += 1
                        Case Is = 3
                            SubGroupNames(SubGroupCount) = GroupList(i).GroupName
                            SubGroupCount += 1
                        Case Is = 4
                            Sub2GroupNames(Sub2GroupCount) = GroupList(i).GroupName
                            Sub2GroupCount += 1
                        Case Is = 5
                            Sub3GroupNames(Sub3GroupCount) = GroupList(i).GroupName
                            Sub3GroupCount += 1
                    End Select

                    ' Node names are read from index 1, so an upper bound above 0 means at least
                    ' one node. Example: a level-2 group with nodes is also added to the level 3,
                    ' 4 and 5 lists. The Case 1 branch below never runs, because j starts at 2 or
                    ' more.
                    If GroupList(i).NodesInGroup.GetUpperBound(0) > 0 Then
                        'this group has nodes in it, so create matching groups in all higher groups above that one
                        'that exist if those groups don't already exist
                        For j = GroupList(i).GroupLevel + 1 To 5
                            Select Case j
                                Case Is = 1
                                    MajorGroupNames(MajorGroupCount) = GroupList(i).GroupName
                                    MajorGroupCount += 1
                                Case Is = 2
                                    MinorGroupNames(MinorGroupCount) = GroupList(i).GroupName
                                    MinorGroupCount += 1
                                Case Is = 3
                                    SubGroupNames(SubGroupCount) = GroupList(i).GroupName
                                    SubGroupCount += 1
                                Case Is = 4
                                    Sub2GroupNames(Sub2GroupCount) = GroupList(i).GroupName
                                    Sub2GroupCount += 1
                                Case Is = 5
                                    Sub3GroupNames(Sub3GroupCount) = GroupList(i).GroupName
                                    Sub3GroupCount += 1
                            End Select

                        Next

                    End If
                Next i

                ' If any level below the major level is empty, GroupList and the three LocalGroups
                ' collections are replaced with clones of tarpSession.tarpGroups. The node loop
                ' below then reads the clone, but the name lists built above are kept as they are.
                If MinorGroupCount = 0 Or SubGroupCount = 0 Or Sub2GroupCount = 0 Or Sub3GroupCount = 0 Then
                    'No ConductorGroups at some level
                    GroupList = tarpSession.tarpGroups.Clone()
                    Temps.LocalGroups = tarpSession.tarpGroups.Clone()
                    Heats.LocalGroups = tarpSession.tarpGroups.Clone()
                    Caps.LocalGroups = tarpSession.tarpGroups.Clone()
                End If

                ' "Misc" goes in the first unused slot of each level, and the trim below makes
                ' that slot the last one. Example: 3 level-5 names give Sub3GroupNames(0..3) with
                ' "Misc" at index 3.
                MajorGroupNames(MajorGroupCount) = "Misc"
                MinorGroupNames(MinorGroupCount) = "Misc"
                SubGroupNames(SubGroupCount) = "Misc"
                Sub2GroupNames(Sub2GroupCount) = "Misc"
                Sub3GroupNames(Sub3GroupCount) = "Misc"
                ReDim Preserve MajorGroupNames(MajorGroupCount)
                ReDim Preserve MinorGroupNames(MinorGroupCount)
                ReDim Preserve SubGroupNames(SubGroupCount)
                ReDim Preserve Sub2GroupNames(Sub2GroupCount)
                ReDim Preserve Sub3GroupNames(Sub3GroupCount)

                MessageText = "Time to make Group List:" & DateDiff(DateInterval.Second, ClockTime, Now)
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows:" & MessageText)
                    coverGlobals.CoverLogStream.Flush()
                End If
                ClockTime = Now
                LogMessage = "Sorting list of Groups at 5 levels"
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows:" & LogMessage)
                    coverGlobals.CoverLogStream.Flush()
                End If


                ' With no major group, the arrays and node data are not rebuilt.
                If MajorGroupCount = 0 Then
                    Exit Sub  'something is wrong
                End If
                ' The sort range ends at upper bound minus 1, so "Misc" is left out and stays
                ' last. BinarySearch later relies on this sorted order.
                QuickSort(MajorGroupNames, 0, MajorGroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                QuickSort(MinorGroupNames, 0, MinorGroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                QuickSort(SubGroupNames, 0, SubGroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                QuickSort(Sub2GroupNames, 0, Sub2GroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                QuickSort(Sub3GroupNames, 0, Sub3GroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                MessageText = MessageText & vbCrLf & "Time to sort Group List:" & DateDiff(DateInterval.Second, ClockTime, Now)
                ClockTime = Now
                LogMessage = "Dimensioning HeatFlow Arrays"
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows:" & LogMessage)
                    coverGlobals.CoverLogStream.Flush()
                End If
                ' Both group dimensions run 0 to Sub3GroupCount, so the "Misc" index fits.
                ' Example: Sub3GroupCount 3 and NoTimesteps 10 give 8 × 11 × 4 × 4 = 1408 values
                ' per array, 14080 across all ten.
                ReDim Sub3GroupHeatFlows(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsB(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsC(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsD(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsE(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsF(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsG(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsH(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsI(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)
                ReDim Sub3GroupHeatFlowsJ(7, Temps.NoTimesteps, Sub3GroupCount, Sub3GroupCount)


                ' Start with 1001 node slots; the loop below grows them 1000 at a time.
                ReDim NodeGroupAssignments(4, 1000)
                ReDim NodeGroupNames(1000)
                ReDim NodeGroupIndexes(1000)

                ' k is the next free node slot across all groups, so a node listed by two groups
                ' takes two slots.
                k = 0
                For i = 0 To GroupList.Count - 1
                    'index through the 16^3 sorted groups and assign their conductor list to all nodes
                    If GroupList(i).NodesInGroup.GetUpperBound(0) > 0 Then
                        ' All five levels do the same level-5 lookup, because every group with
                        ' nodes was copied into the level-5 list above.
                        Select Case GroupList(i).GroupLevel
                            Case Is = 1
                                ' The search covers 0 to upper bound minus 1, so "Misc" itself is
                                ' never matched; a result of -1 is treated below as not found.
                                Sub3GroupIndex = BinarySearch(GroupList(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)

                            Case Is = 2
                                Sub3GroupIndex = BinarySearch(GroupList(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)

                            Case Is = 3
                                Sub3GroupIndex = BinarySearch(GroupList(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)

                            Case Is = 4
                                Sub3GroupIndex = BinarySearch(GroupList(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)

                            Case Is = 5
                                Sub3GroupIndex = BinarySearch(GroupList(i).GroupName, Sub3GroupNames, CompareOptions.LongThenString, -1, Sub3GroupNames.GetUpperBound(0) - 1, -1)

                        End Select
                    End If

                    ' Index 0 of NodesInGroup is skipped, matching the upper-bound test above.
                    For j = 1 To GroupList(i).NodesInGroup.GetUpperBound(0)

                        'this assigns a connector group to a node
                        If Sub3GroupIndex = -1 Then
                            ' Not found sends the node to the last index of Sub3GroupNames, which
                            ' is "Misc".
                            NodeGroupAssignments(4, k) = Sub3GroupNames.GetUpperBound(0)
                            NodeGroupNames(k) = GroupList(i).NodesInGroup(j)
                            NodeGroupIndexes(k) = k
                        Else

                            NodeGroupAssignments(4, k) = Sub3GroupIndex
                            NodeGroupNames(k) = GroupList(i).NodesInGroup(j)
                            NodeGroupIndexes(k) = k                              'this is just     a counter here
                        End If
                        k += 1
                        ' Example: once k reaches 1001 the arrays grow to 2001 slots, so the next
                        ' write stays in range.
                        If k > NodeGroupAssignments.GetUpperBound(1) Then
                            ReDim Preserve NodeGroupAssignments(4, k + 1000)
                            ReDim Preserve NodeGroupNames(k + 1000)
                            ReDim Preserve NodeGroupIndexes(k + 1000)
                        End If
                    Next j
                Next i
                'resize all node arrays
                ReDim Preserve NodeGroupAssignments(4, k - 1)
                ' Trims to exactly k slots; if no node was assigned, k - 1 is -1 and the arrays
                ' end up empty.
                ReDim Preserve NodeGroupNames(k - 1)
                ReDim Preserve NodeGroupIndexes(k - 1)
                MessageText = "Time to make Node Group Assignments:" & DateDiff(DateInterval.Second, ClockTime, Now)
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows:" & MessageText)
                    coverGlobals.CoverLogStream.Flush()
                End If
                ClockTime = Now
                ' Only the names and NodeGroupIndexes are passed. Each index started equal to its
                ' own slot, so it can lead a sorted name back to its column in
                ' NodeGroupAssignments, which is not reordered.
                QuickSort(NodeGroupNames, 0, NodeGroupNames.GetUpperBound(0), True, Common.CompareOptions.LongThenString, NodeGroupIndexes, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.MakeGroupHeatFlows", False)
                MessageText = "Time to sort Node Group Assignments:" & DateDiff(DateInterval.Second, ClockTime, Now)
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making BHF Group HeatFlows:" & MessageText)
                    coverGlobals.CoverLogStream.Flush()
                End If
                ClockTime = Now

                Dim NodeNames() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                Dim HCNodeName As String = ""
                Dim HLNodeName As String = ""
                Dim HKNodeName As String = ""

                Dim SuccessfulHFRun As Boolean = True
                ' Turns off any active On Error handler, so errors from here on pass to the caller
                ' instead of being held in Err.
                On Error GoTo 0

                ' All ten tasks are started before any is waited on, so they run at the same time.
                ' Every field they share must already be set up at this point.
                Dim ThingsToDo(9) As Task
                For SubBlock As Integer = 0 To 9
                    Select Case SubBlock
                        Case 0


                            ThingsToDo(0) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3AofJ())


                        Case 1


                            ThingsToDo(1) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3BofJ())


                        Case 2


                            ThingsToDo(2) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3CofJ())


                        Case 3


                            ThingsToDo(3) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3DofJ())


                        Case 4


                            ThingsToDo(4) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3EofJ())


                        Case 5


                            ThingsToDo(5) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3FofJ())


                        Case 6


                            ThingsToDo(6) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3GofJ())

                        Case 7


                            ThingsToDo(7) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3HofJ())



                        Case 8


                            ThingsToDo(8) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3IofJ())


                        Case 9


                            ThingsToDo(9) = Task.Factory.StartNew(Sub() MakeGroupHeatFlowsSub3JofJ())

                    End Select


                Next
                ' Wait blocks until each task ends; an exception thrown inside a task comes out
                ' here wrapped in an AggregateException.
                For SubBlock As Integer = 0 To 9
                    ThingsToDo(SubBlock).Wait()
                Next


                ' The loop bounds come from Sub3GroupHeatFlows, which is valid because all ten
                ' arrays were sized alike. Example: 1.5 in the first array plus 0.5 in B, with
                ' zero elsewhere, leaves 2.0; arrays B to J are unchanged.
                For i = 0 To Sub3GroupHeatFlows.GetUpperBound(0)
                    For tstep = 0 To Sub3GroupHeatFlows.GetUpperBound(1)
                        For y = 0 To Sub3GroupHeatFlows.GetUpperBound(2)
                            For j = 0 To Sub3GroupHeatFlows.GetUpperBound(3)
                                Sub3GroupHeatFlows(i, tstep, y, j) += Sub3GroupHeatFlowsB(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsC(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsD(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsE(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsF(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsG(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsH(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsI(i, tstep, y, j) + _
                                    Sub3GroupHeatFlowsJ(i, tstep, y, j)

                            Next
                        Next
                    Next

                Next
                MessageText = MessageText & vbCrLf & "Time to calculate heat flows:" & DateDiff(DateInterval.Second, ClockTime, Now)

                ClockTime = Now
                ' PopulateHFMatrixUp runs on its own thread. PopulateHFSuperMatrixUp reads the
                ' Sub2/Sub1 group flows it fills, so Join comes first. ApartmentState has to be
                ' set before Start.
                coverGlobals.FirstGroupHFThread = New Threading.Thread(AddressOf PopulateHFMatrixUp)
                coverGlobals.FirstGroupHFThread.Priority = ThreadPriority.Highest
                coverGlobals.FirstGroupHFThread.ApartmentState = ApartmentState.STA

                ' BeginThreadAffinity tells the host that code depends on the physical OS thread
                ' until EndThreadAffinity. Join blocks here, so PopulateHFMatrixUp finishes before
                ' this method goes on.
                Thread.BeginThreadAffinity()
                coverGlobals.FirstGroupHFThread.Start()
                coverGlobals.FirstGroupHFThread.Join()
                Thread.EndThreadAffinity()
                PopulateHFSuperMatrixUp("")
                MessageText = MessageText & vbCrLf & "Time to propagate heat flows:" & DateDiff(DateInterval.Second, ClockTime, Now)
                ClockTime = Now
                ' Runs only after both populate steps have returned.
                MakeAverageGroupHeatFlows()
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Completed Making BHF Group HeatFlows")
                    coverGlobals.CoverLogStream.Flush()
                End If

                Clock2.Stop()
            End Sub
        End Class
    End Class
End Class
End Namespace
