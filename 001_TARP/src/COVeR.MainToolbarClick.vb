' Handles every click on the COVeR form's main toolbar. It first records the button's Tag in a
' circular log, then tests that Tag against a run of separate If blocks, one per button group.
' Most blocks change display flags on the current heat map, or on whichever of the ten Major,
' Minor, Sub, Sub2, Sub3 and matching Super heat maps exist, keep toolbar Pushed states and menu
' Checked states in step, then redraw PictureBox1. A successful LoadOutputFile block does not
' exit, so control falls through to the OpenFile block at the end, which rebuilds the status bar
' labels and the node tree from CoverData. A runtime error after the On Error statement jumps back
' to the handler near the top, which shows the Tag in a message box and leaves the method.
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    'Toolbar Buttons
    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        'Purpose: This method reacts when the user clicks one of the buttons on the toolbar--toolbar appears on the top of the GUI.

        Dim ClickArgs As System.EventArgs
        Dim TSD As New tarpSession.tarpDataSetCollection.tarpDataSet
        ' FSO is used below only for file-name helpers: GetBaseName and GetFileName for the window
        ' title, and FileExists for the group file.
        Dim FSO As New FSO2
        Dim i, j As Integer
        ' From here on any runtime error sends control to ErrHandler, which reports it and exits;
        ' examples are a failed CSng or CByte conversion or a node name without a '.'. The normal
        ' path also reaches ErrHandler, by falling through with Err.Number still 0.
        On Error GoTo ErrHandler

        ' Click log bookkeeping: the index starts at 0 if unset and is advanced before writing, so
        ' the first entry lands in slot 1.
        If IsNothing(CoverGUIIndex) Then
            CoverGUIIndex = 0
        End If
        CoverGUIIndex = CoverGUIIndex + 1
        ' Wraps the log: with an upper bound of 50 the index runs 1 to 50 and then returns to 1,
        ' overwriting the oldest entry, so slot 0 is never written.
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "Toolbar1_ButtonClick: " & e.Button.Tag

