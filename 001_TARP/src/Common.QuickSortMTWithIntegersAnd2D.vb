Namespace TARP
Partial Module Common

    ''' <summary>
    ''' Sorts SortArray between First and Last by its text values. Any companion arrays get the same
    ''' swaps, so entries at one index stay paired. After partitioning, the left range runs on a
    ''' worker thread and the right range runs on this thread.
    ''' </summary>
    Public Sub QuickSortMT(ByRef SortArray As String(), ByVal First As Integer, ByVal Last As Integer, ByRef SortAscending As Boolean, _
                         ByRef CompareMethod As CompareOptions, ByRef SecondArray() As Integer, Optional ByRef ThirdArray As Object = Nothing, Optional ByRef FourthArray As Object = Nothing, _
                         Optional ByRef FifthArray As Object = Nothing, Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, Optional ByVal CallingFunction As String = "Unknown" _
                         )

        ' HOW TO CALL: QuickSort(ArrayToSort, 0, ArrayToSort.GetUpperBound(0))

        ' Error chasing stuff
        Dim CycleCount As Byte = 0
        Dim UseThird, UseFourth, UseFifth, UseSecond As Boolean
        Dim Low, High As Integer
        Dim MidPoint As String  ' Point element.
        Dim Swap As Object     ' Variable used to swap, so companion values keep their type
        CycleCount += 1 : On Error GoTo DoneLikeDinner
        ' A one-element range is already sorted, and returning here ends that branch of the
        ' recursion.
        If First = Last Then Exit Sub 'need to fall back one level after a noop
        ' An empty array has nothing to sort and no index 0 to read a pivot from.
        If SortArray.Length < 1 Then Exit Sub  'don't waste time on an empty array (already sorted)
        If Not IsNothing(SecondArray) Then UseSecond = True
        If Not IsNothing(ThirdArray) Then UseThird = True
        If Not IsNothing(FourthArray) Then UseFourth = True
        If Not IsNothing(FifthArray) Then UseFifth = True
        Low = First
        High = Last
        If SortIndexFor2D = -1 Then
            ' The pivot value is copied rather than tracked by index, so swaps that move its
            ' element do not change it. The "/" operator gives a Double, and CInt rounds half to
            ' even. For example, First 0 and Last 3 gives 1.5, which picks 2, while First 0 and
            ' Last 5 gives 2.5, which also picks 2.
            MidPoint = SortArray(CInt((First + Last) / 2)) ' Determine Midpoint of array.
        End If


        ' Divide until the sub lists are sorted.
        'Do That Until Instantly True  'so we can get the benefit of Do X While Y distancing variables Do from While for unwinding
        Do

            ' Calculate the sort order of first/last value in the upper/lower sub list and move along.
            ' Loop until the left side value is greater than or the same as our Midpoint
            If SortIndexFor2D = -1 Then
                If SortAscending Then 'this should count as a local local variable these removed our number 1 cpu cycle eater

                    ' The scan stops on any value not less than the pivot. The pivot itself stops
                    ' it, so Low cannot pass the pivot's position in the first pass.
                    While CompareValues(SortArray(Low), MidPoint, "<", CompareMethod)
                        Low = Low + 1
                        If Low > SortArray.GetUpperBound(0) Then Stop 'should never happen
                    End While

                    ' Loop until the right side value is less than the Midpoint.
                    While CompareValues(SortArray(High), MidPoint, ">", CompareMethod)
                        High = High - 1
                        If High < SortArray.GetLowerBound(0) Then Stop 'should never happen
                    End While

                Else  'Not SortAscending
                    ' Descending order mirrors the ascending scans by swapping "<" and ">".
                    While CompareValues(SortArray(Low), MidPoint, ">", CompareMethod)
                        Low = Low + 1
                    End While


                    ' Loop until the right side value is less than the Midpoint.
                    While CompareValues(SortArray(High), MidPoint, "<", CompareMethod)
                        High = High - 1
                    End While

                End If
            Else
                'Deal with 2D arrays
            End If

            ' Exchange values from the lower/upper sub lists if continuing.
            If Low <= High Then

                ' Every array is swapped at the same Low and High, so the index pairing between
                ' SortArray and the companions is kept.
                If SortIndexFor2D = -1 Then
                    ' Swap First Array
                    Swap = SortArray(Low)
                    SortArray(Low) = SortArray(High)
                    SortArray(High) = Swap

                    ' Swap Second Array
                    If UseSecond Then
                        Swap = SecondArray(Low)
                        SecondArray(Low) = SecondArray(High)
                        SecondArray(High) = Swap
                    End If

                    ' Swap Third Array if it exists
                    If UseThird Then
                        Swap = ThirdArray(Low)
                        ThirdArray(Low) = ThirdArray(High)
                        ThirdArray(High) = Swap
                    End If

                    ' Swap Fourth Array if it exists
                    If UseFourth Then
                        Swap = FourthArray(Low)
                        FourthArray(Low) = FourthArray(High)
                        FourthArray(High) = Swap
                    End If

                    ' Swap Fifth Array if it exists
                    If UseFifth Then
                        Swap = FifthArray(Low)
                        FifthArray(Low) = FifthArray(High)
                        FifthArray(High) = Swap
                    End If
                Else
                    'deal with 2D arrays
                End If
                ' Both cursors move past the swapped pair. Without this, two values equal to the
                ' pivot would be swapped forever.
                Low = Low + 1
                High = High - 1
            End If
        Loop While Low <= High

        ' Change to QuickSortString(SortArray, First, High)
        ' Dim With is very slow (20,000% slower from what little testing I did'
        ' We don't need a new function as the only difference between QSS Sub and QS Sub
        ' is that the first checks the sorting method and also swaps the thirdarray
        ' Perhaps a better way would be to simply pass the Function name to sort by and use CallByname?
        ' Very interesting way
        Dim QSSI As New QuickSortStringInteger
        ' The thread entry point takes no arguments, so the left range's settings travel on this
        ' object.
        With QSSI
            .CompareMethod = CompareMethod
            .SortArray = SortArray
            .First = First
            ' The left range ends at High. When the loop exits High is below Low, so the worker
            ' range and the range handled on this thread never share an index.
            .Last = High
            .SecondArray = SecondArray
            .SortAscending = SortAscending
            .thirdarray = ThirdArray
            .fourtharray = FourthArray
            .FifthArray = FifthArray
            .KeepIndexesTogether = KeepIndexesTogether
            .SortIndexFor2D = SortIndexFor2D
            .CallingFunction = CallingFunction
        End With
        ' Both threads write into the same SortArray and companion arrays, but only within their
        ' own disjoint index ranges.
        Dim oThread As New Threading.Thread(AddressOf QSSI.SortStringWithInteger)
        oThread.Start()
        ' Clearing the local does not stop the worker, which keeps its own reference through the
        ' delegate.
        QSSI = Nothing 'not sure if we need to explicitely do this

        ' Recursion...sort the two sub lists in the same manner.
        If Low < Last Then QuickSort(SortArray, Low, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
        While oThread.IsAlive
        End While
        ' Join returns only once the worker has finished, so callers see both ranges sorted when
        ' this method returns.
        oThread.Join()
        Exit Sub

DoneLikeDinner:
        ' An index past the upper bound is reported with all cursor values, so the failing range
        ' can be traced.
        If First > SortArray.GetUpperBound(0) Or Last > SortArray.GetUpperBound(0) Or Low > SortArray.GetUpperBound(0) Or High > SortArray.GetUpperBound(0) Then
            MsgBox(SortArray.GetUpperBound(0) & vbCrLf & "First:" & First & vbCrLf & "Last:" & Last & vbCrLf & "Low:" & Low & vbCrLf & "High:" & High & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
        Else
            MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & _
               "at line number " & Err.Erl & vbCrLf & _
               "Please contact Contoso Analysis Support at support@contoso.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
        End If
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sorts the rows of a 2D array between First and Last by the column SortIndexFor2D. Rows are
    ''' the first dimension and columns are the second.
    ''' </summary>
    Public Sub QuickSort(ByRef SortArray(,) As String,
                     ByVal First As Integer,
                     ByVal Last As Integer,
                     Optional ByRef SortAscending As Boolean = True,
                     Optional ByRef CompareMethod As CompareOptions = CompareOptions.LongThenString,
                     Optional ByRef SecondArray As Object = Nothing,
                     Optional ByRef ThirdArray As Object = Nothing,
                     Optional ByRef FourthArray As Object = Nothing,
                     Optional ByRef FifthArray As Object = Nothing,
                     Optional ByRef SortIndexFor2D As Short = -1,
                     Optional ByRef KeepIndexesTogether As Boolean = False,
                     Optional ByVal CallingFunction As String = "Unknown")

        ' HOW TO CALL: QuickSort(ArrayToSort, 0, ArrayToSort.GetUpperBound(0))
        Dim UseThird, UseFourth, UseSecond, UseFifth As Boolean
        Dim Low, High As Integer
        Dim MidPoint As String  ' Point element.
        Dim Swap As Object      ' Variable used to swap, so companion values keep their type


        ' Sort the whole array or a portion of it.
        On Error GoTo DoneLikeDinner
        ' A one-row range is already sorted. As in the 1D version, an empty array returns at once.
        If First = Last Then Exit Sub 'need to fall back one level after a noop
        If SortArray.Length < 1 Then Exit Sub  'don't waste time on an empty array (already sorted)
        If Not IsNothing(SecondArray) Then UseSecond = True
        If Not IsNothing(ThirdArray) Then UseThird = True
        If Not IsNothing(FourthArray) Then UseFourth = True
        If Not IsNothing(FifthArray) Then UseFifth = True
        Low = First
        High = Last

        If SortIndexFor2D = -1 Then
            'Not Implemented
        Else
            ' The Double index is rounded half to even when converted. For example, First 2 and
            ' Last 7 gives 4.5, which picks row 4. The pivot text is copied, so later swaps leave
            ' it unchanged.
            MidPoint = SortArray((First + Last) / 2, SortIndexFor2D)
        End If

        ' Divide until the sub lists are sorted.
        'Do That Until Instantly True  'so we can get the benefit of Do X While Y distancing variables Do from While for unwinding

        ' Calculate the sort order of first/last value in the upper/lower sub list and move along.
        ' Loop until the left side value is greater than or the same as our Midpoint
        Do
            If SortIndexFor2D = -1 Then
                'Not Implemented
            Else
                If SortAscending Then 'this should count as a local local variable these removed our number 1 cpu cycle eater
                    ' Only the sort column is compared, and the other columns play no part in
                    ' ordering.
                    While CompareValues(SortArray(Low, SortIndexFor2D), MidPoint, "<", CompareMethod)
                        Low = Low + 1
                    End While

                    ' Loop until the right side value is less than the Midpoint.
                    While CompareValues(SortArray(High, SortIndexFor2D), MidPoint, ">", CompareMethod)
                        High = High - 1
                    End While
                Else  'Not SortAscending
                    While CompareValues(SortArray(Low, SortIndexFor2D), MidPoint, ">", CompareMethod)
                        Low = Low + 1
                    End While

                    ' Loop until the right side value is less than the Midpoint.
                    While CompareValues(SortArray(High, SortIndexFor2D), MidPoint, "<", CompareMethod)
                        High = High - 1
                    End While
                End If
            End If
            ' Exchange values from the lower/upper sub lists if continuing.
            If Low <= High Then
                ' Swap First Array
                If SortIndexFor2D = -1 Then
                    ' Not Implemented Yet
                Else
                    ' With KeepIndexesTogether, every column of the two rows is exchanged, so
                    ' whole rows move as a unit. Otherwise only the sort column moves, and the
                    ' other columns stay at their original row indexes.
                    If KeepIndexesTogether Then
                        For i = 0 To UBound(SortArray, 2)
                            Swap = SortArray(Low, i)
                            SortArray(Low, i) = SortArray(High, i)
                            SortArray(High, i) = Swap
                        Next
                    Else
                        Swap = SortArray(Low, SortIndexFor2D)
                        SortArray(Low, SortIndexFor2D) = SortArray(High, SortIndexFor2D)
                        SortArray(High, SortIndexFor2D) = Swap
                    End If
                End If
                ' Swap Second Array
                If UseSecond Then
                    If SortIndexFor2D = -1 Then
                        Swap = SecondArray(Low)
                        SecondArray(Low) = SecondArray(High)
                        SecondArray(High) = Swap
                    Else
                        If KeepIndexesTogether Then
                            ' Whole-row swaps in a companion use that companion's own column
                            ' count, so it may have a different width from SortArray.
                            For i = 0 To UBound(SecondArray, 2)
                                Swap = SecondArray(Low, i)
                                SecondArray(Low, i) = SecondArray(High, i)
                                SecondArray(High, i) = Swap
                            Next
                        Else
                            If SortIndexFor2D <= UBound(SecondArray, 2) Then 'in our 2D array the first index has to be the same in all arrays
                                Swap = SecondArray(Low, SortIndexFor2D)
                                SecondArray(Low, SortIndexFor2D) = SecondArray(High, SortIndexFor2D)
                                SecondArray(High, SortIndexFor2D) = Swap
                            End If
                        End If
                    End If
                End If
                ' Swap Third Array if it exists
                If UseThird Then
                    If SortIndexFor2D = -1 Then
                        Swap = ThirdArray(Low)
                        ThirdArray(Low) = ThirdArray(High)
                        ThirdArray(High) = Swap
                    Else
                        If KeepIndexesTogether Then
                            For i = 0 To UBound(ThirdArray, 2)
                                Swap = ThirdArray(Low, i)
                                ThirdArray(Low, i) = ThirdArray(High, i)
                                ThirdArray(High, i) = Swap
                            Next
                        Else
                            If SortIndexFor2D <= UBound(ThirdArray, 2) Then 'in our 2D array the first index has to be the same in all arrays
                                Swap = ThirdArray(Low, SortIndexFor2D)
                                ThirdArray(Low, SortIndexFor2D) = ThirdArray(High, SortIndexFor2D)
                                ThirdArray(High, SortIndexFor2D) = Swap
                            End If
                        End If
                    End If
                End If
                ' Swap Fourth Array if it exists
                If UseFourth Then
                    If SortIndexFor2D = -1 Then
                        Swap = FourthArray(Low)
                        FourthArray(Low) = FourthArray(High)
                        FourthArray(High) = Swap
                    Else
                        If KeepIndexesTogether Then
                            For i = 0 To UBound(FourthArray, 2)
                                Swap = FourthArray(Low, i)
                                FourthArray(Low, i) = FourthArray(High, i)
                                FourthArray(High, i) = Swap
                            Next
                        Else
                            If SortIndexFor2D <= UBound(FourthArray, 2) Then 'in our 2D array the first index has to be the same in all arrays
                                Swap = FourthArray(Low, SortIndexFor2D)
                                FourthArray(Low, SortIndexFor2D) = FourthArray(High, SortIndexFor2D)
                                FourthArray(High, SortIndexFor2D) = Swap
                            End If
                        End If
                    End If
                End If
                ' Swap Fifth Array if it exists
                If UseFifth Then
                    If SortIndexFor2D = -1 Then
                        Swap = FifthArray(Low)
                        FifthArray(Low) = FifthArray(High)
                        FifthArray(High) = Swap
                    Else
                        If KeepIndexesTogether Then
                            For i = 0 To UBound(FifthArray, 2)
                                Swap = FifthArray(Low, i)
                                FifthArray(Low, i) = FifthArray(High, i)
                                FifthArray(High, i) = Swap
                            Next
                        Else
                            If SortIndexFor2D <= UBound(FifthArray, 2) Then 'in our 2D array the first index has to be the same in all arrays
                                Swap = FifthArray(Low, SortIndexFor2D)
                                FifthArray(Low, SortIndexFor2D) = FifthArray(High, SortIndexFor2D)
                                FifthArray(High, SortIndexFor2D) = Swap
                            End If
                        End If
                    End If
                End If
                Low = Low + 1
                ' Moving both cursors after a swap guarantees progress when both values equal the
                ' pivot.
                High = High - 1
            End If
        Loop While Low <= High

        ' Recursion...sort the two sub lists in the same manner.
        If First < High Then QuickSort(SortArray, First, High, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        ' After partitioning, rows First to High hold values on one side of the pivot and rows Low
        ' to Last hold values on the other. Each side is sorted separately, and a side with one
        ' row or fewer is skipped.
        If Low < Last Then QuickSort(SortArray, Low, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        Exit Sub
DoneLikeDinner:
        ' Errors from any depth of the recursion are reported here. The report includes the caller
        ' name when one was supplied, and the method then returns without rethrowing.
        MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & _
               "at line number " & Err.Erl & vbCrLf & _
               "Please contact Contoso Analysis Support at support@contoso.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
    End Sub


End Module
End Namespace
