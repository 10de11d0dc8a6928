' Sorts string arrays in place and tests arrays for sorted order; each class takes its inputs
' through public fields that a caller fills before calling the work method. QuickSortString
' partitions a range around the value at its middle index and passes each side on to the module's
' QuickSort. If an error occurs it shows message boxes and can dump the data to a file.
' MergeSortString sorts one half on a second thread and the other half on the caller's thread,
' waits for both, then merges them through temporary copies; ranges of twelve or fewer elements go
' to ShellSort. CheckIfSorted scans short arrays directly and splits long ones into overlapping
' slices checked on eight background threads, returning False once a finished thread reports a
' misordered pair.
Option Explicit On
Imports System.Windows.Forms
Imports System
Imports System.IO.Compression

Namespace TARP
Partial Module Common

    Partial Public Class QuickSortString
        ''' <summary>
        ''' Sorts SortArray from First to Last (both inclusive) in place, taking every input from
        ''' the instance's fields. Each partitioned side is passed on to QuickSort, so the recursion
        ''' runs through that routine and not back into this method directly.
        ''' </summary>
        Public Sub SortString()
            Dim Hi As Integer
            Dim Lo As Integer
            Dim Tmps As String

            Dim X As Byte = 0
            Dim Y As Byte = 0
            ' Snapshot of the input, used only by the error dump. It holds a full copy when the
            ' upper bound is below 50; otherwise it stays one empty entry. A Byte counter is
            ' enough here because the copy never goes past index 49.
            Dim TempArray(0) As String
            TempArray(0) = ""
            If UBound(SortArray) < 50 Then
                ReDim TempArray(UBound(SortArray))
                For X = 0 To UBound(SortArray)
                    TempArray(X) = SortArray(X)
                Next
            End If
            Y = Y + 1
            ' Error trapping starts after the snapshot, so a failure while copying is not routed
            ' to the handler below.
            On Error GoTo ErrorHandler
            ' A one-element range is already sorted; an empty array is caught by the next check.
            If First = Last Then Exit Sub
            If SortArray.Length < 1 Then Exit Sub
            ' Double-ended selection for a range that starts at the array's lower bound. Each pass
            ' finds the smallest and largest values under LongThenString, swaps them to the two
            ' ends, and narrows the window from both sides. Indices here are Bytes, so this path
            ' can address at most index 255.
            If First = SortArray.GetLowerBound(0) And (Last < First - 7) Then
                Dim LoopCounter As Byte
                Dim LoopUpper As Byte
                LoopCounter = CByte(First)
                LoopUpper = CByte(Last)
                While CByte(LoopUpper - LoopCounter) > 1
                    Dim Smallstring As String = SortArray(LoopCounter)
                    Dim Smallloc As Byte = LoopCounter
                    Dim largestring As String = SortArray(LoopUpper)
                    Dim largeloc As Byte = LoopUpper
                    For X = LoopCounter To LoopUpper
                        If CompareValues(SortArray(X), Smallstring, "<", CompareOptions.LongThenString) Then
                            Smallstring = SortArray(X)
                            Smallloc = X
                        End If
                        If CompareValues(SortArray(X), largestring, ">", CompareOptions.LongThenString) Then
                            largestring = SortArray(X)
                            largeloc = X
                        End If
                    Next X
                    Tmps = SortArray(LoopCounter)
                    SortArray(LoopCounter) = Smallstring
                    SortArray(Smallloc) = Tmps
                    Tmps = SortArray(LoopUpper)
                    If largeloc <> Smallloc Then
                        SortArray(LoopUpper) = largestring
                        SortArray(largeloc) = Tmps
                        LoopCounter = CByte(LoopCounter + 1)
                        LoopUpper = CByte(LoopUpper - 1)
                    End If
                End While
                Exit Sub
            End If
            Lo = First
            Hi = Last
            ' The pivot is copied out as a value, so it stays fixed while swaps move the slot it
            ' came from. CInt rounds half to even: First=0, Last=5 gives 2.5, so index 2; First=0,
            ' Last=7 gives 3.5, so index 4.
            Dim MidPoint As String = SortArray(CInt((First + Last) / 2))
            ' Hoare-style partition: Lo climbs past values already on the pivot's left side, Hi
            ' falls past values already on its right side, and the two values they stop on are
            ' swapped. The pivot value itself stops both scans, so neither runs off the range.
            ' Ascending keeps smaller values on the left; descending flips both tests.
            Do
                If SortAscending Then
                    While CompareValues(SortArray(Lo), MidPoint, "<", CompareMethod)
                        Lo = Lo + 1
                    End While
                    While CompareValues(SortArray(Hi), MidPoint, ">", CompareMethod)
                        Hi = Hi - 1
                    End While
                Else
                    While CompareValues(SortArray(Lo), MidPoint, ">", CompareMethod)
                        Lo = Lo + 1
                    End While
                    While CompareValues(SortArray(Hi), MidPoint, "<", CompareMethod)
                        Hi = Hi - 1
                    End While
                End If
                ' Swap only while the pointers have not crossed. Stepping both after a swap
                ' guarantees progress even when both stopped on values equal to the pivot.
                If Lo <= Hi Then
                    Tmps = SortArray(Lo)
                    SortArray(Lo) = SortArray(Hi)
                    SortArray(Hi) = Tmps
                    Lo = Lo + 1
                    Hi = Hi - 1
                End If
            Loop Until Lo > Hi
            ' When the loop ends Hi is below Lo, leaving First..Hi and Lo..Last to sort; any slot
            ' strictly between them holds a pivot-equal value already in place. Example:
            ' partitioning 0..9 may end with Hi=3 and Lo=5, leaving index 4 alone.
            If First < Hi Then
                QuickSort(SortArray, First, Hi, SortAscending, CompareMethod, CallingFunction, False)
            End If
            ' The right side is sorted only when it holds more than one element.
            If Lo < Last Then
                QuickSort(SortArray, Lo, Last, SortAscending, CompareMethod, CallingFunction, False)
            End If
            Exit Sub
' Handles any runtime error in this method by reporting it without raising it again, so the caller
' carries on with the array partly sorted.
ErrorHandler:
            ' An index beyond the upper bound is reported as the raw bound and pointer values. The
            ' caller's name is added unless CallingFunction is still "Unknown".
            If First > SortArray.GetUpperBound(0) Or Last > SortArray.GetUpperBound(0) Or Lo > SortArray.GetUpperBound(0) Or Hi > SortArray.GetUpperBound(0) Then
                MsgBox(CStr(SortArray.GetUpperBound(0)) + ControlChars.CrLf + "First:" + CStr(First) + ControlChars.CrLf + "Last:" + CStr(Last) _
        + ControlChars.CrLf + "Low:" + CStr(Lo) + ControlChars.CrLf + "High:" + CStr(Hi) _
        & IIf(CallingFunction <> "Unknown", ControlChars.CrLf + "Called from " + CallingFunction, ""))
                ' The optional dump overwrites the file (the append argument is False). It writes
                ' the range bounds, then index,value lines for the input snapshot, followed by the
                ' array's current contents.
                If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim SS As StreamWriterPlus = New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                    Dim TextIn As String = ""
                    Dim TextOut As String = ""
                    ' Both listings run over the snapshot's bounds, so for arrays of 50 or more
                    ' entries only index 0 of each is written.
                    For Y = 0 To UBound(TempArray)
                        TextIn = TextIn + CStr(Y) + "," + TempArray(Y) + ControlChars.CrLf
                        TextOut = TextOut + CStr(Y) + "," + SortArray(Y) + ControlChars.CrLf
                    Next
                    SS.WriteLine("First: " + CStr(First) + ControlChars.CrLf + "Last: " + CStr(Last) + ControlChars.CrLf + TextIn + TextOut)
                    SS.Close()
                End If
            Else
                ' Any other error shows its description and Erl value, then offers the same dump.
                MsgBox("Error in QuickSort" + ControlChars.CrLf + Err.Description + ControlChars.CrLf + "at line number " + CStr(Err.Erl) + ControlChars.CrLf + "Please contact Contoso Engineering at support@contoso.example" _
        & IIf(CallingFunction <> "Unknown", ControlChars.CrLf + "Called from " + CallingFunction, ""))
                If MsgBox("Dump data info to C:\Temp\SortDataError.txt?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Dim SS As StreamWriterPlus = New StreamWriterPlus("C:\Temp\SortDataError.txt", False)
                    Dim TextIn As String = ""
                    Dim TextOut As String = ""
                    For Y = 0 To UBound(TempArray)
                        TextIn = TextIn + CStr(Y) + "," + TempArray(Y) + ControlChars.CrLf
                        TextOut = TextOut + CStr(Y) + "," + SortArray(Y) + ControlChars.CrLf
                    Next
                    SS.WriteLine("First: " + CStr(First) + ControlChars.CrLf + "Last: " + CStr(Last) + ControlChars.CrLf + TextIn + TextOut)
                    SS.Close()
                End If
            End If
            Exit Sub
        End Sub

    End Class

    Partial Class MergeSortString

        ''' <summary>
        ''' Array to sort, shared by reference with the helper instance, so both threads write into
        ''' the same storage, each in its own index range.
        ''' </summary>
        Public SortArray() As String

        ''' <summary>
        ''' Inclusive start of the range this instance sorts.
        ''' </summary>
        Public First As Integer

        ''' <summary>
        ''' Inclusive end of the range; nothing happens unless First is less than Last.
        ''' </summary>
        Public Last As Integer

        ''' <summary>
        ''' Split point set by ThreadedMergeSort or MergeSort and read by Merge, so Merge must run
        ''' on the same instance after one of them.
        ''' </summary>
        Public MidPt As Integer

        Public SortAscending As Boolean

        Public CompareMethod As CompareOptions

        ''' <summary>
        ''' Not passed along by the calls shown here, which pass the literal "Unknown" instead.
        ''' </summary>
        Public CallingFunction As String = "Unknown"

        ''' <summary>
        ''' Sorts First..Last using one extra thread: the helper instance sorts the lower half while
        ''' this thread sorts the upper half, then the halves are merged. Example: First=0, Last=9
        ''' gives MidPt=4, halves 0..4 and 5..9.
        ''' </summary>
        Public Sub ThreadedMergeSort()

            'Mergesort is both faster and more stable than quicksort,
            'efficient for larger lists, but somewhat less memory efficient
            'This is a recursive sort that uses threading to improve efficiency

            'I have noticed a strong correlation between the ability to
            'spawn threads and reboot the computer with code.  As a
            'consequence, I am limiting this class to two threads, and the
            'remainder of the merge sort is single threaded.

            If First < Last Then
                'Divide the array in half.

                MidPt = (Last + First) \ 2

                'Set up the sort and spawn a thread
                Dim FirstHalf As New MergeSortString

                ' The helper gets only its half of the range. Its own MergeSort call sets its own
                ' MidPt, leaving this instance's MidPt intact for the final Merge.
                FirstHalf.First = First

                FirstHalf.Last = MidPt

                FirstHalf.SortArray = SortArray

                FirstHalf.SortAscending = SortAscending

                FirstHalf.CompareMethod = CompareMethod

                ' The helper runs the single-threaded MergeSort, so no further threads are started
                ' below this level.
                Dim t As New System.Threading.Thread(AddressOf FirstHalf.MergeSort)
                ' A background thread does not keep the process alive; the Join below is what
                ' makes this call wait for it.
                t.IsBackground = True

                t.ApartmentState = Threading.ApartmentState.MTA

                t.Priority = Threading.ThreadPriority.Highest

                'Start the sort on the first half of the array
                t.Start()

                'Sort the second half
                Common.MergeSort(SortArray, MidPt + 1, Last, SortAscending, CompareMethod, "Unknown", False, Nothing)

                'Wait for the first half to finish
                t.Join()

                'Finally, merge the results
                Merge()

            End If

        End Sub

        ''' <summary>
        ''' Single-threaded sort of First..Last. Both halves are sorted through Common.MergeSort,
        ''' then merged using this instance's MidPt.
        ''' </summary>
        Public Sub MergeSort()

            If First < Last Then
                'If part is less than a dozen entities long,
                'use shellsort because the recursion overhead is
                'excessive
                If Last - First < 12 Then
                    ' Last - First < 12 means at most twelve elements. First=0, Last=11 is sorted
                    ' here, while Last=12 (thirteen elements) is split at MidPt=6.
                    ShellSort(SortArray, First, Last, SortAscending, CompareMethod)
                    Exit Sub
                End If

                'Divide the array in half.
                MidPt = (Last + First) \ 2

                'Recursively sort the first and second half
                Common.MergeSort(SortArray, First, MidPt, SortAscending, CompareMethod, "Unknown", False, Nothing)
                ' Both halves must be sorted before Merge reads them; the two calls run one after
                ' the other on this thread.
                Common.MergeSort(SortArray, MidPt + 1, Last, SortAscending, CompareMethod, "Unknown", False, Nothing)

                Merge()

            End If

        End Sub

        ''' <summary>
        ''' Merges the sorted runs First..MidPt and MidPt+1..Last through temporary copies. With
        ''' "&lt;=", a tie takes the lower run's value first, so equal elements keep their relative
        ''' order.
        ''' </summary>
        Public Sub Merge()

            Dim X As Integer
            Dim Y As Integer
            Dim Z As Integer
            Dim SizeFirst As Integer
            Dim SizeSecond As Integer
            Dim TempArray1() As String
            Dim TempArray2() As String

            'Find the sizes of the two halves
            SizeFirst = (MidPt - First) + 1
            ' Run sizes: First=0, MidPt=4, Last=9 gives 5 and 5; First=0, MidPt=6, Last=12 gives 7
            ' and 6.
            SizeSecond = Last - MidPt

            'Set up the temporary arrays
            ReDim TempArray1(SizeFirst)
            ' ReDim takes an upper bound, so each buffer has one spare slot past the copied
            ' values; the loops below never read it.
            ReDim TempArray2(SizeSecond)

            'Load the temporary arrays with the original array values
            For X = 0 To SizeFirst - 1
                TempArray1(X) = SortArray(First + X)
            Next X

            For Y = 0 To SizeSecond - 1
                TempArray2(Y) = SortArray(MidPt + 1 + Y)
            Next Y

            'Reset counters for the arrays
            X = 0
            ' X and Y walk the two buffers; Z walks the destination slots.
            Y = 0

            'Merge the arrays so they are sorted
            For Z = First To Last

                ' When either buffer runs out, Exit For leaves Z on the next free slot, since the
                ' increment is skipped. Example: runs [1,4] and [2,3,5] place 1, 2, 3, 4, then
                ' exit with Z at First+4 for the 5.
                If X < SizeFirst And Y < SizeSecond Then
                    'compare the 2 array values

                    If CompareValues(TempArray1(X), TempArray2(Y), "<=", CompareMethod) Then
                        'temp(1) smaller

                        'Put the value back in the original array
                        SortArray(Z) = TempArray1(X)

                        'Increment index for this array
                        X = X + 1
                    Else
                        'temp(2) smaller

                        'Put the value back in the original array
                        SortArray(Z) = TempArray2(Y)

                        'Increment index for this array
                        Y = Y + 1
                    End If

                Else
                    'When all values compared from one array, place
                    'the values left over from the other one directly
                    'back in the original array
                    Exit For
                End If

            Next Z

            'Place leftover values back in the original array
            While X < SizeFirst
                ' At most one of these two loops does any work, because the other buffer is
                ' already used up. If the For loop ran to its end, both buffers are empty and Z is
                ' Last+1.
                SortArray(Z) = TempArray1(X)
                X = X + 1
                Z = Z + 1
            End While

            While Y < SizeSecond
                SortArray(Z) = TempArray2(Y)
                Y = Y + 1
                Z = Z + 1
            End While

        End Sub

    End Class

    Partial Class CheckIfSorted
        ''' <summary>
        ''' Array to test. StringArray is checked first, so it wins when both arrays are set.
        ''' </summary>
        Public StringArray() As String = Nothing
        Public IntArray() As Integer = Nothing
        Public IsSorted As Boolean = False
        ''' <summary>
        ''' Per-slice results written by the CheckBlock threads. A flag reads False both before its
        ''' thread finishes and after a misordered pair is found, so the caller trusts a False only
        ''' once that thread is no longer alive.
        ''' </summary>
        Private Q1_Sorted As Boolean = False
        Private Q2_Sorted As Boolean = False
        Private Q3_Sorted As Boolean = False
        Private Q4_Sorted As Boolean = False
        Private Q5_Sorted As Boolean = False
        Private Q6_Sorted As Boolean = False
        Private Q7_Sorted As Boolean = False
        Private Q8_Sorted As Boolean = False
        ''' <summary>
        ''' Used only by the threaded slice checks; the short-array path always compares with
        ''' LongThenString.
        ''' </summary>
        Public CompareOption As CompareOptions = CompareOptions.LongThenString
        Public SortAscending As Boolean = True
        ''' <summary>
        ''' Returns a Boolean boxed as Object. Arrays whose upper bound is below 100 are scanned
        ''' directly; larger arrays are split across eight background threads.
        ''' </summary>
        Public Function CheckIfSorted() As Object
            Dim X As Integer
            If IsNothing(StringArray) = False Then
                ' Direct scan for up to 100 elements. Ascending fails on any element greater than
                ' its successor and descending on any element less than it, so equal neighbours
                ' pass in both directions.
                If StringArray.GetUpperBound(0) < 100 And SortAscending = True Then
                    For X = 1 To StringArray.GetUpperBound(0)
                        If CompareValues(StringArray(X - 1), StringArray(X), ">", CompareOptions.LongThenString) Then
                            Return False
                        End If
                    Next X
                    Return True
                ElseIf StringArray.GetUpperBound(0) < 100 And SortAscending = False Then
                    For X = 1 To StringArray.GetUpperBound(0)
                        If CompareValues(StringArray(X - 1), StringArray(X), "<", CompareOptions.LongThenString) Then
                            Return False
                        End If
                    Next X
                    Return True
                End If
            ElseIf IsNothing(IntArray) = False Then
                If IntArray.GetUpperBound(0) < 100 And SortAscending = True Then
                    For X = 1 To IntArray.GetUpperBound(0)
                        If CompareValues(IntArray(X - 1), IntArray(X), ">", CompareOptions.LongThenString) Then
                            Return False
                        End If
                    Next X
                    Return True
                ElseIf IntArray.GetUpperBound(0) < 100 And SortAscending = False Then
                    For X = 1 To IntArray.GetUpperBound(0)
                        If CompareValues(IntArray(X - 1), IntArray(X), "<", CompareOptions.LongThenString) Then
                            Return False
                        End If
                    Next X
                    Return True
                End If
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If
            ' Each thread runs one slice check against this instance's fields and writes only its
            ' own Q flag.
            Dim Thread1 As New System.Threading.Thread(AddressOf CheckBlock1)
            Dim Thread2 As New System.Threading.Thread(AddressOf CheckBlock2)
            Dim Thread3 As New System.Threading.Thread(AddressOf CheckBlock3)
            Dim Thread4 As New System.Threading.Thread(AddressOf CheckBlock4)
            Dim Thread5 As New System.Threading.Thread(AddressOf CheckBlock5)
            Dim Thread6 As New System.Threading.Thread(AddressOf CheckBlock6)
            Dim Thread7 As New System.Threading.Thread(AddressOf CheckBlock7)
            Dim Thread8 As New System.Threading.Thread(AddressOf CheckBlock8)
            ' Background threads do not hold the process open if the check returns before they
            ' end.
            Thread1.IsBackground = True
            Thread2.IsBackground = True
            Thread3.IsBackground = True
            Thread4.IsBackground = True
            Thread5.IsBackground = True
            Thread6.IsBackground = True
            Thread7.IsBackground = True
            Thread8.IsBackground = True
            Thread1.Start()
            Thread2.Start()
            Thread3.Start()
            Thread4.Start()
            Thread5.Start()
            Thread6.Start()
            Thread7.Start()
            Thread8.Start()
            ' Spins until the first of the eight threads ends; because the condition joins them
            ' with AndAlso, one finished thread is enough to leave the loop.
            Do While Thread1.IsAlive AndAlso
                    Thread2.IsAlive AndAlso
                    Thread3.IsAlive AndAlso
                    Thread4.IsAlive AndAlso
                    Thread5.IsAlive AndAlso
                    Thread6.IsAlive AndAlso
                    Thread7.IsAlive AndAlso
                    Thread8.IsAlive
            Loop
            ' The first finished thread that reported a misordered pair ends the check early: the
            ' others are aborted and False is returned without waiting for them.
            If Thread1.IsAlive = False And Q1_Sorted = False Then
                Thread2.Abort()
                Thread3.Abort()
                Thread4.Abort()
                Thread5.Abort()
                Thread6.Abort()
                Thread7.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread2.IsAlive = False And Q2_Sorted = False Then
                Thread1.Abort()
                Thread3.Abort()
                Thread4.Abort()
                Thread5.Abort()
                Thread6.Abort()
                Thread7.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread3.IsAlive = False And Q3_Sorted = False Then
                Thread1.Abort()
                Thread2.Abort()
                Thread4.Abort()
                Thread5.Abort()
                Thread6.Abort()
                Thread7.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread4.IsAlive = False And Q4_Sorted = False Then
                Thread1.Abort()
                Thread2.Abort()
                Thread3.Abort()
                Thread5.Abort()
                Thread6.Abort()
                Thread7.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread5.IsAlive = False And Q5_Sorted = False Then
                Thread1.Abort()
                Thread2.Abort()
                Thread3.Abort()
                Thread4.Abort()
                Thread6.Abort()
                Thread7.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread6.IsAlive = False And Q6_Sorted = False Then
                Thread1.Abort()
                Thread2.Abort()
                Thread3.Abort()
                Thread4.Abort()
                Thread5.Abort()
                Thread7.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread7.IsAlive = False And Q7_Sorted = False Then
                Thread1.Abort()
                Thread2.Abort()
                Thread3.Abort()
                Thread4.Abort()
                Thread5.Abort()
                Thread6.Abort()
                Thread8.Abort()
                Return False
            ElseIf Thread8.IsAlive = False And Q8_Sorted = False Then
                Thread1.Abort()
                Thread2.Abort()
                Thread3.Abort()
                Thread4.Abort()
                Thread5.Abort()
                Thread6.Abort()
                Thread7.Abort()
                Return False
            End If
            ' No finished thread has failed so far, so wait for all of them. A slice that fails
            ' after the test above still shows up in the final AND.
            Thread1.Join()
            Thread2.Join()
            Thread3.Join()
            Thread4.Join()
            Thread5.Join()
            Thread6.Join()
            Thread7.Join()
            Thread8.Join()
            ' True only when every slice passed.
            Return Q1_Sorted AndAlso Q2_Sorted AndAlso Q3_Sorted AndAlso Q4_Sorted AndAlso Q5_Sorted AndAlso Q6_Sorted AndAlso Q7_Sorted AndAlso Q8_Sorted
        End Function
        ''' <summary>
        ''' Checks the first eighth of the array by comparing each element with its successor, and
        ''' writes Q1_Sorted.
        ''' </summary>
        Private Sub CheckBlock1()
            Dim X As Long
            Dim QStartIndex As Long = Nothing
            Dim QEndIndex As Long = Nothing
            If IsNothing(StringArray) = False Then
                ' Slice bounds come from floating-point division followed by CLng, which rounds
                ' half to even. With an upper bound of 100 the cuts fall at 0, 12 (from 12.5), 25,
                ' 38 (from 37.5) and 50, so this slice covers 0..12. Each end index is the next
                ' slice's start, so the pair across a cut is checked twice and never skipped.
                QStartIndex = CLng(StringArray.GetUpperBound(0) / 8 * 0)
                QEndIndex = CLng(StringArray.GetUpperBound(0) / 8 * 1)
            ElseIf IsNothing(IntArray) = False Then
                QStartIndex = CLng(IntArray.GetUpperBound(0) / 8 * 0)
                QEndIndex = CLng(IntArray.GetUpperBound(0) / 8 * 1)
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If
            ' Ascending requires each next value to be >= the current one and descending requires
            ' <=, both under CompareOption. The first failing pair sets the flag False and ends
            ' the thread.
            If IsNothing(StringArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), ">=", CompareOption) Then
                        Q1_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(StringArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), "<=", CompareOption) Then
                        Q1_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), ">=", CompareOption) Then
                        Q1_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), "<=", CompareOption) Then
                        Q1_Sorted = False
                        Exit Sub
                    End If
                Next X
            End If
            ' Reached only when every pair in the slice passed.
            Q1_Sorted = True
        End Sub
        ''' <summary>
        ''' Second eighth, from the upper bound over 8 to twice that; for an upper bound of 100 this
        ''' is 12..25.
        ''' </summary>
        Private Sub CheckBlock2()
            Dim X As Long
            Dim QStartIndex As Long = Nothing
            Dim QEndIndex As Long = Nothing
            If IsNothing(StringArray) = False Then
                QStartIndex = CLng(StringArray.GetUpperBound(0) / 8 * 1)
                QEndIndex = CLng(StringArray.GetUpperBound(0) / 8 * 2)
            ElseIf IsNothing(IntArray) = False Then
                QStartIndex = CLng(IntArray.GetUpperBound(0) / 8 * 1)
                QEndIndex = CLng(IntArray.GetUpperBound(0) / 8 * 2)
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If
            If IsNothing(StringArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), ">=", CompareOption) Then
                        Q2_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(StringArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), "<=", CompareOption) Then
                        Q2_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), ">=", CompareOption) Then
                        Q2_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), "<=", CompareOption) Then
                        Q2_Sorted = False
                        Exit Sub
                    End If
                Next X
            End If
            Q2_Sorted = True
        End Sub
        ''' <summary>
        ''' Third eighth; for an upper bound of 100 this is 25..38, since 37.5 rounds to 38.
        ''' </summary>
        Private Sub CheckBlock3()
            Dim X As Long
            Dim QStartIndex As Long = Nothing
            Dim QEndIndex As Long = Nothing
            If IsNothing(StringArray) = False Then
                QStartIndex = CLng(StringArray.GetUpperBound(0) / 8 * 2)
                QEndIndex = CLng(StringArray.GetUpperBound(0) / 8 * 3)
            ElseIf IsNothing(IntArray) = False Then
                QStartIndex = CLng(IntArray.GetUpperBound(0) / 8 * 2)
                QEndIndex = CLng(IntArray.GetUpperBound(0) / 8 * 3)
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If
            If IsNothing(StringArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), ">=", CompareOption) Then
                        Q3_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(StringArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), "<=", CompareOption) Then
                        Q3_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), ">=", CompareOption) Then
                        Q3_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), "<=", CompareOption) Then
                        Q3_Sorted = False
                        Exit Sub
                    End If
                Next X
            End If
            Q3_Sorted = True
        End Sub
        ''' <summary>
        ''' Fourth eighth; for an upper bound of 100 this is 38..50.
        ''' </summary>
        Private Sub CheckBlock4()
            Dim X As Long
            Dim QStartIndex As Long = Nothing
            Dim QEndIndex As Long = Nothing
            If IsNothing(StringArray) = False Then
                QStartIndex = CLng(StringArray.GetUpperBound(0) / 8 * 3)
                QEndIndex = CLng(StringArray.GetUpperBound(0) / 8 * 4)
            ElseIf IsNothing(IntArray) = False Then
                QStartIndex = CLng(IntArray.GetUpperBound(0) / 8 * 3)
                QEndIndex = CLng(IntArray.GetUpperBound(0) / 8 * 4)
            Else
                MsgBox("Error in CheckIfSorted...Unrecognized or no array specified")
            End If
            If IsNothing(StringArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), ">=", CompareOption) Then
                        Q4_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(StringArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(StringArray(X + 1), StringArray(X), "<=", CompareOption) Then
                        Q4_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = True Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), ">=", CompareOption) Then
                        Q4_Sorted = False
                        Exit Sub
                    End If
                Next X
            ElseIf IsNothing(IntArray) = False And SortAscending = False Then
                For X = QStartIndex To QEndIndex
                    If Not CompareValues(IntArray(X + 1), IntArray(X), "<=", CompareOption) Then
                        Q4_Sorted = False
                        Exit Sub
                    End If
                Next X
            End If
            Q4_Sorted = True
        End Sub
    End Class
End Module
End Namespace
