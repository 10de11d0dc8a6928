Namespace TARP
''' <summary>
''' Multi-select tree view. FullNodes holds every node in depth-first order, and FullNodesSorted
''' holds their FullPath strings sorted. FullNodesIndexes(k) is the FullNodes position of the k-th
''' sorted path. SelectedNodes, SelectedNodesSorted and SelectedNodesIndexes follow the same scheme
''' for the current selection.
''' </summary>
Public Class MSTreeView
    Public BottomNode As TreeNode
    Public SelectedNodes() As TreeNode
    Public FullNodes() As TreeNode
    Public EventLog As String

    Private SelectedNodesIndexes() As Integer
    Private SelectedNodesSorted() As String
    Private FullNodesIndexes() As Integer
    Private FullNodesSorted() As String

    Private Window1X As Integer
    Private Window2X As Integer
    Private Window1Y As Integer
    Private Window2Y As Integer
    Private LastWindow2X As Integer
    Private LastWindow2Y As Integer
    Private ButtonDown As Boolean
    Private MSTreeCtrlDown As Boolean
    Private MSTreeShiftDown As Boolean
    Private FirstNodeSelected As TreeNode
    Private FirstNodeSelectedIndex As Integer
    Private SecondNodeSelected As TreeNode
    Private SecondNodeSelectedIndex As Integer
    Private LastNodeSelected As TreeNode
    Private LastNodeSelectedIndex As Integer
    Private ClickAction As String

    Const WM_HSCROLL As Integer = &H114
    Const WM_VSCROLL As Integer = &H115
    Const SB_LINEDOWN As Integer = 1
    Const WM_MOUSEWHEEL As Integer = &H20A
    ''' <summary>
    ''' Scrolling, the mouse wheel and message &amp;H129 clear SelectedNode before the base control
    ''' handles the message; the first three also invalidate the control. The base call always runs.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_HSCROLL
                Me.SelectedNode = Nothing
                Me.Invalidate()
            Case WM_VSCROLL
                Me.SelectedNode = Nothing
                Me.Invalidate()
            Case WM_MOUSEWHEEL
                Me.SelectedNode = Nothing
                Me.Invalidate()
            Case &H129
                Me.SelectedNode = Nothing
        End Select
        MyBase.WndProc(m)
    End Sub
    Public Sub New()
        Call Me.Nodes.Clear()
        Dim n As TreeNode = Nothing
        For i = 0 To -100
            If i Mod 5 = 0 Then
                Call Me.Nodes.Add("Node" & i.ToString) : n = Nodes(Nodes.Count - 1)
            Else
                n.Nodes.Add("Node" & i.ToString)
            End If
        Next

        Me.SelectedNode = Nothing
        Me.EventLog = ""
    End Sub


    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim m2 As Pen = Drawing.Pens.Black
        MyBase.OnMouseUp(e)
        If e.Button = Windows.Forms.MouseButtons.Right Then Return
        Dim i As Integer, j As Integer, NoNodes As Integer, k As Integer, Ctr As Integer
        Dim TmpNode As TreeNode() = Nothing



        ' A press that expanded or collapsed a node leaves the selection alone. ButtonDown is
        ' cleared so later moves paint no range, and ClickAction stays set until the next
        ' OnMouseDown.
        If Me.ClickAction = "Expanding" Or Me.ClickAction = "Collapsing" Then
            Me.ButtonDown = False
            Exit Sub
        End If
        NoNodes = 0 ' Set counter = 0

        '.MSTree.SelectedNode property gets set in the click event of MSTree
        'But Ctrl and Shift Key settings should be made in the mouse up event of MSTree
        If Me.MSTreeCtrlDown And e.Button = Windows.Forms.MouseButtons.Left Then
            'Do Nothing
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            ' A plain left release starts a new selection. With Ctrl held the previous list is
            ' kept so the range below toggles against it.
            Me.SelectedNodes = Nothing
        End If

        If Me.ButtonDown = True Then
            Me.SecondNodeSelected = Me.GetNodeAt(e.X, e.Y)
            If IsNothing(Me.SecondNodeSelected) Then
                Me.SecondNodeSelectedIndex = -1
            Else
                ' BinarySearch gives a position in FullNodesSorted, and FullNodesIndexes turns it
                ' into the node's position in FullNodes. Every index compared below is therefore a
                ' position in FullNodes order.
                Me.SecondNodeSelectedIndex = BinarySearch(Me.SecondNodeSelected.FullPath, Me.FullNodesSorted)
            End If
            ' A release over empty space, or on a node whose path is not in the sorted list, ends
            ' the gesture without building a new selection.
            If Me.SecondNodeSelectedIndex = -1 Then
                Me.ClickAction = ""
                Me.ButtonDown = False
                Exit Sub
            Else
                Me.SecondNodeSelectedIndex = Me.FullNodesIndexes(Me.SecondNodeSelectedIndex)
            End If


            'Check if Mouse is moving and also check if Shift key is being pressed
            'If the shift key is being pressed we don't want to rest the white color of the nodes
            If Me.MSTreeShiftDown Then
                ' With Shift held, the range starts from the node of the previous release instead
                ' of the node under the press.
                Me.FirstNodeSelected = Me.LastNodeSelected
                Me.FirstNodeSelectedIndex = Me.LastNodeSelectedIndex
            End If
            If Me.FirstNodeSelectedIndex = -1 Then
                Me.FirstNodeSelected = Me.SecondNodeSelected
                Me.FirstNodeSelectedIndex = Me.SecondNodeSelectedIndex
            End If
            Me.LastNodeSelected = Me.SecondNodeSelected
            Me.LastNodeSelectedIndex = Me.SecondNodeSelectedIndex

            ' A press and release on the same node without Ctrl drops all earlier highlighting
            ' before that node is marked.
            If Me.FirstNodeSelectedIndex = Me.SecondNodeSelectedIndex And Me.MSTreeCtrlDown = False Then
                Me.SelectedNodes = Nothing
                For i = 0 To Me.FullNodes.GetUpperBound(0)
                    Me.FullNodes(i).BackColor = Color.White : Me.FullNodes(i).ForeColor = SystemColors.ControlText
                Next
            End If


            ' The range is walked from low to high, so the anchors are swapped when the drag went
            ' upward. FirstNodeSelectedIndex is left holding the smaller index.
            If Me.FirstNodeSelectedIndex > Me.SecondNodeSelectedIndex Then j = Me.FirstNodeSelectedIndex : Me.FirstNodeSelectedIndex = Me.SecondNodeSelectedIndex : Me.SecondNodeSelectedIndex = j
            ReDim TmpNode(Me.SecondNodeSelectedIndex - Me.FirstNodeSelectedIndex)
            For ii = Me.FirstNodeSelectedIndex To Me.SecondNodeSelectedIndex ' Loop to set the nodes from the first to second, selection, to blue

                ' Only root nodes and nodes whose direct parent is expanded enter the selection.
                ' The parent test does not look further up the tree.
                If IsNothing(Me.FullNodes(ii).Parent) Then

                    Me.FullNodes(ii).BackColor = SystemColors.Highlight : Me.FullNodes(ii).ForeColor = SystemColors.HighlightText
                    TmpNode(NoNodes) = Me.FullNodes(ii) : NoNodes += 1

                Else

                    If Me.FullNodes(ii).Parent.IsExpanded Then
                        Me.FullNodes(ii).BackColor = SystemColors.Highlight : Me.FullNodes(ii).ForeColor = SystemColors.HighlightText
                        TmpNode(NoNodes) = Me.FullNodes(ii) : NoNodes += 1
                    End If

                End If

            Next

            ' Trims TmpNode to the nodes actually taken. When none were taken it becomes an empty
            ' array with upper bound -1.
            ReDim Preserve TmpNode(NoNodes - 1)
            Me.SelectedNode = Nothing : Me.Refresh()
            'Create a new list of nodes from TmpNode.  Unique nodes only.

            If Not IsNothing(Me.SelectedNodes) Then Call SortSelectedNodes()
            If IsNothing(Me.SelectedNodes) OrElse SelectedNodesSorted.GetUpperBound(0) = -1 Then
                Me.SelectedNodes = TmpNode
            Else
                'Change from direct comparison with each node to a binary
                'search based on sorted strings form of Nodes.  Much faster.
                Ctr = Me.SelectedNodes.GetUpperBound(0)
                ReDim Preserve Me.SelectedNodes(Ctr + NoNodes)
                For i = 0 To NoNodes - 1
                    ' SelectedNodesSorted and SelectedNodesIndexes must still match SelectedNodes
                    ' as it stood before this release. The index map turns the sorted hit into the
                    ' slot to clear.
                    If BinarySearch(TmpNode(i).FullPath, SelectedNodesSorted) = -1 Then
                        Me.SelectedNodes(i + Ctr + 1) = TmpNode(i)
                    Else
                        TmpNode(i).BackColor = Color.White : TmpNode(i).ForeColor = SystemColors.ControlText
                        Me.SelectedNodes(Me.SelectedNodesIndexes(BinarySearch(TmpNode(i).FullPath, SelectedNodesSorted))) = Nothing : TmpNode(i) = Nothing

                    End If

                Next
            End If

            'Get rid of deleted entries
            j = 0
            ' Compaction keeps the surviving entries in order, and j ends as their count. With
            ' none left, SelectedNodes becomes an empty array rather than Nothing.
            For i = 0 To Me.SelectedNodes.GetUpperBound(0)
                If Not IsNothing(Me.SelectedNodes(i)) And i = j Then
                    j += 1
                ElseIf Not IsNothing(Me.SelectedNodes(i)) Then
                    Me.SelectedNodes(j) = Me.SelectedNodes(i) : j += 1
                Else

                End If
            Next
            ReDim Preserve Me.SelectedNodes(j - 1)

            'Create sorted array of selected nodes for BinarySearch
            'Includes Indexes and sorts with indexes
            If Not IsNothing(Me.SelectedNodes) AndAlso Me.SelectedNodes.GetUpperBound(0) > -1 Then
                ReDim SelectedNodesSorted(Me.SelectedNodes.GetUpperBound(0))   '12/21/06 added in check for upperbound=-1
                ReDim SelectedNodesIndexes(Me.SelectedNodes.GetUpperBound(0))
                For i = 0 To Me.SelectedNodes.GetUpperBound(0)
                    SelectedNodesSorted(i) = SelectedNodes(i).FullPath
                    SelectedNodesIndexes(i) = i
                Next
                Call QuickSort(SelectedNodesSorted, 0, SelectedNodesSorted.GetUpperBound(0), True, CompareOptions.LongThenString, SelectedNodesIndexes, , , , , , "MSTreeView.OnMouseUp")
            End If

            Me.Refresh()

            ' Walks the selection in FullPath order, so the first visible node by path becomes
            ' SelectedNode.
            For i = 0 To Me.SelectedNodes.GetUpperBound(0)
                If Me.SelectedNodes(Me.SelectedNodesIndexes(i)).IsVisible Then
                    Me.SelectedNode = Me.SelectedNodes(Me.SelectedNodesIndexes(i))
                    Exit For
                Else
                    Me.SelectedNode = Nothing
                End If
            Next
            Me.Refresh()
            Me.ButtonDown = False
        End If
        Me.ClickAction = ""
    End Sub

    Private Sub SortSelectedNodes()
        ' Empty slots (COVeR's find leaves slot 0 empty) are left out of the sorted list.
        Dim i As Integer, n As Integer = 0
        ReDim SelectedNodesSorted(Me.SelectedNodes.GetUpperBound(0))
        ReDim SelectedNodesIndexes(Me.SelectedNodes.GetUpperBound(0))
        For i = 0 To Me.SelectedNodes.GetUpperBound(0)
            If Not IsNothing(SelectedNodes(i)) Then SelectedNodesSorted(n) = SelectedNodes(i).FullPath : SelectedNodesIndexes(n) = i : n += 1
        Next
        ReDim Preserve SelectedNodesSorted(n - 1) : ReDim Preserve SelectedNodesIndexes(n - 1)
        Call QuickSort(SelectedNodesSorted, 0, SelectedNodesSorted.GetUpperBound(0), True, CompareOptions.LongThenString, SelectedNodesIndexes, , , , , , "MSTreeView.OnMouseUp")
    End Sub

    Private Sub DrawDragRectangle(ByVal p As Pen, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Using g As Graphics = Me.CreateGraphics()
            g.DrawRectangle(p, x, y, w, h)
        End Using
    End Sub

    ''' <summary>
    ''' While the left button is down, this previews the range between the press node and the node
    ''' under the pointer, draws the drag rectangle, and scrolls when the pointer nears the top or
    ''' bottom edge.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim m2 As Pen = Drawing.Pens.Black, i As Integer, x1 As Integer, y1 As Integer, dx As Integer, dy As Integer, IsScorlling As Boolean = False
        Dim NodeIndex As Integer
        On Error GoTo ErrorTrap
        MyBase.OnMouseMove(e)
        If Me.ClickAction = "Expanding" Or Me.ClickAction = "Collapsing" Then
            Exit Sub
        End If

        'Code to create FullNodes is here since it uses Moves
        'to create FullNodeSort, which is needed here as well
        If IsNothing(FullNodes) Then MakeFullNodeTree()


        If Me.ButtonDown = True Then
            Me.SecondNodeSelected = Me.GetNodeAt(e.X, e.Y)
            If IsNothing(Me.SecondNodeSelected) Then Exit Sub

            'Must use a binary search on sorted FullNodes. Using a For
            'loop is very, very slow.
            Me.SecondNodeSelectedIndex = BinarySearch(Me.SecondNodeSelected.FullPath, FullNodesSorted)
            If Me.SecondNodeSelectedIndex = -1 Then
                Debugger.Break()
            Else
                Me.SecondNodeSelectedIndex = Me.FullNodesIndexes(Me.SecondNodeSelectedIndex)
            End If

            Me.Window2X = e.X : Me.Window2Y = e.Y

            ' Normalises the two corners so width and height are positive. A press at (50,80) with
            ' the pointer at (20,30) gives x1=20, y1=30, dx=30 and dy=50.
            If Me.Window1X > Me.Window2X Then x1 = Me.Window2X Else x1 = Me.Window1X
            If Me.Window1Y > Me.Window2Y Then y1 = Me.Window2Y Else y1 = Me.Window1Y
            dx = System.Math.Abs(Me.Window1X - Me.Window2X) : dy = System.Math.Abs(Me.Window1Y - Me.Window2Y)

            ' The control does not keep CreateGraphics drawing, so the rectangle is drawn after
            ' the repaint, and any later Refresh erases it.
            Me.Refresh()
            DrawDragRectangle(m2, x1, y1, dx, dy)

            ' Order matters: every node is cleared, the committed selection is repainted, and then
            ' the range is painted. Nodes already selected show white inside the range as a
            ' preview of the Ctrl toggle.
            For i = 0 To Me.FullNodes.GetUpperBound(0) : Me.FullNodes(i).BackColor = Drawing.Color.White : Me.FullNodes(i).ForeColor = SystemColors.ControlText : Next

            If Not IsNothing(Me.SelectedNodes) Then
                For i = 0 To Me.SelectedNodes.GetUpperBound(0)
                    NodeIndex = BinarySearch(Me.SelectedNodes(i).FullPath, FullNodesSorted)
                    If NodeIndex = -1 Then
                        Debugger.Break()
                    Else
                        NodeIndex = Me.FullNodesIndexes(NodeIndex)
                        Me.FullNodes(NodeIndex).BackColor = SystemColors.Highlight : Me.FullNodes(NodeIndex).ForeColor = SystemColors.HighlightText
                    End If
                Next
            End If

            ' The two loops cover both drag directions, and equal indexes take the second branch
            ' and paint one node. An index of -1 from a press on empty space skips the preview.
            If Me.SecondNodeSelectedIndex > Me.FirstNodeSelectedIndex And Me.FirstNodeSelectedIndex <> -1 And Me.SecondNodeSelectedIndex <> -1 Then
                For i = Me.FirstNodeSelectedIndex To Me.SecondNodeSelectedIndex

                    ' Collapsed nodes inside the index range are not painted.
                    If Me.FullNodes(i).IsVisible Then
                        If IsNothing(Me.SelectedNodes) Then
                            Me.FullNodes(i).BackColor = SystemColors.Highlight : Me.FullNodes(i).ForeColor = SystemColors.HighlightText
                        ElseIf BinarySearch(Me.FullNodes(i).FullPath, SelectedNodesSorted) = -1 Then
                            Me.FullNodes(i).BackColor = SystemColors.Highlight : Me.FullNodes(i).ForeColor = SystemColors.HighlightText
                        Else
                            Me.FullNodes(i).BackColor = Color.White : Me.FullNodes(i).ForeColor = SystemColors.ControlText
                        End If
                    End If

                Next
            ElseIf Me.FirstNodeSelectedIndex <> -1 And Me.SecondNodeSelectedIndex <> -1 Then
                For i = Me.FirstNodeSelectedIndex To Me.SecondNodeSelectedIndex Step -1
                    If Me.FullNodes(i).IsVisible Then
                        If IsNothing(Me.SelectedNodes) Then
                            Me.FullNodes(i).BackColor = SystemColors.Highlight : Me.FullNodes(i).ForeColor = SystemColors.HighlightText
                        ElseIf BinarySearch(Me.FullNodes(i).FullPath, SelectedNodesSorted) = -1 Then
                            Me.FullNodes(i).BackColor = SystemColors.Highlight : Me.FullNodes(i).ForeColor = SystemColors.HighlightText
                        Else
                            Me.FullNodes(i).BackColor = Color.White : Me.FullNodes(i).ForeColor = SystemColors.ControlText
                        End If
                    End If

                Next
            End If


            ' Auto-scroll zone: a rectangle top within 30 pixels of the control's top scrolls up
            ' one line, and a bottom within 50 pixels of the control's height scrolls down one
            ' line.
            If y1 > 30 And y1 + dy + 50 < Me.Height Then
                Me.Refresh()
            ElseIf y1 <= 30 Then  'Code for handling Mouse Scrolling when it hits the top or bottom of window.
                Dim m As Message
                m.HWnd = Me.Handle
                m.Msg = WM_VSCROLL
                ' SB_LINEDOWN - 1 is 0, the Windows line-up code.
                m.WParam = New IntPtr(SB_LINEDOWN - 1)
                ' The message goes through this control's own WndProc, so SelectedNode is cleared
                ' just as for a real scroll.
                Me.WndProc(m)
                IsScorlling = True
            ElseIf y1 + dy + 50 > Me.Height Then
                Dim m As Message
                m.HWnd = Me.Handle
                m.Msg = WM_VSCROLL
                m.WParam = New IntPtr(SB_LINEDOWN)
                Me.WndProc(m)

                IsScorlling = True
            End If

            Refresh()

            If IsNothing(Me.FirstNodeSelected) Then Exit Sub
            If Me.FirstNodeSelected.IsVisible And Me.SecondNodeSelected.IsVisible Then
                ' This is the vertical centre of a node's bounds: Top 40 and Bottom 56 give 48.
                ' When both ends are on screen, the rectangle is snapped to node centres.
                y1 = (Me.FirstNodeSelected.Bounds.Top + Me.FirstNodeSelected.Bounds.Bottom) / 2
                If y1 < (Me.SecondNodeSelected.Bounds.Top + Me.SecondNodeSelected.Bounds.Bottom) / 2 Then
                    dy = (Me.SecondNodeSelected.Bounds.Top + Me.SecondNodeSelected.Bounds.Bottom) / 2 - y1
                Else
                    y1 = (Me.SecondNodeSelected.Bounds.Top + Me.SecondNodeSelected.Bounds.Bottom) / 2 : dy = (Me.FirstNodeSelected.Bounds.Top + Me.FirstNodeSelected.Bounds.Bottom) / 2 - y1
                End If

                DrawDragRectangle(m2, x1, y1, dx, dy)

            ElseIf Me.FirstNodeSelectedIndex < Me.SecondNodeSelectedIndex Then
                If Me.SecondNodeSelected.IsVisible Then
                    ' When the press node has scrolled off above, the rectangle runs from the
                    ' control's top edge to the pointer.
                    DrawDragRectangle(m2, x1, 0, dx, Me.Window2Y)
                Else
                    Debugger.Break()
                End If
            Else
                If Not Me.FirstNodeSelected.IsVisible Then
                    ' When the press node has scrolled off below, the rectangle runs from the
                    ' centre of the node under the pointer to the control's bottom.
                    y1 = (Me.SecondNodeSelected.Bounds.Top + Me.SecondNodeSelected.Bounds.Bottom) / 2 : dy = Me.Height - y1
                    DrawDragRectangle(m2, x1, y1, dx, dy)
                Else
                    Debugger.Break()
                End If
            End If

        End If

        Exit Sub
' Any runtime error ends the drag. The anchors and ClickAction are cleared, so the next release
' builds nothing.
ErrorTrap:
        Me.ButtonDown = False : Me.FirstNodeSelected = Nothing : Me.SecondNodeSelected = Nothing : Me.ClickAction = ""

    End Sub

    ''' <summary>
    ''' Records the drag anchor for a single left click; a double click does not start a drag.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Right Then Return
        ' The flat node list must exist before the press node is looked up.
        If IsNothing(Me.FullNodes) Then MakeFullNodeTree()

        Me.ClickAction = ""

        If Me.MSTreeCtrlDown = False And e.Button = Windows.Forms.MouseButtons.Left Then Me.SelectedNodes = Nothing
        'If the Selected Node does not have the control key depressed and left mouse click then
        'the original selection is cleared.

        If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
            Me.LastWindow2X = Me.Window2X : Me.LastWindow2Y = Me.Window2Y
            Me.Window1X = e.X : Me.Window1Y = e.Y
            ' ButtonDown is set before the lookup, so a press on empty space still starts a drag,
            ' with FirstNodeSelectedIndex -1.
            Me.ButtonDown = True
            Me.FirstNodeSelected = Me.GetNodeAt(e.X, e.Y)

            If IsNothing(Me.FirstNodeSelected) Then
                Me.FirstNodeSelectedIndex = -1
            Else
                Me.FirstNodeSelectedIndex = BinarySearch(Me.FirstNodeSelected.FullPath, FullNodesSorted)
            End If
            If Me.FirstNodeSelectedIndex = -1 Then
                Exit Sub
            Else
                Me.FirstNodeSelectedIndex = Me.FullNodesIndexes(Me.FirstNodeSelectedIndex)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Ctrl and Shift are kept in fields because the mouse and arrow handlers read these flags
    ''' rather than the live keyboard state.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode = Keys.ControlKey Then
            Me.MSTreeCtrlDown = True
        ElseIf e.KeyCode = Keys.ShiftKey Then
            Me.MSTreeShiftDown = True
        Else
            'Do nothing
        End If
    End Sub

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)

        'Here we capture the keystrokes so that when the CtrlKey or
        'ShiftKey is being held down we redo the selection markings
        'which are normally handled by the mouse.
        '**********************************************************

        If e.KeyCode = Keys.ControlKey Then
            Me.MSTreeCtrlDown = False
        ElseIf e.KeyCode = Keys.ShiftKey Then
            Me.MSTreeShiftDown = False
        Else
        End If

        ' Arrow keys act on key release. Up moves FirstNodeSelected and Down moves
        ' LastNodeSelected, so with Ctrl or Shift the selection grows at both ends. These paths
        ' need SelectedNodes to exist already.
        If e.KeyCode = Keys.Up Then
            If IsNothing(Me.FirstNodeSelected) Then Exit Sub
            If Me.MSTreeShiftDown Or Me.MSTreeCtrlDown Then

                If IsNothing(Me.FirstNodeSelected.PrevVisibleNode) Then Exit Sub
                Me.FirstNodeSelected = Me.FirstNodeSelected.PrevVisibleNode
                Me.FirstNodeSelected.BackColor = SystemColors.Highlight : Me.FirstNodeSelected.ForeColor = SystemColors.HighlightText

                Me.SelectedNode = Me.FirstNodeSelected
                ReDim Preserve Me.SelectedNodes(Me.SelectedNodes.GetUpperBound(0) + 1)
                Me.SelectedNodes(Me.SelectedNodes.GetUpperBound(0)) = Me.FirstNodeSelected
                Me.Refresh()

            Else
                If IsNothing(Me.FirstNodeSelected.PrevVisibleNode) Then Exit Sub
                Me.FirstNodeSelected.BackColor = Color.White : Me.FirstNodeSelected.ForeColor = SystemColors.ControlText
                Me.FirstNodeSelected = Me.FirstNodeSelected.PrevVisibleNode
                Me.FirstNodeSelected.BackColor = SystemColors.Highlight : Me.FirstNodeSelected.ForeColor = SystemColors.HighlightText

                Me.SelectedNode = Me.FirstNodeSelected
                ReDim Me.SelectedNodes(0) : Me.SelectedNodes(0) = Me.FirstNodeSelected
                Me.Refresh()

            End If

        ElseIf e.KeyCode = Keys.Down Then
            If IsNothing(Me.FirstNodeSelected) Then Exit Sub
            If Me.MSTreeShiftDown Or Me.MSTreeCtrlDown Then

                If IsNothing(Me.LastNodeSelected.NextVisibleNode) Then Exit Sub
                Me.LastNodeSelected = Me.LastNodeSelected.NextVisibleNode
                Me.LastNodeSelected.BackColor = SystemColors.Highlight : Me.LastNodeSelected.ForeColor = SystemColors.HighlightText

                Me.SelectedNode = Me.LastNodeSelected
                ReDim Preserve Me.SelectedNodes(Me.SelectedNodes.GetUpperBound(0) + 1)
                Me.SelectedNodes(Me.SelectedNodes.GetUpperBound(0)) = Me.LastNodeSelected
                Me.Refresh()

            Else

                If IsNothing(Me.FirstNodeSelected.NextVisibleNode) Then Exit Sub
                Me.FirstNodeSelected.BackColor = Color.White : Me.FirstNodeSelected.ForeColor = SystemColors.ControlText
                Me.FirstNodeSelected = Me.FirstNodeSelected.NextVisibleNode
                Me.FirstNodeSelected.BackColor = SystemColors.Highlight : Me.FirstNodeSelected.ForeColor = SystemColors.HighlightText
                ReDim Me.SelectedNodes(0) : Me.SelectedNodes(0) = Me.FirstNodeSelected

                Me.SelectedNode = Nothing
                Me.Refresh()

            End If

            'Change for selecting via arrowkeys in the Edit Dialogs 3/15/04
        ElseIf e.KeyCode = Keys.Left Then
            ' Left and Right drop the whole selection and the anchor.
            FirstNodeSelected = Nothing
            SelectedNode = Nothing
            SelectedNodes = Nothing

        ElseIf e.KeyCode = Keys.Right Then
            FirstNodeSelected = Nothing
            SelectedNode = Nothing
            SelectedNodes = Nothing

        Else
            ' Only keys other than the four arrows reach the base handler, so KeyUp is not raised
            ' for the arrow keys.
            MyBase.OnKeyUp(e)
        End If

    End Sub

    ''' <summary>
    ''' The base OnLayout is not called, so the Layout event is not raised for this control.
    ''' </summary>
    Protected Overrides Sub OnLayout(ByVal levent As System.Windows.Forms.LayoutEventArgs)

    End Sub

    ''' <summary>
    ''' Flattens the tree depth-first with each parent before its children, which is top-to-bottom
    ''' screen order when every node is expanded; the index ranges in the mouse handlers rely on
    ''' that order. TreeNodeIndex is shared ByRef across all recursive calls as the next free slot.
    ''' </summary>
    Public Sub MakeFullNodeTree(Optional ByVal CurNode As TreeNode = Nothing, Optional ByRef TreeNodeIndex As Integer = 0) '3/15/2005 added CurNode parameter

        'Below routine fills a 1-D array with all nodes in the order in which they occur held hierarchally in a non-flat TreeView control.
        Dim i As Integer, HoldNodes As Boolean '7/23/13 Added optional parameters to be held from recursive calls to routine
        HoldNodes = False
        If IsNothing(CurNode) Then
            ReDim Me.FullNodes(Me.Nodes.Count - 1) : HoldNodes = True
        Else
            ' Each recursive call grows the array by the node's child count. For roots A (with
            ' children A1 and A2) and B, the size is 2 at the top and 4 after A's call, giving A,
            ' A1, A2, B.
            ReDim Preserve Me.FullNodes(Me.FullNodes.GetUpperBound(0) + CurNode.Nodes.Count)  ' 7/23/13 FullNodes not flat at first level
        End If

        If IsNothing(CurNode) Then  '7/23/13 Loops added to start with FullNodes not at top level
            For i = 0 To Me.Nodes.Count - 1
                Me.FullNodes(TreeNodeIndex) = Me.Nodes(i) : TreeNodeIndex += 1
                If Me.Nodes(i).Nodes.Count > 0 Then
                    MakeFullNodeTree(Me.Nodes(i), TreeNodeIndex)
                End If
            Next i
        Else                        '7/23/13  Add nodes for subsequent recursive calls
            For i = 0 To CurNode.Nodes.Count - 1
                Me.FullNodes(TreeNodeIndex) = CurNode.Nodes(i) : TreeNodeIndex += 1
                If CurNode.Nodes(i).Nodes.Count > 0 Then
                    MakeFullNodeTree(CurNode.Nodes(i), TreeNodeIndex)
                End If
            Next
        End If


        ' Only the top-level call builds the sorted copy. FullNodes is rebuilt only when it is
        ' Nothing, so after the nodes change it must be reset, or this method called again, or
        ' lookups miss the new nodes. Two nodes with the same FullPath cannot be told apart by the
        ' lookup.
        If HoldNodes = True And FullNodes.GetUpperBound(0) >= 0 Then       'FullNodes array is complete, so get sorted version for easier search
            ReDim Me.FullNodesIndexes(Me.FullNodes.GetUpperBound(0)) : ReDim Me.FullNodesSorted(Me.FullNodes.GetUpperBound(0))
            For i = 0 To FullNodes.GetUpperBound(0)
                FullNodesIndexes(i) = i : FullNodesSorted(i) = FullNodes(i).FullPath
            Next
            QuickSort(FullNodesSorted, 0, FullNodes.GetUpperBound(0), True, CompareOptions.LongThenString, FullNodesIndexes, , , , , , "MSTreeView.MakeFullNodeTree")
        End If

    End Sub

    ''' <summary>
    ''' Repaints with the custom highlight. Every node is reset to white, each entry of
    ''' SelectedNodes is highlighted, and the first non-empty entry becomes SelectedNode, replacing
    ''' any SelectedNode set before the call.
    ''' </summary>
    Public Overrides Sub Refresh()
        On Error GoTo ErrorTrap
ErrorTrap:
        If Err.Number <> 0 Then Exit Sub

        Me.SelectedNode = Nothing
        If IsNothing(Me.FullNodes) Then
            'Often error occurs here if old tree is being redrawn because a data point was added
            'that is out of range of current tree.  This avoids that error and signals that the 
            'event tree redraw should be called again because the first redraw was with old scale settings.
            coverGlobals.StillInTempTreeSelect = False
            Exit Sub
        End If

        'If Tree structure is ever modified this routine will need to be updated.
        Dim i As Integer
        For i = 0 To Me.FullNodes.GetUpperBound(0)
            Me.FullNodes(i).ForeColor = SystemColors.ControlText : Me.FullNodes(i).BackColor = Drawing.Color.White
        Next
        If Not IsNothing(Me.SelectedNodes) Then
            For i = 0 To Me.SelectedNodes.GetUpperBound(0)
                If Not IsNothing(SelectedNodes(i)) Then
                    If IsNothing(Me.SelectedNode) Then Me.SelectedNode = Me.SelectedNodes(i)
                    If Not IsNothing(Me.SelectedNodes) Then
                        Me.SelectedNodes(i).ForeColor = SystemColors.HighlightText : Me.SelectedNodes(i).BackColor = SystemColors.Highlight
                    End If

                End If
            Next
        End If

        MyBase.Refresh()

    End Sub
    'Replacing with sortarray array error catching of calling routine
    ' same as in 2D version, this version returns the sorted array and index
    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, _
                            ByRef SortAscending As Boolean, ByRef CompareMethod As CompareOptions, Optional ByVal CallingFunction As String = "Unknown")
        On Error GoTo ErrorTrap

        Dim sngLow As Integer
        Dim sngHigh As Integer
        Dim strTempswap As String
        Dim strDivider As String

        'Split-half sort for small sort groups
        Dim strlow As String
        Dim strHigh As String
        Dim lngLow As Byte
        Dim lngHigh As Byte
        Dim sglow As Byte, sgHigh As Byte
        Dim i As Integer

        ' Sorts SortArray(First..Last) in place around a middle pivot and recurses on both sides.
        ' A single element or an empty array returns at once.
        If First = Last Then Exit Sub
        If SortArray.Length < 1 Then Exit Sub

        'Split-half sort for small sort groups
        If First = SortArray.GetLowerBound(0) And Last < First - 7 Then
            lngLow = First : lngHigh = Last
            Do While lngHigh - lngLow > 1
                strlow = SortArray(lngLow) : sglow = lngLow : strHigh = SortArray(lngHigh) : sgHigh = lngHigh
                For i = lngLow To lngHigh
                    If CompareValues(SortArray(i), strlow, "<", CompareOptions.LongThenString) Then strlow = SortArray(i) : sglow = i
                    If CompareValues(SortArray(i), strHigh, ">", CompareOptions.LongThenString) Then strHigh = SortArray(i) : sgHigh = i
                Next

                strTempswap = SortArray(lngLow) : SortArray(lngLow) = strlow : SortArray(sglow) = strTempswap : strTempswap = SortArray(lngHigh)
                If sgHigh <> sglow Then SortArray(lngHigh) = strHigh : SortArray(sgHigh) = strTempswap : lngLow = lngLow + 1 : lngHigh = lngHigh - 1
            Loop

            Exit Sub
        End If

        sngLow = First : sngHigh = Last
        ' (First + Last) / 2 is a Double that is rounded to even when used as an index: 0 and 3
        ' give 1.5, which picks index 2.
        strDivider = SortArray((First + Last) / 2)

        Do
            ' With SortAscending False both comparisons flip, which gives descending order.
            If SortAscending Then
                Do While CompareValues(SortArray(sngLow), strDivider, "<", CompareMethod) : sngLow = sngLow + 1 : Loop
                Do While CompareValues(SortArray(sngHigh), strDivider, ">", CompareMethod) : sngHigh = sngHigh - 1 : Loop
            Else
                Do While CompareValues(SortArray(sngLow), strDivider, ">", CompareMethod) : sngLow = sngLow + 1 : Loop
                Do While CompareValues(SortArray(sngHigh), strDivider, "<", CompareMethod) : sngHigh = sngHigh - 1 : Loop
            End If

            If sngLow <= sngHigh Then
                ' Swap the items
                strTempswap = SortArray(sngLow)
                SortArray(sngLow) = SortArray(sngHigh)
                SortArray(sngHigh) = strTempswap
                ' Move the cursors to avoid a trap
                sngLow = sngLow + 1 : sngHigh = sngHigh - 1
            End If
        Loop Until sngLow > sngHigh
        ' Recurse if there is data to sort
        If First < sngHigh Then Call QuickSort(SortArray, First, sngHigh, SortAscending, CompareMethod, CallingFunction)
        If sngLow < Last Then Call QuickSort(SortArray, sngLow, Last, SortAscending, CompareMethod, CallingFunction)
        Exit Sub
' An error shows a message box and leaves the array partly sorted.
ErrorTrap:
        MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & _
            "at line number " & Err.Erl & vbCrLf & "Please contact Example Engineering at support@engineering.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
    End Sub

    '2 array parameter version of above. This sort sorts SortArray and returns
    ' the the second (index) array populated with corresponding items
    'To use this as a straight sort, input the second array (ReturnArray) with values to left it to repopulate 0->SortArray.GetUpperBound()
    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, _
                             ByVal SortAscending As Boolean, ByVal CompareMethod As CompareOptions, _
                             ByRef SecondArray() As String, Optional ByRef ThirdArray() As String = Nothing, _
                            Optional ByRef FourthArray() As String = Nothing, Optional ByRef FifthArray() As String = Nothing, _
                            Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, _
                            Optional ByVal CallingFunction As String = "Unknown")
        On Error GoTo ErrorTrap
        Dim sngLow As Integer, HasSecond As Boolean, HasThird As Boolean, HasFourth As Boolean, HasFifth As Boolean
        Dim sngHigh As Integer
        Dim strTempswap As String
        Dim strDivider As String


        ' Up to four parallel String arrays are swapped with SortArray so rows stay aligned. Each
        ' array passed must cover the same index range.
        If First = Last Then Exit Sub
        If SortArray.Length < 1 Then Exit Sub

        If Not IsNothing(SecondArray) Then HasSecond = True
        If Not IsNothing(ThirdArray) Then HasThird = True
        If Not IsNothing(FourthArray) Then HasFourth = True
        If Not IsNothing(FifthArray) Then HasFifth = True

        sngLow = First : sngHigh = Last

        ' With SortIndexFor2D other than -1 nothing is compared or swapped; the loop only moves
        ' both cursors inward.
        If SortIndexFor2D = -1 Then
            strDivider = SortArray((First + Last) / 2)
        Else ' do nothing
        End If

        Do
            If SortIndexFor2D = -1 Then
                If SortAscending Then
                    Do While CompareValues(SortArray(sngLow), strDivider, "<", CompareMethod) : sngLow = sngLow + 1 : Loop
                    Do While CompareValues(SortArray(sngHigh), strDivider, ">", CompareMethod) : sngHigh = sngHigh - 1 : Loop
                Else
                    Do While CompareValues(SortArray(sngLow), strDivider, ">", CompareMethod) : sngLow = sngLow + 1 : Loop
                    Do While CompareValues(SortArray(sngHigh), strDivider, "<", CompareMethod) : sngHigh = sngHigh - 1 : Loop
                End If
            Else ' do nothing
            End If

            If sngLow <= sngHigh Then
                If SortIndexFor2D = -1 Then
                    ' Swap the items
                    strTempswap = SortArray(sngLow) : SortArray(sngLow) = SortArray(sngHigh) : SortArray(sngHigh) = strTempswap
                    If HasSecond = True Then strTempswap = SecondArray(sngLow) : SecondArray(sngLow) = SecondArray(sngHigh) : SecondArray(sngHigh) = strTempswap
                    If HasThird = True Then strTempswap = ThirdArray(sngLow) : ThirdArray(sngLow) = ThirdArray(sngHigh) : ThirdArray(sngHigh) = strTempswap
                    If HasFourth = True Then strTempswap = FourthArray(sngLow) : FourthArray(sngLow) = FourthArray(sngHigh) : FourthArray(sngHigh) = strTempswap
                    If HasFifth = True Then strTempswap = FifthArray(sngLow) : FifthArray(sngLow) = FifthArray(sngHigh) : FifthArray(sngHigh) = strTempswap
                Else ' do nothing
                End If
                ' Move the cursors to avoid a trap
                sngLow = sngLow + 1 : sngHigh = sngHigh - 1
            End If
        Loop Until sngLow > sngHigh
        ' Recurse if there is data to sort
        If First < sngHigh Then Call QuickSort(SortArray, First, sngHigh, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        If sngLow < Last Then Call QuickSort(SortArray, sngLow, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        Exit Sub
ErrorTrap:
        MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & _
            "at line number " & Err.Erl & vbCrLf & "Please contact Example Engineering at support@engineering.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))
    End Sub

    'Version of above routine which handles additional arrays of variant instead of string
    Public Sub QuickSort(ByRef SortArray() As String, ByVal First As Integer, ByVal Last As Integer, _
                             ByRef SortAscending As Boolean, ByRef CompareMethod As CompareOptions, _
                             ByRef SecondArray() As Integer, Optional ByRef ThirdArray As Object = Nothing, _
                            Optional ByRef FourthArray As Object = Nothing, Optional ByRef FifthArray As Object = Nothing, _
                            Optional ByRef SortIndexFor2D As Short = -1, Optional ByRef KeepIndexesTogether As Boolean = False, _
                            Optional ByVal CallingFunction As String = "Unknown") '3/16/05 added optional ByVal CallingFunction
        ' SecondArray is swapped alongside SortArray. Filling it with 0, 1, 2 ... before the call
        ' leaves SecondArray(k) holding the original position of the string now at k.
        ' FullNodesIndexes and SelectedNodesIndexes depend on this.
        On Error GoTo ErrorTrap
        Dim sngLow As Integer, HasSecond As Boolean, HasThird As Boolean, HasFourth As Boolean, HasFifth As Boolean
        Dim sngHigh As Integer
        Dim strTempswap As String
        Dim strDivider As String

        If First = Last Then Exit Sub
        If SortArray.Length < 1 Then Exit Sub

        If Not IsNothing(SecondArray) Then HasSecond = True
        If Not IsNothing(ThirdArray) Then HasThird = True
        If Not IsNothing(FourthArray) Then HasFourth = True
        If Not IsNothing(FifthArray) Then HasFifth = True

        sngLow = First : sngHigh = Last

        If SortIndexFor2D = -1 Then
            strDivider = SortArray((First + Last) / 2)
        Else ' do nothing
        End If
        Do
            If SortIndexFor2D = -1 Then
                If SortAscending Then
                    Do While CompareValues(SortArray(sngLow), strDivider, "<", CompareMethod) : sngLow = sngLow + 1 : Loop
                    Do While CompareValues(SortArray(sngHigh), strDivider, ">", CompareMethod) : sngHigh = sngHigh - 1 : Loop
                Else
                    Do While CompareValues(SortArray(sngLow), strDivider, ">", CompareMethod) : sngLow = sngLow + 1 : Loop
                    Do While CompareValues(SortArray(sngHigh), strDivider, "<", CompareMethod) : sngHigh = sngHigh - 1 : Loop
                End If
            Else
            End If

            If sngLow <= sngHigh Then
                If SortIndexFor2D = -1 Then
                    ' Swap the items
                    strTempswap = SortArray(sngLow) : SortArray(sngLow) = SortArray(sngHigh) : SortArray(sngHigh) = strTempswap
                    If HasSecond = True Then strTempswap = SecondArray(sngLow) : SecondArray(sngLow) = SecondArray(sngHigh) : SecondArray(sngHigh) = strTempswap
                    If HasThird = True Then strTempswap = ThirdArray(sngLow) : ThirdArray(sngLow) = ThirdArray(sngHigh) : ThirdArray(sngHigh) = strTempswap
                    If HasFourth = True Then strTempswap = FourthArray(sngLow) : FourthArray(sngLow) = FourthArray(sngHigh) : FourthArray(sngHigh) = strTempswap
                    If HasFifth = True Then strTempswap = FifthArray(sngLow) : FifthArray(sngLow) = FifthArray(sngHigh) : FifthArray(sngHigh) = strTempswap
                Else
                End If

                ' Move the cursors to avoid a trap
                sngLow = sngLow + 1 : sngHigh = sngHigh - 1
            End If
        Loop Until sngLow > sngHigh
        ' Recurse if there is data to sort
        If First < sngHigh Then Call QuickSort(SortArray, First, sngHigh, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        If sngLow < Last Then Call QuickSort(SortArray, sngLow, Last, SortAscending, CompareMethod, SecondArray, ThirdArray, FourthArray, FifthArray, SortIndexFor2D, KeepIndexesTogether, CallingFunction)
        Exit Sub
ErrorTrap:
        MsgBox("Error in QuickSort" & vbCrLf & Err.Description & vbCrLf & _
            "at line number " & Err.Erl & vbCrLf & "Please contact Example Engineering at support@engineering.example" & IIf(CallingFunction <> "Unknown", vbCrLf & "Called from " & CallingFunction, ""))

    End Sub

    Public Function CompareValues(ByVal Value1 As String, ByVal Value2 As String, ByRef CompareType As String, ByRef CompareMethod As CompareOptions) As Boolean
        '***************************************************************************************************
        '03/17/2011 It was returning the wrong value to TARP.
        '01/20/2011 Changed error trap to handle strings with ambersand symbol in them.
        '03/16/2006 Changed the method of carring out the numeric analysis
        'Change March 15, 2006 CompareValues() gave incorrect results when
        'Value1 and Value are identical and CompareType not equals, for example "<" or ">"
        Dim Seps() As Integer, Value1Array As Object, Value2Array As Object
        Dim fctCtr As Integer, MaxEntries As Integer, fctLocArr() As Integer
        Dim fctLoc As Integer, fctCtr2 As Integer
        Dim jj As Integer, lngCompare As Integer, IsInt1 As Double, IsInt2 As Double
        Dim NoEntries As Integer
        Dim ArrayValue1 As Object, ArrayValue2 As Object

        ' Equal strings return before any parsing. Only =, >=, <= and their letter forms give
        ' True.
        If Value1 = Value2 Then    '12/29/2014 don't even bother to compare if strings are equal
            If CompareType = "=" Or CompareType = ">=" Or CompareType = "<=" Or _
                CompareType = "EQ" Or CompareType = "GE" Or CompareType = "LE" Then
                Return True
            Else
                Return False
            End If
        End If

        On Error GoTo errorHandler

        'The error trap below solves an error case for the following date number comparision.
        'Need to compare "7.17.30.0" and "2.5.17.30". These strings range in size.

        If Not IsNothing(Value1) Then Value1 = Value1.Replace(")", "").Replace("(", "")
        If Not IsNothing(Value2) Then Value2 = Value2.Replace(")", "").Replace("(", "")
        '02/06/2006 Added above

        If IsNumericPlus(Value1) And IsNumericPlus(Value2) And CompareMethod = CompareOptions.Values Then
            CompareValues = False
            ' Values mode compares as Single, so numbers that differ past about seven significant
            ' digits compare equal. 16777217 and 16777216 both become 16777216.
            If (CompareType = ">=" Or CompareType = "GE") And CSng(Value1) >= CSng(Value2) Then
                CompareValues = True
            ElseIf (CompareType = ">" Or CompareType = "GT") And CSng(Value1) > CSng(Value2) Then
                CompareValues = True
            ElseIf (CompareType = "<=" Or CompareType = "LE") And CSng(Value1) <= CSng(Value2) Then
                CompareValues = True
            ElseIf (CompareType = "<" Or CompareType = "LT") And CSng(Value1) < CSng(Value2) Then
                CompareValues = True
            ElseIf (CompareType = "=" Or CompareType = "EQ") And CSng(Value1) = CSng(Value2) Then
                CompareValues = True
            ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And CSng(Value1) <> CSng(Value2) Then
                CompareValues = True
            End If

        ElseIf IsNumericPlus(Value1) And IsNumericPlus(Value2) And CompareMethod = CompareOptions.LongThenString Or CompareMethod = CompareOptions.StringLength Then
            ' string length option is used for numbers with fixed point representation (e.g. 0.12345678) and is faster than integer option
            If CompareMethod = CompareOptions.StringLength Then IsInt1 = Len(Value1) : IsInt2 = Len(Value2) Else IsInt1 = CDbl(Value1) : IsInt2 = CDbl(Value2)
            CompareValues = False
            If (CompareType = ">=" Or CompareType = "GE") And IsInt1 >= IsInt2 Then
                CompareValues = True
            ElseIf (CompareType = ">" Or CompareType = "GT") And IsInt1 > IsInt2 Then
                CompareValues = True
            ElseIf (CompareType = "<=" Or CompareType = "LE") And IsInt1 <= IsInt2 Then
                CompareValues = True
            ElseIf (CompareType = "<" Or CompareType = "LT") And IsInt1 < IsInt2 Then
                CompareValues = True
            ElseIf (CompareType = "=" Or CompareType = "EQ") And IsInt1 = IsInt2 Then
                CompareValues = True
            ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And IsInt1 <> IsInt2 Then
                Return True
            End If

        Else
            If CompareMethod = CompareOptions.LongThenString Then 'Use this when value1 and Value2 have different string length

                Dim Array11 As String, Array21 As String
                Dim PeriodCount1 As Integer = 0, PeriodCount2 As Integer = 0
                If IsNothing(Value1) Or IsNothing(Value2) Then
                    lngCompare = StrComp(Value2, Value1) '03/17/2011 Added statement to return No match if one value is nothing.
                ElseIf Value2.IndexOf(".") <> -1 And Value1.IndexOf(".") <> -1 Then
                    Array11 = Value1.Substring(0, InStrRev(Value1, ".") - 1)
                    Array21 = Value2.Substring(0, InStrRev(Value2, ".") - 1)
                    If Array11.ToUpper = Array21.ToUpper Then
                        If IsNumericPlus(Value1.Substring(InStrRev(Value1, "."))) AndAlso IsNumericPlus(Value2.Substring(InStrRev(Value2, "."))) AndAlso _
                            (Common.IsInteger(PeriodCount1 = CDbl(Value1.Substring(InStrRev(Value1, ".")))) And _
                            Common.IsInteger(PeriodCount1 = CDbl(Value2.Substring(InStrRev(Value1, "."))))) Then
                            If Value1.IndexOf(".") <> Value1.Length - 1 Then    '02/22/2006 Added this line of code
                                PeriodCount1 = CInt(Value1.Substring(InStrRev(Value1, ".")))
                            End If
                            If Value2.IndexOf(".") <> Value2.Length - 1 Then    '02/22/2006 Added this line of code
                                PeriodCount2 = CInt(Value2.Substring(InStrRev(Value2, ".")))
                            End If
                            CompareValues = False

                            If (CompareType = ">=" Or CompareType = "GE") And PeriodCount1 >= PeriodCount2 Then
                                CompareValues = True
                            ElseIf (CompareType = ">" Or CompareType = "GT") And PeriodCount1 > PeriodCount2 Then
                                CompareValues = True
                            ElseIf (CompareType = "<=" Or CompareType = "LE") And PeriodCount1 <= PeriodCount2 Then
                                CompareValues = True
                            ElseIf (CompareType = "<" Or CompareType = "LT") And PeriodCount1 < PeriodCount2 Then
                                CompareValues = True
                            ElseIf (CompareType = "=" Or CompareType = "EQ") And PeriodCount1 = PeriodCount2 Then
                                CompareValues = True
                            ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And PeriodCount1 <> PeriodCount2 Then
                                CompareValues = True
                            End If
                        Else
                            lngCompare = StrComp(Value2, Value1)
                        End If
                    Else
                        lngCompare = StrComp(Value2, Value1)
                    End If
                Else '03/21/2011 no match if the value and the comparison string do not have the "." dilimiter
                    lngCompare = StrComp(Value2, Value1)
                End If

                ' StrComp is called with Value2 first, so lngCompare is 1 when Value1 sorts before
                ' Value2. "A" against "B" gives 1, which makes "<" True. This text comparison
                ' applies only while both period counts are still 0.
                If PeriodCount1 = 0 And PeriodCount2 = 0 Then
                    CompareValues = False
                    If (CompareType = ">=" Or CompareType = "GE") And lngCompare <= 0 Then
                        CompareValues = True
                    ElseIf (CompareType = ">" Or CompareType = "GT") And lngCompare = -1 Then
                        CompareValues = True
                    ElseIf (CompareType = "<=" Or CompareType = "LE") And lngCompare >= 0 Then
                        CompareValues = True
                    ElseIf (CompareType = "<" Or CompareType = "LT") And lngCompare = 1 Then
                        CompareValues = True
                    ElseIf (CompareType = "=" Or CompareType = "EQ") And lngCompare = 0 Then
                        CompareValues = True
                    ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And lngCompare <> 0 Then
                        CompareValues = True
                    End If
                End If


                '*********************************************************
            ElseIf CompareMethod = CompareOptions.CommaSeparatedHeirarchy Then
                ' Entries are compared in order and the first unequal pair decides. NoEntries is
                ' the smaller of the two counts.
                Value1Array = ParseString(Value1, ",", fctCtr) : Value2Array = ParseString(Value2, ",", fctCtr2) : NoEntries = IIf(fctCtr > fctCtr2, fctCtr2, fctCtr) '01/20/2011 fctCtr2 to fctCtr
                For jj = 1 To NoEntries
                    IsInt1 = CType(Value1Array(jj - 1), Double) : IsInt2 = CType(Value2Array(jj - 1), Double)

                    If IsInt1 = IsInt2 Then
                        CompareValues = False
                    Else
                        CompareValues = False

                        If (CompareType = ">=" Or CompareType = "GE") And IsInt1 >= IsInt2 Then
                            CompareValues = True
                        ElseIf (CompareType = ">" Or CompareType = "GT") And IsInt1 > IsInt2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<=" Or CompareType = "LE") And IsInt1 <= IsInt2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<" Or CompareType = "LT") And IsInt1 < IsInt2 Then
                            CompareValues = True
                        ElseIf (CompareType = "=" Or CompareType = "EQ") And IsInt1 = IsInt2 Then
                            CompareValues = True
                        ElseIf (CompareType = "<>" Or CompareType = "NE" Or CompareType = "!=") And IsInt1 <> IsInt2 Then
                            CompareValues = True
                        End If

                        Exit Function
                    End If

                Next
                ' When all shared entries match, operators without "<" give True if Value1 has no
                ' more entries than Value2. Operators containing "<", including "<>", give the
                ' opposite.
                CompareValues = IIf(fctCtr > fctCtr2, False, True) '01/20/2011 fctCtr2 to fctCtr
                If CompareType Like "*<*" Then
                    Return Not CompareValues
                End If

            ElseIf CompareMethod = CompareOptions.NodePair Then
                ' NodePair values are split on ";" and compared by their second part when the
                ' first parts match, so both values then need at least two parts.
                Value1Array = ParseString(Value1, ";", fctCtr) : Value2Array = ParseString(Value2, ";", fctCtr2)
                If Value1Array(0) = Value2Array(0) Then
                    Value1 = Value1Array(1) : Value2 = Value2Array(1)
                Else
                    Value1 = Value1Array(0) : Value2 = Value2Array(0)
                End If
                Return CompareValues(Value1, Value2, CompareType, CompareOptions.LongThenString)
            End If

        End If


        Exit Function
' On error a message box is shown and False is returned.
errorHandler:
        MsgBox("Error in CompareValues (String)" & vbCrLf & Value1 & vbCrLf & Value2)
    End Function

    ''' <summary>
    ''' Searches an array sorted ascending with the same CompareMethod and returns the index of an
    ''' exact match, or -1. Index 0 is tested first and returns 0 on a match. The probe then starts
    ''' at half the smallest power of two above the upper bound and moves by halving steps.
    ''' </summary>
    Public Function BinarySearch(ByRef TestValue As String, ByRef LookupedArray() As String, Optional ByVal CompareMethod As CompareOptions = CompareOptions.LongThenString, Optional ByRef LookupIndexFor2D As Short = -1, Optional ByRef MaxSearchIndex As Integer = Nothing, Optional ByRef ReturnLocation As Integer = -1) As Integer
        'Return -1 is entry not found
        'If return is positive, then location of entry in the array is returned
        'If Return is Zero, then item (string) is at bottom of bottom of list (Value in array (with index of zero) > test value
        'Change March 15, 2006 CompareValues() gave incorrect results when
        'Value1 and Value are identical and CompareType not equals for example "<" or ">"
        'Addition 3/10/06
        'Here is a binary search if the value exact value is not found.  Good for locating
        'where string would be inserted one replaced in an array of this type.
        'The returned location should be rounded down.  If return is zero then it could
        'be below the index 0 of the array, depending upon the comparision methos used.
        'Needed this for moving grid nodes when setting is changed with editing of setting
        'name.
        On Error GoTo ErrorTrap
        Dim sngLow As Integer, sngHigh As Integer, sngPartition As Integer, i As Integer
        Dim IsFound As Boolean

        '**********************************************************************
        'Binary Search Function

        If MaxSearchIndex <> Nothing Then
            sngHigh = MaxSearchIndex
        Else
            sngHigh = UBound(LookupedArray)
        End If

        i = 1 'Calculate binary search step size
        ' Worked example: an upper bound of 10 doubles i through 1, 2, 4 and 8 to 16, so the first
        ' probe is index 8 and the first step is 4.
        Do While sngHigh >= i : i = i * 2 : Loop
        If MaxSearchIndex <> Nothing Then
            sngHigh = MaxSearchIndex
        Else
            sngHigh = UBound(LookupedArray)
        End If

        sngPartition = i / 2 : sngLow = i / 2 'i / 2 = partition length for 1st loop

        If LookupIndexFor2D = -1 Then   'Change for sorting 2D arrays
            If LookupedArray(0) = TestValue Then sngLow = 0 : IsFound = True : Return 0
        Else
        End If

        Do 'Search will find value or return to closest value equal to or above
            'closest value equal to or below
            If LookupIndexFor2D = -1 Then   'Change for sorting 2D arrays
                ' A probe above sngHigh steps down without comparing, since the power-of-two steps
                ' can overshoot the last index.
                If sngLow > sngHigh Then sngLow = sngLow - sngPartition / 2 : sngPartition = sngPartition / 2 : GoTo FirstLevelIf
                If CompareValues(LookupedArray(sngLow), TestValue, "<", CompareMethod) Then sngLow = sngLow + sngPartition / 2 : sngPartition = sngPartition / 2 : GoTo FirstLevelIf
                If CompareValues(LookupedArray(sngLow), TestValue, ">", CompareMethod) Then sngLow = sngLow - sngPartition / 2 : sngPartition = sngPartition / 2 : GoTo FirstLevelIf
                If CompareValues(LookupedArray(sngLow), TestValue, "=", CompareMethod) Then Return sngLow
                sngLow = sngHigh / 2 : sngPartition = sngHigh / 2 'Recovery if error
            Else
            End If

FirstLevelIf:
            ' sngPartition is an Integer, so the search ends once the step has halved down to 0.
            ' Every search that reaches this point returns -1, because IsFound is set only by the
            ' index-0 shortcut, which returns at once.
            If sngPartition <= 0.25 Then
                ' ReturnLocation is written only when it comes in as 0, which is Nothing for an
                ' Integer. With its default of -1 the caller's variable is left unchanged.
                If ReturnLocation = Nothing Then
                    ReturnLocation = sngLow
                Else
                    'Works also when ReturnLocation is nothing
                End If
                If Not IsFound Then Return -1
                Debugger.Break() : Return Nothing 'Error if item found but corresponding array location not found
            End If
        Loop
        '*******************************************************************************

        Exit Function
' A runtime error shows a message box and returns 0, the default Integer, which callers cannot
' tell from a hit at index 0.
ErrorTrap:
        MsgBox("Error in BinarySearch" & vbCrLf & Err.Description & vbCrLf & _
            "at line number " & Err.Erl & vbCrLf & "Please contact Example Engineering at support@engineering.example")
    End Function

    '*****************************************************************************************************
    'Description: This function will parse a string and return an array. The string will be
    'parsed using a mix of valid characters that will make up the string and will include the following
    'separators; byte, integer, long, string. If no parsing needs to be done use the SPLIT function.
    'The parse is based on a mixture of any of the following data types: Byte, Integer, Long, or String.
    'Addition 8/2003 added TrimValues as an optional parameter.  Prior to this fix, parse results
    'were always left and right trimmed.  But this trimming prevented text from being taken from the
    'string after it was parsed, and re-assembled.  Trimming was inserted to protect code that used parse.
    '02/10/2009 Changed split with string deliminate to traverse the array and trim the values when true, instead of having split do the trimming.
    '******************************************************************************************************
    Public Function ParseString(ByRef InputStr As String, _
                                ByVal Separator As Object, _
                                ByRef NoEntries As Integer, _
                                Optional ByRef TrimValues As Boolean = True) As String()   'AS was Optional previously

        Dim tempstr As String, ResultStr() As String, Delimiter As String
        Dim fctLocStr As Integer, ResultAry() As Integer, i As Integer, x As Integer

        'Determine if the delimeter is Byte, Integer, or long type.
        'If so then parse the string using field lengths as specified
        'in the Separator array.

        If Not IsArray(Separator) Then
            ' TypeName gives "Byte", "Integer" or "Long" here. A Short width is not among them and
            ' ends in the illegal-delimiter branch. A width of 0 divides by zero.
            If TypeName(Separator) = "Byte" Or TypeName(Separator) = "Integer" Or TypeName(Separator) = "Long" Then
                ' Fixed-width split: 10 characters at width 4 give 10 \ 4 + 1 = 3 fields, covering
                ' characters 1-4, 5-8 and 9-10.
                fctLocStr = CType(Separator, Short) : NoEntries = Len(InputStr) \ fctLocStr + CInt(IIf(Len(InputStr) Mod fctLocStr <> 0, 1, 0))
                ReDim ResultStr(0 To NoEntries - 1)
                For i = 0 To NoEntries - 1
                    ResultStr(i) = Mid(InputStr, i * fctLocStr + 1, fctLocStr)
                    If TrimValues = True Then ResultStr(i) = Trim(ResultStr(i))
                Next

                'If the Delimeter is of type string then place Separator in varaiable called Delimeter
            ElseIf TypeName(Separator) = "String" Then

                ResultStr = Split(InputStr, Separator.ToString)

                NoEntries = UBound(ResultStr) + 1
                If TrimValues = True Then
                    For i = 0 To NoEntries - 1
                        ResultStr(i) = Trim(ResultStr(i))
                    Next
                End If

            Else
                'If the Delimeter is of some type different than that listed
                'then blow out of here and return a nothing array because
                'we will not be able to parse the string.
                MsgBox("Illegal delimiter type entered")
                NoEntries = -1
                Return Nothing
            End If

            ' If the second array was passed then determine what type of  it
        Else
            'Test for Byte, Integer, Long in the separator array uses Arry(0)
            'so the following else only tests the first element of array
            'If the the element in the separator array is of type Byte,
            'Integer, or long then define ResultStr as array of strings. 
            If TypeName(Separator(0)) = "Byte" Or TypeName(Separator(0)) = "Integer" Or TypeName(Separator(0)) = "Long" Then
                'Use NoEntries to set the array bounds of the ResultsStr array.

                NoEntries = UBound(Separator) + 1

                ReDim ResultStr(0 To NoEntries - 1)
                fctLocStr = 1

                ' Fields follow one another: widths {2, 3} take characters 1-2 and then 3-5. These
                ' fields are not trimmed. A non-numeric width returns Nothing with NoEntries -1.
                For i = 0 To NoEntries - 1
                    If Not IsNumericPlus(Separator(i)) Then
                        MsgBox("Illegal value entered in Field Width Array")
                        NoEntries = -1 : Return Nothing
                    End If
                    ResultStr(i) = Mid(InputStr, fctLocStr, CType(Separator(i), Short))
                    fctLocStr = fctLocStr + Separator(i)
                Next
                Return ResultStr

                'If string type do the parse based on delimiters in array
            ElseIf TypeName(Separator(0)) = "String" Then
                ReDim ResultStr(0 To 20)
                fctLocStr = 1 : NoEntries = 0
                ' Each single character is matched against every entry, so an entry longer than
                ' one character never matches. NoEntries ends as the number of delimiters found,
                ' one less than the number of elements returned: "a,b" with {","} gives {"a", "b"}
                ' and NoEntries 1.
                For i = 1 To Len(InputStr)
                    Delimiter = Mid(InputStr, i, 1)
                    For x = 0 To UBound(Separator)
                        If TypeName(Separator(x)) = "String" Then
                            If Delimiter = Separator(x) Then
                                ResultStr(NoEntries) = Mid(InputStr, fctLocStr, i - fctLocStr)
                                If TrimValues = True Then ResultStr(NoEntries) = Trim(ResultStr(NoEntries))

                                fctLocStr = i + 1
                                NoEntries = NoEntries + 1
                                Exit For
                            ElseIf i = Len(InputStr) Then
                                ResultStr(NoEntries) = Mid(InputStr, fctLocStr, i - fctLocStr + 1)
                                If TrimValues = True Then ResultStr(NoEntries) = Trim(ResultStr(NoEntries))
                            End If
                            If NoEntries > UBound(ResultStr) Then
                                ' The buffer grows by 21 slots each time it fills.
                                ReDim Preserve ResultStr(0 To NoEntries + 20)
                            End If ' End If no entries
                        End If 'End Testing for type String in inner loop
                    Next 'Inner loop counter
                Next 'Outer loop counter

                'Set last dimension of results array
                ReDim Preserve ResultStr(0 To NoEntries)
                Return ResultStr

            End If ' End of test for type Long, type Integer, or type String
        End If 'End testing array for separator 1st element type

        ' An array separator whose first entry is neither a number type nor a String reaches here
        ' with ResultStr still Nothing and NoEntries unchanged.
        Return ResultStr
    End Function 'End Function

    'Change 02/19/2002 replace routine below so that it uses
    'new Visual Basic native function ReplaceString supporting arrayed Find and ReplaceWith strings
    '*****************************************************************************************************
    '07/06/2004 Remove ability to pass LookInStr by reference because it can be written over if the original is needed for something else.
    '*****************************************************************************************************
    Public Function ReplaceString(ByRef InputStr As String, ByVal Find As String, ByVal ReplaceWith As String) As String
        'LookInStr can be passed by reference so that original string is not affected.
        ' 07/06/2004 see comments above

        If Not IsArray(Find) Then
            ' A Find or ReplaceWith passed as Nothing has TypeName "Nothing", so a message is
            ' shown and Nothing is returned. Replace matches case-sensitively.
            If TypeName(Find) <> "String" Then MsgBox("Only string expressions are valid for the Find parameter") : Exit Function
        End If
        If Not IsArray(ReplaceWith) Then
            If TypeName(ReplaceWith) <> "String" Then MsgBox("Only string expressions are valid for the ReplaceWith parameter") : Exit Function
        End If
        ReplaceString = InputStr
        ReplaceString = Replace(ReplaceString, Find, ReplaceWith)
        Exit Function
    End Function

    '*****************************************************************************************************************
    ' Replace String. Note: 07/06/2004 see note above.
    ' 7/16/10 Changed UBound(Find) to UBound(ReplaceWith) in below If statement because ReplaceWith could easily
    ' have more entries in the expanded list of registers.  Fixes problem with 1000 register error.
    '*****************************************************************************************************************
    Public Function ReplaceString(ByRef InputStr As String, ByVal Find() As String, ByVal ReplaceWith() As String) As String
        'LookInStr can be passed by reference so that original string is not affected
        ' 07/06/2004 see comments at top of function
        Dim i As Integer
        If Not IsArray(Find) Then
            If TypeName(Find) <> "String" Then MsgBox("Only string expressions are valid for the Find parameter") : Exit Function
        End If
        If Not IsArray(ReplaceWith) Then
            If TypeName(ReplaceWith) <> "String" Then MsgBox("Only string expressions are valid for the ReplaceWith parameter") : Exit Function
        End If
        ' Arrays of different length show a message and return Nothing.
        If UBound(ReplaceWith) <> UBound(Find) Then MsgBox("The Find array and the ReplaceWith array must have the same dimensions") : Exit Function
        '07/06/20004 see comments at top of function
        ReplaceString = InputStr

        ' Pairs are applied in order, each on the output of the one before: Find {"a", "b"} with
        ' ReplaceWith {"b", "c"} turns "a" into "c".
        For i = 0 To UBound(Find)
            ReplaceString = Replace(ReplaceString, Find(i), ReplaceWith(i))
        Next i
        Exit Function
    End Function

    ''' <summary>
    ''' Replaces each occurrence of RegisterStr that sits between a pair of the delimiters below,
    ''' one per pass and matching case-insensitively, until a pass finds none. The delimiters
    ''' themselves are kept: "A+R1*B" with R1 set to "5" gives "A+5*B".
    ''' </summary>
    Public Function ReplaceRegister(ByVal Inputstr As String, ByVal RegisterStr As String, ByVal RegisterValue As String) As String
        'Note:
        'Evaluation of "," helps to retain order in which register strings are found if registers
        'are nested so that 1st RegisterStr sent is 1st one found.
        'Evaluation of "=" helps replace registers in listing such as Data_load statements

        Dim Delim1(9) As String, Delim2(9) As String, ExitNestLoop As Boolean, OldStr As String
        Dim Loc1 As Integer, Count As Integer, i As Integer, NewStr As String
        Dim DelimFoundLoc1(9) As Integer, DelimFoundLoc2(9) As Integer, substr As String

        'Set Delimeters as strings:
        Delim1(0) = " " : Delim2(0) = " "
        Delim1(1) = "," : Delim2(1) = ","
        Delim1(2) = "(" : Delim2(2) = ")"
        Delim1(3) = "+" : Delim2(3) = "+"
        Delim1(4) = "-" : Delim2(4) = "-"
        Delim1(5) = "/" : Delim2(5) = "/"
        Delim1(6) = "*" : Delim2(6) = "*"
        Delim1(7) = "^" : Delim2(7) = "^" '10/04/05
        Delim1(8) = "=" : Delim2(8) = ""  '10/24/2005
        OldStr = Inputstr
        If OldStr.ToUpper.IndexOf(RegisterStr.ToUpper) = -1 Then Return OldStr 'return if registerstr not found

        Do

            Dim LastLoc1 As Integer = -1
            ' When both loops finish without a match, Count and Loc1 are both 9, which is the exit
            ' test after the replacement.
            For Count = 0 To 8
                For Loc1 = 0 To 8
                    LastLoc1 = OldStr.ToUpper.IndexOf(Delim1(Count) & RegisterStr.ToUpper & Delim2(Loc1))  'Find sub-string
                    'If End of Function has been reached without finding a Delimiter location, then search for RegisterStr elsewhere in the string
                    If Loc1 = 8 Then
                        If LastLoc1 + 1 + RegisterStr.Length = OldStr.Length Then
                            'last characters of the input string are ..=registerstr
                        Else
                            'Uncover the last occurance of RegisterStr
                            Dim TestLoc1 As Integer = LastLoc1
                            Do Until TestLoc1 = -1
                                LastLoc1 = TestLoc1
                                TestLoc1 = OldStr.ToUpper.IndexOf(Delim1(Count) & RegisterStr.ToUpper & Delim2(Loc1), TestLoc1 + 1)
                            Loop
                            'Ignore it unless it is at the end of Inputstr
                            If LastLoc1 + 1 + RegisterStr.Length <> OldStr.Length Then LastLoc1 = -1
                        End If
                    End If
                    If LastLoc1 <> -1 Then Exit For
                Next Loc1
                If LastLoc1 <> -1 Then Exit For
            Next Count

            'LastLoc1 = last location of Registerstr followed by delimiter or is last Registerstr in OldStr

            If LastLoc1 <> -1 Then 'If Found Register replace
                If LastLoc1 + 1 + RegisterStr.Length <> OldStr.Length Then
                    substr = OldStr.Substring(LastLoc1 + RegisterStr.Length + 1)
                Else
                    substr = ""
                End If
                If LastLoc1 <> 0 Then
                    NewStr = OldStr.Substring(0, LastLoc1 + 1) & RegisterValue & substr
                Else
                    NewStr = OldStr.Substring(0, 1) & RegisterValue & substr
                End If
                ' RegisterValue must not itself contain RegisterStr between delimiters, or each
                ' pass finds it again.
                OldStr = NewStr
            Else : If Count = 9 And Loc1 = 9 Then Exit Do 'None found Exit
            End If

        Loop
        Return OldStr
    End Function

    Public Function SubstringCount(ByVal InputStr As String, ByVal SubString As String) As Integer
        'Returns the number of substrings with in the inputstr
        '07/06/2004 **** Remove problematic LookInStr function because it is not being used anywhere ****
        Dim strLoc As Integer, Instance As Integer
        strLoc = 1
        SubstringCount = 0
        While strLoc <> 0
            ' Each search restarts one character after the last match start, so overlapping
            ' matches count: "aa" in "aaa" gives 2. InStr returns 0 when nothing is left, which
            ' makes strLoc 1 and ends the loop.
            strLoc = InStr(strLoc, InputStr, SubString) + 1
            If strLoc = 1 Then Exit While Else SubstringCount = SubstringCount + 1
        End While

    End Function

    '****************************************************************************
    'Name: IsNumericPlus
    'Purpose: Extends the numeric test to include all valid numerics with leading
    'zeros and +.
    '****************************************************************************
    Public Function IsNumericPlus(TestStr As String) As Boolean
        Dim TempVal As Double
        Dim MyNfi As System.IFormatProvider
        If IsNothing(TestStr) Then Return False
        'Replace all "+" characters
        TestStr = TestStr.Replace("+", "")
        Try
            ' Every "+" is removed, not only a leading one, so "1+2" tests as "12". MyNfi is
            ' Nothing, so parsing uses the current culture. NumberStyles.Any also accepts
            ' thousands separators, currency symbols and parentheses.
            Return Double.TryParse(TestStr, System.Globalization.NumberStyles.Any, MyNfi, TempVal)
        Catch ex As Exception

            MsgBox(System.Globalization.NumberFormatInfo.CurrentInfo.PositiveSign)
            MsgBox("Error in IsnumericPlus for TestStr: " & TestStr)
        End Try

    End Function

    '*****************************************************************************************
    ' Affects TARP 2.2 and earlier only.  A click on any of the three setup trees
    ' deselects all nodes.  Therefore this fix is not needed.
    '*****************************************************************************************
    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' e is cast to MouseEventArgs, so this relies on the click coming from the mouse. The base
        ' OnClick is not called, so the Click event is not raised.
        Dim mouseE As System.Windows.Forms.MouseEventArgs = CType(e, System.Windows.Forms.MouseEventArgs)
        If mouseE.Button = Windows.Forms.MouseButtons.Right Then Exit Sub
        Me.SelectedNode = Nothing
        Me.Refresh()
    End Sub


    ''' <summary>
    ''' Expanding any node drops the selection and both drag anchors. The event name is appended to
    ''' EventLog each time.
    ''' </summary>
    Protected Overrides Sub OnAfterExpand(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        MyBase.OnAfterExpand(e)
        Me.EventLog = Me.EventLog & vbCrLf & "OnAfterExpand"
        e.Node.BackColor = Color.White : e.Node.ForeColor = SystemColors.ControlText
        Me.SelectedNodes = Nothing
        Me.FirstNodeSelected = Nothing : Me.SecondNodeSelected = Nothing
        Me.Refresh()
    End Sub

    Protected Overrides Sub OnBeforeExpand(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        MyBase.OnBeforeExpand(e)
        ' ClickAction tells OnMouseMove and OnMouseUp to ignore the press that expanded or
        ' collapsed a node; OnMouseDown clears it again.
        Me.ClickAction = "Expanding"
    End Sub

    Protected Overrides Sub OnBeforeCollapse(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        MyBase.OnBeforeCollapse(e)
        Me.ClickAction = "Collapsing"
    End Sub

    ''' <summary>
    ''' Clears the modifier flags when focus moves elsewhere, because the key-up for Ctrl or Shift
    ''' then reaches another control and the flags would stay set.
    ''' </summary>
    Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)
        MyBase.OnLeave(e)
        Me.MSTreeCtrlDown = False : Me.MSTreeShiftDown = False     'Bugfix change, 3/04/2005
    End Sub

    Protected Overrides Sub OnLostFocus(ByVal e As System.EventArgs)
        MyBase.OnLostFocus(e)
        Me.MSTreeCtrlDown = False : Me.MSTreeShiftDown = False     'Bugfix change, 3/04/2005
    End Sub


End Class
End Namespace
