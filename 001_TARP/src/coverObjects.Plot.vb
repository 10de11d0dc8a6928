Imports TARP.Plotting

Namespace TARP
Partial Public Class coverObjects

    Public Sub DefinePlot(Optional ByVal Xmin As Single = 0, Optional ByVal Xmax As Single = 0, Optional ByVal Ymin As Single = 0, Optional ByVal Ymax As Single = 0, Optional ByVal Title As String = " ", Optional ByVal Y2Min As Single = 0, Optional ByVal Y2Max As Single = 0, Optional ByVal XDivisions As Single = 0, Optional ByVal YDivisions As Single = 0)
        'Defines the plot object and defines dimensions based
        'on PlotData (and limits provided in Xmin..Ymax)
        'inputs:
        '    Xmin    Minimum value to plot for X Axis
        '    Xmax    Maximum value to plot for X Axis
        '    Ymin    Minimum value to plot for primary Y Axis
        '    Ymax    Maximum value to plot for primary Y Axis
        '    Title   Text to print in center of plot above the data area.
        '    Y2Min    Minimum value to plot for secondary Y Axis
        '    Y2Max    Maximum value to plot for secondary Y Axis
        On Error GoTo ErrorHandler


        If IsNothing(Title) Then Title = ""

        'Allow for situation where the user passes a blank name.
        If Title.Trim = "" Then Title = " "

        On Error GoTo ErrorHandler
        Dim SecondaryAxis As Boolean = False
        Dim NumSeries As Integer
        Dim EndRow As Integer
        Dim xMminR As Single
        Dim xMaxR As Single
        Dim yMinR As Single
        Dim yMaxR As Single
        If Not IsNothing(PlotData) Then
            ' PlotData layout: column 1 holds the X values and column j + 1 holds series j. Header
            ' rows: 1 is the "Yes" visibility flag, 2 is the line colour, 3 is the line type, 4 is
            ' "Pri" or "Sec" for the axis, and 5 is the name.
            NumSeries = PlotData.GetUpperBound(1) - 1
            EndRow = PlotData.GetUpperBound(0) - 1
        Else
            NumSeries = -1
            EndRow = 0
        End If
        ' When PlotData is Nothing, NumSeries = -1 makes every series loop below run zero times.
        Dim StartRow As Integer = EndRow

        'Configuration is such that each x value will be a row in the PlotData
        'array and various columns will define y values for various series.
        CoverPlot.XAxis = New Plotting.PlotAxis
        CoverPlot.YAxis = New Plotting.PlotAxis
        CoverPlot.PlotTitle = Title 'Set the title.

        'Loop through and create the first axis series.
        ReDim CoverPlot.Series(NumSeries) 'Tell the Series object to be an array to contain multiple series
        For i As Integer = 0 To NumSeries
            CoverPlot.Series(i) = New Plotting.PlotSeries
        Next

        'We need to look into the Array, up the columns to the row number 4.  If an 
        'item exists with the value "Sec" then we'll need a secondary axis
        For j As Integer = 1 To NumSeries ' Columns
            Dim sTemp As String = PlotData(4, j + 1)
            If sTemp = "Sec" Then
                If PlotData(1, j + 1) = "Yes" Then
                    SecondaryAxis = True
                    Exit For
                End If
            End If
        Next
        If SecondaryAxis = True Then
            CoverPlot.YSecAxis = New Plotting.PlotAxis
            CoverPlot.HasSeriesOnSecAxis = True
        Else
            CoverPlot.HasSeriesOnSecAxis = False
        End If

        ' Scans upward from EndRow - 1 for the first row of the last run of X values that do not
        ' decrease. The run ends where X is smaller than the row above it or the row above is not
        ' numeric. rowtag stays -1 if no such row is found.
        Dim rowtag As Integer = -1
        For i As Integer = EndRow - 1 To 1 Step -1 '  Rows
            If IsNumeric(PlotData(i, 1)) Then       'Skip ahead if nothing there
                If IsNumeric(PlotData(i - 1, 1)) Then       'Make sure it's relative
                    If CSng(PlotData(i, 1)) < CSng(PlotData(i - 1, 1)) Then
                        rowtag = i
                        Exit For
                    End If
                Else
                    rowtag = i
                    Exit For
                End If
            End If
        Next i

        ' Sentinels for the min/max search. If they are still unchanged after the loop, no visible
        ' series contributed data.
        xMminR = 1000000
        xMaxR = -1000000
        yMinR = 1000000
        yMaxR = -1000000

        Dim y2MinR As Single = 1000000
        Dim Y2MaxR As Single = -1000000


        For j As Integer = 1 To NumSeries
            ReDim CoverPlot.Series(j - 1).XData(EndRow - rowtag)
            ReDim CoverPlot.Series(j - 1).YData(EndRow - rowtag)
            CoverPlot.Series(j - 1).LineColor = PlotData(2, j + 1)
            CoverPlot.Series(j - 1).LineType = PlotData(3, j + 1)
            CoverPlot.Series(j - 1).Name = PlotData(5, j + 1)


            'Check for nonrelative entry
            If rowtag = -1 Then 'We have the problem of non sequential
                CoverPlot.XAxis.StartValue = -1
                CoverPlot.XAxis.EndValue = -1
                CoverPlot.YAxis.StartValue = -1
                CoverPlot.YAxis.EndValue = -1

                GoTo NoPlot
            End If


            For i As Integer = rowtag To EndRow        'Loop through all rows
                If PlotData(1, j + 1) = "Yes" Then
                    If j = 1 Or 1 = 1 Then
                        If CSng(PlotData(i, 1)) > xMaxR Then        'Look through X values only...
                            xMaxR = PlotData(i, 1)
                        End If
                        If CSng(PlotData(i, 1)) < xMminR Then
                            xMminR = PlotData(i, 1)
                        End If
                    End If
                    CoverPlot.Series(j - 1).XData(i - rowtag) = PlotData(i, 1) 'Tell the row to listen to items in Row 1
                    CoverPlot.Series(j - 1).YData(i - rowtag) = PlotData(i, j + 1) 'The items will be listed in this row
                    CoverPlot.Series(j - 1).Visible = True
                    If PlotData(4, j + 1) = "Pri" Then
                        'For doing mins and maxes..all series
                        If CSng(PlotData(i, j + 1)) > yMaxR Then
                            yMaxR = PlotData(i, j + 1)     'Find max value in series
                        End If
                        If CSng(PlotData(i, j + 1)) < yMinR Then
                            yMinR = (PlotData(i, j + 1))    'Find min value in series
                        End If
                    Else
                        If PlotData(4, j + 1) = "Sec" Then
                            If CSng(PlotData(i, j + 1)) > Y2MaxR Then
                                Y2MaxR = PlotData(i, j + 1)
                            End If
                            If CSng(PlotData(i, j + 1)) < y2MinR Then
                                y2MinR = PlotData(i, j + 1)
                            End If
                            CoverPlot.Series(j - 1).PlotOnSecAxis = True
                        End If
                    End If
                Else
                    CoverPlot.Series(j - 1).Visible = False
                End If
            Next i
        Next j
        ' Limits count as given if any of Xmin..Ymax is nonzero, and then all four replace the
        ' data range. Y2Min/Y2Max are used only when they enclose the data range on both ends.
        If Not (Xmin = 0 And Xmax = 0 And Ymin = 0 And Ymax = 0) Then
            If CoverPlot.HasSeriesOnSecAxis Then
                If Y2Max > Y2MaxR And Y2Min < y2MinR Then
                    Y2MaxR = Y2Max
                    y2MinR = Y2Min
                End If
            End If
            xMminR = Xmin
            xMaxR = Xmax
            yMinR = Ymin
            yMaxR = Ymax
        Else
            If xMminR = 1000000 And xMaxR = -1000000 And yMinR = 1000000 And yMaxR = -1000000 And
                    y2MinR = 1000000 And Y2MaxR = -1000000 Then
                Exit Sub 'No series were satisfied and ready to plot...
            End If
        End If

        If Me.CoverPlot.HasSeriesOnSecAxis = True Then
            ' A flat secondary range is widened by 0.1 each way so it does not have zero height.
            If Y2MaxR = y2MinR Then
                Y2MaxR = Y2MaxR + 0.1
                y2MinR = y2MinR - 0.1
            End If
        End If


        ' With every visible series on the secondary axis, the primary axis takes the secondary range.
        If yMinR = 1000000 And yMaxR = -1000000 Then
            yMinR = y2MinR
            yMaxR = Y2MaxR
        End If

        Dim majorx As Single
        Dim majory As Single
        majorx = xMaxR - xMminR     'What's the x difference?
        majory = yMaxR - yMinR      'What's the y difference?
        If majorx < 0 Then
            Exit Sub   'Do we have an error?
        End If
        If majory < 0 Then
            Exit Sub   'Do we have an error? 2
        End If
        ' A flat X range is widened by 1 each way before the spacing is derived.
        If xMaxR = xMminR Then
            majorx = 1
            xMaxR = xMaxR + majorx
            xMminR = xMminR - majorx
        End If
        ' A flat primary range is widened by 1 each way before the spacing is derived.
        If yMaxR = yMinR Then
            majory = 1
            yMaxR = yMaxR + majory
            yMinR = yMinR - majory
        End If
        Dim facx As Single = 1 'Declare the factor of x
        Dim facy As Single = 1 'Declare the factor of y
        ' Infinity divided by 10 stays infinite, so the loop below would never end.
        If Single.IsPositiveInfinity(majorx) Then
            Exit Sub
        End If
        ' Spacing is about one tenth of the range, rounded to one significant digit. Range 37:
        ' 0.37 with factor 100, rounded to 0.4, gives a spacing of 4. Math.Round uses banker's
        ' rounding by default, so 0.25 becomes 0.2.
        If majorx >= 1 Then         'Is the difference 1 or higher
            While majorx >= 1       'Repeat as long as it's 1 or higher
                majorx = majorx / 10    'Make it smaller and smaller by 10
                facx *= 10          'Update the factor for future multiplication and division
            End While
            majorx = Math.Round(majorx, 1)
            majorx = majorx * facx / 10
            'Calculate the finalized number based on the factors

        ElseIf majorx < 1 Then      'If it was not a 1 or higher
            While majorx < 1        'While the major x is less than 1
                majorx *= 10        'Increase by multiples of 10
                facx = facx / 10    'modify the factor
            End While
            majorx = Math.Round(majorx, 0)
            majorx = majorx * facx / 10   'Calculate the x parameter
        End If

        ' Same guard as for X: an infinite range would keep the loop below running forever.
        If Single.IsPositiveInfinity(majory) Then
            Exit Sub
        End If

        'Number determination steps 3 and 4 for y
        If majory >= 1 Then         'Is the difference 1 or higher
            While majory >= 1       'Repeat as long as it's 1 or higher
                majory = majory / 10    'Make it smaller and smaller by 10
                facy *= 10          'Update the factor for further division                
            End While
            majory = Math.Round(majory, 1)
            majory = majory * facy / 10 'Rectify the number back based on factor
        ElseIf majory < 1 Then
            While majory < 1        'While the y is less than 1
                majory = majory * 10    'Increase by mult of 10
                facy = facy / 10    'Update factors
            End While
            majory = Math.Round(majory, 0)
            majory = majory * facy / 10 'Calculate the y parameter
        End If

        ' Caller-supplied divisions override the computed spacing before the ends are snapped, so
        ' the ends align to the caller's spacing.
        If Not XDivisions = 0 Then majorx = XDivisions
        If Not YDivisions = 0 Then majory = YDivisions

        'Determine max and min, because we don't want the graphic on the 
        'edge of the graph.  Will add or subtract one remainder.  At this
        'point we have the determined majorx which we can use.  
        'Steps 1 and 2 on WikiHow
        xMminR = Int(xMminR / majorx) * majorx
        ' The maximum is rounded up to the next multiple of the spacing, with 0.0001 tolerance so
        ' an exact multiple is not pushed one step further. Max 37 with spacing 4: 9.25 becomes
        ' 10, giving 40.
        xMaxR = (Int(xMaxR / majorx) + IIf((Math.Abs(xMaxR / majorx - Int(xMaxR / majorx)) < 0.0001), 0, 1)) * majorx
        ' Int floors toward negative infinity, so negative minimums move down. -3 with spacing 4
        ' gives -4.
        yMinR = Int(yMinR / majory) * majory
        ' Here the same tolerance as for X is used.
        yMaxR = (Int(yMaxR / majory) + IIf((Math.Abs(yMaxR / majory - Int(yMaxR / majory)) < 0.0001), 0, 1)) * majory
        CoverPlot.XAxis.StartValue = xMminR
        CoverPlot.XAxis.MajorDivision = majorx
        CoverPlot.XAxis.EndValue = xMaxR
        CoverPlot.YAxis.StartValue = yMinR
        CoverPlot.YAxis.MajorDivision = majory
        CoverPlot.YAxis.EndValue = yMaxR
        If CoverPlot.HasSeriesOnSecAxis Then
            CoverPlot.YSecAxis.StartValue = y2MinR
            CoverPlot.YSecAxis.MajorDivision = 0
            CoverPlot.YSecAxis.EndValue = Y2MaxR
        End If

