' Event handlers and helpers of the COVeR form that build group heat-map canvases on PictureBox1,
' keep an undo history of those canvases, average temperatures and heat flows over a cycle of
' timesteps, filter the ungrouped node list and store preference toggles. Five canvas fields,
' Major through Sub3, match CurSelectionType values 2 to 6 and group levels 0 to 4, and CurrentGHM
' points at the one shown. UndoGHMs holds clones of those five canvases: UpdateUndoList pushes
' them and RestoreUndo pops them. Several handlers end by blanking the remembered tree selection
' and calling TempTree_AfterSelect with the current node so the views rebuild.
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Stores the chosen index of OutputMatrixOptions as the ShowMatrixHeatFlows preference and
   ''' saves the preferences at once. It then replays the current tree selection. With no tree or no
   ''' selected node, only the preference changes.
   ''' </summary>
   Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles OutputMatrixOptions.SelectedIndexChanged
      tarpSession.tarpPreference.ShowMatrixHeatFlows = OutputMatrixOptions.SelectedIndex
      tarpSession.tarpPreferences.SavePreferences()
      If Not IsNothing(TempTree) Then
         If Not IsNothing(TempTree.SelectedNode) Then
            Dim myEvent As New System.Windows.Forms.TreeViewEventArgs(TempTree.SelectedNode)
            ' The remembered selection fields are blanked before TempTree_AfterSelect is called
            ' with the node that is already selected, so that call finds no stored earlier
            ' selection. SetAverage_Click, MakeGHMforGroup_Click and IncludeTemp_CheckedChanged
            ' repeat the same sequence.
            LastTempTreeNodeSelection = ""
            LastTempTreeSubmodelSelection = ""
            LastTempTreeSuperGroupSelection = ""
            LastTempTreeGroupSelection = ""
            LastTempTreeGroupLevel = 0
            TempTree_AfterSelect(TempTree, myEvent)
         End If
      End If
   End Sub

   ''' <summary>
   ''' PictureBox1Focus takes keyboard focus on behalf of the picture box. Its two focus events only
   ''' switch PictureBox1's border: a 3D frame while focused and none otherwise.
   ''' </summary>
   Private Sub PictureBox1Focus_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1Focus.GotFocus
        PictureBox1.BorderStyle = BorderStyle.Fixed3D
    End Sub
    Private Sub PictureBox1Focus_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1Focus.LostFocus
        PictureBox1.BorderStyle = BorderStyle.None
    End Sub
    ''' <summary>
    ''' Pushes the five current canvases onto the undo stack as row 0 of UndoGHMs, one column per
    ''' canvas (0 for Major up to 4 for Sub3). Nothing is recorded when the SaveUndoActions
    ''' preference is 0.
    ''' </summary>
    Public Sub UpdateUndoList()

        If tarpSession.tarpPreference.SaveUndoActions = 0 Then Exit Sub
        If IsNothing(UndoGHMs) Then

        End If
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' Rows are copied from the bottom up so each row is read before it is overwritten. With an
        ' upper bound of 3, rows 0, 1 and 2 move to 1, 2 and 3, and the old row 3 is dropped. A
        ' Nothing entry in the source row leaves the target's old clone in place. Column 5 is
        ' shifted too, although no canvas fills it here.
        k = UndoGHMs.GetUpperBound(0)
        'shift everything down one row (bottom falls off)
        For i = k To 1 Step -1
            For j = 5 To 0 Step -1
                If Not IsNothing(UndoGHMs(i - 1, j)) Then
                    UndoGHMs(i, j) = UndoGHMs(i - 1, j).Clone
                End If
            Next j
        Next i
        ' A canvas not made yet keeps the row it had.
        If Not IsNothing(MajorGHM) Then UndoGHMs(0, 0) = MajorGHM.Clone
        If Not IsNothing(MinorGHM) Then UndoGHMs(0, 1) = MinorGHM.Clone
        If Not IsNothing(SubGHM) Then UndoGHMs(0, 2) = SubGHM.Clone
        If Not IsNothing(Sub2GHM) Then UndoGHMs(0, 3) = Sub2GHM.Clone
        If Not IsNothing(Sub3GHM) Then UndoGHMs(0, 4) = Sub3GHM.Clone

    End Sub
    ''' <summary>
    ''' Undo step. Row 0 holds the state pushed by the latest UpdateUndoList, so row 1 is the state
    ''' before it, and its clones replace the five canvas fields. A Nothing entry leaves that canvas
    ''' unchanged. Does nothing when SaveUndoActions is 0.
    ''' </summary>
    Public Function RestoreUndo() As GraphicalHMObjects

        'Restore a version if available...

        If tarpSession.tarpPreference.SaveUndoActions = 0 Then Exit Function

        If Not IsNothing(UndoGHMs(1, 0)) Then MajorGHM = UndoGHMs(1, 0).Clone
        If Not IsNothing(UndoGHMs(1, 1)) Then MinorGHM = UndoGHMs(1, 1).Clone
        If Not IsNothing(UndoGHMs(1, 2)) Then SubGHM = UndoGHMs(1, 2).Clone
        If Not IsNothing(UndoGHMs(1, 3)) Then Sub2GHM = UndoGHMs(1, 3).Clone
        If Not IsNothing(UndoGHMs(1, 4)) Then Sub3GHM = UndoGHMs(1, 4).Clone

        Dim i As Integer
        Dim j As Integer
        'shift everything up one row (top falls off)
        For i = 0 To UndoGHMs.GetUpperBound(0) - 1
            For j = 5 To 0 Step -1
                If Not IsNothing(UndoGHMs(i + 1, j)) Then
                    UndoGHMs(i, j) = UndoGHMs(i + 1, j).Clone
                End If
            Next j
        Next i
        'refresh screen
        Select Case CurSelectionType
            Case 2
                If Not IsNothing(MajorGHM) Then CurrentGHM = MajorGHM
            Case 3
                If Not IsNothing(MinorGHM) Then CurrentGHM = MinorGHM
            Case 4
                If Not IsNothing(SubGHM) Then CurrentGHM = SubGHM
            Case 5
                If Not IsNothing(Sub2GHM) Then CurrentGHM = Sub2GHM
            Case 6
                If Not IsNothing(Sub3GHM) Then CurrentGHM = Sub3GHM
        End Select
        PictureBox1.Refresh()

    End Function

    Private Sub txtFilter_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtFilter.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            ' Only the "Not In Group" list is filtered, and only when Enter is pressed. With no
            ' group selected nothing is filtered.
            If Not IsNothing(GroupList.SelectedNode) AndAlso GroupList.SelectedNode.Text = "Not In Group" Then
                NodesInGroup.Items.Clear()
                ' A column is added only while the list has at most one, so filtering again does
                ' not keep adding columns.
                If NodesInGroup.Columns.Count <= 1 Then
                    NodesInGroup.Columns.Add("Node", 800, HorizontalAlignment.Left)
                End If
                Dim i As Integer
                Dim nr As New Common.NodeRange
                ' The filter text is upper-cased before it is parsed into a NodeRange. When the
                ' parsed range reports "Error", every node in NodeListSorted is listed unfiltered.
                ' Otherwise only nodes that pass CheckRange are listed.
                Call nr.StoreRange(txtFilter.Text.ToUpper, Nothing)
                If nr.TextRange = "Error" Then
                    For i = 0 To CoverData.Temps.NodeListSorted.GetUpperBound(0)
                        NodesInGroup.Items.Add(CoverData.Temps.NodeListSorted(i))
                    Next
                Else
                    For i = 0 To CoverData.Temps.NodeListSorted.GetUpperBound(0)
                        If nr.CheckRange(CoverData.Temps.NodeListSorted(i), True) Then
                            NodesInGroup.Items.Add(CoverData.Temps.NodeListSorted(i))
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Averages over one cycle of timesteps. The cycle comes from the rows selected in column 1 of
    ''' PlotDataGrid, or is found from the timestep labels. It is stored as LastCycleStart and
    ''' LastCycleEnd on both Temps and Heats before the BHF averages are made and the last column of
    ''' each LocalGroupData is filled.
    ''' </summary>
    Private Sub SetAverage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SetAverage.Click
        Dim i As Integer
        ' ReDim without Preserve keeps the size but resets every element to its default,
        ' discarding earlier averages.
        ReDim CoverData.AveragedData(CoverData.AveragedData.GetUpperBound(0))
        Dim j As Integer
        Dim PointCounter As Integer
        'Find Current Average times?
        Dim PreviousTimeStep As Double
        Dim lastrowselected As Boolean
        lastrowselected = False
        CoverData.Temps.LastCycleStart = -1
        CoverData.Temps.LastCycleEnd = -1
        'Search through rows until the start of a high lighted area is encountered.
        For i = PlotDataGrid.RowCount - 2 To 6 Step -1
            If (PlotDataGrid.Rows(i).Cells(1).Selected And lastrowselected = False) Then
                lastrowselected = True
                CoverData.Temps.LastCycleEnd = i - 6
                CoverData.Heats.LastCycleEnd = i - 6
            ElseIf (PlotDataGrid.Rows(i).Cells(1).Selected = False And lastrowselected = True) Then
                lastrowselected = False
                CoverData.Temps.LastCycleStart = i - 5
                CoverData.Heats.LastCycleStart = i - 5
                Exit For
            End If
        Next
        ' A selection that reaches row 6 has no unselected row above it, so it starts at the first
        ' data row.
        If lastrowselected Then
            CoverData.Temps.LastCycleStart = 0
            CoverData.Heats.LastCycleStart = 0
        End If
        Dim StartOfAveraging As Integer, EndOfAveraging As Integer
        ' The automatic search runs only when no selection was found.
        If CoverData.Temps.LastCycleStart = -1 And CoverData.Temps.LastCycleEnd = -1 Then
            'Nothing selected, so assume the average data runs from the end of the data set
            'back to the last SS or the beginning of the data set.
            EndOfAveraging = -1
            StartOfAveraging = -1
            'Automatically find best last cycle
            For i = CoverData.Temps.NoTimesteps - 1 To 0 Step -1
                If EndOfAveraging = -1 Then
                    If IsNumericPlus(CoverData.Temps.TimeSteps(i)) Then
                        'THis is the first numeric timestep found...
                        EndOfAveraging = i
                    Else
                        EndOfAveraging = -1
                        StartOfAveraging = -1
                        'Declare there is no average cycle
                        Exit For
                    End If
                ElseIf ((StartOfAveraging = -1) AndAlso (IsNumericPlus(CoverData.Temps.TimeSteps(i)))) Then
                    'This step must be smaller than previous step
                    If i > 0 Then
                        If IsNumericPlus(CoverData.Temps.TimeSteps(i - 1)) Then
                            ' Example: timesteps 0, 10, 20, 0, 10, 20 give end 5. At i = 4, 10 < 0
                            ' fails; at i = 3, 0 < 20 holds, so the start is 3 and the cycle is
                            ' indices 3 to 5.
                            If (CSng(CoverData.Temps.TimeSteps(i))) < (CSng(CoverData.Temps.TimeSteps(i - 1))) Then
                                StartOfAveraging = i
                            End If
                        End If
                    ElseIf ((i = 0) And (IsNumericPlus(CoverData.Temps.TimeSteps(i)))) Then
                        'This is the start of data... So sure this is the average cycle
                        StartOfAveraging = i
                    End If
                Else 'This has to be SS, so
                    ' Reached for non-numeric labels once the end is known, and for every label
                    ' once the start is found. Example: labels 0, SS, 0, 5, 10 give end 4, and the
                    ' SS at index 1 sets start 2 before the loop exits. Labels other than SS and
                    ' INITIAL are passed over.
                    If (CoverData.Temps.TimeSteps(i).ToUpper = "SS") Then
                        'Steady timestep before end of dataset
                        If StartOfAveraging = -1 And EndOfAveraging <> -1 Then
                            StartOfAveraging = i + 1
                        End If
                        Exit For
                    ElseIf (CoverData.Temps.TimeSteps(i).ToUpper = "INITIAL") Then
                        'This is the end of the run
                        If StartOfAveraging = -1 And EndOfAveraging <> -1 Then
                            StartOfAveraging = i
                        End If
                        Exit For
                    End If
                End If
            Next i
            CoverData.Temps.LastCycleStart = StartOfAveraging
            CoverData.Temps.LastCycleEnd = EndOfAveraging
            CoverData.Heats.LastCycleStart = StartOfAveraging
            CoverData.Heats.LastCycleEnd = EndOfAveraging
        End If
        ' Both data sets carry the cycle bounds before these two calls are made.
        CoverData.BHF.MakeAverageGroupHeatFlows()
        CoverData.BHF.MakeAverageSubmodelHeatFlows()

        'Add the average temperature data... 
        With CoverData.Temps
            ' Sums each group's values over the cycle columns and writes the mean into the last
            ' column of LocalGroupData. Example: values 3, 4 and 5 over a three-step cycle store
            ' 4. With no cycle the counter stays 0, and 0 / 0 in Double gives NaN, which CSng
            ' keeps as NaN.
            For i = 0 To UBound(.LocalGroupData, 1)
                PointCounter = 0
                PreviousTimeStep = 0
                'Check that there is an average cycle, otherwise do not sum over the cycle.
                If .LastCycleStart <> -1 And .LastCycleEnd <> -1 Then
                    For j = .LastCycleStart To .LastCycleEnd
                        PreviousTimeStep = PreviousTimeStep + .LocalGroupData(i, j)
                        PointCounter = PointCounter + 1
                    Next j
                End If
                .LocalGroupData(i, .LocalGroupData.GetUpperBound(1)) = CSng(PreviousTimeStep / PointCounter)
            Next i
        End With
        'Add the average heat flow data...

        With CoverData.Heats
            ' Same averaging for heat flows, using the bounds stored on Heats, which this method
            ' set equal to those on Temps.
            For i = 0 To UBound(.LocalGroupData, 1)
                PointCounter = 0
                PreviousTimeStep = 0
                'Check that there is an average cycle, otherwise do not sum over the cycle.
                If .LastCycleStart <> -1 And .LastCycleEnd <> -1 Then
                    For j = .LastCycleStart To .LastCycleEnd
                        PreviousTimeStep = PreviousTimeStep + .LocalGroupData(i, j)
                        PointCounter = PointCounter + 1
                    Next j
                End If
                .LocalGroupData(i, .LocalGroupData.GetUpperBound(1)) = CSng(PreviousTimeStep / PointCounter)
            Next i

        End With
        ' Replays the current tree selection so the views are rebuilt after averaging.
        If Not IsNothing(TempTree) Then
            If Not IsNothing(TempTree.SelectedNode) Then
                Dim myEvent As New System.Windows.Forms.TreeViewEventArgs(TempTree.SelectedNode)
                LastTempTreeNodeSelection = ""
                LastTempTreeSubmodelSelection = ""
                LastTempTreeSuperGroupSelection = ""
                LastTempTreeGroupSelection = ""
                LastTempTreeGroupLevel = 0
                TempTree_AfterSelect(TempTree, myEvent)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shared by the main button and the five canvas menu items. The sender's text picks the target
    ''' canvas, from "on Major Canvas" for 2 to "on Sub3 Canvas" for 6; any other sender keeps the
    ''' current selection type. Missing canvases are created first. The target is then filled with
    ''' all groups of its level, formatted, resynchronized to the grid's current timestep and built
    ''' for the group selected in TempTree.
    ''' </summary>
    Private Sub MakeGHMforGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MakeGHMforGroup.Click, MajorGroupHM.Click, MinorGroupHM.Click, SubGroupHM.Click, Sub2GroupHM.Click, Sub3GroupHM.Click
        On Error GoTo makeGHMfgp_Err
        Dim StoreCurNodeOrGroup As String
        Dim Times As Single
        Dim NewX As Single, NewY As Single
        Dim GHMgp As System.Drawing.Graphics

        ' CoverGUILog is a ring of recent GUI actions. Entries start at slot 1, and the index
        ' wraps back to 1 when it passes the upper bound.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "MakeingGHMforGroup: " & sender.name

        StoreCurNodeOrGroup = CurNodeOrGroup

        Times = 0
        NewX = 0
        NewY = 0

        Dim NewSelectedGroup As Byte
        NewSelectedGroup = CurSelectionType
        If sender.text = "on Major Canvas" Then
            NewSelectedGroup = 2
        End If
        If sender.text = "on Minor Canvas" Then
            NewSelectedGroup = 3
        End If
        If sender.text = "on Sub Canvas" Then
            NewSelectedGroup = 4
        End If
        If sender.text = "on Sub2 Canvas" Then
            NewSelectedGroup = 5
        End If
        If sender.text = "on Sub3 Canvas" Then
            NewSelectedGroup = 6
        End If


        ' Each canvas is created only once. Its GroupLevel (0 to 4) is its selection type minus 2,
        ' and it gets the shared CoverData, a Graphics from PictureBox1 and a short ID.
        If IsNothing(MajorGHM) Then
            'get all the major groups to start with

            MajorGHM = New GraphicalHMObjects
            MajorGHM.Title = "Major Groups"
            MajorGHM.GroupLevel = 0
            MajorGHM.CoverData = CoverData
            MajorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MajorGHM.ID = "Major"
        End If

        If IsNothing(MinorGHM) Then
            MinorGHM = New GraphicalHMObjects
            MinorGHM.Title = "Minor Groups"
            MinorGHM.GroupLevel = 1
            MinorGHM.CoverData = CoverData
            MinorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MinorGHM.ID = "Minor"
        End If

        If IsNothing(SubGHM) Then
            SubGHM = New GraphicalHMObjects
            SubGHM.Title = "Sub Groups"
            SubGHM.GroupLevel = 2
            SubGHM.CoverData = CoverData
            SubGHM.GraphicsObject = PictureBox1.CreateGraphics
            SubGHM.ID = "Sub"
        End If
        If IsNothing(Sub2GHM) Then
            Sub2GHM = New GraphicalHMObjects
            Sub2GHM.Title = "Sub2 Groups"
            Sub2GHM.GroupLevel = 3
            Sub2GHM.CoverData = CoverData
            Sub2GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub2GHM.ID = "Sub2"
        End If
        If IsNothing(Sub3GHM) Then
            Sub3GHM = New GraphicalHMObjects
            Sub3GHM.Title = "Sub3 Groups"
            Sub3GHM.GroupLevel = 4
            Sub3GHM.CoverData = CoverData
            Sub3GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub3GHM.ID = "Sub3"
        End If

        Dim tempstr As String
        ' The decimal radio buttons choose the format string. If none is checked, tempstr stays
        ' Nothing and the canvases receive Nothing as their format.
        If Me.NoDecimal.Checked Then
            tempstr = "0"
        Else
            If Me.OneDecimal.Checked Then
                tempstr = "0.0"
            Else
                If Me.TwoDecimals.Checked Then
                    tempstr = "0.00"
                Else
                    If Me.ThreeDecimals.Checked Then
                        tempstr = "0.000"
                    End If
                End If
            End If
        End If

        Dim tempi As Byte
        tempi = CurSelectionType 'MainSelectionGroup
        ' Selection types below 2 are not canvases, so the handler stops before building anything.
        ' Otherwise tempi becomes the group level; for example, type 4 gives 2 for the Sub canvas.
        If NewSelectedGroup < 2 Then
            Exit Sub
        Else
            tempi = NewSelectedGroup
            tempi -= 2
        End If

        Select Case tempi

            Case 0
                CurrentGHM = MajorGHM
                ' Each level passes its own Add All menu item as the sender to AddAllGroups_Click,
                ' which fills the target canvas with that level's groups.
                Call AddAllGroups_Click(AddAllMajorGroups, e)
            Case 1
                CurrentGHM = MinorGHM
                Call AddAllGroups_Click(AddAllMinorGroups, e)
            Case 2
                CurrentGHM = SubGHM
                Call AddAllGroups_Click(AddAllSubGroups, e)
            Case 3
                CurrentGHM = Sub2GHM
                Call AddAllGroups_Click(AddAllSub2Groups, e)
            Case 4
                CurrentGHM = Sub3GHM
                Call AddAllGroups_Click(AddAllSub3Groups, e)
        End Select

        If Not IsNothing(MajorGHM) Then _
         MajorGHM.NumericFormat = tempstr
        If Not IsNothing(MinorGHM) Then _
         MinorGHM.NumericFormat = tempstr
        If Not IsNothing(SubGHM) Then _
         SubGHM.NumericFormat = tempstr
        If Not IsNothing(Sub2GHM) Then _
         Sub2GHM.NumericFormat = tempstr
        If Not IsNothing(Sub3GHM) Then _
         Sub3GHM.NumericFormat = tempstr

        Dim tempint As Integer
        ' The grid's current row minus the six rows before the data gives the timestep index,
        ' clamped at 0. Row 9 gives 3, and rows 0 to 6 give 0.
        tempint = Me.PlotDataGrid.CurrentCell.RowIndex - 6
        If tempint < 0 Then tempint = 0
        CurrentGHM.ResynchronizeHeatFlows(tempi, tempint)

        ' The title and the build both use the selected tree node's text in upper case. A
        ' CurTimestep of Nothing becomes an empty string. The layout is drawn on a new Graphics
        ' that is disposed right afterwards.
        CurrentGHM.Title = "HeatMap for Group:" & TempTree.SelectedNode.Text.ToUpper
        If Not IsNothing(CurTimestep) Then
            CurrentGHM.CurTimeStep = CurTimestep
        Else
            CurrentGHM.CurTimeStep = ""
        End If
        CurrentGHM.MakeGHMforGroup(TempTree.SelectedNode.Text.ToUpper, tempi)
        GHMgp = PictureBox1.CreateGraphics
        CurrentGHM.DrawLayout(GHMgp)
        GHMgp.Dispose()

        If Not IsNothing(TempTree) Then
            If Not IsNothing(TempTree.SelectedNode) Then
                Dim myEvent As New System.Windows.Forms.TreeViewEventArgs(TempTree.SelectedNode)
                LastTempTreeNodeSelection = ""
                LastTempTreeSubmodelSelection = ""
                LastTempTreeSuperGroupSelection = ""
                LastTempTreeGroupSelection = ""
                LastTempTreeGroupLevel = 0
                TempTree_AfterSelect(TempTree, myEvent)
            End If
        End If

        PictureBox1.Refresh()
        Exit Sub

