' Builds a dialog for editing the filter text of each group in a session's group collection, and
' can import, export and resolve those filters. The constructor copies names, parents and filters
' into parallel arrays and works out a display order that nests each group under its parent. The
' Load handler sizes the form and fills one grid row per entry in that order. Typing in the grid
' and in the CurrentFilter text box is checked against a small character set and kept in sync.
' Apply writes the rows back to the collection by group name, and GroupsChanged decides whether
' closing asks to apply first.
Imports System.ComponentModel

Namespace TARP
Public Class tarpGroup_Properties

    Dim ExistingGroupList(), ExistingParentList(), ExistingGroupFilters() As String
    ''' <summary>
    ''' Display order, where each entry is a collection index; grid row i shows the group at
    ''' GroupSortIndexes(i).
    ''' </summary>
    Dim GroupSortIndexes() As Integer
    ''' <summary>
    ''' Shared, so constructing another instance of the form replaces the collection that every open
    ''' instance reads and writes.
    ''' </summary>
    Friend Shared CurrentGroupCollection As tarpSession.tarpGroupCollection
    ''' <summary>
    ''' Set by any edit and cleared by Apply, Cancel and Resolve; the Closing handler only prompts
    ''' while it is True.
    ''' </summary>
    Dim GroupsChanged As Boolean

    Public Sub New(ByRef GroupCollection As tarpSession.tarpGroupCollection)
        MyBase.New()

        Me.CurrentGroupCollection = GroupCollection

        'This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' I, j, k, l and m walk nesting depths 0 to 4, and GSIndex is the next free slot in
        ' GroupSortIndexes.
        Dim I, j, k, l, m, GSIndex As Integer

        ReDim ExistingGroupList(Me.CurrentGroupCollection.Count - 1)
        ReDim ExistingParentList(Me.CurrentGroupCollection.Count - 1)
        ReDim ExistingGroupFilters(Me.CurrentGroupCollection.Count - 1)
        ReDim GroupSortIndexes(Me.CurrentGroupCollection.Count - 1)

        For I = 0 To Me.CurrentGroupCollection.Count - 1
            ExistingGroupList(I) = Me.CurrentGroupCollection.Item(I).GroupName
            ExistingParentList(I) = Me.CurrentGroupCollection.Item(I).ParentGroup
            ExistingGroupFilters(I) = Me.CurrentGroupCollection.Item(I).Filter
        Next

        ' Depth-first walk from each group whose parent is "Root", so children follow their parent
        ' in display order. For example, with A under Root, B under A and C under B at indexes 0,
        ' 1 and 2, the order is {0,1,2} and the names become "A", "  B" and "    C". Only five
        ' levels are visited.
        GSIndex = 0
        For I = 0 To Me.CurrentGroupCollection.Count - 1
            If ExistingParentList(I) = "Root" Then
                GroupSortIndexes(GSIndex) = I
                GSIndex += 1

                For j = 0 To Me.CurrentGroupCollection.Count - 1
                    ' Both sides are trimmed, so the indentation added to a name does not stop it
                    ' from matching the parent field of its children.
                    If ExistingParentList(j).Trim = ExistingGroupList(I).Trim Then
                        GroupSortIndexes(GSIndex) = j
                        ' The prefix is added only when the name does not already begin with that
                        ' many spaces; the length test stops Substring from failing on names
                        ' shorter than the prefix.
                        If ExistingGroupList(j).Length < 2 Then
                            ExistingGroupList(j) = "  " + ExistingGroupList(j)
                        ElseIf ExistingGroupList(j).Substring(0, 2) <> "  " Then
                            ExistingGroupList(j) = "  " + ExistingGroupList(j)
                        End If
                        GSIndex += 1

                        For k = 0 To Me.CurrentGroupCollection.Count - 1
                            If ExistingParentList(k).Trim = ExistingGroupList(j).Trim Then
                                GroupSortIndexes(GSIndex) = k
                                If ExistingGroupList(k).Length < 4 Then
                                    ExistingGroupList(k) = "    " + ExistingGroupList(k)
                                ElseIf ExistingGroupList(k).Substring(0, 4) <> "    " Then
                                    ExistingGroupList(k) = "    " + ExistingGroupList(k)
                                End If
                                GSIndex += 1

                                For l = 0 To Me.CurrentGroupCollection.Count - 1
                                    If ExistingParentList(l).Trim = ExistingGroupList(k).Trim Then
                                        GroupSortIndexes(GSIndex) = l
                                        If ExistingGroupList(l).Length < 6 Then
                                            ExistingGroupList(l) = "      " + ExistingGroupList(l)
                                        ElseIf ExistingGroupList(l).Substring(0, 6) <> "    " Then
                                            ExistingGroupList(l) = "      " + ExistingGroupList(l)
                                        End If
                                        GSIndex += 1
                                        For m = 0 To Me.CurrentGroupCollection.Count - 1
                                            If ExistingParentList(m).Trim = ExistingGroupList(l).Trim Then
                                                GroupSortIndexes(GSIndex) = m
                                                If ExistingGroupList(m).Length < 8 Then
                                                    ExistingGroupList(m) = "        " + ExistingGroupList(m)
                                                ElseIf ExistingGroupList(m).Substring(0, 8) <> "        " Then
                                                    ExistingGroupList(m) = "        " + ExistingGroupList(m)
                                                End If
                                                GSIndex += 1
                                            End If
                                        Next m
                                    End If
                                Next l
                            End If
                        Next k
                    End If
                Next j
            End If
        Next I
    End Sub

    ''' <summary>
    ''' Sizes the form to fit its controls, then loads the grid.
    ''' </summary>
    Private Sub tarpGroup_Properties_Load(ByVal eventSender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim b_ProgressBar As Boolean = False
        Dim ProgressBar As ProgressBar = Nothing
        Dim b_StatusBar As Boolean = False
        Dim StatusBar As StatusBar = Nothing
        Dim b_Toolbar As Boolean = False
        Dim ToolBar As ToolBar = Nothing
        Dim b_MainMenu As Boolean = False
        Dim MainMenu As MainMenu = Nothing

        Dim zTop As Long = 0
        Dim zLeft As Long = 0
        ' Finds the furthest bottom and right edges of the ordinary controls; bars, the menu and
        ' "Menu_line" are left out of the extent.
        For i = 0 To Me.Controls.Count - 1
            If Me.Controls(i).GetType.Name = "ProgressBar" Or Me.Controls(i).GetType.Name = "ToolBar" Or Me.Controls(i).GetType.Name = "StatusBar" Or Me.Controls(i).GetType.Name = "MainMenu" Then
                If Me.Controls(i).GetType.Name = "ProgressBar" Then
                    ProgressBar = Me.Controls(i)
                    b_ProgressBar = True
                End If
                If Me.Controls(i).GetType.Name = "StatusBar" Then
                    StatusBar = Me.Controls(i)
                    b_StatusBar = True
                End If
                If Me.Controls(i).GetType.Name = "ToolBar" And Me.Controls(i).Name = "Main_ToolBar" Then
                    ToolBar = Me.Controls(i)
                    b_Toolbar = True
                End If
                ' This test sits inside the bar branch, so the menu allowance is counted only when
                ' the form holds a ProgressBar, ToolBar or StatusBar control.
                If Not IsNothing(Me.Menu) Then
                    b_MainMenu = True
                End If

            ElseIf Me.Controls(i).Name = "Menu_line" Then
                'do nothing for this
            Else
                If zTop < Me.Controls(i).Top + Me.Controls(i).Height Then
                    zTop = Me.Controls(i).Top + Me.Controls(i).Height
                End If
                If zLeft < Me.Controls(i).Left + Me.Controls(i).Width Then
                    zLeft = Me.Controls(i).Left + Me.Controls(i).Width
                End If
            End If
        Next i
        ' The extent plus fixed padding; for example, a lowest control ending at 300 gives a
        ' height of 355, or 367 with a menu.
        Me.Height = zTop + 45 + 10
        If b_MainMenu Then Me.Height = Me.Height + 12
        If Not IsNothing(StatusBar) Then
            Me.Height = Me.Height + StatusBar.Height
        End If
        Me.Width = zLeft + 20 + 10
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10


        Me.Import.Enabled = True
        Me.Export.Enabled = True
        ' Rows follow GroupSortIndexes, so each header shows the indented name and the cell shows
        ' the filter of the same group.
        For i = 0 To Me.GroupSortIndexes.GetUpperBound(0)
            Me.GroupFilters.Rows.Add()
            Me.GroupFilters.Rows(Me.GroupFilters.Rows.Count - 1).Cells(0).Value = Me.ExistingGroupFilters(Me.GroupSortIndexes(i))
            Me.GroupFilters.Rows(Me.GroupFilters.Rows.Count - 1).HeaderCell.Value = Me.ExistingGroupList(Me.GroupSortIndexes(i))
            Me.GroupFilters.RowHeadersWidth = 100
        Next
        Me.GroupFilters.AutoResizeColumn(0)
        ' The column is made five times its auto-fit width to leave room for longer filters.
        Me.GroupFilters.Columns(0).Width = Me.GroupFilters.Columns(0).Width * 5
        Me.GroupFilters.AutoResizeColumnHeadersHeight()
        Me.GroupFilters.AutoResizeRowHeadersWidth(DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders)
        Me.GroupFilters.AutoResizeRows()

        ' Cleared so the collection is treated as unresolved while the dialog is open; Cancel sets
        ' it back to True.
        Me.CurrentGroupCollection.NodesResolved = False
        Me.GroupsChanged = False

    End Sub

    ''' <summary>
    ''' Delete empties the cell, Backspace removes its last character, and any other key is
    ''' translated to a character and, if allowed, appended in upper case.
    ''' </summary>
    Private Sub GroupFilters_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GroupFilters.KeyUp
        Dim str As String

        If e.KeyCode = Keys.Delete Then
            str = ""
            Me.GroupFilters.CurrentCell.Value = str
            Me.CurrentFilter.Text = str
            Me.GroupsChanged = True
        ElseIf e.KeyCode = Keys.Back Then
            ' An empty or Nothing cell compares equal to "", so Backspace then only marks the
            ' groups as changed.
            str = CType(Me.GroupFilters.CurrentCell.Value, String)
            If str = "" Then
                Me.GroupsChanged = True
                Exit Sub
            End If
            str = str.Substring(0, str.Length - 1)
            Me.GroupFilters.CurrentCell.Value = str
            Me.CurrentFilter.Text = str
            Me.GroupsChanged = True

        Else
            ' Chr of the key code gives the upper-case letter for letter keys. Numeric-keypad keys
            ' come out as a backtick or a lower-case letter, so each pairing below maps them to
            ' their digit, and the keypad operators and F1 and F2 map to "", which fails the
            ' check.
            Dim ksKey As String = CStr(Chr(e.KeyCode))
            If (e.KeyCode = Keys.D8) And (e.Shift = True) Then ksKey = "*"
            If (e.KeyCode = Keys.OemPeriod) And (e.Shift = False) Then ksKey = "."
            If (e.KeyCode = Keys.OemMinus) And (e.Shift = False) Then ksKey = "-"
            If (e.KeyCode = Keys.Oemcomma) And (e.Shift = False) Then ksKey = ","
            If (e.KeyCode = Keys.OemSemicolon) And (e.Shift = True) Then ksKey = ":"
            If (e.KeyCode = Keys.NumPad0) And (ksKey.ToLower = "`") Then ksKey = "0"
            If (e.KeyCode = Keys.NumPad1) And (ksKey.ToLower = "a") Then ksKey = "1"
            If (e.KeyCode = Keys.NumPad2) And (ksKey.ToLower = "b") Then ksKey = "2"
            If (e.KeyCode = Keys.NumPad3) And (ksKey.ToLower = "c") Then ksKey = "3"
            If (e.KeyCode = Keys.NumPad4) And (ksKey.ToLower = "d") Then ksKey = "4"
            If (e.KeyCode = Keys.NumPad5) And (ksKey.ToLower = "e") Then ksKey = "5"
            If (e.KeyCode = Keys.NumPad6) And (ksKey.ToLower = "f") Then ksKey = "6"
            If (e.KeyCode = Keys.NumPad7) And (ksKey.ToLower = "g") Then ksKey = "7"
            If (e.KeyCode = Keys.NumPad8) And (ksKey.ToLower = "h") Then ksKey = "8"
            If (e.KeyCode = Keys.NumPad9) And (ksKey.ToLower = "i") Then ksKey = "9"
            If (e.KeyCode = Keys.Multiply) And (ksKey.ToLower = "j") Then ksKey = ""
            If (e.KeyCode = Keys.Add) And (ksKey.ToLower = "k") Then ksKey = ""
            If (e.KeyCode = Keys.Separator) And (ksKey.ToLower = "l") Then ksKey = ""
            If (e.KeyCode = Keys.Subtract) And (ksKey.ToLower = "m") Then ksKey = ""
            If (e.KeyCode = Keys.Decimal) And (ksKey.ToLower = "n") Then ksKey = ""
            If (e.KeyCode = Keys.Divide) And (ksKey.ToLower = "o") Then ksKey = ""
            If (e.KeyCode = Keys.F1) And (ksKey.ToLower = "p") Then ksKey = ""
            If (e.KeyCode = Keys.F2) And (ksKey.ToLower = "q") Then ksKey = ""
            ' Allowed characters are letters, digits and . - , : and *; any other key is ignored.
            If ksKey Like "[A-Z]" Then
                'do nothing
            ElseIf ksKey Like "[a-z]" Then
                'do nothing
            ElseIf ksKey Like "[0-9]" Then
                'do nothing
            ElseIf ksKey = "." Then
                'do nothing, don't need to check for second "." in here
            ElseIf ksKey = "-" Then
                'do nothing
            ElseIf ksKey = "," Then
                'do nothing
            ElseIf ksKey = ":" Then
                'do nothing
            ElseIf ksKey = "*" Then
                'do nothing
            Else
                Exit Sub
            End If
            ' The new text goes only into CurrentFilter; its TextChanged handler checks the last
            ' character and copies the text into the cell.
            str = CType(Me.GroupFilters.CurrentCell.Value, String)
            str = str + ksKey.ToUpper
            Me.CurrentFilter.Text = str
            Me.GroupsChanged = True
        End If

    End Sub

    Private Sub GroupFilters_ClickEvent() Handles GroupFilters.Click
        Me.CurrentFilter.Text = CType(Me.GroupFilters.CurrentCell.Value, String)
    End Sub


    ''' <summary>
    ''' Only the last character is checked, so this catches typing at the end of the box; "_" is
    ''' accepted here, though the grid key handler rejects it.
    ''' </summary>
    Private Sub CurrentFilter_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CurrentFilter.TextChanged
        If sender.text.length < 1 Then
            Exit Sub
        End If
        Dim ksKey As String = CType(sender.text.substring(sender.text.length - 1, 1), String)
        Dim s As String = CType(sender.text, String)
        If ksKey Like "[A-Z]" Then
            'do nothing
        ElseIf ksKey Like "[a-z]" Then
            'do nothing
        ElseIf ksKey Like "[0-9]" Then
            'do nothing
        ElseIf ksKey = "." Then
            'do nothing
        ElseIf ksKey = "-" Then
            'do nothing
        ElseIf ksKey = "_" Then
            'do nothing
        ElseIf ksKey = "," Then
            'do nothing
        ElseIf ksKey = ":" Then
            'do nothing
        ElseIf ksKey = "*" Then
            'do nothing
        Else
            If sender.Text.length < 1 Then Exit Sub
            ' Dropping the bad character sets Text again, which raises this handler once more for
            ' the shortened string.
            sender.text = s.Substring(0, s.Length - 1)
            Exit Sub
        End If
        ' The box's whole text replaces the current cell's value.
        Me.GroupFilters.CurrentCell.Value = s
        Me.GroupsChanged = True
    End Sub

    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' GroupsChanged is cleared before Close so the Closing handler does not ask to apply.
        Me.CurrentGroupCollection.NodesResolved = True
        Me.GroupsChanged = False
        Me.Close()
    End Sub

    Private Sub Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Apply.Click
        Dim i As Integer
        For i = 0 To Me.GroupSortIndexes.GetUpperBound(0)
            ' Trimming the header strips the indentation, so the collection is looked up by the
            ' bare group name.
            Me.CurrentGroupCollection.Item(Me.GroupFilters.Rows(i).HeaderCell.Value.Trim).Filter = Me.GroupFilters.Rows(i).Cells(0).Value
        Next
        Me.CurrentGroupCollection.NodesResolved = False
        Me.GroupsChanged = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Asks before closing only when edits are pending; choosing Yes goes through Apply_Click.
    ''' </summary>
    Private Sub tarpGroup_Properties_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If Me.GroupsChanged Then
            If MsgBox("Do you want to apply changes?", MsgBoxStyle.YesNo) = vbYes Then
                Apply_Click(Apply, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Apply_Click writes the grid back to the collection and closes the form before the resolve
    ''' step runs.
    ''' </summary>
    Private Sub Resolve_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Resolve.Click
        Apply_Click(Apply, Nothing)
        Me.GroupsChanged = False
        Dim i As Integer
        If MsgBox("Do you wish to delete all nodes in groups before resolving the Group Filters?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            For i = 0 To tarpSession.tarpGroups.Count - 1
                ' Each group's node list becomes a one-element array before resolving. With No,
                ' nothing is cleared and the filters are resolved onto the nodes already held.
                tarpSession.tarpGroups(i).NodesInGroup = New String(0) {}
            Next
        End If
        tarpGlobals.CurSession.ResolveGroupFilterDefinitions()
        Exit Sub
    End Sub

    Private Sub Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Import.Click
        Dim FSO2 As New Common.FSO2, InRecord As String, myFile As Common.StreamReaderPlus, i As Integer
        With FileOpen
            ' Starts in the session file's folder when a session file name is set, otherwise in
            ' the dialog's last folder, or C:\ if it has none.
            If IsNothing(tarpSession.SessionFilename) OrElse tarpSession.SessionFilename = "" Then
                If .InitialDirectory = "" Then .InitialDirectory = "C:\"
            Else
                .InitialDirectory = FSO2.GetParentFolderName(tarpSession.SessionFilename)
            End If
            .FileName = ""
            .Filter = "All Files (*.*)|*.*|Group Files (*.txt)|*.txt"
            .FilterIndex = 2
            .Title = "Select Group Definitions Files"
            .ShowDialog()
        End With
        ' An empty file name means the dialog was cancelled.
        If FileOpen.FileName = "" Then Exit Sub
        'Open File
        If Not FSO2.FileExists(FileOpen.FileName) Then
            Exit Sub
        End If
        myFile = New Common.StreamReaderPlus(FileOpen.FileName)
        FileOpen.InitialDirectory = FSO2.GetParentFolderName(myFile.Filename)
        If IsNothing(myFile) Then
            Exit Sub
        End If

        Dim GroupName, GroupFilter As String
        ' Each line is "name|filter" and is split at the first "|", so the filter may itself
        ' contain "|"; for example "  Sub |A*,B*" gives the name "Sub" and the filter "A*,B*".
        ' Lines without "|" are skipped.
        Do
            InRecord = myFile.ReadLine
            If IsNothing(InRecord) Then Exit Do
            If InRecord.IndexOf("|") = -1 Then Continue Do

            GroupName = InRecord.Substring(0, InRecord.IndexOf("|")).Trim
            GroupFilter = InRecord.Substring(InRecord.IndexOf("|") + 1).Trim
            For i = 0 To Me.ExistingGroupList.GetUpperBound(0)
                ' Matching ignores case and indentation; every group with that name takes the
                ' filter, and a later line for the same name overwrites an earlier one.
                If Me.ExistingGroupList(i).ToUpper.Trim = GroupName.ToUpper.Trim Then
                    Me.ExistingGroupFilters(i) = GroupFilter
                End If
            Next
        Loop
        myFile.Close()

        ' Rows are rewritten in display order from the updated arrays, so imported filters show up
        ' at once.
        For i = 0 To Me.GroupSortIndexes.GetUpperBound(0)
            Me.GroupFilters.Rows(i).HeaderCell.Value = Me.ExistingGroupList(Me.GroupSortIndexes(i))
            Me.GroupFilters.Rows(i).Cells(0).Value = Me.ExistingGroupFilters(Me.GroupSortIndexes(i))
        Next
        Exit Sub
    End Sub

    ''' <summary>
    ''' Writes one "name|filter" line per grid row in display order with the indentation trimmed,
    ''' the same form Import reads.
    ''' </summary>
    Private Sub Export_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Export.Click
        Dim myFile As Common.StreamWriterPlus, OutRecord As String
        Dim FSO2 As New Common.FSO2, i As Integer
        With FileSave
            If IsNothing(tarpSession.SessionFilename) OrElse tarpSession.SessionFilename = "" Then
                If .InitialDirectory = "" Then .InitialDirectory = "C:\"
            Else
                .InitialDirectory = FSO2.GetParentFolderName(tarpSession.SessionFilename)
            End If
            .FileName = ""
            .Filter = "All Files (*.*)|*.*|Group Files (*.txt)|*.txt"
            .FilterIndex = 2
            .Title = "Select Group Definitions Files"
            .ShowDialog()
        End With
        If FileSave.FileName = "" Then Exit Sub

        myFile = New Common.StreamWriterPlus(FileSave.FileName, False)
        If IsNothing(myFile) Then
            Exit Sub
        End If
        FileSave.InitialDirectory = FSO2.GetParentFolderName(myFile.Filename)
        For i = 0 To Me.GroupSortIndexes.GetUpperBound(0)
            ' The cell text is written as it stands, so edits that have not been applied are
            ' exported too.
            OutRecord = Me.GroupFilters.Rows(i).HeaderCell.Value.Trim & "|" & Me.GroupFilters.Rows(i).Cells(0).Value
            myFile.WriteLine(OutRecord)
        Next
        myFile.Close()
    End Sub

End Class
End Namespace
