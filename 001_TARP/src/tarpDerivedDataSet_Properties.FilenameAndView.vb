' Handles the filename and view controls of a properties form that works with two source files, A
' and B. When either filename box changes, the handler first holds demo mode to the bundled sample
' files. It then reads up to the first 100 lines of that side's source file to find a marker that
' sets its format and parameter letter, and stores the result in that side's fields of
' CurrentDerivedDataSet. For side A it then reloads node and time-step data through GetCSVData and
' rebuilds the time-step and last-orbit list boxes from the result. The view buttons open the path
' held in each filename box's Tag in a spreadsheet program or a text editor, chosen by file
' extension.
Namespace TARP
Partial Friend Class tarpDerivedDataSet_Properties
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared by both filename boxes, so every branch that differs between them tests Sender.name
    ''' ("UserFilenameA" or "UserFilenameB").
    ''' </summary>
    Private Sub UserFilename_TextChanged(ByVal Sender As Object, ByVal eventArgs As System.EventArgs) Handles UserFilenameB.TextChanged, UserFilenameA.TextChanged
        Dim j As Integer
        Dim s As String
        Dim reader As Common.StreamReaderPlus
        Dim bool2 As Boolean
        Dim x As Common.FSO2 = New Common.FSO2
        ' Any runtime error below jumps to ErrHandler. That handler closes the reader if it was
        ' opened and shows a message for the error number.
        On Error GoTo ErrHandler
        ' Skips the work while the form is still filling its controls, and also when both boxes
        ' are empty.
        If Initializing Then Exit Sub
        If (UserFilenameA.Text = "" And UserFilenameB.Text = "") Then Exit Sub
        ' Without a valid license, this loop re-shows the open dialog until the chosen file is a
        ' bundled sample of an expected size. If the file name comes back empty, the handler
        ' exits.
        If Not ValidLicense Then
            With FileOpen
                Dim sampleFound As Boolean = False
                While Not sampleFound
                    s = .FileName.ToUpper
                    If s = "" Then Exit Sub
                    If s = (AppPath & "\Samples\sample_heatmap.out").ToUpper Then
                        ' A sample is accepted only if its size is exactly one of the two listed
                        ' values. A renamed or edited file of another size is rejected.
                        If x.FileExists(AppPath & "\Samples\sample_heatmap.out") Then If CInt(x.GetFile((AppPath & "\Samples\sample_heatmap.out")).Size) = 4419676 Then sampleFound = True
                        If x.FileExists(AppPath & "\Samples\sample_heatmap.out") Then If CInt(x.GetFile((AppPath & "\Samples\sample_heatmap.out")).Size) = 5073349 Then sampleFound = True
                    ElseIf s = (AppPath & "\Samples\sample_heatmap.inp").ToUpper Then
                        If x.FileExists(AppPath & "\Samples\sample_heatmap.inp") Then If CInt(x.GetFile((AppPath & "\Samples\sample_heatmap.inp")).Size) = 55771 Then sampleFound = True
                        If x.FileExists(AppPath & "\Samples\sample_heatmap.inp") Then If CInt(x.GetFile((AppPath & "\Samples\sample_heatmap.inp")).Size) = 55789 Then sampleFound = True
                    Else
                    End If
                    If sampleFound Then Exit While
                    MsgBox("Only sample files may be opened in Demo Mode..Please select a TARP sample file")
                    ' Clears the name and points the dialog at the Samples folder before showing
                    ' it again. After the user picks, the loop tests the new choice.
                    .FileName = ""
                    .RestoreDirectory = False
                    .InitialDirectory = AppPath & "\Samples"
                    .ShowDialog()
                End While
            End With
        End If
        bool2 = True
        ' The existence check uses the open dialog's current file name, not the text in the box.
        If Not x.FileExists(FileOpen.FileName) Then
            MsgBox("File " & FileOpen.FileName & " not found.  Please select files using FileOpen button.")
            Exit Sub
        Else
            ' If no source path has been recorded yet for the side that changed, there is nothing
            ' to scan.
            If ((Sender.name = "UserFilenameA") And (CurrentDerivedDataSet.SourceFileA = "")) Then Exit Sub
            If ((Sender.name = "UserFilenameB") And (CurrentDerivedDataSet.SourceFileB = "")) Then Exit Sub
            bool2 = True
            If (Sender.name = "UserFilenameA") Then
                reader = OpenStreamReader(CurrentDerivedDataSet.SourceFileA, True, True, True)
            ElseIf (Sender.name = "UserFilenameB") Then
                reader = OpenStreamReader(CurrentDerivedDataSet.SourceFileB, True, True, True)
            End If
            j = 1
            Do
                s = reader.ReadLine()
                If s Like "*EUROPEAN  SPACE  AGENCY*" And Not CurrentDerivedDataSet.SourceFormat Like "ESA*" Then
                    CurrentDerivedDataSet.SourceFormat = "ESABLK"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(s) Like "*'85 (SINDA '85)*" And Not (CurrentDerivedDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDerivedDataSet.SourceFormat Like "FLUINT*") Then
                    CurrentDerivedDataSet.SourceFormat = "C&R_OUT"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(s) Like "*Cullimore and Ring Technologies, Inc.*" And Not (CurrentDerivedDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDerivedDataSet.SourceFormat Like "FLUINT*") Then
                    CurrentDerivedDataSet.SourceFormat = "C&R_OUT"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(s) Like "*C&R Technologies, Inc.*" And Not (CurrentDerivedDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDerivedDataSet.SourceFormat Like "FLUINT*") Then
                    CurrentDerivedDataSet.SourceFormat = "C&R_OUT"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf s Like "*J.D.GASKI SINDA/G*" And Not CurrentDerivedDataSet.SourceFormat Like "SINDA/G*" Then
                    CurrentDerivedDataSet.SourceFormat = "SINDA/G"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(s) Like "-99999*" And Not CurrentDerivedDataSet.SourceFormat Like "TMG*" Then
                    CurrentDerivedDataSet.SourceFormat = "TMG"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(s) Like "Options for run:*" And Not (CurrentDerivedDataSet.SourceFormat Like "TMG-G*" Or CurrentDerivedDataSet.SourceFormat Like "TMG-Q REPF*") Then
                    CurrentDerivedDataSet.SourceFormat = "TMG"
                    CurrentDerivedDataSet.SourceParameter = "G"
                    Exit Do
                ElseIf Trim(s) Like "TAK*" And Not CurrentDerivedDataSet.SourceFormat Like "TAK-*" Then
                    CurrentDerivedDataSet.SourceFormat = "TAK"
                    CurrentDerivedDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(s) = "C ***************** HEATRATE ARRAY DATA *****************" And Not CurrentDerivedDataSet.SourceFormat Like "TSS-*" Then
                    CurrentDerivedDataSet.SourceFormat = "TSS"
                    CurrentDerivedDataSet.SourceParameter = "Q"
                    Exit Do
                ElseIf Trim(s) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not CurrentDerivedDataSet.SourceFormat Like "DESKTOP-*" Then
                    CurrentDerivedDataSet.SourceFormat = "DESKTOP"
                    CurrentDerivedDataSet.SourceParameter = "Q"
                    Exit Do
                End If
                j = j + 1
            Loop Until j = 101
            reader.Close()

            ' Copies the detected pair into the side's own fields, then blanks the shared working
            ' pair so the next scan starts clear. For example, a C&R file shows "C&R_OUT-T". When
            ' no marker is found, the format box keeps its previous text.
            If (Sender.name = "UserFilenameA") Then
                CurrentDerivedDataSet.SourceFormatA = CurrentDerivedDataSet.SourceFormat
                CurrentDerivedDataSet.SourceParameterA = CurrentDerivedDataSet.SourceParameter
                CurrentDerivedDataSet.SourceFormat = ""
                CurrentDerivedDataSet.SourceParameter = ""
                If j <> 101 Then UserFormatA.Text = CurrentDerivedDataSet.SourceFormatA & "-" & CurrentDerivedDataSet.SourceParameterA
            ElseIf (Sender.name = "UserFilenameB") Then
                CurrentDerivedDataSet.SourceFormatB = CurrentDerivedDataSet.SourceFormat
                CurrentDerivedDataSet.SourceParameterB = CurrentDerivedDataSet.SourceParameter
                CurrentDerivedDataSet.SourceFormat = ""
                CurrentDerivedDataSet.SourceParameter = ""
                If j <> 101 Then UserFormatB.Text = CurrentDerivedDataSet.SourceFormatB & "-" & CurrentDerivedDataSet.SourceParameterB
            End If
        End If
        If bool2 = True Then
            If (Sender.name = "UserFilenameA") Then
                ' Reloads when nothing has been loaded yet (only slot 0 exists) or when source A's
                ' path is set and exists. IsRunning is raised around the load.
                If (CurrentDerivedDataSet.TimeSteps.GetUpperBound(0) = 0 Or (Trim(CurrentDerivedDataSet.SourceFileA) <> "" And x.FileExists(CurrentDerivedDataSet.SourceFileA))) Then
                    IsRunning = True
                    With CurrentDerivedDataSet
                        ' Sets the cycle bounds to -1 and shrinks the step arrays to a single
                        ' slot. This makes the rebuild below treat the data as fresh, with every
                        ' step selected and no last-orbit range.
                        .SSIndex = -1
                        .SSIndexFiltered = -1
                        .LastCycleEnd = -1
                        .LastCycleEndFiltered = -1
                        .LastCycleStart = -1
                        .LastCycleStartFiltered = -1
                        ReDim .TimeSteps(0)
                        ReDim .OutputTimeStepsBool(0)
                        ReDim .OutputTimeSteps(0)
                        ' GetCSVData reads from the shared SourceFile, SourceFormat and
                        ' SourceParameter fields, so A's values are copied into them first.
                        .SourceFile = .SourceFileA
                        .SourceFormat = .SourceFormatA
                        .SourceParameter = .SourceParameterA
                        .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, False, "", Nothing)
                    End With
                    IsRunning = False
                End If
            ElseIf (Sender.name = "UserFilenameB") Then
            End If
        End If
        MainForm.Working_Node_List.Items.Clear()
        ' Rebuilds the lists when the step array has more than one slot or the count is positive.
        ' Both list boxes are filled in the same order, so index j refers to the same step in
        ' each.
        If CurrentDerivedDataSet.TimeSteps.GetUpperBound(0) <> 0 Or CurrentDerivedDataSet.NoTimesteps > 0 Then
            Me.Timestep_List.Items.Clear()
            Me.Last_Orbit_Definition.Items.Clear()
            For j = 0 To CurrentDerivedDataSet.NoTimesteps - 1
                With CurrentDerivedDataSet
                    ' Non-numeric steps, or steps whose units do not change, are listed as they
                    ' are. Otherwise the value is scaled, so a step of 120 with a factor of 0.5 is
                    ' listed as 60.
                    If Not IsNumericPlus(.TimeSteps(j)) Or (.ConvertTimeFrom = .ConvertTimeTo) Then
                        Me.Timestep_List.Items.Add(.TimeSteps(j))
                        Me.Last_Orbit_Definition.Items.Add(.TimeSteps(j))
                    Else
                        Me.Timestep_List.Items.Add(CStr(CSng(.TimeSteps(j)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Me.Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(j)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                End With
                ' A single-slot flag array means no stored selection exists, so every step is
                ' selected. Otherwise each step follows its saved flag.
                If CurrentDerivedDataSet.OutputTimeStepsBool.GetUpperBound(0) = 0 Then
                    Me.Timestep_List.SetSelected(j, True)
                Else
                    Me.Timestep_List.SetSelected(j, CurrentDerivedDataSet.OutputTimeStepsBool(j))
                End If
                ' A step is marked in the last-orbit list only if it falls within LastCycleStart
                ' to LastCycleEnd (both ends included) and is already selected above. With both
                ' bounds at -1, as after a reload, no step qualifies.
                If (Not j < CurrentDerivedDataSet.LastCycleStart And Not j > CurrentDerivedDataSet.LastCycleEnd) Then
                    If Me.Timestep_List.GetSelected(j) Then Me.Last_Orbit_Definition.SetSelected(j, True)
                End If
            Next
        End If
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        If reader IsNot Nothing Then reader.Close()
        ' Error 76 and error 55 get their own messages (path not found, file already open). Any
        ' other number gets a general message with Err.Description.
        If Err.Number = 76 Then
            MsgBox("Path not Found..Unable to load nodes into Filter Listbox..")
        ElseIf Err.Number = 55 Then
            MsgBox("File already open..Unable to load nodes into Filter Listbox..")
        ElseIf Err.Number = 32755 Then
            'Program being closed
            UserFilenameA.Text = ""
        Else
            MsgBox("Error in DataSetProperties.UserFilename.TextChanged" & Chr(13) & Chr(10) & Err.Description & Chr(13) & Chr(10) & "Please contact Northwind Software at support@northwind.example")
        End If
        Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' Chooses the program by the path in the Tag, not the visible text. Any name matching "*.xls*"
    ''' (such as .xls or .xlsx) goes to the spreadsheet path from preferences, and everything else
    ''' goes to the text editor.
    ''' </summary>
    Private Sub UserFileView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFileViewB.Click, UserFileViewA.Click
        If eventSender.name = "UserFileViewA" Then
            If UserFilenameA.Tag.ToString Like "*.xls*" Then
                OpenInProgram(UserFilenameA.Tag.ToString, tarpSession.tarpPreference.ExcelPath, "")
            Else
                OpenInProgram(UserFilenameA.Tag.ToString, tarpSession.tarpPreference.TextEditorPath, "")
            End If
        Else
            If UserFilenameB.Tag.ToString Like "*.xls*" Then
                OpenInProgram(UserFilenameB.Tag.ToString, tarpSession.tarpPreference.ExcelPath, "")
            Else
                OpenInProgram(UserFilenameB.Tag.ToString, tarpSession.tarpPreference.TextEditorPath, "")
            End If
        End If
    End Sub
End Class
End Namespace
