Imports System.IO.Compression
Imports VB = Microsoft.VisualBasic

Namespace TARP
    Partial Public Class COVeR
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' When e is Nothing the body replays the remembered selection instead of reading the tree.
        ''' Otherwise it reads sender late-bound (SelectedNode, Tag, Name), and the Select Case on
        ''' sender.Name makes a tree named HeatTree or CapTree resolve node indices against its own
        ''' dataset rather than the temperatures.
        ''' </summary>
        Private Sub TempTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TempTree.AfterSelect

            Dim CurNode As String
            Dim CurSubmodel As String
            Dim CurGroup As String
            ' The group level is the number of backslashes in the node's full tree path: 1 for a
            ' direct child of Groups, 2 for its child, and so on. Only levels 1 to 5 map to a
            ' canvas below.
            Dim CurGroupLevel As Byte
            Dim CurSuperGroup As String
            Dim CurSuperGroupLevel As Byte            'Supergroup Level
            ' -1 means no node index was found in the dataset of the tree that raised the event. A
            ' node is plotted only when this holds a real index.
            Dim CurTempNode As Integer                'Temperature Node Number
            Dim Bij As String
            Dim Bij1 As String
            Dim TmpHeatFlows() As String
            Dim HeatDataHdrs() As String
            Dim HDTime() As String
            Dim TextMatrix(6, 500) As String
            Dim NoColumns As Integer
            Dim HeatFlowColumns() As Windows.Forms.DataGridViewTextBoxColumn
            Dim HeatTS(,) As Single
            Dim SortedTS(,) As String
            Dim tIndex As Integer
            Dim StartCol As Integer
            Dim EndCol As Integer
            ' -1 means no environment heat entry matched the selected group. The heat-to-SPACE
            ' adjustments test it, and it keeps the last search result from one grid row to the
            ' next.
            Dim EnvGroupIndex As Integer = -1
            Dim NullVal As String
            Dim PlotProgress As String
            Dim GoodData As Boolean
            Dim GoodHeatFlows As Boolean
            Dim GoodEnvHeats As Boolean
            Dim NodeQuery As Integer
            ' Collects the elapsed seconds of each stage as text, one line per stage.
            Dim FtnStr As String = ""
            Dim index As Integer
            Dim CurSelectionIndex As Integer
            ' 0 gives a list over all timesteps, 1 a list cut down to the selected timestep's
            ' columns, and above 1 a group matrix. It comes from the ShowMatrixHeatFlows
            ' preference but is forced to 0 for nodes or when no timestep row is selected.
            Dim CurSelType As Byte
            Dim cIdx As Integer
            Dim CurrentTimeIndex As Integer
            Dim ColumnGroup As String
            Dim StartTime As Long
            Dim RowIndex As Integer
            Dim ColIndex As Integer
            Dim C As Integer
            Dim i As Integer
            Dim BijHdr As String
            Dim TimeIndex As Integer

            ' Setting a tree selection or grid cell from inside this method can raise the event
            ' again. The flag turns such nested calls into no-ops, so every exit path must reset
            ' it, or later selections are ignored.
            If StillInTempTreeSelect = True Then Exit Sub
            StillInTempTreeSelect = True

            ' From here any run-time error jumps to ErrHandler, which reports the error with the
            ' last PlotProgress text.
            On Error GoTo ErrHandler

            ' CoverGUILog is used as a ring buffer of recent GUI actions. The index starts at 1
            ' and wraps back to 1 after the upper bound, so this code never writes slot 0. With an
            ' upper bound of 50, for example, the entries cycle through 1 to 50.
            If VB.IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
            CoverGUIIndex = CoverGUIIndex + 1
            If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

            ' The selected node's text is logged when there is one, so the log shows which entry
            ' triggered the call.
            If VB.IsNothing(sender) OrElse VB.IsNothing(sender.selectednode) Then CoverGUILog(CoverGUIIndex) = "TempTree_AfterSelect" Else CoverGUILog(CoverGUIIndex) = "TempTree_AfterSelect: " & sender.selectednode.text

