' Compares the conductor data of two Radk text files and writes the differences to a new Excel
' worksheet. OutputRadkCompare reads each file in turn and keeps positive-valued conductor lines
' from the conductor data section. Each kept line is stored as a conductor number, a node pair
' with the smaller node first, and a value, and each list is sorted by node pair. A single merge
' walk over both sorted lists splits the pairs into three sets: those only in A, those only in B,
' and those in both whose values differ past the allowable limits. Each set is written to a
' temporary semicolon-delimited text file beside the Excel output file, pulled into the sheet
' through a query table, and the file is deleted; the set found in both also gets three formula
' columns. Progress and status bars are updated only when FormOutput is set, and any runtime error
' ends in one handler that reports, logs and sets ErrorEncountered.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.IO.Compression

Imports Microsoft.Office.Interop
Imports IWshRuntimeLibrary


Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    Partial Public Class tarpRadkCompareCollection
        Inherits CollectionBase

        Partial Public Class tarpRadkCompare

            ''' <summary>
            ''' Reads RadkFilenameA and RadkFilenameB, compares their conductors by node pair and
            ''' adds a sheet named SheetName to XLBook. When FormOutput is True, Status and Progress
            ''' must both be passed, because they are used without a null check. Progress climbs in
            ''' 5-point steps by bytes read, through the first third for A and the middle third for
            ''' B. With no XLBook the comparison still runs, but nothing is written anywhere.
            ''' </summary>
            Public Sub OutputRadkCompare(Optional ByRef XLBook As Excel.Workbook = Nothing, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing)

                ' msg holds the last checkpoint text, and ErrHandler reports it, so it shows which
                ' stage had been reached when an error occurred.
                Dim msg As String
                Dim fso As New FSO2
                Dim xlSheet As Excel.Worksheet
                Dim FirstStream As StreamReaderPlus
                Dim RadkAFilename As String
                Dim RadkBFilename As String
                Dim bNodeDataSection As Boolean
                Dim bConductorDataSection As Boolean
                Dim bVariableSection As Boolean
                Dim bArrayDataSection As Boolean
                Dim LineIn As String
                Dim LineArray() As String
                Dim numDelimited As Integer
                Dim RadkBCounter As Long
                ' Each file uses three parallel arrays sharing one index: LP holds the conductor
                ' number, the 1 array holds the node pair as "low;high", and the 2 array holds the
                ' conductance as text.
                Dim LPRadkB() As String
                Dim RadkB1() As String
                Dim RadkB2() As String
                Dim LPRadkA() As String
                Dim RadkA1() As String
                Dim RadkA2() As String
                Dim RadkACounter As Long
                Dim i As Long
                Dim j As Long
                ' LineDelta, OutputSubset and IPDelta count the rows in LineOutArray1 (only in A),
                ' LineOutArray3 (only in B) and OutputIPDelta (in both and differing);
                ' LineOutArray2 holds one sort key per OutputIPDelta row at the same index.
                Dim OutputSubset As Long
                Dim LineOutArray1() As String
                Dim LineOutArray2() As String
                Dim LineOutArray3() As String
                Dim LineDelta As Long
                Dim IPDelta As Long
                Dim OutputIPDelta() As String
                Dim Delta As Single
                Dim PercentDelta As Single
                Dim PercentCriteria As Single
                Dim FileSize As Long
                Dim xlQueryTable As Excel.QueryTable
                Dim StartColumn As Byte

                ' Any runtime error from here on, including COM errors from Excel and conversion
                ' errors from CSng, jumps to ErrHandler, which ends the sub.
                On Error GoTo ErrHandler

                ' Progress is dereferenced without a check, so calling with FormOutput True and no
                ' ProgressBar raises an error into ErrHandler.
                If FormOutput Then
                    Progress.Visible = True
                End If

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Creating RadkManipulations"

                If Not IsNothing(LogStream) Then
                    LogStream.WriteLine(msg)
                End If
                If tarpPreference.DebugTable Then
                    MsgBox(msg)
                End If

                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Opening TextStream"
                If tarpPreference.DebugGUI Then
                    MsgBox(msg)
                End If

                ' The name is tried as given first; RadkAFilename records whichever path actually
                ' opened, and that path is used for the size lookup and the sheet header.
                If fso.FileExists(RadkFilenameA) Then
                    FirstStream = OpenStreamReader(RadkFilenameA, True, True, True)
                    RadkAFilename = RadkFilenameA
                End If

                If IsNothing(FirstStream) Then
                    ' Like "*\*" matches any name containing a backslash, so only bare file names
                    ' get the retry in the session file's folder, and an empty SessionFilename
                    ' turns the retry off.
                    If Not RadkFilenameA Like "*\*" And SessionFilename <> "" Then
                        If fso.FileExists(fso.GetParentFolderName(SessionFilename) & "\" & RadkFilenameA) Then
                            FirstStream = OpenStreamReader(fso.GetParentFolderName(SessionFilename) & "\" & RadkFilenameA, True, True, True)
                        End If
                    End If
                    ' If neither path opened, the user is told and the sub returns before any
                    ' workbook is touched.
                    If IsNothing(FirstStream) Then
                        MsgBox("Error creating TextStream for reading to Output Radk File:" & vbCrLf & RadkFilenameA)
                        Exit Sub
                    Else
                        RadkAFilename = fso.GetParentFolderName(SessionFilename) & "\" & RadkFilenameA
                    End If
                End If

                Dim BytesRead As Long = 0
                Dim PercentDone As Integer = 5
                Dim PercentIncrement As Integer

                ' FileSize is read from the resolved path, which is why RadkAFilename is set on
                ' both branches above.
                FileSize = fso.GetFile(RadkAFilename).Size
                PercentIncrement = 5
                ' bConductorDataSection starts True, so conductor lines that appear before any
                ' HEADER line are read as conductor data.
                bConductorDataSection = True
                RadkACounter = 0
                ' The arrays start with 50001 slots; once the count reaches the upper bound they
                ' grow to count + 10000, so a free slot always exists for the next row.
                ReDim LPRadkA(50000)
                ReDim RadkA1(50000)
                ReDim RadkA2(50000)

                Do
                    LineIn = FirstStream.ReadLine()
                    If IsNothing(LineIn) Then
                        Exit Do
                    End If

                    ' Each line adds its length plus 2 for a CRLF break, so BytesRead tracks the
                    ' file position for the progress ratio; other line endings or multibyte text
                    ' make it only an estimate of FileSize.
                    BytesRead = BytesRead + LineIn.Length + 2

                    ' Any line starting with C is treated as a comment before the header test
                    ' runs. A HEADER line switches the four section flags so that exactly one is
                    ' True, and a HEADER naming none of the four sections leaves the flags as they
                    ' were.
                    If LineIn Like "C*" Then
                        'nop, it's a comment
                    ElseIf LineIn Like "HEADER**" Then
                        If LineIn.ToUpper Like "*NODE DATA*" Then
                            bNodeDataSection = True
                            bConductorDataSection = False
                            bVariableSection = False
                            bArrayDataSection = False
                        ElseIf LineIn.ToUpper Like "*CONDUCTOR DATA*" Then
                            bNodeDataSection = False
                            bConductorDataSection = True
                            bVariableSection = False
                            bArrayDataSection = False
                        ElseIf LineIn.ToUpper Like "*VARIABLES*" Then
                            bNodeDataSection = False
                            bConductorDataSection = False
                            bVariableSection = True
                            bArrayDataSection = False
                        ElseIf LineIn.ToUpper Like "*ARRAY DATA*" Then
                            bNodeDataSection = False
                            bConductorDataSection = False
                            bVariableSection = False
                            bArrayDataSection = True
                        End If
                    ElseIf bNodeDataSection Then
                        'do nothing - we don't care about node data
                    ElseIf bArrayDataSection Then
                        'do nothing - we don't care about array data
                    ElseIf bVariableSection Then
                        'do nothing - hopefully we've already dealt with the variables
                    ElseIf bConductorDataSection And LineIn.Trim Like "[-]*" And SubstringCount(LineIn, ",") >= 3 Then
                        ' Only lines whose trimmed text begins with a hyphen and that contain at
                        ' least three commas reach this point; their fields are the conductor
                        ' number, node I, node J and the value.
                        LineArray = ParseString(LineIn, ",", numDelimited, True)
                        ' The "$" cut and the space removal apply only to lines of four or five
                        ' fields; with any other count, LineArray(3) is checked exactly as it was
                        ' split.
                        If numDelimited = 4 Or numDelimited = 5 Then
                            If LineArray(3) Like "*$*" Then
                                ' A value with a "$" annotation is cut at the "$" and trimmed, so
                                ' IsNumericPlus sees only the leading text.
                                LineArray(3) = LineArray(3).Substring(0, LineArray(3).IndexOf("$")).Trim
                            End If
                            ' Spaces are removed from the conductor number so it reaches the
                            ' output rows without padding.
                            LineArray(0) = LineArray(0).Replace(" ", "")
                        End If
                        ' A non-numeric value shows a message and drops that row, but reading
                        ' continues; the jump target still runs the progress update.
                        If Not IsNumericPlus(LineArray(3)) Then
                            MsgBox("Non-numeric value detected for conductance: " & LineArray(3))
                            GoTo NextLine
                        End If
                        ' Zero and negative conductances are dropped here, so such conductors
                        ' appear in neither list and never in the output.
                        If CSng(LineArray(3)) > 0 Then
                            LPRadkA(RadkACounter) = LineArray(0)
                            ' The node pair is stored lowest first, so a conductor written as
                            ' 20,10 in one file and 10,20 in the other gets the same key and can
                            ' match. For example, with nodes "20" and "10", 20 > 10, so the key is
                            ' "10;20".
                            If CompareValues(LineArray(1), LineArray(2), ">", CompareOptions.LongThenString) Then
                                RadkA1(RadkACounter) = LineArray(2) & ";" & LineArray(1)
                            Else
                                RadkA1(RadkACounter) = LineArray(1) & ";" & LineArray(2)
                            End If
                            RadkA2(RadkACounter) = LineArray(3)
                            RadkACounter = RadkACounter + 1
                            ' The check runs after the increment, so the arrays are enlarged
                            ' before the next row is written at RadkACounter.
                            If LPRadkA.GetUpperBound(0) <= RadkACounter Then
                                ReDim Preserve LPRadkA(RadkACounter + 10000)
                                ReDim Preserve RadkA1(RadkACounter + 10000)
                                ReDim Preserve RadkA2(RadkACounter + 10000)
                            End If
                        End If
                    End If
NextLine:
                    ' The first file fills 0 to 33.33 of the bar. PercentDone starts at 5 and
                    ' moves by at most one 5-point step per line. For example, at half the file
                    ' 33.33 * 0.5 = 16.7, which passes 15 but not 20, so the bar shows 15.
                    If FormOutput And 33.33 * (BytesRead / FileSize) > (PercentDone + PercentIncrement) Then
                        PercentDone = PercentDone + PercentIncrement
                        Progress.Value = PercentDone
                        Progress.Refresh()
                        ' Panels(0) and Panels(2) are both written, so the StatusBar must have at
                        ' least three panels.
                        Status.Panels(0).Text = "Creating RadkCompare (" + SheetName + ")"
                        Status.Panels(2).Text = PercentDone.ToString + "%"
                        Status.Refresh()
                    End If
                Loop
                FirstStream.Close()

                ' The counter holds the row count, and minus one makes it the last index. For
                ' example, 3 kept rows give index 2. The trim leaves exactly the real rows for the
                ' GetUpperBound checks in the merge, and zero kept rows give -1, which leaves
                ' empty arrays.
                RadkACounter = RadkACounter - 1
                ReDim Preserve LPRadkA(RadkACounter)
                ReDim Preserve RadkA1(RadkACounter)
                ReDim Preserve RadkA2(RadkACounter)

                ' Sorts the node-pair keys of file A and passes the number and value arrays
                ' alongside; the merge below needs each list in ascending key order to pair up
                ' equal keys.
                Call QuickSort(RadkA1, 0, RadkACounter, True, CompareOptions.LongThenString, LPRadkA, RadkA2, Nothing, Nothing, -1, False, "Unknown", False)

                '2nd file
                FirstStream = Nothing
                ' Repeats the lookup, parse, trim and sort steps for RadkFilenameB, filling the B
                ' arrays and setting RadkBFilename.
                If fso.FileExists(RadkFilenameB) Then
                    FirstStream = OpenStreamReader(RadkFilenameB, True, True, True)
                    RadkBFilename = RadkFilenameB
                End If

                If IsNothing(FirstStream) Then
                    If Not RadkFilenameB Like "*\*" And SessionFilename <> "" Then
                        If fso.FileExists(fso.GetParentFolderName(SessionFilename) & "\" & RadkFilenameB) Then
                            FirstStream = OpenStreamReader(fso.GetParentFolderName(SessionFilename) & "\" & RadkFilenameB, True, True, True)
                        End If
                    End If
                    If IsNothing(FirstStream) Then
                        MsgBox("Error creating TextStream for reading to Output Radk File:" & vbCrLf & RadkFilenameB)
                        Exit Sub
                    Else
                        RadkBFilename = fso.GetParentFolderName(SessionFilename) & "\" & RadkFilenameB
                    End If
                End If

                BytesRead = 0
                PercentDone = 5
                FileSize = fso.GetFile(RadkBFilename).Size
                PercentIncrement = 5
                ' Only bConductorDataSection is set again here; the other three flags carry
                ' whatever values they held at the end of file A.
                bConductorDataSection = True
                RadkBCounter = 0
                ReDim LPRadkB(50000)
                ReDim RadkB1(50000)
                ReDim RadkB2(50000)

                Do
                    LineIn = FirstStream.ReadLine()
                    If IsNothing(LineIn) Then
                        Exit Do
                    End If

                    BytesRead = BytesRead + LineIn.Length + 2

                    If LineIn Like "C*" Then
                        'nop, it's a comment
                    ElseIf LineIn Like "HEADER**" Then
                        If LineIn.ToUpper Like "*NODE DATA*" Then
                            bNodeDataSection = True
                            bConductorDataSection = False
                            bVariableSection = False
                            bArrayDataSection = False
                        ElseIf LineIn.ToUpper Like "*CONDUCTOR DATA*" Then
                            bNodeDataSection = False
                            bConductorDataSection = True
                            bVariableSection = False
                            bArrayDataSection = False
                        ElseIf LineIn.ToUpper Like "*VARIABLES*" Then
                            bNodeDataSection = False
                            bConductorDataSection = False
                            bVariableSection = True
                            bArrayDataSection = False
                        ElseIf LineIn.ToUpper Like "*ARRAY DATA*" Then
                            bNodeDataSection = False
                            bConductorDataSection = False
                            bVariableSection = False
                            bArrayDataSection = True
                        End If
                    ElseIf bNodeDataSection Then
                        'do nothing - we don't care about node data
                    ElseIf bArrayDataSection Then
                        'do nothing - we don't care about array data
                    ElseIf bVariableSection Then
                        'do nothing - hopefully we've already dealt with the variables
                    ElseIf bConductorDataSection And LineIn.Trim Like "[-]*" And SubstringCount(LineIn, ",") >= 3 Then
                        LineArray = ParseString(LineIn, ",", numDelimited, True)
                        If numDelimited = 4 Or numDelimited = 5 Then
                            If LineArray(3) Like "*$*" Then
                                LineArray(3) = LineArray(3).Substring(0, LineArray(3).IndexOf("$")).Trim
                            End If
                            LineArray(0) = LineArray(0).Replace(" ", "")
                        End If
                        If Not IsNumericPlus(LineArray(3)) Then
                            MsgBox("Non-numeric value detected for conductance: " & LineArray(3))
                            GoTo NextLine2
                        End If
                        If CSng(LineArray(3)) > 0 Then
                            LPRadkB(RadkBCounter) = LineArray(0)
                            If CompareValues(LineArray(1), LineArray(2), ">", CompareOptions.LongThenString) Then
                                RadkB1(RadkBCounter) = LineArray(2) & ";" & LineArray(1)
                            Else
                                RadkB1(RadkBCounter) = LineArray(1) & ";" & LineArray(2)
                            End If
                            RadkB2(RadkBCounter) = LineArray(3)
                            RadkBCounter = RadkBCounter + 1
                            If LPRadkB.GetUpperBound(0) <= RadkBCounter Then
                                ReDim Preserve LPRadkB(RadkBCounter + 10000)
                                ReDim Preserve RadkB1(RadkBCounter + 10000)
                                ReDim Preserve RadkB2(RadkBCounter + 10000)
                            End If
                        End If
                    End If
NextLine2:
                    ' Adding 33.33 places file B in the middle third of the scale. Because
                    ' PercentDone restarts at 5, it climbs 5 points per line read until it reaches
                    ' that range.
                    If FormOutput And 33.33 + (33.33 * (BytesRead / FileSize)) > (PercentDone + PercentIncrement) Then
                        PercentDone = PercentDone + PercentIncrement
                        Progress.Value = PercentDone
                        Progress.Refresh()
                        Status.Panels(0).Text = "Creating RadkCompare (" + SheetName + ")"
                        Status.Panels(2).Text = PercentDone.ToString + "%"
                        Status.Refresh()
                    End If
                Loop
                FirstStream.Close()

                RadkBCounter = RadkBCounter - 1
                ReDim Preserve LPRadkB(RadkBCounter)
                ReDim Preserve RadkB1(RadkBCounter)
                ReDim Preserve RadkB2(RadkBCounter)

                Call QuickSort(RadkB1, 0, RadkBCounter, True, CompareOptions.LongThenString, LPRadkB, RadkB2, Nothing, Nothing, -1, False, "Unknown", False)

                ' Merge walk with i over A and j over B. The loop exits only when both indices
                ' have passed their last row, so a branch that moves neither index keeps the loop
                ' going.
                i = 0
                j = 0
                IPDelta = 0
                LineDelta = 0
                OutputSubset = 0
                ' The output arrays start at 10001 or 50001 slots and grow by 1000 when the next
                ' index would pass the upper bound; LineOutArray2 is grown together with
                ' OutputIPDelta.
                ReDim LineOutArray1(10000)
                ReDim LineOutArray2(50000)
                ReDim LineOutArray3(10000)
                ReDim OutputIPDelta(50000)

                While True
                    If i > RadkA1.GetUpperBound(0) And j > RadkB1.GetUpperBound(0) Then
                        Exit While
                    ElseIf i > RadkA1.GetUpperBound(0) And j <= RadkB1.GetUpperBound(0) Then
                        If CSng(RadkB2(j)) >= MinimumRadk Then
                            If LineOutArray3.GetUpperBound(0) < OutputSubset Then
                                ReDim Preserve LineOutArray3(OutputSubset + 1000)
                            End If
                            LineOutArray3(OutputSubset) = LPRadkB(j) & ";" & RadkB1(j) & ";" & RadkB2(j)
                            OutputSubset = OutputSubset + 1
                        End If
                        j = j + 1
                    ElseIf j > RadkB1.GetUpperBound(0) And i <= RadkA1.GetUpperBound(0) Then
                        If CSng(RadkA2(i)) >= MinimumRadk Then
                            If LineOutArray1.GetUpperBound(0) < LineDelta Then
                                ReDim Preserve LineOutArray1(LineDelta + 1000)
                            End If
                            LineOutArray1(LineDelta) = LPRadkA(i) & ";" & RadkA1(i) & ";" & RadkA2(i)
                            LineDelta = LineDelta + 1
                        End If
                        i = i + 1
                    ElseIf RadkA1(i) = RadkB1(j) Then
                        If Not IsNumericPlus(RadkA2(i)) Or Not IsNumericPlus(RadkB2(j)) Then
                            MsgBox("Illegal value detected in Conductance Value")
                        Else
                            If CSng(RadkA2(i)) >= MinimumRadk Or CSng(RadkB2(j)) >= MinimumRadk Then
                                ' PercentDelta is a fraction of A's value, not a percentage. For
                                ' example, A = 10 and B = 8 give Delta 2, PercentDelta 0.2 and
                                ' PercentCriteria 0.4; with AllowableDelta at 1 the pair is kept
                                ' even if the other two limits are not met.
                                Delta = CSng(RadkA2(i)) - CSng(RadkB2(j))
                                PercentDelta = Delta / CSng(RadkA2(i))
                                PercentCriteria = Delta * PercentDelta
                                If Abs(Delta) >= AllowableDelta Or _
                                    Abs(PercentDelta) >= AllowablePercentDelta Or _
                                    Abs(PercentCriteria) >= AllowableDeltaTimesPercentDelta Then
                                    If OutputIPDelta.GetUpperBound(0) < IPDelta Then
                                        ReDim Preserve OutputIPDelta(IPDelta + 1000)
                                        ReDim Preserve LineOutArray2(IPDelta + 1000)
                                    End If
                                    ' Row layout is CondNoA;CondNoB;I;J;CondValA;CondValB, because
                                    ' RadkA1 already holds "I;J". These six fields fill the six
                                    ' data columns of the both block.
                                    OutputIPDelta(IPDelta) = LPRadkA(i) & ";" & _
                                        LPRadkB(j) & ";" & _
                                        RadkA1(i) & ";" & _
                                        RadkA2(i) & ";" & _
                                        RadkB2(j)
                                    ' The absolute value of the measure chosen by SortBy becomes
                                    ' this row's text sort key; a SortBy outside the three cases
                                    ' leaves the key Nothing.
                                    Select Case SortBy
                                        Case Is = RadkCompareSortColumn.Delta
                                            LineOutArray2(IPDelta) = Abs(Delta).ToString
                                        Case Is = RadkCompareSortColumn.PercentDelta
                                            LineOutArray2(IPDelta) = Abs(PercentDelta).ToString
                                        Case Is = RadkCompareSortColumn.DeltaTimesPercent
                                            LineOutArray2(IPDelta) = Abs(PercentCriteria).ToString
                                    End Select
                                    IPDelta = IPDelta + 1
                                End If
                            End If
                        End If
                        i = i + 1
                        j = j + 1
                    ElseIf CompareValues(RadkA1(i), RadkB1(j), "<", CompareOptions.NodePair) Then
                        If Not IsNumericPlus(RadkA2(i)) Then
                            MsgBox("Illegal value detected in Conductance Value")
                        Else
                            If CSng(RadkA2(i)) >= MinimumRadk Then
                                If LineOutArray1.GetUpperBound(0) < LineDelta Then
                                    ReDim Preserve LineOutArray1(LineDelta + 1000)
                                End If
                                LineOutArray1(LineDelta) = LPRadkA(i) & ";" & RadkA1(i) & ";" & RadkA2(i)
                                LineDelta = LineDelta + 1
                                i = i + 1
                            Else
                                i = i + 1
                            End If
                        End If
                    ElseIf CompareValues(RadkA1(i), RadkB1(j), ">", CompareOptions.NodePair) Then
                        If Not IsNumericPlus(RadkB2(j)) Then
                            MsgBox("Illegal value detected in Conductance Value")
                        Else
                            If CSng(RadkB2(j)) >= MinimumRadk Then
                                If LineOutArray3.GetUpperBound(0) < OutputSubset Then
                                    ReDim Preserve LineOutArray3(OutputSubset + 1000)
                                End If
                                LineOutArray3(OutputSubset) = LPRadkB(j) & ";" & RadkB1(j) & ";" & RadkB2(j)
                                OutputSubset = OutputSubset + 1
                                j = j + 1
                            Else
                                j = j + 1
                            End If
                        End If
                    End If
                End While

                ' Each output array is trimmed to its row count; a zero count leaves the array at
                ' its starting size, but every writer below checks the count first.
                If IPDelta > 0 Then
                    ReDim Preserve OutputIPDelta(IPDelta - 1)
                End If
                If LineDelta > 0 Then
                    ReDim Preserve LineOutArray1(LineDelta - 1)
                End If
                If OutputSubset > 0 Then
                    ReDim Preserve LineOutArray3(OutputSubset - 1)
                End If

                ' Sorting needs at least two rows, so zero or one row skips it. LineOutArray2 is
                ' the key, and OutputIPDelta is passed as its companion so the rows follow their
                ' keys.
                If IPDelta - 1 > 0 Then

                    'sort by UserSelection
                    Call QuickSort(LineOutArray2, 0, IPDelta - 1, False, CompareOptions.ByUserSelectionThenBus, OutputIPDelta, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                End If

                Dim XLTextFile As System.IO.StreamWriter
                Dim TextFile As String

                ' All sheet output needs XLBook. Excel rejects a SheetName that is already used in
                ' the book, is longer than 31 characters or holds forbidden characters, and that
                ' error goes to ErrHandler.
                If Not IsNothing(XLBook) Then
                    xlSheet = XLBook.Worksheets.Add

                    xlSheet.Name = SheetName
                    ' A:IV spans all 256 columns of the older sheet size, so every cell is
                    ' centred; the two file path cells are then set back to left alignment.
                    xlSheet.Columns("A:IV").horizontalalignment = Excel.XlHAlign.xlHAlignCenter

                    xlSheet.Cells(1, 1).value2 = "Radk A:"
                    xlSheet.Cells(2, 1).value2 = "Radk B:"
                    xlSheet.Cells(1, 2).value2 = RadkAFilename
                    xlSheet.Cells(2, 2).value2 = RadkBFilename
                    xlSheet.Cells(1, 2).horizontalalignment = Excel.XlHAlign.xlHAlignLeft
                    xlSheet.Cells(2, 2).horizontalalignment = Excel.XlHAlign.xlHAlignLeft

                    xlSheet.Application.WindowState = Excel.XlWindowState.xlNormal

                    'Only present in Radk A
                    xlSheet.Range("A4:D4").Merge(True)
                    ' Merge(True) merges each row of the range separately, and
                    ' centre-across-selection spreads the heading over A to D, the four columns
                    ' filled from LineOutArray1.
                    xlSheet.Range("A4:D4").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenterAcrossSelection
                    xlSheet.Cells(4, 1).value2 = "Conductors only in Radk A"

                    'Only present in Radk B
                    xlSheet.Range("F4:I4").Merge(True)
                    xlSheet.Range("F4:I4").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenterAcrossSelection
                    xlSheet.Cells(4, 6).value2 = "Conductors only in Radk B"

                    'Present in both Radk A and B but with different Cond Values
                    xlSheet.Range("K4:S4").Merge(True)
                    ' K to S covers the six data columns of the both block plus its three formula
                    ' columns.
                    xlSheet.Range("K4:S4").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenterAcrossSelection
                    xlSheet.Cells(4, 11).value2 = "Dissimilar Conductors in Both A & B"

                    xlSheet.Range("A4:IV4").Font.Bold = True

                    xlSheet.Application.WindowState = Excel.XlWindowState.xlMinimized

                    ' Row 5 holds the column headings and data starts at row 6; the heading order
                    ' matches the semicolon-separated fields of each row written to the text
                    ' files.
                    xlSheet.Cells(5, 1).value2 = "CondNoA"
                    xlSheet.Cells(5, 2).value2 = "Node I"
                    xlSheet.Cells(5, 3).value2 = "Node J"
                    xlSheet.Cells(5, 4).value2 = "CondValA"

                    xlSheet.Cells(5, 6).value2 = "CondNoB"
                    xlSheet.Cells(5, 7).value2 = "Node I"
                    xlSheet.Cells(5, 8).value2 = "Node J"
                    xlSheet.Cells(5, 9).value2 = "CondValB"

                    xlSheet.Cells(5, 11).value2 = "CondNoA"
                    xlSheet.Cells(5, 12).value2 = "CondNoB"
                    xlSheet.Cells(5, 13).value2 = "Node I"
                    xlSheet.Cells(5, 14).value2 = "Node J"
                    xlSheet.Cells(5, 15).value2 = "CondValA"
                    xlSheet.Cells(5, 16).value2 = "CondValB"
                    xlSheet.Cells(5, 17).value2 = "Delta"
                    xlSheet.Cells(5, 18).value2 = "% Delta"
                    xlSheet.Cells(5, 19).value2 = "Delta * %"

                    xlSheet.Range("A5:IV5").Font.Underline = True

                    ' Rows found only in A go to a temporary text file in the folder of
                    ' AdditionalFiles.ExcelOutputFile, are imported at A6, and the file is
                    ' deleted. Each row, CondNo;I;J;Value, splits on semicolons into columns A to
                    ' D.
                    If LineDelta > 0 Then
                        TextFile = fso.GetParentFolderName(AdditionalFiles.ExcelOutputFile) & "\" & SheetName & "_RadkA.txt"
                        XLTextFile = OpenStreamWriter(TextFile, True, True, True)

                        For i = 0 To LineDelta - 1
                            XLTextFile.WriteLine(LineOutArray1(i))
                        Next i

                        XLTextFile.Close()

                        ' The "TEXT;" prefix makes the connection a text-file import, and the
                        ' destination cell sets the top-left corner of the imported data.
                        xlQueryTable = xlSheet.QueryTables.Add("TEXT;" & TextFile, xlSheet.Cells(6, 1))

                        With xlQueryTable
                            .Name = "Data1"
                            .FieldNames = True
                            .RowNumbers = False
                            .FillAdjacentFormulas = False
                            .PreserveFormatting = True
                            .RefreshOnFileOpen = False
                            ' xlOverwriteCells writes into existing cells rather than inserting
                            ' new ones, so the headings and neighbouring blocks are not shifted.
                            .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                            .SavePassword = False
                            .SaveData = True
                            .AdjustColumnWidth = False
                            .RefreshPeriod = 0
                            .TextFilePromptOnRefresh = False
                            .TextFilePlatform = Excel.XlPlatform.xlWindows
                            .TextFileStartRow = 1
                            .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                            .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                            .TextFileConsecutiveDelimiter = False
                            .TextFileTabDelimiter = False
                            .TextFileSemicolonDelimiter = True
                            .TextFileCommaDelimiter = False
                            .TextFileSpaceDelimiter = False
                            ' BackgroundQuery False makes Refresh finish the import before
                            ' returning, so the query table can be deleted and the file killed
                            ' right after.
                            .Refresh(BackgroundQuery:=False)
                        End With
                        xlQueryTable = Nothing

                        ' Each import deletes its query table before the next one is added, so
                        ' QueryTables(1) is always the table just created; the imported cells stay
                        ' on the sheet.
                        xlSheet.QueryTables(1).Delete()

                        Kill(TextFile)

                    End If
                End If
                ' The B and both blocks write to xlSheet, so without a workbook the sub stops
                ' here.
                If IsNothing(XLBook) Then Exit Sub

                If OutputSubset > 0 Then
                    TextFile = fso.GetParentFolderName(AdditionalFiles.ExcelOutputFile.ToString) & "\" & SheetName & "_RadkB.txt"
                    XLTextFile = OpenStreamWriter(TextFile, True, True, True)

                    For i = 0 To OutputSubset - 1
                        XLTextFile.WriteLine(LineOutArray3(i))
                    Next i

                    XLTextFile.Close()

                    ' Rows found only in B land at F6, with column E left empty between the A and
                    ' B blocks.
                    xlQueryTable = xlSheet.QueryTables.Add("TEXT;" & TextFile, xlSheet.Cells(6, 6))

                    With xlQueryTable
                        .Name = "Data1"
                        .FieldNames = True
                        .RowNumbers = False
                        .FillAdjacentFormulas = False
                        .PreserveFormatting = True
                        .RefreshOnFileOpen = False
                        .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                        .SavePassword = False
                        .SaveData = True
                        .AdjustColumnWidth = False
                        .RefreshPeriod = 0
                        .TextFilePromptOnRefresh = False
                        .TextFilePlatform = Excel.XlPlatform.xlWindows
                        .TextFileStartRow = 1
                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                        .TextFileConsecutiveDelimiter = False
                        .TextFileTabDelimiter = False
                        .TextFileSemicolonDelimiter = True
                        .TextFileCommaDelimiter = False
                        .TextFileSpaceDelimiter = False
                        .Refresh(BackgroundQuery:=False)
                    End With
                    xlQueryTable = Nothing

                    xlSheet.QueryTables(1).Delete()

                    Kill(TextFile)

                End If

                ' StartColumn is the column where the "both" block begins: 11 is column K. It
                ' is a Byte and grows by 10 per full block (11, 21, 31, ...). A shift
                ' past 255 raises an overflow that lands in ErrHandler.
                StartColumn = 11

                ' Rows found in both files are imported in blocks of at most 65531 rows, each
                ' block placed ten columns to the right of the one before.
                If IPDelta > 0 Then
                    TextFile = fso.GetParentFolderName(AdditionalFiles.ExcelOutputFile.ToString) & "\" & SheetName & "_Both.txt"
                    XLTextFile = OpenStreamWriter(TextFile, True, True, True)

                    For i = 0 To IPDelta - 1
                        XLTextFile.WriteLine(OutputIPDelta(i))
                        ' 65531 data rows starting at row 6 end at row 65536, the last row of the
                        ' older sheet size. For example, at i = 65530, (i + 1) Mod 65531 = 0, so
                        ' rows 0 to 65530 form the first block, which is imported at once.
                        If (i + 1) Mod 65531 = 0 And i <> 0 Then
                            XLTextFile.Close()

                            ' Headings for the next block, 10 columns to the right, are written
                            ' before StartColumn shifts.
                            xlSheet.Cells(5, StartColumn + 10).value2 = "CondNoA"
                            xlSheet.Cells(5, StartColumn + 11).value2 = "CondNoB"
                            xlSheet.Cells(5, StartColumn + 12).value2 = "Node I"
                            xlSheet.Cells(5, StartColumn + 13).value2 = "Node J"
                            xlSheet.Cells(5, StartColumn + 14).value2 = "CondValA"
                            xlSheet.Cells(5, StartColumn + 15).value2 = "CondValB"
                            xlSheet.Cells(5, StartColumn + 16).value2 = "Delta"
                            xlSheet.Cells(5, StartColumn + 17).value2 = "% Delta"
                            xlSheet.Cells(5, StartColumn + 18).value2 = "Delta * %"

                            xlSheet.Range("A5:IV5").Font.Underline = True

                            ' R1C1 offsets count from the formula's own column. Data sits in
                            ' StartColumn to StartColumn+5 (CondNoA, CondNoB, Node I, Node J, CondValA,
                            ' CondValB). So at StartColumn+6, RC[-2] is CondValA and RC[-1] is
                            ' CondValB, and the next two formulas reach the same cells with
                            ' offsets one larger. They are written before the import, which fills
                            ' only the six data columns.
                            xlSheet.Cells(6, StartColumn + 6).formular1c1 = "=ABS(RC[-2]-RC[-1])"
                            xlSheet.Cells(6, StartColumn + 7).formular1c1 = "=100*ABS((RC[-3]-RC[-2])/RC[-3])"
                            xlSheet.Cells(6, StartColumn + 8).formular1c1 = "=100*ABS((RC[-4]-RC[-3])^2/RC[-4])"

                            xlQueryTable = xlSheet.QueryTables.Add("TEXT;" & TextFile, xlSheet.Cells(6, StartColumn))

                            With xlQueryTable
                                .Name = "Data1"
                                .FieldNames = True
                                .RowNumbers = False
                                .FillAdjacentFormulas = False
                                .PreserveFormatting = True
                                .RefreshOnFileOpen = False
                                .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                .SavePassword = False
                                .SaveData = True
                                .AdjustColumnWidth = False
                                .RefreshPeriod = 0
                                .TextFilePromptOnRefresh = False
                                .TextFilePlatform = Excel.XlPlatform.xlWindows
                                .TextFileStartRow = 1
                                .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = True
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .Refresh(BackgroundQuery:=False)
                            End With
                            xlQueryTable = Nothing

                            ' FillDown copies the row-6 formulas of the three formula columns down
                            ' to row 65536, the last row of a full block.
                            xlSheet.Range(xlSheet.Cells(6, StartColumn + 6).address & ":" & xlSheet.Cells(65536, StartColumn + 8).address).FillDown()

                            xlSheet.QueryTables(1).Delete()

                            Kill(TextFile)

                            ' The next block starts ten columns to the right: six data columns,
                            ' three formula columns and one blank column.
                            StartColumn = StartColumn + 10

                            ' The same file name is reused because the previous file was just
                            ' deleted.
                            TextFile = fso.GetParentFolderName(AdditionalFiles.ExcelOutputFile.ToString) & "\" & SheetName & "_Both.txt"
                            XLTextFile = OpenStreamWriter(TextFile, True, True, True)
                        End If
                    Next i
                    ' The last block, or the only one, is imported at the current StartColumn
                    ' after the loop ends.
                    XLTextFile.Close()

                    xlQueryTable = xlSheet.QueryTables.Add("TEXT;" & TextFile, xlSheet.Cells(6, StartColumn))

                    With xlQueryTable
                        .Name = "Data1"
                        .FieldNames = True
                        .RowNumbers = False
                        .FillAdjacentFormulas = False
                        .PreserveFormatting = True
                        .RefreshOnFileOpen = False
                        .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                        .SavePassword = False
                        .SaveData = True
                        .AdjustColumnWidth = False
                        .RefreshPeriod = 0
                        .TextFilePromptOnRefresh = False
                        .TextFilePlatform = Excel.XlPlatform.xlWindows
                        .TextFileStartRow = 1
                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                        .TextFileConsecutiveDelimiter = False
                        .TextFileTabDelimiter = False
                        .TextFileSemicolonDelimiter = True
                        .TextFileCommaDelimiter = False
                        .TextFileSpaceDelimiter = False
                        .Refresh(BackgroundQuery:=False)
                    End With
                    xlQueryTable = Nothing

                    xlSheet.QueryTables(1).Delete()

                    Kill(TextFile)

                    ' With a single block, the formulas go in Q, R and S and use A1 references to
                    ' O and P, the CondValA and CondValB columns. They are filled to row 6 +
                    ' IPDelta - 1; for example, IPDelta = 3 fills Q6:S8, and one row needs no
                    ' fill.
                    If IPDelta <= 65531 Then
                        xlSheet.Cells(6, 17).formula = "=ABS(O6-P6)"
                        xlSheet.Cells(6, 18).formula = "=100*ABS((O6-P6)/O6)"
                        xlSheet.Cells(6, 19).formula = "=100*ABS((O6-P6)^2/O6)"
                        If IPDelta > 1 Then
                            xlSheet.Range(xlSheet.Cells(6, 17).address & ":" & xlSheet.Cells(6 + IPDelta - 1, 19).address).FillDown()
                        End If
                    Else
                        ' With several blocks, the last block's formulas use R1C1 references so
                        ' they follow its StartColumn.
                        xlSheet.Cells(6, StartColumn + 6).formular1c1 = "=ABS(RC[-2]-RC[-1])"
                        xlSheet.Cells(6, StartColumn + 7).formular1c1 = "=100*ABS((RC[-3]-RC[-2])/RC[-3])"
                        xlSheet.Cells(6, StartColumn + 8).formular1c1 = "=100*ABS((RC[-4]-RC[-3])^2/RC[-4])"
                        ' The fill ends at row 4 + (IPDelta + 1) Mod 65531. For example, IPDelta =
                        ' 65541 gives 11 and row 15, which covers the ten rows 6 to 15 of the last
                        ' block; a result of 2 means one row, and then no fill is needed.
                        If (IPDelta + 1) Mod 65531 > 2 Then
                            xlSheet.Range(xlSheet.Cells(6, StartColumn + 6).address & ":" & xlSheet.Cells(4 + (IPDelta + 1) Mod 65531, StartColumn + 8).address).FillDown()
                        End If
                    End If

                End If

                ' The normal path leaves here so the handler code below runs only after an error.
                Exit Sub

' Shows the checkpoint text, SheetName and the error description, and writes the same text to
' LogStream when a log is open.
ErrHandler:
                MsgBox("Error in tarpRadkCompares.OutputRadkCompare" & vbCrLf & _
                        "Last known checkpoint was " & msg & vbCrLf & _
                        " on RadkCompare " & SheetName & _
                        vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
                If Not IsNothing(LogStream) Then
                    LogStream.WriteLine("Error in tarpRadkCompares.OutputRadkCompare" & vbCrLf & _
                            "Last known checkpoint was " & msg & vbCrLf & _
                            " on RadkCompare " & SheetName & _
                            vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
                End If
                ' ErrorEncountered is set only on this path; the normal path never touches it.
                ErrorEncountered = True
                If FormOutput Then
                    ' Progress is hidden only on the error path; after a normal run it stays
                    ' visible with its last value.
                    Progress.Visible = False
                End If
                Exit Sub

            End Sub
        End Class
    End Class
End Class
End Namespace
