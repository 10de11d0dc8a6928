' Builds Excel strip-chart worksheets from the session's strip-chart definitions, one worksheet
' per definition holding several stacked XY scatter charts. For each chart position it scans the
' series of the definition to find time and value extremes in the source datasets, rounds them
' outward to grid steps, then searches each assigned series' dataset for the node, group or
' parameter and adds a series whose X and Y values point at row ranges on the dataset's source
' sheet. A second search over the same lists applies sparse markers, after which axes, legend and
' plot area are sized and the chart is embedded and stacked on the worksheet. Log lines written at
' every step double as the checkpoint reported by the error handler.
Option Strict Off
Option Explicit On

Imports OpenTDv63

Imports Microsoft.VisualBasic


Imports System.IO.Path
Imports System.Drawing.Color
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports System.IO.Compression
Imports System.IO.Compression.ZipFile

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


#Region "Add-in Control Function"

    ''' <summary>
    ''' Expects tarpStripCharts, tarpDataSets, the style lookup tables and LogStream to be filled
    ''' before the call; LogStream is written on the normal path without a null check. When
    ''' FormOutput is True, Status and Progress are used directly, so both must be passed.
    ''' LeftColumnCount is added to every column number in the series references built below.
    ''' </summary>
    Public Sub CreateXLStripCharts(ByRef XLBook As Excel.Workbook, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing, Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)

        ' Any runtime error jumps to errorhandler at the end, which reports and stops. The two On
        ' Error Resume Next spans below switch back to this handler right after their single
        ' delete.
        On Error GoTo errorhandler

        Dim ChartSht As Excel.Chart
        Dim XLSht As Excel.Worksheet
        Dim SrsNo, arrayvalue, tplot, PlotNo, NoCharts As Integer
        Dim cnt As Integer
        Dim AddSeries, SecondaryAxis As Boolean
        ' Inc is added to every row number built for series references, so a header row of column
        ' numbers above the data pushes the time row and every value row down by one.
        Dim Inc As Byte
        Dim SeriesFound As Boolean
        Dim ChartWidth As Single
        Dim ChartHeight As Single
        Dim TempString1 As String
        Dim QuantityChain As String
        Dim StripChartNo As Integer
        Dim YUnitsStr As String
        Dim MinimumXValue As Single
        Dim MaximumXValue As Single
        Dim X_Axis_Major, X_Axis_Minor As Single
        Dim SeriesNo, datasetno, X, point, LookupIndex As Integer


        Dim MSG As String
        ' Each step overwrites MSG before logging it, so when an error occurs the handler can
        ' report the last step that was reached.
        MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Creating StripCharts"
        LogStream.WriteLine(MSG)
        If tarpPreference.DebugPlot Then
            MsgBox(MSG)
        End If

        If ColumnNumberHeadersIncluded Then
            Inc = 1
        Else
            Inc = 0
        End If

        ' Progress and Status are only touched when FormOutput is True; the bar is hidden again at
        ' the normal end and in errorhandler.
        If FormOutput Then Progress.Visible = True

        ' One pass per strip-chart definition; each pass produces its own worksheet named after
        ' that definition's SheetName.
        For StripChartNo = 0 To tarpStripCharts.Count - 1

            If FormOutput Then
                Status.Panels(0).Text = "Creating StripChart (" & tarpStripCharts(StripChartNo).SheetName & ")"
                ' The fraction is StripChartNo plus one half over the number of strip charts,
                ' times 100: with four strip charts, index 1 gives 1.5 / 4 * 100 = 37.5 before
                ' conversion to the bar's integer value.
                Progress.Value = (StripChartNo + 1 / 2) / tarpStripCharts.Count * 100
                Status.Panels(2).Text = Progress.Value.ToString & "%"

                ' DoEvents lets the form process a cancel; once IsRunning is False the loop stops,
                ' the remaining strip charts are not built, and the method still runs its normal
                ' ending.
                Application.DoEvents()
                If Not IsRunning Then
                    If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                    Exit For
                End If
            End If

            ChartHeight = 791.4

            ' Total height in points shared equally by all charts on the sheet. A title takes 16
            ' points off it, leaving 734, which is the room used by the title row set at the end.
            ChartHeight = 750
            If tarpStripCharts(StripChartNo).Title <> "" Then ChartHeight -= 16.0

            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Adding Sheet " & tarpStripCharts(StripChartNo).SheetName
            LogStream.WriteLine(MSG)


            ' Worksheets.Add inserts the sheet that will host this strip chart's charts; a name
            ' already used in the workbook makes Excel raise an error, which goes to errorhandler.
            XLSht = XLBook.Worksheets.Add()
            XLSht.Name = tarpStripCharts(StripChartNo).SheetName

            XLSht.Columns("A:A").columnwidth = 100.56
            ' Column A holds the title cell A1 filled at the end; the last width set is the one
            ' kept.
            XLSht.Columns("A:A").columnwidth = 95

            ' PlotNo runs from 1 to NoCharts and is also the ChartLocation value matched below and
            ' the index into the Y extreme arrays, so chart locations must stay within 1 to 6.
            NoCharts = tarpStripCharts(StripChartNo).NoCharts
            For PlotNo = 1 To NoCharts

                If tarpPreference.DebugPlot Then MsgBox(MSG)

                ' Each chart is built as its own chart sheet first and only moved into the
                ' worksheet once its series and formatting are done, by the Location call after
                ' the series loop.
                ChartSht = XLBook.Charts.Add()
                ChartSht.Location(Excel.XlChartLocation.xlLocationAsNewSheet)


                MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Sheet " & tarpStripCharts(StripChartNo).SheetName & " added"
                LogStream.WriteLine(MSG)

                If tarpPreference.DebugPlot Then MsgBox(MSG)

                ' Indexed by chart location 1 to 6; entry 0 is never set or read. Both arrays are
                ' filled afresh on every PlotNo pass.
                Dim MaximumYValues(0 To 6), MinimumYValues(0 To 6) As Single

                ' Start at opposite extremes, maximum at -1e10 and minimum at +1e10, so the first
                ' real value replaces each; a location with no matching series keeps these values
                ' into the rounding below.
                MaximumYValues(1) = -1 * 10 ^ 10
                MinimumYValues(1) = 1 * 10 ^ 10
                MaximumYValues(2) = -1 * 10 ^ 10
                MinimumYValues(2) = 1 * 10 ^ 10
                MaximumYValues(3) = -1 * 10 ^ 10
                MinimumYValues(3) = 1 * 10 ^ 10
                MaximumYValues(4) = -1 * 10 ^ 10
                MinimumYValues(4) = 1 * 10 ^ 10
                MaximumYValues(5) = -1 * 10 ^ 10
                MinimumYValues(5) = 1 * 10 ^ 10
                MaximumYValues(6) = -1 * 10 ^ 10
                MinimumYValues(6) = 1 * 10 ^ 10

                ' Same sentinel start for the time range. Every series of the strip chart widens
                ' it, not only those on this chart, so all charts on the sheet share one time span
                ' while value ranges stay per location.
                MaximumXValue = -1 * 10 ^ 10
                MinimumXValue = 1 * 10 ^ 10

                ' Series are read from index 1 up; SeriesData(0) is not read by this method.
                For SrsNo = 1 To tarpStripCharts(StripChartNo).SeriesData.GetUpperBound(0)

                    ' tarpDataSets is indexed here by source sheet name, while the series loop
                    ' further down walks it by position and compares SheetName.
                    With tarpDataSets(tarpStripCharts(StripChartNo).SeriesData(SrsNo).SourceSheetName)

                        'Get Minimum and Maximum X (Time) values
                        ' The extremes are kept in display units, so each time is compared in
                        ' them (the factor is 1 for equal units).
                        If .TimeSteps(.LastCycleStart) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0) < MinimumXValue Then
                            MinimumXValue = .TimeSteps(.LastCycleStart)
                            If .ConvertTimeFrom <> .ConvertTimeTo Then MinimumXValue = MinimumXValue * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)
                        End If

                        If .TimeSteps(.LastCycleEnd) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0) > MaximumXValue Then
                            MaximumXValue = .TimeSteps(.LastCycleEnd)
                            If .ConvertTimeFrom <> .ConvertTimeTo Then MaximumXValue = MaximumXValue * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)
                        End If

                        'Get Minimum and Maximum Y (Data) values for each chart location
                        arrayvalue = .GetNodeIndex(tarpStripCharts(StripChartNo).SeriesData(SrsNo).NodeNo)

                        ' A result of -1 from GetNodeIndex is treated as not a node; the name is
                        ' then tried as a local group and, failing that, as a local parameter,
                        ' each giving its min and max over the last cycle.
                        If arrayvalue <> -1 Then
                            If .MinOverLastCycle(arrayvalue) < MinimumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) Then MinimumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) = .MinOverLastCycle(arrayvalue)
                            If .MaxOverLastCycle(arrayvalue) > MaximumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) Then MaximumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) = .MaxOverLastCycle(arrayvalue)
                        Else 'Otherwise get the min and max values for the local group
                            For cnt = 0 To .LocalGroupList.GetUpperBound(0)
                                ' Group entries are trimmed and both sides uppercased, so an
                                ' indented group entry matches a plain name regardless of case.
                                If .LocalGroupList(cnt).ToUpper.Trim = tarpStripCharts(StripChartNo).SeriesData(SrsNo).NodeNo.ToUpper Then
                                    If .LocalGroupMinOverLastCycle(cnt) < MinimumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) Then MinimumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) = .LocalGroupMinOverLastCycle(cnt)
                                    If .LocalGroupMaxOverLastCycle(cnt) > MaximumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) Then MaximumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) = .LocalGroupMaxOverLastCycle(cnt)
                                    Exit For
                                End If
                            Next

                            ' When the group loop finishes without Exit For, cnt ends one past the
                            ' upper bound; that value is the not-found signal that sends the
                            ' search on to the parameter list.
                            If cnt = .LocalGroupList.GetUpperBound(0) + 1 Then 'if not found in local group list then find min and max values for the plotted local parameter
                                For cnt = 0 To .LocalParameterList.GetUpperBound(0)
                                    ' Empty entries in LocalParameterList are skipped by the
                                    ' IsNothing check before ToUpper is called on them.
                                    If Not IsNothing(.LocalParameterList(cnt)) AndAlso .LocalParameterList(cnt).ToUpper = tarpStripCharts(StripChartNo).SeriesData(SrsNo).NodeNo.ToUpper Then
                                        If .LocalParamMinOverLastCycle(cnt) < MinimumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) Then MinimumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) = .LocalParamMinOverLastCycle(cnt)
                                        If .LocalParamMaxOverLastCycle(cnt) > MaximumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) Then MaximumYValues(tarpStripCharts(StripChartNo).SeriesData(SrsNo).ChartLocation) = .LocalParamMaxOverLastCycle(cnt)
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End With

                Next

                ' Starts from the strip chart's requested grid steps; the three branches below may
                ' replace them depending on the time span.
                X_Axis_Major = tarpStripCharts(StripChartNo).XAxis.MajorDivision
                X_Axis_Minor = tarpStripCharts(StripChartNo).XAxis.MinorDivision

                ' Spans above 5000 snap outward to multiples of the major step when it exceeds
                ' 1000, else to multiples of 1000, and a major step below 500 is then raised to
                ' 500. Example: 0 to 12000 with major 200 gives limits 0 and (12 + 1) * 1000 =
                ' 13000, major 500, and minor 100 when minor was over 10.
                If MaximumXValue - MinimumXValue > 5000 Then
                    If X_Axis_Major > 1000 Then
                        MaximumXValue = (Int(MaximumXValue / X_Axis_Major) + 1) * X_Axis_Major
                        MinimumXValue = Int(MinimumXValue / X_Axis_Major) * X_Axis_Major
                    Else
                        MaximumXValue = (Int(MaximumXValue / 1000) + 1) * 1000
                        MinimumXValue = Int(MinimumXValue / 1000) * 1000
                    End If

                    If X_Axis_Major < 500 Then
                        X_Axis_Major = 500
                        If X_Axis_Minor * 50 > X_Axis_Major Then X_Axis_Minor = 100
                    End If

                ElseIf MaximumXValue - MinimumXValue < 1 Then
                    ' Spans under 1 snap to tenths, or to the major step when it is finer than
                    ' 0.1; the limits use the major step as it was before the reset below.
                    ' Example: 0.25 to 0.75 with major 0.5 gives Int(7.5) + 1 = 8 tenths, so 0.8,
                    ' and Int(2.5) = 2 tenths, so 0.2.
                    If X_Axis_Major < 1 / 10 Then
                        MaximumXValue = (Int(MaximumXValue / X_Axis_Major) + 1) * X_Axis_Major
                        MinimumXValue = Int(MinimumXValue / X_Axis_Major) * X_Axis_Major
                    Else
                        MaximumXValue = (Int(MaximumXValue / (1 / 10)) + 1) * (1 / 10)
                        MinimumXValue = Int(MinimumXValue / (1 / 10)) * (1 / 10)
                    End If

                    ' A major step above 1 is coarser than a span under 1 and becomes 0.1, with
                    ' minor 0.02 when minor times 10 exceeds the new major step.
                    If X_Axis_Major > 1 Then
                        X_Axis_Major = 1 / 10
                        If X_Axis_Minor * 10 > X_Axis_Major Then X_Axis_Minor = 1 / 50
                    End If
                Else
                    ' For spans from 1 to 5000, a major step wider than the whole span is replaced
                    ' by a power of ten below the span. Example: 0 to 50 with major 100 takes the
                    ' more-than-10 case, so major 1 and minor 0.2, and the limits become 0 and 51.
                    If (MaximumXValue - MinimumXValue) < X_Axis_Major Then
                        If (MaximumXValue - MinimumXValue) > 1000 Then
                            X_Axis_Major = 100
                            X_Axis_Minor = 20
                        ElseIf (MaximumXValue - MinimumXValue) > 100 Then
                            X_Axis_Major = 10
                            X_Axis_Minor = 2
                        ElseIf (MaximumXValue - MinimumXValue) > 10 Then
                            X_Axis_Major = 1
                            X_Axis_Minor = 1 / 5
                        ElseIf (MaximumXValue - MinimumXValue) > 1 Then
                            X_Axis_Major = 1 / 10
                            X_Axis_Minor = 1 / 50
                        End If
                    End If

                    ' The maximum always moves one full step up, even when it already sits on a
                    ' multiple, while the minimum is floored: 20 to 60 with major 10 gives 20 and
                    ' 70.
                    MaximumXValue = (Int(MaximumXValue / X_Axis_Major) + 1) * X_Axis_Major
                    MinimumXValue = Int(MinimumXValue / X_Axis_Major) * X_Axis_Major
                End If

                'Need to determine reasonable max/min values by determining what next largest increment of grid major division will be
                For cnt = 1 To 6
                    ' Value limits snap to 10 for spans over 100, to 1 for spans under 10, and to
                    ' 5 otherwise. Example: 12.4 to 37.2 spans 24.8, so the step is 5; the maximum
                    ' becomes (7 + 1) * 5 = 40 and the minimum Int(2.48) * 5 = 10.
                    If MaximumYValues(cnt) - MinimumYValues(cnt) > 100 Then
                        MaximumYValues(cnt) = (Int(MaximumYValues(cnt) / 10) + 1) * 10
                        ' A minimum already on a multiple drops one more step, leaving a margin
                        ' below the lowest value: a minimum of exactly 10 with step 5 becomes 5.
                        If MinimumYValues(cnt) = Int(MinimumYValues(cnt) / 10) * 10 Then
                            MinimumYValues(cnt) = (Int(MinimumYValues(cnt) / 10) - 1) * 10
                        Else
                            MinimumYValues(cnt) = Int(MinimumYValues(cnt) / 10) * 10
                        End If
                    ElseIf MaximumYValues(cnt) - MinimumYValues(cnt) < 10 Then
                        MaximumYValues(cnt) = (Int(MaximumYValues(cnt) / 1) + 1) * 1
                        If MinimumYValues(cnt) = Int(MinimumYValues(cnt) / 1) * 1 Then
                            MinimumYValues(cnt) = (Int(MinimumYValues(cnt) / 1) - 1) * 1
                        Else
                            MinimumYValues(cnt) = Int(MinimumYValues(cnt) / 1) * 1
                        End If
                    Else
                        MaximumYValues(cnt) = (Int(MaximumYValues(cnt) / 5) + 1) * 5
                        If MinimumYValues(cnt) = Int(MinimumYValues(cnt) / 5) * 5 Then
                            MinimumYValues(cnt) = (Int(MinimumYValues(cnt) / 5) - 1) * 5
                        Else
                            MinimumYValues(cnt) = Int(MinimumYValues(cnt) / 5) * 5
                        End If
                    End If
                Next


                MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Deleting Existing Series"
                LogStream.WriteLine(MSG)
                If tarpPreference.DebugPlot Then MsgBox(MSG)

                ' Deleting item 1 Count times empties the collection, because the
                ' remaining series shift down after each delete. This clears any
                ' series Excel placed on the new chart before the series of this
                ' location are added below.
                For cnt = 1 To ChartSht.SeriesCollection.count
                    ChartSht.SeriesCollection(1).delete()
                Next cnt

                ' Only series whose ChartLocation equals PlotNo go on this chart. Everything up to
                ' the end of this If, including axis, legend and plot-area formatting, runs again
                ' for each such series, so the last one sets the final layout.
                For tplot = 1 To tarpStripCharts(StripChartNo).SeriesData.GetUpperBound(0)

                    If tarpStripCharts(StripChartNo).SeriesData(tplot).ChartLocation = PlotNo Then

                        With ChartSht

                            .ChartType = Excel.XlChartType.xlXYScatterLinesNoMarkers

                            ' SeriesNo and SeriesFound are reset for each series; SeriesFound
                            ' stops both search loops at the first match.
                            SeriesNo = 0
                            SeriesFound = False


                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Searching for specified DataSet for series " & tplot & " (" & tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & ")"
                            LogStream.WriteLine(MSG)
                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                            'For all NodeLists use GetOutputList for things like dialogs
                            'and GetNodeList for programatic use and functions.  That way
                            'all the legacy functions will work, and should get a non-zero
                            'index.
                            For datasetno = 0 To tarpDataSets.Count - 1
                                ' The dataset is matched by SheetName against the series'
                                ' SourceSheetName; datasets sharing that name are tried in order
                                ' until a series has been added.
                                If tarpDataSets(datasetno).SheetName = tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName Then


                                    MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Searching for specified Node series " & tplot & " (" & tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo & ")"

                                    ' The three lists are walked as one index range. With 3 output
                                    ' nodes, 2 groups and 4 parameters (upper bounds 2, 1 and 3),
                                    ' positions 0 to 2 are nodes, 3 and 4 groups, 5 to 8
                                    ' parameters, and the loop ends at 2 + 1 + 3 + 2 = 8.
                                    For arrayvalue = 0 To tarpDataSets(datasetno).OutputNodeList.GetUpperBound(0) + tarpDataSets(datasetno).LocalGroupList.GetUpperBound(0) + tarpDataSets(datasetno).LocalParameterList.GetUpperBound(0) + 2

                                        AddSeries = False


                                        LogStream.WriteLine(MSG)
                                        If tarpPreference.DebugPlot Then MsgBox(MSG)


                                        'Find requested node
                                        If arrayvalue <= UBound(tarpDataSets(datasetno).OutputNodeList) Then

                                            'Look in dataset output node list
                                            If tarpDataSets(datasetno).OutputNodeList(arrayvalue).ToUpper = tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo.ToUpper Then AddSeries = True
                                            ' An output node entry with a leading minus sign also
                                            ' matches the plain node number; both checks ignore
                                            ' case.
                                            If tarpDataSets(datasetno).OutputNodeList(arrayvalue).ToUpper = "-" & tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo.ToUpper Then AddSeries = True

                                        ElseIf arrayvalue <= UBound(tarpDataSets(datasetno).OutputNodeList) + UBound(tarpDataSets(datasetno).LocalGroupList) + 1 Then

                                            'Look in dataset local group list
                                            If Trim(tarpDataSets(datasetno).LocalGroupList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1)).ToUpper = tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo.ToUpper Then

                                                'look if group is "actually output"
                                                For cnt = 0 To tarpGroups.Count - 1
                                                    ' A group counts only when it also appears in
                                                    ' tarpGroups. List entries carry two spaces of
                                                    ' indent per level below the first, so a level 3
                                                    ' group ABC is stored as four spaces then ABC.
                                                    ' Position 3 in the example above maps to group
                                                    ' index 3 - 2 - 1 = 0.
                                                    If tarpDataSets(datasetno).LocalGroupList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1).ToUpper = Space((tarpGroups(cnt).GroupLevel - 1) * 2) & tarpGroups(cnt).GroupName.ToUpper Then
                                                        AddSeries = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                        Else
                                            'Look in dataset local parameter list
                                            If Trim(tarpDataSets(datasetno).LocalParameterList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1 - UBound(tarpDataSets(datasetno).LocalGroupList) - 1)).ToUpper = tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo.ToUpper Then

                                                'look if local parameter is "actually output"
                                                For cnt = 0 To tarpParameters.Count - 1
                                                    ' A parameter counts only when its name is also in
                                                    ' tarpParameters, ignoring case; position 5 in the
                                                    ' example above maps to parameter index 5 - 2 - 1 -
                                                    ' 1 - 1 = 0.
                                                    If tarpDataSets(datasetno).LocalParameterList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1 - UBound(tarpDataSets(datasetno).LocalGroupList) - 1).ToUpper = tarpParameters(cnt).ParameterName.ToUpper Then
                                                        AddSeries = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If
                                        End If


                                        ' From here the match becomes a chart series. arrayvalue
                                        ' is reused below as the sheet row, so the node loop has
                                        ' to end after this block, which SeriesFound ensures.
                                        If AddSeries Then

                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Node and DataSet were found"
                                            LogStream.WriteLine(MSG)
                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            ' Positions up to the upper bound of OutputNodeIndexes
                                            ' are translated to that node's row index on the
                                            ' source sheet. Other positions are used as they are.
                                            If arrayvalue <= tarpDataSets(datasetno).OutputNodeIndexes.GetUpperBound(0) Then arrayvalue = tarpDataSets(datasetno).OutputNodeIndexes(arrayvalue)

                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Defining Axis Titles"
                                            LogStream.WriteLine(MSG)
                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            'Define Title and Y Axis Text
                                            TempString1 = "Time (" & tarpDataSets(datasetno).ConversionUnits(0, tarpDataSets(datasetno).ConvertTimeTo) & ")"
                                            ' Each distinct time label is added once, joined by "
                                            ' or " when datasets use different units.
                                            ' QuantityChain and YUnitsStr are declared once per
                                            ' call and only grow, so each axis title carries every
                                            ' distinct label met so far in the call.
                                            If InStr(1, QuantityChain, TempString1) = 0 Then QuantityChain = QuantityChain & IIf(QuantityChain <> "", " or ", "").ToString & TempString1

                                            ' The Y label depends on SourceParameter. The Q and G
                                            ' patterns match any name starting with that letter,
                                            ' and for TSS data whose ConvertParam2From is not -1
                                            ' the heat labels become flux labels with a second
                                            ' unit from row 4 of ConversionUnits.
                                            If tarpDataSets(datasetno).SourceParameter = "T" Then
                                                TempString1 = "Temp (" & tarpDataSets(datasetno).ConversionUnits(1, tarpDataSets(datasetno).ConvertParam1To) & ")"
                                            ElseIf tarpDataSets(datasetno).SourceParameter = "DT" Then
                                                TempString1 = "Temp Dif (" & tarpDataSets(datasetno).ConversionUnits(1, tarpDataSets(datasetno).ConvertParam1To) & ")"
                                            ElseIf tarpDataSets(datasetno).SourceParameter = "DT/DT" Then
                                                TempString1 = "Temp Rate of Change (" & tarpDataSets(datasetno).ConversionUnits(1, tarpDataSets(datasetno).ConvertParam1To) & "/" & tarpDataSets(datasetno).ConversionUnits(0, tarpDataSets(datasetno).ConvertTimeTo) & ")"
                                            ElseIf tarpDataSets(datasetno).SourceParameter Like "Q*" Then
                                                If tarpDataSets(datasetno).SourceFormat = "TSS" And Not tarpDataSets(datasetno).ConvertParam2From = -1 Then
                                                    TempString1 = "Heat Flux(" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & "/" & tarpDataSets(datasetno).ConversionUnits(4, tarpDataSets(datasetno).ConvertParam2To)
                                                Else
                                                    TempString1 = "Heat (" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & ")"
                                                End If
                                            ElseIf tarpDataSets(datasetno).SourceParameter = "DQ" Then
                                                If tarpDataSets(datasetno).SourceFormat = "TSS" And Not tarpDataSets(datasetno).ConvertParam2From = -1 Then
                                                    TempString1 = "Heat Flux Dif (" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & "/" & tarpDataSets(datasetno).ConversionUnits(4, tarpDataSets(datasetno).ConvertParam2To)
                                                Else
                                                    TempString1 = "Heat Dif(" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & ")"
                                                End If
                                            ElseIf tarpDataSets(datasetno).SourceParameter = "DQ/DT" Then
                                                If tarpDataSets(datasetno).SourceFormat = "TSS" And Not tarpDataSets(datasetno).ConvertParam2From = -1 Then
                                                    TempString1 = "Heat Flux Rate of Change (" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & "/" & tarpDataSets(datasetno).ConversionUnits(4, tarpDataSets(datasetno).ConvertParam2To) & tarpDataSets(datasetno).ConversionUnits(0, tarpDataSets(datasetno).ConvertTimeTo) & ")"
                                                Else
                                                    TempString1 = "Heat Rate of Change(" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & "/" & tarpDataSets(datasetno).ConversionUnits(0, tarpDataSets(datasetno).ConvertTimeTo) & ")"
                                                End If
                                            ElseIf tarpDataSets(datasetno).SourceParameter Like "G*" Then
                                                TempString1 = "Lin Cond (" & tarpDataSets(datasetno).ConversionUnits(2, tarpDataSets(datasetno).ConvertParam1To) & ") or Rad Cond (" & tarpDataSets(datasetno).ConversionUnits(3, tarpDataSets(datasetno).ConvertParam2To) & ")"
                                            End If

                                            ' When SourceParameter matches none of the branches
                                            ' above, TempString1 still holds the time label, and
                                            ' that is what is offered to YUnitsStr.
                                            If InStr(1, YUnitsStr, TempString1) = 0 Then YUnitsStr = YUnitsStr & IIf(YUnitsStr <> "", " or ", "").ToString & TempString1

                                            ' The index is taken before NewSeries, so it equals
                                            ' the position the new series will occupy at the end
                                            ' of the collection.
                                            SeriesNo = .SeriesCollection.Count + 1

                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Adding Series " & tplot
                                            LogStream.WriteLine(MSG)

                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            .SeriesCollection.NewSeries()

                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Series " & tplot & " added"
                                            LogStream.WriteLine(MSG)

                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            ' The series just added is the last in the
                                            ' collection, at index SeriesNo.
                                            Dim ChartGroupSeries = .SeriesCollection(SeriesNo)

                                            ' An explicit LabelText wins. Otherwise the node's
                                            ' description is used when UseDescriptionsAsLabels is
                                            ' set and one exists, else the name is
                                            ' SourceSheetName:NodeNo.
                                            If tarpStripCharts(StripChartNo).SeriesData(tplot).LabelText = "" Then
                                                If tarpStripCharts(StripChartNo).UseDescriptionsAsLabels Then

                                                    ' A BinarySearch result of -1 is taken as no
                                                    ' description for the node; the same search is run
                                                    ' again to fetch the index of the description.
                                                    If BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                                        ChartGroupSeries.Name = tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & ":" & tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo
                                                    Else
                                                        ChartGroupSeries.Name = AdditionalFiles.DescriptionValues(BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1))
                                                    End If
                                                Else
                                                    ChartGroupSeries.Name = tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & ":" & tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo
                                                End If
                                            Else
                                                ChartGroupSeries.Name = tarpStripCharts(StripChartNo).SeriesData(tplot).LabelText
                                            End If

                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Defining Series " & tplot & " X and Y Values"
                                            LogStream.WriteLine(MSG)

                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            ' X values always come from row 1 + Inc, the time row.
                                            ' The value row is arrayvalue + 2 + Inc, or arrayvalue
                                            ' - NoOutputNodes + 2 + Inc when DoNotOutputNodalData
                                            ' is set; with arrayvalue 4 and Inc 1 that is row 7.
                                            ' Columns start at LastCycleStartFiltered +
                                            ' LeftColumnCount + 2, so a start of 10 with 3 left
                                            ' columns gives column 15.
                                            If tarpDataSets(datasetno).DoNotOutputNodalData Then
                                                ChartGroupSeries.XValues = "=" & "'" & tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & "'" & "!" & tarpGlobals.RowChar & 1 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleStartFiltered + LeftColumnCount + 2) & ":" & tarpGlobals.RowChar & 1 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleEndFiltered + LeftColumnCount + 2)
                                                ChartGroupSeries.Values = "=" & "'" & tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & "'" & "!" & tarpGlobals.RowChar & arrayvalue - tarpDataSets(datasetno).NoOutputNodes + 2 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleStartFiltered + LeftColumnCount + 2) & ":" & tarpGlobals.RowChar & arrayvalue - tarpDataSets(datasetno).NoOutputNodes + 2 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleEndFiltered + LeftColumnCount + 2)
                                            Else
                                                ChartGroupSeries.XValues = "=" & "'" & tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & "'" & "!" & tarpGlobals.RowChar & 1 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleStartFiltered + LeftColumnCount + 2) & ":" & tarpGlobals.RowChar & 1 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleEndFiltered + LeftColumnCount + 2)
                                                ChartGroupSeries.Values = "=" & "'" & tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName & "'" & "!" & tarpGlobals.RowChar & arrayvalue + 2 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleStartFiltered + LeftColumnCount + 2) & ":" & tarpGlobals.RowChar & arrayvalue + 2 + Inc & tarpGlobals.ColChar & (tarpDataSets(datasetno).LastCycleEndFiltered + LeftColumnCount + 2)
                                            End If


                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Series " & tplot & " X and Y Values defined"
                                            LogStream.WriteLine(MSG)

                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Defining Series " & tplot & " line properties"
                                            LogStream.WriteLine(MSG)

                                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                                            'Define Linestyle & Color
                                            If ExcelVer > 12 Then
                                                ' Above Excel version 12, any density line type is
                                                ' drawn solid: Linetype becomes Solid, so the lookup
                                                ' and Select Case below treat it that way, the
                                                ' density rows of xlLineTypes get fixed codes and
                                                ' the border color is set to 255.
                                                If tarpStripCharts(StripChartNo).SeriesData(tplot).Linetype.ToLower Like "*density" Then
                                                    tarpStripCharts(StripChartNo).SeriesData(tplot).Linetype = "Solid"
                                                    For X = 0 To xlLineTypes.GetUpperBound(0)
                                                        If xlLineTypes(X, 0) = "High Density" Then
                                                            xlLineTypes(X, 1) = "-4126"
                                                        ElseIf xlLineTypes(X, 0) = "Med Density" Then
                                                            xlLineTypes(X, 1) = "-4125"
                                                        ElseIf xlLineTypes(X, 0) = "Low Density" Then
                                                            xlLineTypes(X, 1) = "-4124"
                                                        End If
                                                    Next
                                                    ChartGroupSeries.border.color = 255
                                                End If
                                            End If

                                            ' Each style lookup searches a two-column table by the
                                            ' name in column 0 and, when found, applies the code
                                            ' in column 1 converted with CInt; an unknown name
                                            ' leaves the style Excel gave the series.
                                            LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).Linetype, xlLineTypes, CompareOptions.LongThenString, 0, -1)

                                            If LookupIndex <> -1 Then
                                                ChartGroupSeries.Border.LineStyle = CInt(xlLineTypes(LookupIndex, 1))
                                            End If

                                            LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).Color, xlColors, CompareOptions.LongThenString, 0, -1)

                                            If LookupIndex <> -1 Then
                                                ChartGroupSeries.Border.ColorIndex = CInt(xlColors(LookupIndex, 1))
                                            End If

                                            LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).Weight, xlWeights, CompareOptions.LongThenString, 0, -1)

                                            If LookupIndex <> -1 Then
                                                ChartGroupSeries.Border.Weight = CInt(xlWeights(LookupIndex, 1))
                                            End If

                                            ' Solid and Dashed are applied through the series'
                                            ' selection in xlApp, the other three directly on
                                            ' FullSeriesCollection; a line type not listed here
                                            ' keeps its existing dash style.
                                            Select Case tarpStripCharts(StripChartNo).SeriesData(tplot).Linetype
                                                Case "Solid"
                                                    ChartSht.FullSeriesCollection(SeriesNo).select()
                                                    xlApp.Selection.format.line.dashstyle = 1 ' (msodashsolid)
                                                Case "Dashed" ' = msodashdash

                                                    ChartSht.FullSeriesCollection(SeriesNo).select()
                                                    xlApp.Selection.Format.Line.DashStyle = 4
                                                Case "Dotted" ' = msodashround
                                                    ChartSht.FullSeriesCollection(SeriesNo).format.line.dashstyle = 10
                                                Case "Dash-Dot" ' = msodashdotdash
                                                    ChartSht.FullSeriesCollection(SeriesNo).format.line.dashstyle = 8
                                                Case "Dash-Dot-Dot" ' = msodashdashdotdot 
                                                    ChartSht.FullSeriesCollection(SeriesNo).format.line.dashstyle = 9
                                            End Select

                                            ' With a frequency of 1 every point shows the marker,
                                            ' so style, colors, size and shadow are set on the
                                            ' whole series; other frequencies are handled per
                                            ' point in the second pass below.
                                            If tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerFrequency = 1 Then
                                                MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Defining Series " & tplot & " marker properties (1)"
                                                LogStream.WriteLine(MSG)

                                                If tarpPreference.DebugPlot Then MsgBox(MSG)


                                                LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)

                                                If LookupIndex <> -1 Then

                                                    ChartGroupSeries.MarkerStyle = CInt(xlSymbols(LookupIndex, 1))

                                                    LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                    If LookupIndex <> -1 Then ChartGroupSeries.MarkerForegroundColorIndex = CInt(xlColors(LookupIndex, 1))

                                                    LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)

                                                    If LookupIndex <> -1 Then ChartGroupSeries.MarkerBackgroundColorIndex = CInt(xlColors(LookupIndex, 1))

                                                    ChartGroupSeries.MarkerSize = tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerSize
                                                    ChartGroupSeries.Shadow = tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerShadow

                                                    ' The marker type lookup is repeated with the same
                                                    ' arguments as above, so it yields the same index
                                                    ' and style.
                                                    LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                                    ChartGroupSeries.MarkerStyle = CInt(xlSymbols(LookupIndex, 1))

                                                End If
                                            End If

                                            ' Marking the series found ends the node loop and then
                                            ' the dataset loop, so only the first match is charted
                                            ' for this series.
                                            SeriesFound = True
                                            ChartGroupSeries = Nothing

                                            'dont need to continue search
                                        End If

                                        If SeriesFound Then Exit For
                                    Next 'Nodal Search
                                    If SeriesFound Then Exit For

                                    ' The loop variable only passes its limit, reaching the sum of
                                    ' the bounds plus 3, when the node loop ran to its end without
                                    ' a match, which is when this message is shown.
                                    If arrayvalue = tarpDataSets(datasetno).OutputNodeList.GetUpperBound(0) + tarpDataSets(datasetno).LocalGroupList.GetUpperBound(0) + tarpDataSets(datasetno).LocalParameterList.GetUpperBound(0) + 3 Then
                                        MsgBox("DataSet was found, but specified node (" & tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo & ") was not found in DataSet (" & tarpDataSets(datasetno).SheetName & ")")
                                    End If

                                End If
                            Next
                            If datasetno = tarpDataSets.Count + 1 Then

                                MsgBox("DataSet was not found")

                            End If


                            ' The second pass repeats the dataset search for this series, so
                            ' SeriesNo again ends on the series just added, the last in the
                            ' collection, and on its legend entry.
                            SeriesNo = .SeriesCollection.Count - 1
                            SeriesFound = False

                            ' The second pass repeats the search to style markers for frequencies
                            ' other than 1. Unlike the first pass, node names come from NodeList
                            ' and node and group comparisons are case-sensitive, and each match
                            ' moves SeriesNo up by one.
                            For datasetno = 0 To tarpDataSets.Count - 1
                                If tarpDataSets(datasetno).SheetName = tarpStripCharts(StripChartNo).SeriesData(tplot).SourceSheetName Then


                                    For arrayvalue = 0 To tarpDataSets(datasetno).OutputNodeList.GetUpperBound(0) + tarpDataSets(datasetno).LocalGroupList.GetUpperBound(0) + tarpDataSets(datasetno).LocalParameterList.GetUpperBound(0) + 2

                                        AddSeries = False

                                        'Find requested node
                                        If arrayvalue <= UBound(tarpDataSets(datasetno).OutputNodeList) Then

                                            'Look in dataset output node list
                                            If tarpDataSets(datasetno).NodeList(arrayvalue) = tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo Then
                                                AddSeries = True
                                            End If
                                            If tarpDataSets(datasetno).NodeList(arrayvalue) = "-" & tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo Then
                                                AddSeries = True
                                            End If

                                        ElseIf arrayvalue <= UBound(tarpDataSets(datasetno).OutputNodeList) + UBound(tarpDataSets(datasetno).LocalGroupList) + 1 Then

                                            'Look in dataset local group list
                                            If Trim(tarpDataSets(datasetno).LocalGroupList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1)) = tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo Then
                                                'look if group is "actually output"
                                                For cnt = 0 To tarpGroups.Count - 1
                                                    ' Same indentation rule as in the first pass, two
                                                    ' spaces per group level below the first, compared
                                                    ' here without changing case.
                                                    If tarpDataSets(datasetno).LocalGroupList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1) = Space((tarpGroups(cnt).GroupLevel - 1) * 2) & tarpGroups(cnt).GroupName Then
                                                        AddSeries = True
                                                        Exit For
                                                    End If
                                                Next
                                            End If

                                        Else
                                            'Look in dataset local parameter list
                                            For cnt = 0 To tarpParameters.Count - 1
                                                ' The test does not use cnt, so it is true on the
                                                ' first pass whenever the parameter entry matches
                                                ' NodeNo ignoring case and tarpParameters has any
                                                ' entries.
                                                If tarpDataSets(datasetno).LocalParameterList(arrayvalue - UBound(tarpDataSets(datasetno).OutputNodeList) - 1 - UBound(tarpDataSets(datasetno).LocalGroupList) - 1).ToUpper = tarpStripCharts(StripChartNo).SeriesData(tplot).NodeNo.ToUpper Then
                                                    AddSeries = True
                                                    Exit For
                                                End If
                                            Next
                                        End If


                                        If AddSeries Then
                                            ' SeriesNo now points at the series and legend entry
                                            ' styled below.
                                            SeriesNo = SeriesNo + 1


                                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Defining Series " & tplot & " axis (Pri/Sec)"
                                            LogStream.WriteLine(MSG)

                                            If tarpPreference.DebugPlot Then MsgBox(MSG)


                                            'Define Marker Type and Marker Color
                                            If tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerFrequency <> 1 Then

                                                MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Defining Series " & tplot & " marker properties (non 1)"
                                                LogStream.WriteLine(MSG)

                                                If tarpPreference.DebugPlot Then MsgBox(MSG)

                                                LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)

                                                If LookupIndex <> -1 Then
                                                    ' The legend key gets the full marker settings so
                                                    ' the legend shows the marker even though most
                                                    ' points of the series carry none.
                                                    With ChartSht.Legend.LegendEntries(SeriesNo).LegendKey

                                                        LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                                        .MarkerStyle = CInt(xlSymbols(LookupIndex, 1))

                                                        LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                        If LookupIndex <> -1 Then .MarkerForegroundColorIndex = CInt(xlColors(LookupIndex, 1))

                                                        LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                        If LookupIndex <> -1 Then .MarkerBackgroundColorIndex = CInt(xlColors(LookupIndex, 1))

                                                        .MarkerSize = tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerSize
                                                        .Shadow = tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerShadow

                                                    End With

                                                    For point = 1 To .SeriesCollection(SeriesNo).Points.Count
                                                        ' Markers go on every MarkerFrequency-th point
                                                        ' starting with the first: a frequency of 3 marks
                                                        ' points 1, 4, 7 and so on, and every other point
                                                        ' has its marker style set to 0.
                                                        If (point - 1) Mod tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerFrequency = 0 Then
                                                            With (.SeriesCollection(SeriesNo).Points(point))

                                                                LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                                                .MarkerStyle = CInt(xlSymbols(LookupIndex, 1))

                                                                LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                                If LookupIndex <> -1 Then .MarkerForegroundColorIndex = CInt(xlColors(LookupIndex, 1))

                                                                LookupIndex = BinarySearch(tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                                If LookupIndex <> -1 Then .MarkerBackgroundColorIndex = CInt(xlColors(LookupIndex, 1))

                                                                .MarkerSize = tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerSize
                                                                .Shadow = tarpStripCharts(StripChartNo).SeriesData(tplot).MarkerShadow

                                                            End With
                                                        Else
                                                            .SeriesCollection(SeriesNo).Points(point).MarkerStyle = 0
                                                        End If

                                                    Next
                                                End If
                                            End If

                                        End If
                                    Next
                                End If
                            Next
                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Adding Plot Title"
                            LogStream.WriteLine(MSG)

                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                            ' The chart title is removed; deleting a title that may not exist can
                            ' raise an error, so errors are ignored for that one call only.
                            ChartSht.HasTitle = False
                            On Error Resume Next
                            .ChartTitle.Delete()
                            On Error GoTo errorhandler

                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Adding X Axis Properties"
                            LogStream.WriteLine(MSG)

                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                            With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                                ' The time axis title shows on every chart only when
                                ' ShowTimeAxisOnEachChart is set; otherwise only the bottom chart,
                                ' where PlotNo equals NoCharts, gets it.
                                If tarpStripCharts(StripChartNo).ShowTimeAxisOnEachChart Or PlotNo = tarpStripCharts(StripChartNo).NoCharts Then
                                    .HasTitle = True
                                    .AxisTitle.Characters.text = QuantityChain
                                    .AxisTitle.Font.Size = 12
                                Else
                                    On Error Resume Next
                                    .AxisTitle.Delete()
                                    On Error GoTo errorhandler
                                End If

                                .TickLabels.Font.Size = 12


                                ' XAxis limits of -100000 and 100000 are treated as unset, and the
                                ' rounded span found above is used instead; other values are
                                ' applied as given. Both are passed through FormatPlus with five
                                ' decimals.
                                If tarpStripCharts(StripChartNo).XAxis.Minimum = -100000 Then
                                    .MinimumScaleIsAuto = False
                                    .MinimumScale = FormatPlus(MinimumXValue, "0.00000")
                                Else
                                    .MinimumScaleIsAuto = False
                                    .MinimumScale = FormatPlus(tarpStripCharts(StripChartNo).XAxis.Minimum, "0.00000")
                                End If

                                If tarpStripCharts(StripChartNo).XAxis.Maximum = 100000 Then
                                    .MaximumScaleIsAuto = False
                                    .MaximumScale = FormatPlus(MaximumXValue, "0.00000")
                                Else
                                    .MaximumScaleIsAuto = False
                                    .MaximumScale = FormatPlus(tarpStripCharts(StripChartNo).XAxis.Maximum, "0.00000")
                                End If

                                .HasMajorGridlines = True
                                .MajorUnitIsAuto = False
                                .MajorUnit = X_Axis_Major
                                ' Minor gridlines appear only when the minor step differs from the
                                ' major step; equal steps turn them off and return the minor unit
                                ' to automatic.
                                If X_Axis_Major <> X_Axis_Minor Then
                                    .HasMinorGridlines = True
                                    .MinorUnitIsAuto = False
                                    .MinorUnit = X_Axis_Minor
                                Else
                                    .HasMinorGridlines = False
                                    .MinorUnitIsAuto = True
                                End If

                                .MajorTickMark = Excel.Constants.xlOutside
                                .MinorTickMark = Excel.Constants.xlNone
                                .TickLabelPosition = Excel.Constants.xlLow
                                ' Tick label decimals follow the minor step: 0.2 gives "0.0" and
                                ' 0.02 gives "0.00"; below 0.0001 no format is set here.
                                If X_Axis_Minor >= 1 Then
                                    .TickLabels.NumberFormat = "0"
                                ElseIf X_Axis_Minor >= 1 / 10 Then
                                    .TickLabels.NumberFormat = "0.0"
                                ElseIf X_Axis_Minor >= 1 / 100 Then
                                    .TickLabels.NumberFormat = "0.00"
                                ElseIf X_Axis_Minor >= 1 / 1000 Then
                                    .TickLabels.NumberFormat = "0.000"
                                ElseIf X_Axis_Minor >= 1 / 10000 Then
                                    .TickLabels.NumberFormat = "0.0000"
                                End If

                                .ticklabels.font.size = 12

                            End With

                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Adding Y Axis Properties"
                            LogStream.WriteLine(MSG)

                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                            ' The value axis uses this chart's rounded extremes,
                            ' MinimumYValues(PlotNo) and MaximumYValues(PlotNo), and lets Excel
                            ' pick the major unit.
                            With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                                .HasTitle = True
                                .AxisTitle.Characters.text = YUnitsStr
                                .AxisTitle.Font.Size = 12
                                .TickLabels.Font.Size = 12
                                .MinimumScaleIsAuto = False
                                .minimumscale = FormatPlus(MinimumYValues(PlotNo), "0.00000")
                                .MaximumScaleIsAuto = False
                                .MaximumScale = FormatPlus(MaximumYValues(PlotNo), "0.00000")
                                .HasMajorGridlines = True
                                .MajorUnitIsAuto = True
                                .MajorTickMark = Excel.Constants.xlOutside
                                .MinorTickMark = Excel.Constants.xlNone
                                .TickLabelPosition = Excel.Constants.xlLow
                            End With


                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Formatting Legend"
                            LogStream.WriteLine(MSG)

                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                            Dim LegendEntriesPerRow As Object


                            ' Entries are walked until one lines up with the left edge of entry 1,
                            ' which means it starts the second row.
                            LegendEntriesPerRow = 1

                            ' The legend sits at the top with a fixed left of 120 and a width of 7
                            ' * 70 = 490 points, which sets how many entries fit on one row.
                            .HasLegend = True
                            With .Legend
                                .Position = Excel.XlLegendPosition.xlLegendPositionTop
                                .Font.Size = 11

                                .Left = 120
                                .Width = 7 * 70

                                .Border.LineStyle = Excel.XlLineStyle.xlLineStyleNone

                                'Code to calculate the number of rows in a legend

                                For cnt = 2 To .LegendEntries.Count
                                    If .LegendEntries(cnt).Left = .LegendEntries(1).Left Then Exit For
                                    LegendEntriesPerRow += 1
                                Next

                                ' Rows are SeriesNo over entries per row, rounded up, at 30 points
                                ' each: five series at three per row give Fix(5/3) + 1 = 2 rows
                                ' and a height of 60.
                                .Height = 30 * (Fix(SeriesNo / LegendEntriesPerRow) + IIf(SeriesNo Mod LegendEntriesPerRow = 0, 0, 1))
                                .Top = 1

                            End With

                            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Formatting PlotArea"
                            LogStream.WriteLine(MSG)

                            If tarpPreference.DebugPlot Then MsgBox(MSG)

                            With .PlotArea

                                .Border.Weight = Excel.XlBorderWeight.xlThin
                                .Border.LineStyle = Excel.Constants.xlAutomatic
                                .Interior.ColorIndex = Excel.Constants.xlAutomatic
                                ' The plot area starts 10 points below the legend and runs down to
                                ' the bottom of the chart area, less the value axis title's font
                                ' size and 5 points, and 12 more when this chart shows the time
                                ' axis title.
                                .Top = CInt(ChartSht.Legend.Top + ChartSht.Legend.Height + 10)
                                .Height = ChartSht.ChartArea.Height - .Top - ChartSht.Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary).axistitle.font.size - 5
                                If tarpStripCharts(StripChartNo).ShowTimeAxisOnEachChart Or PlotNo = tarpStripCharts(StripChartNo).NoCharts Then
                                    .Height -= 12
                                End If

                                .Width = IIf(SecondaryAxis, 633, 656)

                            End With

                        End With

                    End If
                Next

                ' Once every series for this location is in place, the chart sheet is moved onto
                ' the strip chart's worksheet as an embedded chart, unless it already carries that
                ' sheet's name.
                If ChartSht.Name.ToUpper <> tarpStripCharts(StripChartNo).SheetName.ToUpper Then
                    ChartSht.Location(Excel.XlChartLocation.xlLocationAsObject, tarpStripCharts(StripChartNo).SheetName)
                End If

                ChartWidth = 500

                If tarpStripCharts(StripChartNo).Title <> "" Then
                    ' Charts are positioned by Shapes index, which assumes the sheet's shapes are
                    ' these charts in creation order. Each gets an equal share of ChartHeight:
                    ' with a title and two charts each is 367 points high and the second starts at
                    ' 367 + 16 = 383.
                    XLSht.Shapes.Item(PlotNo).Left = 0
                    XLSht.Shapes.Item(PlotNo).Width = ChartWidth
                    XLSht.Shapes.Item(PlotNo).Top = (PlotNo - 1) * ((ChartHeight) / tarpStripCharts(StripChartNo).NoCharts) + 16.0
                    XLSht.Shapes.Item(PlotNo).Height = (ChartHeight) / tarpStripCharts(StripChartNo).NoCharts
                Else
                    ' Without a title the shares start at the top of the sheet: three charts of
                    ' 250 points each sit at 0, 250 and 500.
                    XLSht.Shapes.Item(PlotNo).Left = 0
                    XLSht.Shapes.Item(PlotNo).Width = ChartWidth
                    XLSht.Shapes.Item(PlotNo).Top = (PlotNo - 1) * ((ChartHeight) / tarpStripCharts(StripChartNo).NoCharts)
                    XLSht.Shapes.Item(PlotNo).Height = (ChartHeight) / tarpStripCharts(StripChartNo).NoCharts
                End If

            Next

            'This section is added to modify the page setup such that it is centered with the entire page fit to the paper
            With XLSht.PageSetup
                ' Margins of 18 points, a quarter inch, on every side, with the content centered
                ' both ways on the page.
                .LeftMargin = 18
                .RightMargin = 18
                .TopMargin = 18
                .BottomMargin = 18
                .HeaderMargin = 18
                .FooterMargin = 18
                .CenterHorizontally = True
                .CenterVertically = True
            End With

            If tarpStripCharts(StripChartNo).Title <> "" Then
                ' Row 1 gets 16.2 points for the title, matching the 16 points taken from
                ' ChartHeight and added to each chart's top.
                XLSht.Rows(1).RowHeight = 16.2
                XLSht.Cells(1, 1).horizontalalignment = Excel.XlHAlign.xlHAlignCenter 'center
                XLSht.Cells(1, 1).Value = tarpStripCharts(StripChartNo).Title
                XLSht.Cells(1, 1).Font.Bold = True
                XLSht.Cells(1, 1).Font.size = 14
            End If

            MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Plot " & tarpStripCharts(StripChartNo).SheetName & " Created"
            LogStream.WriteLine(MSG)

            If tarpPreference.DebugPlot Then MsgBox(MSG)

        Next


        ' Runs at the normal end and after a cancel, so the progress bar is hidden in both cases.
        If FormOutput Then Progress.Visible = False

        MSG = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "All Plots Created"
        LogStream.WriteLine(MSG)

        If tarpPreference.DebugPlot Then MsgBox(MSG)

        Exit Sub

' Reports the last checkpoint held in MSG, the current strip chart and the error details in a
' message box and in the log, hides the progress bar and sets ErrorEncountered for the caller; the
' method then ends, so the remaining charts and strip charts are not built.
errorhandler:
        MsgBox("Error in tarpSession.CreateXLStripCharts" & vbCrLf & "Last known checkpoint was " & MSG & vbCrLf & " on StripChart " & tarpStripCharts(StripChartNo).SheetName & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        LogStream.WriteLine("Error in tarpSession.CreateXLStripCharts" & vbCrLf & "Last known checkpoint was " & MSG & vbCrLf & " on StripChart " & tarpStripCharts(StripChartNo).SheetName & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        If FormOutput Then Progress.Visible = False
        ErrorEncountered = True

    End Sub

#End Region

End Class
End Namespace
