Imports System.Drawing.Drawing2D
Namespace TARP


Partial Public Class GraphicalHMObjects


    ''' <summary>
    ''' Recolours and relabels every box and connector from current values, draws boxes and then
    ''' connectors, and adds the overlays. The overlays are the selection summary, the legend, the
    ''' timestep label, the tooltip corner marker and text, and the title. It reads and writes
    ''' shared state on the collections (colours, texts, IsSelected, Visible, Tag, insulation
    ''' geometry) before drawing, so the Draw calls see what this pass computed. TempString is
    ''' updated as each stage begins, so the error message names the box, connector or overlay being
    ''' handled when a failure occurred.
    ''' </summary>
    Public Sub DrawLayout(ByVal G As System.Drawing.Graphics)
        ' Any runtime error jumps to L3, which reports TempString and Err.Description and then
        ' leaves the sub, so every later stage of the drawing is skipped for that call.
        On Error GoTo L3

        Dim MaxTemp, MinTemp, MinTemp2, DTInterval As Single
        Dim l, m As Integer
        ' Rows 1 to 12 are indexed by the colour band m below; column 0 holds the background
        ' colour name and column 1 the matching text colour name.
        Dim CBacks(12, 1) As String
        Dim MaxX, MaxY As Single
        Dim XSizes As SizeF
        Dim MaxSize As New RectangleF
        Dim ToolTipText As String
        Dim SplitArray() As String
        Dim lin As Integer
        Dim Startingdate As Date

        Dim TempString As String = ""
        ' Start time for the checks that pause an attached debugger once more than 2 seconds have
        ' passed inside this call.
        Startingdate = Now

        ' The range is measured from the boxes only when the legend is shown and all three legend
        ' limits are zero; otherwise the fixed limits are used. When ShowLegend is False the three
        ' values stay at 0. Example: visible temperatures 50, 20, 10 and -999.9 give MaxTemp 50,
        ' MinTemp 10 and MinTemp2 20.
        If ShowLegend And LegendMax = 0 And LegendMin = 0 And LegendMin2 = 0 Then
            MaxTemp = -100000
            MinTemp = 100000
            MinTemp2 = 100000
            For l = 0 To HMBoxes.Count - 1
                If HMBoxes.Item(l).Visible Then
                    ' The Length > 6 test keeps Substring(0, 7) from failing on short names. Boxes
                    ' whose name begins with "CLONE->" do not affect the range.
                    If Not (HMBoxes.Item(l).Name.Length > 6 AndAlso HMBoxes.Item(l).Name.Substring(0, 7) = "CLONE->") Then    'Don't evaluate cloned boxes
                        If HMBoxes.Item(l).Temperature > MaxTemp Then MaxTemp = HMBoxes.Item(l).Temperature
                        ' A temperature within 0.1 of -999.9 never counts toward either minimum.
                        ' On a new lowest value the previous lowest moves down into MinTemp2, so
                        ' MinTemp2 always holds the second-lowest value seen.
                        If HMBoxes.Item(l).Temperature < MinTemp And Math.Abs(HMBoxes.Item(l).Temperature - (-999.9)) > 0.1 Then
                            MinTemp2 = MinTemp
                            MinTemp = HMBoxes.Item(l).Temperature
                        ElseIf HMBoxes.Item(l).Temperature < MinTemp2 And Math.Abs(HMBoxes.Item(l).Temperature - (-999.9)) > 0.1 Then
                            MinTemp2 = HMBoxes.Item(l).Temperature
                        End If
                    End If
                End If
            Next l
        Else
            If ShowLegend Then
                MaxTemp = LegendMax
                MinTemp = LegendMin
                MinTemp2 = LegendMin2
            End If
        End If
        ' The legend receives the measured or fixed range before any autoscale is applied.
        Legend.MaxTemp = MaxTemp
        Legend.MinTemp = MinTemp
        Legend.Min2Temp = MinTemp2

        If Legend.AutoScale Then
            Legend.ApplyAutoScale(MaxTemp, MinTemp, MinTemp2)
        End If

        ' The colour table and interval are set only when the legend is shown and the range spans
        ' more than 0.1.
        If ShowLegend And MaxTemp - MinTemp > 0.1 Then
            'CBacks contains the levels for the layers starting with the highest temperature interval
            CBacks(0, 0) = "White"    'Highest temperature interval
            CBacks(0, 1) = "Black"
            CBacks(1, 0) = "DarkRed"
            CBacks(1, 1) = "White"
            CBacks(2, 0) = "Red"
            CBacks(2, 1) = "White"
            CBacks(3, 0) = "Orange"
            CBacks(3, 1) = "Black"
            CBacks(4, 0) = "Yellow"
            CBacks(4, 1) = "Black"
            CBacks(5, 0) = "GreenYellow"
            CBacks(5, 1) = "Black"
            CBacks(6, 0) = "Green"
            CBacks(6, 1) = "White"
            CBacks(7, 0) = "Cyan"
            CBacks(7, 1) = "Black"
            CBacks(8, 0) = "Blue"
            CBacks(8, 1) = "White"
            CBacks(9, 0) = "BlueViolet"
            CBacks(9, 1) = "White"
            CBacks(10, 0) = "Violet"
            CBacks(10, 1) = "Black"
            CBacks(11, 0) = "Purple"
            CBacks(11, 1) = "White"
            CBacks(12, 0) = "Black"
            CBacks(12, 1) = "White"

            ' Each band is a tenth of the span from MaxTemp down to the second-lowest value, so a
            ' single low outlier does not stretch the scale. When the lowest value lies within one
            ' band of the second lowest, the full span is used instead. Example: 50, 20 and 10
            ' give DT = 3, and 20 - 10 = 10 is not below 3, so 3 stays. With a lowest value of 18
            ' instead, 2 < 3, so DT = (50 - 18) / 10 = 3.2.
            DTInterval = (MaxTemp - MinTemp2) / 10
            If MinTemp2 - MinTemp < DTInterval Then DTInterval = (MaxTemp - MinTemp) / 10

            If Debugger.IsAttached AndAlso DateDiff(DateInterval.Second, Startingdate, Now) > 2 Then
                Debugger.Break()
            End If
        End If
        ' DTInterval is still 0 when the legend branch was skipped or the span was zero. It falls
        ' back to 0.1, and MinTemp is placed 1 below MaxTemp.
        If DTInterval = 0 Then
            DTInterval = 0.1
            MinTemp = MaxTemp - 1
        End If
        ' Also catches tiny positive and any negative intervals, giving them the same fallback.
        If DTInterval < 0.0001 Then
            DTInterval = 0.1
            MinTemp = MaxTemp - 1
        End If

        ' A box named X_INS is paired only when a box X_STR exists. The 4 characters removed are
        ' "_INS".
        If CombineStructureAndInsulationBoxes Then
            For l = 0 To HMBoxes.Count - 1
                If HMBoxes.Item(l).Name Like "*_INS" AndAlso Not (IsNothing(HMBoxes.Item(HMBoxes.Item(l).Name.Substring(0, HMBoxes.Item(l).Name.Length - 4) & "_STR", True))) Then
                    Dim Bins As HMBoxCollection.HMBox = HMBoxes(l)
                    Dim BaseBox As HMBoxCollection.HMBox = HMBoxes.Item(HMBoxes.Item(l).Name.Substring(0, HMBoxes.Item(l).Name.Length - 4) & "_STR")
                    BaseBox.HasInsulation = True
                    Bins.IsInsulation = True

                    Dim SpaceUp As Single
                    ' The insulation box is grown around the structure box by 1.1 times the height
                    ' of the structure box's top and bottom text, measured with GraphicsObject
                    ' rather than G. Example: two text heights of 12 give SpaceUp 26.4. The
                    ' insulation box then starts 13.2 left of and above the structure box and is
                    ' 26.4 wider and taller.
                    SpaceUp = GraphicsObject.MeasureString(BaseBox.TextTop, BaseBox.TextFont).Height + GraphicsObject.MeasureString(BaseBox.TextBot, BaseBox.TextFont).Height
                    SpaceUp *= 1.1

                    Bins.Left = BaseBox.Left - SpaceUp / 2
                    Bins.Top = BaseBox.Top - SpaceUp / 2
                    Bins.Height = BaseBox.Height + SpaceUp
                    Bins.Width = BaseBox.Width + SpaceUp
                    ' Only the first connector joining the pair, in either direction, is used. Its
                    ' radiative flow is stored on the insulation box as HeatThruInsulation.
                    For m = 0 To HMConnectors.Count - 1
                        If HMConnectors.Item(m).BoxStart = Bins.Name AndAlso HMConnectors.Item(m).BoxEnd = BaseBox.Name Then
                            HMBoxes.Item(HMConnectors.Item(m).BoxStart).HeatThruInsulation = HMConnectors.Item(m).RadHeatFlow
                            Exit For
                        End If
                        If HMConnectors.Item(m).BoxEnd = Bins.Name AndAlso HMConnectors.Item(m).BoxStart = BaseBox.Name Then
                            HMBoxes.Item(HMConnectors.Item(m).BoxEnd).HeatThruInsulation = HMConnectors.Item(m).RadHeatFlow
                            Exit For
                        End If
                    Next m

                    ' Copies the insulation box's imbalances onto the structure box so the
                    ' structure box carries both sets.
                    BaseBox.InsLinHeatInImbalance = Bins.LinHeatInImbalance
                    BaseBox.InsLinHeatOutImbalance = Bins.LinHeatOutImbalance
                    BaseBox.InsRadHeatInImbalance = Bins.RadHeatInImbalance
                    BaseBox.InsRadHeatOutImbalance = Bins.RadHeatOutImbalance
                    BaseBox.InsRdkHeatInImbalance = Bins.RdkHeatInImbalance
                    BaseBox.InsRdkHeatOutImbalance = Bins.RdkHeatOutImbalance
                End If
            Next l
        Else
            ' With combining off, both flags are cleared on every box so that pairing from an
            ' earlier call does not persist.
            For l = 0 To HMBoxes.Count - 1
                HMBoxes.Item(l).IsInsulation = False
                HMBoxes.Item(l).HasInsulation = False
            Next
        End If
        For l = 0 To HMBoxes.Count - 1
            ' The first band's lower edge is one interval below MaxTemp.
            Dim Intervals As Single = MaxTemp - DTInterval
            TempString = HMBoxes(l).Name

            ' Default colours for each draw. When the legend is hidden or the range is flat, every
            ' box keeps white on red.
            HMBoxes(l).BackgroundColor = "White"
            HMBoxes(l).TextColor = "Red"

            If ShowLegend And MaxTemp - MinTemp > 0.1 Then
                'This determines background color from the temperature and the CBacks array
                m = 1
                Do
                    If HMBoxes.Item(l).Temperature <= MinTemp2 - DTInterval Then
                        HMBoxes.Item(l).BackgroundColor = "Black"
                        HMBoxes.Item(l).TextColor = "White"
                        Exit Do
                    End If
                    If HMBoxes.Item(l).Temperature >= Intervals Then
                        HMBoxes.Item(l).BackgroundColor = CBacks(m, 0)
                        HMBoxes.Item(l).TextColor = CBacks(m, 1)
                        Exit Do
                    End If
                    Intervals -= DTInterval
                    ' Stops the descent once the edge falls below -600, or for negative infinity
                    ' or NaN temperatures, and paints these black.
                    If Intervals < -600 Or Single.IsNegativeInfinity(HMBoxes.Item(l).Temperature) Or Single.IsNaN(HMBoxes.Item(l).Temperature) Then
                        HMBoxes.Item(l).BackgroundColor = "Black"
                        HMBoxes.Item(l).TextColor = "White"
                        Exit Do
                    End If
                    m += 1

                    If Debugger.IsAttached AndAlso DateDiff(DateInterval.Second, Startingdate, Now) > 2 Then
                        Debugger.Break()
                    End If
                Loop

                'The legend levels decide the final colors
                Dim LevelHigh, LevelLow As Single
                m = 1
                Do
                    LevelHigh = Legend.Levels(m - 1)
                    LevelLow = Legend.Levels(m)
                    If HMBoxes.Item(l).Temperature >= LevelLow And HMBoxes.Item(l).Temperature <= LevelHigh Then
                        HMBoxes.Item(l).BackgroundColor = CBacks(m, 0)
                        HMBoxes.Item(l).TextColor = CBacks(m, 1)
                        Exit Do
                    End If
                    m += 1
                Loop While m <= 12
                ' After a match, LevelHigh and LevelLow bound the temperature, so neither test
                ' fires. With no match they hold Levels(11) and Levels(12). If the levels descend,
                ' a value above the top band then shows white on red and one below the bottom
                ' shows white on blue.
                If HMBoxes.Item(l).Temperature > LevelHigh Then
                    HMBoxes.Item(l).BackgroundColor = "White"
                    HMBoxes.Item(l).TextColor = "Red"
                End If
                If HMBoxes.Item(l).Temperature < LevelLow Then
                    HMBoxes.Item(l).BackgroundColor = "White"
                    HMBoxes.Item(l).TextColor = "Blue"
                End If
                If IsNothing(HMBoxes.Item(l).BackgroundColor) Then
                    HMBoxes.Item(l).BackgroundColor = "Black"
                End If
                If IsNothing(HMBoxes.Item(l).TextColor) Then
                    HMBoxes.Item(l).TextColor = "White"
                End If
            End If
            ' Selection is recomputed on every draw. Only the box whose name equals
            ' SelectedObject, and only while SelectedType is "Box", is flagged.
            HMBoxes(l).IsSelected = False
            If HMBoxes(l).Name = SelectedObject And SelectedType = "Box" Then
                HMBoxes(l).IsSelected = True
            End If
            ' A zero global choice is stored back as 32. The global codes are the powers of two 1
            ' to 128; any other value leaves TextBot as it was.
            If ShowBoxValue = 0 Then ShowBoxValue = 32
            ' LocalBoxValue 0 means the box follows the global choice. Nonzero values 1 to 8 use
            ' their own order: local 1 matches global 32, local 2 matches global 1, and so on.
            If HMBoxes(l).LocalBoxValue = 0 Then
                Select Case ShowBoxValue
                    Case 1
                        HMBoxes(l).TextBot = "Q=" & Format(HMBoxes(l).HeatApplied, NumericFormat)
                        ' With this preference set, the shown heat is HeatApplied minus the box's
                        ' Environment value.
                        If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace Then
                            HMBoxes(l).TextBot = "Q=" & Format((HMBoxes(l).HeatApplied - HMBoxes(l).Environment), NumericFormat)
                        End If
                    Case 2
                        HMBoxes(l).TextBot = "D=" & Format(HMBoxes(l).HeatImbalance, NumericFormat)
                    Case 4
                        HMBoxes(l).TextBot = "T=" & Format(HMBoxes(l).Temperature, NumericFormat)
                    Case 8
                        HMBoxes(l).TextBot = "Mx=" & Format(HMBoxes(l).Tmax, NumericFormat)
                    Case 16
                        HMBoxes(l).TextBot = "Mn=" & Format(HMBoxes(l).Tmin, NumericFormat)
                    Case 32
                        ' Shows the temperature followed by the applied heat in parentheses, both
                        ' in NumericFormat.
                        HMBoxes(l).TextBot = Format(HMBoxes(l).Temperature, NumericFormat) & " (" & Format(HMBoxes(l).HeatApplied, NumericFormat) & ")"
                        If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace Then
                            HMBoxes(l).TextBot = Format(HMBoxes(l).Temperature, NumericFormat) & " (" & Format((HMBoxes(l).HeatApplied - HMBoxes(l).Environment), NumericFormat) & ")"
                        End If
                    Case 64
                        HMBoxes(l).TextBot = "E=" & Format(HMBoxes(l).Environment, NumericFormat)
                    Case 128 'Show nothing
                        HMBoxes(l).TextBot = ""
                End Select
            Else
                Select Case HMBoxes(l).LocalBoxValue
                    Case 1
                        HMBoxes(l).TextBot = Format(HMBoxes(l).Temperature, NumericFormat) & " (" & Format(HMBoxes(l).HeatApplied, NumericFormat) & ")"
                        If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace Then
                            HMBoxes(l).TextBot = Format(HMBoxes(l).Temperature, NumericFormat) & " (" & Format((HMBoxes(l).HeatApplied - HMBoxes(l).Environment), NumericFormat) & ")"
                        End If

                    Case 2
                        HMBoxes(l).TextBot = "Q=" & Format(HMBoxes(l).HeatApplied, NumericFormat)
                        If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace Then
                            HMBoxes(l).TextBot = "Q=" & Format((HMBoxes(l).HeatApplied - HMBoxes(l).Environment), NumericFormat)
                        End If
                    Case 3
                        HMBoxes(l).TextBot = "T=" & Format(HMBoxes(l).Temperature, NumericFormat)
                    Case 4
                        HMBoxes(l).TextBot = "Mx=" & Format(HMBoxes(l).Tmax, NumericFormat)
                    Case 5
                        HMBoxes(l).TextBot = "Mn=" & Format(HMBoxes(l).Tmin, NumericFormat)
                    Case 6
                        HMBoxes(l).TextBot = "D=" & Format(HMBoxes(l).HeatImbalance, NumericFormat)
                    Case 7
                        HMBoxes(l).TextBot = "E=" & Format(HMBoxes(l).Environment, NumericFormat)
                    Case 8 'Show nothing
                        HMBoxes(l).TextBot = ""
                End Select
            End If
            ' Same 2-second debugger pause, checked once per box.
            If Debugger.IsAttached AndAlso DateDiff(DateInterval.Second, Startingdate, Now) > 2 Then
                Debugger.Break()
            End If
        Next l
        For l = 0 To HMConnectors.Count - 1
            ' Names the connector by its end boxes for the error message.
            TempString = HMConnectors(l).BoxStart & "-" & HMConnectors(l).BoxEnd
            HMConnectors(l).IsSelected = False
            ' Connector selection is recomputed each draw, just as for boxes.
            If HMConnectors(l).Name = SelectedObject And SelectedType = "Connector" Then
                HMConnectors(l).IsSelected = True
            End If
            ' Hides a connector when either end box is hidden. This code never sets Visible back
            ' to True. The end boxes are looked up by name, so both names must exist in HMBoxes.
            If Not (HMBoxes.Item(HMConnectors(l).BoxStart).Visible And HMBoxes.Item(HMConnectors(l).BoxEnd).Visible) Then
                HMConnectors(l).Visible = False
                HMConnectors(l).TempVisible = False
            End If
            'Calculate HMConnectors(l).TextStr
            Select Case ShowConnectorValue

                Case 0 'Total Heat Flow
                    HMConnectors(l).TextStr = Format(HMConnectors(l).TotHeatFlow, NumericFormat)
                Case 1 'Linear Heat Flow
                    HMConnectors(l).TextStr = Format(HMConnectors(l).LinHeatFlow, NumericFormat)
                Case 2 'Radiative Heat Flow
                    HMConnectors(l).TextStr = Format(HMConnectors(l).RadHeatFlow, NumericFormat)
                Case 3 'Linear Conductance
                    HMConnectors(l).TextStr = Format(HMConnectors(l).LinConductance, NumericFormat)
                Case 4 'Radiative Conductance
                    HMConnectors(l).TextStr = Format(HMConnectors(l).RadConductance, NumericFormat)
                Case 5 'Radk Heat Flow
                    HMConnectors(l).TextStr = Format(HMConnectors(l).RdkHeatFlow, NumericFormat)
                Case 6 'RadkConductance
                    HMConnectors(l).TextStr = Format(HMConnectors(l).RdkConductance, NumericFormat)
                Case 7
                    HMConnectors(l).TextStr = "*" & Format(HMConnectors(l).TotHeatFlow, NumericFormat)
            End Select
            ' For a connector with SPACE at one end (compared in upper case), where the other box
            ' has a positive Environment, that Environment is subtracted from the shown flow. When
            ' RdkHeatFlow is zero this applies to codes 0 and 2, otherwise to codes 0 and 5.
            ' Example: a total of 12 with Environment 5 shows 7.
            If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace Then   'This removes the environmental part of the RADK heat from the Environment to Space connections
                If HMConnectors.Item(l).BoxStart.ToUpper = "SPACE" AndAlso HMBoxes.Item(HMConnectors.Item(l).BoxEnd).Environment > 0 AndAlso HMConnectors.Item(l).RdkHeatFlow = 0 Then
                    Select Case ShowConnectorValue
                        Case 0 'Total Heat Flow
                            HMConnectors(l).TextStr = Format((HMConnectors(l).TotHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxEnd).Environment, NumericFormat)
                        Case 2 'Radiative Heat Flow
                            HMConnectors(l).TextStr = Format((HMConnectors(l).RadHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxEnd).Environment, NumericFormat)
                    End Select
                End If
                If HMConnectors.Item(l).BoxEnd.ToUpper = "SPACE" AndAlso HMBoxes.Item(HMConnectors.Item(l).BoxStart).Environment > 0 AndAlso HMConnectors.Item(l).RdkHeatFlow = 0 Then
                    Select Case ShowConnectorValue
                        Case 0 'Total Heat Flow
                            HMConnectors(l).TextStr = Format((HMConnectors(l).TotHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxStart).Environment, NumericFormat)
                        Case 2 'Radiative Heat Flow
                            HMConnectors(l).TextStr = Format((HMConnectors(l).RadHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxStart).Environment, NumericFormat)
                    End Select
                End If
                If HMConnectors.Item(l).BoxStart.ToUpper = "SPACE" AndAlso HMBoxes.Item(HMConnectors.Item(l).BoxEnd).Environment > 0 Then
                    If Not HMConnectors.Item(l).RdkHeatFlow = 0 Then
                        Select Case ShowConnectorValue
                            Case 0 'Total Heat Flow
                                HMConnectors(l).TextStr = Format((HMConnectors(l).TotHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxEnd).Environment, NumericFormat)
                            Case 5 'Radk Heat Flow
                                HMConnectors(l).TextStr = Format((HMConnectors(l).RdkHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxEnd).Environment, NumericFormat)
                        End Select

                    End If
                End If
                If HMConnectors.Item(l).BoxEnd.ToUpper = "SPACE" AndAlso HMBoxes.Item(HMConnectors.Item(l).BoxStart).Environment > 0 Then
                    If Not HMConnectors.Item(l).RdkHeatFlow = 0 Then
                        Select Case ShowConnectorValue
                            Case 0 'Total Heat Flow
                                HMConnectors(l).TextStr = Format((HMConnectors(l).TotHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxStart).Environment, NumericFormat)
                            Case 5 'Radk Heat Flow
                                HMConnectors(l).TextStr = Format((HMConnectors(l).RdkHeatFlow) - HMBoxes.Item(HMConnectors.Item(l).BoxStart).Environment, NumericFormat)
                        End Select

                    End If
                End If
            End If
        Next l
        ' Boxes are drawn before connectors, so connectors paint over them. The box named exactly
        ' "SPACE" is skipped when DrawSpecialToSpace is set.
        For l = 0 To HMBoxes.Count - 1
            If DrawSpecialToSpace And HMBoxes.Item(l).Name = "SPACE" Then
                Continue For
            End If
            HMBoxes.Item(l).DrawBox(G, ShowResiduals)
        Next l
        For l = 0 To HMConnectors.Count - 1
            ' Each connector gets the box collection to place its ends, plus the same flags used
            ' above for the special SPACE and insulation handling.
            HMConnectors.Item(l).DrawConnector(G, HMBoxes, DrawCompoundConnectors, DrawSpecialToSpace, CombineStructureAndInsulationBoxes)
        Next l
        If SelectedType = "Connector" And SelectedObject <> "" And ShowSummary Then
            TempString = "SummaryBox"
            If Not IsNothing(HMConnectors(SelectedObject).Tag) Then
                SplitArray = Common.ParseString(HMConnectors(SelectedObject).Tag, vbCrLf, lin, True)
                'Gives Heat G/Q or Heat Flow depending on how it was originally earned
                If SplitArray(2) Like "Linear Heat G/Q:[-]*" Then
                    SplitArray(0) = SplitArray(0).Substring(SplitArray(0).IndexOf(" to ") + 4).Trim & " to " & SplitArray(0).Substring(0, SplitArray(0).IndexOf(" to ")).Trim
                    SplitArray(2) = "Linear Heat G/Q:" & SplitArray(2).Substring(17)
                    If lin > 3 AndAlso SplitArray(3) Like "Radiative Heat:[-]*" Then
                        SplitArray(3) = "Radiative Heat G/Q:" & SplitArray(3).Substring(16)
                    ElseIf lin > 3 AndAlso SplitArray(3) Like "Radiative Heat:*" Then
                        SplitArray(3) = "Radiative Heat G/Q:-" & SplitArray(3).Substring(15)
                    ElseIf lin > 3 AndAlso SplitArray(3) Like "Radk Heat:[-]*" Then
                        SplitArray(3) = "Radk Heat G/Q:" & SplitArray(3).Substring(11)
                    ElseIf lin > 3 AndAlso SplitArray(3) Like "Radk Heat:*" Then
                        SplitArray(3) = "Radk Heat G/Q:-" & SplitArray(3).Substring(10)
                    End If
                    If lin > 4 AndAlso SplitArray(4) Like "Radk Heat:[-]*" Then
                        SplitArray(4) = "Radk Heat G/Q:" & SplitArray(4).Substring(11)
                    ElseIf lin > 4 AndAlso SplitArray(4) Like "Radk Heat:*" Then
                        SplitArray(4) = "Radk Heat G/Q:-" & SplitArray(4).Substring(10)
                    End If
                ElseIf SplitArray(2) Like "Radiative Heat G/Q:[-]*" Then
                    SplitArray(0) = SplitArray(0).Substring(SplitArray(0).IndexOf(" to ") + 4).Trim & " to " & SplitArray(0).Substring(0, SplitArray(0).IndexOf(" to ")).Trim
                    ' "Radiative Heat G/Q:" is 19 characters, so Substring(20) drops the minus at
                    ' index 19.
                    SplitArray(2) = "Radiative Heat G/Q:" & SplitArray(2).Substring(20)
                    If lin > 3 AndAlso SplitArray(3) Like "Radk Heat:[-]*" Then
                        SplitArray(3) = "Radk Heat G/Q:" & SplitArray(3).Substring(11)
                    ElseIf lin > 3 AndAlso SplitArray(3) Like "Radk Heat:*" Then
                        SplitArray(3) = "Radk Heat G/Q:-" & SplitArray(3).Substring(10)
                    End If
                ElseIf SplitArray(2) Like "Radk Heat G/Q:[-]*" Then
                    SplitArray(0) = SplitArray(0).Substring(SplitArray(0).IndexOf(" to ") + 4).Trim & " to " & SplitArray(0).Substring(0, SplitArray(0).IndexOf(" to ")).Trim
                    ' "Radk Heat G/Q:" is 14 characters, so Substring(15) drops the minus.
                    SplitArray(2) = "Radk Heat G/Q:" & SplitArray(2).Substring(15)
                End If
                ' Tag is rebuilt only for 2 to 5 lines; with any other count the rewrites above
                ' are discarded.
                If lin = 2 Then HMConnectors(SelectedObject).Tag = SplitArray(0) & vbCrLf & SplitArray(1)
                If lin = 3 Then HMConnectors(SelectedObject).Tag = SplitArray(0) & vbCrLf & SplitArray(1) & vbCrLf & SplitArray(2)
                If lin = 4 Then HMConnectors(SelectedObject).Tag = SplitArray(0) & vbCrLf & SplitArray(1) & vbCrLf & SplitArray(2) & vbCrLf & SplitArray(3)
                If lin = 5 Then HMConnectors(SelectedObject).Tag = SplitArray(0) & vbCrLf & SplitArray(1) & vbCrLf & SplitArray(2) & vbCrLf & SplitArray(3) & vbCrLf & SplitArray(4)
            End If
            If ShowSummary Then
                Dim SumFont As New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                Dim SumBack As New SolidBrush(Color.PaleGoldenrod)
                ' The summary sits at the top right edge. Example: a visible width of 800 and text
                ' 150 wide place it at x = 649, y = 0.
                XSizes = G.MeasureString(HMConnectors.Item(SelectedObject).Tag, SumFont)
                MaxSize.Width = XSizes.Width
                MaxSize.Height = XSizes.Height
                G.FillRectangle(SumBack, G.VisibleClipBounds.Width - XSizes.Width - 1, 0, XSizes.Width, XSizes.Height)
                G.DrawRectangle(Pens.Black, G.VisibleClipBounds.Width - XSizes.Width - 1, 0, XSizes.Width, XSizes.Height)
                G.DrawString(HMConnectors.Item(SelectedObject).Tag, SumFont, Brushes.Black, G.VisibleClipBounds.Width - XSizes.Width - 1, 0)
                SumFont.Dispose()
                SumBack.Dispose()
            End If
        ElseIf SelectedType = "Box" And SelectedObject <> "" And ShowSummary Then
            Dim SumFont As New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
            Dim SumBack As New SolidBrush(Color.PaleGoldenrod)
            XSizes = G.MeasureString(HMBoxes.Item(SelectedObject).Tag, SumFont)
            MaxSize.Width = XSizes.Width
            MaxSize.Height = XSizes.Height
            G.FillRectangle(SumBack, G.VisibleClipBounds.Width - XSizes.Width - 1, 0, XSizes.Width, XSizes.Height)
            G.DrawRectangle(Pens.Black, G.VisibleClipBounds.Width - XSizes.Width - 1, 0, XSizes.Width, XSizes.Height)
            G.DrawString(HMBoxes.Item(SelectedObject).Tag, SumFont, Brushes.Black, G.VisibleClipBounds.Width - XSizes.Width - 1, 0)
            SumFont.Dispose()
            SumBack.Dispose()

        End If

        ' This black brush is shared by the timestep and title text and is disposed at the end.
        Dim br As New SolidBrush(Color.Black)
        Dim fb As Font = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
        Dim FontHeight As String = G.MeasureString("Text", fb).Height
        fb.Dispose()

        TempString = "Legend"

        ' The legend is drawn after boxes, connectors and summary, so it paints over them.
        Legend.DrawLegend(G, DrawCompoundConnectors)
        TempString = "Timestep"
        ' When the clip height equals 8388608 the visible clip bounds are used instead of
        ' ClipBounds. The timestep label goes at the left edge, 20 units above the bottom.
        If G.ClipBounds.Height = 8388608 Then
            MaxX = G.VisibleClipBounds.Left
            MaxY = G.VisibleClipBounds.Height - 20
        Else
            MaxX = G.ClipBounds.Left
            MaxY = G.ClipBounds.Height - 20
        End If

        XSizes = G.MeasureString("Timestep: " & CurTimeStep.Trim, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Regular))
        ' White background and a 2-wide black border sized to the measured text, then the text
        ' itself.
        G.FillRectangle(New SolidBrush(Color.White), New Rectangle(MaxX, MaxY, G.MeasureString("Timestep: " & CurTimeStep.Trim, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Regular)).Width, G.MeasureString("Timestep: " & CurTimeStep.Trim, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Regular)).Height))
        G.DrawRectangle(New Pen(Color.Black, 2), New Rectangle(MaxX, MaxY, G.MeasureString("Timestep: " & CurTimeStep.Trim, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Regular)).Width, G.MeasureString("Timestep: " & CurTimeStep.Trim, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Regular)).Height))
        G.DrawString("Timestep: " & CurTimeStep.Trim, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize, FontStyle.Regular), br, MaxX, MaxY)

        ' Searches for the box under the tooltip. A pointer within 10 units of a corner marks that
        ' corner with a 5 by 5 black square just outside it. Example: a box at Left 100, Top 50
        ' and a pointer at (105, 55) are about 7.07 apart, so the square is drawn at (95, 45).
        If coverGlobals.ToolTipObject.ToolTipType = "Box" Then
            For l = 0 To HMBoxes.Count - 1
                If HMBoxes.Item(l).Name = coverGlobals.ToolTipObject.ToolTipObject Then
                    Dim bx As HMBoxCollection.HMBox = HMBoxes.Item(coverGlobals.ToolTipObject.ToolTipObject)
                    If Math.Sqrt((coverGlobals.ToolTipObject.X - bx.Left) ^ 2 + (coverGlobals.ToolTipObject.Y - bx.Top) ^ 2) < 10 Then
                        G.FillRectangle(New SolidBrush(Color.Black), bx.Left - 5, bx.Top - 5, 5, 5)
                        Exit For
                    ElseIf Math.Sqrt((coverGlobals.ToolTipObject.X - (bx.Left + bx.Width)) ^ 2 + (coverGlobals.ToolTipObject.Y - bx.Top) ^ 2) < 10 Then
                        G.FillRectangle(New SolidBrush(Color.Black), bx.Left + bx.Width, bx.Top - 5, 5, 5)
                        Exit For
                    ElseIf Math.Sqrt((coverGlobals.ToolTipObject.X - bx.Left) ^ 2 + (coverGlobals.ToolTipObject.Y - (bx.Top + bx.Height)) ^ 2) < 10 Then
                        G.FillRectangle(New SolidBrush(Color.Black), bx.Left - 5, bx.Top + bx.Height, 5, 5)
                        Exit For
                    ElseIf Math.Sqrt((coverGlobals.ToolTipObject.X - (bx.Left + bx.Width)) ^ 2 + (coverGlobals.ToolTipObject.Y - (bx.Top + bx.Height)) ^ 2) < 10 Then
                        G.FillRectangle(New SolidBrush(Color.Black), bx.Left + bx.Width, bx.Top + bx.Height, 5, 5)
                        Exit For
                    End If
                    bx = Nothing
                    Exit For
                End If
            Next l
            ' The For loop leaves l equal to Count only when no box name matched; that tooltip
            ' object is then cleared, so no tooltip text is drawn for it.
            If l = HMBoxes.Count Then
                coverGlobals.ToolTipObject.ToolTipObject = ""    'Don't draw the ToolTip
            End If
        End If
        ' Tooltips appear only while the summary is shown and not locked. Hidden objects yield
        ' empty text, which skips drawing.
        If ShowSummary And Not LockSummary Then
            If coverGlobals.ToolTipObject.ToolTipObject <> "" Then
                If coverGlobals.ToolTipObject.ToolTipType = "Box" Then
                    ToolTipText = HMBoxes.Item(coverGlobals.ToolTipObject.ToolTipObject).Tag
                    If Not HMBoxes.Item(coverGlobals.ToolTipObject.ToolTipObject).Visible Then ToolTipText = ""
                ElseIf coverGlobals.ToolTipObject.ToolTipType = "Connector" Then
                    ToolTipText = HMConnectors.Item(coverGlobals.ToolTipObject.ToolTipObject).Tag
                    If Not HMConnectors.Item(coverGlobals.ToolTipObject.ToolTipObject).Visible Then ToolTipText = ""
                End If
                If ToolTipText <> "" Then   'Don't do this if the tooltip is empty
                    XSizes = G.MeasureString(ToolTipText, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize))
                    MaxSize.Width = XSizes.Width
                    MaxSize.Height = XSizes.Height
                    Dim Wshift As Single = 0
                    ' The tooltip sits 20 below the pointer by default. It shifts left by its
                    ' width if it would pass the right edge, and moves up by its height if it
                    ' would pass the bottom. Example: pointer Y 590, height 30 and bottom 600 draw
                    ' it at 560.
                    Dim Hshift As Single = 20
                    If coverGlobals.ToolTipObject.X + MaxSize.Width > G.VisibleClipBounds.Right Then Wshift = -MaxSize.Width
                    If coverGlobals.ToolTipObject.Y + MaxSize.Height > G.VisibleClipBounds.Bottom Then Hshift = -MaxSize.Height
                    G.FillRectangle(New SolidBrush(Color.PaleGoldenrod), coverGlobals.ToolTipObject.X + Wshift, coverGlobals.ToolTipObject.Y + Hshift, XSizes.Width, XSizes.Height)
                    G.DrawRectangle(New Pen(Color.Black), coverGlobals.ToolTipObject.X + Wshift, coverGlobals.ToolTipObject.Y + Hshift, XSizes.Width, XSizes.Height)
                    G.DrawString(ToolTipText, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize), New SolidBrush(Color.Black), coverGlobals.ToolTipObject.X + Wshift, coverGlobals.ToolTipObject.Y + Hshift)
                End If
            End If
        End If
        'Display the title
        If Not Title = "" Then
            TempString = "Title"
            ' The title uses the same bounds rule as the timestep label, placed at the left edge 2
            ' units from the top.
            If G.ClipBounds.Height = 8388608 Then
                MaxX = G.VisibleClipBounds.Left
                MaxY = 2
            Else
                MaxX = G.ClipBounds.Left
                MaxY = 2
            End If

            ' The title is bold, 2 points larger than the graphics font, with a 3-wide border.
            ' Being drawn last, it sits over everything else.
            XSizes = G.MeasureString(Title, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Bold))
            G.FillRectangle(New SolidBrush(Color.White), New Rectangle(MaxX, MaxY, G.MeasureString(Title, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Bold)).Width, G.MeasureString(Title, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Bold)).Height))
            G.DrawRectangle(New Pen(Color.Black, 3), New Rectangle(MaxX, MaxY, G.MeasureString(Title, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Bold)).Width, G.MeasureString(Title, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Bold)).Height))
            G.DrawString(Title, New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize + 2, FontStyle.Bold), br, MaxX, MaxY)

        End If

        br.Dispose()
        Exit Sub
' Shows which stage failed, from TempString, with the error text; the sub then ends.
L3:
        MsgBox("Error in DrawLayout for " & TempString & vbCrLf & Err.Description & "...Exiting")
    End Sub
End Class


End Namespace
