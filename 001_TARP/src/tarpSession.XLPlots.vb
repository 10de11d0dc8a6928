Option Strict Off
Option Explicit On

Imports OpenTDv63.TDV
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Builds one chart sheet per entry in tarpPlots in XLBook, using data already written to the
    ''' result sheets. LeftColumnCount is the number of leading columns before the time columns.
    ''' When FormOutput is True, Status and Progress must be supplied.
    ''' </summary>
    Public Sub CreateXLPlots(ByRef XLBook As Excel.Workbook,
                            Optional ByVal ColumnNumberHeadersIncluded As Boolean = False,
                            Optional ByVal FormOutput As Boolean = False,
                            Optional ByVal Status As StatusBar = Nothing,
                            Optional ByVal Progress As ProgressBar = Nothing,
                            Optional ByVal LeftColumnCount As Integer = 3)

        ' Errors anywhere below jump to ErrorHandler. None are handled locally, so a single
        ' failure ends the whole run.
        On Error GoTo ErrorHandler

        ' XLChart is rebound to a new chart sheet at the start of each plot. Every later step in
        ' that iteration works through this one reference: series creation, marker thinning, axis
        ' groups, axes, event lines, legend and plot area.
        Dim XLChart As Excel.Chart
        Dim X As Integer            ' plot index
        Dim A As Integer            ' series index
        Dim Y As Integer            ' data set / list index
        ' Z is Long so it can hold two things in turn. During a search it is the combined
        ' candidate index. After a match it becomes the sheet row index taken from
        ' OutputNodeIndexes, and the series formulas use that row.
        Dim Z As Long               ' node index
        Dim W As Integer            ' inner loop index
        ' Z1 is used only by the marker pass and the axis-group pass. Each computes its own last
        ' candidate index instead of reusing the bound from the creation pass.
        Dim Z1 As Long              ' last node index of a data set
        ' NodeIndex receives GetNodeIndex results while the axis limits are gathered. A value of
        ' -1 sends the search on to local groups and then to local parameters.
        Dim NodeIndex As Integer
        ' SeriesNumber is the running count of chart series. It is the 1-based index into
        ' SeriesCollection, FullSeriesCollection and the legend entries, and it is restarted for
        ' each pass over the configuration.
        Dim SeriesNumber As Integer
        ' SeriesIndexOf(A) records the chart series position created for configuration entry A.
        ' The marker pass and the legend cleanup both read it, so an entry that produced no series
        ' does not shift the series that follow it.
        Dim SeriesIndexOf() As Integer
        ' LookupIndex holds each BinarySearch result in turn. A value of -1 means the name was not
        ' found in that table, and the matching chart setting is then left as Excel has it.
        Dim LookupIndex As Integer
        Dim XAxisLabel As String
        ' Y1AxisLabel and Y2AxisLabel are both String, because one trailing As clause in a Dim
        ' list gives that type to every name in the list.
        Dim Y1AxisLabel, Y2AxisLabel As String
        ' LocationString is a scratch string. It first holds the time label for the X axis. For a
        ' recognised source parameter it then holds the value label, which goes to the Y1 or Y2
        ' title.
        Dim LocationString As String
        ' AlreadySearched ends the search for the current entry once a series has been created for
        ' it. Both the candidate loop and the data-set loop test it, so neither keeps scanning
        ' after a match.
        Dim AlreadySearched As Boolean
        Dim FoundData As Boolean
        Dim UseSecondaryAxis As Boolean
        ' ObjectValue is typed Object, so the series and point properties set through it are
        ' resolved at run time. Option Strict Off permits that late binding, and a misspelt
        ' property fails only when the line runs.
        Dim ObjectValue As Object
        ' LegendKey is late-bound in the same way. It holds one legend entry's key while its
        ' marker is styled, and it is released right after.
        Dim LegendKey As Object
        ' ColumnNumberOffset is only ever 0 or 1. It is added to every row number written into a
        ' series reference, so the time row and the data rows shift together.
        Dim ColumnNumberOffset As Byte
        ' LogText always holds the latest checkpoint text. The error handler reports it, so each
        ' step updates it before doing work that can fail.
        Dim LogText As String
        ' LogStream is written here and throughout without a null check, so it must be open before
        ' the call. Each step logs a timestamped checkpoint that the error handler reports.
        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Creating Plots" : LogStream.WriteLine(LogText)
        ' With DebugPlot on, every checkpoint also shows a blocking message box.
        If tarpPreference.DebugPlot Then MsgBox(LogText)
        ' When column-number headers are present, every row reference below moves down by one.
        If ColumnNumberHeadersIncluded Then ColumnNumberOffset = 1 Else ColumnNumberOffset = 0

        ' Progress and Status are dereferenced without checks whenever FormOutput is True.
        If FormOutput Then
            ' Progress is made visible here. It is hidden again after the plot loop, and also in
            ' the error handler, so it does not stay on screen after a failure.
            With Progress
                .Visible = True
            End With

        End If


        ' All eight limit and step values are Single. Time and data values read into them are
        ' converted to Single when stored.
        Dim ch As Single  '					- Holds Chart X axis Mimimum Value
        Dim Cj As Single  '					- Holds Chart Y1 axis Mimimum Value
        Dim Ci As Single  '					- Holds Chart X axis Maximum Value
        Dim Ck As Single  '					- Holds Chart Y1 axis Maximum Value
        Dim Cn As Single  '					- Holds Chart X axis Major Division Value
        Dim Co As Single  '					- Holds Chart X axis Minor Division Value
        Dim Cl As Single  '					- Holds Chart Y2 axis Mimimum Value
        Dim Cm As Single  '					- Holds Chart Y2 axis Maximum Value
        ' DataSheet and FilteredDataSheet each hold the data set for one configuration entry while
        ' the axis limits are gathered. Both are cleared after each entry.
        Dim DataSheet As tarpDataSetCollection.tarpDataSet
        Dim FilteredDataSheet As tarpDerivedDataSetCollection.tarpDerivedDataSet

        ' Each plot goes through the same steps in order. Limits are gathered from every entry and
        ' then rounded. Series are created and styled, then thinned and assigned to axis groups.
        ' Last come the axes, event lines, legend and plot area. With no plots the body never runs
        ' and only the final checkpoint is logged.
        For X = 0 To tarpPlots.Count - 1
            If FormOutput Then
                With Status
                    ' Panel 0 of the status bar carries the name of the plot being built, and
                    ' panel 2 carries the percentage.
                    .Panels(0).Text() = "Creating Plots (" & tarpPlots.Item(X).SheetName & ")"
                    With Progress
                        ' Progress sits at the middle of the current plot. With 3 plots, plot 0
                        ' shows 0.5 / 3 * 100 = 16.7, stored as 17.
                        .Value = (X + 0.5) / tarpPlots.Count * 100
                    End With


                    ' The panel shows the integer progress value just stored followed by a percent
                    ' sign, for example 17% for the first of three plots.
                    .Panels(2).Text() = Progress.Value.ToString & "%"
                End With
                ' DoEvents lets the form repaint and process a cancel that clears IsRunning. It
                ' also lets other UI events run while a plot is being built.
                System.Windows.Forms.Application.DoEvents()
                ' Cancel is honoured only with FormOutput and only between plots. Charts already
                ' built stay, and the progress bar is hidden after the loop.
                If IsRunning = False Then
                    ' The cancel message goes to the log. The loop then exits before a chart sheet
                    ' is added for this plot, so no empty sheet is left for it.
                    If IsNothing(LogStream) = False Then
                        LogStream.WriteLine("User Cancelled operation")
                    End If
                    Exit For

                End If
            End If
            ' A checkpoint is logged before the sheet is added. If Charts.Add fails, the error
            ' report then names this step and this plot.
            LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Sheet " & tarpPlots.Item(X).SheetName : LogStream.WriteLine(LogText)
            If tarpPreference.DebugPlot Then MsgBox(LogText)
            ' Every plot adds a new chart sheet on each call.
            XLChart = CType(XLBook.Charts.Add, Excel.Chart)
            LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Sheet " & tarpPlots.Item(X).SheetName & " added" : LogStream.WriteLine(LogText)
            If tarpPreference.DebugPlot Then MsgBox(LogText)
            ' UseSecondaryAxis starts False for every plot. Only the creation pass sets it, when a
            ' matched series is configured for the secondary axis.
            UseSecondaryAxis = False

            'Y1 Axis Limits
            Ck = -10000000000.0#
            ' Starting at plus or minus 1e10 lets the first real value replace each limit. Each
            ' pair is reset per plot so limits never carry over between charts.
            Cj = 10000000000.0#

            'X Axis Limits
            Ci = -10000000000.0#
            ch = 10000000000.0#

            'Y2 Axis Limits
            Cm = -10000000000.0#
            Cl = 10000000000.0#


            ' SeriesData is read from index 1; element 0 is never treated as a series. The X
            ' limits widen for every entry, even when its node is not found later.
            For A = 1 To tarpPlots.Item(X).SeriesData.GetUpperBound(0)
                ' A name with the DerivedDataSet: prefix is looked up in tarpDerivedDataSets with
                ' the prefix removed. All other names are looked up in tarpDataSets.
                If tarpPlots(X).SeriesData(A).SourceSheetName.Contains("DerivedDataSet:") Then
                    ' The derived set is fetched from its collection by name here. The creation
                    ' pass walks the same collection by integer index and compares SheetName
                    ' instead.
                    FilteredDataSheet = tarpDerivedDataSets.Item(tarpPlots.Item(X).SeriesData(A).SourceSheetName.Replace("DerivedDataSet:", ""))

                    'X axis limits
                    If FilteredDataSheet.TimeSteps(FilteredDataSheet.LastCycleStart) * FilteredDataSheet.ConversionArray(0, FilteredDataSheet.ConvertTimeFrom, FilteredDataSheet.ConvertTimeTo, 0) < ch Then
                        ' The test compares the converted start time, but the value stored is
                        ' converted only when the from and to units differ. With a start of 100
                        ' and a factor of 0.5, 50 is compared against ch and 50 is stored.
                        ch = CType(FilteredDataSheet.TimeSteps(FilteredDataSheet.LastCycleStart), Single)
                        If FilteredDataSheet.ConvertTimeFrom <> FilteredDataSheet.ConvertTimeTo Then
                            ch = ch * FilteredDataSheet.ConversionArray(0, FilteredDataSheet.ConvertTimeFrom, FilteredDataSheet.ConvertTimeTo, 0)
                        End If
                    End If
                    ' The end time of the last cycle widens the upper X limit in the same way. ch
                    ' and Ci therefore become the earliest start and the latest end over every
                    ' entry of the plot.
                    If FilteredDataSheet.TimeSteps(FilteredDataSheet.LastCycleEnd) * FilteredDataSheet.ConversionArray(0, FilteredDataSheet.ConvertTimeFrom, FilteredDataSheet.ConvertTimeTo, 0) > Ci Then
                        Ci = CType(FilteredDataSheet.TimeSteps(FilteredDataSheet.LastCycleEnd), Single)
                        If FilteredDataSheet.ConvertTimeFrom <> FilteredDataSheet.ConvertTimeTo Then
                            Ci = Ci * FilteredDataSheet.ConversionArray(0, FilteredDataSheet.ConvertTimeFrom, FilteredDataSheet.ConvertTimeTo, 0)
                        End If
                    End If

                    'Y axis limits
                    If tarpPlots(X).SeriesData(A).PrimaryAxis Then 'Primary Axis
                        ' GetNodeIndex returns -1 when the name is not a node. The name is then
                        ' tried as a local group and, failing that, as a local parameter. A name
                        ' found in none of them leaves the Y limits unchanged.
                        NodeIndex = FilteredDataSheet.GetNodeIndex(tarpPlots.Item(X).SeriesData(A).NodeNo)
                        ' A found node reads its minimum and maximum over the last cycle only. The
                        ' Y limits therefore reflect that cycle, not the whole run.
                        If NodeIndex <> -1 Then
                            If FilteredDataSheet.MinOverLastCycle(NodeIndex) < Cj Then
                                Cj = FilteredDataSheet.MinOverLastCycle(NodeIndex)
                            End If
                            If FilteredDataSheet.MaxOverLastCycle(NodeIndex) > Ck Then
                                Ck = FilteredDataSheet.MaxOverLastCycle(NodeIndex)
                            End If
                        Else
                            ' When LocalGroupList is an empty array its upper bound is -1. The
                            ' loop body never runs and Y stays 0, which equals -1 + 1, so the test
                            ' after the loop still sends the search on to parameters.
                            For Y = 0 To FilteredDataSheet.LocalGroupList.GetUpperBound(0)
                                ' Nothing entries are skipped, so empty slots in the group list
                                ' never match.
                                If IsNothing(FilteredDataSheet.LocalGroupList(Y)) = False Then
                                    ' Group entries are trimmed before comparing because they are
                                    ' stored indented by level. Parameter names are compared as
                                    ' stored. Matching ignores case.
                                    If FilteredDataSheet.LocalGroupList(Y).ToUpper.Trim = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        If FilteredDataSheet.LocalGroupMinOverLastCycle(Y) < Cj Then
                                            Cj = FilteredDataSheet.LocalGroupMinOverLastCycle(Y)
                                        End If
                                        If FilteredDataSheet.LocalGroupMaxOverLastCycle(Y) > Ck Then
                                            Ck = FilteredDataSheet.LocalGroupMaxOverLastCycle(Y)
                                        End If
                                        ' Exit For leaves Y at the index of the matching group.
                                        ' That keeps the parameter search below from running for
                                        ' this entry.
                                        Exit For
                                    End If
                                End If
                            Next
                            ' Y passes the last group index only when the group loop ran to the
                            ' end without a match. That is what sends the search on to the
                            ' parameter list.
                            If Y = FilteredDataSheet.LocalGroupList.GetUpperBound(0) + 1 Then
                                For Y = 0 To FilteredDataSheet.LocalParameterList.GetUpperBound(0)
                                    If IsNothing(FilteredDataSheet.LocalParameterList(Y)) = False Then
                                        ' Parameter names must match exactly apart from case.
                                        ' Unlike group entries they are not trimmed, so any stored
                                        ' padding prevents a match.
                                        If FilteredDataSheet.LocalParameterList(Y).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            If FilteredDataSheet.LocalParamMinOverLastCycle(Y) < Cj Then
                                                Cj = FilteredDataSheet.LocalParamMinOverLastCycle(Y)
                                            End If
                                            If FilteredDataSheet.LocalParamMaxOverLastCycle(Y) > Ck Then
                                                Ck = FilteredDataSheet.LocalParamMaxOverLastCycle(Y)
                                            End If
                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                        End If

                    Else 'Secondary Axis
                        ' The secondary branch repeats the primary search but feeds Cl and Cm.
                        ' Primary and secondary limits are therefore gathered independently, even
                        ' for entries from the same data set.
                        NodeIndex = FilteredDataSheet.GetNodeIndex(tarpPlots.Item(X).SeriesData(A).NodeNo)
                        If NodeIndex <> -1 Then
                            If FilteredDataSheet.MinOverLastCycle(NodeIndex) < Cl Then
                                Cl = FilteredDataSheet.MinOverLastCycle(NodeIndex)
                            End If
                            If FilteredDataSheet.MaxOverLastCycle(NodeIndex) > Cm Then
                                Cm = FilteredDataSheet.MaxOverLastCycle(NodeIndex)
                            End If
                        Else
                            For Y = 0 To FilteredDataSheet.LocalGroupList.GetUpperBound(0)
                                If IsNothing(FilteredDataSheet.LocalGroupList(Y)) = False Then
                                    If FilteredDataSheet.LocalGroupList(Y).ToUpper.Trim = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        If FilteredDataSheet.LocalGroupMinOverLastCycle(Y) < Cl Then
                                            Cl = FilteredDataSheet.LocalGroupMinOverLastCycle(Y)
                                        End If
                                        If FilteredDataSheet.LocalGroupMaxOverLastCycle(Y) > Cm Then
                                            Cm = FilteredDataSheet.LocalGroupMaxOverLastCycle(Y)
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                            If Y = FilteredDataSheet.LocalGroupList.GetUpperBound(0) + 1 Then
                                For Y = 0 To FilteredDataSheet.LocalParameterList.GetUpperBound(0)
                                    If IsNothing(FilteredDataSheet.LocalParameterList(Y)) = False Then
                                        If FilteredDataSheet.LocalParameterList(Y).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            If FilteredDataSheet.LocalParamMinOverLastCycle(Y) < Cl Then
                                                Cl = FilteredDataSheet.LocalParamMinOverLastCycle(Y)
                                            End If
                                            If FilteredDataSheet.LocalParamMaxOverLastCycle(Y) > Cm Then
                                                Cm = FilteredDataSheet.LocalParamMaxOverLastCycle(Y)
                                            End If
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    End If

                    ' The reference is cleared so it is never reused for the next entry.
                    FilteredDataSheet = Nothing
                Else
                    ' This uses the same limit logic as the derived branch, against tarpDataSets.
                    DataSheet = tarpDataSets.Item(tarpPlots.Item(X).SeriesData(A).SourceSheetName)

                    'X axis limits
                    If DataSheet.TimeSteps(DataSheet.LastCycleStart) * DataSheet.ConversionArray(0, DataSheet.ConvertTimeFrom, DataSheet.ConvertTimeTo, 0) < ch Then
                        ' For a plain data set the lower X limit takes the first time of its last
                        ' cycle. It is converted to the output time unit when the from and to
                        ' units differ.
                        ch = CType(DataSheet.TimeSteps(DataSheet.LastCycleStart), Single)
                        If DataSheet.ConvertTimeFrom <> DataSheet.ConvertTimeTo Then
                            ch = ch * DataSheet.ConversionArray(0, DataSheet.ConvertTimeFrom, DataSheet.ConvertTimeTo, 0)
                        End If
                    End If
                    ' Entries from plain and derived sets widen the same X limits. A plot that
                    ' mixes both kinds spans the union of their last cycles.
                    If DataSheet.TimeSteps(DataSheet.LastCycleEnd) * DataSheet.ConversionArray(0, DataSheet.ConvertTimeFrom, DataSheet.ConvertTimeTo, 0) > Ci Then
                        Ci = CType(DataSheet.TimeSteps(DataSheet.LastCycleEnd), Single)
                        If DataSheet.ConvertTimeFrom <> DataSheet.ConvertTimeTo Then
                            Ci = Ci * DataSheet.ConversionArray(0, DataSheet.ConvertTimeFrom, DataSheet.ConvertTimeTo, 0)
                        End If
                    End If

                    'Y axis limits
                    If tarpPlots.Item(X).SeriesData(A).PrimaryAxis Then 'Primary Axis
                        ' GetNodeIndex is called with the configured node name, and its own lookup
                        ' rules apply. Groups and parameters, matched below, are compared here
                        ' without regard to case.
                        NodeIndex = DataSheet.GetNodeIndex(tarpPlots.Item(X).SeriesData(A).NodeNo)
                        If NodeIndex <> -1 Then
                            If DataSheet.MinOverLastCycle(NodeIndex) < Cj Then
                                Cj = DataSheet.MinOverLastCycle(NodeIndex)
                            End If
                            If DataSheet.MaxOverLastCycle(NodeIndex) > Ck Then
                                Ck = DataSheet.MaxOverLastCycle(NodeIndex)
                            End If
                        Else
                            ' Group matching mirrors the derived branch. Trimmed, upper-cased
                            ' entries are compared with the upper-cased configured name, and the
                            ' search stops at the first match.
                            For Y = 0 To DataSheet.LocalGroupList.GetUpperBound(0)
                                If IsNothing(DataSheet.LocalGroupList(Y)) = False Then
                                    If DataSheet.LocalGroupList(Y).ToUpper.Trim = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        If DataSheet.LocalGroupMinOverLastCycle(Y) < Cj Then
                                            Cj = DataSheet.LocalGroupMinOverLastCycle(Y)
                                        End If
                                        If DataSheet.LocalGroupMaxOverLastCycle(Y) > Ck Then
                                            Ck = DataSheet.LocalGroupMaxOverLastCycle(Y)
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                            If Y = DataSheet.LocalGroupList.GetUpperBound(0) + 1 Then
                                ' Only the first matching parameter contributes its last-cycle
                                ' minimum and maximum. A duplicate name further down the list is
                                ' never read.
                                For Y = 0 To DataSheet.LocalParameterList.GetUpperBound(0)
                                    If IsNothing(DataSheet.LocalParameterList(Y)) = False Then
                                        If DataSheet.LocalParameterList(Y).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            If DataSheet.LocalParamMinOverLastCycle(Y) < Cj Then
                                                Cj = DataSheet.LocalParamMinOverLastCycle(Y)
                                            End If
                                            If DataSheet.LocalParamMaxOverLastCycle(Y) > Ck Then
                                                Ck = DataSheet.LocalParamMaxOverLastCycle(Y)
                                            End If
                                            Exit For
                                        End If
                                    End If

                                Next
                            End If
                        End If

                    Else 'Secondary Axis
                        ' Secondary entries from plain sets widen Cl and Cm exactly as primary
                        ' entries widen Cj and Ck.
                        NodeIndex = DataSheet.GetNodeIndex(tarpPlots.Item(X).SeriesData(A).NodeNo)
                        If NodeIndex <> -1 Then
                            If DataSheet.MinOverLastCycle(NodeIndex) < Cl Then
                                Cl = DataSheet.MinOverLastCycle(NodeIndex)
                            End If
                            If DataSheet.MaxOverLastCycle(NodeIndex) > Cm Then
                                Cm = DataSheet.MaxOverLastCycle(NodeIndex)
                            End If
                        Else
                            For Y = 0 To DataSheet.LocalGroupList.GetUpperBound(0)
                                If IsNothing(DataSheet.LocalGroupList(Y)) = False Then
                                    If DataSheet.LocalGroupList(Y).ToUpper.Trim = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        If DataSheet.LocalGroupMinOverLastCycle(Y) < Cl Then
                                            Cl = DataSheet.LocalGroupMinOverLastCycle(Y)
                                        End If
                                        If DataSheet.LocalGroupMaxOverLastCycle(Y) > Cm Then
                                            Cm = DataSheet.LocalGroupMaxOverLastCycle(Y)
                                        End If
                                        Exit For
                                    End If
                                End If
                            Next
                            If Y = DataSheet.LocalGroupList.GetUpperBound(0) + 1 Then
                                For Y = 0 To DataSheet.LocalParameterList.GetUpperBound(0)
                                    If IsNothing(DataSheet.LocalParameterList(Y)) = False Then
                                        If DataSheet.LocalParameterList(Y).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            If DataSheet.LocalParamMinOverLastCycle(Y) < Cl Then
                                                Cl = DataSheet.LocalParamMinOverLastCycle(Y)
                                            End If
                                            If DataSheet.LocalParamMaxOverLastCycle(Y) > Cm Then
                                                Cm = DataSheet.LocalParamMaxOverLastCycle(Y)
                                            End If
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                    ' Clearing DataSheet mirrors the derived branch, so each entry starts without
                    ' a set reference.
                    DataSheet = Nothing
                End If
            Next

            ' -100000 and 100000 mark an axis limit as not set. Any other configured value
            ' replaces the computed one before the step is chosen and the limits are rounded.
            If tarpPlots(X).XAxis.Minimum <> -100000.0# Then
                ' A configured X minimum takes part in choosing the step and is snapped below. The
                ' axis, however, later receives the configured value itself, not the snapped one.
                ch = tarpPlots(X).XAxis.Minimum
            End If
            If tarpPlots(X).XAxis.Maximum <> 100000.0# Then
                ' A configured X maximum works the same way. It widens or narrows the range used
                ' to pick the step, and the axis later uses the configured number unchanged.
                Ci = tarpPlots(X).XAxis.Maximum
            End If

            ' Cn and Co start from the plot's configured X divisions. Cn is used as a divisor
            ' below, so it must be non-zero.
            Cn = tarpPlots.Item(X).XAxis.MajorDivision
            ' The minor step stays as configured unless one of the range branches below replaces
            ' it.
            Co = tarpPlots.Item(X).XAxis.MinorDivision

            ' Wide ranges get at most about 50 major divisions. The raw step (range / 50) is
            ' rounded down to the next ladder value, never below 100, and the minor step becomes a
            ' fifth of it. A 0-120000 range gives 2400, which becomes 1000 with a minor step of
            ' 200.
            If (Ci - ch) > 5000 Then
                ' The step ladder runs only when the configured step would give more than 50
                ' divisions. A 0-20000 range with a step of 1000 gives 20 divisions, so both steps
                ' are kept and only the limits are snapped.
                If ((Ci - ch) / Cn) > 50 Then
                    ' Steps above one million are capped at one million. A 0-100000000 range has a
                    ' raw step of 2000000, so it ends with 100 divisions rather than 50.
                    Cn = (Ci - ch) / 50
                    If Cn > 1000000 Then
                        Cn = 1000000
                    ElseIf Cn > 500000 Then
                        Cn = 500000
                    ElseIf Cn > 250000 Then
                        Cn = 250000
                    ElseIf Cn > 100000 Then
                        Cn = 100000
                    ElseIf Cn > 50000 Then
                        Cn = 50000
                    ElseIf Cn > 25000 Then
                        Cn = 25000
                    ElseIf Cn > 10000 Then
                        Cn = 10000
                    ElseIf Cn > 5000 Then
                        Cn = 5000
                    ElseIf Cn > 2500 Then
                        Cn = 2500
                    ElseIf Cn > 1000 Then
                        Cn = 1000
                    ElseIf Cn > 500 Then
                        Cn = 500
                    ElseIf Cn > 250 Then
                        Cn = 250
                    ElseIf Cn > 100 Then
                        Cn = 100
                    Else
                        Cn = 100
                    End If
                    ' Here the minor step is always one fifth of the ladder step, whatever was
                    ' configured. A step of 1000 gives 200, and 250000 gives 50000.
                    Co = Cn / 5
                End If

                ' The upper limit always moves one step past the data, even when it already sits
                ' on a multiple: 120000 with step 1000 becomes 121000. Int floors toward negative
                ' infinity, so a negative lower limit moves away from zero: -2.5 with step 1
                ' becomes -3.
                Ci = (Int(Ci / Cn) + 1) * Cn
                ' A lower limit already on a multiple stays where it is: 4000 with step 1000 stays
                ' 4000, while 4500 drops to 4000.
                ch = Int(ch / Cn) * Cn
            ElseIf (Ci - ch) < 1 Then
                ' Below a range of 1, the limits snap to 0.1 unless the configured step is finer,
                ' in which case they snap to that step. With 0.23 to 0.87 and a step of 0.05,
                ' Int(17.4) + 1 = 18 and Int(4.6) = 4 give 0.9 and 0.2.
                If Cn < 0.1# Then
                    Ci = (Int(Ci / Cn) + 1) * Cn
                    ch = Int(ch / Cn) * Cn
                Else
                    ' With a configured step of 0.1 or more, 0.23 to 0.87 becomes 0.2 to 0.9, from
                    ' Int(8.7) + 1 = 9 and Int(2.3) = 2.
                    Ci = (Int(Ci / 0.1#) + 1) * 0.1#
                    ch = Int(ch / 0.1#) * 0.1#
                End If
                ' Only a step above 1 is replaced with 0.1. Steps from 0.1 to 1 stay as
                ' configured, even though the limits were snapped to 0.1.
                If Cn > 1 Then
                    Cn = 0.1#
                    ' The minor step drops to 0.02 only when it is above 0.01. A finer configured
                    ' minor step is kept alongside the 0.1 major step.
                    If (Co * 10) > Cn Then
                        Co = 0.02
                    End If
                End If
            Else
                ' When the configured step is wider than the whole range, a decade step is picked
                ' from the range size, with a minor step of one fifth. A range of 350 gives 10 and
                ' 2. A range of exactly 1 matches no branch and keeps the configured step.
                If (Ci - ch) < Cn Then
                    ' Ranges here lie between 1 and 5000. A range above 1000 takes a step of 100,
                    ' which gives at most 50 divisions.
                    If (Ci - ch) > 1000 Then
                        Cn = 100
                        Co = 20
                    ElseIf (Ci - ch) > 100 Then
                        Cn = 10
                        Co = 2
                    ElseIf (Ci - ch) > 10 Then
                        Cn = 1
                        Co = 0.2
                    ElseIf (Ci - ch) > 1 Then
                        Cn = 0.1#
                        Co = 0.02
                    End If
                End If
                ' When the configured step fits inside the range, the test above leaves it alone
                ' and the snap uses it. 12.5 to 347 with a step of 10 gives Int(34.7) + 1 = 35 and
                ' Int(1.25) = 1, so 350 and 10.
                Ci = (Int(Ci / Cn) + 1) * Cn
                ch = Int(ch / Cn) * Cn
            End If

            ' Y1 limits are snapped outward to a step. The step is the configured major division
            ' when it is below 10, and otherwise 10. The upper limit always rises one step. The
            ' lower limit drops one extra step when it already sits on a multiple, so the data
            ' never touches the frame. Cj = 23, Ck = 187 with major 20 gives 10 to 190; with major
            ' 5 it gives 20 to 190.
            If (Ck - Cj) > 100 Then
                ' The equality tests below find a lower limit that already sits on a multiple of
                ' the configured division. With division 5, a lower limit of 40 drops to 35, while
                ' 42 becomes 40.
                If tarpPlots.Item(X).YAxisPrimary.MajorDivision < 10 Then
                    Ck = (Int(Ck / tarpPlots.Item(X).YAxisPrimary.MajorDivision) + 1) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    If Cj = Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) * tarpPlots.Item(X).YAxisPrimary.MajorDivision Then
                        Cj = (Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) - 1) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    Else
                        Cj = Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    End If
                Else
                    ' The upper limit always gains a step: 187 becomes 190, and 190 becomes 200.
                    Ck = (Int(Ck / 10.0#) + 1) * 10
                    ' In the step-10 branch, any non-zero lower limit drops a full extra step
                    ' whether or not it is a multiple. Zero stays at zero.
                    If Cj <> 0 Then
                        ' Cj = 23 becomes 10, from Int(2.3) - 1 = 1. Cj = -5 becomes -20, because
                        ' Int(-0.5) is -1 and one more step is taken off.
                        Cj = (Int(Cj / 10.0#) - 1) * 10
                    Else
                        Cj = Int(Cj / 10.0#) * 10
                    End If
                End If
            ElseIf (Ck - Cj) < 5 Then
                ' For ranges under 5, a configured division above 1 is the snapping step;
                ' otherwise the limits snap to whole numbers. Cj 2.3 and Ck 4.1 with division 0.5
                ' become 2 and 5, while the axis still draws 0.5 steps.
                If tarpPlots.Item(X).YAxisPrimary.MajorDivision > 1 Then
                    ' With division 2, the same 2.3 to 4.1 gives (Int(2.05) + 1) * 2 = 6 at the
                    ' top and Int(1.15) * 2 = 2 at the bottom.
                    Ck = (Int(Ck / tarpPlots.Item(X).YAxisPrimary.MajorDivision) + 1) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    If Cj = Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) * tarpPlots.Item(X).YAxisPrimary.MajorDivision Then
                        Cj = (Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) - 1) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    Else
                        Cj = Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    End If
                Else
                    Ck = (Int(Ck / 1.0#) + 1) * 1
                    ' A whole-number lower limit drops by one: 3 becomes 2, while 2.7 becomes 2.
                    If Cj = Int(Cj / 1.0#) * 1 Then
                        Cj = (Int(Cj / 1.0#) - 1) * 1
                    Else
                        Cj = Int(Cj / 1.0#) * 1
                    End If
                End If
            Else
                ' Ranges from 5 to 100 snap straight to the configured major division, which must
                ' be non-zero.
                Ck = (Int(Ck / tarpPlots.Item(X).YAxisPrimary.MajorDivision) + 1) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                ' With division 5, Cj = 12 gives 10. Cj = 15 also gives 10, because a lower limit
                ' on a multiple drops a whole step.
                If Cj = Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) * tarpPlots.Item(X).YAxisPrimary.MajorDivision Then
                    Cj = (Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) - 1) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                Else
                    Cj = Int(Cj / tarpPlots.Item(X).YAxisPrimary.MajorDivision) * tarpPlots.Item(X).YAxisPrimary.MajorDivision
                End If
            End If

            ' If Cl and Cm still hold their starting values, no secondary-axis series contributed
            ' and the rounding is skipped. Otherwise the same rules as Y1 apply, using the
            ' secondary major division.
            If Cm <> -10000000000.0# Or Cl <> 10000000000.0# Then
                If (Cm - Cl) > 100 Then
                    ' Secondary limits follow the Y1 rules with the secondary major division. Cl =
                    ' 23 and Cm = 187 with division 5 give 20 and 190.
                    If tarpPlots.Item(X).YAxisSecondary.MajorDivision < 10 Then
                        Cm = (Int(Cm / tarpPlots.Item(X).YAxisSecondary.MajorDivision) + 1) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        If Cl = Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) * tarpPlots.Item(X).YAxisSecondary.MajorDivision Then
                            Cl = (Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) - 1) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        Else
                            Cl = Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        End If
                    Else
                        Cm = (Int(Cm / 10.0#) + 1) * 10
                        ' As on Y1, any non-zero secondary lower limit drops a full extra step
                        ' here: -5 becomes -20, and 23 becomes 10.
                        If Cl <> 0 Then
                            Cl = (Int(Cl / 10.0#) - 1) * 10
                        Else
                            Cl = Int(Cl / 10.0#) * 10
                        End If
                    End If
                ElseIf (Cm - Cl) < 5 Then
                    ' Narrow secondary ranges snap to the secondary division when it exceeds 1,
                    ' and to whole numbers otherwise.
                    If tarpPlots.Item(X).YAxisSecondary.MajorDivision > 1 Then
                        Cm = (Int(Cm / tarpPlots.Item(X).YAxisSecondary.MajorDivision) + 1) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        If Cl = Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) * tarpPlots.Item(X).YAxisSecondary.MajorDivision Then
                            Cl = (Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) - 1) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        Else
                            Cl = Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        End If
                    Else
                        Cm = (Int(Cm / 1.0#) + 1) * 1
                        If Cl = Int(Cl / 1.0#) * 1 Then
                            Cl = (Int(Cl / 1.0#) - 1) * 1
                        Else
                            Cl = Int(Cl / 1.0#) * 1
                        End If
                    End If
                Else
                    ' Middle-band secondary ranges snap straight to the secondary division, which
                    ' must be non-zero for the division to be meaningful.
                    Cm = (Int(Cm / tarpPlots.Item(X).YAxisSecondary.MajorDivision) + 1) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                    If Cl = Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) * tarpPlots.Item(X).YAxisSecondary.MajorDivision Then
                        Cl = (Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) - 1) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                    Else
                        Cl = Int(Cl / tarpPlots.Item(X).YAxisSecondary.MajorDivision) * tarpPlots.Item(X).YAxisSecondary.MajorDivision
                    End If
                End If
            End If

            ' All remaining work for this plot acts on XLChart inside this With block: chart type,
            ' placement, series, axis groups, axes, events, legend and plot area.
            With XLChart
                ' Lines are drawn without markers by default; markers are added per series below.
                .ChartType = Excel.XlChartType.xlXYScatterLinesNoMarkers

                ' Location moves the chart to its own sheet under the plot's name. It is skipped
                ' when the chart already has that name, compared without regard to case.
                If XLChart.Name.ToUpper <> tarpPlots.Item(X).SheetName.ToUpper Then
                    .Location(Excel.XlChartLocation.xlLocationAsNewSheet, tarpPlots.Item(X).SheetName)
                End If

                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Deleting Existing Series" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)
                ' Deleting item 1 each time empties the collection, because the loop count was
                ' fixed when the loop started. NewSeries below then appends from index 1, and the
                ' SeriesNumber lookup relies on that.
                For A = 1 To XLChart.SeriesCollection.count
                    ' A chart sheet made by Charts.Add can already hold series taken from the
                    ' active selection. Every series is therefore removed before the configured
                    ' ones are added.
                    XLChart.SeriesCollection(1).delete()
                Next

                ' SeriesNumber counts only the series actually added. An entry whose sheet or node
                ' is not found adds nothing, so SeriesNumber can trail A.
                ReDim SeriesIndexOf(tarpPlots.Item(X).SeriesData.GetUpperBound(0))
                ' SeriesNumber restarts at zero for each plot, matching the SeriesCollection that
                ' was just emptied.
                SeriesNumber = 0
                ' The creation pass visits entries in configuration order. Chart series therefore
                ' appear in that order, minus any entry whose set or node was not found.
                For A = 1 To tarpPlots.Item(X).SeriesData.GetUpperBound(0)
                    ' AlreadySearched starts False for each entry and is set only after a series
                    ' has been created and styled for it.
                    AlreadySearched = False
                    LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Searching for specified DataSet for series " & A & " (" & tarpPlots.Item(X).SeriesData(A).SourceSheetName & ")" : LogStream.WriteLine(LogText)
                    If tarpPreference.DebugPlot Then MsgBox(LogText)
                    ' Contains is used rather than a start-of-string test, so the prefix is
                    ' recognised anywhere in the name.
                    If tarpPlots.Item(X).SeriesData(A).SourceSheetName.Contains("DerivedDataSet:") Then
                        ' The prefix is stripped in place on the plot configuration so the name
                        ' matches SheetName. The bare name is then used in the series formulas and
                        ' in the default sheet:node labels. It is put back at the end of this
                        ' branch.
                        tarpPlots(X).SeriesData(A).SourceSheetName = tarpPlots(X).SeriesData(A).SourceSheetName.Replace("DerivedDataSet:", "")
                        ' Sheet names are compared exactly here, including case. Node, group and
                        ' parameter names below are compared in upper case.
                        For Y = 0 To tarpDerivedDataSets.Count - 1
                            If tarpDerivedDataSets.Item(Y).SheetName = tarpPlots.Item(X).SeriesData(A).SourceSheetName Then
                                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Searching for specified Node series " & A & " (" & tarpPlots.Item(X).SeriesData(A).NodeNo & ")" : LogStream.WriteLine(LogText)

                                ' Z walks one combined index over three lists: output nodes first,
                                ' then local groups, then local parameters. The upper bound is the
                                ' sum of the three upper bounds plus 2, which is the total entry
                                ' count minus one. With 5 nodes, 2 groups and 3 parameters, Z runs
                                ' 0 to 9: 0-4 are nodes, 5-6 groups and 7-9 parameters.
                                For Z = 0 To CType(tarpDerivedDataSets.Item(Y).OutputNodeList.GetUpperBound(0) + tarpDerivedDataSets.Item(Y).LocalGroupList.GetUpperBound(0) + tarpDerivedDataSets.Item(Y).LocalParameterList.GetUpperBound(0) + 2, Long)
                                    ' FoundData is cleared for each candidate, so only the current
                                    ' index can trigger series creation.
                                    FoundData = False
                                    ' With DebugPlot on, this box shows the same search message
                                    ' once for every candidate index. A long node list therefore
                                    ' produces many boxes before a match.
                                    If tarpPreference.DebugPlot Then MsgBox(LogText)
                                    ' A node entry matches the configured name, or that name with
                                    ' a leading minus sign, both in upper case. A configured node
                                    ' 12 therefore also matches a stored -12.
                                    If Z <= UBound(tarpDerivedDataSets(Y).OutputNodeList) Then
                                        If tarpDerivedDataSets.Item(Y).OutputNodeList(Z).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                        End If
                                        If tarpDerivedDataSets.Item(Y).OutputNodeList(Z).ToUpper = "-" & tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                        End If
                                    ElseIf Z <= UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) + UBound(tarpDerivedDataSets.Item(Y).LocalGroupList) + 1 Then
                                        ' A group entry is compared trimmed first. The untrimmed
                                        ' entry must then also equal a known group name indented
                                        ' by two spaces per level above 1. A level-3 group named
                                        ' PANEL is stored as four spaces followed by PANEL.
                                        If Trim(tarpDerivedDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - 1)).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            ' A level-1 group matches with no leading spaces,
                                            ' since (1 - 1) * 2 is zero. A trimmed name that
                                            ' belongs to no group in tarpGroups is rejected.
                                            For W = 0 To tarpGroups.Count - 1
                                                If tarpDerivedDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - 1).ToUpper = Space((tarpGroups.Item(W).GroupLevel - 1) * 2) & tarpGroups.Item(W).GroupName.ToUpper Then
                                                    FoundData = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Else
                                        ' The test in this loop does not depend on W, so its
                                        ' outcome is the same on every pass. When tarpParameters
                                        ' is empty the test never runs and no parameter entry can
                                        ' be found.
                                        For W = 0 To tarpParameters.Count - 1
                                            ' The parameter slot is Z minus the node and group
                                            ' upper bounds minus 2. In the 5/2/3 example, Z = 7
                                            ' gives parameter 0.
                                            If tarpDerivedDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - UBound(tarpDerivedDataSets.Item(Y).LocalGroupList) - 2).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                                FoundData = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If FoundData Then
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Node and DataSet were found" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ' Once a match is found, Z is reused as the sheet row
                                        ' index through OutputNodeIndexes. The loop ends right
                                        ' after this match, so changing the loop variable never
                                        ' resumes the search at another position.
                                        If Z <= tarpDerivedDataSets.Item(Y).OutputNodeIndexes.GetUpperBound(0) Then
                                            Z = tarpDerivedDataSets.Item(Y).OutputNodeIndexes(Z)
                                        End If
                                        ' This latches on: one secondary-axis series found is
                                        ' enough to create and title the secondary axis later.
                                        If UseSecondaryAxis = False Then
                                            If tarpPlots.Item(X).SeriesData(A).PrimaryAxis = False Then
                                                UseSecondaryAxis = True
                                            End If
                                        End If

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Axis Titles" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ' Each distinct time label is added once, joined with " or
                                        ' ", so series in different time units produce a combined
                                        ' title.
                                        LocationString = "Time (" & tarpDerivedDataSets.Item(Y).ConversionUnits(0, tarpDerivedDataSets.Item(Y).ConvertTimeTo) & ")"
                                        ' XAxisLabel starts as Nothing, which VB treats as an
                                        ' empty string in InStr, comparison and concatenation. The
                                        ' first label is therefore added without a separator.
                                        If InStr(1, XAxisLabel, LocationString) = 0 Then
                                            XAxisLabel = XAxisLabel & IIf(XAxisLabel <> "", " or ", "").ToString & LocationString
                                        End If

                                        ' The Y label depends on SourceParameter. "Q*" and "G*"
                                        ' match any name starting with those letters, while "DQ"
                                        ' and "DQ/DT" are checked separately. A parameter that
                                        ' matches no branch leaves LocationString holding the time
                                        ' label built above.
                                        If tarpDerivedDataSets.Item(Y).SourceParameter = "T" Then
                                            LocationString = "Temp (" & tarpDerivedDataSets.Item(Y).ConversionUnits(1, tarpDerivedDataSets.Item(Y).ConvertParam1To) & ")"
                                        ElseIf tarpDerivedDataSets.Item(Y).SourceParameter = "DT" Then
                                            LocationString = "Temp Dif (" & tarpDerivedDataSets.Item(Y).ConversionUnits(1, tarpDerivedDataSets.Item(Y).ConvertParam1To) & ")"
                                        ElseIf tarpDerivedDataSets.Item(Y).SourceParameter = "DT/DT" Then
                                            LocationString = "Temp Rate of Change (" & tarpDerivedDataSets.Item(Y).ConversionUnits(1, tarpDerivedDataSets.Item(Y).ConvertParam1To) & "/" & tarpDerivedDataSets.Item(Y).ConversionUnits(0, tarpDerivedDataSets.Item(Y).ConvertTimeTo) & ")"
                                        ElseIf tarpDerivedDataSets.Item(Y).SourceParameter Like "Q*" Then
                                            ' The flux wording is used only for TSS sources whose
                                            ' second conversion is set; -1 marks it as unset.
                                            If tarpDerivedDataSets.Item(Y).SourceFormat = "TSS" And tarpDerivedDataSets.Item(Y).ConvertParam2From <> -1 Then
                                                LocationString = "Heat Flux(" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & "/" & tarpDerivedDataSets.Item(Y).ConversionUnits(4, tarpDerivedDataSets.Item(Y).ConvertParam2To)
                                            Else
                                                LocationString = "Heat (" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & ")"
                                            End If
                                        ElseIf tarpDerivedDataSets.Item(Y).SourceParameter = "DQ" Then
                                            If tarpDerivedDataSets.Item(Y).SourceFormat = "TSS" And tarpDerivedDataSets.Item(Y).ConvertParam2From <> -1 Then
                                                LocationString = "Heat Flux Dif (" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & "/" & tarpDerivedDataSets.Item(Y).ConversionUnits(4, tarpDerivedDataSets.Item(Y).ConvertParam2To)
                                            Else
                                                LocationString = "Heat Dif(" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & ")"
                                            End If
                                        ElseIf tarpDerivedDataSets.Item(Y).SourceParameter = "DQ/DT" Then
                                            If tarpDerivedDataSets.Item(Y).SourceFormat = "TSS" And tarpDerivedDataSets.Item(Y).ConvertParam2From <> -1 Then
                                                LocationString = "Heat Flux Rate of Change (" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & "/" & tarpDerivedDataSets.Item(Y).ConversionUnits(4, tarpDerivedDataSets.Item(Y).ConvertParam2To) & tarpDerivedDataSets.Item(Y).ConversionUnits(0, tarpDerivedDataSets.Item(Y).ConvertTimeTo) & ")"
                                            Else
                                                LocationString = "Heat Rate of Change(" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & "/" & tarpDerivedDataSets.Item(Y).ConversionUnits(0, tarpDerivedDataSets.Item(Y).ConvertTimeTo) & ")"
                                            End If
                                        ElseIf tarpDerivedDataSets.Item(Y).SourceParameter Like "G*" Then
                                            ' Sources whose parameter starts with G get one label
                                            ' naming two units, from rows 2 and 3. The node itself
                                            ' is not checked for which kind it is.
                                            LocationString = "Lin Cond (" & tarpDerivedDataSets.Item(Y).ConversionUnits(2, tarpDerivedDataSets.Item(Y).ConvertParam1To) & ") or Rad Cond (" & tarpDerivedDataSets.Item(Y).ConversionUnits(3, tarpDerivedDataSets.Item(Y).ConvertParam2To) & ")"
                                        End If

                                        ' Each value label goes only to the axis the entry is
                                        ' assigned to. InStr keeps repeats out, so two Y1
                                        ' temperature series in the same unit produce a single
                                        ' label.
                                        If tarpPlots.Item(X).SeriesData(A).PrimaryAxis Then
                                            If InStr(1, Y1AxisLabel, LocationString) = 0 Then
                                                Y1AxisLabel = Y1AxisLabel & IIf(Y1AxisLabel <> "", " or ", "").ToString & LocationString
                                            End If
                                        Else
                                            If InStr(1, Y2AxisLabel, LocationString) = 0 Then
                                                Y2AxisLabel = Y2AxisLabel & IIf(Y2AxisLabel <> "", " or ", "").ToString & LocationString
                                            End If
                                        End If

                                        ' SeriesNumber is raised before NewSeries, so it equals
                                        ' the new series' 1-based position in SeriesCollection.
                                        SeriesNumber += 1
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Series " & A : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ' NewSeries appends an empty series at the end of the
                                        ' collection. Its name, values and styling are all set
                                        ' below.
                                        .SeriesCollection.NewSeries()
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Series " & A & " added" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ' The series is fetched by SeriesNumber, not A, because
                                        ' skipped entries leave gaps in A.
                                        ObjectValue = .SeriesCollection(SeriesNumber)
                                        ' The mapping is written only here. Entries that never
                                        ' reach this point keep the 0 left by ReDim, which the
                                        ' legend cleanup treats as no series.
                                        SeriesIndexOf(A) = SeriesNumber

                                        ' An explicit LabelText takes precedence over descriptions
                                        ' and over the sheet:node default.
                                        If tarpPlots.Item(X).SeriesData(A).LabelText = "" Then
                                            If tarpPlots.Item(X).UseDescriptionsAsLabels Then
                                                ' BinarySearch returns -1 when the node has no
                                                ' description, and the label then falls back to
                                                ' sheet:node.
                                                If BinarySearch(tarpPlots.Item(X).SeriesData(A).NodeNo, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                                    ObjectValue.Name = tarpPlots.Item(X).SeriesData(A).SourceSheetName & ":" & tarpPlots.Item(X).SeriesData(A).NodeNo
                                                Else
                                                    ' BinarySearch runs a second time to get the index
                                                    ' into DescriptionValues. DescriptionNodes and
                                                    ' DescriptionValues are read as parallel arrays that
                                                    ' share one index.
                                                    ObjectValue.Name = AdditionalFiles.DescriptionValues(BinarySearch(tarpPlots.Item(X).SeriesData(A).NodeNo, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1))
                                                End If
                                            Else
                                                ObjectValue.Name = tarpPlots.Item(X).SeriesData(A).SourceSheetName & ":" & tarpPlots.Item(X).SeriesData(A).NodeNo
                                            End If
                                        Else
                                            ObjectValue.Name = tarpPlots.Item(X).SeriesData(A).LabelText
                                        End If

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " X and Y Values" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)

                                        ' DoNotOutputNodalData decides only the row arithmetic for
                                        ' the data. The X range and the column span are the same
                                        ' in both layouts.
                                        If tarpDerivedDataSets.Item(Y).DoNotOutputNodalData Then
                                            ' X values come from the time row, which is row 1, or
                                            ' row 2 when column-number headers are present. They
                                            ' span the last-cycle columns offset by
                                            ' LeftColumnCount + 2. With LeftColumnCount 3, start 0
                                            ' and end 10, the range covers columns 5 to 15. The
                                            ' sheet name is quoted so names containing spaces
                                            ' still form a valid reference.
                                            ObjectValue.XValues = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                            ' Nodal rows are not written in this layout, so the
                                            ' row moves up by NoOutputNodes. A group at Z = 7 with
                                            ' 5 output nodes and no header row lands on row 4.
                                            ObjectValue.Values = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(Z - tarpDerivedDataSets.Item(Y).NoOutputNodes + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(Z - tarpDerivedDataSets.Item(Y).NoOutputNodes + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                        Else
                                            ' X values are identical in both layouts: the time
                                            ' row, across the columns of the filtered last cycle.
                                            ObjectValue.XValues = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                            ' Data rows follow the time row directly. Z = 4 with
                                            ' no header row reads row 6.
                                            ObjectValue.Values = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(Z + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(Z + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDerivedDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                        End If

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Series " & A & " X and Y Values defined" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " line properties" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)

                                        ' For ExcelVer above 12, density line types become a solid
                                        ' line with a fixed border colour. The new Linetype is
                                        ' written back into the plot configuration and xlLineTypes
                                        ' is changed in place, so both changes persist for later
                                        ' plots in the session.
                                        If ExcelVer > 12 Then
                                            ' The name is lower-cased and matched with Like and a
                                            ' leading wildcard, so any name ending in density
                                            ' matches, whatever its case.
                                            If tarpPlots.Item(X).SeriesData(A).Linetype.ToLower Like "*density" Then
                                                ' Because Linetype now reads Solid, the dash-style
                                                ' Select Case further down takes its Solid case for
                                                ' this series.
                                                tarpPlots.Item(X).SeriesData(A).Linetype = "Solid"
                                                ' Every row whose column 0 holds one of the three
                                                ' density names gets a new value in column 1. Rows
                                                ' are matched by exact, case-sensitive name.
                                                For W = 0 To xlLineTypes.GetUpperBound(0)
                                                    If xlLineTypes(W, 0) = "High Density" Then
                                                        xlLineTypes(W, 1) = "-4126"
                                                    ElseIf xlLineTypes(W, 0) = "Med Density" Then
                                                        xlLineTypes(W, 1) = "-4125"
                                                    ElseIf xlLineTypes(W, 0) = "Low Density" Then
                                                        xlLineTypes(W, 1) = "-4124"
                                                    End If
                                                Next

                                                ' The colour lookup just below can still override
                                                ' this fixed border colour.
                                                ObjectValue.border.color = 255
                                            End If
                                        End If

                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).Linetype, xlLineTypes, CompareOptions.LongThenString, 0, -1)
                                        ' The border colour index is looked up by colour name in
                                        ' xlColors, and column 1 of the matching row is converted
                                        ' to Integer.
                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).Color, xlColors, CompareOptions.LongThenString, 0, -1)

                                        If LookupIndex <> -1 Then
                                            ObjectValue.Border.ColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                        End If

                                        ' Line weight uses the same lookup pattern against
                                        ' xlWeights. A weight name that is not found keeps Excel's
                                        ' default weight.
                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).Weight, xlWeights, CompareOptions.LongThenString, 0, -1)
                                        If LookupIndex <> -1 Then
                                            ObjectValue.Border.Weight = CType(xlWeights(LookupIndex, 1), Integer)
                                        End If

                                        ' Dash styles are set after weight and colour. Solid and
                                        ' Dashed go through xlApp.Selection, so they rely on the
                                        ' series just selected still being the selection. Line
                                        ' types not listed keep the chart's default dash.
                                        Select Case tarpPlots.Item(X).SeriesData(A).Linetype
                                            Case "Solid"
                                                ' FullSeriesCollection is indexed with SeriesNumber,
                                                ' the same position used for SeriesCollection above.
                                                XLChart.FullSeriesCollection(SeriesNumber).select()
                                                ' After the select call, xlApp.Selection refers to
                                                ' that series. Setting its line format gives dash
                                                ' style 1 for the Solid case.
                                                xlApp.Selection.format.line.dashstyle = 1
                                            Case "Dashed"
                                                XLChart.FullSeriesCollection(SeriesNumber).select()
                                                xlApp.Selection.Format.Line.DashStyle = 4
                                            Case "Dotted"
                                                ' Dotted and the dash-dot styles set the line format
                                                ' on the series object directly, so the selection is
                                                ' not changed for them.
                                                XLChart.FullSeriesCollection(SeriesNumber).format.line.dashstyle = 10
                                            Case "Dash-Dot"
                                                XLChart.FullSeriesCollection(SeriesNumber).format.line.dashstyle = 8
                                            Case "Dash-Dot-Dot"
                                                XLChart.FullSeriesCollection(SeriesNumber).format.line.dashstyle = 9
                                        End Select

                                        ' The condition ends in Or True, so this block runs for
                                        ' every matched series. A series with another
                                        ' MarkerFrequency gets full markers here, and the marker
                                        ' pass later thins them.
                                        If tarpPlots.Item(X).SeriesData(A).MarkerFrequency = 1 Or True Then
                                            LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " marker properties (1)" : LogStream.WriteLine(LogText)
                                            If tarpPreference.DebugPlot Then MsgBox(LogText)
                                            ' Marker settings apply only when MarkerType is found
                                            ' in xlSymbols. A colour missing from xlColors leaves
                                            ' the series' own colour in place.
                                            LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                            If LookupIndex <> -1 Then
                                                ' The marker style is applied first, then colours,
                                                ' size and shadow. When the marker type is unknown
                                                ' none of these are set, and the series keeps the
                                                ' line-only chart type.
                                                ObjectValue.MarkerStyle = CType(xlSymbols(LookupIndex, 1), Integer)
                                                LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                If LookupIndex <> -1 Then
                                                    ObjectValue.MarkerForegroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                                End If
                                                LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                If LookupIndex <> -1 Then
                                                    ObjectValue.MarkerBackgroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                                End If
                                                ' MarkerSize and Shadow are copied from the
                                                ' configuration without any lookup, so they take the
                                                ' configured values as given.
                                                ObjectValue.MarkerSize = tarpPlots.Item(X).SeriesData(A).MarkerSize
                                                ObjectValue.Shadow = tarpPlots.Item(X).SeriesData(A).MarkerShadow
                                                LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                                ObjectValue.MarkerStyle = CType(xlSymbols(LookupIndex, 1), Integer)
                                            End If
                                        End If

                                        ' This ends both the entry loop and the data-set loop. The
                                        ' first matching sheet and entry win, and any later
                                        ' duplicate is ignored.
                                        AlreadySearched = True
                                        ' The series reference is released once styling is
                                        ' finished. The next entry then gets a fresh reference
                                        ' from SeriesCollection.
                                        ObjectValue = Nothing

                                    End If
                                    ' This exit is taken right after a match has been styled. No
                                    ' later candidate in the same set can then create a second
                                    ' series for the entry.
                                    If AlreadySearched Then
                                        Exit For
                                    End If
                                Next

                                If AlreadySearched Then
                                    Exit For
                                End If
                                ' A search that runs through every candidate leaves Z one past the
                                ' last combined index. In the 5/2/3 example that is 10, which
                                ' equals 4 + 1 + 2 + 3.
                                If Z = tarpDerivedDataSets.Item(Y).OutputNodeList.GetUpperBound(0) + tarpDerivedDataSets.Item(Y).LocalGroupList.GetUpperBound(0) + tarpDerivedDataSets.Item(Y).LocalParameterList.GetUpperBound(0) + 3 Then
                                    ' A missing node ends the search for this entry. The message
                                    ' box waits for the user, no series is added, and
                                    ' SeriesIndexOf for the entry stays 0.
                                    MsgBox("DerivedDataSet was found, but specified node (" & tarpPlots.Item(X).SeriesData(A).NodeNo & ") was not found in DataSet (" & tarpDerivedDataSets.Item(Y).SheetName & ")")
                                    Exit For
                                End If
                            End If
                        Next

                        ' Both exits above leave Y below Count. Y reaches Count only when no
                        ' derived set had the requested sheet name.
                        If Y = tarpDerivedDataSets.Count Then
                            MsgBox("DerivedDataSet was not found")
                        End If
                        ' This restores the prefix removed above. The axis pass further down
                        ' matches derived sets by this prefixed name, so it must be back before
                        ' that pass runs.
                        tarpPlots(X).SeriesData(A).SourceSheetName = "DerivedDataSet:" & tarpPlots(X).SeriesData(A).SourceSheetName
                    Else
                        ' This uses the same search and series setup as the derived branch above,
                        ' against tarpDataSets by sheet name.
                        For Y = 0 To tarpDataSets.Count - 1
                            ' Plain data sets are matched by SheetName against the configured name
                            ' exactly as written, with no prefix handling.
                            If tarpDataSets.Item(Y).SheetName = tarpPlots.Item(X).SeriesData(A).SourceSheetName Then
                                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Searching for specified Node series " & A & " (" & tarpPlots.Item(X).SeriesData(A).NodeNo & ")" : LogStream.WriteLine(LogText)

                                ' The candidate range is the same three-list sum as in the derived
                                ' branch. With 3 nodes, 1 group and an empty parameter array, the
                                ' bound is 2 + 0 + (-1) + 2 = 3, so Z runs 0 to 3, where 0-2 are
                                ' nodes and 3 is the group.
                                For Z = 0 To CType(tarpDataSets.Item(Y).OutputNodeList.GetUpperBound(0) + tarpDataSets.Item(Y).LocalGroupList.GetUpperBound(0) + tarpDataSets.Item(Y).LocalParameterList.GetUpperBound(0) + 2, Long)
                                    FoundData = False
                                    If tarpPreference.DebugPlot Then MsgBox(LogText)
                                    ' Node entries match with or without a stored leading minus
                                    ' sign, as in the derived search.
                                    If Z <= UBound(tarpDataSets(Y).OutputNodeList) Then
                                        If tarpDataSets.Item(Y).OutputNodeList(Z).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                        End If
                                        If tarpDataSets.Item(Y).OutputNodeList(Z).ToUpper = "-" & tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                        End If
                                    ElseIf Z <= UBound(tarpDataSets.Item(Y).OutputNodeList) + UBound(tarpDataSets.Item(Y).LocalGroupList) + 1 Then
                                        ' A level-2 group named DECK is accepted only when its
                                        ' stored entry is two spaces followed by DECK.
                                        If Trim(tarpDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1)).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            For W = 0 To tarpGroups.Count - 1
                                                If tarpDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1).ToUpper = Space((tarpGroups.Item(W).GroupLevel - 1) * 2) & tarpGroups.Item(W).GroupName.ToUpper Then
                                                    FoundData = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Else
                                        For W = 0 To tarpParameters.Count - 1
                                            If tarpDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - UBound(tarpDataSets.Item(Y).LocalGroupList) - 2).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                                FoundData = True
                                                Exit For
                                            End If
                                        Next
                                    End If

                                    If FoundData Then
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Node and DataSet were found" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ' As in the derived branch, Z becomes the sheet row index,
                                        ' and the loop ends right after this match.
                                        If Z <= tarpDataSets.Item(Y).OutputNodeIndexes.GetUpperBound(0) Then
                                            ' Node matches read their sheet row from
                                            ' OutputNodeIndexes. Z = 2 with OutputNodeIndexes(2) =
                                            ' 7 gives row 9 in the nodal layout without a header
                                            ' row.
                                            Z = tarpDataSets.Item(Y).OutputNodeIndexes(Z)
                                        End If
                                        If UseSecondaryAxis = False Then
                                            If tarpPlots.Item(X).SeriesData(A).PrimaryAxis = False Then
                                                UseSecondaryAxis = True
                                            End If
                                        End If

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Axis Titles" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        LocationString = "Time (" & tarpDataSets.Item(Y).ConversionUnits(0, tarpDataSets.Item(Y).ConvertTimeTo) & ")"
                                        If InStr(1, XAxisLabel, LocationString) = 0 Then
                                            XAxisLabel = XAxisLabel & IIf(XAxisLabel <> "", " or ", "").ToString & LocationString
                                        End If

                                        If tarpDataSets.Item(Y).SourceParameter = "T" Then
                                            LocationString = "Temp (" & tarpDataSets.Item(Y).ConversionUnits(1, tarpDataSets.Item(Y).ConvertParam1To) & ")"
                                        ElseIf tarpDataSets.Item(Y).SourceParameter = "DT" Then
                                            LocationString = "Temp Dif (" & tarpDataSets.Item(Y).ConversionUnits(1, tarpDataSets.Item(Y).ConvertParam1To) & ")"
                                        ElseIf tarpDataSets.Item(Y).SourceParameter = "DT/DT" Then
                                            LocationString = "Temp Rate of Change (" & tarpDataSets.Item(Y).ConversionUnits(1, tarpDataSets.Item(Y).ConvertParam1To) & "/" & tarpDataSets.Item(Y).ConversionUnits(0, tarpDataSets.Item(Y).ConvertTimeTo) & ")"
                                        ElseIf tarpDataSets.Item(Y).SourceParameter Like "Q*" Then
                                            If tarpDataSets.Item(Y).SourceFormat = "TSS" And tarpDataSets.Item(Y).ConvertParam2From <> -1 Then
                                                LocationString = "Heat Flux(" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & "/" & tarpDataSets.Item(Y).ConversionUnits(4, tarpDataSets.Item(Y).ConvertParam2To)
                                            Else
                                                LocationString = "Heat (" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & ")"
                                            End If
                                        ElseIf tarpDataSets.Item(Y).SourceParameter = "DQ" Then
                                            If tarpDataSets.Item(Y).SourceFormat = "TSS" And tarpDataSets.Item(Y).ConvertParam2From <> -1 Then
                                                LocationString = "Heat Flux Dif (" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & "/" & tarpDataSets.Item(Y).ConversionUnits(4, tarpDataSets.Item(Y).ConvertParam2To)
                                            Else
                                                LocationString = "Heat Dif(" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & ")"
                                            End If
                                        ElseIf tarpDataSets.Item(Y).SourceParameter = "DQ/DT" Then
                                            If tarpDataSets.Item(Y).SourceFormat = "TSS" And tarpDataSets.Item(Y).ConvertParam2From <> -1 Then
                                                LocationString = "Heat Flux Rate of Change (" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & "/" & tarpDataSets.Item(Y).ConversionUnits(4, tarpDataSets.Item(Y).ConvertParam2To) & tarpDataSets.Item(Y).ConversionUnits(0, tarpDataSets.Item(Y).ConvertTimeTo) & ")"
                                            Else
                                                LocationString = "Heat Rate of Change(" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & "/" & tarpDataSets.Item(Y).ConversionUnits(0, tarpDataSets.Item(Y).ConvertTimeTo) & ")"
                                            End If
                                        ElseIf tarpDataSets.Item(Y).SourceParameter Like "G*" Then
                                            LocationString = "Lin Cond (" & tarpDataSets.Item(Y).ConversionUnits(2, tarpDataSets.Item(Y).ConvertParam1To) & ") or Rad Cond (" & tarpDataSets.Item(Y).ConversionUnits(3, tarpDataSets.Item(Y).ConvertParam2To) & ")"
                                        End If

                                        If tarpPlots.Item(X).SeriesData(A).PrimaryAxis Then
                                            If InStr(1, Y1AxisLabel, LocationString) = 0 Then
                                                Y1AxisLabel = Y1AxisLabel & IIf(Y1AxisLabel <> "", " or ", "").ToString & LocationString
                                            End If
                                        Else
                                            If InStr(1, Y2AxisLabel, LocationString) = 0 Then
                                                Y2AxisLabel = Y2AxisLabel & IIf(Y2AxisLabel <> "", " or ", "").ToString & LocationString
                                            End If
                                        End If

                                        ' Plain and derived entries share one series counter. A
                                        ' plot that mixes both kinds still numbers its series in
                                        ' configuration order.
                                        SeriesNumber += 1
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Series " & A : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        .SeriesCollection.NewSeries()
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Series " & A & " added" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ObjectValue = .SeriesCollection(SeriesNumber)
                                        SeriesIndexOf(A) = SeriesNumber

                                        If tarpPlots.Item(X).SeriesData(A).LabelText = "" Then
                                            If tarpPlots.Item(X).UseDescriptionsAsLabels Then
                                                If BinarySearch(tarpPlots.Item(X).SeriesData(A).NodeNo, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                                    ObjectValue.Name = tarpPlots.Item(X).SeriesData(A).SourceSheetName & ":" & tarpPlots.Item(X).SeriesData(A).NodeNo
                                                Else
                                                    ObjectValue.Name = AdditionalFiles.DescriptionValues(BinarySearch(tarpPlots.Item(X).SeriesData(A).NodeNo, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1))
                                                End If
                                            Else
                                                ObjectValue.Name = tarpPlots.Item(X).SeriesData(A).SourceSheetName & ":" & tarpPlots.Item(X).SeriesData(A).NodeNo
                                            End If
                                        Else
                                            ObjectValue.Name = tarpPlots.Item(X).SeriesData(A).LabelText
                                        End If

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " X and Y Values" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)

                                        ' In this layout a group at combined index 5, in a set
                                        ' with 3 output nodes and no header row, reads row 5 - 3 +
                                        ' 2 = 4.
                                        If tarpDataSets.Item(Y).DoNotOutputNodalData Then
                                            ObjectValue.XValues = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                            ObjectValue.Values = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(Z - tarpDataSets.Item(Y).NoOutputNodes + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(Z - tarpDataSets.Item(Y).NoOutputNodes + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                        Else
                                            ' The X reference is the time row across the filtered
                                            ' last-cycle columns, the same in both layouts.
                                            ObjectValue.XValues = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(1 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                            ' In the nodal layout data begins one row below the
                                            ' time row. Row index 0 lands on row 2, or row 3 with
                                            ' a header row.
                                            ObjectValue.Values = "='" & tarpPlots.Item(X).SeriesData(A).SourceSheetName _
                                                        & "'!" & RowChar & CType(Z + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleStartFiltered + LeftColumnCount + 2, String) _
                                                        & ":" & RowChar & CType(Z + 2 + ColumnNumberOffset, String) _
                                                        & ColChar & CType(tarpDataSets.Item(Y).LastCycleEndFiltered + LeftColumnCount + 2, String)
                                        End If

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Series " & A & " X and Y Values defined" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)

                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " line properties" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)

                                        ' The density substitution also runs for plain sets. The
                                        ' xlLineTypes rows are written with the same values each
                                        ' time it runs.
                                        If ExcelVer > 12 Then
                                            If tarpPlots.Item(X).SeriesData(A).Linetype.ToLower Like "*density" Then
                                                tarpPlots.Item(X).SeriesData(A).Linetype = "Solid"
                                                For W = 0 To xlLineTypes.GetUpperBound(0)
                                                    If xlLineTypes(W, 0) = "High Density" Then
                                                        xlLineTypes(W, 1) = "-4126"
                                                    ElseIf xlLineTypes(W, 0) = "Med Density" Then
                                                        xlLineTypes(W, 1) = "-4125"
                                                    ElseIf xlLineTypes(W, 0) = "Low Density" Then
                                                        xlLineTypes(W, 1) = "-4124"
                                                    End If
                                                Next

                                                ObjectValue.border.color = 255
                                            End If
                                        End If

                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).Linetype, xlLineTypes, CompareOptions.LongThenString, 0, -1)
                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).Color, xlColors, CompareOptions.LongThenString, 0, -1)

                                        If LookupIndex <> -1 Then
                                            ObjectValue.Border.ColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                        End If

                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).Weight, xlWeights, CompareOptions.LongThenString, 0, -1)
                                        If LookupIndex <> -1 Then
                                            ObjectValue.Border.Weight = CType(xlWeights(LookupIndex, 1), Integer)
                                        End If

                                        Select Case tarpPlots.Item(X).SeriesData(A).Linetype
                                            Case "Solid"
                                                XLChart.FullSeriesCollection(SeriesNumber).select()
                                                xlApp.Selection.format.line.dashstyle = 1
                                            Case "Dashed"
                                                XLChart.FullSeriesCollection(SeriesNumber).select()
                                                xlApp.Selection.Format.Line.DashStyle = 4
                                            Case "Dotted"
                                                XLChart.FullSeriesCollection(SeriesNumber).format.line.dashstyle = 10
                                            Case "Dash-Dot"
                                                XLChart.FullSeriesCollection(SeriesNumber).format.line.dashstyle = 8
                                            Case "Dash-Dot-Dot"
                                                XLChart.FullSeriesCollection(SeriesNumber).format.line.dashstyle = 9
                                        End Select

                                        If tarpPlots.Item(X).SeriesData(A).MarkerFrequency = 1 Or True Then
                                            LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " marker properties (1)" : LogStream.WriteLine(LogText)
                                            If tarpPreference.DebugPlot Then MsgBox(LogText)
                                            LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                            If LookupIndex <> -1 Then
                                                ObjectValue.MarkerStyle = CType(xlSymbols(LookupIndex, 1), Integer)
                                                LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                If LookupIndex <> -1 Then
                                                    ObjectValue.MarkerForegroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                                End If
                                                LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                If LookupIndex <> -1 Then
                                                    ObjectValue.MarkerBackgroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                                End If
                                                ObjectValue.MarkerSize = tarpPlots.Item(X).SeriesData(A).MarkerSize
                                                ObjectValue.Shadow = tarpPlots.Item(X).SeriesData(A).MarkerShadow
                                                LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                                ObjectValue.MarkerStyle = CType(xlSymbols(LookupIndex, 1), Integer)
                                            End If
                                        End If

                                        AlreadySearched = True
                                        ObjectValue = Nothing

                                    End If
                                    If AlreadySearched Then
                                        Exit For
                                    End If
                                Next

                                If AlreadySearched Then
                                    Exit For
                                End If
                                ' With 4 nodes and empty group and parameter arrays, the loop
                                ' bound is 3 + (-1) + (-1) + 2 = 3. A full search therefore ends
                                ' at Z = 4, which this test matches.
                                If Z = tarpDataSets.Item(Y).OutputNodeList.GetUpperBound(0) + tarpDataSets.Item(Y).LocalGroupList.GetUpperBound(0) + tarpDataSets.Item(Y).LocalParameterList.GetUpperBound(0) + 3 Then
                                    MsgBox("DataSet was found, but specified node (" & tarpPlots.Item(X).SeriesData(A).NodeNo & ") was not found in DataSet (" & tarpDataSets.Item(Y).SheetName & ")")
                                    Exit For
                                End If
                            End If
                        Next

                        ' Plain sets report a missing sheet with their own message, so the text
                        ' tells which collection was searched.
                        If Y = tarpDataSets.Count Then
                            MsgBox("DataSet was not found")
                        End If
                    End If
                Next

                ' Second pass: for series whose MarkerFrequency is not 1, markers go on every Nth
                ' point and the legend key is styled directly. Only tarpDataSets are walked here.
                ' A derived source still carries its prefix, so it matches no sheet name in this
                ' pass.
                SeriesNumber = 0
                ' Entries are visited in configuration order. The series positions, however, come
                ' from SeriesIndexOf rather than from a running count.
                For A = 1 To UBound(tarpPlots.Item(X).SeriesData)
                    AlreadySearched = False
                    For Y = 0 To tarpDataSets.Count - 1
                        If tarpDataSets.Item(Y).SheetName = tarpPlots.Item(X).SeriesData(A).SourceSheetName Then
                            ' Z1 is the last combined index. A group or parameter list is counted
                            ' only when its first entry is not Nothing, which marks an empty list
                            ' here.
                            Z1 = UBound(tarpDataSets(Y).OutputNodeList)
                            ' UBound of an empty array is -1. The group list therefore adds
                            ' nothing when it is empty or when its first slot is Nothing. With 5
                            ' nodes and 2 groups, Z1 becomes 4 + 2 = 6.
                            If UBound(tarpDataSets(Y).LocalGroupList) >= 0 Then
                                If IsNothing(tarpDataSets(Y).LocalGroupList(0)) = False Then
                                    Z1 += UBound(tarpDataSets(Y).LocalGroupList) + 1
                                End If
                            End If
                            ' With 3 parameters added as well, Z1 reaches 9, the same last index
                            ' the creation pass uses when all three lists are filled.
                            If UBound(tarpDataSets(Y).LocalParameterList) >= 0 Then
                                If IsNothing(tarpDataSets(Y).LocalParameterList(0)) = False Then
                                    Z1 += UBound(tarpDataSets(Y).LocalParameterList) + 1
                                End If
                            End If

                            ' This loop has no early exit, so every candidate in the set is
                            ' tested.
                            For Z = 0 To Z1
                                FoundData = False
                                If Z <= UBound(tarpDataSets.Item(Y).OutputNodeList) Then
                                    If tarpDataSets.Item(Y).OutputNodeList(Z).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        FoundData = True
                                    End If
                                    If tarpDataSets.Item(Y).OutputNodeList(Z).ToUpper = "-" & tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        FoundData = True
                                    End If
                                ElseIf tarpDataSets.Item(Y).LocalGroupList.GetUpperBound(0) = -1 And tarpDataSets.Item(Y).LocalParameterList.GetUpperBound(0) <> -1 Then
                                    For W = 0 To tarpParameters.Count - 1
                                        If tarpDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                            Exit For
                                        End If
                                    Next
                                ElseIf Z <= UBound(tarpDataSets.Item(Y).OutputNodeList) + UBound(tarpDataSets.Item(Y).LocalGroupList) + 1 And IsNothing(tarpDataSets.Item(Y).LocalGroupList(0)) = False Then
                                    If Trim(tarpDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1)).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        For W = 0 To tarpGroups.Count - 1
                                            If tarpDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1).ToUpper = Space((tarpGroups.Item(W).GroupLevel - 1) * 2) & tarpGroups.Item(W).GroupName.ToUpper Then
                                                FoundData = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Else
                                    For W = 0 To tarpParameters.Count - 1
                                        ' This parameter offset subtracts both upper bounds and
                                        ' then 2, as the creation pass does. In the 5/2/3 example,
                                        ' Z = 9 reads parameter 2.
                                        If tarpDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1 - UBound(tarpDataSets.Item(Y).LocalGroupList) - 1).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                If FoundData Then
                                    ' SeriesIndexOf gives the chart position that the creation
                                    ' pass recorded for this entry.
                                    SeriesNumber = SeriesIndexOf(A)
                                    ' A frequency of 1 needs nothing here, because the creation
                                    ' pass already applied markers to the whole series.
                                    If tarpPlots.Item(X).SeriesData(A).MarkerFrequency <> 1 Then
                                        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " marker properties (non 1)" : LogStream.WriteLine(LogText)
                                        If tarpPreference.DebugPlot Then MsgBox(LogText)
                                        ' Thinning happens only for marker types found in
                                        ' xlSymbols. That is the same condition under which the
                                        ' creation pass set full markers.
                                        LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                        If LookupIndex <> -1 Then
                                            ' The legend key is styled on its own so the legend
                                            ' shows the marker even though most points carry none.
                                            ' Legend entries are indexed by SeriesNumber.
                                            LegendKey = XLChart.Legend.LegendEntries(SeriesNumber).LegendKey
                                            LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                            ' The marker style lookup is repeated just before use,
                                            ' so LookupIndex indexes xlSymbols at this point
                                            ' rather than xlColors.
                                            LegendKey.MarkerStyle = CType(xlSymbols(LookupIndex, 1), Integer)
                                            LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                            If LookupIndex <> -1 Then
                                                LegendKey.MarkerForegroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                            End If
                                            LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                            If LookupIndex <> -1 Then
                                                LegendKey.MarkerBackgroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                            End If
                                            LegendKey.MarkerSize = tarpPlots.Item(X).SeriesData(A).MarkerSize
                                            LegendKey.Shadow = tarpPlots.Item(X).SeriesData(A).MarkerShadow
                                            LegendKey = Nothing

                                            ' Points are styled one at a time through the chart
                                            ' object model. The time this takes grows with the
                                            ' number of points in the series.
                                            For W = 1 To .SeriesCollection(SeriesNumber).Points.Count
                                                ' Point W gets a marker when (W - 1) is a multiple
                                                ' of the frequency. With a frequency of 5, that is
                                                ' points 1, 6, 11 and so on. Every other point has
                                                ' MarkerStyle set to 0.
                                                If (W - 1) Mod (tarpPlots.Item(X).SeriesData(A).MarkerFrequency) = 0 Then
                                                    ' A kept point receives the full marker setup:
                                                    ' style, colours when found, size and shadow.
                                                    ObjectValue = .SeriesCollection(SeriesNumber).Points(W)
                                                    LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerType, xlSymbols, CompareOptions.LongThenString, 0, -1)
                                                    ObjectValue.MarkerStyle = CType(xlSymbols(LookupIndex, 1), Integer)
                                                    LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                    If LookupIndex <> -1 Then
                                                        ObjectValue.MarkerForegroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                                    End If
                                                    LookupIndex = BinarySearch(tarpPlots.Item(X).SeriesData(A).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                                                    If LookupIndex <> -1 Then
                                                        ObjectValue.MarkerBackgroundColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                                                    End If
                                                    ObjectValue.MarkerSize = tarpPlots.Item(X).SeriesData(A).MarkerSize
                                                    ObjectValue.Shadow = tarpPlots.Item(X).SeriesData(A).MarkerShadow
                                                    ObjectValue = Nothing
                                                Else
                                                    ' Points between markers have their style set to 0
                                                    ' one by one. This replaces the marker the creation
                                                    ' pass gave to the whole series.
                                                    .SeriesCollection(SeriesNumber).Points(W).MarkerStyle = 0
                                                End If
                                            Next
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next
                Next

                ' Third pass: it moves secondary series to axis group 2. It runs after all series
                ' exist and walks both collections in plot order, counting matches the same way as
                ' the creation pass.
                SeriesNumber = 0
                ' For each entry the plain sets are scanned first and then the derived sets, both
                ' with the same candidate rules as the marker pass.
                For A = 1 To UBound(tarpPlots.Item(X).SeriesData)
                    AlreadySearched = False
                    For Y = 0 To tarpDataSets.Count - 1
                        If tarpDataSets.Item(Y).SheetName = tarpPlots.Item(X).SeriesData(A).SourceSheetName Then
                            Z1 = UBound(tarpDataSets(Y).OutputNodeList)
                            If UBound(tarpDataSets(Y).LocalGroupList) >= 0 Then
                                If IsNothing(tarpDataSets(Y).LocalGroupList(0)) = False Then
                                    Z1 += UBound(tarpDataSets(Y).LocalGroupList) + 1
                                End If
                            End If
                            If UBound(tarpDataSets(Y).LocalParameterList) >= 0 Then
                                If IsNothing(tarpDataSets(Y).LocalParameterList(0)) = False Then
                                    Z1 += UBound(tarpDataSets(Y).LocalParameterList) + 1
                                End If
                            End If

                            ' Each match raises SeriesNumber by one. The count therefore follows
                            ' the order in which the creation pass appended series.
                            For Z = 0 To Z1
                                FoundData = False
                                If Z <= UBound(tarpDataSets.Item(Y).OutputNodeList) Then
                                    If tarpDataSets.Item(Y).OutputNodeList(Z).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        FoundData = True
                                    End If
                                    If tarpDataSets.Item(Y).OutputNodeList(Z).ToUpper = "-" & tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        FoundData = True
                                    End If
                                ElseIf tarpDataSets.Item(Y).LocalGroupList.GetUpperBound(0) = -1 And tarpDataSets.Item(Y).LocalParameterList.GetUpperBound(0) <> -1 Then
                                    For W = 0 To tarpParameters.Count - 1
                                        If tarpDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                            Exit For
                                        End If
                                    Next
                                ElseIf Z <= UBound(tarpDataSets.Item(Y).OutputNodeList) + UBound(tarpDataSets.Item(Y).LocalGroupList) + 1 And IsNothing(tarpDataSets.Item(Y).LocalGroupList(0)) = False Then
                                    If Trim(tarpDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1)).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        For W = 0 To tarpGroups.Count - 1
                                            If tarpDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1).ToUpper = Space((tarpGroups.Item(W).GroupLevel - 1) * 2) & tarpGroups.Item(W).GroupName.ToUpper Then
                                                FoundData = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Else
                                    For W = 0 To tarpParameters.Count - 1
                                        If tarpDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDataSets.Item(Y).OutputNodeList) - 1 - UBound(tarpDataSets.Item(Y).LocalGroupList) - 1).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                If FoundData Then
                                    ' Here the running count, not SeriesIndexOf, picks the series.
                                    ' It stays aligned with the created series as long as each
                                    ' entry matched exactly once in both passes.
                                    SeriesNumber += 1
                                    LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " axis (Pri/Sec)" : LogStream.WriteLine(LogText)
                                    If tarpPreference.DebugPlot Then MsgBox(LogText)
                                    ' Primary series stay in axis group 1; only secondary entries
                                    ' are moved.
                                    If tarpPlots.Item(X).SeriesData(A).PrimaryAxis = False Then
                                        ' Axis group 2 is the secondary value axis.
                                        .SeriesCollection(SeriesNumber).AxisGroup = Excel.XlAxisGroup.xlSecondary
                                    End If
                                End If
                            Next
                        End If
                    Next


                    ' Derived sets are matched with the DerivedDataSet: prefix, which was restored
                    ' on the plot configuration.
                    For Y = 0 To tarpDerivedDataSets.Count - 1
                        If "DerivedDataSet:" & tarpDerivedDataSets.Item(Y).SheetName = tarpPlots.Item(X).SeriesData(A).SourceSheetName Then
                            Z1 = UBound(tarpDerivedDataSets(Y).OutputNodeList)
                            If UBound(tarpDerivedDataSets(Y).LocalGroupList) >= 0 Then
                                If IsNothing(tarpDerivedDataSets(Y).LocalGroupList(0)) = False Then
                                    Z1 += UBound(tarpDerivedDataSets(Y).LocalGroupList) + 1
                                End If
                            End If
                            If UBound(tarpDerivedDataSets(Y).LocalParameterList) >= 0 Then
                                If IsNothing(tarpDerivedDataSets(Y).LocalParameterList(0)) = False Then
                                    Z1 += UBound(tarpDerivedDataSets(Y).LocalParameterList) + 1
                                End If
                            End If

                            For Z = 0 To Z1
                                FoundData = False
                                If Z <= UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) Then
                                    If tarpDerivedDataSets.Item(Y).OutputNodeList(Z).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        FoundData = True
                                    End If
                                    If tarpDerivedDataSets.Item(Y).OutputNodeList(Z).ToUpper = "-" & tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        FoundData = True
                                    End If
                                ElseIf tarpDerivedDataSets.Item(Y).LocalGroupList.GetUpperBound(0) = -1 And tarpDerivedDataSets.Item(Y).LocalParameterList.GetUpperBound(0) <> -1 Then
                                    For W = 0 To tarpParameters.Count - 1
                                        If tarpDerivedDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - 1).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                            Exit For
                                        End If
                                    Next
                                ElseIf Z <= UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) + UBound(tarpDerivedDataSets.Item(Y).LocalGroupList) + 1 And IsNothing(tarpDerivedDataSets.Item(Y).LocalGroupList(0)) = False Then
                                    If Trim(tarpDerivedDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - 1)).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                        For W = 0 To tarpGroups.Count - 1
                                            If tarpDerivedDataSets.Item(Y).LocalGroupList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - 1).ToUpper = Space((tarpGroups.Item(W).GroupLevel - 1) * 2) & tarpGroups.Item(W).GroupName.ToUpper Then
                                                FoundData = True
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Else
                                    For W = 0 To tarpParameters.Count - 1
                                        If tarpDerivedDataSets.Item(Y).LocalParameterList(Z - UBound(tarpDerivedDataSets.Item(Y).OutputNodeList) - 1 - UBound(tarpDerivedDataSets.Item(Y).LocalGroupList) - 1).ToUpper = tarpPlots.Item(X).SeriesData(A).NodeNo.ToUpper Then
                                            FoundData = True
                                            Exit For
                                        End If
                                    Next
                                End If

                                ' Derived matches raise the same counter, so positions follow
                                ' configuration order across plain and derived entries.
                                If FoundData Then
                                    SeriesNumber += 1
                                    LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & A & " axis (Pri/Sec)" : LogStream.WriteLine(LogText)
                                    If tarpPreference.DebugPlot Then MsgBox(LogText)
                                    If tarpPlots.Item(X).SeriesData(A).PrimaryAxis = False Then
                                        ' Once a series is in axis group 2, the chart has a
                                        ' secondary value axis. The formatting block below reaches
                                        ' that axis through Axes with xlSecondary.
                                        .SeriesCollection(SeriesNumber).AxisGroup = Excel.XlAxisGroup.xlSecondary
                                    End If
                                End If
                            Next
                        End If
                    Next


                Next

                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Plot Title" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)
                ' A title pushes the legend down, with its top at 21 instead of 1.
                If Trim(tarpPlots.Item(X).Title) <> "" Then 'Plot Title
                    ' The chart sheet is activated first, because selecting the title works only
                    ' on the active sheet.
                    XLChart.Activate()
                    XLChart.HasTitle = True
                    XLChart.ChartTitle.Select()
                    ' The title text is set through Characters.Text, which replaces any text the
                    ' title already had.
                    XLChart.ChartTitle.Characters.Text = tarpPlots.Item(X).Title
                    ' Top 1 places the title at the top edge, and the legend top is chosen to sit
                    ' under it.
                    XLChart.ChartTitle.Top = 1
                Else
                    XLChart.HasTitle = False
                End If

                'X Axis
                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding X Axis Properties" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)
                ' The primary X axis never uses automatic scaling. It takes the rounded computed
                ' limits unless the plot sets its own.
                With .Axes(Excel.XlAxisType.xlCategory, Excel.XlAxisGroup.xlPrimary)
                    .HasTitle = True
                    .AxisTitle.Characters.Text = XAxisLabel
                    .axistitle.characters.font.size = 14


                    ' -100000 means the minimum is not set, so the rounded computed minimum ch is
                    ' used.
                    If tarpPlots.Item(X).XAxis.Minimum = -100000.0# Then
                        .MinimumScaleIsAuto = False
                        ' The rounded computed limit is passed through FormatPlus with a
                        ' five-decimal pattern before it is assigned to the scale.
                        .MinimumScale = FormatPlus(ch, "0.00000")
                    Else
                        .MinimumScaleIsAuto = False
                        ' A configured minimum is passed on as given; it was snapped earlier only
                        ' for choosing the step.
                        .MinimumScale = FormatPlus(tarpPlots.Item(X).XAxis.Minimum, "0.00000")
                    End If

                    If tarpPlots.Item(X).XAxis.Maximum = 100000.0# Then
                        .MaximumScaleIsAuto = False
                        .MaximumScale = FormatPlus(Ci, "0.00000")
                    Else
                        .MaximumScaleIsAuto = False
                        .MaximumScale = FormatPlus(tarpPlots.Item(X).XAxis.Maximum, "0.00000")
                    End If

                    .HasMajorGridlines = True
                    .MajorUnitIsAuto = False
                    ' Cn and Co are the steps left by the range branches above. For example, a
                    ' 350-wide range whose configured step was wider than the range gives 10 and
                    ' 2.
                    .MajorUnit = FormatPlus(Cn, "0.00000")
                    ' Minor gridlines appear only when the minor step differs from the major step.
                    If Cn <> Co Then
                        .HasMinorGridlines = True
                        .MinorUnitIsAuto = False
                        .MinorUnit = FormatPlus(Co, "0.00000")
                    Else
                        .HasMinorGridlines = False
                        .MinorUnitIsAuto = True
                    End If
                    ' Major ticks sit outside the plot and minor ticks are hidden, so minor steps
                    ' appear only as gridlines.
                    .MajorTickMark = Excel.Constants.xlOutside
                    .MinorTickMark = Excel.Constants.xlNone
                    ' The low tick-label position keeps X labels at the bottom of the plot area
                    ' even when the Y range crosses zero.
                    .TickLabelPosition = Excel.Constants.xlLow
                    ' Tick-label decimals follow the minor step: 0.02 gives "0.00". A minor step
                    ' under 0.0001 leaves the existing format.
                    If Co >= 1 Then
                        .TickLabels.NumberFormat = "0"
                    ElseIf Co >= 0.1 Then
                        .TickLabels.NumberFormat = "0.0"
                    ElseIf Co >= 0.01 Then
                        .TickLabels.NumberFormat = "0.00"
                    ElseIf Co >= 0.001 Then
                        .TickLabels.NumberFormat = "0.000"
                    ElseIf Co >= 0.0001 Then
                        .TickLabels.NumberFormat = "0.0000"
                    End If
                    .ticklabels.font.size = 12
                End With

                'Y1 Axis
                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Y Axis Properties" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)
                ' The primary value axis gets the snapped Cj and Ck unless the plot sets its own
                ' limits.
                With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlPrimary)
                    .HasTitle = True
                    .AxisTitle.Characters.Text = Y1AxisLabel
                    .axistitle.characters.font.size = 14

                    ' The Integer literal -100000 is widened for the comparison, so it matches the
                    ' same sentinel as the X axis test.
                    If tarpPlots.Item(X).YAxisPrimary.Minimum = -100000 Then
                        .MinimumScaleIsAuto = False
                        .MinimumScale = FormatPlus(Cj, "0.00000")
                    Else
                        .MinimumScaleIsAuto = False
                        .MinimumScale = FormatPlus(tarpPlots.Item(X).YAxisPrimary.Minimum, "0.00000")
                    End If

                    If tarpPlots.Item(X).YAxisPrimary.Maximum = 100000 Then
                        .MaximumScaleIsAuto = False
                        .MaximumScale = FormatPlus(Ck, "0.00000")
                    Else
                        .MaximumScaleIsAuto = False
                        .MaximumScale = FormatPlus(tarpPlots.Item(X).YAxisPrimary.Maximum, "0.00000")
                    End If

                    .HasMajorGridlines = True
                    .MajorUnitIsAuto = False
                    ' The major unit is the configured division, while the limits above may have
                    ' been snapped to 10 or 1 instead.
                    .MajorUnit = tarpPlots.Item(X).YAxisPrimary.MajorDivision
                    ' Minor gridlines use the configured minor division, not a value derived from
                    ' the snapped limits.
                    If tarpPlots.Item(X).YAxisPrimary.MajorDivision <> tarpPlots.Item(X).YAxisPrimary.MinorDivision Then
                        .HasMinorGridlines = True
                        .MinorUnitIsAuto = False
                        .MinorUnit = FormatPlus(tarpPlots.Item(X).YAxisPrimary.MinorDivision, "0.00000")
                    Else
                        .HasMinorGridlines = False
                        .MinorUnitIsAuto = True
                    End If
                    .MajorTickMark = Excel.Constants.xlOutside
                    .MinorTickMark = Excel.Constants.xlNone
                    .TickLabelPosition = Excel.Constants.xlLow
                    ' The number of decimal places follows the configured minor division, so a
                    ' minor division of 0.25 shows one decimal.
                    If tarpPlots.Item(X).YAxisPrimary.MinorDivision >= 1 Then
                        .TickLabels.NumberFormat = "0"
                    ElseIf tarpPlots.Item(X).YAxisPrimary.MinorDivision >= 0.1 Then
                        .TickLabels.NumberFormat = "0.0"
                    ElseIf tarpPlots.Item(X).YAxisPrimary.MinorDivision >= 0.01 Then
                        .TickLabels.NumberFormat = "0.00"
                    ElseIf tarpPlots.Item(X).YAxisPrimary.MinorDivision >= 0.001 Then
                        .TickLabels.NumberFormat = "0.000"
                    ElseIf tarpPlots.Item(X).YAxisPrimary.MinorDivision >= 0.0001 Then
                        .TickLabels.NumberFormat = "0.0000"
                    End If
                    .ticklabels.font.size = 12
                End With

                'Secondary Y Axis
                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Secondary Y Axis Properties" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)
                ' The secondary axis is formatted only when a secondary series was added. Its
                ' scale stays automatic unless the plot sets limits.
                If UseSecondaryAxis Then
                    ' This axis exists once a series has been moved to axis group 2 in the
                    ' axis-group pass.
                    With .Axes(Excel.XlAxisType.xlValue, Excel.XlAxisGroup.xlSecondary)
                        .HasTitle = True
                        .AxisTitle.Characters.Text = Y2AxisLabel
                        .axistitle.characters.font.size = 14

                        If tarpPlots.Item(X).YAxisSecondary.Minimum = -100000 Then
                            .MinimumScaleIsAuto = True
                        Else
                            .MinimumScaleIsAuto = False
                            .MinimumScale = FormatPlus(tarpPlots.Item(X).YAxisSecondary.Minimum, "0.00000")
                        End If

                        If tarpPlots.Item(X).YAxisSecondary.Maximum = 100000 Then
                            .MaximumScaleIsAuto = True
                        Else
                            .MaximumScaleIsAuto = False
                            .MaximumScale = FormatPlus(tarpPlots.Item(X).YAxisSecondary.Maximum, "0.00000")
                        End If

                        ' The secondary major unit is always fixed to the configured division,
                        ' even when the scale limits are left automatic.
                        .MajorUnitIsAuto = False
                        .MajorUnit = tarpPlots.Item(X).YAxisSecondary.MajorDivision
                        If tarpPlots.Item(X).YAxisSecondary.MajorDivision <> tarpPlots.Item(X).YAxisSecondary.MinorDivision Then
                            .MinorUnitIsAuto = False
                            .MinorUnit = FormatPlus(tarpPlots(X).YAxisSecondary.MinorDivision, "0.00000")
                        Else
                            .MinorUnitIsAuto = True
                        End If
                        .MajorTickMark = Excel.Constants.xlOutside
                        .MinorTickMark = Excel.Constants.xlNone
                        ' Secondary tick labels sit next to the axis, while primary labels are
                        ' placed low.
                        .TickLabelPosition = Excel.Constants.xlNextToAxis
                        If tarpPlots.Item(X).YAxisSecondary.MinorDivision >= 1 Then
                            .TickLabels.NumberFormat = "0"
                        ElseIf tarpPlots.Item(X).YAxisSecondary.MinorDivision >= 0.1 Then
                            .TickLabels.NumberFormat = "0.0"
                        ElseIf tarpPlots.Item(X).YAxisSecondary.MinorDivision >= 0.01 Then
                            .TickLabels.NumberFormat = "0.00"
                        ElseIf tarpPlots.Item(X).YAxisSecondary.MinorDivision >= 0.001 Then
                            .TickLabels.NumberFormat = "0.000"
                        ElseIf tarpPlots.Item(X).YAxisSecondary.MinorDivision >= 0.0001 Then
                            .TickLabels.NumberFormat = "0.0000"
                        End If
                        .ticklabels.font.size = 12
                    End With

                End If

                'Create Series for each Event on Side Panel
                For A = 1 To tarpPlots.Item(X).EventData.GetUpperBound(0)
                    ' Each event becomes a two-point vertical line at the x value held in its
                    ' NodeNo. It is drawn from Cj to Ck, the computed Y1 limits, even when the
                    ' plot sets its own. SeriesNumber still holds the count from the axis pass, so
                    ' event series are addressed after the data series.
                    XLChart.SeriesCollection.newseries()
                    ' The new event series sits at position SeriesNumber + A, so with 4 data
                    ' series, event 1 becomes series 5.
                    With XLChart.SeriesCollection(SeriesNumber + A)
                        .name = tarpPlots.Item(X).EventData(A).LabelText
                        ' XValues is an array constant that holds the event's NodeNo twice, giving
                        ' two points at the same x value.
                        .xvalues = "={" & tarpPlots.Item(X).EventData(A).NodeNo & "," & tarpPlots.Item(X).EventData(A).NodeNo & "}"
                        ' Cj and Ck are concatenated into the array constant as text, so their
                        ' Single values become part of the formula string.
                        .values = "={" & Cj & "," & Ck & "}"
                        ' Event line colour and weight use the same name tables as the data
                        ' series; names that are not found leave Excel's defaults.
                        LookupIndex = BinarySearch(tarpPlots.Item(X).EventData(A).Color, xlColors, CompareOptions.LongThenString, 0, -1)
                        If LookupIndex <> -1 Then
                            .Border.ColorIndex = CType(xlColors(LookupIndex, 1), Integer)
                        End If
                        LookupIndex = BinarySearch(tarpPlots.Item(X).EventData(A).Weight, xlWeights, CompareOptions.LongThenString, 0, -1)
                        If LookupIndex <> -1 Then
                            .Border.Weight = CType(xlWeights(LookupIndex, 1), Integer)
                        End If

                        ' Event dash styles use the same cases as data series, including the
                        ' selection-based Solid and Dashed cases.
                        Select Case tarpPlots.Item(X).EventData(A).Linetype
                            Case "Solid"
                                XLChart.FullSeriesCollection(SeriesNumber + A).select()
                                xlApp.Selection.format.line.dashstyle = 1
                            Case "Dashed"
                                XLChart.FullSeriesCollection(SeriesNumber + A).select()
                                xlApp.Selection.Format.Line.DashStyle = 4
                            Case "Dotted"
                                XLChart.FullSeriesCollection(SeriesNumber + A).format.line.dashstyle = 10
                            Case "Dash-Dot"
                                XLChart.FullSeriesCollection(SeriesNumber + A).format.line.dashstyle = 8
                            Case "Dash-Dot-Dot"
                                XLChart.FullSeriesCollection(SeriesNumber + A).format.line.dashstyle = 9
                        End Select
                    End With
                Next

                'Format Legend

                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Formatting Legend" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)

                ' lngIndex counts legend columns. Entries are counted until one shares the Left
                ' position of the first entry, which means that entry started a new row.
                Dim lngIndex As Object = 1
                ' The legend is switched on before it is positioned and resized, so the properties
                ' below always have a legend to act on.
                .HasLegend = True
                With .Legend
                    .Position = Excel.XlLegendPosition.xlLegendPositionTop
                    .Font.Size = 10
                    ' Left 30 and Width 631 give the legend a fixed horizontal span, whatever the
                    ' number of entries.
                    .Left = 30
                    .Width = 631

                    ' Entries are deleted from the end so the indexes still to be visited keep
                    ' pointing at the same series. Each configured series is matched to the
                    ' legend entry of the series created for it.
                    For A = tarpPlots.Item(X).SeriesData.GetUpperBound(0) To 1 Step -1
                        If tarpPlots.Item(X).SeriesData(A).DontShowInLegend And SeriesIndexOf(A) > 0 Then
                            ' Deleting a legend entry hides only that entry; the series itself
                            ' stays in the chart.
                            .LegendEntries(SeriesIndexOf(A)).delete()
                        End If
                    Next

                    ' With one entry this loop does not run and lngIndex stays 1. When every entry
                    ' fits in one row, no entry shares the first Left, and lngIndex ends equal to
                    ' the entry count.
                    For A = 2 To .LegendEntries.Count
                        If .LegendEntries(A).Left = .LegendEntries(1).Left Then
                            Exit For
                        Else
                            ' lngIndex is an Object that holds an integer, so this addition is
                            ' resolved at run time.
                            lngIndex = lngIndex + 1
                        End If
                    Next
                    ' Height is 14 per row, with rows rounded up: 7 series in 3 columns give 14 *
                    ' 3 = 42. The count is the configured series count, which includes entries
                    ' hidden above and excludes event lines.
                    .Height = 14 * (Fix(UBound(tarpPlots.Item(X).SeriesData) / lngIndex) + IIf(UBound(tarpPlots.Item(X).SeriesData) Mod lngIndex = 0, 0, 1))
                    .Top = IIf(Trim(tarpPlots.Item(X).Title) <> "", 21, 1)

                End With


                'Format PlotArea
                LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Formatting PlotArea" : LogStream.WriteLine(LogText)
                If tarpPreference.DebugPlot Then MsgBox(LogText)
                With .PlotArea
                    ' The plot area gets a thin border with automatic line style and automatic
                    ' fill.
                    .Border.Weight = Excel.XlBorderWeight.xlThin
                    .Border.LineStyle = Excel.Constants.xlAutomatic
                    .Interior.ColorIndex = Excel.Constants.xlAutomatic
                    ' The plot area starts just under the legend and ends at a fixed 442. It is
                    ' narrower when there is a secondary axis, leaving room for that axis's
                    ' labels.
                    .Top = CInt(XLChart.Legend.Top + XLChart.Legend.Height)
                    ' Height is whatever remains above 442 once the legend has been placed. A
                    ' legend ending at 63 leaves 379.
                    .Height = 442 - .Top
                    .Width = CType(IIf(UseSecondaryAxis = True, 633, 656), Double)
                End With

            End With


            LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Plot " & tarpPlots.Item(X).SheetName & " Created" : LogStream.WriteLine(LogText)
            If tarpPreference.DebugPlot Then MsgBox(LogText)

        Next

        ' Reached after all plots are built or after a cancel.
        If FormOutput Then
            With Progress
                .Visible = False
            End With
        End If

        LogText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Plots Created" : LogStream.WriteLine(LogText)
        If tarpPreference.DebugPlot Then MsgBox(LogText)
        ' Exit Sub keeps a successful run from falling into the handler below. Otherwise the
        ' handler would report an error and set ErrorEncountered.
        Exit Sub

' Any runtime error in the method lands here. The last checkpoint text and the current plot name
' are reported, ErrorEncountered is set for the caller, and the remaining plots are not built. The
' chart being built stays in the workbook as far as it got.
ErrorHandler:
        ' X still indexes the plot being built, so the report names it. The message box blocks
        ' until it is dismissed, and the same text then goes to the log.
        MsgBox("Error in tarpSession.CreateXLPlots" & vbNewLine & "Last known checkpoint was " & LogText & vbNewLine & " on plot " & tarpPlots.Item(X).SheetName & vbNewLine & Err.Description & vbNewLine & "at line number " & Err.Erl)
        LogStream.WriteLine("Error in tarpSession.CreateXLPlots" & vbNewLine & "Last known checkpoint was " & LogText & vbNewLine & " on plot " & tarpPlots.Item(X).SheetName & vbNewLine & Err.Description & vbNewLine & "at line number " & Err.Erl)
        If FormOutput Then
            With Progress
                .Visible = False
            End With
        End If

        ErrorEncountered = True
        Exit Sub
        Resume


    End Sub

End Class
End Namespace
