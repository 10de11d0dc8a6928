' Drives the main form's status bar and a few form events. A timer tick saves a backup copy of the
' layout when it is due. It then reads a bit mask of running background calculations from
' CoverData.QueryThreads and makes each running calculation's panel blink in step, while idle
' panels show a steady label. A click on the group or submodel heat-flow panel uses the text the
' timer last wrote there to choose its action: it either writes the finished results to a file
' next to the cover file, or stops the running calculation and loads earlier results from that
' file. The click, resize, activate and clone handlers add their name to the shared CoverGUILog
' ring once their early checks pass.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports TARP.GraphicalHMObjects
Imports TARP.tarpSession

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form


    Private Sub Timer1_Tick(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        On Error GoTo ErrorHandler
' On a normal tick this label is reached by falling through, so Err.Number is 0 and the Else
' branch does the work. A runtime error inside that branch jumps back here with Err.Number set,
' shows the message and ends the tick.
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in Timer1_Tick Method:" & vbCrLf & Err.Description)
        Else

            'This is the GUI Update timer that displays to the user what is happening in the calculations
            'All other calculations in other classes are preformed in background threads.
            Dim ThreadRunState As Integer
            ' Shared by every panel in one tick. It stays 0 until the first running calculation's
            ' panel picks a phase: 1 blanks the panel this tick and 2 shows its label. Later
            ' running panels copy that phase, so all blinking panels flash together.
            Dim LedTracker As Byte
            Dim TmpVar As Boolean

            ' Without the calculation objects there is nothing to report, so the whole tick is
            ' skipped, autosave included.
            If IsNothing(CoverData) Then Exit Sub
            If IsNothing(CoverData.BHF) Then Exit Sub

            'Check to see if the interval is 0 which means do not auto save
            If tarpPreference.AutoSaveInterval Then
                ' DateDiff counts the minute boundaries crossed since the last save. With an
                ' interval of 5, the backup is written once 6 boundaries have passed. LastSaveTime
                ' is reset even when no file ends up being written.
                If DateDiff(DateInterval.Minute, LastSaveTime, Now) > tarpPreference.AutoSaveInterval Then
                    LastSaveTime = Now()
                    If Not IsNothing(CurrentGHM) Then
                        If CurrentGHM.LayoutFilename <> "" Then
                            ' A backup is only written when the layout file already exists on
                            ' disk. ".clo" is replaced without regard to case, so "plant.CLO"
                            ' becomes "plant_Backup.clo".
                            If Dir(CurrentGHM.LayoutFilename, FileAttribute.Normal) <> "" Then
                                'Save Last Copy of file as backup
                                CurrentGHM.SaveLayout(Replace(CurrentGHM.LayoutFilename, ".clo", "_Backup.clo", , , CompareMethod.Text))
                            End If
                        End If
                    End If
                End If
            End If

            TmpVar = True
            LedTracker = 0

            ' Each bit selects one panel: 2, 4 and 8 go to panels 8 to 10; 16 through 512 go to
            ' panels 11 to 16; 1 goes to 17; 1024 to 18; 2048 to 19. For example, 1026 sets bits 2
            ' and 1024, so only panels 8 and 18 blink.
            ThreadRunState = CoverData.QueryThreads

            ' EndTime is stamped once, on the first idle tick after a start. After that it is no
            ' longer earlier than StartTime, so later idle ticks leave it alone until StartTime
            ' moves forward again.
            If ThreadRunState = 0 And (StartTime > EndTime) Then
                EndTime = Now()
            End If

            ' The blink works by toggling. A blank panel (" ") switches to its label and a panel
            ' showing its label goes blank. Any other text, such as the two-space marker, gets the
            ' label directly and leaves the phase for a later panel to choose.
            If (ThreadRunState And 2) = 2 Then
                If Status.Panels.Item(8).Text = " " Then
                    If LedTracker = 0 Then
                        LedTracker = 2
                    End If
                ElseIf Status.Panels.Item(8).Text = "Sub T" Then
                    If LedTracker = 0 Then
                        LedTracker = 1
                    End If
                Else
                    Status.Panels.Item(8).Text = "Sub T"
                End If

                If LedTracker = 1 Then Status.Panels.Item(8).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(8).Text = "Sub T"
            Else
                ' When idle, the panel shows a steady label, unless it holds the two-space marker,
                ' which is left untouched.
                If Status.Panels.Item(8).Text <> "  " Then Status.Panels.Item(8).Text = "Sub T"
            End If

            If (ThreadRunState And 4) = 4 Then
                If Status.Panels.Item(9).Text = " " Then
                    If LedTracker = 0 Then
                        LedTracker = 2
                    End If
                ElseIf Status.Panels.Item(9).Text = "Sub Q" Then
                    If LedTracker = 0 Then
                        LedTracker = 1
                    End If
                Else
                    Status.Panels.Item(9).Text = "Sub Q"
                End If

                If LedTracker = 1 Then Status.Panels.Item(9).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(9).Text = "Sub Q"
            Else
                If Status.Panels.Item(9).Text <> "  " Then Status.Panels.Item(9).Text = "Sub Q"
            End If

            If (ThreadRunState And 8) = 8 Then
                If Status.Panels.Item(10).Text = " " Then
                    If LedTracker = 0 Then
                        LedTracker = 2
                    End If
                ElseIf Status.Panels.Item(10).Text = "Sub C" Then
                    If LedTracker = 0 Then
                        LedTracker = 1
                    End If
                Else
                    Status.Panels.Item(10).Text = "Sub C"
                End If

                If LedTracker = 1 Then Status.Panels.Item(10).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(10).Text = "Sub C"
            Else
                If Status.Panels.Item(10).Text <> "  " Then Status.Panels.Item(10).Text = "Sub C"
            End If

            ' The group panels add a third state. A running panel 11 that holds the two-space
            ' marker sets LedTracker to 3. Phase 3 matches neither the blank step nor the label
            ' step, so later running group panels keep their text, and idle ones are not
            ' relabelled.
            If (ThreadRunState And 16) = 16 Then
                Select Case Status.Panels.Item(11).Text
                    Case " "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "  "
                        If LedTracker = 0 Then
                            LedTracker = 3
                        End If
                    Case "Grp T"
                        If LedTracker = 0 Then
                            LedTracker = 1
                        End If
                    Case Else
                        Status.Panels.Item(11).Text = "Grp T"
                End Select

                If LedTracker = 1 Then Status.Panels.Item(11).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(11).Text = "Grp T"
            Else
                ' The idle reset is skipped while LedTracker is 3, so a marker set this tick on
                ' panel 11 also holds the idle group panels.
                If LedTracker <> 3 And Status.Panels.Item(11).Text <> "  " Then Status.Panels.Item(11).Text = "Grp T"
            End If

            If (ThreadRunState And 32) = 32 Then
                Select Case Status.Panels.Item(12).Text
                    Case " "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    ' Unlike panel 11, a two-space marker here is treated like a blank and starts
                    ' the label phase.
                    Case "  "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "Grp Q"
                        If LedTracker = 0 Then
                            LedTracker = 1
                        End If
                    Case Else
                        Status.Panels.Item(12).Text = "Grp Q"
                End Select

                If LedTracker = 1 Then Status.Panels.Item(12).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(12).Text = "Grp Q"
            Else
                If LedTracker <> 3 And Status.Panels.Item(12).Text <> "  " Then Status.Panels.Item(12).Text = "Grp Q"
            End If

            If (ThreadRunState And 64) = 64 Then
                Select Case Status.Panels.Item(13).Text
                    Case " "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "  "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "Grp C"
                        If LedTracker = 0 Then
                            LedTracker = 1
                        End If
                    Case Else
                        Status.Panels.Item(13).Text = "Grp C"
                End Select

                If LedTracker = 1 Then Status.Panels.Item(13).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(13).Text = "Grp C"
            Else
                If LedTracker <> 3 And Status.Panels.Item(13).Text <> "  " Then Status.Panels.Item(13).Text = "Grp C"
            End If

            If (ThreadRunState And 128) = 128 Then
                Select Case Status.Panels.Item(14).Text
                    Case " "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "  "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "Grp Env"
                        If LedTracker = 0 Then
                            LedTracker = 1
                        End If
                    Case Else
                        Status.Panels.Item(14).Text = "Grp Env"
                End Select

                If LedTracker = 1 Then Status.Panels.Item(14).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(14).Text = "Grp Env"
            Else
                If LedTracker <> 3 And Status.Panels.Item(14).Text <> "  " Then Status.Panels.Item(14).Text = "Grp Env"
            End If

            If (ThreadRunState And 256) = 256 Then
                Select Case Status.Panels.Item(15).Text
                    Case " "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "  "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "Grp Sinks"
                        If LedTracker = 0 Then
                            LedTracker = 1
                        End If
                    Case Else
                        Status.Panels.Item(15).Text = "Grp Sinks"
                End Select

                If LedTracker = 1 Then Status.Panels.Item(15).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(15).Text = "Grp Sinks"
            Else
                If LedTracker <> 3 And Status.Panels.Item(15).Text <> "  " Then Status.Panels.Item(15).Text = "Grp Sinks"
            End If

            If (ThreadRunState And 512) = 512 Then
                Select Case Status.Panels.Item(16).Text
                    Case " "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "  "
                        If LedTracker = 0 Then
                            LedTracker = 2
                        End If
                    Case "Grp BLs"
                        If LedTracker = 0 Then
                            LedTracker = 1
                        End If
                    Case Else
                        Status.Panels.Item(16).Text = "Grp BLs"
                End Select

                If LedTracker = 1 Then Status.Panels.Item(16).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(16).Text = "Grp BLs"
            Else
                If LedTracker <> 3 And Status.Panels.Item(16).Text <> "  " Then Status.Panels.Item(16).Text = "Grp BLs"
            End If

            ' The node calculation is bit 1 but is handled late, so an earlier running panel may
            ' already have fixed the blink phase it follows. Its label carries the network
            ' percentage only while the phase is 2.
            If (ThreadRunState And 1) = 1 Then
                If Status.Panels.Item(17).Text = " " Then
                    If LedTracker = 0 Then
                        LedTracker = 2
                    End If
                ElseIf Status.Panels.Item(17).Text Like "NodeHeatFlow*" Then
                    If LedTracker = 0 Then
                        LedTracker = 1
                    End If
                Else
                    Status.Panels.Item(17).Text = "NodeHeatFlow"
                End If

                If LedTracker = 1 Then Status.Panels.Item(17).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(17).Text = "NodeHeatFlow " & CoverData.BHF.PercentCompleteNetwork & "%"
            Else
                ' While idle, the label is exactly "NodeHeatFlow", with no percentage.
                If Status.Panels.Item(17).Text <> "  " Then Status.Panels.Item(17).Text = "NodeHeatFlow"
            End If

            If (ThreadRunState And 1024) = 1024 Then
                If Status.Panels.Item(18).Text = " " Then
                    If LedTracker = 0 Then
                        LedTracker = 2
                    End If
                ElseIf Status.Panels.Item(18).Text Like "SubHeatFlow*" Then
                    If LedTracker = 0 Then
                        LedTracker = 1
                    End If
                Else
                    ' Unlike panel 17, this first visible state already includes the submodel
                    ' percentage.
                    Status.Panels.Item(18).Text = "SubHeatFlow " & CoverData.BHF.PercentCompleteSubmodel & "%"
                End If

                If LedTracker = 1 Then Status.Panels.Item(18).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(18).Text = "SubHeatFlow " & CoverData.BHF.PercentCompleteSubmodel & "%"
            Else
                ' The exact text "SubHeatFlow" appears only while the submodel calculation is
                ' idle. Status_PanelClick relies on it to choose between writing and reading
                ' results.
                If Status.Panels.Item(18).Text <> "  " Then Status.Panels.Item(18).Text = "SubHeatFlow"
            End If

            If (ThreadRunState And 2048) = 2048 Then
                If Status.Panels.Item(19).Text = " " Then
                    If LedTracker = 0 Then
                        LedTracker = 2
                    End If
                ElseIf Status.Panels.Item(19).Text Like "GrpHeatFlow*" Then
                    If LedTracker = 0 Then
                        LedTracker = 1
                    End If
                Else
                    ' The group percentage is read from BHF on each tick, so the shown value
                    ' follows the running calculation.
                    Status.Panels.Item(19).Text = "GrpHeatFlow " & CoverData.BHF.PercentCompleteGroup & "%"
                End If

                If LedTracker = 1 Then Status.Panels.Item(19).Text = " "
                If LedTracker = 2 Then Status.Panels.Item(19).Text = "GrpHeatFlow " & CoverData.BHF.PercentCompleteGroup & "%"
            Else
                ' The exact text "GrpHeatFlow" marks the idle state that Status_PanelClick tests
                ' before writing results.
                If Status.Panels.Item(19).Text <> "  " Then Status.Panels.Item(19).Text = "GrpHeatFlow"
            End If

        End If
    End Sub
    ''' <summary>
    ''' Turns a click on panel 19 or panel 18 into a results file action. Clicks on other panels
    ''' only add an entry to the GUI log.
    ''' </summary>
    Private Sub Status_PanelClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.StatusBarPanelClickEventArgs) Handles Status.PanelClick

        ' The log index advances and wraps back to 1 once it passes the array's upper bound. After
        ' the first step, entries therefore land in slots 1 through the upper bound.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "Status_PanelClick"

        If IsNothing(CoverData) Then Exit Sub
        ' sender is the status bar itself. With Option Strict Off, its panels are reached by late
        ' binding and compared by reference with the clicked panel.
        If e.StatusBarPanel Is sender.panels(19) Then 'Group Flux or Sensitivity Tables
            ' This branch runs only when the timer left the idle label. A blank, a percentage or
            ' the two-space marker all fall to the read branch.
            If sender.panels(19).text = "GrpHeatFlow" Then
                CoverForm.Cursor = Cursors.WaitCursor
                ' The target file comes from the cover file name, with ".cvr" swapped for ".chf"
                ' regardless of case, so "run.cvr" gives "run.chf".
                CoverData.BHF.WriteGroupHeatFlowsToBINSparse(Replace(CoverFilename, ".cvr", ".chf", , , CompareMethod.Text))
                MsgBox("Calculated HeatFlows written to:" & vbCrLf & Replace(CoverFilename, ".cvr", ".chf", , , CompareMethod.Text) & vbCrLf & "Click on Grp Heat Flow Panel to load this file while calculating in the future")
                CoverForm.Cursor = Cursors.Default
            Else
                CoverForm.Cursor = Cursors.WaitCursor
                ' The running group calculation is stopped before the stored results are read into
                ' BHF, and the averages are refreshed after the read.
                CoverData.KillGroupHeatFlowCalculationThread()
                CoverData.BHF.ReadGroupHeatFlowsFromBINSparse(Replace(CoverFilename, ".cvr", ".chf", , , CompareMethod.Text))
                ' Calling the SetAverage handler directly reruns whatever that button does, so the
                ' display reflects the values just loaded.
                SetAverage_Click(SetAverage, e)
                CoverForm.Cursor = Cursors.Default
                MsgBox("Calculated HeatFlows for Groups read from:" & vbCrLf & Replace(CoverFilename, ".cvr", ".chf", , , CompareMethod.Text))
            End If
        ElseIf e.StatusBarPanel Is sender.panels(18) Then 'Submodel Flux or Sensitivity Tables
            If sender.panels(18).text = "SubHeatFlow" Then
                CoverForm.Cursor = Cursors.WaitCursor
                ' Submodel results use a separate file, so "run.cvr" gives "runSub.chf" and the
                ' group file is not overwritten.
                CoverData.BHF.WriteSubmodelGroupHeatFlowsToBINSparse(Replace(CoverFilename, ".cvr", "Sub.chf", , , CompareMethod.Text))
                MsgBox("Calculated HeatFlows written to:" & vbCrLf & Replace(CoverFilename, ".cvr", "Sub.chf", , , CompareMethod.Text) & vbCrLf & "Click on Sub Heat Flow Panel to load this file while calculating in the future")
                CoverForm.Cursor = Cursors.Default
            Else
                CoverForm.Cursor = Cursors.WaitCursor
                ' The same order as for groups: stop the submodel calculation, read the file, then
                ' refresh through SetAverage_Click.
                CoverData.KillSubmodelHeatFlowCalculationThread()
                CoverData.BHF.ReadSubmodelGroupHeatFlowsFromBINSparse(Replace(CoverFilename, ".cvr", "Sub.chf", , , CompareMethod.Text))
                SetAverage_Click(SetAverage, e)
                CoverForm.Cursor = Cursors.Default
                MsgBox("Calculated HeatFlows for Submodels read from:" & vbCrLf & Replace(CoverFilename, ".cvr", "Sub.chf", , , CompareMethod.Text))
            End If
        End If

    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        On Error GoTo ErrorHandler

        ' A click moves keyboard focus to the PictureBox1Focus control.
        PictureBox1Focus.Focus()

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "PictureBox1_Click"

