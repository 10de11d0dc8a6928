' Handles clicks on the plot property grid and keeps the plot series and the heat-flow displays in
' step with it. A left click in rows 1–4 of a series column cycles that setting forward, and a
' shift-left click cycles it backward. The grid is then copied into CoverPlot.Series and the plot
' box is repainted. A click on row 5 or lower calls ResynchHeatFlows_Click, which builds the
' heat-flow matrix for the timestep picked by the current row and pushes that timestep into each
' existing GHM object, after which the heat-flow grid and tree are refreshed. Both handlers record
' themselves in the CoverGUILog ring buffer and report errors in a message box.
Option Strict Off
Option Explicit On

Imports OpenTDv63
Imports Microsoft.Office.Interop.Excel

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Columns from 2 onward each describe one plot series: row 0 is the source, rows 1–4 are the
    ''' visible flag, line colour, line type and axis, and row 5 is the label. Rows from 6 down
    ''' stand for timesteps.
    ''' </summary>
    Private Sub PlotDataGrid_CellMouseClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PlotDataGrid.CellMouseClick
        On Error GoTo ErrorHandler
        ' CoverGUILog is used as a ring buffer: the index advances once per call and goes back to
        ' 1 after passing the upper bound, so slot 0 is never written here.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "PlotDataGrid_CellMouseClick"
' Normal flow falls through this label with Err.Number zero and runs the Else body. An error in
' that body jumps back here, so the message is shown and the rest of the body is skipped.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in PlotDataGrid_CellMouseClick Method:" & vbCrLf & Err.Description)
        Else
            ' Holding Shift picks the backward-cycling branch below, and any of the four Shift
            ' flags in ModifierKeys counts.
            Dim shift As Boolean
            If (ModifierKeys And Keys.Shift) <> 0 Then shift = True
            If (ModifierKeys And Keys.LShiftKey) <> 0 Then shift = True
            If (ModifierKeys And Keys.ShiftKey) <> 0 Then shift = True
            If (ModifierKeys And Keys.RShiftKey) <> 0 Then shift = True
            On Error GoTo ErrorHandler

            Dim SeriesIndex As Integer
            ' The position comes from CurrentCell, not from e. ColIndex is later reused as a loop
            ' counter, so the clicked column is lost after the Select Case.
            Dim ColIndex As Integer = PlotDataGrid.CurrentCell.ColumnIndex
            Dim RowIndex As Integer
            RowIndex = PlotDataGrid.CurrentCell.RowIndex
            With PlotDataGrid
                ' Row 0 passes this test but has no Case, so a click on a source cell only
                ' reapplies the grid and redraws.
                If e.Button = MouseButtons.Left And Not shift And RowIndex < 5 And ColIndex > 1 Then 'clicked in the right cells of the datagrid on assoc. tab
                    Select Case RowIndex
                        Case 1 'Visible
                            ' Any value other than "No", blank included, becomes "No", so one
                            ' click always leaves Yes or No.
                            If .Rows(1).Cells(ColIndex).Value = "No" Then .Rows(1).Cells(ColIndex).Value = "Yes" Else .Rows(1).Cells(ColIndex).Value = "No"
                        Case 2 'LineColor
                            Dim i As Integer
                            ' Moves to the next PlotColors entry and wraps from last to first. For
                            ' example, with four colours, index 3 becomes index 0. GoTo
                            ' CellValueSet skips the fallback below.
                            For i = 0 To PlotColors.GetUpperBound(0)
                                If PlotColors(i).Name = .Rows(2).Cells(ColIndex).Value Then
                                    If i = PlotColors.GetUpperBound(0) Then
                                        .Rows(2).Cells(ColIndex).Value = PlotColors(0).Name
                                    Else
                                        .Rows(2).Cells(ColIndex).Value = PlotColors(i + 1).Name
                                    End If
                                    GoTo CellValueSet
                                End If
                            Next
                            ' Reached only when no name matched, because the For loop then leaves
                            ' i one past the upper bound. The cell resets to the first colour.
                            If i = PlotColors.GetUpperBound(0) + 1 Then .Rows(2).Cells(ColIndex).Value = PlotColors(0).Name
CellValueSet:
                        Case 3 'LineType
                            ' Forward cycle through the eight line-type names. An unknown or empty
                            ' value restarts at "Solid".
                            Select Case .Rows(3).Cells(ColIndex).Value
                                Case "Solid" : .Rows(3).Cells(ColIndex).Value = "Dashed"
                                Case "Dashed" : .Rows(3).Cells(ColIndex).Value = "Dotted"
                                Case "Dotted" : .Rows(3).Cells(ColIndex).Value = "Ditted"
                                Case "Ditted" : .Rows(3).Cells(ColIndex).Value = "DashDot"
                                Case "DashDot" : .Rows(3).Cells(ColIndex).Value = "DashDit"
                                Case "DashDit" : .Rows(3).Cells(ColIndex).Value = "DashDotDot"
                                Case "DashDotDot" : .Rows(3).Cells(ColIndex).Value = "DashDitDit"
                                Case "DashDitDit" : .Rows(3).Cells(ColIndex).Value = "Solid"
                                Case Else : .Rows(3).Cells(ColIndex).Value = "Solid"
                            End Select
                        Case 4 'Axis
                            If .Rows(4).Cells(ColIndex).Value = "Pri" Then .Rows(4).Cells(ColIndex).Value = "Sec" Else .Rows(4).Cells(ColIndex).Value = "Pri"
                    End Select
                    ' Series are matched to columns by comparing Label with row 5, so column order
                    ' need not follow series order. A series whose label is in no column keeps its
                    ' old settings.
                    For SeriesIndex = 0 To CoverPlot.Series.GetUpperBound(0)
                        For ColIndex = 2 To PlotDataGrid.Columns.Count - 1
                            If CoverPlot.Series(SeriesIndex).Label = PlotDataGrid.Rows(5).Cells(ColIndex).Value Then
                                CoverPlot.Series(SeriesIndex).Source = PlotDataGrid.Rows(0).Cells(ColIndex).Value
                                ' Visible is true only for exactly "Yes", while PlotOnSecAxis is
                                ' true for anything other than "Pri".
                                CoverPlot.Series(SeriesIndex).Visible = IIf(PlotDataGrid.Rows(1).Cells(ColIndex).Value = "Yes", True, False)
                                CoverPlot.Series(SeriesIndex).LineColor = PlotDataGrid.Rows(2).Cells(ColIndex).Value
                                CoverPlot.Series(SeriesIndex).LineType = PlotDataGrid.Rows(3).Cells(ColIndex).Value
                                CoverPlot.Series(SeriesIndex).PlotOnSecAxis = IIf(PlotDataGrid.Rows(4).Cells(ColIndex).Value = "Pri", False, True)
                                CoverPlot.Series(SeriesIndex).Label = PlotDataGrid.Rows(5).Cells(ColIndex).Value
                            End If
                        Next
                    Next
                    ' Set default title to the Cover2000 object's name
                    CoverPlot.PlotTitle = CurNodeOrGroup
                    ' Only change the name if it is blank
                    If CurNodeOrGroup = "" Then CoverPlot.PlotTitle = PlotDataGrid.Rows(0).Cells(2).Value.trim()
                    ' The axes are rebuilt from the stored PlotX/PlotY limits, and Refresh
                    ' repaints with the changed series.
                    CoverPlot.DefinePlotAxes(PlotX1, PlotX2, PlotY1, PlotY2, 0, 0, PlotXSub, PlotYSub)
                    PictureBox1.Refresh()
                ElseIf e.Button = MouseButtons.Left And shift And RowIndex < 5 And ColIndex > 1 Then
                    Select Case RowIndex
                        Case 1 'Visible
                            If .Rows(1).Cells(ColIndex).Value = "No" Then .Rows(1).Cells(ColIndex).Value = "Yes" Else .Rows(1).Cells(ColIndex).Value = "No"
                        Case 2 'LineColor
                            Dim i As Integer
                            For i = 0 To PlotColors.GetUpperBound(0)
                                If PlotColors(i).Name = .Rows(2).Cells(ColIndex).Value Then
                                    ' Steps back one colour and wraps from first to last. For
                                    ' example, with five colours, index 0 becomes index 4.
                                    If i = 0 Then
                                        .Rows(2).Cells(ColIndex).Value = PlotColors(PlotColors.GetUpperBound(0)).Name
                                    Else
                                        .Rows(2).Cells(ColIndex).Value = PlotColors(i - 1).Name
                                    End If
                                    GoTo CellValueSet2
                                End If
                            Next
                            If i = PlotColors.GetUpperBound(0) + 1 Then .Rows(2).Cells(ColIndex).Value = PlotColors(0).Name
CellValueSet2:
                        Case 3 'LineType
                            ' Each name goes to its predecessor, so "Solid" wraps to "DashDitDit",
                            ' and unknown values become "Solid".
                            Select Case .Rows(3).Cells(ColIndex).Value
                                Case "Solid" : .Rows(3).Cells(ColIndex).Value = "DashDitDit"
                                Case "Dashed" : .Rows(3).Cells(ColIndex).Value = "Solid"
                                Case "Dotted" : .Rows(3).Cells(ColIndex).Value = "Dashed"
                                Case "Ditted" : .Rows(3).Cells(ColIndex).Value = "Dotted"
                                Case "DashDot" : .Rows(3).Cells(ColIndex).Value = "Ditted"
                                Case "DashDit" : .Rows(3).Cells(ColIndex).Value = "DashDot"
                                Case "DashDotDot" : .Rows(3).Cells(ColIndex).Value = "DashDit"
                                Case "DashDitDit" : .Rows(3).Cells(ColIndex).Value = "DashDotDot"
                                Case Else : .Rows(3).Cells(ColIndex).Value = "Solid"
                            End Select
                    End Select
                    ' Column c feeds Series(c - 2), so column 2 drives Series(0). The row 5 labels
                    ' overwrite the series labels instead of being matched.
                    For ColIndex = 2 To PlotDataGrid.Columns.Count - 1
                        CoverPlot.Series(ColIndex - 2).Source = PlotDataGrid.Rows(0).Cells(ColIndex).Value
                        CoverPlot.Series(ColIndex - 2).Visible = IIf(PlotDataGrid.Rows(1).Cells(ColIndex).Value = "Yes", True, False)
                        CoverPlot.Series(ColIndex - 2).LineColor = PlotDataGrid.Rows(2).Cells(ColIndex).Value
                        CoverPlot.Series(ColIndex - 2).LineType = PlotDataGrid.Rows(3).Cells(ColIndex).Value
                        CoverPlot.Series(ColIndex - 2).PlotOnSecAxis = IIf(PlotDataGrid.Rows(4).Cells(ColIndex).Value = "Pri", False, True)
                        CoverPlot.Series(ColIndex - 2).Label = PlotDataGrid.Rows(5).Cells(ColIndex).Value
                    Next
                    ' Set default title to the Cover2000 object's name
                    CoverPlot.PlotTitle = CurNodeOrGroup
                    If ShowingPlot Then
                        CoverPlot.DefinePlotAxes(PlotX1, PlotX2, PlotY1, PlotY2, 0, 0, PlotXSub, PlotYSub)
                        PictureBox1.Refresh()
                    End If
                ElseIf RowIndex >= 5 Then
                    ' Reached for the label row or any timestep row, with any mouse button and
                    ' with or without Shift.
                    Dim RefreshGrid As Boolean = False
                    ' A single selected cell always triggers the refresh. With several cells
                    ' selected, it triggers only when a cell after the first lies in column 1
                    ' while the first lies in another column.
                    If PlotDataGrid.SelectedCells.Count = 1 Then
                        RefreshGrid = True
                    Else
                        For SeriesIndex = 1 To PlotDataGrid.SelectedCells.Count - 1
                            If PlotDataGrid.SelectedCells(SeriesIndex).ColumnIndex <> PlotDataGrid.SelectedCells(0).ColumnIndex Then
                                If PlotDataGrid.SelectedCells(SeriesIndex).ColumnIndex = 1 Then RefreshGrid = True
                            End If
                        Next
                    End If
                    If RefreshGrid Then
                        ' For row 5 this returns at once, because its timestep index is negative.
                        ResynchHeatFlows_Click(ResynchHeatFlows, New System.EventArgs)
                        Dim tempRowIndex As Integer
                        ' Row 6 is timestep 0, so row 9 gives 3. Row 5 gives -1, which skips the
                        ' column selection.
                        tempRowIndex = PlotDataGrid.CurrentCell.RowIndex - 6
                        If tempRowIndex > -1 And tarpSession.tarpPreference.ShowMatrixHeatFlows = 0 Then
                            ' With matrix heat flows off, the target HeatFlowGrid column starts at
                            ' 5, or at 6 when row 6 column 5 reads "Bij".
                            tempRowIndex = 5
                            If HeatFlowGrid.Rows(6).Cells(5).Value = "Bij" Then tempRowIndex = 6
                            ' The timestep offset is added once for each of ShowT, ShowG and ShowQ
                            ' that is checked. For example, row 8 (offset 2) with "Bij" and ShowT
                            ' and ShowQ checked gives 6 + 2 + 2 = 10.
                            If ShowT.Checked Then tempRowIndex = tempRowIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                            If ShowG.Checked Then tempRowIndex = tempRowIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                            If ShowQ.Checked Then tempRowIndex = tempRowIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)

                            ' TempTree_AfterSelect runs before the cell is selected when the
                            ' computed column lies past the grid's columns or when row 6 column 2
                            ' does not read "Plot".
                            If (tempRowIndex >= HeatFlowGrid.ColumnCount) Or (HeatFlowGrid.Rows(6).Cells(2).Value <> "Plot") Then
                                TempTree_AfterSelect(TempTree, Nothing)
                            End If
                            HeatFlowGrid.CurrentCell = HeatFlowGrid.Rows(7).Cells(tempRowIndex)
                        ElseIf tarpSession.tarpPreference.ShowMatrixHeatFlows <> 0 Then
                        End If
                        PictureBox1.Refresh()
                        ' TempTree_AfterSelect runs again after every refresh, including rows
                        ' where no heat-flow column was chosen.
                        TempTree_AfterSelect(TempTree, Nothing)
                    End If
                End If
            End With
        End If
    End Sub

    ''' <summary>
    ''' Called from the ResynchHeatFlows button and directly from PlotDataGrid_CellMouseClick. It
    ''' works on the timestep given by PlotDataGrid's current row and updates whichever of the ten
    ''' GHM objects exist.
    ''' </summary>
    Private Sub ResynchHeatFlows_Click(sender As Object, e As EventArgs) Handles ResynchHeatFlows.Click
        ' CheckPoint is set before each stage, so an error message names the last stage reached.
        Dim CheckPoint As String = ""
        Dim TimeStepIndex As Integer
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "HeatSynchHeatFlows_Click"
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in ResynchHeatFlows_Click Method:" & Err.Description & vbCrLf & "Last checkpoint reached:" & vbCrLf & CheckPoint)
        Else

            CheckPoint = "Setting TimeStepIndex"
            ' Rows 0–5 are property rows, so a click there gives a negative index and the method
            ' returns with nothing changed.
            TimeStepIndex = PlotDataGrid.CurrentCell.RowIndex - 6

            If TimeStepIndex < 0 Then Exit Sub

            CheckPoint = "Setting Current Timestep"
            ' Without temperature data no timestep can be resolved, so only a message is shown.
            If IsNothing(CoverData.Temps) Then
                MsgBox("CoverTemps is nothing - exiting")
            Else
                CheckPoint = "Making HeatFlowMatrix"

                ' MakeHeatFlowMatrix gets the selection type minus one. When nothing is selected,
                ' the method returns before any GHM object is touched or the picture is redrawn.
                If CurSelectionType <> vbTSGTG.None Then
                    CoverData.BHF.MakeHeatFlowMatrix(CurSelectionType - 1, TimeStepIndex)
                    CheckPoint = "HeatFlowMatrix Made"
                Else
                    Exit Sub
                End If

                ' An index equal to NoTimesteps stands for the row after the last timestep, shown
                ' as "Avg". For example, with 10 timesteps, index 10 gives "Avg" and index 3 gives
                ' TimeSteps(3).
                If Not TimeStepIndex = CoverData.Temps.NoTimesteps Then CurTimestep = CoverData.Temps.TimeSteps(TimeStepIndex) Else CurTimestep = "Avg"

                ' Set the Major GHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(MajorGHM) Then
                    CheckPoint = "Setting Current Timestep for MajorGHM"
                    ' The timestep name is assigned first and then replaced by "Avg" for the
                    ' NoTimesteps row, matching CurTimestep above.
                    MajorGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        MajorGHM.CurTimeStep = "Avg"
                    End If
                    ' An object is resynchronised only when it has boxes. The first argument is a
                    ' fixed code per object: 0–4 for the five objects up to Sub3GHM, in order.
                    If MajorGHM.HMBoxes.Count > 0 Then MajorGHM.ResynchronizeHeatFlows(0, TimeStepIndex)
                End If

                ' Set the Minor SubGHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(MinorGHM) Then
                    CheckPoint = "Setting Current Timestep for MinorGHM"
                    MinorGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        MinorGHM.CurTimeStep = "Avg"
                    End If
                    If MinorGHM.HMBoxes.Count > 0 Then MinorGHM.ResynchronizeHeatFlows(1, TimeStepIndex)
                End If
                ' Set the Normal Man SubGHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(SubGHM) Then
                    CheckPoint = "Setting Current Timestep for SubGHM"
                    SubGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        SubGHM.CurTimeStep = "Avg"
                    End If
                    If SubGHM.HMBoxes.Count > 0 Then SubGHM.ResynchronizeHeatFlows(2, TimeStepIndex)
                End If

                ' Set the Second Normal Man SubGHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(Sub2GHM) Then
                    CheckPoint = "Setting Current Timestep for Sub2GHM"
                    Sub2GHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        Sub2GHM.CurTimeStep = "Avg"
                    End If
                    If Sub2GHM.HMBoxes.Count > 0 Then Sub2GHM.ResynchronizeHeatFlows(3, TimeStepIndex)
                End If

                ' Set the Third Normal Man SubGHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(Sub3GHM) Then
                    CheckPoint = "Setting Current Timestep for Sub2GHM"
                    Sub3GHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        Sub3GHM.CurTimeStep = "Avg"
                    End If
                    If Sub3GHM.HMBoxes.Count > 0 Then Sub3GHM.ResynchronizeHeatFlows(4, TimeStepIndex)
                End If


                ' The Super objects repeat the same steps with codes 10 to 14, in the same order.
                If Not IsNothing(MajorSuperGHM) Then
                    CheckPoint = "Setting Current Timestep for MajorSuperGHM"
                    MajorSuperGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        MajorSuperGHM.CurTimeStep = "Avg"
                    End If
                    If MajorSuperGHM.HMBoxes.Count > 0 Then MajorSuperGHM.ResynchronizeHeatFlows(10, TimeStepIndex)
                End If

                If Not IsNothing(MinorSuperGHM) Then
                    CheckPoint = "Setting Current Timestep for MinorSuperGHM"
                    MinorSuperGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        MinorSuperGHM.CurTimeStep = "Avg"
                    End If
                    If MinorSuperGHM.HMBoxes.Count > 0 Then MinorSuperGHM.ResynchronizeHeatFlows(11, TimeStepIndex)
                End If

                If Not IsNothing(SubSuperGHM) Then
                    CheckPoint = "Setting Current Timestep for SubSuperGHM"
                    SubSuperGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        SubSuperGHM.CurTimeStep = "Avg"
                    End If
                    If SubSuperGHM.HMBoxes.Count > 0 Then SubSuperGHM.ResynchronizeHeatFlows(12, TimeStepIndex)
                End If

                ' Set the Second Normal Man SubGHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(Sub2SuperGHM) Then
                    CheckPoint = "Setting Current Timestep for Sub2SuperGHM"
                    Sub2SuperGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        Sub2SuperGHM.CurTimeStep = "Avg"
                    End If
                    If Sub2SuperGHM.HMBoxes.Count > 0 Then Sub2SuperGHM.ResynchronizeHeatFlows(13, TimeStepIndex)
                End If

                ' Set the Third Normal Man SubGHM object to the current Timestep
                ' and resynchronize its heat flows
                If Not IsNothing(Sub3SuperGHM) Then
                    CheckPoint = "Setting Current Timestep for Sub2GHM"
                    Sub3SuperGHM.CurTimeStep = CoverData.Temps.TimeSteps(TimeStepIndex)
                    If TimeStepIndex = CoverData.Temps.NoTimesteps Then
                        Sub3SuperGHM.CurTimeStep = "Avg"
                    End If
                    If Sub3SuperGHM.HMBoxes.Count > 0 Then Sub3SuperGHM.ResynchronizeHeatFlows(14, TimeStepIndex)
                End If
                ' A single repaint after all objects have been updated.
                PictureBox1.Refresh()
            End If
        End If
    End Sub

End Class
End Namespace
