' Builds HeatFlowMatrix from the precomputed pairwise heat-flow arrays for one timestep. The
' result is a string table with one column per connected pair of groups and eight rows: the two
' group names, then six flow values. MakeHeatFlowMatrixSuper_FirstTry picks the name list and flow
' array by GroupLevel (1 to 5, or 255). It walks only pairs with i < j and keeps a pair when its
' kind-0, kind-2 and kind-4 flows do not sum to zero. At level 2 it first builds a sorted combined
' name list with a parent list at the same indexes, so it keeps only minor-group pairs where one
' or both parents match ExpandedGroup. The matrix is reallocated on every recognised level and
' grows in steps of 100 columns, so callers should read it after the call and bound their loops by
' GetUpperBound(1).
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.IO.Compression
Imports System.Globalization

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase

        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Output of MakeHeatFlowMatrixSuper_FirstTry, filled in as (row, pair). Row 0 and row
            ''' 1 hold the two group names, and rows 2 to 7 hold flow values converted from Single
            ''' to String. Pairs sit in the second dimension because ReDim Preserve can only resize
            ''' the last one.
            ''' </summary>
            Public HeatFlowMatrix(,) As String
            ''' <summary>
            ''' Name list for GroupLevel 255; position i names row and column i of
            ''' MajorSubmodelGroupHeatFlows.
            ''' </summary>
            Public MajorSubmodelGroupNames() As String

            '1 Is connected to 2.
            'Only includes 1 group of flows.  Does not draw a legend.
            Public MajorGroupHeatFlows(,,,) As Single
            ''' <summary>
            ''' Each flow array is indexed (kind, timestep, i, j), with i and j as positions in the
            ''' matching name list. The builder only reads cells with i &lt; j, and it reads kinds 0
            ''' to 5.
            ''' </summary>
            Public MinorGroupHeatFlows(,,,) As Single
            Public SubGroupHeatFlows(,,,) As Single
            Public Sub2GroupHeatFlows(,,,) As Single
            ''' <summary>
            ''' Read only when GroupLevel is 255, paired with MajorSubmodelGroupNames.
            ''' </summary>
            Public MajorSubmodelGroupHeatFlows(,,,) As Single


            ''' <summary>
            ''' Replaces HeatFlowMatrix for the requested level and TimestepIndex, which must be a
            ''' valid timestep index of the chosen flow array. A GroupLevel other than 1 to 5 or 255
            ''' matches no Case, so the previous matrix is left as it was. ExpandedGroup is only
            ''' compared at level 2, where it must not be Nothing because ToUpper is called on it.
            ''' </summary>
            Sub MakeHeatFlowMatrixSuper_FirstTry(GroupLevel As Byte, ExpandedGroup As String, Optional ByVal TimestepIndex As Integer = 1)

                Dim i As Integer 'Major Group
                Dim j As Integer 'MinorGroup 
                Dim m As Integer 'Heat Flow counter
                Dim n As Integer 'Group Level Counter.

                'Make a secondary sorted list of major group names to iterate through.  Otherwise we miss some groups.
                Dim SortedMajorGroupNames(MajorGroupNames.GetUpperBound(0)) As String
                ' Works on a copy, so MajorGroupNames keeps its original order. Level 1 still
                ' needs that order, because its indexes address MajorGroupHeatFlows directly.
                For i = 0 To MajorGroupNames.GetUpperBound(0)
                    SortedMajorGroupNames(i) = MajorGroupNames(i)
                Next
                ' The sorted copy becomes the front part of each combined name list built below.
                QuickSort(SortedMajorGroupNames, 0, SortedMajorGroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "Unknown", False)

                'Get Names to use for expanded groups
                Dim SubmodelGroupNames() As String
                Dim MinorGroupNamesSorted() As String
                If GroupLevel = 2 Then
                    ' The combined list holds every major name followed by every minor name. For
                    ' example, 3 major names (upper bound 2) and 4 minor names (upper bound 3)
                    ' give ReDim(6), which is 7 slots.
                    ReDim SubmodelGroupNames(MajorGroupNames.GetUpperBound(0) + MinorGroupNames.GetUpperBound(0) + 1)
                    ReDim MinorGroupNamesSorted(MajorGroupNames.GetUpperBound(0) + MinorGroupNames.GetUpperBound(0) + 1)
                    ' The first slots take the sorted major names. The matching
                    ' MinorGroupNamesSorted slots stay Nothing.
                    For i = 0 To MajorGroupNames.GetUpperBound(0)
                        SubmodelGroupNames(i) = SortedMajorGroupNames(i)
                    Next

                    For i = 0 To MinorGroupNames.GetUpperBound(0)
                        ' Minor names go after the majors, so minor i lands at slot i +
                        ' majorCount. With 3 majors, minor 0 goes to slot 3.
                        SubmodelGroupNames(i + 1 + MajorGroupNames.GetUpperBound(0)) = MinorGroupNames(i)
                        ' Stores the minor group's parent group at the same slot as its name. This
                        ' is the value later compared with ExpandedGroup.
                        MinorGroupNamesSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = Temps.LocalGroups(MinorGroupNames(i)).ParentGroup
                    Next
                    ' The level 2 filter finds a name's slot in SubmodelGroupNames with
                    ' BinarySearch and then reads MinorGroupNamesSorted at that slot. It therefore
                    ' depends on this sort and on both arrays staying index-aligned.
                    QuickSort(SubmodelGroupNames, 0, SubmodelGroupNames.GetUpperBound(0) - 1, True, Common.CompareOptions.None, MinorGroupNamesSorted, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                End If

                Dim SubGroupNamesSorted() As String
                Dim SubGroupMinorSorted() As String
                If GroupLevel = 3 Then
                    ' Same layout as level 2: the sorted majors come first, then the subgroup
                    ' names, offset by the major count.
                    ReDim SubGroupNamesSorted(MajorGroupNames.GetUpperBound(0) + SubGroupNames.GetUpperBound(0) + 1)
                    ReDim SubGroupMinorSorted(MajorGroupNames.GetUpperBound(0) + SubGroupNames.GetUpperBound(0) + 1)
                    For i = 0 To MajorGroupNames.GetUpperBound(0)
                        SubGroupNamesSorted(i) = SortedMajorGroupNames(i)
                    Next
                    For i = 0 To SubGroupNames.GetUpperBound(0)
                        SubGroupNamesSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = SubGroupNames(i)
                        ' Looks up the ancestor two ParentGroup steps above each subgroup and
                        ' stores it at the subgroup's slot.
                        SubGroupMinorSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = Temps.LocalGroups(Temps.LocalGroups(SubGroupNames(i)).ParentGroup).ParentGroup
                    Next

                End If


                Dim Sub2GroupNamesSorted() As String
                Dim Sub2GroupMinorSorted() As String
                If GroupLevel = 4 Then
                    ' Same layout for level 4 names, with the sorted majors placed in front.
                    ReDim Sub2GroupNamesSorted(MajorGroupNames.GetUpperBound(0) + Sub2GroupNames.GetUpperBound(0) + 1)
                    ReDim Sub2GroupMinorSorted(MajorGroupNames.GetUpperBound(0) + Sub2GroupNames.GetUpperBound(0) + 1)
                    For i = 0 To MajorGroupNames.GetUpperBound(0)
                        Sub2GroupNamesSorted(i) = SortedMajorGroupNames(i)
                    Next
                    For i = 0 To Sub2GroupNames.GetUpperBound(0)
                        Sub2GroupNamesSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = Sub2GroupNames(i)
                        ' Looks up the ancestor three ParentGroup steps above each level 4 name.
                        Sub2GroupMinorSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Sub2GroupNames(i)).ParentGroup).ParentGroup).ParentGroup
                    Next

                End If

                Dim Sub3GroupNamesSorted() As String
                Dim Sub3GroupMinorSorted() As String
                If GroupLevel = 5 Then
                    ' Same layout for level 5 names, with the sorted majors placed in front.
                    ReDim Sub3GroupNamesSorted(MajorGroupNames.GetUpperBound(0) + Sub3GroupNames.GetUpperBound(0) + 1)
                    ReDim Sub3GroupMinorSorted(MajorGroupNames.GetUpperBound(0) + Sub3GroupNames.GetUpperBound(0) + 1)
                    For i = 0 To MajorGroupNames.GetUpperBound(0)
                        Sub3GroupNamesSorted(i) = SortedMajorGroupNames(i)
                    Next
                    For i = 0 To Sub3GroupNames.GetUpperBound(0)
                        Sub3GroupNamesSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = Sub3GroupNames(i)
                        ' Looks up the ancestor four ParentGroup steps above each level 5 name.
                        Sub3GroupMinorSorted(i + 1 + MajorGroupNames.GetUpperBound(0)) = Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Temps.LocalGroups(Sub3GroupNames(i)).ParentGroup).ParentGroup).ParentGroup).ParentGroup
                    Next

                End If

                'Assign default values to cells; loop through arrays and assign values.

                n = 0 'Sets the row.

                ' Every branch follows one pattern. It allocates 101 columns, writes one column
                ' per kept pair at column n and then increments n, grows the matrix when full, and
                ' trims it at the end.
                Select Case GroupLevel
                    Case Is = 1
                        'This shouldn't ever happen
                        ReDim HeatFlowMatrix(7, 100)

                        'Check major groups: Count results
                        For i = 0 To MajorGroupNames.GetUpperBound(0) 'i+1 up to GetUpperBound.
                            ' Starting j at i + 1 visits each unordered pair once and reads only
                            ' the i < j half of the flow array.
                            For j = i + 1 To MajorGroupNames.GetUpperBound(0) ' GetUpperBound TOTAL flows is not 0.
                                'Only go to first chain by this point.
                                If MajorGroupHeatFlows(0, TimestepIndex, i, j) + MajorGroupHeatFlows(2, TimestepIndex, i, j) + MajorGroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then

                                    ' Names come from the unsorted MajorGroupNames, whose order
                                    ' matches the flow array indexes.
                                    HeatFlowMatrix(0, n) = MajorGroupNames(i)
                                    HeatFlowMatrix(1, n) = MajorGroupNames(j)

                                    ' The rows do not follow kind order. Rows 2 to 7 take kinds 1,
                                    ' 3, 0, 2, 5 and 4, so readers of the matrix must use the row
                                    ' numbers, not the kinds.
                                    HeatFlowMatrix(2, n) = MajorGroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                    HeatFlowMatrix(3, n) = MajorGroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                    HeatFlowMatrix(4, n) = MajorGroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                    HeatFlowMatrix(5, n) = MajorGroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                    HeatFlowMatrix(6, n) = MajorGroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                    HeatFlowMatrix(7, n) = MajorGroupHeatFlows(4, TimestepIndex, i, j) 'overall net
                                    n = n + 1
                                    ' Grows the matrix when n runs past the last column. For
                                    ' example, after column 100 is written, n is 101, which
                                    ' exceeds 100, so the matrix becomes (7, 201).
                                    If n > HeatFlowMatrix.GetUpperBound(1) Then
                                        ReDim Preserve HeatFlowMatrix(7, n + 100)
                                    End If

                                End If

                            Next
                        Next
                        ' Cuts off unused spare columns, so GetUpperBound(1) + 1 equals the number
                        ' of pairs written.
                        ReDim Preserve HeatFlowMatrix(7, n - 1)
                    Case Is = 2
                        'Clear HeatFlowMatrix
                        ReDim HeatFlowMatrix(7, 100)
                        'Check minor groups: Count results
                        For i = 0 To MinorGroupNames.GetUpperBound(0) 'i+1 up to GetUpperBound.
                            ' Only minor names are paired here. The major names in
                            ' SubmodelGroupNames serve as a lookup table and are never paired.
                            For j = i + 1 To MinorGroupNames.GetUpperBound(0) ' 't Exceed GetUpperBound of Total Submodel Group Names.
                                'Only go to first chain by this point.
                                'Include if either is the submodel group.
                                'Do not include if neither is the submodel group.


                                If MinorGroupNamesSorted(BinarySearch(MinorGroupNames(i), SubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)).ToUpper = ExpandedGroup.ToUpper AndAlso MinorGroupNamesSorted(BinarySearch(MinorGroupNames(j), SubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)).ToUpper = ExpandedGroup.ToUpper Then 'Not upper 0?
                                    ' Even inside the expanded group, a pair is kept only if its
                                    ' kind-0, kind-2 and kind-4 flows do not sum to zero.
                                    If MinorGroupHeatFlows(0, TimestepIndex, i, j) + MinorGroupHeatFlows(2, TimestepIndex, i, j) + MinorGroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then
                                        HeatFlowMatrix(0, n) = MinorGroupNames(i)
                                        HeatFlowMatrix(1, n) = MinorGroupNames(j)

                                        HeatFlowMatrix(2, n) = MinorGroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                        HeatFlowMatrix(3, n) = MinorGroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                        HeatFlowMatrix(4, n) = MinorGroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                        HeatFlowMatrix(5, n) = MinorGroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                        HeatFlowMatrix(6, n) = MinorGroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                        HeatFlowMatrix(7, n) = MinorGroupHeatFlows(4, TimestepIndex, i, j) 'overall net

                                        n = n + 1
                                        If n > HeatFlowMatrix.GetUpperBound(1) Then
                                            ReDim Preserve HeatFlowMatrix(7, n + 100)
                                        End If
                                    End If

                                    '^That has to be a really, really dirty way of handling that case.  Oh, boy.  It certainly works.

                                Else
                                    ' Pairs where neither parent is ExpandedGroup are skipped. So
                                    ' only pairs with exactly one side inside the expanded group
                                    ' reach the duplicate scan.
                                    If MinorGroupNamesSorted(BinarySearch(MinorGroupNames(i), SubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)).ToUpper <> ExpandedGroup.ToUpper AndAlso MinorGroupNamesSorted(BinarySearch(MinorGroupNames(j), SubmodelGroupNames, Common.CompareOptions.None, -1, 0, -1)).ToUpper <> ExpandedGroup.ToUpper Then
                                        ' Moves on to the next j, so nothing is written for this
                                        ' pair.
                                        Continue For
                                    End If


                                    'If either group is the super group, check all previous supergroups. This is going to be a relative nightmare to handle.  
                                    For m = 0 To n
                                        ' Scans columns 0 to n for the same pair in the same
                                        ' order. Column n has not been written yet.
                                        If HeatFlowMatrix(0, m) = MinorGroupNames(i) And HeatFlowMatrix(1, m) = MinorGroupNames(j) Then
                                            Exit For
                                        End If
                                    Next
                                    ' VB leaves m at n + 1 after the loop runs to the end, so m =
                                    ' n + 1 means no earlier column held this pair. For example,
                                    ' with n = 3 and no match, m ends at 4. A match at column 1
                                    ' exits with m = 1, and the pair is not added.
                                    If m = n + 1 AndAlso MinorGroupHeatFlows(0, TimestepIndex, i, j) + MinorGroupHeatFlows(2, TimestepIndex, i, j) + MinorGroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then 'If this is a unique set of flows

                                        HeatFlowMatrix(0, n) = MinorGroupNames(i)
                                        HeatFlowMatrix(1, n) = MinorGroupNames(j)

                                        HeatFlowMatrix(2, n) = MinorGroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                        HeatFlowMatrix(3, n) = MinorGroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                        HeatFlowMatrix(4, n) = MinorGroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                        HeatFlowMatrix(5, n) = MinorGroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                        HeatFlowMatrix(6, n) = MinorGroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                        HeatFlowMatrix(7, n) = MinorGroupHeatFlows(4, TimestepIndex, i, j) 'overall net

                                        n = n + 1
                                        ' Same growth step as level 1. It keeps column n free for
                                        ' the next write and for the duplicate scan's read of
                                        ' column n.
                                        If n > HeatFlowMatrix.GetUpperBound(1) Then
                                            ReDim Preserve HeatFlowMatrix(7, n + 100)
                                        End If
                                    End If

                                End If

                            Next
                        Next
                        ' Trims to the pairs written at level 2, including pairs inside the
                        ' expanded group and pairs that cross its edge.
                        ReDim Preserve HeatFlowMatrix(7, n - 1)

                    ' Level 3 uses SubGroupNames and SubGroupHeatFlows directly, with the same
                    ' nonzero test as level 1. It applies no ExpandedGroup filter.
                    Case Is = 3
                        'Clear HeatFlowMatrix
                        ReDim HeatFlowMatrix(7, 100)
                        'Check subgroups: Count results
                        For i = 0 To SubGroupNames.GetUpperBound(0) 'i+1 up to GetUpperBound.
                            For j = i + 1 To SubGroupNames.GetUpperBound(0) ' GetUpperBound TOTAL flows is not 0.
                                'Only go to first chain by this point.
                                If SubGroupHeatFlows(0, TimestepIndex, i, j) + SubGroupHeatFlows(2, TimestepIndex, i, j) + SubGroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then
                                    ' The names come from SubGroupNames in their original order,
                                    ' which matches the flow array indexes.
                                    HeatFlowMatrix(0, n) = SubGroupNames(i)
                                    HeatFlowMatrix(1, n) = SubGroupNames(j)

                                    HeatFlowMatrix(2, n) = SubGroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                    HeatFlowMatrix(3, n) = SubGroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                    HeatFlowMatrix(4, n) = SubGroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                    HeatFlowMatrix(5, n) = SubGroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                    HeatFlowMatrix(6, n) = SubGroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                    HeatFlowMatrix(7, n) = SubGroupHeatFlows(4, TimestepIndex, i, j) 'overall net
                                    n = n + 1
                                    If n > HeatFlowMatrix.GetUpperBound(1) Then
                                        ' Grows in steps of 100 columns, the same way as level 1.
                                        ReDim Preserve HeatFlowMatrix(7, n + 100)
                                    End If
                                End If

                            Next
                        Next
                        ' Trims to the pairs written.
                        ReDim Preserve HeatFlowMatrix(7, n - 1)

                    ' Level 4 follows the level 3 pattern with Sub2GroupNames and
                    ' Sub2GroupHeatFlows.
                    Case Is = 4
                        'Clear HeatFlowMatrix
                        ReDim HeatFlowMatrix(7, 100)
                        'Check subgroups: Count results
                        For i = 0 To Sub2GroupNames.GetUpperBound(0) 'i+1 up to GetUpperBound.
                            For j = i + 1 To Sub2GroupNames.GetUpperBound(0) ' GetUpperBound TOTAL flows is not 0.
                                'Only go to first chain by this point.
                                If Sub2GroupHeatFlows(0, TimestepIndex, i, j) + Sub2GroupHeatFlows(2, TimestepIndex, i, j) + Sub2GroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then
                                    HeatFlowMatrix(0, n) = Sub2GroupNames(i)
                                    HeatFlowMatrix(1, n) = Sub2GroupNames(j)

                                    HeatFlowMatrix(2, n) = Sub2GroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                    HeatFlowMatrix(3, n) = Sub2GroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                    HeatFlowMatrix(4, n) = Sub2GroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                    HeatFlowMatrix(5, n) = Sub2GroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                    HeatFlowMatrix(6, n) = Sub2GroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                    HeatFlowMatrix(7, n) = Sub2GroupHeatFlows(4, TimestepIndex, i, j) 'overall net
                                    n = n + 1
                                    If n > HeatFlowMatrix.GetUpperBound(1) Then
                                        ' Grows in steps of 100 columns when full.
                                        ReDim Preserve HeatFlowMatrix(7, n + 100)
                                    End If
                                End If

                            Next
                        Next
                        ' Trims to the pairs written.
                        ReDim Preserve HeatFlowMatrix(7, n - 1)

                    ' Level 5 follows the same pattern with Sub3GroupNames and Sub3GroupHeatFlows.
                    Case Is = 5
                        'Clear HeatFlowMatrix
                        ReDim HeatFlowMatrix(7, 100)
                        'Check subgroups: Count results
                        For i = 0 To Sub3GroupNames.GetUpperBound(0) 'i+1 up to GetUpperBound.
                            For j = i + 1 To Sub3GroupNames.GetUpperBound(0) ' GetUpperBound TOTAL flows is not 0.
                                'Only go to first chain by this point.
                                If Sub3GroupHeatFlows(0, TimestepIndex, i, j) + Sub3GroupHeatFlows(2, TimestepIndex, i, j) + Sub3GroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then
                                    HeatFlowMatrix(0, n) = Sub3GroupNames(i)
                                    HeatFlowMatrix(1, n) = Sub3GroupNames(j)

                                    HeatFlowMatrix(2, n) = Sub3GroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                    HeatFlowMatrix(3, n) = Sub3GroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                    HeatFlowMatrix(4, n) = Sub3GroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                    HeatFlowMatrix(5, n) = Sub3GroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                    HeatFlowMatrix(6, n) = Sub3GroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                    HeatFlowMatrix(7, n) = Sub3GroupHeatFlows(4, TimestepIndex, i, j) 'overall net
                                    n = n + 1
                                    If n > HeatFlowMatrix.GetUpperBound(1) Then
                                        ' Grows in steps of 100 columns when full.
                                        ReDim Preserve HeatFlowMatrix(7, n + 100)
                                    End If
                                End If

                            Next
                        Next
                        ' Trims to the pairs written.
                        ReDim Preserve HeatFlowMatrix(7, n - 1)

                    ' GroupLevel 255 pairs the entries of MajorSubmodelGroupNames and reads
                    ' MajorSubmodelGroupHeatFlows, with the same nonzero test as level 1.
                    Case Is = 255
                        'Clear HeatFlowMatrix
                        ReDim HeatFlowMatrix(7, 100)
                        'Check major submodel groups: Count results
                        For i = 0 To MajorSubmodelGroupNames.GetUpperBound(0) 'i+1 up to GetUpperBound.
                            For j = i + 1 To MajorSubmodelGroupNames.GetUpperBound(0) ' GetUpperBound TOTAL flows is not 0.
                                'Only go to first chain by this point.
                                If MajorSubmodelGroupHeatFlows(0, TimestepIndex, i, j) + MajorSubmodelGroupHeatFlows(2, TimestepIndex, i, j) + MajorSubmodelGroupHeatFlows(4, TimestepIndex, i, j) <> 0 Then
                                    HeatFlowMatrix(0, n) = MajorSubmodelGroupNames(i)
                                    HeatFlowMatrix(1, n) = MajorSubmodelGroupNames(j)

                                    HeatFlowMatrix(2, n) = MajorSubmodelGroupHeatFlows(1, TimestepIndex, i, j) 'Group 1 to group 2
                                    HeatFlowMatrix(3, n) = MajorSubmodelGroupHeatFlows(3, TimestepIndex, i, j) 'Group 2 to group 1
                                    HeatFlowMatrix(4, n) = MajorSubmodelGroupHeatFlows(0, TimestepIndex, i, j) 'Total 1 to 2
                                    HeatFlowMatrix(5, n) = MajorSubmodelGroupHeatFlows(2, TimestepIndex, i, j) 'Total 2 to 1
                                    HeatFlowMatrix(6, n) = MajorSubmodelGroupHeatFlows(5, TimestepIndex, i, j) 'Net flow
                                    HeatFlowMatrix(7, n) = MajorSubmodelGroupHeatFlows(4, TimestepIndex, i, j) 'overall net
                                    n = n + 1
                                    If n > HeatFlowMatrix.GetUpperBound(1) Then
                                        ' Grows in steps of 100 columns when full.
                                        ReDim Preserve HeatFlowMatrix(7, n + 100)
                                    End If
                                End If

                            Next
                        Next
                        ' Trims to the pairs written. This is the last change to HeatFlowMatrix in
                        ' the call.
                        ReDim Preserve HeatFlowMatrix(7, n - 1)
                End Select

            End Sub

        End Class

    End Class

End Class
End Namespace
