' Flattens a thermal model input deck by copying it line by line to OutputFile, putting the
' contents of each file named on an INCLUDE, INSERT, $ADD or $INCLUDE line in place of that line.
' A stack of readers, one per nesting level, is kept with a line counter and an optional line
' range for each level, so reading resumes in the including file when an included file or its
' range ends. Lines ending in a backslash are joined to the next line before they are tested. When
' RadkFile names one of the spliced files, its text is framed by BEGIN and END RADK comment lines.
' Any runtime error jumps to a handler that reports it, closes the open streams and sets the
' global error flag.
Namespace TARP
Partial Public Class ThermalModel

    Public Sub ExpandIncludes(ByVal InputFile As String, ByVal OutputFile As String, Optional ByVal RadkFile As String = "")
        'expands includes (keyword INCLUDE or INSERT) by splicing files, relative to path of parent file.

        Dim NewFile As String
        Dim OldLine As String
        Dim Inputs() As Common.StreamReaderPlus
        Dim Outputs() As Common.StreamWriterPlus
        ' InputsIndex is the top of the reader stack and the current nesting level; it only goes
        ' down when it is above 0, so the Byte never wraps.
        Dim InputsIndex As Byte
        ' OutputsIndex stays 0 throughout, so every spliced line goes to the single writer on
        ' OutputFile.
        Dim OutputsIndex As Byte
        Dim fso As New Common.FSO2
        Dim StartLine As Long
        Dim StopLine As Long
        ' These arrays are indexed by nesting level, like Inputs, so levels 0 through 10 are
        ' possible. A deeper include fails on assignment and goes to the error handler.
        Dim LineNumbers(10) As Long
        Dim StartLines(10) As Long
        Dim StopLines(10) As Long
        Dim StartString As String
        Dim StopString As String
        ' InRadk is set when the RADK file is opened. RadkIndex then records the level it was
        ' opened at, so includes nested inside it do not move the END marker.
        Dim InRadk As Boolean = False
        Dim RadkIndex As Byte = 0


        On Error GoTo RemoveIncludesError
        ' Include paths have their "/" turned into "\" below, so RadkFile is matched in that form.
        RadkFile = RadkFile.Replace("/", "\")

        ' With a session file open, the FSO2 object gets the session's folder as its one alternate
        ' directory before any existence checks are made.
        If TARPSession.SessionFilename <> "" Then
            fso.CheckAlternateDirectories = True
            ReDim fso.AlternateDirectories(0)
            fso.AlternateDirectories(0) = fso.GetParentFolderName(TARPSession.SessionFilename)
        End If

        ' A missing top-level file returns at once, with no output file written and no error flag
        ' set.
        If fso.FileExists(InputFile) = False Then 'check to see if requested input file exists
            Exit Sub
        Else 'build list of include files

            ReDim Inputs(10)
            ReDim Outputs(10)

            InputsIndex = 0
            OutputsIndex = 0

            Inputs(InputsIndex) = Common.OpenStreamReader(InputFile, True, True, True)
            Outputs(OutputsIndex) = Common.OpenStreamWriter(OutputFile, True, True)

            ' Runs until the top-level reader returns Nothing. The Exit Do at that point is the
            ' only normal way out.
            Do While 1 = 1
                OldLine = Inputs(InputsIndex).ReadLine
                LineNumbers(InputsIndex) += 1
                ' Lines before the level's StartLine are read and thrown away. The end-of-file
                ' test comes first so a range that starts past the end still ends the file.
                If Not IsNothing(OldLine) And LineNumbers(InputsIndex) < StartLines(InputsIndex) Then Continue Do
                ' Once past StopLine, the line is treated like end of file, and the rest of that
                ' file is never read.
                If StopLines(InputsIndex) > 0 And LineNumbers(InputsIndex) > StopLines(InputsIndex) Then OldLine = Nothing

                ' Nothing marks the end of the current file or of its line range. Control returns
                ' to the including file, and the loop ends only when the top-level file runs out.
                If IsNothing(OldLine) Then

                    If InputsIndex = 0 Then
                        Exit Do
                    End If

                    Inputs(InputsIndex).Close()
                    InputsIndex = InputsIndex - 1

                    ' RadkIndex holds the level of the RADK file, so the END marker follows the
                    ' end of that file rather than of any file it includes.
                    If InRadk And InputsIndex + 1 = RadkIndex Then
                        Outputs(OutputsIndex).WriteLine("C ***END RADK FILE***")
                        InRadk = False
                        RadkIndex = 0
                    End If

                Else
                    ' Tabs become seven spaces before any keyword or continuation test, so
                    ' tab-indented include lines are still recognised.
                    OldLine = OldLine.Replace(vbTab, "       ")
                    ' A trailing backslash joins the next physical line. For example, "A, B \"
                    ' followed by "C" becomes "A, B C". The counter is bumped so range checks stay
                    ' aligned with physical lines.
                    Do While OldLine.Trim Like "*\"
                        OldLine = OldLine.TrimEnd
                        If Not IsNothing(OldLine) Then
                            OldLine = OldLine.Substring(0, Len(OldLine) - 1) & Inputs(InputsIndex).ReadLine
                            LineNumbers(InputsIndex) += 1
                        Else
                            MsgBox("Error in ThermalModel.ExpandIncludes.  Unable to process line " & vbNewLine & OldLine)
                            Stop
                        End If
                    Loop
                End If

                If IsNothing(OldLine) Then
                    OldLine = OldLine
                ElseIf (OldLine.ToUpper.Trim Like "INCLUDE*" Or OldLine.ToUpper.Trim Like "INSERT*" Or OldLine.ToUpper.Trim Like "$ADD*" Or OldLine.ToUpper.Trim Like "$INCLUDE*") Then 'find include statements
                    'this code relies on .\Z_IN type files.  DO NOT TRY TO PUT a simple $INCLUDE file in there.
                    If OldLine.IndexOf("$", 1) <> -1 Then 'defensive code to truncate any comments
                        OldLine = OldLine.Substring(1, OldLine.IndexOf("$", 1) - 1)
                    End If
                    OldLine = OldLine.Trim 'should only have one leading space
                    ' The file name is everything after the first space, trimmed. For example,
                    ' "INCLUDE ./sub/a.inp" gives "./sub/a.inp".
                    NewFile = OldLine.Substring(OldLine.IndexOf(" ") + 1).Trim 'create filename from Include statement above.
                    'define path if needed
                    If NewFile Like "[.]\*" Or NewFile Like "[.]/*" Then 'look at file's containing folder if needed.
                        NewFile = fso.GetParentFolderName(InputFile) & NewFile.Substring(1)
                    End If
                    NewFile = NewFile.Replace("/", "\") 'pre-2018, SINDA could not read "/" nor "\\" in filenames
                    'define subrange
                    StartLine = 0
                    StopLine = 0
                    If FileType = "C&R_OUT" And NewFile.LastIndexOf(",") <> -1 Then
                        Dim temp8 As String = NewFile.Substring(NewFile.LastIndexOf(",") + 1).Trim
                        NewFile = NewFile.Substring(0, NewFile.LastIndexOf(","))
                        If temp8.IndexOf(":") = -1 Then
                            StartLine = 1
                            If IsNumericPlus(temp8) Then
                                StopLine = CLng(temp8)
                            Else
                                NewFile = NewFile & "," & temp8
                            End If
                        Else

                            ' A bound that does not parse only gives a message. That bound keeps
                            ' its value from before this parse, which is 1 or 0 for the start and
                            ' 0 for the stop.
                            StartString = temp8.Substring(0, temp8.LastIndexOf(":")).Trim
                            If IsNumericPlus(StartString) Then
                                StartLine = CLng(StartString)
                            Else
                                MsgBox("Unable to parse Include string " & vbNewLine & OldLine)
                            End If

                            StopString = temp8.Substring(temp8.LastIndexOf(":") + 1).Trim
                            If IsNumericPlus(StopString) Then
                                StopLine = CLng(StopString)
                            Else
                                MsgBox("Unable to parse Include string " & vbNewLine & OldLine)
                            End If

                        End If
                    ElseIf (FileType = "SINDA/G" And NewFile.LastIndexOf(" ") <> -1) Then 'look for corresponding rows and collumns
                        StartString = NewFile.Substring(NewFile.LastIndexOf(" ") + 1)
                        NewFile = NewFile.Substring(0, NewFile.IndexOf(" ")).Trim
                        If StartString.IndexOf(" ") = -1 Then
                            StartLine = 1
                            StopLine = CLng(StartString)
                        Else
                            StartLine = CLng(StartString.Substring(1, StartString.IndexOf(" ") - 1))
                            StopLine = CLng(StartString.Substring(StartString.IndexOf(" ") + 1))
                        End If

                    End If
                    ' The included file is read from line StartLine through StopLine; 0 leaves
                    ' that end open.
                    StartLines(InputsIndex + 1) = StartLine
                    ' These are written before the child reader exists, so the new level starts
                    ' counting from 0 with its own range.
                    StopLines(InputsIndex + 1) = StopLine
                    LineNumbers(InputsIndex + 1) = 0
                    'check to see if requested new NEWFILE exists
                    If fso.FileExists(NewFile) Then
                        ' A name ending in "_in" is replaced by the same name without those three
                        ' characters when that file exists. Otherwise a warning is shown and the
                        ' "_in" file is read as named.
                        If NewFile Like "*_in" Then
                            If fso.FileExists(NewFile.Substring(0, NewFile.Length - 3)) Then 'if .Z type file exists then truncate filename to remove _in
                                NewFile = NewFile.Substring(0, NewFile.Length - 3)
                            Else
                                MsgBox("WARNING: .Z_in type file detected.  This is a newer format for faster preprocessing by SINDA." & vbNewLine & _
                                       "This file cannot be processed, but no corresponding .Z type file was found")
                            End If
                        End If
                        InputsIndex = InputsIndex + 1
                        Inputs(InputsIndex) = Common.OpenStreamReader(NewFile, True, True, True)
                        ' The BEGIN marker is written only when the full path just opened matches
                        ' RadkFile, ignoring case.
                        If NewFile.ToUpper = RadkFile.ToUpper Then
                            Outputs(OutputsIndex).WriteLine("C ***BEGIN RADK FILE***")
                            InRadk = True
                        End If

                    Else
                        If fso.FileExists(fso.GetParentFolderName(InputFile) & NewFile) Then
                            If NewFile Like "*_in" Then
                                If fso.FileExists(fso.GetParentFolderName(InputFile) & NewFile.Substring(0, NewFile.Length - 3)) Then 'if .Z type file exists then truncate filename to remove _in
                                    NewFile = NewFile.Substring(0, NewFile.Length - 3)
                                Else
                                    MsgBox("WARNING: .Z_in type file detected.  This is a newer format for faster preprocessing by SINDA." & vbNewLine & _
                                           "This file cannot be processed, but no corresponding .Z type file was found")
                                End If
                            End If
                            InputsIndex = InputsIndex + 1
                            Inputs(InputsIndex) = Common.OpenStreamReader(fso.GetParentFolderName(InputFile) & NewFile, True, True, True)
                            If (fso.GetParentFolderName(InputFile) & NewFile).ToUpper = RadkFile.ToUpper Then
                                Outputs(OutputsIndex).WriteLine("C ***BEGIN RADK FILE***")
                                InRadk = True
                            End If
                        ElseIf fso.FileExists(fso.GetParentFolderName(InputFile) & "\" & NewFile) Then
                            If NewFile Like "*_in" Then
                                If fso.FileExists(fso.GetParentFolderName(InputFile) & "\" & NewFile.Substring(0, NewFile.Length - 3)) Then 'if .Z type file exists then truncate filename to remove _in
                                    NewFile = NewFile.Substring(0, NewFile.Length - 3)
                                Else
                                    MsgBox("WARNING: .Z_in type file detected.  This is a newer format for faster preprocessing by SINDA." & vbNewLine & _
                                           "This file cannot be processed, but no corresponding .Z type file was found")
                                End If
                            End If
                            InputsIndex = InputsIndex + 1
                            Inputs(InputsIndex) = Common.OpenStreamReader(fso.GetParentFolderName(InputFile) & "\" & NewFile, True, True, True)
                            If (fso.GetParentFolderName(InputFile) & "\" & NewFile).ToUpper = RadkFile.ToUpper Then
                                Outputs(OutputsIndex).WriteLine("C ***BEGIN RADK FILE***")
                                InRadk = True
                            End If
                        ElseIf NewFile Like "[.][.]\*" Then
                            Dim ParentDirName As String = fso.GetParentFolderName(InputFile)
                            Dim NumTokens As Integer
                            Dim NewFileTokens As String()

                            NewFileTokens = ParseString(ParentDirName, "\", NumTokens, True)
                            ' Each leading "..\" blanks one trailing folder token of InputFile's
                            ' folder and cuts three characters from NewFile. The remaining tokens
                            ' are then joined with "\" in front of what is left of the name.
                            Do While NewFile Like "[.][.]\*"
                                If NumTokens < 0 Then Exit Do
                                NewFileTokens(NumTokens - 1) = ""
                                NumTokens = NumTokens - 1
                                NewFile = NewFile.Substring(3)

                            Loop

                            Dim ClimbedFolder As String = ""
                            For j As Integer = 0 To NumTokens
                                ClimbedFolder = ClimbedFolder & NewFileTokens(j) & "\"
                            Next
                            NewFile = ClimbedFolder & NewFile

                            If NewFile Like "*_in" Then
                                If fso.FileExists(NewFile.Substring(0, NewFile.Length - 3)) Then 'if .Z type file exists then truncate filename to remove _in
                                    NewFile = NewFile.Substring(0, NewFile.Length - 3)
                                Else
                                    MsgBox("WARNING: .Z_in type file detected.  This is a newer format for faster preprocessing by SINDA." & vbNewLine & _
                                           "This file cannot be processed, but no corresponding .Z type file was found")
                                End If
                            End If

                            InputsIndex = InputsIndex + 1
                            Inputs(InputsIndex) = Common.OpenStreamReader(NewFile, True, True, True)
                            If NewFile.ToUpper = RadkFile.ToUpper Then
                                Outputs(OutputsIndex).WriteLine("C ***BEGIN RADK FILE***")
                                InRadk = True
                            End If
                        ElseIf fso.FileExists(fso.GetParentFolderName(InputFile) & "\" & "paths.txt") Then
                            ' paths.txt, in InputFile's folder, lists one search folder per line.
                            ' Each folder is tried in file order with "\" and the include name,
                            ' and the first match is opened.
                            Dim PathsReader As Common.StreamReaderPlus = New Common.StreamReaderPlus(fso.GetParentFolderName(InputFile) & "\" & "paths.txt")
                            Dim SearchPaths As String()
                            Dim NumPaths As Integer
                            Dim PathIndex As Integer
                            ' The array has room for 201 lines; a longer paths.txt raises and goes
                            ' to the error handler.
                            ReDim SearchPaths(200)
                            NumPaths = 0
                            If Not IsNothing(PathsReader) Then
                                Do While Not PathsReader.EndOfStream
                                    SearchPaths(NumPaths) = PathsReader.ReadLine
                                    NumPaths = NumPaths + 1
                                Loop
                                ReDim Preserve SearchPaths(NumPaths)
                                PathsReader.Close()
                                For PathIndex = 0 To NumPaths
                                    If fso.FileExists(CollapseDoubledSeparators(SearchPaths(PathIndex) & "\" & NewFile)) Then
                                        InputsIndex = InputsIndex + 1
                                        Inputs(InputsIndex) = Common.OpenStreamReader(CollapseDoubledSeparators(SearchPaths(PathIndex) & "\" & NewFile), True, True, True)
                                        If CollapseDoubledSeparators(SearchPaths(PathIndex) & "\" & NewFile).ToUpper = RadkFile.ToUpper Then
                                            Outputs(OutputsIndex).WriteLine("C ***BEGIN RADK FILE***")
                                            InRadk = True
                                        End If
                                        Exit For
                                    End If
                                Next
                                'if can not find file
                                If PathIndex = NumPaths + 1 Then
                                    MsgBox("Include File " & NewFile & " not found")
                                    ' Stop breaks into the debugger when one is attached; the
                                    ' include is skipped and reading continues in the current
                                    ' file.
                                    Stop
                                End If
                            Else
                                MsgBox("Include File " & NewFile & " not found")
                                Stop
                            End If
                        Else
                            'if can not find file
                            MsgBox("Include File " & NewFile & " not found")
                            Stop
                        End If
                    End If


                    ' RadkIndex is recorded only on the first pass after InRadk is set, so it
                    ' holds the level of the RADK file itself.
                    If InRadk And RadkIndex = 0 Then RadkIndex = InputsIndex
                Else 'if not an include, save to file.
                    ' Include lines themselves are not written; only their spliced contents reach
                    ' the output.
                    If Not IsNothing(OldLine) Then Outputs(OutputsIndex).WriteLine(OldLine)
                End If



            Loop


            ' The loop leaves only at level 0, so these checks act as guards that stop in the
            ' debugger rather than recover.
            If Not InputsIndex = 0 Then
                MsgBox("Stream Input Index is not Zero at end of all files")
                Stop
            End If

            If Not OutputsIndex = 0 Then
                MsgBox("Stream Output Index is not Zero at end of all files")
                Stop
            End If

            ' Nested readers were closed as they ran out, leaving only the top-level reader and
            ' the single writer open here.
            Inputs(0).Close()
            Outputs(0).Close()


        End If


        Exit Sub

RemoveIncludesError:
        ' Err.Erl reports the numbered statement that raised, and OldLine shows the last text read
        ' before the failure.
        MsgBox("Error in ThermalModel.ExpandIncludes.  Last line processed was " & vbNewLine & OldLine & vbNewLine & Err.Description & vbNewLine & "at line number " & Err.Erl)
        If Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.WriteLine("Error in ThermalModel.ExpandIncludes.  Last line processed was " & vbNewLine & OldLine & vbNewLine & Err.Description & vbNewLine & "at line number " & Err.Erl)
        If Not IsNothing(Inputs) Then
            ' Readers are closed up to the current level, and never past the array bound, since a
            ' failed push can leave InputsIndex past the last slot.
            For k As Integer = 0 To Math.Min(CInt(InputsIndex), UBound(Inputs))
                If Not IsNothing(Inputs(k)) Then Inputs(k).Close()
            Next
        End If
        If Not IsNothing(Outputs) AndAlso Not IsNothing(Outputs(0)) Then Outputs(0).Close()
        ' The flag is set only on this error path. A missing top-level file leaves it unchanged.
        tarpGlobals.ErrorEncountered = True
    End Sub

End Class
End Namespace
