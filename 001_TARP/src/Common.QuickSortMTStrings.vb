Imports System.ComponentModel
Imports System.Threading
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO '<--- add reference by right clicking on project and pick Add Reference, then Assemblies and check Microsoft.VisualBasic

Namespace TARP
Partial Module Common

    ' QuickSort a String array, using multiple threads if necessary.
    ' SortArray is the array to be sorted.
    ' First is the index of the first element to be considered in SortArray
    ' Last is the index of the las element to be considered in SortArray
    ' SortAscending is the sort order, T for ascending, F for descending.
    ' CompareMethod is the comparison method.
    ' CallingFunction is the function from which this function was called, used in error message.

    ''' <summary>
    ''' Sorts SortArray(First..Last) in place, ascending or descending by CompareMethod. The prefix
    ''' fast path runs only when GlobalTestForLarge and TestForLargeSortedBlock are both set,
    ''' CompareMethod is 0 and Last is the array's upper bound.
    ''' </summary>
    Public Sub QuickSortMT(ByRef SortArray() As String, ByVal First As Integer,
                       ByVal Last As Integer, ByRef SortAscending As Boolean,
                       ByRef CompareMethod As CompareOptions,
                       Optional ByVal CallingFunction As String = "Unknown",
                                    Optional ByVal TestForLargeSortedBlock As Boolean = False)
        ' Determine positions from first to last for next string to process
        Dim Low, High As Integer
        Dim TempString As String
        Dim PivotString As String
        Dim ThreadNumber As Byte = 0
        Dim ThisThreadNumber As Byte = 0
        ' Create array
        Dim TempSortedArray() As String

        Dim SortThread As Thread

        ' If TestForLargeSortedBlock is true and CompareMethod is LongThenString then test the SortArray for a large block of values
        ' with the same first string value.   If there is a large block of similar values then learning can be speeded up by splitting the block
        ' and sorting each side of the block differently
        ' I added the following code with GlobalTestForLarge because Common Subroutines is very slow if run in the learning module
        ' with a large number of rules in the ruleset
        If GlobalTestForLarge And TestForLargeSortedBlock AndAlso CompareMethod = CompareOptions.LongThenString AndAlso Last = SortArray.GetUpperBound(0) Then
            ' The fast path is only tried for ranges that start at index 0 or 1.
            If First < 2 Then
                If Not IsNothing(SortArray(First)) Then
                    If Not IsNothing(SortArray(Last)) Then
                        ' Only the first and last keys are checked for a "." here; a key between
                        ' them without one sends the range to the normal sort below.
                        If SortArray(First).IndexOf(".") <> -1 Then
                            If SortArray(Last).IndexOf(".") <> -1 Then
                                Dim SecondBlockStart As Integer = First
                                Dim SecondBlockEnd As Integer = First
                                ' The prefix is the text before the first ".", so "12.abc" gives
                                ' "12".
                                Dim FirstBlockValue As String = SortArray(First).Substring(0, SortArray(First).IndexOf("."))
                                Dim LargestBlockStart As Integer = 0
                                Dim LargestBlockEnd As Integer = 0
                                Dim LargestBlockValue As String
                                ' This finds the longest run of neighbouring keys with the same
                                ' prefix. With prefixes A,A,B,B,B the run B covers indexes 2 to 4.
                                ' The strict ">" keeps the earliest run on a tie.
                                For i = First + 1 To Last
                                    ' A key without "." marks the whole range as one run, so
                                    ' the normal sort below runs.
                                    If SortArray(i).IndexOf(".") = -1 Then
                                        LargestBlockStart = First
                                        LargestBlockEnd = Last
                                        Exit For
                                    End If
                                    If FirstBlockValue = SortArray(i).Substring(0, SortArray(i).IndexOf(".")) Then
                                        SecondBlockEnd = SecondBlockEnd + 1
                                    Else
                                        If SecondBlockEnd - SecondBlockStart > LargestBlockEnd - LargestBlockStart Then
                                            LargestBlockStart = SecondBlockStart
                                            LargestBlockEnd = SecondBlockEnd
                                            LargestBlockValue = FirstBlockValue
                                        End If
                                        FirstBlockValue = SortArray(i).Substring(0, SortArray(i).IndexOf("."))
                                        SecondBlockStart = i
                                        SecondBlockEnd = i
                                    End If
                                Next
                                ' The loop only records a run when the prefix changes, so the
                                ' final run is checked here.
                                If SecondBlockEnd - SecondBlockStart > LargestBlockEnd - LargestBlockStart Then
                                    LargestBlockStart = SecondBlockStart
                                    LargestBlockEnd = SecondBlockEnd
                                    LargestBlockValue = FirstBlockValue
                                End If
                                ' When the whole range shares one prefix there is nothing to
                                ' split, so the normal sort below runs.
                                If LargestBlockEnd = Last And LargestBlockStart = First Then
                                Else
                                    Dim MultiStringTest As Boolean = False
                                    ' The run must span more than a quarter of the range. With
                                    ' First 0 and Last 100 that needs End - Start > 25, so at
                                    ' least 27 keys.
                                    If LargestBlockEnd - LargestBlockStart > (Last - First) / 4 Then
                                        MultiStringTest = True
                                        ' The run must already be in ascending LongThenString
                                        ' order. Any step down cancels the fast path.
                                        For i = LargestBlockStart + 1 To LargestBlockEnd
                                            If CompareValues(SortArray(i - 1), SortArray(i), ">", CompareOptions.LongThenString) Then
                                                MultiStringTest = False
                                                Exit For
                                            End If
                                        Next
                                        ' A key outside the run that falls strictly between the
                                        ' run's first and last keys fits on neither side of it.
                                        If MultiStringTest AndAlso KeyFallsInsideRun(SortArray, First, Last, LargestBlockStart, LargestBlockEnd, CompareOptions.LongThenString) Then MultiStringTest = False
                                    End If
                                    If MultiStringTest Then
                                        Dim LowSortIndex As Integer = 0
                                        Dim HighSortIndex As Integer = 0
                                        Dim Offset As Integer
                                        ' Each list is sized to hold every key outside the run.
                                        ' ReDim Preserve trims it once the real counts are known.
                                        ReDim TempSortedArray(Last - First - (LargestBlockEnd - LargestBlockStart))
                                        Dim TempSortedArray2(Last - First - (LargestBlockEnd - LargestBlockStart)) As String

                                        'I may need to sort these arrays, use QuickSort which also uses this test
                                        For i = First To LargestBlockStart - 1
                                            ' Keys before the run that sort above the run's first
                                            ' key go to the high list, and the rest go to the low
                                            ' list.
                                            If CompareValues(SortArray(i), SortArray(LargestBlockStart), ">", CompareOptions.LongThenString) Then
                                                TempSortedArray2(HighSortIndex) = SortArray(i)
                                                HighSortIndex = HighSortIndex + 1
                                            Else
                                                TempSortedArray(LowSortIndex) = SortArray(i)
                                                LowSortIndex = LowSortIndex + 1
                                            End If
                                        Next

                                        For i = LargestBlockEnd + 1 To Last
                                            ' Keys after the run are split the same way, against
                                            ' the run's first key.
                                            If CompareValues(SortArray(LargestBlockStart), SortArray(i), "<", CompareOptions.LongThenString) Then
                                                TempSortedArray2(HighSortIndex) = SortArray(i)
                                                HighSortIndex = HighSortIndex + 1
                                            Else
                                                TempSortedArray(LowSortIndex) = SortArray(i)
                                                LowSortIndex = LowSortIndex + 1
                                            End If
                                        Next

                                        'Now sort each of these arrays
                                        If LowSortIndex > 0 Then
                                            ReDim Preserve TempSortedArray(LowSortIndex - 1)
                                            QuickSort(TempSortedArray, 0, LowSortIndex - 1, True, CompareMethod)
                                        End If
                                        If HighSortIndex > 0 Then
                                            ReDim Preserve TempSortedArray2(HighSortIndex - 1)
                                            QuickSort(TempSortedArray2, 0, HighSortIndex - 1, True, CompareMethod)
                                        End If
                                        'Save the sorted array back to the original array
                                        If LowSortIndex = 0 Then
                                            ' The run moves left, so copying upward never
                                            ' overwrites an unread entry.
                                            If Not LargestBlockStart = First Then
                                                For i = LargestBlockStart To LargestBlockEnd
                                                    SortArray(First + i - LargestBlockStart) = SortArray(i)
                                                Next
                                            End If
                                            For i = 0 To HighSortIndex - 1
                                                SortArray(First + i + (LargestBlockEnd - LargestBlockStart) + 1) = TempSortedArray2(i)
                                            Next
                                        Else
                                            If HighSortIndex = 0 Then
                                                If Not LargestBlockEnd = Last Then
                                                    ' The run moves right to the end, so it is copied
                                                    ' from the top down.
                                                    For i = LargestBlockEnd To LargestBlockStart Step -1
                                                        SortArray(Last - (LargestBlockEnd - i)) = SortArray(i)
                                                    Next
                                                End If
                                                For i = 0 To LowSortIndex - 1
                                                    SortArray(First + i) = TempSortedArray(i)
                                                Next
                                            Else
                                                ' Both lists are non-empty here. When First + LowSortIndex >
                                                ' LargestBlockStart the run moves right, and the
                                                ' high keys go to the tail first; that tail starts
                                                ' past the run's old end, so no run key is lost.
                                                If Not First + LowSortIndex - 1 < LargestBlockStart Then
                                                    Offset = SortArray.GetUpperBound(0)
                                                    For i = 0 To HighSortIndex - 1
                                                        SortArray(Offset - i) = TempSortedArray2(HighSortIndex - i - 1)
                                                    Next
                                                    Offset = SortArray.GetUpperBound(0) - LargestBlockEnd
                                                    ' The run moves right, so it is copied from the top
                                                    ' down.
                                                    For i = LargestBlockEnd - LargestBlockStart To 0 Step -1
                                                        SortArray(First + LowSortIndex + i) = SortArray(i + LargestBlockStart)
                                                    Next
                                                    For i = 0 To LowSortIndex - 1
                                                        SortArray(First + i) = TempSortedArray(i)
                                                    Next
                                                Else
                                                    ' The low keys end before LargestBlockStart, so
                                                    ' writing them first cannot touch the run.
                                                    For i = 0 To LowSortIndex - 1
                                                        SortArray(First + i) = TempSortedArray(i)
                                                    Next
                                                    ' Offset >= 0 is how far the run shifts left.
                                                    Offset = LargestBlockStart - First - LowSortIndex
                                                    For i = LargestBlockStart To LargestBlockEnd
                                                        SortArray(i - Offset) = SortArray(i)
                                                    Next
                                                    For i = 0 To HighSortIndex - 1
                                                        SortArray(i - Offset + LargestBlockEnd + 1) = TempSortedArray2(i)
                                                    Next
                                                End If
                                            End If
                                        End If
                                        If Not SortAscending Then Array.Reverse(SortArray, First, Last - First + 1)
                                        ' The fast path has produced the full result, so the
                                        ' ordinary sort below is skipped.
                                        Exit Sub
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' This is the snapshot used by the error dump. It holds one "" unless the upper bound is
        ' below 50.
        Dim TempArray(0) As String
        TempArray(0) = ""


        ' Low and High are the current working positions.
        ' Hold pivot value.

        If UBound(SortArray) < 50 Then    ' don't save a copy of the array if the array is large
            ReDim TempArray(UBound(SortArray))
            For i As Integer = 0 To UBound(SortArray)
                TempArray(i) = SortArray(i)
            Next
        End If

        ThreadNumber = ThreadNumber + 1

        ' Errors raised above this line, including in the fast path, go to the caller rather than
        ' to ReportError.
        On Error GoTo ReportError

        ' If only one variable in SortArray, then exit (already sorted).

        If First = Last Then Exit Sub
        ' If no variables in SortArray, then exit.
        If SortArray.Length < 1 Then Exit Sub

        If First = SortArray.GetLowerBound(0) And Last < First - 7 Then   ' use straight insertion sort for small arrays
            Dim Smallest As String
            Dim SmallestPosition As Byte
            Dim Largest As String
            Dim LargestPosition As Byte

            Dim First1 As Byte = First
            Dim Last1 As Byte = Last
            Do While Last1 - First1 > 1
                Smallest = SortArray(First1)
                SmallestPosition = First1
                Largest = SortArray(Last1)
                LargestPosition = Last1
                For m As Integer = First1 To Last1
                    If CompareValues(SortArray(m), Smallest, "<", CompareOptions.LongThenString) Then
                        Smallest = SortArray(m)
                        SmallestPosition = m
                    End If
                    If CompareValues(SortArray(m), Largest, ">", CompareOptions.LongThenString) Then
                        Largest = SortArray(m)
                        LargestPosition = m
                    End If
                Next m
                TempString = SortArray(First1)
                SortArray(First1) = Smallest
                SortArray(SmallestPosition) = TempString
                TempString = SortArray(Last1)
                If Not LargestPosition = SmallestPosition Then
                    SortArray(Last1) = Largest
                    SortArray(LargestPosition) = TempString
                    First1 = First1 + 1
                    Last1 = Last1 - 1
                End If
            Loop
            Exit Sub
        End If

        Low = First
        High = Last
        ' CInt rounds halves to even, so (0+5)/2 = 2.5 gives 2 and (0+7)/2 = 3.5 gives 4.
        PivotString = SortArray(CInt((First + Last) / 2))

        ' Separate variables based upon pivot.
        Do
            ' The direction swaps the comparisons. Each scan stops on a key equal to the pivot,
            ' because the compare is strict.
            If SortAscending Then
                Do While CompareValues(SortArray(Low), PivotString, "<", CompareMethod)
                    Low += 1
                Loop
                Do While CompareValues(SortArray(High), PivotString, ">", CompareMethod)
                    High -= 1
                Loop
            Else
                Do While CompareValues(SortArray(Low), PivotString, ">", CompareMethod)
                    Low += 1
                Loop
                Do While CompareValues(SortArray(High), PivotString, "<", CompareMethod)
                    High -= 1
                Loop
            End If

            ' Exchange values.
            If Low <= High Then
                ' Keys equal to the pivot are swapped too, which spreads duplicates over both
                ' parts.
                TempString = SortArray(Low)
                SortArray(Low) = SortArray(High)
                SortArray(High) = TempString
                Low = Low + 1
                High = High - 1
            End If
        Loop Until Low > High

        ' Set information for next thread
        Dim ThreadData As New QuickSortString
        ' ThreadData.SortArray refers to the same array object, so the thread sorts SortArray
        ' itself. First..High and Low..Last do not overlap, because High < Low after the loop.
        With ThreadData
            .CompareMethod = CompareMethod
            .SortArray = SortArray
            .First = First
            .Last = High
            .SortAscending = SortAscending
            .CallingFunction = CallingFunction
        End With
        ' The thread is always created but only started when the left part has two or more keys.
        ' This sub waits for it before returning.
        SortThread = New Thread(AddressOf ThreadData.SortString)
        ' Start a new thread only if the test is true.
        If First < High Then SortThread.Start()

        ' if this thread not finished, don't exit.
        If Low < Last Then
            ' The right part is sorted on the current thread.
            QuickSort(SortArray, Low, Last, SortAscending, CompareMethod, CallingFunction)
        End If
        If First < High Then SortThread.Join()

        Exit Sub

ReportError:
        ' An index past the upper bound gets its own message listing the indexes. Any other error
        ' shows Err.Description.
        If First > SortArray.GetUpperBound(0) Or Last > SortArray.GetUpperBound(0) Or Low > SortArray.GetUpperBound(0) Or High > SortArray.GetUpperBound(0) Then
            MsgBox(CStr(SortArray.GetUpperBound(0)) & vbCrLf & "First:" & CStr(First) & vbCrLf & "Last:" & CStr(Last) & vbCrLf & "Low:" & CStr(Low) & vbCrLf & "High:" & CStr(High) & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
            If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim sw As New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                Dim strFirst As String = ""
                Dim strSecond As String = ""
                ' The loop runs over UBound(TempArray) for both arrays, so when no snapshot was
                ' kept only index 0 of each is written.
                For i As Integer = 0 To UBound(TempArray)
                    strFirst = strFirst & i.ToString & "," & TempArray(i) & vbCrLf
                    strSecond = strSecond & i.ToString & "," & SortArray(i) & vbCrLf
                Next
                ' The dump lists each array as "index,key" lines, the snapshot first and then the
                ' current contents.
                sw.WriteLine("First: " & First.ToString & vbCrLf & "Last: " & Last.ToString & vbCrLf & strFirst & strSecond)
                sw.Close()
            End If
        Else
            MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf & "Please contact Sample Vendor at support@sample-vendor.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
            If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim sw As New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                Dim strFirst As String = ""
                Dim strSecond As String = ""
                For i As Integer = 0 To UBound(TempArray)
                    strFirst = strFirst & i.ToString & "," & TempArray(i) & vbCrLf
                    strSecond = strSecond & i.ToString & "," & SortArray(i) & vbCrLf
                Next
                sw.WriteLine("First: " & First.ToString & vbCrLf & "Last: " & Last.ToString & vbCrLf & strFirst & strSecond)
                sw.Close()
            End If
        End If

    End Sub    'End of New QuickSortMT
End Module
End Namespace
