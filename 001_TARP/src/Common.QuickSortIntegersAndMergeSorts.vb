Imports Microsoft.VisualBasic.Compatibility
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Microsoft.Office.Interop
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.Globalization
Imports System.Threading
Imports System.Security.Cryptography
Imports IWshRuntimeLibrary 'Used to create a shortcut icon on the desktop
Imports System.Security
Imports OpenTDv63
Imports Microsoft.Win32
Imports ThermalTools.LogicRAMs

Namespace TARP
Partial Module Common

    ''' <summary>
    ''' Sorts SortArray(First..Last) in place by partitioning around a middle value. Companion
    ''' arrays get the same swaps at the same indexes, so row i of every array stays together; each
    ''' companion must cover First..Last.
    ''' </summary>
    Public Sub QuickSort(ByRef SortArray() As Integer, ByVal First As Integer, ByVal Last As Integer, Optional ByRef SortAscending As Boolean = True, Optional ByRef CompareMethod As CompareOptions = CompareOptions.LongThenString, Optional ByRef SecondArray() As String = Nothing, Optional ByRef ThirdArray As Object = Nothing, Optional ByRef FourthArray As Object = Nothing, Optional ByRef FifthArray As Object = Nothing, Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, Optional ByVal CallingFunction As String = "Unknown")
        'Sorts SortArray from smallest to largest between First and Last. Also sorts SecondArray, ThirdArray, FourthArray and FifthArray if they are not NOTHING
        On Error GoTo ErrHandler

        Dim Low As Integer, High As Integer
        Dim EqualPoint As Integer
        Dim StringTemp As String
        Dim Temper As Integer
        Dim ObjectTemp As Object
        Dim SortSecondArray As Boolean
        Dim SortThirdArray As Boolean
        Dim SortFourthArray As Boolean
        Dim SortFifthArray As Boolean

        ' A one-element range is already sorted.
        If First = Last Then Exit Sub
        If SortArray.Length < 1 Then Exit Sub

        'If the SecondArray and/or additional arrays are not NOTHING, then sort the second (or more) arrays based on the sorting of the SortArray
        If Not IsNothing(SecondArray) Then SortSecondArray = True
        If Not IsNothing(ThirdArray) Then SortThirdArray = True
        If Not IsNothing(FourthArray) Then SortFourthArray = True
        If Not IsNothing(FifthArray) Then SortFifthArray = True

        Low = First
        High = Last
        If SortIndexFor2D = -1 Then
            ' The pivot is copied by value, so later swaps that move the middle element do not
            ' change it. CInt rounds halves to even: First=0, Last=5 gives 2.5 → 2, and First=0,
            ' Last=3 gives 1.5 → 2.
            EqualPoint = SortArray(CInt((First + Last) / 2))
        Else
        End If

        'Divide and conquer
        Do
            If SortIndexFor2D = -1 Then
                If SortAscending Then
                    ' Both scans stop on an element equal to the pivot value, which lies in the
                    ' range; this keeps Low and High inside First..Last without explicit bound
                    ' checks.
                    Do While CompareValues(SortArray(Low), EqualPoint, "<", CompareMethod)
                        Low = Low + 1
                    Loop
                    Do While CompareValues(SortArray(High), EqualPoint, ">", CompareMethod)
                        High = High - 1
                    Loop
                Else
                    Do While CompareValues(SortArray(Low), EqualPoint, ">", CompareMethod)
                        Low = Low + 1
                    Loop
                    Do While CompareValues(SortArray(High), EqualPoint, "<", CompareMethod)
                        High = High - 1
                    Loop
                End If
            Else
            End If

            ' Low = High still swaps the element with itself, so both counters step past each
            ' other and the loop ends.
            If Low <= High Then
                'Put out of order values in order. Move both arrays when sorting 1 dimensional arrays

                If SortIndexFor2D = -1 Then
                    Temper = SortArray(Low)
                    SortArray(Low) = SortArray(High)
                    SortArray(High) = Temper
                    If SortSecondArray Then
                        StringTemp = SecondArray(Low)
                        SecondArray(Low) = SecondArray(High)
                        SecondArray(High) = StringTemp
                    End If
                    ' The third to fifth arrays are swapped through an Object, so their
                    ' elements keep their type.
                    If SortThirdArray Then
                        ObjectTemp = ThirdArray(Low)
                        ThirdArray(Low) = ThirdArray(High)
                        ThirdArray(High) = ObjectTemp
                    End If
                    If SortFourthArray Then
                        ObjectTemp = FourthArray(Low)
                        FourthArray(Low) = FourthArray(High)
                        FourthArray(High) = ObjectTemp
                    End If
                    If SortFifthArray Then
                        ObjectTemp = FifthArray(Low)
                        FifthArray(Low) = FifthArray(High)
                        FifthArray(High) = ObjectTemp
                    End If
                Else
                End If

                Low = Low + 1
                High = High - 1
            End If
        Loop Until Low > High
        ' After the loop High < Low. First..High holds values not after the pivot and Low..Last
        ' values not before it; anything between them equals the pivot and is already placed.
        If First < High Then QuickSort(SortArray, First, High, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)

        If Low < Last Then QuickSort(SortArray, Low, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        Exit Sub

' The error is only reported. The sub returns normally and leaves the range partly sorted.
ErrHandler:
        MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact Contoso Engineering at support@contoso.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))

    End Sub

    ''' <summary>
    ''' Top-down merge sort of SortArray(First..Last). SecondArray, when given, is reordered with
    ''' it; it is passed ByVal, but an array is a reference, so the caller sees the reordered
    ''' elements.
    ''' </summary>
    Public Sub MergeSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False, Optional ByVal SecondArray() As String = Nothing)
        'Sort the array SortArray from First to Last using compare options CompareMethod
        If First < Last Then

            ' Integer division puts the extra element in the left half: First=3, Last=8 gives
            ' MidPt=5, with halves 3..5 and 6..8.
            Dim MidPt As Long

            'Get midpoint of First and Last in List in order to split the list into two parts
            MidPt = (Last + First) \ 2

            'Sort first and second parts of the array
            MergeSort(SortArray, First, MidPt, SortAscending, CompareMethod, , SecondArray:=SecondArray) 'skip over forced sorting as determination must be made before recursive calls
            MergeSort(SortArray, MidPt + 1, Last, SortAscending, CompareMethod, , SecondArray:=SecondArray) 'skip over forced sorting as determination must be made before recursive calls

            'merge the results
            Merge(SortArray, First, MidPt, Last, SortAscending, CompareMethod, , , SecondArray)
        End If

    End Sub

    ''' <summary>
    ''' Like MergeSort, but a range of at most MinRange elements goes to ShellSort. With
    ''' MinRange=12, 0..11 (12 elements) is shell-sorted and 0..12 is split.
    ''' </summary>
    Public Sub MergeSortShell(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False, Optional ByVal MinRange As Integer = 12)
        'Sort the array SortArray from First to Last using compare options CompareMethod
        If First < Last Then

            Dim MidPt As Long

            If (Last - First) < MinRange Then
                'If length of remaining array is relatively small, run a decreasing-gap sort for better time efficiency
                ShellSort(SortArray, First, Last, SortAscending, CompareMethod)
            Else
                'Get midpoint of First and Last in List in order to split the list into two parts
                MidPt = (Last + First) \ 2

                'Sort first and second parts of the array
                MergeSort(SortArray, First, MidPt, SortAscending, CompareMethod)
                ' The halves use plain MergeSort, so the ShellSort cutoff applies only to the
                ' top-level range.
                MergeSort(SortArray, MidPt + 1, Last, SortAscending, CompareMethod)

                'merge the results
                Merge(SortArray, First, MidPt, Last, SortAscending, CompareMethod)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the left half on a new thread and the right half on the calling thread, then merges
    ''' them once both are done.
    ''' </summary>
    Public Sub MergeSortMT_OLD(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)
        'Sort the array SortArray from First to Last using compare options CompareMethod and run the threads at HIGHEST priority and MTA
        If First < Last Then

            Dim MidPt As Long

            Dim MergeSort1 As MergeSortString
            Dim MergeSort2 As MergeSortString
            Dim MS1Thread As System.Threading.Thread

            'Get midpoint of First and Last in List in order to split the list into two parts
            MidPt = (Last + First) \ 2

            MergeSort1 = New MergeSortString
            MergeSort2 = New MergeSortString

            With MergeSort1
                .First = First
                .Last = MidPt
                .SortAscending = SortAscending
                .SortArray = SortArray
                .CompareMethod = CompareMethod
            End With

            With MergeSort2
                .First = MidPt + 1
                .Last = Last
                .SortAscending = SortAscending
                .SortArray = SortArray
                .CompareMethod = CompareMethod
            End With

            'Create a separate thread to sort the first part of the array
            MS1Thread = New System.Threading.Thread(AddressOf MergeSort1.ThreadedMergeSort)
            ' A background thread does not keep the process alive if the application exits during
            ' the sort.
            MS1Thread.IsBackground = True
            MS1Thread.ApartmentState = ApartmentState.MTA
            MS1Thread.Priority = ThreadPriority.Highest
            MS1Thread.Start()

            'In the first thread, Sort the second part of the array  
            MergeSort2.ThreadedMergeSort()

            'Wait for the other thread to complete
            MS1Thread.Join()

            'merge the results
            Merge(SortArray, First, MidPt, Last, SortAscending, CompareMethod)
        End If
    End Sub

    ''' <summary>
    ''' Same two-thread split as MergeSortMT_OLD, preceded by an optional shortcut for data that is
    ''' mostly one sorted block.
    ''' </summary>
    Public Sub MergeSortMT(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)
        'Sort the array SortArray from First to Last using compare options CompareMethod and run the threads at HIGHEST priority and MTA

        Static RecursionLevel As Byte = 0
        ' Static locals in a module are shared by every call and by both sort threads.
        Static ScanCount As Byte = 0
        Dim Low As Integer, High As Integer

        ' The shortcut runs only when both the global switch and the caller's flag are set. Its
        ' recursive calls leave the flag off.
        If GlobalTestForLarge And TestForLargeSortedBlock Then
            ' Requires CompareMethod 0, an ascending sort, a range that ends at the array's upper bound and starts at
            ' 0 or 1, and a "." in both end elements.
            If CompareMethod = CompareOptions.LongThenString AndAlso SortAscending AndAlso Last = SortArray.GetUpperBound(0) AndAlso First < 2 AndAlso Not IsNothing(SortArray(First)) AndAlso Not IsNothing(SortArray(Last)) AndAlso SortArray(First).IndexOf(".") <> -1 AndAlso SortArray(Last).IndexOf(".") <> -1 Then
                Dim i As Long
                Dim BestFirst As Integer
                Dim BestLast As Integer
                Dim CurrentRunEnd As Integer
                Dim CurrentRunStart As Integer
                Dim BestMatchString As String

                BestFirst = 0
                BestLast = 0
                CurrentRunStart = First
                CurrentRunEnd = First
                ' Groups are keyed by the text before the first ".", or the whole element when it
                ' has none. Every element in the range must be non-null. The error handler is
                ' not armed yet, so an exception here reaches the caller.
                BestMatchString = SortArray(First).Substring(0, SortArray(First).IndexOf("."))
                ' Finds the longest run of adjacent elements that share one key;
                ' BestFirst..BestLast marks it.
                For i = First + 1 To Last
                    If BestMatchString = SortArray(i).Split("."c)(0) Then
                        CurrentRunEnd = CurrentRunEnd + 1
                    Else
                        ' Run lengths are compared with a strict ">", so on a tie the earlier run
                        ' is kept.
                        If CurrentRunEnd - CurrentRunStart > BestLast - BestFirst Then
                            BestFirst = CurrentRunStart
                            BestLast = CurrentRunEnd
                        End If
                        BestMatchString = SortArray(i).Split("."c)(0)
                        CurrentRunStart = i
                        CurrentRunEnd = i
                    End If
                Next
                If CurrentRunEnd - CurrentRunStart > BestLast - BestFirst Then
                    BestFirst = CurrentRunStart
                    BestLast = CurrentRunEnd
                End If

                ' A run covering the whole range skips the shortcut and falls through to the
                ' general sort.
                If BestLast = Last And BestFirst = First Then
                Else
                    'If only one type is in the array, test to see if array is already sorted. If it is, just return without sorting the array
                    Dim TestForLargeSortedArray As Boolean

                    TestForLargeSortedArray = False
                    ' The run must span more than a quarter of the range. For First=0, Last=99,
                    ' BestLast-BestFirst must be at least 25, which is 26 elements.
                    If BestLast - BestFirst > (Last - First) / 4 Then
                        TestForLargeSortedArray = True
                        ' The run must already be non-descending under CompareValues. One
                        ' inversion sends the whole range to the general sort.
                        For i = BestFirst + 1 To BestLast
                            If CompareValues(SortArray(i - 1), SortArray(i), ">", CompareMethod) Then
                                TestForLargeSortedArray = False
                                Exit For
                            End If
                        Next
                        ' Elements outside the run that sort strictly between its first and last
                        ' elements cannot go before or after it.
                        If KeyFallsInsideRun(SortArray, First, Last, BestFirst, BestLast, CompareMethod) Then TestForLargeSortedArray = False
                    End If
                    If TestForLargeSortedArray Then
                        'Copy the pieces out of order to temp arrays
                        Dim TempLower As Integer
                        Dim Temp1() As String, Temp2() As String
                        Dim TempHigherCounter As Integer
                        TempLower = 0
                        TempHigherCounter = 0
                        ' Elements outside the run number Last-First-(BestLast-BestFirst). ReDim 0
                        ' To that count adds one spare slot, which is trimmed later. For 0..99
                        ' with a run at 10..59, that is 50 elements in 51-slot arrays.
                        ReDim Temp1(0 To Last - First - (BestLast - BestFirst))
                        ReDim Temp2(0 To Last - First - (BestLast - BestFirst))

                        ' Each element outside the run goes to Temp2 if it is greater than the
                        ' run's first element, and to Temp1 otherwise.
                        For i = First To BestFirst - 1
                            If CompareValues(SortArray(i), SortArray(BestFirst), ">", CompareMethod) Then
                                'Cases will be out of order from the middle of the array up
                                'all cases lower than the middle will be in order
                                'all cases higher than the middle will be in order
                                Temp2(TempHigherCounter) = SortArray(i)
                                TempHigherCounter = TempHigherCounter + 1
                            Else
                                Temp1(TempLower) = SortArray(i)
                                TempLower += 1
                            End If
                        Next
                        For i = BestLast + 1 To Last
                            If CompareValues(SortArray(BestFirst), SortArray(i), "<", CompareMethod) Then
                                'Cases will be out of order from the middle of the array up
                                'all cases higher than the middle will be in order
                                Temp2(TempHigherCounter) = SortArray(i)
                                TempHigherCounter = TempHigherCounter + 1
                            Else
                                Temp1(TempLower) = SortArray(i)
                                TempLower += 1
                            End If
                        Next

                        Dim MergeSort1 As MergeSortString
                        MergeSort1 = New MergeSortString

                        If TempLower > 0 Then
                            'Sort the first part of the array
                            ReDim Preserve Temp1(0 To TempLower - 1)
                            With MergeSort1
                                .First = 0
                                .Last = TempLower - 1
                                .SortArray = Temp1
                                .SortAscending = SortAscending
                                .CompareMethod = CompareMethod
                            End With
                            ' Called without TestForLargeSortedBlock, so the shortcut is not
                            ' re-entered on the temp arrays.
                            MergeSortMT(Temp1, 0, TempLower - 1, SortAscending, CompareMethod, "Unknown")
                        End If

                        If TempHigherCounter > 0 Then
                            'Sort the second part of the array
                            ReDim Preserve Temp2(0 To TempHigherCounter - 1)
                            MergeSortMT(Temp2, 0, TempHigherCounter - 1, SortAscending, CompareMethod, "Unknown")
                        End If

                        ' The write-back indexes from First. The final
                        ' layout is Temp1, then the run, then Temp2.
                        If TempLower = 0 Then
                            If BestFirst <> First Then
                                ' Moving the run toward index 0 in ascending order reads each slot
                                ' before it is overwritten.
                                For i = BestFirst To BestLast
                                    SortArray(First + i - BestFirst) = SortArray(i)
                                Next
                            End If
                            For i = 0 To TempHigherCounter - 1
                                ' BestLast-BestFirst+1 is the run length, so Temp2 starts right
                                ' after the moved run.
                                SortArray(First + (i + (BestLast - BestFirst)) + 1) = Temp2(i)
                            Next
                        Else
                            If TempHigherCounter = 0 Then
                                If BestLast <> Last Then
                                    ' The run moves toward Last, so it is copied from its top end
                                    ' down, which keeps unread entries from being overwritten.
                                    For i = BestLast To BestFirst Step -1
                                        SortArray(Last - (BestLast - i)) = SortArray(i)
                                    Next
                                End If
                                For i = 0 To TempLower - 1
                                    SortArray(First + i) = Temp1(i)
                                Next
                            Else
                                Dim LowerThanStart As Integer

                                ' Here First + TempLower > BestFirst, so the run shifts right. Temp2 fills
                                ' the top slots first. The run's source ends below those slots,
                                ' because TempLower + run length + TempHigherCounter equals the
                                ' range length.
                                If First + TempLower - 1 >= BestFirst Then
                                    LowerThanStart = SortArray.GetUpperBound(0)
                                    For i = 0 To TempHigherCounter - 1
                                        SortArray(LowerThanStart - i) = Temp2(TempHigherCounter - i - 1)
                                    Next
                                    LowerThanStart = SortArray.GetUpperBound(0) - BestLast
                                    ' Copied downward because the target overlaps the source at
                                    ' higher indexes.
                                    For i = BestLast - BestFirst To 0 Step -1
                                        SortArray(First + TempLower + i) = SortArray(i + BestFirst)
                                    Next
                                    For i = 0 To TempLower - 1
                                        SortArray(First + i) = Temp1(i)
                                    Next
                                Else
                                    ' Here First + TempLower <= BestFirst, so Temp1 lands only in slots
                                    ' before the run and can be written first.
                                    For i = 0 To TempLower - 1
                                        SortArray(First + i) = Temp1(i)
                                    Next
                                    LowerThanStart = BestFirst - TempLower - First
                                    ' LowerThanStart is the leftward shift. An ascending copy
                                    ' reads each slot before overwriting it.
                                    For i = BestFirst To BestLast
                                        SortArray(i - LowerThanStart) = SortArray(i)
                                    Next
                                    For i = 0 To TempHigherCounter - 1
                                        ' (i - LowerThanStart) + BestLast + 1 is the slot right
                                        ' after the shifted run, offset by i.
                                        SortArray((i - LowerThanStart) + BestLast + 1) = Temp2(i)
                                    Next
                                End If
                            End If
                        End If

                        ' Once the shortcut has written back, the threaded sort is skipped
                        ' entirely.
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' A snapshot for the error dump is taken only for arrays of at most 50 elements. Otherwise
        ' UntouchedArray holds one empty string and the dump covers only index 0.
        Dim UntouchedArray() As String = {""}
        If UBound(SortArray, 1) < 50 Then
            ReDim UntouchedArray(0 To UBound(SortArray, 1))
            For i = 0 To UBound(SortArray, 1)
                UntouchedArray(i) = SortArray(i)
            Next
        End If
        RecursionLevel = CByte((RecursionLevel + 1) And 255)
        ScanCount = CByte((ScanCount + 1) And 255)

        'Sort the array SortArray from First to Last using compare options CompareMethod and run the threads at HIGHEST priority and MTA
        On Error GoTo ErrHandler
        ' On Error is armed only above this line, so failures in the shortcut and the snapshot are
        ' not caught by ErrHandler.
        If First = Last Then Exit Sub
        If SortArray.Length < 1 Then Exit Sub

        If First < Last Then

            Dim MidPt As Long

            Dim MergeSort1 As MergeSortString
            Dim MergeSort2 As MergeSortString
            Dim MS1Thread As System.Threading.Thread

            'Get midpoint of First and Last in List in order to split the list into two parts
            MidPt = (Last + First) \ 2

            MergeSort1 = New MergeSortString
            MergeSort2 = New MergeSortString

            With MergeSort1
                .First = First
                .Last = MidPt
                .SortAscending = SortAscending
                .SortArray = SortArray
                .CompareMethod = CompareMethod
            End With

            With MergeSort2
                .First = MidPt + 1
                .Last = Last
                .SortAscending = SortAscending
                .SortArray = SortArray
                .CompareMethod = CompareMethod
            End With

            'Create a separate thread to sort the first part of the array
            MS1Thread = New System.Threading.Thread(AddressOf MergeSort1.ThreadedMergeSort)
            MS1Thread.IsBackground = True
            MS1Thread.ApartmentState = ApartmentState.MTA
            MS1Thread.Priority = ThreadPriority.Highest
            MS1Thread.Start()

            'In the first thread, Sort the second part of the array  
            MergeSort2.ThreadedMergeSort()

            'Wait for the other thread to complete
            MS1Thread.Join()

            'merge the results
            Merge(SortArray, First, MidPt, Last, SortAscending, CompareMethod)
        End If

        Exit Sub

