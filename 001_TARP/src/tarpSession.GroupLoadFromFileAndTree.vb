' Merges group definitions read from a text file into this collection of groups, and draws the
' collection into a tree view. LoadGroupsFromFile can first clear the existing groups. It then
' scans the file five times, each time reading every record that follows a "[Group]" line. The
' first pass takes only groups whose parent is "Root". Later passes take only groups whose parent
' already exists in the collection, so a hierarchy up to five levels deep is built whatever order
' the records are in. A record that matches an existing group has its member nodes and
' comma-separated filter tokens merged in without duplicates; otherwise it is added.
' AddGroupsToTree rebuilds the branch under a labelled top-level node one level at a time, so each
' parent node exists before its children are placed, and then attaches each group's members.
Namespace TARP
Partial Public Class tarpSession
    Inherits Control

#Region "tarpGroupCollection Class"

    Partial Public Class tarpGroupCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Loads group records from Filename and merges them into this collection. When groups
        ''' already exist, RemoveWithoutPrompt True clears them without asking, while False asks the
        ''' user first, and answering No appends. Each of the five passes reopens the file and reads
        ''' it from the first line.
        ''' </summary>
        Public Sub LoadGroupsFromFile(ByVal Filename As String, Optional ByVal RemoveWithoutPrompt As Boolean = False)
            Dim FSO As New FSO2
            Dim LineIn As String

            Dim GroupFileReader As StreamReaderPlus

            Dim a As Integer
            ' VB names are not case-sensitive, so the b and c loop counters used throughout this
            ' method are these B and C.
            Dim B As Integer
            Dim C As Integer
            Dim AlreadyInGroup As Boolean
            Dim ParseArray1 As String()
            Dim ParseArray2 As String()
            Dim StartOffset As Integer
            Dim ParentFound As Boolean

            ' DoNotAddToTree is passed unchanged to every Add below. It is True only when the
            ' session has no tree view.
            Dim DoNotAddToTree As Boolean = False
            If IsNothing(tarpSession.TreeView) Then DoNotAddToTree = True

            If Me.Count > 0 Then
                ' The GoTo jumps into the If block at label A, skipping the prompt and running the
                ' same removal loops as a Yes answer.
                If RemoveWithoutPrompt = True Then GoTo A
                If MsgBox("Do you wish to remove existing groups prior to import?  No will append", vbYesNo) = vbYes Then
