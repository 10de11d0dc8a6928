' Puts groups of the thermal model onto the graphic heat flow canvas in PictureBox1, and toggles
' summary display on the per-level canvases. AddSelectedGroup_Click turns the clicked menu item
' into a group level and creates, when first needed, one GraphicalHMObjects model per level from
' Major to Sub3. Each model shares CoverData and draws through a Graphics object taken from
' PictureBox1. The first time a level's model is used it is filled with a hidden box per group, a
' MISC box and hidden connectors from the heat flow matrix built by CoverData.BHF. The tree
' selection then reveals boxes, and the handler ends by resynchronizing heat flows to the time
' step picked in PlotDataGrid and repainting. Both handlers first write an entry to the
' wrap-around CoverGUILog.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.IO.Compression


Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------------------------------------------------
    'Add selected boxes to current graphic heat flow model.
    '------------------------------------------------------------------------------------------------
    Private Sub AddSelectedGroup_Click(sender As Object, e As System.EventArgs) Handles AddSelMajorGroup.Click, AddSelMinorGroup.Click, AddSelSubGroup.Click, AddSelSub2Group.Click, AddSelSub3Group.Click, AddSelectedGroup.Click
        ' Counter walks connectors, tree selections and the final layout pass; BoxCounter walks
        ' boxes and group lists, and its value after an early Exit For is read later to tell
        ' whether a box was found.
        Dim Counter As Integer, BoxCounter As Integer                                            'Loop counters.
        ' Shared by the three layout passes. Each box moves the cursor right by 1.5 times its
        ' width, and the cursor wraps to a new row when the next box would pass the right edge of
        ' PictureBox1.
        Dim XPointer As Single, YPointer As Single                                               'Position of next heat flow box to add.
        ' Holds the menu level 2 to 7 at first, then is shifted down by 2 so that 0 to 4 index
        ' Major to Sub3.
        Dim GroupLevel As Byte
        Dim NodeOrGroup As String
        ' Worked out before any box is added or revealed, so it describes the canvas as it was
        ' when the click arrived.
        Dim BlankModel As Boolean = True     'True if model is blank.

        ' Any runtime error jumps back to the label just below. Control then passes through the
        ' logging again and on into the Err.Number test, which reports the error and restores
        ' CurNodeOrGroup.
        On Error GoTo ErrorHandler
