' Keyboard handling for the COVeR form: ProcessCmdKey intercepts keys before the focused control,
' records each one in a circular keystroke log, lets the base form process it, and then maps it to
' actions on the current heat map canvas (CurrentGHM). The actions are undo, deleting or isolating
' boxes, showing or hiding connectors, connector colour and line style, value displays, copying
' the canvas as an image, and loading or saving a layout. Arrow keys only store a direction code
' in CursorDown; PicBoxTimer_Tick reads that code on each tick to move the selected box, and KeyUp
' clears it. The selection (SelectedType and SelectedObject) decides what most letter keys do, so
' one letter can act on a connector, a box or the whole layout. Edits that change the drawing call
' UpdateUndoList before refreshing PictureBox1.
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports System.IO.Compression
Imports IWshRuntimeLibrary
Imports TARP.Common

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs before the focused control sees the key. The value returned is the base class result
    ''' computed before the Select; the custom actions below never change it, and each Exit Function
    ''' returns it as it stands.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Windows.Forms.Message, _
            ByVal keyData As System.Windows.Forms.Keys) As Boolean

        ' Used only by the copy-image shortcut, to find an unused file name.
        Dim FileSysObj As New Common.FSO2

        ' Any error after this point, including one raised inside the Select below, jumps back to
        ' ErrorHandler, which shows a message and leaves the function.
        On Error GoTo ErrorHandler

        ' Returning False without calling the base leaves typing in text boxes, combo boxes and
        ' check boxes to those controls, so letters such as S or L do not fire shortcuts there. A
        ' text box named PictureBox1Focus is still handled as shortcuts.
        If Me.ActiveControl.GetType.Name = "TextBox" And Me.ActiveControl.Name <> "PictureBox1Focus" Then
            Return False
        End If

        If Me.ActiveControl.GetType.Name = "ComboBox" Then
            Return False
        End If

        If Me.ActiveControl.GetType.Name = "CheckBox" Then
            Return False
        End If

        ' The log is a ring buffer that uses slots 1 to the upper bound and never slot 0. With an
        ' upper bound of 100, the index goes from 100 to 1 and overwrites the oldest entry.
        If IsNothing(CoverKeystrokeIndex) Then CoverKeystrokeIndex = 0
        CoverKeystrokeIndex = CoverKeystrokeIndex + 1
        If CoverKeystrokeIndex > CoverKeystrokeLog.GetUpperBound(0) Then CoverKeystrokeIndex = 1
        CoverKeystrokeLog(CoverKeystrokeIndex) = "ProcessCmdKey: " & keyData.ToString()

