' Builds a focused view of the heat map around one group. Every box and connector is hidden, then
' the connectors touching the group are scanned to rank up to ten neighbour entries by absolute
' TotHeatFlow, and those neighbour boxes are shown in a staircase running down and to the right of
' the selected box. Connector routes are then written by hand as PointLocations polylines, first
' between pairs of neighbours and then from the selected group to each neighbour, with bend
' offsets chosen by rank so parallel legs are spread apart. All results live in the shared HMBoxes
' and HMConnectors collections, and every route reads box positions, so boxes must be placed
' before any route is computed. When no neighbour qualifies, only a message is shown and the
' selected box is the lone visible item.
Option Strict Off
Option Explicit On
Imports OpenTDv63
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Drawing.Point
Imports System.Math

Namespace TARP
Partial Public Class GraphicalHMObjects

    ''' <summary>
    ''' GroupName must equal a box name exactly for that box to stay visible and for its connectors
    ''' to be gathered. GroupLevel is used only to choose the wording of the message shown when
    ''' nothing is found. The method returns nothing; it works by changing the items of HMBoxes and
    ''' HMConnectors in place (visibility, position, line style, weight and point lists). Each call
    ''' first hides every other box and every connector, so no part of an earlier view is left
    ''' showing.
    ''' </summary>
    Public Sub MakeGHMforGroup(ByVal GroupName As String, ByVal GroupLevel As String)

        'This sub is responsible for taking the input of a single group name and laying out
        'a map of that group and its strongest connections

        'First declare the general variables used in this routine
        Dim Counter As Integer
        Dim Counter2 As Integer
        ' ConnCounter scans the ten ranked slots while gathering, and later indexes the
        ' higher-ranked neighbour of each pair being routed.
        Dim ConnCounter As Integer
        ' ArrayLength ends as the index of the last filled slot, from -1 (no neighbour) up to 9.
        ' It is not a count.
        Dim ArrayLength As Integer

        'Create an array to hold data of this unit's connections
        Dim SmallUnitGroups(9) As String
        ' The two arrays are parallel: slot k holds a neighbour name and the TotHeatFlow of the
        ' connector that put it there. They are kept in descending order of absolute flow and
        ' capped at ten entries, so slot 0 is the strongest link.
        Dim SmallUnitGroupWeights(9) As Single

        'Set all array values to zero
        For Counter = 0 To 9
            ' An empty name marks an unused slot, and the boundary search below depends on it. A
            ' weight of 0 lets any nonzero flow take the slot.
            SmallUnitGroups(Counter) = ""
            SmallUnitGroupWeights(Counter) = 0#
        Next

        'Find array dimensions and main group box
        Dim TopHeight As Single
        ' TopHeight and SideLoc are the running y and x for the next neighbour box as the
        ' staircase layout advances.
        Dim SideLoc As Single
        Dim SingleBoxWidth As Single
        ' SingleBoxWidth and VertDiff are scratch spacings. Each branch that uses them first sets
        ' them to a fraction of a box's width or height, so a value never carries from one route
        ' into the next.
        Dim VertDiff As Single
        ' These lengths are Integer, so path lengths measured from the point coordinates are
        ' rounded to whole numbers on assignment before the label ratio is taken.
        Dim TotConnLeng As Integer
        Dim DotConnLeng As Integer

        'Set all boxes to invisible except for the selected group
        For Counter = 0 To HMBoxes.Count - 1
            ' Matching here is exact and case-sensitive, while the routing below compares BoxStart
            ' case-insensitively. The selected box itself is made visible.
            If HMBoxes(Counter).Name <> GroupName Then HMBoxes(Counter).Visible = False Else HMBoxes(Counter).Visible = True
        Next

        'Now roll through the connections, setting them to invisible unless they
        'begin or end with the selected group
        For Counter = 0 To HMConnectors.Count - 1
            ' Every connector is hidden first. Only those routed below are made visible again, so
            ' a connector touching the group that falls outside the top ten, or is never looked
            ' up, stays hidden.
            HMConnectors(Counter).Visible = False
            ' This test is exact and case-sensitive, so a connector whose end differs from
            ' GroupName only in letter case is not gathered.
            If HMConnectors(Counter).BoxStart = GroupName Or HMConnectors(Counter).BoxEnd = GroupName Then
                HMConnectors(Counter).Visible = False

                'Look at the connection weights
                For ConnCounter = 0 To 9
                    ' The connector goes into the first slot whose stored weight has a smaller
                    ' absolute value, which keeps the slots in descending absolute order. A zero
                    ' TotHeatFlow never beats an empty slot's 0, so zero-flow links are never
                    ' ranked, and a link weaker than all ten stored ones is dropped. Example: with
                    ' weights 50, 30, 0 and so on, a new flow of -40 lands in slot 1 and pushes 30
                    ' down to slot 2.
                    If Abs(SmallUnitGroupWeights(ConnCounter)) < Abs(HMConnectors(Counter).TotHeatFlow) Then
                        'count down and get ready to insert
                        For Counter2 = 9 To ConnCounter + 1 Step -1
                            ' The shift runs from the bottom up so each entry is moved before its
                            ' slot is overwritten. The entry in slot 9 falls off the end.
                            SmallUnitGroups(Counter2) = SmallUnitGroups(Counter2 - 1)
                            SmallUnitGroupWeights(Counter2) = SmallUnitGroupWeights(Counter2 - 1)
                        Next
                        ' The stored name is always the far end of the link. A neighbour joined by
                        ' two connectors, one in each direction, can therefore take two slots.
                        If HMConnectors(Counter).BoxStart = GroupName Then SmallUnitGroups(ConnCounter) = HMConnectors(Counter).BoxEnd Else SmallUnitGroups(ConnCounter) = HMConnectors(Counter).BoxStart
                        SmallUnitGroupWeights(ConnCounter) = HMConnectors(Counter).TotHeatFlow
                        ' Stopping after one insertion keeps the connector from being placed again
                        ' in a later slot.
                        Exit For
                    End If
                Next
            End If
        Next

        'Find the boundary of the array
        ArrayLength = 9
        For Counter = 0 To 9
            If SmallUnitGroups(Counter) = "" Then
                ' The first empty slot ends the list, so ArrayLength is that slot's index minus
                ' one. An empty slot 0 gives -1, which leads to the message branch.
                ArrayLength = Counter - 1
                Exit For
            End If
        Next

        'Lay out the map if successful, otherwise error message
        If ArrayLength < 0 Then
            ' GroupLevel is matched as a string. The values 0 to 4 change only the level name in
            ' the text, and any other value gets the generic wording. Nothing is laid out in this
            ' branch.
            Select Case GroupLevel
                Case "0" : MsgBox("No connections found to this group at this level..." & vbCrLf & _
                                  "Please ensure that " & GroupName & " exists at the MajorGroup Level")
                Case "1" : MsgBox("No connections found to this group at this level..." & vbCrLf & _
                                  "Please ensure that " & GroupName & " exists at the MinorGroup Level")
                Case "2" : MsgBox("No connections found to this group at this level..." & vbCrLf & _
                                  "Please ensure that " & GroupName & " exists at the SubGroup Level")
                Case "3" : MsgBox("No connections found to this group at this level..." & vbCrLf & _
                                  "Please ensure that " & GroupName & " exists at the Sub2Group Level")
                Case "4" : MsgBox("No connections found to this group at this level..." & vbCrLf & _
                                  "Please ensure that " & GroupName & " exists at the Sub3Group Level")
                Case Else : MsgBox("No connections found to this group at this level..." & vbCrLf & _
                                   "Please ensure that " & GroupName & " exists at this level")
            End Select
        Else
            'Sort the array in decreasing weights
            Common.QuickSort(SmallUnitGroupWeights, 0, ArrayLength, True, Common.CompareOptions.Values, SmallUnitGroups)

            'Set the main box position
            TopHeight = (HMBoxes.Item(GroupName, False).Height)
            SideLoc = (HMBoxes.Item(GroupName, False).Width) * 2
            HMBoxes(GroupName, False).Left = HMBoxes(GroupName, False).Width / 2

            'put the boxes in order, setting their heights and widths, etc.
            For Counter = 0 To ArrayLength
                ' Boxes are placed in rank order, so each neighbour's position follows from all
                ' the stronger ones. Every route computed afterwards reads these positions, so
                ' this loop must run first.
                If Abs(SmallUnitGroupWeights(Counter)) > 0 And SmallUnitGroups(Counter) <> "" Then
                    With HMBoxes.Item(SmallUnitGroups(Counter), False)

                        .Visible = True

                        .Left = SideLoc

                        ' Division binds first, so x advances by this box's width minus a quarter
                        ' of the next box's width, and each pair of boxes overlaps by a quarter of
                        ' the next width. Example: widths of 100 give Left values 200, 275 and
                        ' 350. The last ranked box skips this step because it has no next box.
                        If Counter < ArrayLength Then SideLoc = SideLoc + (.Width - HMBoxes.Item(SmallUnitGroups(Counter + 1), False).Width / 4)
                        .Top = TopHeight
                        ' The main box Top is rewritten on every pass with the current row, so it
                        ' ends level with the lowest, weakest neighbour. The main-to-neighbour
                        ' routes below depend on that placement.
                        HMBoxes(GroupName, False).Top = TopHeight
                        ' Rows step down by one and a half times this box's height. Example: a
                        ' main height of 40 and neighbour heights of 40 give tops of 40, 100 and
                        ' 160, and with three neighbours the main box also ends at a top of 160.
                        TopHeight = TopHeight + (.Height * 1.5)

                    End With
                End If
            Next

            'now roll through the connections and  make the graphic goodness
            'Roll through the number of connections
            For ConnCounter = 0 To ArrayLength - 1
                ' Each pair is routed from the higher-ranked neighbour (ConnCounter) to a
                ' lower-ranked one (Counter). The split at rank 4 only changes the spacing of the
                ' bent routes, because adjacent ranks get the same straight link in both halves.
                ' ConnCounter stops at ArrayLength - 1 because the last neighbour has no
                ' lower-ranked partner.
                If ConnCounter <= 4 Then
                    'in this case, the eldest member of the group is in the top 5,
                    'so write the connections not to the main box but to the other
                    'members of the connection group
                    For Counter = ConnCounter + 1 To ArrayLength

                        'see if there's a valid connection between the older(s)
                        If Not IsNothing(HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))) Then
                            'see if this is the oldest of the youngers
                            If Counter = ConnCounter + 1 Then
                                ' Adjacent ranks get a two-point segment. The connector is looked
                                ' up only under the key built as the higher-ranked name, a hyphen,
                                ' then the lower-ranked name.
                                With HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))
                                    .AutoDraw = False
                                    .Visible = True

                                    'see if the relationship is conformable
                                    If .LinHeatFlow = 0 Then .LineType = "Dashed"

                                    ' PointLocations is indexed as (axis, point): row 0 holds x
                                    ' values and row 1 holds y values, so a bound of (1, 1) gives
                                    ' two points. ReDim discards any earlier route.
                                    ReDim .PointLocations(1, 1)

                                    'find the first box
                                    If SmallUnitGroups(ConnCounter).ToUpper = .BoxStart.ToUpper Then
                                        ' Both points share one x, the average of the two box
                                        ' centres, which makes a vertical line from the bottom of
                                        ' the higher-ranked box to the top of the next one.
                                        ' Example: centres at 250 and 325 give x = 287.5.
                                        .PointLocations(0, 0) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                        .PointLocations(0, 1) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top
                                    Else
                                        ' In the reversed order the connector starts at the
                                        ' lower-ranked box, so point 0 is that box's top and point
                                        ' 1 is the upper box's bottom. This keeps point 0 on the
                                        ' BoxStart box.
                                        .PointLocations(0, 1) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                        .PointLocations(0, 0) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top
                                    End If
                                End With
                            Else
                                'count ourselves to the first and draw the temp vertical to the second
                                If Counter <= 5 Then
                                    ' The drop's x steps left of the source box's centre by
                                    ' (Counter - 2) twelfths of the source width, so each target
                                    ' of one source gets its own vertical. The horizontal leg sits
                                    ' (4 - ConnCounter) sixths of the target's height below its
                                    ' top, so each source enters a target at its own height.
                                    ' Example: ConnCounter 0 and Counter 3 give a drop one twelfth
                                    ' left of centre and an entry four sixths down the target.
                                    SingleBoxWidth = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width) / 12
                                    VertDiff = (HMBoxes.Item(SmallUnitGroups(Counter), False).Height) / 6
                                    With HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))
                                        .AutoDraw = False
                                        .Visible = True
                                        ' TempVisible is set only on bent routes. The straight
                                        ' adjacent links leave it untouched.
                                        .TempVisible = True

                                        'see if the relationship is conformable
                                        If .LinHeatFlow = 0 Then .LineType = "Dashed"

                                        ' The three points are the drop from the source's bottom,
                                        ' the corner at the target's entry height, and the
                                        ' target's left edge.
                                        ReDim .PointLocations(1, 2)

                                        'find the first box
                                        If SmallUnitGroups(ConnCounter).ToUpper = .BoxStart.ToUpper Then
                                            'drop the connection accordingly
                                            .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 2) * SingleBoxWidth))
                                            .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                            .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 2) * SingleBoxWidth))
                                            .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((4 - ConnCounter) * VertDiff)

                                            .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left
                                            .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((4 - ConnCounter) * VertDiff)
                                        Else
                                            'drop the connection accordingly
                                            .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 2) * SingleBoxWidth))
                                            .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                            .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 2) * SingleBoxWidth))
                                            .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((4 - ConnCounter) * VertDiff)

                                            .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left
                                            .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((4 - ConnCounter) * VertDiff)
                                        End If
                                    End With
                                Else
                                    'draw temp connections down the left side and in
                                    VertDiff = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height / 5)
                                    SingleBoxWidth = (HMBoxes.Item(SmallUnitGroups(Counter), False).Width) / 12

                                    With HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))
                                        .AutoDraw = False
                                        .Visible = True
                                        If .LinHeatFlow = 0 Then .LineType = "Dashed"

                                        .TempVisible = True
                                        ReDim .PointLocations(1, 2)

                                        'find the first box
                                        If SmallUnitGroups(ConnCounter).ToUpper = .BoxStart.ToUpper Then
                                            'drop the connection accordingly
                                            .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width)
                                            .PointLocations(1, 0) = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top) + ((10 - Counter) * VertDiff)

                                            .PointLocations(0, 1) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left) + ((HMBoxes.Item(SmallUnitGroups(Counter), False).Width) - ((ConnCounter + 1) * SingleBoxWidth))
                                            .PointLocations(1, 1) = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top) + ((10 - Counter) * VertDiff)

                                            .PointLocations(0, 2) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left) + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width) - ((ConnCounter + 1) * SingleBoxWidth)
                                            .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top

                                        Else
                                            'drop the connection accordingly
                                            .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width
                                            .PointLocations(1, 2) = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top) + ((10 - Counter) * VertDiff)

                                            .PointLocations(0, 1) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left) + ((HMBoxes.Item(SmallUnitGroups(Counter), False).Width) - ((ConnCounter + 1) * SingleBoxWidth))
                                            .PointLocations(1, 1) = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top) + ((10 - Counter) * VertDiff)

                                            .PointLocations(0, 0) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left) + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width) - ((ConnCounter + 1) * SingleBoxWidth)
                                            .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top
                                        End If
                                    End With
                                End If
                            End If
                        End If
                    Next
                Else
                    'in this case, the eldest member of the group is in the bottom 5,
                    'so write the connections not to the main box but to the other
                    'members of the connection group

                    'see if there's a valid connection between the oldest(s)
                    For Counter = ConnCounter + 1 To ArrayLength
                        ' For sources ranked 5 to 8, only the key built as source name, hyphen,
                        ' target name is tried, as in the first half, so a connector keyed the
                        ' other way round is not drawn by this pass.
                        If Not IsNothing(HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))) Then

                            'see if this is the oldest of the youngers
                            If Counter = ConnCounter + 1 Then
                                With HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))
                                    .AutoDraw = False
                                    .Visible = True

                                    'see if the relationship is conformable
                                    If .LinHeatFlow = 0 Then .LineType = "Dashed"

                                    ReDim .PointLocations(1, 1)

                                    'find the first box
                                    If SmallUnitGroups(ConnCounter).ToUpper = .BoxStart.ToUpper Then
                                        ' This is the same straight vertical link at the averaged
                                        ' centre x that the top five use for adjacent ranks.
                                        .PointLocations(0, 0) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                        .PointLocations(0, 1) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top
                                    Else
                                        .PointLocations(0, 1) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                        .PointLocations(0, 0) = (HMBoxes.Item(SmallUnitGroups(Counter), False).Left + HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 2 + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) / 2
                                        .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top
                                    End If
                                End With
                            Else
                                'draw temp connections down the left side and in
                                If Counter <= 9 Then
                                    ' Counter is at least ConnCounter + 2, which is at least 7
                                    ' here, so the x step of (Counter - 6) tenths of the source
                                    ' width is always at least one tenth left of centre. The entry
                                    ' height of (9 - ConnCounter) fifths of the target height runs
                                    ' from four fifths for source 5 down to two fifths for source
                                    ' 7. Example: ConnCounter 5 and Counter 8 give two tenths left
                                    ' of centre and four fifths down the target.
                                    SingleBoxWidth = (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 10)
                                    VertDiff = (HMBoxes.Item(SmallUnitGroups(Counter), False).Height / 5)
                                    With HMConnectors.Item(SmallUnitGroups(ConnCounter) & "-" & SmallUnitGroups(Counter))
                                        .AutoDraw = False
                                        .Visible = True
                                        If .LinHeatFlow = 0 Then .LineType = "Dashed"

                                        .TempVisible = True
                                        ReDim .PointLocations(1, 2)

                                        'find the first box
                                        If SmallUnitGroups(ConnCounter).ToUpper = .BoxStart.ToUpper Then
                                            'drop the connection accordingly
                                            .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 1 - 5) * SingleBoxWidth))
                                            .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                            .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 1 - 5) * SingleBoxWidth))
                                            .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((9 - ConnCounter) * VertDiff)

                                            .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left
                                            .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((9 - ConnCounter) * VertDiff)
                                        Else
                                            'drop the connection accordingly
                                            .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 1 - 5) * SingleBoxWidth))
                                            .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Top + HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Height

                                            .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Left + (HMBoxes.Item(SmallUnitGroups(ConnCounter), False).Width / 2) - (((Counter - 1 - 5) * SingleBoxWidth))
                                            .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((9 - ConnCounter) * VertDiff)

                                            .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left
                                            .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + ((9 - ConnCounter) * VertDiff)
                                        End If
                                    End With
                                End If
                            End If
                        End If
                    Next
                End If
            Next

            'Finally, write the main group to all the other members
            'Write all connections not already written above where the main groups is eldest
            For Counter = 0 To ArrayLength
                ' Main-to-neighbour routes use only the key built as GroupName, a hyphen, then the
                ' neighbour name. Ranks 0 to 4, other than the last neighbour, leave the main
                ' box's top at (Counter + 1) sixths of its width. They rise to one sixth of the
                ' neighbour's height above its bottom, then run right to its left edge. These
                ' neighbours sit above the main box because its Top equals the last neighbour's
                ' Top.
                If Counter < 5 And Counter < ArrayLength Then
                    'Check if there's a valid connection between the group and the connector
                    If Not IsNothing(HMConnectors.Item(GroupName & "-" & SmallUnitGroups(Counter))) Then
                        SingleBoxWidth = (HMBoxes.Item(GroupName, False).Width) / 6
                        VertDiff = (HMBoxes.Item(SmallUnitGroups(Counter), False).Height) / 6
                        With HMConnectors.Item(GroupName & "-" & SmallUnitGroups(Counter))
                            .AutoDraw = False
                            .Visible = True
                            ' Weight 2 is set only on main-to-neighbour links. The
                            ' neighbour-to-neighbour routes above do not set a weight.
                            .Weight = 2

                            'see if the relationship is conformable
                            If .LinHeatFlow = 0 Then .LineType = "Dashed"

                            .TempVisible = True

                            ReDim .PointLocations(1, 2)

                            'find the first box
                            If SmallUnitGroups(Counter).ToUpper <> .BoxStart.ToUpper Then
                                'draw the connection in the usual way
                                .PointLocations(0, 0) = HMBoxes.Item(GroupName, False).Left + ((Counter + 1) * SingleBoxWidth)
                                .PointLocations(1, 0) = HMBoxes.Item(GroupName, False).Top

                                .PointLocations(0, 1) = HMBoxes.Item(GroupName, False).Left + ((Counter + 1) * SingleBoxWidth)
                                .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height - VertDiff

                                .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left
                                .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height - VertDiff

                                ' TextLocation is 0.9 times the share of the total path taken by
                                ' the segment that starts at point 0, which here is the vertical
                                ' rise. Example: a rise of 120 and a run of 30 give 120 / 150 ×
                                ' 0.9 = 0.72. The / operator on Integers works in Double, so a
                                ' route of zero total length yields NaN rather than an exception.
                                TotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 1) - .PointLocations(0, 2)))
                                DotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)))

                                .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                            Else
                                'draw the connection in reverse
                                .PointLocations(0, 2) = HMBoxes.Item(GroupName, False).Left + ((Counter + 1) * SingleBoxWidth)
                                .PointLocations(1, 2) = HMBoxes.Item(GroupName, False).Top

                                .PointLocations(0, 1) = HMBoxes.Item(GroupName, False).Left + ((Counter + 1) * SingleBoxWidth)
                                .PointLocations(1, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height - VertDiff

                                .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left
                                .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height - VertDiff

                                ' In the reversed form point 0 is the neighbour's left edge, so
                                ' the first segment, and the measured share, is the horizontal
                                ' run.
                                TotConnLeng = (Abs(.PointLocations(1, 2) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 0) - .PointLocations(0, 1)))
                                DotConnLeng = (Abs(.PointLocations(0, 0) - .PointLocations(0, 1)))

                                .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                            End If
                        End With
                    End If
                ElseIf Counter = 5 And Counter < ArrayLength Then
                    'Check if there's a valid connection between the group and the connector
                    If Not IsNothing(HMConnectors.Item(GroupName & "-" & SmallUnitGroups(Counter))) Then
                        ' Rank 5, when it is not the last neighbour, gets an L-shaped route. It
                        ' runs from the main box's right edge at mid-height across to one tenth of
                        ' the main box's width to the right of the neighbour's left edge. It then
                        ' runs vertically to the neighbour's bottom.
                        SingleBoxWidth = (HMBoxes.Item(GroupName, False).Width) / 10
                        VertDiff = (HMBoxes.Item(SmallUnitGroups(Counter), False).Height) / 6
                        With HMConnectors.Item(GroupName & "-" & SmallUnitGroups(Counter))
                            .AutoDraw = False
                            .Visible = True
                            .TempVisible = True
                            .Weight = 2
                            If .LinHeatFlow = 0 Then .LineType = "Dashed"

                            ReDim .PointLocations(1, 2)

                            'find the first box
                            If SmallUnitGroups(Counter).ToUpper <> .BoxStart.ToUpper Then
                                'draw the connection in the usual way
                                .PointLocations(0, 0) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width
                                .PointLocations(1, 0) = HMBoxes.Item(GroupName, False).Top + (HMBoxes.Item(GroupName, False).Height / 2)

                                .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + SingleBoxWidth
                                .PointLocations(1, 1) = HMBoxes.Item(GroupName, False).Top + (HMBoxes.Item(GroupName, False).Height / 2)

                                .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + SingleBoxWidth
                                .PointLocations(1, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height

                                ' The label share is the horizontal run from the main box over the
                                ' whole path. In the reversed form below, it is the vertical leg
                                ' from the neighbour.
                                TotConnLeng = Abs(.PointLocations(1, 2) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 0) - .PointLocations(0, 1))
                                DotConnLeng = (Abs(.PointLocations(0, 0) - .PointLocations(0, 1)))

                                .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                            Else
                                'draw the connection in reverse
                                .PointLocations(0, 2) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width
                                .PointLocations(1, 2) = HMBoxes.Item(GroupName, False).Top + (HMBoxes.Item(GroupName, False).Height / 2)

                                .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + SingleBoxWidth
                                .PointLocations(1, 1) = HMBoxes.Item(GroupName, False).Top + (HMBoxes.Item(GroupName, False).Height / 2)

                                .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + SingleBoxWidth
                                .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height

                                TotConnLeng = Abs(.PointLocations(1, 0) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 1) - .PointLocations(0, 2))
                                DotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)))

                                .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                            End If
                        End With
                    End If
                Else
                    'Check if there's a valid connection between the group and the connector
                    If Not IsNothing(HMConnectors.Item(GroupName & "-" & SmallUnitGroups(Counter))) Then
                        ' The remaining cases are the last neighbour at any rank and every rank
                        ' from 6 on. Each gets four points: down from the main box's bottom,
                        ' across at about 2.5 main-box heights below the main top, then vertically
                        ' to the neighbour's bottom, one twelfth of its width in from its left
                        ' edge. The steps are fifths of the main box's width and of the
                        ' neighbour's height.
                        SingleBoxWidth = (HMBoxes.Item(GroupName, False).Width) / 5
                        VertDiff = (HMBoxes.Item(SmallUnitGroups(Counter), False).Height) / 5
                        With HMConnectors.Item(GroupName & "-" & SmallUnitGroups(Counter))
                            .AutoDraw = False
                            .Visible = True
                            .Weight = 2
                            If .LinHeatFlow = 0 Then .LineType = "Dashed"

                            .TempVisible = True
                            ReDim .PointLocations(1, 3)

                            ' When Counter is below 6 in this branch, it equals ArrayLength, so
                            ' both offsets reduce to one step. The drop sits one fifth of the main
                            ' width in from the main box's right edge, and the leg sits one fifth
                            ' of the neighbour height above the 2.5-height line. Example: a main
                            ' top of 160, a main height of 40 and a neighbour height of 40 put the
                            ' leg at 160 + 100 - 8 = 252.
                            If Counter < 6 Then
                                'find the first box
                                If SmallUnitGroups(Counter).ToUpper <> .BoxStart.ToUpper Then
                                    'draw the connection in the usual way
                                    .PointLocations(0, 0) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - (ArrayLength - 1)) * SingleBoxWidth)
                                    .PointLocations(1, 0) = HMBoxes.Item(GroupName, False).Top + HMBoxes.Item(GroupName, False).Height

                                    .PointLocations(0, 1) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - (ArrayLength - 1)) * SingleBoxWidth)
                                    .PointLocations(1, 1) = HMBoxes.Item(GroupName, False).Top + ((HMBoxes.Item(GroupName, False).Height) * 2.5) - ((ArrayLength + 1 - Counter) * VertDiff)

                                    .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 2) = HMBoxes.Item(GroupName, False).Top + ((HMBoxes.Item(GroupName, False).Height) * 2.5) - ((ArrayLength + 1 - Counter) * VertDiff)

                                    .PointLocations(0, 3) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 3) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height

                                    ' The label share here counts the run and the final leg
                                    ' together, which is everything after the first drop.
                                    TotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 1) - .PointLocations(0, 2)) + Abs(.PointLocations(1, 2) - .PointLocations(1, 3)))
                                    DotConnLeng = (Abs(.PointLocations(0, 1) - .PointLocations(0, 2)) + Abs(.PointLocations(1, 2) - .PointLocations(1, 3)))

                                    .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                                Else
                                    'draw the connection in reverse
                                    .PointLocations(0, 3) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - (ArrayLength - 1)) * SingleBoxWidth)
                                    .PointLocations(1, 3) = HMBoxes.Item(GroupName, False).Top + HMBoxes.Item(GroupName, False).Height

                                    .PointLocations(0, 2) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - (ArrayLength - 1)) * SingleBoxWidth)
                                    .PointLocations(1, 2) = HMBoxes.Item(GroupName, False).Top + ((HMBoxes.Item(GroupName, False).Height) * 2.5) - ((ArrayLength + 1 - Counter) * VertDiff)

                                    .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 1) = HMBoxes.Item(GroupName, False).Top + ((HMBoxes.Item(GroupName, False).Height) * 2.5) - ((ArrayLength + 1 - Counter) * VertDiff)

                                    .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height

                                    TotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 1) - .PointLocations(0, 2)) + Abs(.PointLocations(1, 2) - .PointLocations(1, 3)))
                                    ' In the reversed form the share is only the first leg, the
                                    ' vertical from the neighbour's bottom.
                                    DotConnLeng = Abs(.PointLocations(1, 0) - .PointLocations(1, 1))

                                    .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                                End If
                            Else
                                'find the first box
                                If SmallUnitGroups(Counter).ToUpper <> .BoxStart.ToUpper Then
                                    'draw the connection in the usual way
                                    .PointLocations(0, 0) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - 5) * SingleBoxWidth)
                                    .PointLocations(1, 0) = HMBoxes.Item(GroupName, False).Top + HMBoxes.Item(GroupName, False).Height

                                    .PointLocations(0, 1) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - 5) * SingleBoxWidth)
                                    .PointLocations(1, 1) = HMBoxes.Item(GroupName, False).Top + ((HMBoxes.Item(GroupName, False).Height * 2.5) - ((10 - Counter) * VertDiff))

                                    .PointLocations(0, 2) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 2) = HMBoxes.Item(GroupName, False).Top + (((HMBoxes.Item(GroupName, False).Height) * 2.5) - ((10 - Counter) * VertDiff))

                                    .PointLocations(0, 3) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 3) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height

                                    TotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 1) - .PointLocations(0, 2)) + Abs(.PointLocations(1, 2) - .PointLocations(1, 3)))
                                    DotConnLeng = (Abs(.PointLocations(0, 1) - .PointLocations(0, 2)) + Abs(.PointLocations(1, 2) - .PointLocations(1, 3)))

                                    .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                                Else
                                    'draw the connection in reverse
                                    .PointLocations(0, 3) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - 5) * SingleBoxWidth)
                                    .PointLocations(1, 3) = HMBoxes.Item(GroupName, False).Top + HMBoxes.Item(GroupName, False).Height

                                    .PointLocations(0, 2) = HMBoxes.Item(GroupName, False).Left + HMBoxes.Item(GroupName, False).Width - ((Counter - 5) * SingleBoxWidth)
                                    .PointLocations(1, 2) = HMBoxes.Item(GroupName, False).Top + (((HMBoxes.Item(GroupName, False).Height * 2.5) - ((10 - Counter) * VertDiff)))

                                    .PointLocations(0, 1) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 1) = HMBoxes.Item(GroupName, False).Top + ((HMBoxes.Item(GroupName, False).Height * 2.5) - ((10 - Counter) * VertDiff))

                                    .PointLocations(0, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Left + (HMBoxes.Item(SmallUnitGroups(Counter), False).Width / 12)
                                    .PointLocations(1, 0) = HMBoxes.Item(SmallUnitGroups(Counter), False).Top + HMBoxes.Item(SmallUnitGroups(Counter), False).Height

                                    TotConnLeng = (Abs(.PointLocations(1, 0) - .PointLocations(1, 1)) + Abs(.PointLocations(0, 1) - .PointLocations(0, 2)) + Abs(.PointLocations(1, 2) - .PointLocations(1, 3)))
                                    ' As in the branch above, the reversed route measures only the
                                    ' first vertical leg from the neighbour's bottom when placing
                                    ' the label.
                                    DotConnLeng = Abs(.PointLocations(1, 0) - .PointLocations(1, 1))

                                    .TextLocation = (DotConnLeng / TotConnLeng) * 0.9
                                End If
                            End If
                        End With
                    End If
                End If
            Next
        End If
    End Sub

End Class
End Namespace
