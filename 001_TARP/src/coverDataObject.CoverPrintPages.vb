Namespace TARP
Partial Public Class coverDataObject


    Partial Public Class CoverPrint
        Inherits Printing.PrintDocument
        ' Print document for printing plots, heat maps and heat flow matrix
        ' Also print the calibration matrix below the plot or heat flow matrix
        ' starting and ending row and column numbers for header

        Protected Overrides Sub OnPrintPage(e As Printing.PrintPageEventArgs)
            ' print the document here
            ' The PlotData variable contains the strings to be printed
            ' Each string must have the same number of characters as the other ones in its column, so that the tabs line up
            MyBase.OnPrintPage(e)
            ' Any runtime error on a page shows a message and leaves the sub without setting
            ' HasMorePages, so printing stops after this page.
            On Error GoTo PrintErr

            Dim ColFull As Boolean = False     ' true if first page of columns is full
            Dim RowFull As Boolean = False      ' true if first page of rows is full
            ' dimension column widths to the number of columns and the row heights to the number of rows
            Dim ColWidth() As Integer
            Dim TextHeight, TextWidth, x, y, i, j As Integer

            Dim EndPageCol As Integer = 0
            Dim EndPageRow As Integer = 0

            ' initialize variables
            e.PageSettings.Margins.Left = 25
            e.PageSettings.Margins.Top = 25
            e.PageSettings.Margins.Right = 25
            e.PageSettings.Margins.Bottom = 25

            Dim Areax, Areay, MarginX, MarginY As Integer
            With e.PageSettings
                ' Printable area in hundredths of an inch: the paper size less the quarter-inch
                ' (25) margins set above.
                Areay = .PaperSize.Height - .Margins.Top - .Margins.Bottom
                Areax = .PaperSize.Width - .Margins.Left - .Margins.Right
                MarginX = .Margins.Left
                MarginY = .Margins.Top
            End With

            ' PaperSize is given in portrait orientation, so width and height swap for landscape.
            ' Example: Letter is 850 x 1100 hundredths of an inch, and with 25 margins the area is
            ' 800 x 1050 in portrait and 1050 x 800 in landscape.
            If e.PageSettings.Landscape = True Then
                Dim temp As Integer = Areay
                Areay = Areax
                Areax = temp
            End If

            Dim NumRows As Integer = CInt(Areay / PrinterFont.Height)

            Dim Area As New RectangleF(MarginX, MarginY, Areax, Areay)
            Dim Format As New StringFormat(StringFormatFlags.LineLimit)

            ' Page 0 shows the plot image when its file exists (Dir returns "" for a missing
            ' file). The heat map goes on page 1, or on page 0 when there is no plot image.
            ' Setting PlotStartRow to 0 makes the plot table start at its header on the next page.
            If CurPage = 0 And PlotImage <> "" And Dir(PlotImage) <> "" Then
                ' print the plot image
                Dim PlotImg As Image = Image.FromFile(PlotImage)
                e.Graphics.DrawImage(PlotImg, Area)
                PlotImg.Dispose()
                PlotStartRow = 0
            ElseIf CurPage = If(PlotImage <> "" AndAlso Dir(PlotImage) <> "", 1, 0) And HeatMapImage <> "" And Dir(HeatMapImage) <> "" Then
                ' print the heat map image
                Dim HeatImg As Image = Image.FromFile(HeatMapImage)
                e.Graphics.DrawImage(HeatImg, Area)
                HeatImg.Dispose()
                PlotStartRow = 0
            ElseIf PlotStartRow <> -1 Then
                ' dimension array of column widths
                ReDim ColWidth(PlotData.GetUpperBound(1))
                ' initialize column width array
                For i = 0 To PlotData.GetUpperBound(1)
                    ColWidth(i) = 0
                Next

                ' get column widths
                For i = 0 To PlotData.GetUpperBound(0)
                    For j = 0 To PlotData.GetUpperBound(1)
                        If e.Graphics.MeasureString(PlotData(i, j), PrinterFont).Width > ColWidth(j) Then
                            ColWidth(j) = CInt(e.Graphics.MeasureString(PlotData(i, j), PrinterFont).Width)
                        End If
                        ' The row height is the height of the last cell measured, and every row is
                        ' drawn with it.
                        TextHeight = CInt(e.Graphics.MeasureString(PlotData(i, j), PrinterFont).Height)
                    Next
                Next

                ' Each cell is the text width plus 7.5, with the text inset 2.5 from the left, and
                ' x advances by the same amount. CInt rounds halves to even, so a 40-wide column
                ' gets a 48 cell (from 47.5) and a 41-wide column also gets 48 (from 48.5).
                Dim TmpRect As Rectangle
                Dim TmpRectangleF As RectangleF

                ' Draw border around cells
                ' Define pen
                Dim gridPen As New Pen(Color.Black)

                ' Set dot style for border line (you can also use DashStyle.Solid to create solid border lines.
                gridPen.DashStyle = Drawing2D.DashStyle.Dot
                y = MarginY
                ' A value of 0 means the table has not started, so the data starts below the last
                ' header row.
                If PlotStartRow = 0 Then
                    PlotStartRow = PlotEndHeaderRow + 1
                End If
                ' print the header row
                For i = PlotStartHeaderRow To PlotEndHeaderRow
                    x = MarginX ' set start row
                    ' Header cells start from the same PlotStartCol and use the same fit test as
                    ' the data rows, so the header stops at the same column as the data beneath
                    ' it. The test checks the next column's text width, without the 7.5 padding,
                    ' against the right edge.
                    For j = PlotStartCol To PlotData.GetUpperBound(1)
                        ' calculate cell rectangle
                        TmpRect = New Rectangle(x, y, CInt(ColWidth(j) + 7.5), TextHeight)

                        ' create a rectangle in which the text will be drawn
                        TmpRectangleF = New RectangleF(x + 2.5, y, ColWidth(j) + 5, TextHeight)

                        ' Draw rectangle (table cell).
                        e.Graphics.DrawRectangle(gridPen, TmpRect)

                        ' Draw text
                        e.Graphics.DrawString(PlotData(i, j), PrinterFont, Brushes.Black, TmpRectangleF)

                        ' increment x to next column
                        x = CInt(x + (ColWidth(j) + 7.5))

                        ' check to see if data fits on page
                        If j < PlotData.GetUpperBound(1) AndAlso
                        (x + ColWidth(j + 1) > MarginX + Areax) _
                        Then
                            ' there is not enough room for the next column on the page
                            ' go to the next row but beg at column 1
                            x = MarginX
                            ColFull = False
                            Exit For
                        End If
                    Next

                    ' increment y to next row
                    y = y + TextHeight
                Next
                ' Each printed row advances PlotStartRow so the next page resumes at the following
                ' row. EndPageCol records the last column that fit.
                For i = PlotStartRow To PlotData.GetUpperBound(0)
                    x = MarginX  ' set start row
                    For j = PlotStartCol To PlotData.GetUpperBound(1)
                        ' calculate cell rectangle
                        TmpRect = New Rectangle(x, y, CInt(ColWidth(j) + 7.5), TextHeight)

                        ' create a rectangle in which the text will be drawn
                        TmpRectangleF = New RectangleF(x + 2.5, y, ColWidth(j) + 5, TextHeight)

                        ' Draw rectangle (table cell).
                        e.Graphics.DrawRectangle(gridPen, TmpRect)

                        ' Draw text
                        e.Graphics.DrawString(PlotData(i, j), PrinterFont, Brushes.Black, TmpRectangleF)

                        ' increment x to next column
                        x = CInt(x + (ColWidth(j) + 7.5))

                        ' check to see if data fits on page
                        If j < PlotData.GetUpperBound(1) AndAlso
                        (x + ColWidth(j + 1) > MarginX + Areax) _
                        Then
                            ' there is not enough room for the next column on the page
                            ' go to the next row but beg at column 1
                            EndPageCol = j
                            x = MarginX
                            ColFull = False
                            Exit For
                        End If
                    Next

                    ' increment y to next row
                    y = y + TextHeight

                    PlotStartRow += 1

                    ' Stop when one more row of TextHeight would pass the bottom of the printable
                    ' area.
                    If y + TextHeight > MarginY + Areay Then
                        ' not enough room for another line
                        ' exit loop and start new page at row i
                        Exit For
                    End If
                Next

                gridPen.Dispose()

                ' A nonzero EndPageCol means some columns did not fit, so once every row of this
                ' column block is printed the next page continues with the column after it.
                ' EndPageRow is still 0 here, so through the
                ' PlotStartRow = 0 check the rows restart just below the header.
                If EndPageCol <> 0 Then
                    If PlotStartRow > PlotData.GetUpperBound(0) Then
                        PlotStartCol = EndPageCol + 1
                        PlotStartRow = EndPageRow
                    End If
                Else
                    ' PlotStartRow passes the last row once every row is printed, also when the
                    ' last row filled the page, and -1 marks the plot table as done.
                    If PlotStartRow > PlotData.GetUpperBound(0) And EndPageCol = 0 Then
                        PlotStartRow = -1
                    End If
                End If
            ElseIf HeatFlowStartRow <> -1 Then
                ' dimension array of column widths
                ReDim ColWidth(HeatFlowData.GetUpperBound(1))
                ' initialize column width array
                For i = 0 To HeatFlowData.GetUpperBound(1)
                    ColWidth(i) = 0
                Next

                ' get column widths
                For i = 0 To HeatFlowData.GetUpperBound(0)
                    For j = 0 To HeatFlowData.GetUpperBound(1)
                        If e.Graphics.MeasureString(HeatFlowData(i, j), PrinterFont).Width > ColWidth(j) Then
                            ColWidth(j) = CInt(e.Graphics.MeasureString(HeatFlowData(i, j), PrinterFont).Width)
                        End If
                        TextHeight = CInt(e.Graphics.MeasureString(HeatFlowData(i, j), PrinterFont).Height)
                    Next
                Next

                Dim TmpRect As Rectangle
                Dim TmpRectangleF As RectangleF

                ' Draw border around cells
                ' Define pen
                Dim gridPen As New Pen(Color.Black)

                ' Set dot style for border line (you can also use DashStyle.Solid to create solid border lines.
                gridPen.DashStyle = Drawing2D.DashStyle.Dot
                y = MarginY
                x = MarginX
                If HeatFlowStartRow = 0 Then
                    HeatFlowStartRow = HeatFlowEndHeaderRow + 1
                End If
                ' Both 0 (not started) and -1 mean the data columns start right after the header
                ' columns, which repeat at the left of every page.
                If HeatFlowStartCol = 0 Then
                    HeatFlowStartCol = HeatFlowEndHeaderCol + 1
                End If
                If HeatFlowStartCol = -1 Then
                    HeatFlowStartCol = HeatFlowEndHeaderCol + 1
                End If
                ' print the header row
                For i = HeatFlowStartHeaderRow To HeatFlowEndHeaderRow
                    x = MarginX ' set start row
                    For j = HeatFlowStartHeaderCol To HeatFlowEndHeaderCol
                        ' calculate cell rectangle
                        TmpRect = New Rectangle(x, y, CInt(ColWidth(j) + 7.5), TextHeight)

                        ' create a rectangle in which the text will be drawn
                        TmpRectangleF = New RectangleF(x + 2.5, y, ColWidth(j) + 5, TextHeight)

                        ' Draw rectangle (table cell).
                        e.Graphics.DrawRectangle(gridPen, TmpRect)

                        ' Draw text
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, TmpRectangleF)

                        ' increment x to next column
                        x = CInt(x + (ColWidth(j) + 7.5))

                        ' check to see if data fits on page
                        If j < HeatFlowData.GetUpperBound(1) AndAlso
                        (x + ColWidth(j + 1) > MarginX + Areax) _
                        Then
                            ' there is not enough room for the next column on the page
                            ' go to the next row but beg at column 1
                            x = MarginX
                            ColFull = False
                            Exit For
                        End If
                    Next
                    ' In header rows, the data columns continue on the same line right after the
                    ' header columns, starting at HeatFlowStartCol.
                    For j = HeatFlowStartCol To HeatFlowData.GetUpperBound(1)
                        ' calculate cell rectangle
                        TmpRect = New Rectangle(x, y, CInt(ColWidth(j) + 7.5), TextHeight)

                        ' create a rectangle in which the text will be drawn
                        TmpRectangleF = New RectangleF(x + 2.5, y, ColWidth(j) + 5, TextHeight)

                        ' Draw rectangle (table cell).
                        e.Graphics.DrawRectangle(gridPen, TmpRect)

                        ' Draw text
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, TmpRectangleF)

                        ' increment x to next column
                        x = CInt(x + (ColWidth(j) + 7.5))

                        ' check to see if data fits on page
                        If j < HeatFlowData.GetUpperBound(1) AndAlso
                        (x + ColWidth(j + 1) > MarginX + Areax) _
                        Then
                            ' there is not enough room for the next column on the page
                            ' go to the next row but beg at column 1
                            x = MarginX
                            ColFull = False
                            Exit For
                        End If
                    Next

                    ' increment y to next row
                    y = y + TextHeight
                Next
                ' Each data row draws the header columns first, then the data columns from
                ' HeatFlowStartCol. Either loop may set EndPageCol.
                For i = HeatFlowStartRow To HeatFlowData.GetUpperBound(0)
                    x = MarginX  ' set start row
                    For j = HeatFlowStartHeaderCol To HeatFlowEndHeaderCol
                        ' calculate cell rectangle
                        TmpRect = New Rectangle(x, y, CInt(ColWidth(j) + 7.5), TextHeight)

                        ' create a rectangle in which the text will be drawn
                        TmpRectangleF = New RectangleF(x + 2.5, y, ColWidth(j) + 5, TextHeight)

                        ' Draw rectangle (table cell).
                        e.Graphics.DrawRectangle(gridPen, TmpRect)

                        ' Draw text
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, TmpRectangleF)

                        ' increment x to next column
                        x = CInt(x + (ColWidth(j) + 7.5))

                        ' check to see if data fits on page
                        If j < HeatFlowData.GetUpperBound(1) AndAlso
                        (x + ColWidth(j + 1) > MarginX + Areax) _
                        Then
                            ' there is not enough room for the next column on the page
                            ' go to the next row but beg at column 1
                            EndPageCol = j
                            x = MarginX
                            ColFull = False
                            Exit For
                        End If
                    Next
                    For j = HeatFlowStartCol To HeatFlowData.GetUpperBound(1)
                        ' calculate cell rectangle
                        TmpRect = New Rectangle(x, y, CInt(ColWidth(j) + 7.5), TextHeight)

                        ' create a rectangle in which the text will be drawn
                        TmpRectangleF = New RectangleF(x + 2.5, y, ColWidth(j) + 5, TextHeight)

                        ' Draw rectangle (table cell).
                        e.Graphics.DrawRectangle(gridPen, TmpRect)

                        ' Draw text
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, TmpRectangleF)

                        ' increment x to next column
                        x = CInt(x + (ColWidth(j) + 7.5))

                        ' check to see if data fits on page
                        If j < HeatFlowData.GetUpperBound(1) AndAlso
                        (x + ColWidth(j + 1) > MarginX + Areax) _
                        Then
                            ' there is not enough room for the next column on the page
                            ' go to the next row but beg at column 1
                            EndPageCol = j
                            x = MarginX
                            ColFull = False
                            Exit For
                        End If
                    Next

                    ' increment y to next row
                    y = y + TextHeight

                    HeatFlowStartRow += 1

                    If y + TextHeight > MarginY + Areay Then
                        ' not enough room for another line
                        ' exit loop and start new page at row i
                        Exit For
                    End If
                Next
                gridPen.Dispose()

                ' Same rule for the heat-flow table: once every row is printed, a HeatFlowStartRow
                ' of 0 makes the next page restart the rows after the header rows, beginning at the
                ' next block of columns.
                If EndPageCol <> 0 Then
                    If HeatFlowStartRow > HeatFlowData.GetUpperBound(0) Then
                        HeatFlowStartCol = EndPageCol + 1
                        HeatFlowStartRow = EndPageRow
                    End If
                Else
                    If HeatFlowStartRow > HeatFlowData.GetUpperBound(0) And EndPageCol = 0 Then
                        HeatFlowStartRow = -1
                    End If
                End If
            End If

            ' Finishing needs both tables at -1 and a page past the first. CurPage and the start
            ' rows and columns go back to 0 so the same document can be printed again, beginning
            ' with the images.
            If CurPage > 0 And PlotStartRow = -1 And HeatFlowStartRow = -1 Then
                e.HasMorePages = False
                CurPage = 0
                PlotStartRow = 0
                HeatFlowStartRow = 0
                PlotStartCol = 0
                HeatFlowStartCol = 0
            ElseIf PlotStartRow >= 0 And EndPageCol <> 0 Then
                e.HasMorePages = True
                CurPage += 1
            ElseIf PlotStartRow >= 0 And EndPageCol = 0 Then
                e.HasMorePages = True
                CurPage += 1
            ElseIf PlotStartRow = -1 And HeatFlowStartRow >= 0 And EndPageCol <> 0 Then
                e.HasMorePages = True
                CurPage += 1
            ElseIf PlotStartRow = -1 And HeatFlowStartRow >= 0 And EndPageCol = 0 Then
                e.HasMorePages = True
                CurPage += 1
            End If

            Exit Sub

PrintErr:
            MsgBox("Error in Printing")
            CurPage = 0
            PlotStartRow = 0
            HeatFlowStartRow = 0
            PlotStartCol = 0
            HeatFlowStartCol = 0
        End Sub

        ''' <summary>
        ''' QueryPageSettings is raised before each page, so orientation is chosen page by page.
        ''' HeatFlowStartRow stays 0 until the heat-flow table is finished, so the plot-table pages
        ''' are landscape too. OnPrintPage swaps the area to match.
        ''' </summary>
        Protected Overrides Sub OnQueryPageSettings(ByVal e As System.Drawing.Printing.QueryPageSettingsEventArgs)
            ' set to landscape mode. Reports with only a few columns need to be printed on landscape paper
            ' The plot plots can be portrait mode
            If CurPage = 0 Or HeatFlowStartRow <> -1 Then
                With e.PageSettings
                    .Landscape = True
                End With
            Else
                With e.PageSettings
                    .Landscape = False
                End With
            End If

        End Sub

    End Class
End Class
End Namespace