Exit Sub    'Exit without error

' Any runtime error in the method lands here and is reported in a message box instead of being
' raised to the caller.
ErrorHandler:
        MsgBox("Error in coverObjects.DefinePlot Method:" & Err.Description)
        Exit Sub

NoPlot:
        Exit Sub

    End Sub
    Public Sub DrawPlot(ByVal e As System.Drawing.Graphics)
        'Public interface for drawing plot passed from calling
        'application.
        On Error GoTo ErrorHandler
        If IsNothing(CoverPlot.XAxis) OrElse IsNothing(CoverPlot.YAxis) Then Exit Sub
        ' All four -1 values are the marker DefinePlot sets when no usable X run was found.
        If CoverPlot.XAxis.StartValue = -1 AndAlso CoverPlot.XAxis.EndValue = -1 AndAlso
         CoverPlot.YAxis.StartValue = -1 AndAlso CoverPlot.YAxis.EndValue = -1 Then Exit Sub
        CoverPlot.DrawPlot(e)        'Draw the plot
        Exit Sub
ErrorHandler:
        MsgBox("Error in coverObjects.DrawPlot Method:" & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns {x, primary y, secondary y}. Index 2 stays -9999 unless DataArea2Rect is set.
    ''' </summary>
    Public Function GetPlotCoords(ByVal x As Single, ByVal y As Single) As Single()
        'Takes the point in terms of screen x and y coordinates
        'and assigns the plot x and y coordinates.
        'The only tricky part is knowing which y to use if more than
        'one exists.  This is handled with the hassecondseries variable and
        'data_area2rect
        Dim xPos As Single
        Dim yPos As Single
        ' The screen point is normalised to 0..1 across PlotAreaRect, then mapped onto
        ' DataAreaRect. Points outside are clamped to the nearest edge.
        xPos = x - CoverPlot.PlotAreaRect.Left
        yPos = y - CoverPlot.PlotAreaRect.Top
        xPos = xPos / CoverPlot.PlotAreaRect.Width
        yPos = yPos / CoverPlot.PlotAreaRect.Height
        Dim Coords As Single() = {0, 0, -9999}

        'figure out x
        If xPos < 0 Then
            Coords(0) = CoverPlot.DataAreaRect.Left
        ElseIf xPos > 1 Then
            Coords(0) = CoverPlot.DataAreaRect.Left + CoverPlot.DataAreaRect.Width
        Else
            Coords(0) = (xPos * CoverPlot.DataAreaRect.Width) + CoverPlot.DataAreaRect.Left
        End If

        'figure out y


        If yPos < 0 Then
            Coords(1) = CoverPlot.DataAreaRect.Top + CoverPlot.DataAreaRect.Height  'Primary Y axis
            If Not IsNothing(CoverPlot.DataArea2Rect) Then
                Coords(2) = CoverPlot.DataArea2Rect.Top + CoverPlot.DataArea2Rect.Height    'Secondary Y Axis
            End If

        ElseIf yPos > 1 Then
            Coords(1) = CoverPlot.DataAreaRect.Top        'Primary Y axis
            If Not IsNothing(CoverPlot.DataArea2Rect) Then
                Coords(2) = CoverPlot.DataArea2Rect.Top    'Secondary Y Axis
            End If

        Else
            ' Screen y grows downward, so 1 - yPos flips it. yPos 0, the top of the plot area,
            ' maps to Top + Height.
            Coords(1) = ((1 - yPos) * CoverPlot.DataAreaRect.Height) + CoverPlot.DataAreaRect.Top     'Primary Y axis
            If Not IsNothing(CoverPlot.DataArea2Rect) Then
                Coords(2) = ((1 - yPos) * CoverPlot.DataArea2Rect.Height) + CoverPlot.DataArea2Rect.Top     'Secondary Y Axis
            End If

        End If

        GetPlotCoords = Coords

    End Function

End Class
End Namespace
