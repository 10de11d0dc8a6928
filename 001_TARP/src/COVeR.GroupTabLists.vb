' Runs the group editing panel of the COVeR form: a tree of group names (GroupList) and a list
' view of nodes (NodesInGroup). Selecting a tree node fills the list with that group's members, or
' with the nodes that are in no group. Pressing Delete in the list removes the selected members
' from the group's array in CoverData. Mouse handlers on the list build range selection and
' Ctrl-toggle selection through the shared fields oStart, oEnd, NodesInGroup_HasMoved and
' InitialSelectionState, and start a drag onto the tree. The tree's DragEnter sets Dragging so
' that AfterSelect skips rebuilding the list while DragOver moves the tree selection under the
' cursor.
Imports TARP.Common

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

#Region " Global Declarations "
#End Region

#Region " Event Handlers "
    ''' <summary>
    ''' Every key release on the group tree is written to the keystroke ring log, and Delete is
    ''' routed to the same code the toolbar's Delete button runs.
    ''' </summary>
    Private Sub GroupList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles GroupList.KeyUp
        On Error GoTo ErrorHandler

        ' The ring index is advanced before each write and wraps back to 1 once it passes the
        ' array's upper bound. With an upper bound of 100, index 100 becomes 101 and then resets
        ' to 1, so slot 0 is never written.
        If IsNothing(CoverKeystrokeIndex) Then CoverKeystrokeIndex = 0

        CoverKeystrokeIndex = CoverKeystrokeIndex + 1
        If CoverKeystrokeIndex > CoverKeystrokeLog.GetUpperBound(0) Then CoverKeystrokeIndex = 1
        CoverKeystrokeLog(CoverKeystrokeIndex) = "GroupList_KeyUp: " & e.KeyValue

        ' The toolbar's Delete button handler is reused as if the button had been clicked.
        If e.KeyValue = Keys.Delete Then
            GroupToolbar_ButtonClick(GTB_Delete, New System.Windows.Forms.ToolBarButtonClickEventArgs(GTB_Delete))
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in GroupList_KeyUp Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Refills the NodesInGroup list whenever the tree selection changes. A group node shows its
    ''' members. "Not In Group" and the "Groups" root show every sorted node that no group contains.
    ''' </summary>
    Private Sub GroupList_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles GroupList.AfterSelect
        Dim i As Integer
        Dim j As Integer
        Dim s As Integer
        Dim AllGroupedNodes() As String

        ' DragOver changes SelectedNode while a drag hovers over the tree. Leaving here keeps the
        ' list as it was, instead of rebuilding it for each node the pointer passes over.
        If Dragging Then Exit Sub

        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_AfterSelect: " & sender.selectednode.text

        ' Flattens the members of all groups into one array, growing it 1000 slots at a time. Each
        ' group's NodesInGroup is read from index 1, so its slot 0 is skipped.
        ReDim AllGroupedNodes(1000)
        s = 0
        For i = 0 To CoverData.Groups.Count - 1
            For j = 1 To CoverData.Groups.Item(i).NodesInGroup.GetUpperBound(0)
                AllGroupedNodes(s) = CoverData.Groups.Item(i).NodesInGroup(j)
                s = s + 1
                If s > AllGroupedNodes.GetUpperBound(0) Then ReDim Preserve AllGroupedNodes(s + 1000)
            Next j
        Next i
        ' s becomes the last filled index. With no grouped nodes it is -1, and ReDim Preserve to
        ' -1 leaves an empty array. The s = -1 test below depends on this.
        s = s - 1
        ReDim Preserve AllGroupedNodes(s)

        ' With no sorted node list, or one of at most one entry, the list view is left as it was.
        If IsNothing(CoverData.Temps.NodeListSorted) Then Exit Sub
        If CoverData.Temps.NodeListSorted.GetUpperBound(0) < 1 Then Exit Sub

        ' The root "Groups" node is treated the same as "Not In Group": both list ungrouped nodes.
        If GroupList.SelectedNode.Text = "Not In Group" Or GroupList.SelectedNode.Text = "Groups" Then
            If s = -1 Then
                NodesInGroup.Items.Clear()
                ' The "Node" column is added only while the view has at most one column, so
                ' repeated selections do not stack duplicate columns.
                If NodesInGroup.Columns.Count <= 1 Then NodesInGroup.Columns.Add("Node", 800, HorizontalAlignment.Left)
                Dim nrNodesInGroup As New NodeRange
                ' The filter text is parsed as an upper-case node range. A TextRange of "Error"
                ' means it could not be used, and then every node is listed unfiltered.
                Call nrNodesInGroup.StoreRange(txtFilter.Text.ToUpper, Nothing)
                ' The filter applies only under "Not In Group", and only when no group has members
                ' yet. Once groups have members, the branch below ignores the filter.
                If (nrNodesInGroup.TextRange = "Error") Or (GroupList.SelectedNode.Text <> "Not In Group") Then
                    For j = 0 To CoverData.Temps.NodeListSorted.GetUpperBound(0)
                        NodesInGroup.Items.Add(CoverData.Temps.NodeListSorted(j))
                    Next j
                Else
                    For j = 0 To CoverData.Temps.NodeListSorted.GetUpperBound(0)
                        If nrNodesInGroup.CheckRange(CoverData.Temps.NodeListSorted(j), True) = True Then
                            NodesInGroup.Items.Add(CoverData.Temps.NodeListSorted(j))
                        End If
                    Next j
                End If
            Else
                ' The grouped names are sorted with the same LongThenString comparison that
                ' BinarySearch uses below. The search needs this sorted order to find entries.
                QuickSort(AllGroupedNodes, 0, s, True, CompareOptions.LongThenString, "Unknown", False)
                NodesInGroup.Items.Clear()
                If NodesInGroup.Columns.Count <= 1 Then NodesInGroup.Columns.Add("Node", 800, HorizontalAlignment.Left)
                If Not IsNothing(CoverData.Temps) Then
                    For j = 0 To CoverData.Temps.NodeListSorted.GetUpperBound(0)
                        ' A result of -1 means the node appears in no group, so it belongs in the
                        ' ungrouped list.
                        If BinarySearch(CoverData.Temps.NodeListSorted(j), AllGroupedNodes, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                            NodesInGroup.Items.Add(CoverData.Temps.NodeListSorted(j))
                        End If
                    Next j
                End If
            End If
        Else
            NodesInGroup.Items.Clear()
            If NodesInGroup.Columns.Count <= 1 Then NodesInGroup.Columns.Add("Node", 800, HorizontalAlignment.Left)
            ' Any other tree node is looked up as a group by its text, and its members from index
            ' 1 upward are listed.
            For j = 1 To CoverData.Groups.Item(GroupList.SelectedNode.Text).NodesInGroup.GetUpperBound(0)
                NodesInGroup.Items.Add(CoverData.Groups.Item(GroupList.SelectedNode.Text).NodesInGroup(j))
            Next j
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in GroupList_AfterSelect Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    Private Sub NodesInGroup_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NodesInGroup.KeyUp
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        On Error GoTo ErrorHandler

        If IsNothing(CoverKeystrokeIndex) Then CoverKeystrokeIndex = 0

        CoverKeystrokeIndex = CoverKeystrokeIndex + 1
        If CoverKeystrokeIndex > CoverKeystrokeLog.GetUpperBound(0) Then CoverKeystrokeIndex = 1
        CoverKeystrokeLog(CoverKeystrokeIndex) = "NodesInGroup_KeyUp: " & CType(e.KeyCode, String)


        ' Delete removes the selected list items from the group currently selected in the tree.
        ' Nothing changes while IsRunning is set.
        If e.KeyCode = System.Windows.Forms.Keys.Delete Then
            If IsRunning Then Exit Sub
            ' The search loop ends with i equal to Count when no group name matches, for example
            ' when the root is selected. In that case nothing is deleted.
            For i = 0 To CoverData.Groups.Count - 1
                If GroupList.SelectedNode.Text = CoverData.Groups.Item(i).GroupName Then Exit For
            Next i
            If i = CoverData.Groups.Count Then
                Exit Sub
            End If
            ' Each member that matches any selected item is blanked in place. Exit For stops
            ' checking further selected items once one matches.
            For j = 1 To CoverData.Groups.Item(i).NodesInGroup.GetUpperBound(0)
                For k = 0 To NodesInGroup.SelectedItems.Count - 1
                    If CoverData.Groups.Item(i).NodesInGroup(j) = NodesInGroup.SelectedItems(k).Text Then
                        CoverData.Groups.Item(i).NodesInGroup(j) = ""
                        Exit For
                    End If
                Next k
            Next j
            ' Compacts the array by shifting non-blank entries down to write position k, which
            ' starts at 1. Example: [_, A, "", C] keeps A at 1 (k becomes 2), skips the blank,
            ' copies C into slot 2 (k becomes 3), and ends as [_, A, C].
            k = 1
            For j = 1 To CoverData.Groups.Item(i).NodesInGroup.GetUpperBound(0)
                If CoverData.Groups.Item(i).NodesInGroup(j) <> "" And k = j Then
                    k = k + 1
                ElseIf CoverData.Groups.Item(i).NodesInGroup(j) <> "" And k <> j Then
                    CoverData.Groups.Item(i).NodesInGroup(k) = CoverData.Groups.Item(i).NodesInGroup(j)
                    k = k + 1
                End If
            Next
            ' The array is cut to k - 1, so slot 0 survives. Blank entries that were already in
            ' the group are dropped as well.
            ReDim Preserve CoverData.Groups.Item(i).NodesInGroup(k - 1)
            ' Items are removed from the end toward the front, so removing one does not shift the
            ' indices still to be visited.
            For i = NodesInGroup.Items.Count - 1 To 0 Step -1
                If NodesInGroup.Items(i).Selected = True Then NodesInGroup.Items.RemoveAt(i)
            Next i

            Exit Sub
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in NodesInGroup_KeyUp Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' A left press records the item under the pointer as the start of a selection sweep and resets
    ''' the moved flag. A press with nothing under the pointer stops after the tree's current text
    ''' is saved in GroupList.Tag.
    ''' </summary>
    Private Sub ListView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NodesInGroup.MouseDown
        If IsRunning Then Exit Sub
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "ListView_MouseDown"

        If e.Button = MouseButtons.Left Then
            Dim objDragData As String
            oStart = NodesInGroup.GetItemAt(e.X, e.Y)
            NodesInGroup_HasMoved = False
            objDragData = "Dummy"
            ' The selected group's name is kept in the tree's Tag while a drag may follow, because
            ' DragOver will change the tree selection.
            GroupList.Tag = GroupList.SelectedNode.Text
            If IsNothing(oStart) Then Exit Sub
            ' A drag starts only when an already selected item is pressed without Ctrl. Other
            ' presses fall through to the selection sweep in MouseMove and MouseUp. DoDragDrop
            ' does not return until the drag ends. The payload only needs to be text, because
            ' DragEnter checks nothing else.
            If CtrlDown = False And oStart.Selected = True Then
                NodesInGroup.DoDragDrop(objDragData, DragDropEffects.Copy)
            End If
        ElseIf e.Button = MouseButtons.Right Then
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in ListView_MouseDown Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' When the list raises ItemDrag, the dragged item replaces the sweep start and the cursor is
    ''' reset to the arrow.
    ''' </summary>
    Private Sub ListView_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles NodesInGroup.ItemDrag
        If IsRunning Then Exit Sub
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "ListView_ItemDrag"

        If e.Button = MouseButtons.Left Then
            oStart = e.Item
            NodesInGroup.Cursor = Cursors.Arrow
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in ListView_ItemDrag Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Updates the selection live while the left button is held after a press on an item. Unlike
    ''' the other mouse handlers it runs even while IsRunning is set.
    ''' </summary>
    Private Sub ListView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NodesInGroup.MouseMove
        Dim s As Integer

        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "ListView_MouseMove"

        If e.Button = MouseButtons.Left And Not IsNothing(oStart) Then
            oEnd = NodesInGroup.GetItemAt(e.X, e.Y)
            ' If the pointer leaves all items, tracking is cancelled by clearing oStart. Later
            ' moves and MouseUp then do nothing until the next press.
            If IsNothing(oEnd) Then
                oStart = Nothing
                Exit Sub
            End If
            ' NodesInGroup_HasMoved stays True even if the pointer comes back to the start item.
            ' This is what lets a drag that returns to its start toggle that item.
            If oStart.Index <> oEnd.Index Then NodesInGroup_HasMoved = True

            ' Ctrl-sweep: the selection recorded at the last Ctrl MouseUp is the baseline, and the
            ' swept range is inverted against it.
            If CtrlDown = True And Not IsNothing(InitialSelectionState) Then
                Dim j As Integer
                For j = 0 To InitialSelectionState.GetUpperBound(0)
                    ' Restores every baseline item. The one exception is a baseline item that is
                    ' both the start and the current item; after movement it is flipped instead.
                    If InitialSelectionState(j) = oEnd.Index And oEnd.Index = oStart.Index Then
                        If NodesInGroup_HasMoved = True Then NodesInGroup.Items(oEnd.Index).Selected = Not (NodesInGroup.Items(oEnd.Index).Selected)
                    Else
                        NodesInGroup.Items(InitialSelectionState(j)).Selected = True
                    End If
                Next j

                If oStart.Index = oEnd.Index Then
                    ' Back on the start item after moving, that item ends up selected exactly when
                    ' it was not in the baseline.
                    If NodesInGroup_HasMoved = True Then NodesInGroup.Items(oEnd.Index).Selected = (Array.IndexOf(InitialSelectionState, oEnd.Index) < 0)
                    Exit Sub
                ElseIf oStart.Index < oEnd.Index Then
                    Dim isSelected() As Boolean
                    ' Each index in the range is selected unless it is in the baseline. The early
                    ' exit on a baseline value above the range assumes the indices are ascending.
                    ' Example: baseline {2,5}, sweep 3 to 6 → 3, 4 and 6 become selected, 5 is
                    ' cleared, and 2 stays selected from the restore loop.
                    ReDim isSelected(oEnd.Index - oStart.Index)
                    For s = oStart.Index To oEnd.Index
                        isSelected(s - oStart.Index) = True
                        For j = 0 To InitialSelectionState.GetUpperBound(0)
                            If InitialSelectionState(j) > oEnd.Index Then
                                isSelected(s - oStart.Index) = True
                                Exit For
                            ElseIf InitialSelectionState(j) < oStart.Index Then
                                Continue For
                            ElseIf s = InitialSelectionState(j) Then
                                isSelected(s - oStart.Index) = False
                                Exit For
                            End If
                        Next j
                    Next s
                    For s = 0 To oEnd.Index - oStart.Index
                        NodesInGroup.Items(oStart.Index + s).Selected = isSelected(s)
                    Next s
                Else
                    ' Mirror of the case above for a sweep that runs upward, from a higher start
                    ' index to a lower current index.
                    Dim isSelected() As Boolean
                    ReDim isSelected(oStart.Index - oEnd.Index)
                    For s = oEnd.Index To oStart.Index
                        isSelected(s - oEnd.Index) = True
                        For j = 0 To InitialSelectionState.GetUpperBound(0)
                            If InitialSelectionState(j) > oStart.Index Then
                                isSelected(s - oEnd.Index) = True
                                Exit For
                            ElseIf InitialSelectionState(j) < oEnd.Index Then
                                Continue For
                            ElseIf s = InitialSelectionState(j) Then
                                isSelected(s - oEnd.Index) = False
                                Exit For
                            End If
                        Next j
                    Next s
                    For s = 0 To oStart.Index - oEnd.Index
                        NodesInGroup.Items(oEnd.Index + s).Selected = isSelected(s)
                    Next s
                End If
            Else
                ' Without Ctrl, every item between start and pointer is selected. Nothing is ever
                ' deselected, so pulling back does not shrink the selection.
                If oStart.Index = oEnd.Index Then
                    Exit Sub
                ElseIf oStart.Index < oEnd.Index Then
                    For s = oStart.Index To oEnd.Index
                        NodesInGroup.Items(s).Selected = True
                    Next s
                Else
                    For s = oStart.Index To oEnd.Index Step -1
                        NodesInGroup.Items(s).Selected = True
                    Next s
                End If
            End If
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in ListView_MouseMove Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Applies the same sweep rules as MouseMove once more at release, then ends the sweep. After a
    ''' Ctrl-sweep, the result is stored as the new baseline.
    ''' </summary>
    Private Sub ListView_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NodesInGroup.MouseUp
        If IsRunning Then Exit Sub
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "ListView_MouseUp"

        If e.Button = MouseButtons.Left And Not IsNothing(oStart) Then
            oEnd = NodesInGroup.GetItemAt(e.X, e.Y)
            If IsNothing(oEnd) Then
                oStart = Nothing
                Exit Sub
            End If

            Dim s As Integer
            If CtrlDown = True And Not IsNothing(InitialSelectionState) Then
                Dim j As Integer
                For j = 0 To InitialSelectionState.GetUpperBound(0)
                    If InitialSelectionState(j) = oEnd.Index And oEnd.Index = oStart.Index Then
                        If NodesInGroup_HasMoved = True Then NodesInGroup.Items(oEnd.Index).Selected = Not (NodesInGroup.Items(oEnd.Index).Selected)
                    Else
                        NodesInGroup.Items(InitialSelectionState(j)).Selected = True
                    End If
                Next j

                If oStart.Index = oEnd.Index Then
                    If NodesInGroup_HasMoved = True Then NodesInGroup.Items(oEnd.Index).Selected = (Array.IndexOf(InitialSelectionState, oEnd.Index) < 0)
                Else
                    If oStart.Index < oEnd.Index Then
                        Dim isSelected() As Boolean
                        ReDim isSelected(oEnd.Index - oStart.Index)
                        For s = oStart.Index To oEnd.Index
                            isSelected(s - oStart.Index) = True
                            For j = 0 To InitialSelectionState.GetUpperBound(0)
                                If InitialSelectionState(j) > oEnd.Index Then
                                    isSelected(s - oStart.Index) = True
                                    Exit For
                                ElseIf InitialSelectionState(j) < oStart.Index Then
                                    Continue For
                                ElseIf s = InitialSelectionState(j) Then
                                    isSelected(s - oStart.Index) = False
                                    Exit For
                                End If
                            Next j
                        Next s
                        For s = 0 To oEnd.Index - oStart.Index
                            NodesInGroup.Items(oStart.Index + s).Selected = isSelected(s)
                        Next s
                    Else
                        If Not IsNothing(InitialSelectionState) Then
                            Dim isSelected() As Boolean
                            ReDim isSelected(oStart.Index - oEnd.Index)
                            For s = oEnd.Index To oStart.Index
                                isSelected(s - oEnd.Index) = True
                                For j = 0 To InitialSelectionState.GetUpperBound(0)
                                    If InitialSelectionState(j) > oStart.Index Then
                                        isSelected(s - oEnd.Index) = True
                                        Exit For
                                    ElseIf InitialSelectionState(j) < oEnd.Index Then
                                        Continue For
                                    ElseIf s = InitialSelectionState(j) Then
                                        isSelected(s - oEnd.Index) = False
                                        Exit For
                                    End If
                                Next j
                            Next s
                            For s = 0 To oStart.Index - oEnd.Index
                                NodesInGroup.Items(oEnd.Index + s).Selected = isSelected(s)
                            Next s
                        End If
                    End If
                End If
                ' Takes a new baseline from the current selection. An empty selection gives a
                ' zero-length array rather than Nothing, so the next Ctrl-sweep still takes the
                ' Ctrl path.
                ReDim InitialSelectionState(NodesInGroup.SelectedIndices.Count - 1)
                For s = 0 To NodesInGroup.SelectedIndices.Count - 1
                    InitialSelectionState(s) = NodesInGroup.SelectedIndices(s)
                Next s
                oStart = Nothing
                oEnd = Nothing
                NodesInGroup_HasMoved = False
            ElseIf oStart.Index = oEnd.Index Then
                Exit Sub
            Else
                If oStart.Index < oEnd.Index Then
                    For s = oStart.Index To oEnd.Index
                        ' This guard stops the loop if an index ever falls below zero.
                        If s < 0 Then Exit For
                        NodesInGroup.Items(s).Selected = True
                    Next s
                Else
                    For s = oStart.Index To oEnd.Index Step -1
                        If s < 0 Then Exit For
                        NodesInGroup.Items(s).Selected = True
                    Next s
                End If
                oStart = Nothing
                oEnd = Nothing
                NodesInGroup_HasMoved = False
            End If
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in ListView_MouseUp Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Entering the tree during a drag sets Dragging, which makes AfterSelect return early. Only
    ''' text data is accepted, as a copy.
    ''' </summary>
    Private Sub TreeView_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GroupList.DragEnter
        If IsRunning Then Exit Sub
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_DragEnter"

        Dragging = True

        If e.Data.GetDataPresent(DataFormats.Text) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If

        Exit Sub
ErrorHandler:
        MsgBox("Error in TreeView_DragEnter Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Highlights the tree node under the drag pointer by making it the selected node.
    ''' </summary>
    Private Sub TreeView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GroupList.DragOver
        Dim ScreenPoint As Point
        Dim ClientPoint As Point
        Dim pN As String
        If IsRunning Then Exit Sub
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0

        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_DragOver"

        ' The X and Y of DragEventArgs are screen coordinates, so they are converted to
        ' tree-client coordinates before the node lookup.
        ScreenPoint.X = e.X
        ScreenPoint.Y = e.Y
        ClientPoint = GroupList.PointToClient(ScreenPoint)
        If IsNothing(GroupList.GetNodeAt(ClientPoint)) Then Exit Sub

        pN = GroupList.GetNodeAt(ClientPoint).Text
        ' The node is found again by its text through GetNodeFromName. Because Dragging is set,
        ' this selection change does not refill the list.
        GroupList.SelectedNode = GetNodeFromName(pN, GroupList, Nothing, False)

        Exit Sub
ErrorHandler:
        MsgBox("Error in TreeView_DragOver Method:" & vbCrLf & Err.Description)
        Exit Sub
    End Sub

#End Region

End Class
End Namespace
