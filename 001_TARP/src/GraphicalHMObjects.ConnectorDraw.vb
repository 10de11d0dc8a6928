' Draws one connector onto a Graphics surface. It is either a short dashed blue stub from a box
' toward the outside space, or an orthogonal polyline between two boxes fetched by name from the
' box collection. The route comes from one of three sources: an automatic layout chosen from the
' bearing between the two boxes, the stored PointLocations array, or the working copy
' PointsPrevious, which is reshaped while a corner is dragged and copied back into PointLocations
' only when UpdatePoints is set. When compound drawing is requested and more than one of
' LinHeatFlow, RadHeatFlow and RdkHeatFlow is nonzero, the route is drawn as two or three parallel
' offset lines with matching coloured numbers stacked at the label. The label sits at the fraction
' TextLocation of the route's length, and an arrowhead goes on the last point for a positive label
' or on the first point otherwise.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D

Namespace TARP
Partial Public Class GraphicalHMObjects

    '********************************************************************************************
    'COLLECTION CLASSES - manage all objects of the same type
    '********************************************************************************************

    Partial Public Class HMConnectorCollection
        Inherits CollectionBase

        Partial Public Class Connector
            '==========
            Sub DrawConnector(ByVal e As System.Drawing.Graphics, ByVal hmboxes As HMBoxCollection, _
            Optional ByVal DrawCompoundLines As Boolean = False, Optional ByVal DrawSpecialToSpace As Boolean = False, _
            Optional ByVal CombineStructureAndInsulation As Boolean = False)

                'This subroutine holds instructions to draw an individual connector between
                'two boxes or the space.
                'Ten different color pens are defined because they have to be different colors, 
                'so they can be used as identifiers.
                'Because the color and linetype of the box are used as identifiers for
                'process manipulation, it is important that these colors match colors 
                'used to identify heat flow paths (otherwise heat flow calculations would 
                'be wrong when connectors are changed to different colors and linetypes.)
                'So the pens are defined based on the unique line/color combination.
                'Correct color names must be given in the properties window when the box
                'is created.

                Dim TempSquare As Boolean
                ' Anchor for the label. The space stub sets it directly beside the box. On a
                ' routed connector the text section interpolates it along PointLocations, and for
                ' a single-line label then moves it from the label's centre to its top-left corner
                ' before the background and text are drawn.
                Dim midx, midy As Single
                ' Working copy of the route, laid out like PointLocations: row 0 holds x, row 1
                ' holds y, and each column is one point, in order from the start box to the end
                ' box. Points are columns because ReDim Preserve can only resize the last
                ' dimension, and the drag code grows and shrinks the point count. Corner drags
                ' reshape this copy, and it replaces PointLocations only when UpdatePoints is set.
                Dim PointsPrevious(,) As Single
                ' End-of-segment offsets for the parallel lines in the stored-route path; tmpx and
                ' tmpy hold the start-of-segment offsets. All four are Integer, so the two-thirds
                ' scaling for two-flow connectors turns 3 into exactly 2 and -3 into exactly -2.
                Dim tmpxm1, tmpym1 As Integer
                ' True when the grabbed segment is vertical, so the drag shifts x by MovingLeft;
                ' False when it shifts y by MovingTop. The extension step later picks its x or y
                ' logic from this flag, and so does the final two-point attachment.
                Dim tmpsqhit As Boolean
                ' Range the dragged coordinate may reach before an extra leg is inserted. For the
                ' first or last segment this is the matching box's x or y span; for an inner
                ' segment it is -1 to 1000000.
                Dim MinX, MinY, MaxY, MaxX As Single

                'The selpen is for boxes that are selected..either directly or in a 
                'multiselect...it must be at least as wide as the boldest line.
                '********************************************************

                Dim newpen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, Weight)
                ' Second pen for compound connectors. From the compound set-up on it is black,
                ' dashed and 1 px wide and carries RadHeatFlow, which is why the Rad number is
                ' later printed in black.
                Dim pen3 As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                Dim pen3g As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                ' Third pen for compound connectors. It is set up as blue, dotted and 1 px wide
                ' and is drawn for RdkHeatFlow, matching the blue Rdk number in the label.
                Dim pen3r As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                Dim pen3dg As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                Dim pen3b As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Black, 1)
                ' Highlight drawn under a selected connector before the connector itself. At
                ' Weight + 4 it shows 2 px on each side of a plain line; compound set-up widens it
                ' further and makes it dashed.
                Dim selpen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Yellow, Weight + 4)
                ' Used only for the stub toward the space: blue, 3 px, switched to dashes just
                ' before the shaft is drawn.
                Dim SpacePen As System.Drawing.Pen = New System.Drawing.Pen(System.Drawing.Color.Blue, 3)

                ' Measured text sizes, reused for different purposes: box text lines during
                ' automatic routing, then the formatted flow numbers or the plain label in the
                ' text section.
                Dim r0, r1, r2, r3 As SizeF
                Dim TXTBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.White)
                ' Compound mode code: 0 draws one line, 1 is Lin plus Rad, 2 is Lin plus Rdk, 3 is
                ' Rad plus Rdk, and 4 is all three. Every line-drawing, highlight-width, label and
                ' arrow-size branch below keys off this value.
                Dim m, disp As Single
                ' Bearing from the estimated start box centre to the estimated end box centre, in
                ' degrees on screen: 0 to the right, 90 up, 180 left and 270 down. It selects one
                ' of eight 45-degree sectors for automatic routing.
                Dim rot As Single
                ' Total Euclidean length of PointLocations, used to turn the fractional
                ' TextLocation into a point on the route.
                Dim ttlen As Single = 0.0#
                ' Fractions of the total length reached at the start and at the end of the segment
                ' being tested in the text section.
                Dim prevacc, crntacc As Single

                Dim cnt As Integer
                Dim cnt2 As Integer
                Dim tmpx As Integer
                Dim tmpy As Integer
                ' Arrowhead size. extrathickness is the head's length back along the last leg and
                ' extralength its half-width across it: 6 and 3 for single lines, 10 and 5 for
                ' compound lines.
                Dim extralength, extrathickness As Integer

                'If this connector is invisible, it is not drawn
                'One special case exists where the connector does get drawn.  When the
                '  SPACE exists, and the "Draw Special" flag is true, the space is
                '  drawn on the screen

                If (((BoxEnd = "SPACE" AndAlso hmboxes.Item(BoxStart).Visible = True) _
                    OrElse (BoxStart = "SPACE" AndAlso hmboxes.Item(BoxEnd).Visible = True)) _
                    = True And DrawSpecialToSpace = True) _
                    AndAlso TextStr <> 0 Then


                    ' Space stub, reached only when DrawSpecialToSpace is set, the non-space end
                    ' is visible and the label's numeric value is not zero. PointLocations is
                    ' rebuilt without Preserve as a two-point scratch array and reused for the
                    ' shaft and both barbs. After this branch it holds the last barb, not the
                    ' route it held before.
                    ReDim PointLocations(1, 1)

                    ' The stub is drawn on the real box's right side pointing away from it,
                    ' whichever end is named SPACE; the two branches differ only in which name
                    ' they read.
                    If (BoxStart = "SPACE") Then
                        Dim PointBox As String = BoxEnd
                        ' Shaft from the box's right edge, 5 px above its bottom, running 25 px
                        ' outward. For a box with Right 200 and Bottom 100 this is (200,95) to
                        ' (225,95).
                        PointLocations(0, 0) = hmboxes.Item(PointBox).Right
                        PointLocations(1, 0) = hmboxes.Item(PointBox).Bottom - 5
                        PointLocations(0, 1) = hmboxes.Item(PointBox).Right + 25
                        PointLocations(1, 1) = hmboxes.Item(PointBox).Bottom - 5
                        SpacePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        e.DrawLine(SpacePen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                        ' First barb, from the tip back 6 px and down 3 px: (225,95) to (219,98)
                        ' in the same example.
                        PointLocations(0, 0) = hmboxes.Item(PointBox).Right + 25
                        PointLocations(1, 0) = hmboxes.Item(PointBox).Bottom - 5
                        PointLocations(0, 1) = hmboxes.Item(PointBox).Right + 25 - 6
                        PointLocations(1, 1) = hmboxes.Item(PointBox).Bottom - 5 + 3
                        e.DrawLine(SpacePen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                        ' Second barb mirrors the first, up 3 px: (225,95) to (219,92), so the
                        ' head points right, away from the box.
                        PointLocations(0, 0) = hmboxes.Item(PointBox).Right + 25
                        PointLocations(1, 0) = hmboxes.Item(PointBox).Bottom - 5
                        PointLocations(0, 1) = hmboxes.Item(PointBox).Right + 25 - 6
                        PointLocations(1, 1) = hmboxes.Item(PointBox).Bottom - 5 - 3
                        e.DrawLine(SpacePen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                        If TempSquare = False Then
                            ' The label starts 3 px past the tip and is centred vertically on the
                            ' shaft. With text 14 px high, midy = 95 - 7 = 88 in the example.
                            r0 = e.MeasureString(TextStr, TextFont)
                            midx = hmboxes.Item(PointBox).Right + 25 + 3
                            midy = hmboxes.Item(PointBox).Bottom + -5
                            midy = midy - r0.Height / 2
                            ' A control-coloured rectangle is filled under the text first so
                            ' nothing beneath shows through the label; the text is then drawn in
                            ' blue to match the stub.
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                            e.FillRectangle(TXTBrush, midx, midy, r0.Width, r0.Height)
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
                            e.DrawString(TextStr, TextFont, TXTBrush, midx, midy)
                        End If

                    Else
                        ' Mirror of the branch above with the start box as the real box; geometry,
                        ' colours and label placement are identical.
                        Dim PointBox As String = BoxStart
                        PointLocations(0, 0) = hmboxes.Item(PointBox).Right
                        PointLocations(1, 0) = hmboxes.Item(PointBox).Bottom - 5
                        PointLocations(0, 1) = hmboxes.Item(PointBox).Right + 25
                        PointLocations(1, 1) = hmboxes.Item(PointBox).Bottom - 5
                        SpacePen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        e.DrawLine(SpacePen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                        PointLocations(0, 0) = hmboxes.Item(PointBox).Right + 25
                        PointLocations(1, 0) = hmboxes.Item(PointBox).Bottom - 5
                        PointLocations(0, 1) = hmboxes.Item(PointBox).Right + 25 - 6
                        PointLocations(1, 1) = hmboxes.Item(PointBox).Bottom - 5 + 3
                        e.DrawLine(SpacePen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                        PointLocations(0, 0) = hmboxes.Item(PointBox).Right + 25
                        PointLocations(1, 0) = hmboxes.Item(PointBox).Bottom - 5
                        PointLocations(0, 1) = hmboxes.Item(PointBox).Right + 25 - 6
                        PointLocations(1, 1) = hmboxes.Item(PointBox).Bottom - 5 - 3
                        e.DrawLine(SpacePen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                        If TempSquare = False Then
                            r0 = e.MeasureString(TextStr, TextFont)
                            midx = hmboxes.Item(PointBox).Right + 25 + 3
                            midy = hmboxes.Item(PointBox).Bottom + -5
                            midy = midy - r0.Height / 2
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                            e.FillRectangle(TXTBrush, midx, midy, r0.Width, r0.Height)
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
                            e.DrawString(TextStr, TextFont, TXTBrush, midx, midy)
                        End If
                    End If

                Else

                    ' With structure and insulation combined, a connector between a layer ending
                    ' in _INS and the layer with the same prefix ending in _STR is not drawn at
                    ' all. For WALL_INS and WALL_STR, removing the last four characters of
                    ' WALL_INS leaves WALL, and WALL plus _STR matches the other end. Length > 4
                    ' guarantees at least one prefix character before the suffix.
                    If (CombineStructureAndInsulation) Then
                        'if the connector is between a structural and insulatino layer
                        If (BoxStart.Length > 4 AndAlso BoxStart Like "*_INS") Then
                            If (BoxEnd.Length > 4 AndAlso BoxEnd = BoxStart.Substring(0, BoxStart.Length - 4) + "_STR") Then
                                'don't draw the connector
                                Return
                            End If
                        End If
                        ' Same test with the roles swapped, so the pair is skipped whichever end
                        ' is the insulation layer.
                        If (BoxEnd.Length > 4 AndAlso BoxEnd Like "*_INS") Then
                            If (BoxStart.Length > 4 AndAlso BoxStart = BoxEnd.Substring(0, BoxEnd.Length - 4) + "_STR") Then
                                'don't draw the connector
                                Return
                            End If
                        End If
                    End If

                    ' Unknown colour names fall back to black. "BrightGreen" uses Lime so it stays
                    ' distinct from "Green" on screen.
                    Select Case Color
                        Case "Black"
                            newpen.Color = System.Drawing.Color.Black
                        Case "Red"
                            newpen.Color = System.Drawing.Color.Red
                        Case "Green"
                            newpen.Color = System.Drawing.Color.Green
                        Case "BrightGreen"
                            newpen.Color = System.Drawing.Color.Lime
                        Case "Blue"
                            newpen.Color = System.Drawing.Color.Blue
                        Case "Yellow"
                            newpen.Color = System.Drawing.Color.Yellow
                        Case "Pink"
                            newpen.Color = System.Drawing.Color.Pink
                        Case "Orange"
                            newpen.Color = System.Drawing.Color.Orange
                        Case "Brown"
                            newpen.Color = System.Drawing.Color.Brown
                        Case "Turquoise"
                            newpen.Color = System.Drawing.Color.Turquoise
                        Case Else
                            newpen.Color = System.Drawing.Color.Black
                    End Select

                    ' Any other LineType, including Compound, leaves the new pen's default solid
                    ' style.
                    Select Case LineType
                        Case "Solid"
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                        Case "Dashed"
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        Case "Dotted"
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                        Case "Dash-Dot"
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.DashDot
                    End Select

                    'Check to see if text is to be drawn as a box (by inserting the 
                    '* character
                    If TextStr.Substring(0, 1) = "*" Then
                        ' A leading * marks a label whose plain text is not drawn on a single-line
                        ' connector. It is stripped so the numeric tests and the format mask below
                        ' see the bare number, and it is put back at the end of the drawing path
                        ' and at L32.
                        TempSquare = True
                        TextStr = TextStr.Substring(1)
                    Else
                        TempSquare = False
                    End If

                    'COMPOUND-CONDUCTIVE, RADIAN AND RADIATION CONNECTORS
                    'If the connector includes more than one heat flow type, it is 
                    'drawn so that all three types can be identified.
                    'ONLY the CONDUCTIVE HEAT FLOW is BLACK, with either solid, dotted or dashed lines
                    'PINK solid lines identify radiant heat flow
                    'BLUE, with either solid, dotted or dashed lines
                    'identify radiant heat transfer
                    'Here we are checking to see if a connector is one of these three types

                    If DrawCompoundLines = True Then
                        ' Classification by which of the three flow values are nonzero. Two or
                        ' three nonzero values give m from 1 to 4 and are drawn as parallel lines.
                        ' Exactly one nonzero value restyles the single line to that flow's pen.
                        ' All zero keeps the user's colour and line type.
                        If LinHeatFlow <> 0 And RadHeatFlow <> 0 And RdkHeatFlow = 0 Then
                            m = 1
                        ElseIf LinHeatFlow <> 0 And RadHeatFlow = 0 And RdkHeatFlow <> 0 Then
                            m = 2
                        ElseIf LinHeatFlow = 0 And RadHeatFlow <> 0 And RdkHeatFlow <> 0 Then
                            m = 3
                        ElseIf LinHeatFlow <> 0 And RadHeatFlow <> 0 And RdkHeatFlow <> 0 Then
                            m = 4
                        ElseIf LinHeatFlow <> 0 And RadHeatFlow = 0 And RdkHeatFlow = 0 Then
                            ' Only LinHeatFlow nonzero: red, solid, 1 px, the same style the Lin
                            ' line gets in compound mode.
                            newpen.Color = System.Drawing.Color.Red
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                            newpen.Width = 1
                            m = 0
                        ElseIf LinHeatFlow = 0 And RadHeatFlow <> 0 And RdkHeatFlow = 0 Then
                            ' Only RadHeatFlow nonzero: black and dashed, the style pen3 gets for
                            ' Rad in compound mode.
                            newpen.Color = System.Drawing.Color.Black
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                            newpen.Width = 1
                            m = 0
                        ElseIf LinHeatFlow = 0 And RadHeatFlow = 0 And RdkHeatFlow <> 0 Then
                            ' Only RdkHeatFlow nonzero: blue and dotted, matching pen3r's compound
                            ' style.
                            newpen.Color = System.Drawing.Color.Blue
                            newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                            newpen.Width = 1
                            m = 0
                        Else
                            ' All three zero: the colour and line type chosen from the properties
                            ' above are kept.
                            m = 0
                        End If
                    Else
                        ' Without compound drawing the user's colour and line type always apply,
                        ' whatever the flow values.
                        m = 0
                    End If

                    ' A yellow highlight would vanish against a yellow connector, so for that
                    ' colour the highlight turns black.
                    If Color = "Yellow" Then selpen.Color = System.Drawing.Color.Black
                    selpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash

                    If m > 0 Then
                        ' Pen roles for compound drawing: newpen carries Lin (red solid), pen3
                        ' carries Rad (black dashed) and pen3r carries Rdk (blue dotted). The
                        ' coloured numbers in the label follow the same mapping.
                        newpen.Color = System.Drawing.Color.Red
                        newpen.Width = 1
                        newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                        pen3.Color = System.Drawing.Color.Black
                        pen3.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                        pen3.Width = 1
                        pen3r.Color = System.Drawing.Color.Blue
                        pen3r.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                        pen3r.Width = 1
                        'end compound conductive connector attributes

                        'Create bold outline for selected objects
                        If m = 4 Then
                            ' Highlight widths cover the parallel lines with a 2 px margin. Three
                            ' 1 px lines at -3, 0 and +3 span 7 px, so 11 leaves 2 px each side;
                            ' two lines at -2 and +2 span 5 px, so 9 does the same.
                            selpen.Width = 11
                        Else
                            selpen.Width = 9
                        End If
                    End If

                    ' Connectors touching an insulation layer get a fresh dark grey 2 px dashed
                    ' pen. This replaces newpen after the compound set-up, so on such a connector
                    ' the Lin line is grey, not red. ToUpper lets the suffix test match lower-case
                    ' names too.
                    If (CombineStructureAndInsulation AndAlso (BoxStart.ToUpper() Like "*_INS" OrElse BoxEnd.ToUpper() Like "*_INS")) _
                        Then
                        newpen = New System.Drawing.Pen(System.Drawing.Color.DarkGray, 2)
                        ' Custom dash lengths are multiples of the pen width, so at width 2 this
                        ' gives 6 px dashes and 6 px gaps.
                        Dim dashValues() As Single = New Single() {3, 3}
                        newpen.DashStyle = Drawing2D.DashStyle.Custom
                        newpen.DashPattern = dashValues
                    End If
                    ' Under Option Strict Off, TextStr is converted to a number for this test. A
                    ' label such as 0 or 0.00 therefore skips all drawing, including the line and
                    ' the arrow.
                    If TextStr = 0 Then
                        disp = 0.0#
                    Else
                        ' Brush placeholder; each text branch below replaces it with the colour it
                        ' needs.
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.White)
                        If Not IsNothing(PointLocations) Then
                            ' Sizes the working copy to the same point count. The selection loop
                            ' in the stored-route path takes its bound from here, and the drag
                            ' path copies into it.
                            ReDim PointsPrevious(1, PointLocations.GetUpperBound(1))
                        End If
                        ' From here on, any runtime error jumps to L32, which restores the * and
                        ' ends the call without drawing the rest. Lines already drawn stay on the
                        ' surface.
                        On Error GoTo L32
                        ' A hidden connector takes the same exit, so its marker is still restored.
                        If Visible = False Then GoTo L32
                        ' A connector hidden through TempVisible is skipped the same way.
                        If TempVisible = False Then GoTo L32

                    'This variable should be set to 1 because in some instances the
                    'location of the text along the visible line has to be found in coding
                    'but has not been set by the user.  This allows the user-entered 
                    'TextLocation value to be ignored.  If the user moves the text, 
                    'AutoDraw is false and the TextLocation is set by the user.

                    'Before the value set for each attachment point to determine 
                    'the line location on the screen, it is important to determine if 
                    'the input boxes are very near one another.  This wouldn't matter if
                    'the corners did not have to be angled.
                    'But if angles have to be drawn, and the boxes are too close, the angle
                    'might extend backwards (to the left if the linedown needs drawing down,
                    'etc.)
                    'So the code below creates a space that is perpendicular to the
                    'connector.  This allows all angles to draw in the correct direction.
                    '********************************************************

                    If AutoDraw = True And MovingText = False Then
                        'doubles become the center of gravity for attachment
                        Dim Bx, By, tmpstartx, tmpstarty, tmpendx, tmpendy As Single

                        'Find the longest line of text for each box
                        'longest out of the top and bottom lines
                        '******************************************
                        With hmboxes
                            ' Automatic routing. Box centres are estimated from each box's Left
                            ' and Top plus the size of its two text lines scaled by 1.1, not from
                            ' Right and Bottom. The route's end points, by contrast, use the real
                            ' box edges.
                            r0 = e.MeasureString(.Item(BoxStart).TextTop, .Item(BoxStart).TextFont)
                            r1 = e.MeasureString(.Item(BoxStart).TextBot, .Item(BoxStart).TextFont)
                            r2 = e.MeasureString(.Item(BoxEnd).TextTop, .Item(BoxEnd).TextFont)
                            r3 = e.MeasureString(.Item(BoxEnd).TextBot, .Item(BoxEnd).TextFont)

                            With .Item(BoxStart)
                                'longest of the bottom and top lines of text
                                If r0.Width > r1.Width Then
                                    tmpstartx = .Left + r0.Width * 1.1 / 2
                                Else
                                    tmpstartx = .Left + r1.Width * 1.1 / 2
                                End If
                                ' Centre y is Top plus half of 1.1 times the two line heights
                                ' together; two 14 px lines give Top + 15.4.
                                tmpstarty = .Top + (r0.Height * 1.1 + r1.Height * 1.1) / 2
                            End With

                            With .Item(BoxEnd)
                                'longest of the bottom and top lines of text
                                If r2.Width > r3.Width Then
                                    ' Same width estimate for the end box, taking the wider of its
                                    ' two lines.
                                    tmpendx = .Left + r2.Width * 1.1 / 2
                                Else
                                    tmpendx = .Left + r3.Width * 1.1 / 2
                                End If
                                'Find the middle of the box edge pointing to the midpoint
                                'of the connector.
                                tmpendy = .Top + (r2.Height * 1.1 + r3.Height * 1.1) / 2
                            End With
                        End With

                        ' Midpoint between the two estimated centres. Bx is the x of the vertical
                        ' jog in the left and right sectors; By is the y of the horizontal jog in
                        ' the up and down sectors.
                        Bx = (tmpstartx + tmpendx) / 2
                        By = (tmpstarty + tmpendy) / 2

                        'Find whether the line between these two temporary points
                        '(based on the center of each box), is extended to the left
                        'or to the right, and how far it extends.

                        rot = Math.Atan((tmpendx - tmpstartx) / (tmpstarty - tmpendy)) * 180 / 3.14159265358979

                        'Note that the atan only produces values between -90 deg and 90 deg
                        'so change is required where the line is drawn up and to the left
                        'or up and to the right
                        '******************************************
                        If tmpstarty > tmpendy Then
                            ' End above the start on screen. End 100 right and 100 up:
                            ' atan(100/100) = 45, and (450 - 45) Mod 360 = 45. End 100 right and 1
                            ' up: atan 100 = 89.43, giving 0.57, which falls in the rightward
                            ' sector.
                            rot = (450 - rot) Mod 360
                        Else
                            ' End below the start; the extra 180 moves the result into the lower
                            ' half. End straight below (dx 0, dy -100): atan 0 = 0, so rot = 90 +
                            ' 180 = 270. End 100 right and 1 lower: atan(-100) = -89.43, (450 +
                            ' 89.43) Mod 360 = 179.43, and adding 180 gives 359.43, again the
                            ' rightward sector.
                            rot = (450 - rot) Mod 360 + 180
                        End If

                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                        'The connector may exit and enter a box on all sides
                        'Here we determine which side of the box is likely to be the look
                        'from which the line enters and exits.  The exit and entrance locations
                        'are based on that side or each box.
                        '******************************************
                        If rot <= 22.5 OrElse rot >= 337.5 Then
                            ' Rightward sector, bearing within 22.5 degrees of 0. Four points
                            ' leave the start box's right edge at mid-height, jog vertically at Bx
                            ' and enter the end box's left edge at its mid-height. Each sector
                            ' also stores its own StartLocation and EndLocation pair.
                            StartLocation = 2.5
                            EndLocation = 4.5
                            ReDim PointLocations(1, 3)
                            ' Example: start box right 200 spanning y 50 to 90, end box left 300
                            ' spanning y 10 to 50, Bx 250. The points are (200,70), (250,70),
                            ' (250,30), (300,30).
                            PointLocations(0, 0) = hmboxes.Item(BoxStart).Right
                            PointLocations(1, 0) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 1) = Bx
                            PointLocations(1, 1) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 2) = Bx
                            PointLocations(1, 2) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            PointLocations(0, 3) = hmboxes.Item(BoxEnd).Left
                            PointLocations(1, 3) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            ' The highlight is drawn before any connector line so the connector
                            ' sits on top of it; every sector keeps this order.
                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(selpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 And rot <= 45 Then
                                ' Three flows with the end at or above the start. pen3 runs 3 px
                                ' above the horizontal legs and 3 px left of the rising middle
                                ' leg, so it stays on the left of the direction of travel and its
                                ' corners meet. newpen is the centre line and pen3r mirrors pen3
                                ' on the right. The first and last x values are not offset, so all
                                ' three lines begin and end on the box edges.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3, PointLocations(0, 3), PointLocations(1, 3) - 3)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3, PointLocations(0, 3), PointLocations(1, 3) + 3)

                            ElseIf m = 1 And rot <= 45 Then
                                ' Lin and Rad only: no centre line; pen3 runs 2 px to the left of
                                ' travel and newpen 2 px to the right.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)

                            ElseIf m = 2 And rot <= 45 Then
                                ' Lin and Rdk: newpen takes the left side at 2 px and pen3r the
                                ' right.
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)

                            ElseIf m = 3 And rot <= 45 Then
                                ' Rad and Rdk: pen3 on the left, pen3r on the right, both 2 px
                                ' from the route.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)


                                'this section checks for lines that extend beyond the vertical
                                ' into the upper right or upper left
                            ElseIf m = 4 And rot > 45 Then
                                ' Within this sector, rot > 45 can only mean the 337.5 to 360
                                ' part, with the end below the start. The middle leg then falls
                                ' and its x offsets change sign, so pen3 at +3 is still on the
                                ' left of travel.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 3, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3, PointLocations(0, 3), PointLocations(1, 3) - 3)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 3, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3, PointLocations(0, 3), PointLocations(1, 3) + 3)

                            ElseIf m = 1 And rot > 45 Then
                                ' The two-flow variants of the falling case use the same sign
                                ' change at 2 px, with the pen pair chosen by m.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)

                            ElseIf m = 2 And rot > 45 Then
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)

                            ElseIf m = 3 And rot > 45 Then
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)

                            Else
                                ' Single line in the colour and style already chosen for newpen.
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                        ElseIf rot > 22.5 AndAlso rot <= 67.5 Then
                            ' Up-and-right diagonal sector. Three points form an L: out of the
                            ' start box's right edge at mid-height, across to the end box's centre
                            ' x, then up into the end box's bottom edge.
                            StartLocation = 2.5
                            EndLocation = 3.5
                            ReDim PointLocations(1, 2)
                            PointLocations(0, 0) = hmboxes.Item(BoxStart).Right
                            PointLocations(1, 0) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            ' The corner sits at the end box's centre x and at the start box's
                            ' mid-height.
                            PointLocations(0, 1) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 1) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 2) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 2) = hmboxes.Item(BoxEnd).Bottom
                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 Then
                                ' Offsets for the L: pen3 runs 3 px above the horizontal leg and 3
                                ' px left of the rising leg. The last point keeps its y, so every
                                ' line stops on the end box's bottom edge.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3, PointLocations(0, 2) - 3, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3, PointLocations(0, 2) + 3, PointLocations(1, 2)) 'y growing imagery

                            ElseIf m = 1 Then
                                ' The two-flow L cases follow the same pattern at 2 px, with the
                                ' two pens chosen from m.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2)) 'y growing imagery

                            ElseIf m = 2 Then
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2)) 'y growing imagery

                            ElseIf m = 3 Then
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2)) 'y growing imagery

                            Else
                                ' Single line along the L.
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                        ElseIf rot > 67.5 AndAlso rot <= 112.5 Then
                            ' Upward sector: out of the start box's top centre, jog horizontally
                            ' at By, into the end box's bottom centre.
                            StartLocation = 1.5
                            EndLocation = 3.5
                            'dimension point array
                            ReDim PointLocations(1, 3)
                            ' Example: start box x 100 to 200 with top 300, end box x 220 to 320
                            ' with bottom 100, By 200. The points are (150,300), (150,200),
                            ' (270,200), (270,100).
                            PointLocations(0, 0) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 0) = hmboxes.Item(BoxStart).Top
                            PointLocations(0, 1) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 1) = By
                            PointLocations(0, 2) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 2) = By
                            PointLocations(0, 3) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 3) = hmboxes.Item(BoxEnd).Bottom

                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(selpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 And rot <= 90 Then
                                ' At or below 90 degrees the end lies to the right, so the middle
                                ' leg runs right. pen3 is 3 px left of the rising legs and 3 px
                                ' above the horizontal leg, the left of travel throughout; the
                                ' box-edge y values are not offset.
                                e.DrawLine(pen3, PointLocations(0, 0) - 3, PointLocations(1, 0), PointLocations(0, 1) - 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3, PointLocations(0, 3) - 3, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 3, PointLocations(1, 0), PointLocations(0, 1) + 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3, PointLocations(0, 3) + 3, PointLocations(1, 3))

                            ElseIf m = 1 And rot <= 90 Then
                                ' The two-flow cases of the rightward jog use 2 px, with the pen
                                ' pair picked by m.
                                e.DrawLine(pen3, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3) - 2, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3) + 2, PointLocations(1, 3))

                            ElseIf m = 2 And rot <= 90 Then
                                e.DrawLine(newpen, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3) - 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3) + 2, PointLocations(1, 3))

                            ElseIf m = 3 And rot <= 90 Then
                                e.DrawLine(pen3, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3) - 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3) + 2, PointLocations(1, 3))

                            ElseIf m = 4 And rot > 90 Then
                                ' Past 90 degrees the middle leg runs left, so the y offsets flip:
                                ' pen3 goes 3 px below the horizontal leg, still on the left of
                                ' travel.
                                e.DrawLine(pen3, PointLocations(0, 0) - 3, PointLocations(1, 0), PointLocations(0, 1) - 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3, PointLocations(0, 3) - 3, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 3, PointLocations(1, 0), PointLocations(0, 1) + 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3, PointLocations(0, 3) + 3, PointLocations(1, 3))

                            ElseIf m = 1 And rot > 90 Then
                                ' The two-flow cases of the leftward jog use the same flip at 2
                                ' px.
                                e.DrawLine(pen3, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3) - 2, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3) + 2, PointLocations(1, 3))

                            ElseIf m = 2 And rot > 90 Then
                                e.DrawLine(newpen, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3) - 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3) + 2, PointLocations(1, 3))

                            ElseIf m = 3 And rot > 90 Then
                                e.DrawLine(pen3, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3) - 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3) + 2, PointLocations(1, 3))

                            Else
                                ' Single line along the four-point route.
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                        ElseIf rot > 112.5 AndAlso rot <= 157.5 Then
                            ' Up-and-left diagonal sector: an L out of the start box's top centre,
                            ' up to the end box's mid-height, then left into the end box's right
                            ' edge.
                            StartLocation = 1.5
                            EndLocation = 2.5
                            ReDim PointLocations(1, 2)
                            PointLocations(0, 0) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 0) = hmboxes.Item(BoxStart).Top
                            PointLocations(0, 1) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 1) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            PointLocations(0, 2) = hmboxes.Item(BoxEnd).Right
                            PointLocations(1, 2) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2

                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 Then
                                ' pen3 runs 3 px left of the rising leg and 3 px below the
                                ' leftward leg, the left of travel on both. The last point keeps
                                ' its x, so the lines stop on the end box's right edge.
                                e.DrawLine(pen3, PointLocations(0, 0) - 3, PointLocations(1, 0), PointLocations(0, 1) - 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3, PointLocations(0, 2), PointLocations(1, 2) + 3) 'rotated y growing
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(pen3r, PointLocations(0, 0) + 3, PointLocations(1, 0), PointLocations(0, 1) + 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3, PointLocations(0, 2), PointLocations(1, 2) - 3) 'rotated y growing

                            ElseIf m = 1 Then
                                ' Two-flow L cases at 2 px.
                                e.DrawLine(pen3, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2), PointLocations(1, 2) + 2) 'rotated y growing
                                e.DrawLine(newpen, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2), PointLocations(1, 2) - 2) 'rotated y growing

                            ElseIf m = 2 Then
                                e.DrawLine(newpen, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2), PointLocations(1, 2) + 2) 'rotated y growing
                                e.DrawLine(pen3r, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2), PointLocations(1, 2) - 2) 'rotated y growing

                            ElseIf m = 3 Then
                                e.DrawLine(pen3, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2), PointLocations(1, 2) + 2) 'rotated y growing
                                e.DrawLine(pen3r, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2), PointLocations(1, 2) - 2) 'rotated y growing

                            Else
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                        ElseIf rot > 157.5 AndAlso rot <= 202.5 Then
                            ' Leftward sector: out of the start box's left edge at mid-height, jog
                            ' vertically at Bx, into the end box's right edge at mid-height.
                            StartLocation = 1.5
                            EndLocation = 2.5
                            ReDim PointLocations(1, 3)
                            ' Example: start box left 300 spanning y 50 to 90, end box right 200
                            ' spanning y 10 to 50, Bx 250. The points are (300,70), (250,70),
                            ' (250,30), (200,30).
                            PointLocations(0, 0) = hmboxes.Item(BoxStart).Left
                            PointLocations(1, 0) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 1) = Bx
                            PointLocations(1, 1) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 2) = Bx
                            PointLocations(1, 2) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            PointLocations(0, 3) = hmboxes.Item(BoxEnd).Right
                            PointLocations(1, 3) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(selpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 And rot <= 180 Then
                                ' At or below 180 degrees the end is higher, so the middle leg
                                ' rises. pen3 runs 3 px below the leftward legs and 3 px left of
                                ' the rising leg, keeping to the left of travel.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 3, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3, PointLocations(0, 3), PointLocations(1, 3) + 3)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 3, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3, PointLocations(0, 3), PointLocations(1, 3) - 3)

                            ElseIf m = 1 And rot <= 180 Then
                                ' Two-flow rising cases at 2 px.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)

                            ElseIf m = 2 And rot <= 180 Then
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)

                            ElseIf m = 3 And rot <= 180 Then
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)

                            ElseIf m = 4 And rot > 180 Then
                                ' Past 180 degrees the middle leg falls, so its x offsets change
                                ' sign: pen3 moves to +3, still on the left of travel.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3, PointLocations(0, 3), PointLocations(1, 3) + 3)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3, PointLocations(0, 3), PointLocations(1, 3) - 3)

                            ElseIf m = 1 And rot > 180 Then
                                ' Two-flow falling cases at 2 px.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)

                            ElseIf m = 2 And rot > 180 Then
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)

                            ElseIf m = 3 And rot > 180 Then
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3), PointLocations(1, 3) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3), PointLocations(1, 3) - 2)

                            Else
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                        ElseIf rot > 202.5 AndAlso rot <= 247.5 Then
                            ' Down-and-left diagonal sector: an L out of the start box's left edge
                            ' at mid-height, across to the end box's centre x, then down into the
                            ' end box's top edge.
                            StartLocation = 4.5
                            EndLocation = 1.5
                            'this looks different than the other sections because the 
                            'start and end locations are interchanged
                            '********************************************************
                            ReDim PointLocations(1, 2)
                            PointLocations(0, 0) = hmboxes.Item(BoxStart).Left
                            PointLocations(1, 0) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 1) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 1) = (hmboxes.Item(BoxStart).Top + hmboxes.Item(BoxStart).Bottom) / 2
                            PointLocations(0, 2) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 2) = hmboxes.Item(BoxEnd).Top
                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 Then
                                ' pen3 runs 3 px below the leftward leg and 3 px right of the
                                ' falling leg, the left of travel on both. The last point keeps
                                ' its y on the end box's top edge.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) + 3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3, PointLocations(0, 2) + 3, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) - 3, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3, PointLocations(0, 2) - 3, PointLocations(1, 2)) 'y growing imagery

                            ElseIf m = 1 Then
                                ' In this sector's two-flow cases, the first pen of the pair is
                                ' drawn 2 px above and to the left of the route, and the second 2
                                ' px below and to the right.
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2)) 'y growing imagery

                            ElseIf m = 2 Then
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2)) 'y growing imagery

                            ElseIf m = 3 Then
                                e.DrawLine(pen3, PointLocations(0, 0), PointLocations(1, 0) - 2, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2)) 'y growing imagery
                                e.DrawLine(pen3r, PointLocations(0, 0), PointLocations(1, 0) + 2, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2)) 'y growing imagery

                            Else
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                        ElseIf rot > 247.5 AndAlso rot <= 292.5 Then
                            ' Downward sector: out of the start box's bottom centre, jog
                            ' horizontally at By, into the end box's top centre.
                            StartLocation = 3.5
                            EndLocation = 1.5
                            ReDim PointLocations(1, 3)
                            ' Example: start box x 100 to 200 with bottom 100, end box x 220 to
                            ' 320 with top 300, By 200. The points are (150,100), (150,200),
                            ' (270,200), (270,300).
                            PointLocations(0, 0) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 0) = hmboxes.Item(BoxStart).Bottom
                            PointLocations(0, 1) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 1) = By
                            PointLocations(0, 2) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 2) = By
                            PointLocations(0, 3) = (hmboxes.Item(BoxEnd).Left + hmboxes.Item(BoxEnd).Right) / 2
                            PointLocations(1, 3) = hmboxes.Item(BoxEnd).Top

                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(selpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 And rot <= 270 Then
                                ' At or below 270 degrees the end lies to the left, so the middle
                                ' leg runs left. pen3 runs 3 px right of the falling legs and 3 px
                                ' below the horizontal leg, the left of travel throughout.
                                e.DrawLine(pen3, PointLocations(0, 0) + 3, PointLocations(1, 0), PointLocations(0, 1) + 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3, PointLocations(0, 1) + 3, PointLocations(1, 1) + 3, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3, PointLocations(0, 2) + 3, PointLocations(1, 2) + 3, PointLocations(0, 3) + 3, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 3, PointLocations(1, 0), PointLocations(0, 1) - 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 3, PointLocations(1, 1) - 3, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 3, PointLocations(1, 2) - 3, PointLocations(0, 3) - 3, PointLocations(1, 3))

                            ElseIf m = 1 And rot <= 270 Then
                                ' Two-flow cases of the leftward jog at 2 px.
                                e.DrawLine(pen3, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3) + 2, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3) - 2, PointLocations(1, 3))

                            ElseIf m = 2 And rot <= 270 Then
                                e.DrawLine(newpen, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3) + 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3) - 2, PointLocations(1, 3))

                            ElseIf m = 3 And rot <= 270 Then
                                e.DrawLine(pen3, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) + 2, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) + 2, PointLocations(0, 3) + 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) - 2, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) - 2, PointLocations(0, 3) - 2, PointLocations(1, 3))

                            ElseIf m = 4 And rot > 270 Then
                                ' Past 270 degrees the middle leg runs right, so the y offsets
                                ' flip and pen3 goes 3 px above it.
                                e.DrawLine(pen3, PointLocations(0, 0) + 3, PointLocations(1, 0), PointLocations(0, 1) + 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3)
                                e.DrawLine(pen3, PointLocations(0, 2) + 3, PointLocations(1, 2) - 3, PointLocations(0, 3) + 3, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 3, PointLocations(1, 0), PointLocations(0, 1) - 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 3, PointLocations(1, 2) + 3, PointLocations(0, 3) - 3, PointLocations(1, 3))

                            ElseIf m = 1 And rot > 270 Then
                                ' Two-flow cases of the rightward jog at 2 px.
                                e.DrawLine(pen3, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3) + 2, PointLocations(1, 3))
                                e.DrawLine(newpen, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(newpen, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3) - 2, PointLocations(1, 3))

                            ElseIf m = 2 And rot > 270 Then
                                e.DrawLine(newpen, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(newpen, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3) + 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3) - 2, PointLocations(1, 3))

                            ElseIf m = 3 And rot > 270 Then
                                e.DrawLine(pen3, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2)
                                e.DrawLine(pen3, PointLocations(0, 2) + 2, PointLocations(1, 2) - 2, PointLocations(0, 3) + 2, PointLocations(1, 3))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 2) - 2, PointLocations(1, 2) + 2, PointLocations(0, 3) - 2, PointLocations(1, 3))

                            Else
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(newpen, PointLocations(0, 2), PointLocations(1, 2), PointLocations(0, 3), PointLocations(1, 3))
                            End If
                        ElseIf rot > 292.5 AndAlso rot <= 337.5 Then
                            ' Down-and-right diagonal sector: an L out of the start box's bottom
                            ' centre, down to the end box's mid-height, then right into the end
                            ' box's left edge.
                            StartLocation = 2.5
                            EndLocation = 3.5
                            ReDim PointLocations(1, 2)
                            PointLocations(0, 0) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 0) = hmboxes.Item(BoxStart).Bottom
                            PointLocations(0, 1) = (hmboxes.Item(BoxStart).Left + hmboxes.Item(BoxStart).Right) / 2
                            PointLocations(1, 1) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            PointLocations(0, 2) = hmboxes.Item(BoxEnd).Left
                            PointLocations(1, 2) = (hmboxes.Item(BoxEnd).Top + hmboxes.Item(BoxEnd).Bottom) / 2
                            If IsSelected = True Then
                                e.DrawLine(selpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(selpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                            'add pens for a different color line, one on each side
                            '********************************************************
                            If m = 4 Then
                                ' pen3 runs 3 px right of the falling leg and 3 px above the
                                ' rightward leg, the left of travel on both. The last point keeps
                                ' its x on the end box's left edge.
                                e.DrawLine(pen3, PointLocations(0, 0) + 3, PointLocations(1, 0), PointLocations(0, 1) + 3, PointLocations(1, 1) - 3)
                                e.DrawLine(pen3, PointLocations(0, 1) + 3, PointLocations(1, 1) - 3, PointLocations(0, 2), PointLocations(1, 2) - 3) 'rotated y growing
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                                e.DrawLine(pen3r, PointLocations(0, 0) - 3, PointLocations(1, 0), PointLocations(0, 1) - 3, PointLocations(1, 1) + 3)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 3, PointLocations(1, 1) + 3, PointLocations(0, 2), PointLocations(1, 2) + 3) 'rotated y growing

                            ElseIf m = 1 Then
                                ' Two-flow L cases at 2 px.
                                e.DrawLine(pen3, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2), PointLocations(1, 2) - 2) 'rotated y growing
                                e.DrawLine(newpen, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(newpen, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2), PointLocations(1, 2) + 2) 'rotated y growing

                            ElseIf m = 2 Then
                                e.DrawLine(newpen, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(newpen, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2), PointLocations(1, 2) - 2) 'rotated y growing
                                e.DrawLine(pen3r, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2), PointLocations(1, 2) + 2) 'rotated y growing

                            ElseIf m = 3 Then
                                e.DrawLine(pen3, PointLocations(0, 0) + 2, PointLocations(1, 0), PointLocations(0, 1) + 2, PointLocations(1, 1) - 2)
                                e.DrawLine(pen3, PointLocations(0, 1) + 2, PointLocations(1, 1) - 2, PointLocations(0, 2), PointLocations(1, 2) - 2) 'rotated y growing
                                e.DrawLine(pen3r, PointLocations(0, 0) - 2, PointLocations(1, 0), PointLocations(0, 1) - 2, PointLocations(1, 1) + 2)
                                e.DrawLine(pen3r, PointLocations(0, 1) - 2, PointLocations(1, 1) + 2, PointLocations(0, 2), PointLocations(1, 2) + 2) 'rotated y growing

                            Else
                                e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 1), PointLocations(1, 1))
                                e.DrawLine(newpen, PointLocations(0, 1), PointLocations(1, 1), PointLocations(0, 2), PointLocations(1, 2))
                            End If
                        End If
                    Else
                        'The connector is being drawn while it is being moved, or the 
                        'boolean "NoConnectors" is true.  The previously saved PointsPrevious
                        'have been moved when the specific box was moved, and the new connector
                        'end location is shown as a red straight line following the cursor.
                        If Moving = False And UpdatePoints = False And MovingText = False Then
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                            'check for selected connectors
                            If IsSelected = True Then
                                ' PointsPrevious was sized to PointLocations when this block
                                ' began, so its bound gives the same segment count for the
                                ' highlight.
                                For cnt = 0 To PointsPrevious.GetUpperBound(1) - 1
                                    e.DrawLine(selpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                Next cnt
                            End If
                            ', the vars tmpx, tmpy, tmpxm1 and tmpym1 are the coordinates
                            ' of the corner point and the point before it or after it in the array.
                            ' Only the x and y coordinates of the preceding (index - 1) 
                            ' and following (index + 1) can change.  If the preceeding
                            ' point and the corner point are the same, change the offset
                            ' of the preceeding point.  Then if the following point and the corner
                            ' point are the same, change the offset of the following point
                            If m > 0 Then
                                ' Parallel lines on a stored route. Each segment is drawn from the
                                ' offset (tmpx, tmpy) at its start to (tmpxm1, tmpym1) at its end,
                                ' and that end offset becomes the next segment's start offset.
                                ' This makes the offset lines meet exactly at every corner.
                                ' Offsets are 3 px for three flows and 2 px otherwise.
                                tmpx = 0 : tmpy = 0
                                'loop through the points in order
                                For cnt = 0 To PointLocations.GetUpperBound(1) - 1
                                    ' The first point lies on the start box, so the first
                                    ' segment's start offset is purely perpendicular to that
                                    ' segment and does not slide along the box edge.
                                    If cnt = 0 Then
                                        '4 possible situations..line lays flat, comes in or out vertical, comes in or out horiz
                                        'this checks for line collapsing to a point
                                        If PointLocations(0, cnt) = PointLocations(0, cnt + 1) Then
                                            'check to see if the start or end of the connector has collapsed
                                            'into a point
                                            If PointLocations.GetUpperBound(1) = 1 Then
                                                'the start and stop are the same...must make lines into small squares
                                                If m = 4 Then
                                                    'three boxes must be drawn
                                                    e.DrawLine(pen3, PointLocations(0, cnt) - 3, PointLocations(1, cnt), PointLocations(0, cnt + 1) - 3, PointLocations(1, cnt + 1))
                                                    ' With the pen3 line above, a two-point vertical
                                                    ' route needs no corners: pen3 3 px to the left on
                                                    ' screen, newpen on the centre, and pen3r 3 px to
                                                    ' the right, all straight verticals.
                                                    e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                                    e.DrawLine(pen3r, PointLocations(0, cnt) + 3, PointLocations(1, cnt), PointLocations(0, cnt + 1) + 3, PointLocations(1, cnt + 1))
                                                Else
                                                    ' Two-flow straight verticals, 2 px each side, with
                                                    ' the pens chosen by m.
                                                    If m = 1 Then
                                                        'two boxes must be drawn
                                                        e.DrawLine(pen3, PointLocations(0, cnt) - 2, PointLocations(1, cnt), PointLocations(0, cnt + 1) - 2, PointLocations(1, cnt + 1))
                                                        e.DrawLine(newpen, PointLocations(0, cnt) + 2, PointLocations(1, cnt), PointLocations(0, cnt + 1) + 2, PointLocations(1, cnt + 1))
                                                    Else
                                                        If m = 2 Then
                                                            'two boxes must be drawn
                                                            e.DrawLine(newpen, PointLocations(0, cnt) - 2, PointLocations(1, cnt), PointLocations(0, cnt + 1) - 2, PointLocations(1, cnt + 1))
                                                            e.DrawLine(pen3r, PointLocations(0, cnt) + 2, PointLocations(1, cnt), PointLocations(0, cnt + 1) + 2, PointLocations(1, cnt + 1))
                                                        Else
                                                            If m = 3 Then
                                                                'two boxes must be drawn
                                                                e.DrawLine(pen3, PointLocations(0, cnt) - 2, PointLocations(1, cnt), PointLocations(0, cnt + 1) - 2, PointLocations(1, cnt + 1))
                                                                e.DrawLine(pen3r, PointLocations(0, cnt) + 2, PointLocations(1, cnt), PointLocations(0, cnt + 1) + 2, PointLocations(1, cnt + 1))

                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                'check for a line that is vertical and point upward...
                                                'If so, the point at PointLocation(1, cnt + 1) is lower on the page than
                                                'the one at PointLocations(1, cnt) (later versions of vb may need this
                                                'where vb.6 is is...the second point has to be lower (i.e. a higher _
                                                'PointLocations(1, cnt + 1)  value) to be drawn correctly (pen3 color)
                                                If PointLocations(1, cnt) < PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) < PointLocations(0, cnt + 2) Then
                                                    'line is to the upper left...the point on the left has to be changed
                                                    tmpx = 3 : tmpy = 0 : tmpxm1 = 3 : tmpym1 = -3
                                                ElseIf PointLocations(1, cnt) < PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) > PointLocations(0, cnt + 2) Then
                                                    ' Each case sets a start offset of (tmpx, 0) across
                                                    ' the vertical first leg, and an end offset at the
                                                    ' corner where the next leg's offset line begins.
                                                    ' These cases read point 2, which exists because the
                                                    ' two-point route was handled above. Here the leg
                                                    ' goes down and the next goes left: start (3,0),
                                                    ' corner (3,3), which keeps pen3 on the left of
                                                    ' travel around the turn.
                                                    tmpx = 3 : tmpy = 0 : tmpxm1 = 3 : tmpym1 = 3
                                                ElseIf PointLocations(1, cnt) > PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) < PointLocations(0, cnt + 2) Then
                                                    ' Up then right: start (-3,0), corner (-3,-3); left
                                                    ' of a rising leg and above a rightward leg are both
                                                    ' the left of travel.
                                                    tmpx = -3 : tmpy = 0 : tmpxm1 = -3 : tmpym1 = -3
                                                ElseIf PointLocations(1, cnt) > PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) > PointLocations(0, cnt + 2) Then
                                                    tmpx = -3 : tmpy = 0 : tmpxm1 = -3 : tmpym1 = 3
                                                End If
                                                ' Two-flow routes use 2 px. tmpx * 2 / 3 is computed
                                                ' as a fraction and stored back into an Integer, so
                                                ' 3 becomes 2, -3 becomes -2 and 0 stays 0.
                                                If m < 4 Then
                                                    'the color changes are at +/- 2
                                                    tmpx = tmpx * 2 / 3 : tmpy = tmpy * 2 / 3 : tmpxm1 = tmpxm1 * 2 / 3 : tmpym1 = tmpym1 * 2 / 3
                                                End If
                                                ' pen3 follows the positive offsets, pen3r the
                                                ' negated ones and newpen the centre, so the two
                                                ' outer lines lie on opposite sides.
                                                If m = 4 Then
                                                    e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                    e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                                    e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                Else
                                                    ' With two flows no centre line is drawn; the pair
                                                    ' is split across the positive and negated offsets.
                                                    If m = 1 Then
                                                        e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                        e.DrawLine(newpen, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                    Else
                                                        If m = 2 Then
                                                            e.DrawLine(newpen, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                            e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                        Else
                                                            If m = 3 Then
                                                                e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                                e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)

                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                'reset the temporary point
                                                tmpx = tmpxm1 : tmpy = tmpym1
                                            End If
                                        Else
                                            'case where the line ismoving away from or towards the box tangent to the side
                                            If PointLocations.GetUpperBound(1) = 1 Then
                                                'the start and stop are the same...must make lines into small squares
                                                If m = 4 Then
                                                    'three boxes must be drawn
                                                    e.DrawLine(pen3, PointLocations(0, cnt), PointLocations(1, cnt) - 3, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) - 3)
                                                    e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                                    e.DrawLine(pen3r, PointLocations(0, cnt), PointLocations(1, cnt) + 3, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) + 3)
                                                Else
                                                    If m = 1 Then
                                                        'two boxes must be drawn
                                                        e.DrawLine(pen3, PointLocations(0, cnt), PointLocations(1, cnt) - 2, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) - 2)
                                                        e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt) + 2, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) + 2)
                                                    Else
                                                        If m = 2 Then
                                                            'two boxes must be drawn
                                                            e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt) - 2, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) - 2)
                                                            e.DrawLine(pen3r, PointLocations(0, cnt), PointLocations(1, cnt) + 2, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) + 2)
                                                        Else
                                                            If m = 3 Then
                                                                'two boxes must be drawn
                                                                e.DrawLine(pen3, PointLocations(0, cnt), PointLocations(1, cnt) - 2, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) - 2)
                                                                e.DrawLine(pen3r, PointLocations(0, cnt), PointLocations(1, cnt) + 2, PointLocations(0, cnt + 1), PointLocations(1, cnt + 1) + 2)
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            Else
                                                'check for a line that is horizontal and maybe moving away from the box tangent to the side
                                                If PointLocations(0, cnt) < PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) < PointLocations(1, cnt + 2) Then
                                                    ' Horizontal first leg: start offset (0, tmpy)
                                                    ' across the leg, and a corner offset where the next
                                                    ' leg turns. Right then down gives start (0,-3) and
                                                    ' corner (3,-3): above a rightward leg and right of
                                                    ' a falling leg are both the left of travel.
                                                    tmpx = 0 : tmpy = -3 : tmpxm1 = 3 : tmpym1 = -3
                                                ElseIf PointLocations(0, cnt) < PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) > PointLocations(1, cnt + 2) Then
                                                    tmpx = 0 : tmpy = -3 : tmpxm1 = -3 : tmpym1 = -3
                                                ElseIf PointLocations(0, cnt) > PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) < PointLocations(1, cnt + 2) Then
                                                    tmpx = 0 : tmpy = 3 : tmpxm1 = 3 : tmpym1 = 3
                                                ElseIf PointLocations(0, cnt) > PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) > PointLocations(1, cnt + 2) Then
                                                    tmpx = 0 : tmpy = 3 : tmpxm1 = -3 : tmpym1 = 3
                                                End If

                                                ' Same 2 px scaling as for a vertical first leg.
                                                If m < 4 Then
                                                    tmpx = tmpx * 2 / 3 : tmpy = tmpy * 2 / 3 : tmpxm1 = tmpxm1 * 2 / 3 : tmpym1 = tmpym1 * 2 / 3
                                                End If

                                                If m = 4 Then
                                                    e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                    e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                                    e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                Else
                                                    If m = 1 Then
                                                        e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                        e.DrawLine(newpen, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                    Else
                                                        If m = 2 Then
                                                            e.DrawLine(newpen, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                            e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                        Else
                                                            If m = 3 Then
                                                                e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                                e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)

                                                            End If
                                                        End If
                                                    End If
                                                End If
                                                'reset the temporary point
                                                tmpx = tmpxm1 : tmpy = tmpym1
                                            End If
                                        End If
                                    Else
                                        'case for if the line is drawn vertically and moved horizontally
                                        'the first situation ...may code for line below the previous line
                                        If PointLocations(0, cnt) = PointLocations(0, cnt + 1) Then
                                            ' Later vertical legs take their start offset from the
                                            ' previous corner; only the end offset is chosen here.
                                            ' On the last leg the end point lies on the end box,
                                            ' so the offset is purely across the leg: (3,0) going
                                            ' down, (-3,0) going up. These tests come before the
                                            ' corner cases, which read point cnt + 2.
                                            If PointLocations(1, cnt) < PointLocations(1, cnt + 1) And cnt = PointLocations.GetUpperBound(1) - 1 Then
                                                'line is drawn down and playing with the end point
                                                tmpxm1 = 3 : tmpym1 = 0
                                            ElseIf PointLocations(1, cnt) > PointLocations(1, cnt + 1) And cnt = PointLocations.GetUpperBound(1) - 1 Then
                                                'line is drawn up and playing with the end point
                                                tmpxm1 = -3 : tmpym1 = 0
                                            ElseIf PointLocations(1, cnt) < PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) < PointLocations(0, cnt + 2) Then
                                                'line is to the lower left...the bottom point changes
                                                tmpxm1 = 3 : tmpym1 = -3
                                            ElseIf PointLocations(1, cnt) < PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) > PointLocations(0, cnt + 2) Then
                                                'line is to the lower right...the bottom point changes
                                                tmpxm1 = 3 : tmpym1 = 3
                                            ElseIf PointLocations(1, cnt) > PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) < PointLocations(0, cnt + 2) Then
                                                'line is to the upper left...the bottom point changes
                                                tmpxm1 = -3 : tmpym1 = -3
                                            ElseIf PointLocations(1, cnt) > PointLocations(1, cnt + 1) And PointLocations(0, cnt + 1) > PointLocations(0, cnt + 2) Then
                                                'line is to the upper right...the bottom point changes
                                                tmpxm1 = -3 : tmpym1 = 3

                                            End If

                                            ' Only the end offsets are scaled. The start offsets
                                            ' were copied from the previous end offsets and are
                                            ' already at 2 px.
                                            If m < 4 Then
                                                tmpxm1 = tmpxm1 * 2 / 3 : tmpym1 = tmpym1 * 2 / 3
                                            End If

                                            If m = 4 Then
                                                e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                                e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                            Else
                                                If m = 1 Then
                                                    e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                    e.DrawLine(newpen, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                Else
                                                    If m = 2 Then
                                                        e.DrawLine(newpen, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                        e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                    Else
                                                        If m = 3 Then
                                                            e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                            e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)

                                                        End If
                                                    End If
                                                End If
                                            End If
                                            'reset the temporary point
                                            tmpx = tmpxm1 : tmpy = tmpym1
                                        Else 'case for a horizontal line
                                            ' Later horizontal legs. On the last leg the end
                                            ' offset is (0,-3) going right or (0,3) going left, so
                                            ' the lines stop square on the end box; otherwise a
                                            ' corner offset is chosen from the direction of the
                                            ' next leg.
                                            If PointLocations(0, cnt) < PointLocations(0, cnt + 1) And cnt = PointLocations.GetUpperBound(1) - 1 Then
                                                'line is drawn down and playing with the end point
                                                tmpxm1 = 0 : tmpym1 = -3
                                            ElseIf PointLocations(0, cnt) > PointLocations(0, cnt + 1) And cnt = PointLocations.GetUpperBound(1) - 1 Then
                                                'line is drawn down and playing with the end point
                                                tmpxm1 = 0 : tmpym1 = 3
                                            ElseIf PointLocations(0, cnt) < PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) < PointLocations(1, cnt + 2) Then
                                                'line is to the lower left...the bottom point changes
                                                tmpxm1 = 3 : tmpym1 = -3
                                            ElseIf PointLocations(0, cnt) < PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) > PointLocations(1, cnt + 2) Then
                                                'line is to the upper left...the bottom point changes
                                                tmpxm1 = -3 : tmpym1 = -3
                                            ElseIf PointLocations(0, cnt) > PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) < PointLocations(1, cnt + 2) Then
                                                'line is to the lower right...the bottom point changes
                                                tmpxm1 = 3 : tmpym1 = 3
                                            ElseIf PointLocations(0, cnt) > PointLocations(0, cnt + 1) And PointLocations(1, cnt + 1) > PointLocations(1, cnt + 2) Then
                                                'line is to the upper right...the bottom point changes
                                                tmpxm1 = -3 : tmpym1 = 3

                                            End If
                                            ' Same end-only scaling as for vertical legs.
                                            If m < 4 Then
                                                tmpxm1 = tmpxm1 * 2 / 3 : tmpym1 = tmpym1 * 2 / 3
                                            End If

                                            If m = 4 Then
                                                e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                                e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                            Else
                                                If m = 1 Then
                                                    e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                    e.DrawLine(newpen, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                Else
                                                    If m = 2 Then
                                                        e.DrawLine(newpen, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                        e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)
                                                    Else
                                                        If m = 3 Then
                                                            e.DrawLine(pen3, PointLocations(0, cnt) + tmpx, PointLocations(1, cnt) + tmpy, PointLocations(0, cnt + 1) + tmpxm1, PointLocations(1, cnt + 1) + tmpym1)
                                                            e.DrawLine(pen3r, PointLocations(0, cnt) - tmpx, PointLocations(1, cnt) - tmpy, PointLocations(0, cnt + 1) - tmpxm1, PointLocations(1, cnt + 1) - tmpym1)

                                                        End If
                                                    End If
                                                End If
                                            End If
                                            'reset the temporary point
                                            tmpx = tmpxm1 : tmpy = tmpym1
                                        End If

                                    End If
                                Next cnt
                                'the bottom section is the more simple code that just draws a simple line or all the simple lines to one color
                            Else
                                ' No compound flows: the stored route is drawn as a plain polyline
                                ' with newpen.
                                For cnt = 0 To PointLocations.GetUpperBound(1) - 1
                                    e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                Next cnt

                            End If

                        Else
                            'If connectors are being moved, then PointLocations is being changed as the 
                            'connectors are shown on the screen
                            'Several choices exist.  Actually, the box can't be moved in code, only in the graphics
                            ' user interface.  The mouse move is used to move the box top/left coordinates, and
                            ' then the underlying code moves the moving box connector attachment points using
                            ' the subs written just below the ones currently being worked on.
                            'The current poincts in PointLocations is saved to PointsPrevious
                            ' in case it is an attachemnt point.
                            '********************************************************

                            If MovingText = False Then
                                'The connectors are being moved, and saving the points isn't necessary
                                'since special moving subroutines have been written ("Moving Box")
                                'Set array = previous points, then use the moving subs to change those
                                'values before the changes in the PointLocations array
                                '********************************************************
                                For cnt = 0 To PointLocations.GetUpperBound(1)
                                    ' Entered when a box or corner is moving or an update was
                                    ' requested. The committed route is copied on every call, so
                                    ' every adjustment below works on PointsPrevious, and
                                    ' PointLocations changes only if UpdatePoints is set.
                                    PointsPrevious(0, cnt) = PointLocations(0, cnt)
                                    PointsPrevious(1, cnt) = PointLocations(1, cnt)
                                Next cnt

                                'Find the corner closest to the mouse down location
                                '********************************************************
                                tmpx = HitTest(OriginX, OriginY)
                                ' The result is used as the index of the point that ends the
                                ' grabbed segment, which runs from tmpx - 1 to tmpx. A result of 0
                                ' or 255 moves no point.
                                If tmpx = 255 Or tmpx = 0 Then
                                    'DO not move the corners if the mouse down location is close
                                    'to no corner, or if the mouse down location is close to middle
                                    'of any line.
                                ElseIf PointLocations(0, tmpx - 1) = PointLocations(0, tmpx) Then
                                    'Line will be moved horizontally...
                                    'The corner closest to the mouse down will move horizontally, and
                                    'the corner before that will only move horizontally
                                    PointsPrevious(0, tmpx - 1) += MovingLeft
                                    ' A vertical segment is dragged sideways: both of its points
                                    ' move by MovingLeft, so it stays vertical and the
                                    ' neighbouring horizontal legs stretch or shrink. Because the
                                    ' copy is refreshed from PointLocations on each call,
                                    ' MovingLeft acts as the total shift since the last commit.
                                    PointsPrevious(0, tmpx) += MovingLeft

                                    ' Records that the drag moved x, so the x-based extension and
                                    ' attachment logic applies below.
                                    tmpsqhit = True 'stay true because the horz move applies to the boxes moved
                                Else
                                    'Line will be moved vertically (if tmpx is in the middle)
                                    'The corner closest to the mouse down will move vertically, and
                                    'the corner before that will only move vertically
                                    PointsPrevious(1, tmpx - 1) += MovingTop
                                    ' Otherwise the segment is taken as horizontal, and both of
                                    ' its points move by MovingTop.
                                    PointsPrevious(1, tmpx) += MovingTop
                                    tmpsqhit = False 'stay false because the horz move applies to the boxes moved
                                End If

                                With hmboxes
                                    'The min and max are first taken from the corners of the box to
                                    'which the connector is originally attached
                                    '********************************************************
                                    If tmpx = 1 Then
                                        ' A dragged first segment is limited by the start box's
                                        ' span in the drag direction; beyond it the route needs an
                                        ' extra leg to leave the box from its side.
                                        If tmpsqhit = True Then
                                            MinX = .Item(BoxStart).Left
                                            MaxX = .Item(BoxStart).Right
                                        Else
                                            MinY = .Item(BoxStart).Top
                                            MaxY = .Item(BoxStart).Bottom
                                        End If
                                    ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                        If tmpsqhit = True Then
                                            ' A dragged last segment is limited by the end box's
                                            ' span in the drag direction.
                                            MinX = .Item(BoxEnd).Left
                                            MaxX = .Item(BoxEnd).Right
                                        Else
                                            MinY = .Item(BoxEnd).Top
                                            MaxY = .Item(BoxEnd).Bottom
                                        End If
                                    Else
                                        ' Inner segments get the range -1 to 1000000, so the
                                        ' three- and four-point extensions act on them only past
                                        ' those coordinates.
                                        MinX = -1
                                        MaxX = 1000000
                                        MinY = -1
                                        MaxY = 1000000
                                    End If

                                    'Assure that the last point is beyond the box range
                                    '********************************************************
                                    If tmpsqhit = True Then
                                        ' Extension after a sideways drag; a result of 255 skips
                                        ' it. For a two-point route the dragged vertical is
                                        ' checked against each box's edges, and a horizontal leg
                                        ' from the box's mid-height edge is added wherever it has
                                        ' moved past that box.
                                        If tmpx = 255 Then
                                        ElseIf PointsPrevious.GetUpperBound(1) = 1 And tmpsqhit = True Then
                                            'resulting array is two dimensions..must be made into 4 cotrners if it extends beyond the bounds of the box
                                            If PointsPrevious(0, tmpx) > .Item(BoxStart).Right Then
                                                ' Moved right of the start box: the array grows by
                                                ' one, every point shifts up one column, and the new
                                                ' first point is the start box's right edge at
                                                ' mid-height. With start box right 200, top 50,
                                                ' bottom 90 and the vertical dragged to x 250, the
                                                ' route begins (200,70) then (250,70).
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                    PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                    PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                Next cnt
                                                PointsPrevious(0, 0) = .Item(BoxStart).Right
                                                PointsPrevious(1, 0) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                PointsPrevious(1, 1) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                            End If
                                            ' Moved right of the end box: a new last point is
                                            ' appended on the end box's right edge at mid-height,
                                            ' and the old last point is brought to the same height
                                            ' so the added leg is horizontal.
                                            If PointsPrevious(0, tmpx) > .Item(BoxEnd).Right Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Right
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                            End If
                                            ' The same insertion at the front when the vertical
                                            ' has passed the start box's left edge.
                                            If PointsPrevious(0, tmpx) < .Item(BoxStart).Left Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                    PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                    PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                Next cnt
                                                PointsPrevious(0, 0) = .Item(BoxStart).Left
                                                PointsPrevious(1, 0) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                PointsPrevious(1, 1) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                            End If
                                            ' And at the back when it has passed the end box's
                                            ' left edge.
                                            If PointsPrevious(0, tmpx) < .Item(BoxEnd).Left Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Left
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                            End If
                                            'possible resulting arrays are 2 dimensions or 3 dimensions (but third dimension not possible)
                                        ElseIf PointsPrevious.GetUpperBound(1) = 2 And tmpsqhit = True And (PointsPrevious(0, tmpx) > MaxX Or PointsPrevious(0, tmpx) < MinX) Then
                                            ' Three-point route dragged past its box: one column
                                            ' is added and filled at the front for the first
                                            ' segment, or at the back for the last, on the box
                                            ' edge the drag crossed.
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                            If PointsPrevious(0, tmpx) > MaxX Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    ' Front insertion for a drag past the start box's
                                                    ' right edge: points shift up, the new first point
                                                    ' is that edge at mid-height, and point 1 is aligned
                                                    ' to the same height.
                                                    PointsPrevious(0, 0) = .Item(BoxStart).Right
                                                    PointsPrevious(1, 0) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                    PointsPrevious(1, 1) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    ' Back insertion on the end box's right edge at
                                                    ' mid-height, with the previous point aligned to the
                                                    ' same height.
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Right
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                End If
                                            ElseIf PointsPrevious(0, tmpx) < MinX Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    ' Front insertion on the start box's left edge at
                                                    ' mid-height.
                                                    PointsPrevious(0, 0) = .Item(BoxStart).Left
                                                    PointsPrevious(1, 0) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                    PointsPrevious(1, 1) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Left
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                End If
                                            End If
                                            'possible resulting arrays are 2 dimensions or 3 dimensions (but third dimension not possible)
                                        ElseIf PointsPrevious.GetUpperBound(1) = 3 And tmpsqhit = True And (PointsPrevious(0, tmpx) > MaxX Or PointsPrevious(0, tmpx) < MinX) Then
                                            ' Four-point routes are extended the same way as
                                            ' three-point routes.
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                            If PointsPrevious(0, tmpx) > MaxX Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    PointsPrevious(0, 0) = .Item(BoxStart).Right
                                                    PointsPrevious(1, 0) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                    PointsPrevious(1, 1) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Right
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                End If
                                            ElseIf PointsPrevious(0, tmpx) < MinX Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    PointsPrevious(0, 0) = .Item(BoxStart).Left
                                                    PointsPrevious(1, 0) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                    PointsPrevious(1, 1) = (.Item(BoxStart).Top + .Item(BoxStart).Bottom) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Left
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Top + .Item(BoxEnd).Bottom) / 2
                                                End If
                                            End If
                                        End If
                                    Else
                                        ' Extension after a vertical drag, mirroring the sideways
                                        ' case with top and bottom edges; the added leg is
                                        ' vertical and leaves from the box's centre x.
                                        If tmpx = 255 Then
                                        ElseIf PointsPrevious.GetUpperBound(1) = 1 Then
                                            ' A two-point route whose horizontal has moved below
                                            ' the start box gets a new first point at the start
                                            ' box's bottom centre, and point 1 moves to the same
                                            ' x. With start box x 100 to 200, bottom 90, and the
                                            ' horizontal dragged to y 130, the route begins
                                            ' (150,90) then (150,130).
                                            If PointsPrevious(1, tmpx) > .Item(BoxStart).Bottom Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                    PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                    PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                Next cnt
                                                PointsPrevious(0, 0) = (.Item(BoxStart).Right + .Item(BoxStart).Left) / 2
                                                PointsPrevious(1, 0) = .Item(BoxStart).Bottom
                                                PointsPrevious(0, 1) = (.Item(BoxStart).Right + .Item(BoxStart).Left) / 2
                                            End If
                                            ' Moved below the end box: a point at its bottom
                                            ' centre is appended, and the old last point moves to
                                            ' the same x.
                                            If PointsPrevious(1, tmpx) > .Item(BoxEnd).Bottom Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Bottom
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                            End If
                                            ' Moved above the start box: the new first point is
                                            ' the start box's top centre.
                                            If PointsPrevious(1, tmpx) < .Item(BoxStart).Top Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                    PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                    PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                Next cnt
                                                PointsPrevious(0, 0) = (.Item(BoxStart).Left + .Item(BoxStart).Right) / 2
                                                PointsPrevious(1, 0) = .Item(BoxStart).Top
                                                PointsPrevious(0, 1) = (.Item(BoxStart).Left + .Item(BoxStart).Right) / 2
                                            End If
                                            ' Moved above the end box: the appended point is the
                                            ' end box's top centre.
                                            If PointsPrevious(1, tmpx) < .Item(BoxEnd).Top Then
                                                ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Left + .Item(BoxEnd).Right) / 2
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Top
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Left + .Item(BoxEnd).Right) / 2
                                            End If
                                            'possible resulting arrays are 2 dimensions or 3 dimensions (but third dimension not possible)
                                        ElseIf PointsPrevious.GetUpperBound(1) = 2 And tmpsqhit = False And (PointsPrevious(1, tmpx) < MinY Or PointsPrevious(1, tmpx) > MaxY) Then
                                            ' Three-point route dragged beyond its box's y span:
                                            ' one column is added and filled at the front or back
                                            ' on that box's centre x.
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                            If PointsPrevious(1, tmpx) > MaxY Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    PointsPrevious(0, 0) = (.Item(BoxStart).Left + .Item(BoxStart).Right) / 2
                                                    PointsPrevious(1, 0) = .Item(BoxStart).Top
                                                    PointsPrevious(0, 1) = (.Item(BoxStart).Left + .Item(BoxStart).Right) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Top
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                End If
                                            ElseIf PointsPrevious(1, tmpx) < MaxY Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    PointsPrevious(0, 0) = (.Item(BoxStart).Left + .Item(BoxStart).Right) / 2
                                                    PointsPrevious(1, 0) = .Item(BoxStart).Top
                                                    PointsPrevious(0, 1) = (.Item(BoxStart).Left + .Item(BoxStart).Right) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Left + .Item(BoxEnd).Right) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Top
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Left + .Item(BoxEnd).Right) / 2
                                                End If
                                            End If
                                            'possible resulting arrays are 2 dimensions or 3 dimensions (but third dimension not possible)
                                        ElseIf PointsPrevious.GetUpperBound(1) = 3 And tmpsqhit = False And (PointsPrevious(1, tmpx) < MinY Or PointsPrevious(1, tmpx) > MaxY) Then
                                            ' Four-point routes are extended the same way.
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) + 1)
                                            If PointsPrevious(1, tmpx) > MaxY Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    PointsPrevious(0, 0) = (.Item(BoxStart).Right + .Item(BoxStart).Left) / 2
                                                    PointsPrevious(1, 0) = .Item(BoxStart).Bottom
                                                    PointsPrevious(0, 1) = (.Item(BoxStart).Right + .Item(BoxStart).Left) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Bottom
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                End If
                                            ElseIf PointsPrevious(1, tmpx) < MinY Then
                                                If tmpx = 1 Then
                                                    For cnt = PointsPrevious.GetUpperBound(1) - 1 To 0 Step -1
                                                        PointsPrevious(0, cnt + 1) = PointsPrevious(0, cnt)
                                                        PointsPrevious(1, cnt + 1) = PointsPrevious(1, cnt)
                                                    Next cnt
                                                    PointsPrevious(0, 0) = (.Item(BoxStart).Right + .Item(BoxStart).Left) / 2
                                                    PointsPrevious(1, 0) = .Item(BoxStart).Top
                                                    PointsPrevious(0, 1) = (.Item(BoxStart).Right + .Item(BoxStart).Left) / 2
                                                ElseIf tmpx = PointLocations.GetUpperBound(1) Then
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = .Item(BoxEnd).Top
                                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = (.Item(BoxEnd).Right + .Item(BoxEnd).Left) / 2
                                                End If
                                            End If
                                        End If
                                    End If

                                End With
                                'Delete all the same points and lines that are the same as a previous line
                                '********************************************************
                                Do
                                    ' Removes one of any two consecutive points closer than 0.001
                                    ' in both x and y, then rescans from the start, since a
                                    ' removal can bring another pair together.
                                    For cnt = 0 To PointsPrevious.GetUpperBound(1) - 1
                                        If Math.Abs(PointsPrevious(0, cnt) - PointsPrevious(0, cnt + 1)) < 0.001 And _
                                            Math.Abs(PointsPrevious(1, cnt) - PointsPrevious(1, cnt + 1)) < 0.001 Then
                                            ' Every later point moves down one column over the
                                            ' duplicate.
                                            For cnt2 = cnt To PointsPrevious.GetUpperBound(1) - 1
                                                PointsPrevious(0, cnt2) = PointsPrevious(0, cnt2 + 1)
                                                PointsPrevious(1, cnt2) = PointsPrevious(1, cnt2 + 1)
                                            Next cnt2
                                            ' The now-repeated last column is dropped.
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1)
                                            Exit For
                                        End If
                                    Next cnt
                                    ' A full pass leaves cnt one past its last value, equal to the
                                    ' bound, which ends the loop. Four points (bound 3) with no
                                    ' duplicates run cnt 0 to 2 and finish at 3. A removal exits
                                    ' the For early, and the scan repeats unless cnt equals the
                                    ' new bound.
                                    If cnt = PointsPrevious.GetUpperBound(1) Then Exit Do
                                Loop

                                'Check for 3 points in a line (0 and 1 same x value, etc.)
                                '********************************************************
                                Do
                                    ' Removes the middle of any three consecutive points that
                                    ' share an x or a y, so each straight run becomes one segment;
                                    ' each removal restarts the scan.
                                    For cnt = 0 To PointsPrevious.GetUpperBound(1) - 2
                                        If (Math.Abs(PointsPrevious(0, cnt) - PointsPrevious(0, cnt + 1)) < 0.001 And _
                                            Math.Abs(PointsPrevious(0, cnt + 1) - PointsPrevious(0, cnt + 2)) < 0.001) Or _
                                            (Math.Abs(PointsPrevious(1, cnt) - PointsPrevious(1, cnt + 1)) < 0.001 And _
                                            Math.Abs(PointsPrevious(1, cnt + 1) - PointsPrevious(1, cnt + 2)) < 0.001) Then
                                            ' Points after the middle one move down one column
                                            ' over it.
                                            For cnt2 = cnt + 1 To PointsPrevious.GetUpperBound(1) - 1
                                                PointsPrevious(0, cnt2) = PointsPrevious(0, cnt2 + 1)
                                                PointsPrevious(1, cnt2) = PointsPrevious(1, cnt2 + 1)
                                            Next cnt2
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1)
                                            Exit For
                                        End If
                                    Next cnt
                                    ' A full pass ends with cnt equal to the bound minus one. A
                                    ' two-point route never enters the For and leaves cnt at 0,
                                    ' which equals 1 - 1, so the loop ends at once.
                                    If cnt = PointsPrevious.GetUpperBound(1) - 1 Then Exit Do
                                Loop

                                'Check to see if lead and lag points are extra and fall with a point
                                '********************************************************
                                If PointsPrevious.GetUpperBound(1) > 1 Then 'included in .visible
                                    ' Needs at least three points so that point 2 exists. If point
                                    ' 1 lies inside the start box, point 0 is dropped and point 1
                                    ' becomes the start. Before that, point 1 is pushed onto the
                                    ' box edge facing point 2, so the route still leaves the box
                                    ' from a side.
                                    If PointsPrevious(0, 1) >= hmboxes.Item(BoxStart).Left And PointsPrevious(0, 1) <= hmboxes.Item(BoxStart).Right _
                                       And PointsPrevious(1, 1) >= hmboxes.Item(BoxStart).Top And PointsPrevious(1, 1) <= hmboxes.Item(BoxStart).Bottom Then
                                        'the point is within the possible start box
                                        'check to see if the 0 and 1 lines are the same....the half-staggered line shouldn't disappear
                                        If Math.Abs(PointsPrevious(1, 1) - PointsPrevious(1, 0)) < 0.001 Then
                                            ' Example: a horizontal first leg with point 1 inside
                                            ' a box whose bottom is 90, and point 2 at y 150, puts
                                            ' point 1 at y 90 on the bottom edge.
                                            If PointsPrevious(1, 2) > hmboxes.Item(BoxStart).Bottom Then
                                                PointsPrevious(1, 1) = hmboxes.Item(BoxStart).Bottom
                                            ElseIf PointsPrevious(1, 2) < hmboxes.Item(BoxStart).Top Then
                                                PointsPrevious(1, 1) = hmboxes.Item(BoxStart).Top
                                            End If
                                        ElseIf Math.Abs(PointsPrevious(0, 0) - PointsPrevious(0, 1)) < 0.001 Then
                                            If PointsPrevious(0, 2) > hmboxes.Item(BoxStart).Right Then
                                                PointsPrevious(0, 1) = hmboxes.Item(BoxStart).Right
                                            ElseIf PointsPrevious(0, 2) < hmboxes.Item(BoxStart).Left Then
                                                PointsPrevious(0, 1) = hmboxes.Item(BoxStart).Left
                                            End If
                                        End If

                                        ' Every point moves down one column, dropping point 0.
                                        For cnt = 0 To PointsPrevious.GetUpperBound(1) - 1
                                            PointsPrevious(0, cnt) = PointsPrevious(0, cnt + 1)
                                            PointsPrevious(1, cnt) = PointsPrevious(1, cnt + 1)
                                        Next cnt
                                        ' The array shrinks only while its bound is above 1, so
                                        ' the route keeps at least two points.
                                        If PointsPrevious.GetUpperBound(1) > 1 Then
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1)
                                        End If
                                    End If
                                End If
                                If PointsPrevious.GetUpperBound(1) > 1 Then
                                    ' The same inside-box test on point 1, against the end box.
                                    If PointsPrevious(0, 1) >= hmboxes.Item(BoxEnd).Left And PointsPrevious(0, 1) <= hmboxes.Item(BoxEnd).Right _
                                       And PointsPrevious(1, 1) >= hmboxes.Item(BoxEnd).Top And PointsPrevious(1, 1) <= hmboxes.Item(BoxEnd).Bottom Then
                                        'the point is within the possible start box
                                        'check to see if the 0 and 1 lines are the same....the half-staggered line shouldn't disappear
                                        If Math.Abs(PointsPrevious(1, 1) - PointsPrevious(1, 0)) < 0.001 Then
                                            If PointsPrevious(1, 1) > hmboxes.Item(BoxEnd).Bottom Then
                                                PointsPrevious(1, 0) = hmboxes.Item(BoxEnd).Bottom
                                            ElseIf PointsPrevious(1, 1) < hmboxes.Item(BoxEnd).Top Then
                                                PointsPrevious(1, 0) = hmboxes.Item(BoxEnd).Top
                                            End If
                                        ElseIf Math.Abs(PointsPrevious(0, 0) - PointsPrevious(0, 1)) < 0.001 Then
                                            If PointsPrevious(0, 1) > hmboxes.Item(BoxEnd).Right Then
                                                PointsPrevious(0, 0) = hmboxes.Item(BoxEnd).Right
                                            ElseIf PointsPrevious(0, 1) < hmboxes.Item(BoxEnd).Left Then
                                                PointsPrevious(0, 0) = hmboxes.Item(BoxEnd).Left
                                            End If
                                        End If

                                        'delete the last point
                                        For cnt = 1 To PointsPrevious.GetUpperBound(1) - 2
                                            PointsPrevious(0, cnt) = PointsPrevious(0, cnt + 1)
                                            PointsPrevious(1, cnt) = PointsPrevious(1, cnt + 1)
                                        Next cnt
                                        If PointsPrevious.GetUpperBound(1) > 1 Then
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1)
                                        End If
                                    End If
                                End If


                                ' If the second-to-last point lies inside the start box, it is
                                ' pushed onto the box edge facing the point before it. The last
                                ' column is then dropped, so that point becomes the route's end.
                                If PointsPrevious.GetUpperBound(1) > 1 Then
                                    If PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) >= hmboxes.Item(BoxStart).Left _
                                       And PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) <= hmboxes.Item(BoxStart).Right _
                                       And PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) >= hmboxes.Item(BoxStart).Top _
                                       And PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) <= hmboxes.Item(BoxStart).Bottom Then
                                        'the point is within the possible start box
                                        'check to see if the 0 and 1 lines are the same....the half-staggered line shouldn't disappear
                                        If Math.Abs(PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) - PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 0)) < 0.001 Then
                                            ' Horizontal last leg: the point goes to the bottom or
                                            ' top edge, depending on which side the point before
                                            ' it lies.
                                            If PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 2) > hmboxes.Item(BoxStart).Bottom Then
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxStart).Bottom
                                            ElseIf PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 2) < hmboxes.Item(BoxStart).Top Then
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxStart).Top
                                            End If
                                        ElseIf Math.Abs(PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) - PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 0)) < 0.001 Then
                                            ' Vertical last leg: the point goes to the right or
                                            ' left edge in the same way.
                                            If PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 2) > hmboxes.Item(BoxStart).Right Then
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxStart).Right
                                            ElseIf PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 2) < hmboxes.Item(BoxStart).Left Then
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxStart).Left
                                            End If
                                        End If
                                        If PointsPrevious.GetUpperBound(1) > 1 Then
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1)
                                        End If
                                    End If
                                End If
                                ' The same test on the second-to-last point against the end box;
                                ' dropping the last column makes the clamped point the end on that
                                ' box's edge.
                                If PointsPrevious.GetUpperBound(1) > 1 Then
                                    If PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) >= hmboxes.Item(BoxEnd).Left _
                                       And PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) <= hmboxes.Item(BoxEnd).Right _
                                       And PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) >= hmboxes.Item(BoxEnd).Top _
                                       And PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) <= hmboxes.Item(BoxEnd).Bottom Then
                                        'the point is within the possible start box
                                        'check to see if the 0 and 1 lines are the same....the half-staggered line shouldn't disappear
                                        If Math.Abs(PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) - PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 0)) < 0.001 Then
                                            If PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 2) > hmboxes.Item(BoxEnd).Bottom Then
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxEnd).Bottom
                                            ElseIf PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 2) < hmboxes.Item(BoxEnd).Top Then
                                                PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxEnd).Top
                                            End If
                                        ElseIf Math.Abs(PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) - PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 0)) < 0.001 Then
                                            If PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 2) > hmboxes.Item(BoxEnd).Right Then
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxEnd).Right
                                            ElseIf PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 2) < hmboxes.Item(BoxEnd).Left Then
                                                PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) = hmboxes.Item(BoxEnd).Left
                                            End If
                                        End If
                                        If PointsPrevious.GetUpperBound(1) > 1 Then
                                            ReDim Preserve PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1)
                                        End If
                                    End If
                                End If

                                'Check to see if lead and lag points match the edge points of the box
                                '********************************************************
                                If Math.Abs(PointsPrevious(0, PointsPrevious.GetUpperBound(1)) - hmboxes.Item(BoxEnd).Right) < 0.001 _
                                    And PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) <= hmboxes.Item(BoxEnd).Left _
                                    And PointsPrevious(1, PointsPrevious.GetUpperBound(1)) >= hmboxes.Item(BoxEnd).Top _
                                    And PointsPrevious(1, PointsPrevious.GetUpperBound(1)) <= hmboxes.Item(BoxEnd).Bottom Then

                                    ' Side correction. The last point sits on the end box's right
                                    ' edge, but the previous point is at or left of the box's left
                                    ' edge, so the route arrives from the left and the point moves
                                    ' to the left edge. Box x 300 to 400, last point (400,150),
                                    ' previous x 250: the last x becomes 300.
                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = hmboxes.Item(BoxEnd).Left

                                End If
                                If Math.Abs(PointsPrevious(0, PointsPrevious.GetUpperBound(1)) - hmboxes.Item(BoxEnd).Left) < 0.001 _
                                    And PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) >= hmboxes.Item(BoxEnd).Right _
                                    And PointsPrevious(1, PointsPrevious.GetUpperBound(1)) >= hmboxes.Item(BoxEnd).Top _
                                    And PointsPrevious(1, PointsPrevious.GetUpperBound(1)) <= hmboxes.Item(BoxEnd).Bottom Then

                                    ' Arriving from the right onto the left edge moves the point
                                    ' to the right edge.
                                    PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = hmboxes.Item(BoxEnd).Right

                                End If
                                If Math.Abs(PointsPrevious(0, 0) - hmboxes.Item(BoxStart).Right) < 0.001 _
                                    And PointsPrevious(0, 1) <= hmboxes.Item(BoxStart).Left _
                                    And PointsPrevious(1, 0) >= hmboxes.Item(BoxStart).Top _
                                    And PointsPrevious(1, 0) <= hmboxes.Item(BoxStart).Bottom Then

                                    ' Start point on the start box's right edge while the route
                                    ' leaves toward the left: it moves to the left edge. The next
                                    ' test is the mirror case.
                                    PointsPrevious(0, 0) = hmboxes.Item(BoxStart).Left

                                End If
                                If Math.Abs(PointsPrevious(0, 0) - hmboxes.Item(BoxStart).Left) < 0.001 _
                                    And PointsPrevious(0, 1) >= hmboxes.Item(BoxStart).Right _
                                    And PointsPrevious(1, 0) >= hmboxes.Item(BoxStart).Top _
                                    And PointsPrevious(1, 0) <= hmboxes.Item(BoxStart).Bottom Then

                                    PointsPrevious(0, 0) = hmboxes.Item(BoxStart).Right

                                End If

                                ' The same corrections for top and bottom, first on the end point:
                                ' arriving from above onto the bottom edge moves it to the top.
                                If Math.Abs(PointsPrevious(1, PointsPrevious.GetUpperBound(1)) - hmboxes.Item(BoxEnd).Bottom) < 0.001 _
                                    And PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) <= hmboxes.Item(BoxEnd).Top _
                                    And PointsPrevious(0, PointsPrevious.GetUpperBound(1)) >= hmboxes.Item(BoxEnd).Left _
                                    And PointsPrevious(0, PointsPrevious.GetUpperBound(1)) <= hmboxes.Item(BoxEnd).Right Then

                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = hmboxes.Item(BoxEnd).Top

                                End If
                                ' Arriving from below onto the top edge moves the end point to the
                                ' bottom.
                                If Math.Abs(PointsPrevious(1, PointsPrevious.GetUpperBound(1)) - hmboxes.Item(BoxEnd).Top) < 0.001 _
                                    And PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) >= hmboxes.Item(BoxEnd).Bottom _
                                    And PointsPrevious(0, PointsPrevious.GetUpperBound(1)) >= hmboxes.Item(BoxEnd).Left _
                                    And PointsPrevious(0, PointsPrevious.GetUpperBound(1)) <= hmboxes.Item(BoxEnd).Right Then

                                    PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = hmboxes.Item(BoxEnd).Bottom

                                End If
                                ' On the start point, leaving upward from the bottom edge moves it
                                ' to the top edge; the next test is the reverse.
                                If Math.Abs(PointsPrevious(1, 0) - hmboxes.Item(BoxStart).Bottom) < 0.001 _
                                    And PointsPrevious(1, 1) <= hmboxes.Item(BoxStart).Top _
                                    And PointsPrevious(0, 0) >= hmboxes.Item(BoxStart).Left _
                                    And PointsPrevious(0, 0) <= hmboxes.Item(BoxStart).Right Then

                                    PointsPrevious(1, 0) = hmboxes.Item(BoxStart).Top

                                End If
                                If Math.Abs(PointsPrevious(1, 0) - hmboxes.Item(BoxStart).Top) < 0.001 _
                                    And PointsPrevious(1, 1) >= hmboxes.Item(BoxStart).Bottom _
                                    And PointsPrevious(0, 0) >= hmboxes.Item(BoxStart).Left _
                                    And PointsPrevious(0, 0) <= hmboxes.Item(BoxStart).Right Then

                                    PointsPrevious(1, 0) = hmboxes.Item(BoxStart).Bottom

                                End If

                                'A two point connector has to connect to both boxes
                                '********************************************************
                                If tmpsqhit = True And PointsPrevious.GetUpperBound(1) = 1 Then
                                    ' A two-point route must touch both boxes. After a sideways
                                    ' drag it is vertical, so when the end is higher its ends go
                                    ' to the start box's top and the end box's bottom, and
                                    ' otherwise to the start's bottom and the end's top. Start y
                                    ' 200 and end y 100 give start Top and end Bottom.
                                    If PointsPrevious(1, 0) > PointsPrevious(1, 1) Then
                                        PointsPrevious(1, 0) = hmboxes.Item(BoxStart).Top
                                        PointsPrevious(1, 1) = hmboxes.Item(BoxEnd).Bottom
                                    Else
                                        PointsPrevious(1, 0) = hmboxes.Item(BoxStart).Bottom
                                        PointsPrevious(1, 1) = hmboxes.Item(BoxEnd).Top
                                    End If
                                ElseIf PointsPrevious.GetUpperBound(1) = 1 Then
                                    ' Otherwise a two-point route is horizontal, and its ends go
                                    ' to the facing left and right edges of the two boxes.
                                    If PointsPrevious(0, 0) > PointsPrevious(0, 1) Then
                                        PointsPrevious(0, 0) = hmboxes.Item(BoxStart).Left
                                        PointsPrevious(0, 1) = hmboxes.Item(BoxEnd).Right
                                    Else
                                        PointsPrevious(0, 0) = hmboxes.Item(BoxStart).Right
                                        PointsPrevious(0, 1) = hmboxes.Item(BoxEnd).Left
                                    End If
                                End If

                                'If UpdatePoints is true, that event has occuring.  Set the global
                                'value "PointLocations" to the "cr" value (the one that has been modified) 
                                '********************************************************
                                If UpdatePoints = True Then
                                    ' UpdatePoints is a one-shot request: it is cleared here, and
                                    ' the adjusted route is committed into PointLocations,
                                    ' replacing both its size and its contents.
                                    UpdatePoints = False
                                    ReDim PointLocations(1, PointsPrevious.GetUpperBound(1))
                                    For cnt = 0 To PointsPrevious.GetUpperBound(1)
                                        PointLocations(0, cnt) = PointsPrevious(0, cnt)
                                        PointLocations(1, cnt) = PointsPrevious(1, cnt)
                                    Next cnt
                                End If

                                'Redraw the image of the connector on the screen in its final form
                                '********************************************************
                                TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)

                                ' A Compound line type draws no route in this path.
                                If LineType = "Compound" Then
                                Else
                                    'If the connector is selected, the SleectPen (bold) is drawn
                                    'first
                                    '********************************************************
                                    If IsSelected = True Then
                                        ' Highlight first, then the adjusted route in newpen, both
                                        ' from PointsPrevious so a drag shows the new shape before
                                        ' it is committed.
                                        For cnt = 0 To PointsPrevious.GetUpperBound(1) - 1
                                            e.DrawLine(selpen, PointsPrevious(0, cnt), PointsPrevious(1, cnt), PointsPrevious(0, cnt + 1), PointsPrevious(1, cnt + 1))
                                        Next cnt
                                    End If
                                    'Draw the selected connector
                                    For cnt = 0 To PointsPrevious.GetUpperBound(1) - 1
                                        e.DrawLine(newpen, PointsPrevious(0, cnt), PointsPrevious(1, cnt), PointsPrevious(0, cnt + 1), PointsPrevious(1, cnt + 1))
                                    Next cnt
                                End If
                            Else
                                ' section of code to handle the visible location of a moving text when out of bounds
                                'also to leave footprint of original location

                                If MovingText = True Then
                                    TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                                    'check for selected connectors
                                    If IsSelected = True Then
                                        ' While a label is being moved, the route is drawn
                                        ' unchanged from PointLocations; with the connector
                                        ' selected, newpen is thinned to 1 px over the highlight.
                                        newpen.Width = 1
                                        For cnt = 0 To PointLocations.GetUpperBound(1) - 1
                                            e.DrawLine(selpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                        Next cnt
                                    End If
                                    For cnt = 0 To PointLocations.GetUpperBound(1) - 1
                                        e.DrawLine(newpen, PointLocations(0, cnt), PointLocations(1, cnt), PointLocations(0, cnt + 1), PointLocations(1, cnt + 1))
                                    Next cnt

                                End If
                            End If

                        End If
                    End If

                    'Draw Text
                    For cnt = 1 To PointLocations.GetUpperBound(1)
                        ' The label position always uses PointLocations, so during a drag the text
                        ' stays on the committed route. Legs of 30 and 70 give a total of 100.
                        ttlen = ttlen + Math.Sqrt((PointLocations(0, cnt) - PointLocations(0, cnt - 1)) ^ 2 + _
                                                  (PointLocations(1, cnt) - PointLocations(1, cnt - 1)) ^ 2)
                    Next cnt

                    Dim prevlen As Single = 0.0#
                    For cnt = 1 To PointLocations.GetUpperBound(1)
                        ' Each segment is tested by the fraction of the total length reached at
                        ' its start (prevacc) and at its end (crntacc).
                        prevacc = prevlen / ttlen
                        prevlen = prevlen + Math.Sqrt((PointLocations(0, cnt) - PointLocations(0, cnt - 1)) ^ 2 + _
                                  (PointLocations(1, cnt) - PointLocations(1, cnt - 1)) ^ 2)
                        crntacc = prevlen / ttlen
                        ' TextLocation is a fraction of the route length. With legs 30 and 70 and
                        ' TextLocation 0.5, the first leg ends at 0.3 and is passed over; the
                        ' second ends at 1.0, so the label sits (0.5 - 0.3) / 0.7 = 0.286 along
                        ' it, 20 px in. If no segment passes TextLocation, midx and midy keep
                        ' their earlier values.
                        If crntacc > TextLocation Then
                            midx = PointLocations(0, cnt - 1) + (PointLocations(0, cnt) - PointLocations(0, cnt - 1)) * (TextLocation - prevacc) / (crntacc - prevacc)
                            midy = PointLocations(1, cnt - 1) + (PointLocations(1, cnt) - PointLocations(1, cnt - 1)) * (TextLocation - prevacc) / (crntacc - prevacc)
                            Exit For
                        End If
                    Next cnt

                    ' Builds a number format from the label so the flow values show as many
                    ' decimals as the label. Digits 1 to 9 become 0, then the mask is cut to start
                    ' one character before the point: 1234.567 becomes 0000.000 and then 0.000, so
                    ' 3.14159 formats as 3.142. With no point the mask is 0, giving whole numbers.
                    Dim modstr As String = TextStr
                    modstr = modstr.Replace("1", "0").Replace("2", "0").Replace("3", "0").Replace("4", "0").Replace("5", "0").Replace("6", "0").Replace("7", "0").Replace("8", "0").Replace("9", "0")
                    If modstr.IndexOf(".") = -1 Then
                        modstr = "0"
                    Else
                        modstr = modstr.Substring(modstr.IndexOf(".") - 1)
                    End If
                    ' Three numbers are stacked around the anchor: Rad in black on top, Lin in red
                    ' in the middle and Rdk in blue below, matching pen3, newpen and pen3r. The
                    ' numbers are drawn even when the label began with *.
                    If m = 4 Then

                        r1 = e.MeasureString(Format(LinHeatFlow, modstr), TextFont)
                        r2 = e.MeasureString(Format(RadHeatFlow, modstr), TextFont)
                        r3 = e.MeasureString(Format(RdkHeatFlow, modstr), TextFont)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                        If r1.Width >= r2.Width And r1.Width >= r3.Width Then
                            e.FillRectangle(TXTBrush, Int(midx - r1.Width / 2), Int(midy - r1.Height / 2 * 3), r1.Width, r1.Height * 3)
                        ElseIf r2.Width >= r1.Width And r2.Width >= r3.Width Then
                            e.FillRectangle(TXTBrush, Int(midx - r2.Width / 2), Int(midy - r2.Height / 2 * 3), r2.Width, r2.Height * 3)
                        ElseIf r3.Width >= r1.Width And r3.Width >= r2.Width Then
                            e.FillRectangle(TXTBrush, Int(midx - r3.Width / 2), Int(midy - r3.Height / 2 * 3), r3.Width, r3.Height * 3)
                        End If
                        'Short lines with long numbers are not visible
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                        e.DrawString(Format(RadHeatFlow, modstr), TextFont, TXTBrush, midx - r2.Width / 2, midy - r2.Height * 3 / 2)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                        e.DrawString(Format(LinHeatFlow, modstr), TextFont, TXTBrush, midx - r1.Width / 2, midy - r1.Height / 2)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
                        e.DrawString(Format(RdkHeatFlow, modstr), TextFont, TXTBrush, midx - r3.Width / 2, midy + r3.Height / 2)

                    ElseIf m = 1 Then
                        ' Lin and Rad: two rows on a background two lines high, Rad in black above
                        ' the anchor and Lin in red starting at it.
                        r1 = e.MeasureString(Format(LinHeatFlow, modstr), TextFont)
                        r2 = e.MeasureString(Format(RadHeatFlow, modstr), TextFont)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                        If r1.Width >= r2.Width Then
                            e.FillRectangle(TXTBrush, Int(midx - r1.Width / 2), Int(midy - r1.Height / 2 * 2), r1.Width, r1.Height * 2)
                        Else
                            e.FillRectangle(TXTBrush, Int(midx - r2.Width / 2), Int(midy - r2.Height / 2 * 2), r2.Width, r2.Height * 2)
                        End If
                        'Short lines with long numbers are not visible
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                        e.DrawString(Format(RadHeatFlow, modstr), TextFont, TXTBrush, midx - r2.Width / 2, midy - r2.Height * 2 / 2)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                        e.DrawString(Format(LinHeatFlow, modstr), TextFont, TXTBrush, midx - r1.Width / 2, midy)

                    ElseIf m = 2 Then
                        ' Lin and Rdk: Lin in red above the anchor, Rdk in blue below.
                        r1 = e.MeasureString(Format(LinHeatFlow, modstr), TextFont)
                        r3 = e.MeasureString(Format(RdkHeatFlow, modstr), TextFont)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                        If r1.Width >= r3.Width Then
                            e.FillRectangle(TXTBrush, Int(midx - r1.Width / 2), Int(midy - r1.Height / 2 * 2), r1.Width, r1.Height * 2)
                        Else
                            e.FillRectangle(TXTBrush, Int(midx - r3.Width / 2), Int(midy - r3.Height / 2 * 2), r3.Width, r3.Height * 2)
                        End If
                        'Short lines with long numbers are not visible
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                        e.DrawString(Format(LinHeatFlow, modstr), TextFont, TXTBrush, midx - r1.Width / 2, midy - r1.Height * 2 / 2)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
                        e.DrawString(Format(RdkHeatFlow, modstr), TextFont, TXTBrush, midx - r3.Width / 2, midy)

                    ElseIf m = 3 Then
                        ' Rad and Rdk: Rad in black above the anchor, Rdk in blue below.
                        r2 = e.MeasureString(Format(RadHeatFlow, modstr), TextFont)
                        r3 = e.MeasureString(Format(RdkHeatFlow, modstr), TextFont)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                        If r2.Width >= r3.Width Then
                            e.FillRectangle(TXTBrush, Int(midx - r2.Width / 2), Int(midy - r2.Height / 2 * 2), r2.Width, r2.Height * 2)
                        Else
                            e.FillRectangle(TXTBrush, Int(midx - r3.Width / 2), Int(midy - r3.Height / 2 * 2), r3.Width, r3.Height * 2)
                        End If
                        'Short lines with long numbers are not visible
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
                        e.DrawString(Format(RadHeatFlow, modstr), TextFont, TXTBrush, midx - r2.Width / 2, midy - r2.Height * 2 / 2)
                        TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Blue)
                        e.DrawString(Format(RdkHeatFlow, modstr), TextFont, TXTBrush, midx - r3.Width / 2, midy)
                    ElseIf m = 0 Then
                        ' Single-line connectors show TextStr itself centred on the anchor, unless
                        ' it began with *.
                        If TempSquare = False Then

                            'the text has to be moved to be centered on the symbol if moved
                            'since it is rectangular in size
                            '******************************************************
                            r0 = e.MeasureString(TextStr, TextFont)
                            ' Moves the anchor from the label's centre to its top-left corner,
                            ' where the background and text are drawn.
                            midx = midx - r0.Width / 2
                            midy = midy - r0.Height / 2
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.SystemColors.Control)
                            e.FillRectangle(TXTBrush, midx, midy, r0.Width, r0.Height)
                            TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Red)
                            ' Labels on insulation connectors are drawn italic in dark slate grey,
                            ' to match the grey dashed line.
                            If CombineStructureAndInsulation AndAlso (BoxStart.ToUpper() Like "*_INS" OrElse BoxEnd.ToUpper() Like "*_INS") Then

                                Dim newfont As System.Drawing.Font = New System.Drawing.Font(TextFont, FontStyle.Italic)
                                TXTBrush = New System.Drawing.SolidBrush(System.Drawing.Color.DarkSlateGray)
                                e.DrawString(TextStr, newfont, TXTBrush, midx, midy)
                            Else
                                'Short lines with long numbers are not visible
                                e.DrawString(TextStr, TextFont, TXTBrush, midx, midy)
                            End If

                        End If
                    End If
                    'end draw text

                    'Draw direction indicators (arrows)
                    'the arrow is larger when compound lines are drawn
                    '*******************************************************
                    extralength = 3
                    extrathickness = 6
                    If m > 0 Then
                        ' Compound connectors get a larger head so it stands out against the
                        ' parallel lines.
                        extralength = 5
                        extrathickness = 10
                    End If
                    ' The arrowhead is solid black, or dark grey on insulation connectors,
                    ' whatever dash style and colour the line used.
                    newpen.Color = System.Drawing.Color.Black
                    newpen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
                    If (CombineStructureAndInsulation AndAlso (BoxStart.ToUpper() Like "*_INS" OrElse BoxEnd.ToUpper() Like "*_INS")) _
                        Then
                        newpen.Color = System.Drawing.Color.DarkGray
                    End If


                    ' During a drag the head follows the working route in PointsPrevious;
                    ' otherwise it uses PointLocations.
                    If AutoDraw = False And Moving = True Then
                        ' A positive label puts the head on the last point, pointing into the end
                        ' box. Zero was excluded earlier, so any other label puts it on the first
                        ' point, pointing into the start box. The head is drawn only when that leg
                        ' is exactly vertical or horizontal.
                        If TextStr > 0 Then
                            If PointsPrevious(0, PointsPrevious.GetUpperBound(1)) = PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) Then
                                ' The last leg runs down, so the barbs go back up. With tip
                                ' (150,100) and single-line sizes, the barbs end at (147,94) and
                                ' (153,94).
                                If PointsPrevious(1, PointsPrevious.GetUpperBound(1)) > PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) Then
                                    'arrow points down
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) - extralength, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) - extrathickness)
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) + extralength, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) - extrathickness)
                                Else
                                    'arrow points up
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) - extralength, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) + extrathickness)
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) + extralength, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) + extrathickness)
                                End If
                            ElseIf PointsPrevious(1, PointsPrevious.GetUpperBound(1)) = PointsPrevious(1, PointsPrevious.GetUpperBound(1) - 1) Then
                                ' The last leg runs right, so the barbs go back left by
                                ' extrathickness and out by extralength.
                                If PointsPrevious(0, PointsPrevious.GetUpperBound(1)) > PointsPrevious(0, PointsPrevious.GetUpperBound(1) - 1) Then
                                    'arrow points right
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) - extrathickness, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) - extralength)
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) - extrathickness, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) + extralength)
                                Else
                                    'arrow points left
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) + extrathickness, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) - extralength)
                                    e.DrawLine(newpen, PointsPrevious(0, PointsPrevious.GetUpperBound(1)), PointsPrevious(1, PointsPrevious.GetUpperBound(1)), _
                                               PointsPrevious(0, PointsPrevious.GetUpperBound(1)) + extrathickness, PointsPrevious(1, PointsPrevious.GetUpperBound(1)) + extralength)
                                End If

                            End If
                        Else
                            ' Reversed flow puts the head on the first point. A first leg rising
                            ' from the start (y0 > y1) places the barbs above the tip, so the head
                            ' points down into the start box.
                            If PointsPrevious(0, 0) = PointsPrevious(0, 1) Then
                                If PointsPrevious(1, 0) > PointsPrevious(1, 1) Then
                                    'arrow points down
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) - extralength, PointsPrevious(1, 0) - extrathickness)
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) + extralength, PointsPrevious(1, 0) - extrathickness)
                                Else
                                    'arrow points up
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) - extralength, PointsPrevious(1, 0) + extrathickness)
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) + extralength, PointsPrevious(1, 0) + extrathickness)
                                End If
                            ElseIf PointsPrevious(1, 0) = PointsPrevious(1, 1) Then
                                ' A first leg leaving leftward (x0 > x1) places the barbs left of
                                ' the tip, so the head points right into the start box.
                                If PointsPrevious(0, 0) > PointsPrevious(0, 1) Then
                                    'arrow points right
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) - extrathickness, PointsPrevious(1, 0) - extralength)
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) - extrathickness, PointsPrevious(1, 0) + extralength)
                                Else
                                    'arrow points left
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) + extrathickness, PointsPrevious(1, 0) - extralength)
                                    e.DrawLine(newpen, PointsPrevious(0, 0), PointsPrevious(1, 0), PointsPrevious(0, 0) + extrathickness, PointsPrevious(1, 0) + extralength)
                                End If
                            End If
                        End If
                    Else
                        ' Same head placement, on the committed route.
                        If TextStr > 0 Then
                            If PointLocations(0, PointLocations.GetUpperBound(1)) = PointLocations(0, PointLocations.GetUpperBound(1) - 1) Then
                                If PointLocations(1, PointLocations.GetUpperBound(1)) > PointLocations(1, PointLocations.GetUpperBound(1) - 1) Then
                                    'arrow points down
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) - extralength, PointLocations(1, PointLocations.GetUpperBound(1)) - extrathickness)
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) + extralength, PointLocations(1, PointLocations.GetUpperBound(1)) - extrathickness)
                                Else
                                    'arrow points up
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) - extralength, PointLocations(1, PointLocations.GetUpperBound(1)) + extrathickness)
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) + extralength, PointLocations(1, PointLocations.GetUpperBound(1)) + extrathickness)
                                End If
                            ElseIf PointLocations(1, PointLocations.GetUpperBound(1)) = PointLocations(1, PointLocations.GetUpperBound(1) - 1) Then
                                If PointLocations(0, PointLocations.GetUpperBound(1)) > PointLocations(0, PointLocations.GetUpperBound(1) - 1) Then
                                    'arrow points right
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) - extrathickness, PointLocations(1, PointLocations.GetUpperBound(1)) - extralength)
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) - extrathickness, PointLocations(1, PointLocations.GetUpperBound(1)) + extralength)
                                Else
                                    'arrow points left
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) + extrathickness, PointLocations(1, PointLocations.GetUpperBound(1)) - extralength)
                                    e.DrawLine(newpen, PointLocations(0, PointLocations.GetUpperBound(1)), PointLocations(1, PointLocations.GetUpperBound(1)), _
                                               PointLocations(0, PointLocations.GetUpperBound(1)) + extrathickness, PointLocations(1, PointLocations.GetUpperBound(1)) + extralength)
                                End If

                            End If
                        Else
                            ' Head on the first point of the committed route for a non-positive
                            ' label, pointing back into the start box.
                            If PointLocations(0, 0) = PointLocations(0, 1) Then
                                If PointLocations(1, 0) > PointLocations(1, 1) Then
                                    'arrow points down
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) - extralength, PointLocations(1, 0) - extrathickness)
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) + extralength, PointLocations(1, 0) - extrathickness)
                                Else
                                    'arrow points up
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) - extralength, PointLocations(1, 0) + extrathickness)
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) + extralength, PointLocations(1, 0) + extrathickness)
                                End If
                            ElseIf PointLocations(1, 0) = PointLocations(1, 1) Then
                                If PointLocations(0, 0) > PointLocations(0, 1) Then
                                    'arrow points right
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) - extrathickness, PointLocations(1, 0) - extralength)
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) - extrathickness, PointLocations(1, 0) + extralength)
                                Else
                                    'arrow points left
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) + extrathickness, PointLocations(1, 0) - extralength)
                                    e.DrawLine(newpen, PointLocations(0, 0), PointLocations(1, 0), PointLocations(0, 0) + extrathickness, PointLocations(1, 0) + extralength)
                                End If
                            End If
                        End If
                    End If

                    ' Puts back the * removed earlier, so the stored label keeps its marker for
                    ' the next draw.
                    If TempSquare = True Then
                        TextStr = "*" & TextStr
                    End If
                    ' Leaving here stops execution from running on into L32, which would add a
                    ' second *.
                    Exit Sub
' Target of On Error and of the hidden-connector checks; all it does is restore the marker.
L32:
                    If TempSquare = True Then
                        TextStr = "*" & TextStr
                    End If
                    End If

                End If

            End Sub


        End Class

    End Class

End Class
End Namespace
