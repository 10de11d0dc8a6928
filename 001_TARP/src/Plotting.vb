' Builds chart data from simulation results and draws it. GeneratePlotData fills each series in
' Series with time steps from CoverData as XData and with node, submodel or group values as YData,
' all held as text, and each array ends in an average slot. DefinePlotAxes then scans the visible
' series to set ranges and major divisions on XAxis, YAxis and YSecAxis, and records the index
' range of the final time run in StartPlotIndex and EndPlotIndex. DrawPlot renders frame, grid,
' curves and legend from those axes and indices, and UpdatePlotDataGrid shows the same arrays in a
' grid; the expected order is GeneratePlotData, DefinePlotAxes, DrawPlot, since each reads what
' the one before wrote. DrawPlot also writes back to shared state: it rewrites "SS" entries in
' XData, sets SmoothCurve, derives the secondary step and stores the pixel and data rectangles of
' the last drawing. CubicFit and QuadraticFit solve small linear systems for the coefficients of a
' polynomial through given points.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math

Namespace TARP
''' <summary>
''' Holds one chart: its series, three axes, title and the results object the series are read from,
''' plus index and rectangle values left behind by the last DefinePlotAxes and DrawPlot calls.
''' </summary>
Public Class Plotting
    ''' <summary>
    ''' Zero-based array of series, Nothing until a caller assigns it. DefinePlotAxes,
    ''' UpdatePlotDataGrid and DrawPlot take the X layout from Series(0) for every series, so all
    ''' series are expected to share its length and time steps; GeneratePlotData gives them that by
    ''' copying the same time list into each one.
    ''' </summary>
    Public Series() As PlotSeries
    Public XAxis As PlotAxis
    Public YAxis As PlotAxis
    Public YSecAxis As PlotAxis
    Public PlotTitle As String = " "
    ''' <summary>
    ''' Set by DefinePlotAxes when any series, visible or hidden, has PlotOnSecAxis; DrawPlot uses
    ''' it to reserve a right-hand margin, draw the secondary tick labels and heat label, and fill
    ''' DataArea2Rect.
    ''' </summary>
    Public HasSeriesOnSecAxis As Boolean = False
    ''' <summary>
    ''' Index range set by DefinePlotAxes: the points from StartPlotIndex to EndPlotIndex are the
    ''' ones scanned for axis ranges and the ones DrawPlot joins into smoothed curves. A
    ''' StartPlotIndex of -1 means no usable numeric run was found, and DrawPlot then draws no curve
    ''' for any series.
    ''' </summary>
    Private StartPlotIndex As Integer
    Private EndPlotIndex As Integer
    ''' <summary>
    ''' Pixel rectangle of the plot area from the last completed DrawPlot call.
    ''' </summary>
    Public PlotAreaRect As Rectangle
    ''' <summary>
    ''' Data-space counterpart of PlotAreaRect: X is the X axis start, Y the primary Y axis start,
    ''' and width and height are the two spans, so a point can be mapped between pixels and axis
    ''' values; data Y grows upward while pixel Y grows downward.
    ''' </summary>
    Public DataAreaRect As RectangleF
    ''' <summary>
    ''' Same pairing for the secondary Y axis; DrawPlot leaves it as an empty rectangle when no
    ''' series is on that axis.
    ''' </summary>
    Public DataArea2Rect As RectangleF
    ''' <summary>
    ''' Results the series are read from. Only the constructor that takes it sets it;
    ''' GeneratePlotData and UpdatePlotDataGrid read it, so a plot made with the parameterless
    ''' constructor needs it assigned before those calls.
    ''' </summary>
    Public CoverData As coverDataObject


    Public Sub New()
        'used to create Plotting object with no associated CoverDataObject
        XAxis = New PlotAxis
        YAxis = New PlotAxis
        YSecAxis = New PlotAxis
    End Sub
    ''' <summary>
    ''' Both constructors create the three axes so DrawPlot and DefinePlotAxes can read them before
    ''' any range is set; their numeric fields start at zero, which DrawPlot treats as a request for
    ''' its default frame.
    ''' </summary>
    Public Sub New(ByVal CoverDataObject As coverDataObject)
        CoverData = CoverDataObject
        XAxis = New PlotAxis
        YAxis = New PlotAxis
        YSecAxis = New PlotAxis
    End Sub

    ''' <summary>
    ''' Copies the title, flag and axes, and each series through its own Clone, so changing the
    ''' copy's series or axes leaves this plot untouched, while CoverData is shared by reference.
    ''' StartPlotIndex, EndPlotIndex and the three rectangles are not copied, so the copy starts
    ''' with both indices at zero and empty rectangles until DefinePlotAxes and DrawPlot run on it.
    ''' </summary>
    Public Function Clone() As Plotting
        Dim tPlotting As New Plotting
        Dim i As Integer
        With tPlotting
            .CoverData = CoverData
            .PlotTitle = PlotTitle
            .HasSeriesOnSecAxis = HasSeriesOnSecAxis
            .XAxis = XAxis.Clone()
            .YAxis = YAxis.Clone()
            .YSecAxis = YSecAxis.Clone()
            ' A plot without series yields a copy whose Series is also Nothing.
            If Not IsNothing(Series) Then
                ' ReDim to the same upper bound keeps index i of the copy matched to index i of
                ' the source.
                ReDim .Series(Series.GetUpperBound(0))
                For i = 0 To .Series.GetUpperBound(0)
                    .Series(i) = Series(i).Clone()
                Next i
            End If
        End With
        Return tPlotting
    End Function

    ''' <summary>
    ''' Range and grid step of one axis in data units. DrawPlot draws intermediate grid lines and
    ''' labels only when EndValue is above StartValue and MajorDivision is not zero; the end labels
    ''' are drawn either way.
    ''' </summary>
    Public Class PlotAxis
        Public Title As String
        Public Type As Byte 'decimal, sci, eng, fractional
        ''' <summary>
        ''' DefinePlotAxes snaps StartValue down and EndValue up to whole multiples of MajorDivision
        ''' for the X and primary Y axes; the secondary axis keeps its raw range.
        ''' </summary>
        Public StartValue As Single
        Public EndValue As Single
        ''' <summary>
        ''' DefinePlotAxes sets this for X and the primary Y axis; for the secondary axis it is left
        ''' at 0 there and derived inside DrawPlot.
        ''' </summary>
        Public MajorDivision As Single
        Public MinorDivision As Single
        Public Visible As Boolean
        ''' <summary>
        ''' Field-by-field copy; every field is a value type or a string, so the copy can be changed
        ''' without affecting the source.
        ''' </summary>
        Public Function Clone() As PlotAxis
            Dim pAxis As New PlotAxis
            With pAxis
                .Title = Me.Title
                .Type = Me.Type
                .StartValue = Me.StartValue
                .EndValue = Me.EndValue
                .MajorDivision = Me.MajorDivision
                .MinorDivision = Me.MinorDivision
                .Visible = Me.Visible
            End With
            Return pAxis
        End Function
    End Class

    ''' <summary>
    ''' One plotted line. XData and YData are parallel arrays of numbers held as text, one entry per
    ''' time step plus a final average slot; NodeSubGroup and DataType choose where GeneratePlotData
    ''' reads the values, and Source names the node, submodel, group or "from-&gt;to" pair.
    ''' </summary>
    Public Class PlotSeries
        ''' <summary>
        ''' Values formatted with four decimals by GeneratePlotData. Entries it cannot fill stay
        ''' Nothing, which UpdatePlotDataGrid uses to drop the column and which reads back as 0 when
        ''' converted to Single.
        ''' </summary>
        Public YData() As String
        ''' <summary>
        ''' Time values as text, or "SS" for steady-state steps, with "Avg" in the last slot.
        ''' DrawPlot replaces "SS" here with "-9999.0" for the points it draws.
        ''' </summary>
        Public XData() As String
        ''' <summary>
        ''' "Nod", "Sub" or "Grp"; any other value leaves the series' time entries empty after
        ''' GeneratePlotData.
        ''' </summary>
        Public NodeSubGroup As String
        Public Source As String
        ''' <summary>
        ''' Quantity code checked by GeneratePlotData, such as "T" or "Temp", "Q" or "Heat", "C" or
        ''' "Cap", "Env", "BL", "Snk", "Tmin", "Tmax" and the "HF" family; a code with no matching
        ''' case leaves the time entries empty.
        ''' </summary>
        Public DataType As String
        Public LineType As String
        Public LineColor As String
        Public LineWeight As Byte
        Public PlotOnSecAxis As Boolean
        ''' <summary>
        ''' Hidden by default; hidden series add nothing to the axis ranges and are left out of the
        ''' drawing and the legend, though they still appear in the grid.
        ''' </summary>
        Public Visible As Boolean = False
        ''' <summary>
        ''' DrawPlot sets this to True on every series it loops over, so it reads True after any
        ''' drawing whatever was assigned before.
        ''' </summary>
        Public SmoothCurve As Boolean = False
        Public Label As String

        ''' <summary>
        ''' The data arrays are copied element by element only when both exist; if either is
        ''' Nothing, the copy gets neither. Strings cannot be changed in place, so sharing the
        ''' elements does not tie the two series together.
        ''' </summary>
        Public Function Clone() As PlotSeries
            Dim tPlotSeries As New PlotSeries
            With tPlotSeries
                .Label = Me.Label
                .LineType = Me.LineType
                .NodeSubGroup = Me.NodeSubGroup
                .LineColor = Me.LineColor
                .LineWeight = Me.LineWeight
                .PlotOnSecAxis = Me.PlotOnSecAxis
                .Visible = Me.Visible
                .SmoothCurve = Me.SmoothCurve
                .DataType = Me.DataType
                .Source = Me.Source
                If (IsNothing(YData) Or IsNothing(XData)) = True Then
                Else
                    ReDim .YData(YData.GetUpperBound(0))
                    ReDim .XData(XData.GetUpperBound(0))
                    For i = 0 To XData.GetUpperBound(0)
                        .XData(i) = XData(i)
                    Next i
                    For i = 0 To YData.GetUpperBound(0)
                        .YData(i) = YData(i)
                    Next i
                End If
            End With
            Return tPlotSeries
        End Function
        ''' <summary>
        ''' Needed because the class also declares a constructor with parameters, which stops the
        ''' language from supplying a parameterless one; Clone relies on it.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' SubNodeGroup is stored as NodeSubGroup. SmoothCurve and the data arrays keep their
        ''' defaults. Left out, a series goes hidden on the secondary axis with line weight 1.
        ''' </summary>
        Public Sub New(ByVal SubNodeGroup As String, ByVal DataType As String, ByVal Source As String, ByVal Label As String, ByVal LineType As String, ByVal LineColor As String, Optional ByVal SecAxis As Boolean = True, Optional ByVal Lineweight As Byte = 1, Optional ByVal Visible As Boolean = False)
            Me.NodeSubGroup = SubNodeGroup
            Me.DataType = DataType
            Me.Source = Source
            Me.Label = Label
            Me.LineType = LineType
            Me.LineColor = LineColor
            Me.PlotOnSecAxis = SecAxis
            Me.LineWeight = Lineweight
            Me.Visible = Visible
        End Sub
    End Class

    ''' <summary>
    ''' Axis ranges come from the visible series unless the optional arguments override them. All
    ''' four X and Y limits zero means fully automatic; a zero X pair with Y limits given fixes the
    ''' primary Y range and keeps X automatic; a zero Y pair fixes X and keeps Y automatic;
    ''' otherwise both are fixed. XDivisions and YDivisions replace the computed step when not zero,
    ''' except that a single-axis override clears the step argument of the other, automatic axis.
    ''' Y2Min and Y2Max only apply when they enclose the scanned secondary data.
    ''' </summary>
    Public Sub DefinePlotAxes(Optional ByVal Xmin As Single = 0.0, Optional ByVal Xmax As Single = 0.0, Optional ByVal Ymin As Single = 0.0, Optional ByVal Ymax As Single = 0.0, Optional ByVal Y2Min As Single = 0.0, Optional ByVal Y2Max As Single = 0.0, Optional ByVal XDivisions As Single = 0.0, Optional ByVal YDivisions As Single = 0.0)

        ' ***********************************************************************************
        ' * Subroutine DefinePlotAxes
        ' *    purpose:  This function takes in all the data series to
        ' *              plot.  It then
        ' *              a. establishes the time range to be plotted
        ' *              b. determines the maximum temperature for each
        ' *                 plot, and
        ' *              c. considers effects of preselected x or y axes
        ' *                 settings.
        ' *              The function considers uses a primitive auto-
        ' *              ranging algorithm.  This is generally not the
        ' *              best to do - it can give some serious wobbles -
        ' *              but the resulting graphs seem to turn out okay.
        ' ***********************************************************************************

        ' ***************
        ' * Declaration *
        ' ***************

        Dim iSeries As Integer         'counting variable
        Dim iPTS As Integer            'counting variable
        Dim fTMP1Max As Single         'the argest value on the Pri Y axis
        Dim fTMP2Max As Single         'the largest value on the 2ndy Y axis
        Dim fTMP1Min As Single         'the smallest value on the Pri Y axis
        Dim fTMP2Min As Single         'the smallest value on the 2ndy Y axis
        Dim fXMin As Single            'the smallest value on the X axis
        Dim fXMax As Single            'the largest value on the X axis
        Dim fXRange As Single          'range of X
        Dim fYRange As Single          'range of Y
        ' Powers of ten that record how far the X and Y spans were scaled while being rounded to a
        ' step size.
        Dim tP1 As Single
        Dim tP2 As Single
        'check for the case of a preselected set of axis settings
        Dim bTMP2dataExists As Boolean = False 'flag signaling is there is Time v Temp2 data)


        ' ***************
        ' * Body        *
        ' ***************
        On Error GoTo ErrorHandler
        ' The last XData slot holds the "Avg" label written by GeneratePlotData, so the scanned
        ' range ends one index earlier, at the last real time step. Series(0) sets this bound for
        ' every series.
        If Not IsNothing(Me) Then
            EndPlotIndex = Series(0).XData.GetUpperBound(0) - 1
        Else
            StartPlotIndex = -1
            EndPlotIndex = 0
        End If

        'Clear out old axes
        XAxis = New PlotAxis
        ' Replacing the axes zeroes their ranges and steps and drops their titles, so any later
        ' early return leaves zeros, which DrawPlot turns into its default frame.
        YAxis = New PlotAxis
        ' Any series with PlotOnSecAxis, visible or hidden, turns on the secondary axis; the loop
        ' stops at the first one found.
        For iSeries = 0 To Series.GetUpperBound(0)
            If Series(iSeries).PlotOnSecAxis = True Then bTMP2dataExists = True : Exit For
        Next iSeries
        ' Without secondary series YSecAxis keeps its previous values, but with HasSeriesOnSecAxis
        ' False DrawPlot does not draw its labels.
        If bTMP2dataExists = True Then
            'Clear out old axes
            YSecAxis = New PlotAxis
            HasSeriesOnSecAxis = True
        Else : HasSeriesOnSecAxis = False
        End If
        ' Walks backward from the last time step to find where the final run of rising times
        ' begins, so repeated cycles are scanned and plotted only for their last pass. Example:
        ' XData 0, 10, 20, 0, 5, 10, "Avg" stops at index 3, where 0 is below the 20 before it,
        ' giving StartPlotIndex 3 and EndPlotIndex 5.
        StartPlotIndex = -1
        ' An entry that is not a number at the current index is passed over; with fewer than two
        ' time steps the loop does not run and StartPlotIndex stays -1.
        For iPTS = Series(0).XData.GetUpperBound(0) - 1 To 1 Step -1
            If IsNumeric(Series(0).XData(iPTS)) = True Then
                If IsNumeric(Series(0).XData(iPTS - 1)) = True Then
                    ' Only a drop counts as a run start; equal neighbouring times keep the walk
                    ' going.
                    If CType(Series(0).XData(iPTS), Single) < CType(Series(0).XData(iPTS - 1), Single) Then
                        StartPlotIndex = iPTS
                        Exit For
                    ElseIf iPTS = 1 Then
                        ' Reaching the second point without a drop means the whole series is one
                        ' run, so it starts at index 0.
                        StartPlotIndex = iPTS - 1
                        Exit For
                    End If
                Else : StartPlotIndex = iPTS
                    Exit For
                End If
            End If
        Next iPTS

        ' Sentinels that any real value replaces; if they survive the scan, no visible series
        ' contributed, which the tests further down detect.
        fXMin = 1000000
        fXMax = -1000000
        fTMP1Min = 1000000
        fTMP1Max = -1000000
        fTMP2Min = 1000000
        fTMP2Max = -1000000
        'loop through all the entries to be plotted, and check for ranges of preselected axes
        For iSeries = 1 To Series.GetUpperBound(0) + 1
            'the following check condition (StartPlotIndex = -1) occurs when the subroutine is called from createplotfile
            'which only fills in preselected axis values and does not require the presence of a dataseries to plot
            If StartPlotIndex = -1 Then
                'Take out a preset series of plots

                XAxis.StartValue = -1
                ' Reached when no numeric run was found, on the first pass before any point is
                ' scanned. Unlike zeros, the -1 values are not replaced by DrawPlot's default
                ' frame.
                XAxis.EndValue = -1
                YAxis.StartValue = -1
                YAxis.EndValue = -1
                Exit Sub
            End If
            ' Every visible series widens the X range and either the primary or the secondary Y
            ' range with each point from StartPlotIndex to EndPlotIndex, reading the values as
            ' Single from their text.
            For iPTS = StartPlotIndex To EndPlotIndex
                If Series(iSeries - 1).Visible = True Then 'check the preselected plot range value unless plot is not visible
                    If (iSeries = 1 Or True) Then
                        If CType(Series(iSeries - 1).XData(iPTS), Single) > fXMax Then fXMax = CType(Series(iSeries - 1).XData(iPTS), Single)
                        If CType(Series(iSeries - 1).XData(iPTS), Single) < fXMin Then fXMin = CType(Series(iSeries - 1).XData(iPTS), Single)
                    End If
                    ' PlotOnSecAxis decides which pair of bounds a point updates, so primary and
                    ' secondary ranges are kept apart.
                    If Series(iSeries - 1).PlotOnSecAxis = False Then
                        If CType(Series(iSeries - 1).YData(iPTS), Single) > fTMP1Max Then fTMP1Max = CType(Series(iSeries - 1).YData(iPTS), Single)  'check the preselected plot range value
                        If CType(Series(iSeries - 1).YData(iPTS), Single) < fTMP1Min Then fTMP1Min = CType(Series(iSeries - 1).YData(iPTS), Single)  'check the preselected plot range value
                    Else
                        If CType(Series(iSeries - 1).YData(iPTS), Single) > fTMP2Max Then fTMP2Max = CType(Series(iSeries - 1).YData(iPTS), Single)  'check the preselected plot range value
                        If CType(Series(iSeries - 1).YData(iPTS), Single) < fTMP2Min Then fTMP2Min = CType(Series(iSeries - 1).YData(iPTS), Single)  'check the preselected plot range value
                    End If
                End If
            Next iPTS
        Next iSeries

        ' No overrides: the scanned ranges are used as they are.
        If Xmin = 0 And Xmax = 0 And Ymin = 0 And Ymax = 0 Then

        ElseIf Xmin = 0 And Xmax = 0 Then ' then y-axis values are set and x-axis are variable
            ' Y fixed and X automatic. The secondary rule: data from 5 to 40 with Y2Min 0 and
            ' Y2Max 50 takes 0 to 50, while Y2Min 10 is ignored because it is not below 5.
            If HasSeriesOnSecAxis = True Then
                If Y2Max > fTMP2Max And Y2Min < fTMP2Min Then
                    fTMP2Max = Y2Max
                    fTMP2Min = Y2Min
                End If
            End If
            fTMP1Min = Ymin
            fTMP1Max = Ymax
            ' The step of this automatic X axis is computed below rather than taken from the
            ' argument.
            XDivisions = 0.0
        ElseIf Ymin = 0 And Ymax = 0 Then ' then x-axis values are set and y-axis are variable
            ' X fixed and Y automatic; the Y step is likewise computed rather than taken from the
            ' argument.
            fXMin = Xmin
            fXMax = Xmax
            YDivisions = 0.0
        ElseIf fXMin = 1000000 And fXMax = -1000000 And fTMP1Min = 1000000 And fTMP1Max = -1000000 And fTMP2Min = 1000000 And fTMP2Max = -1000000 Then
            Exit Sub
        ElseIf Not (Xmin = 0 And Xmax = 0 And Ymin = 0 And Ymax = 0) Then
            If HasSeriesOnSecAxis = True Then
                If Y2Max > fTMP2Max And Y2Min < fTMP2Min Then
                    fTMP2Max = Y2Max
                    fTMP2Min = Y2Min
                End If
            End If
            fXMin = Xmin
            fXMax = Xmax
            fTMP1Min = Ymin
            fTMP1Max = Ymax
        End If
        ' A flat secondary range is opened by 0.1 each way, e.g. 20 to 20 becomes 19.9 to 20.1, so
        ' the secondary scale in DrawPlot has a non-zero span.
        If HasSeriesOnSecAxis = True Then
            If fTMP2Max = fTMP2Min Then
                fTMP2Max += 0.1
                fTMP2Min -= 0.1
            End If
        End If
        ' With every visible series on the secondary axis, the primary axis takes the secondary range.
        If fTMP1Min = 1000000 And fTMP1Max = -1000000 Then fTMP1Min = fTMP2Min : fTMP1Max = fTMP2Max

        ' Spans of the X and primary Y ranges; these variables are turned into step sizes below.
        fXRange = fXMax - fXMin
        fYRange = fTMP1Max - fTMP1Min


        ' A negative span comes from sentinels still in place, meaning no visible data for that
        ' axis, or from a given minimum above its maximum; either way the return leaves the zeroed
        ' axes.
        If fXRange < 0 Then Exit Sub
        If fYRange < 0 Then Exit Sub
        ' A flat Y range is opened by 1 each way, e.g. 50 to 50 becomes 49 to 51; the span
        ' variable is set to 1 rather than 2, so the rounding below yields a step of 0.1.
        If fTMP1Max = fTMP1Min Then fYRange = 1 : fTMP1Max = fTMP1Max + fYRange : fTMP1Min = +fTMP1Min - fYRange
        ' The same for X: 100 to 100 becomes 99 to 101 with a step of 0.1.
        If fXMax = fXMin Then fXRange = 1 : fXMax = fXMax + fXRange : fXMin = fXMin - fXRange
        tP1 = 1
        tP2 = 1
        ' An infinite span stays infinite when divided by ten and would never scale into range, so
        ' it returns before the loops.
        If Single.IsPositiveInfinity(fXRange) = True Then Exit Sub
        ' The major division is the range rounded and then divided by ten. A range of 1 or more is
        ' scaled into [0.1, 1), rounded to one decimal and scaled back. Example: 3700 becomes
        ' 0.37, rounds to 0.4, and gives a division of 400. A range below 1 is scaled into [1, 10)
        ' instead and rounded to a whole number: 0.037 becomes 3.7, rounds to 4, and gives 0.004.
        ' A range of exactly 0 takes neither branch and stays 0.
        If fXRange >= 1 Then
            Do While fXRange >= 1
                fXRange = fXRange / 10
                tP1 = tP1 * 10
            Loop
            fXRange = Round(fXRange, 1)
            fXRange = fXRange * tP1 / 10
        ElseIf fXRange < 1 And fXRange > 0 Then
            Do While fXRange < 1
                fXRange = fXRange * 10
                tP1 = tP1 / 10
            Loop
            fXRange = Round(fXRange, 0)
            fXRange = fXRange * tP1 / 10
        End If

        If Single.IsPositiveInfinity(fYRange) = True Then Exit Sub
        ' Y follows the X rounding with its own power of ten, e.g. a span of 62 becomes 0.62,
        ' rounds to 0.6 and gives a step of 6.
        If fYRange >= 1 Then
            Do While fYRange >= 1
                fYRange = fYRange / 10
                tP2 = tP2 * 10
            Loop
            fYRange = Round(fYRange, 1)
            fYRange = fYRange * tP2 / 10
        ElseIf fYRange < 1 And fYRange > 0 Then
            Do While fYRange < 1
                fYRange = fYRange * 10
                tP2 = tP2 / 10
            Loop
            fYRange = Round(fYRange, 0)
            fYRange = fYRange * tP2 / 10
        End If

        ' A given division replaces the computed step for that axis.
        If XDivisions <> 0.0 Then fXRange = XDivisions
        If YDivisions <> 0.0 Then fYRange = YDivisions

        ' The minimum snaps down to a multiple of the step (Int floors, so -3 with step 4 goes to
        ' -4), and the maximum goes up to the next multiple unless it already lies within 0.0001
        ' of a step of one. Example: X from 3 to 37 with step 4 becomes 0 to 40.
        fXMin = Int(fXMin / fXRange) * fXRange
        fXMax = CType((Int(fXMax / fXRange) + (IIf(Abs(fXMax / fXRange - Int(fXMax / fXRange)) < 0.0001, 0, 1))) * fXRange, Single)
        ' Y example: data from 12 to 58 has a span of 46, which rounds to a step of 5; 12 snaps
        ' down to 10 and 58 up to 60.
        fTMP1Min = Int(fTMP1Min / fYRange) * fYRange
        ' The Y end uses the same tolerance as the X end.
        fTMP1Max = CType((Int(fTMP1Max / fYRange) + (IIf(Abs(fTMP1Max / fYRange - Int(fTMP1Max / fYRange)) < 0.0001, 0, 1))) * fYRange, Single)

        XAxis.StartValue = fXMin
        XAxis.MajorDivision = fXRange
        XAxis.EndValue = fXMax
        YAxis.StartValue = fTMP1Min
        YAxis.MajorDivision = fYRange
        YAxis.EndValue = fTMP1Max

        ' The secondary axis keeps its unsnapped range, possibly widened or overridden above, and
        ' a step of 0; DrawPlot derives its step so its labels line up with the primary grid.
        If HasSeriesOnSecAxis = True Then
            YSecAxis.StartValue = fTMP2Min
            YSecAxis.MajorDivision = 0
            YSecAxis.EndValue = fTMP2Max
        End If
        Exit Sub
' Any runtime error in the body, such as Series being Nothing or a time or value that does not
' convert to Single, lands here; the message is shown and the axes keep whatever was assigned
' before the error.
ErrorHandler:
        MsgBox("Error in coverObjects.DefinePlotAxes Method:" & Err.Description)

    End Sub

    ''' <summary>
    ''' Fills XData and YData of every series from CoverData. Times are scaled by TimeMultiplier;
    ''' temperatures and sink values by TemperatureMultiplier plus TemperatureOffset; heats,
    ''' environment heats and backloads by HeatMultiplier; capacitances by CapacitanceMultiplier;
    ''' heat-flow sums are written unscaled. Values get four decimals, and each array has one slot
    ''' past the last time step that ends up holding "Avg" in XData and the last-cycle average in
    ''' YData. MinHeatValue and SortByValue are only passed on to the heat-flow query.
    ''' </summary>
    Public Sub GeneratePlotData(Optional ByVal MinHeatValue As Single = 0.001F, Optional ByVal SortByValue As String = "Type then Heat")
        Dim iIndex As Integer
        Dim sTitle As String
        Dim sSource As String = ""
        Dim sSubName As String = ""
        Dim sGroupName As String = ""
        ' Group level to match, derived from the padding around the group name.
        Dim bGroupID As Byte
        Dim iCycle As Long
        Dim lSete As Long
        Dim iMatch As Integer = -1
        Dim iSubTMatch As Integer = -1
        Dim iGroupMatch As Integer = -1
        Dim iSubQMatch As Integer = -1
        Dim iSubCMatch As Integer = -1
        Dim iSeries As Integer
        Dim iCount As Integer
        Dim sFromNode As String = ""
        Dim sToNode As String = ""

        On Error GoTo ErrorHandler

        ' Each series is rebuilt from scratch; the ReDim calls below discard earlier contents of
        ' XData and YData.
        For iSeries = 0 To Series.GetUpperBound(0)


            'reset the time and heat multiplier to 1.0 if it is not yet set
            If coverGlobals.TimeMultiplier = 0 Then coverGlobals.TimeMultiplier = 1.0
            If coverGlobals.HeatMultiplier = 0 Then coverGlobals.HeatMultiplier = 1.0
            If coverGlobals.TemperatureMultiplier = 0 Then coverGlobals.TemperatureMultiplier = 1.0
            ' A zero multiplier would zero every value, so zero is taken as unset and replaced by
            ' 1. These are shared globals, so the replacement stays in effect after this call
            ' returns.
            If coverGlobals.CapacitanceMultiplier = 0 Then coverGlobals.CapacitanceMultiplier = 1.0
            If coverGlobals.LinCondMultiplier = 0 Then coverGlobals.LinCondMultiplier = 1.0
            If coverGlobals.RadCondMultiplier = 0 Then coverGlobals.RadCondMultiplier = 1.0

            'read time steps into xdata array

            ReDim Series(iSeries).XData(CoverData.Temps.NoTimesteps)
            ' XData has NoTimesteps + 1 slots: one per time step and a final one for the "Avg"
            ' label.
            For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                ' Both "SS" and "-99999" mark steady-state steps and are stored as "SS"; other
                ' steps are converted to Double and scaled, so "30" with a TimeMultiplier of 2
                ' becomes "60".
                If CoverData.Temps.TimeSteps(lSete) <> ("SS") And CoverData.Temps.TimeSteps(lSete) <> "-99999" Then
                    Series(iSeries).XData(lSete) = (CType(CoverData.Temps.TimeSteps(lSete), Double) * coverGlobals.TimeMultiplier).ToString
                Else : Series(iSeries).XData(lSete) = "SS"
                End If
            Next
            ' A finished For loop leaves its counter one past the end bound, so lSete equals
            ' NoTimesteps here and this writes the extra slot.
            Series(iSeries).XData(lSete) = ("Avg")
            'detect Plot line source type
            sSource = ""
            ' Names and match indices are reset for each series, so a lookup result from an
            ' earlier series cannot leak into this one.
            sSubName = ""
            sGroupName = ""
            iCount = -1
            iMatch = -1
            iSubTMatch = -1
            iGroupMatch = -1
            iSubQMatch = -1
            iSubCMatch = -1
            ReDim Series(iSeries).YData(CoverData.Temps.NoTimesteps)

            ' Fresh YData elements are Nothing; any left unfilled by the cases below stay Nothing.
            If Series(iSeries).NodeSubGroup = "Nod" Then
                sSource = Series(iSeries).Source
                Select Case Series(iSeries).DataType
                    ' Node temperatures: each value becomes the stored temperature times the
                    ' multiplier plus the offset, e.g. 300 with multiplier 1 and offset -273.15
                    ' gives "26.8500".
                    Case "T", "Temp"
                        'find var number that equals needed value
                        'handle no node data
                        If Not IsNothing(CoverData.Temps) Then
                            ' The node index comes from GetNodeIndex only when the table has
                            ' nodes; otherwise iMatch stays -1.
                            If CoverData.Temps.NoNodes > 0 Then iMatch = CoverData.Temps.GetNodeIndex(sSource)
                        End If
                        ' With no nodes the case ends early and the series keeps empty time
                        ' entries.
                        If CoverData.Temps.NoNodes <= 0 Then Exit Select
                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            Series(iSeries).YData(lSete) = Format(CoverData.Temps.GetDataPoint(iMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    ' Node heats use their own match index and table, scaled by HeatMultiplier
                    ' with no offset.
                    Case "Q", "Heat"
                        'handle no node data
                        If Not IsNothing(CoverData.Heats) Then
                            If CoverData.Heats.NoNodes > 0 Then iSubQMatch = CoverData.Heats.GetNodeIndex(sSource)
                        End If
                        If CoverData.Heats.NoNodes <= 0 Then Exit Select
                        For lSete = 0 To CoverData.Heats.NoTimesteps - 1
                            Series(iSeries).YData(lSete) = Format(CoverData.Heats.GetDataPoint(iSubQMatch, lSete) * coverGlobals.HeatMultiplier, "0.0000")
                        Next
                    ' Node capacitances, scaled by CapacitanceMultiplier with no offset.
                    Case "C", "Cap"
                        'handle no node data
                        If Not IsNothing(CoverData.Caps) Then
                            If CoverData.Caps.NoNodes > 0 Then iSubCMatch = CoverData.Caps.GetNodeIndex(sSource)
                        End If
                        If CoverData.Caps.NoNodes <= 0 Then Exit Select
                        For lSete = 0 To CoverData.Caps.NoTimesteps - 1
                            Series(iSeries).YData(lSete) = Format(CoverData.Caps.GetDataPoint(iSubCMatch, lSete) * coverGlobals.CapacitanceMultiplier, "0.0000")
                        Next
                    ' Environment heats have their own time list, so they are resampled onto the
                    ' temperature time steps: a two-row table of time and value is built, then
                    ' each temperature step is looked up in it. A node that is not found gives an
                    ' all-zero table.
                    Case "Env"
                        'find var number that equals needed value
                        'handle no node data
                        If Not IsNothing(CoverData.EnvHeats) Then
                            If CoverData.EnvHeats.NoNodes > 0 Then iMatch = CoverData.EnvHeats.GetNodeIndex(sSource)
                        End If
                        sTitle = "Adding Plot Data - Synched Envs - Node"

                        If Not IsNothing(CoverData.EnvHeats) Then
                            If CoverData.EnvHeats.NoNodes > 0 Then
                                ' Row 0 holds the times and row 1 the values; a non-numeric time
                                ' is stored as -99999 in row 0.
                                Dim aHeatData(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                For lSete = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                    If IsNumeric(CoverData.EnvHeats.TimeSteps(lSete)) = True Then
                                        aHeatData(0, lSete) = CType(CoverData.EnvHeats.TimeSteps(lSete), Single)
                                    Else : aHeatData(0, lSete) = -99999.0
                                    End If
                                    If iMatch = -1 Then
                                        aHeatData(1, lSete) = 0.0
                                    Else : aHeatData(1, lSete) = CoverData.EnvHeats.GetDataPoint(iMatch, lSete)
                                    End If
                                Next

                                iCycle = 6
                                ' Steady-state temperature steps take the first tabulated value;
                                ' other steps are interpolated by
                                ' Common.PiecewiseLinearInterpolation at the unscaled temperature
                                ' time, matching the unscaled times in row 0, and the result is
                                ' scaled by HeatMultiplier.
                                For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                                    ' OrElse matters here: an "SS" step ends the test before the
                                    ' numeric comparison, which could not convert that text to a
                                    ' number.
                                    If CoverData.Temps.TimeSteps(lSete) = "SS" OrElse CoverData.Temps.TimeSteps(lSete) = -99999 Then
                                        Series(iSeries).YData(lSete) = Format(aHeatData(1, 0) * coverGlobals.HeatMultiplier, "0.0000")
                                    Else : Series(iSeries).YData(lSete) = Format(Common.PiecewiseLinearInterpolation(aHeatData, CType(CoverData.Temps.TimeSteps(lSete), Single)) * coverGlobals.HeatMultiplier, "0.0000")
                                    End If
                                    iCycle += 1
                                Next
                            End If
                        End If
                    ' Backloads follow the same resampling as environment heats, with iGroupMatch
                    ' holding the node index.
                    Case "BL"
                        'find var number that equals needed value
                        'handle no node data
                        If Not IsNothing(CoverData.Backloads) Then
                            If CoverData.Backloads.NoNodes > 0 Then iGroupMatch = CoverData.Backloads.GetNodeIndex(sSource)
                        End If
                        sTitle = "Adding Plot Data - Synched BLs - Node"

                        If Not IsNothing(CoverData.Backloads) Then
                            If CoverData.Backloads.NoNodes > 0 Then
                                Dim aHeatData(1, CoverData.Backloads.NoTimesteps - 1) As Single
                                For lSete = 0 To CoverData.Backloads.NoTimesteps - 1
                                    If IsNumeric(CoverData.Backloads.TimeSteps(lSete)) = True Then
                                        aHeatData(0, lSete) = CType(CoverData.Backloads.TimeSteps(lSete), Single)
                                    Else : aHeatData(0, lSete) = -99999.0
                                    End If
                                    If iGroupMatch = -1 Then
                                        aHeatData(1, lSete) = 0.0
                                    Else : aHeatData(1, lSete) = CoverData.Backloads.GetDataPoint(iGroupMatch, lSete)
                                    End If
                                Next

                                iCycle = 6
                                For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                                    If CoverData.Temps.TimeSteps(lSete) = "SS" OrElse CoverData.Temps.TimeSteps(lSete) = -99999 Then
                                        Series(iSeries).YData(lSete) = Format(aHeatData(1, 0) * coverGlobals.HeatMultiplier, "0.0000")
                                    Else : Series(iSeries).YData(lSete) = Format(Common.PiecewiseLinearInterpolation(aHeatData, CType(CoverData.Temps.TimeSteps(lSete), Single)) * coverGlobals.HeatMultiplier, "0.0000")
                                    End If
                                    iCycle += 1
                                Next
                            End If
                        End If
                    ' Sinks follow the same resampling, but their values take the temperature
                    ' multiplier and offset instead of the heat multiplier.
                    Case "Snk"
                        'find var number that equals needed value
                        'handle no node data
                        If Not IsNothing(CoverData.EqSinks) Then
                            If CoverData.EqSinks.NoNodes > 0 Then iSubQMatch = CoverData.EqSinks.GetNodeIndex(sSource)
                        End If
                        sTitle = "Adding Plot Data - Synched Sinks - Node"
                        If Not IsNothing(CoverData.EqSinks) Then
                            If CoverData.EqSinks.NoNodes > 0 Then
                                Dim aHeatData(1, CoverData.EqSinks.NoTimesteps - 1) As Single
                                For lSete = 0 To CoverData.EqSinks.NoTimesteps - 1
                                    If IsNumeric(CoverData.EqSinks.TimeSteps(lSete)) = True Then
                                        aHeatData(0, lSete) = CType(CoverData.EqSinks.TimeSteps(lSete), Single)
                                    Else : aHeatData(0, lSete) = -99999.0
                                    End If
                                    If iSubQMatch = -1 Then
                                        aHeatData(1, lSete) = 0.0
                                    Else : aHeatData(1, lSete) = CoverData.EqSinks.GetDataPoint(iSubQMatch, lSete)
                                    End If
                                Next

                                iCycle = 6
                                For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                                    If CoverData.Temps.TimeSteps(lSete) = "SS" OrElse CoverData.Temps.TimeSteps(lSete) = -99999 Then
                                        Series(iSeries).YData(lSete) = Format(aHeatData(1, 0) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                                    Else : Series(iSeries).YData(lSete) = Format(Common.PiecewiseLinearInterpolation(aHeatData, CType(CoverData.Temps.TimeSteps(lSete), Single)) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                                    End If
                                    iCycle += 1
                                Next
                            End If
                        End If
                    ' Heat flow between two nodes: Source must read "from->to", e.g. "10->20"
                    ' gives "10" and "20". Without "->" the Substring call fails and the error
                    ' handler ends the method.
                    Case "HF"
                        sFromNode = sSource.Substring(0, sSource.IndexOf("->"))
                        sToNode = sSource.Substring(sSource.IndexOf("->") + 2)
                        ' Asks the heat-flow object for the terms of the from node; the loops
                        ' below read the table it leaves in HeatFlowData.
                        CoverData.BHF.SetHeatFlowData(sFromNode, , , , SortByValue, MinHeatValue, True, 0)
                        'plot each heat flow node and breakpt
                        For iIndex = 7 To CoverData.BHF.HeatFlowData.GetUpperBound(0)
                            ' Row 6 of HeatFlowData labels the columns and rows from 7 hold terms.
                            ' Each column labelled "Heat j" is the next time step, counted by
                            ' iCycle from 0, and every term row whose column 3 equals the to node
                            ' adds its value there; the first addition reads the empty entry as 0.
                            ' Example: two such rows with 1.5 and 2.0 in the first "Heat j" column
                            ' give YData(0) = "3.5000".
                            iCycle = 0
                            For lSete = 3 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                                ' Columns with any other row-6 label are passed over without
                                ' advancing iCycle.
                                If CoverData.BHF.HeatFlowData(6, lSete) = "Heat j" Then
                                    'sum all the heats for this heat flow j node for that end node - the problem is retrieval of this data is node X sink and we need to know the node and sink that equals a breakpoint
                                    If CoverData.BHF.HeatFlowData(iIndex, 3) = sToNode Then
                                        Series(iSeries).YData(iCycle) = Format(CType(CoverData.BHF.HeatFlowData(iIndex, lSete), Single) + CType(Series(iSeries).YData(iCycle), Single), "0.0000")
                                    End If
                                    iCycle += 1
                                End If
                            Next lSete
                        Next iIndex
                    Case Else
                End Select
            ElseIf Series(iSeries).NodeSubGroup = "Sub" Then
                ' Submodel data: Source is the submodel name, looked up by exact match in the
                ' list; when none matches, the time entries stay empty.
                sSubName = Series(iSeries).Source
                Select Case Series(iSeries).DataType
                    Case "T", "Temp"
                        If Not IsNothing(CoverData.Temps.LocalSubmodelList) Then
                            sTitle = "Finding Plot Data For Temps Index - SubT"
                            For iIndex = 0 To CoverData.Temps.LocalSubmodelList.GetUpperBound(0)
                                If CoverData.Temps.LocalSubmodelList(iIndex) = sSubName Then
                                    iSubTMatch = iIndex
                                    Exit For
                                End If
                            Next iIndex
                        End If

                        sTitle = "Adding Plot Data - SubT"
                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iSubTMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Temps.LocalSubmodelData(iSubTMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    ' Minimum temperature of a submodel: the parameter list is searched for "Min"
                    ' followed by the submodel name, e.g. "MinA" for submodel "A"; "Tmax" below
                    ' does the same with "Max".
                    Case "Tmin"
                        If Not IsNothing(CoverData.Temps.LocalSubmodelParameterList) Then
                            sTitle = "Finding Plot Data For Min/Max Temps Index - SubTmin"
                            For iIndex = 0 To CoverData.Temps.LocalSubmodelParameterList.GetUpperBound(0)
                                If CoverData.Temps.LocalSubmodelParameterList(iIndex) = "Min" & sSubName Then
                                    iSubTMatch = iIndex
                                    Exit For
                                End If
                            Next iIndex
                        End If

                        sTitle = "Adding Plot Data - SubTmin"
                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iSubTMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Temps.LocalSubmodelParameterData(iSubTMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    Case "Tmax"
                        If Not IsNothing(CoverData.Temps.LocalSubmodelParameterList) Then
                            sTitle = "Finding Plot Data For Min/Max Temps Index - SubTmax"
                            For iIndex = 0 To CoverData.Temps.LocalSubmodelParameterList.GetUpperBound(0)
                                If CoverData.Temps.LocalSubmodelParameterList(iIndex) = "Max" & sSubName Then
                                    iSubTMatch = iIndex
                                    Exit For
                                End If
                            Next iIndex
                        End If

                        sTitle = "Adding Plot Data - SubTmax"
                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iSubTMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Temps.LocalSubmodelParameterData(iSubTMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    ' Submodel heats; the loop bound is the temperature step count while the heat
                    ' table is read, so both tables are expected to have the same number of steps.
                    Case "Q", "Heat"
                        If Not IsNothing(CoverData.Heats.LocalSubmodelList) Then
                            sTitle = "Finding Plot Data For Heats Index - SubQ"
                            For iIndex = 0 To CoverData.Heats.LocalSubmodelList.GetUpperBound(0)
                                If CoverData.Heats.LocalSubmodelList(iIndex) = sSubName Then
                                    iSubQMatch = iIndex
                                    Exit For
                                End If
                            Next iIndex
                        End If

                        sTitle = "Adding Plot Data - SubQ"
                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iSubQMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Heats.LocalSubmodelData(iSubQMatch, lSete) * coverGlobals.HeatMultiplier, "0.0000")
                        Next
                    Case "C", "Cap"
                        If Not IsNothing(CoverData.Caps.LocalSubmodelList) Then
                            sTitle = "Finding Plot Data For Caps Index - SubC"
                            For iIndex = 0 To CoverData.Caps.LocalSubmodelList.GetUpperBound(0)
                                If CoverData.Caps.LocalSubmodelList(iIndex) = sSubName Then
                                    iSubCMatch = iIndex
                                    Exit For
                                End If
                            Next iIndex
                        End If

                        sTitle = "Adding Plot Data - SubC"
                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iSubCMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Caps.LocalSubmodelData(iSubCMatch, lSete) * coverGlobals.CapacitanceMultiplier, "0.0000")
                        Next
                    ' Heat flow between two submodels, parsed from "from->to" as for nodes; the
                    ' from name goes in the second argument of SetHeatFlowData, and the same
                    ' column and summing rules apply.
                    Case "HF"
                        sFromNode = sSubName.Substring(0, sSubName.IndexOf("->"))
                        sToNode = sSubName.Substring(sSubName.IndexOf("->") + 2)
                        CoverData.BHF.SetHeatFlowData(, sFromNode, , , SortByValue, MinHeatValue, True, 0)
                        'plot each heat flow node and breakpt
                        For iIndex = 7 To CoverData.BHF.HeatFlowData.GetUpperBound(0)
                            iCycle = 0
                            For lSete = 3 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                                If CoverData.BHF.HeatFlowData(6, lSete) = "Heat j" Then
                                    'sum all the heats for this heat flow j node for that end node - the problem is retrieval of this data is node X sink and we need to know the node and sink that equals a breakpoint
                                    If CoverData.BHF.HeatFlowData(iIndex, 3) = sToNode Then
                                        Series(iSeries).YData(iCycle) = Format(CType(CoverData.BHF.HeatFlowData(iIndex, lSete), Single) + CType(Series(iSeries).YData(iCycle), Single), "0.0000")
                                    End If
                                    iCycle += 1
                                End If
                            Next lSete
                        Next iIndex
                    Case Else
                End Select
            ElseIf Series(iSeries).NodeSubGroup = "Grp" Then
                ' Group data: the Source text may carry padding that encodes the group level.
                sGroupName = Series(iSeries).Source
                ' Each two characters of padding raise the level by one, e.g. "    A" with four
                ' spaces gives (5 - 1) / 2 + 1 = 3, which is then matched against a
                ' LocalGroupLevel of 2.
                bGroupID = (sGroupName.Length - sGroupName.Trim.Length) / 2 + 1
                sGroupName = sGroupName.Trim()
                Select Case Series(iSeries).DataType
                    ' Group temperatures: a name match at the matching level is tried first;
                    ' failing that, the first group of that name at any level is used.
                    Case "T", "Temp"
                        sTitle = "Finding Plot Data For Temps Index - Group"
                        For lSete = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                            ' Names are compared after ToUpper, so "abc" matches "ABC"; the stored
                            ' level must equal bGroupID - 1.
                            If CoverData.Temps.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper And CoverData.Temps.LocalGroupLevel(lSete) = bGroupID - 1 Then
                                iGroupMatch = lSete
                                Exit For
                            End If
                        Next lSete
                        If iGroupMatch = -1 And Not IsNothing(CoverData.Temps.LocalGroupList(0)) Then
                            ' there is no group name match at the correct level.  Try to match the group list name only
                            For lSete = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                                If CoverData.Temps.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper Then
                                    iGroupMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iGroupMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Temps.LocalGroupData(iGroupMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    ' Group minimum temperature from LocalParameterList, whose entries are named
                    ' "Min" plus the group name, compared ignoring case.
                    Case "Tmin"
                        sTitle = "Finding Plot Data For Min/Max Temps Index - Group"
                        For iIndex = 0 To CoverData.Temps.LocalParameterList.GetUpperBound(0)
                            If CoverData.Temps.LocalParameterList(iIndex).ToUpper = ("Min" & sGroupName).ToUpper Then iGroupMatch = iIndex
                            ' The exit needs both indices set, and iSubTMatch is still -1 here, so
                            ' the whole list is scanned and the last matching entry is kept.
                            If iSubTMatch <> -1 AndAlso iGroupMatch <> -1 Then Exit For
                        Next iIndex

                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iGroupMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Temps.LocalParameterData(iGroupMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    ' Group maximum temperature; the match is kept in iSubTMatch.
                    Case "Tmax"
                        sTitle = "Finding Plot Data For Min/Max Temps Index - Group"
                        For iIndex = 0 To CoverData.Temps.LocalParameterList.GetUpperBound(0)
                            ' Here iGroupMatch stays -1, so as for the minimum the whole list is
                            ' scanned and the last "Max" match is kept.
                            If CoverData.Temps.LocalParameterList(iIndex).ToUpper = ("Max" & sGroupName).ToUpper Then iSubTMatch = iIndex
                            If iSubTMatch <> -1 AndAlso iGroupMatch <> -1 Then Exit For
                        Next iIndex

                        For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                            If iSubTMatch <> -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Temps.LocalParameterData(iSubTMatch, lSete) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                        Next
                    ' Group heats: same level-then-name search as group temperatures, using the
                    ' heat table.
                    Case "Q", "Heat"
                        sTitle = "Finding Plot Data For Heats Index - Group"
                        If CoverData.Heats.NoTimesteps >= 0 Then
                            For lSete = 0 To CoverData.Heats.LocalGroupList.GetUpperBound(0)
                                If CoverData.Heats.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper And CoverData.Heats.LocalGroupLevel(lSete) = bGroupID - 1 Then
                                    iSubQMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If
                        If iSubQMatch = -1 And Not IsNothing(CoverData.Heats.LocalGroupList(0)) Then
                            ' there is no group name match at the correct level.  Try to match the group list name only
                            For lSete = 0 To CoverData.Heats.LocalGroupList.GetUpperBound(0)
                                If CoverData.Heats.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper Then
                                    iSubQMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        For lSete = 0 To CoverData.Heats.NoTimesteps - 1
                            ' Values are written only when a group matched and the heat table's
                            ' NodeList has at least one entry.
                            If iSubQMatch <> -1 And CoverData.Heats.NoTimesteps >= 0 And CoverData.Heats.NodeList.GetUpperBound(0) > -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Heats.LocalGroupData(iSubQMatch, lSete) * coverGlobals.HeatMultiplier, "0.0000")
                        Next
                    Case "C", "Cap"
                        sTitle = "Finding Plot Data For Caps Index - Group"
                        If CoverData.Caps.NoTimesteps >= 0 Then
                            For lSete = 0 To CoverData.Caps.LocalGroupList.GetUpperBound(0)
                                If CoverData.Caps.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper And CoverData.Caps.LocalGroupLevel(lSete) = bGroupID - 1 Then
                                    iSubCMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        If iSubCMatch = -1 And Not IsNothing(CoverData.Caps.LocalGroupList(0)) Then
                            ' there is no group name match at the correct level.  Try to match the group list name only
                            For lSete = 0 To CoverData.Caps.LocalGroupList.GetUpperBound(0)
                                If CoverData.Caps.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper Then
                                    iSubCMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        For lSete = 0 To CoverData.Caps.NoTimesteps - 1
                            If iSubCMatch <> -1 And CoverData.Caps.NoTimesteps >= 0 And CoverData.Caps.NodeList.GetUpperBound(0) > -1 Then Series(iSeries).YData(lSete) = Format(CoverData.Caps.LocalGroupData(iSubCMatch, lSete) * coverGlobals.CapacitanceMultiplier, "0.0000")
                        Next
                    ' Group environment heats: found by the same two-step search, then resampled
                    ' onto the temperature steps as for nodes, reading LocalGroupData.
                    Case "Env"
                        sTitle = "Finding Plot Data For Envs Index - Group"
                        If CoverData.EnvHeats.NoTimesteps >= 0 Then
                            For lSete = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                If CoverData.EnvHeats.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper And CoverData.EnvHeats.LocalGroupLevel(lSete) = bGroupID - 1 Then
                                    iMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        If iMatch = -1 And Not IsNothing(CoverData.EnvHeats.LocalGroupList(0)) Then
                            ' there is no group name match at the correct level.  Try to match the group list name only
                            For lSete = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                If CoverData.EnvHeats.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper Then
                                    iMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        sTitle = "Adding Plot Data - Synched Envs - Group"

                        ' Values are written only when a group matched and the table has nodes;
                        ' otherwise the time entries stay empty.
                        If iMatch <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                            If CoverData.EnvHeats.NoNodes > 0 Then
                                Dim aHeatData(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                For lCycle = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                    If IsNumeric(CoverData.EnvHeats.TimeSteps(lCycle)) = True Then
                                        aHeatData(0, lCycle) = CType(CoverData.EnvHeats.TimeSteps(lCycle), Single)
                                    Else : aHeatData(0, lCycle) = -99999.0
                                    End If
                                    If iMatch = -1 Then
                                        aHeatData(1, lCycle) = 0.0
                                    Else : aHeatData(1, lCycle) = CoverData.EnvHeats.LocalGroupData(iMatch, lCycle)
                                    End If
                                Next lCycle

                                ' Same steady-state and interpolation rule as the node case,
                                ' scaled by HeatMultiplier.
                                For lCycle = 0 To CoverData.Temps.NoTimesteps - 1
                                    If CoverData.Temps.TimeSteps(lCycle) = "SS" OrElse CoverData.Temps.TimeSteps(lCycle) = -99999 Then
                                        Series(iSeries).YData(lCycle) = Format(aHeatData(1, 0) * coverGlobals.HeatMultiplier, "0.0000")
                                    Else : Series(iSeries).YData(lCycle) = Format(Common.PiecewiseLinearInterpolation(aHeatData, CType(CoverData.Temps.TimeSteps(lCycle), Single)) * coverGlobals.HeatMultiplier, "0.0000")
                                    End If
                                Next lCycle
                            End If
                        End If
                    ' Group backloads: same search and resampling, scaled by HeatMultiplier.
                    Case "BL"
                        sTitle = "Finding Plot Data For BLs Index - Group"
                        If CoverData.Backloads.NoTimesteps >= 0 Then
                            For lSete = 0 To CoverData.Backloads.LocalGroupList.GetUpperBound(0)
                                If CoverData.Backloads.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper And CoverData.Backloads.LocalGroupLevel(lSete) = bGroupID - 1 Then
                                    iGroupMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        If iGroupMatch = -1 And Not IsNothing(CoverData.Backloads.LocalGroupList(0)) Then
                            ' there is no group name match at the correct level.  Try to match the group list name only
                            For lSete = 0 To CoverData.Backloads.LocalGroupList.GetUpperBound(0)
                                If CoverData.Backloads.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper Then
                                    iGroupMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If
                        sTitle = "Adding Plot Data - Synched BLs - Group"

                        If iGroupMatch <> -1 And CoverData.Backloads.NoTimesteps >= 0 And CoverData.Backloads.NodeList.GetUpperBound(0) > -1 Then
                            If CoverData.Backloads.NoNodes > 0 Then
                                Dim aHeatData(1, CoverData.Backloads.NoTimesteps - 1) As Single
                                For lCycle = 0 To CoverData.Backloads.NoTimesteps - 1
                                    If IsNumeric(CoverData.Backloads.TimeSteps(lCycle)) = True Then
                                        aHeatData(0, lCycle) = CType(CoverData.Backloads.TimeSteps(lCycle), Single)
                                    Else : aHeatData(0, lCycle) = -99999.0
                                    End If
                                    If iGroupMatch = -1 Then
                                        aHeatData(1, lCycle) = 0.0
                                    Else : aHeatData(1, lCycle) = CoverData.Backloads.LocalGroupData(iGroupMatch, lCycle)
                                    End If
                                Next lCycle

                                For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                                    If CoverData.Temps.TimeSteps(lSete) = "SS" OrElse CoverData.Temps.TimeSteps(lSete) = -99999 Then
                                        Series(iSeries).YData(lSete) = Format(aHeatData(1, 0) * coverGlobals.HeatMultiplier, "0.0000")
                                    Else : Series(iSeries).YData(lSete) = Format(Common.PiecewiseLinearInterpolation(aHeatData, CType(CoverData.Temps.TimeSteps(lSete), Single)) * coverGlobals.HeatMultiplier, "0.0000")
                                    End If
                                Next lSete
                            End If
                        End If

                    ' Group sinks: same search and resampling, scaled as temperatures with the
                    ' offset.
                    Case "Snk"
                        sTitle = "Finding Plot Data For Sinks Index - Group"
                        If CoverData.EqSinks.NoTimesteps >= 0 Then
                            For lSete = 0 To CoverData.EqSinks.LocalGroupList.GetUpperBound(0)
                                If CoverData.EqSinks.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper And CoverData.EqSinks.LocalGroupLevel(lSete) = bGroupID - 1 Then
                                    iSubQMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If

                        If iSubQMatch = -1 And Not IsNothing(CoverData.EqSinks.LocalGroupList(0)) Then
                            ' there is no group name match at the correct level.  Try to match the group list name only
                            For lSete = 0 To CoverData.EqSinks.LocalGroupList.GetUpperBound(0)
                                If CoverData.EqSinks.LocalGroupList(lSete).ToUpper = sGroupName.ToUpper Then
                                    iSubQMatch = lSete
                                    Exit For
                                End If
                            Next lSete
                        End If


                        sTitle = "Adding Plot Data - Synched Sinks - Group"

                        If iSubQMatch <> -1 And CoverData.EqSinks.NoTimesteps >= 0 And CoverData.EqSinks.NodeList.GetUpperBound(0) > -1 Then
                            If CoverData.EqSinks.NoNodes > 0 Then
                                Dim aHeatData(1, CoverData.EqSinks.NoTimesteps - 1) As Single
                                For lCycle = 0 To CoverData.EqSinks.NoTimesteps - 1
                                    If IsNumeric(CoverData.EqSinks.TimeSteps(lCycle)) = True Then
                                        aHeatData(0, lCycle) = CType(CoverData.EqSinks.TimeSteps(lCycle), Single)
                                    Else : aHeatData(0, lCycle) = -99999.0
                                    End If
                                    If iSubQMatch = -1 Then
                                        aHeatData(1, lCycle) = 0.0
                                    Else : aHeatData(1, lCycle) = CoverData.EqSinks.LocalGroupData(iSubQMatch, lCycle)
                                    End If
                                Next lCycle

                                For lSete = 0 To CoverData.Temps.NoTimesteps - 1
                                    If CoverData.Temps.TimeSteps(lSete) = "SS" OrElse CoverData.Temps.TimeSteps(lSete) = -99999 Then
                                        Series(iSeries).YData(lSete) = Format(aHeatData(1, 0) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                                    Else : Series(iSeries).YData(lSete) = Format(Common.PiecewiseLinearInterpolation(aHeatData, CType(CoverData.Temps.TimeSteps(lSete), Single)) * coverGlobals.TemperatureMultiplier + coverGlobals.TemperatureOffset, "0.0000")
                                    End If
                                Next lSete
                            End If
                        End If
                    ' Heat flow between two groups: "HF" sums every term type, while "HFL", "HFR"
                    ' and "HFK" keep only terms whose column 4 is "L", "R" or "Rk".
                    Case "HF", "HFL", "HFR", "HFK"
                        Dim stempstring1 As String
                        Dim stempstring2 As String
                        'find the nodes or submodels or group names for which this group is the parent
                        'find the group id of the group
                        stempstring1 = sGroupName.Substring(0, sGroupName.IndexOf("->")).Trim
                        ' Both names are trimmed, and below they are replaced by the spelling
                        ' stored in CoverData.Groups, so later comparisons with the table match
                        ' its case.
                        stempstring2 = sGroupName.Substring(sGroupName.IndexOf("->") + 2).Trim
                        bGroupID = 0
                        ' bGroupID becomes the highest level among groups with either name, e.g. a
                        ' from group at level 1 and a to group at level 2 give 2; it is passed to
                        ' the heat-flow query with the from group.
                        For iIndex = 0 To CoverData.Groups.Count - 1
                            If CoverData.Groups(iIndex).GroupName.ToUpper = stempstring1.ToUpper Then
                                stempstring1 = CoverData.Groups(iIndex).GroupName
                                If bGroupID < CoverData.Groups(iIndex).GroupLevel Then bGroupID = CoverData.Groups(iIndex).GroupLevel
                            End If
                            If CoverData.Groups(iIndex).GroupName.ToUpper = stempstring2.ToUpper Then
                                stempstring2 = CoverData.Groups(iIndex).GroupName
                                If bGroupID < CoverData.Groups(iIndex).GroupLevel Then bGroupID = CoverData.Groups(iIndex).GroupLevel
                            End If
                        Next iIndex
                        CoverData.BHF.SetHeatFlowData(, , stempstring1, bGroupID, SortByValue, MinHeatValue, True, 0)
                        ' Term rows begin at index 7, as in the node case.
                        For iIndex = 7 To CoverData.BHF.HeatFlowData.GetUpperBound(0)
                            iCycle = 0
                            ' Columns are scanned from 4, and iCycle advances only on "Heat j"
                            ' columns of a term row of the requested type, so each accepted row
                            ' restarts at time step 0.
                            For lSete = 4 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                                'if heat flow term is correct type load in data
                                If (CoverData.BHF.HeatFlowData(iIndex, 4) = "L" And (Series(iSeries).DataType = "HF" Or Series(iSeries).DataType = "HFL")) Or (CoverData.BHF.HeatFlowData(iIndex, 4) = "R" And (Series(iSeries).DataType = "HF" Or Series(iSeries).DataType = "HFR")) Or (CoverData.BHF.HeatFlowData(iIndex, 4) = "Rk" And (Series(iSeries).DataType = "HF" Or Series(iSeries).DataType = "HFK")) Then
                                    If CoverData.BHF.HeatFlowData(6, lSete) = "Heat j" Then
                                        If CoverData.BHF.HeatFlowData(iIndex, 3) = stempstring2 Then
                                            ' The first matching term is copied and later ones are
                                            ' added, building a running total per time step; an
                                            ' empty entry reads as 0 in this test.
                                            If CType(Series(iSeries).YData(iCycle), Single) = 0.0 Then
                                                Series(iSeries).YData(iCycle) = Format(CType(CoverData.BHF.HeatFlowData(iIndex, lSete), Single), "0.0000")
                                            Else 'create cumulative total
                                                Series(iSeries).YData(iCycle) = Format((CType(Series(iSeries).YData(iCycle), Single) + CType(CoverData.BHF.HeatFlowData(iIndex, lSete), Single)), "0.0000")
                                            End If
                                        End If
                                        iCycle += 1
                                    End If
                                End If
                            Next lSete
                        Next iIndex
                End Select
            End If
        Next iSeries
        Dim iCnt As Integer
        Dim dbTot As Double
        ' The final slot of each YData gets the last-cycle average. Here lSete counts series and
        ' iSeries counts time steps.
        For lSete = 0 To Series.GetUpperBound(0)
            iCnt = 0
            dbTot = 0
            ' Without a last cycle the slot copies the first value, which is Nothing when that
            ' entry was never filled.
            If CoverData.Temps.LastCycleStart = -1 Then
                Series(lSete).YData.SetValue(Series(lSete).YData(0), Series(lSete).YData.GetUpperBound(0))

            Else
                ' Example: last-cycle values 10, 20 and 30 give "20.0000". Entries that are
                ' Nothing count as 0 in the sum.
                For iSeries = CoverData.Temps.LastCycleStart To CoverData.Temps.LastCycleEnd
                    dbTot = dbTot + CType(Series(lSete).YData(iSeries), Single)
                    iCnt = iCnt + 1
                Next
                Series(lSete).YData.SetValue(Format(dbTot / iCnt, "0.0000"), Series(lSete).YData.GetUpperBound(0))
            End If
        Next lSete

        Exit Sub
' On any error the message is shown and the method stops: series after the failing one keep their
' old arrays and no average slot is filled.
ErrorHandler:
        MsgBox("Error in GeneratePlotData:" & vbNewLine & Err.Description)

    End Sub
    ''' <summary>
    ''' Lays out the grid with column 0 holding row numbers, column 1 the row labels and X values,
    ''' and one column per series after that; rows 0 to 5 are headers, the next rows are time steps
    ''' and the last is the average. Afterwards it drops columns the preferences exclude or that
    ''' have no data, sizes columns and rows, and restores the selected cell.
    ''' </summary>
    Public Sub UpdatePlotDataGrid(ByVal PlotDataGrid As DataGridView)

        ' ******************************************************************************
        ' * Subroutine UpdatePlotDataGrid
        ' *    purpose: This routine fills the plot data grid with one column per
        ' *             plotted series: six header rows (source, show, color,
        ' *             line type, axis, description), the data rows and the
        ' *             average row.
        ' ******************************************************************************

        ' ***************
        ' * Declaration *
        ' ***************

        Dim iSet As Integer           'variable series
        Dim iCol As Integer           'column index
        Dim iRow As Integer           'row index
        Dim iGridCol As Integer
        Dim sCellEntry As Object()    'values to be written in a row
        Dim sRowSelected As Integer
        Dim sCellSelected As Integer
        Dim LastCol As Integer

        ' ***************
        ' * Body        *
        ' ***************
        On Error GoTo ErrorHandler
        ' Nothing to show until series exist and GeneratePlotData has given the first one its
        ' times.
        If IsNothing(Series) = True Then Exit Sub
        If IsNothing(Series(0).XData) = True Then Exit Sub

        PlotDataGrid.SuspendLayout()
        ' The selected cell is read before clearing so it can be restored; a grid without a
        ' current cell fails here and the method ends in the error handler.
        sRowSelected = PlotDataGrid.CurrentRow.Index
        sCellSelected = PlotDataGrid.CurrentCell.ColumnIndex

        With PlotDataGrid
            ' One reusable row buffer: one cell per series plus the number and label columns.
            ReDim sCellEntry(Series.GetUpperBound(0) + 2)

            ' Built-in headers are hidden; rows 0 to 5 of the grid act as headers instead.
            PlotDataGrid.ColumnHeadersVisible = False
            PlotDataGrid.RowHeadersVisible = False
            'empty the grid
            PlotDataGrid.Rows.Clear()
            PlotDataGrid.Columns.Clear()

            ' grid fixed layout

            Dim l As Short
            Dim arrDGVTBC(Series.GetUpperBound(0) + 2) As DataGridViewTextBoxColumn
            ' Six header rows plus one per XData entry, average included; 10 time steps give XData
            ' an upper bound of 10 and the grid 17 rows.
            Dim ArrDGVR(Series(0).XData.GetUpperBound(0) + 6) As DataGridViewRow

            'build up the columns
            For l = 0 To Series.GetUpperBound(0) + 2
                ' Columns get empty names and headers, since the built-in headers are hidden.
                arrDGVTBC(l) = New DataGridViewTextBoxColumn()
                arrDGVTBC(l).Name = ""
                arrDGVTBC(l).HeaderText = ""
                ' Freezing column 0 keeps the row numbers in view while scrolling sideways.
                If l = 0 Then arrDGVTBC(l).Frozen = True
            Next l
            PlotDataGrid.Columns.AddRange(arrDGVTBC)

            'build up rows
            For iRow = 0 To Series(0).XData.GetUpperBound(0) + 6
                ' iSet -2 fills column 0, -1 fills column 1, and series i fills column i + 2.
                For iSet = -2 To Series.GetUpperBound(0)
                    If iSet = -2 Then
                        ' Column 0 is blank in the headers and numbers the data rows from 1.
                        Select Case iRow
                            Case 0
                                sCellEntry(iSet + 2) = ""
                            Case 1
                                sCellEntry(iSet + 2) = ""
                            Case 2
                                sCellEntry(iSet + 2) = ""
                            Case 3
                                sCellEntry(iSet + 2) = ""
                            Case 4
                                sCellEntry(iSet + 2) = ""
                            Case 5
                                sCellEntry(iSet + 2) = ""
                            Case Series(0).XData.GetUpperBound(0) + 6
                                sCellEntry(iSet + 2) = iRow - 5
                            Case Else
                                sCellEntry(iSet + 2) = iRow - 5
                        End Select
                    ElseIf iSet = -1 Then
                        Select Case iRow
                            Case 0
                                sCellEntry(iSet + 2) = ""
                            Case 1
                                sCellEntry(iSet + 2) = "Show"
                            Case 2
                                sCellEntry(iSet + 2) = "Color"
                            Case 3
                                sCellEntry(iSet + 2) = "LineType"
                            Case 4
                                sCellEntry(iSet + 2) = "Axis"
                            Case 5
                                sCellEntry(iSet + 2) = "Desc"
                            Case Series(0).XData.GetUpperBound(0) + 6
                                sCellEntry(iSet + 2) = "Avg"
                            Case Else
                                ' Column 1 shows the times of Series(0), with "SS" entries, or
                                ' "-9999.0" where DrawPlot has replaced them, and "Avg" in the
                                ' last row.
                                sCellEntry(iSet + 2) = Series(0).XData(iRow - 6)
                        End Select
                    Else
                        Select Case iRow
                            Case 0
                                sCellEntry(iSet + 2) = Series(iSet).Source
                            Case 1
                                sCellEntry(iSet + 2) = IIf(Series(iSet).Visible = True, "Yes", "No")
                            Case 2
                                sCellEntry(iSet + 2) = Series(iSet).LineColor
                            Case 3
                                sCellEntry(iSet + 2) = Series(iSet).LineType
                            Case 4
                                sCellEntry(iSet + 2) = IIf(Series(iSet).PlotOnSecAxis = True, "Sec", "Pri")
                            Case 5
                                sCellEntry(iSet + 2) = Series(iSet).Label
                            Case Series(0).XData.GetUpperBound(0) + 6
                                sCellEntry(iSet + 2) = Series(iSet).YData(iRow - 6)
                            Case Else
                                sCellEntry(iSet + 2) = Series(iSet).YData(iRow - 6)
                        End Select
                        ' Numeric cells are reformatted from the preference format: zero uses it
                        ' as is; below 0.01 in size, its zeros become "#" except before the point
                        ' and "E+00" is added, so "0.00" gives "0.##E+00" and 0.0034 shows as
                        ' "3.4E-03"; below 1 with a format of at most four characters one more
                        ' digit is allowed, "0.###"; larger values use "0.##", so 12.5 shows as
                        ' "12.5".
                        If iRow > 5 AndAlso IsNumeric(sCellEntry(iSet + 2)) Then
                            If CType(sCellEntry(iSet + 2), Double) = 0.0 Then
                                sCellEntry(iSet + 2) = Format(CType(Series(iSet).YData(iRow - 6), Double), tarpSession.tarpPreference.DecimalFormat)
                            ElseIf Abs(CType(sCellEntry(iSet + 2), Double)) < 0.01 Then
                                sCellEntry(iSet + 2) = Format(CType(Series(iSet).YData(iRow - 6), Double), tarpSession.tarpPreference.DecimalFormat.Replace("0", "#").Replace("#.", "0.") & "E+00")
                            ElseIf Abs(CType(sCellEntry(iSet + 2), Double)) < 1.0 And tarpSession.tarpPreference.DecimalFormat.Length <= 4 Then
                                sCellEntry(iSet + 2) = Format(CType(Series(iSet).YData(iRow - 6), Double), (tarpSession.tarpPreference.DecimalFormat & "0").Replace("0", "#").Replace("#.", "0."))
                            Else
                                sCellEntry(iSet + 2) = Format(CType(Series(iSet).YData(iRow - 6), Double), tarpSession.tarpPreference.DecimalFormat.Replace("0", "#").Replace("#.", "0."))
                            End If
                        End If
                    End If
                Next
                ' The first row takes its cells from the grid's columns; later rows are cloned
                ' from the previous one so their cells match, and SetValues then fills every cell.
                If iRow = 0 Then
                    ArrDGVR(iRow) = New DataGridViewRow
                    ArrDGVR(iRow).CreateCells(PlotDataGrid)
                Else
                    ArrDGVR(iRow) = ArrDGVR(iRow - 1).Clone()
                End If
                ArrDGVR(iRow).SetValues(sCellEntry)
            Next iRow
            ' All rows are added in one call once they are built.
            PlotDataGrid.Rows.AddRange(ArrDGVR)

            'fix row and column labels and other formatting properties
            For iRow = 0 To Series(0).XData.GetUpperBound(0) + 6
                For iCol = 0 To Series.GetUpperBound(0) + 2
                    ' Header rows are frozen and shown bold italic on grey.
                    If iRow < 6 Then
                        Dim header_font As Font = PlotDataGrid.Font
                        header_font = New Font(header_font.Name, header_font.Size, FontStyle.Italic Or FontStyle.Bold)
                        PlotDataGrid.Rows(iRow).Frozen = True
                        PlotDataGrid.Rows(iRow).Cells(iCol).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                        PlotDataGrid.Rows(iRow).Cells(iCol).Style.Font = header_font
                        PlotDataGrid.Rows(iRow).Cells(iCol).Style.BackColor = Color.LightGray
                        PlotDataGrid.Rows(iRow).Cells(iCol).Style.ForeColor = Color.Black
                    ElseIf iRow - 6 <> Series(0).XData.GetUpperBound(0) Then
                        ' Time steps inside the last cycle are shown blue and italic.
                        If iRow - 6 >= CoverData.Temps.LastCycleStart And iRow - 6 <= CoverData.Temps.LastCycleEnd Then
                            Dim cell_font As Font = PlotDataGrid.Font
                            cell_font = New Font(cell_font.Name, cell_font.Size, FontStyle.Italic)
                            PlotDataGrid.Rows(iRow).Cells(iCol).Style.Font = cell_font
                            PlotDataGrid.Rows(iRow).Cells(iCol).Style.ForeColor = Color.Blue
                        End If
                    ElseIf iRow = Series(0).XData.GetUpperBound(0) + 6 Then
                        ' The average row is blue, bold and italic.
                        Dim cell_font As Font = PlotDataGrid.Font
                        cell_font = New Font(cell_font.Name, cell_font.Size, FontStyle.Italic Or FontStyle.Bold)
                        PlotDataGrid.Rows(iRow).Cells(iCol).Style.Font = cell_font
                        PlotDataGrid.Rows(iRow).Cells(iCol).Style.ForeColor = Color.Blue
                    End If
                    ' Column 0 gets the header styling on every row, so the row numbers look like
                    ' labels.
                    Dim label_font As Font = PlotDataGrid.Font
                    label_font = New Font(label_font.Name, label_font.Size, FontStyle.Italic Or FontStyle.Bold)
                    PlotDataGrid.Rows(iRow).Cells(0).Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    PlotDataGrid.Rows(iRow).Cells(0).Style.Font = label_font
                    PlotDataGrid.Rows(iRow).Cells(0).Style.BackColor = Color.LightGray
                    PlotDataGrid.Rows(iRow).Cells(0).Style.ForeColor = Color.Black
                Next iCol
            Next iRow
        End With
        PlotDataGrid.ResumeLayout()

        'remove any columns thay should not be present in the PlotDataGrid according to the user preferences
        For iSet = PlotDataGrid.Columns.Count - 1 To 0 Step -1
            ' Scanning right to left keeps RemoveAt from shifting columns not yet checked. A
            ' column is dropped when its Desc row, the series Label, names a category the
            ' preferences turn off, or when its first data cell is Nothing.
            If PlotDataGrid.Rows(5).Cells(iSet).Value = "BL" And (tarpSession.tarpPreference.IncludeBackloads = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Sink" And (tarpSession.tarpPreference.IncludeSinks = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Env" And (tarpSession.tarpPreference.IncludeEnvHeats = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Heat" And (tarpSession.tarpPreference.IncludeHeats = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Cap" And (tarpSession.tarpPreference.IncludeCaps = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Temp" And (tarpSession.tarpPreference.IncludeTemperatures = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Tmin" And (tarpSession.tarpPreference.IncludeTemperatures = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            ElseIf PlotDataGrid.Rows(5).Cells(iSet).Value = "Tmax" And (tarpSession.tarpPreference.IncludeTemperatures = 0 Or PlotDataGrid.Rows(6).Cells(iSet).Value = Nothing) Then
                PlotDataGrid.Columns.RemoveAt(iSet)
            End If
        Next

        ' Remove any columns without data
        ' Note the first column (index = 0) has no data, do not try to remove it
        LastCol = PlotDataGrid.Columns.Count - 1
        ' Columns whose first data cell is empty or blank are dropped too, again right to left;
        ' column 0 is not considered.
        For iGridCol = LastCol To 1 Step -1
            If IsNothing(PlotDataGrid.Rows(6).Cells(iGridCol).Value) = True Then
                PlotDataGrid.Columns.RemoveAt(iGridCol)
            ElseIf PlotDataGrid.Rows(6).Cells(iGridCol).Value.ToString.Trim = "" Then
                PlotDataGrid.Columns.RemoveAt(iGridCol)
            End If

        Next

        'Show all variables as default in show/hide column.
        PlotDataGrid.Rows(1).Cells(1).Value = "Show"
        ' Column 1 is given its header labels again once the removals are done.
        PlotDataGrid.Rows(2).Cells(1).Value = "Color"
        PlotDataGrid.Rows(3).Cells(1).Value = "LineType"
        PlotDataGrid.Rows(4).Cells(1).Value = "Axis"
        PlotDataGrid.Rows(5).Cells(1).Value = "Desc"

        ' Columns on screen are sized to content, then series columns, from index 2, are set to 75
        ' pixels.
        For iSet = 0 To PlotDataGrid.ColumnCount - 1
            If PlotDataGrid.Columns(iSet).Displayed = True Then
                PlotDataGrid.AutoResizeColumn(iSet)
            End If
            If PlotDataGrid.Columns(iSet).Displayed = True And iSet > 1 Then
                PlotDataGrid.Columns(iSet).Width = 75
            End If
        Next iSet

        ' Every row on screen takes the height of row 0.
        For iSet = 0 To PlotDataGrid.Rows.Count - 1
            If PlotDataGrid.Rows(iSet).Displayed = True Then
                PlotDataGrid.Rows(iSet).Height = PlotDataGrid.Rows(0).Height
            End If
        Next iSet
        PlotDataGrid.ResumeLayout()
        ' When the old selection no longer exists, row 7, the second time step, or column 2, the
        ' first remaining series column, is used instead.
        If sRowSelected > PlotDataGrid.Rows.Count - 1 Then sRowSelected = 7
        If sCellSelected > PlotDataGrid.ColumnCount - 1 Then sCellSelected = 2
        PlotDataGrid.CurrentCell = PlotDataGrid.Rows(sRowSelected).Cells(sCellSelected)
        Exit Sub
' Errors end the method with a message; steps after the failing one are not run.
ErrorHandler:
        MsgBox("Error in UpdatePlotDataGrid:" & vbNewLine & Err.Description)

    End Sub

    ''' <summary>
    ''' Draws the whole chart onto the given Graphics. The plot rectangle is what remains of the
    ''' visible area after the title, legend and axis-label bands, and everything inside it maps
    ''' data to pixels through the axis ranges; curves use only the points from StartPlotIndex to
    ''' EndPlotIndex. Besides drawing, it changes shared state: "SS" times in XData become
    ''' "-9999.0", SmoothCurve is set on each series, YSecAxis.MajorDivision is derived, PlotTitle
    ''' becomes a space when empty, and the pixel and data rectangles are stored at the end.
    ''' </summary>
    Public Sub DrawPlot(ByVal e As System.Drawing.Graphics)
        Dim iSet As Byte          'Series number
        Dim iDiv As Integer       'Counting variable for division
        Dim fXMin As Single        'Minimum value on X axis
        Dim fXMax As Single        'Maximum value on X axis
        Dim fTMP1Min As Single     'Minimum temp in the X axis range
        Dim fTMP1Max As Single     'Maximum temp found in the X axis range
        Dim fTMP2Min As Single     'Minimum temp in the X axis range
        Dim fTMP2Max As Single     'Maximum temp found in the X axis range
        Dim fX As Single           'X temporary value
        Dim fY As Single           'Y temporary value
        Dim fY2 As Single
        Dim fXValue As Single      'X axis division label value
        Dim fYValue As Single      'Y axis division label value
        Dim fY2Value As Single     'second Y axis division label value
        Dim tA As Single
        Dim tB As Single
        Dim tC As Single
        Dim tD As Single
        Dim PlotAreaHeight As Integer
        Dim PlotWidth As Integer
        Dim PlotArea As System.Drawing.Rectangle
        Dim LegendBoxSize As SizeF
        Dim PlotTitleSize As SizeF
        Dim XLabelSize As SizeF
        Dim YLabelSize As SizeF
        Dim TMPDivSize As SizeF
        Dim TMP2DivSize As SizeF
        Dim sFormatter As String
        ' Vertical text format for the temperature and heat axis labels and for measuring the
        ' temperature label's thickness.
        Dim aStringFormat As StringFormat = New StringFormat
        Dim CanvasArea As RectangleF
        Dim iCount As Integer
        Dim dDashPattern() As Single
        'Set the format for writing the axis labels
        aStringFormat.FormatFlags = StringFormatFlags.DirectionVertical

        On Error GoTo ErrorHandler

        ' Clears the whole surface to the system control colour before drawing.
        e.Clear(System.Drawing.SystemColors.Control) 'fills the plot view background

        'get axes max mins
        CanvasArea = e.VisibleClipBounds
        ' With no X axis object, a default frame of 0 to 6000 by 0 to 100 is used for all three
        ' ranges.
        If Not IsNothing(XAxis) Then
            fXMin = XAxis.StartValue
            fXMax = XAxis.EndValue
            fTMP1Min = YAxis.StartValue
            fTMP1Max = YAxis.EndValue
            ' Without a secondary axis the primary range stands in for it so its scale has values.
            If Not IsNothing(YSecAxis) Then
                fTMP2Min = YSecAxis.StartValue
                fTMP2Max = YSecAxis.EndValue
            Else
                fTMP2Min = YAxis.StartValue
                fTMP2Max = YAxis.EndValue
            End If
        Else
            fXMin = 0
            fXMax = 6000
            fTMP1Min = 0
            fTMP1Max = 100
            fTMP2Min = 0
            fTMP2Max = 100
        End If
        ' All-zero axes, as left by a DefinePlotAxes call that found nothing, also get the default
        ' frame.
        If (fXMin = 0 And fXMax = 0 And fTMP1Min = 0 And fTMP1Max = 0) = True Then
            fXMin = 0
            fXMax = 6000
            fTMP1Min = 0
            fTMP1Max = 100
            fTMP2Min = 0
            fTMP2Max = 100
        End If

        ' PlotAreaHeight starts from the canvas height and ends as the plot area's height. The
        ' title, legend and both axis-label rows are taken off, each with 20% padding.
        PlotAreaHeight = CType(e.VisibleClipBounds.Height, Integer)
        If IsNothing(PlotTitle) Then PlotTitle = " "
        If PlotTitle = "" Then PlotTitle = " "
        ' The title is measured at the base font size plus 6 for the title band; the legend band
        ' height is measured from the title text at plus 4.
        PlotTitleSize = e.MeasureString(PlotTitle, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 6))
        LegendBoxSize = e.MeasureString(PlotTitle, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 4))
        XLabelSize = e.MeasureString("Time (" & tarpSession.tarpPreference.DisplayTimeUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2))
        ' Only the height of YLabelSize is used, as the band for the X tick labels.
        YLabelSize = e.MeasureString(PlotTitle, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2))
        ' Measured with the vertical format, so its width is the thickness of the rotated
        ' temperature label column.
        TMPDivSize = e.MeasureString("Temperature (" & tarpSession.tarpPreference.DisplayTempUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2), New PointF(0, 0), aStringFormat)
        ' The wider of the formatted Y maximum and minimum sets the width of the tick-label
        ' column.
        If e.MeasureString(Format(fTMP1Max, tarpSession.tarpPreference.DecimalFormat), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2)).Width > e.MeasureString(Format(fTMP1Min, tarpSession.tarpPreference.DecimalFormat), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2)).Width Then
            TMP2DivSize = e.MeasureString(Format(fTMP1Max, tarpSession.tarpPreference.DecimalFormat), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2))
        Else
            TMP2DivSize = e.MeasureString(Format(fTMP1Min, tarpSession.tarpPreference.DecimalFormat), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2))
        End If

        PlotAreaHeight = CType(PlotAreaHeight - (PlotTitleSize.Height * 1.2), Integer)
        PlotAreaHeight = CType(PlotAreaHeight - (LegendBoxSize.Height * 1.2), Integer)
        PlotAreaHeight = CType(PlotAreaHeight - (YLabelSize.Height * 1.2), Integer)
        PlotAreaHeight = CType(PlotAreaHeight - (XLabelSize.Height * 1.2), Integer)

        ' Width is the visible width less the label and tick columns, each with 20% padding; a
        ' secondary axis removes another label column and a band based on the tick-label height.
        ' Example: 800 wide with columns of 20 and 40 leaves 800 - 24 - 48 = 728.
        PlotWidth = CType(e.VisibleClipBounds.Width, Integer)
        PlotWidth = CType(PlotWidth - (TMPDivSize.Width * 1.2), Integer)      '1.2 is extra padding of area
        PlotWidth = CType(PlotWidth - (TMP2DivSize.Width * 1.2), Integer)
        If HasSeriesOnSecAxis = True Then
            PlotWidth = CType(PlotWidth - (TMPDivSize.Width * 1.2), Integer)
            PlotWidth = CType(PlotWidth - (TMP2DivSize.Height * 1.2), Integer)
        End If

        ' The left edge sits just past the label and tick columns, and the top just below the
        ' title and legend bands plus 10 pixels.
        PlotArea = New Rectangle(System.Math.Round(TMPDivSize.Width + TMP2DivSize.Width), System.Math.Round(PlotTitleSize.Height + LegendBoxSize.Height + 10), PlotWidth, PlotAreaHeight)

        'draw plot area
        Dim alttpen As Pen = New Pen(System.Drawing.Color.Black, 1.0)
        ' Dashed pen for grid lines; the frame uses the solid pen above.
        Dim penGrid As Pen = New Pen(System.Drawing.Color.Black, 1.0)
        penGrid.DashStyle = Drawing2D.DashStyle.Dash
        Dim alttbrush As Object = New SolidBrush(System.Drawing.Color.White)
        e.FillRectangle(alttbrush, PlotArea)
        e.DrawRectangle(alttpen, PlotArea)

        'draw and define the axis values
        alttbrush = New SolidBrush(System.Drawing.Color.Black)
        ' Time label, centred under the plot area and set on the bottom edge of the canvas.
        e.DrawString("Time (" & tarpSession.tarpPreference.DisplayTimeUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2), alttbrush, CType(PlotArea.Left + (PlotArea.Width / 2) - (e.MeasureString("Time (" & tarpSession.tarpPreference.DisplayTimeUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2)).Width / 2), Single), CType(e.VisibleClipBounds.Height - XLabelSize.Height, Single))

        'Draw axis labels
        alttbrush = New SolidBrush(System.Drawing.Color.Black)
        ' Temperature label at the left edge, centred on the plot's height; with vertical text its
        ' measured width is its length along the axis.
        e.DrawString("Temperature (" & tarpSession.tarpPreference.DisplayTempUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2), alttbrush, CType(0, Single), _
        CType(PlotArea.Top + (PlotArea.Height / 2) - (e.MeasureString("Temperature (" & tarpSession.tarpPreference.DisplayTempUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2)).Width / 2), Single), aStringFormat)

        'Draw plot title
        alttbrush = New SolidBrush(System.Drawing.Color.Black)
        ' The title is drawn at plus 4 though its band was measured at plus 6, centred over the
        ' plot, and placed 0.3 of a base-size line from the top.
        e.DrawString(PlotTitle, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 4), alttbrush, CType(PlotArea.Left + (PlotArea.Width / 2) - (e.MeasureString(PlotTitle, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 4)).Width / 2), Single), CType(0.3 * e.MeasureString(PlotTitle, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Height, Single))

        'Draw and define the x and y axis spacings
        Dim mSizeF As New SizeF
        ' Label decimals follow the step: below 0.001 four, below 0.01 three, below 0.1 two,
        ' otherwise one, e.g. a step of 0.005 gives "0.000".
        If YAxis.MajorDivision < 0.001 Then
            sFormatter = "0.0000"
        ElseIf YAxis.MajorDivision < 0.01 Then
            sFormatter = "0.000"
        ElseIf YAxis.MajorDivision < 0.1 Then
            sFormatter = "0.00"
        ElseIf YAxis.MajorDivision >= 0.1 Then
            sFormatter = "0.0"
        End If
        mSizeF = e.MeasureString(Format(fTMP1Max, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize))
        ' The top and bottom Y labels sit left of the plot, right-aligned to its edge and centred
        ' on its corners.
        e.DrawString(Format(fTMP1Max, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, PlotArea.Left - mSizeF.Width, PlotArea.Top - (TMP2DivSize.Height / 2))
        mSizeF = e.MeasureString(Format(fTMP1Min, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize))
        e.DrawString(Format(fTMP1Min, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, PlotArea.Left - mSizeF.Width, PlotArea.Top + PlotArea.Height - (TMP2DivSize.Height / 2))

        'draw intermediate y-axis grid lines and major divisions
        If IsNothing(YAxis) = False Then
            ' The grid needs a positive span and a non-zero step; the top and bottom labels above
            ' are drawn either way.
            If YAxis.EndValue > YAxis.StartValue Then
                ' fY tracks the top of each label, starting half a label above the plot top; each
                ' step moves it down by the step's share of the plot height while the value falls
                ' by one step.
                fY = PlotArea.Top - (TMP2DivSize.Height / 2)
                fYValue = fTMP1Max
                If YAxis.MajorDivision <> 0.0 Then
                    Do
                        ' Example: Y from 10 to 60 with step 5 on a 200-pixel plot moves 20 pixels
                        ' per step.
                        fY = fY + ((YAxis.MajorDivision * PlotArea.Height) / (YAxis.EndValue - YAxis.StartValue))
                        fYValue = fYValue - YAxis.MajorDivision
                        If fYValue < YAxis.StartValue Then Exit Do
                        'place labels on horizontal grid lines
                        mSizeF = e.MeasureString(Format(fYValue, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize))
                        e.DrawString(Format(fYValue, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, (PlotArea.Left - mSizeF.Width), fY)
                        ' The grid line sits half a label height below fY, on the label's centre
                        ' line.
                        e.DrawLine(penGrid, PlotArea.Left, fY + (mSizeF.Height / 2), PlotArea.Left + PlotArea.Width, fY + (mSizeF.Height / 2))

                        ' Stops once the next value would land within 2% of a step of the start,
                        ' whose label is already drawn; in the example the last intermediate label
                        ' is 15.
                        If System.Math.Abs(fYValue - YAxis.MajorDivision - YAxis.StartValue) < YAxis.MajorDivision * 0.02 Then Exit Do
                    Loop
                End If
            End If
        End If
        If HasSeriesOnSecAxis = True Then
            If Not IsNothing(YSecAxis) = True Then
                If YSecAxis.EndValue > YSecAxis.StartValue Then
                    ' The secondary step divides its span by the number of primary divisions, so
                    ' both axes share grid lines. Example: primary 10 to 60 with step 5 has 10
                    ' divisions, so a secondary range of 0 to 200 gets a step of 20.
                    YSecAxis.MajorDivision = (YSecAxis.EndValue - YSecAxis.StartValue) / ((YAxis.EndValue - YAxis.StartValue) / YAxis.MajorDivision)
                    If YSecAxis.MajorDivision < 0.001 Then
                        sFormatter = "0.0000"
                    ElseIf YSecAxis.MajorDivision < 0.01 Then
                        sFormatter = "0.000"
                    ElseIf YSecAxis.MajorDivision < 0.1 Then
                        sFormatter = "0.00"
                    ElseIf YSecAxis.MajorDivision >= 0.1 Then
                        sFormatter = "0.0"
                    End If
                    mSizeF = e.MeasureString(Format(fTMP2Max, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic))
                    e.DrawString(Format(fTMP2Max, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic), alttbrush, CType(PlotArea.Right + 2, Single), PlotArea.Top - (TMP2DivSize.Height / 2))
                    mSizeF = e.MeasureString(Format(fTMP2Min, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic))
                    e.DrawString(Format(fTMP2Min, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic), alttbrush, CType(PlotArea.Right + 2, Single), PlotArea.Top + PlotArea.Height - (TMP2DivSize.Height / 2))

                    'draw intermediate second y-axis gridlint and major divisions
                    fY2 = PlotArea.Top - (TMP2DivSize.Height / 2)
                    ' Labels only; the secondary axis reuses the primary grid lines and draws none
                    ' of its own.
                    fY2Value = fTMP2Max
                    If YSecAxis.MajorDivision <> 0.0 Then
                        ' fY2 starts half a label above the top and moves down each step, as for
                        ' the primary axis.
                        Do
                            fY2 = fY2 + ((YSecAxis.MajorDivision * PlotArea.Height) / (YSecAxis.EndValue - YSecAxis.StartValue))
                            fY2Value = fY2Value - YSecAxis.MajorDivision
                            mSizeF = e.MeasureString(Format(fY2Value, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic))
                            If fY2Value < YSecAxis.StartValue Then Exit Do
                            'place labels on horizontal grid lines
                            e.DrawString(Format(fY2Value, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic), alttbrush, CType(PlotArea.Right + 2, Single), fY2)
                            ' This loop stops within 20% of a step of the start rather than 2%.
                            If System.Math.Abs(fY2Value - YSecAxis.MajorDivision - YSecAxis.StartValue) < YSecAxis.MajorDivision * 0.2 Then Exit Do
                        Loop
                    End If

                    alttbrush = New SolidBrush(System.Drawing.Color.Black)
                    ' Heat label, italic like the secondary tick labels, at the right edge of the
                    ' canvas and centred on the plot's height.
                    e.DrawString("Heat (" & tarpSession.tarpPreference.DisplayHeatUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Italic), alttbrush, CType(CanvasArea.Right - e.MeasureString("Heat (" & tarpSession.tarpPreference.DisplayHeatUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Italic)).Height - 1, Single), _
                    CType(PlotArea.Top + (PlotArea.Height / 2) - (e.MeasureString("Heat (" & tarpSession.tarpPreference.DisplayHeatUnits & ")", New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Italic)).Width / 2), Single), aStringFormat)
                End If
            End If
        End If

        ' The X labels use the same decimal rule with the X step.
        If XAxis.MajorDivision < 0.001 Then
            sFormatter = "0.0000"
        ElseIf XAxis.MajorDivision < 0.01 Then
            sFormatter = "0.000"
        ElseIf XAxis.MajorDivision < 0.1 Then
            sFormatter = "0.00"
        ElseIf XAxis.MajorDivision >= 0.1 Then
            sFormatter = "0.0"
        End If


        ' The first and last X labels are centred under the plot's left and right edges, a twelfth
        ' of a label height below it.
        e.DrawString(Format(fXMin, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, PlotArea.Left - (e.MeasureString(Format(fXMin, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width / 2), CType(PlotArea.Top + PlotArea.Height + (0.08333333333333334 * YLabelSize.Height), Single))
        e.DrawString(Format(fXMax, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, PlotArea.Left + PlotArea.Width - (e.MeasureString(Format(fXMax, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width / 2), CType(PlotArea.Top + PlotArea.Height + (0.08333333333333334 * YLabelSize.Height), Single))

        'draw intermediate x-axis gridlint and major divisions
        If IsNothing(XAxis) = False Then
            ' Same conditions as for Y: positive span and non-zero step.
            If XAxis.EndValue > XAxis.StartValue Then
                ' Moves right one step at a time, labelling and drawing a vertical grid line at
                ' each value. Example: X from 0 to 40 with step 4 on a 400-pixel plot gives lines
                ' every 40 pixels from 4 to 36.
                fX = PlotArea.Left
                fXValue = fXMin
                If XAxis.MajorDivision <> 0.0 Then
                    Do
                        fX = fX + ((XAxis.MajorDivision * PlotArea.Width) / (XAxis.EndValue - XAxis.StartValue))
                        fXValue = fXValue + XAxis.MajorDivision
                        If fXValue > XAxis.EndValue Then Exit Do
                        mSizeF = e.MeasureString(Format(fXValue, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize))
                        e.DrawString(Format(fXValue, sFormatter), New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, (fX - (mSizeF.Width / 2)), CType(PlotArea.Top + PlotArea.Height + (0.08333333333333334 * YLabelSize.Height), Single))
                        'draw vertical grid lines
                        e.DrawLine(penGrid, fX, PlotArea.Top, fX, (PlotArea.Top + PlotArea.Height))
                        ' Stops when the next value would fall within 20% of a step of the end,
                        ' whose label is already drawn.
                        If System.Math.Abs(fXValue + XAxis.MajorDivision - XAxis.EndValue) < XAxis.MajorDivision * 0.2 Then Exit Do
                    Loop
                End If
            End If
        End If

        'clip plot to plot area
        Dim r As Region
        ' Clipping to the plot rectangle cuts off curve parts outside the axis ranges.
        r = New Region(PlotArea)
        e.Clip = r
        Dim iCntSeries As Integer = 0
        Dim fLagestLabel As Single = 0.0
        If Not IsNothing(Series) Then
            If Series.GetUpperBound(0) > -1 Then

                Dim fXScale As Single
                Dim fYScale As Single
                Dim fY2Scale As Single
                ' Pixels per unit on each axis; a value v maps to Top + (max - v) times the scale,
                ' so larger values sit higher. Example: Y from 10 to 60 on 200 pixels is 4 pixels
                ' per unit, and 35 lands 100 pixels below the top.
                fXScale = PlotArea.Width / (fXMax - fXMin)
                fYScale = PlotArea.Height / (fTMP1Max - fTMP1Min)
                fY2Scale = PlotArea.Height / (fTMP2Max - fTMP2Min)

                'draw plot lines
                'set line types
                For iSet = 0 To Series.GetUpperBound(0)
                    ' Each series gets a new 2-pixel pen, black unless its LineColor names one of
                    ' the listed colours.
                    alttpen = New Pen(System.Drawing.Color.Black, 2.0)
                    Select Case Series(iSet).LineColor
                        Case "White" : alttpen.Color = System.Drawing.Color.White
                        Case "Black" : alttpen.Color = System.Drawing.Color.Black
                        Case "Red" : alttpen.Color = System.Drawing.Color.Red
                        Case "Green" : alttpen.Color = System.Drawing.Color.Green
                        Case "Blue" : alttpen.Color = System.Drawing.Color.Blue
                        Case "Yellow" : alttpen.Color = System.Drawing.Color.Yellow
                        Case "Turquoise" : alttpen.Color = System.Drawing.Color.Turquoise
                        Case "Pink" : alttpen.Color = System.Drawing.Color.Pink
                        Case "Orange" : alttpen.Color = System.Drawing.Color.Orange
                        Case "Brown" : alttpen.Color = System.Drawing.Color.Brown
                    End Select
                    ' Custom dash lengths are multiples of the pen width, so on this 2-pixel pen
                    ' "Dashed" draws 16 pixels on and 6 off; names not listed draw solid.
                    Select Case Series(iSet).LineType
                        Case "Solid" : alttpen.DashStyle = Drawing2D.DashStyle.Solid
                        Case "Dashed"
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 2
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8.0
                            dDashPattern(1) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case "Dotted"
                            alttpen.DashStyle = Drawing2D.DashStyle.Dot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 2
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 4.0
                            dDashPattern(1) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case "Ditted"
                            alttpen.DashStyle = Drawing2D.DashStyle.Dot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 2
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 2.0
                            dDashPattern(1) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case "DashDot"
                            alttpen.DashStyle = Drawing2D.DashStyle.DashDot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 4
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8.0
                            dDashPattern(1) = 3.0
                            dDashPattern(2) = 4.0
                            dDashPattern(3) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case "DashDit"
                            alttpen.DashStyle = Drawing2D.DashStyle.DashDot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 4
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8.0
                            dDashPattern(1) = 3.0
                            dDashPattern(2) = 2.0
                            dDashPattern(3) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case "DashDotDot"
                            alttpen.DashStyle = Drawing2D.DashStyle.DashDotDot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 6
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8.0
                            dDashPattern(1) = 3.0
                            dDashPattern(2) = 4.0
                            dDashPattern(3) = 3.0
                            dDashPattern(4) = 4.0
                            dDashPattern(5) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case "DashDitDit"
                            alttpen.DashStyle = Drawing2D.DashStyle.DashDotDot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 6
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8.0
                            dDashPattern(1) = 3.0
                            dDashPattern(2) = 2.0
                            dDashPattern(3) = 3.0
                            dDashPattern(4) = 2.0
                            dDashPattern(5) = 3.0
                            alttpen.DashPattern = dDashPattern
                        Case Else : alttpen.DashStyle = Drawing2D.DashStyle.Solid

                    End Select
                    'draw plot lines
                    Series(iSet).SmoothCurve = True
                    If Series(iSet).SmoothCurve = False Then
                        If Not IsNothing(Series(iSet)) = True Then
                            If Series(iSet).Visible = True Then
                                iCntSeries = iCntSeries + 1
                                'calculate the largest label length and save it for the legend
                                If e.MeasureString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width > fLagestLabel Then
                                    fLagestLabel = e.MeasureString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width
                                End If
                                For iDiv = 1 To Series(iSet).XData.GetUpperBound(0)
                                    If Series(iSet).XData(iDiv - 1) = "SS" Then

                                        Series(iSet).XData(iDiv - 1) = "-9999.0"

                                    End If
                                    If Series(iSet).XData(iDiv) = "SS" Then

                                        Series(iSet).XData(iDiv) = "-9999.0"

                                    End If
                                    'find the start and end coordinates on the plot area for each piece of data
                                    tA = (CType(Series(iSet).XData(iDiv - 1), Double) - fXMin) * fXScale + PlotArea.Left
                                    tC = (CType(Series(iSet).XData(iDiv), Double) - fXMin) * fXScale + PlotArea.Left
                                    If Series(iSet).PlotOnSecAxis = True Then
                                        'scale for sec axis
                                        tB = ((fTMP2Max - CType(Series(iSet).YData(iDiv - 1), Double)) * fY2Scale + PlotArea.Top)
                                        tD = ((fTMP2Max - CType(Series(iSet).YData(iDiv), Double)) * fY2Scale + PlotArea.Top)
                                    Else
                                        'scale for primary axis
                                        tB = ((fTMP1Max - CType(Series(iSet).YData(iDiv - 1), Double)) * fYScale + PlotArea.Top)
                                        tD = ((fTMP1Max - CType(Series(iSet).YData(iDiv), Double)) * fYScale + PlotArea.Top)
                                    End If
                                    'draw the line
                                    e.DrawLine(alttpen, tA, tB, tC, tD)
                                Next iDiv
                            End If
                        End If
                    ElseIf Series(iSet).SmoothCurve = True Then   'draw smoothed curves
                        ' Hidden series are skipped and add nothing to the legend width.
                        If Series(iSet).Visible = True Then
                            ' A visible series without times ends the whole method, so the legend
                            ' and stored rectangles are not updated.
                            If IsNothing(Series(iSet).XData) = True Then Exit Sub
                            iCntSeries = iCntSeries + 1
                            'calculate the largest label length and save it for the legend
                            If e.MeasureString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width > fLagestLabel Then
                                fLagestLabel = e.MeasureString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width
                            End If
                            ' With no usable run from DefinePlotAxes nothing is drawn for the
                            ' series.
                            If StartPlotIndex <> -1 Then
                                ' One point per index from StartPlotIndex to EndPlotIndex, so
                                ' DefinePlotAxes must have run on the current data for these
                                ' indices to fit the arrays.
                                Dim PntLine(EndPlotIndex - StartPlotIndex) As PointF
                                For iDiv = StartPlotIndex To EndPlotIndex
                                    ' The "SS" marker is replaced in the series itself, so it no
                                    ' longer reads "SS" afterwards, and the point is placed at
                                    ' -9999 in X data units.
                                    If Series(iSet).XData(iDiv) = "SS" Then
                                        Series(iSet).XData(iDiv) = "-9999.0"
                                    End If
                                    'assign plot points and scale to pixel locations
                                    If Series(iSet).PlotOnSecAxis = True Then  'scale for second y-axis
                                        ' Series on the secondary axis use its maximum and scale;
                                        ' the others use the primary ones.
                                        PntLine(iDiv - StartPlotIndex) = New PointF((CType(Series(iSet).XData(iDiv), Double) - fXMin) * fXScale + PlotArea.Left, ((fTMP2Max - CType(Series(iSet).YData(iDiv), Double)) * fY2Scale + PlotArea.Top))
                                    Else 'scale for first y-axis
                                        PntLine(iDiv - StartPlotIndex) = New PointF((CType(Series(iSet).XData(iDiv), Double) - fXMin) * fXScale + PlotArea.Left, ((fTMP1Max - CType(Series(iSet).YData(iDiv), Double)) * fYScale + PlotArea.Top))
                                    End If
                                Next
                                ' DrawCurve draws a cardinal spline through the points and needs
                                ' at least two of them.
                                If EndPlotIndex > StartPlotIndex Then e.DrawCurve(alttpen, PntLine)
                            End If
                        End If
                    End If
                Next
            End If
        End If
        'undo clip region and draw legend
        r = New Region(CanvasArea)
        ' The clip is reset to the whole canvas so the legend above the plot can be drawn.
        e.Clip = r
        'draw legend
        If Not IsNothing(Series) Then
            ' Legend width: 10 pixels plus, per visible series, 48 for the line sample and gaps
            ' and the label's width. Two labels 60 and 80 wide give 246.
            LegendBoxSize.Width = 10.0
            For iSet = 0 To Series.GetUpperBound(0)
                If Series(iSet).Visible = True Then
                    LegendBoxSize.Width = LegendBoxSize.Width + 48 + e.MeasureString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width
                End If
            Next iSet
            ' A legend at least as wide as the plot area is not drawn at all.
            If LegendBoxSize.Width < PlotArea.Width Then
                alttpen = New Pen(System.Drawing.Color.Black, 1.0)
                alttbrush = New SolidBrush(System.Drawing.Color.White)
                'place legend centred above the plot area

                e.FillRectangle(alttbrush, CType(PlotArea.Left + (PlotArea.Width / 2) - (LegendBoxSize.Width / 2), Single), PlotArea.Top - (LegendBoxSize.Height) - 5, LegendBoxSize.Width, LegendBoxSize.Height)
                ' The box is centred over the plot and ends 5 pixels above it; its height is the
                ' legend band measured earlier.
                e.DrawRectangle(alttpen, CType(PlotArea.Left + (PlotArea.Width / 2) - (LegendBoxSize.Width / 2), Single), PlotArea.Top - (LegendBoxSize.Height) - 5, LegendBoxSize.Width, LegendBoxSize.Height)

                ' tA is the running x position, tB the vertical middle used for line samples, and
                ' tD the text top.
                tA = CType(PlotArea.Left + (PlotArea.Width / 2) - (LegendBoxSize.Width / 2) + 5, Single)
                tB = (PlotArea.Top - (LegendBoxSize.Height) - 5) + (LegendBoxSize.Height / 2)
                tD = CType(PlotArea.Top - (LegendBoxSize.Height) - 2.5, Single)

                For iSet = 0 To Series.GetUpperBound(0)
                    ' The legend pen is 1 pixel wide, so its dashes are half the length of those
                    ' on the plotted lines.
                    alttpen = New Pen(System.Drawing.Color.Black, 1.0)
                    Select Case Series(iSet).LineColor
                        Case "White" : alttpen.Color = System.Drawing.Color.White
                        Case "Black" : alttpen.Color = System.Drawing.Color.Black
                        Case "Red" : alttpen.Color = System.Drawing.Color.Red
                        Case "Green" : alttpen.Color = System.Drawing.Color.Green
                        Case "Blue" : alttpen.Color = System.Drawing.Color.Blue
                        Case "Yellow" : alttpen.Color = System.Drawing.Color.Yellow
                        Case "Turquoise" : alttpen.Color = System.Drawing.Color.Turquoise
                        Case "Pink" : alttpen.Color = System.Drawing.Color.Pink
                        Case "Orange" : alttpen.Color = System.Drawing.Color.Orange
                        Case "Brown" : alttpen.Color = System.Drawing.Color.Brown
                    End Select
                    Select Case Series(iSet).LineType
                        Case "Solid" : alttpen.DashStyle = Drawing2D.DashStyle.Solid
                        Case "Dashed"
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 2
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8
                            dDashPattern(1) = 3
                            alttpen.DashPattern = dDashPattern
                        Case "Dotted"
                            alttpen.DashStyle = Drawing2D.DashStyle.Dot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 2
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 4
                            dDashPattern(1) = 3
                            alttpen.DashPattern = dDashPattern

                        Case "Ditted"
                            alttpen.DashStyle = Drawing2D.DashStyle.Dot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 2
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 2
                            dDashPattern(1) = 3
                            alttpen.DashPattern = dDashPattern
                        Case "DashDot"
                            alttpen.DashStyle = Drawing2D.DashStyle.DashDot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 4
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8
                            dDashPattern(1) = 3
                            dDashPattern(2) = 4
                            dDashPattern(3) = 3
                            alttpen.DashPattern = dDashPattern
                        Case "DashDit"
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 4
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8
                            dDashPattern(1) = 3
                            dDashPattern(2) = 2
                            dDashPattern(3) = 3
                            alttpen.DashPattern = dDashPattern
                        Case "DashDotDot"
                            alttpen.DashStyle = Drawing2D.DashStyle.DashDotDot
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 6
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8
                            dDashPattern(1) = 3
                            dDashPattern(2) = 4
                            dDashPattern(3) = 3
                            dDashPattern(4) = 4
                            dDashPattern(5) = 3
                            alttpen.DashPattern = dDashPattern
                        Case "DashDitDit"
                            alttpen.DashStyle = Drawing2D.DashStyle.Custom
                            iCount = 6
                            ReDim dDashPattern(iCount - 1)
                            dDashPattern(0) = 8
                            dDashPattern(1) = 3
                            dDashPattern(2) = 2
                            dDashPattern(3) = 3
                            dDashPattern(4) = 2
                            dDashPattern(5) = 3
                            alttpen.DashPattern = dDashPattern
                        Case Else : alttpen.DashStyle = Drawing2D.DashStyle.Solid
                    End Select
                    If Series(iSet).Visible = True Then
                        alttbrush = New SolidBrush(System.Drawing.Color.Black)
                        ' Each entry is a 40-pixel line sample starting 4 pixels in, then its
                        ' label 4 pixels later; secondary-axis labels are italic to match that
                        ' axis.
                        e.DrawLine(alttpen, tA + 4, tB, tA + 4 + 40, tB)
                        If Series(iSet).PlotOnSecAxis = True Then
                            e.DrawString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Italic), alttbrush, tA + 4 + 40 + 4, tD)
                        Else
                            e.DrawString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), alttbrush, tA + 4 + 40 + 4, tD)
                        End If

                        ' The next entry starts 48 pixels plus this label's width further on, the
                        ' same amount the width calculation added.
                        tA = tA + (48 + e.MeasureString(Series(iSet).Label, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)).Width)
                    End If
                Next iSet
            End If
        End If
        ' Pairs the pixel rectangle with the data ranges it showed, for X and the primary Y axis
        ' and, when used, the secondary one.
        PlotAreaRect = PlotArea
        ' Y of the data rectangle is the primary minimum, which is drawn at the bottom edge of the
        ' plot.
        DataAreaRect = New RectangleF(fXMin, fTMP1Min, fXMax - fXMin, fTMP1Max - fTMP1Min)
        ' An empty rectangle marks that no series uses the secondary axis.
        If HasSeriesOnSecAxis = True Then DataArea2Rect = New RectangleF(fXMin, fTMP2Min, fXMax - fXMin, fTMP2Max - fTMP2Min) Else DataArea2Rect = New RectangleF()
        Exit Sub
' Any drawing error ends here with a message; the clip region and the stored rectangles keep
' whatever they held at that point.
ErrorHandler:
        MsgBox("Error in UpdatePlotDataGrid:" & vbNewLine & Err.Description)

    End Sub

    ''' <summary>
    ''' Returns a where y = a(0) x^3 + a(1) x^2 + a(2) x + a(3) passes through the four points, each
    ''' given as (x, y) in elements 0 and 1. Gaussian elimination without row swaps is used, so a
    ''' zero pivot, such as the first point having x = 0, or repeated x values can produce Infinity
    ''' or NaN in Single arithmetic rather than an exception. Example: (1, 1), (2, 8), (3, 27), (4,
    ''' 64) give 1, 0, 0, 0.
    ''' </summary>
    Public Function CubicFit(ByVal Pt1() As Single, ByVal Pt2() As Single, ByVal Pt3() As Single, ByVal Pt4() As Single) As Single()
        Dim aXform(3, 3) As Single
        Dim t(3) As Single
        Dim iCount As Byte

        Dim a(3) As Single  ' The coefficents of the function

        'Set up the equations for a cubic fit of the data
        aXform(0, 0) = CType(Pt1(0) ^ 3, Single)
        ' Each row is one point and the columns hold x^3, x^2, x and 1, so the unknowns come out
        ' in descending powers.
        aXform(1, 0) = CType(Pt2(0) ^ 3, Single)
        aXform(2, 0) = CType(Pt3(0) ^ 3, Single)
        aXform(3, 0) = CType(Pt4(0) ^ 3, Single)
        aXform(0, 1) = CType(Pt1(0) ^ 2, Single)
        aXform(1, 1) = CType(Pt2(0) ^ 2, Single)
        aXform(2, 1) = CType(Pt3(0) ^ 2, Single)
        aXform(3, 1) = CType(Pt4(0) ^ 2, Single)
        aXform(0, 2) = CType(Pt1(0), Single)
        aXform(1, 2) = CType(Pt2(0), Single)
        aXform(2, 2) = CType(Pt3(0), Single)
        aXform(3, 2) = CType(Pt4(0), Single)
        aXform(0, 3) = CType(1, Single)
        aXform(1, 3) = CType(1, Single)
        aXform(2, 3) = CType(1, Single)
        aXform(3, 3) = CType(1, Single)

        t(0) = CType(Pt1(1), Single)
        ' The right-hand side holds the y values.
        t(1) = CType(Pt2(1), Single)
        t(2) = CType(Pt3(1), Single)
        t(3) = CType(Pt4(1), Single)

        'Now encploy Gaussian elimination to solve for values of a
        ' First find value of a3 ( coefficient of fifth row ) and common values
        aXform(0, 1) = CType(aXform(0, 1) / aXform(0, 0), Single)
        ' Row 0 is divided by its first entry, the first point's x^3.
        aXform(0, 2) = CType(aXform(0, 2) / aXform(0, 0), Single)
        aXform(0, 3) = CType(aXform(0, 3) / aXform(0, 0), Single)

        t(0) = CType(t(0) / aXform(0, 0), Single)

        ' The pivot is divided by itself last, because the lines before it still needed its
        ' original value.
        aXform(0, 0) = CType(aXform(0, 0) / aXform(0, 0), Single)

        ' Change the form of the coefficients in row two using value of a(4)
        t(1) = CType(t(1) - (aXform(1, 0) * t(0)), Single)
        ' Subtracting row 0, scaled by each row's first entry, clears column 0 in rows 1 to 3.
        aXform(1, 3) = CType(aXform(1, 3) - (aXform(1, 0) * aXform(0, 3)), Single)
        aXform(1, 2) = CType(aXform(1, 2) - (aXform(1, 0) * aXform(0, 2)), Single)
        aXform(1, 1) = CType(aXform(1, 1) - (aXform(1, 0) * aXform(0, 1)), Single)
        ' That first entry is overwritten last in each row because it is the multiplier the
        ' preceding lines read.
        aXform(1, 0) = CType(aXform(1, 0) - (aXform(1, 0) * aXform(0, 0)), Single)
        ' Change the form of the coefficients in row three using value of a(4)
        t(2) = CType(t(2) - (aXform(2, 0) * t(0)), Single)
        aXform(2, 3) = CType(aXform(2, 3) - (aXform(2, 0) * aXform(0, 3)), Single)
        aXform(2, 2) = CType(aXform(2, 2) - (aXform(2, 0) * aXform(0, 2)), Single)
        aXform(2, 1) = CType(aXform(2, 1) - (aXform(2, 0) * aXform(0, 1)), Single)
        aXform(2, 0) = CType(aXform(2, 0) - (aXform(2, 0) * aXform(0, 0)), Single)
        ' Change the form of the coefficients in row four using value of a(4)
        t(3) = CType(t(3) - (aXform(3, 0) * t(0)), Single)
        aXform(3, 3) = CType(aXform(3, 3) - (aXform(3, 0) * aXform(0, 3)), Single)
        aXform(3, 2) = CType(aXform(3, 2) - (aXform(3, 0) * aXform(0, 2)), Single)
        aXform(3, 1) = CType(aXform(3, 1) - (aXform(3, 0) * aXform(0, 1)), Single)
        aXform(3, 0) = CType(aXform(3, 0) - (aXform(3, 0) * aXform(0, 0)), Single)

        ' Now find value of a2 ( coefficient of fourth row ) and common values
        t(1) = CType(t(1) / aXform(1, 1), Single)
        ' Same pattern on column 1, with the pivot in row 1 divided by itself last.
        aXform(1, 3) = CType(aXform(1, 3) / aXform(1, 1), Single)
        aXform(1, 2) = CType(aXform(1, 2) / aXform(1, 1), Single)
        aXform(1, 0) = CType(aXform(1, 0) / aXform(1, 1), Single)
        aXform(1, 1) = CType(aXform(1, 1) / aXform(1, 1), Single)
        ' Change the form of the coefficients in row three using value of a(3)
        t(2) = CType(t(2) - (aXform(2, 1) * t(1)), Single)
        ' Row 1 scaled by each row's column-1 entry clears that column in rows 2 and 3.
        aXform(2, 3) = CType(aXform(2, 3) - (aXform(2, 1) * aXform(1, 3)), Single)
        aXform(2, 2) = CType(aXform(2, 2) - (aXform(2, 1) * aXform(1, 2)), Single)
        aXform(2, 0) = CType(aXform(2, 0) - (aXform(2, 1) * aXform(1, 0)), Single)
        ' Again the multiplier entry is updated after the values that use it.
        aXform(2, 1) = CType(aXform(2, 1) - (aXform(2, 1) * aXform(1, 1)), Single)
        ' Change the form of the coefficients in row four using value of a(3)
        t(3) = CType(t(3) - (aXform(3, 1) * t(1)), Single)
        aXform(3, 3) = CType(aXform(3, 3) - (aXform(3, 1) * aXform(1, 3)), Single)
        aXform(3, 2) = CType(aXform(3, 2) - (aXform(3, 1) * aXform(1, 2)), Single)
        aXform(3, 0) = CType(aXform(3, 0) - (aXform(3, 1) * aXform(1, 0)), Single)
        aXform(3, 1) = CType(aXform(3, 1) - (aXform(3, 1) * aXform(1, 1)), Single)

        ' Now find value of a1 ( coefficient of third row ) and common values
        t(2) = CType(t(2) / aXform(2, 2), Single)
        ' Row 2 is normalised by its column-2 entry before column 2 is cleared from row 3.
        aXform(2, 3) = CType(aXform(2, 3) / aXform(2, 2), Single)
        aXform(2, 0) = CType(aXform(2, 0) / aXform(2, 2), Single)
        aXform(2, 1) = CType(aXform(2, 1) / aXform(2, 2), Single)
        aXform(2, 2) = CType(aXform(2, 2) / aXform(2, 2), Single)
        ' Change the form of the coefficients in row four using value of a(2)
        t(3) = CType(t(3) - (aXform(3, 2) * t(2)), Single)
        ' Row 3 loses its column-2 entry, leaving only its last column.
        aXform(3, 3) = CType(aXform(3, 3) - (aXform(3, 2) * aXform(2, 3)), Single)
        aXform(3, 0) = CType(aXform(3, 0) - (aXform(3, 2) * aXform(2, 0)), Single)
        aXform(3, 1) = CType(aXform(3, 1) - (aXform(3, 2) * aXform(2, 1)), Single)
        aXform(3, 2) = CType(aXform(3, 2) - (aXform(3, 2) * aXform(2, 2)), Single)

        ' Now find value of a0 ( coefficient of second row ) and common values
        t(3) = CType(t(3) / aXform(3, 3), Single)
        ' Row 3 is now a single equation for the constant term, solved by dividing by its last
        ' entry.
        aXform(3, 0) = CType(aXform(3, 0) / aXform(3, 3), Single)
        aXform(3, 1) = CType(aXform(3, 1) / aXform(3, 3), Single)
        aXform(3, 2) = CType(aXform(3, 2) / aXform(3, 3), Single)
        aXform(3, 3) = CType(aXform(3, 3) / aXform(3, 3), Single)

        ' Now find values of a[i] ( remaining coefficients )
        a(3) = t(3)
        ' Back substitution from the constant term upward, each row now holding 1 on its diagonal
        ' and zeros to its left.
        a(2) = CType(t(2) - (a(3) * aXform(2, 3)), Single)
        a(1) = CType(t(1) - (a(3) * aXform(1, 3)) - (a(2) * aXform(1, 2)), Single)
        a(0) = CType(t(0) - (a(3) * aXform(0, 3)) - (a(2) * aXform(0, 2)) - (a(1) * aXform(0, 1)), Single)

        ' A new array is returned on each call.
        Return a

    End Function

    ''' <summary>
    ''' Returns a where y = a(0) x^2 + a(1) x + a(2) passes through the three (x, y) points, by the
    ''' same elimination as CubicFit; a zero first x or repeated x values can give Infinity or NaN.
    ''' Example: (1, 2), (2, 5), (3, 10) give 1, 0, 1.
    ''' </summary>
    Public Function QuadraticFit(ByVal Pt1() As Single, ByVal Pt2() As Single, ByVal Pt3() As Single) As Single()
        Dim aXform(2, 2) As Single
        Dim t(2) As Single
        Dim iCount As Byte

        Dim a(2) As Single  ' The coefficents of the function
        'Set up the equations for a quadratic fit of the data
        aXform(0, 0) = CType(Pt1(0) ^ 2, Single)
        ' Rows are points and the columns hold x^2, x and 1.
        aXform(1, 0) = CType(Pt2(0) ^ 2, Single)
        aXform(2, 0) = CType(Pt3(0) ^ 2, Single)
        aXform(0, 1) = CType(Pt1(0), Single)
        aXform(1, 1) = CType(Pt2(0), Single)
        aXform(2, 1) = CType(Pt3(0), Single)
        aXform(0, 2) = CType(1, Single)
        aXform(1, 2) = CType(1, Single)
        aXform(2, 2) = CType(1, Single)

        t(0) = CType(Pt1(1), Single)
        ' The right-hand side holds the y values.
        t(1) = CType(Pt2(1), Single)
        t(2) = CType(Pt3(1), Single)

        'Now encploy Gaussian elimination to solve for values of a
        ' First find value of a2 ( coefficient of third row ) and common values
        aXform(0, 1) = CType(aXform(0, 1) / aXform(0, 0), Single)
        aXform(0, 2) = CType(aXform(0, 2) / aXform(0, 0), Single)

        t(0) = CType(t(0) / aXform(0, 0), Single)

        ' Row 0 has been scaled by the first point's x^2; the pivot is divided by itself last so
        ' the earlier lines saw its original value.
        aXform(0, 0) = CType(aXform(0, 0) / aXform(0, 0), Single)


        ' Change the form of the coefficients in row two using value of a(4)
        t(1) = CType(t(1) - (aXform(1, 0) * t(0)), Single)
        ' Column 0 is cleared from rows 1 and 2, with the multiplier entry written last in each
        ' row.
        aXform(1, 2) = CType(aXform(1, 2) - (aXform(1, 0) * aXform(0, 2)), Single)
        aXform(1, 1) = CType(aXform(1, 1) - (aXform(1, 0) * aXform(0, 1)), Single)
        aXform(1, 0) = CType(aXform(1, 0) - (aXform(1, 0) * aXform(0, 0)), Single)

        ' Change the form of the coefficients in row three using value of a(4)
        t(2) = CType(t(2) - (aXform(2, 0) * t(0)), Single)
        aXform(2, 2) = CType(aXform(2, 2) - (aXform(2, 0) * aXform(0, 2)), Single)
        aXform(2, 1) = CType(aXform(2, 1) - (aXform(2, 0) * aXform(0, 1)), Single)
        aXform(2, 0) = CType(aXform(2, 0) - (aXform(2, 0) * aXform(0, 0)), Single)

        ' Now find value of a1 ( coefficient of second row ) and common values
        t(1) = CType(t(1) / aXform(1, 1), Single)
        ' Second pivot, in row 1, column 1, again divided by itself last.
        aXform(1, 2) = CType(aXform(1, 2) / aXform(1, 1), Single)
        aXform(1, 0) = CType(aXform(1, 0) / aXform(1, 1), Single)
        aXform(1, 1) = CType(aXform(1, 1) / aXform(1, 1), Single)


        ' Change the form of the coefficients in row three using value of a(3)
        t(2) = CType(t(2) - (aXform(2, 1) * t(1)), Single)
        ' Column 1 is cleared from row 2 using row 1.
        aXform(2, 2) = CType(aXform(2, 2) - (aXform(2, 1) * aXform(1, 2)), Single)
        aXform(2, 0) = CType(aXform(2, 0) - (aXform(2, 1) * aXform(1, 0)), Single)
        aXform(2, 1) = CType(aXform(2, 1) - (aXform(2, 1) * aXform(1, 1)), Single)

        ' Now find value of a0 ( coefficient of first row ) and common values
        t(2) = CType(t(2) / aXform(2, 2), Single)
        ' Row 2 now gives the constant term directly.
        aXform(2, 0) = CType(aXform(2, 0) / aXform(2, 2), Single)
        aXform(2, 1) = CType(aXform(2, 1) / aXform(2, 2), Single)
        aXform(2, 2) = CType(aXform(2, 2) / aXform(2, 2), Single)

        ' Now find values of a[i] ( remaining coefficients )
        a(2) = t(2)
        ' Back substitution for the x and x^2 coefficients.
        a(1) = CType(t(1) - (a(2) * aXform(1, 2)), Single)
        a(0) = CType(t(0) - (a(2) * aXform(0, 2)) - (a(1) * aXform(0, 1)), Single)

        Return a

    End Function

End Class
End Namespace
