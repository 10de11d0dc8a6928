' Draws one heat-model box onto a GDI+ Graphics surface and records its corner coordinates in
' PointLocations. Ordinary boxes first grow Width and Height to fit two centred text lines, then
' get a background fill, a border and their text. Depending on the DrawUnconnecteds bits and the
' ShowLin/ShowRad switches, they also get corner arrows labelled with imbalance values. Boxes
' flagged IsInsulation instead get a dashed grey frame with four italic corner readouts. While
' Moving or Resizing, only an outline is drawn at MovingLeft/MovingTop, and corners are recorded
' only when the box is stationary. Any runtime error jumps to a handler that shows a message box.
Option Explicit On

Imports OpenTDv63

Namespace TARP
Partial Public Class GraphicalHMObjects


    ' *****************************************************************************
    '   HMBoxCollection Class
    ' *****************************************************************************
    Partial Public Class HMBoxCollection
        Inherits CollectionBase

        ' *****************************************************************************
        '   HMBox Class
        ' *****************************************************************************
        Partial Public Class HMBox

            ''' <summary>
            ''' DrawUnconnecteds is read as bit flags through And masks, so only bits 1 and 2 matter
            ''' and other bits are ignored. Calling this method can permanently enlarge Width and
            ''' Height and rewrite Right and Bottom, so it acts as layout as well as painting.
            ''' </summary>
            Public Sub DrawBox(ByVal e As Drawing.Graphics, Optional ByVal DrawUnconnecteds As Byte = 0)
                ' Draw HMBox object in Heat Model
                ' DrawUnconnected:      If +1, draw unconnected lin sign
                '                       If +2, draw unconnected rad sign
                '                       If +3, draw Lin and Rad sign
                ' 2011.05.14

                Dim BorderPen As New Pen(Color.Black, 1)
                ' These initial objects are replaced on every path before use; the pen and brush
                ' variables are reassigned many times below for different elements.
                Dim BackBrush As New SolidBrush(Color.White)
                ' From here on, any exception stops drawing at the failing call and jumps to
                ' DrawBoxError. Whatever was painted already, and any size changes already stored,
                ' stay in place.
                On Error GoTo DrawBoxError
                ' Visible and TempVisible are checked only for ordinary boxes, so an insulation
                ' box is drawn regardless of either flag.
                If Not IsInsulation Then
                    If Not Visible Then Exit Sub
                    If Not TempVisible Then Exit Sub
                    BorderPen = New Pen(Color.Black, 1)
                    BackBrush = New SolidBrush(Color.White)
                    BorderPen.DashStyle = Drawing2D.DashStyle.Solid
                    '****TopWidth, BottomWidth, Width, Height, Left, Right
                    Dim middle As Single
                    ' The wider of the two text lines sets the minimum width, with a 10% margin.
                    ' Example: TextTop 80 wide and TextBot 50 wide give Width at least 88 and
                    ' middle = Left + 88.
                    If e.MeasureString(TextTop, TextFont).Width > e.MeasureString(TextBot, TextFont).Width Then
                        ' Width is only ever increased here, never reduced, so a user-enlarged box
                        ' keeps its size.
                        If Width < e.MeasureString(TextTop, TextFont).Width * 1.1 Then Width = e.MeasureString(TextTop, TextFont).Width * 1.1
                        middle = Left + e.MeasureString(TextTop, TextFont).Width * 1.1
                    Else
                        If Width < e.MeasureString(TextBot, TextFont).Width * 1.1 Then Width = e.MeasureString(TextBot, TextFont).Width * 1.1
                        middle = Left + e.MeasureString(TextBot, TextFont).Width * 1.1
                    End If
                    ' textBottom is the lowest point the two text lines reach. Example: line
                    ' heights of 15 and 15 give Top + 16.5 + 16.5 = Top + 33.
                    Dim textBottom As Single = Top + e.MeasureString(TextTop, TextFont).Height * 1.1 +
                        e.MeasureString(TextBot, TextFont).Height * 1.1
                    ' Height grows to the combined text height plus 10% when too small; like
                    ' Width, it never shrinks.
                    If Height < (e.MeasureString(TextTop, TextFont).Height + e.MeasureString(TextBot, TextFont).Height) * 1.1 Then
                        Height = (e.MeasureString(TextTop, TextFont).Height + e.MeasureString(TextBot, TextFont).Height) * 1.1
                    End If
                    ' Right and Bottom are rebuilt from the possibly enlarged Width and Height.
                    ' The two checks that follow can only push them further outward to cover the
                    ' text extents.
                    Bottom = Top + Height
                    Right = Left + Width
                    If middle > Right Then Right = middle
                    If textBottom > Bottom Then Bottom = textBottom

                    ' The fill is skipped during a drag or resize, so only the outline follows the
                    ' pointer. A BackgroundColor name not listed below leaves the brush white from
                    ' the earlier reset.
                    If Not Moving And Not Resizing Then
                        Select Case BackgroundColor
                            Case "White"
                                BackBrush = New SolidBrush(Color.White)
                            Case "DarkRed"
                                BackBrush = New SolidBrush(Color.DarkRed)
                            Case "Red"
                                BackBrush = New SolidBrush(Color.Red)
                            Case "Orange"
                                BackBrush = New SolidBrush(Color.Orange)
                            Case "Yellow"
                                BackBrush = New SolidBrush(Color.Yellow)
                            Case "GreenYellow"
                                BackBrush = New SolidBrush(Color.GreenYellow)
                            Case "Green"
                                BackBrush = New SolidBrush(Color.Green)
                            Case "Cyan"
                                BackBrush = New SolidBrush(Color.Cyan)
                            Case "Blue"
                                BackBrush = New SolidBrush(Color.Blue)
                            Case "BlueViolet"
                                BackBrush = New SolidBrush(Color.BlueViolet)
                            Case "Violet"
                                BackBrush = New SolidBrush(Color.Violet)
                            Case "Purple"
                                BackBrush = New SolidBrush(Color.Purple)
                            Case "Black"
                                BackBrush = New SolidBrush(Color.Black)
                        End Select
                        ' The fill uses Width and Height, not Right - Left, so it covers exactly
                        ' the rectangle whose corners are stored below.
                        e.FillRectangle(BackBrush, Left, Top, Width, Height)
                    End If
                    ' A selected box gets a 3-pixel border, which also applies to its drag or
                    ' resize outline.
                    If IsSelected = True Then
                        BorderPen = New Pen(Color.Black, 3)
                    End If

                    ' PointLocations row 0 holds x and row 1 holds y, with columns 0 to 3 being
                    ' top-left, top-right, bottom-right and bottom-left. The corners are refreshed
                    ' only when the box is stationary, so during a drag they keep the last
                    ' committed position.
                    If Not Moving And Not Resizing Then
                        e.DrawRectangle(BorderPen, Left, Top, Width, Height)
                        PointLocations(0, 0) = Left
                        PointLocations(1, 0) = Top
                        PointLocations(0, 1) = Right
                        PointLocations(1, 1) = Top
                        PointLocations(0, 2) = Right
                        PointLocations(1, 2) = Bottom
                        PointLocations(0, 3) = Left
                        PointLocations(1, 3) = Bottom
                    ElseIf Moving Then
                        ' MovingTop and MovingLeft both being zero is taken to mean the drag has
                        ' not started, so they are seeded from the current position. A drag
                        ' position of exactly (0,0) is treated the same way.
                        If MovingTop = 0 And MovingLeft = 0 Then
                            MovingTop = Top
                            MovingLeft = Left
                        End If
                        ' The drag outline is drawn at the moving position with the unchanged
                        ' Width and Height; Left and Top themselves are not touched here.
                        e.DrawRectangle(BorderPen, MovingLeft, MovingTop, Width, Height)
                    ElseIf Resizing Then
                        If MovingTop = 0 And MovingLeft = 0 Then
                            MovingTop = Top
                            MovingLeft = Left
                        End If
                        ' The resize preview anchors at the moving position but takes its size
                        ' from ResizingWidth and ResizingHeight instead of Width and Height.
                        e.DrawRectangle(BorderPen, MovingLeft, MovingTop, ResizingWidth, ResizingHeight)
                    End If

                    ' Text is drawn when the box is stationary and also while resizing, but not
                    ' while moving. If TextColor matches no case, the brush keeps its previous
                    ' colour: the background colour when the box was filled, or white while
                    ' resizing.
                    If Not Moving Then
                        Select Case TextColor
                            Case "White"
                                BackBrush = New SolidBrush(Color.White)
                            Case "DarkRed"
                                BackBrush = New SolidBrush(Color.DarkRed)
                            Case "Red"
                                BackBrush = New SolidBrush(Color.Red)
                            Case "Orange"
                                BackBrush = New SolidBrush(Color.Orange)
                            Case "Yellow"
                                BackBrush = New SolidBrush(Color.Yellow)
                            Case "GreenYellow"
                                BackBrush = New SolidBrush(Color.GreenYellow)
                            Case "Green"
                                BackBrush = New SolidBrush(Color.Green)
                            Case "Cyan"
                                BackBrush = New SolidBrush(Color.Cyan)
                            Case "Blue"
                                BackBrush = New SolidBrush(Color.Blue)
                            Case "BlueViolet"
                                BackBrush = New SolidBrush(Color.BlueViolet)
                            Case "Violet"
                                BackBrush = New SolidBrush(Color.Violet)
                            Case "Purple"
                                BackBrush = New SolidBrush(Color.Purple)
                            Case "Black"
                                BackBrush = New SolidBrush(Color.Black)
                        End Select
                        ' The top line is centred horizontally between Left and Right. Example:
                        ' Right - Left = 88 and a text width of 80 give x = Left + 4, with y at
                        ' Top.
                        e.DrawString(TextTop, TextFont, BackBrush, Left +
                            ((Right - Left) - e.MeasureString(TextTop, TextFont).Width) / 2, Top)
                        ' A bottom line containing "(" is split at the first parenthesis. For
                        ' example, "Node (x)" becomes "Node " in the normal font and "(x)" in bold
                        ' italic.
                        If TextBot.IndexOf("(") <> -1 Then
                            Dim ltextbot As String = TextBot.Substring(0, TextBot.IndexOf("("))
                            Dim rtextbot As String = TextBot.Substring(TextBot.IndexOf("("))
                            Dim boldit As New Drawing.Font(TextFont, System.Drawing.FontStyle.Bold Or _
                                System.Drawing.FontStyle.Italic)
                            ' Both halves use the start x computed for the whole TextBot in the
                            ' normal font. The bold italic half is placed right after the measured
                            ' width of the left half, so the pair can run wider than the centred
                            ' extent. The second line sits 1.1 top-line heights below Top.
                            e.DrawString(ltextbot, TextFont, BackBrush, Left + ((Right - Left) - e.MeasureString(TextBot, TextFont).Width) / 2, Top + e.MeasureString(TextTop, TextFont).Height * 1.1)
                            e.DrawString(rtextbot, boldit, BackBrush, Left + ((Right - Left) - e.MeasureString(TextBot, TextFont).Width) / 2 + e.MeasureString(ltextbot, TextFont).Width, Top + e.MeasureString(TextTop, TextFont).Height * 1.1)
                            ' The bold italic font is created for each draw and disposed here.
                            ' TextFont itself is not disposed in this method.
                            boldit.Dispose()
                        Else
                            e.DrawString(TextBot, TextFont, BackBrush, Left + ((Right - Left) - e.MeasureString(TextBot, TextFont).Width) / 2, Top + e.MeasureString(TextTop, TextFont).Height * 1.1)
                        End If
                    End If

                    '*** TL -- TR BL BR
                    If Not Moving And Not Resizing Then
                        ' The pen and brush are reset to thin solid black so that the selection
                        ' thickness and text colour do not carry over into the corner markers.
                        BorderPen = New Pen(Color.Black, 1)
                        BorderPen.DashStyle = Drawing2D.DashStyle.Solid
                        BackBrush = New SolidBrush(Color.Black)
                        ' Without insulation, the markers sit at the box's own corners: Px/Py are
                        ' the top-left corner and pw/ph the size.
                        If Not HasInsulation Then
                            Dim Px As Single = Left
                            Dim Py As Single = Top
                            Dim pw As Single = Width
                            Dim ph As Single = Height
                            ' Values are compared as strings formatted with DecimalFormat, so
                            ' anything that rounds to zero counts as zero. For example, with a
                            ' one-decimal format, 0.04 formats the same as 0.0 and no marker is
                            ' drawn.
                            If (DrawUnconnecteds And 1) = 1 And ShowLinUnconnected Then
                                If Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    If LinHeatInImbalance <> 0 Or 1 Then
                                        ' Top-left inbound marker: a diagonal runs from 10 px
                                        ' up-left into the corner, two 3-px ticks make an
                                        ' arrowhead at the corner, and a 12-px horizontal tail
                                        ' runs along the top. The value is written just right of
                                        ' the corner and directly above the box edge.
                                        e.DrawLine(BorderPen, Px - 10, Py - 10, Px, Py)
                                        e.DrawLine(BorderPen, Px, Py, Px, Py - 3)
                                        e.DrawLine(BorderPen, Px, Py, Px - 3, Py)
                                        e.DrawLine(BorderPen, Px - 10, Py - 10, Px + 2, Py - 10)
                                        e.DrawString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + 1, Py - 1 - e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Height)
                                    End If
                                End If

                                ' Top-right outbound marker: a diagonal leaves the corner
                                ' up-right, turns back along a horizontal line, and ends in an
                                ' arrowhead at pw - 2. The label is right-aligned to end at Px +
                                ' pw - 1 and lifted by one TextTop line height.
                                If Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py, Px + pw + 10, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py - 10, Px + pw - 2, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 + 3)
                                    e.DrawString(Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + pw - 1 - e.MeasureString(Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                End If
                            End If

                            ' Bit 2 controls the radiation markers. The Rad and Rdk imbalances are
                            ' summed, so these markers show only the combined value.
                            If (DrawUnconnecteds And 2) = 2 And ShowRadUnconnected Then
                                If Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    ' Bottom-left inbound marker, mirroring the top-left one below
                                    ' the box. Its label is vertically centred on the tail line
                                    ' using the height of the sample text "0.0".
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px, Py + ph)
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px + 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px, Py + ph + 3)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px - 3, Py + ph)
                                    e.DrawString(Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + 1, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                End If

                                ' Bottom-right outbound marker, mirroring the top-right one. Its
                                ' label is right-aligned and centred on the tail using half the
                                ' TextTop height.
                                If Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py + ph, Px + pw + 10, Py + ph + 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py + ph + 10, Px + pw - 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 + 3)
                                    e.DrawString(Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + pw - 1 - e.MeasureString(Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width, Py + ph + 10 - e.MeasureString(TextTop, TextFont).Height / 2)
                                End If
                            End If

                        Else 'With Insulation
                            ' With insulation, the markers are placed on a larger frame around the
                            ' box, offset by half the combined text height times 1.1. Example:
                            ' line heights 15 + 15 give an offset of 16.5, so Px = Left - 16.5, pw
                            ' = Width + Height and ph = 2 × Height.
                            Dim Px As Single
                            Dim Py As Single
                            Dim pw As Single
                            Dim ph As Single
                            Px = Left - CSng((e.MeasureString(TextTop, TextFont).Height + e.MeasureString(TextBot, TextFont).Height) * 1.1) / 2
                            Py = Top - CSng((e.MeasureString(TextTop, TextFont).Height + e.MeasureString(TextBot, TextFont).Height) * 1.1) / 2
                            ph = Height * 2
                            pw = Width + Height
                            ' Insulation values are appended after a "/" in dark slate grey
                            ' italics, so each marker reads "box/insulation".
                            Dim IT As New Drawing.Font(TextFont, System.Drawing.FontStyle.Italic)
                            Dim ITBB As New SolidBrush(System.Drawing.Color.DarkSlateGray)
                            If (DrawUnconnecteds And 1) = 1 And ShowLinUnconnected Then
                                ' Each corner has three drawn cases: both values nonzero gives
                                ' "a/b", only the box value gives "a/ -", and only the insulation
                                ' value gives "-/b". When both round to zero, the branch chain
                                ' draws nothing.
                                If Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsLinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px - 10, Py - 10, Px, Py)
                                    e.DrawLine(BorderPen, Px, Py, Px, Py - 3)
                                    e.DrawLine(BorderPen, Px, Py, Px - 3, Py)
                                    e.DrawLine(BorderPen, Px - 10, Py - 10, Px + 2, Py - 10)
                                    e.DrawString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + 1, Py - 1 - e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Height)
                                    ' The insulation part starts 3 px before the right end of the
                                    ' box value, measured in the normal font, so the two parts sit
                                    ' tight together.
                                    e.DrawString("/" & Format(InsLinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px - 3 + e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width, Py - 1 - e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Height)
                                ElseIf Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsLinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px - 10, Py - 10, Px, Py)
                                    e.DrawLine(BorderPen, Px, Py, Px, Py - 3)
                                    e.DrawLine(BorderPen, Px, Py, Px - 3, Py)
                                    e.DrawLine(BorderPen, Px - 10, Py - 10, Px + 2, Py - 10)
                                    e.DrawString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + 1, Py - 1 - e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Height)
                                    e.DrawString("/ -", IT, ITBB, Px - 3 + e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width, Py - 1 - e.MeasureString(Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Height)
                                ElseIf Format(LinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsLinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px - 10, Py - 10, Px, Py)
                                    e.DrawLine(BorderPen, Px, Py, Px, Py - 3)
                                    e.DrawLine(BorderPen, Px, Py, Px - 3, Py)
                                    e.DrawLine(BorderPen, Px - 10, Py - 10, Px + 2, Py - 10)
                                    ' The "-" placeholder starts at Px - 1, 2 px left of where a
                                    ' numeric value would start.
                                    e.DrawString("-", TextFont, BackBrush, Px - 1, Py - 1 - e.MeasureString("-", TextFont).Height)
                                    e.DrawString("/" & Format(InsLinHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px - 3 + e.MeasureString("-", TextFont).Width, Py - 1 - e.MeasureString("-", IT).Height)
                                End If
                                If Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py, Px + pw + 10, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py - 10, Px + pw - 2, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 + 3)
                                    ' On the right side, the pair is right-aligned as a unit. The
                                    ' insulation part ends at Px + pw - 1, and the box value is
                                    ' pushed left by the widths of both strings.
                                    e.DrawString(Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + pw - 1 - e.MeasureString(Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width - e.MeasureString("/" & Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                    e.DrawString("/" & Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px + pw - 1 - e.MeasureString("/" & Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                ElseIf Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py, Px + pw + 10, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py - 10, Px + pw - 2, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 + 3)
                                    e.DrawString(Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + pw - 1 - e.MeasureString(Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width - e.MeasureString("/ -", IT).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                    e.DrawString("/ -", IT, ITBB, Px + pw - 1 - e.MeasureString("/ -", IT).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                ElseIf Format(LinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py, Px + pw + 10, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py - 10, Px + pw - 2, Py - 10)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py - 10, Px + pw - 2 + 3, Py - 10 + 3)
                                    e.DrawString("-", TextFont, BackBrush, Px + pw - 1 - e.MeasureString("-", TextFont).Width - e.MeasureString("/" & Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                    e.DrawString("/" & Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px + pw - 1 - e.MeasureString("/" & Format(InsLinHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py - 1 - e.MeasureString(TextTop, TextFont).Height)
                                End If
                            End If

                            ' The radiation markers follow the same three-case pattern, using Rad
                            ' + Rdk for the box and InsRad + InsRdk for the insulation.
                            If (DrawUnconnecteds And 2) = 2 And ShowRadUnconnected Then
                                If Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsRadHeatInImbalance + InsRdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px, Py + ph)
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px + 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px, Py + ph + 3)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px - 3, Py + ph)
                                    e.DrawString(Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + 1, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                    e.DrawString("/" & Format(InsRadHeatInImbalance + InsRdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px - 3 + e.MeasureString(Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                ElseIf Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsRadHeatInImbalance + InsRdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px, Py + ph)
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px + 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px, Py + ph + 3)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px - 3, Py + ph)
                                    e.DrawString(Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + 1, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                    e.DrawString("/ -", IT, ITBB, Px - 3 + e.MeasureString(Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                ElseIf Format(RadHeatInImbalance + RdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsRadHeatInImbalance + InsRdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px, Py + ph)
                                    e.DrawLine(BorderPen, Px - 10, Py + ph + 10, Px + 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px, Py + ph + 3)
                                    e.DrawLine(BorderPen, Px, Py + ph, Px - 3, Py + ph)
                                    ' This placeholder is " -" with a leading space, and the "/"
                                    ' text is placed after that wider string.
                                    e.DrawString(" -", TextFont, BackBrush, Px + 1, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                    e.DrawString("/" & Format(InsRadHeatInImbalance + InsRdkHeatInImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px - 3 + e.MeasureString(" -", TextFont).Width, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                End If

                                If Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py + ph, Px + pw + 10, Py + ph + 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py + ph + 10, Px + pw - 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 + 3)
                                    ' The box value here is centred using half the TextTop height,
                                    ' while the insulation part uses half the "0.0" height. The
                                    ' two align only when those heights match.
                                    e.DrawString(Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + pw - 1 - e.MeasureString(Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width - e.MeasureString("/" & Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py + ph + 10 - e.MeasureString(TextTop, TextFont).Height / 2)
                                    e.DrawString("/" & Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px + pw - 1 - e.MeasureString("/" & Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                ElseIf Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py + ph, Px + pw + 10, Py + ph + 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py + ph + 10, Px + pw - 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 + 3)
                                    e.DrawString(Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont, BackBrush, Px + pw - 1 - e.MeasureString(Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), TextFont).Width - e.MeasureString("/ -", IT).Width, Py + ph + 10 - e.MeasureString(TextTop, TextFont).Height / 2)
                                    e.DrawString("/ -", IT, ITBB, Px + pw - 1 - e.MeasureString("/ -", IT).Width, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                ElseIf Format(RadHeatOutImbalance + RdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) = Format(0.0, tarpSession.tarpPreference.DecimalFormat) AndAlso Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat) <> Format(0.0, tarpSession.tarpPreference.DecimalFormat) Then
                                    e.DrawLine(BorderPen, Px + pw, Py + ph, Px + pw + 10, Py + ph + 10)
                                    e.DrawLine(BorderPen, Px + pw + 10, Py + ph + 10, Px + pw - 2, Py + 10 + ph)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 - 3)
                                    e.DrawLine(BorderPen, Px + pw - 2, Py + ph + 10, Px + pw - 2 + 3, Py + ph + 10 + 3)
                                    e.DrawString("-", TextFont, BackBrush, Px + pw - 1 - e.MeasureString("-", TextFont).Width - e.MeasureString("/" & Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py + ph + 10 - e.MeasureString(TextTop, TextFont).Height / 2)
                                    e.DrawString("/" & Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT, ITBB, Px + pw - 1 - e.MeasureString("/" & Format(InsRadHeatOutImbalance + InsRdkHeatOutImbalance, tarpSession.tarpPreference.DecimalFormat), IT).Width, Py + ph + 10 - e.MeasureString("0.0", TextFont).Height / 2)
                                End If


                            End If
                            ' The italic font and grey brush are created inside this branch and
                            ' released here after all four corners are done.
                            IT.Dispose()
                            ITBB.Dispose()
                        End If
                    End If

                Else

                    ' An insulation box is drawn as a 2-px dark grey dashed frame, with a 3-on,
                    ' 3-off dash pattern. No text-based sizing is applied, so Width and Height are
                    ' used as set.
                    BorderPen = New Pen(Color.DarkGray, 2)
                    BackBrush = New SolidBrush(Color.White)
                    Dim dashValues1() As Single = {3, 3}

                    BorderPen.DashStyle = Drawing2D.DashStyle.Custom
                    BorderPen.DashPattern = dashValues1
                    Bottom = Top + Height
                    Right = Left + Width

                    '*** TL -- TR BL BR
                    If Not Moving And Not Resizing Then
                        ' The corners are recorded in the same TL, TR, BR, BL column order as for
                        ' ordinary boxes, so hit-testing code can treat both kinds alike.
                        e.DrawRectangle(BorderPen, Left, Top, Width, Height)
                        PointLocations(0, 0) = Left
                        PointLocations(1, 0) = Top
                        PointLocations(0, 1) = Right
                        PointLocations(1, 1) = Top
                        PointLocations(0, 2) = Right
                        PointLocations(1, 2) = Bottom
                        PointLocations(0, 3) = Left
                        PointLocations(1, 3) = Bottom

                    ElseIf Moving Then
                        If MovingTop = 0 And MovingLeft = 0 Then
                            MovingTop = Top
                            MovingLeft = Left
                        End If
                        ' The drag and resize outlines follow the same seeding rule as ordinary
                        ' boxes, but always use the dashed pen, since selection does not thicken
                        ' it here.
                        e.DrawRectangle(BorderPen, MovingLeft, MovingTop, Width, Height)
                    ElseIf Resizing Then
                        If MovingTop = 0 And MovingLeft = 0 Then
                            MovingTop = Top
                            MovingLeft = Left
                        End If
                        e.DrawRectangle(BorderPen, MovingLeft, MovingTop, ResizingWidth, ResizingHeight)
                    End If

                    If Not Moving Then
                        Select Case TextColor
                            Case "White"
                                BackBrush = New SolidBrush(Color.White)
                            Case "DarkRed"
                                BackBrush = New SolidBrush(Color.DarkRed)
                            Case "Red"
                                BackBrush = New SolidBrush(Color.Red)
                            Case "Orange"
                                BackBrush = New SolidBrush(Color.Orange)
                            Case "Yellow"
                                BackBrush = New SolidBrush(Color.Yellow)
                            Case "GreenYellow"
                                BackBrush = New SolidBrush(Color.GreenYellow)
                            Case "Green"
                                BackBrush = New SolidBrush(Color.Green)
                            Case "Cyan"
                                BackBrush = New SolidBrush(Color.Cyan)
                            Case "Blue"
                                BackBrush = New SolidBrush(Color.Blue)
                            Case "BlueViolet"
                                BackBrush = New SolidBrush(Color.BlueViolet)
                            Case "Violet"
                                BackBrush = New SolidBrush(Color.Violet)
                            Case "Purple"
                                BackBrush = New SolidBrush(Color.Purple)
                            Case "Black"
                                BackBrush = New SolidBrush(Color.Black)
                        End Select
                    End If

                    ' Each corner readout is measured in the normal TextFont but drawn in italics.
                    ' A thin L-shaped bracket separates it from the interior: a horizontal rule
                    ' across the text width and a vertical rule at w + 2.
                    Dim IT As New Drawing.Font(TextFont, System.Drawing.FontStyle.Italic)
                    BorderPen = New Pen(Color.DarkGray, 1)
                    BackBrush = New SolidBrush(Color.DarkSlateGray)
                    ' Top-left corner: an "Ins" tag with a rule beneath it.
                    Dim txt As String = "Ins"
                    Dim w As Single = e.MeasureString(txt, TextFont).Width
                    Dim h As Single = e.MeasureString(txt, TextFont).Height
                    e.DrawLine(BorderPen, Left, Top + h, Left + w, Top + h)
                    e.DrawLine(BorderPen, Left + w + 2, Top + h, Left + w + 2, Top)
                    e.DrawString(txt, IT, BackBrush, Left + 1, Top + 1)

                    BorderPen = New Pen(Color.DarkGray, 1)
                    BackBrush = New SolidBrush(Color.DarkSlateGray)
                    ' Bottom-left corner: Temperature, formatted with DecimalFormat, with its rule
                    ' placed one text height above Bottom.
                    txt = Format(Temperature, tarpSession.tarpPreference.DecimalFormat)
                    w = e.MeasureString(txt, TextFont).Width
                    h = e.MeasureString(txt, TextFont).Height
                    e.DrawLine(BorderPen, Left, Bottom - h, Left + w, Bottom - h)
                    e.DrawLine(BorderPen, Left + w + 2, Bottom - h, Left + w + 2, Bottom)
                    e.DrawString(txt, IT, BackBrush, Left + 1, Bottom - h + 1)

                    BorderPen = New Pen(Color.DarkGray, 1)
                    BackBrush = New SolidBrush(Color.DarkSlateGray)
                    ' Bottom-right corner: HeatApplied, right-aligned so the text starts at Right
                    ' - w - 2.
                    txt = Format(HeatApplied, tarpSession.tarpPreference.DecimalFormat)
                    w = e.MeasureString(txt, TextFont).Width
                    h = e.MeasureString(txt, TextFont).Height
                    e.DrawLine(BorderPen, Right - w - 2, Bottom - h, Right, Bottom - h)
                    e.DrawLine(BorderPen, Right - w - 2, Bottom - h, Right - w - 2, Bottom)
                    e.DrawString(txt, IT, BackBrush, Right - w - 2, Bottom - h + 1)

                    BorderPen = New Pen(Color.DarkGray, 1)
                    BackBrush = New SolidBrush(Color.DarkSlateGray)
                    ' Top-right corner: HeatThruInsulation, right-aligned like HeatApplied but
                    ' hanging from Top.
                    txt = Format(HeatThruInsulation, tarpSession.tarpPreference.DecimalFormat)
                    w = e.MeasureString(txt, TextFont).Width
                    h = e.MeasureString(txt, TextFont).Height
                    e.DrawLine(BorderPen, Right - w - 2, Top + h, Right, Top + h)
                    e.DrawLine(BorderPen, Right - w - 2, Top + h, Right - w - 2, Top)
                    e.DrawString(txt, IT, BackBrush, Right - w - 2, Top + 1)
                    IT.Dispose()

                    ' This early exit keeps a normal insulation draw from falling through into the
                    ' error handler.
                    Exit Sub
                End If
                ' The ordinary-box path also leaves here, so the handler runs only when an error
                ' is raised.
                Exit Sub
DrawBoxError:
                ' The error is reported only through a message box and is not rethrown. The caller
                ' gets no signal, and any partial drawing or size changes remain.
                MsgBox("Error in DrawBox method")
            End Sub

        End Class
    End Class

End Class
End Namespace
