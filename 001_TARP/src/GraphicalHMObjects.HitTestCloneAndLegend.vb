' Handles mouse picking, copying and the colour-scale legend for the graphical model objects, and
' lets the box collection add and remove boxes. GraphicalHMObjects.HitTest decides which box or
' connector a press lands on. It flags that object as moving, resizing or text-moving and records
' its name and kind in SelectedObject and SelectedType. Connectors are only tried when no box
' takes the press. HMLegend keeps band boundaries in Levels, which ApplyAutoScale fills and
' DrawLegend paints beside 12 coloured swatches; the drawn rectangle is remembered so the legend's
' own HitTest can open its dialog. SaveLegend and LoadLegend must stay in step field for field.
Imports System
Imports System.Collections
Imports System.ComponentModel
Imports Microsoft.Win32
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Xml.Serialization
Imports System.IO.Compression 'Requires adding referenece to Framework by right clicking on References in the Solution explorer
Imports System.IO.MemoryStream
Imports System.IO

Namespace TARP
Partial Public Class GraphicalHMObjects

	''' <summary>
	''' Picks the object under (X, Y) and records the press point in OriginX/OriginY. A box HitTest
	''' of 1 means its body and starts a move; a value above 1 starts a resize. No value is
	''' returned: the result lives in the object flags and the selection fields.
	''' </summary>
	Public Function HitTest(ByVal X As Single, ByVal Y As Single)
		Dim i As Integer, j As Integer
		Dim HitType As Byte

		' An already selected box gets first claim, so a press on it wins even when an earlier box
		' in the list overlaps it.
		If SelectedObject <> "" And SelectedType = "Box" Then
			For i = 0 To HMBoxes.Count - 1
				If HMBoxes(i).HitTest(X, Y) = 1 And SelectedObject = HMBoxes(i).Name Then
					HMBoxes(i).OriginX = X
					HMBoxes(i).OriginY = Y
					HMBoxes(i).Moving = True
					HMBoxes(i).Resizing = False
					Exit For
				End If
				If HMBoxes(i).HitTest(X, Y) > 1 And SelectedObject = HMBoxes(i).Name Then
					HMBoxes(i).OriginX = X
					HMBoxes(i).OriginY = Y
					HMBoxes(i).Moving = False
					HMBoxes(i).Resizing = True
					Exit For
				End If
			Next
			' i equals Count only when the loop above ran to the end without Exit For, meaning the
			' selected box was missed; then every box is tried in list order.
			If i = HMBoxes.Count Then
				For i = 0 To HMBoxes.Count - 1
					If HMBoxes(i).HitTest(X, Y) = 1 Then
						HMBoxes(i).OriginX = X
						HMBoxes(i).OriginY = Y
						HMBoxes(i).Moving = True
						HMBoxes(i).Resizing = False
						SelectedObject = HMBoxes(i).Name
						SelectedType = "Box"
						Exit For
					End If
					' A resize-handle hit starts resizing but, unlike a body hit, leaves
					' SelectedObject and SelectedType as they were.
					If HMBoxes(i).HitTest(X, Y) > 1 Then
						HMBoxes(i).OriginX = X
						HMBoxes(i).OriginY = Y
						HMBoxes(i).Moving = False
						HMBoxes(i).Resizing = True
						Exit For
					End If
				Next
			End If
		Else
			' With no box selected, the first box in list order whose HitTest is nonzero takes the
			' press.
			For i = 0 To HMBoxes.Count - 1
				If HMBoxes(i).HitTest(X, Y) = 1 Then
					HMBoxes(i).OriginX = X
					HMBoxes(i).OriginY = Y
					HMBoxes(i).Moving = True
					HMBoxes(i).Resizing = False
					SelectedObject = HMBoxes(i).Name
					SelectedType = "Box"
					Exit For
				End If
				If HMBoxes(i).HitTest(X, Y) > 1 Then
					HMBoxes(i).OriginX = X
					HMBoxes(i).OriginY = Y
					HMBoxes(i).Moving = False
					HMBoxes(i).Resizing = True
					Exit For
				End If
			Next
		End If

		If SelectedObject <> "" And SelectedType = "Connector" Then
			' Connectors are tried only when no box took the press. With an empty box list the
			' loop never runs, so i stays 0, which equals Count, and connectors are tried.
			If i = HMBoxes.Count Then
				For j = 0 To HMConnectors.Count - 1
					' A connector HitTest of 255 means its label was hit, so the text moves
					' instead of the line; any other nonzero value moves the connector. AutoDraw
					' is switched off as soon as a connector is grabbed.
					HitType = HMConnectors(j).HitTest(X, Y)
					If HitType > 0 And SelectedObject = HMConnectors(j).Name Then
						HMConnectors(j).AutoDraw = False
						HMConnectors(j).OriginX = X
						HMConnectors(j).OriginY = Y
						If HitType = 255 Then
							HMConnectors(j).MovingText = True
							HMConnectors(j).Moving = False
						Else
							HMConnectors(j).Moving = True
							HMConnectors(j).MovingText = False
						End If
						SelectedObject = HMConnectors(j).Name
						SelectedType = "Connector"
						Exit For
					End If
				Next
				' Same fallback as for boxes: j equals Count only if the selected connector was
				' missed, and then all connectors are searched.
				If j = HMConnectors.Count Then
					For j = 0 To HMConnectors.Count - 1
						HitType = HMConnectors(j).HitTest(X, Y)
						If HitType > 0 Then
							HMConnectors(j).AutoDraw = False
							HMConnectors(j).OriginX = X
							HMConnectors(j).OriginY = Y
							If HitType = 255 Then
								HMConnectors(j).MovingText = True
								HMConnectors(j).Moving = False
							Else
								HMConnectors(j).Moving = True
								HMConnectors(j).MovingText = False
							End If
							SelectedObject = HMConnectors(j).Name
							SelectedType = "Connector"
							Exit For
						End If
					Next
				End If
			End If
		Else
			If i = HMBoxes.Count Then
				For j = 0 To HMConnectors.Count - 1
					HitType = HMConnectors(j).HitTest(X, Y)
					If HitType > 0 Then
						HMConnectors(j).AutoDraw = False
						HMConnectors(j).OriginX = X
						HMConnectors(j).OriginY = Y
						If HitType = 255 Then
							HMConnectors(j).MovingText = True
							HMConnectors(j).Moving = False
						Else
							HMConnectors(j).Moving = True
							HMConnectors(j).MovingText = False
						End If
						SelectedObject = HMConnectors(j).Name
						SelectedType = "Connector"
						Exit For
					End If
				Next
			End If
		End If

	End Function

	''' <summary>
	''' Builds a new GraphicalHMObjects with cloned boxes, cloned connectors, a cloned legend and
	''' the same display settings, so collection edits on the copy leave this instance's lists
	''' alone.
	''' </summary>
	Public Function Clone() As GraphicalHMObjects
		Dim CloneItem As GraphicalHMObjects
		Dim i As Integer

		CloneItem = New GraphicalHMObjects
		For i = 0 To HMBoxes.Count - 1
			' Add makes slot i exist, holding a fresh item of the same name, which the next line
			' overwrites with the real clone; the order keeps indexes in step with the source
			' list.
			CloneItem.HMBoxes.Add(HMBoxes(i).Name)
			CloneItem.HMBoxes(i) = HMBoxes(i).Clone()
		Next
		For i = 0 To HMConnectors.Count - 1
			CloneItem.HMConnectors.Add(HMConnectors(i).Name)
			CloneItem.HMConnectors(i) = HMConnectors(i).Clone()
		Next
		CloneItem.Legend = Legend.Clone()
		CloneItem.Title = Title
		' Selection state is copied too, so the copy's HitTest continues with the same selected
		' object.
		CloneItem.SelectedObject = SelectedObject
		CloneItem.SelectedType = SelectedType
		CloneItem.ShowSummary = ShowSummary
		CloneItem.LockSummary = LockSummary
		CloneItem.FloatSummaryX = FloatSummaryX
		CloneItem.FloatSummaryY = FloatSummaryY
		CloneItem.ShowBoxValue = ShowBoxValue
		CloneItem.ShowConnectorValue = ShowConnectorValue
		CloneItem.ShowLegend = ShowLegend
		CloneItem.LegendMax = LegendMax
		CloneItem.LegendMin = LegendMin
		CloneItem.LegendMin2 = LegendMin2
		CloneItem.NumericFormat = NumericFormat
		CloneItem.CurTimeStep = CurTimeStep
		CloneItem.Version = Version
		CloneItem.GroupLevel = GroupLevel
		CloneItem.CoverData = CoverData
		Clone = CloneItem

	End Function

	''' <summary>
	''' Colour-scale key: holds the level values, paints them next to 12 fixed colour swatches and
	''' reports clicks inside the area it last drew.
	''' </summary>
	Public Class HMLegend

		Public Name As String
		Public Visible As Boolean
		Public VerticalStyle As Boolean
		Public AutoScale As Boolean
		''' <summary>
		''' DrawLegend only has vertical layouts for 0, 1 and 2; values above 3 are reset to 1 when
		''' drawing.
		''' </summary>
		Public Location As Byte = 0 '0=bottom right, 1=bottom left, 2=top left
		''' <summary>
		''' Set only by DrawLegend and read by HitTest, so before the first draw all four are 0.
		''' </summary>
		Private Left As Single, Top As Single, Right As Single, Bottom As Single 'Stored during draw
		Private Width As Single, Height As Single 'Stored during draw
		Public TextFont As Font
		Public MaxTemp As Single
		Public MinTemp As Single
		Public Min2Temp As Single
		Public NumericFormat As String
		''' <summary>
		''' Fourteen elements (0 to 13). ApplyAutoScale and DrawLegend use 0 to 12, while save, load
		''' and clone carry all 14.
		''' </summary>
		Public Levels(13) As Single

		''' <summary>
		''' Creates the font from the session preferences, then applies the default scale of 100,
		''' -100, -273.15. Any error shows a message and skips the remaining lines, so Name,
		''' Visible, VerticalStyle, AutoScale and NumericFormat would keep their defaults.
		''' </summary>
		Public Sub New()

			On Error GoTo Err_Handler

			TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, CSng(tarpSession.tarpPreference.GraphicsFontSize))
			ApplyAutoScale(100, -100, -273.15)
			Name = "Legend"
			Visible = True
			VerticalStyle = True
			AutoScale = True
			NumericFormat = "0.00"
			Exit Sub
