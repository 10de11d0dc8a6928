' Handles drag-and-drop on the group tree and rebuilds the group branches of a second tree from
' the group data. Dropping a group node onto another group re-parents it and rebuilds its
' colon-separated full name from its new ancestors. Dropping selected items from the member list
' onto a group adds them to that group and takes them out of any other group that held them. Each
' handler records its name in a wrap-around GUI log and does its real work after the error label,
' so a runtime error ends in a message box. AddGroupsToTree and AddSuperGroupsToTree rebuild
' TempTree's second and third top-level branches level by level, so each parent exists before its
' children are found by backslash path.
Imports System.ComponentModel
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form


#Region " DRAG AND DROP FUNCTIONALITY "

    ''' <summary>
    ''' Ends a drag on GroupList and takes one of two paths: moving a group node (oTVStart) within
    ''' the tree, or assigning items selected in the NodesInGroup list to the group under the drop
    ''' point. In both paths it clears Dragging and marks GroupsChanged, except where it returns
    ''' early.
    ''' </summary>
    Private Sub TreeView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles GroupList.DragDrop

        ' Drops are ignored entirely while IsRunning is set.
        If IsRunning Then Exit Sub

        On Error GoTo ErrorHandler


        ' Log writes start at slot 1 and wrap back to 1 past the upper bound, so with an upper
        ' bound of 3 the slots go 1, 2, 3, 1 and slot 0 is not written by this counter.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_DragDrop"