' Reached by fall-through after logging. A message appears only if a runtime error jumped here.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in PictureBox1_Click Method:" & Err.Description, MsgBoxStyle.OkOnly)
        End If
        Exit Sub


    End Sub

    Private Sub PictureBox1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.DoubleClick
        On Error GoTo ErrorHandler


        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "PictureBox1_DoubleClick"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in PictureBox1_DoubleClick Method:" & vbCrLf & Err.Description)
        Else
            ' A double click switches ShowingPlot, and the refresh repaints PictureBox1 under the
            ' new setting.
            ShowingPlot = Not ShowingPlot
            PictureBox1.Refresh()
        End If
    End Sub

    Private Sub COVeR_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' The tree may not exist yet during early resize events, and in that case nothing is
        ' logged or sized.
        If IsNothing(TempTree) Then Exit Sub

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "COVeR_Resize"

        ' Docking is turned off so the size below is set by hand. The tree fills the tab except
        ' for the toolbar's height.
        TempTree.Dock = DockStyle.None
        ' For example, a tab 600 high with a 28-high toolbar gives a tree 572 high. Each size is
        ' assigned only when it differs, so no extra layout pass is triggered.
        If TempTree.Height <> TempTab.Height - CanvasToolBar.Height Then TempTree.Height = TempTab.Height - CanvasToolBar.Height
        If TempTree.Width <> TempTab.Width Then TempTree.Width = TempTab.Width

    End Sub

    Private Sub COVeR_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "COVeR_Activated"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in COVeR_Activited_Click Method:" & Err.Description, MsgBoxStyle.OkOnly)
        Else
            PictureBox1.Refresh()
            ToolBar1.Refresh()
            ' StillInTempTreeSelect is set only for the duration of the tree refresh and cleared
            ' right after. Other code reading it sees it set only while that repaint is running.
            StillInTempTreeSelect = True
            TempTree.Refresh()
            StillInTempTreeSelect = False

        End If

        Exit Sub

    End Sub

    Private Sub MakeClone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MakeClone.Click
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "MakeClone_Click"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in MakeClone_Click Method:" & Err.Description, MsgBoxStyle.OkOnly)
        Else
            ' A clone is made only when the selected object is a box. Other selection types fall
            ' through to nothing.
            If CurrentGHM.SelectedObject <> "" Then
                If CurrentGHM.SelectedType = "Box" Then
                    Dim tmpInt As Integer
                    ' Scans the boxes for an existing clone of the selection. Exit For leaves
                    ' tmpInt below Count, and that blocks the add below.
                    For tmpInt = 0 To CurrentGHM.HMBoxes.Count - 1
                        If CurrentGHM.HMBoxes(tmpInt).Name = "CLONE->" & CurrentGHM.SelectedObject Then
                            MsgBox("Only one clone of a box may be created at this time")
                            Exit For
                        End If
                    Next
                    ' When the loop runs to the end, tmpInt equals Count, including 0 for an empty
                    ' collection. So reaching this line with them equal means no clone exists yet.
                    If tmpInt = CurrentGHM.HMBoxes.Count Then
                        CurrentGHM.HMBoxes.Add("CLONE->" & CurrentGHM.SelectedObject)
                        ' The new box is looked up by the same key it was added with and filled
                        ' from the source box. It goes to the top-left corner, unselected, so it
                        ' does not take over the current selection.
                        With CurrentGHM.HMBoxes("CLONE->" & CurrentGHM.SelectedObject, False)
                            .TextTop = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).TextTop
                            .TextBot = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).TextBot
                            .Top = 0
                            .Left = 0
                            .IsSelected = False
                            .HeatApplied = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).HeatApplied
                            .HeatImbalance = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).HeatImbalance
                            .HeatSummary = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).HeatSummary
                            .Temperature = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).Temperature
                            .Tmax = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).Tmax
                            .Tmin = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).Tmin
                            ' This repeats the key used above whenever the source box's Name
                            ' equals SelectedObject.
                            .Name = "CLONE->" & CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).Name
                            .TextFont = CurrentGHM.HMBoxes(CurrentGHM.SelectedObject, False).TextFont
                        End With
                        ' The undo list is updated after the clone is fully set up, so an undo
                        ' step captures the finished box.
                        UpdateUndoList()
                    End If
                    PictureBox1.Refresh()
                End If

            End If
        End If


    End Sub

End Class
End Namespace
