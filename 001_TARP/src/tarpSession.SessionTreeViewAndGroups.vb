' Connects the session to the main window's tree and keeps the session's groups and group-derived
' parameters in step. The shared TreeView property stores the tree in a field typed as
' SessionTreeView. That type's shadowed Nodes wraps the root collection, so Remove can detach a
' node from any level. Two private helpers walk the tree depth-first by node text: one returns the
' first matching node, and the other reports only whether a match exists.
' LoadGroupsAndMakeMaxMinParams clears groups of levels 1 to 5, reloads groups from a file and
' rebuilds the MaxGroup/MinGroup parameters from them. ResolveGroupFilterDefinitions puts each
' data-set node that is not yet in a group into the first group whose filter matches it.
Imports OpenTDv63

Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' The field is shared by every tarpSession instance, so setting TreeView on one session points
    ''' all sessions and both search helpers at the same tree; it is Nothing until TreeView is set.
    ''' </summary>
    Private Shared TreeViewControl As SessionTreeView

    ''' <summary>
    ''' The main window's tree as the session reaches it. The collections' Remove methods take an
    ''' item's node out with TreeViewControl.Nodes.Remove, from whatever level it is at; under Mono
    ''' a TreeNodeCollection removes only its own nodes, so Nodes here removes the node itself.
    ''' </summary>
    Public Class SessionTreeView
        Inherits System.Windows.Forms.TreeView

        Public Shadows ReadOnly Property Nodes() As SessionTreeNodes
            Get
                ' Each read builds a new wrapper around the base root collection; the wrapper
                ' holds only that reference, so nothing is cached between calls.
                Return New SessionTreeNodes(MyBase.Nodes)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The tree's category nodes, and Remove for a node at any level.
    ''' </summary>
    Public Class SessionTreeNodes
        Private RootNodes As TreeNodeCollection

        Public Sub New(ByVal Nodes As TreeNodeCollection)
            RootNodes = Nodes
        End Sub

        ''' <summary>
        ''' Indexes the root level only; child nodes are reached through each root's own Nodes.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal Index As Integer) As TreeNode
            Get
                Return RootNodes(Index)
            End Get
        End Property

        ''' <summary>
        ''' Calls the node's own Remove, which detaches it from whichever parent or root collection
        ''' holds it.
        ''' </summary>
        Public Sub Remove(ByVal Node As TreeNode)
            Node.Remove()
        End Sub
    End Class

    ''' <summary>
    ''' The main window's tree, whose category nodes the collections add their items under.
    ''' Nothing detaches the session from the tree.
    ''' </summary>
    Public Shared Property TreeView() As System.Windows.Forms.TreeView
        Get
            Return TreeViewControl
        End Get
        Set(ByVal Value As System.Windows.Forms.TreeView)
            ' The field is typed SessionTreeView, so Value must be a SessionTreeView or Nothing
            ' for this narrowing assignment to succeed.
            TreeViewControl = Value
        End Set
    End Property


    ''' <summary>
    ''' Clears the levelled groups, loads groups from Filename, then replaces all MaxGroup and
    ''' MinGroup parameters with ones built from the new groups.
    ''' </summary>
    Public Sub LoadGroupsAndMakeMaxMinParams(ByVal Filename As String)
        Dim i As Integer, j As Integer

        'delete any groups added after the main split that started the data repartition
        For i = tarpGroups.Count - 1 To 0 Step -1
            ' Each loop runs from the end, so removing item i does not shift the indices still to
            ' be visited; levels 5 down to 1 each get their own pass, deepest first, and groups of
            ' any other level are kept.
            If tarpGroups.Item(i).GroupLevel = 5 Then tarpGroups.Remove(tarpGroups.Item(i).GroupName, False)
        Next i
        For i = tarpGroups.Count - 1 To 0 Step -1
            If tarpGroups.Item(i).GroupLevel = 4 Then tarpGroups.Remove(tarpGroups.Item(i).GroupName, False)
        Next i
        For i = tarpGroups.Count - 1 To 0 Step -1
            If tarpGroups.Item(i).GroupLevel = 3 Then tarpGroups.Remove(tarpGroups.Item(i).GroupName, False)
        Next i
        For i = tarpGroups.Count - 1 To 0 Step -1
            If tarpGroups.Item(i).GroupLevel = 2 Then tarpGroups.Remove(tarpGroups.Item(i).GroupName, False)
        Next i
        For i = tarpGroups.Count - 1 To 0 Step -1
            If tarpGroups.Item(i).GroupLevel = 1 Then tarpGroups.Remove(tarpGroups.Item(i).GroupName, False)
        Next i

        ' The reload comes after the clear, so groups read from the file are never removed by the
        ' passes above.
        tarpGroups.LoadGroupsFromFile(Filename, False)
        For i = tarpParameters.Count - 1 To 0 Step -1
            ' The outer loop only detects whether any MaxGroup or MinGroup parameter exists; on
            ' the first hit the inner loop removes every such parameter, again from the end, and
            ' Exit For leaves because the outer index may now lie past the shrunken list. With
            ' none present nothing is removed.
            If tarpParameters.Item(i).ParameterType = ParameterTypes.MaxGroup Or tarpParameters.Item(i).ParameterType = ParameterTypes.MinGroup Then
                For j = tarpParameters.Count - 1 To 0 Step -1
                    If tarpParameters.Item(j).ParameterType = ParameterTypes.MaxGroup Or tarpParameters.Item(j).ParameterType = ParameterTypes.MinGroup Then
                        tarpParameters.Remove(tarpParameters.Item(j).ParameterName)
                    End If
                Next j
                Exit For
            End If
        Next i
        ' Regenerates the max/min parameters from the freshly loaded groups, so none built from
        ' the old groups survive.
        tarpParameters.MakeMaxMinParameters(tarpGroups, False)

    End Sub


    ''' <summary>
    ''' Searches depth-first in preorder for the first node whose Text equals NodeName and returns
    ''' it, or Nothing when no tree is set or nothing matches. A node with children descends to its
    ''' first child; a leaf moves to its next sibling or climbs to the nearest ancestor that has
    ''' one. Example: with roots A (children A1, A2) and B, searching for B visits A, A1, A2, then
    ''' climbs from A2 to A.NextNode, which is B.
    ''' </summary>
    Private Shared Function GetNodeFromName(ByVal NodeName As String) As TreeNode
        'UpdatedForVS2008
        Dim CheckNode As TreeNode
        ' Leaving here returns Nothing without any message.
        If IsNothing(TreeViewControl) Then Exit Function
        CheckNode = Nothing
        ' Needs at least one root node; Nodes(0) on an empty tree throws.
        Dim TestNode As TreeNode = TreeViewControl.Nodes(0)
        If TestNode.Text = NodeName Then
            CheckNode = TestNode
        Else
            Do
                If IsNothing(TestNode) Then Exit Do
                If TestNode.Text = NodeName Then
                    CheckNode = TestNode
                    Exit Do
                End If
                ' The child count converts to Boolean, so any count above zero descends.
                If TestNode.GetNodeCount(False) Then
                    TestNode = TestNode.FirstNode
                Else
                    ' On a TreeView, GetNodeCount(False) counts only root nodes. The search stops
                    ' when it reaches the last root as a leaf.
                    If TestNode Is TreeViewControl.Nodes(TreeViewControl.GetNodeCount(False) - 1) Then
                        ' Returns Nothing after this message, which skips the message after the
                        ' loop.
                        MsgBox(NodeName + " not found")
                        Exit Function
                    End If
                    ' Last-child detection compares Text rather than identity, so an earlier
                    ' sibling with the same text as the last child also enters here; the NextNode
                    ' test below still moves it on to its real next sibling.
                    If IsNothing(TestNode.Parent) = False AndAlso TestNode.Text = TestNode.Parent.LastNode.Text Then
                        If Environ("COMPUTERNAME") = "DEVHOST2" Or 1 = 1 Then
                            If IsNothing(TestNode.NextNode) Then
                                If IsNothing(TestNode.Parent) Then Continue Do
                                If IsNothing(TestNode.Parent.NextNode) = False Then
                                    ' Climb to the nearest ancestor, up to five levels up, that
                                    ' has a next sibling.
                                    TestNode = TestNode.Parent.NextNode
                                Else
                                    ' Each step up first checks for a missing ancestor; running
                                    ' out of ancestors, or climbing five levels without finding a
                                    ' next sibling, ends the search as not found.
                                    If IsNothing(TestNode.Parent.Parent) Then Exit Do
                                    If IsNothing(TestNode.Parent.Parent.NextNode) = False Then
                                        TestNode = TestNode.Parent.Parent.NextNode
                                    Else
                                        If IsNothing(TestNode.Parent.Parent.Parent) Then Exit Do
                                        If IsNothing(TestNode.Parent.Parent.Parent.NextNode) = False Then
                                            TestNode = TestNode.Parent.Parent.Parent.NextNode
                                        Else
                                            If IsNothing(TestNode.Parent.Parent.Parent.Parent) Then Exit Do
                                            If IsNothing(TestNode.Parent.Parent.Parent.Parent.NextNode) = False Then
                                                TestNode = TestNode.Parent.Parent.Parent.Parent.NextNode
                                            Else
                                                If IsNothing(TestNode.Parent.Parent.Parent.Parent.Parent) Then Exit Do
                                                If IsNothing(TestNode.Parent.Parent.Parent.Parent.Parent.NextNode) Then Exit Do
                                                TestNode = TestNode.Parent.Parent.Parent.Parent.Parent.NextNode
                                            End If
                                        End If
                                    End If
                                End If
                            Else
                                TestNode = TestNode.NextNode
                            End If
                        Else
                            If IsNothing(TestNode.Parent.NextNode) Then
                                If IsNothing(TestNode.Parent.Parent.NextNode) Then
                                    TestNode = TestNode.Parent.Parent.Parent.NextNode
                                Else
                                    TestNode = TestNode.Parent.Parent.NextNode
                                End If
                            Else
                                TestNode = TestNode.Parent.NextNode
                            End If
                        End If
                    Else
                        ' A leaf that is not last among its siblings, including a childless root,
                        ' moves straight to its next sibling.
                        TestNode = TestNode.NextNode
                    End If
                End If
            Loop

            ' Shown only when the loop ended without a match; a found node skips it.
            If IsNothing(CheckNode) Then MsgBox("Node Name not found in " + TreeViewControl.Name)
        End If

        Return CheckNode
    End Function
    ''' <summary>
    ''' Walks the tree in the same order as GetNodeFromName but reports only whether a match exists,
    ''' returning False silently when a leaf last root is reached. With no tree set it shows a
    ''' message and returns False. Any runtime error, such as indexing an empty tree, jumps to
    ''' NameExistsError, shows a message and returns the default False.
    ''' </summary>
    Private Shared Function NameExists(ByVal NodeName As String) As Boolean
        'UpdatedForVS2008
        On Error GoTo NameExistsError
        If IsNothing(TreeViewControl) Then
            MsgBox("No TreeView object defined for Session")
            Exit Function
        End If
        Dim CheckNode As TreeNode = Nothing
        Dim TestNode As TreeNode = TreeViewControl.Nodes(0)
        ' Taken once before the walk, this last root is where a leaf ends the search.
        Dim LastNode As TreeNode = TreeViewControl.Nodes(TreeViewControl.GetNodeCount(False) - 1)
        If TestNode.Text = NodeName Then
            CheckNode = TestNode
            Return True
        End If
        Do
            If IsNothing(TestNode) Then Exit Do

            If TestNode.Text = NodeName Then
                CheckNode = TestNode
                Return True
            End If
            If TestNode.GetNodeCount(False) Then
                TestNode = TestNode.FirstNode
            Else
                If TestNode Is LastNode Then
                    Return False
                End If
                If IsNothing(TestNode.Parent) = False AndAlso TestNode.Text = TestNode.Parent.LastNode.Text Then
                    If Environ("COMPUTERNAME") = "DEVHOST2" Or 1 = 1 Then
                        If IsNothing(TestNode.NextNode) Then
                            If IsNothing(TestNode.Parent) Then Continue Do
                            If IsNothing(TestNode.Parent.NextNode) = False Then
                                TestNode = TestNode.Parent.NextNode
                            Else
                                If IsNothing(TestNode.Parent.Parent) Then Exit Do
                                If IsNothing(TestNode.Parent.Parent.NextNode) = False Then
                                    TestNode = TestNode.Parent.Parent.NextNode
                                Else
                                    If IsNothing(TestNode.Parent.Parent.Parent) Then Exit Do
                                    If IsNothing(TestNode.Parent.Parent.Parent.NextNode) = False Then
                                        TestNode = TestNode.Parent.Parent.Parent.NextNode
                                    Else
                                        If IsNothing(TestNode.Parent.Parent.Parent.Parent) Then Exit Do
                                        If IsNothing(TestNode.Parent.Parent.Parent.Parent.NextNode) = False Then
                                            TestNode = TestNode.Parent.Parent.Parent.Parent.NextNode
                                        Else
                                            If IsNothing(TestNode.Parent.Parent.Parent.Parent.Parent) Then Exit Do
                                            If IsNothing(TestNode.Parent.Parent.Parent.Parent.Parent.NextNode) Then Exit Do
                                            TestNode = TestNode.Parent.Parent.Parent.Parent.Parent.NextNode
                                        End If
                                    End If
                                End If
                            End If
                        Else
                            TestNode = TestNode.NextNode
                        End If


                    Else
                        If IsNothing(TestNode.Parent.NextNode) Then
                            If IsNothing(TestNode.Parent.Parent.NextNode) Then
                                TestNode = TestNode.Parent.Parent.Parent.NextNode
                            Else
                                TestNode = TestNode.Parent.Parent.NextNode
                            End If
                        Else
                            TestNode = TestNode.Parent.NextNode
                        End If
                    End If
                Else
                    TestNode = TestNode.NextNode
                End If
            End If
        Loop

        ' Reached only after Exit Do, while CheckNode is still Nothing, so the result here is
        ' False.
        If IsNothing(CheckNode) Then
            Return False
        Else
            Return True
        End If
' Every normal path leaves through a Return above, so only an error lands here; the function then
' ends with its default False.
NameExistsError:

        MsgBox("Error in NameExists")
    End Function

    ''' <summary>
    ''' Adds each data-set node that no group lists yet to the group whose filter matches it. Every
    ''' group's Filter is stored once in a NodeRange. Each node, with any leading minus removed, is
    ''' first looked up in every NodesInGroup array and, if absent, tested against the non-blank
    ''' filters in group order. Afterwards tarpGroups.NodesResolved is set.
    ''' </summary>
    Public Sub ResolveGroupFilterDefinitions()
        Dim i As Integer, j As Integer, k As Integer, Index As Integer
        Dim bAlreadyChecked As Boolean, LastGroupUsed As String
        Dim bMeetsCriteria As Boolean
        Dim OneNode As String
        ' One range per group, indexed like tarpGroups; with no groups the array is empty and the
        ' loops below do nothing.
        Dim NodeRanges() As Common.NodeRange = New Common.NodeRange(tarpGroups.Count - 1) {}
        'TARP 8.6 release made a group description that is also in the nodes in group and filter area mean something
        For i = 0 To tarpGroups.Count - 1
            NodeRanges(i) = New Common.NodeRange()
            NodeRanges(i).UseSubmodels = True
            NodeRanges(i).StoreRange(tarpGroups.Item(i).Filter, Nothing)
        Next i
        For i = 0 To tarpDataSets.Count - 1
            ' Every NodeList and NodesInGroup array must exist; an empty array, with upper bound
            ' -1, is simply skipped.
            For j = 0 To tarpDataSets.Item(i).NodeList.GetUpperBound(0)
                OneNode = tarpDataSets.Item(i).NodeList(j)
                ' Like with [-]* matches any text starting with a hyphen, so -12 is compared as
                ' 12.
                If OneNode Like "[-]*" Then OneNode = OneNode.Substring(1)
                bMeetsCriteria = False
                ' A node appended in an earlier iteration is found here, so a node listed more
                ' than once across the data sets is assigned only once.
                For k = 0 To tarpGroups.Count - 1
                    For Index = 0 To tarpGroups.Item(k).NodesInGroup.GetUpperBound(0)
                        If tarpGroups.Item(k).NodesInGroup(Index) = OneNode Then
                            bMeetsCriteria = True
                            Exit For
                        End If
                    Next Index
                Next k
                If bMeetsCriteria = False Then
                    bAlreadyChecked = False
                    For k = 0 To tarpGroups.Count - 1
                        ' A group with a blank filter takes no nodes by filter.
                        If tarpGroups.Item(k).Filter.Trim <> "" Then
                            If NodeRanges(k).CheckRange(OneNode, True) Then
                                If bAlreadyChecked Then
                                    'Rare case of 2 filter definitions meeting the same node is handled here. arbitrarily decided on first meeting the criteria
                                    MsgBox("Node " + OneNode + " already met a filter criteria for " + LastGroupUsed + vbCrLf + "and would also meet it for " + tarpGroups.Item(k).GroupName)
                                    ' The node stays in the first matching group, and groups after
                                    ' the second match are not tested. Example: if groups 0 and 2
                                    ' both match, the node joins group 0, a message names both
                                    ' groups, and groups 3 onward are skipped.
                                    Exit For
                                Else
                                    ' Grows the array by one and stores the node last; an empty
                                    ' array becomes a single element.
                                    ReDim Preserve tarpGroups.Item(k).NodesInGroup(tarpGroups.Item(k).NodesInGroup.GetUpperBound(0) + 1)
                                    tarpGroups.Item(k).NodesInGroup(tarpGroups.Item(k).NodesInGroup.GetUpperBound(0)) = OneNode
                                    bAlreadyChecked = True
                                    LastGroupUsed = tarpGroups.Item(k).GroupName
                                End If
                            End If
                        End If
                    Next k
                End If
            Next j
        Next i
        ' Set even when no node was added.
        tarpGroups.NodesResolved = True
    End Sub

End Class
End Namespace