Err_Handler:
			MsgBox("Error in HMLegend.Constructor:" & vbCrLf & Err.Description)

		End Sub

		''' <summary>
		''' Paints the legend at one of three positions, recomputing and storing its bounds each
		''' time. DrawCompoundConnectors adds line-style samples in the bottom-right layout only.
		''' </summary>
		Public Sub DrawLegend(ByVal CurGraphics As Graphics, Optional ByVal DrawCompoundConnectors As Boolean = False)

			Dim Box As Rectangle
			Dim DblPen As Pen
			Dim SolidBrush As SolidBrush
			Dim i As Integer

			If Visible = False Then Exit Sub
			DblPen = New Pen(Color.Black, 1)
			SolidBrush = New SolidBrush(Color.White)
			DblPen.DashStyle = Drawing2D.DashStyle.Solid

			' Location 3 is not normalised and matches none of the branches below, so nothing is
			' drawn for it.
			If Location > 3 Then
				VerticalStyle = True
				Location = 1
			End If

			'this is for legend location 0=bottom right, 1=bottom left, 2=top left
			Dim LegendPosX As Single, LegendPosY As Single, LegendTextSpace As Single
			If Location = 0 And VerticalStyle = True Then
				'Bottom right
				Dim DrawMaxTemp(12, 1) As String, OuterBox As RectangleF, rect As RectangleF
				Dim rectF1, Tmax As SizeF, s As String()
				Dim myFont As System.Drawing.Font = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, CSng(tarpSession.tarpPreference.GraphicsFontSize))
				Dim myBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
				Dim MyPen As Pen
				' Text height is used to centre each label on a swatch edge.
				Dim StringHeight As String = CurGraphics.MeasureString("Text", myFont).Height

				' Skips the swatches when MaxTemp and MinTemp lie within 0.1 of each other.
				If Visible = True And MaxTemp - MinTemp > 0.1 Then 'no point in drawing both = -273!!!
					' When the clip height equals 8388608, the visible clip bounds are used for
					' the panel size instead.
					If CurGraphics.ClipBounds.Height = 8388608 Then
						' Example: a clip 800 wide and 600 high, with "-400.0" measuring 40, gives
						' X = 720 and Y = 340; the stored Right and Bottom are then 800 and 600.
						LegendPosX = CurGraphics.VisibleClipBounds.Width - 20 - 20 - CurGraphics.MeasureString("-400.0", myFont).Width
						LegendPosY = CurGraphics.VisibleClipBounds.Height - 260
					Else
						LegendPosX = CurGraphics.ClipBounds.Width - 20 - 20 - CurGraphics.MeasureString("-400.0", myFont).Width
						LegendPosY = CurGraphics.ClipBounds.Height - 260
					End If
					' The stored rectangle is 260 high although the 12 swatches cover only 240, so
					' it also includes a strip below the last swatch.
					Left = LegendPosX
					Top = LegendPosY
					Bottom = LegendPosY + 260
					Right = LegendPosX + 20 + 20 + CurGraphics.MeasureString("-400.0", myFont).Width
					Height = Bottom - Top
					Width = Right - Left

					' Swatch i spans LegendPosY + 20(i-1) to LegendPosY + 20i, and Levels(i-1) is
					' centred on its top edge. Twelve swatches therefore carry 13 boundary labels.
					' Case 0 is never reached because i starts at 1.
					For i = 1 To 12

						' The first pass disposes the white brush created at the top of the
						' method; later passes dispose the previous swatch's brush.
						SolidBrush.Dispose()
						Select Case i
							Case 0
								SolidBrush = New SolidBrush(Color.White)
							Case 1
								SolidBrush = New SolidBrush(Color.DarkRed)
							Case 2
								SolidBrush = New SolidBrush(Color.Red)
							Case 3
								SolidBrush = New SolidBrush(Color.Orange)
							Case 4
								SolidBrush = New SolidBrush(Color.Yellow)
							Case 5
								SolidBrush = New SolidBrush(Color.GreenYellow)
							Case 6
								SolidBrush = New SolidBrush(Color.Green)
							Case 7
								SolidBrush = New SolidBrush(Color.Cyan)
							Case 8
								SolidBrush = New SolidBrush(Color.Blue)
							Case 9
								SolidBrush = New SolidBrush(Color.BlueViolet)
							Case 10
								SolidBrush = New SolidBrush(Color.Violet)
							Case 11
								SolidBrush = New SolidBrush(Color.Purple)
							Case 12
								SolidBrush = New SolidBrush(Color.Black)
						End Select

						Box = New Rectangle(LegendPosX, LegendPosY + 20 * (i - 1), 30, 20)
						CurGraphics.FillRectangle(SolidBrush, Box)
						CurGraphics.DrawString(Format(Levels(i - 1), NumericFormat), myFont, myBrush, LegendPosX + 35, LegendPosY + (i - 1) * 20 - StringHeight / 2)
					Next i

					' After Next, i is 13, so Levels(12) labels the bottom edge at LegendPosY +
					' 240.
					CurGraphics.DrawString(Format(Levels(12), NumericFormat), myFont, myBrush, LegendPosX + 35, LegendPosY + (i - 1) * 20 - StringHeight / 2)

				End If

				' Three sample lines are stacked 20, 40 and 60 pixels above the top swatch: dotted
				' blue, solid red and dashed black.
				If DrawCompoundConnectors Then
					MyPen = New Pen(Color.Blue, 1)
					MyPen.DashStyle = DashStyle.Dot
					CurGraphics.DrawLine(MyPen, New Point(LegendPosX, LegendPosY - 20), New Point(LegendPosX + 30, LegendPosY - 20))
					CurGraphics.DrawString("Rdk", myFont, myBrush, LegendPosX + 35, LegendPosY - 20 - StringHeight / 2)
					MyPen.Color = Color.Red
					MyPen.DashStyle = DashStyle.Solid
					CurGraphics.DrawLine(MyPen, New Point(LegendPosX, LegendPosY - 40), New Point(LegendPosX + 30, LegendPosY - 40))
					CurGraphics.DrawString("Lin", myFont, myBrush, LegendPosX + 35, LegendPosY - 40 - StringHeight / 2)
					MyPen.Color = Color.Black
					MyPen.DashStyle = DashStyle.Dash
					CurGraphics.DrawLine(MyPen, New Point(LegendPosX, LegendPosY - 60), New Point(LegendPosX + 30, LegendPosY - 60))
					CurGraphics.DrawString("Rad", myFont, myBrush, LegendPosX + 35, LegendPosY - 60 - StringHeight / 2)
					MyPen.Dispose()
				End If
				myFont.Dispose()
				myBrush.Dispose()
			ElseIf Location = 1 And VerticalStyle = True Then
				'Bottom left
				Dim DrawMaxTemp(12, 1) As String, OuterBox As RectangleF, rect As RectangleF
				Dim rectF1, Tmax As SizeF, s As String()
				Dim myFont As System.Drawing.Font = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, CSng(tarpSession.tarpPreference.GraphicsFontSize))
				Dim myBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
				Dim StringHeight As String = CurGraphics.MeasureString("Text", myFont).Height

				If Visible = True And MaxTemp - MinTemp > 0.1 Then 'no point in drawing both = -273!!!
					If CurGraphics.ClipBounds.Height = 8388608 Then
						' Fixed 13-pixel left margin with an extra 20 pixels lifted from the
						' bottom; a height of 600 gives Y = 320 and a stored Bottom of 580.
						LegendPosX = 13
						LegendPosY = CurGraphics.VisibleClipBounds.Height - 260 - 20
					Else
						LegendPosX = 13
						LegendPosY = CurGraphics.ClipBounds.Height - 260 - 20
					End If
					Left = LegendPosX
					Top = LegendPosY
					Bottom = LegendPosY + 260
					Right = LegendPosX + 20 + 20 + CurGraphics.MeasureString("-400.0", myFont).Width
					Height = Bottom - Top
					Width = Right - Left

					For i = 1 To 12

						SolidBrush.Dispose()
						Select Case i
							Case 0
								SolidBrush = New SolidBrush(Color.White)
							Case 1
								SolidBrush = New SolidBrush(Color.DarkRed)
							Case 2
								SolidBrush = New SolidBrush(Color.Red)
							Case 3
								SolidBrush = New SolidBrush(Color.Orange)
							Case 4
								SolidBrush = New SolidBrush(Color.Yellow)
							Case 5
								SolidBrush = New SolidBrush(Color.GreenYellow)
							Case 6
								SolidBrush = New SolidBrush(Color.Green)
							Case 7
								SolidBrush = New SolidBrush(Color.Cyan)
							Case 8
								SolidBrush = New SolidBrush(Color.Blue)
							Case 9
								SolidBrush = New SolidBrush(Color.BlueViolet)
							Case 10
								SolidBrush = New SolidBrush(Color.Violet)
							Case 11
								SolidBrush = New SolidBrush(Color.Purple)
							Case 12
								SolidBrush = New SolidBrush(Color.Black)
						End Select

						Box = New Rectangle(LegendPosX, LegendPosY + 20 * (i - 1), 30, 20)
						CurGraphics.FillRectangle(SolidBrush, Box)
						CurGraphics.DrawString(Format(Levels(i - 1), NumericFormat), myFont, myBrush, LegendPosX + 35, LegendPosY + (i - 1) * 20 - StringHeight / 2)
					Next i

					CurGraphics.DrawString(Format(Levels(12), NumericFormat), myFont, myBrush, LegendPosX + 35, LegendPosY + (i - 1) * 20 - StringHeight / 2)

				End If
				myFont.Dispose()
				myBrush.Dispose()

			ElseIf Location = 2 And VerticalStyle = True Then

				'Top left
				Dim DrawMaxTemp(12, 1) As String, OuterBox As RectangleF, rect As RectangleF
				Dim rectF1, Tmax As SizeF, s As String()
				Dim myFont As System.Drawing.Font = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, CSng(tarpSession.tarpPreference.GraphicsFontSize))
				Dim myBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(System.Drawing.Color.Black)
				Dim StringHeight As String = CurGraphics.MeasureString("Text", myFont).Height

				If Visible = True And MaxTemp - MinTemp > 0.1 Then 'no point in drawing both = -273!!!
					If CurGraphics.ClipBounds.Height = 8388608 Then
						' Top-left uses the same 13, 13 origin whichever clip bounds apply.
						LegendPosX = 13
						LegendPosY = 13
					Else
						LegendPosX = 13
						LegendPosY = 13
					End If
					Left = LegendPosX
					Top = LegendPosY
					Bottom = LegendPosY + 260
					Right = LegendPosX + 20 + 20 + CurGraphics.MeasureString("-400.0", myFont).Width
					Height = Bottom - Top
					Width = Right - Left

					For i = 1 To 12

						SolidBrush.Dispose()
						Select Case i
							Case 0
								SolidBrush = New SolidBrush(Color.White)
							Case 1
								SolidBrush = New SolidBrush(Color.DarkRed)
							Case 2
								SolidBrush = New SolidBrush(Color.Red)
							Case 3
								SolidBrush = New SolidBrush(Color.Orange)
							Case 4
								SolidBrush = New SolidBrush(Color.Yellow)
							Case 5
								SolidBrush = New SolidBrush(Color.GreenYellow)
							Case 6
								SolidBrush = New SolidBrush(Color.Green)
							Case 7
								SolidBrush = New SolidBrush(Color.Cyan)
							Case 8
								SolidBrush = New SolidBrush(Color.Blue)
							Case 9
								SolidBrush = New SolidBrush(Color.BlueViolet)
							Case 10
								SolidBrush = New SolidBrush(Color.Violet)
							Case 11
								SolidBrush = New SolidBrush(Color.Purple)
							Case 12
								SolidBrush = New SolidBrush(Color.Black)
						End Select

						Box = New Rectangle(LegendPosX, LegendPosY + 20 * (i - 1), 30, 20)
						CurGraphics.FillRectangle(SolidBrush, Box)
						CurGraphics.DrawString(Format(Levels(i - 1), NumericFormat), myFont, myBrush, LegendPosX + 35, LegendPosY + (i - 1) * 20 - StringHeight / 2)
					Next i

					CurGraphics.DrawString(Format(Levels(12), NumericFormat), myFont, myBrush, LegendPosX + 35, LegendPosY + (i - 1) * 20 - StringHeight / 2)

				End If
				myFont.Dispose()
				myBrush.Dispose()
			End If
			' Disposes the last swatch brush, or the original white one if no swatch was drawn.
			SolidBrush.Dispose()
			DblPen.Dispose()

		End Sub

		''' <summary>
		''' Stores the three values and rebuilds Levels 0 to 12. The step is a tenth of MaxTemp -
		''' Min2Temp unless Min2Temp sits less than one such step above MinTemp. In that case the
		''' step is a tenth of MaxTemp - MinTemp.
		''' </summary>
		Public Function ApplyAutoScale(ByVal LocalMaxTemp As Single, ByVal LocalMinTemp As Single, ByVal LocalMin2Temp As Single)
			MaxTemp = LocalMaxTemp
			MinTemp = LocalMinTemp
			Min2Temp = LocalMin2Temp
			Dim Increment As Single = (MaxTemp - Min2Temp) / 10
			' Example: 100, 0, 50 gives a step of 5 (50 - 0 is at least 5), so the levels run 100,
			' 95 … 45 and then 0. The defaults 100, -100, -273.15 give a step of 37.315 at first.
			' Because -173.15 is below that, the step becomes 20, so the levels run 100, 80 … -120
			' and then -100.
			If Min2Temp - MinTemp < Increment Then Increment = (MaxTemp - MinTemp) / 10
			For i As Byte = 1 To 12
				Levels(i - 1) = MaxTemp - (i - 1) * Increment
			Next
			' The last boundary is always MinTemp, whatever the step.
			Levels(12) = MinTemp
		End Function

		''' <summary>
		''' Returns 1 when the point lies inside the bounds stored by the last DrawLegend call. It
		''' also opens the legend dialog modally on a hit, so the call blocks until the dialog
		''' closes.
		''' </summary>
		Public Function HitTest(ByVal x As Single, ByVal y As Single) As Byte '0=no hit, 1=Selected

			' An invisible legend returns 0, the default Byte value.
			If Visible = False Then Exit Function
			If x >= Left And x <= Right And y >= Top And y <= Bottom Then
				HitTest = 1
			Else
				HitTest = 0
			End If

			If HitTest Then
				Dim Dialog As coverLegend = New coverLegend(Me)
				Dialog.ShowDialog()
				Dialog.Dispose()
			End If

		End Function

		''' <summary>
		''' Writes fields in a fixed order that LoadLegend reads back: name, location, auto-scale
		''' flag, font name, font size, visibility, numeric format, then 14 Single levels.
		''' VerticalStyle and the temperature fields are not written.
		''' </summary>
		Public Sub SaveLegend(ByVal w As BinaryWriter)
			Dim i As Integer

			w.Write(Name)
			w.Write(Location)
			w.Write(AutoScale)
			w.Write(TextFont.Name)
			' CInt rounds the font size to a whole number, so fractional sizes come back rounded
			' after loading.
			w.Write(CInt(TextFont.Size))
			w.Write(Visible)
			w.Write(NumericFormat)
			For i = 0 To 13
				'This is version 1.0!!
				w.Write(Levels(i))
			Next

		End Sub
		''' <summary>
		''' Reads the fields in SaveLegend's exact order; any change to one must be mirrored in the
		''' other. VerticalStyle and the temperatures keep their constructor values.
		''' </summary>
		Public Sub LoadLegend(ByVal w As BinaryReader)
			Dim i As Integer
			Name = w.ReadString
			Location = w.ReadByte
			AutoScale = w.ReadBoolean
			Dim FontName As String = w.ReadString
			Dim FontSize As Integer = w.ReadInt32
			Visible = w.ReadBoolean
			NumericFormat = w.ReadString
			' Resizes the array to 14 elements before reading all 14 values.
			ReDim Levels(13)
			For i = 0 To 13
				'This is version 1.0!!
				Levels(i) = w.ReadSingle
			Next
			' The font is built only after its name and size have both been read.
			TextFont = New Font(FontName, FontSize)

		End Sub
		''' <summary>
		''' Copies the legend's settings and levels into a new HMLegend; the constructor's default
		''' scale is overwritten by the copied values.
		''' </summary>
		Public Function Clone() As HMLegend
			Dim CloneItem As HMLegend
			Dim X As Long

			CloneItem = New HMLegend
			CloneItem.Name = Name
			CloneItem.Visible = Visible
			CloneItem.VerticalStyle = VerticalStyle
			CloneItem.AutoScale = AutoScale
			CloneItem.Location = Location
			' Font is a reference type, so the clone shares the same Font object rather than a
			' copy.
			CloneItem.TextFont = TextFont
			CloneItem.MaxTemp = MaxTemp
			CloneItem.MinTemp = MinTemp
			CloneItem.Min2Temp = Min2Temp
			CloneItem.NumericFormat = NumericFormat
			' Both arrays have an upper bound of 13 here, so all 14 levels are copied element by
			' element.
			For X = 0 To Levels.GetUpperBound(0) Step 1
				CloneItem.Levels(X) = Levels(X)
			Next
			Clone = CloneItem

		End Function

	End Class

	Partial Public Class HMBoxCollection
		Inherits CollectionBase
		''' <summary>
		''' Name list with matching indexes into the collection; set to Nothing whenever the list
		''' changes so they no longer describe it.
		''' </summary>
		Private SortedNameList() As String 'Box.Name
		Private SortedIndexList() As Integer
		''' <summary>
		''' Appends a new HMBox named GroupName without checking whether the name is already
		''' present.
		''' </summary>
		Public Sub Add(ByVal GroupName As String)
			Dim NewItem As HMBox
			NewItem = New HMBox
			NewItem.Name = GroupName
			List.Add(NewItem)
			SortedNameList = Nothing
			SortedIndexList = Nothing
		End Sub
		''' <summary>
		''' Removes the first box whose Name matches; later duplicates stay. An unknown name only
		''' shows a message.
		''' </summary>
		Public Sub Remove(ByVal Name As String)
			Dim Index As Integer, i As Integer
			For i = 0 To Count - 1
				If Me.Item(i).Name = Name Then
					Index = i
					Exit For
				End If
			Next
			' i reaches Count only when the loop finished without finding the name.
			If i = Count Then
				MsgBox(Name & " is not defined as a GHMBox")
			Else
				If Index > Count - 1 Or Index < 0 Then
					MessageBox.Show("Invalid Index")
				Else
					List.RemoveAt(Index)
				End If
				SortedNameList = Nothing
				SortedIndexList = Nothing
			End If
		End Sub
	End Class

End Class
End Namespace
