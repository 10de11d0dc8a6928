Imports System.IO
Imports System.Data.OleDb
Imports excel = Microsoft.Office.Interop.Excel
Imports TARP.tarpSession
Imports TARP.tarpSession.tarpDataSetCollection
Imports TARP.tarpSession.tarpMonthInfo
Imports TARP.tarpSession.tarpTimeStepInfo
Imports TARP.tarpSession.tarpGroupCollection
Imports TARP.tarpSession.tarpGroupCollection.tarpGroup
Imports TARP.tarpSession.tarpGroupCollection.tarpGroup.tarpNodeInfo
Imports TARP.tarpSession.tarpDiffuserCollection
Imports TARP.tarpSession.tarpBoundsData
Imports TARP.tarpSession.tarpBoundsData.tarpBounds
Imports TARP.tarpSession.tarpBoundsDataCollection
Imports TARP.tarpSession.tarpBoundsDataCollection.tarpBoundsDataSet

Namespace TARP
Partial Public Class coverDataObject

    ' Define special data that only cover data objects have
    Public TempGroupCalcMethod As Byte 'Method the coverdata should use to calculate groups - 0=use area below, 1=use active nodes only (capacitance > 0)

    Public Sub DefineGroups(ByVal tarpGroups As tarpGroupCollection)
        'subroutine to add group definitions. Applies to t,q,qenv,qebl,qcap data

        On Error GoTo dgerror

        Groups = tarpGroups.Clone
        Temps.LocalGroups = Groups.Clone
        Temps.LocalParameters = New tarpParameterCollection
        Temps.LocalParameters.MakeMaxMinParameters(Temps.LocalGroups, False)
        If Not IsNothing(Heats) Then Heats.LocalGroups = Groups.Clone
        If Not IsNothing(Caps) Then Caps.LocalGroups = Groups.Clone
        If Not IsNothing(EnvHeats) Then EnvHeats.LocalGroups = Groups.Clone
        If Not IsNothing(Backloads) Then Backloads.LocalGroups = Groups.Clone
        If Not IsNothing(EqSinks) Then EqSinks.LocalGroups = Groups.Clone
        CalculateGroups()

        Exit Sub

dgerror:
        MsgBox("Error in coverObjects.DefineGroups(tarpGroups) Method:" & Err.Description)
    End Sub

    Public Sub CalculateGroups()
        Dim n As Long

        If Not IsNothing(Caps) And TempGroupCalcMethod <> 0 Then
            'if the caps are defined in the file, determine nodes containing capacitance for tempgroup calc, if "uses active nodes" method is selected
            ReDim AdditionalFiles.WeightingNodes(Caps.NodeListSorted.GetUpperBound(0))
            ReDim AdditionalFiles.WeightingValues(Caps.NodeListSorted.GetUpperBound(0))
            Dim r As Long
            Dim sIndex As Integer
            ' A single timestep uses index 0. Otherwise the steady-state index is used when set,
            ' and the last timestep when it is not.
            If Caps.NoTimesteps = 1 Then
                sIndex = 0
            ElseIf Caps.SSIndex <> -1 Then
                sIndex = Caps.SSIndex
            Else
                sIndex = Caps.NoTimesteps - 1
            End If
            For n = 0 To Caps.NoNodes - 1
                AdditionalFiles.WeightingNodes(n) = Caps.NodeListSorted(n)
                AdditionalFiles.WeightingValues(n) = Caps.GetDataPoint(Caps.GetNodeIndex(Caps.NodeListSorted(n)), sIndex)
                ' Method 1 sets every nonzero capacitance to 1, so active nodes weigh equally. Any
                ' other nonzero method keeps the raw capacitance as the weight.
                If TempGroupCalcMethod = 1 And AdditionalFiles.WeightingValues(n) <> 0 Then AdditionalFiles.WeightingValues(n) = 1
            Next
        End If

        'start calculations
        If Not IsNothing(Temps) Then StartCalculateGroupTemps()
        If Not IsNothing(Heats) Then StartCalculateGroupHeats()
        If Not IsNothing(Caps) Then StartCalculateGroupCaps()
        If Not IsNothing(EnvHeats) Then StartCalculateGroupEnvHeats()
        If Not IsNothing(Backloads) Then StartCalculateGroupBackloads()
        If Not IsNothing(EqSinks) Then StartCalculateGroupEqSinks()
        'now that heat and cap data for groups has been calculated, let's make heat flows for those groups
        StartMakeGroupHeatFlows()

    End Sub

    Public Sub DrawPlot(ByVal e As Graphics)

        On Error GoTo dperror

        If IsNothing(CoverPlot.XAxis) OrElse IsNothing(CoverPlot.YAxis) Then Exit Sub
        ' All four bounds at -1 means the axes have no range yet, so nothing is drawn.
        If CoverPlot.XAxis.StartValue = -1 AndAlso CoverPlot.XAxis.EndValue = -1 AndAlso CoverPlot.YAxis.StartValue = -1 AndAlso CoverPlot.YAxis.EndValue = -1 Then Exit Sub
        CoverPlot.DrawPlot(e)
        Exit Sub