' On any error, the message names the method and CurNodeOrGroup is restored to its value at entry.
' Resume Next then continues with the statement after the one that failed.
makeGHMfgp_Err:
        MsgBox("Error in MakeGHMforGroup_Click Method:" & vbNewLine & Err.Description)
        CurNodeOrGroup = StoreCurNodeOrGroup
        Resume Next
    End Sub
    ''' <summary>
    ''' Rebuilds the current canvas for the selected tree group at the current selection level, with
    ''' five decimals, resynchronized to the grid's current timestep as in MakeGHMforGroup_Click.
    ''' Unlike that handler, it creates no canvases and does not replay the tree selection.
    ''' </summary>
    Private Sub AssignBijforSelectedGroup(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo makeGHMfgp_Err
        Dim StoreCurNodeOrGroup As String
        Dim Times As Single
        Dim NewX As Single, NewY As Single

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "MakeingGHMforGroup: " & sender.name

        StoreCurNodeOrGroup = CurNodeOrGroup

        Times = 0
        NewX = 0
        NewY = 0

        Dim NewSelectedGroup As Byte
        ' Selection type minus 2 gives the group level; for example, 3 (Minor) gives 1.
        NewSelectedGroup = CurSelectionType - 2

        CurrentGHM.NumericFormat = "0.00000"

        Dim tempint As Integer
        tempint = Me.PlotDataGrid.CurrentCell.RowIndex - 6
        If tempint < 0 Then tempint = 0
        CurrentGHM.ResynchronizeHeatFlows(NewSelectedGroup, tempint)

        CurrentGHM.MakeGHMforGroup(TempTree.SelectedNode.Text.ToUpper, NewSelectedGroup)
        PictureBox1.Refresh()
        Exit Sub

makeGHMfgp_Err:
        MsgBox("Error in MakeGHMforGroup_Click Method:" & vbNewLine & Err.Description)
        CurNodeOrGroup = StoreCurNodeOrGroup
        Resume Next
    End Sub
    ''' <summary>
    ''' Toggles the display of unconnected links on the selected box. The flag is set to the
    ''' opposite of the menu item's Checked state, so a checked item turns it off. Nothing changes
    ''' unless the selected object is a Box, and the item's own Checked state is not changed here.
    ''' </summary>
    Private Sub mnuShowLinUnconnected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles GHMShowLinUnconnected.Click, GHMShowRadUnconnected.Click
        If sender.text = "Show Lin Unconnected" Then
            If CurrentGHM.SelectedType = "Box" Then
                If GHMShowLinUnconnected.Checked Then
                    'disable
                    CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).ShowLinUnconnected = False
                Else
                    CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).ShowLinUnconnected = True
                End If
            End If
        End If

        If sender.text = "Show Rad+Rdk Unconnected" Then
            If CurrentGHM.SelectedType = "Box" Then
                If GHMShowRadUnconnected.Checked Then
                    'disable
                    CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).ShowRadUnconnected = False
                Else
                    CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).ShowRadUnconnected = True
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' One handler serves the check boxes of the preference tab and the decimal format. Each stores
    ''' its state in the preference it was loaded from (COVeR_Load), the preferences are saved, the
    ''' open canvas takes the drawing options, and the selection is replayed so the plot and grids
    ''' show the change. The settings InitializeComponent makes before the form exists are skipped.
    ''' </summary>
    Private Sub IncludeTemp_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeTemp.CheckedChanged, IncludeHeat.CheckedChanged, IncludeEnv.CheckedChanged, IncludeSink.CheckedChanged, IncludeCap.CheckedChanged, IncludeBL.CheckedChanged, LinkCanvasAndTreeSelection.CheckedChanged, SaveUndoActions.CheckedChanged, HighlightVisibleConnectors.CheckedChanged, DrawCompoundConnectors.CheckedChanged, CompactToolTip.CheckedChanged, RemoveEnvFromHeatToSpace.CheckedChanged, DrawSpecialHeatToSpace.CheckedChanged, CombineStructureAndInsulationBoxes.CheckedChanged, DecimalPlaces.SelectedIndexChanged
        On Error GoTo Err_Handler

        ' Changes raised before the window handle exists return here without storing or saving
        ' anything.
        If Not Me.IsHandleCreated Then Exit Sub
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "Preference_Changed: " & sender.name

