' Handles the group toolbar buttons of the COVeR form, which create, delete, import and derive
' groups held in CoverData.Groups, and starts drags from the group list. GroupToolbar_ButtonClick
' logs each click in the CoverGUILog ring, dispatches on the clicked button's Tag, changes the
' group collection, and on most paths then rebuilds the trees through AddGroupsToTree. Both
' handlers return at once while IsRunning is set and share the same logging and error pattern, so
' a runtime error later in a handler lands in its ErrHandler block, which shows a message and
' leaves the handler.
Imports System.IO
Imports TARP.Common
Imports TARP.tarpSessionEnums

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Serves both GroupToolbar and CanvasToolBar; the Tag of the clicked button picks the action,
    ''' and under Add the sender's name decides whether the new group's parent comes from GroupList
    ''' or from one of the node trees.
    ''' </summary>
    Private Sub GroupToolbar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles GroupToolbar.ButtonClick, CanvasToolBar.ButtonClick
        ' Used only by the Load path, to test whether the first data set's source file exists and
        ' to take parent folders.
        Dim oFSO2 As New FSO2
        Dim oSourceTree As MSTreeView
        Dim strParentName As String
        Dim iGroupIndex, i, iSelection As Integer

        If IsRunning Then Exit Sub

        ' The handler stays armed for the whole method, so an error in any later step, including a
        ' failed CByte conversion while importing, jumps back to ErrHandler.
        On Error GoTo ErrHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        ' CoverGUIIndex advances by one per logged event and wraps to 1 once past the log's upper
        ' bound; with an upper bound of 50, index 50 becomes 51 and then 1, overwriting the oldest
        ' entry. Slot 0 is not reused after a wrap.
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupToolbar_ButtonClick: " & e.Button.Tag
' Normal flow falls through this label with Err.Number zero; only a raised error makes the test
' true, and then the action named by the Tag is reported and the click is dropped.
ErrHandler:
        If Err.Number Then
            MsgBox("Error in GroupToolbar_ButtonClick Method:" & vbNewLine & Err.Description & vbNewLine & "Action:" & e.Button.Tag)
            Exit Sub
        End If

        ' Set on every click before the action runs, whatever button was pressed.
        tarpSession.tarpPreference.PromoteSubGroupUponDelete = 1

        Select Case e.Button.Tag
            Case "Toggle"
                ' Refresh makes the picture box repaint at once with the new ShowingPlot value.
                ShowingPlot = Not ShowingPlot
                Me.PictureBox1.Refresh()
            Case "Add"
                ' Only GroupList's own toolbar takes the parent from GroupList; the other senders
                ' take it from a node tree below.
                If sender.name = "GroupToolbar" Then
                    'find a group number
                    iGroupIndex = 0
                    For i = 0 To CoverData.Groups.Count - 1
                        ' Like "GROUP#*" matches names with a digit after GROUP, and IsInteger keeps
                        ' only whole numbers. For example, Group3 and Group7 give 7, and the new
                        ' group becomes Group8.
                        If CoverData.Groups(i).GroupName.ToUpper Like "GROUP#*" Then
                            ' Substring(5) drops the five letters of GROUP, and IsInteger guards
                            ' CInt against names such as Group2b.
                            If IsInteger(CoverData.Groups(i).GroupName.Substring(5)) Then
                                If CInt(CoverData.Groups(i).GroupName.Substring(5)) > iGroupIndex Then
                                    iGroupIndex = CInt(CoverData.Groups(i).GroupName.Substring(5))
                                End If
                            End If
                        End If
                    Next
                    ' One above the highest existing number, or 1 when no group is named GroupN.
                    iGroupIndex += 1

                    ' The new group goes to Root when nothing is selected, or when the selection
                    ' is Not In Group or the Groups heading; otherwise it becomes a child of the
                    ' selected group. When SelectedNode is Nothing the left operand is already
                    ' True, so OrElse never reads SelectedNode.Text.
                    If Not (Not IsNothing(GroupList.SelectedNode) AndAlso GroupList.SelectedNode.Text <> "Not In Group") OrElse GroupList.SelectedNode.Text = "Groups" Then
                        'assume only one item
                        'only add to root
                        CoverData.Groups.Add("Group" & CStr(iGroupIndex), "Root", False)
                    Else 'adding group to tree item
                        CoverData.Groups.Add("Group" & CStr(iGroupIndex), GroupList.SelectedNode.Text, False)
                    End If
                    ' Expands the whole subtree under the selected node, if there is one.
                    If Not IsNothing(GroupList.SelectedNode) Then GroupList.SelectedNode.ExpandAll()

                Else
                    'find a group number
                    iGroupIndex = 0
                    ' Same numbering scan as the GroupToolbar branch: highest GroupN number plus
                    ' one.
                    For i = 0 To CoverData.Groups.Count - 1
                        If CoverData.Groups(i).GroupName.ToUpper Like "GROUP#*" Then
                            If IsInteger(CoverData.Groups(i).GroupName.Substring(5)) Then
                                If CInt(CoverData.Groups(i).GroupName.Substring(5)) > iGroupIndex Then
                                    iGroupIndex = CInt(CoverData.Groups(i).GroupName.Substring(5))
                                End If
                            End If
                        End If
                    Next
                    iGroupIndex += 1

                    'assume only one item
                    Select Case sender.name
                        ' Only these three toolbar names set oSourceTree.
                        Case "TempGroupToolBar"
                            oSourceTree = TempTree
                        Case "HeatGroupToolBar"
                            oSourceTree = HeatTree
                        Case "CapGroupToolBar"
                            oSourceTree = CapTree
                    End Select
                    Me.Timer1.Start()

                    With oSourceTree
                        strParentName = "Root"
                        ' The parent is the text of the first selected node whose full path starts
                        ' with Groups\, searched in selection order; with no such node the group
                        ' goes to Root. For a selected node whose FullPath is Groups\Group2\Group5
                        ' the new group is added under Group5.
                        If Not IsNothing(.SelectedNodes) Then
                            For iSelection = 0 To .SelectedNodes.GetUpperBound(0)
                                If .SelectedNodes(iSelection).FullPath Like "Groups\*" Then
                                    strParentName = .SelectedNodes(iSelection).Text
                                    Exit For
                                End If
                            Next
                        End If
                        'adding group to tree item or root
                        CoverData.Groups.Add("Group" & CStr(iGroupIndex), strParentName, False)
                    End With

                    ' Rebuilds the tree views from CoverData.Groups so the new group appears.
                    AddGroupsToTree()
                End If

            Case "Delete"

                'remove group if it is there delete the local data structure
                If Not IsNothing(GroupList.SelectedNode) AndAlso GroupList.SelectedNode.Text <> "Not In Group" AndAlso GroupList.SelectedNode.Text <> "Groups" Then
                    ' Reached only for a real group, not for Not In Group or the Groups heading.
                    ' bSubGroupCheck becomes True when at least one group names the selected group
                    ' as its parent, compared without case.
                    Dim bSubGroupCheck As Boolean = False
                    For i = 0 To CoverData.Groups.Count - 1
                        If CoverData.Groups(i).ParentGroup.ToUpper = GroupList.SelectedNode.Text.ToUpper Then
                            bSubGroupCheck = True
                            Exit For
                        End If
                    Next
                    If bSubGroupCheck Then
                        ' The prompt appears only when subgroups exist. Yes clears the flag, so
                        ' the flag reaching Remove is True only when subgroups exist and the user
                        ' chose No, which the prompt describes as deleting them.
                        If MsgBox("Promote Subgroups?  No will delete", MsgBoxStyle.YesNo) = vbYes Then bSubGroupCheck = False
                    End If

                    CoverData.Groups.Remove(GroupList.SelectedNode.Text, bSubGroupCheck)

                End If
            Case "Save"
                ' Save returns straight away; nothing in this handler writes groups to disk.
                Exit Sub

            Case Else

                ' Load and LoadGroups share one path: pick a file, optionally clear the current
                ' groups, then read groups from the file with DefineGroups.
                If e.Button.Tag = "Load" OrElse e.Button.Tag = "LoadGroups" Then
                    With FileOpen
                        .InitialDirectory = tarpSession.tarpPreference.StartupFolderSession
                        ' The dialog opens in the saved session folder, but the folder of the
                        ' first data set's source file wins when that file still exists on disk.
                        If tarpSession.tarpDataSets.Count >= 1 AndAlso oFSO2.FileExists(tarpSession.tarpDataSets.Item(0).SourceFile) Then
                            .InitialDirectory = oFSO2.GetParentFolderName(tarpSession.tarpDataSets.Item(0).SourceFile)
                        End If
                        ' Clearing FileName first lets an empty name after ShowDialog mean the
                        ' dialog was cancelled.
                        .FileName = ""
                        .Filter = "All Files (*.*)|*.*|TARP Session or Group Files (*.trp;*.grp)|*.trp;*.grp"
                        .Title = "Please Select File from which to Load Groups"
                        ' FilterIndex is 1-based, so 2 preselects the .trp and .grp filter rather
                        ' than All Files.
                        .FilterIndex = 2
                        .ShowDialog()

                        If .FileName = "" Then
                            Exit Sub
                        Else
                            ' Remembers the chosen folder as the next starting folder and saves
                            ' preferences at once.
                            tarpSession.tarpPreference.StartupFolderSession = oFSO2.GetParentFolderName(.FileName)
                            tarpSession.tarpPreferences.SavePreferences()
                        End If
                    End With

                    ' The question is asked only when groups exist, since AndAlso skips MsgBox on
                    ' an empty collection; No keeps existing groups and the import appends.
                    If CoverData.Groups.Count > 0 AndAlso MsgBox("Do you wish to remove existing groups prior to import?  No will append", MsgBoxStyle.YesNo) = vbYes Then
                        'remove all sub groups
                        For iGroupIndex = CoverData.Groups.Count - 1 To 0 Step -1
                            ' Groups are removed level by level from 5 down to 1, so each group
                            ' goes after any children on deeper levels. Each pass walks backward
                            ' because Remove shrinks the collection; a forward loop would skip the
                            ' entry that slides into a removed slot. Groups at levels outside 1 to
                            ' 5 stay in place.
                            If CoverData.Groups(iGroupIndex).GroupLevel = 5 Then
                                ' False is passed for every removal here; the deeper levels are
                                ' already gone by the time a parent is removed.
                                CoverData.Groups.Remove(CoverData.Groups(iGroupIndex).GroupName, False)
                            End If
                        Next
                        For iGroupIndex = CoverData.Groups.Count - 1 To 0 Step -1
                            If CoverData.Groups(iGroupIndex).GroupLevel = 4 Then
                                CoverData.Groups.Remove(CoverData.Groups(iGroupIndex).GroupName, False)
                            End If
                        Next
                        For iGroupIndex = CoverData.Groups.Count - 1 To 0 Step -1
                            If CoverData.Groups(iGroupIndex).GroupLevel = 3 Then
                                CoverData.Groups.Remove(CoverData.Groups(iGroupIndex).GroupName, False)
                            End If
                        Next
                        For iGroupIndex = CoverData.Groups.Count - 1 To 0 Step -1
                            If CoverData.Groups(iGroupIndex).GroupLevel = 2 Then
                                CoverData.Groups.Remove(CoverData.Groups(iGroupIndex).GroupName, False)
                            End If
                        Next
                        For iGroupIndex = CoverData.Groups.Count - 1 To 0 Step -1
                            If CoverData.Groups(iGroupIndex).GroupLevel = 1 Then
                                CoverData.Groups.Remove(CoverData.Groups(iGroupIndex).GroupName, False)
                            End If
                        Next
                    End If

                    ' Reads groups from the chosen file, as FileOpen.FileName still holds the
                    ' selection made above; the trees are then rebuilt, TempTree with its full
                    ' node tree.
                    CoverData.DefineGroups(Me.FileOpen.FileName, True)
                    AddGroupsToTree()
                    Me.TempTree.MakeFullNodeTree(Nothing, 0)

                ElseIf e.Button.Tag = "SubmodelsToGroups" Then
                    If IsRunning = True Then Exit Sub
                    Dim strNode As String
                    ' Parallel arrays, one entry per distinct submodel prefix: the prefix, and the
                    ' first and last NodeList index that carry it. They start with 501 slots and
                    ' grow by 100 when full.
                    Dim strTempRoot(500) As String
                    Dim iTempStart(500) As Integer
                    Dim iTempEnd(500) As Integer
                    Dim iTempSubmodelIndex As Integer = 0
                    Dim i2, i3, iNodeCount As Integer

                    With CoverData.Temps
                        ' An upper bound of 0 is treated as no nodes, so a list holding a single
                        ' node also ends here.
                        If .NodeList.GetUpperBound(0) = 0 Then
                            Exit Sub
                        End If

                        'Do for all child node Names
                        For iNodeCount = 0 To .NodeList.GetUpperBound(0)
                            ' Names without a dot belong to no submodel and are skipped. For the
                            ' rest, the text before the first dot is the prefix, with a leading
                            ' minus sign removed.
                            If .NodeList(iNodeCount).IndexOf(".") = -1 Then
                            Else
                                strNode = .NodeList(iNodeCount).Substring(0, .NodeList(iNodeCount).IndexOf("."))
                                'BUG #43
                                If strNode.Substring(0, 1) = "-" Then
                                    strNode = strNode.Substring(1)
                                End If

                                ' Linear search, without case, for the prefix among those already
                                ' found. If the loop ends without a match, i3 equals
                                ' iTempSubmodelIndex and a new entry is opened.
                                For i3 = 0 To iTempSubmodelIndex - 1
                                    If strNode.ToUpper = strTempRoot(i3).ToUpper Then
                                        Exit For
                                    End If
                                Next
                                If i3 = iTempSubmodelIndex Then
                                    If iTempSubmodelIndex > strTempRoot.GetUpperBound(0) Then
                                        ReDim Preserve strTempRoot(iTempSubmodelIndex + 100)
                                        ReDim Preserve iTempStart(iTempSubmodelIndex + 100)
                                        ReDim Preserve iTempEnd(iTempSubmodelIndex + 100)
                                    End If
                                    strTempRoot(iTempSubmodelIndex) = strNode
                                    iTempStart(iTempSubmodelIndex) = iNodeCount
                                    iTempEnd(iTempSubmodelIndex) = iNodeCount
                                    iTempSubmodelIndex += 1
                                Else
                                    ' A repeated prefix extends the end index of the newest entry,
                                    ' not of the matched one, so the ranges hold only when each
                                    ' prefix's nodes sit together in NodeList. For NodeList A:B.1,
                                    ' A:B.2, -C.1 the entries are A:B from 0 to 1 and C from 2 to
                                    ' 2.
                                    iTempEnd(iTempSubmodelIndex - 1) = iNodeCount
                                End If
                            End If
                        Next

                        ' Trims the arrays to the number of prefixes found; with none found the
                        ' bound is -1, giving empty arrays and no work in the loops below.
                        ReDim Preserve strTempRoot(iTempSubmodelIndex - 1)
                        ReDim Preserve iTempStart(iTempSubmodelIndex - 1)
                        ReDim Preserve iTempEnd(iTempSubmodelIndex - 1)

                        'This loop will step down into the subnodes to censor them one level at a time
                        For iLevel As Byte = 1 To 5

                            ' Levels run in the outer loop so every level-1 group of all prefixes
                            ' exists before any level-2 group is added, and so on; a child is
                            ' added only once its parent exists. Prefix tokens beyond the fifth
                            ' never become groups.
                            For i = 0 To iTempSubmodelIndex - 1
                                Dim strSplit As String()
                                Dim iTokenCount As Integer
                                Dim strNodeName, strGroupParent As String

                                ' A prefix such as A:B splits on colons into A and B, with
                                ' iTokenCount reporting the number of tokens.
                                strSplit = ParseString(strTempRoot(i), ":", iTokenCount, True)

                                If iTokenCount >= iLevel Then
                                    ' At level L the group is token L-1 and its parent is token
                                    ' L-2, or Root at level 1. For A:B, level 1 adds A under Root
                                    ' and level 2 adds B under A.
                                    strNodeName = strSplit(iLevel - 1)

                                    If iLevel = 1 Then
                                        strGroupParent = "Root"
                                    Else
                                        strGroupParent = strSplit(iLevel - 2)
                                    End If

                                    Dim bParentExists As Boolean = False
                                    Dim bNodeExists As Boolean = False

                                    'check for root object
                                    If CoverData.Groups.Count = 0 Then
                                        bNodeExists = False
                                    End If
                                    If strGroupParent = "Root" Then
                                        bParentExists = True
                                    End If
                                    'check for parent object and to make sure node to add does not exist
                                    For i2 = 0 To CoverData.Groups.Count - 1
                                        If CoverData.Groups.Item(i2).GroupName = strGroupParent Then
                                            bParentExists = True
                                        End If
                                        If CoverData.Groups.Item(i2).GroupName = strNodeName Then
                                            bNodeExists = True
                                        End If
                                    Next
                                    If bParentExists And Not bNodeExists Then
                                        CoverData.Groups.Add(strNodeName, strGroupParent, False)
                                        ' Only the last token's group receives nodes. NodesInGroup
                                        ' is sized with upper bound end-start+1 and filled from
                                        ' index 1, leaving index 0 unset; for the range 0 to 1 it
                                        ' gets slots 1 and 2. Leading minus signs are removed from
                                        ' the stored names.
                                        If strNodeName = strSplit(iTokenCount - 1) Then 'this adds end items to the group
                                            ReDim CoverData.Groups(CoverData.Groups.Count - 1).NodesInGroup(iTempEnd(i) - iTempStart(i) + 1)
                                            For i2 = iTempStart(i) To iTempEnd(i)
                                                If .NodeList(i2).Substring(0, 1) = "-" Then
                                                    CoverData.Groups(CoverData.Groups.Count - 1).NodesInGroup(i2 + 1 - iTempStart(i)) = .NodeList(i2).Substring(1)
                                                Else
                                                    CoverData.Groups(CoverData.Groups.Count - 1).NodesInGroup(i2 + 1 - iTempStart(i)) = .NodeList(i2)
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End With
                    ' Returns here, so this path ends without the AddGroupsToTree and
                    ' MakeFullNodeTree calls made after the Load and GroupsFromList imports.
                    Exit Sub

                ElseIf e.Button.Tag = "GroupsFromList" Then
                    ' The tarpAddMultiple dialog returns its lines in NewObjects; each is either
                    ' parent\name\level or a bare name whose leading spaces give its depth.
                    Dim oAddMultipleForm As New tarpAddMultiple
                    With oAddMultipleForm
                        .Text = "Add Multiple Groups..."
                        .ShowDialog()
                        Dim strLastLevelMinus1 As String = "Root"
                        Dim strLastLevelMinus2 As String
                        Dim strLastLevelMinus3 As String
                        Dim strLastLevelMinus4 As String
                        Dim strLastLevelMinus5 As String
                        'convert old tree to new tree
                        If Not IsNothing(.NewObjects) AndAlso .NewObjects(0).Trim <> "" Then
                            For i = 0 To .NewObjects.GetUpperBound(0)
                                If Not .NewObjects(i) Like "*\*" Then
                                    'Old Root string
                                    If .NewObjects(i).Length > 7 AndAlso .NewObjects(i).Substring(0, 8) = "        " Then
                                        'Old level 5 string
                                        strLastLevelMinus5 = .NewObjects(i).Trim
                                        .NewObjects(i) = strLastLevelMinus4 & "\" & .NewObjects(i).Trim & "\5"
                                    ElseIf .NewObjects(i).Length > 5 AndAlso .NewObjects(i).Substring(0, 6) = "      " Then
                                        'Old level 4 string
                                        strLastLevelMinus4 = .NewObjects(i).Trim
                                        .NewObjects(i) = strLastLevelMinus3 & "\" & .NewObjects(i).Trim & "\4"
                                    ElseIf .NewObjects(i).Length > 3 AndAlso .NewObjects(i).Substring(0, 4) = "    " Then
                                        'Old level 3 string
                                        strLastLevelMinus3 = .NewObjects(i).Trim
                                        .NewObjects(i) = strLastLevelMinus2 & "\" & .NewObjects(i).Trim & "\3"
                                    ElseIf .NewObjects(i).Length > 1 AndAlso .NewObjects(i).Substring(0, 2) = "  " Then
                                        'Old level 2 string
                                        strLastLevelMinus2 = .NewObjects(i).Trim
                                        .NewObjects(i) = strLastLevelMinus1 & "\" & .NewObjects(i).Trim & "\2"
                                    Else
                                        strLastLevelMinus1 = .NewObjects(i).Trim
                                        .NewObjects(i) = "Root" & "\" & .NewObjects(i).Trim & "\1"
                                    End If
                                End If
                            Next i
                        End If

                        ' The branch below is chosen by the depth of the selected GroupList node,
                        ' found by walking Parent links; the deeper the selection, the lower the
                        ' highest level accepted. Each entry's third field must convert with
                        ' CByte, or the error handler ends the import.
                        Dim strNodeSplit(0) As String
                        If IsNothing(.NewObjects) Then
                            Exit Sub
                        ElseIf .NewObjects(0) = "" Then
                            Exit Sub
                        ElseIf IsNothing(GroupList.SelectedNode) Then
                            If Not IsNothing(.NewObjects) Then
                                For i = 0 To .NewObjects.GetUpperBound(0)
                                    Dim iToken As Integer
                                    strNodeSplit = ParseString(.NewObjects(i), "\", iToken, True)
                                    If CByte(strNodeSplit(2)) < 5 Then
                                        If strNodeSplit(0) = "Root" Then
                                            CoverData.Groups.Add(strNodeSplit(1), "Root", False)
                                        Else
                                            CoverData.Groups.Add(strNodeSplit(1), strNodeSplit(0), False)
                                        End If
                                    End If
                                Next i
                            End If
                        ElseIf IsNothing(GroupList.SelectedNode.Parent) Then
                            ' For a top-level selection, entries below level 5 whose parent is not
                            ' Root go under the selected node unless it is Not In Group; entries
                            ' whose parent is Root stay under Root.
                            If Not IsNothing(.NewObjects) Then
                                For i = 0 To .NewObjects.GetUpperBound(0)
                                    Dim iToken As Integer
                                    strNodeSplit = ParseString(.NewObjects(i), "\", iToken, True)
                                    If CByte(strNodeSplit(2)) < 5 Then
                                        If strNodeSplit(0) <> "Root" And GroupList.SelectedNode.Text <> "Not In Group" Then
                                            CoverData.Groups.Add(strNodeSplit(1), GroupList.SelectedNode.Text, False)
                                        Else
                                            CoverData.Groups.Add(strNodeSplit(1), strNodeSplit(0), False)
                                        End If
                                    End If
                                Next i
                            End If
                        ElseIf IsNothing(GroupList.SelectedNode.Parent.Parent) Then
                            ' The selection is one level down, so only entries below level 4 are
                            ' accepted, placed by the same rule.
                            If Not IsNothing(.NewObjects) Then
                                For i = 0 To .NewObjects.GetUpperBound(0)
                                    Dim iToken As Integer
                                    strNodeSplit = ParseString(.NewObjects(i), "\", iToken, True)
                                    If CByte(strNodeSplit(2)) < 4 Then
                                        If strNodeSplit(0) <> "Root" And GroupList.SelectedNode.Text <> "Not In Group" Then
                                            CoverData.Groups.Add(strNodeSplit(1), GroupList.SelectedNode.Text, False)
                                        Else
                                            CoverData.Groups.Add(strNodeSplit(1), strNodeSplit(0), False)
                                        End If
                                    End If
                                Next i
                            End If
                        ElseIf IsNothing(GroupList.SelectedNode.Parent.Parent.Parent) Then
                            ' Two levels down: only entries of level 2 or below are accepted.
                            If Not IsNothing(.NewObjects) Then
                                For i = 0 To .NewObjects.GetUpperBound(0)
                                    Dim iToken As Integer
                                    strNodeSplit = ParseString(.NewObjects(i), "\", iToken, True)
                                    If CByte(strNodeSplit(2)) < 3 Then
                                        If strNodeSplit(0) <> "Root" And GroupList.SelectedNode.Text <> "Not In Group" Then
                                            CoverData.Groups.Add(strNodeSplit(1), GroupList.SelectedNode.Text, False)
                                        Else
                                            CoverData.Groups.Add(strNodeSplit(1), strNodeSplit(0), False)
                                        End If
                                    End If
                                Next i
                            End If
                        ElseIf IsNothing(GroupList.SelectedNode.Parent.Parent.Parent.Parent) Then
                            ' Three levels down: only entries of level 1 or below pass the test.
                            If Not IsNothing(.NewObjects) Then
                                For i = 0 To .NewObjects.GetUpperBound(0)
                                    Dim iToken As Integer
                                    strNodeSplit = ParseString(.NewObjects(i), "\", iToken, True)
                                    If CByte(strNodeSplit(2)) < 2 Then
                                        If strNodeSplit(0) <> "Root" Then
                                            CoverData.Groups.Add(strNodeSplit(1), GroupList.SelectedNode.Text, False)
                                        Else
                                            CoverData.Groups.Add(strNodeSplit(1), strNodeSplit(0), False)
                                        End If
                                    End If
                                Next i
                            End If
                        ElseIf IsNothing(GroupList.SelectedNode.Parent.Parent.Parent.Parent.Parent) Then
                            ' Four levels down: only an entry whose level field is 0 passes the
                            ' test.
                            If Not IsNothing(.NewObjects) Then
                                For i = 0 To .NewObjects.GetUpperBound(0)
                                    Dim iToken As Integer
                                    strNodeSplit = ParseString(.NewObjects(i), "\", iToken, True)
                                    If CByte(strNodeSplit(2)) < 1 Then
                                        If strNodeSplit(0) <> "Root" And GroupList.SelectedNode.Text <> "Not In Group" Then
                                            CoverData.Groups.Add(strNodeSplit(1), GroupList.SelectedNode.Text, False)
                                        Else
                                            CoverData.Groups.Add(strNodeSplit(1), strNodeSplit(0), False)
                                        End If
                                    End If
                                Next i
                            End If
                        End If
                        ' Rebuilds the trees from the updated groups after any branch that did not
                        ' exit early.
                        AddGroupsToTree()
                        Me.TempTree.MakeFullNodeTree(Nothing, 0)
                    End With
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Starts a drag from GroupList with the left mouse button only; other buttons are ignored.
    ''' </summary>
    Private Sub GroupList_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles GroupList.ItemDrag

        If IsRunning Then Exit Sub

        On Error GoTo ErrHandler
        ' Same ring-buffer logging and error pattern as the toolbar handler.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_ItemDrag"
ErrHandler:
        If Err.Number Then
            MsgBox("Error in GroupList_ItemDrag Method:" & vbNewLine & Err.Description)
            Exit Sub
        End If

        If e.Button = MouseButtons.Left Then
            ' The dragged node is kept in the form field oTVStart, and only its text travels as
            ' the drag data, offered as a copy.
            oTVStart = e.Item
            Me.GroupList.DoDragDrop(oTVStart.Text, DragDropEffects.Copy)
        End If
    End Sub

End Class
End Namespace