' Reached by fall-through on every click and by jump on error; only the error case (Err.Number <>
' 0) stops here, otherwise the button dispatch below runs.
ErrHandler:
        ' MinTemp starts at 0 as a Single, so the node scan in the open-file block only lowers it
        ' for first-column temperatures below zero.
        Dim MinTemp As Single
        If Err.Number <> 0 Then
            MsgBox("Error in ToolBar1_ButtonClick Method:" + vbCrLf + Err.Description + vbCrLf + "Action:" & e.Button.Tag)
            Exit Sub
        End If

        ''When Opened through Load-file the .clo load only works when a file has been selected


        If e.Button.Tag = "LoadOutputFile" Then
            ' CoverFilename is cleared before the dialog so that, if the dialog closes without a
            ' data file chosen, it stays Nothing and the check below exits.
            LoadForm = New coverDataSelection
            CoverFilename = Nothing
            LoadForm.ShowDialog()
            ' Exiting here means none of the later blocks run for this click, including the status
            ' bar and tree rebuild.
            If IsNothing(CoverFilename) Then
                Exit Sub
            Else
                ' On success there is no Exit Sub: execution continues through the blocks below
                ' until the OpenFile/LoadOutputFile block refreshes the status bar and the tree.
                Me.Text = "COVeR: [C]apture [O]utput and [Ve]rify [R]esults: Data=" & FSO.GetBaseName(CoverFilename) & ".cvr"
            End If
        End If


        'Opens Help menu
        If e.Button.Tag = "Help" Then
            ' Opens the COVeR topic of the compiled help file under the user's application data
            ' folder, using the help viewer path stored in the session preferences.
            OpenInProgram(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\BRIRENEX\TARP_Help_v4.chm::COVeR_Help.htm", tarpSession.tarpPreference.HHHelpPath, "")
        End If

        'Loads/saves layout that will be associated with the model (.trp file)
        If e.Button.Tag = "LoadLayout" Or e.Button.Tag = "SaveLayout" Then

            ' LastSaveTime is stamped for both loading and saving a layout, before either dialog
            ' is shown, so it is updated even if the user cancels.
            LastSaveTime = Now

            'Loads layout that will be associated with the model (.trp file)
            If e.Button.Tag = "LoadLayout" Then
                With FileOpen
                    ' Clearing FileName first makes a cancelled dialog detectable: the name stays
                    ' empty and the check below exits.
                    .FileName = ""
                    .Filter = "All Files (*.*)|*.*|Cover HeatMap Layout Files (*.clo;*.clo)|*.clo;*.clo"
                    .Title = "Please Select File from which to load the Cover Graphical HeatMap Layout"
                    ' FilterIndex is 1-based, so 2 selects the .clo entry rather than All Files;
                    ' the same holds in the save dialog.
                    .FilterIndex = 2
                    .ShowDialog()
                    If .FileName = "" Then
                        Exit Sub
                    End If
                    ' The layout is loaded into the heat map currently shown; the True argument is
                    ' passed straight to LoadLayout.
                    CurrentGHM.LoadLayout(.FileName, True)

                    ' Heat flows are resynchronised only when the plot grid holds more than six
                    ' rows. The Resynch handler is called directly with a fresh EventArgs, then
                    ' the plot flag is cleared and the picture redrawn.
                    If PlotDataGrid.Rows.Count > 6 Then

                        ResynchHeatFlows_Click(ResynchHeatFlows, New System.EventArgs)
                        ShowingPlot = False
                        PictureBox1.Refresh()

                    End If

                    ' Remembering the layout file lets the title show both the data file name and
                    ' the layout file name.
                    CurrentGHM.LayoutFilename = .FileName
                    Me.Text = "COVeR: [C]apture [O]utput and [Ve]rify [R]esults: Data=" & FSO.GetFileName(CoverFilename) & ", Layout= " & FSO.GetFileName(.FileName)
                End With
                ' Leaves at once, so no later Tag test runs after a layout load.
                Exit Sub
            End If


            'Saves layout that will be associated with the model (.trp file)
            If e.Button.Tag = "SaveLayout" Then
                With FileSave
                    .FileName = ""
                    .Filter = "All Files (*.*)|*.*|Cover HeatMap Layout Files (*.clo;*.clo)|*.clo;*.clo"
                    .Title = "Please Select File to save the Cover Graphical HeatMap Layout"
                    .FilterIndex = 2  '.clo'
                    .ShowDialog()

                    ' The name is copied out of the dialog before use; an empty value means the
                    ' save dialog was cancelled.
                    Dim FileName As String = .FileName

                    If FileName = "" Then
                        Exit Sub
                    End If
                    ' Saves the current heat map's layout, then records the file as its layout and
                    ' shows it in the title, matching the load path.
                    CurrentGHM.SaveLayout(FileName)

                    PictureBox1.Refresh()

                    CurrentGHM.LayoutFilename = FileName
                    Me.Text = "COVeR: [C]apture [O]utput and [Ve]rify [R]esults: Data=" & FSO.GetFileName(CoverFilename) & ", Layout= " & FSO.GetFileName(FileName)
                End With

            End If

        End If


        If e.Button.Tag = "RealignVisible" Then

            ' Flow layout: visible boxes are placed left to right at a pitch of 1.5 times their
            ' own size. A box wraps to a new row when its pitch would pass the picture box width,
            ' and hidden boxes keep their positions.
            Dim tLeft, tTop, LastHeight As Single

            tLeft = 0
            tTop = 0
            ' HMBoxes is walked in index order, so that order decides the reading order on screen;
            ' tLeft and tTop hold the next free position.
            For i = 0 To CurrentGHM.HMBoxes.Count - 1
                With CurrentGHM.HMBoxes.Item(i)
                    If .Visible Then
                        .Left = tLeft
                        .Top = tTop
                        ' Width and Height are zeroed so that SetMinHeightAndWidth sets each box's
                        ' size from zero before its pitch is measured.
                        .Width = 0
                        .Height = 0
                        .SetMinHeightAndWidth()
                        'Adjusted size to 1.5 to mirror arrangement in FormResize.
                        If tLeft + (.Width * 1.5) > PictureBox1.Width Then
                            ' Wrap example: a picture width of 300 and boxes 80 wide give a pitch
                            ' of 120. Boxes go at 0 and 120. The third is first placed at 240, but
                            ' 240+120=360 exceeds 300, so it moves to Left 0 on a row lowered by
                            ' its own height times 1.5, and tLeft becomes 120.
                            tLeft = 0
                            tTop = tTop + (.Height * 1.5)
                            .Top = tTop
                            .Left = tLeft
                            tLeft = .Width * 1.5
                        Else
                            ' The box fits on the current row, so the cursor advances by this
                            ' box's 1.5x width.
                            tLeft = tLeft + (.Width * 1.5)
                        End If
                    End If
                End With
            Next

            ''Place on undo list
            UpdateUndoList()

            PictureBox1.Refresh()

        End If

        ' Box display mode group, acting like radio buttons: after any of these eight Tags,
        ' exactly one toolbar button ends Pushed and exactly one matching menu item ends Checked.
        If e.Button.Tag = "ShowBoxQApplied" _
        Or e.Button.Tag = "ShowBoxTQApplied" _
        Or e.Button.Tag = "ShowBoxTemperature" _
        Or e.Button.Tag = "ShowBoxImbalance" _
        Or e.Button.Tag = "ShowBoxTMin" _
        Or e.Button.Tag = "ShowBoxTMax" _
        Or e.Button.Tag = "ShowBoxEnvironment" _
        Or e.Button.Tag = "ShowBoxNothing" Then
            ' Each case routes through ShowAppliedHeat_Click with the matching menu item as
            ' sender, so that one handler applies the mode; for example ShowBoxTQApplied maps to
            ' ShowTempAndHeat and ShowBoxImbalance to ShowHeatImbalance. ClickArgs is never
            ' assigned, so the handler receives Nothing as its event arguments.
            Select Case e.Button.Tag
                Case "ShowBoxTQApplied"
                    Call ShowAppliedHeat_Click(ShowTempAndHeat, ClickArgs)
                    ShowBoxTQApplied.Pushed = True
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = True
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = False
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = False
                Case "ShowBoxQApplied"
                    Call ShowAppliedHeat_Click(ShowAppliedHeat, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = True
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = True
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = False
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = False
                Case "ShowBoxImbalance"
                    Call ShowAppliedHeat_Click(ShowHeatImbalance, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = True
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = True
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = False
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = False
                Case "ShowBoxTemperature"
                    Call ShowAppliedHeat_Click(ShowTemperature, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = True
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = True
                    ShowTMax.Checked = False
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = False
                Case "ShowBoxTMax"
                    Call ShowAppliedHeat_Click(ShowTMax, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = True
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = True
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = False
                Case "ShowBoxTMin"
                    Call ShowAppliedHeat_Click(ShowTmin, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = True
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = False
                    ShowTmin.Checked = True
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = False
                Case "ShowBoxEnvironment"
                    Call ShowAppliedHeat_Click(ShowEnvironment, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = True
                    ShowBoxNothing.Pushed = False
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = False
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = True
                    ShowNothing.Checked = False
                Case "ShowBoxNothing"
                    Call ShowAppliedHeat_Click(ShowNothing, ClickArgs)
                    ShowBoxTQApplied.Pushed = False
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    ShowBoxTMax.Pushed = False
                    ShowBoxTMin.Pushed = False
                    ShowBoxEnvironment.Pushed = False
                    ShowBoxNothing.Pushed = True
                    ShowTempAndHeat.Checked = False
                    ShowAppliedHeat.Checked = False
                    ShowHeatImbalance.Checked = False
                    ShowTemperature.Checked = False
                    ShowTMax.Checked = False
                    ShowTmin.Checked = False
                    ShowEnvironment.Checked = False
                    ShowNothing.Checked = True
            End Select
            ' Redraws once, after the mode and all button states are set.
            PictureBox1.Refresh()
        End If

        'Finds connections to specific nodes.
        If e.Button.Tag = "ConnectorQuery" Then
            ' Listing box names needs a current heat map; without one the user is told and no
            ' dialog opens.
            If IsNothing(CurrentGHM) Then
                MsgBox("No Graphical HeatMaps defined")
                Exit Sub
            End If
            ' Both combo boxes start with a '*' entry, selected by default, followed by every box
            ' name in HMBoxes index order.
            Dim DialogBox As New coverConnectors
            DialogBox.cmbConnectedToI.Items.Clear()
            DialogBox.cmbConnectedToJ.Items.Clear()
            DialogBox.cmbConnectedToI.Items.Add("*")
            DialogBox.cmbConnectedToJ.Items.Add("*")
            DialogBox.cmbConnectedToI.Text = "*"
            DialogBox.cmbConnectedToJ.Text = "*"
            For i = 0 To CurrentGHM.HMBoxes.Count - 1
                DialogBox.cmbConnectedToI.Items.Add(CurrentGHM.HMBoxes.Item(i).Name)
                DialogBox.cmbConnectedToJ.Items.Add(CurrentGHM.HMBoxes.Item(i).Name)
            Next

            ' The dialog is modal; once it closes, an undo snapshot is taken and the picture
            ' redrawn, whether or not anything was changed.
            DialogBox.ShowDialog()

            ''Place on undo list
            UpdateUndoList()

            PictureBox1.Refresh()

        End If

        'Filters out specific boxes.
        If e.Button.Tag = "FilterBoxes" Then
            If IsNothing(CurrentGHM) Then
                MsgBox("No Graphical HeatMaps defined")
                Exit Sub
            End If
            ' List item i is added in the same order as HMBoxes item i, so SetSelected(i, ...)
            ' marks the item just added and the list opens showing current visibility.
            Dim DialogBox As New coverBoxes
            DialogBox.VisibleBoxes.Items.Clear()
            For i = 0 To CurrentGHM.HMBoxes.Count - 1
                DialogBox.VisibleBoxes.Items.Add(CurrentGHM.HMBoxes.Item(i).Name)
                If CurrentGHM.HMBoxes.Item(i).Visible Then
                    DialogBox.VisibleBoxes.SetSelected(i, True)
                Else
                    DialogBox.VisibleBoxes.SetSelected(i, False)
                End If
            Next

            ' As with the connector query, the undo snapshot and redraw follow the modal dialog
            ' unconditionally.
            DialogBox.ShowDialog()

            ''Place on undo list
            UpdateUndoList()

            PictureBox1.Refresh()

        End If   'done with filter method


        '**  Toggle types of Heat Flows displayed    ****************************
        If e.Button.Tag = "ShowQTotal" _
            Or e.Button.Tag = "ShowQLin" _
            Or e.Button.Tag = "ShowQRad" _
            Or e.Button.Tag = "ShowGLin" _
            Or e.Button.Tag = "ShowGRad" _
            Or e.Button.Tag = "ShowQRdk" _
            Or e.Button.Tag = "ShowGRdk" _
            Or e.Button.Tag = "ShowConnectorNothing" Then


            ' Heat flow display group: each case calls ShowTotHeatFlow_Click with the matching
            ' menu item as sender and leaves only its own toolbar button Pushed;
            ' ShowConnectorNothing maps to ShowRdkNothing. Unlike the box display group, no menu
            ' Checked states are set here.
            Select Case e.Button.Tag

                Case "ShowQTotal"
                    Call ShowTotHeatFlow_Click(ShowTotHeatFlow, ClickArgs)
                    ShowQTotal.Pushed = True
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = False

                Case "ShowQLin"
                    Call ShowTotHeatFlow_Click(ShowLinHeatFlow, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = True
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = False

                Case "ShowQRad"
                    Call ShowTotHeatFlow_Click(ShowRadHeatFlow, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = True
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = False

                Case "ShowGLin"
                    Call ShowTotHeatFlow_Click(ShowLinCond, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = True
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = False

                Case "ShowGRad"
                    Call ShowTotHeatFlow_Click(ShowRadCond, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = True
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = False

                Case "ShowQRdk"
                    Call ShowTotHeatFlow_Click(ShowRdkHeatFlow, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = True
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = False

                Case "ShowGRdk"
                    Call ShowTotHeatFlow_Click(ShowRdkCond, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = True
                    ShowConnectorNothing.Pushed = False

                Case "ShowConnectorNothing"
                    Call ShowTotHeatFlow_Click(ShowRdkNothing, ClickArgs)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    ShowConnectorNothing.Pushed = True

            End Select

            PictureBox1.Refresh()
        End If

        'Shows unconnected connectors (Heat Flows not going to anything)
        'Shows Residuals
        If e.Button.Tag = "ShowLinUnconnected" Or e.Button.Tag = "ShowRadUnconnected" Then
            ' Residual display is stored as a sum of flags: cleared to False (0), then 1 set for
            ' the linear button and 2 added for the radiation button. Only the five non-Super heat
            ' maps are touched.
            If Not IsNothing(MajorGHM) Then MajorGHM.ShowResiduals = False
            If Not IsNothing(MinorGHM) Then MinorGHM.ShowResiduals = False
            If Not IsNothing(SubGHM) Then SubGHM.ShowResiduals = False
            If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowResiduals = False
            If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowResiduals = False

            ' Reads the current Pushed state of both buttons, so a click on either one recomputes
            ' the combined value from scratch.
            If ShowLinUnconnected.Pushed Then
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowResiduals = 1
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowResiduals = 1
                If Not IsNothing(SubGHM) Then SubGHM.ShowResiduals = 1
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowResiduals = 1
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowResiduals = 1
            End If
            ' Added on top of the linear value: both pushed gives 0, then 1, then 3; only
            ' radiation gives 2.
            If ShowRadUnconnected.Pushed Then
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowResiduals += 2
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowResiduals += 2
                If Not IsNothing(SubGHM) Then SubGHM.ShowResiduals += 2
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowResiduals += 2
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowResiduals += 2
            End If
            PictureBox1.Refresh()
        End If

        'Toggle heat flow values in tooltip
        If e.Button.Tag = "HideToolTip" Or e.Button.Tag = "LockToolTip" Or e.Button.Tag = "FloatToolTip" Then
            ' Three-way exclusive choice. Hide turns summaries off and leaves LockSummary as it
            ' was. Lock turns them on with LockSummary True, and Float turns them on with
            ' LockSummary False.
            If e.Button.Tag = "HideToolTip" Then
                HideToolTip.Pushed = True
                LockToolTip.Pushed = False
                FloatToolTip.Pushed = False
                ' Each of the ten heat maps is tested for Nothing first, so only those that exist
                ' are changed.
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowSummary = False
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowSummary = False
                If Not IsNothing(SubGHM) Then SubGHM.ShowSummary = False
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowSummary = False
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowSummary = False
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.ShowSummary = False
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.ShowSummary = False
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.ShowSummary = False
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.ShowSummary = False
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.ShowSummary = False
            ElseIf e.Button.Tag = "LockToolTip" Then
                HideToolTip.Pushed = False
                LockToolTip.Pushed = True
                FloatToolTip.Pushed = False
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowSummary = True
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowSummary = True
                If Not IsNothing(SubGHM) Then SubGHM.ShowSummary = True
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowSummary = True
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowSummary = True
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.ShowSummary = True
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.ShowSummary = True
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.ShowSummary = True
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.ShowSummary = True
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.ShowSummary = True

                If Not IsNothing(MajorGHM) Then MajorGHM.LockSummary = True
                If Not IsNothing(MinorGHM) Then MinorGHM.LockSummary = True
                If Not IsNothing(SubGHM) Then SubGHM.LockSummary = True
                If Not IsNothing(Sub2GHM) Then Sub2GHM.LockSummary = True
                If Not IsNothing(Sub3GHM) Then Sub3GHM.LockSummary = True
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.LockSummary = True
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.LockSummary = True
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.LockSummary = True
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.LockSummary = True
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.LockSummary = True
            ElseIf e.Button.Tag = "FloatToolTip" Then
                HideToolTip.Pushed = False
                LockToolTip.Pushed = False
                FloatToolTip.Pushed = True
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowSummary = True
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowSummary = True
                If Not IsNothing(SubGHM) Then SubGHM.ShowSummary = True
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowSummary = True
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowSummary = True
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.ShowSummary = True
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.ShowSummary = True
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.ShowSummary = True
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.ShowSummary = True
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.ShowSummary = True

                ' Float differs from Lock only in clearing LockSummary.
                If Not IsNothing(MajorGHM) Then MajorGHM.LockSummary = False
                If Not IsNothing(MinorGHM) Then MinorGHM.LockSummary = False
                If Not IsNothing(SubGHM) Then SubGHM.LockSummary = False
                If Not IsNothing(Sub2GHM) Then Sub2GHM.LockSummary = False
                If Not IsNothing(Sub3GHM) Then Sub3GHM.LockSummary = False
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.LockSummary = False
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.LockSummary = False
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.LockSummary = False
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.LockSummary = False
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.LockSummary = False
            End If
            PictureBox1.Refresh()
        End If

        'Shows legend for color bar
        If e.Button.Tag = "ColorBar" Then
            ' The legend flag of every existing heat map, Super ones included, follows the
            ' ColorBar button's current Pushed state.
            If ColorBar.Pushed Then
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowLegend = True
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowLegend = True
                If Not IsNothing(SubGHM) Then SubGHM.ShowLegend = True
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowLegend = True
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowLegend = True
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.ShowLegend = True
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.ShowLegend = True
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.ShowLegend = True
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.ShowLegend = True
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.ShowLegend = True
            Else
                If Not IsNothing(MajorGHM) Then MajorGHM.ShowLegend = False
                If Not IsNothing(MinorGHM) Then MinorGHM.ShowLegend = False
                If Not IsNothing(SubGHM) Then SubGHM.ShowLegend = False
                If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowLegend = False
                If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowLegend = False
                If Not IsNothing(MajorSuperGHM) Then MajorSuperGHM.ShowLegend = False
                If Not IsNothing(MinorSuperGHM) Then MinorSuperGHM.ShowLegend = False
                If Not IsNothing(SubSuperGHM) Then SubSuperGHM.ShowLegend = False
                If Not IsNothing(Sub2SuperGHM) Then Sub2SuperGHM.ShowLegend = False
                If Not IsNothing(Sub3SuperGHM) Then Sub3SuperGHM.ShowLegend = False
            End If
            PictureBox1.Refresh()
        End If

        'Animates the data
        If e.Button.Tag = "Animate" Then
            ' The delay comes from free text: empty input or a value below 1, such as 0.5,
            ' cancels. Non-numeric text makes CSng fail, and the error handler reports it.
            Dim Delay As String
            Delay = InputBox("Please enter delay in seconds (1, 2, or 3)", "Enter Delay for Animation")
            If Delay = "" Then Exit Sub
            If CSng(Delay) < 1 Then Exit Sub

            Dim CGHM As GraphicalHMObjects
            CGHM = CurrentGHM
            ' Sentinels: the maximum starts very low and both minimums very high, so the first
            ' real value replaces them. LegendMin2 tracks the second smallest distinct value.
            CGHM.LegendMax = -100000
            CGHM.LegendMin = 100000
            CGHM.LegendMin2 = 100000
            Dim iStart As Integer

            iStart = 0
            ' iStart is the first index whose label is not Nothing, empty, "SS" or "-99999". If no
            ' label qualifies, it stays 0.
            For i = 0 To CoverData.Temps.NoTimesteps
                If Not IsNothing(CoverData.Temps.TimeSteps(i)) Then
                    If CoverData.Temps.TimeSteps(i) <> "" Then
                        If CoverData.Temps.TimeSteps(i) <> "SS" Then
                            If CoverData.Temps.TimeSteps(i) <> "-99999" Then
                                iStart = i
                                Exit For
                            End If
                        End If
                    End If
                End If
            Next

            ' Scans every group at the selected level (CurSelectionType - 2) over the timesteps
            ' that will be animated, counting only groups whose box is visible. -999.9 is never
            ' taken as a minimum.
            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                For j = iStart To (CoverData.Temps.NoTimesteps - 1)
                    'Group information
                    If (CurSelectionType - 2) = CoverData.Temps.LocalGroupLevel(i) Then
                        ' The box is looked up by the upper-cased group name; the False argument
                        ' is passed through to the HMBoxes indexer.
                        If CGHM.HMBoxes(CoverData.Temps.LocalGroupList(i).ToUpper, False).Visible Then
                            ' Example: values 5, 3, 3, 7 give a maximum of 7. For the minimums, 5
                            ' sets Min 5 and moves the sentinel into Min2, then 3 sets Min2 to 5
                            ' and Min to 3. The repeated 3 changes nothing because it equals Min,
                            ' and 7 is above both.
                            If CoverData.Temps.LocalGroupData(i, j) > CGHM.LegendMax Then
                                CGHM.LegendMax = CoverData.Temps.LocalGroupData(i, j)
                            End If
                            If CoverData.Temps.LocalGroupData(i, j) < CGHM.LegendMin And CoverData.Temps.LocalGroupData(i, j) <> -999.9 Then
                                CGHM.LegendMin2 = CGHM.LegendMin
                                CGHM.LegendMin = CoverData.Temps.LocalGroupData(i, j)
                            ElseIf CoverData.Temps.LocalGroupData(i, j) < CGHM.LegendMin2 And CoverData.Temps.LocalGroupData(i, j) <> CGHM.LegendMin And CoverData.Temps.LocalGroupData(i, j) <> -999.9 Then
                                CGHM.LegendMin2 = CoverData.Temps.LocalGroupData(i, j)
                            End If
                        End If
                    End If
                Next j
            Next i

            ' Pads both ends by 0.1, so the example range 3..7 becomes 2.9..7.1; LegendMin2 is not
            ' padded.
            CGHM.LegendMin = CGHM.LegendMin - 0.1
            CGHM.LegendMax = CGHM.LegendMax + 0.1

            ' InAnimation is checked after each frame; if it has become False by then, the user is
            ' asked whether to stop.
            InAnimation = True
            Dim StartTime As Date
            ' Frames run from iStart up to NoTimesteps - 1, the same range used for the legend
            ' scan.
            For j = iStart To (CoverData.Temps.NoTimesteps - 1)
                ' Each frame resynchronises heat flows at the selected level for timestep j and
                ' sets the timestep label before redrawing.
                CurrentGHM.ResynchronizeHeatFlows(CurSelectionType - 2, j)
                CurrentGHM.CurTimeStep = CoverData.Temps.TimeSteps(j)
                PictureBox1.Refresh()
                StartTime = Now
                ' DoEvents runs once per frame, before the wait, so input given during the busy
                ' wait is processed only at the next frame.
                Application.DoEvents()
                ' Busy-waits until the whole-second difference reaches the delay. CByte limits
                ' Delay to 0..255, so a value like 300 overflows and goes to the error handler,
                ' and a fraction such as 1.5 is rounded to a whole number.
                Do While CByte(DateDiff(DateInterval.Second, StartTime, Now)) < CByte(Delay)
                Loop
                ' Answering No sets the flag back and continues with the next timestep; Yes leaves
                ' the loop.
                If InAnimation = False Then
                    If MsgBox("Are you sure you you wish to stop the animation?", MsgBoxStyle.YesNo, "Stop COVeR Animation") = MsgBoxResult.Yes Then
                        Exit For
                    Else
                        InAnimation = True
                    End If
                End If
            Next

            ' Cleared after the loop, whether it ran to the end or was stopped, so later code does
            ' not see a running animation.
            InAnimation = False

            ' The legend range fields are reset to 0 once the animation finishes or is stopped.
            CGHM.LegendMax = 0
            CGHM.LegendMin = 0
            CGHM.LegendMin2 = 0
            CGHM = Nothing

        End If

        'Moves the current Graphical HeatMap, default with 1 step
        If e.Button.Tag = "MoveLeft" Or e.Button.Tag = "MoveRight" Or e.Button.Tag = "MoveUp" Or e.Button.Tag = "MoveDown" Then
            If Not IsNothing(CurrentGHM) Then
                ' MoveHeatMap takes a direction code (0 left, 1 right, 2 up, 3 down) and a step
                ' count, here always 1.
                Select Case e.Button.Tag
                    Case "MoveLeft"
                        CurrentGHM.MoveHeatMap(0, 1)
                    Case "MoveRight"
                        CurrentGHM.MoveHeatMap(1, 1)
                    Case "MoveUp"
                        CurrentGHM.MoveHeatMap(2, 1)
                    Case "MoveDown"
                        CurrentGHM.MoveHeatMap(3, 1)
                End Select
                PictureBox1.Refresh()
            End If
        End If

        'Prints
        If e.Button.Tag = "Print" Then
            ' Print and preview share OutputData(False); only the WhereToOutput target set just
            ' before the call differs.
            CoverData.OutputProperties.WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToPrinter
            CoverData.OutputData(False)
        End If
        If e.Button.Tag = "PrintPreview" Then
            CoverData.OutputProperties.WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToPreview
            CoverData.OutputData(False)
        End If

        'Export Data
        If e.Button.Tag = "ExportToExcel" Then
            'Form prompts user to select what timesteps will be in the export
            Dim CoverOutputForm As New coverExportOrPrint(CoverData.OutputProperties)
            ' Lists timesteps 0 to NoTimesteps - 1: the loop runs 1..NoTimesteps and reads index i
            ' - 1.
            CoverOutputForm.TimestepList.Items.Clear()
            For i = 1 To CoverData.Temps.NoTimesteps
                CoverOutputForm.TimestepList.Items.Add(CoverData.Temps.TimeSteps(i - 1))
            Next
            ' Modal dialog; it gets CoverData.OutputProperties in its constructor, and
            ' cancellation is read back from that object's Canceled flag.
            CoverOutputForm.ShowDialog()
            ' WhereToOutput is not set in this branch; OutputData uses whatever OutputProperties
            ' holds after the dialog.
            If CoverData.OutputProperties.Canceled = False Then
                ' The sheet name comes from the node or group currently selected.
                CoverData.OutputProperties.SheetBaseName = CurNodeOrGroup
                CoverData.OutputData(False)
            Else
                ' Canceled is reset so the next export or print does not start with a leftover
                ' cancel flag.
                CoverData.OutputProperties.Canceled = False
            End If

        End If

        'Open Network Report .net file
        If e.Button.Tag = "NetworkReport" Then

            'Call method in the Main GUI to open network report.
            Call Report()

        End If


        'Open file
        If e.Button.Tag = "OpenFile" OrElse e.Button.Tag = "LoadOutputFile" Then
            ' StartTime here is the form-level member, not the block-local StartTime of the
            ' animation branch; EndTime is set one hour before it.
            StartTime = Now
            EndTime = StartTime.AddHours(-1)

            ' Each panel's current width becomes its minimum, so blanking the texts to two spaces
            ' below does not shrink the status bar. Twenty panels, indexes 0 to 19, must exist.
            For i = 0 To Status.Panels.Count - 1
                Status.Panels.Item(i).MinWidth = Status.Panels.Item(i).Width
            Next

            ' Every panel is blanked first, so labels from a previously loaded file do not remain.
            Status.Panels(0).Text = "  "
            Status.Panels(1).Text = "  "
            Status.Panels(2).Text = "  "
            Status.Panels(3).Text = "  "
            Status.Panels(4).Text = "  "
            Status.Panels(5).Text = "  "
            Status.Panels(6).Text = "  "
            Status.Panels(7).Text = "  "
            Status.Panels(8).Text = "  "
            Status.Panels(9).Text = "  "
            Status.Panels(10).Text = "  "
            Status.Panels(11).Text = "  "
            Status.Panels(12).Text = "  "
            Status.Panels(13).Text = "  "
            Status.Panels(14).Text = "  "
            Status.Panels(15).Text = "  "
            Status.Panels(16).Text = "  "
            Status.Panels(17).Text = "  "
            Status.Panels(18).Text = "  "
            Status.Panels(19).Text = "  "

            ' A panel label appears only when its data set is loaded with more than one node; the
            ' heat flow set needs more than zero. Panels 0-7 are node level, 8-10 sub level, 11-16
            ' group level and 17-19 heat flow.
            If Not IsNothing(CoverData.Temps) Then
                If CoverData.Temps.NoNodes > 1 Then
                    Status.Panels(0).Text = "Node T"
                    Status.Panels(8).Text = "Sub T"
                    ' Group panels for every data set test CoverData.Temps.LocalGroups, so they
                    ' depend on the temperature set being loaded.
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(11).Text = "Grp T"
                    End If
                End If
            End If

            ' Heat panels mirror the temperature ones: node at 1, sub at 9, group at 12.
            If Not IsNothing(CoverData.Heats) Then
                If CoverData.Heats.NoNodes > 1 Then
                    Status.Panels(1).Text = "Node Q"
                    Status.Panels(9).Text = "Sub Q"
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(12).Text = "Grp Q"
                    End If
                End If
            End If

            If Not IsNothing(CoverData.Conds) Then
                If CoverData.Conds.NoNodes > 1 Then
                    Status.Panels(2).Text = "Node G"
                End If
            End If

            If Not IsNothing(CoverData.Caps) Then
                If CoverData.Caps.NoNodes > 1 Then
                    Status.Panels(3).Text = "Node C"
                    Status.Panels(10).Text = "Sub C"
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(13).Text = "Grp C"
                    End If
                End If
            End If


            ' When the network has no conductors, the heat flow panels are blanked again
            ' explicitly; when no input file is set, they keep the blanks from above.
            If Not IsNothing(CoverData.BHF.TMMInputFile) Then
                If CoverData.BHF.Conds.NoNodes > 0 Then
                    Status.Panels(4).Text = "NodeNetwork"
                    Status.Panels(17).Text = "NodeHeatFlow"
                    Status.Panels(18).Text = "SubHeatFlow"
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(19).Text = "GrpHeatFlow"
                    End If
                Else
                    Status.Panels(4).Text = "  "
                    Status.Panels(17).Text = "  "
                    Status.Panels(18).Text = "  "
                    Status.Panels(19).Text = "  "
                End If
            End If


            If Not IsNothing(CoverData.EnvHeats) Then
                If CoverData.EnvHeats.NoNodes > 1 Then
                    Status.Panels(5).Text = "NodeEnv"
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(14).Text = "GrpEnv"
                    End If
                End If
            End If

            If Not IsNothing(CoverData.EqSinks) Then
                If CoverData.EqSinks.NoNodes > 1 Then
                    Status.Panels(6).Text = "NodeSinks"
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(15).Text = "GrpSinks"
                    End If
                End If
            End If

            If Not IsNothing(CoverData.Backloads) Then
                If CoverData.Backloads.NoNodes > 1 Then
                    Status.Panels(7).Text = "NodeBLs"
                    If CoverData.Temps.LocalGroups.Count > 0 Then
                        Status.Panels(16).Text = "GrpBLs"
                    End If
                End If
            End If

            ' Temps is a local alias of CoverData.Temps used while building the tree.
            Dim Temps As tarpSession.tarpDataSetCollection.tarpDataSet
            Temps = CoverData.Temps

            'Sets up the Nodes tree
            TempTree.Nodes.Clear()
            ' Three fixed roots: the 'Nodes' root is found by name below, and the group loaders
            ' address 'Groups' and 'SuperGroups' by name.
            TempTree.Nodes.Add("Nodes")
            TempTree.Nodes.Add("Groups")
            TempTree.Nodes.Add("SuperGroups")

            'Finds the nodes
            Dim Node As String
            ' MajorNodes holds unique major names in first-seen order; it starts with 101 slots
            ' and grows by 100 when full.
            Dim MajorNodes(100) As String
            Dim MajorNodesCnt As Integer
            MajorNodesCnt = 0
            For i = 0 To Temps.NoNodes - 1
                ' The first-column temperature of each node can lower MinTemp.
                If Temps.GetDataPoint(i, 0) < MinTemp Then MinTemp = Temps.GetDataPoint(i, 0)
                Node = Temps.NodeList(i)
                ' The major name is the text before the first '.', with one leading '-' removed:
                ' '-AB.3' gives 'AB'. A name with no '.' or an empty prefix makes Substring throw,
                ' and the error handler ends the load.
                Node = Node.Substring(0, Node.IndexOf("."))
                If Node.Substring(0, 1) = "-" Then
                    Node = Node.Substring(1)
                End If

                j = MajorNodesCnt
                ' Linear search: when no match is found, the For leaves j equal to MajorNodesCnt,
                ' which marks a new name. With an empty list the body is skipped and j is 0, which
                ' also marks a new name.
                For j = 0 To MajorNodesCnt - 1
                    If Node = MajorNodes(j) Then
                        Exit For
                    End If
                Next j
                ' Only a name not already seen is stored.
                If j = MajorNodesCnt Then
                    ' Growth example: after 101 names the count exceeds the upper bound of 100, so
                    ' the array is resized to 201 slots, keeping its contents.
                    If MajorNodesCnt > MajorNodes.GetUpperBound(0) Then ReDim Preserve MajorNodes(MajorNodesCnt + 100)
                    MajorNodes(MajorNodesCnt) = Node
                    MajorNodesCnt = MajorNodesCnt + 1
                End If
            Next

            ' Trims the array to the used count; with no nodes it becomes empty and nothing is
            ' added to the tree.
            ReDim Preserve MajorNodes(MajorNodesCnt - 1)

            'Assigns the nodes to the Nodes
            'sub-tree on the Grid
            For i = 0 To MajorNodesCnt - 1
                ' Looks up the 'Nodes' root by name for each addition and appends the major names
                ' in first-seen order.
                GetNodeFromName("Nodes", TempTree, Nothing, False).Nodes.Add(MajorNodes(i))
            Next i

            'new method gets major & minor nodes at the same time
            Dim SecondDecimalPos As Integer
            Dim MinorNode As String
            Dim MinorNodes As String

            For i = 0 To Temps.NoNodes - 1
                ' Walks the sorted node list, skipping Nothing entries, and splits each name at
                ' the first '.'. The text after it is the minor part, and the text before it is
                ' the major part with a leading '-' dropped.
                Node = Temps.NodeListSorted(i)

                If Not IsNothing(Node) Then
                    'Finds the minor node first
                    MinorNode = Node.Substring(Node.IndexOf(".") + 1)

                    'then the Major node
                    Node = Node.Substring(0, Node.IndexOf("."))
                    If Node.Substring(0, 1) = "-" Then
                        Node = Node.Substring(1)
                    End If

                End If
            Next

            'Adds the Nodes Tree to the GUI
            TempTree.MakeFullNodeTree(Nothing, 0)

            Dim Updating As Boolean
            Updating = False
            ' Groups are added from LocalGroups whether or not the group file exists; SuperGroups
            ' are added only when it does.
            If FSO.FileExists(CoverData.GroupFilename) Then
                CoverData.Temps.LocalGroups.AddGroupsToTree(TempTree, "Groups", True)
            Else
                CoverData.Temps.LocalGroups.AddGroupsToTree(TempTree, "Groups", True)
            End If
            ' SuperGroups come from the same LocalGroups collection, placed under the
            ' 'SuperGroups' root.
            If FSO.FileExists(CoverData.GroupFilename) Then
                CoverData.Temps.LocalGroups.AddGroupsToTree(TempTree, "SuperGroups", True)
            End If

            ' Drops the local alias; CoverData.Temps itself keeps its value.
            Temps = Nothing

        End If

    End Sub

End Class
End Namespace
