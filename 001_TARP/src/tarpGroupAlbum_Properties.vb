' Windows Forms dialog that edits one group album: its name, drawing file, output flags and its
' array of group views, each with a camera, target, twist, size and a list of group names. The
' constructor keeps a cloned snapshot and edits the passed album directly. Load fills the
' controls, and from then on the text box and check box change handlers write each edit straight
' back into the album. The handlers map a row in the view list, or in a view's group list, to
' array slot row + 1, so slot 0 of each array is outside the rows they edit. The drawing link
' NewTD is connected on demand, either to read the current view from the drawing or to show a
' stored one.
Namespace TARP
Public Class tarpGroupAlbum_Properties
    ''' <summary>
    ''' Snapshot cloned from the album at construction; the handlers below read and write only
    ''' CurrentGroupAlbum.
    ''' </summary>
    Public OriginalGroupAlbum As tarpSession.tarpGroupAlbumCollection.tarpGroupAlbum
    Public CurrentGroupAlbum As tarpSession.tarpGroupAlbumCollection.tarpGroupAlbum
    ''' <summary>
    ''' Cloned group collection that supplies names for the available list, the filter and ShowView.
    ''' </summary>
    Public CurrentGroups As tarpSession.tarpGroupCollection
    ''' <summary>
    ''' Set while txtViewName writes a renamed view back into lstViewList, so the
    ''' SelectedIndexChanged raised by that write does not reload the fields.
    ''' </summary>
    Public BypassGroupViewPopulation As Boolean = False


    Public Sub New(ByRef GroupAlbum As tarpSession.tarpGroupAlbumCollection.tarpGroupAlbum, Groups As tarpSession.tarpGroupCollection)
        Call Me.InitializeComponent()

        ' AlbumName is assigned again after Clone so the snapshot carries the caller's name
        ' whatever Clone copies; CurrentGroupAlbum below is the passed album itself, so the form's
        ' edits are made on it.
        OriginalGroupAlbum = GroupAlbum.Clone
        OriginalGroupAlbum.AlbumName = GroupAlbum.AlbumName
        CurrentGroupAlbum = GroupAlbum
        CurrentGroups = Groups.clone()

        Me.Text = "GroupAlbum Properties for " + GroupAlbum.AlbumName

    End Sub

    ''' <summary>
    ''' Assigning the text boxes and check boxes here can raise their change handlers, which write
    ''' the same values back; setting txtDwgFilename can connect NewTD if the file exists.
    ''' </summary>
    Private Sub tarpGroupAlbum_Properties_Load(sender As Object, e As EventArgs) Handles Me.Load
        With CurrentGroupAlbum
            Me.txtAlbumName.Text = .AlbumName
            Me.txtDwgFilename.Text = .DwgFilename

            Me.chkOutputToPPT.Checked = .OutputToPPT
            Me.chkOutputToXL.Checked = .OutputToXL
            Me.chkOutputToPNGs.Checked = .OutputToPNGs

            Dim i As Integer

            For i = 0 To CurrentGroups.Count - 1
                Me.lstAvailableGroupList.Items.Add(CurrentGroups(i).GroupName)
            Next i

            ' Views with an empty name are skipped, and other handlers read GroupViews(row + 1),
            ' so rows line up with slots while slot 0 alone has an empty name.
            For i = 0 To .GroupViews.GetUpperBound(0)
                If (.GroupViews(i).GroupViewName <> "") Then
                    Me.lstViewList.Items.Add(.GroupViews(i).GroupViewName)
                End If
            Next i

        End With
    End Sub


    Private Sub btnDwgFilename_Click(sender As Object, e As EventArgs) Handles btnDwgFilename.Click
        With Me.FileOpen
            .Title = "Please select DWG file"
            .FileName = ""
            .CheckFileExists = True
            .Filter = "All Files (*.*)|*.*"
            .Filter = .Filter & "|AutoCAD Drawing Files (*.dwg)|*.dwg"
            .FilterIndex = 2
            .ShowDialog()
            ' Setting the text box raises txtDwgFilename's TextChanged, which stores the path in
            ' the album and the connection config and may connect.
            If Dir(.FileName) <> "" Then
                Me.txtDwgFilename.Text = .FileName
            End If
        End With
    End Sub

    Private Sub btnAddGroupView_Click(sender As Object, e As EventArgs) Handles btnAddGroupView.Click
        Dim i As Integer
        Dim NewViewNo As Integer
        With Me.CurrentGroupAlbum
            ' Grows the array by one slot; the new view goes into the last slot.
            ReDim Preserve .GroupViews(.GroupViews.GetUpperBound(0) + 1)
            .GroupViews(CurrentGroupAlbum.GroupViews.GetUpperBound(0)) = New tarpSession.tarpGroupAlbumCollection.tarpGroupAlbum.tarpGroupView

            ' The number is one plus the count of names matching NewGroupView followed by a digit
            ' 1-9, e.g. with NewGroupView1 and NewGroupView2 present the new view becomes
            ' NewGroupView3; it comes from the count, not the highest number in use.
            NewViewNo = 1
            For i = 0 To .GroupViews.GetUpperBound(0)
                If (.GroupViews(i).GroupViewName Like "NewGroupView[1-9]*") Then
                    NewViewNo = NewViewNo + 1
                End If
            Next i

            .GroupViews(.GroupViews.GetUpperBound(0)).GroupViewName = "NewGroupView" + NewViewNo.ToString()
            Me.lstViewList.Items.Add("NewGroupView" + NewViewNo.ToString())
            ' Selecting the new last row raises SelectedIndexChanged, which loads slot Count (the
            ' array's upper bound) into the fields.
            Me.lstViewList.SelectedIndex = Me.lstViewList.Items.Count - 1

        End With
    End Sub

    Private Sub lstViewList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstViewList.SelectedIndexChanged
        If Me.BypassGroupViewPopulation = True Then
            Return
        End If

        Dim i As Integer

        ' Row r maps to GroupViews(r + 1), and sender is late-bound. Filling the text boxes raises
        ' their TextChanged handler, which writes the same values back.
        With Me.CurrentGroupAlbum.GroupViews(sender.selectedindex + 1)
            Me.txtViewName.Text = .GroupViewName
            Me.txtCameraX.Text = .CameraX.ToString()
            Me.txtCameraY.Text = .CameraY.ToString()
            Me.txtCameraZ.Text = .CameraZ.ToString()
            Me.txtTargetX.Text = .TargetX.ToString()
            Me.txtTargetY.Text = .TargetY.ToString()
            Me.txtTargetZ.Text = .TargetZ.ToString()

            Me.txtViewTwist.Text = .ViewTwist.ToString()
            Me.txtViewSize.Text = .ViewSize.ToString()

            Me.lstViewGroupList.Items.Clear()
            If IsNothing(.GroupList) Then Return

            ' An upper bound below 1 means the list holds at most slot 0, which the group rows
            ' (mapped to slot row + 1 in btnRemoveGroup) do not use, so nothing is listed.
            If .GroupList.GetUpperBound(0) < 1 Then Return

            For i = 0 To .GroupList.GetUpperBound(0)
                If (.GroupList(i) <> "") Then
                    Me.lstViewGroupList.Items.Add(.GroupList(i))
                End If
            Next i

        End With

    End Sub

    Private Sub btnAddGroupsToView_Click(sender As Object, e As EventArgs) Handles btnAddGroupsToView.Click
        Dim i As Integer, j As Integer
        ' Collects the selected names not yet in the view; it starts with 101 slots and grows by
        ' 100 when full.
        Dim NewGroupList(100) As String
        Dim ListCount As Integer

        If Me.lstViewList.SelectedIndex = -1 Then
            Return
        End If

        ListCount = 0

        For i = 0 To Me.lstAvailableGroupList.SelectedItems.Count - 1
            ' Linear search of the view's group list; when the loop finishes without Exit For, j
            ' ends at upper bound + 1, which marks the name as absent.
            For j = 0 To Me.CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1).GroupList.GetUpperBound(0)
                If Me.lstAvailableGroupList.SelectedItems(i) = Me.CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1).GroupList(j) Then
                    Exit For
                End If
            Next j

            If (j = Me.CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1).GroupList.GetUpperBound(0) + 1) Then
                If ListCount > NewGroupList.GetUpperBound(0) Then ReDim Preserve NewGroupList(ListCount + 100)
                NewGroupList(ListCount) = Me.lstAvailableGroupList.SelectedItems(i)
                ListCount = ListCount + 1
            End If
        Next i

        ' Trims to the names found; with none, ListCount - 1 is -1, the array becomes empty, and
        ' the append loop below does not run.
        ReDim Preserve NewGroupList(ListCount - 1)

        With CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1)
            ' Example: GroupList {"", "A"} with A and B selected gives NewGroupList {"B"} and
            ' ListCount 2, so the array grows to upper bound 2 and GroupList(2) = "B".
            ListCount = .GroupList.GetUpperBound(0) + 1
            ReDim Preserve .GroupList(ListCount + NewGroupList.GetUpperBound(0))
            For i = 0 To NewGroupList.GetUpperBound(0)
                .GroupList(ListCount + i) = NewGroupList(i)
                Me.lstViewGroupList.Items.Add(NewGroupList(i))
            Next i
        End With
    End Sub

    Private Sub btnRemoveGroup_Click(sender As Object, e As EventArgs) Handles btnRemoveGroup.Click
        Dim i As Integer, j As Integer

        'First, mark them for deletion
        For i = Me.lstViewGroupList.SelectedIndices.Count - 1 To 0 Step -1
            ' Walks the selections from last to first so that removing a list row does not shift
            ' the indices of rows still to be handled; row r marks GroupList(r + 1).
            CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1).GroupList(Me.lstViewGroupList.SelectedIndices(i) + 1) = "DELETE"
            Me.lstViewGroupList.Items.RemoveAt(Me.lstViewGroupList.SelectedIndices(i))
        Next i

        With Me.CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1)
            ' Compacts in place: j is the next write slot, and copying starts only after the first
            ' gap (i <> j). Example: {"", "DELETE", "B", "C"} becomes {"", "B", "C"}, with j
            ' ending at 3.
            j = 0
            For i = 0 To .GroupList.GetUpperBound(0)
                If .GroupList(i) = "DELETE" Then
                    Continue For
                Else
                    If i = j Then
                        j = j + 1
                    Else
                        .GroupList(j) = .GroupList(i)
                        j = j + 1
                    End If
                End If
            Next i
            ReDim Preserve .GroupList(j - 1)
        End With

    End Sub

    Private Sub lstViewGroupList_KeyUp(sender As Object, e As KeyEventArgs) Handles lstViewGroupList.KeyUp
        ' The Delete key acts like the remove button.
        If e.KeyValue = Keys.Delete Then Call Me.btnRemoveGroup_Click(Me.btnRemoveGroup, New System.EventArgs)
    End Sub

    Private Sub txtViewName_TextChanged(sender As Object, e As EventArgs) Handles txtViewName.TextChanged, txtCameraX.TextChanged, txtCameraY.TextChanged, txtCameraZ.TextChanged, txtTargetX.TextChanged, txtTargetY.TextChanged, txtTargetZ.TextChanged, txtViewTwist.TextChanged, txtViewSize.TextChanged, txtAlbumName.TextChanged, txtDwgFilename.TextChanged
        ' Empty text is ignored, so clearing a field leaves the stored value unchanged; sender is
        ' late-bound so one handler serves every listed text box.
        If (IsNothing(sender.text)) Then Return
        If (sender.text = "") Then Return

        Dim SelectedView As tarpSession.tarpGroupAlbumCollection.tarpGroupAlbum.tarpGroupView

        ' With no view selected this reads GroupViews(0); only the txtViewName case checks for
        ' that.
        SelectedView = Me.CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1)
        Select Case sender.name
            Case "txtViewName"
                If Me.lstViewList.SelectedIndex = -1 Then Return
                Me.BypassGroupViewPopulation = True  'set this to prevent an infinite loop
                SelectedView.GroupViewName = Me.txtViewName.Text
                Me.lstViewList.Items(Me.lstViewList.SelectedIndex) = Me.txtViewName.Text
                Me.BypassGroupViewPopulation = False
            ' Numeric fields are stored only when IsNumeric accepts the text, so text it rejects
            ' keeps the previous value.
            Case "txtCameraX" : If IsNumeric(Me.txtCameraX.Text) Then SelectedView.CameraX = CSng(Me.txtCameraX.Text)
            Case "txtCameraY" : If IsNumeric(Me.txtCameraY.Text) Then SelectedView.CameraY = CSng(Me.txtCameraY.Text)
            Case "txtCameraZ" : If IsNumeric(Me.txtCameraZ.Text) Then SelectedView.CameraZ = CSng(Me.txtCameraZ.Text)
            Case "txtTargetX" : If IsNumeric(Me.txtTargetX.Text) Then SelectedView.TargetX = CSng(Me.txtTargetX.Text)
            Case "txtTargetY" : If IsNumeric(Me.txtTargetY.Text) Then SelectedView.TargetY = CSng(Me.txtTargetY.Text)
            Case "txtTargetZ" : If IsNumeric(Me.txtTargetZ.Text) Then SelectedView.TargetZ = CSng(Me.txtTargetZ.Text)
            Case "txtViewTwist" : If IsNumeric(Me.txtViewTwist.Text) Then SelectedView.ViewTwist = CSng(Me.txtViewTwist.Text)
            Case "txtViewSize" : If IsNumeric(Me.txtViewSize.Text) Then SelectedView.ViewSize = CSng(Me.txtViewSize.Text)

            Case "txtAlbumName"
                Me.CurrentGroupAlbum.AlbumName = Me.txtAlbumName.Text
            Case "txtDwgFilename"
                Me.CurrentGroupAlbum.DwgFilename = Me.txtDwgFilename.Text
                ' The path goes to the connection config even when it is blank or missing; a
                ' connection is made only for an existing file and only when not already
                ' connected.
                Me.CurrentGroupAlbum.NewTD.ConnectConfig.DwgPathname = Me.CurrentGroupAlbum.DwgFilename

                If Me.CurrentGroupAlbum.DwgFilename.Trim = "" Then Return
                If Dir(Me.CurrentGroupAlbum.DwgFilename) = "" Then Return

                If (Me.CurrentGroupAlbum.NewTD.IsConnected = False) Then
                    Me.CurrentGroupAlbum.NewTD.Connect()
                End If

        End Select
    End Sub

    Private Sub btnDeleteGroupView_Click(sender As Object, e As EventArgs) Handles btnDeleteGroupView.Click
        Dim i As Integer, j As Integer
        If Me.lstViewList.SelectedIndex = -1 Then Return
        With Me.CurrentGroupAlbum
            ' Shifts every view after the selected slot down by one, copying each field and giving
            ' the target a fresh array of the source's group names; the last slot is then dropped.
            ' Example: with slots 0-3 and row 1 selected, slot 3 is copied into slot 2 and the
            ' array shrinks to upper bound 2.
            For i = Me.lstViewList.SelectedIndex + 1 To .GroupViews.GetUpperBound(0) - 1
                .GroupViews(i).GroupViewName = .GroupViews(i + 1).GroupViewName
                .GroupViews(i).CameraX = .GroupViews(i + 1).CameraX
                .GroupViews(i).CameraY = .GroupViews(i + 1).CameraY
                .GroupViews(i).CameraZ = .GroupViews(i + 1).CameraZ
                .GroupViews(i).TargetX = .GroupViews(i + 1).TargetX
                .GroupViews(i).TargetY = .GroupViews(i + 1).TargetY
                .GroupViews(i).TargetZ = .GroupViews(i + 1).TargetZ
                .GroupViews(i).ViewTwist = .GroupViews(i + 1).ViewTwist
                .GroupViews(i).ViewSize = .GroupViews(i + 1).ViewSize

                ReDim .GroupViews(i).GroupList(.GroupViews(i + 1).GroupList.GetUpperBound(0))
                For j = 0 To .GroupViews(i).GroupList.GetUpperBound(0)
                    .GroupViews(i).GroupList(j) = .GroupViews(i + 1).GroupList(j)
                Next j
            Next i

            ReDim Preserve .GroupViews(.GroupViews.GetUpperBound(0) - 1)
        End With
        ' Removing the row can change the selection, which reloads the fields from the view now at
        ' that row.
        Me.lstViewList.Items.RemoveAt(Me.lstViewList.SelectedIndex)


    End Sub

    Private Sub lstViewList_KeyUp(sender As Object, e As KeyEventArgs) Handles lstViewList.KeyUp
        ' The Delete key deletes the selected view, as the button does.
        If e.KeyValue = Keys.Delete Then Call Me.btnDeleteGroupView_Click(Me.btnDeleteGroupView, New System.EventArgs)
    End Sub

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        Me.lstAvailableGroupList.Items.Clear()
        Dim i As Integer
        For i = 0 To CurrentGroups.Count - 1
            ' Like treats the filter text as a pattern, so ?, # and [ ] in it act as wildcards; an
            ' empty filter gives ** and lists every group.
            If CurrentGroups(i).GroupName Like "*" + Me.txtFilter.Text.Trim() + "*" Then
                Me.lstAvailableGroupList.Items.Add(CurrentGroups(i).GroupName)
            End If
        Next i
    End Sub

    Private Sub chkOutputToPPT_CheckedChanged(sender As Object, e As EventArgs) Handles chkOutputToPPT.CheckedChanged, chkOutputToXL.CheckedChanged, chkOutputToPNGs.CheckedChanged
        ' Routes by the sender's control name, so each check box updates only its own flag.
        Select Case sender.name
            Case "chkOutputToPPT"
                Me.CurrentGroupAlbum.OutputToPPT = Me.chkOutputToPPT.Checked
            Case "chkOutputToXL"
                Me.CurrentGroupAlbum.OutputToXL = Me.chkOutputToXL.Checked
            Case "chkOutputToPNGs"
                Me.CurrentGroupAlbum.OutputToPNGs = Me.chkOutputToPNGs.Checked
        End Select
    End Sub

    Private Sub btnGetFromACAD_Click(sender As Object, e As EventArgs) Handles btnGetFromACAD.Click

        ' Checks the path held by the connection config, which the txtDwgFilename handler keeps in
        ' step with the text box.
        If IsNothing(Me.CurrentGroupAlbum.NewTD.ConnectConfig.DwgPathname) OrElse Me.CurrentGroupAlbum.NewTD.ConnectConfig.DwgPathname = "" Then
            MsgBox("No DWG file selected")
            Return
        End If
        If Dir(Me.CurrentGroupAlbum.NewTD.ConnectConfig.DwgPathname) = "" Then
            MsgBox("DWG file not found:" & Me.CurrentGroupAlbum.NewTD.ConnectConfig.DwgPathname.ToString())
            Return
        End If

        If Me.CurrentGroupAlbum.NewTD.IsConnected = False Then
            Me.CurrentGroupAlbum.NewTD.Connect()
        End If

        ' Asks the drawing for the four view variables in this order; their replies are read back
        ' from the command history below.
        Me.CurrentGroupAlbum.NewTD.SendCommand("TARGET VIEWDIR VIEWTWIST VIEWSIZE ", True, 1000)

        ' Drops & and carriage returns and splits on line feeds, giving one entry per history
        ' line.
        Dim CmdLines As String() = Me.CurrentGroupAlbum.NewTD.GetCommandHistory().Replace("&", "").Replace(Chr(13), "").Split(Chr(10))
        Dim i As Integer
        ' Reads from the newest line backwards so each variable takes its latest value; TARGET was
        ' requested first, so reaching it ends the scan before older history can overwrite
        ' anything. A line such as VIEWSIZE = 12.5 yields 12.5.
        For i = CmdLines.GetUpperBound(0) To 0 Step -1
            CmdLines(i) = CmdLines(i).Replace("(read only)", "").Trim()
            If (CmdLines(i) Like "VIEWSIZE*" And CmdLines(i).IndexOf("=") <> -1) Then
                Me.txtViewSize.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Trim()

            ElseIf (CmdLines(i) Like "VIEWTWIST*" And CmdLines(i).IndexOf("=") <> -1) Then
                Me.txtViewTwist.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Trim()

            ElseIf (CmdLines(i) Like "VIEWDIR*" And CmdLines(i).IndexOf("=") <> -1) Then
                ' VIEWDIR values go to the camera fields and must hold three comma-separated
                ' parts; setting each text box raises TextChanged, which stores the value through
                ' SelectedView if it is numeric.
                Me.txtCameraX.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Split(","c)(0).Trim()
                Me.txtCameraY.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Split(","c)(1).Trim()
                Me.txtCameraZ.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Split(","c)(2).Trim()

            ElseIf (CmdLines(i) Like "TARGET*" And CmdLines(i).IndexOf("=") <> -1) Then
                Me.txtTargetX.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Split(","c)(0).Trim()
                Me.txtTargetY.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Split(","c)(1).Trim()
                Me.txtTargetZ.Text = CmdLines(i).Substring(CmdLines(i).IndexOf("=") + 1).Split(","c)(2).Trim()
                Exit For

            End If
        Next i
    End Sub

    Private Sub btnShow_Click(sender As Object, e As EventArgs) Handles btnShow.Click
        If lstViewList.SelectedIndex = -1 Then Return
        ' Hands the drawing link and the group copy to the selected view's ShowView.
        CurrentGroupAlbum.GroupViews(Me.lstViewList.SelectedIndex + 1).ShowView(Me.CurrentGroupAlbum.NewTD, Me.CurrentGroups)
    End Sub
End Class
End Namespace