ErrorHandler:

        ' The index is incremented before it is written, and it wraps back to 1 after passing the
        ' upper bound. Entry 0 of CoverGUILog is therefore never written by this code.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0 'set counter
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "AddSelectedGroup_Click: " & sender.name

        ' Skipped when the handler re-enters after an error, so the value captured on the first
        ' pass is kept. The tree loop further down overwrites CurNodeOrGroup.
        If Err.Number = 0 Then NodeOrGroup = CurNodeOrGroup 'Saved here so that the error handler can restore it.

        If Err.Number <> 0 Then
            MsgBox("Error in AddSelectedGroup_Click Method:" & vbCrLf & Err.Description)
            CurNodeOrGroup = NodeOrGroup
            Exit Sub
        End If



        XPointer = 0
        YPointer = 0
        ' The menu item's Name is tried first. When it matches none of these, the menu item's Text
        ' is tried, and when that also fails the level comes from CurSelectionType, which covers a
        ' click on a group name itself.
        Select Case sender.name
            Case "AddSelMajorGroup"
                GroupLevel = 2
            Case "AddSelMinorGroup"
                GroupLevel = 3
            Case "AddSelSubGroup"
                GroupLevel = 4
            Case "AddSelSub2Group"
                GroupLevel = 5
            Case "AddSelSub3Group"
                GroupLevel = 6
            Case "AddSelSubmodel"
                GroupLevel = 7
            Case Else
                Select Case sender.text
                    Case "Selected Major Group"
                        GroupLevel = 2
                    Case "Selected Minor Group"
                        GroupLevel = 3
                    Case "Selected Sub Group"
                        GroupLevel = 4
                    Case "Selected Sub2 Group"
                        GroupLevel = 5
                    Case "Selected Sub3 Group"
                        GroupLevel = 6
                    Case "Selected Submodel"
                        GroupLevel = 7
                    Case Else                                   'If a Group name is selected.
                        GroupLevel = CurSelectionType
                End Select
        End Select


        ' Each level model is created only once and kept for later clicks. Its own GroupLevel is
        ' the 0-based level (Major=0 … Sub3=4), one less than the level handed to
        ' MakeHeatFlowMatrix below.
        If IsNothing(MajorGHM) Then
            MajorGHM = New GraphicalHMObjects
            MajorGHM.Title = "Major Groups"
            MajorGHM.GroupLevel = 0
            MajorGHM.CoverData = CoverData
            MajorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MajorGHM.ID = "Major"
        End If
        If IsNothing(MinorGHM) Then
            MinorGHM = New GraphicalHMObjects
            MinorGHM.Title = "Minor Groups"
            MinorGHM.GroupLevel = 1
            MinorGHM.CoverData = CoverData
            MinorGHM.GraphicsObject = PictureBox1.CreateGraphics
            MinorGHM.ID = "Minor"
        End If
        If IsNothing(SubGHM) Then
            SubGHM = New GraphicalHMObjects
            SubGHM.Title = "Sub Groups"
            SubGHM.GroupLevel = 2
            SubGHM.CoverData = CoverData
            SubGHM.GraphicsObject = PictureBox1.CreateGraphics
            SubGHM.ID = "Sub"
        End If
        If IsNothing(Sub2GHM) Then
            Sub2GHM = New GraphicalHMObjects
            Sub2GHM.Title = "Sub2 Groups"
            Sub2GHM.GroupLevel = 3
            Sub2GHM.CoverData = CoverData
            Sub2GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub2GHM.ID = "Sub2"
        End If
        If IsNothing(Sub3GHM) Then
            Sub3GHM = New GraphicalHMObjects
            Sub3GHM.Title = "Sub3 Groups"
            Sub3GHM.GroupLevel = 4
            Sub3GHM.CoverData = CoverData
            Sub3GHM.GraphicsObject = PictureBox1.CreateGraphics
            Sub3GHM.ID = "Sub3"

        End If

        ' Runs after the models exist, so a selection type of 0 or 1 still creates them but adds
        ' nothing to the canvas.
        If GroupLevel < 2 Then Exit Sub

        ' Example: "Selected Minor Group" gives 3, which becomes 1 and selects MinorGHM.
        GroupLevel = GroupLevel - 2
        Select Case GroupLevel
            Case 0
                CurrentGHM = MajorGHM
            Case 1
                CurrentGHM = MinorGHM
            Case 2
                CurrentGHM = SubGHM
            Case 3
                CurrentGHM = Sub2GHM
            Case 4
                CurrentGHM = Sub3GHM
        End Select

        'Check to see if there is anything currently in the graphic heat flow model.
        For BoxCounter = 0 To CurrentGHM.HMBoxes.Count - 1
            If CurrentGHM.HMBoxes(BoxCounter).Visible = True Then
                BlankModel = False
                Exit For
            End If
        Next BoxCounter

        ' The boxes and connectors for a level are built only when its model has no boxes at all.
        ' Later clicks skip the whole block and only reveal boxes. If HeatFlowData is Nothing, or
        ' QueryThreads returns True, the handler exits before building anything.
        If CurrentGHM.HMBoxes.Count <= 0 Then
            If IsNothing(CoverData.BHF.HeatFlowData) Then
                Exit Sub
            End If
            If CoverData.QueryThreads() Then
                Exit Sub
            End If

            'Loop through each of the groups at the specified level and add a box for each group to the graphic model.
            For BoxCounter = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                ' Only groups whose LocalGroupLevel equals the 0-based level get a box. The
                ' collection key is the upper-case group name, which the connector and tree
                ' lookups below depend on.
                If CoverData.Temps.LocalGroupLevel(BoxCounter) = GroupLevel Then

                    CurrentGHM.HMBoxes.Add(CoverData.Temps.LocalGroupList(BoxCounter).ToUpper)
                    With CurrentGHM.HMBoxes(CurrentGHM.HMBoxes.Count - 1)
                        .Visible = False
                        .TextTop = CoverData.Temps.LocalGroupList(BoxCounter).ToUpper()
                        ' When LocalGroupData has a single column, its upper bound in dimension 1
                        ' is 0, so column 0 is shown. Otherwise column 1 is used.
                        If CoverData.Temps.LocalGroupData.GetUpperBound(1) = 0 Then
                            .TextBot = "Q=" & Format(CoverData.Heats.LocalGroupData(BoxCounter, 0), "0.0")
                        Else
                            .TextBot = "Q=" & Format(CoverData.Heats.LocalGroupData(BoxCounter, 1), "0.0")
                        End If

                        .TextFont = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                        .Left = XPointer                                                        'X position of upper left corner of box in pixels.
                        .Top = YPointer                                                         'Y position of upper left corner of box in pixels.
                        .Width = 0                                                              'Width of box in pixels. (does not include frame)
                        .Height = 0                                                             'Height of box in pixels. (does not include frame)
                        ' Width and Height are zeroed first so that SetMinHeightAndWidth sizes the
                        ' box from its text and font. The wrap test below depends on that computed
                        ' width.
                        .SetMinHeightAndWidth()

                        ' Example: with PictureBox1 200 wide and a box 60 wide, the cursor goes 0
                        ' → 90 → 180. The next box tests 180 + 90 > 200, so it is placed at (0, Y
                        ' + 1.5×height), and the cursor restarts at 90.
                        If (XPointer + (.Width * 1.5)) > PictureBox1.Width Then
                            XPointer = 0
                            YPointer = YPointer + (.Height * 1.5)
                            .Top = YPointer
                            .Left = XPointer
                            XPointer = .Width * 1.5
                        Else
                            XPointer = XPointer + (.Width * 1.5)
                        End If

                    End With
                End If
            Next BoxCounter

            'Add a "MISC" box to hold any incoming heat flows from other groups in the model.
            CurrentGHM.HMBoxes.Add("MISC")
            With CurrentGHM.HMBoxes(CurrentGHM.HMBoxes.Count - 1)
                .TextTop = "MISC"
                .TextBot = "   "                             'Initial temp in box.
                .TextFont = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                .Visible = False
                .Left = XPointer                                                        'X position of upper left corner of box in pixels.
                .Top = YPointer                                                         'Y position of upper left corner of box in pixels.
                .Width = 0                                                              'Width of box in pixels. (does not include frame)
                .Height = 0                                                             'Height of box in pixels. (does not include frame)
                .SetMinHeightAndWidth()
            End With

            'Add connectors for the selected groups.
            'Generate matix containing all of the heat flows between the selected groups between the specified time steps.
            'Types: 1=Initial, 2=Final, 3=Average

            If (CoverData.Heats.TimeSteps.GetUpperBound(0) > 0) AndAlso (CoverData.Heats.TimeSteps(1) = "-99999") Then
                If CoverData.QueryThreads() Then
                    Exit Sub
                End If
                CoverData.BHF.MakeHeatFlowMatrix(GroupLevel + 1, 1)        'Group level in data file is one greater than in COVeR, original design flaw.
            Else
                If CoverData.QueryThreads() Then
                    Exit Sub
                End If
                CoverData.BHF.MakeHeatFlowMatrix(GroupLevel + 1, 0)        'Group level in data file is one greater than in COVeR, original design flaw.
            End If

            'Add connectors to the graphic heat flow model.
            For Counter = 0 To CoverData.BHF.HeatFlowMatrix.GetUpperBound(1)
                'Add a new connector.
                CurrentGHM.HMConnectors.Add(CoverData.BHF.HeatFlowMatrix(0, Counter) & "-" & CoverData.BHF.HeatFlowMatrix(1, Counter))

                ' The connector is reached by Counter as a position. This matches the matrix
                ' column only because connectors are added here just once, into an empty model.
                With CurrentGHM.HMConnectors(Counter)
                    .AutoDraw = True
                    .Visible = False
                    'Set the location and magnitude of the heat flow.
                    If (CSng(CoverData.BHF.HeatFlowMatrix(2, Counter)) + CSng(CoverData.BHF.HeatFlowMatrix(3, Counter) * SigmaMultiplier)) > 0.0 Then              'Heat flows primarily one direction.
                        .BoxStart = CoverData.BHF.HeatFlowMatrix(1, Counter).ToUpper
                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(0, Counter).ToUpper
                        .TextStr = (CSng(CoverData.BHF.HeatFlowMatrix(2, Counter)) + CSng(CoverData.BHF.HeatFlowMatrix(3, Counter)) * SigmaMultiplier).ToString
                    Else                                                                            'Heat flows primarily the other direction.
                        .BoxStart = CoverData.BHF.HeatFlowMatrix(0, Counter).ToUpper
                        .BoxEnd = CoverData.BHF.HeatFlowMatrix(1, Counter).ToUpper

                        .TextStr = ((-CSng(CoverData.BHF.HeatFlowMatrix(2, Counter)) - CSng(CoverData.BHF.HeatFlowMatrix(3, Counter)) * SigmaMultiplier)).ToString
                    End If

                    ' The tooltip text starts with the two group names, then shows each end's box
                    ' Temperature in the model's NumericFormat. It then adds one line per nonzero
                    ' heat path.
                    .Tag = CoverData.BHF.HeatFlowMatrix(0, Counter) & " to " & CoverData.BHF.HeatFlowMatrix(1, Counter)
                    .Tag = .Tag & vbNewLine & "(" & Format(CurrentGHM.HMBoxes(CoverData.BHF.HeatFlowMatrix(0, Counter).ToUpper, False).Temperature, CurrentGHM.NumericFormat) & ") --- ( " & Format(CurrentGHM.HMBoxes(CoverData.BHF.HeatFlowMatrix(1, Counter).ToUpper, False).Temperature, CurrentGHM.NumericFormat) & ")"

                    ' Only paths with a nonzero flow get a line. Each line shows the conductance
                    ' row and the flow row, both negated before FormatPlus: row 4 with row 2, row
                    ' 5 with row 3, row 7 with row 6. The radiative and Radk flows are scaled by
                    ' SigmaMultiplier.
                    If CSng(CoverData.BHF.HeatFlowMatrix(2, Counter)) > 0.0 Then
                        .Tag = .Tag & vbNewLine & "Linear Heat G/Q:" & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(4, Counter), "") & " / " & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, Counter), "")
                    End If
                    If CSng(CoverData.BHF.HeatFlowMatrix(2, Counter)) < 0.0 Then
                        .Tag = .Tag & vbNewLine & "Linear Heat G/Q:" & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(4, Counter), "") & " / " & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(2, Counter), "")
                    End If

                    If CSng(CoverData.BHF.HeatFlowMatrix(3, Counter) * SigmaMultiplier) > 0.0 Then
                        .Tag = .Tag & vbNewLine & "Radiative Heat G/Q:" & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(5, Counter), "") & " / " & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, Counter) * SigmaMultiplier, "")
                    End If
                    If CSng(CoverData.BHF.HeatFlowMatrix(3, Counter) * SigmaMultiplier) < 0.0 Then
                        .Tag = .Tag & vbNewLine & "Radiative Heat G/Q:" & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(5, Counter), "") & " / " & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(3, Counter) * SigmaMultiplier, "")
                    End If

                    If CSng(CoverData.BHF.HeatFlowMatrix(6, Counter) * SigmaMultiplier) > 0.0 Then
                        .Tag = .Tag & vbNewLine & "Radk Heat G/Q:" & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(7, Counter), "") & " / " & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, Counter) * SigmaMultiplier, "")
                    End If
                    If CSng(CoverData.BHF.HeatFlowMatrix(6, Counter) * SigmaMultiplier) < 0.0 Then
                        .Tag = .Tag & vbNewLine & "Radk Heat G/Q:" & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(7, Counter), "") & " / " & Common.FormatPlus(-CoverData.BHF.HeatFlowMatrix(6, Counter) * SigmaMultiplier, "")
                    End If

                    ' 0.5 sets the label's position along the connector to the middle.
                    .TextLocation = 0.5

                    .TextFont = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                End With
            Next Counter
        End If
        'populate ghm objects with data

        For Counter = 0 To TempTree.SelectedNodes.GetUpperBound(0)
            CurNodeOrGroup = TempTree.SelectedNodes(Counter).Text

            ' Nothing is shown unless the current selection type is a group level (2 or more).
            ' Blank node names are also skipped.
            If CurNodeOrGroup <> "" And CurSelectionType >= 2 Then

                For BoxCounter = 0 To CurrentGHM.HMBoxes.Count - 1
                    ' Case-insensitive match on the box's top text. A match reveals the box and
                    ' leaves BoxCounter below Count.
                    If CurrentGHM.HMBoxes(BoxCounter).TextTop.ToUpper = CurNodeOrGroup.ToUpper Then
                        CurrentGHM.HMBoxes(BoxCounter).Visible = True
                        Exit For
                    End If
                Next BoxCounter

                ' BoxCounter equals Count only when the search ran to the end without a match. A
                ' new box is then appended and laid out at the cursor. If the name is not in
                ' LocalGroupList, LocalGroupIndex returns −1, the array read raises an error, and
                ' the handler reports it.
                If BoxCounter = CurrentGHM.HMBoxes.Count Then
                    CurrentGHM.HMBoxes.Add(CurNodeOrGroup.ToUpper)
                    With CurrentGHM.HMBoxes(CurrentGHM.HMBoxes.Count - 1)
                        .TextTop = CurNodeOrGroup
                        .TextBot = "Q=" & Format(CoverData.Heats.LocalGroupData(LocalGroupIndex(CurNodeOrGroup), 1), "0.0")

                        .TextFont = New System.Drawing.Font(tarpSession.tarpPreference.GraphicsFont, tarpSession.tarpPreference.GraphicsFontSize)
                        .Left = XPointer                                                        'X position of upper left corner of box in pixels.
                        .Top = YPointer                                                         'Y position of upper left corner of box in pixels.
                        .Width = 0                                                              'Width of box in pixels. (does not include frame)
                        .Height = 0                                                             'Height of box in pixels. (does not include frame)
                        .SetMinHeightAndWidth()

                        If (XPointer + (.Width * 1.5)) > PictureBox1.Width Then
                            XPointer = 0
                            YPointer = YPointer + (.Height * 1.5)
                            .Top = YPointer
                            .Left = XPointer
                            XPointer = .Width * 1.5
                        Else
                            XPointer = XPointer + (.Width * 1.5)
                        End If

                    End With
                End If


                'Now make sure that the box is located on the pictureBox 
                With CurrentGHM.HMBoxes(CurNodeOrGroup.ToUpper, False)
                    If .Top + .Height > PictureBox1.Height Then
                        .Top = PictureBox1.Height - .Height - 2
                    End If
                    If .Left + .Width > PictureBox1.Width Then
                        .Left = PictureBox1.Width - .Width - 2
                    End If
                End With

                'Begin: Enable connector lines if both groups are visible

                For BoxCounter = 0 To CurrentGHM.HMConnectors.Count - 1
                    ' Connectors are looked up by the upper-case box keys set when they were
                    ' built. One becomes visible only when both end boxes are visible, so it
                    ' appears once its second end is selected.
                    If CurrentGHM.HMBoxes(CurrentGHM.HMConnectors(BoxCounter).BoxStart, False).Visible = True AndAlso CurrentGHM.HMBoxes(CurrentGHM.HMConnectors(BoxCounter).BoxEnd, False).Visible = True Then
                        CurrentGHM.HMConnectors(BoxCounter).Visible = True
                    End If
                Next BoxCounter

                ShowingPlot = False
            End If
        Next Counter

        'Synchronize the plot data.
        Dim TempTimeStepIndex As Integer
        ' The grid row is offset by 6 to give a time step index. Example: row 8 gives step 2, and
        ' rows 0 to 5 clamp to step 0.
        TempTimeStepIndex = PlotDataGrid.CurrentCell.RowIndex - 6
        If TempTimeStepIndex < 0 Then TempTimeStepIndex = 0

        ' GroupLevel is the 0-based level at this point.
        Call CurrentGHM.ResynchronizeHeatFlows(GroupLevel, TempTimeStepIndex)

        ' Runs after the boxes are revealed. On a canvas that was blank at the click, every
        ' visible box is re-flowed from the top-left corner, and hidden boxes keep their
        ' build-time positions. A canvas that already showed boxes keeps its layout.
        If BlankModel = True Then                                                       'Only reposition boxes if the model is blank.
            XPointer = 0
            YPointer = 0
            For Counter = 0 To CurrentGHM.HMBoxes.Count - 1
                With CurrentGHM.HMBoxes(Counter)
                    If .Visible Then
                        .Left = XPointer
                        .Top = YPointer
                        .Width = 0
                        .Height = 0
                        .SetMinHeightAndWidth()

                        If (XPointer + (.Width * 1.5)) > PictureBox1.Width Then
                            XPointer = 0
                            YPointer = YPointer + (.Height * 1.5)
                            .Top = YPointer
                            .Left = XPointer
                            XPointer = .Width * 1.5
                        Else
                            XPointer = XPointer + (.Width * 1.5)
                        End If
                    End If
                End With
            Next Counter
        End If
        ' Called only on the normal path, after all box and connector changes and before the
        ' repaint.
        UpdateUndoList()

        PictureBox1.Refresh()

    End Sub

    ''' <summary>
    ''' Case-insensitive linear search of LocalGroupList. It returns the first matching index, or −1
    ''' when no name matches.
    ''' </summary>
    Private Function LocalGroupIndex(ByVal GroupName As String) As Integer
        Dim Index As Integer
        For Index = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
            If CoverData.Temps.LocalGroupList(Index).ToUpper = GroupName.ToUpper Then Return Index
        Next Index
        Return -1
    End Function

    ''' <summary>
    ''' Unlike AddSelectedGroup_Click, the label follows the logging, so the normal path runs into
    ''' it with Err.Number 0 and takes the Else branch. Each model that exists is flipped on its
    ''' own, so levels can get out of step if they were created at different times. The menu check
    ''' mark follows MajorGHM only.
    ''' </summary>
    Private Sub ShowSummary_Click(sender As Object, e As System.EventArgs) Handles ShowSummary.Click
        'Toggles the visibility of summary information at each group level.
        On Error GoTo ErrorHandler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0 'set counter
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "ShowSummary_Click"

ErrorHandler:

        If Err.Number <> 0 Then
            MsgBox("Error in ShowSummary_Click Method:" & vbCrLf & Err.Description)
        Else
            If IsNothing(MajorGHM) = False Then
                MajorGHM.ShowSummary = Not MajorGHM.ShowSummary
            End If

            If Not IsNothing(MinorGHM) Then
                MinorGHM.ShowSummary = Not MinorGHM.ShowSummary
            End If
            If Not IsNothing(SubGHM) Then
                SubGHM.ShowSummary = Not SubGHM.ShowSummary
            End If
            If Not IsNothing(Sub2GHM) Then
                Sub2GHM.ShowSummary = Not Sub2GHM.ShowSummary
            End If
            If Not IsNothing(Sub3GHM) Then
                Sub3GHM.ShowSummary = Not Sub3GHM.ShowSummary
            End If

            If Not IsNothing(MajorGHM) Then ShowSummary.Checked = MajorGHM.ShowSummary
        End If
    End Sub

End Class
End Namespace
