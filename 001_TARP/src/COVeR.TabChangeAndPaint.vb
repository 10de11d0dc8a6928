' Event handlers of the COVeR form that rebuild the group and node trees on a tab switch, rename
' groups, paint the picture box, and react to display options. Renaming a group sets
' GroupsChanged; the next switch to a tab other than "Groups" then rebuilds TempTree, gives each
' loaded dataset its own clone of the groups, starts the group calculations and clears the flag.
' The picture box paint shows either the plot with a selection shape or the current layout, and
' the PictureBoxRefreshing flag keeps it from re-entering. The form's paint updates the
' twips-per-pixel values and repaints the picture box, and the display options copy their states
' into flags and replay the TempTree selection.
Imports System.Math

Imports TARP.MathNet.Numerics.Random.MersenneTwister
Imports TARP.tarpSession
Imports TARP.NDimensionalArray.CTypes

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    'Variables to do the picturebox1 stuff

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        Dim Temps As tarpSession.tarpDataSetCollection.tarpDataSet
        Dim NodeArray() As String
        Dim NodeCount As Integer
        Dim NewNode As String
        Dim RuntimeLog As Common.FSO2
        Dim RecheckIndex As Integer

        Dim MinimumTemp As Single

        RuntimeLog = New Common.FSO2

        ' Normal flow runs straight through the Err_Handler label with Err.Number at 0; a runtime
        ' error later in the method jumps back to the label, shows the message and leaves the
        ' handler.
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        ' CoverGUILog is used as a ring of handler names: past its upper bound the index wraps to
        ' 1, so with an upper bound of 100 the entry after slot 100 goes to slot 1.
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "TabControl1_SelectedIndexChanged"


Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in TabControl1_SelectedIndexChanged Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If


        ' The Groups tab gets a fresh GroupList on every visit, with a fixed "Not In Group" root
        ' and a "Groups" root that holds the group hierarchy.
        If TabControl1.SelectedTab.Text = "Groups" Then
            GroupList.Nodes.Clear()
            GroupList.Nodes.Add("Not In Group")
            GroupList.Nodes.Add("Groups")

            ' Groups are added one level at a time for levels 1 to 5, so a group is added only
            ' after the pass for its own level; level-1 groups hang under "Groups", deeper ones
            ' under the tree node named by ParentGroup. Groups with a level outside 1 to 5 are not
            ' shown.
            For i = 1 To 5
                For RecheckIndex = 0 To CoverData.Groups.Count - 1
                    If CoverData.Groups(RecheckIndex).GroupLevel = i Then
                        If i = 1 Then
                            GetNodeFromName("Groups", GroupList, Nothing, False).Nodes.Add(CoverData.Groups(RecheckIndex).GroupName)
                        Else
                            GetNodeFromName(CoverData.Groups(RecheckIndex).ParentGroup, GroupList, Nothing, False).Nodes.Add(CoverData.Groups(RecheckIndex).GroupName)
                        End If
                    End If
                Next
            Next
        Else
            ' The costly rebuild below runs only when groups were edited since the last rebuild,
            ' and GroupsChanged is cleared at its end.
            If GroupsChanged Then
                Dim TimerStart As Long

                ' Running group threads are stopped before the groups are cloned again and the
                ' calculations are restarted below.
                CoverData.KillGroupThreads()


                Temps = CoverData.Temps

                TempTree.Nodes.Clear()
                TempTree.Nodes.Add("Nodes")
                TempTree.Nodes.Add("Groups")

                ' NodeArray collects each distinct submodel name once, starting with room for 101
                ' entries.
                ReDim NodeArray(100)

                'First add the name of the node to a list of node names
                NodeCount = 0
                For RecheckIndex = 0 To Temps.NoNodes - 1
                    If Temps.GetDataPoint(RecheckIndex, 0) < MinimumTemp Then MinimumTemp = Temps.GetDataPoint(RecheckIndex, 0)
                    NewNode = Temps.NodeList(RecheckIndex)
                    ' The submodel is the text before the first "." with a leading "-" removed, so
                    ' "-ABC.12" and "ABC.7" both give "ABC".
                    NewNode = NewNode.Substring(0, NewNode.IndexOf("."))
                    If NewNode.Substring(0, 1) = "-" Then NewNode = NewNode.Substring(1)
                    ' The search leaves j equal to NodeCount only when no match was found, which
                    ' is the test for a new name.
                    Dim j As Integer = NodeCount
                    For j = 0 To NodeCount - 1
                        If NewNode = NodeArray(j) Then Exit For
                    Next j
                    If j = NodeCount Then
                        'found a name that was not on the list
                        If NodeCount > NodeArray.GetUpperBound(0) Then
                            ReDim Preserve NodeArray(NodeCount + 100)
                        End If
                        NodeArray(NodeCount) = NewNode
                        NodeCount += 1
                    End If
                Next RecheckIndex

                ' The array is trimmed to the names actually found; with no names, the bound of -1
                ' leaves an empty array.
                ReDim Preserve NodeArray(NodeCount - 1)
                For RecheckIndex = 0 To NodeCount - 1
                    GetNodeFromName("Nodes", TempTree, Nothing, False).Nodes.Add(NodeArray(RecheckIndex))
                Next

                For RecheckIndex = 0 To Temps.NoNodes - 1
                    ' Entries of the sorted list that are Nothing are skipped; for "ABC.12" the
                    ' node "12" is added under the "ABC" submodel node.
                    NewNode = Temps.NodeListSorted(RecheckIndex)
                    If Not IsNothing(NewNode) Then
                        Dim NewNodeName As String
                        NewNodeName = NewNode.Substring(NewNode.IndexOf(".") + 1)
                        NewNode = NewNode.Substring(0, NewNode.IndexOf("."))
                        If NewNode.Substring(0, 1) = "-" Then NewNode = NewNode.Substring(1)
                        Dim ParentNode As TreeNode = GetNodeFromName(NewNode, TempTree, Nothing, False)
                        ParentNode.Nodes.Add(NewNodeName)
                    End If
                Next RecheckIndex

                TempTree.MakeFullNodeTree(Nothing, 0)

                'Set all nodes to the same level of detail
                Do
                    For RecheckIndex = 0 To TempTree.Nodes(0).Nodes.Count - 1
                        If TempTree.Nodes(0).Nodes(RecheckIndex).Nodes.Count = 0 Then
                            'First node that has no children nodes!
                            For NodeCount = 0 To TempTree.Nodes(0).Nodes.Count - 1
                                TempTree.Nodes(0).Nodes(NodeCount).Nodes.Clear()
                            Next
                            For NodeCount = 0 To Temps.NoNodes - 1
                                NewNode = Temps.NodeListSorted(NodeCount)
                                If Not IsNothing(NewNode) Then
                                    Dim NewNodeName As String
                                    NewNodeName = NewNode.Substring(NewNode.IndexOf(".") + 1)
                                    NewNode = NewNode.Substring(0, NewNode.IndexOf("."))
                                    If NewNode.Substring(0, 1) = "-" Then NewNode = NewNode.Substring(1)
                                    Dim ParentNode As TreeNode = GetNodeFromName(NewNode, TempTree, Nothing, False)
                                    ParentNode.Nodes.Add(NewNodeName)
                                End If
                            Next NodeCount

                            TempTree.MakeFullNodeTree(Nothing, 0)

                            Exit For
                        End If
                    Next
                    ' The For loop ends with RecheckIndex equal to the child count only when it
                    ' found no childless node, so this is the condition that ends the Do loop.
                    If RecheckIndex = TempTree.Nodes(0).Nodes.Count Then Exit Do
                Loop

                ' Temps gets its own clone of the groups and a new parameter collection whose
                ' max/min parameters are built from those cloned groups.
                Temps.LocalGroups = CoverData.Groups.Clone
                Temps.LocalParameters = New tarpSession.tarpParameterCollection
                Temps.LocalParameters.MakeMaxMinParameters(Temps.LocalGroups, True)

                ' Each other dataset that is loaded also gets its own clone of the groups.
                If Not IsNothing(CoverData.Heats) Then CoverData.Heats.LocalGroups = CoverData.Groups.Clone
                If Not IsNothing(CoverData.Conds) Then CoverData.Conds.LocalGroups = CoverData.Groups.Clone
                If Not IsNothing(CoverData.Caps) Then CoverData.Caps.LocalGroups = CoverData.Groups.Clone
                If Not IsNothing(CoverData.EnvHeats) Then CoverData.EnvHeats.LocalGroups = CoverData.Groups.Clone
                If Not IsNothing(CoverData.EqSinks) Then CoverData.EqSinks.LocalGroups = CoverData.Groups.Clone
                If Not IsNothing(CoverData.Backloads) Then CoverData.Backloads.LocalGroups = CoverData.Groups.Clone

                ' The cloned groups fill the "Groups" branch of TempTree.
                Temps.LocalGroups.AddGroupsToTree(TempTree, "Groups", False)

                ' Only the local reference is released; CoverData.Temps still holds the dataset.
                Temps = Nothing

                If IsNothing(CoverData.Temps) = False Then
                    TimerStart = Environment.TickCount()
                    ' The offset added to TimerStart sets a pause before each calculation start;
                    ' with 0 the loop ends at once.
                    Do While Environment.TickCount() < TimerStart + 0
                    Loop
                    ' Group calculations are started separately for each loaded dataset: Temps,
                    ' Heats, Caps, EnvHeats, Backloads and EqSinks.
                    CoverData.StartCalculateGroupTemps()
                End If

                If IsNothing(CoverData.Heats) = False Then
                    TimerStart = Environment.TickCount()
                    Do While Environment.TickCount() < TimerStart + 0
                    Loop
                    CoverData.StartCalculateGroupHeats()
                End If

                If IsNothing(CoverData.Caps) = False Then
                    TimerStart = Environment.TickCount()
                    Do While Environment.TickCount() < TimerStart + 0
                    Loop
                    CoverData.StartCalculateGroupCaps()
                End If

                If IsNothing(CoverData.EnvHeats) = False Then
                    TimerStart = Environment.TickCount()
                    Do While Environment.TickCount() < TimerStart + 0
                    Loop
                    CoverData.StartCalculateGroupEnvHeats()
                End If

                If IsNothing(CoverData.Backloads) = False Then
                    TimerStart = Environment.TickCount()
                    Do While Environment.TickCount() < TimerStart + 0
                    Loop
                    CoverData.StartCalculateGroupBackloads()
                End If

                If IsNothing(CoverData.EqSinks) = False Then
                    TimerStart = Environment.TickCount()
                    Do While Environment.TickCount() < TimerStart + 0
                    Loop
                    CoverData.StartCalculateGroupEqSinks()
                End If

                ' Group heat flows are started only when a TMM network is present in
                ' CoverData.BHF.
                If Not IsNothing(CoverData.BHF.TMMNetwork) Then
                    CoverData.StartMakeGroupHeatFlows()
                End If

                GroupsChanged = False
            End If
        End If


    End Sub

    Private Sub GroupList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles GroupList.AfterLabelEdit
        Dim OldGroupNAme As String
        Dim NewGroupName As String
        Dim RecheckIndex As Integer
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "GroupList_AfterLabelEdit"

Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in GroupList_AfterLabelEdit Method:" & Err.Description)
            Exit Sub
        End If


        ' The old name is read from the node being edited, so this relies on sender being the
        ' TreeView whose selected node is under edit.
        OldGroupNAme = sender.SelectedNode.Text
        ' Label is Nothing when the user cancelled the edit, and then nothing changes.
        NewGroupName = e.Label
        If IsNothing(NewGroupName) Then Exit Sub
        ' The "Not In Group" root cannot be renamed, so the edit is undone.
        If OldGroupNAme = "Not In Group" Then e.CancelEdit = True : Exit Sub
        If OldGroupNAme = NewGroupName Then Exit Sub

        'And make su the new group name dosen't already exist
        For RecheckIndex = 0 To CoverData.Groups.Count - 1
            If CoverData.Groups(RecheckIndex).GroupName = NewGroupName Then Exit For
        Next
        If RecheckIndex <> CoverData.Groups.Count Then e.CancelEdit = True : Exit Sub

        ' The group is renamed through the name indexer, and GroupsChanged makes the next tab
        ' switch rebuild the trees and restart the group calculations.
        CoverData.Groups(OldGroupNAme).GroupName = NewGroupName
        GroupsChanged = True

        'go through and update the parent and fullgroupnames
        For RecheckIndex = 0 To CoverData.Groups.Count - 1
            If CoverData.Groups(RecheckIndex).ParentGroup = OldGroupNAme Then CoverData.Groups(RecheckIndex).ParentGroup = NewGroupName
            If CoverData.Groups(RecheckIndex).FullGroupName = OldGroupNAme Then CoverData.Groups(RecheckIndex).FullGroupName = NewGroupName
            If CoverData.Groups(RecheckIndex).FullGroupName Like "*:" & OldGroupNAme & ":*" Then
                CoverData.Groups(RecheckIndex).FullGroupName = CoverData.Groups(RecheckIndex).FullGroupName.Replace(":" & OldGroupNAme & ":", ":" & NewGroupName & ":")
            End If
            If CoverData.Groups(RecheckIndex).FullGroupName Like OldGroupNAme & ":*" Then
                CoverData.Groups(RecheckIndex).FullGroupName = NewGroupName & ":" & CoverData.Groups(RecheckIndex).FullGroupName.Substring(OldGroupNAme.Length + 1)
            End If
            If CoverData.Groups(RecheckIndex).FullGroupName Like "*:" & OldGroupNAme Then
                CoverData.Groups(RecheckIndex).FullGroupName = CoverData.Groups(RecheckIndex).FullGroupName.Substring(0, CoverData.Groups(RecheckIndex).FullGroupName.LastIndexOf(":" & OldGroupNAme)) & ":" & NewGroupName
            End If
        Next
    End Sub


    Private Sub PictureBox1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PictureBox1.Paint
        Dim PartCount As Integer

        On Error GoTo Err_Handler

Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in PictureBox1_Paint Method:" & vbCrLf & Err.Description)
            PictureBoxRefreshing = False
            Exit Sub
        End If

        ' The flag stops a second paint from starting while one is running, and every exit path
        ' clears it again, including the error path, so later paints are not blocked.
        If PictureBoxRefreshing = True Then Exit Sub
        PictureBoxRefreshing = True

        ' The pen is disposed on each exit path below, and once more when it is replaced by the
        ' dashed pen.
        Dim tPen As Pen = New Pen(Color.Red, 1)

        If ShowingPlot Then
            CoverPlot.DrawPlot(e.Graphics)
            ' With no second corner in WindowP1 or WindowP2, only the plot is drawn.
            If WindowP1 = "" Then
                tPen.Dispose()
                PictureBoxRefreshing = False
                Exit Sub
            End If
            If WindowP2 = "" Then
                tPen.Dispose()
                PictureBoxRefreshing = False
                Exit Sub
            End If
            ' WindowP1 and WindowP2 each hold a point as "x,y".
            Dim P1 As String() = ParseString(WindowP1, ",", PartCount, True)
            'Error CHecking
            If PartCount <> 2 Then Stop
            Dim p2 As String() = ParseString(WindowP2, ",", PartCount, True)
            If PartCount <> 2 Then
                tPen.Dispose()
                PictureBoxRefreshing = False
                Exit Sub
            End If
            Dim x As Single
            Dim y As Single
            Dim w As Single
            Dim h As Single
            ' The smaller coordinate becomes the corner and the difference becomes the width or
            ' height.
            If P1(0) < p2(0) Then
                x = P1(0)
                w = CSng(p2(0)) - CSng(P1(0))
            Else
                x = p2(0)
                w = CSng(P1(0)) - CSng(p2(0))
            End If
            If P1(1) < p2(1) Then
                y = P1(1)
                h = CSng(p2(1)) - CSng(P1(1))
            Else
                y = p2(1)
                h = CSng(P1(1)) - CSng(p2(1))
            End If

            'So shapes are always selectable even if dragged to negative space
            If w < 0 Then
                x += w
                w = Math.Abs(w)
            End If
            If h < 0 Then
                y += h
                h = Math.Abs(h)
            End If

            ' With Ctrl held, a black dashed line (6 pixels on, 6 off) is drawn between the two
            ' points; with Alt held, nothing is drawn; otherwise a red rectangle is drawn.
            If CtrlDown = True Then
                tPen.Dispose()
                tPen = New Pen(Color.Black, 1)
                tPen.DashStyle = Drawing2D.DashStyle.Dash
                Dim dashValues() As Single = {6, 6}
                tPen.DashPattern = dashValues
                e.Graphics.DrawLine(tPen, CSng(P1(0)), CSng(P1(1)), CSng(p2(0)), CSng(p2(1)))
            ElseIf AltDown Then
                'The Mouse Is moved beyond the start point, so don'e draw any selection rectangle
            Else
                e.Graphics.DrawRectangle(tPen, x, y, w, h)
            End If
            tPen.Dispose()
            PictureBoxRefreshing = False
            Exit Sub
        Else
            ' Without a plot, the layout of CurrentGHM is drawn, if there is one.
            If Not IsNothing(CurrentGHM) Then CurrentGHM.DrawLayout(e.Graphics)
        End If

        tPen.Dispose()
        PictureBoxRefreshing = False
    End Sub

    Private Sub COVeR_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim dpi As Single = e.Graphics.DpiX
        Dim dpiY As Single = e.Graphics.DpiY

        On Error GoTo Err_Handler

Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in COVeR_Paint Method:" & vbCrLf & Err.Description)

            Exit Sub
        End If
        ' A logical inch is 1440 twips, so at 96 dpi each pixel is 15 twips.
        TwipsPerPixelX = 1440 / dpi
        TwipsPerPixelY = 1440 / dpiY

        ' Every paint of the form also repaints the picture box at once, so it picks up the new
        ' twips values.
        PictureBox1.Refresh()
    End Sub

    Private Sub ShowT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowT.CheckedChanged, ShowG.CheckedChanged, ShowQ.CheckedChanged, MinPercentageValue.TextChanged, MinHeatValue.TextChanged, ShowRadMap.CheckedChanged, SortByValue.SelectedIndexChanged
        On Error GoTo Err_Handler

        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex += 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1
        CoverGUILog(CoverGUIIndex) = "ShowT_CheckChanged"


Err_Handler:

        If Err.Number <> 0 Then
            MsgBox("Error in ShowT_CheckedChanged Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If


        ' One handler serves all of the display options, including the minimum value and sort
        ' controls, and the four checkbox states are copied into flags each time.
        ShowBij = ShowRadMap.Checked
        ShowTemperatures = ShowT.Checked
        ShowConductances = ShowG.Checked
        ShowHeatFlows = ShowQ.Checked

        If Not IsNothing(TempTree) Then
            If Not IsNothing(TempTree.SelectedNode) Then
                Dim tempArgs As New TreeViewEventArgs(TempTree.SelectedNode)

                ' The remembered selection values are blanked so that the replayed selection
                ' starts from no earlier selection.
                LastTempTreeNodeSelection = ""
                LastTempTreeSubmodelSelection = ""
                LastTempTreeSuperGroupSelection = ""
                LastTempTreeGroupSelection = ""
                LastTempTreeGroupLevel = 0
                ' The current TempTree selection is replayed through its AfterSelect handler with
                ' made-up event args, so the view is rebuilt with the new options.
                TempTree_AfterSelect(TempTree, tempArgs)
            End If
        End If

    End Sub

End Class
End Namespace
