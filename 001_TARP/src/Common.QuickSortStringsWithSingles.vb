' Sorts the keys of a String array between First and Last in place with a recursive quicksort. A
' Single companion array and up to three optional companion arrays, passed as Object, get every
' swap and move at the same indexes, so each row stays lined up with its key. When the module
' switch GlobalTestForLarge and the call's own flag are both set, an ascending LongThenString sort
' of a whole array first looks for the longest contiguous run of keys that share the text before
' their first ".". If that run is long enough, already in order and not straddled by any outside
' key, only the outside keys are split into two buckets, each bucket is sorted by a recursive
' call, and the three pieces are written back around the run. Otherwise the ordinary Hoare-style
' partition runs, comparing through CompareValues, and recurses into both halves with the fast
' path turned off. Any runtime error jumps to the handler, which shows a message box and returns.
Option Strict Off
Option Explicit On

Imports OpenTDv63
Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Module Common

    ''' <summary>
    ''' SortArray is rearranged between First and Last inclusive. Each companion that is not Nothing
    ''' must have an element at every index in that range, because every swap or move is repeated on
    ''' it at the same indexes. CallingFunction is used only in the error message.
    ''' TestForLargeSortedBlock lets only this call try the sorted-run fast path, because the
    ''' recursive calls turn it off.
    ''' </summary>
    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByVal SortAscending As Boolean, ByVal CompareMethod As CompareOptions, ByRef SecondArray() As Single, Optional ByRef ThirdArray As Object = Nothing, Optional ByRef FourthArray As Object = Nothing, Optional ByRef FifthArray As Object = Nothing, Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)
        ' These are the moving partition pointers. First and Last stay fixed so that the two
        ' recursive calls at the end can still use the outer bounds.
        Dim SortLast, SortFirst As Integer
        Dim i As Integer
        ' MiddleString keeps the pivot value itself rather than its index, so the pivot stays
        ' fixed while the slot it came from is swapped during the partition.
        Dim tempString, MiddleString As String
        ' This separate Single buffer lets SecondArray values be swapped without passing through a
        ' String.
        Dim tempSingle As Single
        ' Each flag is set once from whether its companion is Nothing. From then on it decides
        ' whether that companion is touched, both here and in the fast path's copies.
        Dim CheckSecondArray As Boolean
        Dim CheckThirdArray As Boolean
        Dim CheckFourthArray As Boolean
        Dim CheckFifthArray As Boolean
        ' The tempAllLess buffers hold companion values of outside items that go before the run,
        ' and the tempSorted buffers hold those that go after it. They are used only in the fast
        ' path.
        Dim tempAllLessSecondArray() As Single
        Dim tempSortedSecondArray() As Single
        Dim tempAllLessThirdArray() As String
        Dim tempSortedThirdArray() As String
        Dim tempAllLessFourthArray() As String
        Dim tempSortedFourthArray() As String
        Dim tempAllLessFifthArray() As String
        Dim tempSortedFifthArray() As String

        'Steps
        'Sorts from the First item thru Last item in SortArray
        'Optionally also sorts SecondArray

        On Error GoTo ErrorHandler
        ' A one-item range is already sorted.
        If First = Last Then Exit Sub
        ' An empty array returns at once. A Nothing SortArray raises an error at .Length instead,
        ' and the handler reports it.
        If SortArray.Length < 1 Then Exit Sub

        ' A Nothing companion is skipped everywhere, and the recursive calls receive it back
        ' unchanged.
        If Not IsNothing(SecondArray) Then CheckSecondArray = True
        If Not IsNothing(ThirdArray) Then CheckThirdArray = True
        If Not IsNothing(FourthArray) Then CheckFourthArray = True
        If Not IsNothing(FifthArray) Then CheckFifthArray = True


        ' The block fast path runs only when both the module switch and this call's flag are True,
        ' the CompareOptions value is 0 and the sort is ascending.
        If GlobalTestForLarge And TestForLargeSortedBlock Then
            If CompareMethod = CompareOptions.LongThenString And SortAscending Then
                ' The reassembly below writes from index 0 up to GetUpperBound(0). That is why the
                ' range must end at the array's last element and start at 0.
                If Last = SortArray.GetUpperBound(0) Then
                    If First = 0 Then
                        ' The end keys are checked for Nothing before IndexOf is called on them.
                        If Not IsNothing(SortArray(First)) Then
                            If Not IsNothing(SortArray(Last)) Then
                                ' Only the two end keys are checked for a "."; the scan below
                                ' takes a key without one whole as its prefix.
                                If SortArray(First).IndexOf(".") <> -1 Then
                                    If SortArray(Last).IndexOf(".") <> -1 Then
                                        'look for abnormally large blocks of sorted items

                                        If Not CheckSecondArray Then
                                            ' The buffers of an absent companion stay Nothing, so
                                            ' the recursive bucket sorts below also see Nothing
                                            ' and skip that companion.
                                            tempAllLessSecondArray = Nothing
                                            tempSortedSecondArray = Nothing
                                        End If
                                        If Not CheckThirdArray Then
                                            tempAllLessThirdArray = Nothing
                                            tempSortedThirdArray = Nothing
                                        End If
                                        If Not CheckFourthArray Then
                                            tempAllLessFourthArray = Nothing
                                            tempSortedFourthArray = Nothing
                                        End If
                                        If Not CheckFifthArray Then
                                            tempAllLessFifthArray = Nothing
                                            tempSortedFifthArray = Nothing
                                        End If


                                        ' These mark the longest run found so far. Because both
                                        ' start at 0 and a run replaces them only when its span is
                                        ' strictly larger, a run must hold at least two items to
                                        ' be recorded.
                                        Dim tempBiggestFirst As Integer = 0
                                        Dim tempBiggestLast As Integer = 0
                                        ' These bound the run being scanned. tempLast moves up by
                                        ' one for each matching key, so it always equals the index
                                        ' of the run's last item.
                                        Dim tempFirst As Integer = First
                                        Dim tempLast As Integer = First
                                        ' Middle is the prefix of the current run. For the first
                                        ' key it is the text before its first ".", the same value
                                        ' that Split(".")(0) gives.
                                        Dim Middle As String = SortArray(First).Substring(0, SortArray(First).IndexOf("."))
                                        Dim Middle2 As String
                                        Dim CheckAllValues As Boolean

                                        ' The scan walks the keys in order and groups neighbours
                                        ' with equal prefixes. Only contiguous equal prefixes
                                        ' count as one run.
                                        For i = First + 1 To Last
                                            ' A key without "." is taken whole as its own
                                            ' prefix.
                                            If Middle = SortArray(i).Split("."c)(0) Then
                                                tempLast += 1
                                            Else
                                                ' Strict > means that among runs of equal length the
                                                ' first one found is kept. The check runs only when
                                                ' a different prefix ends the current run.
                                                If tempLast - tempFirst > tempBiggestLast - tempBiggestFirst Then
                                                    tempBiggestFirst = tempFirst
                                                    tempBiggestLast = tempLast
                                                    Middle2 = Middle
                                                End If
                                                ' A new run starts at i with span 0.
                                                Middle = SortArray(i).Split("."c)(0)
                                                tempFirst = i
                                                tempLast = i
                                            End If
                                        Next i

                                        ' The run still open when the loop ends is checked here,
                                        ' because the Else branch records a run only when a
                                        ' different prefix follows it. For example, with keys
                                        ' "1.a", "2.a", "2.b" and "2.c", the run at indexes 1 to 3
                                        ' is recorded only here.
                                        If tempLast - tempFirst > tempBiggestLast - tempBiggestFirst Then
                                            tempBiggestFirst = tempFirst
                                            tempBiggestLast = tempLast
                                            Middle2 = Middle
                                        End If

                                        ' When the whole range is one run, nothing is done in this
                                        ' block. Exit Sub is reached only on the CheckAllValues
                                        ' path, so control then falls through to the ordinary
                                        ' quicksort.
                                        If tempBiggestLast = Last And tempBiggestFirst = First Then
                                            'do nothing
                                        Else
                                            CheckAllValues = False
                                            ' The run's span must exceed a quarter of Last -
                                            ' First, and the quarter is computed in floating
                                            ' point. For example, with First 0 and Last 99 the
                                            ' limit is 24.75, so a span of 25 (26 items) qualifies
                                            ' and a span of 24 does not. If no run was recorded,
                                            ' the span is 0 and the fast path is dropped here.
                                            If tempBiggestLast - tempBiggestFirst > (Last - First) / 4 Then
                                                'check to ensure that unsorted items are not greater
                                                'than sorted items (in which case this is a good check
                                                CheckAllValues = True
                                                ' The run must already be in non-descending order.
                                                ' Any adjacent pair where the earlier key compares
                                                ' greater than the later one turns the fast path
                                                ' off.
                                                For i = tempBiggestFirst + 1 To tempBiggestLast
                                                    If CompareValues(SortArray(i - 1), SortArray(i), ">", CompareOptions.LongThenString) Then
                                                        CheckAllValues = False
                                                        Exit For
                                                    End If
                                                Next i
                                            End If


                                            If CheckAllValues Then
                                                ' An outside item that sorts after the run's first
                                                ' key but not after its last key cannot be placed
                                                ' around the run, so the ordinary quicksort is used.
                                                For i = First To Last
                                                    ' Only items outside the run are tested.
                                                    If i < tempBiggestFirst Or i > tempBiggestLast Then
                                                        If CompareValues(SortArray(i), SortArray(tempBiggestFirst), ">", CompareOptions.LongThenString) And Not CompareValues(SortArray(i), SortArray(tempBiggestLast), ">", CompareOptions.LongThenString) Then
                                                            CheckAllValues = False
                                                            Exit For
                                                        End If
                                                    End If
                                                Next i
                                            End If

                                            If CheckAllValues Then
                                                ' tempiAllLess counts the items put in the less
                                                ' bucket and tempjAllSorted counts those put in the
                                                ' after bucket. Their sum equals the number of
                                                ' outside items.
                                                Dim tempiAllLess As Integer = 0
                                                Dim tempjAllSorted As Integer = 0
                                                ' An upper bound of Last - First - span gives one
                                                ' more slot than there are outside items, so the
                                                ' buckets cannot overflow even if every outside item
                                                ' lands in one of them. For example, with First 0,
                                                ' Last 9 and a run at 2..6, there are 5 outside
                                                ' items and 6 slots. ReDim Preserve later cuts each
                                                ' bucket to its real count.
                                                Dim tempAllLessArray(Last - First - (tempBiggestLast - tempBiggestFirst)) As String
                                                Dim tempSortedArray(Last - First - (tempBiggestLast - tempBiggestFirst)) As String
                                                If CheckSecondArray Then
                                                    ' The companion buffers are sized like the key
                                                    ' buckets so that each value sits at the same bucket
                                                    ' index as its key.
                                                    ReDim tempAllLessSecondArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                    ReDim tempSortedSecondArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                End If
                                                If CheckThirdArray Then
                                                    ReDim tempAllLessThirdArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                    ReDim tempSortedThirdArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                End If
                                                If CheckFourthArray Then
                                                    ReDim tempAllLessFourthArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                    ReDim tempSortedFourthArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                End If
                                                If CheckFifthArray Then
                                                    ReDim tempAllLessFifthArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                    ReDim tempSortedFifthArray(Last - First - (tempBiggestLast - tempBiggestFirst))
                                                End If


                                                ' An item before the run that compares greater than
                                                ' the run's first key goes to the after bucket. An
                                                ' equal or smaller item goes to the less bucket.
                                                ' Because the check above passed, anything greater
                                                ' than the first key is also greater than the run's
                                                ' last key.
                                                For i = First To tempBiggestFirst - 1
                                                    If CompareValues(SortArray(i), SortArray(tempBiggestFirst), ">", CompareOptions.LongThenString) Then
                                                        ' Each bucket keeps the items in their original
                                                        ' order, and every companion value is copied at the
                                                        ' same bucket index.
                                                        tempSortedArray(tempjAllSorted) = SortArray(i)
                                                        If CheckSecondArray Then tempSortedSecondArray(tempjAllSorted) = SecondArray(i)
                                                        If CheckThirdArray Then tempSortedThirdArray(tempjAllSorted) = ThirdArray(i)
                                                        If CheckFourthArray Then tempSortedFourthArray(tempjAllSorted) = FourthArray(i)
                                                        If CheckFifthArray Then tempSortedFifthArray(tempjAllSorted) = FifthArray(i)
                                                        tempjAllSorted += 1
                                                    Else
                                                        tempAllLessArray(tempiAllLess) = SortArray(i)
                                                        If CheckSecondArray Then tempAllLessSecondArray(tempiAllLess) = SecondArray(i)
                                                        If CheckThirdArray Then tempAllLessThirdArray(tempiAllLess) = ThirdArray(i)
                                                        If CheckFourthArray Then tempAllLessFourthArray(tempiAllLess) = FourthArray(i)
                                                        If CheckFifthArray Then tempAllLessFifthArray(tempiAllLess) = FifthArray(i)
                                                        tempiAllLess += 1
                                                    End If
                                                Next i
                                                ' Items after the run get the same test, written as
                                                ' run's first key < item.
                                                For i = tempBiggestLast + 1 To Last
                                                    If CompareValues(SortArray(tempBiggestFirst), SortArray(i), "<", CompareOptions.LongThenString) Then
                                                        tempSortedArray(tempjAllSorted) = SortArray(i)
                                                        If CheckSecondArray Then tempSortedSecondArray(tempjAllSorted) = SecondArray(i)
                                                        If CheckThirdArray Then tempSortedThirdArray(tempjAllSorted) = ThirdArray(i)
                                                        If CheckFourthArray Then tempSortedFourthArray(tempjAllSorted) = FourthArray(i)
                                                        If CheckFifthArray Then tempSortedFifthArray(tempjAllSorted) = FifthArray(i)
                                                        tempjAllSorted += 1
                                                    Else
                                                        tempAllLessArray(tempiAllLess) = SortArray(i)
                                                        If CheckSecondArray Then tempAllLessSecondArray(tempiAllLess) = SecondArray(i)
                                                        If CheckThirdArray Then tempAllLessThirdArray(tempiAllLess) = ThirdArray(i)
                                                        If CheckFourthArray Then tempAllLessFourthArray(tempiAllLess) = FourthArray(i)
                                                        If CheckFifthArray Then tempAllLessFifthArray(tempiAllLess) = FifthArray(i)
                                                        tempiAllLess += 1
                                                    End If
                                                Next i
                                                ' Each bucket is cut to its exact count and sorted
                                                ' by a recursive call with TestForLargeSortedBlock
                                                ' False, so the ordinary quicksort handles it. A
                                                ' one-item bucket returns at once through the First
                                                ' = Last check.
                                                If tempiAllLess > 0 Then
                                                    ReDim Preserve tempAllLessArray(tempiAllLess - 1)
                                                    If CheckSecondArray Then ReDim Preserve tempAllLessSecondArray(tempiAllLess - 1)
                                                    If CheckThirdArray Then ReDim Preserve tempAllLessThirdArray(tempiAllLess - 1)
                                                    If CheckFourthArray Then ReDim Preserve tempAllLessFourthArray(tempiAllLess - 1)
                                                    If CheckFifthArray Then ReDim Preserve tempAllLessFifthArray(tempiAllLess - 1)
                                                    QuickSort(tempAllLessArray, 0, tempiAllLess - 1, SortAscending, CompareMethod, tempAllLessSecondArray, tempAllLessThirdArray, tempAllLessFourthArray, tempAllLessFifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
                                                End If
                                                If tempjAllSorted > 0 Then
                                                    ReDim Preserve tempSortedArray(tempjAllSorted - 1)
                                                    If CheckSecondArray Then ReDim Preserve tempSortedSecondArray(tempjAllSorted - 1)
                                                    If CheckThirdArray Then ReDim Preserve tempSortedThirdArray(tempjAllSorted - 1)
                                                    If CheckFourthArray Then ReDim Preserve tempSortedFourthArray(tempjAllSorted - 1)
                                                    If CheckFifthArray Then ReDim Preserve tempSortedFifthArray(tempjAllSorted - 1)
                                                    QuickSort(tempSortedArray, 0, tempjAllSorted - 1, SortAscending, CompareMethod, tempSortedSecondArray, tempSortedThirdArray, tempSortedFourthArray, tempSortedFifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
                                                End If

                                                ' The final layout is the less bucket at 0..L-1,
                                                ' then the run at L..L+span, then the after bucket
                                                ' up to Last. Here L is tempiAllLess, and L + run
                                                ' length + tempjAllSorted equals Last + 1 because
                                                ' First is 0. Each case below orders its copies so
                                                ' that no run item is overwritten before it has been
                                                ' read.
                                                If tempiAllLess = 0 Then
                                                    ' With no less items the run shifts left to start at
                                                    ' 0. Copying forward is fine because each
                                                    ' destination is below its source. The slots before
                                                    ' the run were already copied into the buckets.
                                                    If tempBiggestFirst <> First Then
                                                        For i = tempBiggestFirst To tempBiggestLast
                                                            SortArray(i - tempBiggestFirst) = SortArray(i)
                                                            If CheckSecondArray Then SecondArray(i - tempBiggestFirst) = SecondArray(i)
                                                            If CheckThirdArray Then ThirdArray(i - tempBiggestFirst) = ThirdArray(i)
                                                            If CheckFourthArray Then FourthArray(i - tempBiggestFirst) = FourthArray(i)
                                                            If CheckFifthArray Then FifthArray(i - tempBiggestFirst) = FifthArray(i)
                                                        Next i
                                                    End If
                                                    ' The after bucket goes right behind the run. For
                                                    ' example, with Last 9, a run at 3..8 and outside
                                                    ' items 0, 1, 2 and 9 all after it, the run moves to
                                                    ' 0..5 and the after items fill 6..9.
                                                    For i = 0 To tempjAllSorted - 1
                                                        SortArray(i + (tempBiggestLast - tempBiggestFirst) + 1) = tempSortedArray(i)
                                                        If CheckSecondArray Then SecondArray(i + (tempBiggestLast - tempBiggestFirst) + 1) = tempSortedSecondArray(i)
                                                        If CheckThirdArray Then ThirdArray(i + (tempBiggestLast - tempBiggestFirst) + 1) = tempSortedThirdArray(i)
                                                        If CheckFourthArray Then FourthArray(i + (tempBiggestLast - tempBiggestFirst) + 1) = tempSortedFourthArray(i)
                                                        If CheckFifthArray Then FifthArray(i + (tempBiggestLast - tempBiggestFirst) + 1) = tempSortedFifthArray(i)
                                                    Next i
                                                ElseIf tempjAllSorted = 0 Then
                                                    ' With no after items the run moves to the end of
                                                    ' the array. The copy walks from the run's last item
                                                    ' backward because each destination is at or above
                                                    ' its source.
                                                    If tempBiggestLast <> Last Then
                                                        For i = tempBiggestLast To tempBiggestFirst Step -1
                                                            SortArray(Last - (tempBiggestLast - i)) = SortArray(i)
                                                            If CheckSecondArray Then SecondArray(Last - (tempBiggestLast - i)) = SecondArray(i)
                                                            If CheckThirdArray Then ThirdArray(Last - (tempBiggestLast - i)) = ThirdArray(i)
                                                            If CheckFourthArray Then FourthArray(Last - (tempBiggestLast - i)) = FourthArray(i)
                                                            If CheckFifthArray Then FifthArray(Last - (tempBiggestLast - i)) = FifthArray(i)
                                                        Next i
                                                    End If
                                                    ' The sorted less bucket then fills the head of the
                                                    ' array.
                                                    For i = 0 To tempiAllLess - 1
                                                        SortArray(i) = tempAllLessArray(i)
                                                        If CheckSecondArray Then SecondArray(i) = tempAllLessSecondArray(i)
                                                        If CheckThirdArray Then ThirdArray(i) = tempAllLessThirdArray(i)
                                                        If CheckFourthArray Then FourthArray(i) = tempAllLessFourthArray(i)
                                                        If CheckFifthArray Then FifthArray(i) = tempAllLessFifthArray(i)
                                                    Next i
                                                Else
                                                    Dim tempInt As Integer
                                                    ' Both buckets hold items here. If L - 1 >=
                                                    ' tempBiggestFirst, the run's new start L lies
                                                    ' beyond its old start, so the run must move right.
                                                    ' Otherwise it moves left or stays where it is.
                                                    If tempiAllLess - 1 >= tempBiggestFirst Then
                                                        ' The after bucket is written into the tail first.
                                                        ' Its slots start at L + span + 1, which is past the
                                                        ' run's old last index, so no run item is lost. Slot
                                                        ' UBound - i receives bucket item A - 1 - i.
                                                        tempInt = SortArray.GetUpperBound(0)
                                                        For i = 0 To tempjAllSorted - 1
                                                            SortArray(tempInt - i) = tempSortedArray(tempjAllSorted - i - 1)
                                                            If CheckSecondArray Then SecondArray(tempInt - i) = tempSortedSecondArray(tempjAllSorted - i - 1)
                                                            If CheckThirdArray Then ThirdArray(tempInt - i) = tempSortedThirdArray(tempjAllSorted - i - 1)
                                                            If CheckFourthArray Then FourthArray(tempInt - i) = tempSortedFourthArray(tempjAllSorted - i - 1)
                                                            If CheckFifthArray Then FifthArray(tempInt - i) = tempSortedFifthArray(tempjAllSorted - i - 1)
                                                        Next i
                                                        tempInt = SortArray.GetUpperBound(0) - tempBiggestLast
                                                        ' The run moves right, copying from its back end.
                                                        ' For example, with Last 9, a run at 2..6, less
                                                        ' items from indexes 0, 7 and 8 (L = 3) and after
                                                        ' items from 1 and 9, the after items go to 8..9,
                                                        ' the run to 3..7, and the less items to 0..2.
                                                        For i = tempBiggestLast - tempBiggestFirst To 0 Step -1
                                                            SortArray(tempiAllLess + i) = SortArray(i + tempBiggestFirst)
                                                            If CheckSecondArray Then SecondArray(tempiAllLess + i) = SecondArray(i + tempBiggestFirst)
                                                            If CheckThirdArray Then ThirdArray(tempiAllLess + i) = ThirdArray(i + tempBiggestFirst)
                                                            If CheckFourthArray Then FourthArray(tempiAllLess + i) = FourthArray(i + tempBiggestFirst)
                                                            If CheckFifthArray Then FifthArray(tempiAllLess + i) = FifthArray(i + tempBiggestFirst)
                                                        Next i
                                                        ' The less bucket fills slots 0..L-1. These are only
                                                        ' slots whose run items have already been copied
                                                        ' forward.
                                                        For i = 0 To tempiAllLess - 1
                                                            SortArray(i) = tempAllLessArray(i)
                                                            If CheckSecondArray Then SecondArray(i) = tempAllLessSecondArray(i)
                                                            If CheckThirdArray Then ThirdArray(i) = tempAllLessThirdArray(i)
                                                            If CheckFourthArray Then FourthArray(i) = tempAllLessFourthArray(i)
                                                            If CheckFifthArray Then FifthArray(i) = tempAllLessFifthArray(i)
                                                        Next i
                                                    Else
                                                        ' Here L - 1 < tempBiggestFirst, so writing the less
                                                        ' bucket first touches only slots in front of the
                                                        ' run.
                                                        For i = 0 To tempiAllLess - 1
                                                            SortArray(i) = tempAllLessArray(i)
                                                            If CheckSecondArray Then SecondArray(i) = tempAllLessSecondArray(i)
                                                            If CheckThirdArray Then ThirdArray(i) = tempAllLessThirdArray(i)
                                                            If CheckFourthArray Then FourthArray(i) = tempAllLessFourthArray(i)
                                                            If CheckFifthArray Then FifthArray(i) = tempAllLessFifthArray(i)
                                                        Next i
                                                        ' tempInt is how far the run shifts left, and it is
                                                        ' zero or more. A forward copy is fine because each
                                                        ' destination is at or below its source.
                                                        tempInt = tempBiggestFirst - tempiAllLess
                                                        For i = tempBiggestFirst To tempBiggestLast
                                                            SortArray(i - tempInt) = SortArray(i)
                                                            If CheckSecondArray Then SecondArray(i - tempInt) = SecondArray(i)
                                                            If CheckThirdArray Then ThirdArray(i - tempInt) = ThirdArray(i)
                                                            If CheckFourthArray Then FourthArray(i - tempInt) = FourthArray(i)
                                                            If CheckFifthArray Then FifthArray(i - tempInt) = FifthArray(i)
                                                        Next i
                                                        ' The after bucket starts in the slot just past the
                                                        ' moved run, at tempBiggestLast - tempInt + 1.
                                                        For i = 0 To tempjAllSorted - 1
                                                            SortArray(i - tempInt + tempBiggestLast + 1) = tempSortedArray(i)
                                                            If CheckSecondArray Then SecondArray(i - tempInt + tempBiggestLast + 1) = tempSortedSecondArray(i)
                                                            If CheckThirdArray Then ThirdArray(i - tempInt + tempBiggestLast + 1) = tempSortedThirdArray(i)
                                                            If CheckFourthArray Then FourthArray(i - tempInt + tempBiggestLast + 1) = tempSortedFourthArray(i)
                                                            If CheckFifthArray Then FifthArray(i - tempInt + tempBiggestLast + 1) = tempSortedFifthArray(i)
                                                        Next i
                                                    End If
                                                End If
                                                ' The ordinary quicksort is skipped only when the
                                                ' fast path has rearranged the range.
                                                Exit Sub
                                            End If

                                        End If

                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        SortLast = Last
        SortFirst = First

        'uses a quick sort algorithm
        'get the median for anchor
        If SortIndexFor2D = -1 Then
            ' (First + Last) / 2 is a Double, and turning it into an index rounds .5 to the
            ' nearest even number. For example, 0 and 3 give 1.5, which becomes 2, and 0 and 5
            ' give 2.5, which also becomes 2. The pivot is one of the range's own keys, so both
            ' scans below stop inside the range. When SortIndexFor2D is not -1, MiddleString stays
            ' Nothing and is never compared.
            MiddleString = SortArray((First + Last) / 2)
        Else
            'if SortIndexFor2D is not -1, then sort by using code in
            'Data Summary to put parents first (so that the counts work correctly)
            'see Step 10 in UpdateRelativeXandYGroupPositions
        End If

        ' Each pass moves SortFirst up past keys that belong before the pivot and SortLast down
        ' past keys that belong after it, swaps the two misplaced items, and steps both pointers.
        ' When the pointers cross, First..SortLast hold keys not after the pivot and
        ' SortFirst..Last hold keys not before it.
        Do '             {This is A Pretty Efficient way to sort stuff.  }
            If SortIndexFor2D = -1 Then
                If SortAscending Then
                    ' Both scans stop on keys equal to the pivot. Duplicates of the pivot are
                    ' therefore swapped and spread over both sides instead of all piling onto one.
                    Do While CompareValues(SortArray(SortFirst), MiddleString, "<", CompareMethod)
                        SortFirst = SortFirst + 1
                    Loop
                    Do While CompareValues(SortArray(SortLast), MiddleString, ">", CompareMethod)
                        SortLast = SortLast - 1
                    Loop
                Else
                    ' Descending order reverses both tests, so the larger keys gather at the
                    ' front.
                    Do While CompareValues(SortArray(SortFirst), MiddleString, ">", CompareMethod)
                        SortFirst = SortFirst + 1
                    Loop
                    Do While CompareValues(SortArray(SortLast), MiddleString, "<", CompareMethod)
                        SortLast = SortLast - 1
                    Loop
                End If
            Else
                'handled in Data Summary after this routine is called the first time
            End If

            ' When SortFirst equals SortLast, an item is swapped with itself. That does no harm,
            ' and the pointer steps that follow are still needed for the pointers to cross.
            If SortFirst <= SortLast Then ' { exchange }
                ' When SortIndexFor2D is not -1, no swap happens. The pointers only step toward
                ' each other, and the recursion below splits the range without changing any array.
                If SortIndexFor2D = -1 Then
                    ' The key and every companion are swapped at the same two indexes, so each row
                    ' stays aligned.
                    tempString = SortArray(SortFirst)
                    SortArray(SortFirst) = SortArray(SortLast)
                    SortArray(SortLast) = tempString
                    If CheckSecondArray Then
                        ' tempString is the swap buffer for the other companions. With Option
                        ' Strict Off each value is converted to String and back.
                        tempSingle = SecondArray(SortFirst)
                        SecondArray(SortFirst) = SecondArray(SortLast)
                        SecondArray(SortLast) = tempSingle
                    End If
                    If CheckThirdArray Then
                        tempString = ThirdArray(SortFirst)
                        ThirdArray(SortFirst) = ThirdArray(SortLast)
                        ThirdArray(SortLast) = tempString
                    End If
                    If CheckFourthArray Then
                        tempString = FourthArray(SortFirst)
                        FourthArray(SortFirst) = FourthArray(SortLast)
                        FourthArray(SortLast) = tempString
                    End If
                    If CheckFifthArray Then
                        tempString = FifthArray(SortFirst)
                        FifthArray(SortFirst) = FifthArray(SortLast)
                        FifthArray(SortLast) = tempString
                    End If
                Else
                    'handled in Data Summary after this routine is called the first time
                End If
                ' Stepping past the swapped pair keeps the loop moving even when both items equal
                ' the pivot.
                SortFirst = SortFirst + 1
                SortLast = SortLast - 1
            End If

        Loop While SortFirst <= SortLast
        ' Both recursive calls leave TestForLargeSortedBlock at its default of False, so nested
        ' levels never try the fast path. When SortLast has reached First, the left side holds one
        ' item and is skipped.
        If First < SortLast Then QuickSort(SortArray, First, SortLast, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        ' The right side is skipped in the same way when SortFirst has reached Last.
        If SortFirst < Last Then QuickSort(SortArray, SortFirst, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)

        ' This exit keeps the normal path from running into the handler.
        Exit Sub
ErrorHandler:
        ' Any error, including one inside CompareValues or a late-bound companion access, lands
        ' here. The message shows the error description, Err.Erl and the caller's name unless it
        ' is "Unknown", and then this call ends. Each recursion level has its own handler, so an
        ' error in a nested call is reported there and the outer levels carry on with the arrays
        ' as they stand.
        MsgBox("Error in QuickSort" & VB.Constants.vbCrLf & Err.Description & VB.Constants.vbCrLf & "at line number " & Err.Erl & VB.Constants.vbCrLf & "Please contact Example Engineering Support at support@vendor.example" & IIf(CallingFunction <> "Unknown", VB.Constants.vbCrLf & "Called from " & CallingFunction, ""))
    End Sub


End Module
End Namespace