' Normal flow falls through to this label with Err.Number at 0 and runs the Else branch; a runtime
' error jumps here with Err.Number set and only the message is shown.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in TreeView_DragDrop Method:" & ControlChars.CrLf & Err.Description)
        Else
            Dim NewGroupName As String
            Dim SelectedNode As String

            Dim iGroupIndex As Integer
            Dim iNodeIndex As Integer
            Dim iTemp As Integer
            Dim oldGroup As String

            Dim RemAfterSelect As Boolean


            ' A group node was dragged inside the tree when the sender is GroupList and a start
            ' node is held; any other drop is treated as list items dropped onto a group.
            If sender.name = "GroupList" And Not IsNothing(oTVStart) Then
                ' Dropping onto the "Not In Group" node does nothing, and Dragging is left as it
                ' was.
                If sender.selectednode.text <> "Not In Group" Then

                    If IsNothing(oTVStart) Then Exit Sub

                    ' A group cannot be moved onto itself or onto one of its own descendants.
                    Dim oCheck As System.Windows.Forms.TreeNode = sender.selectednode
                    ' Walks from the drop target up to the tree root; meeting the dragged node
                    ' means the target is the node itself or one of its descendants, which would
                    ' detach the subtree into itself.
                    Do Until IsNothing(oCheck)
                        If oCheck Is oTVStart Then
                            Dragging = False
                            Exit Sub
                        End If
                        oCheck = oCheck.Parent
                    Loop

                    ' A drop on the "Groups" node makes the group top-level, marked by the parent
                    ' name "Root", and its full name is just its own name.
                    If sender.selectednode.text = "Groups" Then
                        CoverData.Groups(oTVStart.Text).ParentGroup = "Root"
                        CoverData.Groups(oTVStart.Text).FullGroupName = oTVStart.Text
                    Else
                        CoverData.Groups(oTVStart.Text).ParentGroup = sender.selectednode.text
                        CoverData.Groups(oTVStart.Text).FullGroupName = sender.selectednode.text & ":" & oTVStart.Text

                        ' Prefixes each further ancestor until one whose parent is "Root". For C
                        ' dropped on B, with B's parent A and A's parent Root: "B:C" becomes
                        ' "A:B:C", then A's parent is Root and the loop stops.
                        Dim sParent As String = sender.selectednode.text
                        Do Until IsNothing(CoverData.Groups(sParent).ParentGroup)
                            If CoverData.Groups(sParent).ParentGroup = "Root" Then Exit Do
                            CoverData.Groups(oTVStart.Text).FullGroupName = CoverData.Groups(sParent).ParentGroup & ":" & CoverData.Groups(oTVStart.Text).FullGroupName
                            sParent = CoverData.Groups(sParent).ParentGroup
                        Loop
                    End If
                    ' Removing and re-adding the tree node carries its whole subtree along, so
                    ' child groups follow in the tree, though only the moved group's own
                    ' ParentGroup and FullGroupName are rewritten.
                    oTVStart.Remove()
                    sender.selectednode.nodes.add(oTVStart)
                    GroupsChanged = True
                    Dragging = False

                    ' Reselects the moved group by name so the selection follows it to its new
                    ' place.
                    GroupList.SelectedNode = GetNodeFromName(oTVStart.Text, GroupList, Nothing, False)
                End If
            Else

                ' Looks up the group whose name matches the selected tree node; when nothing
                ' matches, the loop exits with the index equal to Count, as on the "Groups" or
                ' "Not In Group" nodes.
                For iGroupIndex = 0 To CoverData.Groups.Count - 1
                    If GroupList.SelectedNode.Text = CoverData.Groups(iGroupIndex).GroupName Then
                        Exit For
                    End If
                Next iGroupIndex
                If iGroupIndex = CoverData.Groups.Count Then
                    Dragging = False
                    Exit Sub
                End If

                ' The target name is captured here because iGroupIndex is reused as the counter of
                ' the selected-items loop below.
                NewGroupName = CoverData.Groups(iGroupIndex).GroupName
                '=============================================

                For iGroupIndex = 0 To NodesInGroup.SelectedItems.Count - 1

                    ' For each selected list item, every group's member array is searched;
                    ' RemAfterSelect stays True only when no group holds the item.
                    SelectedNode = NodesInGroup.SelectedItems(iGroupIndex).Text
                    RemAfterSelect = True
                    For iNodeIndex = 0 To CoverData.Groups.Count - 1

                        ' Member arrays are scanned from index 1; slot 0 is not treated as a
                        ' member here or when the tree is built.
                        For iTemp = 1 To CoverData.Groups(iNodeIndex).NodesInGroup.GetUpperBound(0)
                            If SelectedNode = CoverData.Groups(iNodeIndex).NodesInGroup(iTemp) Then
                                oldGroup = CoverData.Groups(iNodeIndex).GroupName
                                Exit For
                            End If
                        Next iTemp
                        ' A completed For leaves iTemp at upper bound + 1, so any other value
                        ' means Exit For found the item and oldGroup names that group.
                        If iTemp <> CoverData.Groups(iNodeIndex).NodesInGroup.GetUpperBound(0) + 1 Then
                            RemAfterSelect = False
                            Exit For
                        End If
                    Next iNodeIndex
                    If RemAfterSelect Then
                        ' Grows the target's member array by one and stores the item in the new
                        ' last slot.
                        ReDim Preserve CoverData.Groups.Item(NewGroupName).NodesInGroup(CoverData.Groups.Item(NewGroupName).NodesInGroup.GetUpperBound(0) + 1)
                        CoverData.Groups.Item(NewGroupName).NodesInGroup(CoverData.Groups.Item(NewGroupName).NodesInGroup.GetUpperBound(0)) = SelectedNode

                    ElseIf oldGroup = GroupList.SelectedNode.Text Then
                        '=============================================
                        'node already appears in both groups
                        '=============================================
                        MsgBox("Node " & SelectedNode & " already appears in Group " & oldGroup)

                    Else
                        '=============================================
                        'node already appears in other group only
                        '=============================================
                        ReDim Preserve CoverData.Groups(NewGroupName).NodesInGroup(CoverData.Groups(NewGroupName).NodesInGroup.GetUpperBound(0) + 1)
                        CoverData.Groups(NewGroupName).NodesInGroup(CoverData.Groups(NewGroupName).NodesInGroup.GetUpperBound(0)) = SelectedNode

                        '=============================================
                        'remove node from other group
                        '=============================================
                        iTemp = 0
                        ' Compacts the old group's array: iTemp advances with the read index until
                        ' the match, then stays there, so the removed item's slot ends up holding
                        ' the last element. Removing "b" from [x, a, b, c, d] gives [x, a, d, c,
                        ' d] before the shrink below.
                        For iNodeIndex = 0 To CoverData.Groups(oldGroup).NodesInGroup.GetUpperBound(0)
                            If iTemp = iNodeIndex Then
                                If CoverData.Groups(oldGroup).NodesInGroup(iTemp) <> SelectedNode Then
                                    iTemp += 1
                                End If
                            Else
                                CoverData.Groups(oldGroup).NodesInGroup(iTemp) = CoverData.Groups(oldGroup).NodesInGroup(iNodeIndex)
                            End If
                        Next iNodeIndex
                        ' Drops the last slot, now a duplicate, leaving one fewer member, e.g. [x,
                        ' a, d, c].
                        ReDim Preserve CoverData.Groups(oldGroup).NodesInGroup(CoverData.Groups(oldGroup).NodesInGroup.GetUpperBound(0) - 1)
                    End If

                Next iGroupIndex

                ' With the tag cleared, DragLeave has no saved selection to restore.
                GroupList.Tag = ""
                Dragging = False

                GroupsChanged = True

                ' When no dropped item belonged to any group, the "Not In Group" node is selected;
                ' otherwise the target group is, so the list shows where the items went.
                If IsNothing(oldGroup) Then
                    GroupList.SelectedNode = GetNodeFromName("Not In Group", GroupList, Nothing, False)
                Else
                    GroupList.SelectedNode = GetNodeFromName(NewGroupName, GroupList, Nothing, False)
                End If
                ' Runs the selection handler directly, with no event args, so the member list is
                ' refilled for the newly selected node.
                GroupList_AfterSelect(GroupList, Nothing)

            End If

        End If

    End Sub

    ''' <summary>
    ''' When a drag leaves GroupList, reselects the node whose name is saved in the tree's Tag, if
    ''' any, and ends the drag state; it logs itself the same way as the drop handler.
    ''' </summary>
    Private Sub TreeView_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupList.DragLeave

        If IsRunning Then Exit Sub

        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_DragLeave"


ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in TreeView_DragLeave Method:" & ControlChars.CrLf & Err.Description)
        Else
            ' An empty tag means there is no saved selection, so the current selection is left
            ' alone.
            If GroupList.Tag.ToString <> "" Then
                GroupList.SelectedNode = GetNodeFromName(GroupList.Tag.ToString, GroupList, Nothing, False)
            End If
            Dragging = False
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Rebuilds the children of TempTree's second top-level node from CoverData.Groups: groups from
    ''' levels 1 to 5, then each group's members. It uses the same fall-through-to-label error
    ''' handling as the drag handlers.
    ''' </summary>
    Public Sub AddGroupsToTree()

        On Error GoTo ErrorHandler


ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in COVeR.AddGroupsToTree Subroutine:" & ControlChars.CrLf & Err.Description)
        Else

            Dim iGroup As Integer
            Dim iNode As Integer
            Dim sBranch As String

            ' The branch is cleared first, so each call rebuilds it from scratch and does not add
            ' duplicates.
            TempTree.Nodes.Item(1).Nodes.Clear()

            With CoverData

                '==================================================================
                'first add first level of Groups to temp tree (enumerated 1-n)
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    ' Levels are added in separate passes, 1 through 5, so every parent node
                    ' already exists when a child's path is looked up; groups of any other level
                    ' are not placed.
                    If CoverData.Groups(iGroup).GroupLevel = 1 Then
                        TempTree.Nodes.Item(1).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add second level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 2 Then
                        ' A level-2 group sits directly under its top-level parent, so the path is
                        ' "Groups\" plus the parent name.
                        sBranch = "Groups\" & CoverData.Groups(iGroup).ParentGroup
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add third level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 3 Then
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).ParentGroup & "\" & CoverData.Groups(iGroup).ParentGroup
                        ' Deeper paths come from the parent's full name with colons turned into
                        ' backslashes; a parent with full name "A:B" gives "Groups\A\B".
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add fourth level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 4 Then
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).ParentGroup & "\" & CoverData.Groups(iGroup).ParentGroup
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add fifth level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 5 Then
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).ParentGroup & "\" & CoverData.Groups(iGroup).ParentGroup
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add nodes for each Group to temp tree (enumerated 0-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1

                    '==================================================================
                    'see if "Nodes..." has already been added, if not add it
                    '==================================================================
                    If CoverData.Groups(iGroup).NodesInGroup.GetUpperBound(0) > 0 Then

                        ' Groups are skipped when their member array has no slot above 0. If the
                        ' group's tree node already has child groups, members go under a
                        ' "Nodes..." child to keep them apart from subgroups; otherwise they go
                        ' directly under the group node.
                        If GetNodeFromName("Groups\" & CoverData.Groups(iGroup).FullGroupName.Replace(":", "\"), TempTree, Nothing, False).Nodes.Count <> 0 Then
                            If CoverData.Groups(iGroup).ParentGroup = "Root" Then
                                sBranch = "Groups\" & CoverData.Groups(iGroup).GroupName.Replace(":", "\")
                            Else
                                sBranch = "Groups\" & CoverData.Groups(iGroup).FullGroupName.Replace(":", "\")
                            End If
                            ' Top-level groups are located by their plain name, and nested groups
                            ' by their full path.
                            With GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add("Nodes...")
                                For iNode = 1 To CoverData.Groups(iGroup).NodesInGroup.GetUpperBound(0)
                                    .Nodes.Add(CoverData.Groups(iGroup).NodesInGroup(iNode))
                                Next iNode
                            End With
                        Else
                            If CoverData.Groups(iGroup).ParentGroup = "Root" Then
                                sBranch = "Groups\" & CoverData.Groups(iGroup).GroupName.Replace(":", "\")
                            Else
                                sBranch = "Groups\" & CoverData.Groups(iGroup).FullGroupName.Replace(":", "\")
                            End If
                            ' With no subgroups present, members are added straight under the
                            ' group's own node.
                            With GetNodeFromName(sBranch, TempTree, Nothing, False)
                                For iNode = 1 To CoverData.Groups(iGroup).NodesInGroup.GetUpperBound(0)
                                    .Nodes.Add(CoverData.Groups(iGroup).NodesInGroup(iNode))
                                Next iNode
                            End With
                        End If

                    End If

                Next iGroup
            End With

            ' Finishes the rebuilt tree with a call on TempTree after all groups and members are
            ' in place.
            TempTree.MakeFullNodeTree(Nothing, 0)

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the children of TempTree's third top-level node with the same level 1 to 5 group
    ''' hierarchy as AddGroupsToTree, but adds no member nodes.
    ''' </summary>
    Public Sub AddSuperGroupsToTree()

        On Error GoTo ErrorHandler


ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in COVeR.AddSuperGroupsToTree Subroutine:" & ControlChars.CrLf & Err.Description)
        Else

            Dim iGroup As Integer
            Dim sBranch As String

            ' Clearing first makes the rebuild repeatable without duplicates.
            TempTree.Nodes.Item(2).Nodes.Clear()

            With CoverData
                '==================================================================
                'first add first level of Groups to temp tree (enumerated 1-n)
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 1 Then
                        TempTree.Nodes.Item(2).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add second level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 2 Then
                        ' Paths here start with the branch node's own text rather than the literal
                        ' "Groups", so lookups resolve inside this branch.
                        sBranch = TempTree.Nodes.Item(2).Text & "\" & CoverData.Groups(iGroup).ParentGroup
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add third level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 3 Then
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).ParentGroup & "\" & CoverData.Groups(iGroup).ParentGroup
                        ' The parent's full name supplies the rest of the path, so a parent "A:B"
                        ' under a branch node whose text is T resolves to "T\A\B".
                        sBranch = TempTree.Nodes.Item(2).Text & "\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add fourth level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 4 Then
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).ParentGroup & "\" & CoverData.Groups(iGroup).ParentGroup
                        sBranch = TempTree.Nodes.Item(2).Text & "\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup

                '==================================================================
                'next add fifth level of Groups to temp tree (enumerated 1-n) 
                '==================================================================
                For iGroup = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(iGroup).GroupLevel = 5 Then
                        sBranch = "Groups\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).ParentGroup & "\" & CoverData.Groups(iGroup).ParentGroup
                        sBranch = TempTree.Nodes.Item(2).Text & "\" & CoverData.Groups(CoverData.Groups(iGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        GetNodeFromName(sBranch, TempTree, Nothing, False).Nodes.Add(CoverData.Groups(iGroup).GroupName)
                    End If
                Next iGroup
            End With

            TempTree.MakeFullNodeTree(Nothing, 0)

        End If

    End Sub

End Class
End Namespace
