' Rewrites each RADK manipulation's input file line by line into an output file, applying
' per-action rules (comment, delete, renumber, scale, sum, list, submodel strip, node
' substitution) to conductor lines whose nodes fall in the configured ranges. Matched conductors
' can also be copied to fixed-width text files or to CSV files that are then imported into Excel
' sheets. During the conductor section, each action records the original conductor numbers it
' matched in ConductorStack. The variables section replays that stack in the same order so G
' assignments and DA11MC calls get the matching changes, which needs the conductor data ahead of
' the variables. CloseRadkManipulationStreams closes whatever streams are open when the work stops
' early.
Option Explicit On

Namespace TARP
    Partial Public Class tarpSession
        Inherits System.Windows.Forms.Control

        ''' <summary>
        ''' XLBook is only needed by ListToExcel actions; without it those actions still write their
        ''' CSV rows, but nothing is imported. The progress block inside the read loop uses Progress
        ''' and Status whenever the next threshold is crossed, whatever FormOutput is, so callers
        ''' pass both. FormOutput only decides whether Progress is shown at the start and hidden on
        ''' the error path.
        ''' </summary>
        Public Sub CreateXLRadkManipulations(Optional ByRef XLBook As Microsoft.Office.Interop.Excel.Workbook = Nothing, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing)

            '********************************************************************************************
            'This procedure outputs the contents of the RadkManipulations collection
            '********************************************************************************************

            On Error GoTo ErrorHandler

            ' The FSO2 helper supplies the path and file operations used below: parent folder
            ' lookup, existence checks, file size, and the copy and delete calls of the backup
            ' swap.
            Dim FSO As New FSO2

            Dim InputStream As StreamReaderPlus
            Dim OutputStream As IO.StreamWriter
            Dim Checkpoint As String, LineContents As String, LineToPrint As String, MLine As String, Comment As String
            Dim TempLine As String
            ' EOLPos holds the reader's byte position after each line and FileSize the input
            ' length; together they give the fraction of the current file done for the progress
            ' bar.
            Dim EOLPos As Long, FileSize As Long
            ' ProgressPercent starts at 5 and only ever moves up in PercentIncrement steps of 5,
            ' so the bar shows whole multiples of five.
            Dim ProgressPercent As Byte, PercentIncrement As Byte

            ' Progress is hidden again only in the error handler; a successful run leaves it
            ' visible.
            If FormOutput Then Progress.Visible = True

            Dim RadkManipulationNo As Integer, ActionNo As Integer, MCounter As Integer
            Dim CONNODarray() As String
            Dim WriteCommentLine As Boolean
            ' RangesToReplace holds each action's parsed FromRange and CompanionRange its ToRange;
            ' both are indexed by action number, and slot 0 is never filled.
            Dim RangesToReplace() As NodeRange
            Dim CompanionRange() As NodeRange
            Dim CurrentValue As Single = 0.0
            ' CurrentConductorNumber is the next negative number a Renumber action hands out,
            ' moving down by one with each use.
            Dim CurrentConductorNumber() As Long
            Dim FromConductorNo As Long, ColumnEnd As Long
            Dim ConductorNumber As String, Assignment As String, NodeI As String, NodeJ As String, CondVal As String, CondComment As String
            ' Actions with the same Value share one writer here, so their lines go into a single
            ' file.
            Dim ListToFiles() As IO.StreamWriter
            Dim ExcelSheet() As Microsoft.Office.Interop.Excel.Worksheet
            ' ExcelSheetIndex maps an action to its column in ExcelLineArray; actions naming the
            ' same sheet share a column. ExcelSheetCount is declared outside the manipulation loop
            ' and is never reset, so column numbers keep counting across manipulations.
            Dim ExcelSheetIndex() As Byte
            Dim ExcelSheetCount As Byte = 0

            ' Checkpoint is also quoted by the error handler, so it always describes the last
            ' stage reached.
            Checkpoint = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Creating RadkManipulations"
            LogStream.WriteLine(Checkpoint)
            If tarpPreference.DebugTable Then MsgBox(Checkpoint)

            ' ExcelListLineFieldCount is the next row of ExcelLineArray for an action and starts
            ' at 2, because row 1 holds the header. ExcelListLineNumber starts at 1 and only tells
            ' the first block of rows apart from later side-by-side blocks.
            Dim ExcelListLineFieldCount() As Integer
            Dim ExcelListLineNumber() As Integer
            ' ConductorStack(action, k) keeps, in file order, the original numbers of the
            ' conductors an action matched. ConductorNumberReset(action) is the write position
            ' during the conductor section, and after each IF or ELSE it becomes the read position
            ' for the variables section.
            Dim ConductorStack(,) As Long
            Dim ConductorNumberReset() As Long
            ' SubstitutionStack(0, action, k) holds a node to replace and SubstitutionStack(1,
            ' action, k) its replacement, both read from an action's substitution file.
            Dim SubstitutionStack(,,) As String
            Dim ExcelLineArray(,) As String
            ' After ParseString, LinesToPassArray is compared with 4 to decide whether a conductor
            ' line's fields are processed by the actions.
            Dim LinesToPassArray As Integer
            ' SubstitutionCount runs across all substitution actions of one manipulation, so a
            ' second substitution file continues at the index where the first one stopped.
            Dim SubstitutionCount As Integer

            ' Each manipulation opens its own input, output and list files and resizes all
            ' per-action arrays, so nothing but ExcelSheetCount carries over to the next one.
            For RadkManipulationNo = 0 To (tarpRadkManipulations.Count - 1)

On Error GoTo ErrorHandler
                System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

                Checkpoint = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening TextStream"
                If tarpPreference.DebugGUI Then MsgBox(Checkpoint)
                ' Inside this block a leading dot refers to the current manipulation's settings:
                ' Action, Value, FromRange, ToRange, the file names and the column widths.
                With tarpRadkManipulations.Item(RadkManipulationNo)

                    ' Every per-action array is sized to the Action upper bound, and the setup and
                    ' matching loops start at index 1. ConductorStack starts with 50001 slots per
                    ' action, and SubstitutionStack starts with 1001 pairs per action.
                    ReDim RangesToReplace(.Action.GetUpperBound(0))
                    ReDim CompanionRange(.Action.GetUpperBound(0))
                    ReDim ListToFiles(.Action.GetUpperBound(0))
                    ReDim ExcelSheet(.Action.GetUpperBound(0))
                    ReDim ExcelSheetIndex(.Action.GetUpperBound(0))
                    ReDim ExcelListLineFieldCount(.Action.GetUpperBound(0))
                    ReDim ExcelListLineNumber(.Action.GetUpperBound(0))
                    ReDim ConductorStack(.Action.GetUpperBound(0), 50000)
                    ReDim ConductorNumberReset(.Action.GetUpperBound(0))
                    ReDim CurrentConductorNumber(.Action.GetUpperBound(0))
                    ReDim SubstitutionStack(1, .Action.GetUpperBound(0), 1000)
                    SubstitutionCount = 0
                    ' Setup per action: parse its node ranges, reset its counters, and prepare any
                    ' file, sheet or table the action needs before the input is read.
                    For ActionNo = 1 To .Action.GetUpperBound(0)
                        RangesToReplace(ActionNo) = New NodeRange
                        CompanionRange(ActionNo) = New NodeRange
                        ' StoreRange receives tarpGroups along with the range text; CheckRange
                        ' tests nodes against the stored range later.
                        RangesToReplace(ActionNo).StoreRange(.FromRange(ActionNo), tarpGroups)
                        CompanionRange(ActionNo).StoreRange(.ToRange(ActionNo), tarpGroups)
                        ExcelListLineFieldCount(ActionNo) = 2
                        ExcelListLineNumber(ActionNo) = 1
                        CurrentConductorNumber(ActionNo) = 0
                        ' Actions with an empty case need no setup; all of their work happens
                        ' while lines are read.
                        Select Case .Action(ActionNo)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Comment
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Delete
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToExcel
                                ' With no workbook only a message is shown; the CSV writer is
                                ' still opened below, so the rows are collected anyway.
                                If IsNothing(XLBook) Then
                                    MsgBox("No Excel Instance defined for RadkManipulation " & .SheetName)
                                Else
                                    ' When no sheet has the requested name the loop runs out and
                                    ' MCounter ends at Count + 1; with 3 sheets that is 4, which
                                    ' triggers adding and naming a new sheet.
                                    For MCounter = 1 To XLBook.Worksheets.Count
                                        If XLBook.Worksheets(MCounter).name = .Value(ActionNo) Then Exit For
                                    Next MCounter
                                    If MCounter = XLBook.Worksheets.Count + 1 Then
                                        ExcelSheet(ActionNo) = CType(XLBook.Worksheets.Add(), Microsoft.Office.Interop.Excel.Worksheet)
                                        ExcelSheet(ActionNo).Name = .Value(ActionNo)
                                    End If
                                End If
                                ' An earlier action with the same Value reuses that action's
                                ' writer and column. When none is found the loop ends with
                                ' MCounter = ActionNo, which opens a new one.
                                For MCounter = 1 To ActionNo - 1
                                    If .Value(MCounter) = .Value(ActionNo) Then
                                        ListToFiles(ActionNo) = ListToFiles(MCounter)
                                        ExcelSheetIndex(ActionNo) = ExcelSheetIndex(MCounter)
                                        Exit For
                                    End If
                                Next MCounter
                                If MCounter = ActionNo Then
                                    ' The CSV is created in the input file's folder and named
                                    ' after the sheet, so a Value of Hot gives Hot.csv beside the
                                    ' input RADK file; the import step below rebuilds the same
                                    ' path.
                                    ListToFiles(ActionNo) = OpenStreamWriter(FSO.GetParentFolderName(.InputRadkFile) & "\" & .Value(ActionNo) & ".csv", True, True, True)
                                    ' The new sheet takes the next free column of ExcelLineArray.
                                    ExcelSheetIndex(ActionNo) = ExcelSheetCount
                                    ExcelSheetCount += CByte(1)
                                End If
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToFile
                                ' For ListToFile, Value is used directly as the file path, and a
                                ' repeated path reuses the writer already opened for it.
                                For MCounter = 1 To ActionNo - 1
                                    If .Value(MCounter) = .Value(ActionNo) Then
                                        ListToFiles(ActionNo) = ListToFiles(MCounter)
                                        Exit For
                                    End If
                                Next MCounter
                                If MCounter = ActionNo Then ListToFiles(ActionNo) = OpenStreamWriter(.Value(ActionNo), True, True, True)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.RemoveSubmodel
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Renumber
                                ' A non-integer starting value falls back to 1.
                                ConductorNumber = .Value(ActionNo)
                                If IsInteger(ConductorNumber) Then
                                    CurrentConductorNumber(ActionNo) = CLng(ConductorNumber)
                                Else
                                    CurrentConductorNumber(ActionNo) = 1
                                End If
                                'Adjust for conductor numbers which are already negative
                                If CurrentConductorNumber(ActionNo) > 0 Then CurrentConductorNumber(ActionNo) = -CurrentConductorNumber(ActionNo)
                            ' Scale needs no setup; its factor is read from Value each time it is
                            ' applied.
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Scale
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Sum
                                ' Value doubles as the running total, so it is reset to "0." here,
                                ' and at the end it is printed as the sum.
                                .Value(ActionNo) = "0."
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.SubstituteNodeNumber
                                ' Each line of the substitution file is split at its first comma,
                                ' so "101,201" stores "101" to be replaced by "201". A line with
                                ' no comma makes Substring throw, which jumps to the error
                                ' handler.
                                InputStream = New StreamReaderPlus(.Value(ActionNo))
                                Do Until InputStream.EndOfStream
                                    LineContents = InputStream.ReadLine
                                    SubstitutionStack(0, ActionNo, SubstitutionCount) = LineContents.Substring(0, LineContents.IndexOf(","))
                                    SubstitutionStack(1, ActionNo, SubstitutionCount) = LineContents.Substring(LineContents.IndexOf(",") + 1)
                                    SubstitutionCount += 1
                                    ' When the next index passes the third dimension's end, the
                                    ' stack grows by 250 more pairs.
                                    If SubstitutionStack.GetUpperBound(2) < SubstitutionCount Then ReDim Preserve SubstitutionStack(1, SubstitutionStack.GetUpperBound(1), SubstitutionCount + 250)
                                Loop
                                InputStream.Close()
                                ' Trimming to the exact count makes the scan loops over
                                ' GetUpperBound(2) stop at the last stored pair.
                                ReDim Preserve SubstitutionStack(1, SubstitutionStack.GetUpperBound(1), SubstitutionCount - 1)

                        End Select
                    Next ActionNo

                    ' ExcelLineArray has rows 0 to 65536 for each sheet column. Row 0 stays empty,
                    ' row 1 is the header and rows 2 to 65536 take data, which gives 65535
                    ' conductors per block.
                    If ExcelSheetCount > 0 Then
                        'Setup the string array to hold the lines needing to be written to the excel sheets
                        ReDim ExcelLineArray(65536, ExcelSheetCount - 1)
                        For MCounter = 0 To ExcelSheetCount - 1
                            ExcelLineArray(1, MCounter) = "CondNo,Node I,Node J,CondVal"
                        Next
                    End If

                    ' If the input cannot be opened and the name has no backslash, the same name
                    ' is tried in the session file's folder.
                    InputStream = OpenStreamReader(.InputRadkFile, True, True, True)
                    Dim tempFile As String = .InputRadkFile
                    If IsNothing(InputStream) Then
                        If Not (.InputRadkFile Like "*\*") And SessionFilename <> "" Then
                            If FSO.FileExists(FSO.GetParentFolderName(SessionFilename) & "\" & .InputRadkFile) Then
                                InputStream = OpenStreamReader(FSO.GetParentFolderName(SessionFilename) & "\" & .InputRadkFile, True, True, True)
                                tempFile = FSO.GetParentFolderName(SessionFilename) & "\" & .InputRadkFile
                            End If
                        End If
                        ' Failing to open the input ends the whole call after closing what is
                        ' open, so later manipulations are not processed.
                        If IsNothing(InputStream) Then
                            MsgBox("Error creating TextStream for reading Input Radk File:" & vbCrLf & .InputRadkFile)
                            CloseRadkManipulationStreams(InputStream, OutputStream, ListToFiles)
                            Exit Sub
                        End If
                    End If

                    EOLPos = 0
                    ProgressPercent = 5
                    ' The size is taken from the stream's own file name, so it is correct even
                    ' when the session-folder fallback was used.
                    FileSize = FSO.GetFile(InputStream.Filename).Size
                    PercentIncrement = 5

                    Dim tempFile2 As String
                    ' When input and output are the same file, output goes to the name plus "bak"
                    ' (model.radk becomes model.radkbak), and the swap after reading puts it in
                    ' place.
                    If .InputRadkFile = .OutputRadkFile Then
                        OutputStream = OpenStreamWriter(.OutputRadkFile & "bak", True, True, True)
                        tempFile2 = .OutputRadkFile & "bak"
                    Else
                        OutputStream = OpenStreamWriter(.OutputRadkFile, True, True, True)
                        tempFile2 = .OutputRadkFile
                    End If
                    ' If the output cannot be opened, the session folder is tried for a bare
                    ' output name, but only when the input file exists in that folder.
                    If IsNothing(OutputStream) Then
                        If Not (.OutputRadkFile Like "*\*") And SessionFilename <> "" Then
                            If FSO.FileExists(FSO.GetParentFolderName(SessionFilename) & "\" & .InputRadkFile) Then
                                If .InputRadkFile = .OutputRadkFile Then
                                    OutputStream = OpenStreamWriter(FSO.GetParentFolderName(SessionFilename) & "\" & .OutputRadkFile & "bak", True, True, True)
                                    tempFile2 = FSO.GetParentFolderName(SessionFilename) & "\" & .OutputRadkFile & "bak"
                                Else
                                    OutputStream = OpenStreamWriter(FSO.GetParentFolderName(SessionFilename) & "\" & .OutputRadkFile, True, True, True)
                                    tempFile2 = FSO.GetParentFolderName(SessionFilename) & "\" & .OutputRadkFile
                                End If
                            End If
                        End If
                        ' As with the input, a writer that still cannot be opened ends the whole
                        ' call after its streams are closed.
                        If IsNothing(OutputStream) Then
                            MsgBox("Error creating TextStream for writing to Output Radk File:" & vbCrLf & .OutputRadkFile)
                            CloseRadkManipulationStreams(InputStream, OutputStream, ListToFiles)
                            Exit Sub
                        End If
                    End If

                    ' The output opens with a comment block listing each action, for example "C
                    ' SCALE BY 2 for all conductors where Node I/J is in range: * and Node J/I is
                    ' in range: *".
                    OutputStream.WriteLine("C TARP RadkManipulation performed the following actions:")
                    For ActionNo = 1 To .Action.GetUpperBound(0)
                        Select Case .Action(ActionNo)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Comment
                                TempLine = "C    COMMENT "
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Delete
                                TempLine = "C    DELETE "
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToExcel
                                TempLine = "C    LIST TO EXCEL SHEET " & .Value(ActionNo)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToFile
                                TempLine = "C    LIST TO FILE " & .Value(ActionNo)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.RemoveSubmodel
                                TempLine = "C    REMOVE SUBMODEL "
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Renumber
                                TempLine = "C    RENUMBER STARTING WITH " & .Value(ActionNo)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Scale
                                TempLine = "C    SCALE BY " & .Value(ActionNo)
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Sum
                                TempLine = "C    SUM "
                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.SubstituteNodeNumber
                                TempLine = "C    SUBSTITUTE NODE NUMBER BASED ON FILE " & .Value(ActionNo)
                        End Select
                        ' Both ranges are appended for every action, including those whose range
                        ' is "*".
                        TempLine = TempLine & " for all conductors where Node I/J is in range: " & .FromRange(ActionNo)
                        TempLine = TempLine & " and Node J/I is in range: " & .ToRange(ActionNo)
                        OutputStream.WriteLine(TempLine)
                    Next ActionNo
                    OutputStream.WriteLine("C")

                    ' InConductorData starts True, so conductor lines that appear before any
                    ' HEADER line are still processed as conductor data.
                    Dim InConductorData As Boolean = True
                    Dim PrintNodeHeader As Boolean, PrintVarHeader As Boolean, PrintArrayHeader As Boolean
                    Dim acrossbool As Boolean
                    Dim SumValue As Single
                    ' Each pass reads one line, works out what to print for it, and writes that
                    ' unless it is blank; the section flags set by HEADER lines carry over from
                    ' line to line.
                    Do
                        LineContents = InputStream.ReadLine
                        ' LineToPrint starts as the raw line, so lines starting with C and lines
                        ' no branch recognises pass through unchanged.
                        LineToPrint = LineContents
                        If IsNothing(LineContents) Then Exit Do
                        ' The bytes the reader has taken from the file, whatever its line ends.
                        ' This count only feeds the progress estimate.
                        EOLPos = InputStream.BaseStream.Position

                        'Determine if we are dealing with a new section
                        If LineContents Like "C*" Then
                        ElseIf LineContents Like "HEADER**" Then
                            ' A HEADER line switches sections by text found anywhere in it,
                            ' upper-cased first. Exactly one of the four flags is left set, and a
                            ' HEADER line that matches none leaves the flags as they were.
                            If LineContents.ToUpper Like "*NODE DATA*" Then
                                PrintNodeHeader = True
                                InConductorData = False
                                PrintVarHeader = False
                                PrintArrayHeader = False
                                ' Commenting the header prefixes "C", which turns it into a
                                ' comment line in the output.
                                If tarpRadkManipulations.Item(RadkManipulationNo).CommentNodeHeader Then LineToPrint = "C" & LineContents
                            ElseIf LineContents.ToUpper Like "*CONDUCTOR DATA*" Then
                                PrintNodeHeader = False
                                InConductorData = True
                                PrintVarHeader = False
                                PrintArrayHeader = False
                                If tarpRadkManipulations.Item(RadkManipulationNo).CommentCondHeader Then LineToPrint = "C" & LineContents
                            ElseIf LineContents.ToUpper Like "*VARIABLES*" Then
                                PrintNodeHeader = False
                                InConductorData = False
                                PrintVarHeader = True
                                PrintArrayHeader = False
                                ' A blank LineToPrint is dropped by the write test after the
                                ' branches, so the header is removed from the output.
                                If tarpRadkManipulations.Item(RadkManipulationNo).OutputOnlyConductorData Then LineToPrint = ""
                            ElseIf LineContents.ToUpper Like "*ARRAY DATA*" Then
                                PrintNodeHeader = False
                                InConductorData = False
                                PrintVarHeader = False
                                PrintArrayHeader = True
                                If tarpRadkManipulations.Item(RadkManipulationNo).OutputOnlyConductorData Then LineToPrint = ""
                            End If
                        ElseIf PrintNodeHeader And tarpRadkManipulations.Item(RadkManipulationNo).CommentNodeHeader Then
                            ' Every line of the node section is commented out along with its
                            ' header.
                            LineToPrint = "C" & LineContents
                        ElseIf PrintArrayHeader And tarpRadkManipulations.Item(RadkManipulationNo).OutputOnlyConductorData Then
                            ' Array data is dropped when only conductor data is wanted.
                            LineToPrint = ""
                        ElseIf PrintVarHeader Then
                            LineToPrint = LineContents
                            ' With OutputOnlyConductorData every variables line is dropped, so
                            ' none of the replay below takes place.
                            If tarpRadkManipulations.Item(RadkManipulationNo).OutputOnlyConductorData Then
                                LineToPrint = ""
                            Else
                                'Adjust the Variable statements: each IF/ELSE branch restarts the conductor stack and numbering
                                If LineContents Like "[M ]*IF*NSOL*" Then
                                    ' Read positions go back to 0, so the replay restarts from the
                                    ' first conductor each action recorded.
                                    For MCounter = 0 To ConductorStack.GetUpperBound(0)
                                        ConductorNumberReset(MCounter) = 0
                                    Next MCounter
                                    ' This runs over every action, from index 0, and restores its
                                    ' counter to the negated starting value, or -1 for a non-integer
                                    ' value. Each IF and ELSE branch therefore hands out the same
                                    ' numbers in the same order.
                                    For ActionNo = 0 To .Action.GetUpperBound(0)
                                        If .Value.GetUpperBound(0) > 0 Then
                                            'Make sure that the Radk Manipulations in this set are set at a negative conductor number
                                            ConductorNumber = .Value(ActionNo)
                                            If IsInteger(ConductorNumber) Then
                                                CurrentConductorNumber(ActionNo) = CLng(ConductorNumber)
                                            Else
                                                CurrentConductorNumber(ActionNo) = 1
                                            End If
                                            If CurrentConductorNumber(ActionNo) > 0 Then CurrentConductorNumber(ActionNo) = -CurrentConductorNumber(ActionNo)
                                        End If
                                    Next ActionNo
                                    ' The IF line is rewritten as "M", ten spaces and the trimmed
                                    ' text.
                                    LineToPrint = "M" & Space(10) & LineContents.Trim
                                ElseIf LineContents Like "[M ]* G*=*" Then
                                    ' A leading "M" marker is removed before trimming, so "M G12 =
                                    ' 3.0" and " G12 = 3.0" parse the same way.
                                    If LineContents.Substring(0, 1).ToUpper = "M" Then LineContents = LineContents.Substring(1)
                                    LineContents = LineContents.Trim
                                    ' This takes everything between the "G" and "=", trimmed.
                                    ' For "G123 = X", IndexOf("=") is 5 and Substring(1, 4) gives
                                    ' "123 ", trimmed to "123". Assignment keeps the "="
                                    ' and everything after it.
                                    ConductorNumber = LineContents.Substring(1, LineContents.IndexOf("=") - 1).Trim
                                    Assignment = LineContents.Substring(LineContents.IndexOf("=")).Trim
                                    ' A bad number only shows a message; the CLng below then
                                    ' throws and the error handler takes over.
                                    If Not IsInteger(ConductorNumber) Then
                                        MsgBox("Illegal value found for conductor number: " & ConductorNumber)
                                    End If
                                    'Strip off the actual conductor number if it is set to a positive number
                                    FromConductorNo = -CLng(ConductorNumber)
                                    ' ConductorNumber gets its "G" back here, so when no action
                                    ' renames it the line is rebuilt with its original name.
                                    ConductorNumber = "G" & ConductorNumber
                                    ' LineToPrint is cleared so it can collect only a "C" prefix;
                                    ' the line itself is built after all actions are checked.
                                    LineToPrint = ""
                                    For ActionNo = 1 To .Action.GetUpperBound(0)
                                        WriteCommentLine = False
                                        ' Conductor lines begin with "-", so the stack holds
                                        ' negative numbers; G123 becomes -123 and matches a stored
                                        ' -123. The match is checked only against the next unread
                                        ' entry, so assignments must come in the same order as the
                                        ' conductors were recorded.
                                        If FromConductorNo = ConductorStack(ActionNo, CInt(ConductorNumberReset(ActionNo))) Then
                                            WriteCommentLine = True
                                            ConductorNumberReset(ActionNo) += 1
                                        End If
                                        If WriteCommentLine Then
                                            Select Case .Action(ActionNo)
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Comment
                                                    ' The "C" goes in front of the rebuilt line,
                                                    ' producing "CM" followed by the assignment.
                                                    LineToPrint = "C"
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Delete
                                                    ' Emptying LineContents stops the rebuild below, so
                                                    ' the assignment is removed from the output.
                                                    LineContents = ""
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Renumber
                                                    ' With CurrentConductorNumber at -500, ToString
                                                    ' gives "-500" and Mid replaces the minus sign with
                                                    ' "G", giving "G500"; the counter then moves to
                                                    ' -501. This matches the number the conductor line
                                                    ' received in the conductor section.
                                                    ConductorNumber = CurrentConductorNumber(ActionNo).ToString
                                                    Mid(ConductorNumber, 1, 1) = "G"
                                                    CurrentConductorNumber(ActionNo) -= 1
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Scale
                                                    ' The factor is appended to the expression: "= 2.5"
                                                    ' with a factor of 3 becomes "= 2.5 * 3".
                                                    Assignment = Assignment & " * " & .Value(ActionNo)

                                            End Select

                                        End If
                                    Next ActionNo
                                    ' The line is rebuilt as "M", twelve spaces, the conductor
                                    ' name and the assignment, after any "C" prefix.
                                    If LineContents <> "" Then LineToPrint = LineToPrint & "M" & Space(12) & ConductorNumber & Assignment
                                ElseIf LineContents Like "[M ]*ELSE*" Then
                                    ' ELSE resets the read positions and the Renumber counters
                                    ' just as IF does, so the ELSE branch replays the same
                                    ' conductors and numbers.
                                    For MCounter = 0 To ConductorStack.GetUpperBound(0)
                                        ConductorNumberReset(MCounter) = 0
                                    Next MCounter
                                    'Make sure that the Radk Manipulations in this set are set at a negative conductor number
                                    For ActionNo = 0 To .Action.GetUpperBound(0)
                                        If .Value.GetUpperBound(0) > 0 Then
                                            ConductorNumber = .Value(ActionNo)
                                            If IsInteger(ConductorNumber) Then
                                                CurrentConductorNumber(ActionNo) = CLng(ConductorNumber)
                                            Else
                                                CurrentConductorNumber(ActionNo) = 1
                                            End If
                                            If CurrentConductorNumber(ActionNo) > 0 Then CurrentConductorNumber(ActionNo) = -CurrentConductorNumber(ActionNo)
                                        End If
                                    Next ActionNo
                                    LineToPrint = "M" & Space(10) & "ELSE"
                                ElseIf LineContents Like "[M ]*CALL DA11MC(*" Then
                                    ' After the "M" marker is stripped, continuation lines are
                                    ' appended until the text ends in ")". The first six
                                    ' characters of each continuation line are skipped before it
                                    ' is trimmed and joined.
                                    If LineContents.Substring(0, 1).ToUpper = "M" Then LineContents = LineContents.Substring(1)
                                    LineContents = LineContents.Trim
                                    Do While LineContents.Substring(LineContents.Length - 1, 1) <> ")"
                                        TempLine = InputStream.ReadLine
                                        ' If the file ends first, a message is shown and the text
                                        ' gathered so far is parsed.
                                        If IsNothing(TempLine) Then
                                            MsgBox("Partial DA11MC line found, but it is not completed.." & vbCrLf & LineContents)
                                            Exit Do
                                        Else
                                            LineContents &= TempLine.Substring(6).Trim
                                        End If
                                    Loop
                                    acrossbool = True
                                    ' Fields 1 to 4 are node I, node J, the conductor value and
                                    ' the fourth argument, and field 5 is the conductor name with
                                    ' the closing bracket.
                                    CONNODarray = ParseString(LineContents, ",", LinesToPassArray, acrossbool)
                                    NodeI = CONNODarray(1)
                                    NodeJ = CONNODarray(2)
                                    CondVal = CONNODarray(3)
                                    CondComment = CONNODarray(4)
                                    ' The last two characters are dropped, so a field of "G123 )"
                                    ' becomes "G123"; Substring(1) then skips the G.
                                    ConductorNumber = CONNODarray(5).Substring(0, CONNODarray(5).Length - 2)
                                    If Not IsInteger(ConductorNumber.Substring(1)) Then
                                        MsgBox("Illegal value found for conductor number: " & ConductorNumber)
                                    End If
                                    'Strip off the actual conductor number if it is set to a positive number
                                    FromConductorNo = -CLng(ConductorNumber.Substring(1))
                                    LineToPrint = ""
                                    For ActionNo = 1 To .Action.GetUpperBound(0)
                                        WriteCommentLine = False
                                        ' The same in-order match as for G assignments, here also
                                        ' growing the stack by 10000 slots when the read position
                                        ' nears its end.
                                        If FromConductorNo = ConductorStack(ActionNo, CInt(ConductorNumberReset(ActionNo))) Then
                                            WriteCommentLine = True
                                            ConductorNumberReset(ActionNo) += 1
                                            If ConductorNumberReset(ActionNo) > ConductorStack.GetUpperBound(1) - 10 Then
                                                ReDim Preserve ConductorStack(.Action.GetUpperBound(0), CInt(ConductorNumberReset(ActionNo) + 10000))
                                            End If
                                        End If
                                        If WriteCommentLine Then
                                            Select Case .Action(ActionNo)
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Comment
                                                    LineToPrint = "C"
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Delete
                                                    LineContents = ""
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Renumber
                                                    ConductorNumber = CurrentConductorNumber(ActionNo).ToString
                                                    Mid(ConductorNumber, 1, 1) = "G"
                                                    CurrentConductorNumber(ActionNo) -= 1
                                                Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Scale
                                                    ' For DA11MC the factor is applied to the fourth
                                                    ' argument, not to the conductor value.
                                                    CondComment = CondComment & " * " & .Value(ActionNo)
                                            End Select
                                        End If
                                    Next ActionNo
                                    If LineContents <> "" Then
                                        ' The call is rebuilt piece by piece. A piece is added
                                        ' only if the line stays under 73 characters; otherwise
                                        ' the current line is written and a continuation line is
                                        ' started with "M    1" and padding.
                                        LineToPrint = LineToPrint & "M" & Space(12) & CONNODarray(0) & "," & NodeI & ", "
                                        If Len(LineToPrint & NodeJ & ", ") < 73 Then
                                            LineToPrint = LineToPrint & NodeJ & ", "
                                        Else
                                            OutputStream.WriteLine(LineToPrint)
                                            ' A line that started with "C" keeps its continuation
                                            ' lines commented by starting them with "CM".
                                            If LineToPrint.StartsWith("C") Then
                                                LineToPrint = "CM    1                  " & NodeJ & ", "
                                            Else
                                                LineToPrint = "M    1                  " & NodeJ & ", "
                                            End If
                                        End If
                                        If Len(LineToPrint & CondVal & ", ") < 73 Then
                                            LineToPrint = LineToPrint & CondVal & ", "
                                        Else
                                            OutputStream.WriteLine(LineToPrint)
                                            If LineToPrint.StartsWith("C") Then
                                                LineToPrint = "CM    1                  " & CondVal & ", "
                                            Else
                                                LineToPrint = "M    1                  " & CondVal & ", "
                                            End If
                                        End If
                                        If Len(LineToPrint & CondComment & ", ") < 73 Then
                                            LineToPrint = LineToPrint & CondComment & ", "
                                        Else
                                            OutputStream.WriteLine(LineToPrint)
                                            If LineToPrint.StartsWith("C") Then
                                                LineToPrint = "CM    1                  " & CondComment & ", "
                                            Else
                                                LineToPrint = "M    1                  " & CondComment & ", "
                                            End If
                                        End If
                                        ' The closing name and bracket follow the same wrapping
                                        ' rule, so the call can end on a continuation line.
                                        If Len(LineToPrint & ConductorNumber & " )") < 73 Then
                                            LineToPrint = LineToPrint & ConductorNumber & " )"
                                        Else
                                            OutputStream.WriteLine(LineToPrint)
                                            If LineToPrint.StartsWith("C") Then
                                                LineToPrint = "CM    1                  " & ConductorNumber & " )"
                                            Else
                                                LineToPrint = "M    1                  " & ConductorNumber & " )"
                                            End If

                                        End If
                                    End If
                                ElseIf LineContents Like "[M ]*ENDIF*" Then
                                    ' ENDIF is normalised like IF and ELSE; it does not touch the
                                    ' read positions.
                                    LineToPrint = "M" & Space(10) & "ENDIF"
                                End If
                            End If
                        ElseIf InConductorData And (LineContents.Trim Like "[-]*") And (SubstringCount(LineContents, ",") >= 3) Then
                            'Check all conductor lines to see if conductor data needs to be removed, changed, and so forth
                            Comment = ""
                            ' This branch sees only lines in the conductor section whose trimmed
                            ' text starts with "-" and has at least three commas. Anything after
                            ' "$" is a user comment, kept apart and added back after the rebuilt
                            ' line.
                            If LineContents Like "*$*" Then
                                'Strip off user comment
                                Comment = LineContents.Substring(LineContents.IndexOf("$") + 1).Trim
                                LineContents = LineContents.Substring(0, LineContents.IndexOf("$")).Trim
                            End If
                            ' All spaces are removed so the fields parse cleanly; column layout is
                            ' restored from the configured widths when the line is rebuilt.
                            LineContents = LineContents.Replace(" ", "")
                            acrossbool = True
                            CONNODarray = ParseString(LineContents, ",", LinesToPassArray, acrossbool)

                            'Check to see if full line being processed or user Comment only line
                            LineToPrint = ""
                            MLine = ""
                            ' Only a line that parses to 4 is run through the actions; any other
                            ' line is rebuilt from its fields unchanged.
                            If LinesToPassArray = 4 Then
                                ' Actions are tried in order. Comment and Delete leave the loop
                                ' once they match, so later actions never see that conductor,
                                ' while the other actions let later ones apply too.
                                For ActionNo = 1 To .Action.GetUpperBound(0)
                                    WriteCommentLine = False
                                    ' With both ranges "*" every conductor matches. With one range
                                    ' "*" it is enough for either node to be in the other range.
                                    ' With both set, one node must be in each range, in either
                                    ' direction.
                                    If .FromRange(ActionNo) = "*" And .ToRange(ActionNo) = "*" Then
                                        WriteCommentLine = True
                                    ElseIf .FromRange(ActionNo) = "*" And .ToRange(ActionNo) <> "*" Then
                                        If CompanionRange(ActionNo).CheckRange(CONNODarray(1), True) Then WriteCommentLine = True
                                        If Not WriteCommentLine AndAlso CompanionRange(ActionNo).CheckRange(CONNODarray(2), True) Then WriteCommentLine = True
                                    ElseIf .FromRange(ActionNo) <> "*" And .ToRange(ActionNo) = "*" Then
                                        If RangesToReplace(ActionNo).CheckRange(CONNODarray(1), True) Then WriteCommentLine = True
                                        If Not WriteCommentLine AndAlso RangesToReplace(ActionNo).CheckRange(CONNODarray(2), True) Then WriteCommentLine = True
                                    Else
                                        If RangesToReplace(ActionNo).CheckRange(CONNODarray(1), True) And CompanionRange(ActionNo).CheckRange(CONNODarray(2), True) Then WriteCommentLine = True
                                        If Not WriteCommentLine AndAlso RangesToReplace(ActionNo).CheckRange(CONNODarray(2), True) And CompanionRange(ActionNo).CheckRange(CONNODarray(1), True) Then WriteCommentLine = True
                                    End If
                                    If WriteCommentLine Then
                                        ' The stack gets 10000 more slots before it comes within
                                        ' 10 of its end.
                                        If ConductorNumberReset(ActionNo) > ConductorStack.GetUpperBound(1) - 10 Then
                                            ReDim Preserve ConductorStack(.Action.GetUpperBound(0), CInt(ConductorNumberReset(ActionNo) + 10000))
                                        End If
                                        Select Case .Action(ActionNo)
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Comment
                                                ' Every conductor this action matched is recorded,
                                                ' so the variables section can comment out its G
                                                ' assignment or DA11MC call as well.
                                                ConductorStack(ActionNo, CInt(ConductorNumberReset(ActionNo))) = CLng(CONNODarray(0))
                                                ConductorNumberReset(ActionNo) += 1
                                                ' The "C" is added in front of the rebuilt line,
                                                ' which comments out the conductor.
                                                LineToPrint = "C"
                                                Exit For
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Delete
                                                ConductorStack(ActionNo, CInt(ConductorNumberReset(ActionNo))) = CLng(CONNODarray(0))
                                                ConductorNumberReset(ActionNo) += 1
                                                ' An empty LineContents makes the rebuild below
                                                ' produce nothing, so the conductor is dropped.
                                                LineContents = ""
                                                Exit For
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToExcel
                                                'The output lines are held in a string array[65536] that is written to
                                                'Excel later because excel slows down as the number of cells containing
                                                'a value increases.
                                                If Not IsNothing(XLBook) Then
                                                    ' Once a block's rows are full, the row counter goes
                                                    ' back to 2 and a new block starts. Its rows
                                                    ' continue the existing CSV rows after an empty
                                                    ' column, and the header gets a matching second set
                                                    ' of titles.
                                                    If ExcelListLineFieldCount(ActionNo) = 65537 Then
                                                        ExcelListLineFieldCount(ActionNo) = 2
                                                        ExcelListLineNumber(ActionNo) += 5
                                                        ExcelLineArray(1, ExcelSheetIndex(ActionNo)) = ExcelLineArray(1, ExcelSheetIndex(ActionNo)) & ",,CondNo,Node I,Node J,CondVal"
                                                    End If
                                                    ' The first block sets each row; later blocks append
                                                    ' ",," and the four fields to the row that already
                                                    ' exists there.
                                                    If ExcelListLineNumber(ActionNo) = 1 Then
                                                        ' LineContents is only used as scratch here; being
                                                        ' non-empty, it still lets the conductor reach the
                                                        ' output.
                                                        LineContents = CONNODarray(0) & "," & CONNODarray(1) & "," & CONNODarray(2) & "," & CONNODarray(3)
                                                        ExcelLineArray(ExcelListLineFieldCount(ActionNo), ExcelSheetIndex(ActionNo)) = LineContents
                                                    Else
                                                        'If multiple occurances, need to give room for a placeholder for the Excel Sheet Headers
                                                        LineContents = ExcelLineArray(ExcelListLineFieldCount(ActionNo), ExcelSheetIndex(ActionNo)) & ",," & CONNODarray(0) & "," & CONNODarray(1) & "," & CONNODarray(2) & "," & CONNODarray(3)
                                                        ExcelLineArray(ExcelListLineFieldCount(ActionNo), ExcelSheetIndex(ActionNo)) = LineContents
                                                    End If
                                                    'This value is incremented in order to keep track of the next line of the sheet to be printed
                                                    ExcelListLineFieldCount(ActionNo) += 1
                                                End If
                                            ' The line is laid out in fixed columns. With
                                            ' CondNoWidth 6 and NodeIWidth 6, "-12" gets two
                                            ' leading spaces, giving "  -12,", and then "101" is
                                            ' padded so its comma lands at the twelfth character:
                                            ' "  -12,  101,". A field longer than its column gets
                                            ' no padding and pushes later columns right.
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToFile
                                                LineContents = ""
                                                ColumnEnd = .CondNoWidth - 1
                                                If CONNODarray(0).ToString.Length <= ColumnEnd Then
                                                    LineContents &= Space(CInt(ColumnEnd - CONNODarray(0).ToString.Length))
                                                End If
                                                LineContents = LineContents & CONNODarray(0).ToString & ","
                                                ColumnEnd = ColumnEnd + .NodeIWidth
                                                If CONNODarray(1).ToString.Length + LineContents.Length <= ColumnEnd Then
                                                    LineContents &= Space(CInt(ColumnEnd - CONNODarray(1).ToString.Length - LineContents.Length))
                                                End If
                                                LineContents = LineContents & CONNODarray(1) & ","
                                                ColumnEnd = ColumnEnd + .NodeJWidth
                                                If CONNODarray(2).ToString.Length + LineContents.Length <= ColumnEnd Then
                                                    LineContents &= Space(CInt(ColumnEnd - CONNODarray(2).ToString.Length - LineContents.Length))
                                                End If
                                                LineContents = LineContents & CONNODarray(2) & ","
                                                LineContents = LineContents & " " & CONNODarray(3)
                                                ColumnEnd = ColumnEnd + .CondValWidth
                                                ' A user comment is padded out to the end of the
                                                ' value column and added after "$ ".
                                                If Comment.Trim <> "" Then
                                                    If LineContents.Length <= ColumnEnd Then
                                                        LineContents &= Space(CInt(ColumnEnd - LineContents.Length))
                                                    End If
                                                    LineContents = LineContents & "$ " & Comment.Trim
                                                End If
                                                ' A writer shared with another action receives the
                                                ' lines from both.
                                                ListToFiles(ActionNo).WriteLine(LineContents)
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.RemoveSubmodel
                                                ' Everything up to and including the first "." is
                                                ' removed from each node, so "SUB.101" becomes
                                                ' "101".
                                                If CONNODarray(1) Like "*[.]*" Then CONNODarray(1) = CONNODarray(1).Substring(CONNODarray(1).IndexOf(".") + 1)
                                                If CONNODarray(2) Like "*[.]*" Then CONNODarray(2) = CONNODarray(2).Substring(CONNODarray(2).IndexOf(".") + 1)
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Renumber
                                                'Enter the new value to the output line here
                                                'Decrement the variable when a substitution occurs.
                                                ConductorStack(ActionNo, CInt(ConductorNumberReset(ActionNo))) = CLng(CONNODarray(0))
                                                ConductorNumberReset(ActionNo) += 1
                                                CONNODarray(0) = CurrentConductorNumber(ActionNo).ToString
                                                CurrentConductorNumber(ActionNo) -= 1
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Scale
                                                'Store the conductor number so that it can be scaled later in the Variables section
                                                ConductorStack(ActionNo, CInt(ConductorNumberReset(ActionNo))) = CLng(CONNODarray(0))
                                                ConductorNumberReset(ActionNo) += 1
                                                ' The factor is written into the value as an
                                                ' expression, so "0.5" with a factor of 2 becomes
                                                ' "0.5 * 2".
                                                CONNODarray(3) = CONNODarray(3) & " * " & tarpRadkManipulations(RadkManipulationNo).Value(ActionNo)
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Sum
                                                ' Only numeric values are added, in single
                                                ' precision; other values are skipped without a
                                                ' note. Starting from "0.", values 1.5 and 2 leave
                                                ' "3.5" in Value.
                                                If IsNumericPlus(CONNODarray(3)) Then
                                                    SumValue = CSng(.Value(ActionNo)) + CSng(CONNODarray(3))
                                                    .Value(ActionNo) = SumValue.ToString.Trim
                                                Else
                                                End If
                                            Case Is = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.SubstituteNodeNumber
                                                ' The user comment is cleared here, so the output
                                                ' carries only substitution notes, and no comment
                                                ' when neither node matched.
                                                Comment = ""
                                                ' Only the first matching pair is used for node I,
                                                ' and the note reads, for example, "101 replaced
                                                ' with 201".
                                                For MCounter = 0 To SubstitutionStack.GetUpperBound(2)
                                                    If CONNODarray(1) = SubstitutionStack(0, ActionNo, MCounter) Then
                                                        Comment = CONNODarray(1) & " replaced with " & SubstitutionStack(1, ActionNo, MCounter)
                                                        CONNODarray(1) = SubstitutionStack(1, ActionNo, MCounter)
                                                        Exit For
                                                    End If
                                                Next MCounter
                                                For MCounter = 0 To SubstitutionStack.GetUpperBound(2)
                                                    If CONNODarray(2) = SubstitutionStack(0, ActionNo, MCounter) Then
                                                        If Comment <> "" Then Comment = Comment & ";"
                                                        Comment = Comment & CONNODarray(2) & " replaced with " & SubstitutionStack(1, ActionNo, MCounter)
                                                        CONNODarray(2) = SubstitutionStack(1, ActionNo, MCounter)
                                                        Exit For
                                                    End If
                                                Next MCounter
                                        End Select
                                    End If
                                Next ActionNo

                            Else
                            End If
                            ' An emptied line (Delete) produces nothing; otherwise the fields are
                            ' laid out again into LineToPrint, which may already hold a "C".
                            If LineContents.Trim = "" Then
                                LineToPrint = ""
                            Else
                                ' Padding for the first column does not count a leading "C", so a
                                ' commented line is one character wider there; later columns are
                                ' measured against the whole line and realign.
                                ColumnEnd = .CondNoWidth - 1
                                If CONNODarray(0).ToString.Length <= ColumnEnd Then
                                    LineToPrint &= Space(CInt(ColumnEnd - CONNODarray(0).ToString.Length))
                                End If
                                LineToPrint = LineToPrint & CONNODarray(0).ToString & ","
                                ColumnEnd = ColumnEnd + .NodeIWidth
                                If CONNODarray(1).ToString.Length + LineToPrint.Length <= ColumnEnd Then
                                    LineToPrint &= Space(CInt(ColumnEnd - CONNODarray(1).ToString.Length - LineToPrint.Length))
                                End If
                                LineToPrint = LineToPrint & CONNODarray(1) & ","
                                ColumnEnd = ColumnEnd + .NodeJWidth
                                If CONNODarray(2).ToString.Length + LineToPrint.Length <= ColumnEnd Then
                                    LineToPrint &= Space(CInt(ColumnEnd - CONNODarray(2).ToString.Length - LineToPrint.Length))
                                End If
                                LineToPrint = LineToPrint & CONNODarray(2) & ","
                                LineToPrint = LineToPrint & " " & CONNODarray(3)
                                ColumnEnd = ColumnEnd + .CondValWidth
                                ' When no "$" comment was found and no substitution ran, Comment
                                ' stays empty.
                                If IsNothing(Comment) Then Comment = ""
                                If Comment.Trim <> "" Then
                                    If LineToPrint.Length <= ColumnEnd Then
                                        LineToPrint &= Space(CInt(ColumnEnd - LineToPrint.Length))
                                    End If
                                    LineToPrint = LineToPrint & "$ " & Comment.Trim
                                End If
                            End If
                        Else
                            LineToPrint = LineContents
                        End If

                        ' Blank results are not written, so removed lines and blank input lines
                        ' leave no gap.
                        If LineToPrint.Trim <> "" Then OutputStream.WriteLine(LineToPrint)

                        ' Overall percentage = 100 × (manipulation index + fraction of file read)
                        ' / manipulation count. With two manipulations and the second half read,
                        ' this gives 75. The bar moves only 5 at a time, once the value passes the
                        ' next step.
                        If 100 * (RadkManipulationNo + EOLPos / FileSize) / tarpRadkManipulations.Count > ProgressPercent + PercentIncrement Then
                            ProgressPercent += PercentIncrement
                            Progress.Value = CInt(ProgressPercent)
                            Progress.Refresh()
                            Status.Panels(0).Text = "Creating RadkManipulations (" & tarpRadkManipulations(RadkManipulationNo).SheetName & ")"
                            Status.Panels(2).Text = ProgressPercent.ToString & "%"
                            Status.Refresh()
                        End If
                    Loop

                    ' Work done after the input is fully read: write Sum totals, close list files,
                    ' and fill the Excel sheets.
                    For ActionNo = 1 To tarpRadkManipulations(RadkManipulationNo).Action.GetUpperBound(0)
                        If tarpRadkManipulations(RadkManipulationNo).Action(ActionNo) = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.Sum Then
                            ' The total comes from Value, which holds the running sum built while
                            ' reading.
                            LineToPrint = "C   Sum of Radks where Node I/J is in range " & tarpRadkManipulations(RadkManipulationNo).FromRange(ActionNo) _
                                        & " and Node J/I is in range " & tarpRadkManipulations(RadkManipulationNo).ToRange(ActionNo) _
                                        & " is " & tarpRadkManipulations(RadkManipulationNo).Value(ActionNo)
                            OutputStream.WriteLine(LineToPrint)
                        ElseIf tarpRadkManipulations(RadkManipulationNo).Action(ActionNo) = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToFile Then
                            ListToFiles(ActionNo).Close()
                        ElseIf tarpRadkManipulations(RadkManipulationNo).Action(ActionNo) = tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToExcel AndAlso Not IsNothing(ListToFiles(ActionNo).BaseStream) Then
                            ' Rows are written in index order, so the header comes first and empty
                            ' rows, including row 0, are skipped.
                            For MCounter = 0 To ExcelLineArray.GetUpperBound(0)
                                If ExcelLineArray(MCounter, CInt(ExcelSheetIndex(ActionNo))) <> "" Then
                                    ListToFiles(ActionNo).WriteLine(ExcelLineArray(MCounter, CInt(ExcelSheetIndex(ActionNo))))
                                End If
                            Next MCounter
                            ListToFiles(ActionNo).Close()
                            If Not IsNothing(XLBook) Then
                                'Import the csv file into the worksheet
                                Dim myWorksheet As Microsoft.Office.Interop.Excel.Worksheet = CType(XLBook.Sheets(.Value(ActionNo)), Microsoft.Office.Interop.Excel.Worksheet)
                                With myWorksheet.QueryTables.Add("TEXT;" & FSO.GetParentFolderName(.InputRadkFile) & "\" & .Value(ActionNo) & ".csv", myWorksheet.Cells(1, 1))
                                    .Name = "Data1"
                                    .FieldNames = True
                                    .RowNumbers = False
                                    .FillAdjacentFormulas = False
                                    .PreserveFormatting = True
                                    .RefreshOnFileOpen = False
                                    .RefreshStyle = Microsoft.Office.Interop.Excel.XlCellInsertionMode.xlOverwriteCells
                                    .SavePassword = False
                                    .SaveData = True
                                    .AdjustColumnWidth = False
                                    .RefreshPeriod = 0
                                    .TextFilePromptOnRefresh = False
                                    .TextFilePlatform = Microsoft.Office.Interop.Excel.XlPlatform.xlWindows
                                    .TextFileStartRow = 1
                                    .TextFileParseType = Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited
                                    .TextFileTextQualifier = Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                                    .TextFileConsecutiveDelimiter = False
                                    .TextFileTabDelimiter = False
                                    .TextFileSemicolonDelimiter = False
                                    .TextFileCommaDelimiter = True
                                    .TextFileSpaceDelimiter = False
                                    .Refresh(BackgroundQuery:=False)
                                End With
                                ' Deleting the query table keeps the imported values.
                                myWorksheet.QueryTables(1).Delete()
                            End If
                        End If
                    Next ActionNo


                    ' Both streams are closed before the files are copied, since the swap reads
                    ' and overwrites them.
                    OutputStream.Close()
                    InputStream.Close()
                    ' The original is kept as its base name plus ".bak" (model.radk gives
                    ' model.bak); then the "bak" output is copied over the input name and deleted.
                    If .InputRadkFile = .OutputRadkFile Then
                        'Backup the original file
                        FSO.CopyFile(.InputRadkFile, FSO.GetParentFolderName(.InputRadkFile) & "\" & FSO.GetBaseName(.InputRadkFile) & ".bak", True)
                        ' The manipulated copy then takes the input's name.
                        FSO.CopyFile(.InputRadkFile & "bak", .InputRadkFile, True)
                        'Delete the newly created radk file from the current directory, but keep radk.bak naming structure
                        FSO.DeleteFile(.InputRadkFile & "bak")
                    End If

                End With

            Next RadkManipulationNo

            ' Normal completion returns here so the handler below runs only after an error.
            Exit Sub
ErrorHandler:
            ' The message quotes the last checkpoint, the sheet name of the manipulation being
            ' processed and the error description.
            MsgBox("Error in tarpSession.CreateXLRadkManipulations" _
                   & vbCrLf _
                   & "Last known checkpoint was " & Checkpoint _
                   & vbCrLf _
                   & " on RadkManipulation " & tarpRadkManipulations.Item(RadkManipulationNo).SheetName _
                   & vbCrLf _
                   & Err.Description _
                   & vbCrLf _
                   & "at line number " & Err.Erl)
            ' The same report also goes to the log.
            LogStream.WriteLine("Error in tarpSession.CreateXLRadkManipulations" _
                   & vbCrLf _
                   & "Last known checkpoint was " & Checkpoint _
                   & vbCrLf _
                   & " on RadkManipulation " & tarpRadkManipulations.Item(RadkManipulationNo).SheetName _
                   & vbCrLf _
                   & Err.Description _
                   & vbCrLf _
                   & "at line number " & Err.Erl)

            ' Any input, output or list file still open is closed so the files are not left
            ' locked.
            CloseRadkManipulationStreams(InputStream, OutputStream, ListToFiles)

            ' ErrorEncountered lets the caller see that the run stopped early.
            ErrorEncountered = True

            If FormOutput Then Progress.Visible = False

        End Sub

        ''' <summary>
        ''' Closes the streams used by CreateXLRadkManipulations that are still set.
        ''' </summary>
        Private Sub CloseRadkManipulationStreams(ByVal InputStream As StreamReaderPlus, ByVal OutputStream As IO.StreamWriter, ByVal ListToFiles() As IO.StreamWriter)
            ' Each stream may be Nothing when setup failed before it was opened, so each is
            ' checked before closing.
            If Not IsNothing(InputStream) Then InputStream.Close()
            If Not IsNothing(OutputStream) Then OutputStream.Close()
            ' ListToFiles is Nothing only if the failure came before the first manipulation sized
            ' it.
            If IsNothing(ListToFiles) Then Exit Sub
            For Each ListToFile As IO.StreamWriter In ListToFiles
                If Not IsNothing(ListToFile) Then ListToFile.Close()
            Next
        End Sub

    End Class
End Namespace
