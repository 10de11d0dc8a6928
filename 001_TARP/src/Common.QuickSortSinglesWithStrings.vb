Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility     'Imported so that VB6.FixedLengthString can be used for writing of .OUT file
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.IO

Imports OpenTDV63.clsUnitConversion

Namespace TARP
Partial Module Common
    ''' <summary>
    ''' Sorts SortArray between First and Last inclusive, in place, and applies each swap to every
    ''' companion array passed. Each companion must cover the same indexes.
    ''' </summary>
    Public Sub QuickSort(ByRef SortArray() As Single, ByVal First As Integer, ByVal Last As Integer, _
            ByVal SortAscending As Boolean, ByVal CompareMethod As CompareOptions, _
            ByRef SecondArray() As String, _
            Optional ByRef ThirdArray As Object = Nothing, Optional ByRef FourthArray As Object = Nothing, Optional ByRef FifthArray As Object = Nothing, _
            Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, _
            Optional ByVal CallingFunction As String = "Unknown", Optional ByVal TestForLargeSortedBlock As Boolean = False)


        On Error GoTo ErrHandler
        Dim StringTemp As String
        Dim HighIndex, LowIndex As Integer
        Dim SortStr As Boolean
        Dim SortThirdArray, SortFourthArray, SortFifthArray As Boolean
        Dim singleTemp As Single
        Dim ObjectTemp As Object
        Dim x1 As Single

        'Exit if First = last, which can occur if there is only one entry
        If First = Last Then Exit Sub
        ' An empty array exits here. First = Last has already exited above.
        If SortArray.Length < 1 Then Exit Sub

        'Determine which of the associated arrays should be sorted along with the main array

        If Information.IsNothing(SecondArray) = False Then SortStr = True
        If Information.IsNothing(ThirdArray) = False Then SortThirdArray = True
        If Information.IsNothing(FourthArray) = False Then SortFourthArray = True
        If Information.IsNothing(FifthArray) = False Then SortFifthArray = True


        LowIndex = First
        HighIndex = Last

        'Pick the value in the middle of the array to be the basis for the sort
        If SortIndexFor2D = -1 Then
            ' The pivot value is copied, so later swaps do not move it. CInt rounds halves to
            ' even: 0..5 gives index 2, and 0..7 gives index 4.
            x1 = SortArray(CInt((First + Last) / 2))
        Else

        End If


        Do
            'Find the values in the beginning and the end to swap
            If SortIndexFor2D = -1 Then
                If SortAscending = True Then
                    ' The pivot value stops both scans, so neither index runs past the range
                    ' without a bounds check.
                    Do While SortArray(LowIndex) < x1
                        LowIndex = LowIndex + 1
                    Loop
                    Do While SortArray(HighIndex) > x1
                        HighIndex = HighIndex - 1
                    Loop
                Else
                    Do While SortArray(LowIndex) > x1
                        LowIndex = LowIndex + 1
                    Loop
                    Do While SortArray(HighIndex) < x1
                        HighIndex = HighIndex - 1
                    Loop
                End If
            Else

            End If




            ' When the indexes meet, the element swaps with itself. The step below then moves them
            ' past each other, which ends the loop.
            If LowIndex <= HighIndex Then
                If SortIndexFor2D = -1 Then  'In this case the array is only one-dimensional
                    'Swap the lower and upper values.
                    singleTemp = SortArray(LowIndex)

                    SortArray(LowIndex) = SortArray(HighIndex)
                    SortArray(HighIndex) = singleTemp
                    
                    If SortStr = True Then
                        'Swap any associated strings too
                        StringTemp = SecondArray(LowIndex)
                        SecondArray(LowIndex) = SecondArray(HighIndex)
                        SecondArray(HighIndex) = StringTemp
                    End If
                    If SortThirdArray = True Then
                        ' The low element passes through an Object temp, so it keeps its
                        ' original type.
                        ObjectTemp = ThirdArray(LowIndex)  'Store low array in temp object
                        ThirdArray(LowIndex) = ThirdArray(HighIndex) 'Store high array in low array
                        ThirdArray(HighIndex) = ObjectTemp      'Store low array (now in a temp object) in the high array
                    End If

                    If SortFourthArray = True Then
                        ObjectTemp = FourthArray(LowIndex)  'Store low array in temp object
                        FourthArray(LowIndex) = FourthArray(HighIndex) 'Store high array in low array
                        FourthArray(HighIndex) = ObjectTemp      'Store low array (now in a temp object) in the high array
                    End If

                    If SortFifthArray = True Then
                        ObjectTemp = FifthArray(LowIndex)  'Store low array in temp object
                        FifthArray(LowIndex) = FifthArray(HighIndex) 'Store high array in low array
                        FifthArray(HighIndex) = ObjectTemp      'Store low array (now in a temp object) in the high array
                    End If
                    

                Else

                End If

                'Move both pointers
                LowIndex = LowIndex + 1
                HighIndex = HighIndex - 1

            End If


        Loop While LowIndex <= HighIndex

        'Then call the QuickSort function if necessary

        If (First < HighIndex) Then
            ' Each recursive call passes False for TestForLargeSortedBlock.
            Call QuickSort(SortArray, First, HighIndex, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
        End If

        ' Values equal to the pivot may end up in either part. Both ranges are still sorted
        ' separately.
        If (LowIndex < Last) Then
            Call QuickSort(SortArray, LowIndex, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction, False)
        End If


        Exit Sub
' Errors are shown in a message box and not raised, so the caller continues with arrays that may
' be only partly sorted.
ErrHandler:
        MsgBox("Error in QuickSort" & vbCrLf & Err.Description _
                   & vbCrLf & "at line number " & Err.Erl & vbCrLf & _
                   "Please contact Northwind Analysis at help@northwind.example" & _
                   IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
        Exit Sub

    End Sub

End Module
End Namespace
