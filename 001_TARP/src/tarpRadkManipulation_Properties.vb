' Edits the settings of one radk manipulation object in a dialog. The constructor keeps the passed
' object as CurrentRadk and stores a clone in the shared OriginalRadk. Load sizes the form and
' copies the object's files, actions, column widths and flags into the controls, and Closing
' writes the controls back into the same object. Each action is held in ActionList as one text
' line of the form "<verb> [value] for conductors with NodeI/J=<from> and NodeJ/I=<to>", so Load,
' Closing and the selection handler must all agree on that layout. For list and substitution
' files, the control's Tag holds the full path and its Text shows only the file name.
Imports Common.FSO2
Imports TARP.tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation

Namespace TARP
Public Class tarpRadkManipulation_Properties
    ''' <summary>
    ''' CurrentRadk is the very object the caller passed, so whatever Closing writes is seen by the
    ''' caller through its own reference. OriginalRadk is a clone taken before any edit.
    ''' </summary>
    Public Sub New(Radk As tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation)
        InitializeComponent()
        CurrentRadk = Radk
        OriginalRadk = Radk.Clone
        ' SheetName is copied onto the clone after Clone returns, so the snapshot carries the same
        ' sheet name as the current object.
        OriginalRadk.SheetName = CurrentRadk.SheetName
        Me.Text = "Radk Manipulation Properties for " & CurrentRadk.SheetName
    End Sub
    ''' <summary>
    ''' Shared, so every instance of this form uses one snapshot, and constructing a second form
    ''' replaces the one stored by the first.
    ''' </summary>
    Friend Shared OriginalRadk As tarpSession.tarpRadkManipulationCollection.tarpRadkManipulation

    ''' <summary>
    ''' Sizes the form to fit its content, selects the default action, and renders each stored
    ''' action as a list line in the layout that Closing and the selection handler parse.
    ''' </summary>
    Private Sub tarpRadkManipulation_Properties_Load(sender As Object, e As EventArgs) Handles Me.Load

        Dim i As Integer
        Dim ActionText As String
        Dim tempFSO As New FSO2

        Dim FormHeight As Int64
        Dim FormWidth As Int64

        Dim hasProgressBar As Boolean = False
        Dim ProgressBar As ProgressBar = Nothing

        Dim hasStatusBar As Boolean = False
        Dim StatusBar As StatusBar = Nothing

        Dim hasToolBar As Boolean = False
        Dim ToolBar As ToolBar = Nothing

        Dim hasMainMenu As Boolean = False
        Dim MainMenu As MainMenu = Nothing

        FormHeight = 0
        FormWidth = 0


        'Set height to be just below the lowest control
        For i = 0 To Controls.Count - 1
            ' Bar and menu types are left out of the size measurement, and so is a control named
            ' Menu_line. Their presence only sets flags used for the extra height below.
            If Controls(i).GetType.Name = "ProgressBar" Or
                    Controls(i).GetType.Name = "ToolBar" Or
                    Controls(i).GetType.Name = "StatusBar" Or
                    Controls(i).GetType.Name = "MainMenu" Then

                If Controls(i).GetType.Name = "ProgressBar" Then
                    ProgressBar = Controls(i)
                    hasProgressBar = True
                End If

                If Controls(i).GetType.Name = "StatusBar" Then
                    StatusBar = Controls(i)
                    hasStatusBar = True
                End If

                If Controls(i).GetType.Name = "ToolBar" And
                        Controls(i).Name = "Main_ToolBar" Then
                    ToolBar = Controls(i)
                    hasToolBar = True
                End If

                ' This tests the form's Menu property, not the control in the loop. It is reached
                ' only while looking at a bar-type control, so hasMainMenu stays False when none
                ' is present.
                If Not IsNothing(Menu) Then
                    hasMainMenu = True
                End If
            ElseIf Not Controls(i).Name = "Menu_line" Then
                If FormHeight < Controls(i).Top + Controls(i).Height Then
                    FormHeight = Controls(i).Top + Controls(i).Height
                End If
                If FormWidth < Controls(i).Left + Controls(i).Width Then
                    FormWidth = Controls(i).Left + Controls(i).Width
                End If
            End If
        Next

        ' Example: if the lowest control ends at 300, the height is 300+45+10=355, plus 12 with a
        ' menu and plus the status bar's height. The width adds 30 to the rightmost edge, less 10
        ' for a FixedSingle border.
        Me.Height = FormHeight + 45 + 10
        If hasMainMenu Then Me.Height = Me.Height + 12
        If Not (IsNothing(StatusBar)) Then Me.Height = Me.Height + StatusBar.Height

        Me.Width = FormWidth + 20 + 10
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10

        ' Remove Submodel is the default action radio before any row is selected.
        ActionRemoveSubmodel.Checked = True

        With CurrentRadk
            InputFile.Text = .InputRadkFile
            OutputFile.Text = .OutputRadkFile


            ' Action slots start at index 1, and this form never uses index 0. This matches
            ' Closing, which stores list row i at index i+1.
            For i = 1 To .Action.GetUpperBound(0)
                Select Case .Action(i)
                    Case RadkManipulationActions.Comment
                        ActionText = "COMMENT OUT "
                    Case RadkManipulationActions.Delete
                        ActionText = "DELETE "
                    Case RadkManipulationActions.ListToExcel
                        ActionText = "LIST TO EXCEL " & .Value(i)
                    Case RadkManipulationActions.ListToFile
                        ActionText = "LIST TO FILE " & .Value(i)
                    Case RadkManipulationActions.RemoveSubmodel
                        ActionText = "REMOVE SUBMODEL "
                    Case RadkManipulationActions.Renumber
                        ActionText = "RENUMBER STARTING WITH " & .Value(i)
                    Case RadkManipulationActions.Scale
                        ActionText = "SCALE BY " & .Value(i)
                    Case RadkManipulationActions.Sum
                        ActionText = "SUM "
                    Case RadkManipulationActions.SubstituteNodeNumber
                        ActionText = "SUBSTITUTE NODES BASED ON " & .Value(i)
                End Select
                ' A blank range is replaced by "*" in the object's own arrays, not only in the
                ' displayed text.
                If .FromRange(i).Trim = "" Then .FromRange(i) = "*"
                If .ToRange(i).Trim = "" Then .ToRange(i) = "*"

                ' Actions without a value end in a space, so their line has two spaces before "for
                ' conductors". The parsers cope with this because they cut at "for conductors" and
                ' trim.
                ActionText = ActionText & " for conductors with NodeI/J=" & .FromRange(i)
                ActionText = ActionText & " and NodeJ/I=" & .ToRange(i)
                ActionList.Items.Add(ActionText)
            Next

            CondNoWidth.Text = .CondNoWidth.ToString
            NodeIWidth.Text = .NodeIWidth.ToString
            NodeJWidth.Text = .NodeJWidth.ToString
            ValueWidth.Text = .CondValWidth.ToString

            If .OutputOnlyConductorData Then
                CondDataOnly.CheckState = Windows.Forms.CheckState.Checked
            Else
                CondDataOnly.CheckState = Windows.Forms.CheckState.Unchecked
            End If

            If .CommentNodeHeader Then
                CommentNodeData.CheckState = Windows.Forms.CheckState.Checked
            Else
                CommentNodeData.CheckState = Windows.Forms.CheckState.Unchecked
            End If

            If .CommentCondHeader Then
                CommentConductorData.CheckState = Windows.Forms.CheckState.Checked
            Else
                CommentConductorData.CheckState = Windows.Forms.CheckState.Unchecked
            End If

        End With

    End Sub

    ''' <summary>
    ''' Rebuilds the object's action arrays from the list lines and copies the files, widths and
    ''' flags back. It runs on every close, so the object is always overwritten with the dialog's
    ''' state.
    ''' </summary>
    Private Sub tarpRadkManipulation_Properties_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Dim i As Integer
        Dim ActionText As String


        With CurrentRadk
            ' ReDim without Preserve discards the old arrays and sizes them to the row count,
            ' leaving slot 0 unused. Example: three rows give arrays with bounds 0..3, filled at
            ' 1..3.
            ReDim .Action(ActionList.Items.Count)
            ReDim .Value(ActionList.Items.Count)
            ReDim .ToRange(ActionList.Items.Count)
            ReDim .FromRange(ActionList.Items.Count)

            .InputRadkFile = InputFile.Text
            .OutputRadkFile = OutputFile.Text
            ' A blank output file falls back to the input file, so OutputRadkFile then names the
            ' same file as InputRadkFile.
            If .OutputRadkFile.Trim = "" Then .OutputRadkFile = .InputRadkFile

            For i = 0 To ActionList.Items.Count - 1
                ActionText = ActionList.Items(i).ToString

                ' Like with a trailing * matches by prefix, so the verb is recognised whatever
                ' value and ranges follow it.
                If ActionText Like "COMMENT OUT *" Then
                    .Action(i + 1) = RadkManipulationActions.Comment
                ElseIf ActionText Like "DELETE *" Then
                    .Action(i + 1) = RadkManipulationActions.Delete
                ElseIf ActionText Like "LIST TO FILE *" Then
                    .Action(i + 1) = RadkManipulationActions.ListToFile
                    ' 12 is the length of "LIST TO FILE". After the trim, the text starts with the
                    ' value, which ends one character before "for conductors", at the separating
                    ' space.
                    ActionText = ActionText.Substring(12).Trim
                    .Value(i + 1) = ActionText.Substring(0, ActionText.IndexOf("for conductors") - 1).Trim
                ElseIf ActionText Like "LIST TO EXCEL *" Then
                    .Action(i + 1) = RadkManipulationActions.ListToExcel
                    ' 13 is the length of "LIST TO EXCEL"; the sheet name is cut out the same way
                    ' as the file path above.
                    ActionText = ActionText.Substring(13).Trim
                    .Value(i + 1) = ActionText.Substring(0, ActionText.IndexOf("for conductors") - 1).Trim
                ElseIf ActionText Like "REMOVE SUBMODEL *" Then
                    .Action(i + 1) = RadkManipulationActions.RemoveSubmodel
                ElseIf ActionText Like "RENUMBER STARTING WITH *" Then
                    .Action(i + 1) = RadkManipulationActions.Renumber
                    ' 22 is the length of "RENUMBER STARTING WITH"; the starting number is cut out
                    ' up to the space before "for conductors".
                    ActionText = ActionText.Substring(22).Trim
                    .Value(i + 1) = ActionText.Substring(0, ActionText.IndexOf("for conductors") - 1).Trim
                ElseIf ActionText Like "SCALE BY *" Then
                    .Action(i + 1) = RadkManipulationActions.Scale
                    ' Example: "SCALE BY 2.5 for conductors..." loses its 8-character verb and is
                    ' trimmed to "2.5 for conductors...". IndexOf gives 4, so Substring(0, 3)
                    ' yields "2.5".
                    ActionText = ActionText.Substring(8).Trim
                    .Value(i + 1) = ActionText.Substring(0, ActionText.IndexOf("for conductors") - 1).Trim
                ElseIf ActionText Like "SUM *" Then
                    .Action(i + 1) = RadkManipulationActions.Sum
                ElseIf ActionText Like "SUBSTITUTE NODES BASED ON *" Then
                    .Action(i + 1) = RadkManipulationActions.SubstituteNodeNumber
                    ' 25 is the length of "SUBSTITUTE NODES BASED ON"; the substitution file path
                    ' is cut out as the other values are.
                    ActionText = ActionText.Substring(25).Trim
                    .Value(i + 1) = ActionText.Substring(0, ActionText.IndexOf("for conductors") - 1).Trim
                End If

                ' The +4 skips "I/J=". The from-range is read up to " and NodeJ/I=", so it may
                ' hold spaces.
                ActionText = ActionText.Substring(ActionText.IndexOf("I/J") + 4).Trim
                .FromRange(i + 1) = ActionText.Substring(0, ActionText.IndexOf(" and NodeJ/I=")).Trim
                ' The to-range is everything after "J/I=", so it may also hold spaces.
                ActionText = ActionText.Substring(ActionText.IndexOf("J/I") + 4).Trim
                ' Example: the tail "NodeI/J=1-5 and NodeJ/I=*" gives FromRange "1-5" and ToRange
                ' "*".
                .ToRange(i + 1) = ActionText
            Next

            ' Each column width falls back to 20 when its text fails IsNumericPlus.
            If IsNumericPlus(CondNoWidth.Text) Then
                .CondNoWidth = CLng(CondNoWidth.Text)
            Else
                .CondNoWidth = 20
            End If

            If IsNumericPlus(NodeIWidth.Text) Then
                .NodeIWidth = CLng(NodeIWidth.Text)
            Else
                .NodeIWidth = 20
            End If

            If IsNumericPlus(NodeJWidth.Text) Then
                .NodeJWidth = CLng(NodeJWidth.Text)
            Else
                .NodeJWidth = 20
            End If

            If IsNumericPlus(ValueWidth.Text) Then
                .CondValWidth = CLng(ValueWidth.Text)
            Else
                .CondValWidth = 20
            End If

            ' IIf returns an Object, which is converted to Boolean on assignment.
            .OutputOnlyConductorData = IIf(CondDataOnly.CheckState = Windows.Forms.CheckState.Checked, True, False)
            .CommentNodeHeader = IIf(CommentNodeData.CheckState = Windows.Forms.CheckState.Checked, True, False)
            .CommentCondHeader = IIf(CommentConductorData.CheckState = Windows.Forms.CheckState.Checked, True, False)

        End With
    End Sub

    ''' <summary>
    ''' Builds a new list line from the checked action radio, its parameter and the two range boxes,
    ''' then appends it.
    ''' </summary>
    Private Sub AddAction_Click(sender As Object, e As EventArgs) Handles AddAction.Click
        Dim Value As String

        Value = ""

        ' The radio checks run in this order, and each match overwrites Value, so a later checked
        ' radio would win.
        If ActionRemoveSubmodel.Checked Then Value = "REMOVE SUBMODEL "

        If ActionCommentOut.Checked Then Value = "COMMENT OUT "

        If ActionDelete.Checked Then Value = "DELETE "

        If ActionSum.Checked Then Value = "SUM "

        ' When validation fails, a message is shown and Value keeps whatever it held before, so an
        ' empty Value stops the add below.
        If ActionListToFile.Checked Then
            If IsNothing(ListFilename.Tag) Then
                MsgBox("No File specified..")
            ElseIf ListFilename.Tag.ToString.Trim <> "" Then
                ' The line takes the full path from Tag, not the shorter file name shown in Text.
                Value = "LIST TO FILE " & ListFilename.Tag.ToString
            Else
                MsgBox("No File specified..")
            End If
        End If

        If ActionListToExcel.Checked Then
            If IsNothing(ListSheetName.Text) Then
                MsgBox("No Sheet specified..")
            ElseIf ListSheetName.Text.Trim <> "" Then
                Value = "LIST TO EXCEL " & ListSheetName.Text
            Else
                MsgBox("No Sheet specified..")
            End If
        End If

        If ActionScale.Checked Then
            If IsNothing(ScaleFactor.Text) Then
                MsgBox("No Sheet specified..")
            ElseIf ScaleFactor.Text.Trim <> "" AndAlso IsNumericPlus(ScaleFactor.Text) Then
                Value = "SCALE BY " & ScaleFactor.Text
            Else
                MsgBox("Scale factor is either blank or not numeric..")
            End If
        End If

        If ActionRenumber.Checked Then
            If IsNothing(StartingCondNo.Text) Then
                MsgBox("Starting Conductor number is either blank or not an integer..")
            ElseIf StartingCondNo.Text.Trim <> "" AndAlso IsInteger(StartingCondNo.Text) Then
                Value = "RENUMBER STARTING WITH " & StartingCondNo.Text
            Else
                MsgBox("Starting Conductor number is either blank or not an integer..")
            End If
        End If

        If ActionSubstitute.Checked Then
            If IsNothing(SubstitutionFile.Tag) Then
                MsgBox("Substitution File not specified..")
            Else
                Value = "SUBSTITUTE NODES BASED ON " & SubstitutionFile.Tag.ToString
            End If
        End If

        ' Nothing is appended when no action produced any text.
        If Value = "" Then Exit Sub

        ' Blank ranges are set to "*" in the text boxes themselves, so the wildcard stays visible
        ' after adding.
        If RangeI.Text.Trim = "" Then RangeI.Text = "*"
        If RangeJ.Text.Trim = "" Then RangeJ.Text = "*"

        Value = Value & " for conductors with NodeI/J=" & RangeI.Text
        Value = Value & " and NodeJ/I=" & RangeJ.Text

        ActionList.Items.Add(Value)

    End Sub

    ''' <summary>
    ''' Builds a line exactly as AddAction does, but replaces the selected row instead of appending.
    ''' </summary>
    Private Sub ModifyAction_Click(sender As Object, e As EventArgs) Handles ModifyAction.Click
        Dim Value As String

        Value = ""

        If ActionRemoveSubmodel.Checked Then Value = "REMOVE SUBMODEL "

        If ActionCommentOut.Checked Then Value = "COMMENT OUT "

        If ActionDelete.Checked Then Value = "DELETE "

        If ActionSum.Checked Then Value = "SUM "

        If ActionListToFile.Checked Then
            ' Tag is Nothing until a list file has been chosen.
            If Not IsNothing(ListFilename.Tag) AndAlso ListFilename.Tag.ToString.Trim <> "" Then
                Value = "LIST TO FILE " & ListFilename.Tag.ToString
            Else
                MsgBox("No File specified..")
            End If
        End If

        If ActionListToExcel.Checked Then
            If ListSheetName.Text.Trim <> "" Then
                Value = "LIST TO EXCEL " & ListSheetName.Text
            Else
                MsgBox("No Sheet specified..")
            End If
        End If

        If ActionScale.Checked Then
            If ScaleFactor.Text.Trim <> "" AndAlso IsNumericPlus(ScaleFactor.Text) Then
                Value = "SCALE BY " & ScaleFactor.Text
            Else
                MsgBox("Scale factor is either blank or not numeric..")
            End If
        End If

        If ActionRenumber.Checked Then
            If StartingCondNo.Text.Trim <> "" AndAlso IsInteger(StartingCondNo.Text) Then
                Value = "RENUMBER STARTING WITH " & StartingCondNo.Text
            Else
                MsgBox("Starting Conductor number is either blank or not an integer..")
            End If
        End If

        If ActionSubstitute.Checked Then
            If Not IsNothing(SubstitutionFile.Tag) AndAlso SubstitutionFile.Tag.ToString.Trim <> "" Then
                Value = "SUBSTITUTE NODES BASED ON " & SubstitutionFile.Tag.ToString
            Else
                MsgBox("No File specified..")
            End If
        End If

        If Value = "" Then Exit Sub

        If RangeI.Text.Trim = "" Then RangeI.Text = "*"
        If RangeJ.Text.Trim = "" Then RangeJ.Text = "*"

        Value = Value & " for conductors with NodeI/J=" & RangeI.Text
        Value = Value & " and NodeJ/I=" & RangeJ.Text

        ' This check runs after the range boxes may already have been set to "*". With no row
        ' selected, that change is the only effect of the click.
        If ActionList.SelectedIndex < 0 Then Exit Sub

        ActionList.Items(ActionList.SelectedIndex) = Value

    End Sub

    Private Sub DeleteAction_Click(sender As Object, e As EventArgs) Handles DeleteAction.Click

        ' Removes only the selected row. Rows are renumbered into the object's arrays on Closing,
        ' so no index bookkeeping is needed here.
        If ActionList.SelectedIndex >= 0 Then ActionList.Items.RemoveAt(ActionList.SelectedIndex)

    End Sub

    Private Sub ActionList_KeyUp(sender As Object, e As KeyEventArgs) Handles ActionList.KeyUp
        ' The Delete key removes the selected row, the same as the Delete button.
        If e.KeyCode = Keys.Delete AndAlso ActionList.SelectedIndex >= 0 Then ActionList.Items.RemoveAt(ActionList.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Parses the selected line back into the radio, parameter and range controls, so Modify can
    ''' rebuild the line after edits.
    ''' </summary>
    Private Sub ActionList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ActionList.SelectedIndexChanged

        Dim SelectedItem As String
        Dim tempFSO As New FSO2

        ' The selected Object is assigned to a String. With no selection this is Nothing, which
        ' ends the handler.
        SelectedItem = ActionList.SelectedItem
        If IsNothing(SelectedItem) Then Exit Sub

        SelectedItem = ActionList.SelectedItem.ToString

        If SelectedItem Like "REMOVE SUBMODEL *" Then ActionRemoveSubmodel.Checked = True
        If SelectedItem Like "COMMENT OUT *" Then ActionCommentOut.Checked = True
        If SelectedItem Like "DELETE *" Then ActionDelete.Checked = True
        If SelectedItem Like "SUM *" Then ActionSum.Checked = True

        If SelectedItem Like "LIST TO FILE *" Then
            ActionListToFile.Checked = True
            SelectedItem = SelectedItem.Substring(12).Trim

            ' Tag is set before Text, so ListFilename_TextChanged finds the new Text equal to the
            ' Tag's file name and leaves it unchanged.
            ListFilename.Tag = SelectedItem.Substring(0, SelectedItem.IndexOf("for conductors") - 1).Trim
            ListFilename.Text = tempFSO.GetFileName(ListFilename.Tag.ToString)
        End If

        If SelectedItem Like "LIST TO EXCEL *" Then
            ActionListToExcel.Checked = True
            SelectedItem = SelectedItem.Substring(13).Trim
            ' Setting ListSheetName.Text also raises its TextChanged handler, which checks the
            ' same Excel radio again.
            ListSheetName.Text = SelectedItem.Substring(0, SelectedItem.IndexOf("for conductors") - 1).Trim
        End If

        If SelectedItem Like "SCALE BY *" Then
            ActionScale.Checked = True
            SelectedItem = SelectedItem.Substring(8).Trim
            ' Setting ScaleFactor.Text raises ScaleFactor_TextChanged, which re-checks the Scale
            ' radio. This matches the choice made just above.
            ScaleFactor.Text = SelectedItem.Substring(0, SelectedItem.IndexOf("for conductors") - 1).Trim
        End If

        If SelectedItem Like "RENUMBER STARTING WITH *" Then
            ActionRenumber.Checked = True
            SelectedItem = SelectedItem.Substring(22).Trim
            StartingCondNo.Text = SelectedItem.Substring(0, SelectedItem.IndexOf("for conductors") - 1).Trim
        End If

        If SelectedItem Like "SUBSTITUTE NODES BASED ON *" Then
            ActionSubstitute.Checked = True
            SelectedItem = SelectedItem.Substring(25).Trim
            ' The full substitution path goes into Tag before Text is set to the file name alone.
            SubstitutionFile.Tag = SelectedItem.Substring(0, SelectedItem.IndexOf("for conductors") - 1).Trim
            SubstitutionFile.Text = tempFSO.GetFileName(SubstitutionFile.Tag.ToString)
        End If

        ' After a value branch, SelectedItem still holds the value followed by the ranges. Cutting
        ' at "I/J" plus 4 leaves "<from> and NodeJ/I=<to>".
        SelectedItem = SelectedItem.Substring(SelectedItem.IndexOf("I/J") + 4).Trim
        ' The text up to " and NodeJ/I=" is loaded back into RangeI, matching the parsing in
        ' Closing.
        RangeI.Text = SelectedItem.Substring(0, SelectedItem.IndexOf(" and NodeJ/I=")).Trim
        SelectedItem = SelectedItem.Substring(SelectedItem.IndexOf("J/I") + 4).Trim
        ' The remaining text after "J/I=" is the to-range and goes into RangeJ whole.
        RangeJ.Text = SelectedItem


    End Sub

    ''' <summary>
    ''' Serves both the list-file and the substitution-file browse buttons, filling the matching
    ''' control and checking the matching action.
    ''' </summary>
    Private Sub ListBrowse_Click(sender As Object, e As EventArgs) Handles ListBrowse.Click, SubstituteSelectFile.Click

        With FileOpen
            Dim tempfso2 As New Common.FSO2

            ' sender is late bound, and the button's Name decides which target the dialog fills.
            If sender.name = "ListBrowse" Then


                ' CheckFileExists is False, so a file that does not exist yet can be chosen as a
                ' list output.
                .CheckFileExists = False
                .Filter = "All Files (*.*)|*.*|Radk Files (*.rdk;*.rad;*.radk;*.rks;*.rk;*.k)|*.rdk;*.rad;*.radk;*.rks;*.rk;*.k"

                ' FilterIndex is 1-based, so 2 preselects the Radk filter instead of All Files.
                .FilterIndex = 2
                .Title = "Please select Radk Output File"
                .FileName = ""
                .ShowDialog()
                ' FileName was cleared just before the dialog opened, so a cancelled dialog leaves
                ' it empty and nothing changes.
                If .FileName = "" Then Exit Sub

                ' Tag gets the path before Text gets the file name, so the TextChanged check
                ' accepts the new Text.
                ListFilename.Tag = .FileName
                ListFilename.Text = tempfso2.GetFileName(.FileName)
                ActionListToFile.Checked = True
            Else
                .CheckFileExists = False
                .Filter = "All Files (*.*)|*.*|Node Substitution Files (*.nod)|*.nod"

                .FilterIndex = 2
                .Title = "Please select Node Substitution File"
                .FileName = ""
                .ShowDialog()
                If .FileName = "" Then Exit Sub

                SubstitutionFile.Tag = .FileName
                SubstitutionFile.Text = tempfso2.GetFileName(.FileName)
                ' Choosing a substitution file also selects the substitute action, ready for Add
                ' or Modify.
                ActionSubstitute.Checked = True
            End If

        End With

    End Sub

    ''' <summary>
    ''' Typing a starting number selects the renumber action, so Add and Modify use the typed value.
    ''' </summary>
    Private Sub StartingCondNo_TextChanged(sender As Object, e As EventArgs) Handles StartingCondNo.TextChanged
        ActionRenumber.Checked = True
    End Sub

    Private Sub ScaleFactor_TextChanged(sender As Object, e As EventArgs) Handles ScaleFactor.TextChanged
        ' Typing a scale factor selects the scale action.
        ActionScale.Checked = True
    End Sub

    Private Sub ListSheetName_TextChanged(sender As Object, e As EventArgs) Handles ListSheetName.TextChanged
        ' Typing a sheet name selects the list-to-Excel action.
        ActionListToExcel.Checked = True
    End Sub

    ''' <summary>
    ''' Serves both the input and output browse buttons, using the button's Name to pick the dialog
    ''' mode and the target box.
    ''' </summary>
    Private Sub InputBrowse_Click(sender As Object, e As EventArgs) Handles OutputBrowse.Click, InputBrowse.Click
        Dim tempFSO2 As New Common.FSO2


        ' Only the input file must already exist; the output file may be new.
        If sender.Name = "OutputBrowse" Then
            FileOpen.CheckFileExists = False
        Else
            FileOpen.CheckFileExists = True
        End If

        With FileOpen

            .Filter = "All Files (*.*)|*.*|Radk Files (*.rdk;*.rad;*.radk;*.rks;*.rk;*.k)|*.rdk;*.rad;*.radk;*.rks;*.rk;*.k"
            .FilterIndex = 2
            .Title = "Please select Radk File"
            .FileName = ""
            .ShowDialog()
            If .FileName = "" Then Exit Sub

            ' The input path is checked again with FileExists before it is accepted.
            If sender.Name = "InputBrowse" AndAlso tempFSO2.FileExists(.FileName) Then InputFile.Text = .FileName
            If sender.Name = "OutputBrowse" Then OutputFile.Text = .FileName
        End With

    End Sub

    Private Sub FileView_Click(sender As Object, e As EventArgs) Handles OutputView.Click, InputView.Click
        Dim FileName As String

        ' The clicked button's Name picks which path box is opened.
        If sender.Name = "InputView" Then FileName = InputFile.Text
        If sender.Name = "OutputView" Then FileName = OutputFile.Text

        ' The chosen path is opened in the text editor set in the session preferences.
        OpenInProgram(FileName, tarpSession.tarpPreference.TextEditorPath, "")

    End Sub

    ''' <summary>
    ''' Keeps the displayed list file name tied to the full path held in Tag.
    ''' </summary>
    Private Sub ListFilename_TextChanged(sender As Object, e As EventArgs) Handles ListFilename.TextChanged

        Dim tempFSO As New FSO2

        ' Text equal to the Tag path's file name is kept as is. This is the case when code sets
        ' Tag first and Text second.
        If ListFilename.Text = tempFSO.GetFileName(CStr(ListFilename.Tag)) Then Exit Sub
        ' Any other text is replaced: with the Tag file's name when that file exists, otherwise
        ' with an empty string. Typing alone therefore cannot change the list file.
        If tempFSO.FileExists(CStr(ListFilename.Tag)) Then
            ListFilename.Text = tempFSO.GetFileName(CStr(ListFilename.Tag))
        Else
            ListFilename.Text = ""
        End If
    End Sub

End Class
End Namespace
