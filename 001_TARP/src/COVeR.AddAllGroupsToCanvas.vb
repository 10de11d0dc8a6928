' Builds the heat-map canvases for one COVeR form button. It reads the clicked control's text to
' decide which GraphicalHMObjects canvas to recreate. It fills that canvas with one box per
' matching thermal group plus a MISC box, then adds one connector per column of the heat-flow
' matrix that CoverData.BHF produces. Group levels 0 to 4 each yield one canvas, while the
' SuperGroup button rebuilds five super-group canvases and then shows or hides their boxes
' relative to SuperGroupExpandedGroup. Boxes must exist before connectors, because every connector
' looks up its two end boxes by name to read their temperatures and append text to their tags. The
' "All" variants then sync the temperature tree and the plot grid before PictureBox1 is redrawn.
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Core
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.IO.Compression


Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves every control listed here, and the action is chosen from sender.text
    ''' rather than from which control fired. Changing a control's caption therefore changes or
    ''' silently disables what it does. sender is an Object whose name and text are read late-bound,
    ''' so both must exist on every control wired to this handler.
    ''' </summary>
    Private Sub AddAllGroups_Click(sender As Object, e As EventArgs) Handles AddAllMajorGroups.Click, AddAllMinorGroups.Click, AddAllSubGroups.Click,
     AddAllSub2Groups.Click, AddAllSub3Groups.Click,
 AddAllMajorGroupsTB.Click, AddAllMinorGroupsTB.Click, AddAllSubGroupsTB.Click, AddAllSub2GroupsTB.Click, ClearCanvases.Click,
AddAllSub3GroupsTB.Click, MakeSuperGroupCanvases.Click
        'does just what the sub says - it adds all groups, submodels, etc. to the canvas

On Error GoTo L0

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        ' CoverGUILog works as a circular history of GUI actions. The index advances on each click
        ' and wraps to 1 once it passes the array's upper bound. With an upper bound of 100, entry
        ' 100 is followed by slot 1, so slot 0 is not reused after the first wrap.
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        ' The control's name is recorded, not its caption, so two controls with the same caption
        ' still leave distinct log entries.
        CoverGUILog(CoverGUIIndex) = "AddAllGroups_Click: " & sender.name

