' Reacts to menu and toolbar clicks on the COVeR form that choose what the heat-map boxes display,
' and opens plots for the selected connector or box. The global display handler keeps the menu
' checkmarks and toolbar push states in step, writes one display code into each heat-map level
' that exists, then repaints PictureBox1. The per-box handler stores a local override on the box
' selected in CurrentGHM, where 0 hands that box back to the global setting. The plot handlers
' fill a Plotting object with series for the selected item, generate its data and open it in a new
' coverPlotDisplay window. Most handlers first record their name in the CoverGUILog ring buffer.
Option Strict Off
Imports OpenTD
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region " ToolStrip Button Click Events "
    '.....These procedures are executed when the buttons are clicked.
    '.....They change the way bodies and compartments are displayed.

    Private Sub ShowAppliedHeat_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowTMax.Click, ShowTmin.Click, ShowTempAndHeat.Click, ShowEnvironment.Click, ShowNothing.Click, ShowAppliedHeat.Click, ShowTemperature.Click, ShowHeatImbalance.Click
        ' Logging errors jump to Err_, but the label is also reached by plain fall-through, so
        ' Err.Number tells the two cases apart. The handler stays armed afterwards, so an error
        ' anywhere later in the method also lands at Err_, shows the message and exits.
        On Error GoTo Err_
        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        ' Advances the ring index and wraps it back to 1 once it passes the array's upper bound.
        ' For example, with an upper bound of 100, an index of 100 becomes 101 and resets to 1, so
        ' slot 0 is never written here.
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then
            CoverGUIIndex = 1
        End If
        ' The name is read late-bound under Option Strict Off, recording which of the eight
        ' controls raised the click.
        CoverGUILog(CoverGUIIndex) = "ShowAppliedHeat_Click: " & sender.name

