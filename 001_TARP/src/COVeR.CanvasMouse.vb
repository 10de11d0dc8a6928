' Turns mouse input on the PictureBox1 canvas into edits of the boxes and connectors of
' CurrentGHM. A press selects and starts a move or resize, each move updates only preview fields
' (MovingLeft, MovingTop, ResizingWidth, ResizingHeight, TextLocation) and repaints, and the
' release copies the preview into Left, Top, Width and Height and records an undo step. The three
' handlers share state through each item's Moving, Resizing and MovingText flags and its press
' point OriginX/OriginY, from which every drag delta is measured. The form-level overrides pass
' events that fall inside the picture box's rectangle to the canvas handlers, after shifting them
' into canvas coordinates. Every handler also writes its name into the ring log CoverGUILog.
Imports TARP.DrawingTools
Imports TARP.GraphicalHMObjects
Imports TARP.GraphicalHMObjects.HMConnectorCollection
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every pointer move. It first stores the pointer for the floating summary, then
    ''' updates the first moving box (or any resizing box), and then updates connectors only if the
    ''' box loop ran to its end. Nothing is committed here; Canvas_MouseUp turns the preview fields
    ''' into real geometry.
    ''' </summary>
    Private Sub Canvas_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove
        Dim i As Integer
        Dim ErrLoc As Object
        Try
            ' While a plot is shown the canvas displays the plot, so dragging model items is
            ' switched off.
            If ShowingPlot Then Exit Sub
            If Not IsNothing(CurrentGHM) Then
                ' The summary is drawn at the pointer on repaint, and clearing LockSummary lets
                ' the refresh at the end of this method move it.
                CurrentGHM.FloatSummaryX = e.X
                CurrentGHM.FloatSummaryY = e.Y
                CurrentGHM.LockSummary = False
            Else
                Exit Sub
            End If
            If IsNothing(CurrentGHM) Then Exit Sub
            For i = 0 To CurrentGHM.HMBoxes.Count - 1
                With CurrentGHM.HMBoxes(i)
                    If .Moving Then
                        ' Ring log: the index advances and wraps back to 1, not 0, past the end of
                        ' the array. If the new entry equals the one before it, the index steps
                        ' back so the next write overwrites it, so a long drag leaves a single
                        ' "Moving Box" entry instead of one per event. In this file slot 0 is
                        ' never written and is only read as the entry before slot 1.
                        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
                        CoverGUIIndex = CoverGUIIndex + 1
                        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
                        CoverGUILog(CoverGUIIndex) = "Canvas_MouseMove: Moving Box"
                        If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex = CoverGUIIndex - 1
                        Try
                            ' The grab offset is kept: OriginX - Left is how far into the box the
                            ' press landed. E.g. Left 100, press at OriginX 130, pointer now at
                            ' 200: MovingLeft = 200 - 30 = 170, so the same point of the box stays
                            ' under the cursor. Left itself stays 100 until release.
                            .MovingLeft = e.X - (.OriginX - .Left)
                            .MovingTop = e.Y - (.OriginY - .Top)
                            ' ErrLoc names the step in progress so the message box can say which
                            ' call failed.
                            ErrLoc = "Calling AdjustConnectorsAfterResize"
                            ' Connectors attached to this box are re-routed on every move so they
                            ' follow its preview position.
                            CurrentGHM.AdjustConnectorsAfterMoveOrResize(CurrentGHM.HMBoxes(i).Name)
                            ErrLoc = "PictureBox1.Refresh"
                            PictureBox1.Refresh()
                        Catch ex As Exception
                            MsgBox("Error detected in Canvas.MouseMove (Moving)" & vbCrLf & ex.Message & vbCrLf & ErrLoc & vbCrLf & CurrentGHM.HMBoxes(i).Name)
                        End Try
                        ' Leaving the loop early also leaves i below the box count, which skips
                        ' the connector pass below.
                        Exit For
                    ElseIf .Resizing Then
                        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
                        CoverGUIIndex = CoverGUIIndex + 1
                        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
                        CoverGUILog(CoverGUIIndex) = "Canvas_MouseMove: Resizing Box"
                        If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex = CoverGUIIndex - 1
                        Try
                            ErrLoc = "Setting Sizes"
                            ' The corner comes from hit-testing the press point against the box's
                            ' committed geometry, which does not change until release, so the same
                            ' corner is chosen on every move of one drag. The pointer delta grows
                            ' the box on the dragged side, and for north or west corners it also
                            ' shifts the top or left edge so the opposite corner stays put.
                            If CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.NorthWest Then
                                ' E.g. Width 80, Left 40, press at OriginX 40, pointer at 50:
                                ' ResizingWidth 70 and MovingLeft 50, so the right edge stays at
                                ' 120.
                                .ResizingWidth = .Width - (e.X - .OriginX)
                                .ResizingHeight = .Height - (e.Y - .OriginY)
                                .MovingLeft = .Left + (e.X - .OriginX)
                                .MovingTop = .Top + (e.Y - .OriginY)
                            ElseIf CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.NorthEast Then
                                .ResizingWidth = .Width + (e.X - .OriginX)
                                .ResizingHeight = .Height - (e.Y - .OriginY)
                                ' North-east keeps the left edge and moves only the top.
                                .MovingLeft = .Left
                                .MovingTop = .Top + (e.Y - .OriginY)
                            ElseIf CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.SouthEast Then
                                .ResizingWidth = .Width + (e.X - .OriginX)
                                .ResizingHeight = .Height + (e.Y - .OriginY)
                                .MovingLeft = .Left
                                .MovingTop = .Top
                            ElseIf CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.SouthWest Then
                                .ResizingWidth = .Width - (e.X - .OriginX)
                                .ResizingHeight = .Height + (e.Y - .OriginY)
                                .MovingLeft = .Left + (e.X - .OriginX)
                                .MovingTop = .Top
                            End If
                            ErrLoc = "PictureBox1.Refresh"
                            PictureBox1.Refresh()
                        Catch ex As Exception
                            MsgBox("Error detected in Canvas.MouseMove (Resizing)" & vbCrLf & ex.Message & vbCrLf & ErrLoc & vbCrLf & CurrentGHM.HMBoxes(i).Name)
                            ' Only an error leaves the loop here. A successful resize keeps
                            ' looping, so i reaches the box count and the connector pass runs as
                            ' well.
                            Exit For
                        End Try
                    End If
                End With
            Next i
            Try
                ' The connector pass runs only when the box loop was not left early, that is, when
                ' no box was moving and no resize failed.
                If i = CurrentGHM.HMBoxes.Count Then
                    Dim j As Integer
                    For i = 0 To CurrentGHM.HMConnectors.Count - 1
                        With CurrentGHM.HMConnectors(i)
                            If .Moving Then
                                If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
                                CoverGUIIndex = CoverGUIIndex + 1
                                If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
                                CoverGUILog(CoverGUIIndex) = "Canvas_MouseMove: Moving Connector"
                                If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex = CoverGUIIndex - 1
                                ' Unlike a box, a connector's MovingLeft/MovingTop hold the offset
                                ' from the press point, not a position. Canvas_MouseUp stores the
                                ' same offset on release.
                                .MovingLeft = e.X - .OriginX
                                .MovingTop = e.Y - .OriginY
                                PictureBox1.Refresh()
                                Exit For
                            ElseIf .MovingText Then
                                If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
                                CoverGUIIndex = CoverGUIIndex + 1
                                If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
                                CoverGUILog(CoverGUIIndex) = "Canvas_MouseMove: Moving ConnectorText"
                                If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex = CoverGUIIndex - 1
                                ' Dragging a connector's label snaps the pointer to the nearest
                                ' axis-aligned segment and turns that point into a fraction of the
                                ' path length, stored in TextLocation. MinDist starts well above
                                ' any on-canvas distance. If no segment is axis-aligned, X and Y
                                ' stay 0.
                                Dim MinDist As Single = 200000
                                Dim PathLength, DistanceAlongPath As Single
                                Dim X, Y As Single
                                ' PointLocations holds x in row 0 and y in row 1, with one column
                                ' per point. Stopping one short of the upper bound keeps j + 1
                                ' valid. Distance is measured to the segment's whole line, not
                                ' clipped to its end points.
                                For j = 0 To .PointLocations.GetUpperBound(1) - 1
                                    ' A vertical segment snaps X to its x and keeps the pointer's
                                    ' Y; a horizontal one keeps the pointer's X and snaps Y.
                                    If .PointLocations(0, j) = .PointLocations(0, j + 1) Then
                                        If Math.Abs(e.X - .PointLocations(0, j)) < MinDist Then
                                            MinDist = Math.Abs(e.X - .PointLocations(0, j))
                                            X = .PointLocations(0, j)
                                            Y = e.Y
                                        End If
                                    ElseIf .PointLocations(1, j) = .PointLocations(1, j + 1) Then
                                        If Math.Abs(e.Y - .PointLocations(1, j)) < MinDist Then
                                            MinDist = Math.Abs(e.Y - .PointLocations(1, j))
                                            X = e.X
                                            Y = .PointLocations(1, j)
                                        End If
                                    End If
                                Next j
                                PathLength = 0
                                ' PathLength is the total length of the vertical and horizontal
                                ' segments. Segments that are not axis-aligned are left out of it.
                                For j = 0 To .PointLocations.GetUpperBound(1) - 1
                                    If .PointLocations(0, j) = .PointLocations(0, j + 1) Then
                                        PathLength = PathLength + Math.Abs(.PointLocations(1, j) - .PointLocations(1, j + 1))
                                    ElseIf .PointLocations(1, j) = .PointLocations(1, j + 1) Then
                                        PathLength = PathLength + Math.Abs(.PointLocations(0, j) - .PointLocations(0, j + 1))
                                    End If
                                Next j
                                DistanceAlongPath = 0
                                For j = 0 To .PointLocations.GetUpperBound(1) - 1
                                    ' This walks the path from its first point and sums whole
                                    ' segment lengths until it reaches the segment within 10
                                    ' pixels of the snapped point, then adds only the part up to
                                    ' that point. Segments that are not axis-aligned add both
                                    ' their x and y extents.
                                    If .PointLocations(0, j) = .PointLocations(0, j + 1) And Math.Abs(.PointLocations(0, j + 1) - X) < 10 Then
                                        If .PointLocations(1, j) >= Y And Y >= .PointLocations(1, j + 1) Then
                                            DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(1, j) - Y)
                                            Exit For
                                        ElseIf .PointLocations(1, j) <= Y And Y <= .PointLocations(1, j + 1) Then
                                            DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(1, j) - Y)
                                            Exit For
                                        Else
                                            DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(1, j) - .PointLocations(1, j + 1))
                                        End If
                                    ElseIf .PointLocations(1, j) = .PointLocations(1, j + 1) And Math.Abs(.PointLocations(1, j + 1) - Y) < 10 Then
                                        If .PointLocations(0, j) >= X And X >= .PointLocations(0, j + 1) Then
                                            DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(0, j) - X)
                                            Exit For
                                        ElseIf .PointLocations(0, j) <= X And X <= .PointLocations(0, j + 1) Then
                                            DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(0, j) - X)
                                            Exit For
                                        Else
                                            DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(0, j) - .PointLocations(0, j + 1))
                                        End If
                                    Else
                                        DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(1, j) - .PointLocations(1, j + 1))
                                        DistanceAlongPath = DistanceAlongPath + Math.Abs(.PointLocations(0, j) - .PointLocations(0, j + 1))
                                    End If
                                Next j
                                ' E.g. points (0,0), (0,100), (50,100) with the pointer at
                                ' (48,90). The vertical segment is 48 away and the horizontal one
                                ' 10 away, so the snap point is (48,100) and PathLength is 150.
                                ' The walk adds 100 for the first segment and 48 for the second,
                                ' giving 148/150 ≈ 0.99, which is then clamped to 0.95.
                                .TextLocation = DistanceAlongPath / PathLength
                                ' The clamp keeps the label between 0.05 and 0.95 of the path, so
                                ' it never sits on an end point.
                                If .TextLocation < 0.05 Then .TextLocation = 0.05
                                If .TextLocation > 0.95 Then .TextLocation = 0.95
                                PictureBox1.Refresh()
                            End If
                        End With
                    Next i
                End If
            Catch ex As Exception
                ' i is the connector index being processed when the error was raised.
                MsgBox("Error detected in Canvas.MouseMove (Adjusting Connector)" & vbCrLf & ex.Message & vbCrLf & ErrLoc & vbCrLf & CStr(i))
            End Try

            ' LockSummary was cleared at the top, so while the summary is shown each move repaints
            ' and the summary follows the pointer even when nothing is being dragged.
            If Not CurrentGHM.LockSummary And CurrentGHM.ShowSummary Then PictureBox1.Refresh()
        Catch ex As Exception
            MsgBox("Error in Canvas_MouseMove Method:" & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' A left press on the canvas selects the box or connector under the pointer and starts its
    ''' move or resize, which Canvas_MouseMove and Canvas_MouseUp carry on; a press on the legend
    ''' opens its dialog. The right button opens the canvas menu, or the plot menu over a plot.
    ''' </summary>
    Private Sub Canvas_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseDown
        ' Unlike the move and release handlers, this entry is not collapsed against the previous
        ' one, so every press gets its own slot.
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "Canvas_MouseDown"

' This label is also reached by falling through on the normal path, where Err.Number is 0 and
' execution continues. Because the handler stays enabled, an error in any later line jumps back
' here and ends the method with a message.
ErrorHandler:
        If Err.Number Then
            MsgBox("Error in Canvas_MouseDown Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If
        If ShowingPlot Then
            ' Over a plot only a right press does anything; it opens the plot menu at the pointer.
            If e.Button = MouseButtons.Right Then PlotMenu.Show(PictureBox1, e.Location)
            Exit Sub
        End If
        If IsNothing(CurrentGHM) Then Exit Sub
        If e.Button = MouseButtons.Right Then
            BoxMenu.Show(PictureBox1, e.Location)
        ElseIf e.Button = MouseButtons.Left Then
            ' Both hit tests run on the same point, so while the legend is shown a press is
            ' checked against the model and the legend alike.
            CurrentGHM.HitTest(e.X, e.Y)
            If CurrentGHM.ShowLegend Then CurrentGHM.Legend.HitTest(e.X, e.Y)
            PictureBox1.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Commits the drag that Canvas_MouseMove previewed. The same delta from OriginX/OriginY is
    ''' applied to Left, Top, Width and Height, the flag is cleared, and UpdateUndoList records the
    ''' result.
    ''' </summary>
    Private Sub Canvas_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseUp
        Dim i As Integer
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "Canvas_MouseUp"
        If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex = CoverGUIIndex - 1

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in Canvas_MouseUp Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If
        ' With no model there is nothing to commit, but TempTree's tag is still cleared, as at the
        ' normal end.
        If IsNothing(CurrentGHM) Then
            TempTree.Tag = ""
            Exit Sub
        End If
        For i = 0 To CurrentGHM.HMBoxes.Count - 1
            ' Empty slots in the box list are skipped.
            If Not IsNothing(CurrentGHM.HMBoxes(i)) Then
                With CurrentGHM.HMBoxes(i)
                    If .Moving Then
                        ' This gives the same result as the last preview: Left 100, OriginX 130,
                        ' release at 200 gives Left 170.
                        .Left = .Left + (e.X - .OriginX)
                        .Top = .Top + (e.Y - .OriginY)
                        .Moving = False
                        .Resizing = False
                        PictureBox1.Refresh()
                        UpdateUndoList()
                        Exit For
                    ElseIf .Resizing Then
                        ' All ElseIf conditions are tested before any field changes, so the corner
                        ' is judged on the pre-release geometry, the same geometry
                        ' Canvas_MouseMove used. The four cases mirror its preview arithmetic.
                        If CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.NorthWest Then
                            .Left = .Left + (e.X - .OriginX)
                            .Top = .Top + (e.Y - .OriginY)
                            .Width = .Width - (e.X - .OriginX)
                            .Height = .Height - (e.Y - .OriginY)
                        ElseIf CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.NorthEast Then
                            .Width = .Width + (e.X - .OriginX)
                            .Top = .Top + (e.Y - .OriginY)
                            .Height = .Height - (e.Y - .OriginY)
                        ElseIf CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.SouthEast Then
                            .Width = .Width + (e.X - .OriginX)
                            .Height = .Height + (e.Y - .OriginY)
                        ElseIf CurrentGHM.HMBoxes(i).HitTest(.OriginX, .OriginY) = HMBoxCollection.SizingVarsEnum.SouthWest Then
                            .Width = .Width - (e.X - .OriginX)
                            .Left = .Left + (e.X - .OriginX)
                            .Height = .Height + (e.Y - .OriginY)
                        End If
                        ' There is no Exit For after a resize, so the loop goes on, i ends at the
                        ' box count, and the connector pass below runs too.
                        .Resizing = False
                        '-----------------------------------------------------------------------------
                        '   Refresh so the boxes will be redrawn at their new sizes.  Then call 
                        '   AdjustConnectorsAfterResize.  
                        '-----------------------------------------------------------------------------
                        Refresh()
                        PictureBox1.Refresh()
                        CurrentGHM.AdjustConnectorsAfterMoveOrResize(CurrentGHM.HMBoxes(i).Name)
                        UpdateUndoList()
                        PictureBox1.Refresh()
                        UpdateUndoList()
                    End If
                End With
            End If
        Next i
        If i = CurrentGHM.HMBoxes.Count Then    'Doesn't find moving box since done, so must be connector.
            Dim j As Integer
            For j = 0 To CurrentGHM.HMConnectors.Count - 1
                If Not IsNothing(CurrentGHM.HMConnectors(j)) Then
                    With CurrentGHM.HMConnectors(j)
                        If .Moving Then
                            ' The final offset from the press point is stored the same way as
                            ' during the drag, and UpdatePoints is raised with it before Moving is
                            ' cleared.
                            .MovingLeft = e.X - .OriginX
                            .MovingTop = e.Y - .OriginY
                            .UpdatePoints = True
                            .Moving = False
                            PictureBox1.Refresh()
                            UpdateUndoList()
                            Exit For
                        ' TextLocation was already set on the last move, so release only clears
                        ' the flag and records undo. The loop then carries on to the remaining
                        ' connectors.
                        ElseIf .MovingText Then
                            .MovingText = False
                            PictureBox1.Refresh()
                            UpdateUndoList()
                        End If
                    End With
                End If
            Next j
        End If
        ' TempTree's tag is cleared on every release that gets past the error check.
        TempTree.Tag = ""
    End Sub
    ''' <summary>
    ''' Form-level press handler. If the point lies inside PictureBox1's rectangle in form client
    ''' coordinates (edges included), it is shifted into canvas coordinates and handled as a canvas
    ''' press.
    ''' </summary>
    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "COVeR_OnMouseDwon"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in OnMouseDown OverRide:" & vbCrLf & Err.Description)
            Exit Sub
        End If
        If e.X >= PictureBox1.Left And e.X <= PictureBox1.Left + PictureBox1.Width And
           e.Y >= PictureBox1.Top And e.Y <= PictureBox1.Top + PictureBox1.Height Then
            ' E.g. PictureBox1 at Left 12, Top 40: a form press at (50,100) reaches
            ' Canvas_MouseDown as (38,60).
            Dim me2 As New MouseEventArgs(e.Button, e.Clicks, e.X - PictureBox1.Left, e.Y - PictureBox1.Top, e.Delta)
            Canvas_MouseDown(PictureBox1, me2)
        End If
    End Sub
    ''' <summary>
    ''' Does the same for moves. Its log entry is collapsed against the previous one, so a stream of
    ''' move events leaves a single entry.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "COVeR_OnMouseMove"
        If CoverGUILog(CoverGUIIndex) = CoverGUILog(CoverGUIIndex - 1) Then CoverGUIIndex = CoverGUIIndex - 1

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in OnMouseMove OverRide:" & vbCrLf & Err.Description)
            Exit Sub
        End If
        If e.X >= PictureBox1.Left And e.X <= PictureBox1.Left + PictureBox1.Width And
           e.Y >= PictureBox1.Top And e.Y <= PictureBox1.Top + PictureBox1.Height Then
            Dim me2 As New MouseEventArgs(e.Button, e.Clicks, e.X - PictureBox1.Left, e.Y - PictureBox1.Top, e.Delta)
            Canvas_MouseMove(PictureBox1, me2)
        End If
    End Sub
    ''' <summary>
    ''' Does the same for releases. Its log entry is not collapsed, so every release is recorded.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        On Error GoTo ErrorHandler
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > UBound(CoverGUILog) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "COVeR_OnMouseUp"

ErrorHandler:
        If Err.Number Then
            MsgBox("Error in OnMouseUp OverRide:" & vbCrLf & Err.Description)
            Exit Sub
        End If
        If e.X >= PictureBox1.Left And e.X <= PictureBox1.Left + PictureBox1.Width And
           e.Y >= PictureBox1.Top And e.Y <= PictureBox1.Top + PictureBox1.Height Then
            Dim me2 As New MouseEventArgs(e.Button, e.Clicks, e.X - PictureBox1.Left, e.Y - PictureBox1.Top, e.Delta)
            Canvas_MouseUp(PictureBox1, me2)
        End If
    End Sub
End Class
End Namespace
