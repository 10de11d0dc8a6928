' Maintains a session's collection of groups and keeps the session tree view in step with it.
' Remove deletes a group either together with its descendants or by lifting the descendants one
' level, patching their level, full path and parent. MakeGroupsFromSubmodels derives a group
' hierarchy of up to five levels from the prefixes of a data set's sorted node names, fills each
' group's NodesInGroup from index 1, and can split a group into _Str and _Ins children by a
' numeric node offset. MakeTopLevelGroupsFromPrefix adds a parent for each shared name prefix and
' rebuilds the collection by writing and reloading a group file. Lookups go through the Item
' overloads, which search by exact, case-sensitive name.
Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    Partial Public Class tarpGroupCollection
        Inherits CollectionBase

        ''' <summary>
        ''' With DeleteSubgroups True the group and every group whose full path passes through it
        ''' are dropped; with False only the group goes and its descendants move up one level in
        ''' both the collection and the tree view.
        ''' </summary>
        Public Sub Remove(ByVal GroupName As String, Optional ByVal DeleteSubgroups As Boolean = True)
            'Deletes a group from the session
            Dim LoopA, i As Integer
            Dim TriggerGroupIndex As Integer
            Dim TriggerGroupLevel As Byte
            Dim TriggerGroupParent As String
            Dim TriggerGroupNode, ChildGroupNode As TreeNode

            ' Find the trigger group
            For LoopA = 0 To List.Count - 1
                If Me.Item(LoopA).GroupName = GroupName Then
                    TriggerGroupIndex = LoopA
                    Exit For
                End If
            Next LoopA
            ' A For loop that ends without Exit For leaves its counter at the limit plus one, so
            ' with three groups and no match LoopA is 3; on an empty list the loop never runs and
            ' LoopA is 0, which also equals Count.
            If LoopA = List.Count Then
                MsgBox(GroupName & " is not defined as a Group")
            Else
                If TriggerGroupIndex > List.Count - 1 Or TriggerGroupIndex < 0 Then
                    MessageBox.Show("Invalid Index")
                    Exit Sub
                End If
                ' Removing a TreeNode also removes the nodes beneath it, so in this branch only
                ' the collection entries of the descendants still need deleting.
                If DeleteSubgroups Then
                    ' First delete the group node itself from the treeview
                    tarpSession.TreeViewControl.Nodes.Remove(tarpSession.GetNodeFromName(Item(TriggerGroupIndex).GroupName))
                    ' now delete the item from the group collection
                    List.RemoveAt(TriggerGroupIndex)
                    ' check to see which other groups are being deleted
                    For LoopA = List.Count - 1 To 0 Step -1
                        ' Walks backwards so that RemoveAt only shifts entries that have already
                        ' been checked. The pattern matches any full name that contains GroupName
                        ' followed by a colon at any position.
                        If Me.Item(LoopA).FullGroupName Like "*" & GroupName & ":*" Then List.RemoveAt(LoopA)
                    Next
                Else

                    ' The removed node's position among its siblings, its level, its parent name
                    ' and its parent tree node are all captured before removal, because the direct
                    ' children are reinserted at exactly that spot under that parent.
                    i = tarpSession.GetNodeFromName(Item(TriggerGroupIndex).GroupName).Index
                    TriggerGroupLevel = Me.Item(GroupName).GroupLevel
                    TriggerGroupParent = Me.Item(GroupName).ParentGroup
                    TriggerGroupNode = tarpSession.GetNodeFromName(GroupName).Parent
                    ' First delete the group node itself from the treeview
                    tarpSession.TreeViewControl.Nodes.Remove(tarpSession.GetNodeFromName(Item(TriggerGroupIndex).GroupName))
                    ' now delete the item from the group collection
                    List.RemoveAt(TriggerGroupIndex)
                    ' The loop bound is fixed when the loop starts, so anything appended by Add
                    ' below is not visited by this loop.
                    For LoopA = 0 To List.Count - 1
                        ' Now modify all subgroups and add them to the treeview
                        If Me.Item(LoopA).FullGroupName Like "*" & GroupName & ":*" Then
                            ' Each descendant moves up one level, and GroupName & ":" is passed to
                            ' ReplaceString with an empty replacement to drop the removed group
                            ' from its full path.
                            Me.Item(LoopA).GroupLevel = Me.Item(LoopA).GroupLevel - 1
                            Me.Item(LoopA).FullGroupName = ReplaceString(Me.Item(LoopA).FullGroupName, GroupName & ":", "")
                            ' Only direct children are reparented to the removed group's parent;
                            ' deeper descendants keep their own parents.
                            If Me.Item(LoopA).ParentGroup = GroupName Then Me.Item(LoopA).ParentGroup = TriggerGroupParent
                            ' A descendant whose lowered level now equals the removed group's
                            ' level was a direct child. It gets a fresh tree node at the removed
                            ' node's old position, and i advances so siblings keep their order:
                            ' removing a node at index 2 with two children places them at 2 and 3.
                            If Me.Item(LoopA).GroupLevel = TriggerGroupLevel Then
                                ' this is a group on this level, so just add it normally
                                ChildGroupNode = New TreeNode
                                ChildGroupNode.Text = Me.Item(LoopA).GroupName
                                ' add it to the Treeviewcontrol
                                TriggerGroupNode.Nodes.Insert(i, ChildGroupNode)
                                i = i + 1
                            Else
                                'add group using Add sub
                                Me.Add(Me.Item(LoopA).GroupName, Me.Item(LoopA).ParentGroup, False)
                            End If
                        End If
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Position-based access; the index is passed straight to the underlying list.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpGroup
            Get
                Return CType(List(index), tarpGroup)
            End Get
        End Property

        ''' <summary>
        ''' Linear, case-sensitive search by name. On a miss it shows a message box and returns a
        ''' new tarpGroup that is not part of the collection, so callers still get an object back.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal GroupName As String) As tarpGroup
            Get
                Dim LoopA As Integer
                For LoopA = 0 To Me.Count - 1
                    If CType(List.Item(LoopA), tarpGroup).GroupName = GroupName Then
                        Return CType(List.Item(LoopA), tarpGroup)
                    End If
                Next LoopA
                MsgBox("Group " & GroupName & " not found..")
                Return New tarpGroup
            End Get
        End Property

        ''' <summary>
        ''' Existence test with the same case-sensitive comparison as the name lookup, but without a
        ''' message box; the Boolean argument only selects this overload.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal GroupName As String, ByVal CheckIfExists As Boolean) As Boolean
            Get
                Dim LoopA As Integer
                For LoopA = 0 To Me.Count - 1
                    If CType(List.Item(LoopA), tarpGroup).GroupName = GroupName Then
                        Return True
                    End If
                Next LoopA
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Precondition for the grouping is a NodeListSorted in which names sharing a prefix are
        ''' adjacent, because each group is recorded as a single start-to-end range of that list.
        ''' Any runtime error, such as a node id that cannot convert to Long, jumps to ErrorHandler,
        ''' and groups added before the error stay in the collection.
        ''' </summary>
        Public Sub MakeGroupsFromSubmodels(ByRef SelectedDataSet As tarpSession.tarpDataSetCollection.tarpDataSet, Optional MLIOffset As Long = 0)

            Dim GroupNameArray() As String, CurrentPrefix As String, LoopA As Integer, LoopB As Integer, GroupPointer As Integer
            Dim StartOfGroupIndex() As Integer, EndOfGroupIndex() As Integer, NumberOfGroups As Integer
            Dim Part() As String, Dummy As Integer, GroupParent As String, GroupName As String, GroupExists As Boolean, ParentExists As Boolean
            Dim CurrentNodeName As String
            Dim MLIFlag As Boolean = False
            Dim MaxHierarchyLevel As Byte
            Dim LastNodeIndex As Integer

            If tarpGlobals.IsRunning Then Exit Sub

            On Error GoTo ErrorHandler

            ' Initial capacity of 501 prefixes; the scan below grows the arrays in steps of 100
            ' when that runs out.
            ReDim GroupNameArray(500)
            ReDim StartOfGroupIndex(500)
            ReDim EndOfGroupIndex(500)

            NumberOfGroups = 0

            With SelectedDataSet
                ' The prerequisite for this sub is that the NodelistSorted is created, if not, create it
                If IsNothing(.NodeListSorted) OrElse IsNothing(.NodeListSorted(.NodeListSorted.GetUpperBound(0))) Then
                    ReDim .NodeListSorted(.NodeList.GetUpperBound(0))
                    For LoopA = 0 To .NodeListSorted.GetUpperBound(0)
                        .NodeListSorted(LoopA) = .NodeList(LoopA)
                    Next LoopA
                    QuickSort(.NodeListSorted, 0, .NodeListSorted.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
                End If
                ' A list whose upper bound is 0 holds only one entry, and no groups are made from
                ' it.
                If .NodeListSorted.GetUpperBound(0) = 0 Then Exit Sub

                ' First build up list of group names and when they start and end in this list
                For LoopA = 0 To .NodeListSorted.GetUpperBound(0)
                    ' Only names containing a dot take part. The prefix is the text before the
                    ' first dot, and it may itself hold colon-separated levels.
                    If Not .NodeListSorted(LoopA).IndexOf(".") = -1 Then
                        CurrentPrefix = .NodeListSorted(LoopA).Substring(0, .NodeListSorted(LoopA).IndexOf("."))
                        For LoopB = 0 To NumberOfGroups - 1
                            ' Prefixes are compared case-insensitively, so the prefixes AB and ab
                            ' fall into one group under the spelling seen first.
                            If CurrentPrefix.ToUpper = GroupNameArray(LoopB).ToUpper Then Exit For
                        Next LoopB
                        If LoopB = NumberOfGroups Then
                            If NumberOfGroups > GroupNameArray.GetUpperBound(0) Then
                                ReDim Preserve GroupNameArray(NumberOfGroups + 100)
                                ReDim Preserve StartOfGroupIndex(NumberOfGroups + 100)
                                ReDim Preserve EndOfGroupIndex(NumberOfGroups + 100)
                            End If
                            GroupNameArray(NumberOfGroups) = CurrentPrefix
                            StartOfGroupIndex(NumberOfGroups) = LoopA
                            EndOfGroupIndex(NumberOfGroups) = LoopA
                            NumberOfGroups = NumberOfGroups + 1
                        Else
                            ' A repeated prefix only extends the end index of the most recently
                            ' added group, which relies on equal prefixes being contiguous in the
                            ' sorted list.
                            EndOfGroupIndex(NumberOfGroups - 1) = LoopA
                        End If
                    End If
                Next LoopA
                ' Trims the three arrays to the prefixes actually found; with none found they
                ' become empty and the level loop does nothing.
                ReDim Preserve GroupNameArray(NumberOfGroups - 1)
                ReDim Preserve StartOfGroupIndex(NumberOfGroups - 1)
                ReDim Preserve EndOfGroupIndex(NumberOfGroups - 1)

                MaxHierarchyLevel = 5
                ' Each pass handles one level of every prefix, so all groups at a level exist
                ' before the next pass looks for them as parents; levels past the fifth are never
                ' created.
                For LoopA = 1 To MaxHierarchyLevel
                    For GroupPointer = 0 To NumberOfGroups - 1
                        ' As used here, Part holds the colon-separated levels from index 0, and
                        ' Dummy receives their count, so Part(Dummy - 1) is the deepest level.
                        Part = Common.ParseString(GroupNameArray(GroupPointer), ":", Dummy, True)
                        If Dummy >= LoopA Then
                            ' for example this creates a top level group for HSM,E or HSMSE(part2)
                            GroupName = Part(LoopA - 1)
                            ' A leading minus sign is dropped from the level name, and from Part
                            ' too, so the next level finds its parent under the stripped name.
                            If GroupName.Substring(0, 1) = "-" Then
                                GroupName = GroupName.Substring(1)
                                Part(LoopA - 1) = Part(LoopA - 1).Substring(1)
                            End If
                            If LoopA = 1 Then GroupParent = "Root" Else GroupParent = Part(LoopA - 2)
                            GroupExists = False
                            ParentExists = False
                            If GroupParent = "Root" Then ParentExists = True
                            For LoopB = 0 To Count - 1
                                If Me.Item(LoopB).GroupName = GroupParent Then ParentExists = True
                                If Me.Item(LoopB).GroupName = GroupName Then GroupExists = True
                            Next
                            ' An empty collection can hold no existing group, so the new group is
                            ' always added when its parent is Root.
                            If Me.Count = 0 Then
                                GroupExists = False
                            End If
                            If ParentExists And Not GroupExists Then
                                Add(GroupName, GroupParent, False)
                                MLIFlag = False
                                ' Nodes are attached only when this level is the deepest one of
                                ' the prefix; intermediate levels are created empty.
                                If GroupName = Part(Dummy - 1) Then
                                    ' Me(Count - 1) is taken to be the group Add just appended.
                                    ' Entries start at index 1: a range from 10 to 12 gives an
                                    ' upper bound of 3, filled at 1, 2 and 3.
                                    ReDim Me(Count - 1).NodesInGroup(EndOfGroupIndex(GroupPointer) - StartOfGroupIndex(GroupPointer) + 1)
                                    For LoopB = StartOfGroupIndex(GroupPointer) To EndOfGroupIndex(GroupPointer)
                                        If .NodeListSorted(LoopB).Substring(0, 1) = "-" Then
                                            Me(Count - 1).NodesInGroup(LoopB + 1 - StartOfGroupIndex(GroupPointer)) = .NodeListSorted(LoopB).Substring(1)
                                        Else
                                            Me(Count - 1).NodesInGroup(LoopB + 1 - StartOfGroupIndex(GroupPointer)) = .NodeListSorted(LoopB)
                                        End If
                                        ' MLI dummy code start
                                        If Not MLIOffset = 0 And Not MLIFlag Then
                                            CurrentNodeName = Me(Count - 1).NodesInGroup(LoopB + 1 - StartOfGroupIndex(GroupPointer))
                                            If Not IsNumericPlus(CurrentNodeName) Then
                                                CurrentNodeName = CurrentNodeName.Substring(CurrentNodeName.IndexOf(".") + 1)
                                            End If
                                            If CType(CurrentNodeName, Long) > MLIOffset Then MLIFlag = True
                                        End If
                                        ' MLI dummy code end
                                    Next
                                End If
                            Else
                                'this part of the code should only be executed when the parent is same as Group, as with HSMSE.HSMSE_SINGLE_MODEL
                                ' find group that has the same name as the group and add nodes
                                If ParentExists Then
                                    MLIFlag = False
                                    LastNodeIndex = Me(GroupName).NodesInGroup.GetUpperBound(0)
                                    ReDim Preserve Me(GroupName).NodesInGroup(LastNodeIndex + EndOfGroupIndex(GroupPointer) - StartOfGroupIndex(GroupPointer) + 1)
                                    For LoopB = StartOfGroupIndex(GroupPointer) To EndOfGroupIndex(GroupPointer)
                                        If .NodeListSorted(LoopB).Substring(0, 1) = "-" Then
                                            Me(GroupName).NodesInGroup(LastNodeIndex + LoopB + 1 - StartOfGroupIndex(GroupPointer)) = .NodeListSorted(LoopB).Substring(1)
                                        Else
                                            Me(GroupName).NodesInGroup(LastNodeIndex + LoopB + 1 - StartOfGroupIndex(GroupPointer)) = .NodeListSorted(LoopB)
                                        End If
                                        ' MLI dummy code start
                                        If Not MLIOffset = 0 And Not MLIFlag Then
                                            CurrentNodeName = Me(GroupName).NodesInGroup(LastNodeIndex + LoopB + 1 - StartOfGroupIndex(GroupPointer))
                                            If Not IsNumericPlus(CurrentNodeName) Then
                                                CurrentNodeName = CurrentNodeName.Substring(CurrentNodeName.IndexOf(".") + 1)
                                            End If
                                            If CType(CurrentNodeName, Long) > MLIOffset Then MLIFlag = True
                                        End If
                                        ' MLI dummy code end
                                    Next
                                End If
                            End If
                            '************************************************************************************************************************************
                            '
                            '       Mixed level (string/insensitivity) Change
                            '
                            '************************************************************************************************************************************
                            If MLIFlag Then
                                Dim GroupInsIndex As Integer = 1
                                Dim GroupStrIndex As Integer = 1
                                Add(GroupName & "_Str", GroupName, False)
                                Add(GroupName & "_Ins", GroupName, False)
                                ReDim Me(GroupName & "_Str").NodesInGroup(1000)
                                ReDim Me(GroupName & "_Ins").NodesInGroup(1000)
                                For LoopB = 1 To Me(GroupName).NodesInGroup.GetUpperBound(0)
                                    CurrentNodeName = Me(GroupName).NodesInGroup(LoopB)
                                    If Not IsNumericPlus(CurrentNodeName) Then
                                        CurrentNodeName = CurrentNodeName.Substring(CurrentNodeName.IndexOf(".") + 1)
                                    End If
                                    If CType(CurrentNodeName, Long) > MLIOffset Then
                                        If GroupInsIndex > Me(GroupName & "_Ins").NodesInGroup.GetUpperBound(0) Then
                                            ReDim Preserve Me(GroupName & "_Ins").NodesInGroup(GroupInsIndex + 100)
                                        End If
                                        Me(GroupName & "_Ins").NodesInGroup(GroupInsIndex) = Me(GroupName).NodesInGroup(LoopB)
                                        GroupInsIndex = GroupInsIndex + 1
                                    Else
                                        If GroupStrIndex > Me(GroupName & "_Str").NodesInGroup.GetUpperBound(0) Then
                                            ReDim Preserve Me(GroupName & "_Str").NodesInGroup(GroupStrIndex + 100)
                                        End If
                                        Me(GroupName & "_Str").NodesInGroup(GroupStrIndex) = Me(GroupName).NodesInGroup(LoopB)
                                        GroupStrIndex = GroupStrIndex + 1
                                    End If
                                Next
                                ' If either side received no nodes, both helper groups are removed
                                ' again through Remove with its default subgroup deletion, and the
                                ' group keeps all of its nodes.
                                If GroupStrIndex = 1 Then
                                    Remove(GroupName & "_Str")
                                    Remove(GroupName & "_Ins")
                                Else
                                    If GroupInsIndex = 1 Then
                                        Remove(GroupName & "_Str")
                                        Remove(GroupName & "_Ins")
                                    Else
                                        ' When both sides are used, the parent's node list is cut
                                        ' to index 0 only, so its nodes live only in the two
                                        ' children, and each child is trimmed to its last used
                                        ' index.
                                        ReDim Preserve Me(GroupName).NodesInGroup(0)
                                        ReDim Preserve Me(GroupName & "_Ins").NodesInGroup(GroupInsIndex - 1)
                                        ReDim Preserve Me(GroupName & "_Str").NodesInGroup(GroupStrIndex - 1)
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            End With

            Exit Sub

ErrorHandler:
            ' Reports the error and ends the method; nothing is rolled back.
            MsgBox("Error in MakeGroupFromSubmodels:" & Err.Description)

        End Sub

        ''' <summary>
        ''' The prefix of a group name is everything up to and including its first underscore, so
        ''' HSM_A and HSM_B share the prefix HSM_. Each distinct prefix becomes a new group under
        ''' Root that adopts the matching top-level groups.
        ''' </summary>
        Public Sub MakeTopLevelGroupsFromPrefix()

            ' GroupNames has a fixed size of 1001 distinct prefixes.
            Dim LoopA As Integer, LoopB As Integer, CurrentGroup As String, GroupNames(1000) As String
            Dim NumberOfGroups As Integer = 0, ParentGroupNo As Integer, SWrite As IO.StreamWriter

            For LoopA = 0 To Me.Count - 1
                ' identify prefix
                If Me.Item(LoopA).GroupName.IndexOf("_") = -1 Then
                    CurrentGroup = ""
                Else
                    CurrentGroup = Me.Item(LoopA).GroupName.Substring(0, Me.Item(LoopA).GroupName.IndexOf("_") + 1)
                End If
                If Not CurrentGroup = "" Then
                    If NumberOfGroups = 0 Then
                        GroupNames(0) = CurrentGroup
                        NumberOfGroups = 1
                    Else
                        For LoopB = 0 To NumberOfGroups - 1
                            ' Prefix comparison here is case-sensitive, unlike the prefix scan in
                            ' MakeGroupsFromSubmodels.
                            If CurrentGroup = GroupNames(LoopB) Then Exit For
                        Next
                        ' we now have a new group, add to list of groups
                        If LoopB = NumberOfGroups Then
                            GroupNames(NumberOfGroups) = CurrentGroup
                            NumberOfGroups = NumberOfGroups + 1
                        End If
                    End If
                End If
            Next

            ' now add these new groups
            ParentGroupNo = Me.Count - 1
            ' ParentGroupNo was taken before any prefix group was added, so the inner loop skips
            ' the new groups. Without that limit, a new group such as HSM_ would match its own
            ' pattern and become its own parent.
            For LoopA = 0 To NumberOfGroups - 1
                ' add the new group and set the parent to root
                Me.Add(GroupNames(LoopA), "Root", False)
                ' now find all the toplevel groups that need to be set to the new parent
                For LoopB = 0 To ParentGroupNo
                    ' A group counts as top level if its level is 1 or its parent is Root; only
                    ' such groups are moved under a prefix group.
                    If Me.Item(LoopB).GroupLevel = 1 Or Me.Item(LoopB).ParentGroup = "Root" Then
                        If Me.Item(LoopB).GroupName Like GroupNames(LoopA) & "*" Then
                            Me.Item(LoopB).ParentGroup = GroupNames(LoopA)
                        End If
                    End If
                Next
            Next

            ' since there is no way to create a new group and set it's parent from a treeview, save the group file and reload..
            SWrite = New IO.StreamWriter("C:\Temp\Test.grp")
            ' Each group writes itself to the file in collection order. LoadGroupsFromFile is then
            ' called on the same fixed path with True, so the new parents show in the tree view.
            For LoopA = 0 To Me.Count - 1
                Me.Item(LoopA).WriteToSession(SWrite)
            Next
            SWrite.Close()
            LoadGroupsFromFile("C:\Temp\Test.grp", True)

        End Sub


    End Class


End Class
End Namespace
