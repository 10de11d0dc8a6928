' Handles keyboard, splitter, grid-click and mouse-move events on the COVeR form's heat flow grid,
' plot data grid, splitters and plot picture box. Each handler first writes a short entry into a
' circular log array (CoverKeystrokeLog or CoverGUILog). Its real work sits in the branch after
' the ErrorHandler label, which runs on normal fall-through; if Err.Number is set, a message box
' is shown instead. Grid clicks either move the TempTree selection, append a series to CoverPlot
' and redraw PictureBox1, or toggle a connector in CurrentGHM. Splitter moves and connector
' toggles clear the LastTempTree* selection fields before re-running TempTree_AfterSelect. Mouse
' moves track WindowP1 and WindowP2 as "x,y" pixel strings and report plot coordinates in the last
' status bar panel.
Imports System.ComponentModel.Design
Imports System.Drawing.Drawing2D

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Ctrl+C or Ctrl+Insert copies the heat flow grid, or the plot data grid, to the clipboard
    ''' as tab separated text.
    ''' </summary>
    Private Sub HeatFlowGrid_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles HeatFlowGrid.KeyUp, PlotDataGrid.KeyUp

        ' Any runtime error jumps to ErrorHandler with Err.Number set, so the copy code below is
        ' skipped and only the message box is shown.
        On Error GoTo ErrorHandler

        ' The keystroke log is a ring buffer: the index advances one slot per key and wraps back
        ' to 1, not 0, once it passes the array's upper bound.
        If IsNothing(CoverKeystrokeIndex) Then CoverKeystrokeIndex = 0
        CoverKeystrokeIndex += 1
        If CoverKeystrokeIndex > CoverKeystrokeLog.GetUpperBound(0) Then CoverKeystrokeIndex = 1
        CoverKeystrokeLog(CoverKeystrokeIndex) = "HeatFlowDataGrid_KeyUp: " & e.KeyValue

