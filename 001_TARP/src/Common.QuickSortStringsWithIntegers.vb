' Sorts a range of a string array with a recursive quicksort and moves up to four companion arrays
' in step, so each companion value stays with its key. Every comparison goes through CompareValues
' with the caller's CompareOptions mode. With GlobalTestForLarge and TestForLargeSortedBlock both
' set, an entry call first looks for a long ordered run of keys sharing the text before the first
' ".". It then sorts only the other keys in two buffers and rebuilds the range around the run.
' Whole-array calls over 2,000,000 keys go to QuickSortMT, and all other calls use a middle-pivot
' partition.
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Namespace TARP
Partial Module Common
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '======================================MODULE FOR HOLDING COMMONLY CALLED SUBROUTINES=====================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================
    '=========================================================================================================================

    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''========================================GLOBAL CONTROL FOR QUICK SORTS ROUTINE===========================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================


    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''========================================SUBROUTINE FOR SORTING AN ARRAY==================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    ''=========================================================================================================================
    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions, ByRef SecondArray() As Integer,
        Optional ByRef ThirdArray As Object = Nothing, Optional ByRef FourthArray As Object = Nothing, Optional ByRef FifthArray As Object = Nothing,
        Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)
        ' i and j are the partition's left and right scan indexes. The error handler reports their
        ' values as Low and High.
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' Temp is an Object, so one swap variable serves the String keys and every companion array
        ' type.
        Dim Temp As Object
        Dim HasThirdArray As Boolean
        Dim HasSecondArray As Boolean
        Dim HasFourthArray As Boolean
        Dim HasFifthArray As Boolean
        ' MiddleVariable has two uses. During the run search it holds the prefix of the run being
        ' scanned, and in the partition it holds the pivot key.
        Dim MiddleVariable As String
        Dim ChoseMiddle As Integer
        Dim ErrTest As Byte = 0
        Dim ErrNumbers As Byte = 0
        ErrNumbers += CByte(1)
        ' Any runtime error in this call jumps to ErrorHandler, which shows a message box and then
        ' leaves the sub. The error is not passed back to the caller, so the range may be left
        ' partly sorted. Each recursive call sets up its own handler.
        On Error GoTo ErrorHandler
        ' A range of one key is already in order, so nothing is done.
        If First = Last Then
            Exit Sub
        End If
        ' An array with no elements has nothing to sort. Reading Length needs SortArray to be an
        ' allocated array here.
        If SortArray.Length < 1 Then
            Exit Sub
        End If
        ' Each companion counts as present only when it is not Nothing. A present companion is
        ' read and written at the same indexes as SortArray, so it must have elements over First
        ' to Last. An absent one is skipped in every copy and swap.
        If Not IsNothing(SecondArray) Then
            HasSecondArray = True
        End If
        If Not IsNothing(ThirdArray) Then
            HasThirdArray = True
        End If
        If Not IsNothing(FourthArray) Then
            HasFourthArray = True
        End If
        If Not IsNothing(FifthArray) Then
            HasFifthArray = True
        End If

        Dim ChangeSTempis2D As Boolean
        Dim ChangeLTempis2D As Boolean
        Dim ChangeThirdArrayIs2D As Boolean
        Dim ChangeFourthArrayIs2D As Boolean
        Dim ChangeFifthArrayIs2D As Boolean
        Dim LTempOut As Object 'String()
        Dim NumberBelow As Integer
        Dim NumberAbove As Integer
        Dim TrueIndex As Integer
        Dim TestIndex As Integer
        ' The FirstOf buffers collect the keys, with their companion values, that belong before
        ' the ordered run, and the SecondOf buffers collect those that belong after it. They are
        ' only filled on the run path.
        Dim FirstOfNumbers() As String
        Dim SecondOfNumbers() As String
        Dim FirstOfSecondArray() As Integer
        Dim SecondOfSecondArray() As Integer
        Dim FirstOfThirdArray() As Object
        Dim SecondOfThirdArray() As Object
        Dim FirstOfFourthArray() As Object
        Dim SecondOfFourthArray() As Object
        Dim FirstOfFifthArray() As Object
        Dim SecondOfFifthArray() As Object
        Dim ArrayToCompare As Short
        ' BeginningIndex and EndIndex bound the longest run found so far, inclusive, and
        ' FirstOfIndex and CurrentIndex bound the run being scanned. After the scan, FirstOfIndex
        ' and SecondOfIndex are reused as the fill counts of the two buffers.
        Dim BeginningIndex As Integer
        Dim CurrentIndex As Integer
        Dim EndIndex As Integer
        Dim MiddleIndex As Integer
        Dim FirstOfIndex As Integer
        Dim SecondOfIndex As Integer
        Dim IsConsecutive As Boolean
        Dim BlockVariable As String


        ' The run path needs both the module-wide GlobalTestForLarge switch and this call's flag.
        ' Every recursive call below passes False, so the search runs at most once per entry call
        ' rather than at each level.
        If GlobalTestForLarge = True And TestForLargeSortedBlock = True Then
            ' The run path is taken only for the LongThenString mode, which is also the mode used
            ' for the run's own order checks.
            If CompareMethod = CompareOptions.LongThenString Then
                ' The range must reach the array's last element and start at index 0 or 1. The
                ' both-sides reassembly places the after-run buffer against GetUpperBound, which
                ' is the end of the range only because Last equals UBound.
                If Last = UBound(SortArray) And First < 2 Then
                    If Not IsNothing(SortArray(First)) Then
                        If Not IsNothing(SortArray(Last)) Then
                            ' Both end keys must contain a ".". Keys in between need not, since
                            ' Split then yields the whole key as its prefix and such a key simply
                            ' starts a run of its own.
                            If SortArray(First).IndexOf(".") <> -1 Then
                                If SortArray(Last).IndexOf(".") <> -1 Then
                                    ' An absent companion gets Nothing buffers. When these are
                                    ' passed to the recursive sorts, those calls see IsNothing and
                                    ' skip that companion too.
                                    If HasSecondArray = False Then
                                        FirstOfSecondArray = Nothing
                                        SecondOfSecondArray = Nothing
                                    End If
                                    If HasThirdArray = False Then
                                        FirstOfThirdArray = Nothing
                                        SecondOfThirdArray = Nothing
                                    End If
                                    If HasFourthArray = False Then
                                        FirstOfFourthArray = Nothing
                                        SecondOfFourthArray = Nothing
                                    End If
                                    If HasFifthArray = False Then
                                        FirstOfFifthArray = Nothing
                                        SecondOfFifthArray = Nothing
                                    End If
                                    ' The best run starts empty, with both bounds 0 and size 0,
                                    ' and the current run starts at First.
                                    BeginningIndex = 0
                                    EndIndex = 0
                                    FirstOfIndex = First
                                    CurrentIndex = First
                                    ' The prefix is the text before the first ".", and
                                    ' Split("."c)(0) in the loop gives the same text for keys that
                                    ' contain a dot. Example: "12.7.3" gives "12".
                                    MiddleVariable = SortArray(First).Substring(0, SortArray(First).IndexOf("."))
                                    ' Each key either extends the current run or closes it and
                                    ' starts a new one. Example: keys
                                    ' "3.1","3.2","5.1","5.2","5.3","4.1" over 0 to 5 give runs
                                    ' 0..1, 2..4 and 5..5. The best run becomes 2..4, with
                                    ' BlockVariable "5".
                                    For k = First + 1 To Last
                                        If MiddleVariable = SortArray(k).Split("."c)(0) Then
                                            CurrentIndex = CurrentIndex + 1
                                        Else
                                            ' Run size is compared as last index minus first
                                            ' index, so a single key counts as 0. The test is
                                            ' strict, so among runs of equal size the earliest one
                                            ' is kept.
                                            If CurrentIndex - FirstOfIndex > EndIndex - BeginningIndex Then
                                                BeginningIndex = FirstOfIndex
                                                EndIndex = CurrentIndex
                                                BlockVariable = MiddleVariable
                                            End If
                                            MiddleVariable = SortArray(k).Split("."c)(0)
                                            FirstOfIndex = k
                                            CurrentIndex = k
                                        End If
                                    Next k
                                    ' The loop only closes a run when the prefix changes, so the
                                    ' run still open at Last is checked here.
                                    If CurrentIndex - FirstOfIndex > EndIndex - BeginningIndex Then
                                        BeginningIndex = FirstOfIndex
                                        EndIndex = CurrentIndex
                                        BlockVariable = MiddleVariable
                                    End If
                                    ' If one run covers the whole range, there is nothing outside
                                    ' it to place. The empty branch then falls through to the
                                    ' ordinary quicksort below.
                                    If EndIndex = Last And BeginningIndex = First Then

                                    Else
                                        IsConsecutive = False
                                        ' The run path is tried only for ascending sorts, and only
                                        ' when the run spans more than a quarter of the range. The
                                        ' division is floating point: for Last - First = 99 the
                                        ' limit is 24.75, so EndIndex - BeginningIndex must be at
                                        ' least 25, which is a run of 26 keys.
                                        If SortAscending = True And EndIndex - BeginningIndex > (Last - First) / 4 Then
                                            IsConsecutive = True
                                            ' The run must already be in order. Any neighbour pair
                                            ' that CompareValues ranks as descending rules it out,
                                            ' and the first such pair ends the check.
                                            For k = BeginningIndex + 1 To EndIndex
                                                If CompareValues(SortArray(k - 1), SortArray(k), ">", CompareOptions.LongThenString) Then
                                                    IsConsecutive = False
                                                    Exit For
                                                End If
                                            Next k
                                            ' Keys outside the run that sort strictly between its
                                            ' first and last keys cannot go before or after it.
                                            If KeyFallsInsideRun(SortArray, First, Last, BeginningIndex, EndIndex, CompareOptions.LongThenString) Then IsConsecutive = False
                                        End If
                                        ' From here, the keys outside the run are split, sorted
                                        ' and put back around the run, which is never reordered.
                                        ' The sub then exits without the ordinary partition.
                                        If IsConsecutive Then
                                            FirstOfIndex = 0
                                            SecondOfIndex = 0
                                            ' Buffers are sized from the number of keys outside
                                            ' the run, and the upper bound Last - First -
                                            ' (EndIndex - BeginningIndex) leaves one spare slot.
                                            ' The ReDim Preserve steps below trim each buffer to
                                            ' its fill count.
                                            ReDim FirstOfNumbers(Last - First - (EndIndex - BeginningIndex))
                                            ReDim SecondOfNumbers(Last - First - (EndIndex - BeginningIndex))
                                            If HasSecondArray = True Then
                                                ReDim FirstOfSecondArray(Last - First - (EndIndex - BeginningIndex))
                                                ReDim SecondOfSecondArray(Last - First - (EndIndex - BeginningIndex))
                                            End If
                                            If HasThirdArray = True Then
                                                ReDim FirstOfThirdArray(Last - First - (EndIndex - BeginningIndex))
                                                ReDim SecondOfThirdArray(Last - First - (EndIndex - BeginningIndex))
                                            End If
                                            If HasFourthArray = True Then
                                                ReDim FirstOfFourthArray(Last - First - (EndIndex - BeginningIndex))
                                                ReDim SecondOfFourthArray(Last - First - (EndIndex - BeginningIndex))
                                            End If
                                            If HasFifthArray = True Then
                                                ReDim FirstOfFifthArray(Last - First - (EndIndex - BeginningIndex))
                                                ReDim SecondOfFifthArray(Last - First - (EndIndex - BeginningIndex))
                                            End If
                                            ' A key before the run goes to the after-run buffer
                                            ' when it ranks above the run's first key, and to the
                                            ' before-run buffer otherwise. Keys equal to the run's
                                            ' first key therefore go before the run.
                                            ' KeyFallsInsideRun has already ruled out keys that
                                            ' rank strictly inside the run.
                                            For k = First To BeginningIndex - 1
                                                If CompareValues(SortArray(k), SortArray(BeginningIndex), ">", CompareOptions.LongThenString) Then
                                                    SecondOfNumbers(SecondOfIndex) = SortArray(k)
                                                    If HasSecondArray = True Then
                                                        SecondOfSecondArray(SecondOfIndex) = SecondArray(k)
                                                    End If
                                                    If HasThirdArray = True Then
                                                        ' Third to fifth companion values are held in Object
                                                        ' buffers, so they keep their type.
                                                        SecondOfThirdArray(SecondOfIndex) = ThirdArray(k)
                                                    End If
                                                    If HasFourthArray = True Then
                                                        SecondOfFourthArray(SecondOfIndex) = FourthArray(k)
                                                    End If
                                                    If HasFifthArray = True Then
                                                        SecondOfFifthArray(SecondOfIndex) = FifthArray(k)
                                                    End If
                                                    SecondOfIndex = SecondOfIndex + 1
                                                Else
                                                    FirstOfNumbers(FirstOfIndex) = SortArray(k)
                                                    If HasSecondArray = True Then
                                                        FirstOfSecondArray(FirstOfIndex) = SecondArray(k)
                                                    End If
                                                    If HasThirdArray = True Then
                                                        FirstOfThirdArray(FirstOfIndex) = ThirdArray(k)
                                                    End If
                                                    If HasFourthArray = True Then
                                                        FirstOfFourthArray(FirstOfIndex) = FourthArray(k)
                                                    End If
                                                    If HasFifthArray = True Then
                                                        FirstOfFifthArray(FirstOfIndex) = FifthArray(k)
                                                    End If
                                                    FirstOfIndex = FirstOfIndex + 1
                                                End If
                                            Next k
                                            ' Keys after the run use the same test written the
                                            ' other way round: if the run's first key ranks below
                                            ' the key, the key goes to the after-run buffer.
                                            For k = EndIndex + 1 To Last
                                                If CompareValues(SortArray(BeginningIndex), SortArray(k), "<", CompareOptions.LongThenString) Then
                                                    SecondOfNumbers(SecondOfIndex) = SortArray(k)
                                                    If HasSecondArray = True Then
                                                        SecondOfSecondArray(SecondOfIndex) = SecondArray(k)
                                                    End If
                                                    If HasThirdArray = True Then
                                                        SecondOfThirdArray(SecondOfIndex) = ThirdArray(k)
                                                    End If
                                                    If HasFourthArray = True Then
                                                        SecondOfFourthArray(SecondOfIndex) = FourthArray(k)
                                                    End If
                                                    If HasFifthArray = True Then
                                                        SecondOfFifthArray(SecondOfIndex) = FifthArray(k)
                                                    End If
                                                    SecondOfIndex = SecondOfIndex + 1
                                                Else
                                                    FirstOfNumbers(FirstOfIndex) = SortArray(k)
                                                    If HasSecondArray = True Then
                                                        FirstOfSecondArray(FirstOfIndex) = SecondArray(k)
                                                    End If
                                                    If HasThirdArray = True Then
                                                        FirstOfThirdArray(FirstOfIndex) = ThirdArray(k)
                                                    End If
                                                    If HasFourthArray = True Then
                                                        FirstOfFourthArray(FirstOfIndex) = FourthArray(k)
                                                    End If
                                                    If HasFifthArray = True Then
                                                        FirstOfFifthArray(FirstOfIndex) = FifthArray(k)
                                                    End If
                                                    FirstOfIndex = FirstOfIndex + 1
                                                End If
                                            Next k
                                            ' Trimming makes each buffer's upper bound equal its
                                            ' last filled index. The recursive call then covers
                                            ' the whole buffer and, for a buffer of more than
                                            ' 2,000,000 keys, can take the QuickSortMT branch.
                                            ' Passing False stops the run search from repeating
                                            ' inside the buffers.
                                            If FirstOfIndex > 0 Then
                                                ReDim Preserve FirstOfNumbers(FirstOfIndex - 1)
                                                If HasSecondArray = True Then
                                                    ReDim Preserve FirstOfSecondArray(FirstOfIndex - 1)
                                                End If
                                                If HasThirdArray = True Then
                                                    ReDim Preserve FirstOfThirdArray(FirstOfIndex - 1)
                                                End If
                                                If HasFourthArray = True Then
                                                    ReDim Preserve FirstOfFourthArray(FirstOfIndex - 1)
                                                End If
                                                If HasFifthArray = True Then
                                                    ReDim Preserve FirstOfFifthArray(FirstOfIndex - 1)
                                                End If
                                                QuickSort(FirstOfNumbers, 0, FirstOfIndex - 1, SortAscending, CompareMethod, FirstOfSecondArray, FirstOfThirdArray, FirstOfFourthArray, FirstOfFifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
                                            End If
                                            ' The after-run buffer is trimmed and sorted the same
                                            ' way. Both buffer sorts finish before any slot of
                                            ' SortArray is rewritten, since the reassembly below
                                            ' reads only the sorted buffers and the run.
                                            If SecondOfIndex > 0 Then
                                                ReDim Preserve SecondOfNumbers(SecondOfIndex - 1)
                                                If HasSecondArray = True Then
                                                    ReDim Preserve SecondOfSecondArray(SecondOfIndex - 1)
                                                End If
                                                If HasThirdArray = True Then
                                                    ReDim Preserve SecondOfThirdArray(SecondOfIndex - 1)
                                                End If
                                                If HasFourthArray = True Then
                                                    ReDim Preserve SecondOfFourthArray(SecondOfIndex - 1)
                                                End If
                                                If HasFifthArray = True Then
                                                    ReDim Preserve SecondOfFifthArray(SecondOfIndex - 1)
                                                End If
                                                QuickSort(SecondOfNumbers, 0, SecondOfIndex - 1, SortAscending, CompareMethod, SecondOfSecondArray, SecondOfThirdArray, SecondOfFourthArray, SecondOfFifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
                                            End If
                                            ' When no key belongs before the run, the run moves to
                                            ' start at First and the after-run buffer follows it.
                                            ' Example: First = 0, a run at 2..4 and three other
                                            ' keys means the run goes to 0..2 and the buffer fills
                                            ' 3..5.
                                            If FirstOfIndex = 0 Then
                                                ' Nothing to sort at the beginning
                                                If Not BeginningIndex = First Then
                                                    ' Nothing goes before the run, so the run moves down
                                                    ' to start at index First. Copying upward is sound
                                                    ' because each target is below its source.
                                                    For k = BeginningIndex To EndIndex
                                                        SortArray(k - BeginningIndex + First) = SortArray(k)
                                                        If HasSecondArray = True Then
                                                            SecondArray(k - BeginningIndex + First) = SecondArray(k)
                                                        End If
                                                        If HasThirdArray = True Then
                                                            ThirdArray(k - BeginningIndex + First) = ThirdArray(k)
                                                        End If
                                                        If HasFourthArray = True Then
                                                            FourthArray(k - BeginningIndex + First) = FourthArray(k)
                                                        End If
                                                        If HasFifthArray = True Then
                                                            FifthArray(k - BeginningIndex + First) = FifthArray(k)
                                                        End If
                                                    Next k
                                                End If
                                                ' The Second buffer fills the slots right after the
                                                ' moved run, starting at index First + EndIndex -
                                                ' BeginningIndex + 1.
                                                For k = 0 To SecondOfIndex - 1
                                                    SortArray(k + (EndIndex - BeginningIndex) + 1 + First) = SecondOfNumbers(k)
                                                    If HasSecondArray = True Then
                                                        SecondArray(k + (EndIndex - BeginningIndex) + 1 + First) = SecondOfSecondArray(k)
                                                    End If
                                                    If HasThirdArray = True Then
                                                        ThirdArray(k + (EndIndex - BeginningIndex) + 1 + First) = SecondOfThirdArray(k)
                                                    End If
                                                    If HasFourthArray = True Then
                                                        FourthArray(k + (EndIndex - BeginningIndex) + 1 + First) = SecondOfFourthArray(k)
                                                    End If
                                                    If HasFifthArray = True Then
                                                        FifthArray(k + (EndIndex - BeginningIndex) + 1 + First) = SecondOfFifthArray(k)
                                                    End If
                                                Next k
                                            ElseIf SecondOfIndex = 0 Then
                                                ' Nothing to sort at the end
                                                If Not EndIndex = Last Then
                                                    ' When no key belongs after the run, the run moves
                                                    ' up so that it ends at Last. Copying starts at the
                                                    ' run's last key because each target is at or above
                                                    ' its source. Example: First = 0, Last = 5 and a run
                                                    ' at 1..3 send keys 3, 2 and 1 to slots 5, 4 and 3.
                                                    For k = EndIndex To BeginningIndex Step -1
                                                        SortArray(Last - (EndIndex - k)) = SortArray(k)
                                                        If HasSecondArray = True Then
                                                            SecondArray(Last - (EndIndex - k)) = SecondArray(k)
                                                        End If
                                                        If HasThirdArray = True Then
                                                            ThirdArray(Last - (EndIndex - k)) = ThirdArray(k)
                                                        End If
                                                        If HasFourthArray = True Then
                                                            FourthArray(Last - (EndIndex - k)) = FourthArray(k)
                                                        End If
                                                        If HasFifthArray = True Then
                                                            FifthArray(Last - (EndIndex - k)) = FifthArray(k)
                                                        End If
                                                    Next k
                                                End If
                                                ' The before-run buffer then fills First to First +
                                                ' FirstOfIndex - 1. The run has already left these
                                                ' slots, since it now starts right after them.
                                                For k = 0 To FirstOfIndex - 1
                                                    SortArray(k + First) = FirstOfNumbers(k)
                                                    If HasSecondArray = True Then
                                                        SecondArray(k + First) = FirstOfSecondArray(k)
                                                    End If
                                                    If HasThirdArray = True Then
                                                        ThirdArray(k + First) = FirstOfThirdArray(k)
                                                    End If
                                                    If HasFourthArray = True Then
                                                        FourthArray(k + First) = FirstOfFourthArray(k)
                                                    End If
                                                    If HasFifthArray = True Then
                                                        FifthArray(k + First) = FirstOfFifthArray(k)
                                                    End If
                                                Next k
                                            Else
                                                ' to sort in both
                                                If Not First + FirstOfIndex - 1 < BeginningIndex Then
                                                    'we will shuffle up and then put in
                                                    TrueIndex = SortArray.GetUpperBound(0)
                                                    ' This branch runs when the run's new start, First +
                                                    ' FirstOfIndex, lies above BeginningIndex, so the
                                                    ' run must shift right. The after-run buffer is
                                                    ' written first from the top, and its last key goes
                                                    ' to GetUpperBound, which is Last here. Those top
                                                    ' slots begin just past the run's new end, which is
                                                    ' at or above its current end, so no run key is
                                                    ' overwritten.
                                                    For k = 0 To SecondOfIndex - 1
                                                        SortArray(TrueIndex - k) = SecondOfNumbers(SecondOfIndex - k - 1)
                                                        If HasSecondArray Then SecondArray(TrueIndex - k) = SecondOfSecondArray(SecondOfIndex - k - 1)
                                                        If HasThirdArray Then ThirdArray(TrueIndex - k) = SecondOfThirdArray(SecondOfIndex - k - 1)
                                                        If HasFourthArray Then FourthArray(TrueIndex - k) = SecondOfFourthArray(SecondOfIndex - k - 1)
                                                        If HasFifthArray Then FifthArray(TrueIndex - k) = SecondOfFifthArray(SecondOfIndex - k - 1)
                                                    Next k
                                                    TrueIndex = SortArray.GetUpperBound(0) - EndIndex
                                                    ' The run then shifts right so it starts at
                                                    ' First + FirstOfIndex. Copying goes from its last key down,
                                                    ' so each overlapping source slot is read before it
                                                    ' is overwritten. Example: a run at 3..7 moving to
                                                    ' 5..9 copies 7 to 9 first.
                                                    For k = EndIndex - BeginningIndex To 0 Step -1
                                                        SortArray(First + FirstOfIndex + k) = SortArray(k + BeginningIndex)
                                                        If HasSecondArray Then SecondArray(First + FirstOfIndex + k) = SecondArray(k + BeginningIndex)
                                                        If HasThirdArray Then ThirdArray(First + FirstOfIndex + k) = ThirdArray(k + BeginningIndex)
                                                        If HasFourthArray Then FourthArray(First + FirstOfIndex + k) = FourthArray(k + BeginningIndex)
                                                        If HasFifthArray Then FifthArray(First + FirstOfIndex + k) = FifthArray(k + BeginningIndex)
                                                    Next k
                                                    ' The First buffer can only fill slots First to
                                                    ' First + FirstOfIndex - 1 after the run has left them.
                                                    For k = 0 To FirstOfIndex - 1
                                                        SortArray(k + First) = FirstOfNumbers(k)
                                                        If HasSecondArray Then SecondArray(k + First) = FirstOfSecondArray(k)
                                                        If HasThirdArray Then ThirdArray(k + First) = FirstOfThirdArray(k)
                                                        If HasFourthArray Then FourthArray(k + First) = FirstOfFourthArray(k)
                                                        If HasFifthArray Then FifthArray(k + First) = FirstOfFifthArray(k)
                                                    Next k
                                                Else
                                                    ' Here the run moves left or stays put, so slots First
                                                    ' to First + FirstOfIndex - 1 all lie below BeginningIndex
                                                    ' and can be filled before the run moves.
                                                    For k = 0 To FirstOfIndex - 1
                                                        SortArray(k + First) = FirstOfNumbers(k)
                                                        If HasSecondArray Then SecondArray(k + First) = FirstOfSecondArray(k)
                                                        If HasThirdArray Then ThirdArray(k + First) = FirstOfThirdArray(k)
                                                        If HasFourthArray Then FourthArray(k + First) = FirstOfFourthArray(k)
                                                        If HasFifthArray Then FifthArray(k + First) = FirstOfFifthArray(k)
                                                    Next k
                                                    ' TrueIndex is the leftward shift. Example: First = 0,
                                                    ' BeginningIndex = 6 and FirstOfIndex = 2 give a
                                                    ' shift of 4, so the run's first key lands at 2.
                                                    ' Copying upward is sound because every target is
                                                    ' below its source.
                                                    TrueIndex = BeginningIndex - FirstOfIndex - First
                                                    For k = BeginningIndex To EndIndex
                                                        SortArray(k - TrueIndex) = SortArray(k)
                                                        If HasSecondArray Then SecondArray(k - TrueIndex) = SecondArray(k)
                                                        If HasThirdArray Then ThirdArray(k - TrueIndex) = ThirdArray(k)
                                                        If HasFourthArray Then FourthArray(k - TrueIndex) = FourthArray(k)
                                                        If HasFifthArray Then FifthArray(k - TrueIndex) = FifthArray(k)
                                                    Next k
                                                    ' The after-run buffer then fills the slots just
                                                    ' past the run's new end, from EndIndex - TrueIndex
                                                    ' + 1 onward. These slots reach Last exactly,
                                                    ' because the three parts together hold Last - First
                                                    ' + 1 keys.
                                                    For k = 0 To SecondOfIndex - 1
                                                        SortArray(k - TrueIndex + EndIndex + 1) = SecondOfNumbers(k)
                                                        If HasSecondArray Then SecondArray(k - TrueIndex + EndIndex + 1) = SecondOfSecondArray(k)
                                                        If HasThirdArray Then ThirdArray(k - TrueIndex + EndIndex + 1) = SecondOfThirdArray(k)
                                                        If HasFourthArray Then FourthArray(k - TrueIndex + EndIndex + 1) = SecondOfFourthArray(k)
                                                        If HasFifthArray Then FifthArray(k - TrueIndex + EndIndex + 1) = SecondOfFifthArray(k)
                                                    Next k
                                                End If
                                            End If
                                            ' The range is now complete, so the ordinary partition
                                            ' is skipped.
                                            Exit Sub
                                        Else
                                        End If
                                    End If
                                Else
                                End If
                            End If
                        End If
                    End If
                Else
                End If
            Else
            End If
        Else
        End If

        ' A range of more than 2,000,000 keys that covers the whole array is handed to QuickSortMT
        ' with the same arguments, and this call does nothing more. Trimmed buffers from the run
        ' path can qualify too, since their bounds match their contents.
        If Last - First > 2000000 And First = SortArray.GetLowerBound(0) And Last = SortArray.GetUpperBound(0) Then
            QuickSortMT(SortArray, First, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
            Exit Sub
        End If
        ' In the ordinary partition, i scans up from First and j scans down from Last.
        i = First
        j = Last
        ' The pivot is set, and keys are compared and swapped, only when SortIndexFor2D is -1, its
        ' default.
        If SortIndexFor2D = -1 Then
            ' The pivot is the middle key, held in its own variable so that later swaps in the
            ' array do not change it. The / operator gives a Double and CInt rounds halves to the
            ' even integer. So First = 0, Last = 5 gives 2.5, which picks index 2, and First = 0,
            ' Last = 7 gives 3.5, which picks index 4.
            MiddleVariable = SortArray(CInt((First + Last) / 2))
        Else
        End If
        ' Each pass moves i past keys that already belong on the left and j past keys that already
        ' belong on the right, then swaps the pair that stopped them. Passes repeat until the
        ' indexes cross.
        Do
            If SortIndexFor2D = -1 Then
                If SortAscending = True Then
                    ' In ascending order, i stops at the first key not ranked below the pivot, and
                    ' j stops at the first key not ranked above it. Keys equal to the pivot stop
                    ' both scans and get swapped.
                    While CompareValues(SortArray(i), MiddleVariable, "<", CompareMethod)
                        i = i + 1
                        ' If i runs past the array's upper bound, Stop halts execution here,
                        ' before the next comparison would index outside the array.
                        If i > UBound(SortArray) Then
                            Stop
                        End If
                    End While
                    While CompareValues(SortArray(j), MiddleVariable, ">", CompareMethod)
                        j = j - 1
                        If j < SortArray.GetLowerBound(0) Then
                            Stop
                        End If
                    End While
                Else
                    ' Descending order mirrors the scans: i passes keys ranked above the pivot and
                    ' j passes keys ranked below it.
                    While CompareValues(SortArray(i), MiddleVariable, ">", CompareMethod)
                        i = i + 1
                    End While
                    While CompareValues(SortArray(j), MiddleVariable, "<", CompareMethod)
                        j = j - 1
                    End While
                End If
            Else
            End If
            ' A stopped pair that has not crossed is swapped. The same two indexes are swapped in
            ' each present companion, so every companion stays aligned with the keys.
            If i <= j Then
                If SortIndexFor2D = -1 Then

                    Temp = SortArray(i)
                    SortArray(i) = SortArray(j)
                    SortArray(j) = Temp

                    If HasSecondArray = True Then
                        ' Temp is an Object, so companion values keep their type, and
                        ' the SecondArray value is converted back with CInt.
                        Temp = SecondArray(i)
                        SecondArray(i) = SecondArray(j)
                        SecondArray(j) = CInt(Temp)
                    End If
                    If HasThirdArray = True Then
                        Temp = ThirdArray(i)
                        ThirdArray(i) = ThirdArray(j)
                        ThirdArray(j) = Temp
                    End If
                    If HasFourthArray = True Then
                        Temp = FourthArray(i)
                        FourthArray(i) = FourthArray(j)
                        FourthArray(j) = Temp
                    End If
                    If HasFifthArray = True Then
                        Temp = FifthArray(i)
                        FifthArray(i) = FifthArray(j)
                        FifthArray(j) = Temp
                    End If
                Else
                End If
                ' Both indexes move past the swapped pair, so two keys equal to the pivot cannot
                ' keep the scans stopped at the same place.
                i = i + 1
                j = j - 1
            End If
        Loop Until i > j

        ' After the loop, First..j holds keys that belong no later than the pivot, and i..Last
        ' holds keys that belong no earlier. Each side with more than one key is sorted
        ' recursively, with the run search turned off.
        If First < j Then QuickSort(SortArray, First, j, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
        If i < Last Then QuickSort(SortArray, i, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
        ' Exit Sub keeps a normal return from running into ErrorHandler.
        Exit Sub
ErrorHandler:
        ' When any of First, Last, i or j lies past the upper bound, the message lists the upper
        ' bound and those four indexes. It also names the caller when CallingFunction was given.
        If First > UBound(SortArray) Or Last > UBound(SortArray) Or i > UBound(SortArray) Or j > UBound(SortArray) Then
            MsgBox(CStr(UBound(SortArray)) & vbCrLf & "First:" & First & vbCrLf & "Last:" & Last & vbCrLf &
                        "Low:" & i & vbCrLf & "High:" & j & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
        Else
            ' Any other error shows its description and where it occurred, with the caller's name
            ' when known. After the message, the sub ends normally.
            MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl &
                vbCrLf & "Please contact Example Support Desk at support@helpdesk.example" &
            IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
        End If
    End Sub
End Module
End Namespace
