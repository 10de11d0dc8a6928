' Switches the heat-map layout between drawing each "_INS" box wrapped around its matching "_STR"
' box and drawing the two apart, depending on CombineStructureAndInsulationBoxes. Combining
' enlarges each paired insulation box and records heat flow from the connector joining the pair.
' Separating clears the flags and shrinks paired insulation boxes.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Math
Imports OpenTDv63

Namespace TARP
Partial Public Class GraphicalHMObjects
    Public Sub ToggleStructureInsulationCombination()
        If CombineStructureAndInsulationBoxes Then
            For cc = 0 To HMBoxes.Count - 1
                ' The pair is found by dropping the last four characters and adding "_STR", so
                ' "WALL_INS" pairs with "WALL_STR".
                If HMBoxes(cc).Name Like "*_INS" AndAlso Not IsNothing(HMBoxes(HMBoxes(cc).Name.Substring(0, HMBoxes(cc).Name.Length - 4) & "_STR", True)) Then
                    Dim aBox As HMBoxCollection.HMBox = HMBoxes(cc)
                    Dim aStrBox As HMBoxCollection.HMBox = HMBoxes(HMBoxes(cc).Name.Substring(0, HMBoxes(cc).Name.Length - 4) & "_STR", False)
                    aStrBox.HasInsulation = True
                    aBox.IsInsulation = True
                    ' The combined height of both text lines plus a 10% margin; heights 10 and 8
                    ' give 19.8, so the box shifts 9.9 left and up.
                    Dim txtHeight As Single = CSng((GraphicsObject.MeasureString(aStrBox.TextTop, aStrBox.TextFont).Height + GraphicsObject.MeasureString(aStrBox.TextBot, aStrBox.TextFont).Height) * 1.1)
                    aBox.Left = aStrBox.Left - txtHeight / 2
                    aBox.Top = aStrBox.Top - txtHeight / 2
                    aBox.Height = aStrBox.Height * 2
                    aBox.Width = aStrBox.Width + aStrBox.Height
                    ' Only the first connector joining the pair, in either direction, is used; its
                    ' RadHeatFlow goes onto the insulation box.
                    For cd = 0 To HMConnectors.Count - 1
                        If HMConnectors(cd).BoxStart = aBox.Name AndAlso HMConnectors(cd).BoxEnd = aStrBox.Name Then
                            HMBoxes(HMConnectors(cd).BoxStart, False).HeatThruInsulation = HMConnectors(cd).RadHeatFlow
                            Exit For
                        ElseIf HMConnectors(cd).BoxEnd = aBox.Name AndAlso HMConnectors(cd).BoxStart = aStrBox.Name Then
                            HMBoxes(HMConnectors(cd).BoxEnd, False).HeatThruInsulation = HMConnectors(cd).RadHeatFlow
                            Exit For
                        End If
                    Next
                End If
            Next
        Else
            For cc = 0 To HMBoxes.Count - 1
                HMBoxes(cc).IsInsulation = False
                HMBoxes(cc).HasInsulation = False
                If HMBoxes(cc).Name Like "*_INS" AndAlso Not IsNothing(HMBoxes(HMBoxes(cc).Name.Substring(0, HMBoxes(cc).Name.Length - 4) & "_STR", True)) Then
                    ' Resetting to 1 drops the enlarged combined size before SetMinHeightAndWidth
                    ' runs.
                    HMBoxes(cc).Height = 1
                    HMBoxes(cc).Width = 1
                    HMBoxes(cc).SetMinHeightAndWidth()
                End If
            Next
        End If
        For cc = 0 To HMConnectors.Count - 1
            ' ToUpper makes this suffix match ignore case.
            If HMConnectors(cc).BoxStart.ToUpper Like "*_INS" Then HMConnectors(cc).AutoDraw = True
            If HMConnectors(cc).BoxEnd.ToUpper Like "*_INS" Then HMConnectors(cc).AutoDraw = True
        Next

    End Sub

End Class
End Namespace