' Execution reaches this label by plain fall-through as well, so the Else branch is the normal
' path of the handler, not only error recovery.
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in HeatFlowGrid_KeyUp Method:" & Err.Description)
        Else
            ' Only the C and Insert keys continue; the empty Case leaves them in place while every
            ' other key leaves the method.
            Select Case e.KeyCode
                Case Keys.Insert, Keys.C
                Case Else
                    Exit Sub
            End Select

            ' Without Ctrl held, C or Insert does nothing beyond the log entry.
            If e.Control Then
                CoverForm.Cursor = Cursors.WaitCursor

                Dim CellContents As Object = ""
                Dim RowIndex As Integer
                Dim ColumnIndex As Integer
                ' The same handler serves HeatFlowGrid and PlotDataGrid, so the grid to copy is
                ' taken from sender.
                Dim Grid As DataGridView = sender

                For RowIndex = 0 To Grid.Rows.Count - 1
                    For ColumnIndex = 0 To Grid.Columns.Count - 1
                        ' Every cell, including the last in a row, is followed by a tab, so a 2x2
                        ' grid of a,b / c,d becomes "a<Tab>b<Tab><CrLf>c<Tab>d<Tab><CrLf>".
                        CellContents &= Grid.Rows(RowIndex).Cells(ColumnIndex).Value & vbTab
                    Next
                    CellContents &= vbCrLf
                Next

                ' A grid with no rows leaves the string empty, and the clipboard is then left
                ' unchanged.
                If CellContents <> "" Then Clipboard.SetText(CellContents)

                CoverForm.Cursor = Cursors.Default
            End If
        End If
    End Sub


    Private Sub Plot_Grid_Splitter_SplitterMoved(ByVal sender As Object, ByVal e As SplitterEventArgs) Handles Plot_Grid_Splitter.SplitterMoved, TreeView_Splitter.SplitterMoved, HeatFlowGrid_Splitter2.SplitterMoved, HeatFlowGrid_Splitter1.SplitterMoved

        On Error GoTo ErrorHandler

        ' Same ring-buffer scheme as the keystroke log, applied to CoverGUILog.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "SplitterMoved:" & sender.name
        ' When the new entry matches the previous slot, the index steps back, so the next entry
        ' overwrites this slot and a run of identical events is logged once. At index 1 the
        ' comparison reads slot 0, which the wrap never writes.
        If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex -= 1

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in Plot_Grid_Splitter_SplitterMoved Method:" & vbCrLf & Err.Description)
        Else
            ' The splitter move is handled in this branch. The picture box is repainted so the
            ' plot follows the new panel size.
            PictureBox1.Refresh()

            'Reset TempTree Node Selection
            LastTempTreeNodeSelection = ""
            ' The remembered tree selections are cleared before TempTree_AfterSelect runs again,
            ' so the current selection is processed again for the new layout.
            LastTempTreeSubmodelSelection = ""
            LastTempTreeGroupSelection = ""

            Dim TempArgs As TreeViewEventArgs
            ' TempArgs is never assigned, so TempTree_AfterSelect receives Nothing as its event
            ' argument here.
            TempTree_AfterSelect(TempTree, TempArgs)
            PlotDataGrid.Refresh()

            ' Docking is turned off and the tree is sized by hand to fill TempTab below the canvas
            ' toolbar.
            TempTree.Dock = DockStyle.None
            If TempTree.Height <> TempTab.Height - CanvasToolBar.Height Then

                TempTree.Height = TempTab.Height - CanvasToolBar.Height
            End If
            If TempTree.Width <> TempTab.Width Then
                TempTree.Width = TempTab.Width
            End If

            ' Only the tree view splitter changes GroupTab's width, so only it resizes the group
            ' list and filter box. The filter box also leaves room for lblFilter beside it.
            If sender.name = "TreeView_Splitter" Then
                GroupList.Width = GroupTab.Width - 15
                txtFilter.Width = GroupTab.Width - 15 - lblFilter.Width
            End If

        End If
    End Sub


    Private Sub HeatFlowGrid_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles HeatFlowGrid.CellMouseClick

        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "HeatFlowGrid_CellMOuseClick"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in HeatFlowGrid_CellMouseClick Method:" & vbCrLf & Err.Description)
        Else

            Dim ShiftDown As Boolean


            ' Any of the shift flags in ModifierKeys counts as Shift down, and every click branch
            ' below requires Shift to be up.
            If CBool(Control.ModifierKeys And Keys.Shift) Then ShiftDown = True
            If CBool(Control.ModifierKeys And Keys.LShiftKey) Then ShiftDown = True
            If CBool(Control.ModifierKeys And Keys.ShiftKey) Then ShiftDown = True
            If CBool(Control.ModifierKeys And Keys.RShiftKey) Then ShiftDown = True


            Dim CurPosition As Integer
            Dim CurCellX As Integer
            ' Column and row come from CurrentCell, not from the event arguments. They choose the
            ' branch and are shown in the status bar at the end.
            CurCellX = HeatFlowGrid.CurrentCell.ColumnIndex
            Dim CurCellY As Integer
            CurCellY = HeatFlowGrid.CurrentCell.RowIndex

            'Move SelectedNode to User Selection in HeatFlowGrid
            If e.Button = Windows.Forms.MouseButtons.Left And ShiftDown = False And CurCellX = 3 And tarpSession.tarpPreference.ShowMatrixHeatFlows <= 1 AndAlso Convert.ToString(HeatFlowGrid.CurrentCell.Value) <> "" Then

                Dim NewCellContents As String
                NewCellContents = sender.currentcell.value

                Dim NewGroupCode As String
                ' Text of the form "GROUP.NAME" is split at its first dot, so "ABS.10" gives group
                ' code "ABS" and name "10", which are looked up as "Nodes\ABS\10".
                If NewCellContents.IndexOf(".") <> -1 Then
                    NewGroupCode = NewCellContents.Substring(0, NewCellContents.IndexOf("."))
                    NewCellContents = NewCellContents.Substring(NewCellContents.IndexOf(".") + 1)
                End If

                If Not IsNothing(GetNodeFromName("Nodes\" & NewGroupCode & "\" & NewCellContents, TempTree, Nothing, False)) Then
                    TempTree.SelectedNode = GetNodeFromName("Nodes\" & NewGroupCode & "\" & NewCellContents, TempTree, Nothing, False)

                ElseIf Not IsNothing(GetNodeFromName(sender.currentcell.value, TempTree)) Then

                    NewCellContents = sender.currentcell.value

                    'Temporarily move the TempTree_Selected node to the element mouseclicked.
                    Dim TestSelNode As TreeNode = GetNodeFromName(sender.currentcell.value, TempTree)
                    'Surface the TempTree selection given User selections in the HeatFlowGrid
                    If Not TestSelNode.Parent.IsExpanded Then TestSelNode.Parent.Expand()

                    TempTree.SelectedNode = GetNodeFromName(sender.currentcell.value, TempTree)
                End If

                ' Every ancestor of the selected node is expanded, walking up through Parent until
                ' the root has been passed.
                Dim NewNode As TreeNode = TempTree.SelectedNode
                Do Until IsNothing(NewNode)
                    NewNode = NewNode.Parent
                    If Not IsNothing(NewNode) Then
                        NewNode.Expand()
                    End If
                Loop

                NewNode = TempTree.SelectedNode

                ' Only remembered selections that are already set are replaced with the clicked
                ' text; empty ones stay empty.
                If LastTempTreeNodeSelection <> "" Then
                    LastTempTreeNodeSelection = NewCellContents
                End If

                If LastTempTreeSubmodelSelection <> "" Then
                    LastTempTreeSubmodelSelection = NewCellContents
                End If

                If LastTempTreeGroupSelection <> "" Then
                    LastTempTreeGroupSelection = NewCellContents
                End If

                If Not IsNothing(NewNode) Then
                    ' The tree's FullNodes list is scanned with a case-insensitive FullPath match.
                    ' The match is highlighted and stored alone in slot 1 of a new two-slot
                    ' SelectedNodes array, and every other node is reset to white.
                    For CurPosition = 0 To TempTree.FullNodes.GetUpperBound(0)
                        If TempTree.FullNodes(CurPosition).FullPath.ToUpper = NewNode.FullPath.ToUpper Then
                            TempTree.SelectedNodes = New TreeNode(1) {}
                            TempTree.SelectedNodes(1) = TempTree.FullNodes(CurPosition)

                            TempTree.FullNodes(CurPosition).BackColor = SystemColors.Highlight
                            TempTree.FullNodes(CurPosition).ForeColor = SystemColors.HighlightText

                        Else
                            TempTree.FullNodes(CurPosition).BackColor = Color.White
                            TempTree.FullNodes(CurPosition).ForeColor = SystemColors.ControlText
                        End If
                    Next CurPosition
                    ' After TempTree_AfterSelect and a refresh, the same highlight pass is run
                    ' again, so the final colours and SelectedNodes are those set by this method.
                    TempTree_AfterSelect(TempTree, New TreeViewEventArgs(TempTree.SelectedNode))
                    TempTree.Refresh()
                    For CurPosition = 0 To TempTree.FullNodes.GetUpperBound(0)
                        If TempTree.FullNodes(CurPosition).FullPath.ToUpper = NewNode.FullPath.ToUpper Then
                            TempTree.SelectedNodes = New TreeNode(1) {}
                            TempTree.SelectedNodes(1) = TempTree.FullNodes(CurPosition)

                            TempTree.FullNodes(CurPosition).BackColor = SystemColors.Highlight
                            TempTree.FullNodes(CurPosition).ForeColor = SystemColors.HighlightText

                        Else
                            TempTree.FullNodes(CurPosition).BackColor = Color.White
                            TempTree.FullNodes(CurPosition).ForeColor = SystemColors.ControlText
                        End If
                    Next CurPosition
                End If


                'Add heat flow series
            ElseIf e.Button = Windows.Forms.MouseButtons.Left And ShiftDown = False And CurCellX = 2 And CurCellY >= 7 And tarpSession.tarpPreference.ShowMatrixHeatFlows <= 1 Then

                'Add Series to plot 
                ReDim Preserve CoverPlot.Series(CoverPlot.Series.GetUpperBound(0) + 1)
                CoverPlot.Series(CoverPlot.Series.GetUpperBound(0)) = New Plotting.PlotSeries
                With CoverPlot.Series(CoverPlot.Series.GetUpperBound(0))
                    .Visible = True
                    .PlotOnSecAxis = True
                    .LineColor = "Green"
                    .LineType = "Dashed"
                    Dim FromLevel As Object = HeatFlowGrid.Rows(CurCellY).Cells(4).Value
                    .DataType = "HF"

                    ' NodeSubGroup follows the current selection type: "Nod" for a node, "Sub" for
                    ' a submodel, and "Grp" for anything else.
                    Select Case CurSelectionType
                        Case tarpSelectionType.TARPNode : .NodeSubGroup = "Nod"
                        Case tarpSelectionType.TARPSub : .NodeSubGroup = "Sub"
                        Case Else : .NodeSubGroup = "Grp" ' Grp, region
                    End Select

                    ' The source joins the grid's top-left cell and this row's column 3 value with
                    ' "->", so "A" and "B" give "A->B" with label "B_Q".
                    .Source = HeatFlowGrid.Rows(0).Cells(0).Value & "->" & HeatFlowGrid.Rows(CurCellY).Cells(3).Value
                    .Label = HeatFlowGrid.Rows(CurCellY).Cells(3).Value & "_Q"

                End With
                ' Plot data is generated before the plot data grid is filled and before the axes
                ' are defined, and the picture box is repainted last.
                CoverPlot.GeneratePlotData(0.001F, "Type then Heat")
                CoverPlot.UpdatePlotDataGrid(PlotDataGrid)

                'Define and Create Axes
                CoverPlot.DefinePlotAxes(0, 0, 0, 0, 0, 0, 0, 0)
                PictureBox1.Refresh()

                'Add temperature series
            ElseIf e.Button = Windows.Forms.MouseButtons.Left And ShiftDown = False And CurCellX = 1 And CurCellY >= 7 And tarpSession.tarpPreference.ShowMatrixHeatFlows <= 1 Then

                'Add Series to plot 
                ReDim Preserve CoverPlot.Series(CoverPlot.Series.GetUpperBound(0) + 1)
                CoverPlot.Series(CoverPlot.Series.GetUpperBound(0)) = New Plotting.PlotSeries
                With CoverPlot.Series(CoverPlot.Series.GetUpperBound(0))
                    .Visible = True
                    .PlotOnSecAxis = False
                    .LineColor = "Green"
                    .LineType = "Ditted"
                    .DataType = "T"
                    Select Case CurSelectionType
                        Case tarpSelectionType.TARPNode : .NodeSubGroup = "Nod"
                        Case tarpSelectionType.TARPSub : .NodeSubGroup = "Sub"
                        Case Else : .NodeSubGroup = "Grp" ' Grp, region
                    End Select

                    .Source = HeatFlowGrid.Rows(CurCellY).Cells(3).Value
                    .Label = HeatFlowGrid.Rows(CurCellY).Cells(3).Value & "_T"
                End With
                CoverPlot.GeneratePlotData(0.001F, "Type then Heat")
                CoverPlot.UpdatePlotDataGrid(PlotDataGrid)

                'Define and Create Axes
                CoverPlot.DefinePlotAxes(0, 0, 0, 0, 0, 0, 0, 0)
                PictureBox1.Refresh()

                'Toggle GHM ConntectorHighlight
            ElseIf e.Button = Windows.Forms.MouseButtons.Left And ShiftDown = False And CurCellX = 0 And CurCellY >= 7 And tarpSession.tarpPreference.ShowMatrixHeatFlows <= 1 Then
                'Toggle Visibility

                If IsNothing(CurrentGHM.HMConnectors.Item(HeatFlowGrid.Rows(0).Cells(0).Value & "-" & HeatFlowGrid.Rows(CurCellY).Cells(3).Value)) Then
                    ' When no such connector exists the method leaves early, so the status bar is
                    ' not updated for that click.
                    Exit Sub 'Backward link does not exist!
                End If
                CurrentGHM.HMConnectors.Item(HeatFlowGrid.Rows(0).Cells(0).Value & "-" & HeatFlowGrid.Rows(CurCellY).Cells(3).Value).visible = Not CurrentGHM.HMConnectors.Item(HeatFlowGrid.Rows(0).Cells(0).Value & "-" & HeatFlowGrid.Rows(CurCellY).Cells(3).Value).visible
                PictureBox1.Refresh()
                If Not IsNothing(TempTree) Then
                    If Not IsNothing(TempTree.SelectedNode) Then
                        Dim NewEvent As New TreeViewEventArgs(TempTree.SelectedNode)

                        ' All remembered selections and the group level are cleared before
                        ' TempTree_AfterSelect runs again with the current node.
                        LastTempTreeNodeSelection = ""
                        LastTempTreeSubmodelSelection = ""
                        LastTempTreeSuperGroupSelection = ""
                        LastTempTreeGroupSelection = ""
                        LastTempTreeGroupLevel = 0
                        TempTree_AfterSelect(TempTree, NewEvent)
                    End If
                End If
            End If

            'Determine The Column _ Row
            Status.Panels(Status.Panels.Count - 1).Text = CurCellY & "," & CurCellX

        End If
    End Sub

    Private Sub PictureBox1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove

        Dim NewValues() As String
        Dim count As Integer
        Dim ResetWP1 As Boolean
        Dim NewString As String

        Dim myPen As New Pen(Color.Red, 1)
        Dim plotCoordValues() As Single

        ' Errors jump to ErrorHandler; the whole body of the handler sits in its Else branch.
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "PictureBox1_MouseMove"
        ' Repeated mouse-move entries collapse into one log slot through the same duplicate check
        ' used for splitter moves.
        If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex -= 1

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in PictureBox1_MouseMove Method:" & vbCrLf & Err.Description)
        Else
            ' While no plot is shown, the stored start point is cleared and nothing else happens.
            If ShowingPlot = False Then
                WindowP1 = ""
                Exit Sub
            End If
            'Change to actual coord value instead of pixels
            If WindowP1 = "" And e.Button = Windows.Forms.MouseButtons.None Then
                ResetWP1 = True
                WindowP1 = e.X & "," & e.Y
            End If

            plotCoordValues = New Single(1) {}
            WindowP2 = e.X & "," & e.Y
            ' Each point string must split into exactly two parts; otherwise the method leaves
            ' without updating the status bar.
            NewValues = ParseString(WindowP1, ",", count, True)
            If Not (count = 2) Then
                Exit Sub
            End If

            'Convert coordinates into 0,0 = a 100,100 ranges
            plotCoordValues = CoverData.GetPlotCoords(CSng(NewValues(0)), CSng(NewValues(1)))
            NewValues(0) = plotCoordValues(0).ToString.Trim
            NewValues(1) = plotCoordValues(1).ToString.Trim

            Dim NewValues2() As String
            NewValues2 = ParseString(WindowP2, ",", count, True)
            If Not (count = 2) Then
                Exit Sub
            End If

            'Convert coordinates into 0,0 = a 100,100 ranges
            plotCoordValues = CoverData.GetPlotCoords(CSng(NewValues2(0)), CSng(NewValues2(1)))
            NewValues2(0) = plotCoordValues(0).ToString.Trim
            NewValues2(1) = plotCoordValues(1).ToString.Trim


            'No MB button is pressed
            If e.Button = Windows.Forms.MouseButtons.None Then
                'Display Mouse Coordinates in Status Bar 
                Dim TestData(1) As Single
                TestData = CoverData.GetPlotCoords(e.X, e.Y)
                NewString = Format(PlotCoords.Xmin_Actual + (e.X - PlotCoords.Xmin_Image) / (PlotCoords.Xmax_Image - PlotCoords.Xmin_Image) * (PlotCoords.Xmax_Actual - PlotCoords.Xmin_Actual), "0.00") _
                    & ", " & Format(PlotCoords.Ymax_Actual - (e.Y - PlotCoords.Ymin_Image) / (PlotCoords.Ymax_Image - PlotCoords.Ymin_Image) * (PlotCoords.Ymax_Actual - PlotCoords.Ymin_Actual), "0.00")
                NewString = Format(TestData(0), "0.00") & ", " & Format(TestData(1), "0.00")

                ' In hover mode the last status bar panel shows the cursor position in plot units,
                ' formatted to two decimals.
                Status.Panels(Status.Panels.Count - 1).Text = NewString

                ' The temporary start point is cleared again, so hovering never leaves a stale
                ' start point behind.
                If ResetWP1 = True Then WindowP1 = ""

                'LMB Button is pressed
            ElseIf (e.Button = Windows.Forms.MouseButtons.Left And CtrlDown = False And AltDown = False) Then
                If WindowP1 = "" Then
                    Exit Sub
                End If

                WindowP2 = e.X & "," & e.Y

                PictureBox1.Refresh()

                'LMB + CTRL Button is pressed
            ElseIf e.Button = Windows.Forms.MouseButtons.Left And CtrlDown = True And AltDown = False Then
                If WindowP1 = "" Then
                    Exit Sub
                End If

                WindowP2 = e.X & "," & e.Y

                PictureBox1.Refresh()

                ' A Ctrl+left drag also shows the distance between the converted points; start
                ' (10, 20) and current (12.5, 18) give "DX:2.50,DY:-2.00".
                Status.Panels(Status.Panels.Count - 1).Text = "DX:" & Format(CSng(NewValues2(0)) - CSng(NewValues(0)), "0.00") & ",DY:" & Format(CSng(NewValues2(1)) - CSng(NewValues(1)), "0.00")

                'LMB + ALT Button is pressed
            ElseIf (e.Button = Windows.Forms.MouseButtons.Left And CtrlDown = False And AltDown = True) Then
            End If
        End If
    End Sub


End Class
End Namespace