dperror:
        MsgBox("Error in coverObjects.DrawPlot Method:" & Err.Description)
    End Sub

    Public Function GetPlotCoords(ByVal x As Single, ByVal y As Single) As Single()
        'we need to return two points here.  The first point is the value in x-y
        'space on the top axis.  The second point is the value in x-y time on the
        'bottom axis.  If CoverPlot.DataArea2Rect is Nothing, the value for the second
        'point will be -9999

        Dim relx As Single = x - CoverPlot.PlotAreaRect.Left
        Dim rely As Single = y - CoverPlot.PlotAreaRect.Top
        relx /= CoverPlot.PlotAreaRect.Width
        rely /= CoverPlot.PlotAreaRect.Height

        ' This holds three values: top-axis x, top-axis y and second-area y. The last stays -9999
        ' when there is no second data area.
        Dim ret(2) As Single
        ret(0) = 0 : ret(1) = 0 : ret(2) = -9999

        ' The fraction across the plot area maps linearly onto the data range, and points left or
        ' right of the plot clamp to the range ends. For example, relx 0.25 with Left 10 and Width
        ' 40 gives 20.
        If relx < 0 Then ret(0) = CoverPlot.DataAreaRect.Left Else If relx > 1 Then ret(0) = CoverPlot.DataAreaRect.Left + CoverPlot.DataAreaRect.Width Else ret(0) = relx * CoverPlot.DataAreaRect.Width + CoverPlot.DataAreaRect.Left

        If rely < 0 Then
            ret(1) = CoverPlot.DataAreaRect.Top + CoverPlot.DataAreaRect.Height
            If Not IsNothing(CoverPlot.DataArea2Rect) Then ret(2) = CoverPlot.DataArea2Rect.Top + CoverPlot.DataArea2Rect.Height
        ElseIf rely > 1 Then
            ret(1) = CoverPlot.DataAreaRect.Top
            If Not IsNothing(CoverPlot.DataArea2Rect) Then ret(2) = CoverPlot.DataArea2Rect.Top
        Else
            ' Screen y grows downward, so the fraction is flipped: the top of the plot gives the
            ' highest value. For example, rely 0.25 with Top 0 and Height 100 gives 75. Points
            ' above the plot clamp to the maximum and points below it clamp to the minimum.
            ret(1) = (1 - rely) * CoverPlot.DataAreaRect.Height + CoverPlot.DataAreaRect.Top
            If Not IsNothing(CoverPlot.DataArea2Rect) Then ret(2) = (1 - rely) * CoverPlot.DataArea2Rect.Height + CoverPlot.DataArea2Rect.Top
        End If

        Return ret
    End Function

End Class
End Namespace