A:
                    ' Removal runs from the deepest level, 5, up to 1, so no group is removed
                    ' while groups at deeper levels remain. Each loop walks the indices backwards
                    ' because removing an item shifts the later items down; a forward walk would
                    ' skip the item after each removal.
                    For a = Me.Count - 1 To 0 Step -1
                        If Me(a).GroupLevel = 5 Then Me.Remove(Me(a).GroupName, False)
                    Next
                    For a = Me.Count - 1 To 0 Step -1
                        If Me(a).GroupLevel = 4 Then Me.Remove(Me(a).GroupName, False)
                    Next
                    For a = Me.Count - 1 To 0 Step -1
                        If Me(a).GroupLevel = 3 Then Me.Remove(Me(a).GroupName, False)
                    Next
                    For a = Me.Count - 1 To 0 Step -1
                        If Me(a).GroupLevel = 2 Then Me.Remove(Me(a).GroupName, False)
                    Next
                    For a = Me.Count - 1 To 0 Step -1
                        If Me(a).GroupLevel = 1 Then Me.Remove(Me(a).GroupName, False)
                    Next
                End If
            End If

            ' This check comes after the clearing step, so a missing file leaves the collection
            ' emptied when removal was chosen, and unchanged otherwise.
            If FSO.FileExists(Filename) = False Then Exit Sub
            GroupFileReader = OpenStreamReader(Filename, True, True, True)
            ' Pass 1: only records whose ParentGroup is "Root" are merged or added; all other
            ' records are read and dropped in this pass.
            Do
                LineIn = GroupFileReader.ReadLine
                If IsNothing(LineIn) Then Exit Do
                ' A record starts at a line that equals "[Group]" after trimming; any other line
                ' read here is ignored.
                If LineIn.Trim = "[Group]" Then
                    Dim tarpGroup As New tarpGroup

                    ' ReadFromSession reads the record's fields from this same reader, so the next
                    ' ReadLine continues after whatever it consumed.
                    tarpGroup.ReadFromSession(GroupFileReader)

                    If tarpGroup.ParentGroup = "Root" Then
                        For a = 0 To Me.Count - 1
                            ' An existing group with the same name and the same parent gets the
                            ' incoming members and filter tokens merged into it.
                            If Me(a).GroupName = tarpGroup.GroupName And Me(a).ParentGroup = tarpGroup.ParentGroup Then
                                ' NodesInGroup is used from index 1, and index 0 is skipped in
                                ' both arrays. An array with upper bound 0 therefore has no
                                ' members, and this loop does not run for it.
                                For b = 1 To tarpGroup.NodesInGroup.GetUpperBound(0)
                                    AlreadyInGroup = False
                                    For c = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                        If Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b) Then
                                            AlreadyInGroup = True
                                            Exit For
                                        End If
                                    Next c
                                    If AlreadyInGroup = False Then
                                        ' When the inner loop finds no match it ends with c one
                                        ' past the upper bound, so ReDim Preserve grows the array
                                        ' by exactly one slot and the member goes there. Example:
                                        ' the existing members are at 1 and 2 and incoming "Z" is
                                        ' not among them, so c ends at 3, the bound becomes 3 and
                                        ' "Z" is stored at index 3.
                                        ReDim Preserve Me(a).NodesInGroup(c)
                                        Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b)
                                    End If
                                Next b

                                ' Each Filter is split on commas into tokens. Each incoming token
                                ' is looked up among the existing tokens; finishing with c at the
                                ' upper bound plus 1 means no match, and the token is appended
                                ' after a comma. Example: existing "a,b" and incoming "b,c" give
                                ' "a,b,c". ParseArray2 is taken once, before any token is
                                ' appended.
                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                ' Leaving the loop early keeps a below Me.Count, so the add step
                                ' after the loop is skipped.
                                Exit For
                            ElseIf Me(a).GroupName = tarpGroup.GroupName Then
                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                Exit For
                            End If
                        Next a
                        ' A For loop left without Exit For ends with its counter one past the last
                        ' index. So a equals Me.Count only when no group with this name was
                        ' found. An empty collection also gives a = 0 = Count, so the group is
                        ' added.
                        If a = Me.Count Then
                            ' Add receives only the name, the parent and the tree flag. The member
                            ' array from the record is then assigned to the new group, which is
                            ' looked up by name.
                            Me.Add(tarpGroup.GroupName, tarpGroup.ParentGroup, DoNotAddToTree)
                            Me(tarpGroup.GroupName).NodesInGroup = tarpGroup.NodesInGroup
                        End If
                        tarpGroup = Nothing
                    End If
                End If
            Loop
            ' The reader is closed and the file reopened, so the next pass starts again from the
            ' first record.
            GroupFileReader.Close()
            GroupFileReader = OpenStreamReader(Filename, True, True, True)
            ' Pass 2: a record is taken only if an existing group is named like its ParentGroup. A
            ' group added earlier in this same pass can be the parent of a later record, so the
            ' file order decides how deep one pass reaches; the five passes together reach five
            ' levels in any order. Records merged in an earlier pass are merged again, and members
            ' and tokens already present are not duplicated.
            Do
                LineIn = GroupFileReader.ReadLine
                If IsNothing(LineIn) Then Exit Do
                If LineIn.Trim = "[Group]" Then
                    Dim tarpGroup As New tarpSession.tarpGroupCollection.tarpGroup

                    tarpGroup.ReadFromSession(GroupFileReader)
                    ' This flag is reset for each record, so one record's result never carries
                    ' over to the next.
                    ParentFound = False
                    For a = 0 To Me.Count - 1
                        If Me(a).GroupName = tarpGroup.ParentGroup Then
                            ParentFound = True
                            Exit For
                        End If
                    Next a

                    ' A record whose parent is not present yet is skipped here and can be taken by
                    ' a later pass, once its parent has been added.
                    If ParentFound = True Then
                        For a = 0 To Me.Count - 1
                            ' From here on this pass works like pass 1: merge on an exact name and
                            ' parent match, filter-only merge on a name match, and add when no
                            ' name matches.
                            If Me(a).GroupName = tarpGroup.GroupName And Me(a).ParentGroup = tarpGroup.ParentGroup Then
                                For b = 1 To tarpGroup.NodesInGroup.GetUpperBound(0)
                                    AlreadyInGroup = False
                                    For c = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                        If Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b) Then
                                            AlreadyInGroup = True
                                            Exit For
                                        End If
                                    Next c
                                    If AlreadyInGroup = False Then
                                        ReDim Preserve Me(a).NodesInGroup(c)
                                        Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b)
                                    End If
                                Next b

                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                Exit For
                            ElseIf Me(a).GroupName = tarpGroup.GroupName Then
                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                Exit For
                            End If
                        Next a
                        If a = Me.Count Then
                            Me.Add(tarpGroup.GroupName, tarpGroup.ParentGroup, DoNotAddToTree)
                            Me(tarpGroup.GroupName).NodesInGroup = tarpGroup.NodesInGroup
                        End If
                        tarpGroup = Nothing
                    End If
                End If
            Loop
            GroupFileReader.Close()
            GroupFileReader = OpenStreamReader(Filename, True, True, True)
            ' Passes 3 to 5 differ from pass 2 in one check. On an exact name and parent match,
            ' members are merged only when the parent's level is 2 in this pass, 3 in pass 4 and 4
            ' in pass 5.
            Do
                LineIn = GroupFileReader.ReadLine
                If IsNothing(LineIn) Then Exit Do
                If LineIn.Trim = "[Group]" Then
                    Dim tarpGroup As New tarpGroup

                    tarpGroup.ReadFromSession(GroupFileReader)
                    ParentFound = False
                    For a = 0 To Me.Count - 1
                        If Me(a).GroupName = tarpGroup.ParentGroup Then
                            ParentFound = True
                            Exit For
                        End If
                    Next a

                    If ParentFound = True Then
                        For a = 0 To Me.Count - 1
                            If Me(a).GroupName = tarpGroup.GroupName AndAlso Me(a).ParentGroup = tarpGroup.ParentGroup Then
                                ' The parent is looked up by name to read its level. Because the
                                ' Root test comes first, that lookup is made only for a parent
                                ' other than "Root".
                                If Me(a).ParentGroup <> "Root" Then
                                    If Me(Me(a).ParentGroup).GroupLevel = 2 Then
                                        For b = 1 To tarpGroup.NodesInGroup.GetUpperBound(0)
                                            AlreadyInGroup = False
                                            For c = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                                If Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b) Then
                                                    AlreadyInGroup = True
                                                    Exit For
                                                End If
                                            Next c
                                            If AlreadyInGroup = False Then
                                                ReDim Preserve Me(a).NodesInGroup(c)
                                                Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b)
                                            End If
                                        Next b

                                        ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                        ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                        For b = 0 To ParseArray1.GetUpperBound(0)
                                            For c = 0 To ParseArray2.GetUpperBound(0)
                                                If ParseArray2(c) = ParseArray1(b) Then Exit For
                                            Next c
                                            If c = ParseArray2.GetUpperBound(0) + 1 Then
                                                Me(a).Filter += "," + ParseArray1(b)
                                            End If
                                        Next b
                                        ' After a full merge this leaves the search, so the
                                        ' filter-only branch below does not run a second time for
                                        ' the same group.
                                        Exit For
                                    End If
                                End If
                            End If
                            ' Reached on any name match that the block above did not finish, for
                            ' example when the parent is "Root" or at another level, or when only
                            ' the name matches. Filter tokens are merged here, members are not,
                            ' and the search stops.
                            If Me(a).GroupName = tarpGroup.GroupName Then
                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                Exit For
                            End If
                        Next a
                        ' As in the earlier passes, a equals Me.Count only when no group with this
                        ' name exists, and only then is the record added.
                        If a = Me.Count Then
                            Me.Add(tarpGroup.GroupName, tarpGroup.ParentGroup, DoNotAddToTree)
                            Me(tarpGroup.GroupName).NodesInGroup = tarpGroup.NodesInGroup
                        End If
                        tarpGroup = Nothing
                    End If
                End If
            Loop
            GroupFileReader.Close()
            GroupFileReader = OpenStreamReader(Filename, True, True, True)
            Do
                LineIn = GroupFileReader.ReadLine
                If IsNothing(LineIn) Then Exit Do
                If LineIn.Trim = "[Group]" Then
                    Dim tarpGroup As New tarpGroup

                    tarpGroup.ReadFromSession(GroupFileReader)
                    ParentFound = False
                    For a = 0 To Me.Count - 1
                        If Me(a).GroupName = tarpGroup.ParentGroup Then
                            ParentFound = True
                            Exit For
                        End If
                    Next a

                    If ParentFound = True Then
                        For a = 0 To Me.Count - 1
                            If Me(a).GroupName = tarpGroup.GroupName AndAlso Me(a).ParentGroup = tarpGroup.ParentGroup Then
                                If Me(a).ParentGroup <> "Root" Then
                                    ' In this pass, members are merged only for groups whose
                                    ' parent is at level 3.
                                    If Me(Me(a).ParentGroup).GroupLevel = 3 Then
                                        For b = 1 To tarpGroup.NodesInGroup.GetUpperBound(0)
                                            AlreadyInGroup = False
                                            For c = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                                If Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b) Then
                                                    AlreadyInGroup = True
                                                    Exit For
                                                End If
                                            Next c
                                            If AlreadyInGroup = False Then
                                                ReDim Preserve Me(a).NodesInGroup(c)
                                                Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b)
                                            End If
                                        Next b

                                        ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                        ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                        For b = 0 To ParseArray1.GetUpperBound(0)
                                            For c = 0 To ParseArray2.GetUpperBound(0)
                                                If ParseArray2(c) = ParseArray1(b) Then Exit For
                                            Next c
                                            If c = ParseArray2.GetUpperBound(0) + 1 Then
                                                Me(a).Filter += "," + ParseArray1(b)
                                            End If
                                        Next b
                                        Exit For
                                    End If
                                End If
                            End If
                            If Me(a).GroupName = tarpGroup.GroupName Then
                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                Exit For
                            End If
                        Next a
                        If a = Me.Count Then
                            Me.Add(tarpGroup.GroupName, tarpGroup.ParentGroup, DoNotAddToTree)
                            Me(tarpGroup.GroupName).NodesInGroup = tarpGroup.NodesInGroup
                        End If
                        tarpGroup = Nothing
                    End If
                End If
            Loop
            GroupFileReader.Close()
            GroupFileReader = OpenStreamReader(Filename, True, True, True)
            Do
                LineIn = GroupFileReader.ReadLine
                If IsNothing(LineIn) Then Exit Do
                If LineIn.Trim = "[Group]" Then
                    Dim tarpGroup As New tarpGroup

                    tarpGroup.ReadFromSession(GroupFileReader)
                    ParentFound = False
                    For a = 0 To Me.Count - 1
                        If Me(a).GroupName = tarpGroup.ParentGroup Then
                            ParentFound = True
                            Exit For
                        End If
                    Next a

                    If ParentFound = True Then
                        For a = 0 To Me.Count - 1
                            If Me(a).GroupName = tarpGroup.GroupName AndAlso Me(a).ParentGroup = tarpGroup.ParentGroup Then
                                If Me(a).ParentGroup <> "Root" Then
                                    ' In this pass, members are merged only for groups whose
                                    ' parent is at level 4.
                                    If Me(Me(a).ParentGroup).GroupLevel = 4 Then
                                        For b = 1 To tarpGroup.NodesInGroup.GetUpperBound(0)
                                            AlreadyInGroup = False
                                            For c = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                                If Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b) Then
                                                    AlreadyInGroup = True
                                                    Exit For
                                                End If
                                            Next c
                                            If AlreadyInGroup = False Then
                                                ReDim Preserve Me(a).NodesInGroup(c)
                                                Me(a).NodesInGroup(c) = tarpGroup.NodesInGroup(b)
                                            End If
                                        Next b

                                        ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                        ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                        For b = 0 To ParseArray1.GetUpperBound(0)
                                            For c = 0 To ParseArray2.GetUpperBound(0)
                                                If ParseArray2(c) = ParseArray1(b) Then Exit For
                                            Next c
                                            If c = ParseArray2.GetUpperBound(0) + 1 Then
                                                Me(a).Filter += "," + ParseArray1(b)
                                            End If
                                        Next b
                                        Exit For
                                    End If
                                End If
                            End If
                            If Me(a).GroupName = tarpGroup.GroupName Then
                                ParseArray1 = ParseString(tarpGroup.Filter, ",", StartOffset, True)
                                ParseArray2 = ParseString(Me(a).Filter, ",", StartOffset, True)
                                For b = 0 To ParseArray1.GetUpperBound(0)
                                    For c = 0 To ParseArray2.GetUpperBound(0)
                                        If ParseArray2(c) = ParseArray1(b) Then Exit For
                                    Next c
                                    If c = ParseArray2.GetUpperBound(0) + 1 Then
                                        Me(a).Filter += "," + ParseArray1(b)
                                    End If
                                Next b
                                Exit For
                            End If
                        Next a
                        If a = Me.Count Then
                            Me.Add(tarpGroup.GroupName, tarpGroup.ParentGroup, DoNotAddToTree)
                            Me(tarpGroup.GroupName).NodesInGroup = tarpGroup.NodesInGroup
                        End If
                        tarpGroup = Nothing
                    End If
                End If
            Loop
            GroupFileReader.Close()

            ' Runs once after all five passes, and only when the session preference is set. It
            ' passes the main form's status and progress controls to RemoveDuplicateNodesInGroups.
            If tarpSession.tarpPreference.RemoveDuplicateNodesFromSubsequentGroups Then tarpGroups.RemoveDuplicateNodesInGroups(True, tarpGlobals.MainForm.Status, tarpGlobals.MainForm.Progress)
        End Sub

        ''' <summary>
        ''' The level of the named group, 1 for a group under Root and up to 5, as Add set it.
        ''' </summary>
        Public Function GroupLevel(ByVal GroupName As String) As Integer
            Return Me(GroupName).GroupLevel
        End Function

        ''' <summary>
        ''' Rebuilds the branch under the top-level node whose text equals GroupLabel. Each group
        ''' gets a tree node, and unless DontAddNodes is True each member node is added below its
        ''' group. If no top-level node has that text, nothing changes.
        ''' </summary>
        Public Sub AddGroupsToTree(ByVal LocalTreeView As MSTreeView, Optional ByVal GroupLabel As String = "Groups", Optional ByVal DontAddNodes As Boolean = False)
            ' Any later error sends control back to L0 with Err.Number nonzero, so a message is
            ' shown and the method exits. Running the On Error statement clears Err, so on entry
            ' the check falls through.
            On Error GoTo L0