' Reached in two ways: by falling through after logging, when Err.Number is 0 and the code carries
' on, or by a jump after an error.
ErrorHandler:

        If Err.Number <> 0 Then
            MsgBox("Error in ProcessCmdKey OverRide:" & vbCrLf & Err.Description)
            Exit Function
        End If

        ' The base runs first, so menu and form shortcuts still fire. Its result is what the
        ' function returns.
        ProcessCmdKey = MyBase.ProcessCmdKey(msg, keyData)

        Dim Output As String
        Dim Logger As StreamWriterPlus

        ' Keys are matched on their ToString text, so a combination reads as key then modifier.
        ' For example, Ctrl+Z is "Z, Control".
        Select Case keyData.ToString

            ' Writes both ring buffers to files, oldest entry first. With an upper bound of 5, an
            ' index of 2 and every slot filled, the order is 3, 4, 5, 1, 2.
            Case "F12"
                Output = ""
                ' Before the buffer has wrapped, the slots after the index are empty, so this loop
                ' stops at once and only slots 1 to the index are written.
                For N As Integer = CoverGUIIndex + 1 To CoverGUILog.GetUpperBound(0)
                    If IsNothing(CoverGUILog(N)) Then Exit For
                    Output = Output & vbCrLf & CoverGUILog(N)
                Next N

                For N As Integer = 1 To CoverGUIIndex
                    Output = Output & vbCrLf & CoverGUILog(N)
                Next N

                Logger = New StreamWriterPlus(CoverLogStream.Filename & "_GUI", False)
                Logger.WriteLine(Output)
                Logger.Close()

                Output = ""
                ' The keystroke log is written in the same order. This F12 press was logged above,
                ' so it is the last line of the file.
                For N As Integer = CoverKeystrokeIndex + 1 To CoverKeystrokeLog.GetUpperBound(0)
                    If IsNothing(CoverKeystrokeLog(N)) Then Exit For
                    Output = Output & vbCrLf & CoverKeystrokeLog(N)
                Next N

                For N As Integer = 1 To CoverKeystrokeIndex
                    Output = Output & vbCrLf & CoverKeystrokeLog(N)
                Next N

                Logger = New StreamWriterPlus(CoverLogStream.Filename & "_Key", False)
                Logger.WriteLine(Output)
                Logger.Close()
                Exit Function

            Case "Z, Control"

                RestoreUndo()
                Exit Function

            ' Direction codes read by PicBoxTimer_Tick are 1 for up, 2 for right, 3 for down and 4
            ' for left, plus 10 with Control for 10-pixel steps. These cases exit before
            ' PicBoxTimer.Enabled at the end, so they do not start the timer themselves.
            Case "Up"
                CursorDown = 1
                Exit Function

            Case "Right"
                CursorDown = 2
                Exit Function

            Case "Down"
                CursorDown = 3
                Exit Function

            Case "Left"
                CursorDown = 4
                Exit Function

            Case "Up, Control"
                CursorDown = 11
                Exit Function

            Case "Right, Control"
                CursorDown = 12
                Exit Function

            Case "Down, Control"
                CursorDown = 13
                Exit Function

            Case "Left, Control"
                CursorDown = 14
                Exit Function

            ' Has an empty body: it keeps CursorDown and falls through to enabling the timer.
            Case "Control"

            ' Shift with = or . (+ and > on a US layout) reveals one more connector; minus or
            ' Shift with , (<) hides one.
            Case "Oemplus, Shift", "OemPeriod, Shift"

                ShowNextConnector()
                UpdateUndoList()
                PictureBox1.Refresh()
                Exit Function

            Case "OemMinus", "Oemcomma, Shift"

                HideLastConnector()
                UpdateUndoList()
                PictureBox1.Refresh()
                Exit Function

            Case "Delete"

                ' Stops any held-arrow movement of the box that is about to be deleted.
                CursorDown = 0
                If CurrentGHM.SelectedType = "Box" Then

                    'If selected object is a box CLONE, then remove the clone
                    '   However, don't disable clone's connectors.
                    '       Instead, reattach them to the parent GROUP and ask the user
                    '       whether to display them.

                    If CurrentGHM.HMBoxes.Item(CurrentGHM.SelectedObject).Name.Length > 7 Then
                        ' A clone name starts with the 7-character "CLONE->" and must be longer
                        ' than that, so a parent name follows the prefix.
                        If CurrentGHM.HMBoxes.Item(CurrentGHM.SelectedObject).Name.Substring(0, 7) = "CLONE->" Then
                            Dim Name As String = CurrentGHM.SelectedObject

                            ' Looks the selected name up by index. If it is not found, the message
                            ' is shown and nothing is changed.
                            Dim i As Integer
                            For i = 0 To CurrentGHM.HMBoxes.Count - 1
                                If CurrentGHM.HMBoxes.Item(i).Name = Name Then Exit For
                            Next
                            If i = CurrentGHM.HMBoxes.Count Then
                                MsgBox("Please ensure that a Group is selected for the current HeatMap level and retry.")
                                Exit Function
                            End If

                            With CurrentGHM
                                ' Both branches move the clone's connectors to the parent.
                                ' Substring(7) strips the prefix, so "CLONE->Pump" becomes "Pump",
                                ' and AutoDraw is turned on. Only Visible depends on the user's
                                ' answer.
                                If MsgBox("Connectors to Clone will now be reattached to parent Group.  Do you wish to display these connectors?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                                    For i = .HMConnectors.Count - 1 To 0 Step -1
                                        If .HMConnectors.Item(i).BoxStart = Name Then
                                            .HMConnectors.Item(i).BoxStart = .HMConnectors.Item(i).BoxStart.Substring(7)
                                            .HMConnectors.Item(i).AutoDraw = True
                                            .HMConnectors.Item(i).Visible = True
                                        ElseIf .HMConnectors.Item(i).BoxEnd = Name Then
                                            .HMConnectors.Item(i).BoxEnd = .HMConnectors.Item(i).BoxEnd.Substring(7)
                                            .HMConnectors.Item(i).AutoDraw = True
                                            .HMConnectors.Item(i).Visible = True
                                        End If
                                    Next
                                Else
                                    For i = .HMConnectors.Count - 1 To 0 Step -1
                                        If .HMConnectors.Item(i).BoxStart = Name Then
                                            .HMConnectors.Item(i).BoxStart = .HMConnectors.Item(i).BoxStart.Substring(7)
                                            .HMConnectors.Item(i).AutoDraw = True
                                            .HMConnectors.Item(i).Visible = False
                                        ElseIf .HMConnectors.Item(i).BoxEnd = Name Then
                                            .HMConnectors.Item(i).BoxEnd = .HMConnectors.Item(i).BoxEnd.Substring(7)
                                            .HMConnectors.Item(i).AutoDraw = True
                                            .HMConnectors.Item(i).Visible = False
                                        End If
                                    Next
                                End If

                                ' The clone is removed from HMBoxes, unlike ordinary boxes, which
                                ' are only hidden and stay in the collection. This branch clears
                                ' the selection itself and exits before the shared tail below.
                                .HMBoxes.Remove(.SelectedObject)
                                .SelectedObject = ""
                                .SelectedType = ""

                                UpdateUndoList()
                                PictureBox1.Refresh()
                                Exit Function
                            End With
                        Else
                            ' A box that is not a clone is hidden, not removed. The same hiding
                            ' runs in the outer Else for names of 7 characters or fewer.
                            CurrentGHM.HMBoxes.Item(CurrentGHM.SelectedObject).Visible = False

                            'Added in 5.201 to fix bug where deleting Box in a HeatMap left behind unattached connectors
                            'If Invisible Box attached to any connectors, set connectors to invisisble as well.
                            With CurrentGHM
                                For i As Integer = .HMConnectors.Count - 1 To 0 Step -1
                                    If .HMConnectors.Item(i).BoxStart = .SelectedObject Then
                                        .HMConnectors.Item(i).Visible = False
                                    ElseIf .HMConnectors.Item(i).BoxEnd = .SelectedObject Then
                                        .HMConnectors.Item(i).Visible = False
                                    End If
                                Next
                            End With
                        End If
                    Else
                        CurrentGHM.HMBoxes.Item(CurrentGHM.SelectedObject).Visible = False

                        'Added in 5.201 to fix bug where deleting Box in a HeatMap left behind unattached connectors
                        'If Invisible Box attached to any connectors, set connectors to invisisble as well.
                        With CurrentGHM
                            For i As Integer = .HMConnectors.Count - 1 To 0 Step -1
                                If .HMConnectors.Item(i).BoxStart = .SelectedObject Then
                                    .HMConnectors.Item(i).Visible = False
                                ElseIf .HMConnectors.Item(i).BoxEnd = .SelectedObject Then
                                    .HMConnectors.Item(i).Visible = False
                                End If
                            Next
                        End With
                    End If

                    ' Shared tail for hidden boxes: clear the selection so later keys no longer
                    ' target the hidden box, then record the undo step and redraw.
                    CurrentGHM.SelectedObject = ""
                    CurrentGHM.SelectedType = ""

                    UpdateUndoList()
                    PictureBox1.Refresh()

                ElseIf CurrentGHM.SelectedType = "Connector" Then

                    ' A deleted connector is only hidden and stays in HMConnectors.
                    CurrentGHM.HMConnectors.Item(CurrentGHM.SelectedObject).Visible = False
                    CurrentGHM.SelectedType = ""
                    CurrentGHM.SelectedObject = ""
                    UpdateUndoList()
                    PictureBox1.Refresh()

                    ' Re-runs the tree's selection handler with Nothing as event args after the
                    ' change.
                    TempTree_AfterSelect(TempTree, Nothing)

                End If

                Exit Function

            Case "A"

                ' When no connector is selected, this and the other colour letters leave the
                ' Select with no action other than enabling the timer at the end.
                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    ConResetToAutoDraw_Click(ConResetToAutoDraw, Nothing)
                    Exit Function
                End If

            Case "B"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Color_Click(Blue, Nothing)
                    Exit Function
                End If

            Case "C, Control", "Insert, Control"    'Not a bug!

                ' Renders whatever the canvas currently shows, the plot or the layout, into a
                ' bitmap the size of PictureBox1.
                Dim myImage As New System.Drawing.Bitmap(Me.PictureBox1.Width, Me.PictureBox1.Height)
                Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(myImage)

                If ShowingPlot = True Then
                    CoverData.DrawPlot(g)
                Else
                    CurrentGHM.DrawLayout(g)
                End If

                Dim i As Integer
                ' Finds the first CoverImageN.bmp that does not yet exist, trying N from 1 to
                ' 10000. If all exist, the For loop leaves i at 10001 and that name is used.
                For i = 1 To 10000
                    If FileSysObj.FileExists(Path.Combine(COVeRScratchDirectory, "CoverImage" & i.ToString & ".bmp")) = False Then Exit For
                Next
                myImage.Save(Path.Combine(COVeRScratchDirectory, "CoverImage" & i.ToString & ".bmp"))
                ' The drawing objects are disposed before the saved file is read back, and the
                ' image loaded from the file is the one placed on the clipboard.
                g.Dispose()
                myImage.Dispose()

                Dim newimage As System.Drawing.Image = System.Drawing.Image.FromFile(Path.Combine(COVeRScratchDirectory, "CoverImage" & i.ToString & ".bmp"))
                Clipboard.SetImage(newimage)
                Exit Function

            Case "D"

                ' D has three meanings: dashed line for a connector, temperature display for a
                ' box, and otherwise the next decimal setting.
                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Linetype_Click(Dashed, Nothing)
                    Exit Function

                ElseIf CurrentGHM.SelectedType = "Box" And CurrentGHM.SelectedObject <> "" Then
                    ShowAppliedHeat_Click(ShowTemperature, Nothing)

                    ' The three box-value toolbar buttons are set by hand so that only the chosen
                    ' one shows as pushed.
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = True

                    PictureBox1.Refresh()
                    Exit Function
                Else
                    ' Cycles through 0, 1, 2, 3 and back to 0 decimals. Each line exits after it
                    ' acts, so only one step happens per press. With OneDecimal checked, the
                    ' second line switches to two decimals and exits before the third line can see
                    ' the new state.
                    If NoDecimal.Checked = True Then Decimal_Click(OneDecimal, Nothing) : Exit Function
                    If OneDecimal.Checked = True Then Decimal_Click(TwoDecimals, Nothing) : Exit Function
                    If TwoDecimals.Checked = True Then Decimal_Click(ThreeDecimals, Nothing) : Exit Function
                    If ThreeDecimals.Checked = True Then Decimal_Click(NoDecimal, Nothing) : Exit Function
                End If

            Case "G"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Color_Click(BrightGreen, Nothing)
                    Exit Function
                End If

            Case "H"

                ' H isolates the selected box. Everything is marked not temporarily visible, and
                ' then only the selected box's visible connectors with a non-zero value, together
                ' with their two end boxes, are marked again.
                If CurrentGHM.SelectedType = "Box" Then

                    For i As Integer = 0 To CurrentGHM.HMBoxes.Count - 1
                        CurrentGHM.HMBoxes.Item(i).TempVisible = False
                    Next

                    For i As Integer = 0 To CurrentGHM.HMConnectors.Count - 1

                        CurrentGHM.HMConnectors.Item(i).TempVisible = False

                        If (CurrentGHM.HMConnectors.Item(i).BoxStart = CurrentGHM.SelectedObject _
                        Or CurrentGHM.HMConnectors.Item(i).BoxEnd = CurrentGHM.SelectedObject) _
                        And CurrentGHM.HMConnectors.Item(i).Visible = True Then
                            With CurrentGHM
                                ' ShowConnectorValue from 0 to 6 chooses which quantity is
                                ' formatted. Any other value leaves TextStr as it was.
                                Select Case .ShowConnectorValue
                                    Case 0
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).TotHeatFlow,
                                                                                            .NumericFormat)
                                    Case 1
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).LinHeatFlow,
                                                                                            .NumericFormat)
                                    Case 2
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).RadHeatFlow,
                                                                                            .NumericFormat)
                                    Case 3
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).LinConductance,
                                                                                            .NumericFormat)
                                    Case 4
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).RadConductance,
                                                                                            .NumericFormat)
                                    Case 5
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).RdkHeatFlow,
                                                                                            .NumericFormat)
                                    Case 6
                                        .HMConnectors.Item(i).TextStr = Format(.HMConnectors.Item(i).RdkConductance,
                                                                                            .NumericFormat)
                                End Select
                            End With

                            ' The zero test reads the formatted text, so a value that
                            ' NumericFormat shows as zero counts as zero and stays hidden. The
                            ' selected box itself reappears only if at least one of its connectors
                            ' passes this test.
                            If CSng(CurrentGHM.HMConnectors.Item(i).TextStr) = 0 Then
                            Else
                                CurrentGHM.HMBoxes.Item(CurrentGHM.HMConnectors.Item(i).BoxStart).TempVisible = True
                                CurrentGHM.HMBoxes.Item(CurrentGHM.HMConnectors.Item(i).BoxEnd).TempVisible = True
                                CurrentGHM.HMConnectors.Item(i).TempVisible = True
                            End If
                        End If
                    Next
                End If

                ' With no box selected, H only redraws.
                PictureBox1.Refresh()
                Exit Function

            Case "K"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Color_Click(Black, Nothing)
                    Exit Function
                End If

            Case "L"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    ShowTotHeatFlow_Click(ShowLinHeatFlow, Nothing)
                    ' The seven connector-value buttons are set by hand so that exactly one shows
                    ' as pushed.
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = True
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    Exit Function
                End If

                ' Without a selected connector, L acts as the Load Layout toolbar button, even
                ' when a box is selected.
                ToolBar1_ButtonClick(ToolBar1, New System.Windows.Forms.ToolBarButtonClickEventArgs(LoadLayout))
                Exit Function

            Case "O"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Color_Click(Orange, Nothing)
                    Exit Function
                End If

            Case "Q"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    ' Q shows total heat flow for a connector, or applied heat for a box.
                    ShowTotHeatFlow_Click(ShowTotHeatFlow, Nothing)
                    ShowQTotal.Pushed = True
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = False
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    Exit Function

                ElseIf CurrentGHM.SelectedType = "Box" And CurrentGHM.SelectedObject <> "" Then
                    ShowAppliedHeat_Click(ShowAppliedHeat, Nothing)
                    ShowBoxQApplied.Pushed = True
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = False
                    PictureBox1.Refresh()
                    Exit Function
                End If

            Case "R"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Color_Click(Red, Nothing)
                    Exit Function
                End If

            Case "S"

                ' S sets a solid line for a connector. With a box selected it does nothing here
                ' and falls through to the timer line; with nothing selected it acts as the Save
                ' Layout toolbar button.
                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Linetype_Click(Solid, Nothing)
                    Exit Function

                ElseIf CurrentGHM.SelectedType = "Box" And CurrentGHM.SelectedObject <> "" Then

                Else

                    ToolBar1_ButtonClick(ToolBar1, New System.Windows.Forms.ToolBarButtonClickEventArgs(SaveLayout))

                    Exit Function
                End If

            Case "T"

                ' T sets turquoise for a connector, or the temperature display for a box, in the
                ' same way as D.
                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    Color_Click(Turquoise, Nothing)
                    Exit Function

                ElseIf CurrentGHM.SelectedType = "Box" And CurrentGHM.SelectedObject <> "" Then
                    ShowAppliedHeat_Click(ShowTemperature, Nothing)
                    ShowBoxQApplied.Pushed = False
                    ShowBoxImbalance.Pushed = False
                    ShowBoxTemperature.Pushed = True
                    PictureBox1.Refresh()
                    Exit Function
                End If

            Case "V"

                If CurrentGHM.SelectedType = "Connector" And CurrentGHM.SelectedObject <> "" Then
                    ' V shows radiative heat flow for the selected connector.
                    ShowTotHeatFlow_Click(ShowRadHeatFlow, Nothing)
                    ShowQTotal.Pushed = False
                    ShowQLin.Pushed = False
                    ShowQRad.Pushed = True
                    ShowGLin.Pushed = False
                    ShowGRad.Pushed = False
                    ShowQRdk.Pushed = False
                    ShowGRdk.Pushed = False
                    Exit Function
                End If

            ' Holding Shift, alone or with Control, keeps CursorDown and reaches the timer line.
            Case (Keys.ShiftKey Or Keys.Shift Or Keys.Control).ToString

            Case (Keys.ShiftKey Or Keys.Shift).ToString

            Case Else
                ' Any other key stops box movement and animation and leaves the timer as it is.
                CursorDown = 0
                InAnimation = False
                Exit Function
        End Select

        ' Reached only by cases that did not exit: the empty cases and the letter cases whose
        ' condition failed.
        PicBoxTimer.Enabled = True

    End Function

    ''' <summary>
    ''' KeyPreview sends every key here first: the modifier flags follow the keys held down.
    ''' </summary>
    Private Sub COVeR_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        CtrlDown = e.Control
        AltDown = e.Alt
        ShiftDown = e.Shift
    End Sub

    ''' <summary>
    ''' Releasing a key clears the flags of the modifiers no longer held and stops the movement
    ''' that an arrow key started in ProcessCmdKey.
    ''' </summary>
    Private Sub COVeR_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' KeyUp also fires when a modifier is released, so letting go of Control while an arrow is
        ' held sets CursorDown to 0. This stops the movement rather than dropping it to 1-pixel
        ' steps.
        CtrlDown = e.Control
        AltDown = e.Alt
        ShiftDown = e.Shift
        CursorDown = 0
    End Sub

    ''' <summary>
    ''' While an arrow key is held (CursorDown 1 to 4 for up, right, down and left, 11 to 14 with
    ''' Control) the selected box of the canvas moves 1 pixel, or 10 with Control, each tick.
    ''' </summary>
    Private Sub PicBoxTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles PicBoxTimer.Tick
        Dim StepSize As Single, Box As GraphicalHMObjects.HMBoxCollection.HMBox
        On Error GoTo ErrorHandler
        ' Nothing moves unless an arrow code is set, the layout rather than the plot is shown, a
        ' heat map exists and a box is selected.
        If CursorDown = 0 Or ShowingPlot Or IsNothing(CurrentGHM) Then Exit Sub
        If CurrentGHM.SelectedType <> "Box" Or CurrentGHM.SelectedObject = "" Then Exit Sub
        ' Codes 11 to 14 give a step of 10; codes 1 to 4 give a step of 1.
        StepSize = IIf(CursorDown > 10, 10, 1)
        Box = CurrentGHM.HMBoxes.Item(CurrentGHM.SelectedObject)
        ' Mod 10 folds both ranges onto one direction. Code 13 gives 3, so Top grows by 10 and the
        ' box moves down, since screen y grows downward.
        Select Case CursorDown Mod 10
            Case 1 : Box.Top = Box.Top - StepSize
            Case 2 : Box.Left = Box.Left + StepSize
            Case 3 : Box.Top = Box.Top + StepSize
            Case 4 : Box.Left = Box.Left - StepSize
        End Select
        ' Re-routes the moved box's connectors so they stay attached to it.
        CurrentGHM.AdjustConnectorsAfterMoveOrResize(Box.Name)
        PictureBox1.Refresh()
        Exit Sub

ErrorHandler:
        ' Clearing the code stops later ticks from repeating the same error message.
        CursorDown = 0
        MsgBox("Error in PicBoxTimer_Tick Method:" & vbCrLf & Err.Description)
    End Sub

    ''' <summary>
    ''' Shows the hidden connector with the largest heat flow between two visible boxes of the
    ''' current canvas.
    ''' </summary>
    Private Sub ShowNextConnector()
        ' -1 marks that no candidate has been found yet.
        Dim i As Integer, Best As Integer = -1
        If IsNothing(CurrentGHM) Then Exit Sub
        With CurrentGHM
            For i = 0 To .HMConnectors.Count - 1
                ' Only hidden connectors whose two boxes are both visible can be shown, so a
                ' revealed connector never hangs from a hidden box.
                If Not .HMConnectors(i).Visible AndAlso .HMBoxes.Item(.HMConnectors(i).BoxStart).Visible AndAlso .HMBoxes.Item(.HMConnectors(i).BoxEnd).Visible Then
                    ' Magnitude decides, whatever the sign, and ties keep the earliest index. With
                    ' flows 3, -5 and 5, index 1 wins and index 2 does not replace it.
                    If Best = -1 OrElse Math.Abs(.HMConnectors(i).TotHeatFlow) > Math.Abs(.HMConnectors(Best).TotHeatFlow) Then Best = i
                End If
            Next i
            If Best = -1 Then Exit Sub
            .HMConnectors(Best).Visible = True
            .HMConnectors(Best).TempVisible = True
        End With
    End Sub

    ''' <summary>
    ''' Hides the visible connector with the smallest heat flow on the current canvas.
    ''' </summary>
    Private Sub HideLastConnector()
        Dim i As Integer, Least As Integer = -1
        If IsNothing(CurrentGHM) Then Exit Sub
        With CurrentGHM
            ' Considers every visible connector, whether or not its boxes are visible. The
            ' smallest magnitude goes first and ties keep the earliest index. This is not the
            ' reverse of ShowNextConnector: after a flow of 9 has been shown, this hides the
            ' smallest visible flow, for example 1, not the 9.
            For i = 0 To .HMConnectors.Count - 1
                If .HMConnectors(i).Visible Then
                    If Least = -1 OrElse Math.Abs(.HMConnectors(i).TotHeatFlow) < Math.Abs(.HMConnectors(Least).TotHeatFlow) Then Least = i
                End If
            Next i
            ' With no visible connector, nothing changes.
            If Least = -1 Then Exit Sub
            .HMConnectors(Least).Visible = False
            .HMConnectors(Least).TempVisible = False
        End With
    End Sub

End Class
End Namespace
