' Sorts an inclusive range of a string array in place with a recursive quicksort, and carries up
' to four companion arrays through every move so that entries at the same index stay paired. The
' companions are one Double array and three late-bound Object arrays, which Option Strict Off
' allows to be indexed. On an outermost call that opts in, a fast path first finds the longest run
' of adjacent keys sharing the text before their first ".". If that run is long and already in
' order, only the entries outside it are sorted, and they are spliced back around it. Every other
' case goes through the general partition loop, whose two halves recurse with the fast path turned
' off, and all key ordering is delegated to CompareValues.
Option Strict Off
Option Explicit On
Namespace TARP
    Partial Module Common
        ''' <summary>
        ''' First and Last are inclusive indexes, and every companion array is indexed with the same
        ''' positions as SortArray, so each must cover the range being sorted. Every pivot choice,
        ''' comparison and swap in the general loop is guarded by SortIndexFor2D = -1.
        ''' KeepIndexesTogether and CallingFunction are only passed on to recursive calls, and
        ''' CallingFunction is also used in the error message.
        ''' </summary>
        Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByVal SortAscending As Boolean, ByVal CompareMethod As CompareOptions, ByRef SecondArray() As Double, Optional ByRef ThirdArray As Object = Nothing, Optional ByRef FourthArray As Object = Nothing, Optional ByRef FifthArray As Object = Nothing, Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)

            Dim HasSecondArray As Boolean
            Dim HasThirdArray As Boolean
            Dim HasFourthArray As Boolean
            Dim HasFifthArray As Boolean
            Dim low, high As Integer
            Dim i As Integer
            ' pivot holds a copy of the middle key for the general partition, while temp and
            ' tempDouble are swap buffers for string-typed and Double entries.
            Dim pivot As String
            Dim temp As String
            Dim tempDouble As Double
            ' These buffers hold the companion values of entries outside the run, split exactly
            ' like BlockOne and BlockTwo; the Third to Fifth buffers are typed String.
            Dim BlockOneSecondArray() As Double
            Dim BlockTwoSecondArray() As Double
            Dim BlockOneThirdArray() As String
            Dim BlockTwoThirdArray() As String
            Dim BlockOneFourthArray() As String
            Dim BlockTwoFourthArray() As String
            Dim BlockOneFifthArray() As String
            Dim BlockTwoFifthArray() As String

            ' Any runtime error below jumps to ErrorHandler, which reports it and returns with the
            ' arrays in whatever partial order they had reached.
            On Error GoTo ErrorHandler

            ' A one-entry range needs no work, and an empty array has nothing to sort.
            If First = Last Then Exit Sub
            If SortArray.Length < 1 Then Exit Sub

            ' The presence flags are set once so that every later copy or swap touches the same
            ' index in each supplied companion, while an absent one is skipped everywhere.
            If Not IsNothing(SecondArray) Then HasSecondArray = True
            If Not IsNothing(ThirdArray) Then HasThirdArray = True
            If Not IsNothing(FourthArray) Then HasFourthArray = True
            If Not IsNothing(FifthArray) Then HasFifthArray = True

            '********START TEMP TEMP TEMP
            'This is *ONLY* for de3 to load excel data exceptionally fast
            'I *CAN* see this backfiring and what the issue is
            'For sure
            'e.g. when does check for "." fail (lines not having a "." in them)
            'Sorting is the function causing very slow loading of Excel data
            'So I do believe what this does is create two blocks
            ' Block 1 has the current section name in it
            ' Block 2 includes simply the remaining lines of the data

            If _
                GlobalTestForLarge _
                And TestForLargeSortedBlock _
                AndAlso CompareMethod = CompareOptions.DoubleAndString _
                AndAlso SortAscending _
                AndAlso Last = SortArray.GetUpperBound(0) _
                AndAlso First < 2 _
                AndAlso Not IsNothing(SortArray(First)) _
                AndAlso Not IsNothing(SortArray(Last)) _
                AndAlso SortArray(First).IndexOf(".") <> -1 _
                AndAlso SortArray(Last).IndexOf(".") <> -1 Then

                ' The fast path is reached only when the global switch and the caller's flag are
                ' both set, the sort is ascending with DoubleAndString, the range ends at the
                ' array's last index and starts at 0 or 1, and both end keys are non-null and
                ' contain a ".". Absent companions get Nothing buffers so that the recursive block
                ' sorts also treat them as absent.
                If Not HasSecondArray Then
                    BlockOneSecondArray = Nothing
                    BlockTwoSecondArray = Nothing
                End If
                If Not HasThirdArray Then
                    BlockOneThirdArray = Nothing
                    BlockTwoThirdArray = Nothing
                End If
                If Not HasFourthArray Then
                    BlockOneFourthArray = Nothing
                    BlockTwoFourthArray = Nothing
                End If
                If Not HasFifthArray Then
                    BlockOneFifthArray = Nothing
                    BlockTwoFifthArray = Nothing
                End If

                ' StartOfBlock..EndOfBlock holds the longest run found so far, CurStart..CurEnd
                ' the run being scanned, and BlockStr the prefix of the longest run.
                Dim StartOfBlock As Integer
                Dim EndOfBlock As Integer
                Dim curStr As String
                Dim BlockStr As String
                Dim CurStart As Integer
                Dim CurEnd As Integer

                StartOfBlock = 0
                EndOfBlock = 0
                CurStart = First
                CurEnd = First

                ' Fast-path precondition: every key in the range must contain a ".". A key without
                ' one sends the whole range to the general sort below. The prefix is the
                ' text before the first ".", so "A.1" gives "A".
                curStr = SortArray(First).Substring(0, SortArray(First).IndexOf("."))
                ' Example with First 0: keys "A.1", "B.1", "B.2", "B.3", "C.1" close run 0..0 at
                ' "B", grow 1..3, then close it at "C" with span 2, so StartOfBlock is 1 and
                ' EndOfBlock is 3.
                For i = First + 1 To Last
                    If SortArray(i).IndexOf(".") = -1 Then
                        ' Marking the whole range as one run takes the early exit below.
                        StartOfBlock = First
                        EndOfBlock = Last
                        Exit For
                    End If
                    ' A run is a stretch of adjacent keys with the same prefix, and its span
                    ' CurEnd - CurStart is one less than its entry count.
                    If curStr = SortArray(i).Substring(0, SortArray(i).IndexOf(".")) Then
                        CurEnd = CurEnd + 1
                    Else
                        ' Strict ">" keeps the earlier run when two runs tie. When the prefix
                        ' changes, a fresh run starts at i.
                        If CurEnd - CurStart > EndOfBlock - StartOfBlock Then
                            StartOfBlock = CurStart
                            EndOfBlock = CurEnd
                            BlockStr = curStr
                        End If
                        curStr = SortArray(i).Substring(0, SortArray(i).IndexOf("."))
                        CurStart = i
                        CurEnd = i
                    End If
                Next i
                ' The last run has no following mismatch to close it, so it is weighed here.
                If CurEnd - CurStart > EndOfBlock - StartOfBlock Then
                    StartOfBlock = CurStart
                    EndOfBlock = CurEnd
                    BlockStr = curStr
                End If

                'Not need to do anything - keep going
                If EndOfBlock = Last And StartOfBlock = First Then
                Else

                    'Test further if not an early exit

                    Dim FlagForLargeSort As Boolean = False
                    'THIS IS ONLY HAVING TO SORT THE *SORTED* PORTION OF THE ARRAY
                    '*can* use the current sort algorithm on the rest of the data
                    If (EndOfBlock - StartOfBlock) > (Last - First) / 4 Then
                        ' Reaching here means the run spans more than a quarter of the range. "/"
                        ' is floating division, so for First 0 and Last 99 the span must exceed
                        ' 24.75, which means at least 26 entries. If no prefix repeats, the span
                        ' stays 0, this test fails, and the range goes to the general sort.
                        FlagForLargeSort = True
                        ' The run must already be nondecreasing under LongThenString, because one
                        ' descending neighbour pair rejects the fast path and it is never
                        ' reordered below.
                        For i = StartOfBlock + 1 To EndOfBlock
                            If CompareValues(SortArray(i - 1), SortArray(i), ">", CompareOptions.LongThenString) Then
                                FlagForLargeSort = False
                                Exit For
                            End If
                        Next i
                        ' A key outside the run that falls strictly between the run's first and
                        ' last keys fits in neither block, so the general sort runs instead.
                        If FlagForLargeSort AndAlso KeyFallsInsideRun(SortArray, First, Last, StartOfBlock, EndOfBlock, CompareOptions.LongThenString) Then FlagForLargeSort = False
                    End If

                    ' With the flag clear, control falls through to the general quicksort over the
                    ' whole range.
                    If FlagForLargeSort Then

                        'Use the original quick sort on the large data set first
                        'If that *fails* then go to the smaller set
                        'Then note in the "secondary logic" the only thing not being
                        'check is if the pointer interaction is working properly and not dropping
                        'items (same thing on the sorted section)
                        Dim BlockOneCnt As Integer
                        Dim BlockTwoCnt As Integer
                        Dim BlockOne() As String
                        Dim BlockTwo() As String

                        BlockOneCnt = 0
                        BlockTwoCnt = 0
                        ' The range minus the run leaves Last - First - (EndOfBlock -
                        ' StartOfBlock) entries, so using that as each upper bound gives one spare
                        ' slot and lets either buffer hold every outside entry, however they
                        ' split. The unused tail is trimmed after the split.
                        ReDim BlockOne(Last - First - (EndOfBlock - StartOfBlock))
                        ReDim BlockTwo(Last - First - (EndOfBlock - StartOfBlock))
                        If HasSecondArray Then
                            ReDim BlockOneSecondArray(Last - First - (EndOfBlock - StartOfBlock))
                            ReDim BlockTwoSecondArray(Last - First - (EndOfBlock - StartOfBlock))
                        End If
                        If HasThirdArray Then
                            ReDim BlockOneThirdArray(Last - First - (EndOfBlock - StartOfBlock))
                            ReDim BlockTwoThirdArray(Last - First - (EndOfBlock - StartOfBlock))
                        End If
                        If HasFourthArray Then
                            ReDim BlockOneFourthArray(Last - First - (EndOfBlock - StartOfBlock))
                            ReDim BlockTwoFourthArray(Last - First - (EndOfBlock - StartOfBlock))
                        End If
                        If HasFifthArray Then
                            ReDim BlockOneFifthArray(Last - First - (EndOfBlock - StartOfBlock))
                            ReDim BlockTwoFifthArray(Last - First - (EndOfBlock - StartOfBlock))
                        End If


                        ' Entries before the run and after it are split against the run's first
                        ' key. Keys greater than it go to BlockTwo and all others, including equal
                        ' keys, go to BlockOne. Each keeps its companion values at the same buffer
                        ' index.
                        For i = First To StartOfBlock - 1
                            If CompareValues(SortArray(i), SortArray(StartOfBlock), ">", CompareOptions.LongThenString) Then
                                BlockTwo(BlockTwoCnt) = SortArray(i)
                                If HasSecondArray Then
                                    BlockTwoSecondArray(BlockTwoCnt) = SecondArray(i)
                                End If
                                If HasThirdArray Then
                                    BlockTwoThirdArray(BlockTwoCnt) = ThirdArray(i)
                                End If
                                If HasFourthArray Then
                                    BlockTwoFourthArray(BlockTwoCnt) = FourthArray(i)
                                End If
                                If HasFifthArray Then
                                    BlockTwoFifthArray(BlockTwoCnt) = FifthArray(i)
                                End If
                                BlockTwoCnt = BlockTwoCnt + 1
                            Else
                                BlockOne(BlockOneCnt) = SortArray(i)
                                If HasSecondArray Then
                                    BlockOneSecondArray(BlockOneCnt) = SecondArray(i)
                                End If
                                If HasThirdArray Then
                                    BlockOneThirdArray(BlockOneCnt) = ThirdArray(i)
                                End If
                                If HasFourthArray Then
                                    BlockOneFourthArray(BlockOneCnt) = FourthArray(i)
                                End If
                                If HasFifthArray Then
                                    BlockOneFifthArray(BlockOneCnt) = FifthArray(i)
                                End If
                                BlockOneCnt = BlockOneCnt + 1
                            End If
                        Next i
                        ' After the run, the same test is written as "<" with the operands
                        ' swapped, so the split rule matches the loop above.
                        For i = EndOfBlock + 1 To Last
                            If CompareValues(SortArray(StartOfBlock), SortArray(i), "<", CompareOptions.LongThenString) Then
                                BlockTwo(BlockTwoCnt) = SortArray(i)
                                If HasSecondArray Then
                                    BlockTwoSecondArray(BlockTwoCnt) = SecondArray(i)
                                End If
                                If HasThirdArray Then
                                    BlockTwoThirdArray(BlockTwoCnt) = ThirdArray(i)
                                End If
                                If HasFourthArray Then
                                    BlockTwoFourthArray(BlockTwoCnt) = FourthArray(i)
                                End If
                                If HasFifthArray Then
                                    BlockTwoFifthArray(BlockTwoCnt) = FifthArray(i)
                                End If
                                BlockTwoCnt = BlockTwoCnt + 1
                            Else
                                BlockOne(BlockOneCnt) = SortArray(i)
                                If HasSecondArray Then
                                    BlockOneSecondArray(BlockOneCnt) = SecondArray(i)
                                End If
                                If HasThirdArray Then
                                    BlockOneThirdArray(BlockOneCnt) = ThirdArray(i)
                                End If
                                If HasFourthArray Then
                                    BlockOneFourthArray(BlockOneCnt) = FourthArray(i)
                                End If
                                If HasFifthArray Then
                                    BlockOneFifthArray(BlockOneCnt) = FifthArray(i)
                                End If
                                BlockOneCnt = BlockOneCnt + 1
                            End If
                        Next i

                        ' Each non-empty buffer is trimmed to its count and sorted by a recursive
                        ' call using the caller's CompareMethod and direction. The omitted last
                        ' argument leaves TestForLargeSortedBlock False, so these calls take the
                        ' general sort.
                        If BlockOneCnt > 0 Then
                            ReDim Preserve BlockOne(BlockOneCnt - 1)
                            If HasSecondArray Then
                                ReDim Preserve BlockOneSecondArray(BlockOneCnt - 1)
                            End If
                            If HasThirdArray Then
                                ReDim Preserve BlockOneThirdArray(BlockOneCnt - 1)
                            End If
                            If HasFourthArray Then
                                ReDim Preserve BlockOneFourthArray(BlockOneCnt - 1)
                            End If
                            If HasFifthArray Then
                                ReDim Preserve BlockOneFifthArray(BlockOneCnt - 1)
                            End If
                            QuickSort(BlockOne, 0, BlockOneCnt - 1, SortAscending, CompareMethod, BlockOneSecondArray, BlockOneThirdArray, BlockOneFourthArray, BlockOneFifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
                        End If

                        ' BlockTwo is trimmed and sorted the same way, and an empty buffer is left
                        ' unsorted and unused.
                        If BlockTwoCnt > 0 Then
                            ReDim Preserve BlockTwo(BlockTwoCnt - 1)
                            If HasSecondArray Then
                                ReDim Preserve BlockTwoSecondArray(BlockTwoCnt - 1)
                            End If
                            If HasThirdArray Then
                                ReDim Preserve BlockTwoThirdArray(BlockTwoCnt - 1)
                            End If
                            If HasFourthArray Then
                                ReDim Preserve BlockTwoFourthArray(BlockTwoCnt - 1)
                            End If
                            If HasFifthArray Then
                                ReDim Preserve BlockTwoFifthArray(BlockTwoCnt - 1)
                            End If
                            QuickSort(BlockTwo, 0, BlockTwoCnt - 1, SortAscending, CompareMethod, BlockTwoSecondArray, BlockTwoThirdArray, BlockTwoFourthArray, BlockTwoFifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
                        End If

                        ' Final layout is BlockOne, then the run, then BlockTwo, starting at index
                        ' First. Each case below moves the run with whichever copy direction avoids
                        ' overlap.
                        If BlockOneCnt = 0 Then

                            'if it's only the existing block - that theoretically means it is already sorted
                            '"well enough", so no need to do anything - does *not* need to continue thru the data set
                            'because anything already sorted should remain sorted above and below
                            If StartOfBlock <> First Then
                                ' The run moves down to start at index First. The target index is
                                ' never above the source, so a forward walk is overlap-safe.
                                For i = StartOfBlock To EndOfBlock
                                    SortArray(i - StartOfBlock + First) = SortArray(i)
                                    If HasSecondArray Then
                                        SecondArray(i - StartOfBlock + First) = SecondArray(i)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(i - StartOfBlock + First) = ThirdArray(i)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(i - StartOfBlock + First) = FourthArray(i)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(i - StartOfBlock + First) = FifthArray(i)
                                    End If
                                Next i
                            End If
                            ' BlockTwo starts one past the run's new last index, First +
                            ' (EndOfBlock - StartOfBlock).
                            For i = 0 To BlockTwoCnt - 1
                                SortArray((i + (EndOfBlock - StartOfBlock)) + 1 + First) = BlockTwo(i)
                                If HasSecondArray Then
                                    SecondArray((i + (EndOfBlock - StartOfBlock)) + 1 + First) = BlockTwoSecondArray(i)
                                End If
                                If HasThirdArray Then
                                    ThirdArray((i + (EndOfBlock - StartOfBlock)) + 1 + First) = BlockTwoThirdArray(i)
                                End If
                                If HasFourthArray Then
                                    FourthArray((i + (EndOfBlock - StartOfBlock)) + 1 + First) = BlockTwoFourthArray(i)
                                End If
                                If HasFifthArray Then
                                    FifthArray((i + (EndOfBlock - StartOfBlock)) + 1 + First) = BlockTwoFifthArray(i)
                                End If
                            Next i


                        ElseIf BlockTwoCnt = 0 Then
                            ' With only BlockOne present, the run moves up so its last entry sits
                            ' at Last. Targets are never below their sources, so walking from
                            ' EndOfBlock downward avoids overwriting unread entries.
                            If EndOfBlock <> Last Then
                                For i = EndOfBlock To StartOfBlock Step -1
                                    SortArray(Last - (EndOfBlock - i)) = SortArray(i)
                                    If HasSecondArray Then
                                        SecondArray(Last - (EndOfBlock - i)) = SecondArray(i)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(Last - (EndOfBlock - i)) = ThirdArray(i)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(Last - (EndOfBlock - i)) = FourthArray(i)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(Last - (EndOfBlock - i)) = FifthArray(i)
                                    End If
                                Next i
                            End If
                            ' BlockOne then fills from First up to just below the moved run.
                            For i = 0 To BlockOneCnt - 1
                                SortArray(First + i) = BlockOne(i)
                                If HasSecondArray Then
                                    SecondArray(First + i) = BlockOneSecondArray(i)
                                End If
                                If HasThirdArray Then
                                    ThirdArray(First + i) = BlockOneThirdArray(i)
                                End If
                                If HasFourthArray Then
                                    FourthArray(First + i) = BlockOneFourthArray(i)
                                End If
                                If HasFifthArray Then
                                    FifthArray(First + i) = BlockOneFifthArray(i)
                                End If
                            Next i
                        Else
                            Dim BlockArrayOffset As Integer
                            ' This asks whether BlockOne's final slots reach into the run's
                            ' current place; if so, the run must move up before BlockOne is
                            ' written.
                            If First + BlockOneCnt - 1 >= StartOfBlock Then
                                ' BlockTwo goes first, right-aligned at the array's upper bound,
                                ' which equals Last by the fast-path precondition. Its lowest
                                ' target is First + BlockOneCnt + (EndOfBlock - StartOfBlock) + 1.
                                ' Here First + BlockOneCnt is above StartOfBlock, so that target
                                ' lies beyond EndOfBlock and the run is not touched.
                                BlockArrayOffset = SortArray.GetUpperBound(0)
                                For i = 0 To BlockTwoCnt - 1
                                    SortArray(BlockArrayOffset - i) = BlockTwo(BlockTwoCnt - i - 1)
                                    If HasSecondArray Then
                                        SecondArray(BlockArrayOffset - i) = BlockTwoSecondArray(BlockTwoCnt - i - 1)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(BlockArrayOffset - i) = BlockTwoThirdArray(BlockTwoCnt - i - 1)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(BlockArrayOffset - i) = BlockTwoFourthArray(BlockTwoCnt - i - 1)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(BlockArrayOffset - i) = BlockTwoFifthArray(BlockTwoCnt - i - 1)
                                    End If
                                Next i
                                BlockArrayOffset = SortArray.GetUpperBound(0) - EndOfBlock
                                ' The run moves up to start at First + BlockOneCnt, which is above
                                ' StartOfBlock, so copying from the top down keeps entries that
                                ' are not yet read from being overwritten.
                                For i = EndOfBlock - StartOfBlock To 0 Step -1
                                    SortArray(First + BlockOneCnt + i) = SortArray(i + StartOfBlock)
                                    If HasSecondArray Then
                                        SecondArray(First + BlockOneCnt + i) = SecondArray(i + StartOfBlock)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(First + BlockOneCnt + i) = ThirdArray(i + StartOfBlock)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(First + BlockOneCnt + i) = FourthArray(i + StartOfBlock)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(First + BlockOneCnt + i) = FifthArray(i + StartOfBlock)
                                    End If
                                Next i
                                ' With the run moved clear, BlockOne can overwrite the slots from
                                ' First onward.
                                For i = 0 To BlockOneCnt - 1
                                    SortArray(First + i) = BlockOne(i)
                                    If HasSecondArray Then
                                        SecondArray(First + i) = BlockOneSecondArray(i)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(First + i) = BlockOneThirdArray(i)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(First + i) = BlockOneFourthArray(i)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(First + i) = BlockOneFifthArray(i)
                                    End If
                                Next i
                            Else
                                ' Here BlockOne's slots all lie below StartOfBlock, so it is
                                ' written first without touching the run.
                                For i = 0 To BlockOneCnt - 1
                                    SortArray(First + i) = BlockOne(i)
                                    If HasSecondArray Then
                                        SecondArray(First + i) = BlockOneSecondArray(i)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(First + i) = BlockOneThirdArray(i)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(First + i) = BlockOneFourthArray(i)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(First + i) = BlockOneFifthArray(i)
                                    End If
                                Next i
                                ' First + BlockOneCnt is below StartOfBlock here, so the run shifts down
                                ' by this offset. For example, First 0, StartOfBlock 10, EndOfBlock 40 and
                                ' BlockOneCnt 4 give offset 6, so the run moves to 4..34 and
                                ' BlockTwo starts at 35.
                                BlockArrayOffset = StartOfBlock - BlockOneCnt - First
                                ' The run moves down, so a forward walk reads each entry before
                                ' any write reaches it.
                                For i = StartOfBlock To EndOfBlock
                                    SortArray(i - BlockArrayOffset) = SortArray(i)
                                    If HasSecondArray Then
                                        SecondArray(i - BlockArrayOffset) = SecondArray(i)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(i - BlockArrayOffset) = ThirdArray(i)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(i - BlockArrayOffset) = FourthArray(i)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(i - BlockArrayOffset) = FifthArray(i)
                                    End If
                                Next i
                                ' BlockTwo starts one past the run's new last index, EndOfBlock -
                                ' BlockArrayOffset.
                                For i = 0 To BlockTwoCnt - 1
                                    SortArray(i - BlockArrayOffset + EndOfBlock + 1) = BlockTwo(i)
                                    If HasSecondArray Then
                                        SecondArray(i - BlockArrayOffset + EndOfBlock + 1) = BlockTwoSecondArray(i)
                                    End If
                                    If HasThirdArray Then
                                        ThirdArray(i - BlockArrayOffset + EndOfBlock + 1) = BlockTwoThirdArray(i)
                                    End If
                                    If HasFourthArray Then
                                        FourthArray(i - BlockArrayOffset + EndOfBlock + 1) = BlockTwoFourthArray(i)
                                    End If
                                    If HasFifthArray Then
                                        FifthArray(i - BlockArrayOffset + EndOfBlock + 1) = BlockTwoFifthArray(i)
                                    End If
                                Next i

                            End If

                        End If

                        ' The range is now fully arranged, so the general sort is skipped.
                        Exit Sub
                    End If
                End If
            End If


            '********END TEMP TEMP TEMP

            'Get started
            low = First
            high = Last
            ' This is the general path, a partition around the middle key. (First + Last) / 2 is
            ' floating division converted to Integer with banker's rounding, so First 0 and Last 3
            ' pick index 2, while First 0 and Last 1 pick index 0.
            If SortIndexFor2D = -1 Then
                'Sort just the array of strings
                pivot = SortArray((First + Last) / 2) 'The pivot is the middle variable
            Else
            End If

            ' The pivot is a copied value, so swaps that move its original entry do not change
            ' what the scans compare against.
            Do
                'Move low ind forward if
                If SortIndexFor2D = -1 Then
                    'Sort just the array of strings
                    If SortAscending Then
                        ' In ascending order, low stops at the first key not below the pivot, and
                        ' high stops at the first key not above it.
                        While CompareValues(SortArray(low), pivot, "<", CompareMethod)
                            low = low + 1
                        End While
                        'And move the high ind backwards if
                        While CompareValues(SortArray(high), pivot, ">", CompareMethod)
                            high = high - 1
                        End While
                    Else
                        ' Descending order reverses both tests, so larger keys gather at the low
                        ' end.
                        While CompareValues(SortArray(low), pivot, ">", CompareMethod)
                            low = low + 1
                        End While
                        'And move the high ind backwards if
                        While CompareValues(SortArray(high), pivot, "<", CompareMethod)
                            high = high - 1
                        End While
                    End If
                Else
                End If

                'If they aren't equal then stop else switch
                If low <= high Then
                    ' low <= high means a pair on the wrong sides was found, or both indexes met
                    ' on a pivot-equal key. Swapping the pair in SortArray and in every supplied
                    ' companion keeps rows paired, and both indexes then step past the pair so
                    ' that each pass makes progress.
                    If SortIndexFor2D = -1 Then
                        'Sort just the array of strings
                        'Swap the string, Single and Double values
                        temp = SortArray(low)
                        SortArray(low) = SortArray(high)
                        SortArray(high) = temp
                        ' The Double companion swaps through its own Double temp, while the Object
                        ' companions swap through the String temp.
                        If HasSecondArray Then
                            tempDouble = SecondArray(low)
                            SecondArray(low) = SecondArray(high)
                            SecondArray(high) = tempDouble
                        End If
                        If HasThirdArray Then
                            temp = ThirdArray(low)
                            ThirdArray(low) = ThirdArray(high)
                            ThirdArray(high) = temp
                        End If
                        If HasFourthArray Then
                            temp = FourthArray(low)
                            FourthArray(low) = FourthArray(high)
                            FourthArray(high) = temp
                        End If
                        If HasFifthArray Then
                            temp = FifthArray(low)
                            FifthArray(low) = FifthArray(high)
                            FifthArray(high) = temp
                        End If
                    Else
                    End If
                    'And move the indexes
                    low = low + 1
                    high = high - 1
                End If

            Loop Until low > high

            ' When the loop ends, First..high holds keys on the pivot's low side and low..Last
            ' holds the rest, and any entry between them already equals the pivot. Each side with
            ' more than one entry recurses with the fast path off.
            If First < high Then QuickSort(SortArray, First, high, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False) 'sort the left split
            If low < Last Then QuickSort(SortArray, low, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False) 'sort the right split
            ' Normal completion must leave before the handler label, or the message box would
            ' appear on every call.
            Exit Sub

ErrorHandler:
            ' The message gives the error description and, when the caller supplied its name,
            ' which routine called the sort. The routine then ends without raising the error, so
            ' callers see no failure and the arrays may be only partly sorted.
            MsgBox("Error in QuickSort" & vbNewLine & Err.Description & vbNewLine & "at line number " & Err.Erl & vbNewLine &
               "Please contact CalteBex at support@vendor.example" &
               IIf(CallingFunction <> "Unknown", vbNewLine & "Called from " & CallingFunction, ""))

        End Sub
    End Module
End Namespace
