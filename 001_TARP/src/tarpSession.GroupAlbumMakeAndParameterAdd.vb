' Turns a saved group album into images and Office documents. ReadFromSession fills the album's
' settings and its GroupViews array from Name=Value lines, Clone copies the album, and MakeAlbum
' uses the drawing connection NewTD to render each named view. For each named view, MakeAlbum
' calls ShowView, which shows only that view's groups and sets the camera, twist and zoom;
' MakeAlbum then captures the screen and turns the capture into a PNG in OutputPath. Those PNGs
' become one PowerPoint slide per view and, when an Excel application is passed, pictures on a new
' worksheet. The file also holds the parameter collection's Add, which checks a new name against
' groups and parameters before adding it and its tree node.
Imports System.IO
Imports System.ComponentModel
Imports System.Drawing.Imaging
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports Microsoft.Office.Interop
Imports Office = Microsoft.Office.Core
Imports TARP.OpenTD_Functions

Namespace TARP
Partial Public Class tarpSession : Inherits Control
	Partial Public Class tarpGroupAlbumCollection : Inherits CollectionBase
		Partial Public Class tarpGroupAlbum

			''' <summary>
			''' Reads lines until one has no "=" or the stream ends; that closing line is consumed,
			''' so the caller's next read starts after it. Any run-time error jumps to Problem,
			''' which reports the last line read and leaves the album partly filled.
			''' </summary>
			Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)
				' Reads a tarpGroupAlbum from the session stream
				Dim ParamaterName As String
				Dim ParameterValue As String
				Dim CurLine As String
				Dim ParameterArray() As String
				Dim ParameterArrayAll() As String
				' Index of the view that ViewInfo and GroupList lines apply to; it starts at 0, so
				' the first GroupView line lands in slot 1.
				Dim GroupViewIdx As Integer
				Dim p As Integer
				Dim q1 As Integer

				GroupViewIdx = 0

				On Error GoTo Problem
				Do
					' Read the next line
					CurLine = SessionTextStream.ReadLine
					' Exit at end of file or end of album info
					If IsNothing(CurLine) Then Exit Sub
					If CurLine.IndexOf("=") = -1 Then Exit Sub

					ParamaterName = Trim(CurLine.Substring(0, CurLine.IndexOf("=")))
					' An empty value after "=" is kept as an empty string rather than treated as a
					' list.
					If CurLine.Substring(CurLine.IndexOf("=") + 1) = "" Then
						' There are no values
						ParameterValue = ""
					Else
						' Handle multiple parameters (enclosed in [])
						If CurLine.Substring(CurLine.IndexOf("=") + 1, 1) = "[" Then
							' Read in all lines, to the terminating ] on its own line
							ParameterArrayAll = CurLine.Substring(CurLine.IndexOf("=") + 2).Trim.Split({","c})
							' The text after "[" is split on commas, then each following line is
							' appended whole until a line starting with "]". For example
							' "ViewInfo=[1,2,3", then "4,5,6,7,8", then "]" gives elements 1, 2, 3
							' and "4,5,6,7,8", joined below into "1,2,3,4,5,6,7,8".
							Do
								CurLine = SessionTextStream.ReadLine
								If Trim(CurLine) Like "]*" Then
									Exit Do
								Else
									' Grows the array by one; the new last slot receives the
									' trimmed line.
									ReDim Preserve ParameterArrayAll(ParameterArrayAll.Length)
									ParameterArrayAll(ParameterArrayAll.Length - 1) = CurLine.Trim
								End If
							Loop
							' Combine all the entries into One
							ParameterValue = ""
							For p = 0 To ParameterArrayAll.Length - 1
								ParameterValue &= ParameterArrayAll(p)
								If p <> ParameterArrayAll.Length - 1 Then
									ParameterValue &= ","
								End If
							Next
						Else
							' One liner
							ParameterValue = CurLine.Substring(CurLine.IndexOf("=") + 1)
						End If
					End If

					Select Case ParamaterName
						Case "AlbumName"
							AlbumName = ParameterValue
						Case "DwgFilename"
							DwgFilename = ParameterValue
						Case "OutputToPPT"
							OutputToPPT = ParameterValue
						Case "OutputToXL"
							OutputToXL = ParameterValue
						Case "OutputToPNGs"
							OutputToPNGs = ParameterValue
						Case "GroupView"
							' Each GroupView line opens a new view in the next slot and keeps
							' earlier ones. ViewInfo and GroupList lines fill in the latest view,
							' so they must come after their GroupView line.
							GroupViewIdx = GroupViewIdx + 1
							ReDim Preserve GroupViews(GroupViewIdx)
							GroupViews(GroupViewIdx) = New tarpGroupView
							GroupViews(GroupViewIdx).GroupViewName = ParameterValue
						Case "ViewInfo"
							' Needs at least eight comma-separated values in the order camera X,
							' Y, Z, target X, Y, Z, twist, size. Fewer values, or text that cannot
							' convert to the Single fields, raise an error that lands in Problem.
							ParameterArray = ParameterValue.Split(","c)
							GroupViews(GroupViewIdx).CameraX = ParameterArray(0)
							GroupViews(GroupViewIdx).CameraY = ParameterArray(1)
							GroupViews(GroupViewIdx).CameraZ = ParameterArray(2)
							GroupViews(GroupViewIdx).TargetX = ParameterArray(3)
							GroupViews(GroupViewIdx).TargetY = ParameterArray(4)
							GroupViews(GroupViewIdx).TargetZ = ParameterArray(5)
							GroupViews(GroupViewIdx).ViewTwist = ParameterArray(6)
							GroupViews(GroupViewIdx).ViewSize = ParameterArray(7)
						Case "GroupList"
							' Group names are separated by "|". The view's list is replaced, not
							' merged, and is sized to exactly the number of entries.
							ParameterArray = ParameterValue.Split("|"c)
							ReDim GroupViews(GroupViewIdx).GroupList(ParameterArray.GetUpperBound(0))
							For q1 = 0 To ParameterArray.GetUpperBound(0)
								GroupViews(GroupViewIdx).GroupList(q1) = ParameterArray(q1)
							Next q1
						' An unknown name is reported, but reading continues with the next line.
						Case Else
							MsgBox("Unknown parameter " & ParamaterName & " found.")
					End Select
				Loop

NormalExit:
				Exit Sub
' After the message the sub ends; values already applied stay in the album.
Problem:
				MsgBox("Error occurred in tarpGroupAlbum.ReadFromSession" & vbCrLf &
					   "Last line read was " & CurLine & vbCrLf & Err.Description & vbCrLf &
					   "Please contact Fabrikam Support at support@fabrikam.example")

			End Sub


			Public Function Clone() As tarpGroupAlbum
				' Create a new set of instances for each part of this album; the clone shows its
				' views with the same group collection
				Dim q As Integer
				Dim CloneGroupAlbum = New tarpGroupAlbum(tarpGroups)
				Dim p As Integer

				With CloneGroupAlbum
					.DwgFilename = DwgFilename
					.OutputToPPT = OutputToPPT
					.OutputToXL = OutputToXL
					.OutputToPNGs = OutputToPNGs

					ReDim .GroupViews(GroupViews.GetUpperBound(0))
					' Slot 0 gets the blank placeholder view a new album starts with, as
					' ReadFromSession leaves slot 0 so; the copy starts at 1. Each GroupList is
					' copied into a new array, so the clone never shares arrays with this album.
					.GroupViews(0) = New tarpGroupView
					For q = 1 To GroupViews.GetUpperBound(0)
						.GroupViews(q) = New tarpGroupView
						With .GroupViews(q)
							.GroupViewName = GroupViews(q).GroupViewName
							.CameraX = GroupViews(q).CameraX
							.CameraY = GroupViews(q).CameraY
							.CameraZ = GroupViews(q).CameraZ
							.TargetX = GroupViews(q).TargetX
							.TargetY = GroupViews(q).TargetY
							.TargetZ = GroupViews(q).TargetZ
							.ViewTwist = GroupViews(q).ViewTwist
							.ViewSize = GroupViews(q).ViewSize
							' Sized to the source's upper bound, so index 0 of each GroupList is
							' copied as well.
							ReDim .GroupList(GroupViews(q).GroupList.GetUpperBound(0))
							For p = 0 To .GroupList.GetUpperBound(0)
								.GroupList(p) = GroupViews(q).GroupList(p)
							Next
						End With
					Next
				End With
				Clone = CloneGroupAlbum
			End Function


			''' <summary>
			''' Connects to DwgFilename if needed, screenshots every named view into OutputPath,
			''' then builds AlbumName.pptx there. When xlApp is given and OutputToXL is set, the
			''' same images go onto a new sheet of xlApp's active workbook. Existing PNG and PPTX
			''' files with the same names are deleted first.
			''' </summary>
			Public Sub MakeAlbum(OutputPath As String, Optional xlApp As Excel.Application = Nothing)
				' Make the Album
				Dim j As Integer, ShapeIdx As Integer

				' Reuses the shared NewTD connection only when it is already connected to this
				' album's drawing; otherwise a new connection replaces it, and later code sees
				' that new one.
				If NewTD.ConnectConfig.DwgPathname = DwgFilename And NewTD.IsConnected Then
					' Already connected properly
				Else
					' Reconnect to the proper drawing
					NewTD = New OpenTDv63.ThermalDesktop
					NewTD.ConnectConfig.DwgPathname = DwgFilename
					NewTD.Connect()
				End If

				Dim jk As Integer
				Dim Screenshotfilename As String
				Dim dh As List(Of String)
				Dim ImageBitmap As Bitmap
				Dim j1 As Integer
				Dim b1 As Image
				Dim PowerPointApp As PowerPoint.Application
				Dim Presentation As PowerPoint.Presentation, mySlide As PowerPoint.Slide
				Dim ThisTitleBox As PowerPoint.Shape, ThisPicture As PowerPoint.Shape
				Dim ThisNotesText As String
				Dim NotesSlide As PowerPoint.SlideRange
				Dim wb As Excel.Workbook, ws As Excel.Worksheet
				Dim TopRow As Integer
				Dim e As Exception
				Dim ThisShape As Excel.Shape

				' Create screenshots for each view

				jk = GroupViews.GetUpperBound(0)
				For j = 0 To jk
					' Views with no name or a blank name, such as the slot 0 placeholder, get no
					' screenshot.
					If Not IsNothing(GroupViews(j).GroupViewName) Then
						If GroupViews(j).GroupViewName.Trim <> "" Then
							GroupViews(j).ShowView(NewTD, tarpGroups)

							' The capture command reports the saved file only in the command
							' history, so the history is split into lines and searched from the
							' newest back. The first match is the capture just made, and Exit For
							' stops there.
							NewTD.SendCommand("_rcCaptureScreen ", True)
							dh = NewTD.GetCommandHistory.Replace(vbCrLf, "|").Split("|"c).ToList
							For j1 = dh.Count - 1 To 0 Step -1
								If dh(j1).ToUpper.Contains("SCREENCAPTURE") AndAlso dh(j1).ToUpper.Contains("HAS BEEN SAVED") Then
									If Dir(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".png")) <> "" Then
										Kill(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".png"))
									End If
									' CollapseDoubledSeparators collapses a doubled separator when
									' OutputPath ends in "\". For example, "C:\out\" & "\A.png"
									' becomes "C:\out\A.png".
									Screenshotfilename = CollapseDoubledSeparators(Path.GetDirectoryName(DwgFilename) & "\" & dh(j1).Split(" "c)(2))
									' BMP and GIF captures are moved to the output name, saved
									' again as PNG, and the intermediate file is deleted; a PNG
									' capture is only moved. The old PNG was removed above because
									' File.Move fails when the target exists.
									If Screenshotfilename.ToLower Like "*.bmp" Then
										File.Move(Screenshotfilename, CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".bmp"))
										ImageBitmap = New Bitmap(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".bmp"))
										ImageBitmap.Save(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".png"), ImageFormat.Png)
										' Dispose releases the bitmap's hold on the BMP file, so
										' Kill can then remove it.
										ImageBitmap.Dispose()
										Kill(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".bmp"))
									ElseIf Screenshotfilename.ToLower Like "*.png" Then
										File.Move(Screenshotfilename, CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".png"))
									ElseIf Screenshotfilename.ToLower Like "*.gif" Then
										File.Move(Screenshotfilename, CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".gif"))
										b1 = Image.FromFile(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".gif"))
										b1.Save(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".png"), ImageFormat.Png)
										b1.Dispose()
										Kill(CollapseDoubledSeparators(OutputPath & "\" & GroupViews(j).GroupViewName & ".gif"))
									End If
									Exit For
								End If
							Next
						End If
					End If
				Next

				' Make the Album
				PowerPointApp = New PowerPoint.Application
				If Dir(CollapseDoubledSeparators(OutputPath & "\" & AlbumName & ".pptx")) <> "" Then Kill(CollapseDoubledSeparators(OutputPath & "\" & AlbumName & ".pptx"))
				' msoFalse opens the presentation without a window.
				Presentation = PowerPointApp.Presentations.Add(Office.MsoTriState.msoFalse)
				' The worksheet is added to xlApp's active workbook, so the caller must have one
				' open; Excel is hidden while it is filled.
				If Not IsNothing(xlApp) Then
					xlApp.Visible = False
					xlApp.ScreenUpdating = True
					wb = xlApp.ActiveWorkbook
					ws = wb.Worksheets.Add()
				End If

				If OutputToPPT Or OutputToXL Then
					' Create the slide for this view
					jk = GroupViews.GetUpperBound(0)
					For j = 0 To jk
						' One slide per GroupViews slot, slot 0 included, inserted at position j +
						' 1. Shapes are deleted from the last index down because each deletion
						' shifts the later indexes.
						mySlide = Presentation.Slides.Add(j + 1, PowerPoint.PpSlideLayout.ppLayoutBlank)
						TopRow = mySlide.Shapes.Count
						For j1 = TopRow To 1 Step -1
							mySlide.Shapes(j1).Delete()
						Next
						If GroupViews(j).GroupViewName <> "" Then
							' The notes list camera, target, twist and size to four decimals, then
							' the group names, each followed by a comma.
							ThisNotesText = "Camera:" & GroupViews(j).CameraX.ToString("0.0000") & ", " & GroupViews(j).CameraY.ToString("0.0000") & ", " & GroupViews(j).CameraZ.ToString("0.0000")
							ThisNotesText &= vbCrLf & "Target:" & GroupViews(j).TargetX.ToString("0.0000") & ", " & GroupViews(j).TargetY.ToString("0.0000") & ", " & GroupViews(j).TargetZ.ToString("0.0000")
							ThisNotesText &= vbCrLf & "Twist:" & GroupViews(j).ViewTwist.ToString("0.0000")
							ThisNotesText &= vbCrLf & "Size:" & GroupViews(j).ViewSize.ToString("0.0000")
							ThisNotesText &= vbCrLf & "Groups:"
							' A line break and indent go before every seventh index: indices 1 to
							' 6 follow "Groups:" on one line, 7 to 13 go on the next, and so on.
							For j1 = 1 To GroupViews(j).GroupList.GetUpperBound(0)
								If j1 Mod 7 = 0 Then
									ThisNotesText &= vbCrLf & "      " & GroupViews(j).GroupList(j1) & ","
								Else
									ThisNotesText &= GroupViews(j).GroupList(j1) & ","
								End If
							Next

							If OutputToPPT Then
								ThisTitleBox = mySlide.Shapes.AddTextbox(Office.MsoTextOrientation.msoTextOrientationHorizontal, 0, 0, mySlide.CustomLayout.Width, 30)
								ThisTitleBox.TextFrame.TextRange.Text = GroupViews(j).GroupViewName
								' LinkToFile msoFalse with SaveWithDocument msoTrue embeds the
								' image, so the PNG can be deleted later without breaking the
								' slide. The picture sits just under the 30-point title box.
								ThisPicture = mySlide.Shapes.AddPicture((OutputPath & "\" & GroupViews(j).GroupViewName & ".png"), Office.MsoTriState.msoFalse, Office.MsoTriState.msoTrue, 0, 30)
								' Add the Notes
								NotesSlide = mySlide.NotesPage
								' A zero-size rectangle is added when the notes page has no
								' shapes, so the loop below has something to write to.
								If NotesSlide.Shapes.Count = 0 Then
									NotesSlide.Shapes.AddShape(Office.MsoAutoShapeType.msoShapeRectangle, 0, 0, 0, 0)
								End If
								' The text goes into the first notes shape that accepts it; shapes
								' whose text frame throws are skipped.
								For j1 = 1 To NotesSlide.Shapes.Count
									Try
										NotesSlide.Shapes(j1).TextFrame.TextRange.Text = ThisNotesText
									Catch e
										' Ignore and try again
										Continue For
									End Try
									Exit For
								Next
							End If

							' For Excel spreadsheet, dump the image into the spreadsheet.
							If OutputToXL Then
								If Not IsNothing(xlApp) Then
									' Each view uses two rows: the name, with a hidden comment
									' holding the notes, in row 2j - 1 and the picture in row 2j.
									' For j = 2 that is rows 3 and 4.
									ws.Name = AlbumName
									With ws.Cells((j - 1) * 2 + 1, 1)
										.formular1c1 = GroupViews(j).GroupViewName
										.addcomment()
										.Comment.Visible = False
										.Comment.Text(Text:=ThisNotesText)
										.Comment.Shape.Width = 400
										.Comment.Shape.Height = 105
									End With
									ws.Cells(j * 2, 1).select()

									' The picture is inserted at the cell in row 2j selected just
									' above.
									ws.Pictures().insert(OutputPath & "\" & GroupViews(j).GroupViewName & ".png").select()
									' Trim down the width and height
									For ShapeIdx = 1 To ws.Shapes.Count
										If ws.Shapes(ShapeIdx).name Like "Picture*" Then
											ThisShape = ws.Shapes(ShapeIdx)
											ThisShape.ScaleHeight(0.45, Office.MsoTriState.msoTrue, Office.MsoScaleFrom.msoScaleFromTopLeft)
											ThisShape.Name = GroupViews(j).GroupViewName & ".png"
											ws.Rows(j * 2).rowheight = ThisShape.Height + 1
											ws.Columns("A:A").columnwidth = (ThisShape.Width + 1) / 650 * 124.0
										End If
									Next
								End If
							End If

							' If we are not Outputting PNGs we need to delete it or it shows up on the PPTX file in the right place
							If Not OutputToPNGs Then Kill((OutputPath & "\" & GroupViews(j).GroupViewName & ".png"))
						End If
					Next
				End If

				' Save the Albums
				Presentation.Slides(1).Delete()
				Presentation.SaveAs(CollapseDoubledSeparators(OutputPath & "\" & AlbumName & ".pptx"),
									PowerPoint.PpSaveAsFileType.ppSaveAsDefault,
									Microsoft.Office.Core.MsoTriState.msoTriStateMixed)
				Presentation.Close()
				PowerPointApp.Quit()

				' Release the COM connections, or they stay open
				If System.Runtime.InteropServices.Marshal.IsComObject(PowerPointApp) Then
					System.Runtime.InteropServices.Marshal.ReleaseComObject(mySlide)
					System.Runtime.InteropServices.Marshal.ReleaseComObject(Presentation)
					System.Runtime.InteropServices.Marshal.ReleaseComObject(PowerPointApp)
				End If
			End Sub


			''' <summary>
			''' One saved camera setup plus the groups it shows. By default it looks from (1,1,1)
			''' toward the origin with no twist and size 1, and GroupList starts as one empty entry,
			''' which ShowView skips.
			''' </summary>
			Public Class tarpGroupView
				Public GroupViewName As String = ""
				Public GroupList() As String = New String(0) {}
				Public CameraX As Single = 1
				Public CameraY As Single = 1
				Public CameraZ As Single = 1
				Public TargetX As Single = 0
				Public TargetY As Single = 0
				Public TargetZ As Single = 0
				Public ViewTwist As Single = 0
				Public ViewSize As Single = 1

				''' <summary>
				''' Shows only the non-blank groups of GroupList, sets the view with dview, then
				''' reads VIEWSIZE back and issues dview again with a zoom factor.
				''' </summary>
				Public Sub ShowView(ByVal CurTD As OpenTDv63.ThermalDesktop, tarpGroups As tarpGroupCollection)
					Dim j As Integer
					Dim GroupList_all As List(Of String), NewViewHistory() As String
					Dim NewViewSize As Single

					' GroupList_all drops Nothing and blank names before the list reaches
					' DisplayOnlyGroupList.
					GroupList_all = New List(Of String)
					For j = 0 To GroupList.GetUpperBound(0)
						If Not IsNothing(GroupList(j)) Then
							If GroupList(j).Trim <> "" Then GroupList_all.Add(GroupList(j))
						End If
					Next
					DisplayOnlyGroupList(CurTD, GroupList_all, tarpGroups, OpenTD_Functions.DisplayTypeTD.DisplayOnly)
					' Set the view
					CurTD.SendCommand("dview  PO " & Me.TargetX.ToString & "," & Me.TargetY.ToString & "," & Me.TargetZ.ToString & " " &
									  Me.CameraX.ToString & "," &
									  Me.CameraY.ToString & "," &
									  Me.CameraZ.ToString & " TW " &
									  Me.ViewTwist.ToString & "  ", True, 1000)
					'VIEWSIZE 4.862803
					CurTD.SendCommand("VIEWSIZE ", True)
					' The last history line is taken as the VIEWSIZE reply; "(read only)" is
					' stripped and the text after the first "=" is kept.
					NewViewHistory = CurTD.GetCommandHistory.Replace(vbCrLf, "|").Split("|"c)
					NewViewHistory(NewViewHistory.GetUpperBound(0)) = NewViewHistory(NewViewHistory.GetUpperBound(0)).Replace("(read only)", "").Trim.Split("="c)(1).Trim
					If IsNumeric(NewViewHistory(NewViewHistory.GetUpperBound(0))) Then
						' The zoom factor is the current size divided by the stored ViewSize: a
						' current size of 10 with ViewSize 2 gives 5. A non-numeric reply leaves
						' the first dview as the final view.
						NewViewSize = CSng(NewViewHistory(NewViewHistory.GetUpperBound(0))) / Me.ViewSize
						CurTD.SendCommand("dview  PO " & Me.TargetX.ToString & "," & Me.TargetY.ToString & "," & Me.TargetZ.ToString & " " &
									  Me.CameraX.ToString & "," &
									  Me.CameraY.ToString & "," &
									  Me.CameraZ.ToString & " TW " &
									  Me.ViewTwist.ToString & " z " & NewViewSize.ToString & "  ", True, 1000)
					End If
				End Sub
			End Class
		End Class
	End Class

	Partial Public Class tarpParameterCollection : Inherits CollectionBase
		''' <summary>
		''' Rejects a name already used by any group in tarpGroups or any parameter, with a message
		''' and no change. Otherwise it appends a new tarpParameter of the given type.
		''' </summary>
		Public Sub Add(ByVal NewName As String,
					   ByVal ParameterType As ParameterTypes,
					   Optional ByVal DoNotAddToTree As Boolean = False)
			' Add this parameter to the collection
			Dim j As Integer
			Dim SessionParameter As tarpParameter

			For j = 0 To tarpGroups.Count - 1
				If tarpGroups.Item(j).GroupName = NewName Then
					MsgBox(NewName & " Is already defined As a Group")
					Exit Sub
				End If
			Next

			For j = 0 To Count - 1
				If Me.Item(j).ParameterName = NewName Then
					MsgBox(NewName & " Is already defined As a Parameter")
					Exit Sub
				End If
			Next

			SessionParameter = New tarpParameter
			SessionParameter.ParameterName = NewName
			SessionParameter.ParameterType = ParameterType
			List.Add(SessionParameter)

			' Only the tree label gets a type suffix; the stored ParameterName stays as passed.
			' For example, a MaxNodes parameter "Tmax" shows as "Tmax (MaxNds)", and types not
			' listed here get no suffix.
			Select Case SessionParameter.ParameterType
				Case ParameterTypes.Difference
					NewName &= " (Dif)"
				Case ParameterTypes.MaxGroup
					NewName &= " (MaxGrp)"
				Case ParameterTypes.MaxNodes
					NewName &= " (MaxNds)"
				Case ParameterTypes.MinGroup
					NewName &= " (MinGrp)"
				Case ParameterTypes.MinNodes
					NewName &= " (MinNds)"
			End Select
			' The node goes under "Parameters" only when a tree exists, that node exists and
			' DoNotAddToTree is False. The new node is looked up by its suffixed label so its
			' parent can be expanded to show it.
			If Not DoNotAddToTree And Not IsNothing(TreeViewControl) Then
				If NameExists("Parameters") Then
					GetNodeFromName("Parameters").Nodes.Add(NewName)
					GetNodeFromName(NewName).Parent.Expand()
				End If
			End If
		End Sub

	End Class

End Class
End Namespace