' Normal flow falls into this label with Err.Number 0 and continues. An error raised earlier lands
' here with a non-zero number, shows the message and leaves the handler.
Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in IncludeTemp_CheckedChanged Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If

        ' Check boxes are stored as 1 or 0. DecimalPlaces stores its text as DecimalFormat.
        Select Case sender.name
            Case "IncludeTemp" : tarpSession.tarpPreference.IncludeTemperatures = IIf(IncludeTemp.Checked, 1, 0)
            Case "IncludeHeat" : tarpSession.tarpPreference.IncludeHeats = IIf(IncludeHeat.Checked, 1, 0)
            Case "IncludeEnv" : tarpSession.tarpPreference.IncludeEnvHeats = IIf(IncludeEnv.Checked, 1, 0)
            Case "IncludeSink" : tarpSession.tarpPreference.IncludeSinks = IIf(IncludeSink.Checked, 1, 0)
            Case "IncludeCap" : tarpSession.tarpPreference.IncludeCaps = IIf(IncludeCap.Checked, 1, 0)
            Case "IncludeBL" : tarpSession.tarpPreference.IncludeBackloads = IIf(IncludeBL.Checked, 1, 0)
            Case "LinkCanvasAndTreeSelection" : tarpSession.tarpPreference.LinkGroupSelection = IIf(LinkCanvasAndTreeSelection.Checked, 1, 0)
            ' Storing 0 here makes both UpdateUndoList and RestoreUndo return without acting.
            Case "SaveUndoActions" : tarpSession.tarpPreference.SaveUndoActions = IIf(SaveUndoActions.Checked, 1, 0)
            Case "HighlightVisibleConnectors" : tarpSession.tarpPreference.HighlightVisibleConnectors = IIf(HighlightVisibleConnectors.Checked, 1, 0)
            Case "DrawCompoundConnectors" : tarpSession.tarpPreference.DrawCompoundConnectors = IIf(DrawCompoundConnectors.Checked, 1, 0)
            Case "CompactToolTip" : tarpSession.tarpPreference.CompactToolTip = IIf(CompactToolTip.Checked, 1, 0)
            Case "RemoveEnvFromHeatToSpace" : tarpSession.tarpPreference.RemoveEnvFromHeatToSpace = IIf(RemoveEnvFromHeatToSpace.Checked, 1, 0)
            Case "DrawSpecialHeatToSpace" : tarpSession.tarpPreference.DrawSpecialHeatToSpace = IIf(DrawSpecialHeatToSpace.Checked, 1, 0)
            Case "CombineStructureAndInsulationBoxes" : tarpSession.tarpPreference.CombineStructureAndInsulationBoxes = IIf(CombineStructureAndInsulationBoxes.Checked, 1, 0)
            Case "DecimalPlaces" : tarpSession.tarpPreference.DecimalFormat = DecimalPlaces.Text
        End Select
        ' Only the three drawing options are copied onto the open canvas, and only when one
        ' exists.
        If Not IsNothing(CurrentGHM) Then
            CurrentGHM.DrawCompoundConnectors = tarpSession.tarpPreference.DrawCompoundConnectors
            CurrentGHM.DrawSpecialToSpace = tarpSession.tarpPreference.DrawSpecialHeatToSpace
            CurrentGHM.CombineStructureAndInsulationBoxes = tarpSession.tarpPreference.CombineStructureAndInsulationBoxes
        End If
        tarpSession.tarpPreferences.SavePreferences()

        ' The selection is replayed as ShowT_CheckedChanged does; without one the canvas is redrawn.
        If Not IsNothing(TempTree) AndAlso Not IsNothing(TempTree.SelectedNode) Then
            Dim tempArgs As New TreeViewEventArgs(TempTree.SelectedNode)
            LastTempTreeNodeSelection = ""
            LastTempTreeSubmodelSelection = ""
            LastTempTreeSuperGroupSelection = ""
            LastTempTreeGroupSelection = ""
            LastTempTreeGroupLevel = 0
            TempTree_AfterSelect(TempTree, tempArgs)
        Else
            PictureBox1.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Clears SuperGroupExpandedGroup when the node being collapsed is that remembered group
    ''' directly under the SuperGroups node. Collapsing a root node or any other node leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub TempTree_BeforeCollapse(sender As Object, e As TreeViewCancelEventArgs) Handles TempTree.BeforeCollapse
        If IsNothing(e.Node.Parent) Then Exit Sub
        If SuperGroupExpandedGroup <> "" Then
            If Not IsNothing(e.Node.Parent) Then
                If e.Node.Parent.Text = "SuperGroups" And e.Node.Text = SuperGroupExpandedGroup Then
                    SuperGroupExpandedGroup = ""
                End If
            End If
        End If
    End Sub
End Class
End Namespace