' The label sits in the normal path. On the first pass Err.Number is 0 and execution falls
' through, and after a raised error control lands here and the method exits.
ErrHandler:
            ' ResumeLayout balances the SuspendLayout done before the grid fill if the error
            ' struck after it. The guard is cleared so the next selection still runs.
            If Err.Number <> 0 Then MsgBox("Error in TempTree_AfterSelect Method:" & vbCrLf & Err.Description & vbCrLf & "Progress:" & PlotProgress) : HeatFlowGrid.ResumeLayout() : StillInTempTreeSelect = False : Exit Sub

            ' DateTime ticks are 100 ns, so the differences below divided by 10,000,000 give
            ' seconds. For example, 25,000,000 ticks is logged as 2.5.
            StartTime = Now.Ticks
            PlotProgress = "Determining type of object selected"
            CurTempNode = -1
            CurNode = ""
            CurSubmodel = ""
            CurGroup = ""
            CurGroupLevel = 0
            ' The local starts at 0 on each call, so supergroup handling defaults to level 1
            ' unless the tree path or the remembered state sets another level.
            If CurSuperGroupLevel = 0 Then CurSuperGroupLevel = 1

            ' Replay path: the selection is rebuilt from the LastTempTree* fields instead of the
            ' tree. It does not pass through the repeat checks or update CurNodeOrGroup and
            ' CurSelectionType, so those keep their earlier values.
            If VB.IsNothing(e) And Not VB.IsNothing(sender) Then

                CurNode = LastTempTreeNodeSelection
                CurSubmodel = LastTempTreeSubmodelSelection
                CurGroup = LastTempTreeGroupSelection
                CurGroupLevel = LastTempTreeGroupLevel
                CurSuperGroup = LastTempTreeSuperGroupSelection
                CurSuperGroupLevel = LastTempTreeSuperGroupLevel
                ' Group levels 1 to 5 pick the Major, Minor, Sub, Sub2 or Sub3 canvas, and
                ' supergroup levels pick the matching Super canvas. A group wins over a
                ' supergroup, and a level outside 1 to 5 leaves CurrentGHM unchanged.
                If CurGroup <> "" And CurGroupLevel = 1 Then CurrentGHM = MajorGHM _
              Else If CurGroup <> "" And CurGroupLevel = 2 Then CurrentGHM = MinorGHM _
              Else If CurGroup <> "" And CurGroupLevel = 3 Then CurrentGHM = SubGHM _
              Else If CurGroup <> "" And CurGroupLevel = 4 Then CurrentGHM = Sub2GHM _
              Else If CurGroup <> "" And CurGroupLevel = 5 Then CurrentGHM = Sub3GHM _
              Else If CurSuperGroup <> "" And CurSuperGroupLevel = 1 Then CurrentGHM = MajorSuperGHM _
              Else If CurSuperGroup <> "" And CurSuperGroupLevel = 2 Then CurrentGHM = MinorSuperGHM _
              Else If CurSuperGroup <> "" And CurSuperGroupLevel = 3 Then CurrentGHM = SubSuperGHM _
              Else If CurSuperGroup <> "" And CurSuperGroupLevel = 4 Then CurrentGHM = Sub2SuperGHM _
              Else If CurSuperGroup <> "" And CurSuperGroupLevel = 5 Then CurrentGHM = Sub3SuperGHM
            Else

                ' A root entry such as Nodes or Groups has no parent, so clicking a root ends the
                ' call here with nothing plotted.
                If VB.IsNothing(sender) Then StillInTempTreeSelect = False : Exit Sub
                If VB.IsNothing(sender.SelectedNode) Then StillInTempTreeSelect = False : Exit Sub
                If VB.IsNothing(sender.SelectedNode.Parent) Then StillInTempTreeSelect = False : Exit Sub

                ' The entity type is read from the tree position. A child of Nodes is a submodel,
                ' a child of Groups is a level-1 group, and a grandchild of Nodes is a node. The
                ' order of these tests matters, because a direct child of Groups would also match
                ' the Groups\* pattern further down.
                If sender.SelectedNode.Parent.Text = "Nodes" Then
                    CurSubmodel = sender.SelectedNode.Text
                ElseIf sender.SelectedNode.Parent.Text = "Groups" Then
                    CurGroup = sender.SelectedNode.Text
                    CurGroupLevel = 1
                ElseIf Not VB.IsNothing(sender.SelectedNode.Parent.parent) AndAlso sender.selectednode.parent.parent.text = "Nodes" Then
                    ' A node is named submodel.node. Selecting 42 under MAIN under Nodes, for
                    ' example, gives MAIN.42, which is the form GetNodeIndex is given below.
                    CurNode = sender.SelectedNode.Parent.Text & "." & sender.SelectedNode.Text
                ElseIf sender.selectednode.fullpath Like "Groups\*" Then
                    For index = 0 To CoverData.Groups.Count - 1
                        If sender.selectednode.text = CoverData.Groups(index).GroupName Then
                            CurGroup = sender.SelectedNode.Text
                            CurGroupLevel = SubstringCount(sender.selectednode.fullpath, "\")
                            Exit For
                        End If
                    Next
                    ' If the loop ran to the end without a match, index equals the group count,
                    ' and the entry's bare text is treated as a node name with no submodel prefix.
                    If index = CoverData.Groups.Count Then CurNode = sender.SelectedNode.Text
                ElseIf sender.selectednode.fullpath Like "SuperGroups\*" Then
                    For index = 0 To CoverData.Groups.Count - 1
                        If sender.selectednode.text = CoverData.Groups(index).GroupName Then
                            CurSuperGroup = sender.SelectedNode.Text
                            CurSuperGroupLevel = SubstringCount(sender.selectednode.fullpath, "\")
                            Exit For
                        End If
                    Next
                End If

                ' A tree tagged "Don't Switch" keeps the current canvas. An untagged tree's Tag
                ' converts to an empty string and switches.
                If Not CStr(sender.tag) = "Don't Switch" Then
                    If CurGroup <> "" And CurGroupLevel = 1 Then CurrentGHM = MajorGHM _
                      Else If CurGroup <> "" And CurGroupLevel = 2 Then CurrentGHM = MinorGHM _
                      Else If CurGroup <> "" And CurGroupLevel = 3 Then CurrentGHM = SubGHM _
                      Else If CurGroup <> "" And CurGroupLevel = 4 Then CurrentGHM = Sub2GHM _
                      Else If CurGroup <> "" And CurGroupLevel = 5 Then CurrentGHM = Sub3GHM _
                      Else If CurSuperGroup <> "" And CurSuperGroupLevel = 1 Then CurrentGHM = MajorSuperGHM _
                      Else If CurSuperGroup <> "" And CurSuperGroupLevel = 2 Then CurrentGHM = MinorSuperGHM _
                      Else If CurSuperGroup <> "" And CurSuperGroupLevel = 3 Then CurrentGHM = SubSuperGHM _
                      Else If CurSuperGroup <> "" And CurSuperGroupLevel = 4 Then CurrentGHM = Sub2SuperGHM _
                      Else If CurSuperGroup <> "" And CurSuperGroupLevel = 5 Then CurrentGHM = Sub3SuperGHM
                End If

                ' A group stores 1 + level (a level-3 group gives 4) and a supergroup stores 10 +
                ' level (11 to 15). These values are passed on to the matrix builders and tested
                ' at the end of the method.
                If CurSubmodel <> "" Then
                    CurNodeOrGroup = CurSubmodel
                    CurSelectionType = tarpSelectionType.TARPSub
                ElseIf CurGroup <> "" Then
                    CurNodeOrGroup = CurGroup
                    CurSelectionType = 1 + CurGroupLevel
                ElseIf CurSuperGroup <> "" Then
                    CurNodeOrGroup = CurSuperGroup
                    CurSelectionType = 10 + CurSuperGroupLevel
                Else
                    CurNodeOrGroup = CurNode
                    CurSelectionType = tarpSelectionType.TARPNode
                End If

                ' The node index is looked up in the dataset of the tree that raised the event. A
                ' sender with any other name leaves CurTempNode at -1.
                Select Case sender.name
                    Case "TempTree"
                        If CurNode <> "" Then CurTempNode = CoverData.Temps.GetNodeIndex((CurNode))
                    Case "HeatTree"
                        If CurNode <> "" Then CurTempNode = CoverData.Heats.GetNodeIndex((CurNode))
                    Case "CapTree"
                        If CurNode <> "" Then CurTempNode = CoverData.Caps.GetNodeIndex((CurNode))
                End Select

                ' Reselecting the entity already shown ends the call without redrawing. Choosing a
                ' new one clears the other remembered kinds, so going back to an earlier entity
                ' later is processed again.
                If CurNode <> "" Then
                    If CurNode = LastTempTreeNodeSelection Then
                        StillInTempTreeSelect = False : Exit Sub
                    Else
                        LastTempTreeNodeSelection = CurNode
                        LastTempTreeSubmodelSelection = ""
                        LastTempTreeGroupSelection = ""
                        LastTempTreeSuperGroupSelection = ""
                    End If
                End If

                If CurSubmodel <> "" Then
                    If CurSubmodel = LastTempTreeSubmodelSelection Then
                        StillInTempTreeSelect = False : Exit Sub
                    Else
                        LastTempTreeNodeSelection = ""
                        LastTempTreeSubmodelSelection = CurSubmodel
                        LastTempTreeGroupSelection = ""
                        LastTempTreeSuperGroupSelection = ""
                    End If
                End If

                ' Only the group name is compared here, so the remembered level is updated
                ' together with the name.
                If CurGroup <> "" Then
                    If CurGroup = LastTempTreeGroupSelection Then
                        StillInTempTreeSelect = False : Exit Sub
                    Else
                        LastTempTreeNodeSelection = ""
                        LastTempTreeSubmodelSelection = ""
                        LastTempTreeSuperGroupSelection = ""
                        LastTempTreeGroupSelection = CurGroup
                        LastTempTreeGroupLevel = CurGroupLevel
                        ' When canvas linking is checked, the canvas box whose name matches the
                        ' group, ignoring case, becomes the canvas selection, stored in upper
                        ' case.
                        If Not VB.IsNothing(CurrentGHM) And LinkCanvasAndTreeSelection.Checked = True Then
                            For index = 0 To CurrentGHM.HMBoxes.Count - 1
                                If CurrentGHM.HMBoxes(index).Name.ToUpper = CurGroup.ToUpper Then CurrentGHM.SelectedType = "Box" : CurrentGHM.SelectedObject = CurGroup.ToUpper : Exit For
                            Next
                        End If
                    End If
                End If

                If CurSuperGroup <> "" Then
                    If CurSuperGroup = LastTempTreeSuperGroupSelection Then
                        StillInTempTreeSelect = False : Exit Sub
                    Else
                        LastTempTreeNodeSelection = ""
                        LastTempTreeSubmodelSelection = ""
                        LastTempTreeGroupSelection = ""
                        LastTempTreeSuperGroupSelection = CurSuperGroup
                        LastTempTreeSuperGroupLevel = CurSuperGroupLevel
                        If Not VB.IsNothing(CurrentGHM) And LinkCanvasAndTreeSelection.Checked = True Then
                            For index = 0 To CurrentGHM.HMBoxes.Count - 1
                                If CurrentGHM.HMBoxes(index).Name.ToUpper = CurSuperGroup.ToUpper Then CurrentGHM.SelectedType = "Box" : CurrentGHM.SelectedObject = CurSuperGroup.ToUpper : Exit For
                            Next
                        End If
                    End If
                End If
            End If

            ' Each FtnStr line records the seconds spent since the previous mark, and StartTime is
            ' reset after each one.
            FtnStr &= vbCrLf & "Determining Selected Entity:" & CStr((Now.Ticks - StartTime) / 10000000)
            StartTime = Now.Ticks

            PlotProgress = "Plotting Submodel Data"

            ' A submodel is plotted only if the temperature data has a local submodel list. The
            ' five series cover temperature, its min and max, heat and capacitance, with the first
            ' three drawn against the temperature scale.
            If CurSubmodel <> "" And Not VB.IsNothing(CoverData.Temps.LocalSubmodelList) Then

                PlotProgress = "Adding Plot Legend Headers - Submodel"
                ReDim CoverPlot.Series(4)
                CoverPlot.Series(0) = New Plotting.PlotSeries("Sub", "T", CurSubmodel, "Temp", "Solid", "Black", False, , True)
                CoverPlot.Series(1) = New Plotting.PlotSeries("Sub", "Tmin", CurSubmodel, "Tmin", "Dashed", "Blue", False, , True)
                CoverPlot.Series(2) = New Plotting.PlotSeries("Sub", "Tmax", CurSubmodel, "Tmax", "Dashed", "Red", False, , True)
                CoverPlot.Series(3) = New Plotting.PlotSeries("Sub", "Q", CurSubmodel, "Heat", "Solid", "Red")
                CoverPlot.Series(4) = New Plotting.PlotSeries("Sub", "C", CurSubmodel, "Cap", "Solid", "BrightGreen")
                CoverPlot.PlotTitle = CurSubmodel

                ' If any of status bits 2, 4 or 8 is set, the call ends before GeneratePlotData.
                ' The series and title set above stay in CoverPlot.
                If (CoverData.QueryThreads() And 2) = 2 _
            Or (CoverData.QueryThreads() And 4) = 4 _
            Or (CoverData.QueryThreads() And 8) = 8 Then StillInTempTreeSelect = False : Exit Sub

                CoverPlot.GeneratePlotData(0.001, "Type then Heat")

            ElseIf CurGroup <> "" Then

                PlotProgress = "Adding Plot Legend Headers - Group"
                ReDim CoverPlot.Series(7)
                ' The label is indented by two spaces per level below 1, so a level-3 group named
                ' A is passed as four spaces followed by A. The supergroup branch builds the same
                ' eight series the same way.
                CoverPlot.Series(0) = New Plotting.PlotSeries("Grp", "T", Space((CurGroupLevel - 1) * 2) & CurGroup, "Temp", "Solid", "Black", False, , True)
                CoverPlot.Series(1) = New Plotting.PlotSeries("Grp", "Tmin", Space((CurGroupLevel - 1) * 2) & CurGroup, "Tmin", "Dashed", "Blue", False, , True)
                CoverPlot.Series(2) = New Plotting.PlotSeries("Grp", "Tmax", Space((CurGroupLevel - 1) * 2) & CurGroup, "Tmax", "Dashed", "Red", False, , True)
                CoverPlot.Series(3) = New Plotting.PlotSeries("Grp", "Q", Space((CurGroupLevel - 1) * 2) & CurGroup, "Heat", "Solid", "Red")
                CoverPlot.Series(4) = New Plotting.PlotSeries("Grp", "C", Space((CurGroupLevel - 1) * 2) & CurGroup, "Cap", "Solid", "BrightGreen")
                CoverPlot.Series(5) = New Plotting.PlotSeries("Grp", "Env", Space((CurGroupLevel - 1) * 2) & CurGroup, "Env", "Dashed", "Turquoise")
                CoverPlot.Series(6) = New Plotting.PlotSeries("Grp", "BL", Space((CurGroupLevel - 1) * 2) & CurGroup, "BL", "Dashed", "Orange")
                CoverPlot.Series(7) = New Plotting.PlotSeries("Grp", "Snk", Space((CurGroupLevel - 1) * 2) & CurGroup, "Sink", "Solid", "Orange", False)
                CoverPlot.PlotTitle = CurGroup

                ' And binds tighter than Or, so this exits when bit 16, 32, 256 or 512 is set, or
                ' when bits 64 and 128 are both set. Bit 64 alone does not stop plotting.
                If (CoverData.QueryThreads() And 16) = 16 _
            Or (CoverData.QueryThreads() And 32) = 32 _
            Or (CoverData.QueryThreads() And 64) = 64 _
            And (CoverData.QueryThreads() And 128) = 128 _
            Or (CoverData.QueryThreads() And 256) = 256 _
            Or (CoverData.QueryThreads() And 512) = 512 Then StillInTempTreeSelect = False : Exit Sub

                CoverPlot.GeneratePlotData(0.001, "Type then Heat")

            ElseIf CurSuperGroup <> "" Then

                PlotProgress = "Adding Plot Legend Headers - Group"
                ReDim CoverPlot.Series(7)
                CoverPlot.Series(0) = New Plotting.PlotSeries("Grp", "T", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Temp", "Solid", "Black", False, , True)
                CoverPlot.Series(1) = New Plotting.PlotSeries("Grp", "Tmin", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Tmin", "Dashed", "Blue", False, , True)
                CoverPlot.Series(2) = New Plotting.PlotSeries("Grp", "Tmax", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Tmax", "Dashed", "Red", False, , True)
                CoverPlot.Series(3) = New Plotting.PlotSeries("Grp", "Q", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Heat", "Solid", "Red")
                CoverPlot.Series(4) = New Plotting.PlotSeries("Grp", "C", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Cap", "Solid", "BrightGreen")
                CoverPlot.Series(5) = New Plotting.PlotSeries("Grp", "Env", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Env", "Dashed", "Turquoise")
                CoverPlot.Series(6) = New Plotting.PlotSeries("Grp", "BL", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "BL", "Dashed", "Orange")
                CoverPlot.Series(7) = New Plotting.PlotSeries("Grp", "Snk", Space((CurSuperGroupLevel - 1) * 2) & CurSuperGroup, "Sink", "Solid", "Orange", False)
                CoverPlot.PlotTitle = CurSuperGroup

                If (CoverData.QueryThreads() And 16) = 16 _
            Or (CoverData.QueryThreads() And 32) = 32 _
            Or (CoverData.QueryThreads() And 64) = 64 _
            And (CoverData.QueryThreads() And 128) = 128 _
            Or (CoverData.QueryThreads() And 256) = 256 _
            Or (CoverData.QueryThreads() And 512) = 512 Then StillInTempTreeSelect = False : Exit Sub

                CoverPlot.GeneratePlotData(0.001, "Type then Heat")

            Else

                ' A node is plotted only when both a name and an index exist. Any other unresolved
                ' selection ends the call here.
                If CurTempNode <> -1 And CurNode <> "" Then

                    PlotProgress = "Adding Plot Legend Headers - Node"
                    ReDim CoverPlot.Series(5)
                    CoverPlot.Series(0) = New Plotting.PlotSeries("Nod", "T", CurNode, "Temp", "Solid", "Black", False, , True)
                    CoverPlot.Series(1) = New Plotting.PlotSeries("Nod", "Q", CurNode, "Heat", "Solid", "Red")
                    CoverPlot.Series(2) = New Plotting.PlotSeries("Nod", "C", CurNode, "Cap", "Solid", "BrightGreen")
                    CoverPlot.Series(3) = New Plotting.PlotSeries("Nod", "Env", CurNode, "Env", "Dashed", "Turquoise")
                    CoverPlot.Series(4) = New Plotting.PlotSeries("Nod", "BL", CurNode, "BL", "Dashed", "Orange")
                    CoverPlot.Series(5) = New Plotting.PlotSeries("Nod", "Snk", CurNode, "Sink", "Solid", "Orange", False)
                    CoverPlot.PlotTitle = CurNode

                    CoverPlot.GeneratePlotData(0.001, "Type then Heat")
                Else
                    StillInTempTreeSelect = False : Exit Sub
                End If

            End If

            ' PlotDataGrid is filled from CoverPlot. Its data rows start at row 6, which is why
            ' the row index minus 6 is used as the timestep index throughout this method.
            CoverPlot.UpdatePlotDataGrid(PlotDataGrid)

            'Assume Good Data
            GoodData = True
            ' If the first or the last data row holds NaN or ±Infinity in column 2, the axes are
            ' not defined and PictureBox1 is not redrawn, so the previous picture stays. The check
            ' needs at least three columns.
            If PlotDataGrid.ColumnCount > 2 Then
                If PlotDataGrid.Rows(6).Cells(2).Value = "NaN" _
                Or PlotDataGrid.Rows(6).Cells(2).Value = "-Infinity" _
                Or PlotDataGrid.Rows(6).Cells(2).Value = "Infinity" Then
                    GoodData = False
                End If
                If PlotDataGrid.Rows(PlotDataGrid.RowCount - 1).Cells(2).Value = "NaN" _
                Or PlotDataGrid.Rows(PlotDataGrid.RowCount - 1).Cells(2).Value = "-Infinity" _
                Or PlotDataGrid.Rows(PlotDataGrid.RowCount - 1).Cells(2).Value = "Infinity" Then
                    GoodData = False
                End If
            End If

            PlotProgress = "Defining Plot"
            ' The title is set again from CurNodeOrGroup, which on the replay path still holds the
            ' previous selection's value.
            CoverPlot.PlotTitle = CurNodeOrGroup
            If GoodData = True Then
                CoverPlot.DefinePlotAxes(PlotX1, PlotX2, PlotY1, PlotY2, , , PlotXSub, PlotYSub)
                PlotProgress = "Refreshing PictureBox1"
                PictureBox1.Refresh()
                PlotProgress = "PictureBox1 Refreshed"
            End If

            FtnStr &= vbCrLf & "PlotDataGrid Complete:" & CStr((Now.Ticks - StartTime) / 10000000)
            StartTime = Now.Ticks

            ' A network with fewer than two conductors has no heat flow table, so only the plot is
            ' updated.
            If CoverData.BHF.TMMNetwork.tmmConductors.Count < 2 Then
                StillInTempTreeSelect = False
                Exit Sub
            End If

            PlotProgress = "Checking HeatFlow Thread Completion Status"
            GoodHeatFlows = False
            GoodEnvHeats = False

            'Check if Heats are already done for nodes, submodels, groups, and supergroups
            NodeQuery = CoverData.QueryThreads()
            If CurNode <> "" Then If (NodeQuery And 1) = 1 Then GoodHeatFlows = True

            If CurSubmodel <> "" Then
                GoodHeatFlows = False
                ' By De Morgan this is true when bit 2, bit 4 or bit 1024 is set. NodeQuery = 4
                ' gives True, and NodeQuery = 1 gives False.
                If Not ((NodeQuery And 2) <> 2 _
                AndAlso (NodeQuery And 4) <> 4) OrElse (NodeQuery And 1024) = 1024 Then GoodHeatFlows = True
            End If

            If CurGroup <> "" Then
                GoodHeatFlows = False
                ' True when bit 16, bit 32 or bit 2048 is set. Supergroups use the same test. The
                ' grid rebuild further down runs only while GoodHeatFlows stays False.
                If Not ((NodeQuery And 16) <> 16 _
                AndAlso (NodeQuery And 32) <> 32) OrElse (NodeQuery And 2048) = 2048 Then GoodHeatFlows = True
            End If

            If CurSuperGroup <> "" Then
                GoodHeatFlows = False
                If Not ((NodeQuery And 16) <> 16 _
                AndAlso (NodeQuery And 32) <> 32) OrElse (NodeQuery And 2048) = 2048 Then GoodHeatFlows = True
            End If

            'Check if Env Heats are already done for nodes, submodels, groups, and supergroups
            If CurNode <> "" Then
                If (NodeQuery And 1) = 1 Then GoodEnvHeats = True
            End If

            If CurSubmodel <> "" Then
                GoodEnvHeats = False
                ' For submodels, GoodEnvHeats is true when bit 1, 2 or 4 is set. For groups and
                ' supergroups, it is true when bit 1, 16 or 32 is set.
                If Not ((NodeQuery And 1) <> 1 _
                AndAlso (NodeQuery And 2) <> 2) OrElse (NodeQuery And 4) = 4 Then GoodEnvHeats = True
            End If

            If CurGroup <> "" Then
                GoodEnvHeats = False
                If Not ((NodeQuery And 1) <> 1 _
                AndAlso (NodeQuery And 16) <> 16) OrElse (NodeQuery And 32) = 32 Then GoodEnvHeats = True
            End If

            If CurSuperGroup <> "" Then
                GoodEnvHeats = False
                If Not ((NodeQuery And 1) <> 1 _
                AndAlso (NodeQuery And 16) <> 16) OrElse (NodeQuery And 32) = 32 Then GoodEnvHeats = True
            End If

            PlotProgress = "Heat Flows Done - Initializing Data"

            HeatFlowGrid.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

            EndCol = 0
            ' There are 5 fixed columns plus one block of timesteps for each enabled kind. With 10
            ' timesteps, and temperatures and heat flows shown, this gives 25.
            NoColumns = 5
            PlotProgress = "Heat Flows Done - Initializing Data - TempColIndex"
            If ShowTemperatures = True Then NoColumns = NoColumns + CoverData.Temps.NoTimesteps
            PlotProgress = "Heat Flows Done - Initializing Data - CondColIndex"
            If ShowConductances = True Then NoColumns = NoColumns + CoverData.Temps.NoTimesteps
            PlotProgress = "Heat Flows Done - Initializing Data - HeatColIndex"
            If ShowHeatFlows = True Then NoColumns = NoColumns + CoverData.Temps.NoTimesteps
            PlotProgress = "Heat Flows Done - Initializing Data - Redimensioning"
            ReDim TextMatrix(NoColumns, 500)
            PlotProgress = "Heat Flows Done - Initializing Data - TextMatrix"
            ReDim TmpHeatFlows(NoColumns)
            PlotProgress = "Heat Flows Done - Initializing Data - HeatFlowHeaders"
            ReDim HeatDataHdrs(NoColumns)
            PlotProgress = "Heat Flows Done - Initializing Data - TimeStepHeaders"
            ReDim HDTime(NoColumns)
            PlotProgress = "Heat Flows Done - Initializing Data - HeatFlowTempSource"

            FtnStr &= vbCrLf & "HeatData Initialization:" & CStr((Now.Ticks - StartTime) / 10000000)
            StartTime = Now.Ticks

            ' The current plot-grid row gives the timestep. Row 9 is timestep 3, and a header row
            ' gives a negative value, which the next line turns into the full list view.
            CurSelectionIndex = PlotDataGrid.CurrentCell.RowIndex - 6
            CurSelType = tarpSession.tarpPreference.ShowMatrixHeatFlows

            If CurSelectionIndex < 0 Then CurSelType = 0
            If CurNode <> "" Then CurSelType = 0

            ' The whole table rebuild, up to ResumeLayout, sits inside this test.
            If GoodHeatFlows = False Then

                PlotProgress = "Heat Flows Calculations - Done Calculating"

                If CurSubmodel <> "" Then
                    ' Each kind of entity can have heat flow calculation switched off. In that
                    ' case the call ends after plotting and the old grid stays.
                    If HFCalculateSubmodels = False Then StillInTempTreeSelect = False : Exit Sub
                    PlotProgress = "Setting HeatFlows (Done Calculating) for Submodel: " & CurSubmodel
                    ' The matrix is built before the table data. A group passes CurSelectionType -
                    ' 1, which is its level, while the supergroup call below passes the full 10 +
                    ' level value.
                    If CurSelType > 0 Then CoverData.BHF.MakeHeatFlowMatrix(CurSelectionType - 1, CurSelectionIndex)
                    CoverData.BHF.SetHeatFlowData("", CurSubmodel, "", 0, SortByValue.Text, MinHeatValue.Text, , CurSelType)
                    FtnStr &= vbCrLf & "Setting Submodel HeatFlow Data:" & CStr((Now.Ticks - StartTime) / 10000000)
                    StartTime = Now.Ticks
                ElseIf CurGroup <> "" Then
                    If HFCalculateGroups = False Then StillInTempTreeSelect = False : Exit Sub
                    PlotProgress = "Setting HeatFlows (Done Calculating) for Group: " & CurGroup
                    If CurSelType > 0 Then CoverData.BHF.MakeHeatFlowMatrix(CurSelectionType - 1, CurSelectionIndex)
                    CoverData.BHF.SetHeatFlowData("", "", CurGroup, CurGroupLevel, SortByValue.Text, MinHeatValue.Text, , CurSelType)
                    FtnStr &= vbCrLf & "Setting Group HeatFlow Data:" & CStr((Now.Ticks - StartTime) / 10000000)
                    StartTime = Now.Ticks
                ElseIf CurSuperGroup <> "" Then
                    If HFCalculateGroups = False Then StillInTempTreeSelect = False : Exit Sub
                    ' The supergroup branch reuses the group progress text.
                    PlotProgress = "Setting HeatFlows (Done Calculating) for Group: " & CurGroup
                    If CurSelType > 0 Then CoverData.BHF.MakeHeatFlowMatrixSuper(CurSelectionType, CurSelectionIndex)
                    CoverData.BHF.SetHeatFlowDataSuper("", "", CurSuperGroup, CurSuperGroupLevel, SortByValue.Text, MinHeatValue.Text, , CurSelType)
                    FtnStr &= vbCrLf & "Setting Group HeatFlow Data:" & CStr((Now.Ticks - StartTime) / 10000000)
                    StartTime = Now.Ticks
                ElseIf CurTempNode <> -1 And CurNode <> "" Then
                    If HFCalculateNodes = False Then StillInTempTreeSelect = False : Exit Sub
                    PlotProgress = "Setting HeatFlows (Done Calculating) for Node: " & CurNode
                    CoverData.BHF.SetHeatFlowData(CurNode, "", "", 0, SortByValue.Text, MinHeatValue.Text, , 0)
                    FtnStr &= vbCrLf & "Setting Node HeatFlow Data:" & CStr((Now.Ticks - StartTime) / 10000000)
                    StartTime = Now.Ticks
                End If

                ' Matrix views need every group column filled with its temperature and heat at the
                ' selected timestep, taken from the local group series.
                If CurSelType > 1 And CurSelectionIndex >= 0 And CurGroup <> "" Then

                    PlotProgress = "Assigning Matrix temps and Heats"

                    'Find the Index of The Temp and Heat Columns Selected
                    CurSelectionIndex = PlotDataGrid.CurrentCell.RowIndex - 6

                    ' Matrix columns start at 2. Row 9 of each column holds the group name, and
                    ' the code pairs column tIndex with row tIndex + 8, so column 2 goes with row
                    ' 10.
                    For tIndex = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1)

                        Bij = CoverData.BHF.HeatFlowData(9, tIndex)

                        'Find Temp
                        For cIdx = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                            ' LocalGroupLevel is compared with CurGroupLevel - 1, so a level-2
                            ' selection matches entries stored with level 1.
                            If Bij = CoverData.Temps.LocalGroupList(cIdx) And CurGroupLevel - 1 = CoverData.Temps.LocalGroupLevel(cIdx) Then
                                ' The temperature goes both to row 8 of the column and to column 0
                                ' of the paired row, so the group shows it as both a column header
                                ' and a row header.
                                CoverData.BHF.HeatFlowData(8, tIndex) = CoverData.Temps.LocalGroupData(cIdx, CurSelectionIndex)
                                CoverData.BHF.HeatFlowData(tIndex + 8, 0) = CoverData.Temps.LocalGroupData(cIdx, CurSelectionIndex)
                                Exit For
                            End If
                        Next

                        'Find Heat
                        For cIdx = 0 To CoverData.Heats.LocalGroupList.GetUpperBound(0)
                            If Bij = CoverData.Heats.LocalGroupList(cIdx) And CurGroupLevel - 1 = CoverData.Heats.LocalGroupLevel(cIdx) Then
                                ' The group's heat goes to row 0 of its column.
                                CoverData.BHF.HeatFlowData(0, tIndex) = CoverData.Heats.LocalGroupData(cIdx, CurSelectionIndex)
                                Exit For
                            End If
                        Next

                        ' Row 7 becomes the sum of the numeric entries in rows 0 to 6, and
                        ' non-numeric rows are skipped. Values 3, 1.5, blank and -2 give 2.5. A
                        ' numeric row 0 restarts the sum, so an old row-7 value is not carried
                        ' over.
                        If IsNumeric(CoverData.BHF.HeatFlowData(0, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(0, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(1, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(1, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(2, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(2, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(3, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(3, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(4, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(4, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(5, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(5, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(6, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(6, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))

                    Next

                    'Otherwise if SuperGroup Is Selected
                ElseIf CurSelType > 1 And CurSelectionIndex >= 0 And CurSuperGroup <> "" Then

                    PlotProgress = "Assigning Matrix temps and Heats - Super Group"

                    'Find the Index of The Temp and Heat Columns Selected
                    CurSelectionIndex = PlotDataGrid.CurrentCell.RowIndex - 6

                    For tIndex = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1)

                        Bij1 = CoverData.BHF.HeatFlowData(9, tIndex)

                        'Find Temp
                        For cIdx = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                            ' A name entry at the supergroup's level or at level 0 is accepted,
                            ' whichever comes first in the list order. A level-0 entry placed
                            ' earlier therefore wins over one at the matching level.
                            If Bij1 = CoverData.Temps.LocalGroupList(cIdx) And CurSuperGroupLevel - 1 = CoverData.Temps.LocalGroupLevel(cIdx) Then
                                CoverData.BHF.HeatFlowData(8, tIndex) = CoverData.Temps.LocalGroupData(cIdx, CurSelectionIndex)
                                CoverData.BHF.HeatFlowData(tIndex + 8, 0) = CoverData.Temps.LocalGroupData(cIdx, CurSelectionIndex)
                                Exit For
                            ElseIf Bij1 = CoverData.Temps.LocalGroupList(cIdx) And CoverData.Temps.LocalGroupLevel(cIdx) = 0 Then
                                CoverData.BHF.HeatFlowData(8, tIndex) = CoverData.Temps.LocalGroupData(cIdx, CurSelectionIndex)
                                CoverData.BHF.HeatFlowData(tIndex + 8, 0) = CoverData.Temps.LocalGroupData(cIdx, CurSelectionIndex)
                                Exit For
                            End If
                        Next

                        'Find Heat
                        For cIdx = 0 To CoverData.Heats.LocalGroupList.GetUpperBound(0)
                            If Bij1 = CoverData.Heats.LocalGroupList(cIdx) And CurSuperGroupLevel - 1 = CoverData.Heats.LocalGroupLevel(cIdx) Then
                                CoverData.BHF.HeatFlowData(0, tIndex) = CoverData.Heats.LocalGroupData(cIdx, CurSelectionIndex)
                                Exit For
                            ElseIf Bij1 = CoverData.Heats.LocalGroupList(cIdx) And CoverData.Heats.LocalGroupLevel(cIdx) = 0 Then
                                CoverData.BHF.HeatFlowData(0, tIndex) = CoverData.Heats.LocalGroupData(cIdx, CurSelectionIndex)
                                Exit For
                            End If
                        Next

                        If IsNumeric(CoverData.BHF.HeatFlowData(0, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(0, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(1, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(1, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(2, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(2, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(3, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(3, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(4, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(4, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(5, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(5, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))
                        If IsNumeric(CoverData.BHF.HeatFlowData(6, tIndex)) Then CoverData.BHF.HeatFlowData(7, tIndex) = CDbl(CoverData.BHF.HeatFlowData(6, tIndex)) + CDbl(CoverData.BHF.HeatFlowData(7, tIndex))

                    Next

                End If

                ' This exit happens before SuspendLayout, so no ResumeLayout is needed. Any early
                ' exit added after the next line must resume layout too.
                If VB.IsNothing(CoverData.BHF.HeatFlowData) Then StillInTempTreeSelect = False : Exit Sub

                PlotProgress = "Heat Flows Done - Check if Data Exceeds capabilities - Done Calculating"

                PlotProgress = "Adding data to CoverData Matrix"

                FtnStr &= vbCrLf & "Transferring from BHF to to CoverData:" & CStr((Now.Ticks - StartTime) / 10000000)
                StartTime = Now.Ticks

                ' Layout is suspended while the whole grid is rebuilt, and resumed at the end of
                ' this block or in the error handler.
                HeatFlowGrid.SuspendLayout()
                HeatFlowGrid.Rows.Clear()

                ' Existing columns are reused only when their count already equals the data width
                ' and the view is not CurSelType 1. CurSelType 1 always rebuilds here, so
                ' HeatFlowColumns exists for the ReDim Preserve at row 0.
                If Not (HeatFlowGrid.Columns.Count = CoverData.BHF.HeatFlowData.GetUpperBound(1) + 1 And CurSelType <> 1) Then
                    HeatFlowGrid.Columns.Clear()

                    ReDim HeatFlowColumns(CoverData.BHF.HeatFlowData.GetUpperBound(1))

                    For tIndex = 0 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                        HeatFlowColumns(tIndex) = New Windows.Forms.DataGridViewTextBoxColumn
                        ' A fill weight of 1 keeps the total low. DataGridView rejects a total
                        ' above 65535, which the default of 100 per column would exceed at 656
                        ' columns.
                        HeatFlowColumns(tIndex).FillWeight = 1
                        HeatFlowColumns(tIndex).HeaderText = ""
                        HeatFlowColumns(tIndex).Name = ""
                    Next
                    HeatFlowGrid.Columns.AddRange(HeatFlowColumns)
                End If
                FtnStr &= vbCrLf & "Add HeatGrid Cols:" & CStr((Now.Ticks - StartTime) / 10000000)
                StartTime = Now.Ticks

                PlotProgress = "Adding data to [HeatFlowGrid] - Done Calculating"
                NullVal = ""
                ' GoodHeatFlows is reused from here on. In the single-timestep view it means the
                ' data has a Bij column at index 5, and further down it marks a visible connector.
                GoodHeatFlows = False
                For RowIndex = 0 To CoverData.BHF.HeatFlowData.GetUpperBound(0)
                    ' Row 0 fixes the width of the row buffer. In the full list and matrix views
                    ' the buffer is as wide as the data.
                    If RowIndex = 0 And CurSelType <> 1 Then
                        ReDim TmpHeatFlows(CoverData.BHF.HeatFlowData.GetUpperBound(1))
                    ElseIf RowIndex = 0 And CurSelType = 1 _
                    And PlotDataGrid.CurrentCell.RowIndex - 6 > -1 Then

                        ' StartCol skips the 5 fixed columns and k blocks of n columns, where k is
                        ' the timestep and n the number of checked T, G and Q boxes. EndCol counts
                        ' n for now.
                        StartCol = 5
                        EndCol = 0
                        If ShowT.Checked = True Then
                            StartCol = StartCol + (PlotDataGrid.CurrentCell.RowIndex - 6)
                            EndCol = EndCol + 1
                        End If
                        If ShowG.Checked = True Then
                            StartCol = StartCol + (PlotDataGrid.CurrentCell.RowIndex - 6)
                            EndCol = EndCol + 1
                        End If
                        If ShowQ.Checked = True Then
                            StartCol = StartCol + (PlotDataGrid.CurrentCell.RowIndex - 6)
                            EndCol = EndCol + 1
                        End If
                        ' The text Bij in row 6, column 5 marks an extra column ahead of the
                        ' timestep blocks. The buffer then holds columns 0 to 5 plus n, and
                        ' otherwise columns 0 to 4 plus n.
                        If CoverData.BHF.HeatFlowData(6, 5) = "Bij" Then
                            ReDim TmpHeatFlows(5 + EndCol)
                            GoodHeatFlows = True
                            ReDim Preserve HeatFlowColumns(5 + EndCol)
                        Else
                            ReDim TmpHeatFlows(4 + EndCol)
                            GoodHeatFlows = False
                            ReDim Preserve HeatFlowColumns(4 + EndCol)
                        End If

                        HeatFlowGrid.Columns.Clear()
                        For tIndex = 0 To HeatFlowColumns.GetUpperBound(0)
                            HeatFlowColumns(tIndex) = New Windows.Forms.DataGridViewTextBoxColumn
                            HeatFlowColumns(tIndex).FillWeight = 1
                            HeatFlowColumns(tIndex).HeaderText = ""
                            HeatFlowColumns(tIndex).Name = ""
                        Next
                        HeatFlowGrid.Columns.AddRange(HeatFlowColumns)

                        ' Example with Bij: k = 3 and n = 2 give StartCol 5 + 3 + 3 + 1 = 12 and
                        ' EndCol 13. With a buffer upper bound of 7, those two columns land in
                        ' slots 6 and 7.
                        If GoodHeatFlows = True Then StartCol = StartCol + 1
                        EndCol = StartCol + EndCol - 1

                    End If

                    'Find the Env
                    If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace <> 0 Then
                        If CurGroup <> "" Then
                            If CurSelType = 0 Then
                                PlotProgress = "Finding Envs Index - Group" : EnvGroupIndex = -1
                                ' A negative timestep count means no environment heats are loaded,
                                ' so the search is skipped and EnvGroupIndex stays -1.
                                If Not CoverData.EnvHeats.NoTimesteps < 0 Then
                                    For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                        If CoverData.EnvHeats.LocalGroupList(i).ToUpper = CurGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = CurGroupLevel - 1 Then EnvGroupIndex = i : Exit For
                                    Next
                                End If
                                PlotProgress = "Finding Envs Value - Group"
                                If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                    If CoverData.EnvHeats.NoNodes > 0 Then
                                        'Grab the heat
                                        'Covert HeatFlow Time to TimeStep Value
                                        ReDim HeatTS(1, CoverData.EnvHeats.NoTimesteps - 1)
                                        ' HeatTS holds time in row 0 and scaled environment heat
                                        ' in row 1. A non-numeric time, such as a steady-state
                                        ' label, is stored as -99999.
                                        For tIndex = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(tIndex)) Then
                                                HeatTS(0, tIndex) = CoverData.EnvHeats.TimeSteps(tIndex)
                                            Else
                                                HeatTS(0, tIndex) = -99999
                                            End If
                                            If EnvGroupIndex = -1 Then
                                                HeatTS(1, tIndex) = 0
                                            Else
                                                HeatTS(1, tIndex) = CoverData.EnvHeats.LocalGroupData(EnvGroupIndex, tIndex) * HeatMultiplier
                                            End If
                                        Next
                                        ' The environment heat is resampled at each temperature
                                        ' timestep, giving one formatted value per timestep
                                        ' column. A steady-state step takes the first environment
                                        ' heat value.
                                        ReDim SortedTS(1, CoverData.Temps.TimeSteps.GetUpperBound(0) - 1)
                                        For tIndex = 0 To CoverData.Temps.NoTimesteps - 1
                                            If CoverData.Temps.TimeSteps(tIndex) = "SS" OrElse CoverData.Temps.TimeSteps(tIndex) = -99999 Then
                                                SortedTS(0, tIndex) = -99999
                                                SortedTS(1, tIndex) = Format(HeatTS(1, 0), "0.0000")
                                            Else
                                                SortedTS(0, tIndex) = CoverData.Temps.TimeSteps(tIndex)
                                                SortedTS(1, tIndex) = Format(PiecewiseLinearInterpolation(HeatTS, CoverData.Temps.TimeSteps(tIndex)), "0.0000")
                                            End If
                                        Next
                                    End If
                                End If
                            ElseIf CurSelType = 1 Then
                                ' In the single-timestep view only one value is needed, the heat
                                ' at the form's CurTimestep.
                                PlotProgress = "Finding Envs Index - Group" : EnvGroupIndex = -1
                                If Not CoverData.EnvHeats.NoTimesteps < 0 Then
                                    For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                        If CoverData.EnvHeats.LocalGroupList(i).ToUpper = CurGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = CurGroupLevel - 1 Then EnvGroupIndex = i : Exit For
                                    Next
                                End If
                                PlotProgress = "Finding Envs Value - Group"
                                If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                    If CoverData.EnvHeats.NoNodes > 0 Then
                                        'Grab the heat
                                        'Covert HeatFlow Time to TimeStep Value
                                        ReDim HeatTS(1, CoverData.EnvHeats.NoTimesteps - 1)
                                        For tIndex = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(tIndex)) Then
                                                HeatTS(0, tIndex) = CoverData.EnvHeats.TimeSteps(tIndex)
                                            Else
                                                HeatTS(0, tIndex) = -99999
                                            End If
                                            If EnvGroupIndex = -1 Then
                                                HeatTS(1, tIndex) = 0
                                            Else
                                                HeatTS(1, tIndex) = CoverData.EnvHeats.LocalGroupData(EnvGroupIndex, tIndex) * HeatMultiplier
                                            End If
                                        Next
                                        ReDim SortedTS(1, 0)
                                        If CurTimestep = "SS" OrElse CurTimestep = -99999 Then
                                            ' CurrentTimeIndex is still 0 on this path, so the
                                            ' value lands in column 0, the only column ReDim
                                            ' SortedTS(1, 0) allows. The list fill reads it
                                            ' through TimeIndex 0.
                                            SortedTS(0, CurrentTimeIndex) = -99999
                                            SortedTS(1, CurrentTimeIndex) = Format(HeatTS(1, 0), "0.0000")
                                        Else
                                            SortedTS(0, CurrentTimeIndex) = CurTimestep
                                            SortedTS(1, CurrentTimeIndex) = Format(PiecewiseLinearInterpolation(HeatTS, CSng(CurTimestep)), "0.0000")
                                        End If
                                    End If
                                End If
                            ElseIf CurSelType = 2 Or CurSelType = 4 Or CurSelType = 5 Then
                                ' In the matrix view each group column gets its own environment
                                ' heat. SortedTS column c holds the group name in row 0 and the
                                ' heat in row 1 for matrix column c.
                                ReDim SortedTS(1, CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1)
                                For CurrentTimeIndex = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1
                                    'grab the heat for the group
                                    ColumnGroup = CoverData.BHF.HeatFlowData(9, CurrentTimeIndex)
                                    PlotProgress = "Finding Envs Index - Group" : EnvGroupIndex = -1
                                    If Not CoverData.EnvHeats.NoTimesteps < 0 Then
                                        For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                            ' Each column's group name is matched without regard
                                            ' to case, at the selected group's level minus one.
                                            If CoverData.EnvHeats.LocalGroupList(i).ToUpper = ColumnGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = CurGroupLevel - 1 Then EnvGroupIndex = i : Exit For
                                        Next
                                    End If
                                    PlotProgress = "Finding Envs Value - Group"
                                    If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                        If CoverData.EnvHeats.NoNodes > 0 Then
                                            'Grab the heat
                                            'Covert HeatFlow Time to TimeStep Value
                                            ReDim HeatTS(1, CoverData.EnvHeats.NoTimesteps - 1)
                                            For tIndex = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                                If IsNumeric(CoverData.EnvHeats.TimeSteps(tIndex)) Then
                                                    HeatTS(0, tIndex) = CoverData.EnvHeats.TimeSteps(tIndex)
                                                Else
                                                    HeatTS(0, tIndex) = -99999
                                                End If
                                                If EnvGroupIndex = -1 Then
                                                    HeatTS(1, tIndex) = 0
                                                Else
                                                    HeatTS(1, tIndex) = CoverData.EnvHeats.LocalGroupData(EnvGroupIndex, tIndex) * HeatMultiplier
                                                End If
                                            Next
                                            If CurTimestep = "SS" OrElse CurTimestep = -99999 Then
                                                SortedTS(0, CurrentTimeIndex) = ColumnGroup
                                                SortedTS(1, CurrentTimeIndex) = Format(HeatTS(1, 0), "0.0000")
                                            Else
                                                SortedTS(0, CurrentTimeIndex) = ColumnGroup
                                                SortedTS(1, CurrentTimeIndex) = Format(PiecewiseLinearInterpolation(HeatTS, CSng(CurTimestep)), "0.0000")
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        ElseIf CurSuperGroup <> "" Then
                            If CurSelType = 0 Then
                                PlotProgress = "Finding Envs Index - SuperGroup" : EnvGroupIndex = -1
                                If Not CoverData.EnvHeats.NoTimesteps < 0 Then
                                    For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                        If CoverData.EnvHeats.LocalGroupList(i).ToUpper = CurSuperGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = CurSuperGroupLevel - 1 Then EnvGroupIndex = i : Exit For
                                    Next
                                End If
                                PlotProgress = "Finding Envs Value - SuperGroup"
                                If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                    If CoverData.EnvHeats.NoNodes > 0 Then
                                        'Grab the heat
                                        'Covert HeatFlow Time to TimeStep Value
                                        ReDim HeatTS(1, CoverData.EnvHeats.NoTimesteps - 1)
                                        For tIndex = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(tIndex)) Then
                                                HeatTS(0, tIndex) = CSng(CoverData.EnvHeats.TimeSteps(tIndex))
                                            Else
                                                HeatTS(0, tIndex) = -99999
                                            End If
                                            If EnvGroupIndex = -1 Then
                                                HeatTS(1, tIndex) = 0
                                            Else
                                                HeatTS(1, tIndex) = CoverData.EnvHeats.LocalGroupData(EnvGroupIndex, tIndex) * HeatMultiplier
                                            End If
                                        Next
                                        ReDim SortedTS(1, CoverData.Temps.TimeSteps.GetUpperBound(0) - 1)
                                        For tIndex = 0 To CoverData.Temps.NoTimesteps - 1
                                            If CoverData.Temps.TimeSteps(tIndex) = "SS" OrElse CoverData.Temps.TimeSteps(tIndex) = -99999 Then
                                                SortedTS(0, tIndex) = -99999
                                                SortedTS(1, tIndex) = Format(HeatTS(1, 0), "0.0000")
                                            Else
                                                SortedTS(0, tIndex) = CoverData.Temps.TimeSteps(tIndex)
                                                SortedTS(1, tIndex) = Format(PiecewiseLinearInterpolation(HeatTS, CoverData.Temps.TimeSteps(tIndex)), "0.0000")
                                            End If
                                        Next
                                    End If
                                End If
                            ElseIf CurSelType = 1 Then
                                PlotProgress = "Finding Envs Index - Group" : EnvGroupIndex = -1
                                If Not CoverData.EnvHeats.NoTimesteps < 0 Then
                                    For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                        If CoverData.EnvHeats.LocalGroupList(i).ToUpper = CurSuperGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = CurSuperGroupLevel - 1 Then EnvGroupIndex = i : Exit For
                                    Next
                                End If
                                PlotProgress = "Finding Envs Value - Group"
                                If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                    If CoverData.EnvHeats.NoNodes > 0 Then
                                        'Grab the heat
                                        'Covert HeatFlow Time to TimeStep Value
                                        ReDim HeatTS(1, CoverData.EnvHeats.NoTimesteps - 1)
                                        For tIndex = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(tIndex)) Then
                                                HeatTS(0, tIndex) = CSng(CoverData.EnvHeats.TimeSteps(tIndex))
                                            Else
                                                HeatTS(0, tIndex) = -99999
                                            End If

                                            If EnvGroupIndex = -1 Then
                                                HeatTS(1, tIndex) = 0
                                            Else
                                                HeatTS(1, tIndex) = CoverData.EnvHeats.LocalGroupData(EnvGroupIndex, tIndex) * HeatMultiplier
                                            End If
                                        Next
                                        ReDim SortedTS(1, 0)
                                        If CurTimestep = "SS" OrElse CurTimestep = -99999 Then
                                            SortedTS(0, CurrentTimeIndex) = -99999
                                            SortedTS(1, CurrentTimeIndex) = Format(HeatTS(1, 0), "0.0000")
                                        Else
                                            SortedTS(0, CurrentTimeIndex) = CurTimestep
                                            SortedTS(1, CurrentTimeIndex) = Format(PiecewiseLinearInterpolation(HeatTS, CSng(CurTimestep)), "0.0000")
                                        End If
                                    End If
                                End If
                            ElseIf CurSelType = 2 Or CurSelType = 4 Or CurSelType = 5 Then
                                ReDim SortedTS(1, CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1)
                                For CurrentTimeIndex = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1
                                    'grab the heat for the group
                                    ColumnGroup = CoverData.BHF.HeatFlowData(9, CurrentTimeIndex)
                                    PlotProgress = "Finding Envs Index - SuperGroup" : EnvGroupIndex = -1
                                    If Not CoverData.EnvHeats.NoTimesteps < 0 Then
                                        For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                            If CoverData.EnvHeats.LocalGroupList(i).ToUpper = ColumnGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = CurSuperGroupLevel - 1 Then EnvGroupIndex = i : Exit For
                                        Next
                                        ' If the first search ran to the end without Exit For, i
                                        ' is one past the upper bound. A list of 4 entries, for
                                        ' example, leaves i = 4, and the name is then searched
                                        ' again at level 0.
                                        If i = CoverData.EnvHeats.LocalGroupList.GetUpperBound(0) + 1 Then
                                            For i = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                                If CoverData.EnvHeats.LocalGroupList(i).ToUpper = ColumnGroup.ToUpper And CoverData.EnvHeats.LocalGroupLevel(i) = 0 Then EnvGroupIndex = i : Exit For
                                            Next
                                        End If
                                    End If
                                    PlotProgress = "Finding Envs Value - SuperGroup"
                                    If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                        If CoverData.EnvHeats.NoNodes > 0 Then
                                            'Grab the heat
                                            'Covert HeatFlow Time to TimeStep Value
                                            ReDim HeatTS(1, CoverData.EnvHeats.NoTimesteps - 1)
                                            For tIndex = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                                If IsNumeric(CoverData.EnvHeats.TimeSteps(tIndex)) Then
                                                    HeatTS(0, tIndex) = CSng(CoverData.EnvHeats.TimeSteps(tIndex))
                                                Else
                                                    HeatTS(0, tIndex) = -99999
                                                End If
                                                If EnvGroupIndex = -1 Then
                                                    HeatTS(1, tIndex) = 0
                                                Else
                                                    HeatTS(1, tIndex) = CoverData.EnvHeats.LocalGroupData(EnvGroupIndex, tIndex) * HeatMultiplier
                                                End If
                                            Next
                                            If CurTimestep = "SS" OrElse CurTimestep = -99999 Then
                                                SortedTS(0, CurrentTimeIndex) = ColumnGroup
                                                SortedTS(1, CurrentTimeIndex) = Format(HeatTS(1, 0), "0.0000")
                                            Else
                                                SortedTS(0, CurrentTimeIndex) = ColumnGroup
                                                SortedTS(1, CurrentTimeIndex) = Format(PiecewiseLinearInterpolation(HeatTS, CSng(CurTimestep)), "0.0000")
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If

                    ' TimeIndex counts Heat j columns from left to right, so the n-th heat column
                    ' uses SortedTS entry n.
                    TimeIndex = 0
                    For ColIndex = 0 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                        BijHdr = CoverData.BHF.HeatFlowData(RowIndex, ColIndex)
                        ' List branch. It covers every column in the full list, and in the
                        ' single-timestep view it covers the fixed leading columns (0 to 4, or 0
                        ' to 5 with Bij).
                        If CurSelType = 0 Or (CurSelType = 1 And ColIndex < 5 + IIf(GoodHeatFlows, 1, 0)) Then

                            If IsNumeric(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                ' Row 0 holds times, which are scaled by TimeMultiplier except for
                                ' the -99999 steady-state marker. Row 6 labels each column's kind,
                                ' and that label chooses the conversion for the other rows.
                                If RowIndex = 0 Then
                                    If CoverData.BHF.HeatFlowData(RowIndex, ColIndex) <> "-99999" Then
                                        BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * TimeMultiplier)
                                    End If
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Bij" Then 'Bij
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Temp j" Then 'Temp j
                                    ' Temperature conversion uses a scale and an offset. A value
                                    ' of 20 with multiplier 1.8 and offset 32 shows 68.
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * TemperatureMultiplier + TemperatureOffset)
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Heat j" Then 'Heat j
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier)
                                    If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace <> 0 AndAlso EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                        ' Column 3 names the other end of the connection. For a
                                        ' row going to SPACE, the timestep's environment heat is
                                        ' added to the shown flow, taken off the row-1 total and
                                        ' added to the row-5 total. A flow of -12.5 with an
                                        ' environment heat of 3 shows -9.5.
                                        If CoverData.BHF.HeatFlowData(RowIndex, 3).ToUpper = "SPACE" Then
                                            If TimeIndex <= SortedTS.GetUpperBound(1) Then
                                                BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier + SortedTS(1, TimeIndex))
                                                ' Rows 1 and 5 were added to the grid on earlier
                                                ' passes of the row loop, because grid row indices
                                                ' equal data row indices after the Rows.Clear above.
                                                HeatFlowGrid.Rows(1).Cells(ColIndex).Value = Format(CDbl(HeatFlowGrid.Rows(1).Cells(ColIndex).Value) - SortedTS(1, TimeIndex), tarpSession.tarpPreference.DecimalFormat)
                                                HeatFlowGrid.Rows(5).Cells(ColIndex).Value = Format(CDbl(HeatFlowGrid.Rows(5).Cells(ColIndex).Value) + SortedTS(1, TimeIndex), tarpSession.tarpPreference.DecimalFormat)
                                            End If
                                        End If
                                    End If
                                    TimeIndex = TimeIndex + 1
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Cond j" Then 'Cond j
                                    ' Conductance scaling depends on the conductor type in column
                                    ' 4: L is scaled by the linear multiplier, and R or Rk by the
                                    ' radiation multiplier. Any other type is shown unscaled.
                                    If CoverData.BHF.HeatFlowData(RowIndex, 4) = "L" Then
                                        BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * LinCondMultiplier)
                                    ElseIf CoverData.BHF.HeatFlowData(RowIndex, 4) = "R" Or CoverData.BHF.HeatFlowData(RowIndex, 4) = "Rk" Then
                                        BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * RadCondMultiplier)
                                    End If
                                End If
                            End If

                            ' Formatting rules: Nothing shows as blank, and the headers of a
                            ' Temp/Source table show as converted text. Other numbers use the
                            ' preference format, with Bij in exponent form.
                            If VB.IsNothing(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                TmpHeatFlows(ColIndex) = NullVal
                            ElseIf CoverData.BHF.HeatFlowData(1, 3) = "Temp/Source:" And (ColIndex = 0 Or RowIndex = 0) Then
                                TmpHeatFlows(ColIndex) = BijHdr
                            ElseIf IsNumeric(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                If CoverData.BHF.HeatFlowData(RowIndex, ColIndex) = 0 Then
                                    TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat)
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Bij" Then
                                    TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat & "E+00")
                                Else
                                    ' A nonzero value that rounds to zero in the preference format
                                    ' switches to exponent form so it doesn't read as 0. With a
                                    ' format of 0.00, the value 0.0004 shows as 4.00E-04.
                                    If Math.Abs(CDbl(Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat))) > 0.00000001 Then
                                        TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat)
                                    Else
                                        TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat & "E+00")
                                    End If
                                End If
                            Else
                                TmpHeatFlows(ColIndex) = BijHdr
                            End If

                        ElseIf CurSelType > 1 Then

                            ' Matrix branch. Row 8 and column 0 hold temperatures, as written
                            ' above, and the rows below 8 hold heat totals.
                            If IsNumeric(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                If RowIndex = 8 Or ColIndex = 0 Then 'Temp j
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * TemperatureMultiplier + TemperatureOffset)
                                ElseIf RowIndex < 8 Then
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier)
                                    ' With environment removal on, row 0 of a group column loses
                                    ' that column's environment heat. Row 4 or row 6 gains it,
                                    ' depending on whether the column's row-6 label is empty.
                                    If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace <> 0 AndAlso Not VB.IsNothing(SortedTS) Then
                                        If ColIndex > 1 And RowIndex = 0 Then
                                            BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier - SortedTS(1, ColIndex))
                                        End If
                                        If ColIndex > 1 And RowIndex = 4 And IsNothing(CoverData.BHF.HeatFlowData(6, ColIndex)) Then
                                            BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier + SortedTS(1, ColIndex))
                                        End If
                                        If ColIndex > 1 And RowIndex = 6 And Not IsNothing(CoverData.BHF.HeatFlowData(6, ColIndex)) Then
                                            BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier + SortedTS(1, ColIndex))
                                        End If
                                    End If
                                ElseIf CurSelType = 2 Or CurSelType = 3 Or CurSelType = 4 Or CurSelType = 5 Then
                                    ' Matrix body rows hold group-to-group heat. CurSelType 3 gets
                                    ' heat scaling but no environment offset.
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier)
                                    If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace And CurSelType <> 3 AndAlso EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                        ' A SPACE row loses the column's environment heat, and a
                                        ' SPACE column gains the environment heat of the row's
                                        ' group. Index RowIndex - 8 maps the row back to its
                                        ' paired column, so row 12 uses SortedTS column 4.
                                        If CoverData.BHF.HeatFlowData(RowIndex, 1).ToUpper = "SPACE" Then
                                            BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier - SortedTS(1, ColIndex))
                                        End If
                                        If CoverData.BHF.HeatFlowData(9, ColIndex).ToUpper = "SPACE" Then
                                            BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier + SortedTS(1, RowIndex - 8))
                                        End If
                                    End If
                                ElseIf CurSelType = 6 Then 'Cond j
                                    ' CurSelType 6 uses linear conductance scaling and types above
                                    ' 7 use radiation scaling. Type 7 is shown unscaled.
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * LinCondMultiplier)
                                ElseIf CurSelType > 7 Then
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * RadCondMultiplier)
                                End If
                            End If

                            ' Same formatting as the list branch, except that no column is forced
                            ' into exponent form.
                            If VB.IsNothing(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                TmpHeatFlows(ColIndex) = NullVal
                            ElseIf IsNumeric(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                If CoverData.BHF.HeatFlowData(RowIndex, ColIndex) = 0 Then
                                    TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat)
                                ElseIf Math.Abs(CDbl(Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat))) > 0.00000001 Then
                                    TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat)
                                Else
                                    TmpHeatFlows(ColIndex) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat & "E+00")
                                End If
                            Else
                                TmpHeatFlows(ColIndex) = BijHdr
                            End If

                            'Put data on the forms grid
                        ElseIf ColIndex >= StartCol And ColIndex <= EndCol Then

                            ' Single-timestep branch: only the selected timestep's columns are
                            ' converted, and they are copied into the tail of the row buffer.
                            BijHdr = CoverData.BHF.HeatFlowData(RowIndex, ColIndex)
                            If IsNumeric(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                If RowIndex = 0 Then
                                    If CoverData.BHF.HeatFlowData(RowIndex, ColIndex) <> "-99999" Then
                                        BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * TimeMultiplier)
                                    End If
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Bij" Then 'Bij
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Temp j" Then 'Temp j
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * TemperatureMultiplier + TemperatureOffset)
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Heat j" Then 'Heat j
                                    BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier)
                                    If tarpSession.tarpPreference.RemoveEnvFromHeatToSpace <> 0 Then
                                        If CoverData.BHF.HeatFlowData(RowIndex, 3).ToUpper = "SPACE" Then
                                            If EnvGroupIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                                ' The SPACE offset uses SortedTS column 0, the
                                                ' single current-timestep value. The running totals
                                                ' in rows 1 and 5 sit in the buffer's last column.
                                                BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * HeatMultiplier + SortedTS(1, TimeIndex))
                                                HeatFlowGrid.Rows(1).Cells(TmpHeatFlows.GetUpperBound(0)).Value = Format(CDbl(HeatFlowGrid.Rows(1).Cells(TmpHeatFlows.GetUpperBound(0)).Value) - SortedTS(1, TimeIndex), tarpSession.tarpPreference.DecimalFormat)
                                                HeatFlowGrid.Rows(5).Cells(TmpHeatFlows.GetUpperBound(0)).Value = Format(CDbl(HeatFlowGrid.Rows(5).Cells(TmpHeatFlows.GetUpperBound(0)).Value) + SortedTS(1, TimeIndex), tarpSession.tarpPreference.DecimalFormat)
                                            End If
                                        End If
                                    End If
                                ElseIf CoverData.BHF.HeatFlowData(6, ColIndex) = "Cond j" Then 'Cond j
                                    If CoverData.BHF.HeatFlowData(RowIndex, 4) = "L" Then
                                        BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * LinCondMultiplier)
                                    ElseIf CoverData.BHF.HeatFlowData(RowIndex, 4) = "R" Or CoverData.BHF.HeatFlowData(RowIndex, 4) = "Rk" Then
                                        BijHdr = CStr(CDbl(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) * RadCondMultiplier)
                                    End If
                                End If
                            End If

                            If VB.IsNothing(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                ' The slot is the buffer's upper bound minus (EndCol - ColIndex),
                                ' so EndCol fills the last slot and StartCol fills the slot n - 1
                                ' places before it.
                                TmpHeatFlows(TmpHeatFlows.GetUpperBound(0) - (EndCol - ColIndex)) = NullVal
                            ElseIf CoverData.BHF.HeatFlowData(1, 3) = "Temp/Source:" And (ColIndex = 0 Or RowIndex = 0) Then
                                TmpHeatFlows(TmpHeatFlows.GetUpperBound(0) - (EndCol - ColIndex)) = BijHdr
                            ElseIf IsNumeric(CoverData.BHF.HeatFlowData(RowIndex, ColIndex)) Then
                                If CoverData.BHF.HeatFlowData(RowIndex, ColIndex) = 0 Then
                                    TmpHeatFlows(TmpHeatFlows.GetUpperBound(0) - (EndCol - ColIndex)) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat)
                                ElseIf Math.Abs(CDbl(Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat))) > 0.00000001 Then
                                    TmpHeatFlows(TmpHeatFlows.GetUpperBound(0) - (EndCol - ColIndex)) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat)
                                Else
                                    TmpHeatFlows(TmpHeatFlows.GetUpperBound(0) - (EndCol - ColIndex)) = Format(CDbl(BijHdr), tarpSession.tarpPreference.DecimalFormat & "E+00")
                                End If
                            Else
                                TmpHeatFlows(TmpHeatFlows.GetUpperBound(0) - (EndCol - ColIndex)) = BijHdr
                            End If

                        End If

                    Next

                    ' The string array becomes one grid row with the cells in order. Because the
                    ' grid was cleared, this row's index equals RowIndex.
                    HeatFlowGrid.Rows.Add(TmpHeatFlows)

                    ' Every cell is first reset to white so colours from the previous selection
                    ' don't remain.
                    For C = 0 To HeatFlowGrid.Columns.Count - 1
                        HeatFlowGrid.Rows(RowIndex).Cells(C).Style.BackColor = Color.White
                    Next

                    ' In the matrix, the first 10 rows (headers and totals) and columns 0 and 1
                    ' are frozen and grey.
                    If CurSelType > 1 Then
                        If RowIndex < 10 Then
                            HeatFlowGrid.Rows(RowIndex).Frozen = True
                            For C = 0 To HeatFlowGrid.Columns.Count - 1
                                HeatFlowGrid.Rows(RowIndex).Cells(C).Style.BackColor = Color.LightGray
                            Next
                        End If
                        For C = 0 To 1
                            HeatFlowGrid.Columns(C).Frozen = True
                            HeatFlowGrid.Rows(RowIndex).Cells(C).Style.BackColor = Color.LightGray
                        Next
                        ' Body rows start at 10, and cell RowIndex - 8 is the group's own column.
                        ' Row 10, for example, greys column 2, marking the diagonal.
                        If RowIndex > 9 Then
                            HeatFlowGrid.Rows(RowIndex).Cells(RowIndex - 8).Style.BackColor = Color.LightGray
                        End If
                    Else
                        ' In the list views, header rows 0 to 6 and the five descriptive columns 0
                        ' to 4 are frozen and grey.
                        If RowIndex < 7 Then
                            HeatFlowGrid.Rows(RowIndex).Frozen = True
                            For C = 0 To HeatFlowGrid.Columns.Count - 1
                                HeatFlowGrid.Rows(RowIndex).Cells(C).Style.BackColor = Color.LightGray
                            Next
                        End If
                        For C = 0 To 4
                            HeatFlowGrid.Columns(C).Frozen = True
                            HeatFlowGrid.Rows(RowIndex).Cells(C).Style.BackColor = Color.LightGray
                        Next
                    End If

                Next

                ' If the matrix's last row has a blank name in column 1, that row and the last
                ' column are dropped together, which keeps rows and columns paired.
                If CurSelType > 1 And HeatFlowGrid.Rows(HeatFlowGrid.Rows.Count - 1).Cells(1).Value.trim = "" Then
                    HeatFlowGrid.Rows.RemoveAt(HeatFlowGrid.Rows.Count - 1)
                    HeatFlowGrid.Columns.RemoveAt(HeatFlowGrid.Columns.Count - 1)
                End If

                ' For a selected group, each connection row whose canvas connector is visible is
                ' shown in italic on light blue from column 5 onward.
                If CurSelType <= 1 And tarpSession.tarpPreference.HighlightVisibleConnectors <> 0 Then
                    For RowIndex = 7 To HeatFlowGrid.Rows.Count - 1
                        GoodHeatFlows = False
                        If CurGroup <> "" Then
                            If Not IsNothing(CurrentGHM) Then
                                ' Connectors are looked up by a key of the upper-cased group name,
                                ' a dash, and the other end from column 3. Group Radiator with
                                ' Panel gives RADIATOR-PANEL. The Nothing test expects the lookup
                                ' to yield Nothing for an unknown key.
                                If CurrentGHM.HMConnectors.Count > 0 Then
                                    If Not IsNothing(CurrentGHM.HMConnectors(CurGroup.ToUpper & "-" & _
                                                                       HeatFlowGrid.Rows(RowIndex).Cells(3).Value.ToString.ToUpper)) Then
                                        If CurrentGHM.HMConnectors(CurGroup.ToUpper & "-" & _
                                               HeatFlowGrid.Rows(RowIndex).Cells(3).Value.ToString.ToUpper).Visible = True Then
                                            GoodHeatFlows = True
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        If GoodHeatFlows = True Then
                            Dim tempFont As Font = HeatFlowGrid.Font
                            tempFont = New Font(tempFont.Name, tempFont.Size, Drawing.FontStyle.Italic)
                            For ColIndex = 5 To HeatFlowGrid.ColumnCount - 1
                                HeatFlowGrid.Rows(RowIndex).Cells(ColIndex).Style.Font = tempFont
                                HeatFlowGrid.Rows(RowIndex).Cells(ColIndex).Style.BackColor = Color.LightBlue
                            Next
                        End If
                    Next
                End If

                ' In the full list, the columns of the last cycle and the trailing summary columns
                ' are set in blue italic.
                If CurSelType < 1 Then
                    Dim HflwTempStart, HflwTempEnd As Long
                    Dim HflwTempCount
                    HflwTempCount = 0
                    ' The count of checked T, G and Q boxes is the number of columns per timestep,
                    ' as in the StartCol calculation above.
                    If HeatFlowGrid.Rows(6).Cells(5).Value = "Bij" Then HflwTempStart = 6 Else HflwTempStart = 5
                    If ShowT.Checked = True Then HflwTempCount = HflwTempCount + 1
                    If ShowG.Checked = True Then HflwTempCount = HflwTempCount + 1
                    If ShowQ.Checked = True Then HflwTempCount = HflwTempCount + 1
                    ' Example with Bij, T and Q checked (count 2), and a cycle from 10 to 14: the
                    ' start is 6 + 20 = 26 and the end is 26 - 1 + 5 × 2 = 35.
                    HflwTempStart = CoverData.Temps.LastCycleStart * HflwTempCount + HflwTempStart
                    HflwTempEnd = HflwTempStart - 1 + (CoverData.Temps.LastCycleEnd - CoverData.Temps.LastCycleStart + 1) * HflwTempCount

                    For RowIndex = 0 To HeatFlowGrid.Rows.Count - 1
                        Dim tempFont As Font = HeatFlowGrid.Font
                        tempFont = New Font(tempFont.Name, tempFont.Size, Drawing.FontStyle.Italic)
                        For ColIndex = 5 To HeatFlowGrid.ColumnCount - 1
                            If ColIndex >= HflwTempStart And ColIndex <= HflwTempEnd Then
                                HeatFlowGrid.Rows(RowIndex).Cells(ColIndex).Style.Font = tempFont
                                HeatFlowGrid.Rows(RowIndex).Cells(ColIndex).Style.ForeColor = Color.Blue
                            End If
                        Next
                        tempFont = HeatFlowGrid.Font
                        ' The last count cells of each row are made bold italic blue.
                        For i = 1 To HflwTempCount
                            tempFont = New Font(tempFont.Name, tempFont.Size, Drawing.FontStyle.Italic Or Drawing.FontStyle.Bold)
                            HeatFlowGrid.Rows(RowIndex).Cells(HeatFlowGrid.Rows(RowIndex).Cells.Count - i).Style.Font = tempFont
                            HeatFlowGrid.Rows(RowIndex).Cells(HeatFlowGrid.Rows(RowIndex).Cells.Count - i).Style.ForeColor = Color.Blue
                        Next

                    Next

                End If

                ' Columns are sized to their content before the fixed widths below are applied.
                For C = 0 To HeatFlowGrid.ColumnCount - 1
                    HeatFlowGrid.AutoResizeColumn(C)
                Next

                ' Only rows currently on screen are given row 0's height. Rows scrolled into view
                ' later keep their own height.
                For RowIndex = 0 To HeatFlowGrid.Rows.Count - 1
                    If HeatFlowGrid.Rows(RowIndex).Displayed Then
                        HeatFlowGrid.Rows(RowIndex).Height = HeatFlowGrid.Rows(0).Height
                    End If
                Next
                ' In the list views the first three columns are cut to 40% of their fitted width,
                ' so 100 px becomes 40.
                If CurSelType <= 1 Then
                    For C = 0 To 2
                        HeatFlowGrid.Columns(C).Width = HeatFlowGrid.Columns(C).Width / 2.5
                    Next
                End If

                ' With matrix display off, the current cell moves to the first connection row in
                ' the first column of the selected timestep's block. Timestep 3 with T, G and Q
                ' checked and no Bij column gives column 5 + 9 = 14.
                CurSelectionIndex = PlotDataGrid.CurrentCell.RowIndex - 6
                If CurSelectionIndex > -1 And tarpSession.tarpPreference.ShowMatrixHeatFlows = 0 Then
                    CurSelectionIndex = 5
                    If HeatFlowGrid.Rows(6).Cells(5).Value = "Bij" Then CurSelectionIndex = 6
                    If ShowT.Checked = True Then CurSelectionIndex = CurSelectionIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                    If ShowG.Checked = True Then CurSelectionIndex = CurSelectionIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                    If ShowQ.Checked = True Then CurSelectionIndex = CurSelectionIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                    If HeatFlowGrid.Rows.Count > 7 Then
                        ' Setting CurrentCell may raise other grid events. StillInTempTreeSelect
                        ' is still set here, which blocks a nested tree selection.
                        HeatFlowGrid.CurrentCell = HeatFlowGrid.Rows(7).Cells(CurSelectionIndex)
                    End If
                End If

                ' Ends the layout suspension started before the grid was cleared.
                HeatFlowGrid.ResumeLayout()

            End If

            ' Selection types above 6, which include the supergroup values 11 to 15, make every
            ' connector on the current canvas visible, both permanently and temporarily.
            If CurSelectionType > 6 And Not IsNothing(CurrentGHM) Then
                With CurrentGHM
                    For index = 0 To .HMConnectors.Count - 1
                        CurrentGHM.HMConnectors(index).Visible = True
                        CurrentGHM.HMConnectors(index).TempVisible = True
                    Next
                End With
            End If
            ' The grid is refreshed on every path that gets this far, including when the table was
            ' not rebuilt.
            HeatFlowGrid.Refresh()

            ' Normal exit. This releases the re-entry guard set at the top.
            StillInTempTreeSelect = False

        End Sub
    End Class
End Namespace
