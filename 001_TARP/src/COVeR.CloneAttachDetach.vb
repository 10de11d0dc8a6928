' Lets the user re-point the selected connector's endpoints to or from clone boxes, whose names
' are the original box name prefixed with "CLONE->". Attaching changes an endpoint name to its
' clone's name, but only when a box with that clone name exists. Detaching strips the prefix
' again. Both handlers first record their own name in the shared CoverGUILog ring and act only
' when the selected object is a connector. After a change they set AutoDraw on the connector, call
' UpdateUndoList and repaint PictureBox1.
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region "Percent Complete Globals"
#End Region
#Region "Clones"

    Private Sub AttachToClone_Click(sender As System.Object, e As System.EventArgs) Handles AttachToClone.Click
        Dim StartAttach As Boolean
        Dim EndAttach As Boolean

        On Error GoTo ErrorHandler
        ' Advances the shared circular index into CoverGUILog. The index starts at 1 and wraps
        ' back to 1, so these handlers never write slot 0.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "AttachToClone_Click"

' This label is reached both by a jump and by falling through. On fall-through Err.Number is zero,
' so execution goes on into the connector logic.
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in AttachToClone_Click Method:" & Err.Description)
            Exit Sub
        End If

        If CurrentGHM.SelectedObject <> "" And CurrentGHM.SelectedType = "Connector" Then
            Dim i As Integer
            ' Scans every box for a clone of either endpoint. For example, BoxStart "Pump" matches
            ' a box named "CLONE->Pump". An endpoint that is already "CLONE->Pump" would be
            ' searched for as "CLONE->CLONE->Pump".
            For i = 0 To CurrentGHM.HMBoxes.Count - 1
                If CurrentGHM.HMBoxes(i).Name = "CLONE->" + CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart Then StartAttach = True
                If CurrentGHM.HMBoxes(i).Name = "CLONE->" + CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd Then EndAttach = True
            Next

            If StartAttach Or EndAttach Then
                ' When clones exist for both ends, neither endpoint is changed.
                If StartAttach And EndAttach Then
                Else
                    If StartAttach Then
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart = "CLONE->" + CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                        UpdateUndoList()
                    ElseIf EndAttach Then
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd = "CLONE->" + CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                        UpdateUndoList()
                    End If
                End If
            End If

        End If
        ' Repaints even when no endpoint changed.
        PictureBox1.Refresh()
    End Sub

    Private Sub DetachFromClone_Click(sender As System.Object, e As System.EventArgs) Handles DetachFromClone.Click
        Dim StartDetach As Boolean = False
        Dim EndDetach As Boolean = False


        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "DetachFromClone_Click"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in DetachFromClone_Click Method:" & Err.Description)
            Exit Sub
        End If

        If CurrentGHM.SelectedObject <> "" And CurrentGHM.SelectedType = "Connector" Then
            ' Length > 7 requires at least one character after the 7-character "CLONE->" prefix.
            ' This means Substring(7) below never yields an empty name; for example, "CLONE->Pump"
            ' gives "Pump".
            If CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart.Length > 7 AndAlso CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart.Substring(0, 7) = "CLONE->" Then StartDetach = True
            If CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd.Length > 7 AndAlso CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd.Substring(0, 7) = "CLONE->" Then EndDetach = True
            If StartDetach And EndDetach Then
                ' The buttons map to three choices: Yes detaches both ends, No only the start,
                ' Cancel only the end. The prompt shows each box name without its prefix. Closing
                ' the dialog returns Cancel, which detaches the end.
                Select Case MsgBox("Detach from Both?" + vbCrLf + "Yes" + vbCrLf + "No to Detach from " + CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart.Substring(7) + vbCrLf + "Cancel to Detach from " + CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd.Substring(7), MsgBoxStyle.YesNoCancel)
                    Case MsgBoxResult.Yes
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart = CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart.Substring(7)
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd = CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd.Substring(7)
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                        UpdateUndoList()
                        PictureBox1.Refresh()
                    Case MsgBoxResult.No
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart = CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart.Substring(7)
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                        UpdateUndoList()
                        PictureBox1.Refresh()
                    Case MsgBoxResult.Cancel
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd = CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd.Substring(7)
                        CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                        UpdateUndoList()
                        PictureBox1.Refresh()
                End Select
            ElseIf StartDetach Then
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart = CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxStart.Substring(7)
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                UpdateUndoList()
                PictureBox1.Refresh()
            ElseIf EndDetach Then
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd = CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).BoxEnd.Substring(7)
                CurrentGHM.HMConnectors(CurrentGHM.SelectedObject).AutoDraw = True
                UpdateUndoList()
                PictureBox1.Refresh()
            End If

        End If
    End Sub
#End Region

#Region "Animations"
#End Region

#Region "Icons"
#End Region

#Region "Forms"

#End Region

End Class
End Namespace
