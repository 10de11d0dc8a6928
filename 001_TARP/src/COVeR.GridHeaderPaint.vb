' Paints merged header labels over the first row of the heat-flow grids. When that row is frozen,
' each run of two or more adjacent cells with the same non-empty text is covered by one light-gray
' box. The box has a grid-colored outline and the shared text centered in it. One paint handler
' serves both grids and records each call in the circular CoverGUILog buffer. It creates its own
' brushes, pen and, for one grid, a font, and releases them before returning.
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region "Field Events"

#Region "PAINT"


    Private Sub HeatFlowGrid_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles HeatFlowGrid.Paint, PlotDataGrid.Paint
        ''+====================================================================
        ''|		Description: "heat flow" grids are used to show VMWare values
        ''|		                                      Created:  2/4/2015 5:05:00 PM
        ''|		Modifications:                         Modified: 2/4/2015 5:05:00 PM
        ''+====================================================================
        Dim curx As Single, cury As Single, cw As Single, ch As Single
        Dim cellTextX As Single, cellTextY As Single
        ' sender is typed Object, so Font, GridColor, Rows, Columns and GetCellDisplayRectangle
        ' are resolved late, at run time, on whichever grid raised Paint.
        Dim f As Font = sender.Font
        Dim gridForeColor As Object = sender.GridColor
        Dim c1 As Color
        If gridForeColor Is Nothing Then
            c1 = Nothing
        Else
            c1 = CType(gridForeColor, Color)
        End If
        ' The outline pen takes its color from the grid's own GridColor, so the merged box borders
        ' match the grid lines.
        Dim gridBrush As Brush = New SolidBrush(c1)
        Dim fillBrush As Brush = New SolidBrush(Color.LightGray)
        Dim GridLinespen As Pen = New Pen(gridBrush)
        Dim j As Integer, rowUser As Integer, firstCol As Integer, prevCol As Integer, lastcol As Integer
        Dim prevBarValue As String = ""
        Dim numRowsCols As Integer
        On Error GoTo ErrorHandler
        ' CoverGUIIndex walks a ring over CoverGUILog. After the upper bound it wraps to 1, so
        ' slot 0 is never written by this handler.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        If Not IsNothing(sender) Then
            CoverGUILog(CoverGUIIndex) = "HeatFlowGrid_Paint: " & sender.name
        Else
            CoverGUILog(CoverGUIIndex) = "HeatFlowGrid_Paint"
        End If
