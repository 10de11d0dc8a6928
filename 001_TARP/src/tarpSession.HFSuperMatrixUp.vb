' Builds collapsed heat-flow matrices for four nested grouping levels, where only the children of
' one chosen group keep their own rows and columns. It first sorts a copy of the major group
' names. For each level it then builds a name list of every major group plus that level's local
' groups, tags each local group with an ancestor found by walking up towards "Root", and sorts the
' list. Finally it walks every row/column pair of each level's detailed heat-flow matrix, maps
' each group to its own slot or to its ancestor's slot, and adds the flows there. The name lists
' must exist before the matrices are built, since every matrix lookup binary-searches them.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Office
Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Public Class tarpSession
Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
    Inherits CollectionBase
        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Expects MajorGroupNames, the four detailed name lists, their matching
            ''' ...GroupHeatFlows matrices and the Temps local-group tables to be filled already.
            ''' Every ...SuperGroup array is rebuilt from scratch on each call, driven by
            ''' ExpandedGroup.
            ''' </summary>
            Sub PopulateHFSuperMatrixUp(ByVal ExpandedGroup As String)
                ' Any runtime error jumps to errhandler, including a read at index -1 after a
                ' failed lookup below. Arrays rebuilt before the failure keep their new contents.
                On Error GoTo errhandler

                Dim i, j, k As Long
                Dim level As Byte
                Dim lastIndex As Integer
                Dim hasMisc As Boolean = False
                ' Sized like MajorGroupNames and filled with a copy, so sorting this copy leaves
                ' the source order untouched.
                ReDim MajorSuperGroupNames(MajorGroupNames.GetUpperBound(0))
                Dim rowIndex, colIndex As Integer
                Dim rowExpanded, colExpanded As Boolean

                For i = 0 To MajorGroupNames.GetUpperBound(0)
                    MajorSuperGroupNames(i) = MajorGroupNames(i)
                    If MajorGroupNames(i).ToUpper() = "MISC" Then
                        hasMisc = True
                    End If
                Next
                ' Sorting is required because every later BinarySearch against
                ' MajorSuperGroupNames uses the same LongThenString ordering. An unsorted list
                ' would make those searches miss.
                Common.QuickSort(MajorSuperGroupNames, 0, MajorSuperGroupNames.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)

                ' Levels 1 to 4 fill the Minor, Sub, Sub2 and Sub3 name lists in turn. The loop
                ' only sequences the four Case blocks, which reuse i and lastIndex.
                For level = 1 To 4
                    Select Case level
                        Case 1
                            ' Capacity is the major count plus the minor count. With 3 majors
                            ' (upper bound 2) and 5 minors (upper bound 4) the upper bound is 7,
                            ' giving 8 slots. Appending more level-1 local groups than
                            ' MinorGroupNames holds would write past the end and fall into
                            ' errhandler.
                            ReDim MinorSuperGroupNames(MajorGroupNames.GetUpperBound(0) + MinorGroupNames.GetUpperBound(0) + 1)
                            ReDim MinorSuperGroupParentNames(MajorGroupNames.GetUpperBound(0) + MinorGroupNames.GetUpperBound(0) + 1)
                            ReDim MinorSuperGroupLevel(MajorGroupNames.GetUpperBound(0) + MinorGroupNames.GetUpperBound(0) + 1)
                            ' Majors come first with level 1 and no parent name. That Nothing
                            ' parent is what later keeps them on their own row and column.
                            For i = 0 To MajorGroupNames.GetUpperBound(0)
                                MinorSuperGroupNames(i) = MajorSuperGroupNames(i)
                                MinorSuperGroupLevel(i) = 1
                            Next
                            ' lastIndex marks the last filled slot, so the first appended local
                            ' group lands right after the majors.
                            lastIndex = MajorGroupNames.GetUpperBound(0)
                            ' Scans every local group and keeps only those tagged with the current
                            ' level. LocalGroupLevel and LocalGroupList are read by the same index
                            ' i.
                            For i = 0 To Temps.LocalGroupList.GetUpperBound(0)
                                If Temps.LocalGroupLevel(i) = level Then
                                    ' Local groups that are already majors are skipped (-1 means
                                    ' not found), so no name appears twice in the list.
                                    If Common.BinarySearch(Temps.LocalGroupList(i), MajorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                        lastIndex = lastIndex + 1
                                        MinorSuperGroupNames(lastIndex) = Temps.LocalGroupList(i)
                                        MinorSuperGroupLevel(lastIndex) = level
                                        ' At level 1 the recorded parent is the direct parent,
                                        ' taken from the LocalGroups entry keyed by the group's
                                        ' own name.
                                        MinorSuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup
                                    End If
                                End If
                            Next
                            ' Trims the unused tail so the sort and later searches see only filled
                            ' entries. MinorSuperGroupLevel is not trimmed and keeps its full
                            ' size.
                            ReDim Preserve MinorSuperGroupNames(lastIndex)
                            ReDim Preserve MinorSuperGroupParentNames(lastIndex)
                            ' Parent names are passed alongside the names. The aggregation below
                            ' reads ParentNames at a position found in the sorted Names, so the
                            ' two arrays must stay paired through the sort.
                            Common.QuickSort(MinorSuperGroupNames, 0, MinorSuperGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, MinorSuperGroupParentNames, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

                        ' Same build as level 1, sized from SubGroupNames, except that the
                        ' recorded parent is looked up one step further.
                        Case 2
                            ReDim SubSuperGroupNames(MajorGroupNames.GetUpperBound(0) + SubGroupNames.GetUpperBound(0) + 1)
                            ReDim SubSuperGroupParentNames(MajorGroupNames.GetUpperBound(0) + SubGroupNames.GetUpperBound(0) + 1)
                            ReDim SubSuperGroupLevel(MajorGroupNames.GetUpperBound(0) + SubGroupNames.GetUpperBound(0) + 1)
                            For i = 0 To MajorGroupNames.GetUpperBound(0)
                                SubSuperGroupNames(i) = MajorSuperGroupNames(i)
                                SubSuperGroupLevel(i) = 1
                            Next
                            lastIndex = MajorGroupNames.GetUpperBound(0)
                            For i = 0 To Temps.LocalGroupList.GetUpperBound(0)
                                If Temps.LocalGroupLevel(i) = level Then
                                    If Common.BinarySearch(Temps.LocalGroupList(i), MajorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                        lastIndex = lastIndex + 1
                                        SubSuperGroupNames(lastIndex) = Temps.LocalGroupList(i)
                                        SubSuperGroupLevel(lastIndex) = level
                                        ' Walks up towards the ancestor whose own parent is
                                        ' "Root". If the parent's parent is Root, the parent is
                                        ' recorded; otherwise the grandparent is. E.g. chain g ->
                                        ' P -> G -> Root records G.
                                        If Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup = "Root" Then
                                            SubSuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup
                                        Else
                                            SubSuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup
                                        End If
                                    End If
                                End If
                            Next
                            ReDim Preserve SubSuperGroupNames(lastIndex)
                            ReDim Preserve SubSuperGroupParentNames(lastIndex)
                            Common.QuickSort(SubSuperGroupNames, 0, SubSuperGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, SubSuperGroupParentNames, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

                        ' Same build with up to three steps up. Each ElseIf climbs one more level,
                        ' and the final Else records the great-grandparent without checking for
                        ' Root.
                        Case 3
                            ReDim Sub2SuperGroupNames(MajorGroupNames.GetUpperBound(0) + Sub2GroupNames.GetUpperBound(0) + 1)
                            ReDim Sub2SuperGroupParentNames(MajorGroupNames.GetUpperBound(0) + Sub2GroupNames.GetUpperBound(0) + 1)
                            ReDim Sub2SuperGroupLevel(MajorGroupNames.GetUpperBound(0) + Sub2GroupNames.GetUpperBound(0) + 1)
                            For i = 0 To MajorGroupNames.GetUpperBound(0)
                                Sub2SuperGroupNames(i) = MajorSuperGroupNames(i)
                                Sub2SuperGroupLevel(i) = 1
                            Next
                            lastIndex = MajorGroupNames.GetUpperBound(0)
                            For i = 0 To Temps.LocalGroupList.GetUpperBound(0)
                                If Temps.LocalGroupLevel(i) = level Then
                                    If Common.BinarySearch(Temps.LocalGroupList(i), MajorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                        lastIndex = lastIndex + 1
                                        Sub2SuperGroupNames(lastIndex) = Temps.LocalGroupList(i)
                                        Sub2SuperGroupLevel(lastIndex) = level
                                        If Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup = "Root" Then
                                            Sub2SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup
                                        ElseIf Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup).ParentGroup = "Root" Then
                                            Sub2SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup
                                        Else
                                            Sub2SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup).ParentGroup
                                        End If
                                    End If
                                End If
                            Next
                            ReDim Preserve Sub2SuperGroupNames(lastIndex)
                            ReDim Preserve Sub2SuperGroupParentNames(lastIndex)
                            Common.QuickSort(Sub2SuperGroupNames, 0, Sub2SuperGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, Sub2SuperGroupParentNames, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

                        ' Level 4 tests up to three ancestors for a Root parent. E.g. chain g -> P
                        ' -> G -> GG -> Root fails the first two tests, passes the third, and
                        ' records GG.
                        Case 4
                            ReDim Sub3SuperGroupNames(MajorGroupNames.GetUpperBound(0) + Sub3GroupNames.GetUpperBound(0) + 1)
                            ReDim Sub3SuperGroupParentNames(MajorGroupNames.GetUpperBound(0) + Sub3GroupNames.GetUpperBound(0) + 1)
                            ReDim Sub3SuperGroupLevel(MajorGroupNames.GetUpperBound(0) + Sub3GroupNames.GetUpperBound(0) + 1)
                            For i = 0 To MajorGroupNames.GetUpperBound(0)
                                Sub3SuperGroupNames(i) = MajorSuperGroupNames(i)
                                Sub3SuperGroupLevel(i) = 1
                            Next
                            lastIndex = MajorGroupNames.GetUpperBound(0)
                            For i = 0 To Temps.LocalGroupList.GetUpperBound(0)
                                If Temps.LocalGroupLevel(i) = level Then
                                    If Common.BinarySearch(Temps.LocalGroupList(i), MajorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                        lastIndex = lastIndex + 1
                                        Sub3SuperGroupNames(lastIndex) = Temps.LocalGroupList(i)
                                        Sub3SuperGroupLevel(lastIndex) = level
                                        If Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup = "Root" Then
                                            Sub3SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup
                                        ElseIf Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup).ParentGroup = "Root" Then
                                            Sub3SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup
                                        ElseIf Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup).ParentGroup).ParentGroup = "Root" Then
                                            Sub3SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup).ParentGroup
                                        Else
                                            ' Fallback when none of the tested ancestors sits
                                            ' directly under Root: the fourth ancestor up is
                                            ' recorded.
                                            Sub3SuperGroupParentNames(lastIndex) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroupList(i)).ParentGroup).ParentGroup).ParentGroup).ParentGroup
                                        End If
                                    End If
                                End If
                            Next
                            ReDim Preserve Sub3SuperGroupNames(lastIndex)
                            ReDim Preserve Sub3SuperGroupParentNames(lastIndex)
                            Common.QuickSort(Sub3SuperGroupNames, 0, Sub3SuperGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, Sub3SuperGroupParentNames, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                    End Select
                Next

                ' A fresh ReDim zeroes every cell, so the sums below start from 0. The shape is 6
                ' planes by the source's second dimension by super rows by super columns; rows and
                ' columns both index Sub3SuperGroupNames.
                ReDim Sub3SuperGroupHeatFlows(5, Sub3GroupHeatFlows.GetUpperBound(1), Sub3SuperGroupNames.GetUpperBound(0), Sub3SuperGroupNames.GetUpperBound(0))
                ' Levels are aggregated deepest first. Each block reads and writes only its own
                ' level's arrays, so the order of the blocks does not change the results.
                For i = 0 To Sub3GroupNames.GetUpperBound(0)
                    ' Every detailed group is expected in the super list. A -1 here stops an
                    ' attached debugger; if execution continues, the ParentNames read at -1 raises
                    ' an error that errhandler reports.
                    rowIndex = Common.BinarySearch(Sub3GroupNames(i), Sub3SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    rowExpanded = False
                    If rowIndex = -1 Then
                        Debugger.Break()
                    End If
                    ' Collapse rule: a group whose recorded ancestor equals ExpandedGroup keeps
                    ' its own row. Any other group with an ancestor moves to that ancestor's row,
                    ' and majors (no ancestor) stay put. E.g. with ExpandedGroup "A", child x of A
                    ' stays on x's row, while child y of B is summed into B's row.
                    If Sub3SuperGroupParentNames(rowIndex) = ExpandedGroup Then
                        rowExpanded = True
                    ElseIf Not IsNothing(Sub3SuperGroupParentNames(rowIndex)) Then
                        ' Finds the ancestor's slot in the same sorted list. It is found when the
                        ' ancestor is one of the majors copied in at the start or another entry of
                        ' this list; otherwise -1 follows.
                        rowIndex = Common.BinarySearch(Sub3SuperGroupParentNames(rowIndex), Sub3SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    End If
                    If rowIndex = -1 Then
                        Debugger.Break()
                    End If
                    ' Columns use the same mapping as rows. Flows between two groups collapsed
                    ' into B therefore land on the diagonal cell (B, B).
                    For j = 0 To Sub3GroupNames.GetUpperBound(0)
                        colIndex = Common.BinarySearch(Sub3GroupNames(j), Sub3SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        colExpanded = False
                        If colIndex = -1 Then
                            Debugger.Break()
                        End If
                        If Sub3SuperGroupParentNames(colIndex) = ExpandedGroup Then
                            colExpanded = True
                        ElseIf Not IsNothing(Sub3SuperGroupParentNames(colIndex)) Then
                            colIndex = Common.BinarySearch(Sub3SuperGroupParentNames(colIndex), Sub3SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        End If
                        If colIndex = -1 Then
                            Debugger.Break()
                        End If
                        ' Adds all six planes for each second-dimension entry k. Several detailed
                        ' (i, j) pairs can map to one cell, which is why values are accumulated
                        ' instead of assigned. E.g. 2 from y1 to x plus 3 from y2 to x, with both
                        ' y under B, give 5 at (B, x).
                        For k = 0 To Sub3SuperGroupHeatFlows.GetUpperBound(1)
                            Sub3SuperGroupHeatFlows(0, k, rowIndex, colIndex) = Sub3SuperGroupHeatFlows(0, k, rowIndex, colIndex) + Sub3GroupHeatFlows(0, k, i, j)
                            Sub3SuperGroupHeatFlows(1, k, rowIndex, colIndex) = Sub3SuperGroupHeatFlows(1, k, rowIndex, colIndex) + Sub3GroupHeatFlows(1, k, i, j)
                            Sub3SuperGroupHeatFlows(2, k, rowIndex, colIndex) = Sub3SuperGroupHeatFlows(2, k, rowIndex, colIndex) + Sub3GroupHeatFlows(2, k, i, j)
                            Sub3SuperGroupHeatFlows(3, k, rowIndex, colIndex) = Sub3SuperGroupHeatFlows(3, k, rowIndex, colIndex) + Sub3GroupHeatFlows(3, k, i, j)
                            Sub3SuperGroupHeatFlows(4, k, rowIndex, colIndex) = Sub3SuperGroupHeatFlows(4, k, rowIndex, colIndex) + Sub3GroupHeatFlows(4, k, i, j)
                            Sub3SuperGroupHeatFlows(5, k, rowIndex, colIndex) = Sub3SuperGroupHeatFlows(5, k, rowIndex, colIndex) + Sub3GroupHeatFlows(5, k, i, j)
                        Next
                    Next
                Next

                ' Same aggregation for the Sub2 level, reading Sub2GroupHeatFlows into a freshly
                ' zeroed matrix sized by Sub2SuperGroupNames.
                ReDim Sub2SuperGroupHeatFlows(5, Sub2GroupHeatFlows.GetUpperBound(1), Sub2SuperGroupNames.GetUpperBound(0), Sub2SuperGroupNames.GetUpperBound(0))
                For i = 0 To Sub2GroupNames.GetUpperBound(0)
                    rowIndex = Common.BinarySearch(Sub2GroupNames(i), Sub2SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    rowExpanded = False
                    If rowIndex = -1 Then
                        Debugger.Break()
                    End If
                    If Sub2SuperGroupParentNames(rowIndex) = ExpandedGroup Then
                        rowExpanded = True
                    ElseIf Not IsNothing(Sub2SuperGroupParentNames(rowIndex)) Then
                        rowIndex = Common.BinarySearch(Sub2SuperGroupParentNames(rowIndex), Sub2SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    End If
                    If rowIndex = -1 Then
                        Debugger.Break()
                    End If
                    For j = 0 To Sub2GroupNames.GetUpperBound(0)
                        colIndex = Common.BinarySearch(Sub2GroupNames(j), Sub2SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        colExpanded = False
                        If colIndex = -1 Then
                            Debugger.Break()
                        End If
                        If Sub2SuperGroupParentNames(colIndex) = ExpandedGroup Then
                            colExpanded = True
                        ElseIf Not IsNothing(Sub2SuperGroupParentNames(colIndex)) Then
                            colIndex = Common.BinarySearch(Sub2SuperGroupParentNames(colIndex), Sub2SuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        End If
                        If colIndex = -1 Then
                            Debugger.Break()
                        End If
                        For k = 0 To Sub2SuperGroupHeatFlows.GetUpperBound(1)
                            Sub2SuperGroupHeatFlows(0, k, rowIndex, colIndex) = Sub2SuperGroupHeatFlows(0, k, rowIndex, colIndex) + Sub2GroupHeatFlows(0, k, i, j)
                            Sub2SuperGroupHeatFlows(1, k, rowIndex, colIndex) = Sub2SuperGroupHeatFlows(1, k, rowIndex, colIndex) + Sub2GroupHeatFlows(1, k, i, j)
                            Sub2SuperGroupHeatFlows(2, k, rowIndex, colIndex) = Sub2SuperGroupHeatFlows(2, k, rowIndex, colIndex) + Sub2GroupHeatFlows(2, k, i, j)
                            Sub2SuperGroupHeatFlows(3, k, rowIndex, colIndex) = Sub2SuperGroupHeatFlows(3, k, rowIndex, colIndex) + Sub2GroupHeatFlows(3, k, i, j)
                            Sub2SuperGroupHeatFlows(4, k, rowIndex, colIndex) = Sub2SuperGroupHeatFlows(4, k, rowIndex, colIndex) + Sub2GroupHeatFlows(4, k, i, j)
                            Sub2SuperGroupHeatFlows(5, k, rowIndex, colIndex) = Sub2SuperGroupHeatFlows(5, k, rowIndex, colIndex) + Sub2GroupHeatFlows(5, k, i, j)
                        Next
                    Next
                Next

                ' Same aggregation for the Sub level, reading SubGroupHeatFlows into a freshly
                ' zeroed matrix sized by SubSuperGroupNames.
                ReDim SubSuperGroupHeatFlows(5, SubGroupHeatFlows.GetUpperBound(1), SubSuperGroupNames.GetUpperBound(0), SubSuperGroupNames.GetUpperBound(0))
                For i = 0 To SubGroupNames.GetUpperBound(0)
                    rowIndex = Common.BinarySearch(SubGroupNames(i), SubSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    rowExpanded = False
                    If rowIndex = -1 Then
                        Debugger.Break()
                    End If
                    If SubSuperGroupParentNames(rowIndex) = ExpandedGroup Then
                        rowExpanded = True
                    ElseIf Not IsNothing(SubSuperGroupParentNames(rowIndex)) Then
                        rowIndex = Common.BinarySearch(SubSuperGroupParentNames(rowIndex), SubSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    End If
                    If rowIndex = -1 Then
                        Debugger.Break()
                    End If
                    For j = 0 To SubGroupNames.GetUpperBound(0)
                        colIndex = Common.BinarySearch(SubGroupNames(j), SubSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        colExpanded = False
                        If colIndex = -1 Then
                            Debugger.Break()
                        End If
                        If SubSuperGroupParentNames(colIndex) = ExpandedGroup Then
                            colExpanded = True
                        ElseIf Not IsNothing(SubSuperGroupParentNames(colIndex)) Then
                            colIndex = Common.BinarySearch(SubSuperGroupParentNames(colIndex), SubSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        End If
                        If colIndex = -1 Then
                            Debugger.Break()
                        End If
                        For k = 0 To SubSuperGroupHeatFlows.GetUpperBound(1)
                            SubSuperGroupHeatFlows(0, k, rowIndex, colIndex) = SubSuperGroupHeatFlows(0, k, rowIndex, colIndex) + SubGroupHeatFlows(0, k, i, j)
                            SubSuperGroupHeatFlows(1, k, rowIndex, colIndex) = SubSuperGroupHeatFlows(1, k, rowIndex, colIndex) + SubGroupHeatFlows(1, k, i, j)
                            SubSuperGroupHeatFlows(2, k, rowIndex, colIndex) = SubSuperGroupHeatFlows(2, k, rowIndex, colIndex) + SubGroupHeatFlows(2, k, i, j)
                            SubSuperGroupHeatFlows(3, k, rowIndex, colIndex) = SubSuperGroupHeatFlows(3, k, rowIndex, colIndex) + SubGroupHeatFlows(3, k, i, j)
                            SubSuperGroupHeatFlows(4, k, rowIndex, colIndex) = SubSuperGroupHeatFlows(4, k, rowIndex, colIndex) + SubGroupHeatFlows(4, k, i, j)
                            SubSuperGroupHeatFlows(5, k, rowIndex, colIndex) = SubSuperGroupHeatFlows(5, k, rowIndex, colIndex) + SubGroupHeatFlows(5, k, i, j)
                        Next
                    Next
                Next

                ' The Minor level differs: a name missing from MinorSuperGroupNames is skipped as
                ' a row and, inside, as a column, instead of breaking into the debugger.
                ReDim MinorSuperGroupHeatFlows(5, MinorGroupHeatFlows.GetUpperBound(1), MinorSuperGroupNames.GetUpperBound(0), MinorSuperGroupNames.GetUpperBound(0))
                For i = 0 To MinorGroupNames.GetUpperBound(0)
                    rowIndex = Common.BinarySearch(MinorGroupNames(i), MinorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                    rowExpanded = False
                    ' A skipped row means that group's outgoing flows are added nowhere in
                    ' MinorSuperGroupHeatFlows, and its cells stay at zero.
                    If Not rowIndex = -1 Then
                        If rowIndex = -1 Then
                            Debugger.Break()
                        End If
                        If MinorSuperGroupParentNames(rowIndex) = ExpandedGroup Then
                            rowExpanded = True
                        ElseIf Not IsNothing(MinorSuperGroupParentNames(rowIndex)) Then
                            rowIndex = Common.BinarySearch(MinorSuperGroupParentNames(rowIndex), MinorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                        End If
                        If rowIndex = -1 Then
                            Debugger.Break()
                        End If
                        For j = 0 To MinorGroupNames.GetUpperBound(0)
                            colIndex = Common.BinarySearch(MinorGroupNames(j), MinorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                            colExpanded = False
                            ' Same skip for columns: flows into a group missing from the list are
                            ' dropped for every row.
                            If Not colIndex = -1 Then
                                If colIndex = -1 Then
                                    Debugger.Break()
                                End If
                                If MinorSuperGroupParentNames(colIndex) = ExpandedGroup Then
                                    colExpanded = True
                                ElseIf Not IsNothing(MinorSuperGroupParentNames(colIndex)) Then
                                    colIndex = Common.BinarySearch(MinorSuperGroupParentNames(colIndex), MinorSuperGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                End If
                                If colIndex = -1 Then
                                    Debugger.Break()
                                End If
                                For k = 0 To MinorSuperGroupHeatFlows.GetUpperBound(1)
                                    MinorSuperGroupHeatFlows(0, k, rowIndex, colIndex) = MinorSuperGroupHeatFlows(0, k, rowIndex, colIndex) + MinorGroupHeatFlows(0, k, i, j)
                                    MinorSuperGroupHeatFlows(1, k, rowIndex, colIndex) = MinorSuperGroupHeatFlows(1, k, rowIndex, colIndex) + MinorGroupHeatFlows(1, k, i, j)
                                    MinorSuperGroupHeatFlows(2, k, rowIndex, colIndex) = MinorSuperGroupHeatFlows(2, k, rowIndex, colIndex) + MinorGroupHeatFlows(2, k, i, j)
                                    MinorSuperGroupHeatFlows(3, k, rowIndex, colIndex) = MinorSuperGroupHeatFlows(3, k, rowIndex, colIndex) + MinorGroupHeatFlows(3, k, i, j)
                                    MinorSuperGroupHeatFlows(4, k, rowIndex, colIndex) = MinorSuperGroupHeatFlows(4, k, rowIndex, colIndex) + MinorGroupHeatFlows(4, k, i, j)
                                    MinorSuperGroupHeatFlows(5, k, rowIndex, colIndex) = MinorSuperGroupHeatFlows(5, k, rowIndex, colIndex) + MinorGroupHeatFlows(5, k, i, j)
                                Next
                            End If
                        Next
                    End If
                Next

                ' Normal exit, so the message below appears only after an error.
                Exit Sub

' Shows the error text and returns. Nothing is rolled back, so callers may see some super-group
' arrays rebuilt and others left from an earlier call.
errhandler:
                MsgBox("Error in PopulateHFSuperMatrixUp:" & vbCrLf & Err.Description)

            End Sub

        End Class
    End Class
End Class
End Namespace
