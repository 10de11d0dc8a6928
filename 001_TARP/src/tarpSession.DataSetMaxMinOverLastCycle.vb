' Computes, for one data set, the maximum, minimum and average of every node over the selected
' timesteps, and the maximum and minimum of each local group and local parameter series. Its
' single method first calls CalculateLocalGroupsAndParameters, then sizes the public result
' arrays, seeds them with ±1e10 sentinels, and scans either every timestep or the LastCycleStart
' to LastCycleEnd window, keeping only steps flagged in OutputTimeStepsBool. Node results pass
' through an optional unit conversion while the average is still a running sum, and only then are
' divided by the step count. When FormOutput is set, progress is reported phase by phase on a
' status bar and progress bar, and any runtime error ends in a message box.
Imports System.Math
Imports System.Collections
Imports System.ComponentModel
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices

Namespace TARP

Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpDataSetCollection
        Inherits CollectionBase

        Partial Public Class tarpDataSet

            ''' <summary>
            ''' The three node arrays hold one entry per node, stored at the slot GetNodeIndex
            ''' returns for the node's name. AvgOverLastCycle holds a running sum, possibly
            ''' converted, until the division phase near the end of the method.
            ''' </summary>
            Public MaxOverLastCycle() As Single 'Array of Max over last cycle for nodes
            Public AvgOverLastCycle() As Single 'Average
            Public MinOverLastCycle() As Single 'Array of Min over last cycle for nodes
            ''' <summary>
            ''' Names of the local groups and parameters; their upper bounds size the four local
            ''' max/min arrays below, so each result lines up with its name by position.
            ''' </summary>
            Public LocalGroupList() As String
            Public LocalParameterList() As String
            ''' <summary>
            ''' Group and parameter extremes only; no average is kept for them and they never pass
            ''' through unit conversion.
            ''' </summary>
            Public LocalGroupMaxOverLastCycle() As Single
            Public LocalGroupMinOverLastCycle() As Single
            Public LocalParamMaxOverLastCycle() As Single
            Public LocalParamMinOverLastCycle() As Single
            ''' <summary>
            ''' When FormOutput is True, Status and Progress are used without a null check, so
            ''' callers must pass both. Status panel 0 shows the current phase and panel 2 the
            ''' percentage.
            ''' </summary>
            Public Sub CalculateMaxMinOverLastCycle(Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As StatusBar = Nothing, Optional ByRef Progress As ProgressBar = Nothing)
                Dim i As Integer
                Dim j As Integer
                Dim Index As Integer
                Dim DataPoint As Single
                Dim DataPointD As Double
                ' Smallest percentage rise that triggers a progress update, so the bar and the
                ' panel change at most once per whole percent.
                Dim PercStepPos As Integer = 1
                Dim CalcPerc As Integer = 0
                ' Reset for each node, so after the node loop it holds the count of the last node.
                ' The mask and window are the same for every node, so that count is also every
                ' node's count, which the conversion and division phases rely on.
                Dim OutputTimeStepsCounter As Integer = 0
                'Here we loop through all of the nodes in the model and at the end of the calculation
                'MaxOverLastCycle() and MinOverLastCycle() will contain the max and min values of each 
                'node or location.  AvgOverLastCycle() also contains the average value
                If SourceFormat <> "SINDA/G" And SourceFormat <> "C&R_OUT" And SourceFormat <> "ESABLK" And SourceFormat <> "TAK2000" Then
                End If
                ' Any runtime error from here on, including a bad index into OutputTimeStepsBool
                ' or a Nothing list, jumps to the handler at the end instead of propagating to the
                ' caller.
                On Error GoTo Err_Renamed
                ' The ReDims below read LocalGroupList and LocalParameterList bounds immediately,
                ' so both must be allocated once this call returns. A Nothing list raises an error
                ' that lands in the handler.
                Call CalculateLocalGroupsAndParameters(FormOutput, Status, Progress)
                ' ReDim without Preserve allocates fresh arrays, discarding earlier results and
                ' starting every Avg entry at zero so it can be used as a sum.
                ReDim MaxOverLastCycle(NoNodes - 1)
                ReDim AvgOverLastCycle(NoNodes - 1)
                ReDim MinOverLastCycle(NoNodes - 1)
                ReDim LocalGroupMaxOverLastCycle(LocalGroupList.GetUpperBound(0))
                ReDim LocalGroupMinOverLastCycle(LocalGroupList.GetUpperBound(0))
                ReDim LocalParamMaxOverLastCycle(LocalParameterList.GetUpperBound(0))
                ReDim LocalParamMinOverLastCycle(LocalParameterList.GetUpperBound(0))
                ' Sentinels: the first in-range data point always beats them. A node with no
                ' selected timestep keeps -1e10 as its max and 1e10 as its min.
                For i = 0 To NoNodes - 1
                    MaxOverLastCycle(i) = -10000000000.0#
                    MinOverLastCycle(i) = 10000000000.0#
                Next i
                For i = 0 To LocalGroupList.GetUpperBound(0)
                    LocalGroupMaxOverLastCycle(i) = -10000000000.0#
                    LocalGroupMinOverLastCycle(i) = 10000000000.0#
                Next i
                For i = 0 To LocalParameterList.GetUpperBound(0)
                    LocalParamMaxOverLastCycle(i) = -10000000000.0#
                    LocalParamMinOverLastCycle(i) = 10000000000.0#
                Next i
                If FormOutput = True Then
                    Progress.Value = 0
                    Progress.Visible = True
                    Status.Panels(0).Text = SheetName & ":" & "Calculating Max/Min for " & SheetName & " (Nodes)"
                    Status.Panels(2).Text = "0%"
                End If
                For i = 0 To NoNodes - 1
                    ' Results are written at Index rather than i, so the arrays follow
                    ' GetNodeIndex's ordering, not NodeList's.
                    Index = GetNodeIndex(NodeList(i))
                    If Index = -1 Then
                        'we have an issue, stop the debugger
                        Stop
                    End If
                    ' Both bounds at -1 means no cycle window is set, so every timestep is
                    ' scanned, still filtered by OutputTimeStepsBool.
                    If LastCycleStart = -1 And LastCycleEnd = -1 Then
                        OutputTimeStepsCounter = 0
                        ' TMG data is read through the Double accessor, but the results are stored
                        ' in Single arrays, so each value is narrowed to Single precision on
                        ' assignment.
                        If SourceFormat = "TMG" Then
                            For j = 0 To NoTimesteps - 1
                                If OutputTimeStepsBool(j) = True Then
                                    DataPointD = GetDataPointD(Index, j)
                                    If DataPointD > MaxOverLastCycle(Index) Then
                                        MaxOverLastCycle(Index) = DataPointD
                                    End If
                                    If DataPointD < MinOverLastCycle(Index) Then
                                        MinOverLastCycle(Index) = DataPointD
                                    End If
                                    AvgOverLastCycle(Index) += DataPointD
                                    OutputTimeStepsCounter = OutputTimeStepsCounter + 1
                                End If
                            Next j
                        Else
                            For j = 0 To NoTimesteps - 1
                                If OutputTimeStepsBool(j) = True Then
                                    DataPoint = GetDataPoint(Index, j)
                                    If DataPoint > MaxOverLastCycle(Index) Then
                                        MaxOverLastCycle(Index) = DataPoint
                                    End If
                                    If DataPoint < MinOverLastCycle(Index) Then
                                        MinOverLastCycle(Index) = DataPoint
                                    End If
                                    AvgOverLastCycle(Index) += DataPoint
                                    OutputTimeStepsCounter = OutputTimeStepsCounter + 1
                                End If
                            Next j
                        End If
                    Else
                        If LastCycleStart = -1 Then
                            ' LastCycleStart is not a local here, so setting it to 0 outlasts this
                            ' call. The group and parameter loops later take the windowed branch
                            ' for the same reason.
                            LastCycleStart = 0
                        End If
                        OutputTimeStepsCounter = 0
                        If SourceFormat = "TMG" Then
                            ' The window is inclusive at both ends. For example, LastCycleStart 10
                            ' and LastCycleEnd 19 visit ten timesteps, less any that
                            ' OutputTimeStepsBool excludes.
                            For j = LastCycleStart To LastCycleEnd
                                If OutputTimeStepsBool(j) = True Then
                                    DataPointD = GetDataPointD(Index, j)
                                    If DataPointD > MaxOverLastCycle(Index) Then
                                        MaxOverLastCycle(Index) = DataPointD
                                    End If
                                    If DataPointD < MinOverLastCycle(Index) Then
                                        MinOverLastCycle(Index) = DataPointD
                                    End If
                                    AvgOverLastCycle(Index) += DataPointD
                                    OutputTimeStepsCounter = OutputTimeStepsCounter + 1
                                End If
                            Next j
                        Else
                            For j = LastCycleStart To LastCycleEnd
                                If OutputTimeStepsBool(j) = True Then
                                    DataPoint = GetDataPoint(Index, j)
                                    If DataPoint > MaxOverLastCycle(Index) Then
                                        MaxOverLastCycle(Index) = DataPoint
                                    End If
                                    If DataPoint < MinOverLastCycle(Index) Then
                                        MinOverLastCycle(Index) = DataPoint
                                    End If
                                    AvgOverLastCycle(Index) += DataPoint
                                    OutputTimeStepsCounter = OutputTimeStepsCounter + 1
                                End If
                            Next j
                        End If
                    End If
                    ' The guard on NoNodes - 1 avoids dividing by zero when there is a single
                    ' node. The bar follows the share of nodes done, so it reaches 100% at the
                    ' last node.
                    If FormOutput = True And NoNodes - 1 > 0 Then
                        ' CInt rounds, so with NoNodes = 201 the step at i = 1 gives 0.5, which
                        ' rounds to 0, and no update happens. At i = 2 the value is exactly 1,
                        ' which meets CalcPerc + 1 and moves the bar to 1%.
                        If CInt(i / (NoNodes - 1) * 100) >= (CalcPerc + PercStepPos) Then
                            CalcPerc = CInt(i / (NoNodes - 1) * 100)
                            Progress.Value = CalcPerc
                            Status.Panels(2).Text = CalcPerc & "%"
                        End If
                    End If
                Next i
                ' Conversion runs when the Param1, Param2 or time units differ.
                If ConvertParam1From <> ConvertParam1To Or ConvertParam2From <> ConvertParam2To Or ConvertTimeFrom <> ConvertTimeTo Then
                    ' Conversion walks the arrays by position i over all NoNodes slots.
                    ' ConversionArray's first index picks a factor table, the next two are the
                    ' from and to units, and the last index selects 0 for a multiplier or 1 for an
                    ' added offset.
                    For i = 0 To NoNodes - 1
                        If SourceParameter = "T" Then
                            ' Only this case applies an offset, as value * factor + offset. For
                            ' example, with factor 2 and offset 1, a max of 20 becomes 41.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                            ' Avg is still a sum of N values here, so the offset is added N times.
                            ' With values 10 and 20 the sum is 30; with factor 2 and offset 1 the
                            ' converted values 21 and 41 sum to 62, which equals 2*30 + 1*2, and
                            ' after the later division by 2 this gives 31.
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1) * OutputTimeStepsCounter
                        ElseIf SourceParameter = "DT" Then
                            ' Scale only, with no offset, so max, min and sum are all multiplied
                            ' by the same factor.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                        ElseIf SourceParameter = "DT/DT" Then
                            ' The table-1 factor is divided by the time table's factor,
                            ' ConversionArray index 0 with the time units.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                        ElseIf SourceParameter = "Q" Or SourceParameter = "DQ" Then
                            ' Both of these parameter codes share table 2 with a plain multiplier.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                        ElseIf SourceParameter = "DQ/DT" Then
                            ' Table 2 factor over the time factor, the same way the rate case
                            ' above combines table 1 with time.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                        ElseIf SourceParameter = "Q""" Then
                            ' The literal is Q followed by a double quote. The table 2 factor for
                            ' Param1 is divided by table 3 using the Param2 units.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                        ElseIf SourceParameter = "G" Then
                            ' The node's type chooses the table: type "L" uses table 4, any other
                            ' type table 3. Any SourceParameter not matched in this chain is left
                            ' unconverted.
                            If NodeTypeList(i) = "L" Then
                                MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)
                                MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)
                                AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)
                            Else
                                MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                                MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                                AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                            End If
                        ElseIf SourceParameter = "C" Then
                            ' Table 5, multiplier only.
                            MaxOverLastCycle(i) = MaxOverLastCycle(i) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)
                            MinOverLastCycle(i) = MinOverLastCycle(i) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)
                            AvgOverLastCycle(i) = AvgOverLastCycle(i) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)
                        End If
                    Next i
                End If
                ' Starts the averaging phase with a fresh bar; CalcPerc is reset so the 1% step
                ' check starts from zero again.
                If FormOutput = True Then
                    Progress.Value = 0
                    Progress.Visible = True
                    Status.Panels(0).Text = SheetName & ":" & "Calculating Max/Min for " & SheetName & " (Node Avg)"
                    Status.Panels(2).Text = "0%"
                    CalcPerc = 0
                End If
                For i = 0 To NoNodes - 1
                    Index = GetNodeIndex(NodeList(i))
                    If Index = -1 Then
                        'we have an issue, stop the debugger
                        Stop
                    End If
                    ' Turns the converted sum into a mean. With no selected timestep the counter
                    ' is 0, and this floating-point division gives a non-finite Single instead of
                    ' raising an error, so the handler is not reached.
                    AvgOverLastCycle(Index) = AvgOverLastCycle(Index) / (OutputTimeStepsCounter)
                    If FormOutput = True And NoNodes - 1 > 0 Then
                        If CInt(i / (NoNodes - 1) * 100) >= (CalcPerc + PercStepPos) Then
                            CalcPerc = CInt(i / (NoNodes - 1) * 100)
                            Progress.Value = CalcPerc
                            Status.Panels(2).Text = CalcPerc & "%"
                        End If
                    End If
                Next i
                If FormOutput = True Then
                    Progress.Value = 0
                    Progress.Visible = True
                    Status.Panels(0).Text = SheetName & ":" & "Calculating Max/Min for " & SheetName & " (Groups)"
                    Status.Panels(2).Text = "0%"
                    CalcPerc = 0
                End If
                ' Group extremes are read straight from LocalGroupData, with no per-node index
                ' lookup and no conversion.
                For i = 0 To LocalGroupList.GetUpperBound(0)
                    ' The test looks at entry 0 on every pass, so the whole list is either scanned
                    ' or skipped. A skipped list leaves every group at its sentinels.
                    If IsNothing(LocalGroupList(0)) = False Then
                        ' The same window rule as for nodes, except that a LastCycleStart of -1 is
                        ' not changed here. After the node loop has run, it will already be 0
                        ' whenever a window end is set.
                        If LastCycleStart = -1 And LastCycleEnd = -1 Then
                            For j = 0 To NoTimesteps - 1
                                If OutputTimeStepsBool(j) = True Then
                                    If LocalGroupData(i, j) > LocalGroupMaxOverLastCycle(i) Then
                                        LocalGroupMaxOverLastCycle(i) = LocalGroupData(i, j)
                                    End If
                                    If LocalGroupData(i, j) < LocalGroupMinOverLastCycle(i) Then
                                        LocalGroupMinOverLastCycle(i) = LocalGroupData(i, j)
                                    End If
                                End If
                            Next j
                        Else
                            For j = LastCycleStart To LastCycleEnd
                                If OutputTimeStepsBool(j) = True Then
                                    If LocalGroupData(i, j) > LocalGroupMaxOverLastCycle(i) Then
                                        LocalGroupMaxOverLastCycle(i) = LocalGroupData(i, j)
                                    End If
                                    If LocalGroupData(i, j) < LocalGroupMinOverLastCycle(i) Then
                                        LocalGroupMinOverLastCycle(i) = LocalGroupData(i, j)
                                    End If
                                End If
                            Next j
                        End If
                    End If
                    ' The denominator is the upper bound, count minus one, so the last group reads
                    ' 100%. With a single group the bound is 0 and no update is made.
                    If FormOutput = True And LocalGroupList.GetUpperBound(0) > 0 Then
                        If CInt(i / (LocalGroupList.GetUpperBound(0)) * 100) >= (CalcPerc + PercStepPos) Then
                            CalcPerc = CInt(i / (LocalGroupList.GetUpperBound(0)) * 100)
                            Progress.Value = CalcPerc
                            Status.Panels(2).Text = CalcPerc & "%"
                        End If
                    End If
                Next i
                If FormOutput = True Then
                    Progress.Value = 0
                    Progress.Visible = True
                    Status.Panels(0).Text = SheetName & ":" & "Calculating Max/Min for " & SheetName & " (Parameters)"
                    Status.Panels(2).Text = "0%"
                    CalcPerc = 0
                End If
                ' Mirrors the group phase for LocalParameterData, with the same first-entry test
                ' and window handling.
                For i = 0 To LocalParameterList.GetUpperBound(0)
                    If IsNothing(LocalParameterList(0)) = False Then
                        If LastCycleStart = -1 And LastCycleEnd = -1 Then
                            For j = 0 To NoTimesteps - 1
                                If OutputTimeStepsBool(j) = True Then
                                    If LocalParameterData(i, j) > LocalParamMaxOverLastCycle(i) Then
                                        LocalParamMaxOverLastCycle(i) = LocalParameterData(i, j)
                                    End If
                                    If LocalParameterData(i, j) < LocalParamMinOverLastCycle(i) Then
                                        LocalParamMinOverLastCycle(i) = LocalParameterData(i, j)
                                    End If
                                End If
                            Next j
                        Else
                            For j = LastCycleStart To LastCycleEnd
                                If OutputTimeStepsBool(j) = True Then
                                    If LocalParameterData(i, j) > LocalParamMaxOverLastCycle(i) Then
                                        LocalParamMaxOverLastCycle(i) = LocalParameterData(i, j)
                                    End If
                                    If LocalParameterData(i, j) < LocalParamMinOverLastCycle(i) Then
                                        LocalParamMinOverLastCycle(i) = LocalParameterData(i, j)
                                    End If
                                End If
                            Next j
                        End If
                    End If
                    ' Progress for parameters uses the same upper-bound denominator and 1% step
                    ' rule as the groups.
                    If FormOutput = True And LocalParameterList.GetUpperBound(0) > 0 Then
                        If CInt(i / (LocalParameterList.GetUpperBound(0)) * 100) >= (CalcPerc + PercStepPos) Then
                            CalcPerc = CInt(i / (LocalParameterList.GetUpperBound(0)) * 100)
                            Progress.Value = CalcPerc
                            Status.Panels(2).Text = CalcPerc & "%"
                        End If
                    End If
                Next i
                ' Keeps the normal path out of the handler. On success the bar stays visible,
                ' showing the last phase's percentage.
                Exit Sub
Err_Renamed:
                ' Err.Description is shown to the user; the partly filled result arrays are left
                ' as they were when the error occurred.
                MsgBox("Error in CalculateMaxMinOverLastCycle Method: " & Err.Description)
                ' Only this error path hides the bar and clears both status panels.
                If FormOutput = True Then
                    Progress.Value = 0
                    Progress.Visible = False
                    Status.Panels(0).Text = ""
                    Status.Panels(2).Text = ""
                End If
                Exit Sub
                Resume
            End Sub

        End Class

    End Class

End Class

End Namespace