' Normal flow falls through to this label with Err.Number = 0 and takes the Else branch. A later
' run-time error jumps here, shows the message and resumes layout, then still reaches the disposal
' at the end.
ErrorHandler:
        If Err.Number <> 0 Then
            MsgBox("Error in HeatFlowGrid_Paint Method:" & Err.Description)
            Me.ResumeLayout()
        Else
            ' PlotDataGrid labels use a bold italic copy of the grid font. Only that copy differs
            ' from sender.Font, which is why the disposal checks identity before calling Dispose.
            If (sender.name = "PlotDataGrid") Then
                With f
                    f = New Font(.Name, .Size, FontStyle.Italic Or FontStyle.Bold)
                End With
            End If
            On Error GoTo ErrorHandler
            MyBase.OnPaint(e)
            Me.SuspendLayout()
            'someone got fancy and wrote in coding to label a series of columns with one title
            'that goes on the center column...don't see the need for that here, but it was cool
            'to see the first time.
            numRowsCols = 0
            prevCol = -1
            ' numRowsCols is 0, so the loop visits only row 0, the header row.
            For rowUser = numRowsCols To numRowsCols
                ' Reading Rows(0) on an empty grid would raise an error, so the handler cleans up
                ' and leaves early.
                If sender.rows.count = 0 Then
                    Me.ResumeLayout()
                    GridLinespen.Dispose()
                    fillBrush.Dispose()
                    gridBrush.Dispose()
                    If f IsNot sender.Font Then f.Dispose()
                    Exit Sub
                End If
                If sender.Rows(rowUser).Frozen Then
                    ' A run starts at column 0 with that cell's text, and the column loop then
                    ' compares from column 1 onward.
                    prevBarValue = sender.Rows(rowUser).Cells(0).Value
                    firstCol = 0
                    For lastcol = 1 To sender.Columns.Count - 1            'looping through heatflow columns
                        ' Empty text never merges. Trace "A","A","A","B": at column 2 the next
                        ' cell differs, so prevCol = 2 and columns 0..2 get one box. At column 3
                        ' "B" starts a new run with prevCol = -1. A lone "B" is therefore never
                        ' boxed.
                        If Not (prevBarValue = "") And (prevBarValue = sender.Rows(rowUser).Cells(lastcol).Value) Then
                            ' The last column has no right neighbour to compare with, so a
                            ' matching last cell always closes the run.
                            If lastcol = sender.Columns.Count - 1 Then
                                'special case for last column, merged cells would not be handled
                                'correctly by if else below
                                prevCol = lastcol
                            Else
                                If prevBarValue <> sender.Rows(rowUser).Cells(lastcol + 1).Value Then
                                    prevCol = lastcol
                                End If
                            End If
                        Else
                            firstCol = lastcol
                            prevCol = -1
                            prevBarValue = sender.Rows(rowUser).Cells(lastcol).Value
                        End If
                        If Not (prevCol = -1) Then
                            ' curx holds the left edge and cury the top. The -1 lets the outline
                            ' cover the grid line.
                            curx = sender.GetCellDisplayRectangle(firstCol, rowUser, True).Left - 1			'get the location of the label cell
                            cury = sender.GetCellDisplayRectangle(firstCol, rowUser, True).Top - 1				'using the column and row index
                            ch = sender.GetCellDisplayRectangle(firstCol, rowUser, True).Height
                            cw = 0
                            ' Widths come from display rectangles, so scrolled-off or hidden
                            ' columns add 0 to the box width.
                            For j = firstCol To prevCol
                                cw += sender.GetCellDisplayRectangle(j, rowUser, True).Width
                            Next
                            ' Clips the box so it does not extend past the grid's right edge.
                            If (sender.width < curx + cw) Then cw = sender.width - curx
                            ' A zero-height display rectangle means the row is not shown, so
                            ' nothing is drawn.
                            If Not (ch = 0.0) Then
                                e.Graphics.FillRectangle(fillBrush, curx, cury, cw, ch)				'draw heat flow cell label
                                e.Graphics.DrawLine(GridLinespen, curx, cury, curx, cury + ch)
                                e.Graphics.DrawLine(GridLinespen, curx, cury, curx + cw, cury)
                                e.Graphics.DrawLine(GridLinespen, curx + cw, cury + ch, curx, cury + ch)
                                e.Graphics.DrawLine(GridLinespen, curx + cw, cury + ch, curx + cw, cury)
                                cellTextX = e.Graphics.MeasureString(prevBarValue, f).Width
                                cellTextY = e.Graphics.MeasureString(prevBarValue, f).Height
                                ' If the text is wider than the box, the box is drawn without a
                                ' label.
                                If (cellTextX <= cw) Then																'center label in cell
                                    e.Graphics.DrawString(prevBarValue, f, Brushes.Black, curx + ((cw - cellTextX) / 2), cury + ((ch - cellTextY) / 2))
                                End If
                            End If
                        End If
                        ' Handles a run whose left cells are scrolled out of view. Column lastcol
                        ' is visible while lastcol - 1 has zero display width, and its own text
                        ' does not fit in it. In that case the box is rebuilt from lastcol
                        ' rightward.
                        If lastcol > 1 AndAlso
                            sender.GetCellDisplayRectangle(lastcol, rowUser, True).Width <> 0.0 AndAlso
                            sender.GetCellDisplayRectangle(lastcol - 1, rowUser, True).Width = 0.0 AndAlso
                            sender.GetCellDisplayRectangle(lastcol, rowUser, True).Width < e.Graphics.MeasureString(sender.rows(rowUser).cells(lastcol).value, f).Width Then
                            prevBarValue = sender.Rows(rowUser).Cells(lastcol).Value
                            firstCol = lastcol
                            curx = sender.GetCellDisplayRectangle(firstCol, rowUser, True).Left - 1
                            cury = sender.GetCellDisplayRectangle(firstCol, rowUser, True).Top - 1
                            ch = sender.GetCellDisplayRectangle(firstCol, rowUser, True).Height
                            cw = sender.GetCellDisplayRectangle(firstCol, rowUser, True).width
                            ' Widens the box over following cells with the same text and stops at
                            ' the first different one.
                            For j = lastcol + 1 To sender.columns.count - 1
                                If prevBarValue = sender.Rows(rowUser).Cells(j).Value Then
                                    cw += sender.GetCellDisplayRectangle(j, rowUser, True).width
                                Else
                                    Exit For
                                End If
                            Next
                            e.Graphics.FillRectangle(fillBrush, curx, cury, cw, ch)
                            e.Graphics.DrawLine(GridLinespen, curx, cury, curx, cury + ch)
                            e.Graphics.DrawLine(GridLinespen, curx, cury, curx + cw, cury)
                            e.Graphics.DrawLine(GridLinespen, curx + cw, cury + ch, curx, cury + ch)
                            e.Graphics.DrawLine(GridLinespen, curx + cw, cury + ch, curx + cw, cury)
                            cellTextX = e.Graphics.MeasureString(prevBarValue, f).Width
                            cellTextY = e.Graphics.MeasureString(prevBarValue, f).Height
                            ' Unlike the first drawing path, this label is drawn centered even
                            ' when it is wider than the box.
                            e.Graphics.DrawString(prevBarValue, f, Brushes.Black, curx + ((cw - cellTextX) / 2), cury + ((ch - cellTextY) / 2))
                        End If
                    Next				'move to next column
                End If
            Next
            ' Pairs with the SuspendLayout made before the column loop.
            Me.ResumeLayout()
        End If
        ' Reached on both the normal and the error path. The empty-grid exit does its own
        ' disposal.
        GridLinespen.Dispose()
        fillBrush.Dispose()
        gridBrush.Dispose()
        If f IsNot sender.Font Then f.Dispose()
    End Sub

#End Region
    ''PAINT()

#End Region

End Class
End Namespace
