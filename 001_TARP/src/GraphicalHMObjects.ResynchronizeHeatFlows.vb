' Refreshes a diagram of boxes and connectors for one timestep from the loaded result data. A
' first pass copies heat, temperature, environment and min/max values into each box and zeroes the
' box's per-box sums. A matrix of box-to-box heat flows is then built through CoverData.BHF. A
' second pass matches each connector to a column of that matrix, points it along the sign of the
' total flow, fills its values and tooltip, and adds its flows into the sums of the two boxes it
' joins. A last pass turns those sums into each box's imbalance and tooltip, and the group level
' chooses between group boxes, a name-search mode and submodel boxes.
Imports TARP.tarpSession
Namespace TARP
Partial Public Class GraphicalHMObjects
    Public Sub ResynchronizeHeatFlows(ByVal GroupLevel As Byte, ByVal TimestepIndex As Integer)
        ' UBnd and WriteIndex are the read and write cursors used when a connector's stored points
        ' are reversed. heatmatrixindex is the box cursor in the group and submodel passes, but in
        ' the name-search pass it is the loop variable over all boxes.
        Dim i As Integer, UBnd As Integer, WriteIndex As Integer
        Dim heatmatrixindex As Integer, Dummy As Single, TotalDummy As Single, strTemp As String
        ' From here on, a runtime error jumps to ErrHandler, including one raised inside a called
        ' method, and the method then shows a message and returns. The caller is not told, and
        ' boxes or connectors already updated keep their new values while the rest keep their old
        ' ones.
        On Error GoTo ErrHandler
        Dim CloneBoxStart As Boolean, CloneBoxEnd As Boolean, dummycontainer As Boolean, SuperShow As Boolean
        ' PtLocTemp has two uses. It is a 2 x N table of timestep values (row 0) against scaled
        ' environment heat (row 1) for interpolation, and it is the scratch buffer when a
        ' connector's points are reversed. Each use ReDims it first, so nothing carries over from
        ' one use to the other.
        Dim PtLocTemp(,) As Single, j As Integer
        ' strTemp is only a progress label. It is overwritten at each checkpoint and shown by the
        ' error handler, so a message tells which stage failed; keep the labels current when
        ' stages are added or moved.
        strTemp = ""
        dummycontainer = False
        Dummy = 0
        TotalDummy = 0
        'dummy holds the value of the heat flow across the curent heat flow connection
        'TotalDummy holds the total heat into the current box
        If GroupLevel > 5 And GroupLevel <= 15 Then
            ' A level from 6 to 15 selects the name-search mode and is shifted down by 10. So 12
            ' becomes 2 and takes the group branch with level 2, while 15 becomes 5 and reaches
            ' the submodel branch with the flag still set.
            dummycontainer = True
            GroupLevel = CByte(GroupLevel - 10)
        End If
        ' The box cursor starts at the first box. In the group and submodel passes it only moves
        ' when a box is filled, so boxes are expected in the same order as the matching entries of
        ' the result lists.
        heatmatrixindex = 0
        strTemp = "Beginning Loop Through HMBoxes"
        ' With no boxes nothing at all happens: no heat flow matrix is built and no connector or
        ' tooltip changes.
        If HMBoxes.Count > 0 Then
            ' Levels below 5 read the group lists and build the matrix for the next level. Levels
            ' of 5 and higher read the submodel lists and build the matrix for level 255.
            If GroupLevel < 5 Then
                strTemp = "GroupLevel < 5, Beginning Loop: GHMObjectIndex = " & CStr(heatmatrixindex)
                If Not (dummycontainer) Then
                    ' Walks the group list in order and compares each group at the requested level
                    ' only with the box under the cursor. Example: groups P, Q and R at this level
                    ' and boxes titled P and R. P fills box 0; Q does not match box 1, so the
                    ' cursor stays; R then fills box 1. A box out of this order is never filled
                    ' and keeps the values of the previous call.
                    For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                        If CoverData.Temps.LocalGroupLevel(i) = GroupLevel Then
                            With HMBoxes.Item(heatmatrixindex)
                                strTemp = "In Loop: GHMObjectIndex = " & CStr(heatmatrixindex) _
                                & "  .TextTop = " & .TextTop
                                ' Box titles are compared with the uppercased group name, so
                                ' titles are expected in upper case. The comparison itself is
                                ' exact, so a title in mixed case never matches.
                                If .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                    ' The group index i is also used for the heat rows, so heat
                                    ' and temperature lists must share one group order. TextBot
                                    ' shows the applied heat times HeatMultiplier with one
                                    ' decimal, while HeatApplied keeps the raw value because the
                                    ' tooltip pass scales it later.
                                    .TextBot = "Q=" & Format(CoverData.Heats.LocalGroupData(i, TimestepIndex) * HeatMultiplier, "0.0")
                                    .HeatApplied = CoverData.Heats.LocalGroupData(i, TimestepIndex)
                                    ' Temperature is stored already converted: the raw value times
                                    ' TemperatureMultiplier plus TemperatureOffset. With a
                                    ' multiplier of 2 and an offset of 10, a raw 25 becomes 60.
                                    .Temperature = CoverData.Temps.LocalGroupData(i, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                    ' Environment values exist only when the environment-heat data
                                    ' has a first node; otherwise Environment is set to 0.
                                    ' NodeList must have at least one element for this test itself
                                    ' to run.
                                    If Not (IsNothing(CoverData.EnvHeats.NodeList(0))) Then
                                        ' Builds the interpolation table for this group, with one
                                        ' column per environment timestep. Row 0 holds the
                                        ' timestep value and row 1 the group's environment heat.
                                        ReDim PtLocTemp(1, CoverData.EnvHeats.NoTimesteps - 1)
                                        For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) Then
                                                PtLocTemp(0, j) = CoverData.EnvHeats.TimeSteps(j)
                                            Else
                                                ' A timestep label that is not numeric is stored as
                                                ' -99999, so every table column stays numeric. The
                                                ' same sentinel is tested against the temperature
                                                ' timestep just below.
                                                PtLocTemp(0, j) = -99999
                                            End If
                                            ' The environment heat is taken at the same group
                                            ' index i as the temperatures, so the environment
                                            ' lists are expected in the same group order. It is
                                            ' scaled by HeatMultiplier here, while the table is
                                            ' built.
                                            PtLocTemp(1, j) = CoverData.EnvHeats.LocalGroupData(i, j) * HeatMultiplier
                                        Next
                                        ' For a temperature timestep labelled SS or holding
                                        ' -99999, the first environment value is used instead of
                                        ' interpolating. With OrElse, the -99999 test only runs
                                        ' when the label is not SS.
                                        If CoverData.Temps.Timesteps(TimestepIndex) = "SS" OrElse CoverData.Temps.Timesteps(TimestepIndex) = -99999 Then
                                            .Environment = Format(PtLocTemp(1, 0), "0.0000")
                                        Else
                                            ' Otherwise the table is read at the current
                                            ' temperature timestep value. The environment data can
                                            ' therefore have its own timesteps and still give a
                                            ' value for this one; the result is formatted to four
                                            ' decimals.
                                            .Environment = Format(PiecewiseLinearInterpolation(PtLocTemp, CoverData.Temps.Timesteps(TimestepIndex)), "0.0000")
                                        End If
                                    Else
                                        .Environment = 0
                                    End If
                                    ' Every sum is zeroed before the connector pass adds into it;
                                    ' without this, sums from the previous call would carry over.
                                    ' HeatSummary slots 4 and 5 are not touched by this method.
                                    .HeatImbalance = 0
                                    .HeatSummary(0) = 0
                                    .HeatSummary(1) = 0
                                    .HeatSummary(2) = 0
                                    .HeatSummary(3) = 0
                                    .HeatSummary(6) = 0
                                    .HeatSummary(7) = 0
                                    .LinHeatInImbalance = 0
                                    .LinHeatOutImbalance = 0
                                    .RadHeatInImbalance = 0
                                    .RdkHeatOutImbalance = 0
                                    .RdkHeatInImbalance = 0
                                    .RadHeatOutImbalance = 0
                                    .SetMinHeightAndWidth()
                                    ' The cursor moves only after a match, so the next matching
                                    ' group is tried against the next box.
                                    heatmatrixindex += 1
                                    ' Min and max temperatures come from parameter entries named
                                    ' Min or Max followed by the group name, matched with exact
                                    ' case. If several entries match, the last one wins; if none
                                    ' match, Tmin and Tmax keep their earlier values.
                                    For j = 0 To CoverData.Temps.LocalParameterList.GetUpperBound(0)
                                        If CoverData.Temps.LocalParameterList(j) = "Min" & _
                                        CoverData.Temps.LocalGroupList(i) Then
                                            .Tmin = CoverData.Temps.LocalParameterData(j, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                        End If
                                    Next
                                    For j = 0 To CoverData.Temps.LocalParameterList.GetUpperBound(0)
                                        If CoverData.Temps.LocalParameterList(j) = "Max" & _
                                        CoverData.Temps.LocalGroupList(i) Then
                                            .Tmax = CoverData.Temps.LocalParameterData(j, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                        End If
                                    Next
                                End If
                            End With
                        End If
                    Next
                Else
                    ' In the name-search mode, each box is matched by title against every group at
                    ' this level or at level 0, so box order does not matter. The outer loop
                    ' variable serves as the box index.
                    For heatmatrixindex = 0 To HMBoxes.Count - 1
                        For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                            ' Groups at level 0 are accepted at every level in this mode, so they
                            ' can be filled together with the groups of the chosen level.
                            If CoverData.Temps.LocalGroupLevel(i) = GroupLevel Or CoverData.Temps.LocalGroupLevel(i) = 0 Then
                                With HMBoxes.Item(heatmatrixindex)
                                    strTemp = "In Loop: GHMObjectIndex = " & CStr(heatmatrixindex) _
                                    & "  .TextTop = " & .TextTop
                                    If .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                        .TextBot = "Q=" & Format(CoverData.Heats.LocalGroupData(i, TimestepIndex) * HeatMultiplier, "0.0")
                                        .HeatApplied = CoverData.Heats.LocalGroupData(i, TimestepIndex)
                                        .Temperature = CoverData.Temps.LocalGroupData(i, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                        If Not (IsNothing(CoverData.EnvHeats.NodeList(0))) Then
                                            ' From here the box is filled exactly as in the cursor
                                            ' pass above, including the environment table, the
                                            ' zeroed sums and the min/max lookup.
                                            ReDim PtLocTemp(1, CoverData.EnvHeats.NoTimesteps - 1)
                                            For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                                If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) Then
                                                    PtLocTemp(0, j) = CoverData.EnvHeats.TimeSteps(j)
                                                Else
                                                    PtLocTemp(0, j) = -99999
                                                End If
                                                PtLocTemp(1, j) = CoverData.EnvHeats.LocalGroupData(i, j) * HeatMultiplier
                                            Next
                                            If CoverData.Temps.Timesteps(TimestepIndex) = "SS" OrElse CoverData.Temps.Timesteps(TimestepIndex) = -99999 Then
                                                .Environment = Format(PtLocTemp(1, 0), "0.0000")
                                            Else
                                                .Environment = Format(PiecewiseLinearInterpolation(PtLocTemp, CoverData.Temps.Timesteps(TimestepIndex)), "0.0000")
                                            End If
                                        Else
                                            .Environment = 0
                                        End If
                                        .HeatImbalance = 0
                                        .HeatSummary(0) = 0
                                        .HeatSummary(1) = 0
                                        .HeatSummary(2) = 0
                                        .HeatSummary(3) = 0
                                        .HeatSummary(6) = 0
                                        .HeatSummary(7) = 0
                                        .LinHeatInImbalance = 0
                                        .LinHeatOutImbalance = 0
                                        .RadHeatInImbalance = 0
                                        .RdkHeatOutImbalance = 0
                                        .RdkHeatInImbalance = 0
                                        .RadHeatOutImbalance = 0
                                        .SetMinHeightAndWidth()
                                        For j = 0 To CoverData.Temps.LocalParameterList.GetUpperBound(0)
                                            If CoverData.Temps.LocalParameterList(j) = "Min" & _
                                            CoverData.Temps.LocalGroupList(i) Then
                                                .Tmin = CoverData.Temps.LocalParameterData(j, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                            End If
                                        Next
                                        For j = 0 To CoverData.Temps.LocalParameterList.GetUpperBound(0)
                                            If CoverData.Temps.LocalParameterList(j) = "Max" & _
                                            CoverData.Temps.LocalGroupList(i) Then
                                                .Tmax = CoverData.Temps.LocalParameterData(j, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                            End If
                                        Next
                                        ' Stops at the first matching group for this box, so a
                                        ' later group with the same uppercased name never
                                        ' overwrites the values just set.
                                        Exit For
                                    End If
                                End With
                            End If
                        Next
                    Next
                End If
                strTemp = "Making HeatFlowMatrix"
                ' The matrix is built only after all boxes are filled and before any connector is
                ' read. Its rows 0 and 1 hold box names that the connector loop matches and then
                ' uses to look up boxes by name.
                If GroupLevel < 5 And Not (dummycontainer) Then
                    ' When CoverData.QueryThreads is nonzero the method returns here. Boxes then
                    ' already hold new values with zeroed sums, but connectors and box tooltips
                    ' are not updated in this call, and HeatApplied stays unscaled.
                    If CoverData.QueryThreads <> 0 Then Exit Sub
                    ' For a group level the matrix is requested for the next level up, so a group
                    ' level of 2 passes 3.
                    CoverData.BHF.MakeHeatFlowMatrix(GroupLevel + 1, TimestepIndex)
                Else
                    If dummycontainer Then
                        If CoverData.QueryThreads <> 0 Then Exit Sub
                        ' The name-search mode uses the other builder and adds the 10 back
                        ' together with the 1. An input of 12, which became level 2, therefore
                        ' passes 13.
                        CoverData.BHF.MakeHeatFlowMatrixSuper(GroupLevel + 1 + 10, TimestepIndex)
                        ' Every connector is then set both Visible and TempVisible. In this mode
                        ' every matched connector takes the visible branch below, and none adds to
                        ' the not-shown sums.
                        For i = 0 To HMConnectors.Count - 1
                            HMConnectors.Item(i).Visible = True
                            HMConnectors.Item(i).TempVisible = True
                        Next
                    End If
                End If
                strTemp = "HeatFlowMatrix Made"
                strTemp = "Looping through Connectors"
                ' Each connector is matched to at most one matrix column by its two end names, in
                ' either order and ignoring case.
                For i = 0 To HMConnectors.Count - 1
                    strTemp = "Checking for Clone: Connector " & CStr(i) & " j = " & CStr(j) & " " & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                    CloneBoxStart = False
                    CloneBoxEnd = False
                    ' A start name with the CLONE-> prefix is stripped so that the bare box name
                    ' can match the matrix. The prefix is checked without regard to case and only
                    ' when text follows it, and the flag records that it must be added back at the
                    ' end of this iteration. Example: clone->Panel becomes Panel here and
                    ' CLONE->Panel afterwards.
                    If HMConnectors.Item(i).BoxStart.ToUpper.Length > 7 AndAlso HMConnectors.Item(i).BoxStart.ToUpper.Substring(0, 7) = "CLONE->" Then
                        CloneBoxStart = True
                        HMConnectors.Item(i).BoxStart = HMConnectors.Item(i).BoxStart.Substring(7)
                    End If
                    ' The end name is checked on its own, so the start, the end, both or neither
                    ' can carry the prefix.
                    If HMConnectors.Item(i).BoxEnd.ToUpper.Length > 7 AndAlso HMConnectors.Item(i).BoxEnd.ToUpper.Substring(0, 7) = "CLONE->" Then
                        CloneBoxEnd = True
                        HMConnectors.Item(i).BoxEnd = HMConnectors.Item(i).BoxEnd.Substring(7)
                    End If
                    ' Linear search over the matrix columns. The loop exits at the first match, so
                    ' afterwards j is either the matching column or one past the last column.
                    For j = 0 To CoverData.BHF.HeatFlowMatrix.GetUpperBound(1)
                        strTemp = "Checking if visible and current box"
                        ' Matches in either orientation, with both sides uppercased, so a
                        ' connector drawn against the current flow still finds its column.
                        If (HMConnectors.Item(i).BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper _
                        AndAlso HMConnectors.Item(i).BoxEnd.ToUpper = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper) _
                        OrElse (HMConnectors.Item(i).BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper _
                        AndAlso HMConnectors.Item(i).BoxEnd.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper) Then
                            'This gets done a lot never have to replace under normal conditions
                            'Suppose there are two sets of connectors because or dummy boxes
                            'Case 1 A----->B----->C
                            'Case 2 B----->C
                            'Heat flow matrix will only have A to B and B to C
                            'There could however be multiple connectors such as A to B and B to C
                            'note that if there are two connectors then one goes in and the other out
                            If HMConnectors.Item(i).Visible = True Then
                                ' A visible connector gets drawn values and a tooltip, and its
                                ' flows go into the box sums that the box tooltip labels In and
                                ' Out. An invisible one adds only to the separate not-shown sums.
                                With HMConnectors.Item(i)
                                    'Perform some operations that deal with total heat into boxes, but only for visible(*R)
                                    'And for Visible(*L)
                                    If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) + CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier > 0 Then
                                        ' The sign of the total decides the direction; the total
                                        ' is linear + (radiative + row 6) x SigmaMultiplier. With
                                        ' SigmaMultiplier 1, a linear 3, a radiative -1 and a row
                                        ' 6 of 0 give 2, so this branch runs and the connector is
                                        ' drawn from the row 1 box to the row 0 box. A total of
                                        ' exactly zero takes the other branch.
                                        strTemp = "Connector value > 0:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                        ' Already drawn from row 1 to row 0, so the ends stay as
                                        ' they are. The stored names are compared as they are with
                                        ' the uppercased matrix names.
                                        If .BoxStart = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper And .BoxEnd = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            strTemp = "Not Flipping Connector:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                        Else
                                            strTemp = "Flipping Connector:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                            ' Rewrites both ends with the uppercased matrix names,
                                            ' in the new direction.
                                            .BoxStart = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper
                                            .BoxEnd = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper
                                            ' A connector drawn from stored points has them
                                            ' reversed, so the path still starts at BoxStart. A
                                            ' connector with AutoDraw set keeps its points.
                                            If Not .AutoDraw Then
                                                'need to flip point locations
                                                ReDim PtLocTemp(1, .PointLocations.GetUpperBound(1))
                                                WriteIndex = 0
                                                ' Copies the points into the buffer back to front
                                                ' and then back in order, so three points P0, P1, P2
                                                ' become P2, P1, P0. The buffer is needed because a
                                                ' single in-place pass like this would overwrite
                                                ' points not yet read.
                                                For UBnd = .PointLocations.GetUpperBound(1) To 0 Step -1
                                                    PtLocTemp(0, WriteIndex) = .PointLocations(0, UBnd)
                                                    PtLocTemp(1, WriteIndex) = .PointLocations(1, UBnd)
                                                    WriteIndex += 1
                                                Next
                                                For UBnd = 0 To .PointLocations.GetUpperBound(1)
                                                    .PointLocations(0, UBnd) = PtLocTemp(0, UBnd)
                                                    .PointLocations(1, UBnd) = PtLocTemp(1, UBnd)
                                                Next
                                            End If
                                        End If
                                        ' In this branch the total and its parts are the matrix
                                        ' values as they are, so the stored total is positive.
                                        ' Rows 4, 5 and 7 fill the three conductances without any
                                        ' change of sign.
                                        .TextStr = (CSng(CoverData.BHF.HeatFlowMatrix(2, j)) + CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier).ToString
                                        .TotHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(2, j)) + CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                        .LinHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(2, j))
                                        .RadHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier
                                        .RdkHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                        .LinConductance = CSng(CoverData.BHF.HeatFlowMatrix(4, j))
                                        .RadConductance = CSng(CoverData.BHF.HeatFlowMatrix(5, j))
                                        .RdkConductance = CSng(CoverData.BHF.HeatFlowMatrix(7, j))
                                    Else
                                        ' A total of zero or less draws the connector from the row
                                        ' 0 box to the row 1 box, mirroring the branch above.
                                        strTemp = "Connector value < 0:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                        If .BoxStart = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper And .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper Then
                                            strTemp = "Not Flipping Connector:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                        Else
                                            strTemp = "Flipping Connector:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                            .BoxStart = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper
                                            .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper
                                            If Not .AutoDraw Then
                                                'need to flip point locations
                                                ReDim PtLocTemp(1, .PointLocations.GetUpperBound(1))
                                                WriteIndex = 0
                                                For UBnd = .PointLocations.GetUpperBound(1) To 0 Step -1
                                                    PtLocTemp(0, WriteIndex) = .PointLocations(0, UBnd)
                                                    PtLocTemp(1, WriteIndex) = .PointLocations(1, UBnd)
                                                    WriteIndex += 1
                                                Next
                                                For UBnd = 0 To .PointLocations.GetUpperBound(1)
                                                    .PointLocations(0, UBnd) = PtLocTemp(0, UBnd)
                                                    .PointLocations(1, UBnd) = PtLocTemp(1, UBnd)
                                                Next
                                            End If
                                        End If
                                        ' Both ends are set to the uppercased matrix names whether
                                        ' or not a flip happened. After this branch the ends are
                                        ' in upper case and in row 0 to row 1 order.
                                        .BoxStart = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper
                                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper
                                        ' The flows are negated so that the stored total is zero
                                        ' or positive along the drawn direction. With
                                        ' SigmaMultiplier 1, a linear -4, a radiative 1 and a row
                                        ' 6 of 0 give a total of 3, a linear of 4 and a radiative
                                        ' of -1.
                                        .TextStr = (-CSng(CoverData.BHF.HeatFlowMatrix(2, j)) - CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier).ToString
                                        .TotHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(2, j)) - CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                        .LinHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(2, j))
                                        .RadHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier
                                        .RdkHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                        .LinConductance = CSng(CoverData.BHF.HeatFlowMatrix(4, j))
                                        .RadConductance = CSng(CoverData.BHF.HeatFlowMatrix(5, j))
                                        .RdkConductance = CSng(CoverData.BHF.HeatFlowMatrix(7, j))
                                    End If
                                    ' Unit scaling is done once for both branches. TextStr is
                                    ' parsed back to a number, multiplied by HeatMultiplier and
                                    ' stored as text again. Conductances use their own
                                    ' multipliers, and the row 7 conductance uses
                                    ' RadCondMultiplier.
                                    .TextStr = CSng(.TextStr) * HeatMultiplier
                                    .TotHeatFlow = .TotHeatFlow * HeatMultiplier
                                    .LinHeatFlow = .LinHeatFlow * HeatMultiplier
                                    .RadHeatFlow = .RadHeatFlow * HeatMultiplier
                                    .RdkHeatFlow = .RdkHeatFlow * HeatMultiplier
                                    .LinConductance = .LinConductance * LinCondMultiplier
                                    .RadConductance = .RadConductance * RadCondMultiplier
                                    .RdkConductance = .RdkConductance * RadCondMultiplier
                                    strTemp = "Assigning Tag +L:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                    ' The tooltip starts with the matrix names and the two box
                                    ' temperatures in NumericFormat. Those temperatures were set
                                    ' in the box pass above, which is why boxes must be filled
                                    ' before connectors.
                                    .Tag = CoverData.BHF.HeatFlowMatrix(0, j) & " to " & CoverData.BHF.HeatFlowMatrix(1, j)
                                    .Tag = .Tag & vbNewLine & "(" & Format(HMBoxes.Item(CoverData.BHF.HeatFlowMatrix(0, j).ToUpper, False).Temperature, NumericFormat) & ")" _
                                        & " --- (" & Format(HMBoxes.Item(CoverData.BHF.HeatFlowMatrix(1, j).ToUpper, False).Temperature, NumericFormat) & ")"
                                    'the following two if statements are for no longer showing the heat balance of the
                                    'connectors but the heat gained or lost by the boxes due to the connectors.
                                    'It is convetional heat gain comparable to the heat summaries of the plots
                                    If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) > 0 Then
                                        ' The linear line shows the negated row 4 and row 2
                                        ' values, whichever way the connector is drawn.
                                        .Tag = .Tag & vbNewLine & "Linear Heat G/Q:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(4, j), "")) & " / " & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, j), ""))
                                        ' Each component is booked into box sums by its own sign,
                                        ' not by the drawn direction. A positive linear value adds
                                        ' to HeatSummary(0) of the row 0 box and to HeatSummary(1)
                                        ' of the row 1 box, and the two branches reach this by
                                        ' checking which end is row 0. Example: 5 between A (row
                                        ' 0) and B (row 1) gives A slot 0 +5 and B slot 1 +5.
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(0) += CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(1) += CoverData.BHF.HeatFlowMatrix(2, j)
                                        Else
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(1) += CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(0) += CoverData.BHF.HeatFlowMatrix(2, j)
                                        End If
                                    End If
                                    strTemp = "Assigning Tag -L:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                    ' A negative linear value books its magnitude the other way:
                                    ' into HeatSummary(0) of the row 1 box and HeatSummary(1) of
                                    ' the row 0 box. These slots therefore only grow by amounts of
                                    ' zero or more, and a value of exactly zero adds nothing and
                                    ' appends no tooltip line.
                                    If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) < 0 Then
                                        .Tag = .Tag & vbNewLine & "Linear Heat G/Q:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(4, j), "")) & " / " & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, j), ""))
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(1) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(0) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                        Else
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(0) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(1) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                        End If
                                    End If
                                    strTemp = "Assigning Tag +R:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                    ' Radiative flow uses slots 2 and 3 with the same sign rule,
                                    ' using the row 3 value times SigmaMultiplier. Its tooltip
                                    ' line shows the row 5 conductance unchanged and the heat
                                    ' negated. All sums are kept before HeatMultiplier, which the
                                    ' box tooltip applies.
                                    If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) > 0 Then
                                        .Tag = .Tag & vbNewLine & "Radiative Heat G/Q:" & (FormatPlus(CoverData.BHF.HeatFlowMatrix(5, j), "")) & " / " & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier, ""))
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(2) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(3) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(3) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(2) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        End If
                                    End If
                                    strTemp = "Assigning Tag -R:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                    ' For a negative radiative value, the magnitude goes to slot 3
                                    ' of the row 0 box and slot 2 of the row 1 box.
                                    If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) < 0 Then
                                        .Tag = .Tag & vbNewLine & "Radiative Heat G/Q:" & (FormatPlus(CoverData.BHF.HeatFlowMatrix(5, j), "")) & " / " & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier, ""))
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(3) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(2) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(2) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(3) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        End If
                                    End If
                                    strTemp = "Assigning Tag +Rk:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                    ' The row 6 component uses slots 6 and 7 in the same way. Its
                                    ' tooltip line shows the row 7 conductance.
                                    If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) > 0 Then
                                        .Tag = .Tag & vbNewLine & "Radk Heat G/Q:" & (FormatPlus(CoverData.BHF.HeatFlowMatrix(7, j), "")) & " / " & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier, ""))
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(6) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(7) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(7) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(6) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        End If
                                    End If
                                    strTemp = "Assigning Tag -Rk:" & HMConnectors.Item(i).BoxStart.ToUpper & "," & HMConnectors.Item(i).BoxEnd.ToUpper
                                    If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) < 0 Then
                                        .Tag = .Tag & vbNewLine & "Radk Heat G/Q:" & (FormatPlus(CoverData.BHF.HeatFlowMatrix(7, j), "")) & " / " & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier, ""))
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(7) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(6) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).HeatSummary(6) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).HeatSummary(7) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        End If
                                    End If
                                End With
                            Else
                                ' A connector that is not visible still matches its column, but
                                ' its flows go only into the not-shown sums of its two boxes, with
                                ' the same sign rule. The connector's own values, direction and
                                ' tooltip are left as they were.
                                If HMConnectors.Item(i).Visible = False Then
                                    'Perform some operations that deal with total heat into boxes, but only for INvisible(*R)
                                    'And for Visible(*L)
                                    With HMConnectors.Item(i)
                                        ' A positive linear value adds to LinHeatInImbalance of
                                        ' the row 0 box and LinHeatOutImbalance of the row 1 box.
                                        ' A negative value books its magnitude the other way
                                        ' round.
                                        If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) > 0 Then
                                            If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                                HMBoxes.Item(.BoxStart, False).LinHeatInImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                                HMBoxes.Item(.BoxEnd, False).LinHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                            Else
                                                HMBoxes.Item(.BoxStart, False).LinHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                                HMBoxes.Item(.BoxEnd, False).LinHeatInImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                            End If
                                        End If
                                        If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) < 0 Then
                                            If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                                HMBoxes.Item(.BoxStart, False).LinHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                                HMBoxes.Item(.BoxEnd, False).LinHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                            Else
                                                HMBoxes.Item(.BoxStart, False).LinHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                                HMBoxes.Item(.BoxEnd, False).LinHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                            End If
                                        End If
                                        ' Radiative and row 6 values are scaled by SigmaMultiplier
                                        ' before booking, as in the visible branch. They go into
                                        ' the Rad and Rdk not-shown sums by the same sign rule.
                                        If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) > 0 Then
                                            If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                                HMBoxes.Item(.BoxStart, False).RadHeatInImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RadHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            Else
                                                HMBoxes.Item(.BoxStart, False).RadHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RadHeatInImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            End If
                                        End If
                                        If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) < 0 Then
                                            If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                                HMBoxes.Item(.BoxStart, False).RadHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RadHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            Else
                                                HMBoxes.Item(.BoxStart, False).RadHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RadHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            End If
                                        End If
                                        If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) > 0 Then
                                            If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                                HMBoxes.Item(.BoxStart, False).RdkHeatInImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RdkHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            Else
                                                HMBoxes.Item(.BoxStart, False).RdkHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RdkHeatInImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            End If
                                        End If
                                        If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) < 0 Then
                                            If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                                HMBoxes.Item(.BoxStart, False).RdkHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RdkHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            Else
                                                HMBoxes.Item(.BoxStart, False).RdkHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                                HMBoxes.Item(.BoxEnd, False).RdkHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            End If
                                        End If
                                    End With
                                End If
                            End If
                            ' Stops at the first column that names both ends, so each connector
                            ' books at most one column even if the matrix lists the pair more than
                            ' once.
                            Exit For
                        End If
                    Next
                    ' No column named this connector's ends; this includes an empty matrix, where
                    ' the loop never runs and j ends at 0. Its values are set to zero so that no
                    ' flow from an earlier call stays on it, while its tooltip and direction are
                    ' left untouched.
                    If j = CoverData.BHF.HeatFlowMatrix.GetUpperBound(1) + 1 Then
                        With HMConnectors.Item(i)
                            .TextStr = CStr(0 * HeatMultiplier)
                            .TotHeatFlow = 0 * HeatMultiplier
                            .LinHeatFlow = 0 * HeatMultiplier
                            .RadHeatFlow = 0 * HeatMultiplier
                            .RdkHeatFlow = 0 * HeatMultiplier
                            .LinConductance = 0 * LinCondMultiplier
                            .RadConductance = 0 * RadCondMultiplier
                            .RdkConductance = 0 * RadCondMultiplier
                        End With
                    End If
                    strTemp = "Resetting Clones"
                    ' The prefix is added back after matching, so the stored name keeps its
                    ' marking for the next call. It is always added in upper case.
                    If CloneBoxStart = True Then HMConnectors.Item(i).BoxStart = "CLONE->" & HMConnectors.Item(i).BoxStart
                    If CloneBoxEnd = True Then HMConnectors.Item(i).BoxEnd = "CLONE->" & HMConnectors.Item(i).BoxEnd
                Next
            Else
                strTemp = "Resynchronize Submodels"
                ' The submodel pass follows the same cursor rule as the group pass, but only for
                ' submodels at level 1 and using the submodel lists.
                For i = 0 To CoverData.Temps.LocalSubmodelList.GetUpperBound(0)
                    If CoverData.Temps.LocalSubmodelLevel(i) = 1 Then
                        With HMBoxes.Item(heatmatrixindex)
                            If .TextTop = CoverData.Temps.LocalSubmodelList(i).ToUpper Then
                                ' Fills the submodel box from the submodel rows of the heat,
                                ' temperature and environment data, at the same index i.
                                .TextBot = "Q=" & Format(CoverData.Heats.LocalSubmodelData(i, TimestepIndex), "0.0")
                                .HeatApplied = CoverData.Heats.LocalSubmodelData(i, TimestepIndex)
                                .Temperature = CoverData.Temps.LocalSubmodelData(i, TimestepIndex)
                                If Not (IsNothing(CoverData.EnvHeats.NodeList(0))) Then
                                    ReDim PtLocTemp(1, CoverData.EnvHeats.NoTimesteps - 1)
                                    For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                        If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) Then
                                            PtLocTemp(0, j) = CoverData.EnvHeats.TimeSteps(j)
                                        Else
                                            PtLocTemp(0, j) = -99999
                                        End If
                                        ' Submodel environment heats use the submodel index and
                                        ' are scaled by HeatMultiplier, as for groups.
                                        PtLocTemp(1, j) = CoverData.EnvHeats.LocalSubmodelData(i, j) * HeatMultiplier
                                    Next
                                    If CoverData.Temps.Timesteps(TimestepIndex) = "SS" OrElse CoverData.Temps.Timesteps(TimestepIndex) = -99999 Then
                                        .Environment = Format(PtLocTemp(1, 0), "0.0000")
                                    Else
                                        .Environment = Format(PiecewiseLinearInterpolation(PtLocTemp, CoverData.Temps.Timesteps(TimestepIndex)), "0.0000")
                                    End If
                                Else
                                    .Environment = 0
                                End If
                                ' Sums are zeroed here for the same reason as in the group pass.
                                .HeatImbalance = 0
                                .HeatSummary(0) = 0
                                .HeatSummary(1) = 0
                                .HeatSummary(2) = 0
                                .HeatSummary(3) = 0
                                .HeatSummary(6) = 0
                                .HeatSummary(7) = 0
                                .LinHeatInImbalance = 0
                                .LinHeatOutImbalance = 0
                                .RadHeatInImbalance = 0
                                .RdkHeatOutImbalance = 0
                                .RdkHeatInImbalance = 0
                                .RadHeatOutImbalance = 0
                                .SetMinHeightAndWidth()
                                ' The cursor advances only after a match, as in the group pass.
                                heatmatrixindex += 1
                                ' Min and max come from submodel parameter entries named Min or
                                ' Max plus the submodel name, matched with exact case; the last
                                ' match wins.
                                For j = 0 To CoverData.Temps.LocalSubmodelParameterList.GetUpperBound(0)
                                    If CoverData.Temps.LocalSubmodelParameterList(j) = "Min" & _
                                    CoverData.Temps.LocalSubmodelList(i) Then
                                        .Tmin = CoverData.Temps.LocalSubmodelParameterData(j, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                    End If
                                Next
                                For j = 0 To CoverData.Temps.LocalSubmodelParameterList.GetUpperBound(0)
                                    If CoverData.Temps.LocalSubmodelParameterList(j) = "Max" & _
                                    CoverData.Temps.LocalSubmodelList(i) Then
                                        .Tmax = CoverData.Temps.LocalSubmodelParameterData(j, TimestepIndex) * TemperatureMultiplier + TemperatureOffset
                                    End If
                                Next

                            End If
                        End With
                    End If
                Next
                ' This branch has the same early return on QueryThreads. Otherwise the matrix is
                ' built for level 255 on every call that reaches it.
                If CoverData.QueryThreads <> 0 Then Exit Sub
                'will get this for free. Now make heat flow matrix
                CoverData.BHF.MakeHeatFlowMatrix(255, TimestepIndex)
                ' Unlike the group branch, ends are matched without removing a CLONE-> prefix,
                ' visibility is part of the match test, and the column loop does not stop at a
                ' match. Every column that names the pair is processed.
                For i = 0 To HMConnectors.Count - 1
                    'Now run through the connectors and put the correct data into it
                    For j = 0 To CoverData.BHF.HeatFlowMatrix.GetUpperBound(1)
                        'See not above
                        If HMConnectors.Item(i).Visible = True AndAlso ((HMConnectors.Item(i).BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper _
                        AndAlso HMConnectors.Item(i).BoxEnd.ToUpper = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper) OrElse _
                        (HMConnectors.Item(i).BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper AndAlso _
                        HMConnectors.Item(i).BoxEnd.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper)) Then
                            With HMConnectors.Item(i)
                                ' The direction rule is the same as in the group branch. The
                                ' different grouping of the CSng calls adds the same three terms.
                                If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) + CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier) > 0 Then
                                    'Heat Flow >0
                                    If .BoxStart = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper And .BoxEnd = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        'heat flow OK as is
                                    Else
                                        ' Same flip as in the group branch, including the reversal
                                        ' of stored points when AutoDraw is off.
                                        .BoxStart = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper
                                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper
                                        If Not .AutoDraw Then
                                            'need to flip point locations
                                            ReDim PtLocTemp(1, .PointLocations.GetUpperBound(1))
                                            WriteIndex = 0
                                            For UBnd = .PointLocations.GetUpperBound(1) To 0 Step -1
                                                PtLocTemp(0, WriteIndex) = .PointLocations(0, UBnd)
                                                PtLocTemp(1, WriteIndex) = .PointLocations(1, UBnd)
                                                WriteIndex += 1
                                            Next
                                            For UBnd = 0 To .PointLocations.GetUpperBound(1)
                                                .PointLocations(0, UBnd) = PtLocTemp(0, UBnd)
                                                .PointLocations(1, UBnd) = PtLocTemp(1, UBnd)
                                            Next
                                        End If
                                    End If
                                    .TextStr = (CSng(CoverData.BHF.HeatFlowMatrix(2, j)) + CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier).ToString
                                    .TotHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(2, j)) + CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                    .LinHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(2, j))
                                    .RadHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier
                                    .RdkHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                    .LinConductance = CSng(CoverData.BHF.HeatFlowMatrix(4, j))
                                    .RadConductance = CSng(CoverData.BHF.HeatFlowMatrix(5, j))
                                    .RdkConductance = CSng(CoverData.BHF.HeatFlowMatrix(7, j))
                                Else
                                    'Heat Flow < 0
                                    If .BoxStart = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper And .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper Then
                                        'heat flow OK as is
                                    Else
                                        'flip it
                                        .BoxStart = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper
                                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper
                                        If Not .AutoDraw Then
                                            'need to flip point locations
                                            ReDim PtLocTemp(1, .PointLocations.GetUpperBound(1))
                                            WriteIndex = 0
                                            For UBnd = .PointLocations.GetUpperBound(1) To 0 Step -1
                                                PtLocTemp(0, WriteIndex) = .PointLocations(0, UBnd)
                                                PtLocTemp(1, WriteIndex) = .PointLocations(1, UBnd)
                                                WriteIndex += 1
                                            Next
                                            For UBnd = 0 To .PointLocations.GetUpperBound(1)
                                                .PointLocations(0, UBnd) = PtLocTemp(0, UBnd)
                                                .PointLocations(1, UBnd) = PtLocTemp(1, UBnd)
                                            Next
                                        End If
                                    End If
                                    .TextStr = (-CSng(CoverData.BHF.HeatFlowMatrix(2, j)) - CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier).ToString
                                    .TotHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(2, j)) - CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                    .LinHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(2, j))
                                    .RadHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(3, j)) * SigmaMultiplier
                                    .RdkHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(6, j)) * SigmaMultiplier
                                    .LinConductance = CSng(CoverData.BHF.HeatFlowMatrix(4, j))
                                    .RadConductance = CSng(CoverData.BHF.HeatFlowMatrix(5, j))
                                    .RdkConductance = CSng(CoverData.BHF.HeatFlowMatrix(7, j))
                                End If
                                ' Scaling follows the group branch. The tooltip, though, lists
                                ' only the two names and the negated heat values, with no
                                ' temperatures or conductances.
                                .TextStr = CSng(.TextStr) * HeatMultiplier
                                .TotHeatFlow = .TotHeatFlow * HeatMultiplier
                                .LinHeatFlow = .LinHeatFlow * HeatMultiplier
                                .RadHeatFlow = .RadHeatFlow * HeatMultiplier
                                .RdkHeatFlow = .RdkHeatFlow * HeatMultiplier
                                .LinConductance = .LinConductance * LinCondMultiplier
                                .RadConductance = .RadConductance * RadCondMultiplier
                                .RdkConductance = .RdkConductance * RadCondMultiplier
                                .Tag = CoverData.BHF.HeatFlowMatrix(0, j) & " to " & CoverData.BHF.HeatFlowMatrix(1, j)
                                'not and worry that this is the same a submodel hmcollection
                                If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) > 0 Then
                                    ' Booking into HeatSummary uses the same sign rule as the
                                    ' group branch: a positive value counts as In for the row 0
                                    ' box and Out for the row 1 box.
                                    .Tag = .Tag & vbNewLine & "Linear Heat:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, j), ""))
                                    If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(0) += CoverData.BHF.HeatFlowMatrix(2, j)
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(1) += CoverData.BHF.HeatFlowMatrix(2, j)
                                    Else
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(1) += CoverData.BHF.HeatFlowMatrix(2, j)
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(0) += CoverData.BHF.HeatFlowMatrix(2, j)
                                    End If
                                End If
                                ' For a negative linear value, the magnitude goes to slot 0 of the
                                ' row 1 box and slot 1 of the row 0 box.
                                If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) < 0 Then
                                    .Tag = .Tag & vbNewLine & "Linear Heat:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, j), ""))
                                    If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(1) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(0) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                    Else
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(0) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(1) += -CoverData.BHF.HeatFlowMatrix(2, j)
                                    End If
                                End If
                                ' Radiative values scaled by SigmaMultiplier book into slots 2 and
                                ' 3, and row 6 values into slots 6 and 7, by the same rule.
                                If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) > 0 Then
                                    .Tag = .Tag & vbNewLine & "Radiative Heat:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier, ""))
                                    If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(2) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(3) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                    Else
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(3) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(2) += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                    End If
                                End If
                                If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) < 0 Then
                                    .Tag = .Tag & vbNewLine & "Radiative Heat:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier, ""))
                                    If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(3) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(2) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                    Else
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(2) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(3) += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                    End If
                                End If
                                If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) > 0 Then
                                    .Tag = .Tag & vbNewLine & "Radk Heat:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier, ""))
                                    If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(6) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(7) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                    Else
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(7) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(6) += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                    End If
                                End If
                                If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) < 0 Then
                                    .Tag = .Tag & vbNewLine & "Radk Heat:" & (FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier, ""))
                                    If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(7) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(6) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                    Else
                                        HMBoxes.Item(.BoxStart, False).HeatSummary(6) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        HMBoxes.Item(.BoxEnd, False).HeatSummary(7) += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                    End If
                                End If
                            End With
                        Else
                            ' A hidden connector that names the pair adds into the not-shown sums,
                            ' exactly as in the group branch.
                            If HMConnectors.Item(i).Visible = False AndAlso ((HMConnectors.Item(i).BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper _
                            AndAlso HMConnectors.Item(i).BoxEnd.ToUpper = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper) OrElse _
                            (HMConnectors.Item(i).BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(1, j).ToUpper AndAlso _
                            HMConnectors.Item(i).BoxEnd.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper)) Then
                                'Perform some operations that deal with total heat into boxes
                                With HMConnectors.Item(i)
                                    '*L
                                    If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) > 0 Then
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).LinHeatInImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).LinHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                        Else
                                            HMBoxes.Item(.BoxStart, False).LinHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).LinHeatInImbalance += CoverData.BHF.HeatFlowMatrix(2, j)
                                        End If
                                    End If
                                    If CSng(CoverData.BHF.HeatFlowMatrix(2, j)) < 0 Then
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).LinHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).LinHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                        Else
                                            HMBoxes.Item(.BoxStart, False).LinHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                            HMBoxes.Item(.BoxEnd, False).LinHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(2, j)
                                        End If
                                    End If

                                    '*R
                                    If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) > 0 Then
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).RadHeatInImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RadHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).RadHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RadHeatInImbalance += CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        End If
                                    End If
                                    If CSng(CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier) < 0 Then
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).RadHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RadHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).RadHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RadHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(3, j) * SigmaMultiplier
                                        End If
                                    End If
                                    '*Rk
                                    If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) > 0 Then
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).RdkHeatInImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RdkHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).RdkHeatOutImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RdkHeatInImbalance += CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        End If
                                    End If
                                    If CSng(CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier) < 0 Then
                                        If .BoxStart.ToUpper = CoverData.BHF.HeatFlowMatrix(0, j).ToUpper Then
                                            HMBoxes.Item(.BoxStart, False).RdkHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RdkHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        Else
                                            HMBoxes.Item(.BoxStart, False).RdkHeatInImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                            HMBoxes.Item(.BoxEnd, False).RdkHeatOutImbalance += -CoverData.BHF.HeatFlowMatrix(6, j) * SigmaMultiplier
                                        End If
                                    End If
                                End With
                            End If
                        End If
                    Next
                    If j = CoverData.BHF.HeatFlowMatrix.GetUpperBound(1) + 1 Then
                        With HMConnectors.Item(i)
                        End With
                    End If
                Next
            End If
            strTemp = "Assigning Tag to Boxes"
            ' The final pass over all boxes builds each box's imbalance and tooltip from the sums
            ' gathered above.
            For i = 0 To HMBoxes.Count - 1
                'Suitable for no dummy but need to add together all the no dummy boxes to get the different submodels
                With HMBoxes.Item(i)
                    ' The imbalance is the applied heat plus the three In sums minus the three Out
                    ' sums. Example: applied 10, linear in 4 and out 6, radiative in 1 and out 0,
                    ' row 6 in 0 and out 2 give 10 + 4 + 1 + 0 - 6 - 0 - 2 = 7. The not-shown sums
                    ' are not part of it.
                    .HeatImbalance = .HeatApplied + .HeatSummary(0) + .HeatSummary(2) + .HeatSummary(6) - .HeatSummary(1) - .HeatSummary(3) - .HeatSummary(7)
                    ' A box counts as having no temperatures when any of Tmin, Temperature or Tmax
                    ' is infinite or NaN. Such a box shows its temperatures as raw text instead of
                    ' formatted values.
                    Dim NoTempsExist As Boolean = False
                    'Check if One node is infinite
                    If Single.IsNegativeInfinity(.Tmin) Then NoTempsExist = True
                    If Single.IsPositiveInfinity(.Tmin) Then NoTempsExist = True
                    If Single.IsNaN(.Tmin) Then NoTempsExist = True
                    'Check if One node is infinite
                    If Single.IsNegativeInfinity(.Temperature) Then NoTempsExist = True
                    If Single.IsPositiveInfinity(.Temperature) Then NoTempsExist = True
                    If Single.IsNaN(.Temperature) Then NoTempsExist = True

                    If Single.IsNegativeInfinity(.Tmax) Then NoTempsExist = True
                    'Check if One node is infinite
                    If Single.IsPositiveInfinity(.Tmax) Then NoTempsExist = True
                    If Single.IsNaN(.Tmax) Then NoTempsExist = True

                    ' There are four tooltip layouts, full or compact as CompactToolTip says, each
                    ' with formatted or raw temperatures. Heat values are shown times
                    ' HeatMultiplier in DecimalFormat, and the Rad and Rdk not-shown sums are
                    ' added together for display.
                    If tarpPreference.CompactToolTip = False And Not NoTempsExist Then
                        .Tag = .Name _
                        & vbNewLine & "Min Temperature:" & FormatPlus(.Tmin * TemperatureMultiplier + TemperatureOffset, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Avg Temperature:" & FormatPlus(.Temperature * TemperatureMultiplier + TemperatureOffset, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Max Temperature:" & FormatPlus(.Tmax * TemperatureMultiplier + TemperatureOffset, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Heat Applied:" & FormatPlus(.HeatApplied * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Environment:" & FormatPlus(.Environment * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Lin Heat In: " & FormatPlus(.HeatSummary(0) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Lin Heat Out: " & FormatPlus(.HeatSummary(1) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Rad Heat In: " & FormatPlus(.HeatSummary(2) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Rad Heat Out: " & FormatPlus(.HeatSummary(3) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Radk Heat In: " & FormatPlus(.HeatSummary(6) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Radk Heat Out: " & FormatPlus(.HeatSummary(7) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Imbalance:" & FormatPlus(.HeatImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Lin Heat In (Not Shown):" & FormatPlus(.LinHeatInImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Lin Heat Out (Not Shown):" & FormatPlus(.LinHeatOutImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Rad+Rdk Heat In (Not Shown):" & FormatPlus((.RadHeatInImbalance + .RdkHeatInImbalance) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Rad+Rdk Heat Out (Not Shown):" & FormatPlus((.RadHeatOutImbalance + .RdkHeatOutImbalance) * HeatMultiplier, tarpPreference.DecimalFormat)

                    ElseIf Not NoTempsExist Then
                        'Change to compact tooltip
                        .Tag = .Name _
                        & vbNewLine & "Temps (Mn/Av/Mx):" & FormatPlus(.Tmin * TemperatureMultiplier + TemperatureOffset, tarpPreference.DecimalFormat) _
                        & " / " & FormatPlus(.Temperature * TemperatureMultiplier + TemperatureOffset, tarpPreference.DecimalFormat) _
                        & " / " & FormatPlus(.Tmax * TemperatureMultiplier + TemperatureOffset, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Heat Applied:" & FormatPlus(.HeatApplied * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Environment:" & FormatPlus(.Environment * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Lin Heat (In/Out): " & FormatPlus(.HeatSummary(0) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & " / " & FormatPlus(.HeatSummary(1) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Rad Heat (In/Out): " & FormatPlus(.HeatSummary(2) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & " / " & FormatPlus(.HeatSummary(3) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Radk Heat (In/Out): " & FormatPlus(.HeatSummary(6) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & " / " & FormatPlus(.HeatSummary(7) * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Imbalance:" & FormatPlus(.HeatImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Lin Heat Not Shown (In/Out):" & FormatPlus(.LinHeatInImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & " / " & FormatPlus(.LinHeatOutImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                        & vbNewLine & "Rad+Rdk Heat Not Shown (In/Out):" & FormatPlus((.RadHeatInImbalance + .RdkHeatInImbalance) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & " / " & FormatPlus((.RadHeatOutImbalance + .RdkHeatOutImbalance) * HeatMultiplier, tarpPreference.DecimalFormat)
                    Else
                        ' In the full layout for a box without valid temperatures, the three
                        ' temperatures are printed with ToString, so infinite or NaN values appear
                        ' as text while the heat lines keep their format.
                        If tarpPreference.CompactToolTip = False And NoTempsExist Then
                            .Tag = .Name _
                            & vbNewLine & "Min Temperature: (NoNodes) " & .Tmin.ToString _
                            & vbNewLine & "Avg Temperature: (No Nodes) " & .Temperature.ToString _
                            & vbNewLine & "Max Temperature: (No Nodes) " & .Tmax.ToString _
                            & vbNewLine & "Heat Applied:" & FormatPlus(.HeatApplied * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Environment:" & FormatPlus(.Environment * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Lin Heat In: " & FormatPlus(.HeatSummary(0) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Lin Heat Out: " & FormatPlus(.HeatSummary(1) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Rad Heat In: " & FormatPlus(.HeatSummary(2) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Rad Heat Out: " & FormatPlus(.HeatSummary(3) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Radk Heat In: " & FormatPlus(.HeatSummary(6) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Radk Heat Out: " & FormatPlus(.HeatSummary(7) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Imbalance:" & FormatPlus(.HeatImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Lin Heat In (Not Shown):" & FormatPlus(.LinHeatInImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Lin Heat Out (Not Shown):" & FormatPlus(.LinHeatOutImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Rad+Rdk Heat In (Not Shown):" & FormatPlus((.RadHeatInImbalance + .RdkHeatInImbalance) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Rad+Rdk Heat Out (Not Shown):" & FormatPlus((.RadHeatOutImbalance + .RdkHeatOutImbalance) * HeatMultiplier, tarpPreference.DecimalFormat)
                        ElseIf NoTempsExist Then
                            ' Compact layout for the same case, with the three temperatures on one
                            ' line.
                            .Tag = .Name _
                            & vbNewLine & "Temps (Mn/Av/Mx): (No Nodes) " & .Tmin.ToString _
                            & " / " & .Temperature.ToString _
                            & " / " & .Tmax.ToString _
                            & vbNewLine & "Heat Applied:" & FormatPlus(.HeatApplied * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Environment:" & FormatPlus(.Environment * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Lin Heat (In/Out): " & FormatPlus(.HeatSummary(0) * HeatMultiplier, tarpPreference.DecimalFormat) _
                                & " / " & FormatPlus(.HeatSummary(1) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Rad Heat (In/Out): " & FormatPlus(.HeatSummary(2) * HeatMultiplier, tarpPreference.DecimalFormat) _
                                & " / " & FormatPlus(.HeatSummary(3) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Radk Heat (In/Out): " & FormatPlus(.HeatSummary(6) * HeatMultiplier, tarpPreference.DecimalFormat) _
                                & " / " & FormatPlus(.HeatSummary(7) * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Imbalance:" & FormatPlus(.HeatImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Lin Heat Not Shown (In/Out):" & FormatPlus(.LinHeatInImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                                & " / " & FormatPlus(.LinHeatOutImbalance * HeatMultiplier, tarpPreference.DecimalFormat) _
                            & vbNewLine & "Rad+Rdk Heat Not Shown (In/Out):" & FormatPlus((.RadHeatInImbalance + .RdkHeatInImbalance) * HeatMultiplier, tarpPreference.DecimalFormat) _
                                & " / " & FormatPlus((.RadHeatOutImbalance + .RdkHeatOutImbalance) * HeatMultiplier, tarpPreference.DecimalFormat)
                        End If
                    End If
                    ' HeatApplied, Environment and HeatImbalance are scaled by HeatMultiplier only
                    ' after the tooltip is built from their unscaled values. Moving these lines
                    ' above the tooltip would scale the shown values twice.
                    .HeatApplied = .HeatApplied * HeatMultiplier
                    .Environment = .Environment * HeatMultiplier
                    .HeatImbalance = .HeatImbalance * HeatMultiplier
                    strTemp = "Assigned Tag to Box" & .Name
                End With
            Next
            If dummycontainer = True Then GroupLevel += 10
        End If
        ' Normal end of the method; without it, execution would run on into the error handler.
        Exit Sub
ErrHandler:
        ' Shows the error text and the last checkpoint label, then returns without rethrowing.
        MsgBox("Error in ResynchronizeHeatFlows:" & Err.Description & vbNewLine & "Last checkpoint Reached:" & strTemp)
        Exit Sub
    End Sub

End Class
End Namespace