ErrHandler:
        ' When an index is past the upper bound, the bounds are reported; any other error gets its
        ' description. Both cases offer the text dump.
        If First > SortArray.GetUpperBound(0) Or Last > SortArray.GetUpperBound(0) Or Low > SortArray.GetUpperBound(0) Or High > SortArray.GetUpperBound(0) Then
            MsgBox(CStr(SortArray.GetUpperBound(0)) & vbCrLf & "First:" & CStr(First) & vbCrLf & "Last:" & CStr(Last) & vbCrLf & "Low:" & CStr(Low) & vbCrLf & "High:" & CStr(High) & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
            If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim SortDataSW As StreamWriterPlus
                SortDataSW = New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                Dim SArrayUnsorted As String = ""
                Dim SArraySorted As String = ""
                ' Rows follow UntouchedArray's bounds, and SortArray is read at the same indexes.
                For i = 0 To UBound(UntouchedArray)
                    SArrayUnsorted = SArrayUnsorted & i & "," & UntouchedArray(i) & vbCrLf
                    SArraySorted = SArraySorted & i & "," & SortArray(i) & vbCrLf
                Next
                SortDataSW.WriteLine("First: " & First & vbCrLf & "Last: " & Last & vbCrLf & SArrayUnsorted & SArraySorted)
                SortDataSW.Close()
            End If
        Else
            MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact Contoso Engineering at support@contoso.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))

            If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim SortDataSW As StreamWriterPlus
                SortDataSW = New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                Dim SArrayUnsorted As String = ""
                Dim SArraySorted As String = ""
                For i = 0 To UBound(UntouchedArray)
                    SArrayUnsorted = SArrayUnsorted & i & "," & UntouchedArray(i) & vbCrLf
                    SArraySorted = SArraySorted & i & "," & SortArray(i) & vbCrLf
                Next
                SortDataSW.WriteLine("First: " & First & vbCrLf & "Last: " & Last & vbCrLf & SArrayUnsorted & SArraySorted)
                SortDataSW.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Merges the adjacent sorted runs First..MidPt and MidPt+1..Last through temp copies,
    ''' mirroring every move in SecondArray when it is given.
    ''' </summary>
    Public Sub Merge(ByRef SortArray() As String, ByVal First As Integer, ByVal MidPt As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions, Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False, Optional ByVal SecondArray() As String = Nothing)
        'Merge the 2 sub-lists of SortArray from First to MidPt and (MidPt+1) to Last using compare options CompareMethod

        Dim LowerCounter As Integer, HigherCounter As Integer, ArrayCounter As Integer

        Dim LowerSize As Integer
        Dim HigherSize As Integer

        Dim LowerArray() As String
        Dim HigherArray() As String
        Dim SecondLowerArray() As String
        Dim SecondHigherArray() As String

        'determine sizes of two sub-lists
        LowerSize = MidPt - First + 1
        HigherSize = Last - MidPt

        'allocate and fill temporary arrays
        ReDim LowerArray(0 To LowerSize)
        ReDim HigherArray(0 To HigherSize)

        ReDim SecondLowerArray(0 To LowerSize)
        ReDim SecondHigherArray(0 To HigherSize)

        For LowerCounter = 0 To LowerSize - 1
            LowerArray(LowerCounter) = SortArray(First + LowerCounter)
            If Not IsNothing(SecondArray) Then SecondLowerArray(LowerCounter) = SecondArray(First + LowerCounter)
        Next

        For HigherCounter = 0 To HigherSize - 1
            HigherArray(HigherCounter) = SortArray(MidPt + 1 + HigherCounter)
            If Not IsNothing(SecondArray) Then SecondHigherArray(HigherCounter) = SecondArray(MidPt + 1 + HigherCounter)
        Next

        'initialize and do the merging
        LowerCounter = 0
        HigherCounter = 0

        For ArrayCounter = First To Last
            If LowerCounter < LowerSize AndAlso HigherCounter < HigherSize Then

                ' "<=" takes from the lower half on ties, so equal elements keep their input order
                ' and SecondArray rows stay with them.
                If CompareValues(LowerArray(LowerCounter), HigherArray(HigherCounter), "<=", CompareMethod) Then
                    SortArray(ArrayCounter) = LowerArray(LowerCounter)
                    If Not IsNothing(SecondArray) Then SecondArray(ArrayCounter) = SecondLowerArray(LowerCounter)
                    LowerCounter = LowerCounter + 1
                Else
                    SortArray(ArrayCounter) = HigherArray(HigherCounter)
                    If Not IsNothing(SecondArray) Then SecondArray(ArrayCounter) = SecondHigherArray(HigherCounter)
                    HigherCounter = HigherCounter + 1
                End If

            Else
                'Clean up what's left, merge 2 sub-arrays

                While LowerCounter < LowerSize 'any elements left in LowerArray
                    SortArray(ArrayCounter) = LowerArray(LowerCounter)
                    If Not IsNothing(SecondArray) Then SecondArray(ArrayCounter) = SecondLowerArray(LowerCounter)
                    LowerCounter = LowerCounter + 1
                    ArrayCounter = ArrayCounter + 1
                End While

                While HigherCounter < HigherSize  'any elements left in HigherArray
                    SortArray(ArrayCounter) = HigherArray(HigherCounter)
                    If Not IsNothing(SecondArray) Then SecondArray(ArrayCounter) = SecondHigherArray(HigherCounter)
                    HigherCounter = HigherCounter + 1
                    ArrayCounter = ArrayCounter + 1
                End While

            End If
        Next ArrayCounter
    End Sub

    ''' <summary>
    ''' Sorts First..Last; the array is a reference, so the caller sees the changes even though it
    ''' is passed ByVal. Shifting can continue below First down to index 0, so elements before First
    ''' act as part of the sorted prefix and must already be in order.
    ''' </summary>
    Public Sub InsertionSort(ByVal SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByVal SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions)
        'The Simple insertion sort is faster for small arrays 

        Dim i As Long, j As Long
        Dim Key As String

        For i = First To Last
            Key = SortArray(i)
            'Insert SortArray(i) into the sorted sequence SortArray(0 ... i-1)

            j = i - 1
            Do While j >= 0 AndAlso CompareValues(SortArray(j), Key, ">", CompareMethod)
                SortArray(j + 1) = SortArray(j)
                j = j - 1
            Loop
            SortArray(j + 1) = Key
        Next
    End Sub

    ''' <summary>
    ''' Sorts the whole array with a fixed, decreasing list of gaps ending at 1. The final gap-1
    ''' pass is a plain insertion sort, so the result is fully ordered whatever the earlier passes
    ''' left.
    ''' </summary>
    Public Sub ShellSort(ByVal SortArray() As String, ByVal SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions)
        'The Shell method of sorting starts with an interval of 1, then increases it until 
        'a comparison between the values is impossible around the last elements of the array, 
        'due to a situation where the interval becomes larger than the number of elements in the array. 
        'At this point, the interval is decreased, and sorting begins again at the start 
        'of the array. The interval reaches 1 at the final pass where sorting is completed.
        'The choice of the interval greatly affects the performance of the sort. Sorting with 
        'large intervals making the array more random, speeds the comparison because smaller 
        'elements move more rapidly to the beginning and fewer passes are required. 
        'It does not "hang", as can happen with random intervals. 

        Dim i As Long, j As Long
        Dim Key As String

        Dim Incerement() = {701, 301, 132, 57, 23, 10, 4, 1}

        For Level As Byte = 0 To Incerement.GetUpperBound(0)
            ' A gap larger than the upper bound gives an empty pass, so short arrays go straight
            ' to the small gaps.
            For i = Incerement(Level) To SortArray.GetUpperBound(0)
                Key = SortArray(i)
                'Insert SortArray(i) into the sorted sequence SortArray(0 ... i-1)
                For j = i To Incerement(Level) Step -Incerement(Level)
                    If CompareValues(SortArray(j - Incerement(Level)), Key, ">", CompareMethod) Then
                        SortArray(j) = SortArray(j - Incerement(Level))
                    Else
                        Exit For
                    End If
                Next
                ' After Exit For, j is the free slot. If the loop runs out instead, j has stepped
                ' one gap below the last shifted slot, which is where Key belongs.
                SortArray(j) = Key
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same gap list, restricted to First..Last.
    ''' </summary>
    Public Sub ShellSort(ByVal SortArray() As String, ByVal First As Integer, ByVal Last As Integer, ByVal SortAscending As Boolean, ByRef CompareMethod As Common.CompareOptions)
        'The Shell method of sorting starts with an interval of 1, then increases it until 
        'a comparison between the values is impossible around the last elements of the array, 
        'due to a situation where the interval becomes larger than the number of elements in the array. 
        'At this point, the interval is decreased, and sorting begins again at the start 
        'of the array. The interval reaches 1 at the final pass where sorting is completed.
        'The choice of the interval greatly affects the performance of the sort. Sorting with 
        'large intervals making the array more random, speeds the comparison because smaller 
        'elements move more rapidly to the beginning and fewer passes are required. 
        'It does not "hang", as can happen with random intervals. 

        Dim i As Long, j As Long
        Dim Key As String

        Dim Incerement() = {701, 301, 132, 57, 23, 10, 4, 1}

        For Level As Byte = 0 To Incerement.GetUpperBound(0)
            For i = Incerement(Level) + First To Last
                Key = SortArray(i)
                'Insert SortArray(i) into the sorted sequence SortArray(First ... i-1)
                For j = i To Incerement(Level) Step -Incerement(Level)
                    ' The First check ends the shift at the start of the range. For example, with
                    ' First=10, gap 4 and i=14: if slot 10 is greater, it moves to 14; then at
                    ' j=10 the check 6 < 10 stops the loop, and Key goes to slot 10.
                    If j - Incerement(Level) >= First AndAlso CompareValues(SortArray(j - Incerement(Level)), Key, ">", CompareMethod) Then
                        SortArray(j) = SortArray(j - Incerement(Level))
                    Else
                        Exit For
                    End If
                Next
                SortArray(j) = Key
            Next
        Next

    End Sub

End Module
End Namespace