L0:
            If Err.Number Then
                MsgBox("Error in GroupCollection.AddGroupsToTree Method:" + vbCrLf + Err.Description)
                Exit Sub
            End If

            Dim a As Integer, b As Integer
            Dim Groups As TreeNode = Nothing
            Dim TreeNode As TreeNode
            Dim FullName As String

            ' Only the top level is searched, and the first node whose text equals GroupLabel is
            ' the one used.
            For a = 0 To LocalTreeView.Nodes.Count - 1
                If LocalTreeView.Nodes(a).Text = GroupLabel Then
                    Groups = LocalTreeView.Nodes(a)
                    Exit For
                End If
            Next a

            If IsNothing(Groups) Then Exit Sub
            ' Clearing first means a repeated call rebuilds the branch instead of adding a second
            ' copy of every group.
            Groups.Nodes.Clear()

            ' Level 1
            For a = 0 To Me.Count - 1
                ' Levels are placed in order from 1 to 5, so each parent's tree node already
                ' exists when GetNodeFromName looks for it while its children are added.
                If GroupLevel(Me(a).GroupName) = 1 Then
                    Groups.Nodes.Add(Me(a).GroupName)
                End If
            Next a

            ' Level 2
            For a = 0 To Me.Count - 1
                If GroupLevel(Me(a).GroupName) = 2 Then
                    ' A level 2 group sits under its parent's node, whose path is the label plus
                    ' the parent's name, for example "Groups\A".
                    FullName = GroupLabel + "\" + Me(a).ParentGroup
                    Common.GetNodeFromName(FullName, LocalTreeView, Nothing, False).Nodes.Add(Me(a).GroupName)
                End If
            Next a

            ' Level 3
            For a = 0 To Me.Count - 1
                If GroupLevel(Me(a).GroupName) = 3 Then
                    FullName = GroupLabel + "\" + Me(Me(a).ParentGroup).ParentGroup + "\" + Me(a).ParentGroup
                    ' The path is the label plus the parent's FullGroupName with each ":" turned
                    ' into "\". For a parent whose FullGroupName is "A:B", this gives
                    ' "Groups\A\B".
                    FullName = GroupLabel + "\" + Me(Me(a).ParentGroup).FullGroupName.Replace(":", "\")
                    Common.GetNodeFromName(FullName, LocalTreeView, Nothing, False).Nodes.Add(Me(a).GroupName)
                End If
            Next a

            ' Level 4
            For a = 0 To Me.Count - 1
                If GroupLevel(Me(a).GroupName) = 4 Then
                    FullName = GroupLabel + "\" + Me(Me(a).ParentGroup).ParentGroup + "\" + Me(a).ParentGroup
                    FullName = GroupLabel + "\" + Me(Me(a).ParentGroup).FullGroupName.Replace(":", "\")
                    Common.GetNodeFromName(FullName, LocalTreeView, Nothing, False).Nodes.Add(Me(a).GroupName)
                End If
            Next a

            ' Level 5
            For a = 0 To Me.Count - 1
                If GroupLevel(Me(a).GroupName) = 5 Then
                    FullName = GroupLabel + "\" + Me(Me(a).ParentGroup).ParentGroup + "\" + Me(a).ParentGroup
                    FullName = GroupLabel + "\" + Me(Me(a).ParentGroup).FullGroupName.Replace(":", "\")
                    Common.GetNodeFromName(FullName, LocalTreeView, Nothing, False).Nodes.Add(Me(a).GroupName)
                End If
            Next a

            ' Members are attached only after all five group levels are placed, so the child count
            ' checked below includes every subgroup.
            If DontAddNodes = False Then
                For a = 0 To Me.Count - 1
                    ' An upper bound above 0 means at least one member, because index 0 is not
                    ' used.
                    If Me(a).NodesInGroup.GetUpperBound(0) > 0 Then
                        ' A nonzero child count counts as True. A group node that already has
                        ' subgroups gets its members under an extra "Nodes..." child, which keeps
                        ' them apart from the subgroups; otherwise the members go directly under
                        ' the group node.
                        If Common.GetNodeFromName(GroupLabel + "\" + Me(a).FullGroupName.Replace(":", "\"), LocalTreeView, Nothing, False).Nodes.Count Then
                            ' A group under Root is found by its own name, and any other group by
                            ' its FullGroupName; in both cases each ":" becomes "\".
                            If Me(a).ParentGroup = "Root" Then
                                FullName = GroupLabel + "\" + Me(a).GroupName.Replace(":", "\")
                            Else
                                FullName = GroupLabel + "\" + Me(a).FullGroupName.Replace(":", "\")
                            End If
                            TreeNode = Common.GetNodeFromName(FullName, LocalTreeView, Nothing, False).Nodes.Add("Nodes...")
                            ' Members are read from index 1, the same way LoadGroupsFromFile fills
                            ' NodesInGroup.
                            For b = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                TreeNode.Nodes.Add(Me(a).NodesInGroup(b))
                            Next b
                            TreeNode = Nothing
                        Else
                            If Me(a).ParentGroup = "Root" Then
                                FullName = GroupLabel + "\" + Me(a).GroupName.Replace(":", "\")
                            Else
                                FullName = GroupLabel + "\" + Me(a).FullGroupName.Replace(":", "\")
                            End If
                            ' No separator node is made here, so the members become direct
                            ' children of the group node.
                            TreeNode = Common.GetNodeFromName(FullName, LocalTreeView, Nothing, False)
                            For b = 1 To Me(a).NodesInGroup.GetUpperBound(0)
                                TreeNode.Nodes.Add(Me(a).NodesInGroup(b))
                            Next b
                            TreeNode = Nothing
                        End If
                    End If
                Next a
            End If

            ' Called once, after every group node and member node has been added.
            LocalTreeView.MakeFullNodeTree(Nothing, 0)
        End Sub

    End Class

#End Region

End Class
End Namespace
