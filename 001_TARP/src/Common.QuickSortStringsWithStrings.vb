Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Namespace TARP
Partial Module Common

    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByVal SortAscending As Boolean, ByVal CompareMethod As CompareOptions, ByRef SecondArray() As String, Optional ByRef ThirdArray() As String = Nothing, Optional ByRef FourthArray() As String = Nothing, Optional ByRef FifthArray() As String = Nothing, Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)
        ' Sorts a one-dimensional String array.
        ' If SortIndexFor2D = -1, this is a one-dimensional sort
        ' If SortIndexFor2D > -1, this is a two-dimensional string array sort and SortArray points to the 2nd index to sort on
        '                         In this case, KeepIndexesTogether indicates whether to swap entire rows if TRUE or just the individual cells if False
        Dim ii, jj As Integer
        Dim Temp, Center As String
        Dim SecondExists, ThirdExists, FourthExists, FifthExists As Boolean
        On Error GoTo ERR_QSort
        ' A range of one entry is already sorted.
        If First = Last Then Exit Sub
        If SortArray.Length < 1 Then Exit Sub
        ' A companion passed as Nothing is not reordered. Any other companion is moved in step
        ' with SortArray.
        If Not IsNothing(SecondArray) Then SecondExists = True
        If Not IsNothing(ThirdArray) Then ThirdExists = True
        If Not IsNothing(FourthArray) Then FourthExists = True
        If Not IsNothing(FifthArray) Then FifthExists = True

        'if we passed a test here and we want to run code
        If (GlobalTestForLarge And TestForLargeSortedBlock) Then
            'Check to see if we have a large block of sorted data.  If we do, this is a unique identifier that we could
            'use to remove the block and create a pivot element for the initial Quicksort.  In this case, we want to
            'find this identifier (first SortArray element text before the first period), sort the unaffected areas, 
            'and merge the results into a single array.  This will speed-up our sorting process
            'but not in any significant way for small data sets relative to the whole of the data
            'Check that the first element has a unique and the last item in the array is not the same.
            Dim LargerBlockPivotText As String
            Dim CurrentRunStart, CurrentRunEnd As Integer
            ' The fast path runs only for whole-array sorts (Last is the upper bound and First is
            ' 0) using LongThenString, and only when the first and last entries both contain
            ' a period.
            If CompareMethod = CompareOptions.LongThenString AndAlso Last = SortArray.GetUpperBound(0) AndAlso First = 0 AndAlso Not IsNothing(SortArray(First)) AndAlso Not IsNothing(SortArray(Last)) AndAlso Not SortArray(First).IndexOf(".") = -1 AndAlso Not SortArray(Last).IndexOf(".") = -1 Then
                'Set one-dimensional dummies for reevaluation.  
                'None of the sorting will likely be done with multi-dimensional arrays in this code
                Dim TempBuildCenter2Dim, TempBuildCenter3Dim, TempBuildCenter4Dim, TempBuildCenter5Dim As String()
                Dim TempBuildOutBottom2Dim, TempBuildOutBottom3Dim, TempBuildOutBottom4Dim, TempBuildOutBottom5Dim As String()
                Dim LongestRunStart, LongestRunEnd As Integer
                Dim StrPart As String
                If Not SecondExists Then
                    ' Missing companions stay Nothing here, so the recursive sorts of the pieces
                    ' also treat them as absent.
                    TempBuildCenter2Dim = Nothing : TempBuildOutBottom2Dim = Nothing
                End If
                If Not ThirdExists Then
                    TempBuildCenter3Dim = Nothing : TempBuildOutBottom3Dim = Nothing
                End If
                If Not FourthExists Then
                    TempBuildCenter4Dim = Nothing : TempBuildOutBottom4Dim = Nothing
                End If
                If Not FifthExists Then
                    TempBuildCenter5Dim = Nothing : TempBuildOutBottom5Dim = Nothing
                End If
                LongestRunStart = 0
                LongestRunEnd = 0
                CurrentRunStart = First : CurrentRunEnd = First
                ' The run key is the text before the first period. Runs are contiguous, so the
                ' same prefix appearing again later starts a new run.
                StrPart = SortArray(First).Substring(0, SortArray(First).IndexOf(".")) 'ends up being the pivot text
                For BuildRow = First + 1 To Last
                    ' Every entry from First to Last must contain a period, not just the two ends
                    ' tested above. Without one, the fast path is skipped and the ordinary
                    ' quicksort below runs.
                    If SortArray(BuildRow).IndexOf(".") = -1 Then GoTo Larger_Sectors_Are_Sorted
                    If StrPart = SortArray(BuildRow).Substring(0, SortArray(BuildRow).IndexOf(".")) Then
                        'this is part of the bigger block
                        CurrentRunEnd += 1
                    Else
                        ' A run replaces the best one only when it is strictly longer, so on a tie
                        ' the earliest run is kept. A one-entry run spans 0 and never beats the
                        ' starting best of 0..0.
                        If CurrentRunEnd - CurrentRunStart > LongestRunEnd - LongestRunStart Then
                            ' For example, prefixes A,A,B,B,B,C at rows 0..5 give a longest run
                            ' from 2 to 4.
                            LongestRunStart = CurrentRunStart : LongestRunEnd = CurrentRunEnd
                            LargerBlockPivotText = StrPart
                        End If
                        StrPart = SortArray(BuildRow).Substring(0, SortArray(BuildRow).IndexOf("."))
                        CurrentRunStart = BuildRow : CurrentRunEnd = BuildRow
                    End If
                Next
                'last check - if it is larger than test, then update the center
                If CurrentRunEnd - CurrentRunStart > LongestRunEnd - LongestRunStart Then
                    LongestRunStart = CurrentRunStart : LongestRunEnd = CurrentRunEnd
                    LargerBlockPivotText = StrPart
                End If
                'This code is generally going to skip the sort because the larger array just might be sorted.  Depends on the dataset
                If LongestRunEnd = Last And LongestRunStart = First Then GoTo Larger_Sectors_Are_Sorted
                'Rough Quicksort test is to sort the data, checking the date portion of the compare.  If already sorted, skip this code
                'Because the center block is only part of the items, we want to check that the size of the block is at least somewhat
                'larger to justify this work. 2500 items is roughly the size of the test.txt file (the test file) - 40000 is for real world files
                Dim LongestRunIsSorted As Boolean
                LongestRunIsSorted = False
                ' The block is used only if its span exceeds a quarter of the range. VB "/"
                ' divides as floating point, so with First=0 and Last=1000 the span must be over
                ' 250.
                If SortAscending AndAlso LongestRunEnd - LongestRunStart > (Last - First) / 4 Then
                    LongestRunIsSorted = True
                    For SectorItem = LongestRunStart + 1 To LongestRunEnd
                        ' The block must already be in non-decreasing LongThenString order. If any
                        ' neighbour pair is out of order, the fast path is dropped and the
                        ' ordinary quicksort below runs.
                        If CompareValues(SortArray(SectorItem - 1), SortArray(SectorItem), ">", CompareOptions.LongThenString) Then
                            LongestRunIsSorted = False : Exit For
                        End If
                    Next
                End If
                If LongestRunIsSorted Then
                    Dim TempBuildCenter1Dim, TempBuildOutBottom1Dim As String()
                    Dim CenterCountTotal, BuildBottomCount As Integer
                    CenterCountTotal = 0 : BuildBottomCount = 0
                    ' This sizes the buffers for the entries outside the block, plus one spare
                    ' slot. For example, First=0, Last=999 and a block 200..699 give 999-499 =
                    ' 500, which is slots 0..500 for 500 outside entries. ReDim Preserve trims
                    ' them later.
                    ReDim TempBuildCenter1Dim(Last - First - (LongestRunEnd - LongestRunStart))
                    ReDim TempBuildOutBottom1Dim(Last - First - (LongestRunEnd - LongestRunStart))
                    If SecondExists Then
                        ReDim TempBuildCenter2Dim(Last - First - (LongestRunEnd - LongestRunStart))
                        ReDim TempBuildOutBottom2Dim(Last - First - (LongestRunEnd - LongestRunStart))
                    End If
                    If ThirdExists Then
                        ReDim TempBuildCenter3Dim(Last - First - (LongestRunEnd - LongestRunStart))
                        ReDim TempBuildOutBottom3Dim(Last - First - (LongestRunEnd - LongestRunStart))
                    End If
                    If FourthExists Then
                        ReDim TempBuildCenter4Dim(Last - First - (LongestRunEnd - LongestRunStart))
                        ReDim TempBuildOutBottom4Dim(Last - First - (LongestRunEnd - LongestRunStart))
                    End If
                    If FifthExists Then
                        ReDim TempBuildCenter5Dim(Last - First - (LongestRunEnd - LongestRunStart))
                        ReDim TempBuildOutBottom5Dim(Last - First - (LongestRunEnd - LongestRunStart))
                    End If
                    'Note that during the sort, we need to maintain the StackIndex order.  In other words, in the case of positions 500 - 1500 are sorted and 1500 - 5000 are sorted, 
                    'this should always be true.   500 - 1500 = SortArray(1500) should be greater than any value that is in 1500 - 5000 sector.  Same logic should apply if only one value is different
                    For BuildRowT2B = First To LongestRunStart - 1
                        ' An entry strictly between the block's first and last entries sends the
                        ' sort to the ordinary quicksort. Entries greater than the block's first
                        ' entry go to the bottom piece, which is placed
                        ' after the block. All others go to the center piece, which is placed
                        ' before it.
                        If CompareValues(SortArray(BuildRowT2B), SortArray(LongestRunStart), ">", CompareOptions.LongThenString) AndAlso CompareValues(SortArray(BuildRowT2B), SortArray(LongestRunEnd), "<", CompareOptions.LongThenString) Then GoTo Larger_Sectors_Are_Sorted
                        If CompareValues(SortArray(BuildRowT2B), SortArray(LongestRunStart), ">", CompareOptions.LongThenString) Then
                            TempBuildOutBottom1Dim(BuildBottomCount) = SortArray(BuildRowT2B)
                            If SecondExists Then TempBuildOutBottom2Dim(BuildBottomCount) = SecondArray(BuildRowT2B)
                            If ThirdExists Then TempBuildOutBottom3Dim(BuildBottomCount) = ThirdArray(BuildRowT2B)
                            If FourthExists Then TempBuildOutBottom4Dim(BuildBottomCount) = FourthArray(BuildRowT2B)
                            If FifthExists Then TempBuildOutBottom5Dim(BuildBottomCount) = FifthArray(BuildRowT2B)
                            BuildBottomCount += 1
                        Else
                            TempBuildCenter1Dim(CenterCountTotal) = SortArray(BuildRowT2B)
                            If SecondExists Then TempBuildCenter2Dim(CenterCountTotal) = SecondArray(BuildRowT2B)
                            If ThirdExists Then TempBuildCenter3Dim(CenterCountTotal) = ThirdArray(BuildRowT2B)
                            If FourthExists Then TempBuildCenter4Dim(CenterCountTotal) = FourthArray(BuildRowT2B)
                            If FifthExists Then TempBuildCenter5Dim(CenterCountTotal) = FifthArray(BuildRowT2B)
                            CenterCountTotal += 1
                        End If
                    Next
                    For BuildRowT2B = LongestRunEnd + 1 To Last
                        If CompareValues(SortArray(BuildRowT2B), SortArray(LongestRunStart), ">", CompareOptions.LongThenString) AndAlso CompareValues(SortArray(BuildRowT2B), SortArray(LongestRunEnd), "<", CompareOptions.LongThenString) Then GoTo Larger_Sectors_Are_Sorted
                        If CompareValues(SortArray(LongestRunStart), SortArray(BuildRowT2B), "<", CompareOptions.LongThenString) Then
                            TempBuildOutBottom1Dim(BuildBottomCount) = SortArray(BuildRowT2B)
                            If SecondExists Then TempBuildOutBottom2Dim(BuildBottomCount) = SecondArray(BuildRowT2B)
                            If ThirdExists Then TempBuildOutBottom3Dim(BuildBottomCount) = ThirdArray(BuildRowT2B)
                            If FourthExists Then TempBuildOutBottom4Dim(BuildBottomCount) = FourthArray(BuildRowT2B)
                            If FifthExists Then TempBuildOutBottom5Dim(BuildBottomCount) = FifthArray(BuildRowT2B)
                            BuildBottomCount += 1
                        Else
                            TempBuildCenter1Dim(CenterCountTotal) = SortArray(BuildRowT2B)
                            If SecondExists Then TempBuildCenter2Dim(CenterCountTotal) = SecondArray(BuildRowT2B)
                            If ThirdExists Then TempBuildCenter3Dim(CenterCountTotal) = ThirdArray(BuildRowT2B)
                            If FourthExists Then TempBuildCenter4Dim(CenterCountTotal) = FourthArray(BuildRowT2B)
                            If FifthExists Then TempBuildCenter5Dim(CenterCountTotal) = FifthArray(BuildRowT2B)
                            CenterCountTotal += 1
                        End If
                    Next
                    'to improve performance, we're only going to sort the larger block and up or down component as necessary and then 
                    'combine the items and place them back into the main array.  This will save three or four quick sorts in the 
                    'regular recursive quicksort.  If either of the build items is zero, we can skip that progress.  We only need
                    'to put the other block back into the sort order template and maintain the sort point index for the recursive quicksort pattern
                    If CenterCountTotal > 0 Then 'only sort this block if it has data
                        ' Each buffer is trimmed to its exact count so the recursive sort gets no
                        ' unused slots past its Last.
                        ReDim Preserve TempBuildCenter1Dim(CenterCountTotal - 1)
                        If SecondExists Then ReDim Preserve TempBuildCenter2Dim(CenterCountTotal - 1)
                        If ThirdExists Then ReDim Preserve TempBuildCenter3Dim(CenterCountTotal - 1)
                        If FourthExists Then ReDim Preserve TempBuildCenter4Dim(CenterCountTotal - 1)
                        If FifthExists Then ReDim Preserve TempBuildCenter5Dim(CenterCountTotal - 1)
                        ' TestForLargeSortedBlock is left at its default of False, so the pieces
                        ' get the plain quicksort and never re-enter the fast path.
                        QuickSort(TempBuildCenter1Dim, 0, CenterCountTotal - 1, SortAscending, CompareMethod, TempBuildCenter2Dim, TempBuildCenter3Dim, TempBuildCenter4Dim, TempBuildCenter5Dim, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
                    End If
                    If BuildBottomCount > 0 Then 'only sort this block if it has data
                        ReDim Preserve TempBuildOutBottom1Dim(BuildBottomCount - 1)
                        If SecondExists Then ReDim Preserve TempBuildOutBottom2Dim(BuildBottomCount - 1)
                        If ThirdExists Then ReDim Preserve TempBuildOutBottom3Dim(BuildBottomCount - 1)
                        If FourthExists Then ReDim Preserve TempBuildOutBottom4Dim(BuildBottomCount - 1)
                        If FifthExists Then ReDim Preserve TempBuildOutBottom5Dim(BuildBottomCount - 1)
                        QuickSort(TempBuildOutBottom1Dim, 0, BuildBottomCount - 1, SortAscending, CompareMethod, TempBuildOutBottom2Dim, TempBuildOutBottom3Dim, TempBuildOutBottom4Dim, TempBuildOutBottom5Dim, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
                    End If
                    ' Every branch below builds the same layout from index 0: the sorted center
                    ' piece, then the block unchanged, then the sorted bottom piece. The block is
                    ' slid in place and each branch orders its writes so no unread entry is
                    ' overwritten.
                    If CenterCountTotal = 0 Then
                        If LongestRunStart <> First Then
                            ' The block moves left to start at 0, so copying upward reads each
                            ' slot before it is overwritten.
                            For BuildRowR2L = LongestRunStart To LongestRunEnd
                                SortArray(BuildRowR2L - LongestRunStart) = SortArray(BuildRowR2L)
                                If SecondExists Then SecondArray(BuildRowR2L - LongestRunStart) = SecondArray(BuildRowR2L)
                                If ThirdExists Then ThirdArray(BuildRowR2L - LongestRunStart) = ThirdArray(BuildRowR2L)
                                If FourthExists Then FourthArray(BuildRowR2L - LongestRunStart) = FourthArray(BuildRowR2L)
                                If FifthExists Then FifthArray(BuildRowR2L - LongestRunStart) = FifthArray(BuildRowR2L)
                            Next
                        End If
                        For BuildItem = 0 To BuildBottomCount - 1
                            SortArray(BuildItem + (LongestRunEnd - LongestRunStart) + 1) = TempBuildOutBottom1Dim(BuildItem)
                            If SecondExists Then SecondArray(BuildItem + (LongestRunEnd - LongestRunStart) + 1) = TempBuildOutBottom2Dim(BuildItem)
                            If ThirdExists Then ThirdArray(BuildItem + (LongestRunEnd - LongestRunStart) + 1) = TempBuildOutBottom3Dim(BuildItem)
                            If FourthExists Then FourthArray(BuildItem + (LongestRunEnd - LongestRunStart) + 1) = TempBuildOutBottom4Dim(BuildItem)
                            If FifthExists Then FifthArray(BuildItem + (LongestRunEnd - LongestRunStart) + 1) = TempBuildOutBottom5Dim(BuildItem)
                        Next
                    ElseIf BuildBottomCount = 0 Then
                        If LongestRunEnd <> Last Then
                            ' The block moves right to end at Last, so copying downward from its
                            ' top reads each slot before it is overwritten.
                            For BuildRowR2L = LongestRunEnd To LongestRunStart Step -1
                                SortArray(Last - (LongestRunEnd - BuildRowR2L)) = SortArray(BuildRowR2L)
                                If SecondExists Then SecondArray(Last - (LongestRunEnd - BuildRowR2L)) = SecondArray(BuildRowR2L)
                                If ThirdExists Then ThirdArray(Last - (LongestRunEnd - BuildRowR2L)) = ThirdArray(BuildRowR2L)
                                If FourthExists Then FourthArray(Last - (LongestRunEnd - BuildRowR2L)) = FourthArray(BuildRowR2L)
                                If FifthExists Then FifthArray(Last - (LongestRunEnd - BuildRowR2L)) = FifthArray(BuildRowR2L)
                            Next
                        End If
                        For BuildItem = 0 To CenterCountTotal - 1
                            SortArray(BuildItem) = TempBuildCenter1Dim(BuildItem)
                            If SecondExists Then SecondArray(BuildItem) = TempBuildCenter2Dim(BuildItem)
                            If ThirdExists Then ThirdArray(BuildItem) = TempBuildCenter3Dim(BuildItem)
                            If FourthExists Then FourthArray(BuildItem) = TempBuildCenter4Dim(BuildItem)
                            If FifthExists Then FifthArray(BuildItem) = TempBuildCenter5Dim(BuildItem)
                        Next
                    Else
                        ' If there are more center entries than slots in front of the block, the
                        ' block has to move right to start at CenterCountTotal.
                        If Not (CenterCountTotal - 1 < LongestRunStart) Then
                            Dim StoreIndex As Integer
                            StoreIndex = SortArray.GetUpperBound(0)
                            ' Bottom entries are written first, into the last slots of the array.
                            ' These slots lie past both the old and the new block positions.
                            For BuildItem = 0 To BuildBottomCount - 1
                                SortArray(StoreIndex - BuildItem) = TempBuildOutBottom1Dim(BuildBottomCount - BuildItem - 1)
                                If SecondExists Then SecondArray(StoreIndex - BuildItem) = TempBuildOutBottom2Dim(BuildBottomCount - BuildItem - 1)
                                If ThirdExists Then ThirdArray(StoreIndex - BuildItem) = TempBuildOutBottom3Dim(BuildBottomCount - BuildItem - 1)
                                If FourthExists Then FourthArray(StoreIndex - BuildItem) = TempBuildOutBottom4Dim(BuildBottomCount - BuildItem - 1)
                                If FifthExists Then FifthArray(StoreIndex - BuildItem) = TempBuildOutBottom5Dim(BuildBottomCount - BuildItem - 1)
                            Next
                            StoreIndex = SortArray.GetUpperBound(0) - LongestRunEnd
                            ' This moves the block right, so it goes top-down, like the
                            ' BuildBottomCount = 0 case.
                            For BuildItem = LongestRunEnd - LongestRunStart To 0 Step -1
                                SortArray(CenterCountTotal + BuildItem) = SortArray(BuildItem + LongestRunStart)
                                If SecondExists Then SecondArray(CenterCountTotal + BuildItem) = SecondArray(BuildItem + LongestRunStart)
                                If ThirdExists Then ThirdArray(CenterCountTotal + BuildItem) = ThirdArray(BuildItem + LongestRunStart)
                                If FourthExists Then FourthArray(CenterCountTotal + BuildItem) = FourthArray(BuildItem + LongestRunStart)
                                If FifthExists Then FifthArray(CenterCountTotal + BuildItem) = FifthArray(BuildItem + LongestRunStart)
                            Next
                            For BuildItem = 0 To CenterCountTotal - 1
                                SortArray(BuildItem) = TempBuildCenter1Dim(BuildItem)
                                If SecondExists Then SecondArray(BuildItem) = TempBuildCenter2Dim(BuildItem)
                                If ThirdExists Then ThirdArray(BuildItem) = TempBuildCenter3Dim(BuildItem)
                                If FourthExists Then FourthArray(BuildItem) = TempBuildCenter4Dim(BuildItem)
                                If FifthExists Then FifthArray(BuildItem) = TempBuildCenter5Dim(BuildItem)
                            Next
                        Else
                            ' The center piece fits in the slots in front of the block, so it can
                            ' be written first without touching the block.
                            For BuildItem = 0 To CenterCountTotal - 1
                                SortArray(BuildItem) = TempBuildCenter1Dim(BuildItem)
                                If SecondExists Then SecondArray(BuildItem) = TempBuildCenter2Dim(BuildItem)
                                If ThirdExists Then ThirdArray(BuildItem) = TempBuildCenter3Dim(BuildItem)
                                If FourthExists Then FourthArray(BuildItem) = TempBuildCenter4Dim(BuildItem)
                                If FifthExists Then FifthArray(BuildItem) = TempBuildCenter5Dim(BuildItem)
                            Next
                            'now slide the two sections together - use the same technique as above. Calculate the slide differential
                            Dim StoreIndex As Integer
                            ' This is how far the block slides left. For example, a block starting
                            ' at 300 with 120 center entries moves 180 places to start at 120.
                            StoreIndex = LongestRunStart - CenterCountTotal
                            For BuildItem = LongestRunStart To LongestRunEnd
                                SortArray(BuildItem - StoreIndex) = SortArray(BuildItem)
                                If SecondExists Then SecondArray(BuildItem - StoreIndex) = SecondArray(BuildItem)
                                If ThirdExists Then ThirdArray(BuildItem - StoreIndex) = ThirdArray(BuildItem)
                                If FourthExists Then FourthArray(BuildItem - StoreIndex) = FourthArray(BuildItem)
                                If FifthExists Then FifthArray(BuildItem - StoreIndex) = FifthArray(BuildItem)
                            Next
                            For BuildItem = 0 To BuildBottomCount - 1
                                ' The bottom piece starts one past the block's new end,
                                ' LongestRunEnd - StoreIndex.
                                SortArray(BuildItem - StoreIndex + LongestRunEnd + 1) = TempBuildOutBottom1Dim(BuildItem)
                                If SecondExists Then SecondArray(BuildItem - StoreIndex + LongestRunEnd + 1) = TempBuildOutBottom2Dim(BuildItem)
                                If ThirdExists Then ThirdArray(BuildItem - StoreIndex + LongestRunEnd + 1) = TempBuildOutBottom3Dim(BuildItem)
                                If FourthExists Then FourthArray(BuildItem - StoreIndex + LongestRunEnd + 1) = TempBuildOutBottom4Dim(BuildItem)
                                If FifthExists Then FifthArray(BuildItem - StoreIndex + LongestRunEnd + 1) = TempBuildOutBottom5Dim(BuildItem)
                            Next
                        End If
                    End If
                    ' The array is fully rebuilt here, so the ordinary quicksort below is skipped.
                    Exit Sub
                End If
Larger_Sectors_Are_Sorted:
            End If
        End If

        ii = First : jj = Last
        If SortIndexFor2D = -1 Then
            ' CInt rounds halves to even. (0+3)/2 = 1.5 picks index 2 and (0+5)/2 = 2.5 picks
            ' index 2. The pivot value is copied into Center, so later swaps do not change it.
            Center = SortArray(CInt((First + Last) / 2))
        Else
            'sort by the index given the requested parameters
        End If
        Do
            If SortIndexFor2D = -1 Then
                If SortAscending Then
                    ' Each scan stops at an entry equal to the pivot, so the pivot value itself
                    ' stops them and they stay inside First..Last.
                    Do While CompareValues(SortArray(ii), Center, "<", CompareMethod) : ii = ii + 1 : Loop
                    Do While CompareValues(SortArray(jj), Center, ">", CompareMethod) : jj = jj - 1 : Loop
                Else
                    Do While CompareValues(SortArray(ii), Center, ">", CompareMethod) : ii = ii + 1 : Loop
                    Do While CompareValues(SortArray(jj), Center, "<", CompareMethod) : jj = jj - 1 : Loop
                End If
            Else
                'sort by the index given the requested parameters
            End If
            ' Entries equal to the pivot are swapped as well, so runs of equal keys are split near
            ' the middle rather than all going to one side.
            If ii <= jj Then
                If SortIndexFor2D = -1 Then 'This is a one-dimensional array
                    Temp = SortArray(ii)
                    SortArray(ii) = SortArray(jj) : SortArray(jj) = Temp
                    ' Each companion array gets exactly the same swap, so row ii of every array
                    ' keeps describing the same entry. Companions must reach at least index Last.
                    If SecondExists Then
                        Temp = SecondArray(ii)
                        SecondArray(ii) = SecondArray(jj) : SecondArray(jj) = Temp
                    End If
                    If ThirdExists Then
                        Temp = ThirdArray(ii)
                        ThirdArray(ii) = ThirdArray(jj) : ThirdArray(jj) = Temp
                    End If
                    If FourthExists Then
                        Temp = FourthArray(ii)
                        FourthArray(ii) = FourthArray(jj) : FourthArray(jj) = Temp
                    End If
                    If FifthExists Then
                        Temp = FifthArray(ii)
                        FifthArray(ii) = FifthArray(jj) : FifthArray(jj) = Temp
                    End If
                Else    'This is a two-dimensional array
                    'sort by the index given the requested parameters
                End If
                ii = ii + 1
                jj = jj - 1
            End If
        Loop Until ii > jj
        ' After the partition, First..jj holds entries not past the pivot and ii..Last holds
        ' entries not before it. Each side is sorted with the same options.
        If First < jj And jj > -1 Then QuickSort(SortArray, First, jj, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        If ii < Last And ii < SortArray.GetUpperBound(0) + 1 Then QuickSort(SortArray, ii, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)

        Exit Sub
' Errors are shown in a message box and not raised again. The caller gets control back with the
' arrays possibly part-sorted. Inside a recursive call, the error ends only that call and the
' outer call carries on.
ERR_QSort:
        MsgBox("Error in QuickSort" & vbNewLine & Err.Description & vbNewLine & "at line number " & Err.Erl & vbNewLine & "Please contact Example Engineering Group at support@vendor.example" & IIf(CallingFunction <> "Unknown", vbNewLine & "Called from " & CallingFunction, ""))
        Exit Sub
    End Sub

End Module
End Namespace
