' Rebuilds the temperature plot and the heat-flow table for whatever entry is selected in
' TempTree. RefreshData first works out whether the selection is a node, submodel, group or
' supergroup, and at what nesting level. It records that in the form-level LastTempTree fields and
' CurSelectionType, switches CurrentGHM to the heat map for that level, and returns early when the
' same entry is selected again. It then loads a fixed set of PlotSeries into CoverPlot, copies the
' results into PlotDataGrid and repaints PictureBox1. When the network has at least two conductors
' and the flags from CoverData.QueryThreads leave TopoNetworkReady False, it asks CoverData.BHF
' for heat-flow data and writes it into HeatFlowGrid row by row, with unit scaling, optional
' removal of environment heat from flows to space, and shading; the selected PlotDataGrid row
' minus six serves throughout as the timestep index.
Imports System.ComponentModel
Imports System.IO.File
Imports Microsoft.VisualBasic.FileIO
Imports System.Text.RegularExpressions
Imports TARP.Plotting

Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads the TempTree selection plus many form fields, and writes CoverPlot, PlotDataGrid,
    ''' HeatFlowGrid, CurrentGHM and the LastTempTree selection fields. The selection must be
    ''' resolved before plotting, and PlotDataGrid is filled before the heat-flow part reads its
    ''' CurrentCell row. Each exit path, including the error handler, sets StillInTempTreeSelect to
    ''' False, so any new early return needs the same assignment to keep that flag consistent with
    ''' the rest of the form.
    ''' </summary>
    Private Sub RefreshData()

        'this is needed to prevent updating twice because the tree selects on the TempTree which causes another RefreshData (on tree_selection)

        Dim NumberOfMaxTempCols As Integer = 7
        Dim TextMatrix(6, 500) As String
        Dim ForceLeftAlignment() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R"}
        ' TimeLog collects one line per stage with the elapsed seconds. Now.Ticks counts
        ' 100-nanosecond units, so dividing a difference by 10,000,000 gives seconds; for example,
        ' 2,500,000 ticks gives 0.25. StartTime is reset after each entry, so every figure covers
        ' only its own stage.
        Dim TimeLog As String = ""

        ' With this handler active, any run-time error below jumps straight to Errorhandler, which
        ' reports the current Progress text. That is why Progress is reassigned before each risky
        ' stage: it is the only record of how far the method got before failing.
        On Error GoTo Errorhandler
        ' NewPref supplies the display options read further down. ShowMatrixHeatFlows picks the
        ' table layout, RemoveEnvFromHeatToSpace turns on the environment-heat adjustment,
        ' DecimalFormat sets number formatting, and HighlightVisibleConnectors enables connector
        ' highlighting in the vector layouts.
        Dim NewPref As New tarpSession.tarpPreference()

        ' CoverGUIIndex cycles through CoverGUILog. An unset index starts at 0, each call adds
        ' one, and once it passes the log's upper bound it wraps back to 1. With an upper bound of
        ' 10 the values run 1 to 10 and then 1 again, so after these three lines the index is
        ' never 0.
        If IsNothing(CoverGUIIndex) Then CoverGUIIndex = 0
        CoverGUIIndex = CoverGUIIndex + 1
        If CoverGUIIndex > CoverGUILog.GetUpperBound(0) Then CoverGUIIndex = 1

