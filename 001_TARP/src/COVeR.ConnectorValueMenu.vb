' Handles the connector-value menu for the COVeR form, where one shared click handler picks what
' the diagram shows on each connector. Each click is first logged into the circular CoverGUILog
' array. The clicked item's caption then selects one of eight modes. That mode's menu item is
' checked and its toolbar button pushed, and the other seven pairs are cleared. The mode's code, 0
' to 7, is copied into ShowConnectorValue on whichever of the five GHM objects exist. PictureBox1
' is then repainted. Option Strict Off is needed because sender is read late-bound for its name
' and text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Public Class COVeR
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' One handler serves all eight menu items, so the item is told apart only by sender.text, and
	''' each Case string must match a menu caption exactly. A click whose caption matches no Case
	''' changes no state, but the picture box is still refreshed.
	''' </summary>
	Private Sub ShowTotHeatFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTotHeatFlow.Click, ShowLinHeatFlow.Click, ShowRadHeatFlow.Click, ShowLinCond.Click, ShowRadCond.Click, ShowRdkCond.Click, ShowRdkHeatFlow.Click, ShowRdkNothing.Click
        ' Only the logging steps can jump to skipCoverGUI on error. When logging succeeds,
        ' execution also falls through to the label with Err.Number at zero, so the mode change
        ' below runs.
        On Error GoTo skipCoverGUI
        ' An unset index is treated as 0, so the increment below puts the very first log entry in
        ' slot 1.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        ' The log is a ring that restarts at slot 1 rather than 0. With an upper bound of 50, the
        ' index goes 49, 50, then 51, which wraps to 1 and overwrites the oldest entry. Slot 0 is
        ' never written.
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        ' sender.name is resolved at run time, and it raises an error if the sender has no such
        ' member. That error is caught by the handler above.
        CoverGUILog(CoverGUIIndex) = "ShowTotHeatFLow_Click: " & sender.name
skipCoverGUI:
        ' A nonzero Err.Number means logging failed. The user sees the message, and the mode is
        ' left as it was, with no refresh.
        If Err.Number Then
            MsgBox("Error in ShowTotHeatFlow_Click Method:" & vbCrLf & Err.Description)
        Else
            ' Every branch assigns all eight menu Checked flags and all eight toolbar Pushed flags
            ' explicitly. The menu and toolbar therefore stay in step and show one active mode
            ' whatever was selected before. Any new mode must add its pair to every branch.
            Select Case sender.text
                Case "Show Total Heat Flow"
                    ' Mode 0, total heat flow: the ShowTotHeatFlow menu item pairs with the
                    ' ShowQTotal button.
                    ShowTotHeatFlow.Checked = True
                    ShowQTotal.Pushed = True
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False
                    ' Each GHM object is set only if it exists, so views that were never created
                    ' are skipped without error. All five get the same code so that every existing
                    ' view draws the same quantity.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 0
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 0
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 0
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 0
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 0
                ' Mode 1, linear heat flow, pairs ShowLinHeatFlow with ShowQLin.
                Case "Show Linear Heat Flow"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = True
                    ShowQLin.Pushed = True
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False
                    ' Code 1 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 1
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 1
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 1
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 1
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 1
                ' Mode 2, radiative heat flow, pairs ShowRadHeatFlow with ShowQRad.
                Case "Show Radiative Heat Flow"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = True
                    ShowQRad.Pushed = True
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False

                    ' Code 2 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 2
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 2
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 2
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 2
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 2
                ' Mode 3, linear conductance, pairs ShowLinCond with ShowGLin.
                Case "Show Linear Conductance"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = True
                    ShowGLin.Pushed = True
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False

                    ' Code 3 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 3
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 3
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 3
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 3
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 3
                ' Mode 4, radiative conductance, pairs ShowRadCond with ShowGRad.
                Case "Show Radiative Conductance"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = True
                    ShowGRad.Pushed = True
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False

                    ' Code 4 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 4
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 4
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 4
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 4
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 4
                ' Mode 5, the Radk heat flow, pairs ShowRdkHeatFlow with ShowQRdk.
                Case "Show Radk Heat Flow"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = True
                    ShowQRdk.Pushed = True
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False


                    ' Code 5 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 5
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 5
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 5
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 5
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 5
                ' Mode 6, the Radk conductance, pairs ShowRdkCond with ShowGRdk.
                Case "Show Radk Conductance"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = True
                    ShowGRdk.Pushed = True
                    ShowRdkNothing.Checked = False
                    ShowConnectorNothing.Pushed = False

                    ' Code 6 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 6
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 6
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 6
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 6
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 6
                ' Mode 7 shows no connector value. It pairs the ShowRdkNothing menu item with the
                ' ShowConnectorNothing toolbar button.
                Case "Show Nothing (Connector)"
                    ShowTotHeatFlow.Checked = False
                    ShowQTotal.Pushed = False
                    ShowLinHeatFlow.Checked = False
                    ShowQLin.Pushed = False
                    ShowRadHeatFlow.Checked = False
                    ShowQRad.Pushed = False
                    ShowLinCond.Checked = False
                    ShowGLin.Pushed = False
                    ShowRadCond.Checked = False
                    ShowGRad.Pushed = False
                    ShowRdkHeatFlow.Checked = False
                    ShowQRdk.Pushed = False
                    ShowRdkCond.Checked = False
                    ShowGRdk.Pushed = False
                    ShowRdkNothing.Checked = True
                    ShowConnectorNothing.Pushed = True

                    ' Code 7 is written to every existing GHM object.
                    If Not IsNothing(MajorGHM) Then MajorGHM.ShowConnectorValue = 7
                    If Not IsNothing(MinorGHM) Then MinorGHM.ShowConnectorValue = 7
                    If Not IsNothing(SubGHM) Then SubGHM.ShowConnectorValue = 7
                    If Not IsNothing(Sub2GHM) Then Sub2GHM.ShowConnectorValue = 7
                    If Not IsNothing(Sub3GHM) Then Sub3GHM.ShowConnectorValue = 7
            End Select
            ' Setting ShowConnectorValue does not redraw anything here, so the picture box is
            ' refreshed to show the new mode at once. This line runs on every click that logged
            ' without error, including one whose caption matched no Case.
            PictureBox1.Refresh()
        End If
    End Sub
End Class
End Namespace