Err_:
        If Err.Number <> 0 Then
            MsgBox("Error in ShowAppliedHeat_Click Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If

        ' Matching is on the clicked item's visible text, so renaming a menu item breaks its case.
        ' Text that matches no case changes nothing but still triggers the repaint below.
        Select Case sender.text
            Case "Show Temp and Heat"
                ' Each case checks exactly one menu item and pushes exactly one toolbar button,
                ' clearing the other seven of each, so the two controls always show the same
                ' single choice.
                ShowTempAndHeat.Checked = True
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = False
                ShowTMax.Checked = False
                ShowTmin.Checked = False
                ShowEnvironment.Checked = False
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = True
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = False
                ' Each option writes its own power of two (1 applied heat, 2 imbalance, 4
                ' temperature, 8 Tmax, 16 Tmin, 32 temp and heat, 64 environment, 128 nothing).
                ' The value replaces the old one rather than being combined with it. Levels that
                ' are Nothing are skipped and keep no setting.
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 32
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 32
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 32
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 32
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 32
            Case "Show Applied Heat"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = True
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = False
                ShowTMax.Checked = False
                ShowTmin.Checked = False
                ShowEnvironment.Checked = False
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = True
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 1
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 1
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 1
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 1
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 1
            Case "Show Heat Imbalance"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = True
                ShowTemperature.Checked = False
                ShowTMax.Checked = False
                ShowTmin.Checked = False
                ShowEnvironment.Checked = False
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = True
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 2
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 2
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 2
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 2
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 2
            Case "Show Temperature"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = True
                ShowTMax.Checked = False
                ShowTmin.Checked = False
                ShowEnvironment.Checked = False
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = True
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 4
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 4
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 4
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 4
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 4
            Case "Show Tmax"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = False
                ShowTMax.Checked = True
                ShowTmin.Checked = False
                ShowEnvironment.Checked = False
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = True
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 8
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 8
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 8
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 8
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 8
            Case "Show Tmin"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = False
                ShowTMax.Checked = False
                ShowTmin.Checked = True
                ShowEnvironment.Checked = False
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = True
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 16
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 16
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 16
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 16
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 16
            Case "Show Environment"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = False
                ShowTMax.Checked = False
                ShowTmin.Checked = False
                ShowEnvironment.Checked = True
                ShowNothing.Checked = False
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = True
                ShowBoxNothing.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 64
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 64
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 64
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 64
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 64
            Case "Show Nothing (GroupBox)"
                ShowTempAndHeat.Checked = False
                ShowAppliedHeat.Checked = False
                ShowHeatImbalance.Checked = False
                ShowTemperature.Checked = False
                ShowTMax.Checked = False
                ShowTmin.Checked = False
                ShowEnvironment.Checked = False
                ShowNothing.Checked = True
                ShowBoxTQApplied.Pushed = False
                ShowBoxQApplied.Pushed = False
                ShowBoxImbalance.Pushed = False
                ShowBoxTemperature.Pushed = False
                ShowBoxTMax.Pushed = False
                ShowBoxTMin.Pushed = False
                ShowBoxEnvironment.Pushed = False
                ShowBoxNothing.Pushed = True
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowBoxValue = 128
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowBoxValue = 128
                If Not IsNothing(SubGHM) Then SubGHM.ShowBoxValue = 128
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowBoxValue = 128
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowBoxValue = 128
        End Select
        ' Without this repaint the new display choice would not appear until the picture box next
        ' redraws for some other reason.
        PictureBox1.Refresh()  'redraw the graphic display
    End Sub
#End Region

    ''' <summary>
    ''' Sets a display override on the selected box only. These codes run 0 to 8 in menu order and
    ''' do not match the global powers of two: Temp and Heat is 1 here but 32 globally, so the two
    ''' scales must not be mixed. This handler neither logs, traps errors nor repaints.
    ''' </summary>
    Private Sub ResetBoxDisplayToGlobal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResetBoxDisplayToGlobal.Click, SetBoxDisplayTempAndHeat.Click, SetBoxDisplayHeat.Click, SetBoxDisplayTemperature.Click, SetBoxDisplayTmax.Click, SetBoxDisplayTmin.Click, SetBoxDisplayImbalance.Click, SetBoxDisplayEnvironment.Click, SetBoxDisplayNothing.Click

        ' Acts only when a box is selected and its name is non-empty. VB's And evaluates both
        ' sides, so CurrentGHM must not be Nothing.
        If CurrentGHM.SelectedType = "Box" And CurrentGHM.SelectedObject <> "" Then
            Select Case sender.text
                Case "Reset This Box Display to Global"
                    ' Zero removes the local override so the box follows the global display code
                    ' again.
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 0
                Case "Set This Box Display to Temp and Heat"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 1
                Case "Set This Box Display to Applied Heat"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 2
                Case "Set This Box Display to Temperature"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 3
                Case "Set This Box Display to Tmax"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 4
                Case "Set This Box Display to Tmin"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 5
                Case "Set This Box Display to Imbalance"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 6
                Case "Set This Box Display to Environment"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 7
                Case "Set This Box Display to Nothing"
                    CurrentGHM.HMBoxes.item(CurrentGHM.SelectedObject, False).LocalBoxValue = 8
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns the selected connector to automatic drawing. This records an undo entry and
    ''' repaints.
    ''' </summary>
    Private Sub ConResetToAutoDraw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConResetToAutoDraw.Click
        On Error GoTo Err_
        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then
            CoverGUIIndex = 1
        End If
        CoverGUILog(CoverGUIIndex) = "ConResetToAutoDraw_Click"
Err_:
        If Err.Number <> 0 Then
            MsgBox("Error in ConRersetToAutoDraw_Click Method:" & Err.Description)
            Exit Sub
        End If

        ' Or is not short-circuit, so both conditions are evaluated. The handler does nothing
        ' while a plot is showing or when the selection is not a connector.
        If CurrentGHM.SelectedType <> "Connector" Or ShowingPlot Then Exit Sub
        With CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject)
            .AutoDraw = True
        End With
        ' Called after AutoDraw is set and before the repaint.
        Call UpdateUndoList()
        PictureBox1.Refresh()
    End Sub

    ''' <summary>
    ''' Serves four plot menu items that share one layout: the temperature of each end box plus one
    ''' heat-flow series whose kind comes from the clicked item's text.
    ''' </summary>
    Private Sub PlotTotHeatFlow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotRadkHeatFlow.Click, PlotTotHeatFlow.Click, PlotLinHeatFlow.Click, PlotRadHeatFlow.Click
        On Error GoTo Err_
        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then
            CoverGUIIndex = 1
        End If
        CoverGUILog(CoverGUIIndex) = "PlotTotHeatFlow_Click: " & sender.name

Err_:
        If Err.Number <> 0 Then
            MsgBox("Error in PlotTotHeatFlow_Click Method:" & Err.Description)
            Exit Sub
        End If

        If Not CurrentGHM.SelectedType = "Connector" Then Exit Sub
        ' CByte raises an overflow unless CurSelectionType - 2 falls in 0..255. For example, a
        ' value of 1 gives -1, and the armed error handler then shows the message and exits before
        ' any plot is built.
        Dim TotalHeatFlow(,) As Single = CoverData.BHF.MakeHeatFlowTransient(CByte(CurSelectionType - 2), CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxStart, CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxEnd)
        Dim Plot As New Plotting(CoverData)
        ' ReDim with upper bound 2 gives three series, indexes 0 to 2.
        ReDim Plot.Series(2)
        ' The label is indented by two spaces per group level. At GroupLevel 3, for instance, the
        ' start box name gets six leading spaces. Series 1 repeats this for the end box in red.
        Plot.Series(0) = New Plotting.PlotSeries("Grp", "T", Space(CurrentGHM.GroupLevel * 2) & CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxStart, CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxStart & ".T", "Solid", "Blue", False, 1, True)
        Plot.Series(1) = New Plotting.PlotSeries("Grp", "T", Space(CurrentGHM.GroupLevel * 2) & CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxEnd, CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxEnd & ".T", "Solid", "Red", False, 1, True)
        ' The heat-flow series is named "start->end" and starts as total heat flow. The If chain
        ' below may change its type and label.
        Plot.Series(2) = New Plotting.PlotSeries("Grp", "HF", CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxStart & "->" & CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxEnd, CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxStart & "->" & CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).BoxEnd & ".Q", "Ditted", "Blue", True, 2, True)
        ' Text that matches none of the four branches leaves the series as constructed, with type
        ' "HF".
        If sender.text = "Plot Total Heat Flow" Then
            Plot.Series(2).DataType = "HF"
            Plot.Series(2).Label = "Tot Heat"
        ElseIf sender.text = "Plot Linear Heat Flow" Then
            Plot.Series(2).DataType = "HFL"
            Plot.Series(2).Label = "Lin Heat"
        ElseIf sender.text = "Plot Radiative Heat Flow" Then
            Plot.Series(2).DataType = "HFR"
            Plot.Series(2).Label = "Rad Heat"
        ElseIf sender.text = "Plot Radk Heat Flow" Then
            Plot.Series(2).DataType = "HFK"
            Plot.Series(2).Label = "Radk Heat"
        End If
        ' Runs after the type choice above, so the generated data reflects the selected heat-flow
        ' kind.
        Plot.GeneratePlotData(0.001, "Type then Heat")
        Plot.DefinePlotAxes(0, 0, 0, 0, 0, 0, 0, 0)
        Plot.PlotTitle = "Heat Flow for Connector"
        ' Show is non-modal, so each click opens another independent plot window and the handler
        ' returns at once.
        Dim D As New coverPlotDisplay(Plot)
        D.Show()
    End Sub

    ''' <summary>
    ''' Plots one selected group box: Tmin and Tmax as dashed bounds around the solid temperature
    ''' line, plus its heat as a fourth series with different trailing arguments.
    ''' </summary>
    Private Sub PlotGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PlotGroup.Click
        On Error GoTo Err_
        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then
            CoverGUIIndex = 1
        End If
        CoverGUILog(CoverGUIIndex) = "PlotGroup_Click: " & sender.name

Err_:
        If Err.Number <> 0 Then
            MsgBox("Error in PlotTotHeatFlow_Click Method:" & Err.Description)
            Exit Sub
        End If

        ' Only box selections are plotted. Any other selection type returns without opening a
        ' window.
        If CurrentGHM.SelectedType <> "Box" Then Exit Sub
        Dim Plot As New Plotting(CoverData)
        ' An upper bound of 3 gives four series, indexes 0 to 3, one per quantity set below.
        ReDim Plot.Series(3)
        Plot.Series(0) = New Plotting.PlotSeries("Grp", "Tmin", CurrentGHM.SelectedObject, "Tmin", "Dashed", "Blue", False, 1, True)
        Plot.Series(1) = New Plotting.PlotSeries("Grp", "Temp", CurrentGHM.SelectedObject, "Temp", "Solid", "Black", False, 1, True)
        Plot.Series(2) = New Plotting.PlotSeries("Grp", "Tmax", CurrentGHM.SelectedObject, "Tmax", "Dashed", "Red", False, 1, True)
        Plot.Series(3) = New Plotting.PlotSeries("Grp", "Heat", CurrentGHM.SelectedObject, "Heat", "Solid", "Red", True, 2, True)
        Plot.GeneratePlotData(0.001, "Type then Heat")
        Plot.DefinePlotAxes(0, 0, 0, 0, 0, 0, 0, 0)
        ' The title carries the selected box name so several open plot windows can be told apart.
        Plot.PlotTitle = "GroupBox: " & CurrentGHM.SelectedObject
        Dim D As New coverPlotDisplay(Plot)
        D.Show()
    End Sub
End Class
End Namespace