L0:     If Err.Number Then
            MsgBox("Error in AddAllGroups_Click Method:" & vbCrLf &
                    Err.Description)
            Exit Sub
        End If

        ' Canvases are built from CoverData's heat and temperature arrays. While calculation
        ' threads are still running, those arrays may be incomplete, so the click is refused with
        ' a message instead of drawing partial data.
        If CoverData.QueryThreads Then MsgBox("Calcualtions still in progress...please wait until heat flows are complted before executing this command") : Exit Sub

        Dim i As Integer
        Dim ii As Integer
        Dim x As Single = 0
        Dim y As Single = 0

        ' Byte.MaxValue (255) is the "no group level" state. It is only replaced when a caption
        ' below matches. At 255 no group boxes are built and the connector loop exits at once,
        ' which is what happens for "Clear All Canvases".
        Dim AddGroupsLevel As Byte = Byte.MaxValue

        ' Each level branch recreates its canvas, so old boxes and connectors are dropped and the
        ' collections start empty. The connector loop depends on this because it reads connectors
        ' back by position. CurSelectionType runs 2 to 6 for levels 0 to 4, and GroupLevel mirrors
        ' AddGroupsLevel.
        If sender.text = "Show Major Groups on Canvas" Or sender.text = "All Major Groups" Then
            AddGroupsLevel = 0
            MajorGHM = New GraphicalHMObjects
            CurrentGHM = MajorGHM
            CurSelectionType = 2
            MajorGHM.Title = "Major Groups"
            MajorGHM.GroupLevel = 0
            MajorGHM.CoverData = CoverData
            ' CreateGraphics returns a Graphics tied to PictureBox1's current handle. Each canvas
            ' gets its own instance.
            MajorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MajorGHM.ID = "Major"
        ElseIf sender.text = "Show Minor Groups on Canvas" Or sender.text = "All Minor Groups" Then
            AddGroupsLevel = 1
            MinorGHM = New GraphicalHMObjects
            CurrentGHM = MinorGHM
            CurSelectionType = 3
            MinorGHM.Title = "Minor Groups"
            MinorGHM.GroupLevel = 1
            MinorGHM.CoverData = CoverData
            MinorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MinorGHM.ID = "Minor"
        ElseIf sender.text = "Show Sub Groups on Canvas" Or sender.text = "All Sub Groups" Then
            AddGroupsLevel = 2
            SubGHM = New GraphicalHMObjects
            CurrentGHM = SubGHM
            CurSelectionType = 4
            SubGHM.Title = "Sub Groups"
            SubGHM.GroupLevel = 2
            SubGHM.CoverData = CoverData
            SubGHM.GraphicsObject = PictureBox1.CreateGraphics
            SubGHM.ID = "Sub"
        ElseIf sender.text = "Show Sub2 Groups on Canvas" Or sender.text = "All Sub2 Groups" Then
            AddGroupsLevel = 3
            Sub2GHM = New GraphicalHMObjects
            CurrentGHM = Sub2GHM
            CurSelectionType = 5
            Sub2GHM.Title = "Sub2 Groups"
            Sub2GHM.GroupLevel = 3
            Sub2GHM.CoverData = CoverData
            Sub2GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub2GHM.ID = "Sub2"
        ElseIf sender.text = "Show Sub3 Groups on Canvas" Or sender.text = "All Sub3 Groups" Then
            AddGroupsLevel = 4
            Sub3GHM = New GraphicalHMObjects
            CurrentGHM = Sub3GHM
            CurSelectionType = 6
            Sub3GHM.Title = "Sub3 Groups"
            Sub3GHM.GroupLevel = 4
            Sub3GHM.CoverData = CoverData
            Sub3GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub3GHM.ID = "Sub3"
        ElseIf sender.text = "Clear All Canvases" Then
            MajorGHM = New GraphicalHMObjects
            CurrentGHM = MajorGHM
            MajorGHM.Title = "Major Groups"
            MajorGHM.GroupLevel = 0
            MajorGHM.CoverData = CoverData
            MajorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MajorGHM.ID = "Major"

            MinorGHM = New GraphicalHMObjects
            MinorGHM.Title = "Minor Groups"
            MinorGHM.GroupLevel = 1
            MinorGHM.CoverData = CoverData
            MinorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MinorGHM.ID = "Minor"

            SubGHM = New GraphicalHMObjects
            SubGHM.Title = "Sub Groups"
            SubGHM.GroupLevel = 2
            SubGHM.CoverData = CoverData
            SubGHM.GraphicsObject = PictureBox1.CreateGraphics
            SubGHM.ID = "Sub"

            Sub2GHM = New GraphicalHMObjects
            Sub2GHM.Title = "Sub2 Groups"
            Sub2GHM.GroupLevel = 3
            Sub2GHM.CoverData = CoverData
            Sub2GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub2GHM.ID = "Sub2"

            Sub3GHM = New GraphicalHMObjects
            Sub3GHM.Title = "Sub3 Groups"
            Sub3GHM.GroupLevel = 4
            Sub3GHM.CoverData = CoverData
            Sub3GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub3GHM.ID = "Sub3"
        ElseIf sender.text = "Make SuperGroup Canvases" Then
            AddGroupsLevel = 10
            MajorSuperGHM = New GraphicalHMObjects
            CurrentGHM = MajorSuperGHM
            MajorSuperGHM.Title = "Major Super Groups"
            MajorSuperGHM.GroupLevel = 0
            MajorSuperGHM.CoverData = CoverData
            MajorSuperGHM.GraphicsObject = PictureBox1.CreateGraphics
            MajorSuperGHM.ID = "MajorSuper"

            MinorSuperGHM = New GraphicalHMObjects
            MinorSuperGHM.Title = "Minor Super Groups"
            MinorSuperGHM.GroupLevel = 1
            MinorSuperGHM.CoverData = CoverData
            MinorSuperGHM.GraphicsObject = PictureBox1.CreateGraphics
            MinorSuperGHM.ID = "MinorSuper"


            SubSuperGHM = New GraphicalHMObjects
            SubSuperGHM.Title = "Sub Super Groups"
            SubSuperGHM.GroupLevel = 2
            SubSuperGHM.CoverData = CoverData
            SubSuperGHM.GraphicsObject = PictureBox1.CreateGraphics
            SubSuperGHM.ID = "SubSuper"

            Sub2SuperGHM = New GraphicalHMObjects
            Sub2SuperGHM.Title = "Sub2 Super Groups"
            Sub2SuperGHM.GroupLevel = 3
            Sub2SuperGHM.CoverData = CoverData
            Sub2SuperGHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub2SuperGHM.ID = "Sub2Super"


            Sub3SuperGHM = New GraphicalHMObjects
            Sub3SuperGHM.Title = "Sub3 Super Groups"
            Sub3SuperGHM.GroupLevel = 4
            Sub3SuperGHM.CoverData = CoverData
            Sub3SuperGHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub3SuperGHM.ID = "Sub3Super"

        End If

        ' Only the current canvas gets a legend. For the clear and super branches, that is the
        ' major canvas created first.
        CurrentGHM.ShowLegend = True

        ' Box temperatures come from Temps and Heats, but connectors need BHF heat-flow data. A
        ' resynch is run first whenever that data has never been loaded.
        If IsNothing(CoverData.BHF.HeatFlowData) Then
            ResynchHeatFlows_Click(ResynchHeatFlows, New System.EventArgs)
        End If

        ' Dispatch on level: below 5 is an ordinary group level, 254 is the submodel layout, and
        ' below 15 (that is, 10) is the super layout. The value 255 matches none of these, so no
        ' boxes are added.
        If AddGroupsLevel < 5 Then

            ' LocalGroupList, LocalGroupLevel and the rows of LocalGroupData are parallel arrays
            ' indexed by i. A group appears on this canvas only when its level equals the
            ' requested one.
            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                If CoverData.Temps.LocalGroupLevel(i) = AddGroupsLevel Then
                    ' Boxes are keyed by the upper-cased group name. Connectors later find their
                    ' end boxes by upper-casing names from the heat-flow matrix, so both sides
                    ' must use the same casing.
                    CurrentGHM.HMBoxes.Add(CoverData.Temps.LocalGroupList(i).ToUpper)
                    With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)
                        .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper
                        ' Column 1 of the group data is used only when Heats has more than one
                        ' time step and the second time step string sorts after "SS" in string
                        ' comparison. Otherwise column 0 is used. For example, a single time step
                        ' (upper bound 0) always uses column 0.
                        If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                            ' TextBot shows the raw heat value, while the Tag lines below apply
                            ' the display multipliers. The two can differ when HeatMultiplier is
                            ' not 1.
                            .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 1), "0.0"))
                            .HeatApplied = CoverData.Heats.LocalGroupData(i, 1)
                            .Temperature = CoverData.Temps.LocalGroupData(i, 1)
                            .HeatImbalance = 0
                            .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                            .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                            ' The tag is a multi-line text built as: name, scaled Q, scaled T, a
                            ' literal marker line, and a dashed separator. For T: raw 20 with
                            ' TemperatureMultiplier 1.8 and TemperatureOffset 32 gives "T=68.0".
                            .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 1) * HeatMultiplier, "0.0")
                            .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                            ' The connector loop later appends one "name: flow" line per positive
                            ' linear link onto these box tags, below the marker and separator.
                            .Tag = .Tag & vbNewLine & "ReplaceThisText"
                            .Tag = .Tag & vbNewLine & "---------------"
                        Else
                            ' Same box set-up as above, but reading column 0 of the group heat and
                            ' temperature data.
                            .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 0), "0.0"))
                            .HeatApplied = CoverData.Heats.LocalGroupData(i, 0)
                            .Temperature = CoverData.Temps.LocalGroupData(i, 0)
                            .HeatImbalance = 0
                            .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                            .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                            .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 0) * HeatMultiplier, "0.0")
                            .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                            .Tag = .Tag & vbNewLine & "ReplaceThisText"
                            .Tag = .Tag & vbNewLine & "---------------"
                        End If
                        .Left = x
                        .Top = y
                        ' Size is reset to zero and then set by SetMinHeightAndWidth. The wrap
                        ' test below reads the resulting Width and Height, so sizing must come
                        ' before placement.
                        .Width = 0
                        .Height = 0
                        .SetMinHeightAndWidth()
                        ' Left-to-right flow layout with a 1.5x pitch. With PictureBox1 400 wide
                        ' and boxes 100 wide, box 1 sits at x=0 and x becomes 150. Box 2 sits at
                        ' 150 and x becomes 300. Box 3 would end at 450, past 400, so it moves to
                        ' x=0 on a new row 1.5 heights lower, and x becomes 150.
                        If (x + (.Width * 1.5)) > PictureBox1.Width Then
                            x = 0
                            y = y + (.Height * 1.5)
                            .Top = y
                            .Left = x
                            x = .Width * 1.5
                        Else
                            x = x + (.Width * 1.5)
                        End If
                    End With
                End If
            Next
        ElseIf AddGroupsLevel = 254 Then

            ' Submodel layout: one box per submodel whose level is 1, filled and placed exactly
            ' like the group boxes but from the submodel arrays.
            For i = 0 To CoverData.Temps.LocalSubmodelList.GetUpperBound(0)
                If CoverData.Temps.LocalSubmodelLevel(i) = 1 Then
                    CurrentGHM.HMBoxes.Add(CoverData.Temps.LocalSubmodelList(i).ToUpper)
                    With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)
                        .TextTop = CoverData.Temps.LocalSubmodelList(i).ToUpper
                        If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                            .TextBot = "Q=" & (Format(CoverData.Heats.LocalSubmodelData(i, 1), "0.0"))
                            .HeatApplied = CoverData.Heats.LocalSubmodelData(i, 1)
                            .Temperature = CoverData.Temps.LocalSubmodelData(i, 1)
                            .HeatImbalance = 0
                            .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                            .Tag = CoverData.Temps.LocalSubmodelList(i).ToUpper
                            .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalSubmodelData(i, 1) * HeatMultiplier, "0.0")
                            .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalSubmodelData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                            .Tag = .Tag & vbNewLine & "ReplaceThisText"
                            .Tag = .Tag & vbNewLine & "---------------"
                        Else
                            .TextBot = "Q=" & (Format(CoverData.Heats.LocalSubmodelData(i, 0), "0.0"))
                            .HeatApplied = CoverData.Heats.LocalSubmodelData(i, 0)
                            .Temperature = CoverData.Temps.LocalSubmodelData(i, 0)
                            .HeatImbalance = 0
                            .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                            .Tag = CoverData.Temps.LocalSubmodelList(i).ToUpper
                            .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalSubmodelData(i, 0) * HeatMultiplier, "0.0")
                            .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalSubmodelData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                            .Tag = .Tag & vbNewLine & "ReplaceThisText"
                            .Tag = .Tag & vbNewLine & "---------------"
                        End If
                        .Left = x
                        .Top = y
                        .Width = 0
                        .Height = 0
                        .SetMinHeightAndWidth()
                        If (x + (.Width * 1.5)) > PictureBox1.Width Then
                            x = 0
                            y = y + (.Height * 1.5)
                            .Top = y
                            .Left = x
                            x = .Width * 1.5
                        Else
                            x = x + (.Width * 1.5)
                        End If
                    End With
                End If
            Next

        ElseIf AddGroupsLevel < 15 Then

            ' Super layout: one pass per super canvas, with j running 0 to 4 for major through
            ' sub3. x and y restart at the top-left corner for each canvas.
            For j As Byte = 0 To 4
                x = 0
                y = 0
                Select Case j
                    Case 0
                        CurrentGHM = MajorSuperGHM

                        ' For each super-group name, the group list is searched case-insensitively
                        ' for a match. A box is added only when that group's level is j or 0, so
                        ' level-0 groups can appear on every super canvas.
                        For k As Integer = 0 To CoverData.BHF.MajorSuperGroupNames.GetUpperBound(0)

                            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                                If CoverData.BHF.MajorSuperGroupNames(k).ToUpper = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                    If CoverData.Temps.LocalGroupLevel(i) = j Or CoverData.Temps.LocalGroupLevel(i) = 0 Then
                                        CurrentGHM.HMBoxes.Add(CoverData.BHF.MajorSuperGroupNames(k).ToUpper)
                                        With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)

                                            ' The box key is the super name upper-cased and
                                            ' TextTop is the matched group name upper-cased.
                                            ' Because the match was case-insensitive, the two
                                            ' strings are equal.
                                            .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper
                                            If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 1), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 1)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 1)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 1) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            Else
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 0), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 0)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 0)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 0) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            End If
                                            .Left = x
                                            .Top = y
                                            .Width = 0
                                            .Height = 0
                                            .SetMinHeightAndWidth()
                                            If (x + (.Width * 1.5)) > PictureBox1.Width Then
                                                x = 0
                                                y = y + (.Height * 1.5)
                                                .Top = y
                                                .Left = x
                                                x = .Width * 1.5
                                            Else
                                                x = x + (.Width * 1.5)
                                            End If
                                        End With
                                        ' Stops at the first matching group, so each super name
                                        ' yields at most one box even if the group list repeats
                                        ' the name.
                                        Exit For

                                    End If
                                End If

                            Next
                        Next
                    Case 1

                        ' Minor super canvas: same matching and layout as case 0, but driven by
                        ' MinorSuperGroupNames.
                        CurrentGHM = MinorSuperGHM

                        For k As Integer = 0 To CoverData.BHF.MinorSuperGroupNames.GetUpperBound(0)

                            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                                If CoverData.BHF.MinorSuperGroupNames(k).ToUpper = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                    If CoverData.Temps.LocalGroupLevel(i) = j Or CoverData.Temps.LocalGroupLevel(i) = 0 Then
                                        CurrentGHM.HMBoxes.Add(CoverData.BHF.MinorSuperGroupNames(k).ToUpper)
                                        With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)

                                            .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper
                                            If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 1), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 1)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 1)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 1) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            Else
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 0), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 0)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 0)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 0) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            End If
                                            .Left = x
                                            .Top = y
                                            .Width = 0
                                            .Height = 0
                                            .SetMinHeightAndWidth()
                                            If (x + (.Width * 1.5)) > PictureBox1.Width Then
                                                x = 0
                                                y = y + (.Height * 1.5)
                                                .Top = y
                                                .Left = x
                                                x = .Width * 1.5
                                            Else
                                                x = x + (.Width * 1.5)
                                            End If
                                        End With
                                        Exit For

                                    End If
                                End If

                            Next
                        Next

                    Case 2

                        ' Sub super canvas, driven by SubSuperGroupNames.
                        CurrentGHM = SubSuperGHM

                        For k As Integer = 0 To CoverData.BHF.SubSuperGroupNames.GetUpperBound(0)

                            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                                If CoverData.BHF.SubSuperGroupNames(k).ToUpper = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                    If CoverData.Temps.LocalGroupLevel(i) = j Or CoverData.Temps.LocalGroupLevel(i) = 0 Then
                                        CurrentGHM.HMBoxes.Add(CoverData.BHF.SubSuperGroupNames(k).ToUpper)
                                        With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)

                                            .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper
                                            If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 1), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 1)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 1)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 1) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            Else
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 0), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 0)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 0)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 0) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            End If
                                            .Left = x
                                            .Top = y
                                            .Width = 0
                                            .Height = 0
                                            .SetMinHeightAndWidth()
                                            If (x + (.Width * 1.5)) > PictureBox1.Width Then
                                                x = 0
                                                y = y + (.Height * 1.5)
                                                .Top = y
                                                .Left = x
                                                x = .Width * 1.5
                                            Else
                                                x = x + (.Width * 1.5)
                                            End If
                                        End With
                                        Exit For

                                    End If
                                End If

                            Next
                        Next
                    Case 3

                        ' Sub2 super canvas, driven by Sub2SuperGroupNames.
                        CurrentGHM = Sub2SuperGHM

                        For k As Integer = 0 To CoverData.BHF.Sub2SuperGroupNames.GetUpperBound(0)

                            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                                If CoverData.BHF.Sub2SuperGroupNames(k).ToUpper = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                    If CoverData.Temps.LocalGroupLevel(i) = j Or CoverData.Temps.LocalGroupLevel(i) = 0 Then
                                        CurrentGHM.HMBoxes.Add(CoverData.BHF.Sub2SuperGroupNames(k).ToUpper)
                                        With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)

                                            .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper
                                            If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 1), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 1)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 1)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 1) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            Else
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 0), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 0)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 0)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 0) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            End If
                                            .Left = x
                                            .Top = y
                                            .Width = 0
                                            .Height = 0
                                            .SetMinHeightAndWidth()
                                            If (x + (.Width * 1.5)) > PictureBox1.Width Then
                                                x = 0
                                                y = y + (.Height * 1.5)
                                                .Top = y
                                                .Left = x
                                                x = .Width * 1.5
                                            Else
                                                x = x + (.Width * 1.5)
                                            End If
                                        End With
                                        Exit For

                                    End If
                                End If

                            Next
                        Next

                    Case 4

                        ' Sub3 super canvas, driven by Sub3SuperGroupNames.
                        CurrentGHM = Sub3SuperGHM

                        For k As Integer = 0 To CoverData.BHF.Sub3SuperGroupNames.GetUpperBound(0)

                            For i = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                                If CoverData.BHF.Sub3SuperGroupNames(k).ToUpper = CoverData.Temps.LocalGroupList(i).ToUpper Then
                                    If CoverData.Temps.LocalGroupLevel(i) = j Or CoverData.Temps.LocalGroupLevel(i) = 0 Then
                                        CurrentGHM.HMBoxes.Add(CoverData.BHF.Sub3SuperGroupNames(k).ToUpper)
                                        With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)

                                            .TextTop = CoverData.Temps.LocalGroupList(i).ToUpper
                                            If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) > "SS" Then
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 1), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 1)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 1)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 1) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 1) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            Else
                                                .TextBot = "Q=" & (Format(CoverData.Heats.LocalGroupData(i, 0), "0.0"))
                                                .HeatApplied = CoverData.Heats.LocalGroupData(i, 0)
                                                .Temperature = CoverData.Temps.LocalGroupData(i, 0)
                                                .HeatImbalance = 0
                                                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                                                .Tag = CoverData.Temps.LocalGroupList(i).ToUpper
                                                .Tag = .Tag & vbNewLine & "Q=" & Format(CoverData.Heats.LocalGroupData(i, 0) * HeatMultiplier, "0.0")
                                                .Tag = .Tag & vbNewLine & "T=" & Format(CoverData.Temps.LocalGroupData(i, 0) * TemperatureMultiplier + TemperatureOffset, "0.0")
                                                .Tag = .Tag & vbNewLine & "ReplaceThisText"
                                                .Tag = .Tag & vbNewLine & "---------------"
                                            End If
                                            .Left = x
                                            .Top = y
                                            .Width = 0
                                            .Height = 0
                                            .SetMinHeightAndWidth()
                                            If (x + (.Width * 1.5)) > PictureBox1.Width Then
                                                x = 0
                                                y = y + (.Height * 1.5)
                                                .Top = y
                                                .Left = x
                                                x = .Width * 1.5
                                            Else
                                                x = x + (.Width * 1.5)
                                            End If
                                        End With
                                        Exit For

                                    End If
                                End If

                            Next
                        Next

                End Select
            Next

        End If

        ' Every canvas except the super ones gets one MISC box, placed at the next free x,y
        ' without a wrap check. It is added after the group boxes, so it is last unless no group
        ' matched, in which case it is the first box.
        If AddGroupsLevel <> 10 Then

            'now add the MISC box

            CurrentGHM.HMBoxes.Add("MISC")
            With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)
                .TextTop = "MISC"
                .TextBot = "   "
                .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                ' MISC carries the fixed value -999.9 for heat and temperature instead of computed
                ' data. Its TextBot is blank spaces rather than a Q line.
                .HeatApplied = -999.9
                .Temperature = -999.9
                .HeatImbalance = 0
                .Left = x
                .Top = y
                .Width = 0
                .Height = 0
                .SetMinHeightAndWidth()
            End With
        Else
            ' In super mode, each of the five super canvases gets its own MISC box. Cases 1 to 5
            ' here map to major through sub3.
            For j As Byte = 1 To 5

                Select Case j
                    Case 1
                        CurrentGHM = MajorSuperGHM
                    Case 2
                        CurrentGHM = MinorSuperGHM
                    Case 3
                        CurrentGHM = SubSuperGHM
                    Case 4
                        CurrentGHM = Sub2SuperGHM
                    Case 5
                        CurrentGHM = Sub3SuperGHM
                End Select

                'now add the MISC box

                CurrentGHM.HMBoxes.Add("MISC")
                With CurrentGHM.HMBoxes.Item(CurrentGHM.HMBoxes.Count - 1)
                    .TextTop = "MISC"
                    .TextBot = "   "
                    .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                    .HeatApplied = -999.9
                    .Temperature = -999.9
                    .HeatImbalance = 0
                    ' x and y are not reset in this loop. All five MISC boxes are placed at the
                    ' position the last super layout pass (sub3) left.
                    .Left = x
                    .Top = y
                    .Width = 0
                    .Height = 0
                    .SetMinHeightAndWidth()
                End With
            Next

            ' Visibility rule for a super group relative to the expanded group E. Its own parent
            ' is E: shown. It is E itself: hidden. It has a different parent: hidden. It has no
            ' parent: shown. With E="A", child "A1" is shown, "A" is hidden, "B1" under "B" is
            ' hidden, and parentless "C" is shown. Major super boxes are not filtered.
            If Not IsNothing(MinorSuperGHM) AndAlso MinorSuperGHM.HMBoxes.Count > 0 Then
                For k As Integer = 0 To CoverData.BHF.MinorSuperGroupNames.GetUpperBound(0)
                    If Not IsNothing(CoverData.BHF.MinorSuperGroupParentNames(k)) AndAlso CoverData.BHF.MinorSuperGroupParentNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                        MinorSuperGHM.HMBoxes(CoverData.BHF.MinorSuperGroupNames(k).ToUpper, False).Visible = True
                    Else
                        If CoverData.BHF.MinorSuperGroupNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                            MinorSuperGHM.HMBoxes(CoverData.BHF.MinorSuperGroupNames(k).ToUpper, False).Visible = False
                        ElseIf Not IsNothing(CoverData.BHF.MinorSuperGroupParentNames(k)) AndAlso CoverData.BHF.MinorSuperGroupParentNames(k).ToUpper <> SuperGroupExpandedGroup.ToUpper Then
                            MinorSuperGHM.HMBoxes(CoverData.BHF.MinorSuperGroupNames(k).ToUpper, False).Visible = False
                        Else
                            MinorSuperGHM.HMBoxes(CoverData.BHF.MinorSuperGroupNames(k).ToUpper, False).Visible = True
                        End If
                    End If
                Next
            End If

            ' The same expand/collapse rule, applied to the sub super canvas.
            If Not IsNothing(SubSuperGHM) AndAlso SubSuperGHM.HMBoxes.Count > 0 Then
                For k As Integer = 0 To CoverData.BHF.SubSuperGroupNames.GetUpperBound(0)
                    If Not IsNothing(CoverData.BHF.SubSuperGroupParentNames(k)) AndAlso CoverData.BHF.SubSuperGroupParentNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                        SubSuperGHM.HMBoxes(CoverData.BHF.SubSuperGroupNames(k).ToUpper, False).Visible = True
                    Else
                        If CoverData.BHF.SubSuperGroupNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                            SubSuperGHM.HMBoxes(CoverData.BHF.SubSuperGroupNames(k).ToUpper, False).Visible = False
                        ElseIf Not IsNothing(CoverData.BHF.SubSuperGroupParentNames(k)) AndAlso CoverData.BHF.SubSuperGroupParentNames(k).ToUpper <> SuperGroupExpandedGroup.ToUpper Then
                            SubSuperGHM.HMBoxes(CoverData.BHF.SubSuperGroupNames(k).ToUpper, False).Visible = False
                        Else
                            SubSuperGHM.HMBoxes(CoverData.BHF.SubSuperGroupNames(k).ToUpper, False).Visible = True
                        End If
                    End If
                Next
            End If

            ' The same expand/collapse rule, applied to the sub2 super canvas.
            If Not IsNothing(Sub2SuperGHM) AndAlso Sub2SuperGHM.HMBoxes.Count > 0 Then
                For k As Integer = 0 To CoverData.BHF.Sub2SuperGroupNames.GetUpperBound(0)
                    If Not IsNothing(CoverData.BHF.Sub2SuperGroupParentNames(k)) AndAlso CoverData.BHF.Sub2SuperGroupParentNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                        Sub2SuperGHM.HMBoxes(CoverData.BHF.Sub2SuperGroupNames(k).ToUpper, False).Visible = True
                    Else
                        If CoverData.BHF.Sub2SuperGroupNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                            Sub2SuperGHM.HMBoxes(CoverData.BHF.Sub2SuperGroupNames(k).ToUpper, False).Visible = False
                        ElseIf Not IsNothing(CoverData.BHF.Sub2SuperGroupParentNames(k)) AndAlso CoverData.BHF.Sub2SuperGroupParentNames(k).ToUpper <> SuperGroupExpandedGroup.ToUpper Then
                            Sub2SuperGHM.HMBoxes(CoverData.BHF.Sub2SuperGroupNames(k).ToUpper, False).Visible = False
                        Else
                            Sub2SuperGHM.HMBoxes(CoverData.BHF.Sub2SuperGroupNames(k).ToUpper, False).Visible = True
                        End If
                    End If
                Next
            End If

            ' The same expand/collapse rule, applied to the sub3 super canvas.
            If Not IsNothing(Sub3SuperGHM) AndAlso Sub3SuperGHM.HMBoxes.Count > 0 Then
                For k As Integer = 0 To CoverData.BHF.Sub3SuperGroupNames.GetUpperBound(0)
                    If Not IsNothing(CoverData.BHF.Sub3SuperGroupParentNames(k)) AndAlso CoverData.BHF.Sub3SuperGroupParentNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                        Sub3SuperGHM.HMBoxes(CoverData.BHF.Sub3SuperGroupNames(k).ToUpper, False).Visible = True
                    Else
                        If CoverData.BHF.Sub3SuperGroupNames(k).ToUpper = SuperGroupExpandedGroup.ToUpper Then
                            Sub3SuperGHM.HMBoxes(CoverData.BHF.Sub3SuperGroupNames(k).ToUpper, False).Visible = False
                        ElseIf Not IsNothing(CoverData.BHF.Sub3SuperGroupParentNames(k)) AndAlso CoverData.BHF.Sub3SuperGroupParentNames(k).ToUpper <> SuperGroupExpandedGroup.ToUpper Then
                            Sub3SuperGHM.HMBoxes(CoverData.BHF.Sub3SuperGroupNames(k).ToUpper, False).Visible = False
                        Else
                            Sub3SuperGHM.HMBoxes(CoverData.BHF.Sub3SuperGroupNames(k).ToUpper, False).Visible = True
                        End If
                    End If
                Next
            End If
        End If

        ' The thread check is repeated because the resynch above may have started calculations. If
        ' so, the boxes stay on the canvas but no connectors are built.
        If CoverData.QueryThreads Then Exit Sub

        ' Level-matrix argument is AddGroupsLevel + 1, so major groups request 1 and sub3 groups
        ' request 5. The second argument is 1 only when a second time step exists and equals the
        ' string "-99999", otherwise 0. The submodel layout requests 255 the same way.
        If CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) = "-99999" And AddGroupsLevel < 5 Then
            CoverData.BHF.MakeHeatFlowMatrix(AddGroupsLevel + 1, 1)
        ElseIf AddGroupsLevel < 5 Then
            CoverData.BHF.MakeHeatFlowMatrix(AddGroupsLevel + 1, 0)
        ElseIf CoverData.Heats.TimeSteps.GetUpperBound(0) > 0 AndAlso CoverData.Heats.TimeSteps(1) = "-99999" And AddGroupsLevel = 254 Then
            CoverData.BHF.MakeHeatFlowMatrix(AddGroupsLevel + 1, 1)
        ElseIf AddGroupsLevel = 254 Then
            CoverData.BHF.MakeHeatFlowMatrix(AddGroupsLevel + 1, 0)
        End If

        Dim XOffsets(CurrentGHM.HMBoxes.Count - 1) As Single

        ' One pass per super canvas in super mode, or a single pass for ordinary levels, which
        ' leave through the exit at the bottom. Level 255 leaves immediately, so the clear action
        ' builds no connectors.
        For ii = 1 To 5
            If AddGroupsLevel = Byte.MaxValue Then Exit For
            If AddGroupsLevel = 10 Then
                ' Super matrices are requested with 11 to 15, one per pass, and the current canvas
                ' is switched to match. This happens before any connector is added for that pass.
                CoverData.BHF.MakeHeatFlowMatrixSuper(AddGroupsLevel + ii, 0)
                Select Case ii
                    Case 1
                        CurrentGHM = MajorSuperGHM
                    Case 2
                        CurrentGHM = MinorSuperGHM
                    Case 3
                        CurrentGHM = SubSuperGHM
                    Case 4
                        CurrentGHM = Sub2SuperGHM
                    Case 5
                        CurrentGHM = Sub3SuperGHM
                End Select
            End If
            ' Each column i of HeatFlowMatrix is one link. Rows 0 and 1 are the two end names,
            ' rows 2, 3 and 6 the linear, radiative and radk flows, and rows 4, 5 and 7 their
            ' conductances. Radiative and radk flows are scaled by SigmaMultiplier.
            For i = 0 To CoverData.BHF.HeatFlowMatrix.GetUpperBound(1)

                ' Connector key is "A-B" using the names exactly as stored in the matrix. Box keys
                ' are the upper-cased names.
                CurrentGHM.HMConnectors.Add(CoverData.BHF.HeatFlowMatrix(0, i) & "-" & CoverData.BHF.HeatFlowMatrix(1, i))
                ' The connector is read back by position i. This works because each canvas was
                ' freshly created above with an empty connector collection, so the i-th add lands
                ' at index i.
                With CurrentGHM.HMConnectors.Item(i)
                    .AutoDraw = True
                    ' Connector direction follows the sign of the total (linear + Sigma·radiative
                    ' + Sigma·radk), and the stored flows are negated when needed so the total
                    ' reads positive. With linear=-3, radiative=0.5, Sigma=2 and radk=0, the total
                    ' is -2. That is not above 0, so the connector starts at row 0's box and
                    ' TotHeatFlow=2.
                    If CSng(CoverData.BHF.HeatFlowMatrix(2, i)) + CSng(CoverData.BHF.HeatFlowMatrix(3, i) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier) > 0 Then 'swap order
                        .BoxStart = CoverData.BHF.HeatFlowMatrix(1, i).ToUpper
                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(0, i).ToUpper
                        .TextStr = (CSng(CoverData.BHF.HeatFlowMatrix(2, i)) + CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier).ToString
                        .TotHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(2, i)) + CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier
                        .LinHeatFlow = CoverData.BHF.HeatFlowMatrix(2, i)
                        .RadHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier
                        .RdkHeatFlow = CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier
                        .LinConductance = CoverData.BHF.HeatFlowMatrix(4, i)
                        .RadConductance = CoverData.BHF.HeatFlowMatrix(5, i)
                        .RdkConductance = CoverData.BHF.HeatFlowMatrix(7, i)
                    Else
                        ' A zero or negative total keeps the matrix order and flips every flow
                        ' sign. A link with exactly zero total is drawn from row 0 to row 1 with
                        ' TotHeatFlow 0.
                        .BoxStart = CoverData.BHF.HeatFlowMatrix(0, i).ToUpper
                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, i).ToUpper
                        .TextStr = (-CSng(CoverData.BHF.HeatFlowMatrix(2, i)) - CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier).ToString
                        .TotHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(2, i)) - CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier
                        .LinHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(2, i))
                        .RadHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier
                        .RdkHeatFlow = -CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier
                        .LinConductance = CoverData.BHF.HeatFlowMatrix(4, i)
                        .RadConductance = CoverData.BHF.HeatFlowMatrix(5, i)
                        .RdkConductance = CoverData.BHF.HeatFlowMatrix(7, i)
                    End If
                    ' The connector tag starts with "A to B" and then both end temperatures in the
                    ' canvas's NumericFormat. Both end names must therefore have boxes on the
                    ' current canvas.
                    .Tag = CoverData.BHF.HeatFlowMatrix(0, i) & " to " & CoverData.BHF.HeatFlowMatrix(1, i)
                    .Tag = .Tag & vbNewLine & "(" & Format(CurrentGHM.HMBoxes(CoverData.BHF.HeatFlowMatrix(0, i).ToUpper, False).Temperature, CurrentGHM.NumericFormat) & ") --- (" & Format(CurrentGHM.HMBoxes(CoverData.BHF.HeatFlowMatrix(1, i).ToUpper, False).Temperature, CurrentGHM.NumericFormat) & ")"
                    ' A positive linear component adds a linear G/Q line to the connector. It also
                    ' appends to the two end boxes' tags: the start box gets the negated total and
                    ' the end box the total. Boxes take no such line when the linear flow is zero
                    ' or negative.
                    If CSng(CoverData.BHF.HeatFlowMatrix(2, i)) > 0 Then
                        .Tag = .Tag & vbNewLine & "Linear Heat G/Q:" & FormatPlus(CoverData.BHF.HeatFlowMatrix(4, i), "") & " / " & FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, i), "")
                        With CurrentGHM.HMBoxes(.BoxStart, False)
                            .Tag = .Tag & vbNewLine & CoverData.BHF.HeatFlowMatrix(0, i) & ": " & FormatPlus(-CSng(CoverData.BHF.HeatFlowMatrix(2, i)) + -CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier - CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier, "")
                        End With
                        With CurrentGHM.HMBoxes(.BoxEnd, False)
                            .Tag = .Tag & vbNewLine & CoverData.BHF.HeatFlowMatrix(1, i) & ": " & FormatPlus(CSng(CoverData.BHF.HeatFlowMatrix(2, i)) + CSng(CoverData.BHF.HeatFlowMatrix(3, i)) * SigmaMultiplier + CSng(CoverData.BHF.HeatFlowMatrix(6, i)) * SigmaMultiplier, "")
                        End With
                    End If
                    ' Because the positive and negative cases append identical text, a G/Q line
                    ' appears for each component that is nonzero, and zero components add nothing.
                    ' The displayed Q is the negated matrix value.
                    If CSng(CoverData.BHF.HeatFlowMatrix(2, i)) < 0 Then

                        .Tag = .Tag & vbNewLine & "Linear Heat G/Q:" & FormatPlus(CoverData.BHF.HeatFlowMatrix(4, i), "") & " / " & FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, i), "")
                    End If
                    ' Radiative line, tested after scaling by SigmaMultiplier and showing the
                    ' radiative conductance from row 5.
                    If CSng(CoverData.BHF.HeatFlowMatrix(3, i) * SigmaMultiplier) > 0 Then
                        .Tag = .Tag & vbNewLine & "Radiative Heat G/Q:" & FormatPlus(CoverData.BHF.HeatFlowMatrix(5, i), "") & " / " & FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, i) * SigmaMultiplier, "")
                    End If
                    If CSng(CoverData.BHF.HeatFlowMatrix(3, i) * SigmaMultiplier) < 0 Then

                        .Tag = .Tag & vbNewLine & "Radiative Heat G/Q:" & FormatPlus(CoverData.BHF.HeatFlowMatrix(5, i), "") & " / " & FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, i) * SigmaMultiplier, "")
                    End If
                    ' Radk line, also scaled by SigmaMultiplier, showing the conductance from row
                    ' 7.
                    If CSng(CoverData.BHF.HeatFlowMatrix(6, i) * SigmaMultiplier) > 0 Then
                        .Tag = .Tag & vbNewLine & "Radk Heat G/Q:" & FormatPlus(CoverData.BHF.HeatFlowMatrix(7, i), "") & " / " & FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, i) * SigmaMultiplier, "")
                    End If
                    If CSng(CoverData.BHF.HeatFlowMatrix(6, i) * SigmaMultiplier) < 0 Then

                        .Tag = .Tag & vbNewLine & "Radk Heat G/Q:" & FormatPlus(CoverData.BHF.HeatFlowMatrix(7, i), "") & " / " & FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, i) * SigmaMultiplier, "")
                    End If
                    ' Every connector gets TextLocation 0.5 and the preference font.
                    .TextLocation = 0.5
                    .TextFont = New Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                End With

            Next

            ' Ordinary levels and the submodel layout need only the first pass. Only super mode
            ' repeats for all five canvases.
            If AddGroupsLevel <> 10 Then
                Exit For
            End If
        Next

        ' After the super passes CurrentGHM is the sub3 super canvas. CurSelectionType 7 to 11
        ' selects which super canvas becomes current instead, and any other value leaves sub3
        ' current.
        If sender.text = "Make SuperGroup Canvases" Then
            Select Case CurSelectionType
                Case 7
                    CurrentGHM = MajorSuperGHM
                Case 8
                    CurrentGHM = MinorSuperGHM
                Case 9
                    CurrentGHM = SubSuperGHM
                Case 10
                    CurrentGHM = Sub2SuperGHM
                Case 11
                    CurrentGHM = Sub3SuperGHM

            End Select
        End If

        ' Only captions beginning with "All" sync the rest of the form. The "Show ... on Canvas"
        ' captions stop after drawing.
        If sender.text Like "All*" Then
            ' The first box is selected. If no group matched, that is the MISC box, which matches
            ' no group below, so no tree node is highlighted.
            CurrentGHM.SelectedObject = CurrentGHM.HMBoxes(0).Name
            CurrentGHM.SelectedType = "Box"

            If CurrentGHM.SelectedType = "Box" Then
                ' Finds the selected group by upper-cased short name, then highlights its tree
                ' node. Every other node is reset to white background and control-text colour.
                For i = 0 To CoverData.Temps.LocalGroups.Count - 1
                    If CurrentGHM.SelectedObject = CoverData.Temps.LocalGroups(i).GroupName.ToUpper Then
                        For ii = 0 To TempTree.FullNodes.GetUpperBound(0)
                            ' The tree path is "GROUPS\" plus the full group name with ':' turned
                            ' into '\'. For example, a full name "A:B" matches the node path
                            ' "GROUPS\A\B".
                            If TempTree.FullNodes(ii).FullPath.ToUpper = "GROUPS\" & CoverData.Temps.LocalGroups(i).FullGroupName.ToUpper.Replace(":", "\") Then
                                ' SelectedNodes is replaced with a two-slot array whose slot 1
                                ' holds the highlighted node.
                                TempTree.SelectedNodes = New TreeNode(1) {}
                                TempTree.SelectedNodes(1) = TempTree.FullNodes(ii)
                                TempTree.FullNodes(ii).BackColor = SystemColors.Highlight
                                TempTree.FullNodes(ii).ForeColor = SystemColors.HighlightText
                            Else
                                TempTree.FullNodes(ii).BackColor = Color.White
                                TempTree.FullNodes(ii).ForeColor = SystemColors.ControlText
                            End If

                        Next

                        ' The tree's selection handler is run directly. The colouring pass is then
                        ' repeated so the highlight left on screen is the one applied after that
                        ' handler has run.
                        TempTree_AfterSelect(TempTree, New TreeViewEventArgs(TempTree.SelectedNode))
                        TempTree.Refresh()
                        For ii = 0 To TempTree.FullNodes.GetUpperBound(0)
                            If TempTree.FullNodes(ii).FullPath.ToUpper = "GROUPS\" & CoverData.Temps.LocalGroups(i).FullGroupName.ToUpper.Replace(":", "\") Then
                                TempTree.SelectedNodes = New TreeNode(1) {}
                                TempTree.SelectedNodes(1) = TempTree.FullNodes(ii)
                                TempTree.FullNodes(ii).BackColor = SystemColors.Highlight
                                TempTree.FullNodes(ii).ForeColor = SystemColors.HighlightText
                            Else
                                TempTree.FullNodes(ii).BackColor = Color.White
                                TempTree.FullNodes(ii).ForeColor = SystemColors.ControlText
                            End If

                        Next
                        TempTree.Refresh()
                        Exit For

                    End If
                Next
            End If


            ' Moves the plot grid's current cell to row 6, column 1, then resynchs heat flows. The
            ' grid must have at least seven rows and two columns.
            PlotDataGrid.CurrentCell = PlotDataGrid.Rows.Item(6).Cells.Item(1)
            ResynchHeatFlows_Click(ResynchHeatFlows, New System.EventArgs)
            ' After the grid and resynch calls, CurrentGHM is set back explicitly to the level
            ' canvas this caption built, so the redraw below shows it.
            Select Case sender.text
                Case "All Major Groups"
                    CurrentGHM = MajorGHM
                Case "All Minor Groups"
                    CurrentGHM = MinorGHM
                Case "All Sub Groups"
                    CurrentGHM = SubGHM
                Case "All Sub2 Groups"
                    CurrentGHM = Sub2GHM
                Case "All Sub3 Groups"
                    CurrentGHM = Sub3GHM
            End Select
        End If

        ' ShowingPlot is cleared so the canvas is shown. Invalidate plus Refresh repaints
        ' PictureBox1 immediately rather than waiting for the next paint cycle.
        ShowingPlot = False
        PictureBox1.Invalidate()
        PictureBox1.Refresh()
    End Sub

End Class
End Namespace
