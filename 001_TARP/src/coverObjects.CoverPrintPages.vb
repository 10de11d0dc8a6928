' Prints a cover report one page at a time: an optional plot image, an optional heat-map image,
' then the PlotData table and the HeatFlowData table, each split over as many pages as needed.
' OnPrintPage draws one page per call and keeps its place between calls in shared fields (CurPage,
' PlotStartRow/Col, HeatFlowStartRow/Col). A start row of 0 means that table has not begun, and -1
' means it is finished. Setting HasMorePages makes the print framework call it again, and at the
' end those fields are reset so the next job starts fresh. OnQueryPageSettings runs before each
' page and picks the orientation from the same state.
Imports System.Drawing.Printing


Namespace TARP
Partial Public Class coverObjects

    Partial Public Class CoverPrint
        Inherits PrintDocument

        'Printing
        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Raises the PrintPage event first, so any handlers attached to this document still
            ' run before this page is drawn.
            MyBase.OnPrintPage(e)
            'we will use these arrays to save the column widths that have to be printed
            On Error GoTo PrintError
            Dim colwidths() As Integer
            Dim format As StringFormat
            Dim i, j, maxheight, hmaxheight, rowcount, prevcol, currcol, currrow, phrow, chrow, maxlinespage, pageheight, pagewidth, leftmargin, topmargin, headercount, Status As Integer
            Dim sizeF As SizeF
            Dim EndFlag As Boolean = False
            currcol = 0
            currrow = 0

            ' Margins are forced to 25 on every page before being read below, so the printable
            ' area ignores whatever margins the caller set.
            e.PageSettings.Margins.Left = 25
            e.PageSettings.Margins.Top = 25
            e.PageSettings.Margins.Right = 25
            e.PageSettings.Margins.Bottom = 25

            With e.PageSettings
                ' PaperSize is in hundredths of an inch; an 850 x 1100 sheet gives pagewidth 800
                ' and pageheight 1050.
                pageheight = .PaperSize.Height - .Margins.Top - .Margins.Bottom
                pagewidth = .PaperSize.Width - .Margins.Left - .Margins.Right
                leftmargin = .Margins.Left
                topmargin = .Margins.Top
            End With
            ' The paper size is not rotated by Landscape, so the two are swapped here: the 800 x
            ' 1050 area above becomes 1050 wide and 800 high.
            If e.PageSettings.Landscape = True Then
                Dim tmp As Integer
                tmp = pageheight
                pageheight = pagewidth
                pagewidth = tmp
            End If
            maxlinespage = CInt(pageheight / PrinterFont.Height)

            Dim marginBounds As RectangleF

            ' Both images are stretched to fill this whole printable rectangle.
            marginBounds = New RectangleF(leftmargin, topmargin, _
                 pagewidth, pageheight)

            format = New StringFormat(StringFormatFlags.LineLimit)

            ' The plot image takes all of page 0 when its path is set and Dir finds the file;
            ' PlotStartRow is reset to 0 so the table starts with its header on a later page.
            If CurPage = 0 And PlotImage <> "" And Dir(PlotImage) <> "" Then
                Dim plotImg As Image = Image.FromFile(PlotImage)
                e.Graphics.DrawImage(plotImg, marginBounds)
                ' Disposing releases the file that Image.FromFile keeps open.
                plotImg.Dispose()
                PlotStartRow = 0
            ElseIf CurPage <= 1 And (CurPage = 0 Or (PlotImage <> "" And Dir(PlotImage) <> "")) And HeatMapImage <> "" And Dir(HeatMapImage) <> "" Then
                Dim heatImg As Image = Image.FromFile(HeatMapImage)
                e.Graphics.DrawImage(heatImg, marginBounds)
                heatImg.Dispose()
                PlotStartRow = 0
            ElseIf PlotStartRow <> -1 Then
                ' Widths are measured over every row, including rows already printed, so each
                ' column keeps the same width on every page.
                ReDim colwidths(PlotData.GetUpperBound(1))
                'load an array with the max width of every column. 
                For j = 0 To PlotData.GetUpperBound(1)
                    colwidths(j) = 0
                Next j
                For i = 0 To PlotData.GetUpperBound(0)
                    'find max width of the column.
                    For j = 0 To PlotData.GetUpperBound(1)
                        sizeF = e.Graphics.MeasureString(PlotData(i, j), PrinterFont)
                        If sizeF.Width > colwidths(j) Then
                            colwidths(j) = e.Graphics.MeasureString(PlotData(i, j), PrinterFont).Width
                        End If
                        sizeF = e.Graphics.MeasureString(PlotData(i, j), PrinterFont)
                        ' maxheight ends up as the height of the last cell measured and is used as
                        ' the height of every row.
                        maxheight = sizeF.Height
                    Next

                Next

                Dim mypen As New Pen(Drawing.Color.Black)
                mypen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                currrow = topmargin
                'Print Header
                If PlotStartRow = 0 Then
                    ' 0 means the table has not started, so the first body row is the one after
                    ' the header rows.
                    PlotStartRow = PlotEndHeaderRow + 1
                End If
                ' rowcount remembers this page's first row so the same rows can be printed again
                ' for columns that did not fit.
                rowcount = PlotStartRow
                For i = PlotStartHeaderRow To PlotEndHeaderRow
                    currcol = leftmargin
                    ' Header rows are printed on every page, starting from the same column as the
                    ' body rows.
                    For j = PlotStartCol To PlotData.GetUpperBound(1)
                        ' Each cell is its widest text plus 7.5 of padding, drawn with a dotted
                        ' pen, and the text is inset 2.5 from the left edge.
                        Dim myRect As New Rectangle(currcol, currrow, colwidths(j) + 7.5, maxheight)     '<- Creates new rectangle of values
                        Dim rectF2 As New RectangleF(currcol + 2.5, currrow, colwidths(j) + 5, maxheight)
                        e.Graphics.DrawRectangle(mypen, myRect)
                        e.Graphics.DrawString(PlotData(i, j), PrinterFont, Brushes.Black, rectF2)
                        currcol = currcol + (colwidths(j) + 7.5)
                        If j < PlotData.GetUpperBound(1) Then
                            ' The row stops when the next column would pass the right edge: with
                            ' leftmargin 25 and pagewidth 800, currcol 700 and a next width of 130
                            ' give 830 > 825, so that column moves to a later page. The check
                            ' leaves out the next column's 7.5 padding.
                            If currcol + colwidths(j + 1) > leftmargin + pagewidth Then
                                currcol = leftmargin
                                Exit For
                            End If
                        End If
                    Next j
                    currrow = currrow + maxheight
                Next
                'End Header
                For i = PlotStartRow To PlotData.GetUpperBound(0)
                    'print the inner fields.
                    currcol = leftmargin
                    For j = PlotStartCol To PlotData.GetUpperBound(1)
                        Dim myRect As New Rectangle(currcol, currrow, colwidths(j) + 7.5, maxheight)     '<- Creates new rectangle of values
                        Dim rectF2 As New RectangleF(currcol + 2.5, currrow, colwidths(j) + 5, maxheight)
                        e.Graphics.DrawRectangle(mypen, myRect)
                        e.Graphics.DrawString(PlotData(i, j), PrinterFont, Brushes.Black, rectF2)
                        currcol = currcol + (colwidths(j) + 7.5)
                        If j < PlotData.GetUpperBound(1) Then
                            If currcol + colwidths(j + 1) > leftmargin + pagewidth Then
                                ' prevcol keeps the last column that fitted; it stays 0 when every
                                ' column fits, and the code after the loop depends on that.
                                prevcol = j
                                currcol = leftmargin
                                Exit For
                            End If
                        End If
                    Next j
                    currrow = currrow + maxheight
                    ' Counting each printed row lets the next page carry on after it.
                    PlotStartRow += 1
                    ' Stop once another row of maxheight would pass the bottom of the printable
                    ' area.
                    If currrow + maxheight > topmargin + pageheight Then Exit For
                Next
                mypen.Dispose()
                ' Some columns were cut off, so the next page prints the same rows again from the
                ' first column that did not fit, with the header repeated.
                If prevcol <> 0 Then
                    PlotStartCol = prevcol + 1
                    PlotStartRow = rowcount
                Else
                    PlotStartCol = 0
                    ' PlotStartRow only passes the upper bound once every row has been printed.
                    If PlotStartRow > PlotData.GetUpperBound(0) And prevcol = 0 Then
                        ' -1 marks the plot table done, so the next page moves on to the heat-flow
                        ' table.
                        PlotStartRow = -1
                    End If
                End If
            ElseIf HeatFlowStartRow <> -1 Then
                ' Same layout as the plot table, except that columns HeatFlowStartHeaderCol to
                ' HeatFlowEndHeaderCol are label columns printed at the left of every row on every
                ' page, followed by as many data columns from HeatFlowStartCol as fit.
                ReDim colwidths(HeatFlowData.GetUpperBound(1))
                'load an array with the max width of every column. 
                For j = 0 To HeatFlowData.GetUpperBound(1)
                    colwidths(j) = 0
                Next j
                For i = 0 To HeatFlowData.GetUpperBound(0)
                    'find max width of the column.
                    For j = 0 To HeatFlowData.GetUpperBound(1)
                        sizeF = e.Graphics.MeasureString(HeatFlowData(i, j), PrinterFont)
                        If sizeF.Width > colwidths(j) Then
                            colwidths(j) = e.Graphics.MeasureString(HeatFlowData(i, j), PrinterFont).Width
                        End If
                        sizeF = e.Graphics.MeasureString(HeatFlowData(i, j), PrinterFont)
                        maxheight = sizeF.Height
                    Next

                Next

                Dim mypen As New Pen(Drawing.Color.Black)
                mypen.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                currrow = topmargin
                currcol = leftmargin
                'Print Header

                If HeatFlowStartRow = 0 Then
                    HeatFlowStartRow = HeatFlowEndHeaderRow + 1
                End If
                ' Status holds this page's first row, playing the same role as rowcount above.
                Status = HeatFlowStartRow

                ' 0 and -1 both mean the data columns start just after the label columns.
                If HeatFlowStartCol = 0 Then
                    HeatFlowStartCol = HeatFlowEndHeaderCol + 1
                End If
                If HeatFlowStartCol = -1 Then
                    HeatFlowStartCol = HeatFlowEndHeaderCol + 1
                End If
                For i = HeatFlowStartHeaderRow To HeatFlowEndHeaderRow
                    currcol = leftmargin

                    For j = HeatFlowStartHeaderCol To HeatFlowEndHeaderCol
                        Dim myRect As New Rectangle(currcol, currrow, colwidths(j) + 7.5, maxheight)     '<- Creates new rectangle of values
                        Dim rectF2 As New RectangleF(currcol + 2.5, currrow, colwidths(j) + 5, maxheight)
                        e.Graphics.DrawRectangle(mypen, myRect)
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, rectF2)
                        currcol = currcol + (colwidths(j) + 7.5)
                        If j < HeatFlowData.GetUpperBound(1) Then
                            If currcol + colwidths(j + 1) > leftmargin + pagewidth Then
                                currcol = leftmargin
                                Exit For
                            End If
                        End If
                    Next j
                    ' Data columns continue on the same line from where the label columns ended.
                    For j = HeatFlowStartCol To HeatFlowData.GetUpperBound(1)
                        Dim myRect As New Rectangle(currcol, currrow, colwidths(j) + 7.5, maxheight)     '<- Creates new rectangle of values
                        Dim rectF2 As New RectangleF(currcol + 2.5, currrow, colwidths(j) + 5, maxheight)
                        e.Graphics.DrawRectangle(mypen, myRect)
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, rectF2)
                        currcol = currcol + (colwidths(j) + 7.5)
                        If j < HeatFlowData.GetUpperBound(1) Then
                            If currcol + colwidths(j + 1) > leftmargin + pagewidth Then
                                currcol = leftmargin
                                Exit For
                            End If
                        End If
                    Next j
                    currrow = currrow + maxheight
                Next
                'End Header
                For i = HeatFlowStartRow To HeatFlowData.GetUpperBound(0)
                    'print the inner fields.
                    currcol = leftmargin
                    For j = HeatFlowStartHeaderCol To HeatFlowEndHeaderCol
                        Dim myRect As New Rectangle(currcol, currrow, colwidths(j) + 7.5, maxheight)     '<- Creates new rectangle of values
                        Dim rectF2 As New RectangleF(currcol + 2.5, currrow, colwidths(j) + 5, maxheight)
                        e.Graphics.DrawRectangle(mypen, myRect)
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, rectF2)
                        currcol = currcol + (colwidths(j) + 7.5)
                        If j < HeatFlowData.GetUpperBound(1) Then
                            If currcol + colwidths(j + 1) > leftmargin + pagewidth Then
                                ' prevcol can also be set while the label columns are printed.
                                prevcol = j
                                currcol = leftmargin
                                Exit For
                            End If
                        End If
                    Next j
                    For j = HeatFlowStartCol To HeatFlowData.GetUpperBound(1)
                        Dim myRect As New Rectangle(currcol, currrow, colwidths(j) + 7.5, maxheight)     '<- Creates new rectangle of values
                        Dim rectF2 As New RectangleF(currcol + 2.5, currrow, colwidths(j) + 5, maxheight)
                        e.Graphics.DrawRectangle(mypen, myRect)
                        e.Graphics.DrawString(HeatFlowData(i, j), PrinterFont, Brushes.Black, rectF2)
                        currcol = currcol + (colwidths(j) + 7.5)
                        If j < HeatFlowData.GetUpperBound(1) Then
                            If currcol + colwidths(j + 1) > leftmargin + pagewidth Then
                                prevcol = j
                                currcol = leftmargin
                                Exit For
                            End If
                        End If
                    Next j
                    currrow = currrow + maxheight
                    HeatFlowStartRow += 1
                    If currrow + maxheight > topmargin + pageheight Then Exit For
                Next
                mypen.Dispose()
                If prevcol <> 0 Then
                    HeatFlowStartCol = prevcol + 1
                    ' Columns remain, so the next page repeats this page's rows from Status with
                    ' the next data columns; the label columns repeat too.
                    HeatFlowStartRow = Status
                Else
                    HeatFlowStartCol = 0
                    If HeatFlowStartRow > HeatFlowData.GetUpperBound(0) And prevcol = 0 Then
                        ' -1 marks the heat-flow table done, which lets the check below end the
                        ' job.
                        HeatFlowStartRow = -1
                    End If
                End If
            End If
            ' The job ends only after page 0 and with both tables marked -1; the fields are reset
            ' so a new print starts with the images again.
            If CurPage > 0 And PlotStartRow = -1 And HeatFlowStartRow = -1 Then
                e.HasMorePages = False
                CurPage = 0
                PlotStartRow = 0
                HeatFlowStartRow = 0
            ElseIf PlotStartRow >= 0 And prevcol <> 0 Then
                e.HasMorePages = True
                CurPage += 1
            ElseIf PlotStartRow >= 0 And prevcol = 0 Then
                e.HasMorePages = True
                CurPage += 1
            ElseIf PlotStartRow = -1 And HeatFlowStartRow >= 0 And prevcol <> 0 Then
                e.HasMorePages = True
                CurPage += 1
            ElseIf PlotStartRow = -1 And HeatFlowStartRow >= 0 And prevcol = 0 Then
                e.HasMorePages = True
                CurPage += 1
            End If
            Exit Sub
PrintError:
            ' On any error the job stops and every paging field goes back to its starting value,
            ' so the next print begins from page 0.
            MsgBox("Error in Printing")
            e.HasMorePages = False
            CurPage = 0
            PlotStartRow = 0
            HeatFlowStartRow = 0
            PlotStartCol = 0
            HeatFlowStartCol = 0
        End Sub

        'horizontal mode
        Protected Overrides Sub OnQueryPageSettings(ByVal e As QueryPageSettingsEventArgs)
            ' Runs before each page, so CurPage is the page about to print: page 0, and every page
            ' while HeatFlowStartRow is not -1, is landscape, otherwise portrait. OnPrintPage
            ' swaps its width and height to match.
            If CurPage = 0 Or HeatFlowStartRow <> -1 Then
                e.PageSettings.Landscape = True
            Else
                e.PageSettings.Landscape = False
            End If

        End Sub

    End Class

End Class
End Namespace
