' Keeps heat-map connectors attached to boxes after a box moves or is resized, and pans the whole
' heat map by a percentage of its extent. Connector geometry lives in PointLocations, a two-row
' array whose row 0 holds x and row 1 holds y for each point, so column 0 is the start and the
' last column is the end. AdjustConnectorsAfterMoveOrResize reads a box's MovingLeft and MovingTop
' and either snaps a connector end onto that box's edge or sets AutoDraw on the connector.
' MoveHeatMap then shifts the boxes and only those connectors whose AutoDraw is False, so the flag
' set by the first method decides which routes the second carries along.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Public Class GraphicalHMObjects

    ''' <summary>
    ''' Decides for every connector touching the named box whether its stored route can be kept by
    ''' sliding one end point onto the box edge (AutoDraw False) or must be rerouted (AutoDraw
    ''' True), using the box's MovingLeft and MovingTop with its current width and height.
    ''' </summary>
    Public Sub AdjustConnectorsAfterMoveOrResize(ByVal BoxName As String)
        Dim Box As HMBoxCollection.HMBox
        Dim i As Integer
        Dim increment As Integer

        Box = HMBoxes.Item(BoxName, False)

        For increment = 0 To HMConnectors.Count - 1
            ' Any connector that starts or ends at this box is flagged first; the segment checks
            ' below may clear the flag again when a snap is possible.
            If HMConnectors.Item(increment).BoxStart = Box.Name Then
                HMConnectors.Item(increment).AutoDraw = True
            End If
            If HMConnectors.Item(increment).BoxEnd = Box.Name Then
                HMConnectors.Item(increment).AutoDraw = True
            End If
            ' Start end: uses columns 0 and 1, so the route needs at least two points.
            If HMConnectors.Item(increment).BoxStart = Box.Name And Not IsNothing(HMConnectors.Item(increment).PointLocations) Then
                ' A first segment counts as vertical when both x values agree within 0.001, which
                ' allows for Single rounding.
                If Math.Abs(HMConnectors.Item(increment).PointLocations(0, 0) - HMConnectors.Item(increment).PointLocations(0, 1)) < 0.001 Then
                    ' A vertical segment whose x falls outside the box's moved horizontal span can
                    ' no longer meet the box, so the route is redrawn.
                    If (HMConnectors.Item(increment).PointLocations(0, 0) < Box.MovingLeft) Or (HMConnectors.Item(increment).PointLocations(0, 0) > Box.MovingLeft + (Box.Right - Box.Left)) Then
                        HMConnectors.Item(increment).AutoDraw = True
                    Else
                        ' Example: MovingTop 200, height 40, start (120,210), next point (120,300)
                        ' with box span x 100 to 150; 300 is past the bottom edge 240, so the
                        ' start y becomes 240 and the route is kept.
                        If HMConnectors.Item(increment).PointLocations(1, 1) < Box.MovingTop Then
                            HMConnectors.Item(increment).PointLocations(1, 0) = Box.MovingTop
                            HMConnectors.Item(increment).AutoDraw = False
                        ElseIf HMConnectors.Item(increment).PointLocations(1, 1) > Box.MovingTop + (Box.Bottom - Box.Top) Then
                            HMConnectors.Item(increment).PointLocations(1, 0) = Box.MovingTop + (Box.Bottom - Box.Top)
                            HMConnectors.Item(increment).AutoDraw = False
                        Else
                            ' The next point lies inside the box's vertical span, so there is no
                            ' edge to slide the start onto.
                            HMConnectors.Item(increment).AutoDraw = True
                        End If
                    End If
                End If
                ' Horizontal first segment, the mirror of the check above; it runs afterwards, so
                ' when both tests match its AutoDraw value is the one that stays.
                If Math.Abs(HMConnectors.Item(increment).PointLocations(1, 0) - HMConnectors.Item(increment).PointLocations(1, 1)) < 0.001 Then
                    If (HMConnectors.Item(increment).PointLocations(1, 0) < Box.MovingTop) Or (HMConnectors.Item(increment).PointLocations(1, 0) > Box.MovingTop + (Box.Bottom - Box.Top)) Then
                        HMConnectors.Item(increment).AutoDraw = True
                    Else
                        If HMConnectors.Item(increment).PointLocations(0, 1) < Box.MovingLeft Then
                            HMConnectors.Item(increment).PointLocations(0, 0) = Box.MovingLeft
                            HMConnectors.Item(increment).AutoDraw = False
                        ElseIf HMConnectors.Item(increment).PointLocations(0, 1) > Box.MovingLeft + (Box.Right - Box.Left) Then
                            HMConnectors.Item(increment).PointLocations(0, 0) = Box.MovingLeft + (Box.Right - Box.Left)
                            HMConnectors.Item(increment).AutoDraw = False
                        Else
                            HMConnectors.Item(increment).AutoDraw = True
                        End If
                    End If
                End If
            End If
            ' End of the route: the same two checks, using the last column as the end point and
            ' the one before it as its neighbour.
            If HMConnectors.Item(increment).BoxEnd = Box.Name And Not IsNothing(HMConnectors.Item(increment).PointLocations) Then
                If Math.Abs(HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) - HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1) - 1)) < 0.001 Then
                    If (HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) < Box.MovingLeft) Or (HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) > Box.MovingLeft + (Box.Right - Box.Left)) Then
                        HMConnectors.Item(increment).AutoDraw = True
                    Else
                        If HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1) - 1) < Box.MovingTop Then
                            HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) = Box.MovingTop
                            HMConnectors.Item(increment).AutoDraw = False
                        ElseIf HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1) - 1) > Box.MovingTop + (Box.Bottom - Box.Top) Then
                            HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) = Box.MovingTop + (Box.Bottom - Box.Top)
                            HMConnectors.Item(increment).AutoDraw = False
                        Else
                            HMConnectors.Item(increment).AutoDraw = True
                        End If
                    End If
                End If
                If Math.Abs(HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) - HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1) - 1)) < 0.001 Then
                    If (HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) < Box.MovingTop) Or (HMConnectors.Item(increment).PointLocations(1, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) > Box.MovingTop + (Box.Bottom - Box.Top)) Then
                        HMConnectors.Item(increment).AutoDraw = True
                    Else
                        If HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1) - 1) < Box.MovingLeft Then
                            HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) = Box.MovingLeft
                            HMConnectors.Item(increment).AutoDraw = False
                        ElseIf HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1) - 1) > Box.MovingLeft + (Box.Right - Box.Left) Then
                            HMConnectors.Item(increment).PointLocations(0, HMConnectors.Item(increment).PointLocations.GetUpperBound(1)) = Box.MovingLeft + (Box.Right - Box.Left)
                            HMConnectors.Item(increment).AutoDraw = False
                        Else
                            HMConnectors.Item(increment).AutoDraw = True
                        End If
                    End If
                End If
            End If
        Next increment

        Box = Nothing
    End Sub

    ''' <summary>
    ''' Pans every box and fixed connector left (0), right (1), up (2) or down (3) by Percent of the
    ''' map's current width or height, with a minimum step of 15 units.
    ''' </summary>
    Public Sub MoveHeatMap(ByVal Direction As Byte, ByVal Percent As Byte)

        ' Any runtime error skips the rest of the move and is reported in a message box.
        On Error GoTo errHandler
        Dim i, j As Integer
        Dim D As Single
        ' Sentinels beyond any expected coordinate, so the first box or point seen replaces them.
        Dim L As Single = 100000 '(closest left point)
        Dim R As Single = -100000 '(most right edge point)
        Dim T As Single = 100000 '(closest top point)
        Dim B As Single = -100000 '(most bottom edge point)
        Dim Box As HMBoxCollection.HMBox
        Dim Connector As HMConnectorCollection.Connector

        For i = 0 To HMBoxes.Count - 1
            Box = HMBoxes.Item(i)
            If Box.Left < L Then L = Box.Left
            If Box.Left + Box.Width > R Then R = Box.Left + Box.Width
            If Box.Top < T Then T = Box.Top
            If Box.Top + Box.Height > B Then B = Box.Top + Box.Height
            Box = Nothing
        Next i

        ' Connector points can lie outside all boxes, so they widen the extent too.
        For i = 0 To HMConnectors.Count - 1
            Connector = HMConnectors.Item(i)
            If Not IsNothing(Connector.PointLocations) Then
                For j = 0 To Connector.PointLocations.GetUpperBound(1)
                    If Connector.PointLocations(0, j) < L Then L = Connector.PointLocations(0, j)
                    If Connector.PointLocations(0, j) > R Then R = Connector.PointLocations(0, j)
                    If Connector.PointLocations(1, j) < T Then T = Connector.PointLocations(1, j)
                    If Connector.PointLocations(1, j) > B Then B = Connector.PointLocations(1, j)
                Next j
            End If
            Connector = Nothing
        Next i

        ' Any other Direction value measures the extent but moves nothing.
        Select Case Direction
            Case 0, 1
                ' Example: L 20, R 520, Percent 10 gives D = 500 * 10 / 100 = 50; Direction 0
                ' turns that into -50.
                D = (R - L) * Percent / 100
                ' Steps of 15 or less in size, including Percent 0, become 15 so each call still
                ' moves visibly.
                If Not (D > 15 Or D < -15) Then D = 15
                If Direction = 0 Then D = -D

                For i = 0 To HMBoxes.Count - 1
                    ' A box is shifted only if its Left stays above zero; boxes that would cross
                    ' the edge stay put, so their spacing to the others changes.
                    If HMBoxes.Item(i).Left + D > 0 Then
                        HMBoxes.Item(i).Left += D
                        ' MovingLeft is shifted with Left so AdjustConnectorsAfterMoveOrResize
                        ' sees the box in its new place.
                        HMBoxes.Item(i).MovingLeft += D
                    End If
                Next i

                For i = 0 To HMConnectors.Count - 1
                    Connector = HMConnectors.Item(i)
                    ' Connectors with AutoDraw set are not shifted here; only stored routes are
                    ' moved.
                    If Not Connector.AutoDraw Then
                        For j = 0 To Connector.PointLocations.GetUpperBound(1)
                            ' Each point is clamped the same way as the boxes, so a route can bend
                            ' if only some of its points shift.
                            If Connector.PointLocations(0, j) + D > 0 Then Connector.PointLocations(0, j) += D
                        Next j
                    End If
                    Connector = Nothing
                Next i
            Case 2, 3
                ' T minus B is negative, so D comes out negative here: T 50, B 450, Percent 10
                ' gives -40.
                D = (T - B) * Percent / 100
                ' The small-step fallback is -15 to match that negative sign.
                If Not (D > 15 Or D < -15) Then D = -15
                ' Direction 3 flips D to positive, which increases Top and moves content down;
                ' Direction 2 keeps it negative and moves content up.
                If Direction = 3 Then D = -D

                For i = 0 To HMBoxes.Count - 1
                    If HMBoxes.Item(i).Top + D > 0 Then
                        HMBoxes.Item(i).Top += D
                        HMBoxes.Item(i).MovingTop += D
                    End If
                Next i

                For i = 0 To HMConnectors.Count - 1
                    Connector = HMConnectors.Item(i)
                    If Not Connector.AutoDraw Then
                        For j = 0 To Connector.PointLocations.GetUpperBound(1)
                            ' Only y values move; the same above-zero rule as for boxes applies
                            ' per point.
                            If Connector.PointLocations(1, j) + D > 0 Then Connector.PointLocations(1, j) += D
                        Next j
                    End If
                    Connector = Nothing
                Next i

        End Select
        Exit Sub
errHandler:
        ' Err.Description tells the user what failed; the boxes and points already shifted keep
        ' their new positions.
        MsgBox("Error in MoveHeatMap Method:" & vbNewLine & Err.Description)
    End Sub

End Class
End Namespace