Line1:
        Dim i As Integer
        Dim j As Integer
        Dim StartTime As Long = Now.Ticks
        Dim Progress As String = "Determining type of object selected"

        ' -1 means no node index is known. The node plot branch further down runs only when this
        ' has been replaced, so a node name for which GetNodeIndex returns -1 ends the method at
        ' the plotting stage.
        Dim NodeSelectionIndex As Integer = -1
        Dim NodeSelected As String = ""
        Dim SubmodelSelected As String = ""
        Dim GroupSelected As String = ""
        Dim GroupLevel As Byte = 0
        Dim SuperGroupSelected As String
        Dim SuperGroupLevel As Byte
        ' A Byte starts at 0, so this always sets SuperGroupLevel to 1. It stays 1 unless the
        ' deeper-path lookup below assigns a level taken from the tree path.
        If SuperGroupLevel = 0 Then SuperGroupLevel = 1

        ' With nothing selected there is nothing to plot, so the flag is cleared and the plot and
        ' both grids keep what they showed before.
        If IsNothing(TempTree.SelectedNode) Then
            StillInTempTreeSelect = False
            Exit Sub
            'nothing to see here...
        End If

        If IsNothing(TempTree.SelectedNode) = True Then
            NodeSelected = LastTempTreeNodeSelection
            SubmodelSelected = LastTempTreeSubmodelSelection
            GroupSelected = LastTempTreeGroupSelection
            GroupLevel = LastTempTreeGroupLevel
            SuperGroupSelected = LastTempTreeSuperGroupSelection
            SuperGroupLevel = LastTempTreeSuperGroupLevel
            If GroupSelected <> "" And GroupLevel = 1 Then
                CurrentGHM = MajorGHM
            ElseIf GroupSelected <> "" And GroupLevel = 2 Then
                CurrentGHM = MinorGHM
            ElseIf GroupSelected <> "" And GroupLevel = 3 Then
                CurrentGHM = SubGHM
            ElseIf GroupSelected <> "" And GroupLevel = 4 Then
                CurrentGHM = Sub2GHM
            ElseIf GroupSelected <> "" And GroupLevel = 5 Then
                CurrentGHM = Sub3GHM
            ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 1 Then
                CurrentGHM = MajorSuperGHM
            ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 2 Then
                CurrentGHM = MinorSuperGHM
            ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 3 Then
                CurrentGHM = SubSuperGHM
            ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 4 Then
                CurrentGHM = Sub2SuperGHM
            ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 5 Then
                CurrentGHM = Sub3SuperGHM
            End If
        Else
            ' Root entries such as the "Nodes", "Groups" and "SuperGroups" headings have no parent
            ' and carry no data, so selecting one changes nothing on screen.
            If IsNothing(TempTree.SelectedNode.Parent) Then
                StillInTempTreeSelect = False
                Exit Sub
            End If
            If IsNothing(TempTree) Then
                StillInTempTreeSelect = False
                Exit Sub
            End If

            ' The entity type comes from where the entry sits in the tree. A direct child of
            ' "Nodes" is a submodel, a direct child of "Groups" is a top-level group with
            ' GroupLevel 1, and a direct child of "SuperGroups" is a top-level supergroup.
            If TempTree.SelectedNode.Parent.Text = "Nodes" Then
                SubmodelSelected = TempTree.SelectedNode.Text
            ElseIf TempTree.SelectedNode.Parent.Text = "Groups" Then
                GroupSelected = TempTree.SelectedNode.Text
                GroupLevel = 1
            ElseIf TempTree.SelectedNode.Parent.Text = "SuperGroups" Then
                SuperGroupSelected = TempTree.SelectedNode.Text
                GroupLevel = 1
            Else
                ' A grandchild of "Nodes" is a node inside a submodel, named as the submodel text,
                ' a dot, then the node text. An entry "10" under submodel "PANEL" becomes
                ' "PANEL.10", which is the form handed to CoverData.Temps.GetNodeIndex below.
                If Not IsNothing(TempTree.SelectedNode.Parent.Parent) AndAlso TempTree.SelectedNode.Parent.Parent.Text = "Nodes" Then
                    NodeSelected = TempTree.SelectedNode.Parent.Text & "." & TempTree.SelectedNode.Text
                ElseIf TempTree.SelectedNode.FullPath Like "Groups\*" Then
                    For i = 0 To CoverData.Groups.Count - 1
                        If TempTree.SelectedNode.Text = CoverData.Groups.Item(i).GroupName Then
                            GroupSelected = TempTree.SelectedNode.Text
                            GroupLevel = SubstringCount(TempTree.SelectedNode.FullPath, "\")
                            Exit For
                        End If
                    Next
                    ' A For loop that finishes without Exit For leaves its counter one past the
                    ' last index. So i equal to Groups.Count means no group had this name: with
                    ' three groups and no match, i ends at 3 and the entry is treated as a plain
                    ' node.
                    If i = CoverData.Groups.Count Then
                        NodeSelected = TempTree.SelectedNode.Text
                    End If
                ElseIf TempTree.SelectedNode.FullPath Like "SuperGroups\*" Then
                    ' Supergroup entries are looked up in the same CoverData.Groups list. If no
                    ' name matches, nothing is set and the selection falls through to the node
                    ' case with an empty name. The method then ends at the plotting stage without
                    ' drawing anything.
                    For i = 0 To CoverData.Groups.Count - 1
                        If TempTree.SelectedNode.Text = CoverData.Groups.Item(i).GroupName Then
                            SuperGroupSelected = TempTree.SelectedNode.Text
                            SuperGroupLevel = SubstringCount(TempTree.SelectedNode.FullPath, "\")
                            Exit For
                        End If
                    Next
                End If
            End If
            ' Unless TempTree.Tag holds "Don't Switch", CurrentGHM follows the selection level:
            ' levels 1 to 5 pick the Major, Minor, Sub, Sub2 and Sub3 heat maps, with separate
            ' Super maps for supergroups. A level outside 1 to 5, or a node or submodel selection,
            ' leaves CurrentGHM unchanged. An unset Tag compares equal to empty text, so by
            ' default the switch happens.
            If TempTree.Tag <> "Don't Switch" Then
                If GroupSelected <> "" And GroupLevel = 1 Then
                    CurrentGHM = MajorGHM
                ElseIf GroupSelected <> "" And GroupLevel = 2 Then
                    CurrentGHM = MinorGHM
                ElseIf GroupSelected <> "" And GroupLevel = 3 Then
                    CurrentGHM = SubGHM
                ElseIf GroupSelected <> "" And GroupLevel = 4 Then
                    CurrentGHM = Sub2GHM
                ElseIf GroupSelected <> "" And GroupLevel = 5 Then
                    CurrentGHM = Sub3GHM
                ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 1 Then
                    CurrentGHM = MajorSuperGHM
                ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 2 Then
                    CurrentGHM = MinorSuperGHM
                ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 3 Then
                    CurrentGHM = SubSuperGHM
                ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 4 Then
                    CurrentGHM = Sub2SuperGHM
                ElseIf SuperGroupSelected <> "" And SuperGroupLevel = 5 Then
                    CurrentGHM = Sub3SuperGHM
                End If
            End If

            ' CurSelectionType encodes the choice in the priority order submodel, group,
            ' supergroup, node. A group gets 1 plus its level, so level 1 gives 2 and level 5
            ' gives 6; a supergroup gets 10 plus its level, giving 11 to 15. Later code depends on
            ' this encoding: CurSelectionType minus 1 is handed to MakeHeatFlowMatrix, and values
            ' above 6 trigger the connector visibility step at the end.
            If SubmodelSelected <> "" Then
                CurNodeOrGroup = SubmodelSelected
                CurSelectionType = tarpSelectionType.TARPSub
            ElseIf GroupSelected <> "" Then
                CurNodeOrGroup = GroupSelected
                CurSelectionType = 1 + GroupLevel
            ElseIf SuperGroupSelected <> "" Then
                CurNodeOrGroup = SuperGroupSelected
                CurSelectionType = 10 + SuperGroupLevel
            Else
                CurNodeOrGroup = NodeSelected
                CurSelectionType = tarpSelectionType.TARPNode
            End If

            ' Each selection type keeps its own last-value field and clears the other three when
            ' it changes. Selecting node A, then a group, then A again therefore redraws A, while
            ' selecting A twice in a row returns at the check below without touching the plot or
            ' either grid.
            If NodeSelected <> "" Then
                NodeSelectionIndex = CoverData.Temps.GetNodeIndex(NodeSelected)
                If NodeSelected = LastTempTreeNodeSelection Then
                    StillInTempTreeSelect = False
                    Exit Sub
                Else
                    LastTempTreeNodeSelection = NodeSelected
                    LastTempTreeSubmodelSelection = ""
                    LastTempTreeGroupSelection = ""
                    LastTempTreeSuperGroupSelection = ""
                End If
            End If

            If SubmodelSelected <> "" Then
                ' This is the same repeat guard for submodels: an unchanged submodel name exits
                ' early, and a new one becomes the only non-empty last-selection field.
                If SubmodelSelected = LastTempTreeSubmodelSelection Then
                    StillInTempTreeSelect = False
                    Exit Sub
                Else
                    LastTempTreeNodeSelection = ""
                    LastTempTreeSubmodelSelection = SubmodelSelected
                    LastTempTreeGroupSelection = ""
                    LastTempTreeSuperGroupSelection = ""
                End If
            End If

            If GroupSelected <> "" Then
                ' For groups the level is stored alongside the name. The guard compares names
                ' only, so the same group name selected again exits here whatever level it was
                ' reached at.
                If GroupSelected = LastTempTreeGroupSelection Then
                    StillInTempTreeSelect = False
                    Exit Sub
                Else
                    LastTempTreeNodeSelection = ""
                    LastTempTreeSubmodelSelection = ""
                    LastTempTreeSuperGroupSelection = ""
                    LastTempTreeGroupSelection = GroupSelected
                    LastTempTreeGroupLevel = GroupLevel
                    ' When LinkCanvasAndTreeSelection is checked, the tree choice is mirrored onto
                    ' the heat map. Every box whose name matches case-insensitively marks the
                    ' group as the selected "Box", stored in upper case. The loop does not stop at
                    ' the first match, but any number of matches sets the same values.
                    If Not IsNothing(CurrentGHM) And LinkCanvasAndTreeSelection.Checked = True Then
                        For i = 0 To CurrentGHM.HMBoxes.Count - 1
                            If CurrentGHM.HMBoxes(i).Name.ToUpper = GroupSelected.ToUpper Then
                                CurrentGHM.SelectedType = "Box"
                                CurrentGHM.SelectedObject = GroupSelected.ToUpper
                            End If
                        Next
                    End If
                End If
            End If

            If SuperGroupSelected <> "" Then
                ' This is the same repeat guard and canvas mirroring for supergroups, using the
                ' supergroup name and SuperGroupLevel.
                If SuperGroupSelected = LastTempTreeSuperGroupSelection Then
                    StillInTempTreeSelect = False
                    Exit Sub
                Else
                    LastTempTreeNodeSelection = ""
                    LastTempTreeSubmodelSelection = ""
                    LastTempTreeGroupSelection = ""
                    LastTempTreeSuperGroupSelection = SuperGroupSelected
                    LastTempTreeSuperGroupLevel = SuperGroupLevel
                    If Not IsNothing(CurrentGHM) And LinkCanvasAndTreeSelection.Checked = True Then
                        For i = 0 To CurrentGHM.HMBoxes.Count - 1
                            If CurrentGHM.HMBoxes(i).Name.ToUpper = SuperGroupSelected.ToUpper Then
                                CurrentGHM.SelectedType = "Box"
                                CurrentGHM.SelectedObject = SuperGroupSelected.ToUpper
                            End If
                        Next
                    End If
                End If
            End If

        End If

        TimeLog &= vbNewLine & "Determining Selected Entity:" & (Now.Ticks - StartTime) / 10000000
        StartTime = Now.Ticks

line3:
        Progress = "Plotting Submodel Data"
        ' Submodel plotting also needs CoverData.Temps.LocalSubmodelList. When that list is
        ' Nothing, the submodel falls through the remaining branches, none of which match, and the
        ' method ends without plotting.
        If SubmodelSelected <> "" And Not IsNothing(CoverData.Temps.LocalSubmodelList) Then
            Progress = "Adding Plot Legend Headers - Submodel"
            ' ReDim sets the upper bound, so Series(4) holds five curves: temperature with its
            ' minimum and maximum, then heat and capacitance. The temperature curves and the other
            ' two pass opposite values for the seventh and ninth PlotSeries arguments.
            ' GeneratePlotData is then called on the filled Series array.
            ReDim CoverPlot.Series(4)
            CoverPlot.Series(0) = New PlotSeries("Sub", "T", SubmodelSelected, "Temp", "Solid", "Black", False, 1, True)
            CoverPlot.Series(1) = New PlotSeries("Sub", "Tmin", SubmodelSelected, "Tmin", "Dashed", "Blue", False, 1, True)
            CoverPlot.Series(2) = New PlotSeries("Sub", "Tmax", SubmodelSelected, "Tmax", "Dashed", "Red", False, 1, True)
            CoverPlot.Series(3) = New PlotSeries("Sub", "Q", SubmodelSelected, "Heat", "Solid", "Red", True, 1, False)
            CoverPlot.Series(4) = New PlotSeries("Sub", "C", SubmodelSelected, "Cap", "Solid", "BrightGreen", True, 1, False)
            CoverPlot.PlotTitle = SubmodelSelected
            CoverPlot.GeneratePlotData(0.001, "Type then Heat")

        ElseIf GroupSelected <> "" Then
            Progress = "Adding Plot Legend Headers - Group"
            ' Groups get eight curves, adding environment, BL and sink series to the five submodel
            ' ones. Each label is indented two spaces per level below 1, so a level-3 group named
            ' "PANEL" is labelled with four leading spaces.
            ReDim CoverPlot.Series(7)
            CoverPlot.Series(0) = New PlotSeries("Grp", "T", Space((GroupLevel - 1) * 2) & GroupSelected, "Temp", "Solid", "Black", False, 1, True)
            CoverPlot.Series(1) = New PlotSeries("Grp", "Tmin", Space((GroupLevel - 1) * 2) & GroupSelected, "Tmin", "Dashed", "Blue", False, 1, True)
            CoverPlot.Series(2) = New PlotSeries("Grp", "Tmax", Space((GroupLevel - 1) * 2) & GroupSelected, "Tmax", "Dashed", "Red", False, 1, True)
            CoverPlot.Series(3) = New PlotSeries("Grp", "Q", Space((GroupLevel - 1) * 2) & GroupSelected, "Heat", "Solid", "Red", True, 1, False)
            CoverPlot.Series(4) = New PlotSeries("Grp", "C", Space((GroupLevel - 1) * 2) & GroupSelected, "Cap", "Solid", "BrightGreen", True, 1, False)
            CoverPlot.Series(5) = New PlotSeries("Grp", "Env", Space((GroupLevel - 1) * 2) & GroupSelected, "Env", "Dashed", "Turquoise", True, 1, False)
            CoverPlot.Series(6) = New PlotSeries("Grp", "BL", Space((GroupLevel - 1) * 2) & GroupSelected, "BL", "Dashed", "Orange", True, 1, False)
            CoverPlot.Series(7) = New PlotSeries("Grp", "Snk", Space((GroupLevel - 1) * 2) & GroupSelected, "Sink", "Solid", "Orange", False, 1, False)
            CoverPlot.PlotTitle = GroupSelected
            CoverPlot.GeneratePlotData(0.001, "Type then Heat")

        ElseIf SuperGroupSelected <> "" Then 'supergroup selected plot setup

            Progress = "Adding Plot Legend Headers - Group"
            ' Supergroups use the same eight curves and "Grp" prefix as groups, with the
            ' indentation taken from SuperGroupLevel instead of GroupLevel.
            ReDim CoverPlot.Series(7)
            CoverPlot.Series(0) = New PlotSeries("Grp", "T", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Temp", "Solid", "Black", False, 1, True)
            CoverPlot.Series(1) = New PlotSeries("Grp", "Tmin", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Tmin", "Dashed", "Blue", False, 1, True)
            CoverPlot.Series(2) = New PlotSeries("Grp", "Tmax", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Tmax", "Dashed", "Red", False, 1, True)
            CoverPlot.Series(3) = New PlotSeries("Grp", "Q", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Heat", "Solid", "Red", True, 1, False)
            CoverPlot.Series(4) = New PlotSeries("Grp", "C", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Cap", "Solid", "BrightGreen", True, 1, False)
            CoverPlot.Series(5) = New PlotSeries("Grp", "Env", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Env", "Dashed", "Turquoise", True, 1, False)
            CoverPlot.Series(6) = New PlotSeries("Grp", "BL", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "BL", "Dashed", "Orange", True, 1, False)
            CoverPlot.Series(7) = New PlotSeries("Grp", "Snk", Space((SuperGroupLevel - 1) * 2) & SuperGroupSelected, "Sink", "Solid", "Orange", False, 1, False)
            CoverPlot.PlotTitle = SuperGroupSelected
            CoverPlot.GeneratePlotData(0.001, "Type then Heat")

        ElseIf NodeSelectionIndex <> -1 And NodeSelected <> "" Then
            ' Nodes get six curves: there is no minimum or maximum temperature, but the same heat,
            ' capacitance, environment, BL and sink series as groups.
            Progress = "Adding Plot Legend Headers - Node"
            ReDim CoverPlot.Series(5)
            CoverPlot.Series(0) = New PlotSeries("Nod", "T", NodeSelected, "Temp", "Solid", "Black", False, 1, True)
            CoverPlot.Series(1) = New PlotSeries("Nod", "Q", NodeSelected, "Heat", "Solid", "Red", True, 1, False)
            CoverPlot.Series(2) = New PlotSeries("Nod", "C", NodeSelected, "Cap", "Solid", "BrightGreen", True, 1, False)
            CoverPlot.Series(3) = New PlotSeries("Nod", "Env", NodeSelected, "Env", "Dashed", "Turquoise", True, 1, False)
            CoverPlot.Series(4) = New PlotSeries("Nod", "BL", NodeSelected, "BL", "Dashed", "Orange", True, 1, False)
            CoverPlot.Series(5) = New PlotSeries("Nod", "Snk", NodeSelected, "Sink", "Solid", "Orange", False, 1, False)
            CoverPlot.PlotTitle = NodeSelected
            CoverPlot.GeneratePlotData(0.001, "Type then Heat")


        Else
            ' Reached when no entity was resolved, for example a node whose NodeSelectionIndex
            ' stayed -1. The plot and both grids keep their previous contents.
            StillInTempTreeSelect = False
            Exit Sub
        End If

        ' PlotDataGrid is filled from CoverPlot. The check that follows treats row 6 as the first
        ' data row and reads column 2, which is why it needs more than two columns. If the first
        ' or last data row shows "NaN", "Infinity" or "-Infinity" there, the axes are not defined
        ' and PictureBox1 is not repainted, but the heat-flow part still runs.
        CoverPlot.UpdatePlotDataGrid(PlotDataGrid)
        Dim OkToPlotCoverPlot As Boolean = True

        If PlotDataGrid.ColumnCount > 2 Then
            If PlotDataGrid.Rows(6).Cells(2).Value = "NaN" Or PlotDataGrid.Rows(6).Cells(2).Value = "-Infinity" Or PlotDataGrid.Rows(6).Cells(2).Value = "Infinity" Then
                OkToPlotCoverPlot = False
            End If
            If PlotDataGrid.Rows(PlotDataGrid.RowCount - 1).Cells(2).Value = "NaN" Or PlotDataGrid.Rows(PlotDataGrid.RowCount - 1).Cells(2).Value = "-Infinity" Or PlotDataGrid.Rows(PlotDataGrid.RowCount - 1).Cells(2).Value = "Infinity" Then
                OkToPlotCoverPlot = False
            End If
        End If

        Progress = "Defining Plot"

        CoverPlot.PlotTitle = CurNodeOrGroup
        If OkToPlotCoverPlot = True Then

            ' Refresh invalidates PictureBox1 and forces an immediate repaint, so the newly
            ' defined plot appears before the slower heat-flow table is built.
            CoverPlot.DefinePlotAxes(PlotX1, PlotX2, PlotY1, PlotY2, 0, 0, PlotXSub, PlotYSub)

            Progress = "Refreshing PictureBox1"
            PictureBox1.Refresh()
            Progress = "PictureBox1 Refreshed"
        End If

        TimeLog &= vbNewLine & "PlotDataGrid Complete:" & (Now.Ticks - StartTime) / 10000000
        StartTime = Now.Ticks

        '-----------------------------Temp Table finished - do heat flows!--------------------------------------------

        'If the TMMNetwork has more than just a single conductor, we have real nodal connectivity and can 
        'take on the detailed heat flows data.
        If CoverData.BHF.TMMNetwork.tmmConductors.Count < 2 Then
            ' With fewer than two conductors the plot is still updated, but HeatFlowGrid keeps
            ' whatever it showed for the previous selection.
            StillInTempTreeSelect = False
            Exit Sub
        End If

        Progress = "Checking HeatFlow Thread Completion Status"

        ' QueryThreads returns bit flags that are tested with And. Only the bits 1, 2, 4, 16, 32,
        ' 1024 and 2048 are examined, and each selection type uses its own subset.
        Dim i_thread_flags As Integer = (CoverData.QueryThreads())

        ' Both values start False. A selection type whose bits are not set keeps them False, and a
        ' False TopoNetworkReady is what lets the table be built below.
        Dim TopoNetworkReady As Boolean = False
        Dim NodalNetworkReady As Boolean = False

        ' For a node, both values depend on bit 1 alone. Flags of 1 or 3 make both True, and flags
        ' of 2 leave both False.
        If NodeSelected <> "" Then
            If (i_thread_flags And 1) = _
             1 Then TopoNetworkReady = True
            If (i_thread_flags And 1) = _
             1 Then NodalNetworkReady = True
        End If

        ' Each Not(... AndAlso ...) is De Morgan for an either-bit test. For a submodel,
        ' TopoNetworkReady is True when bit 2, 4 or 1024 is set, and NodalNetworkReady when bit 1,
        ' 2 or 4 is set. Flags of 1 therefore give False and True, and flags of 4 give True for
        ' both.
        If SubmodelSelected <> "" Then
            If Not ((i_thread_flags And 2) <> _
             2 AndAlso (i_thread_flags And 4) <> _
             4) _
             OrElse (i_thread_flags And 1024) = _
             1024 Then TopoNetworkReady = True
            If Not ((i_thread_flags And 1) <> _
             1 AndAlso (i_thread_flags And 2) <> _
             2) _
             OrElse (i_thread_flags And 4) = _
             4 Then NodalNetworkReady = True
        End If

        ' Groups and supergroups test bits 16, 32 and 2048 for TopoNetworkReady, and bits 1, 16
        ' and 32 for NodalNetworkReady. With flags equal to 1 only the second becomes True, so the
        ' heat-flow table is built.
        If GroupSelected <> "" Or SuperGroupSelected <> "" Then
            If Not ((i_thread_flags And 16) <> _
             16 AndAlso (i_thread_flags And 32) <> _
             32) _
             OrElse (i_thread_flags And 2048) = _
             2048 Then TopoNetworkReady = True
            If Not ((i_thread_flags And 1) <> _
             1 AndAlso (i_thread_flags And 16) <> _
             16) _
             OrElse (i_thread_flags And 32) = _
             32 Then NodalNetworkReady = True
        End If

        Progress = "Heat Flows Done - Initializing Data"

        ' All cells are centre-aligned by default; later code changes only fonts and colours per
        ' cell, never alignment.
        HeatFlowGrid.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

        Dim StartIndex As Integer = 0
        Dim RowIndex As Integer
        ' The count is five fixed columns plus one block of NoTimesteps columns for each quantity
        ' switched on. With 10 timesteps and both temperatures and heat flows shown, that gives 5
        ' + 10 + 10 = 25.
        Dim TotalNumberOfColumns As Integer = 5

        Progress = "Heat Flows Done - Initializing Data - TempColIndex"
        If ShowTemperatures = True Then TotalNumberOfColumns = TotalNumberOfColumns + CoverData.Temps.NoTimesteps

        Progress = "Heat Flows Done - Initializing Data - CondColIndex"
        If ShowConductances = True Then TotalNumberOfColumns = TotalNumberOfColumns + CoverData.Temps.NoTimesteps

        Progress = "Heat Flows Done - Initializing Data - HeatColIndex"
        If ShowHeatFlows = True Then TotalNumberOfColumns = TotalNumberOfColumns + CoverData.Temps.NoTimesteps

        Progress = "Heat Flows Done - Initializing Data - TextMatrix"
        ReDim TextMatrix(TotalNumberOfColumns, 500)

        Progress = "Heat Flows Done - Initializing Data - HeatFlowHeaders"
        Dim HeatFlowHeaders(TotalNumberOfColumns) As String

        Progress = "Heat Flows Done - Initializing Data - TimeStepHeaders"
        Dim TimeStepHeaders(TotalNumberOfColumns) As String

        Progress = "Heat Flows Done - Initializing Data - HeatFlowTempSource"
        Dim HeatFlowTempSource(TotalNumberOfColumns) As String

        TimeLog &= vbNewLine & "HeatData Initialization:" & (Now.Ticks - StartTime) / 10000000
        StartTime = Now.Ticks

line4:
        ' The plot grid's data start at row 6, so the selected row minus 6 is the timestep index.
        ' The first data row gives 0, and any heading row gives a negative value.
        Dim PlotDataGridRow As Integer = PlotDataGrid.CurrentCell.RowIndex - 6

        ' DataView chooses the table layout: 0 shows every timestep, 1 keeps only the selected
        ' timestep's columns, and values above 1 build a box-to-box matrix. Without a selected
        ' timestep row, or when a node is selected, layout 0 is forced.
        Dim DataView As Byte = NewPref.ShowMatrixHeatFlows
        If PlotDataGridRow < 0 Then DataView = 0
        If NodeSelected <> "" Then DataView = 0 'turn off separate heat flow when showing node flows

        ' The table is rebuilt only while TopoNetworkReady is False. When it is True, the Else at
        ' the end returns, leaving HeatFlowGrid as it was and skipping the connector step.
        If TopoNetworkReady = False Then
            Progress = "Heat Flows Calculations - Done Calculating"

            If SubmodelSelected <> "" Then
                ' Each entity type has its own switch. With HFCalculateSubmodels,
                ' HFCalculateGroups or HFCalculateNodes off, the method ends here with the plot
                ' updated but the grid unchanged.
                If HFCalculateSubmodels = False Then StillInTempTreeSelect = False : Exit Sub
                Progress = "Setting HeatFlows (Done Calculating) for Submodel: " & SubmodelSelected
                ' For matrix layouts the matrix is made first and SetHeatFlowData runs after it.
                ' SetHeatFlowData takes the node, submodel and group names in its first three
                ' slots, with only the relevant one filled, plus the level, the sort and
                ' minimum-heat box texts, and DataView. Its result is read back from
                ' CoverData.BHF.HeatFlowData.
                If DataView > 0 Then CoverData.BHF.MakeHeatFlowMatrix(CurSelectionType - 1, PlotDataGridRow)
                CoverData.BHF.SetHeatFlowData("", SubmodelSelected, "", 0, SortByValue.Text, MinHeatValue.Text, True, DataView)
                TimeLog &= vbNewLine & "Setting Submodel HeatFlow Data:" & (Now.Ticks - StartTime) / 10000000
                StartTime = Now.Ticks
            ElseIf GroupSelected <> "" Then
                If HFCalculateGroups = False Then StillInTempTreeSelect = False : Exit Sub
                Progress = "Setting HeatFlows (Done Calculating) for Group: " & GroupSelected
                ' For a group, CurSelectionType minus 1 equals GroupLevel, so a level-2 group
                ' passes 2 as the first MakeHeatFlowMatrix argument.
                If DataView > 0 Then CoverData.BHF.MakeHeatFlowMatrix(CurSelectionType - 1, PlotDataGridRow)
                CoverData.BHF.SetHeatFlowData("", "", GroupSelected, GroupLevel, SortByValue.Text, MinHeatValue.Text, True, DataView)
                TimeLog &= vbNewLine & "Setting Group HeatFlow Data:" & (Now.Ticks - StartTime) / 10000000
                StartTime = Now.Ticks
            ElseIf SuperGroupSelected <> "" Then
                If HFCalculateGroups = False Then StillInTempTreeSelect = False : Exit Sub
                Progress = "Setting HeatFlows (Done Calculating) for Group: " & GroupSelected
                ' Supergroups use the Super variants of both calls and pass CurSelectionType
                ' without subtracting 1, that is 10 plus the level; a level-2 supergroup passes
                ' 12.
                If DataView > 0 Then CoverData.BHF.MakeHeatFlowMatrixSuper(CurSelectionType, PlotDataGridRow)
                CoverData.BHF.SetHeatFlowDataSuper("", "", SuperGroupSelected, SuperGroupLevel, SortByValue.Text, MinHeatValue.Text, True, DataView)
                TimeLog &= vbNewLine & "Setting Group HeatFlow Data:" & (Now.Ticks - StartTime) / 10000000
                StartTime = Now.Ticks
            ElseIf NodeSelected <> "" Then
                If HFCalculateNodes = False Then StillInTempTreeSelect = False : Exit Sub
                Progress = "Setting HeatFlows (Done Calculating) for Node: " & NodeSelected
                ' Node flows are always requested with DataView 0, matching the full layout forced
                ' for nodes above.
                CoverData.BHF.SetHeatFlowData(NodeSelected, "", "", 0, SortByValue.Text, MinHeatValue.Text, True, 0)
                TimeLog &= vbNewLine & "Setting Node HeatFlow Data:" & (Now.Ticks - StartTime) / 10000000
                StartTime = Now.Ticks
            End If

            ' In the matrix layouts each box appears twice in HeatFlowData: as column c, with its
            ' name in row 9, and as row c+8. This pass fills row 8 and column 0 of row c+8 with
            ' the box's temperature at the selected timestep, and row 0 with its heat. Both values
            ' are found by name in the group lists at LocalGroupLevel equal to GroupLevel minus 1,
            ' the same level used to find the selected group itself in EnvHeats.
            If DataView > 1 And PlotDataGridRow >= 0 And GroupSelected <> "" Then
                Progress = "Assigning Matrix temps and Heats"
                PlotDataGridRow = PlotDataGrid.CurrentCell.RowIndex - 6
                Dim currHMBox As String
                For i = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                    'matrix temp
                    currHMBox = CoverData.BHF.HeatFlowData(9, i)
                    For j = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                        If currHMBox = CoverData.Temps.LocalGroupList(j) And (GroupLevel - 1) = CoverData.Temps.LocalGroupLevel(j) Then
                            CoverData.BHF.HeatFlowData(8, i) = CoverData.Temps.LocalGroupData(j, PlotDataGridRow)
                            CoverData.BHF.HeatFlowData(i + 8, 0) = CoverData.Temps.LocalGroupData(j, PlotDataGridRow)
                            Exit For
                        End If
                    Next
                    'matrix heat
                    For j = 0 To CoverData.Heats.LocalGroupList.GetUpperBound(0)
                        If currHMBox = CoverData.Heats.LocalGroupList(j) And (GroupLevel - 1) = CoverData.Heats.LocalGroupLevel(j) Then
                            CoverData.BHF.HeatFlowData(0, i) = CoverData.Heats.LocalGroupData(j, PlotDataGridRow)
                            Exit For
                        End If
                    Next
                    ' Row 7 becomes the total of rows 0 to 6 in that column, adding each numeric
                    ' entry after converting the stored text with CDbl. With row 0 numeric and
                    ' rows 0 to 6 holding 5, 2 and -1 among blanks, row 7 ends as 6.
                    If IsNumeric(CoverData.BHF.HeatFlowData(0, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(0, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(1, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(1, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(2, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(2, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(3, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(3, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(4, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(4, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(5, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(5, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(6, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(6, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                Next



            ElseIf DataView > 1 And PlotDataGridRow >= 0 And SuperGroupSelected <> "" Then
                Progress = "Assigning Matrix temps and Heats - Super Group"
                PlotDataGridRow = PlotDataGrid.CurrentCell.RowIndex - 6
                Dim currHMBox As String
                ' In the supergroup version, a box name matches either at SuperGroupLevel minus 1
                ' or at level 0, whichever entry comes first in the list. A box with no entry at
                ' the supergroup's own level therefore still receives the level-0 group's
                ' temperature and heat.
                For i = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                    'matrix temp
                    currHMBox = CoverData.BHF.HeatFlowData(9, i)
                    For j = 0 To CoverData.Temps.LocalGroupList.GetUpperBound(0)
                        If currHMBox = CoverData.Temps.LocalGroupList(j) And (SuperGroupLevel - 1) = CoverData.Temps.LocalGroupLevel(j) Then
                            CoverData.BHF.HeatFlowData(8, i) = CoverData.Temps.LocalGroupData(j, PlotDataGridRow)
                            CoverData.BHF.HeatFlowData(i + 8, 0) = CoverData.Temps.LocalGroupData(j, PlotDataGridRow)
                            Exit For
                        ElseIf currHMBox = CoverData.Temps.LocalGroupList(j) And CoverData.Temps.LocalGroupLevel(j) = 0 Then
                            CoverData.BHF.HeatFlowData(8, i) = CoverData.Temps.LocalGroupData(j, PlotDataGridRow)
                            CoverData.BHF.HeatFlowData(i + 8, 0) = CoverData.Temps.LocalGroupData(j, PlotDataGridRow)
                            Exit For
                        End If
                    Next
                    'matrix heat
                    For j = 0 To CoverData.Heats.LocalGroupList.GetUpperBound(0)
                        If currHMBox = CoverData.Heats.LocalGroupList(j) And (SuperGroupLevel - 1) = CoverData.Heats.LocalGroupLevel(j) Then
                            CoverData.BHF.HeatFlowData(0, i) = CoverData.Heats.LocalGroupData(j, PlotDataGridRow)
                            Exit For
                        ElseIf currHMBox = CoverData.Heats.LocalGroupList(j) And CoverData.Heats.LocalGroupLevel(j) = 0 Then
                            CoverData.BHF.HeatFlowData(0, i) = CoverData.Heats.LocalGroupData(j, PlotDataGridRow)
                            Exit For
                        End If
                    Next
                    If IsNumeric(CoverData.BHF.HeatFlowData(0, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(0, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(1, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(1, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(2, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(2, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(3, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(3, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(4, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(4, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(5, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(5, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                    If IsNumeric(CoverData.BHF.HeatFlowData(6, i)) Then CoverData.BHF.HeatFlowData(7, i) = CDbl(CoverData.BHF.HeatFlowData(6, i)) + CDbl(CoverData.BHF.HeatFlowData(7, i))
                Next

            End If
            ' If HeatFlowData is Nothing after the calls above, the grid is not cleared and the
            ' method ends with only the plot refreshed.
            If IsNothing(CoverData.BHF.HeatFlowData) Then
                StillInTempTreeSelect = False
                Exit Sub
            End If

            'remove env from heat to space to turn off
            Progress = "Adding data to CoverData Matrix"
            TimeLog &= vbNewLine & "Transferring from BHF to to CoverData:" & (Now.Ticks - StartTime) / 10000000
            StartTime = Now.Ticks

            ' SuspendLayout defers layout while rows and columns are rebuilt. The matching
            ' ResumeLayout runs after the table is finished and also in the error handler, so an
            ' error mid-build does not leave layout suspended.
            HeatFlowGrid.SuspendLayout()
            HeatFlowGrid.Rows.Clear()
            TimeLog &= vbNewLine & "Add HeatGrid Cols:" & (Now.Ticks - StartTime) / 10000000
            StartTime = Now.Ticks

            Progress = "Adding data to [HeatFlowGrid] - Done Calculating"
            Dim ApplyMatrixHeaders As Boolean = False
            Dim NewRow() As String
            Dim HeatFlowColumns() As DataGridViewTextBoxColumn
            Dim StartCol As Integer
            Dim EndCol As Integer
            Dim EnvData(,) As String
            Dim GrpIndex As Integer
            Dim k As Integer
line5:
            ' Each row i of HeatFlowData becomes grid row i, so HeatFlowGrid.Rows(i) below
            ' addresses the row just added. NewRow is sized once, at i = 0. For layouts other than
            ' 1 it gets one slot per source column. For layout 1 with a selected timestep it gets
            ' the fixed columns plus one slot per shown quantity, and new grid columns are created
            ' to match.
            For i = 0 To CoverData.BHF.HeatFlowData.GetUpperBound(0)
                If i = 0 And DataView <> 1 Then
                    ReDim NewRow(CoverData.BHF.HeatFlowData.GetUpperBound(1))
                ElseIf i = 0 And DataView = 1 And PlotDataGrid.CurrentCell.RowIndex - 6 > -1 Then

                    StartCol = 5
                    EndCol = 0

                    If ShowT.Checked = True Then
                        ' The selected timestep's columns start at 5 plus the timestep index once
                        ' for each quantity shown. For timestep 3 with T and Q checked,
                        ' StartCol = 5+3+3 = 11 and two columns are copied.
                        StartCol = StartCol + PlotDataGrid.CurrentCell.RowIndex - 6
                        EndCol = EndCol + 1
                    End If
                    If ShowG.Checked = True Then
                        StartCol = StartCol + PlotDataGrid.CurrentCell.RowIndex - 6
                        EndCol = EndCol + 1
                    End If
                    If ShowQ.Checked = True Then
                        StartCol = StartCol + PlotDataGrid.CurrentCell.RowIndex - 6
                        EndCol = EndCol + 1
                    End If
                    ' A "Bij" label in row 6, column 5 marks an extra fixed column, so six fixed
                    ' columns precede the timestep values instead of five. With T and Q shown,
                    ' NewRow gets an upper bound of 7 with "Bij" and 6 without, matching the slot
                    ' example further down.
                    If CoverData.BHF.HeatFlowData(6, 5) = "Bij" Then
                        ReDim NewRow(5 + EndCol)
                        ApplyMatrixHeaders = True
                        ReDim Preserve HeatFlowColumns(5 + EndCol)
                    Else
                        ReDim NewRow(4 + EndCol)
                        ApplyMatrixHeaders = False
                        ReDim Preserve HeatFlowColumns(4 + EndCol)
                    End If
                    'add cols to grid
                    For j = 0 To HeatFlowColumns.GetUpperBound(0)
                        HeatFlowColumns(j) = New DataGridViewTextBoxColumn
                        HeatFlowColumns(j).FillWeight = 1
                        HeatFlowColumns(j).HeaderText = ""
                        HeatFlowColumns(j).Name = ""
                    Next
                    HeatFlowGrid.Columns.Clear()
                    HeatFlowGrid.Columns.AddRange(HeatFlowColumns)

                    ' With the extra "Bij" column the first timestep column moves one place right.
                    ' For timestep 3 with T and Q shown that is column 12, and EndCol becomes 13.
                    If ApplyMatrixHeaders = True Then StartCol += 1
                    ' After this, EndCol is the last source column, not a count. In the
                    ' example above it becomes 11+2-1 = 12.
                    EndCol = StartCol + EndCol - 1

                Else
                    Dim FirstTimestepIndex As Byte = 1
                End If

                'determine if removing env from heat to space
                GrpIndex = -1
                If NewPref.RemoveEnvFromHeatToSpace <> 0 Then

                    'find group env index
                    If GroupSelected <> "" Then
                        ' In layout 0 the selected group is found in EnvHeats by case-insensitive
                        ' name at LocalGroupLevel equal to GroupLevel minus 1. One environment
                        ' value is then built for each Temps timestep.
                        If DataView = 0 Then 'single timestep
                            'find group env index for single timestep
                            Progress = "Finding Envs Index - Group"
                            If CoverData.EnvHeats.NoTimesteps >= 0 Then
                                For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                    If CoverData.EnvHeats.LocalGroupList(j).ToUpper = GroupSelected.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = GroupLevel - 1 Then
                                        GrpIndex = j
                                        Exit For
                                    End If
                                Next
                            End If
                            'now set the envdata matrix
                            Progress = "Finding Envs Value - Group"
                            If GrpIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                If CoverData.EnvHeats.NoNodes > 0 Then
                                    ' EnvDataGrp is a two-row table used for interpolation. Row 0
                                    ' holds the EnvHeats times, with any non-numeric time stored
                                    ' as -99999, and row 1 holds the environment heat scaled by
                                    ' HeatMultiplier.
                                    Dim EnvDataGrp(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                    For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                        'load times
                                        If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) = True Then
                                            EnvDataGrp(0, j) = CSng(CoverData.EnvHeats.TimeSteps(j))
                                        Else
                                            EnvDataGrp(0, j) = -99999
                                        End If
                                        'load vals
                                        If GrpIndex = -1 Then
                                            EnvDataGrp(1, j) = 0.0
                                        Else
                                            EnvDataGrp(1, j) = CoverData.EnvHeats.LocalGroupData(GrpIndex, j) * HeatMultiplier
                                        End If
                                    Next
                                    'create env heat flow matrix then get env value for this timestep
                                    ReDim EnvData(1, CoverData.Temps.TimeSteps.GetUpperBound(0) - 1)
                                    For j = 0 To CoverData.Temps.NoTimesteps - 1
                                        ' Temps timesteps marked "SS" or -99999 take the first
                                        ' environment value; all others are interpolated at their
                                        ' own time and stored as text with four decimals. OrElse
                                        ' stops "SS" from reaching the numeric comparison, where
                                        ' text that is not a number cannot be converted.
                                        If CoverData.Temps.TimeSteps(j) = "SS" OrElse CoverData.Temps.TimeSteps(j) = -99999 Then
                                            EnvData(0, j) = -99999
                                            EnvData(1, j) = Format(EnvDataGrp(1, 0), "0.0000")
                                        Else
                                            EnvData(0, j) = CoverData.Temps.TimeSteps(j)
                                            'interpolate because timestep might not be the same as h.f. timestep if network timestep change has changed it 
                                            'because thermal runaway avoidance is active.  Need to interpolate
                                            EnvData(1, j) = Format(PiecewiseLinearInterpolation(EnvDataGrp, CoverData.Temps.TimeSteps(j)), "0.0000")
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' Layout 1 keeps a single environment value, for CurTimestep, in a
                            ' one-column EnvData.
                            If DataView = 1 Then 'single timestep
                                'find group env index for single timestep
                                Progress = "Finding Envs Index - Group"
                                If CoverData.EnvHeats.NoTimesteps >= 0 Then
                                    For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                        If CoverData.EnvHeats.LocalGroupList(j).ToUpper = GroupSelected.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = GroupLevel - 1 Then
                                            GrpIndex = j
                                            Exit For
                                        End If
                                    Next
                                End If
                                'now set the envdata matrix
                                Progress = "Finding Envs Value - Group"
                                If GrpIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                    If CoverData.EnvHeats.NoNodes > 0 Then
                                        Dim EnvDataGrp(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                        For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            'load times
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) = True Then
                                                EnvDataGrp(0, j) = CSng(CoverData.EnvHeats.TimeSteps(j))
                                            Else
                                                EnvDataGrp(0, j) = -99999
                                            End If
                                            'load vals
                                            If GrpIndex = -1 Then
                                                EnvDataGrp(1, j) = 0.0
                                            Else
                                                EnvDataGrp(1, j) = CoverData.EnvHeats.LocalGroupData(GrpIndex, j) * HeatMultiplier
                                            End If
                                        Next
                                        'create env heat flow matrix then get env value for this timestep
                                        ReDim EnvData(1, 0)
                                        If CurTimestep = "SS" OrElse CurTimestep = -99999 Then
                                            EnvData(0, k) = -99999
                                            EnvData(1, k) = Format(EnvDataGrp(1, 0), "0.0000")
                                        Else
                                            EnvData(0, k) = CurTimestep
                                            EnvData(1, k) = Format(PiecewiseLinearInterpolation(EnvDataGrp, CurTimestep), "0.0000")
                                        End If
                                    End If
                                End If
                            ElseIf DataView = 2 Or DataView = 4 Or DataView = 5 Then
                                ReDim EnvData(1, CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1)
                                Dim CurrMatrixRowHMBox As String
                                For k = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1
                                    CurrMatrixRowHMBox = CoverData.BHF.HeatFlowData(9, k)
                                    GrpIndex = -1
                                    'find group env index for single timestep
                                    Progress = "Finding Envs Index - Group"
                                    If CoverData.EnvHeats.NoTimesteps >= 0 Then
                                        For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                            If CoverData.EnvHeats.LocalGroupList(j).ToUpper = CurrMatrixRowHMBox.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = GroupLevel - 1 Then
                                                GrpIndex = j
                                                Exit For
                                            End If
                                        Next
                                    End If
                                    'now set the envdata matrix
                                    Progress = "Finding Envs Value - Group"
                                    If GrpIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                        If CoverData.EnvHeats.NoNodes > 0 Then
                                            Dim EnvDataGrp(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                            For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                                'load times
                                                If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) = True Then
                                                    EnvDataGrp(0, j) = CSng(CoverData.EnvHeats.TimeSteps(j))
                                                Else
                                                    EnvDataGrp(0, j) = -99999
                                                End If
                                                'load vals
                                                If GrpIndex = -1 Then
                                                    EnvDataGrp(1, j) = 0.0
                                                Else
                                                    EnvDataGrp(1, j) = CoverData.EnvHeats.LocalGroupData(GrpIndex, j) * HeatMultiplier
                                                End If
                                            Next
                                            'create env heat flow matrix then get env value for this timestep
                                            If CurTimestep = "SS" OrElse CurTimestep = -99999 Then 'ss value
                                                EnvData(0, k) = CurrMatrixRowHMBox
                                                EnvData(1, k) = Format(EnvDataGrp(1, 0), "0.0000")
                                            Else
                                                EnvData(0, k) = CurrMatrixRowHMBox
                                                EnvData(1, k) = Format(PiecewiseLinearInterpolation(EnvDataGrp, CurTimestep), "0.0000")
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    ElseIf SuperGroupSelected <> "" Then
                        ' Supergroups follow the same three cases as groups, matching names at
                        ' SuperGroupLevel minus 1.
                        If DataView = 0 Then 'single timestep
                            'find group env index for single timestep
                            Progress = "Finding Envs Index - SuperGroup"
                            If CoverData.EnvHeats.NoTimesteps >= 0 Then
                                For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                    If CoverData.EnvHeats.LocalGroupList(j).ToUpper = SuperGroupSelected.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = SuperGroupLevel - 1 Then
                                        GrpIndex = j
                                        Exit For
                                    End If
                                Next
                            End If
                            'now set the envdata matrix
                            Progress = "Finding Envs Value - SuperGroup"
                            If GrpIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                If CoverData.EnvHeats.NoNodes > 0 Then
                                    Dim EnvDataGrp(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                    For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                        'load times
                                        If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) = True Then
                                            EnvDataGrp(0, j) = CSng(CoverData.EnvHeats.TimeSteps(j))
                                        Else
                                            EnvDataGrp(0, j) = -99999
                                        End If
                                        'load vals
                                        If GrpIndex = -1 Then
                                            EnvDataGrp(1, j) = 0.0
                                        Else
                                            EnvDataGrp(1, j) = CoverData.EnvHeats.LocalGroupData(GrpIndex, j) * HeatMultiplier
                                        End If
                                    Next
                                    'create env heat flow matrix then get env value for this timestep
                                    ReDim EnvData(1, CoverData.Temps.TimeSteps.GetUpperBound(0) - 1)
                                    For j = 0 To CoverData.Temps.NoTimesteps - 1
                                        If CoverData.Temps.TimeSteps(j) = "SS" OrElse CoverData.Temps.TimeSteps(j) = -99999 Then
                                            EnvData(0, j) = -99999
                                            EnvData(1, j) = Format(EnvDataGrp(1, 0), "0.0000")
                                        Else
                                            EnvData(0, j) = CoverData.Temps.TimeSteps(j)
                                            'interpolate because timestep might not be the same as h.f. timestep if network timestep change has changed it 
                                            'because thermal runaway avoidance is active.  Need to interpolate
                                            EnvData(1, j) = Format(PiecewiseLinearInterpolation(EnvDataGrp, CoverData.Temps.TimeSteps(j)), "0.0000")
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            If DataView = 1 Then 'single timestep
                                'find group env index for single timestep
                                Progress = "Finding Envs Index - Group"
                                If CoverData.EnvHeats.NoTimesteps >= 0 Then
                                    For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                        If CoverData.EnvHeats.LocalGroupList(j).ToUpper = SuperGroupSelected.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = SuperGroupLevel - 1 Then
                                            GrpIndex = j
                                            Exit For
                                        End If
                                    Next
                                End If
                                'now set the envdata matrix
                                Progress = "Finding Envs Value - Group"
                                If GrpIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                    If CoverData.EnvHeats.NoNodes > 0 Then
                                        Dim EnvDataGrp(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                        For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                            'load times
                                            If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) = True Then
                                                EnvDataGrp(0, j) = CSng(CoverData.EnvHeats.TimeSteps(j))
                                            Else
                                                EnvDataGrp(0, j) = -99999
                                            End If
                                            'load vals
                                            If GrpIndex = -1 Then
                                                EnvDataGrp(1, j) = 0.0
                                            Else
                                                EnvDataGrp(1, j) = CoverData.EnvHeats.LocalGroupData(GrpIndex, j) * HeatMultiplier
                                            End If
                                        Next
                                        'create env heat flow matrix then get env value for this timestep
                                        ReDim EnvData(1, 0)
                                        If CurTimestep = "SS" OrElse CurTimestep = -99999 Then
                                            EnvData(0, k) = -99999
                                            EnvData(1, k) = Format(EnvDataGrp(1, 0), "0.0000")
                                        Else
                                            EnvData(0, k) = CurTimestep
                                            EnvData(1, k) = Format(PiecewiseLinearInterpolation(EnvDataGrp, CurTimestep), "0.0000")
                                        End If
                                    End If
                                End If
                            ElseIf DataView = 2 Or DataView = 4 Or DataView = 5 Then
                                ReDim EnvData(1, CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1)
                                Dim CurrMatrixRowHMBox As String
                                For k = 2 To CoverData.BHF.HeatFlowData.GetUpperBound(1) - 1
                                    CurrMatrixRowHMBox = CoverData.BHF.HeatFlowData(9, k)
                                    GrpIndex = -1
                                    'find group env index for single timestep
                                    Progress = "Finding Envs Index - SuperGroup"
                                    If CoverData.EnvHeats.NoTimesteps >= 0 Then
                                        For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                            If CoverData.EnvHeats.LocalGroupList(j).ToUpper = CurrMatrixRowHMBox.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = SuperGroupLevel - 1 Then
                                                GrpIndex = j
                                                Exit For
                                            End If
                                        Next
                                        ' Here the matrix lookup has a fallback. A completed For
                                        ' loop leaves j one past the last index, so when no entry
                                        ' matched at the supergroup's level, a second search takes
                                        ' the first entry of that name at level 0.
                                        If j = CoverData.EnvHeats.LocalGroupList.GetUpperBound(0) + 1 Then
                                            For j = 0 To CoverData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                                If CoverData.EnvHeats.LocalGroupList(j).ToUpper = CurrMatrixRowHMBox.ToUpper And CoverData.EnvHeats.LocalGroupLevel(j) = 0 Then
                                                    GrpIndex = j
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    End If
                                    'now set the envdata matrix
                                    Progress = "Finding Envs Value - SuperGroup"

                                    If GrpIndex <> -1 And CoverData.EnvHeats.NoTimesteps >= 0 And CoverData.EnvHeats.NodeList.GetUpperBound(0) > -1 Then
                                        If CoverData.EnvHeats.NoNodes > 0 Then
                                            Dim EnvDataGrp(1, CoverData.EnvHeats.NoTimesteps - 1) As Single
                                            For j = 0 To CoverData.EnvHeats.NoTimesteps - 1
                                                'load times
                                                If IsNumeric(CoverData.EnvHeats.TimeSteps(j)) = True Then
                                                    EnvDataGrp(0, j) = CSng(CoverData.EnvHeats.TimeSteps(j))
                                                Else
                                                    EnvDataGrp(0, j) = -99999
                                                End If
                                                'load vals
                                                If GrpIndex = -1 Then
                                                    EnvDataGrp(1, j) = 0.0
                                                Else
                                                    EnvDataGrp(1, j) = CoverData.EnvHeats.LocalGroupData(GrpIndex, j) * HeatMultiplier
                                                End If
                                            Next
                                            'create env heat flow matrix then get env value for this timestep
                                            If CurTimestep = "SS" OrElse CurTimestep = -99999 Then 'ss value
                                                EnvData(0, k) = CurrMatrixRowHMBox
                                                EnvData(1, k) = Format(EnvDataGrp(1, 0), "0.0000")
                                            Else
                                                EnvData(0, k) = CurrMatrixRowHMBox
                                                EnvData(1, k) = Format(PiecewiseLinearInterpolation(EnvDataGrp, CurTimestep), "0.0000")
                                            End If
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' CurrCol counts the "Heat j" columns met so far in this row, so the nth heat
                ' column is paired with EnvData column n, which in layout 0 is the nth timestep.
                ' It restarts at 0 for every row.
                Dim CurrCol As Integer = 0
                Dim TempRowData As String

                ' Each source column j becomes one cell, except in layout 1, where only the fixed
                ' columns and the selected timestep's range are kept.
                For j = 0 To CoverData.BHF.HeatFlowData.GetUpperBound(1)
                    TempRowData = CoverData.BHF.HeatFlowData(i, j)
                    'dataview 0 - unscaled. view 1,3 - scaled column 2,4-7.
                    If DataView = 0 Or (DataView = 1 And j < 5 + IIf(ApplyMatrixHeaders = True, 1, 0)) Then
                        'not scaled, dataview is 0 or 1 and column is 2 to 4 (5 to 7 if matrix)
                        If IsNumeric(CoverData.BHF.HeatFlowData(i, j)) = True Then
                            ' Row 0 holds times, scaled by TimeMultiplier unless the cell holds
                            ' the "-99999" marker. Below it, the label in row 6 of the same column
                            ' selects the scaling. "Temp j" applies TemperatureMultiplier and
                            ' TemperatureOffset, so 100 with 1.8 and 32 shows as 212. "Heat j"
                            ' applies HeatMultiplier. "Cond j" uses LinCondMultiplier for type "L"
                            ' in column 4 and RadCondMultiplier for "R" or "Rk". "Bij" is left
                            ' unscaled.
                            If i = 0 Then
                                If CoverData.BHF.HeatFlowData(i, j) <> "-99999" Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * TimeMultiplier
                                End If
                            Else 'i > 0
                                If CoverData.BHF.HeatFlowData(6, j) = "Bij" Then
                                    'do nothing
                                ElseIf CoverData.BHF.HeatFlowData(6, j) = "Temp j" Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * TemperatureMultiplier + TemperatureOffset

                                ElseIf CoverData.BHF.HeatFlowData(6, j) = "Heat j" Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier

                                    ' For a flow whose other end in column 3 is "SPACE", this
                                    ' timestep's environment heat is added back to the flow. The
                                    ' same amount is subtracted from row 1 and added to row 5 of
                                    ' this column in the grid. Those rows were added on earlier
                                    ' passes, so this can only apply to source rows after 5.
                                    ' Without EnvData, or past its last column, the flow is left
                                    ' unadjusted.
                                    If NewPref.RemoveEnvFromHeatToSpace <> 0 Then
                                        If CoverData.BHF.HeatFlowData(i, 3).ToUpper = "SPACE" Then
                                            If IsNothing(EnvData) OrElse CurrCol > EnvData.GetUpperBound(1) Then
                                                'do nothing for now
                                            Else
                                                TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier + EnvData(1, CurrCol)
                                                HeatFlowGrid.Rows(1).Cells(j).Value = Format(CDbl(HeatFlowGrid.Rows(1).Cells(j).Value) - EnvData(1, CurrCol), NewPref.DecimalFormat)
                                                HeatFlowGrid.Rows(5).Cells(j).Value = Format(CDbl(HeatFlowGrid.Rows(5).Cells(j).Value) + EnvData(1, CurrCol), NewPref.DecimalFormat)
                                            End If
                                        End If
                                    End If
                                    CurrCol = CurrCol + 1

                                ElseIf CoverData.BHF.HeatFlowData(6, j) = "Cond j" Then
                                    'check if conductor linear or radiative, then add to new row
                                    If CoverData.BHF.HeatFlowData(i, 4) = "L" Then
                                        TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * LinCondMultiplier
                                    ElseIf CoverData.BHF.HeatFlowData(i, 4) = "R" Or CoverData.BHF.HeatFlowData(i, 4) = "Rk" Then
                                        TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * RadCondMultiplier
                                    End If
                                End If
                            End If
                        End If
                        ' Display rules: a missing value shows blank, and when row 1, column 3
                        ' reads "Temp/Source:", row 0 and column 0 are copied without
                        ' DecimalFormat. Numbers use DecimalFormat unless that would round a
                        ' non-zero value to zero, in which case an exponent is added: with
                        ' "0.000", 0.00004 would show 0.000, so it becomes 4.000E-05. The zero
                        ' test uses the raw value, but the scaled value is what gets formatted.
                        If IsNothing(CoverData.BHF.HeatFlowData(i, j)) Then
                            NewRow(j) = ""
                        ElseIf CoverData.BHF.HeatFlowData(1, 3) = "Temp/Source:" And (j = 0 Or i = 0) Then
                            NewRow(j) = TempRowData
                        ElseIf IsNumeric(CoverData.BHF.HeatFlowData(i, j)) Then
                            If CDbl(CoverData.BHF.HeatFlowData(i, j)) = 0 Then
                                NewRow(j) = Format(CDbl(TempRowData), NewPref.DecimalFormat)
                            ElseIf Math.Abs(CDbl(Format(CDbl(TempRowData), NewPref.DecimalFormat))) > 0.00000001 Then
                                NewRow(j) = Format(CDbl(TempRowData), NewPref.DecimalFormat)
                            Else
                                NewRow(j) = Format(CDbl(TempRowData), NewPref.DecimalFormat & "E+00")
                            End If
                        Else
                            NewRow(j) = TempRowData
                        End If
                    Else 'DataView > 0 ie. View flows as vectors>>or view scaled matrix
                        ' In the matrix layouts, row 8 and column 0 hold box temperatures and get
                        ' the temperature scaling, while rows 0 to 7 hold per-column heats scaled
                        ' by HeatMultiplier. The box-to-box cells use HeatMultiplier for layouts 2
                        ' to 5, LinCondMultiplier for 6 and RadCondMultiplier above 7. Row 9's
                        ' names are not numeric and pass through as text.
                        If DataView > 1 Then
                            If IsNumeric(CoverData.BHF.HeatFlowData(i, j)) = True Then
                                If i = 8 Or j = 0 Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * TemperatureMultiplier + TemperatureOffset
                                ElseIf i < 8 Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier
                                    If NewPref.RemoveEnvFromHeatToSpace <> 0 AndAlso Not IsNothing(EnvData) Then
                                        ' With environment removal on, row 0 loses the column's
                                        ' environment heat. Row 4 gains it when the column's row-6
                                        ' label is empty, and row 6 gains it when that label is
                                        ' present.
                                        If j > 1 And i = 0 Then TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier - EnvData(1, j)
                                        If j > 1 And i = 4 And IsNothing(CoverData.BHF.HeatFlowData(6, j)) = True Then TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier + EnvData(1, j)
                                        If j > 1 And i = 6 And IsNothing(CoverData.BHF.HeatFlowData(6, j)) = False Then TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier + EnvData(1, j)
                                    End If
                                ElseIf DataView = 2 Or DataView = 3 Or DataView = 4 Or DataView = 5 Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier
                                    ' In layouts 2, 4 and 5, a row whose column-1 entry is "SPACE"
                                    ' has the column's environment heat subtracted. A column whose
                                    ' row-9 box is "SPACE" has the row's own environment heat
                                    ' added; i minus 8 converts a matrix row back to the column
                                    ' index of the same box, so row 12 maps to column 4.
                                    If NewPref.RemoveEnvFromHeatToSpace And (DataView <> 3) AndAlso Not IsNothing(EnvData) Then
                                        'do not process if it goes to space?!
                                        If CoverData.BHF.HeatFlowData(i, 1).ToUpper = "SPACE" Then TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier - EnvData(1, j)
                                        If CoverData.BHF.HeatFlowData(9, j).ToUpper = "SPACE" Then TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier + EnvData(1, i - 8)
                                    End If

                                ElseIf DataView = 6 Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * LinCondMultiplier
                                ElseIf DataView > 7 Then
                                    TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * RadCondMultiplier
                                End If
                            End If
                            If IsNothing(CoverData.BHF.HeatFlowData(i, j)) Then
                                NewRow(j) = ""
                            ElseIf IsNumeric(CoverData.BHF.HeatFlowData(i, j)) Then
                                If CDbl(CoverData.BHF.HeatFlowData(i, j)) = 0 Then
                                    NewRow(j) = Format(CDbl(TempRowData), NewPref.DecimalFormat)
                                ElseIf Math.Abs(CDbl(Format(CDbl(TempRowData), NewPref.DecimalFormat))) > 0.00000001 Then
                                    NewRow(j) = Format(CDbl(TempRowData), NewPref.DecimalFormat)
                                Else
                                    NewRow(j) = Format(CDbl(TempRowData), NewPref.DecimalFormat & "E+00")
                                End If
                            Else
                                NewRow(j) = TempRowData
                            End If
                        Else 'only one time step
                            ' In layout 1, source columns StartCol to EndCol get the same scaling
                            ' and formatting as above and are written into the tail of NewRow.
                            ' Columns outside that range are dropped, apart from the fixed ones
                            ' handled by the first branch.
                            If j >= StartCol And j <= EndCol Then
                                'we have reached the selected timestep # column - add values as is
                                TempRowData = CoverData.BHF.HeatFlowData(i, j)
                                If IsNumeric(CoverData.BHF.HeatFlowData(i, j)) = True Then
                                    If i = 0 Then
                                        If CoverData.BHF.HeatFlowData(i, j) <> "-99999" Then
                                            TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * TimeMultiplier
                                        End If
                                    Else 'i > 0
                                        If CoverData.BHF.HeatFlowData(6, j) = "Bij" Then
                                            'do nothing
                                        ElseIf CoverData.BHF.HeatFlowData(6, j) = "Temp j" Then
                                            TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * TemperatureMultiplier + TemperatureOffset

                                        ElseIf CoverData.BHF.HeatFlowData(6, j) = "Heat j" Then
                                            TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier

                                            ' This is the single-timestep version of the SPACE
                                            ' adjustment: the environment value is subtracted from
                                            ' row 1 and added to row 5 of the last grid column.
                                            If NewPref.RemoveEnvFromHeatToSpace <> 0 AndAlso CoverData.BHF.HeatFlowData(i, 3).ToUpper = "SPACE" Then
                                                TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * HeatMultiplier + EnvData(1, CurrCol)
                                                HeatFlowGrid.Rows(1).Cells(NewRow.GetUpperBound(0)).Value = Format(CDbl(HeatFlowGrid.Rows(1).Cells(NewRow.GetUpperBound(0)).Value) - EnvData(1, CurrCol), NewPref.DecimalFormat)
                                                HeatFlowGrid.Rows(5).Cells(NewRow.GetUpperBound(0)).Value = Format(CDbl(HeatFlowGrid.Rows(5).Cells(NewRow.GetUpperBound(0)).Value) + EnvData(1, CurrCol), NewPref.DecimalFormat)
                                            End If

                                        ElseIf CoverData.BHF.HeatFlowData(6, j) = "Cond j" Then
                                            'check if conductor linear or radiative, then add to new row
                                            If CoverData.BHF.HeatFlowData(i, 4) = "L" Then
                                                TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * LinCondMultiplier
                                            ElseIf CoverData.BHF.HeatFlowData(i, 4) = "R" Or CoverData.BHF.HeatFlowData(i, 4) = "Rk" Then
                                                TempRowData = CDbl(CoverData.BHF.HeatFlowData(i, j)) * RadCondMultiplier
                                            End If
                                        End If
                                    End If
                                End If
                                If IsNothing(CoverData.BHF.HeatFlowData(i, j)) Then
                                    ' The source columns StartCol..EndCol go
                                    ' into the last slots of NewRow. With timestep 3 and T and Q
                                    ' shown, source columns 11 and 12 land in slots 6-1=5 and 6.
                                    NewRow(NewRow.GetUpperBound(0) - (EndCol - j)) = ""
                                ElseIf CoverData.BHF.HeatFlowData(1, 3) = "Temp/Source:" And (j = 0 Or i = 0) Then
                                    NewRow(NewRow.GetUpperBound(0) - (EndCol - j)) = TempRowData
                                ElseIf IsNumeric(CoverData.BHF.HeatFlowData(i, j)) Then
                                    If CDbl(CoverData.BHF.HeatFlowData(i, j)) = 0 Then
                                        NewRow(NewRow.GetUpperBound(0) - (EndCol - j)) = Format(CDbl(TempRowData), NewPref.DecimalFormat)
                                    ElseIf Math.Abs(CDbl(Format(CDbl(TempRowData), NewPref.DecimalFormat))) > 0.00000001 Then
                                        NewRow(NewRow.GetUpperBound(0) - (EndCol - j)) = Format(CDbl(TempRowData), NewPref.DecimalFormat)
                                    Else
                                        NewRow(NewRow.GetUpperBound(0) - (EndCol - j)) = Format(CDbl(TempRowData), NewPref.DecimalFormat & "E+00")
                                    End If
                                Else
                                    NewRow(NewRow.GetUpperBound(0) - (EndCol - j)) = TempRowData
                                End If
                            End If
                        End If
                    End If
                Next


                'now add rows one at a time
                HeatFlowGrid.Rows.Add(NewRow)
line6:
                ' Shading runs right after each row is added: cells start white, then heading
                ' cells are greyed and frozen. Matrix layouts freeze the first ten rows and first
                ' two columns, and grey the cell where a box's row meets its own column, row i
                ' with column i minus 8, such as row 12 with column 4. Other layouts freeze the
                ' first seven rows and the five fixed columns.
                For j = 0 To HeatFlowGrid.Columns.Count - 1
                    HeatFlowGrid.Rows(i).Cells(j).Style.BackColor = Color.White
                Next
                If DataView > 1 Then
                    If i < 10 Then
                        HeatFlowGrid.Rows(i).Frozen = True
                        For j = 0 To HeatFlowGrid.Columns.Count - 1
                            HeatFlowGrid.Rows(i).Cells(j).Style.BackColor = Color.LightGray
                        Next
                    End If
                    For j = 0 To 1
                        HeatFlowGrid.Columns(j).Frozen = True
                        HeatFlowGrid.Rows(i).Cells(j).Style.BackColor = Color.LightGray
                    Next
                    If i > 9 Then
                        HeatFlowGrid.Rows(i).Cells(i - 8).Style.BackColor = Color.LightGray
                    End If
                Else
                    If i < 7 Then
                        HeatFlowGrid.Rows(i).Frozen = True
                        For j = 0 To HeatFlowGrid.Columns.Count - 1
                            HeatFlowGrid.Rows(i).Cells(j).Style.BackColor = Color.LightGray
                        Next
                    End If
                    For j = 0 To 4
                        HeatFlowGrid.Columns(j).Frozen = True
                        HeatFlowGrid.Rows(i).Cells(j).Style.BackColor = Color.LightGray
                    Next
                End If

            Next i

            ' In matrix layouts, a last row with a blank column 1 is removed together with the
            ' last grid column, keeping rows and columns paired.
            If DataView > 1 AndAlso HeatFlowGrid.Rows(HeatFlowGrid.Rows.Count - 1).Cells(1).Value.trim() = "" Then
                'get rid of last blank col
                HeatFlowGrid.Rows.RemoveAt(HeatFlowGrid.Rows.Count - 1)
                HeatFlowGrid.Columns.RemoveAt(HeatFlowGrid.Columns.Count - 1)
            End If

            Dim UseItalics As Boolean
            ' In the vector layouts, flow rows from 7 on are shown in italics on light blue from
            ' column 5 onward when CurrentGHM has a visible connector keyed by the selected group
            ' and the row's column-3 entry. Both are upper-cased and joined by a dash, for example
            ' "PANEL-SPACE". Supergroup selections are not highlighted because the test needs
            ' GroupSelected.
            If DataView <= 1 And NewPref.HighlightVisibleConnectors <> 0 Then 'highlight group box heat flows in box and connector view
                For i = 7 To HeatFlowGrid.Rows.Count - 1
                    UseItalics = False
                    If GroupSelected <> "" AndAlso Not IsNothing(CurrentGHM) AndAlso CurrentGHM.HMConnectors.Count > 0 Then
                        If Not IsNothing(CurrentGHM.HMConnectors.Item(GroupSelected.ToUpper & "-" & HeatFlowGrid.Rows(i).Cells(3).Value.ToString.ToUpper)) Then
                            If CurrentGHM.HMConnectors.Item(GroupSelected.ToUpper & "-" & HeatFlowGrid.Rows(i).Cells(3).Value.ToString.ToUpper).Visible = True Then
                                UseItalics = True
                            End If
                        End If
                    End If
                    If UseItalics = True Then
                        'find all connectors rows
                        Dim HeatFlowGridFont As Drawing.Font = HeatFlowGrid.Font
                        HeatFlowGridFont = New Drawing.Font(HeatFlowGridFont.Name, HeatFlowGridFont.Size, FontStyle.Italic)
                        For j = 5 To HeatFlowGrid.ColumnCount - 1
                            HeatFlowGrid.Rows(i).Cells(j).Style.Font = HeatFlowGridFont
                            HeatFlowGrid.Rows(i).Cells(j).Style.BackColor = Color.LightBlue
                        Next
                    End If
                Next
            End If

            ' In the full layout the last cycle's columns are set in blue italics. Both bounds
            ' count blocks of one column per shown quantity from the first timestep column. With
            ' T, G and Q shown, LastCycleStart 4, LastCycleEnd 6 and no "Bij", the range runs from
            ' 5 + 4*3 = 17 to 17 - 1 + 3*3 = 25. The final cells of each row, one per shown
            ' quantity, are also made bold.
            If DataView < 1 Then 'format heat flow grid second timestep if vectors, since they are not italics
                Dim ColWidthMultiplier As Object
                ColWidthMultiplier = 0
                Dim MatrixColumnOffset As Long
                Dim LastColumnOffset As Long
                ' "Bij" in row 6, column 5 of the grid again marks the extra fixed column, moving
                ' the first timestep column from 5 to 6.
                If HeatFlowGrid.Rows(6).Cells(5).Value = "Bij" Then
                    MatrixColumnOffset = 6
                Else
                    MatrixColumnOffset = 5
                End If
                If ShowT.Checked = True Then
                    ColWidthMultiplier = ColWidthMultiplier + 1
                End If
                If ShowG.Checked = True Then
                    ColWidthMultiplier = ColWidthMultiplier + 1
                End If
                If ShowQ.Checked = True Then
                    ColWidthMultiplier = ColWidthMultiplier + 1
                End If

                MatrixColumnOffset = CoverData.Temps.LastCycleStart * ColWidthMultiplier + MatrixColumnOffset
                LastColumnOffset = MatrixColumnOffset - 1 + (CoverData.Temps.LastCycleEnd - CoverData.Temps.LastCycleStart + 1) * ColWidthMultiplier
                For i = 0 To HeatFlowGrid.Rows.Count - 1
                    Dim HeatFlowGridFont As Drawing.Font = HeatFlowGrid.Font
                    HeatFlowGridFont = New Drawing.Font(HeatFlowGridFont.Name, HeatFlowGridFont.Size, FontStyle.Italic)

                    For j = 5 To HeatFlowGrid.ColumnCount - 1
                        If j >= MatrixColumnOffset And j <= LastColumnOffset Then
                            HeatFlowGrid.Rows(i).Cells(j).Style.Font = HeatFlowGridFont
                            HeatFlowGrid.Rows(i).Cells(j).Style.ForeColor = Color.Blue
                        End If
                    Next
                    HeatFlowGridFont = HeatFlowGrid.Font
                    For j = 1 To ColWidthMultiplier
                        HeatFlowGridFont = New Drawing.Font(HeatFlowGridFont.Name, HeatFlowGridFont.Size, FontStyle.Bold Or FontStyle.Italic)
                        HeatFlowGrid.Rows(i).Cells(HeatFlowGrid.Rows(i).Cells.Count - j).Style.Font = HeatFlowGridFont
                        HeatFlowGrid.Rows(i).Cells(HeatFlowGrid.Rows(i).Cells.Count - j).Style.ForeColor = Color.Blue
                    Next
                Next
            End If

            ' Columns are sized to their content, then every displayed row is given row 0's
            ' height; rows scrolled out of view keep their own height.
            For i = 0 To HeatFlowGrid.ColumnCount - 1
                HeatFlowGrid.AutoResizeColumn(i)
            Next
            For i = 0 To HeatFlowGrid.Rows.Count - 1
                If HeatFlowGrid.Rows(i).Displayed = True Then
                    HeatFlowGrid.Rows(i).Height = HeatFlowGrid.Rows(0).Height
                End If
            Next
            ' This selects the column for the chosen timestep in row 7, the first flow row, using
            ' the same sum as StartCol. For timestep 3 with T and G, the column is 5+3+3 =
            ' 11.
            RowIndex = PlotDataGrid.CurrentCell.RowIndex - 6
            ' The grid jumps to the matching timestep column on row 7 only in the non-matrix
            ' preference and with a timestep selected; with "Bij" the base column is 6 instead of
            ' 5. If HeatFlowGrid has fewer than eight rows, the indexer raises an error that goes
            ' to Errorhandler.
            If RowIndex > -1 And NewPref.ShowMatrixHeatFlows = 0 Then

                RowIndex = 5
                If HeatFlowGrid.Rows(6).Cells(5).Value = "Bij" Then
                    RowIndex = 6
                End If
                If ShowT.Checked = True Then
                    RowIndex = RowIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                End If
                If ShowG.Checked = True Then
                    RowIndex = RowIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                End If
                If ShowQ.Checked = True Then
                    RowIndex = RowIndex + (PlotDataGrid.CurrentCell.RowIndex - 6)
                End If
                HeatFlowGrid.CurrentCell = HeatFlowGrid.Rows(7).Cells(RowIndex)
            End If

            ' Ends the layout suspension begun before the rows were cleared.
            HeatFlowGrid.ResumeLayout()


line7:
        Else
            ' Reached when TopoNetworkReady is True: the plot is updated, but HeatFlowGrid and
            ' connector visibility are left unchanged.
            StillInTempTreeSelect = False
            Exit Sub
        End If

        ' Supergroup selections carry CurSelectionType 11 to 15, so they pass this test and every
        ' connector of CurrentGHM is made visible in both Visible and TempVisible. Groups, at 2 to
        ' 6, leave connector visibility alone.
        If CurSelectionType > 6 And IsNothing(CurrentGHM) = False Then
            With CurrentGHM
                For i = 0 To .HMConnectors.Count - 1
                    CurrentGHM.HMConnectors.Item(i).Visible = True
                    CurrentGHM.HMConnectors.Item(i).TempVisible = True
                Next
            End With
        End If

line8:
        ' Repaints HeatFlowGrid once the new rows and styles are in place.
        HeatFlowGrid.Refresh()

        StillInTempTreeSelect = False
        Exit Sub


' Any run-time error lands here. The message shows the error description and the last Progress
' step, ResumeLayout ends a SuspendLayout that may still be open, and the flag is cleared. Exit
' Sub ends the procedure without Resume, so the rest of the refresh is skipped.
Errorhandler:
        MsgBox("Error in RefreshData Method:" & vbNewLine & Err.Description & vbNewLine & "Progress:" & Progress)
        HeatFlowGrid.ResumeLayout()
        StillInTempTreeSelect = False
        Exit Sub


    End Sub


End Class
End Namespace
