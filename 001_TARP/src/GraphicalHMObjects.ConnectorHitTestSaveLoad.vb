' A connector here decides whether a mouse point falls on its label or on one of its line
' segments, writes and reads its fields to and from a binary stream, and builds a field-by-field
' copy. HitTest walks the path in PointLocations to place the label at the length fraction
' TextLocation. It tests the label box first, then tests each segment, using SegmentDistance for
' sloped ones. SaveConnector and LoadConnector must stay in step, because the order of writes is
' the order of reads. A point count of -1 marks an automatically drawn path, and Weight is only
' read back when Version is above 1.
Option Strict Off
Option Explicit On

Imports TARP.DXFGraphicClasses
Imports Microsoft.VisualBasic.Compatibility

Namespace TARP
Partial Public Class GraphicalHMObjects
    Partial Public Class HMConnectorCollection
        Inherits CollectionBase

        'define the connector object
        Partial Public Class Connector

            'hit test for selection including text string
            Public Function HitTest(ByVal x As Single, ByVal y As Single) As Byte
                ' Txtlen holds the whole path length, MyY and MyEndY hold the length fractions at
                ' a segment's start and end, and MyX and MyEndX end up as the label centre's x and
                ' y, so MyEndX is a y coordinate.
                Dim Txtlen As Single
                Dim CumLen As Single
                Dim MyY As Single
                Dim MyX As Single
                ' The click tolerance is 5 drawing units on each side of a segment.
                Dim Tol As Single = 5
                Dim MyEndY As Single
                Dim MyEndX As Single
                Dim HadLeadingStar As Boolean

                'check for leading "*" in TextStr, this is conductance multiplier indicator
                If TextStr.Substring(0, 1) = "*" Then
                    HadLeadingStar = True
                    TextStr = TextStr.Substring(1)
                Else
                    HadLeadingStar = False
                End If

                'get the location in pointlocations of the text
                HitTest = 0
                'check the points in the connector object...not the text position
                If IsNothing(PointLocations) Then
                    If HadLeadingStar = True Then TextStr = "*" & TextStr
                Else
                    If Visible = False Then
                        If HadLeadingStar = True Then TextStr = "*" & TextStr
                        Exit Function
                    End If
                    ' TextStr must parse as a number; a value of zero makes the whole connector
                    ' unclickable, so the result stays 0.
                    If CSng(TextStr) = 0.0# Then
                        If HadLeadingStar = True Then TextStr = "*" & TextStr
                        Exit Function
                    End If
                    Dim MyStrDistance As SizeF
                    Dim MyStrBitmap As Bitmap
                    Dim MyStrG As Graphics
                    'OK, good to get text string width, but only have start and end...
                    'to get values between requires that we find the line segment containing TextLocation (0-1)
                    'then interpolate for X - and maybe Y locations...assume linear for now
                    For I As Byte = 1 To PointLocations.GetUpperBound(1)
                        Txtlen = Txtlen + Math.Sqrt((PointLocations(0, I) - PointLocations(0, I - 1)) ^ 2 + (PointLocations(1, I) - PointLocations(1, I - 1)) ^ 2)
                    Next I
                    CumLen = 0
                    For I As Byte = 1 To PointLocations.GetUpperBound(1)
                        ' With points (0,0), (30,0) and (30,40), Txtlen is 70, and a TextLocation
                        ' of 0.5 skips the first segment (end fraction 30/70, about 0.43). On the
                        ' second segment the local fraction is (0.5-0.43)/(1-0.43) = 0.125, so the
                        ' label centre is (30, 5). If no segment end passes TextLocation, the
                        ' centre stays at (0, 0).
                        MyY = CumLen / Txtlen
                        CumLen = CumLen + Math.Sqrt((PointLocations(0, I) - PointLocations(0, I - 1)) ^ 2 + (PointLocations(1, I) - PointLocations(1, I - 1)) ^ 2)
                        MyEndY = CumLen / Txtlen
                        If MyEndY > TextLocation Then
                            MyX = PointLocations(0, I - 1) + (PointLocations(0, I) - PointLocations(0, I - 1)) * (TextLocation - MyY) / (MyEndY - MyY)
                            MyEndX = PointLocations(1, I - 1) + (PointLocations(1, I) - PointLocations(1, I - 1)) * (TextLocation - MyY) / (MyEndY - MyY)
                            Exit For
                        End If
                    Next
                    'now we know where the text is: at MyX, MyEndX
                    'create the bitmap string to test location - make the bitmap big enough.
                    MyStrBitmap = New Bitmap(100, 100)
                    MyStrG = Graphics.FromImage(MyStrBitmap)
                    MyStrDistance = MyStrG.MeasureString(Format(TextStr, "0"), TextFont)
                    MyStrG.Dispose()
                    MyStrBitmap.Dispose()
                    ' The label box is centred on (MyX, MyEndX); for example, text 20 wide and 10
                    ' tall at (30, 5) covers x 20 to 40 and y 0 to 10. A hit returns 255, which
                    ' keeps it apart from the 1-based segment numbers.
                    If x >= MyX - MyStrDistance.Width / 2.0# And x <= MyX + MyStrDistance.Width / 2.0# And y >= MyEndX - MyStrDistance.Height / 2.0# And y <= MyEndX + MyStrDistance.Height / 2.0# Then
                        'did hit text
                        HitTest = 255
                        If HadLeadingStar = True Then TextStr = "*" & TextStr
                    Else
                        'not in text
                        'test to see if clicked in line segments

                        For I As Byte = 0 To PointLocations.GetUpperBound(1) - 1
                            ' Vertical and horizontal segments are boxed with Tol on each side; a
                            ' sloped segment hits within Tol of the line between its two points.
                            If PointLocations(0, I) = PointLocations(0, I + 1) Then
                                'vertical line
                                Dim xMinV As Single = PointLocations(0, I) - Tol
                                Dim xMaxV As Single = PointLocations(0, I) + Tol
                                Dim yMinV As Single
                                Dim yMaxV As Single
                                If PointLocations(1, I) > PointLocations(1, I + 1) Then
                                    yMaxV = PointLocations(1, I) + Tol
                                    yMinV = PointLocations(1, I + 1) - Tol
                                Else
                                    yMinV = PointLocations(1, I) - Tol
                                    yMaxV = PointLocations(1, I + 1) + Tol
                                End If


                                If x >= xMinV AndAlso x <= xMaxV AndAlso y >= yMinV AndAlso _
                                    y <= yMaxV Then
                                    'did click within connector
                                    HitTest = I + 1

                                    If HadLeadingStar = True Then TextStr = "*" & TextStr
                                    Exit Function
                                End If
                            Else
                                ' horiz or sloped line
                                Dim yMinV As Single = PointLocations(1, I) - Tol
                                ' For a horizontal line these bounds form a box around the
                                ' segment, while a sloped line ignores them and uses
                                ' SegmentDistance.
                                Dim yMaxV As Single = PointLocations(1, I) + Tol
                                Dim xMinV As Single
                                Dim xMaxV As Single
                                If PointLocations(0, I) > PointLocations(0, I + 1) Then
                                    xMinV = PointLocations(0, I + 1) - Tol
                                    xMaxV = PointLocations(0, I) + Tol
                                Else
                                    xMaxV = PointLocations(0, I + 1) + Tol
                                    xMinV = PointLocations(0, I) - Tol
                                End If

                                ' A horizontal segment uses the box test, and a sloped one hits
                                ' when the perpendicular distance to the segment is at most Tol.
                                If (PointLocations(1, I) = PointLocations(1, I + 1) AndAlso x >= xMinV AndAlso x <= xMaxV AndAlso _
                                y >= yMinV AndAlso y <= yMaxV) OrElse (PointLocations(1, I) <> PointLocations(1, I + 1) AndAlso _
                                SegmentDistance(x, y, PointLocations(0, I), PointLocations(1, I), PointLocations(0, I + 1), PointLocations(1, I + 1)) <= Tol) Then
                                    'did click within connector
                                    HitTest = I + 1

                                    If HadLeadingStar = True Then TextStr = "*" & TextStr
                                    Exit Function
                                End If

                            End If
                        Next

                        If HadLeadingStar = True Then TextStr = "*" & TextStr

                    End If
                End If
            End Function

            ''' <summary>
            ''' The point is projected onto the segment, the parameter t is clamped to 0..1, and the
            ''' distance to that nearest point is returned. For (0,10) against (0,0)-(10,10), t =
            ''' 100/200 = 0.5, the nearest point is (5,5) and the distance is about 7.07, so it
            ''' misses with Tol 5. A zero-length segment keeps t at 0 and measures to its start
            ''' point.
            ''' </summary>
            Private Function SegmentDistance(ByVal px As Single, ByVal py As Single, ByVal x1 As Single, ByVal y1 As Single, ByVal x2 As Single, ByVal y2 As Single) As Single
                Dim dx As Single = x2 - x1
                Dim dy As Single = y2 - y1
                Dim lenSq As Single = dx * dx + dy * dy
                Dim t As Single = 0.0F
                If lenSq > 0.0F Then t = ((px - x1) * dx + (py - y1) * dy) / lenSq
                t = Math.Max(0.0F, Math.Min(1.0F, t))
                Return CSng(Math.Sqrt((px - x1 - t * dx) ^ 2 + (py - y1 - t * dy) ^ 2))
            End Function

            ''' <summary>
            ''' When any check fails, nothing at all is written, so the stream gets no record for
            ''' this connector.
            ''' </summary>
            Public Sub SaveConnector(ByVal w As System.IO.BinaryWriter)

                Dim I As Integer
                Dim DataOK As Boolean = True

                'test for reasonable values -- return if not defined
                If IsNothing(Name) Then DataOK = False
                If IsNothing(BoxStart) Then DataOK = False
                If IsNothing(BoxEnd) Then DataOK = False
                ' Missing points do not reject the record; they switch AutoDraw on, so the -1
                ' marker is written instead.
                If IsNothing(PointLocations) Then AutoDraw = True
                If IsNothing(TextLocation) Then DataOK = False
                If IsNothing(TextStr) Then DataOK = False
                If IsNothing(TextFont) Then DataOK = False
                If IsNothing(Color) Then DataOK = False
                If IsNothing(LineType) Then DataOK = False
                If IsNothing(Visible) Then DataOK = False


                If DataOK = False Then Exit Sub

                If Name.Trim = "" Then DataOK = False
                If BoxStart.Trim = "" Then DataOK = False
                If BoxEnd.Trim = "" Then DataOK = False
                ' A hand-drawn path needs at least two points, that is, an upper bound of 1 or
                ' more.
                If AutoDraw = False Then If PointLocations.GetUpperBound(1) < 1 Then DataOK = False
                If TextStr.Trim = "" Then DataOK = False
                If TextFont.Name.Trim = "" Then DataOK = False
                If Color.Trim = "" Then DataOK = False
                If LineType.Trim = "" Then DataOK = False

                If DataOK = False Then Exit Sub

                w.Write(Name)
                w.Write(BoxStart)
                w.Write(BoxEnd)
                ' An AutoDraw connector that still has points is written with them, and
                ' LoadConnector then reads it back with AutoDraw set to False.
                If IsNothing(PointLocations) And AutoDraw = True Then
                    w.Write(-1)
                Else
                    w.Write(PointLocations.GetUpperBound(1) + 1)
                    For I = 0 To PointLocations.GetUpperBound(1)
                        w.Write(PointLocations(0, I))
                        w.Write(PointLocations(1, I))
                    Next I
                End If
                w.Write(CSng(TextLocation))

                w.Write(TextStr)
                w.Write(TextFont.Name)
                ' The font size is stored as an integer, so CInt rounds a fractional size.
                w.Write(CInt(TextFont.Size))
                w.Write(Color)

                w.Write(LineType)
                w.Write(Visible)
                ' Weight is always written, but LoadConnector reads it back only when Version is
                ' above 1.
                w.Write(Weight)

            End Sub

            ''' <summary>
            ''' The reads mirror SaveConnector field for field, and the stream must already be
            ''' positioned at the start of a connector record.
            ''' </summary>
            Public Function LoadConnector(ByVal w As System.IO.BinaryReader, Optional ByVal Version As Integer = 0)
                Dim I As Integer
                Dim NumPoints As Integer
                Dim FontStr As String
                Dim FontSize As Integer

                Name = w.ReadString
                BoxStart = w.ReadString
                BoxEnd = w.ReadString

                NumPoints = w.ReadInt32
                ' With the -1 marker, PointLocations is not touched here.
                If NumPoints = -1 Then
                    AutoDraw = True
                Else
                    ' The array is sized 2 by NumPoints, with x in row 0 and y in row 1.
                    ReDim PointLocations(1, NumPoints - 1)
                    For I = 0 To NumPoints - 1
                        PointLocations(0, I) = w.ReadSingle
                        PointLocations(1, I) = w.ReadSingle
                    Next I
                    AutoDraw = False
                End If
                TextLocation = w.ReadSingle

                TextStr = w.ReadString
                FontStr = w.ReadString
                FontSize = w.ReadInt32
                Color = w.ReadString

                LineType = w.ReadString
                Visible = w.ReadBoolean
                ' TempVisible is reset to the stored visibility on every load.
                TempVisible = Visible
                ' The font is rebuilt from just its name and integer size, so any other font
                ' settings are not restored.
                TextFont = New Font(FontStr, FontSize)

                ' Older streams carry no weight, so Weight keeps whatever value it already had.
                If Version > 1 Then
                    'Added weight parameter in ver 2.6
                    Weight = w.ReadInt32
                End If

            End Function

            ''' <summary>
            ''' The font is cloned and PointLocations is copied element by element, so the copy's
            ''' points can change without touching the original. Name is not among the copied
            ''' fields.
            ''' </summary>
            Public Function Clone() As Connector

                Clone = New Connector

                With Clone
                    .AutoDraw = AutoDraw
                    .BoxStart = BoxStart
                    .BoxEnd = BoxEnd

                    .StartLocation = StartLocation
                    .EndLocation = EndLocation
                    .TextLocation = TextLocation
                    .Visible = Visible
                    .TempVisible = TempVisible
                    .Color = Color
                    .LineType = LineType
                    .IsSelected = IsSelected
                    .Tag = Tag

                    .Moving = Moving
                    .OriginX = OriginX
                    .OriginY = OriginY
                    .MovingLeft = MovingLeft
                    .MovingTop = MovingTop
                    .MovingText = MovingText

                    .UpdatePoints = UpdatePoints

                    .TextFont = CType(TextFont.Clone(), Font)
                    .TextStr = TextStr

                    .TotHeatFlow = TotHeatFlow
                    .LinHeatFlow = LinHeatFlow
                    .RadHeatFlow = RadHeatFlow
                    .RdkHeatFlow = RdkHeatFlow

                    .LinConductance = LinConductance
                    .RadConductance = RadConductance
                    .RdkConductance = RdkConductance

                    If IsNothing(PointLocations) Then
                        .PointLocations = Nothing
                    Else
                        ' The new array gets the same bounds in both dimensions before the nested
                        ' copy loop fills it.
                        ReDim .PointLocations(PointLocations.GetUpperBound(0), PointLocations.GetUpperBound(1))
                        For I As Integer = 0 To .PointLocations.GetUpperBound(0)
                            For J As Integer = 0 To .PointLocations.GetUpperBound(1)
                                .PointLocations(I, J) = PointLocations(I, J)
                            Next J
                        Next I
                    End If

                    .Weight = Weight
                End With

            End Function

        End Class

    End Class
End Class

End Namespace
