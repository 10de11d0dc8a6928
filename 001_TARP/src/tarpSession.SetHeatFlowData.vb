Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports System
Imports VB = Microsoft.VisualBasic
Imports System.Math
Namespace TARP
    Partial Public Class tarpSession
        Inherits Control
        Partial Public Class tarpBinaryHeatMapCollection
            Inherits CollectionBase
            Partial Public Class tarpBinaryHeatMap
                ''' <summary>
                ''' The first non-empty of SubmodelStr, GroupStr and NodeStr selects the mode. A
                ''' submodel or group name fills the region-to-region heat-flow tables for the nodes
                ''' of every group with that name, matched without regard to case. A node name fills
                ''' TextMatrix with one row per conductor at that node. All modes then build
                ''' HeatFlowData from TextMatrix, sorted by type and SortByValue, with heat totals
                ''' filtered by MinHeat.
                ''' </summary>
                Public Sub SetHeatFlowDataNetwork(NodeStr As String, SubmodelStr As String, GroupStr As String, GroupLevel As Byte, SortByValue As String, MinHeat As Single)
                    ' NodeIndexI first holds a node's index in Heats, then becomes a cursor into
                    ' CondNodeIMaster during each I-end scan. NodeIndexJ is the matching cursor
                    ' into CondNodeJMaster. Every mode reuses both, so a value left from one scan
                    ' has no bearing on the next.
                    Dim NodeIndexI As Integer
                    Dim NodeIndexJ As Integer
                    Dim HeatVal As Single
                    Dim NodeCompareStr As String
                    Dim TextMatrixColI As Integer
                    Dim TextMatrixMaxColI As Integer
                    ' CondValAbs is the next TextMatrix column to fill in single-node mode. It
                    ' restarts at 2 for each conductor and moves one column for each shown
                    ' quantity at each time step. The submodel and group modes do not read it.
                    Dim CondValAbs As Integer
                    Dim TotalVariables As Integer
                    Dim StartTempSingle As Single
                    Dim NodeTempSingle As Single
                    Dim CondVal As Single
                    Dim TempValI As Single
                    Dim TempValJ As Single
                    Dim Q As Single
                    Dim NodeStrB As String
                    ' TextMatrixLineI is the next TextMatrix row to write, and after the branches
                    ' it is the number of rows written. Only single-node mode advances it. In the
                    ' submodel and group modes it stays 0, so the sort arrays sized from it come
                    ' out empty and HeatFlowData keeps only its header rows.
                    Dim TextMatrixLineI As Integer
                    ' Maps a conductor's CondType to its link class: 0 to 4 give "L" (linear), 5
                    ' to 9 give "R", and 10 to 14 give "Rk".
                    Dim TempLinkType() As String = {"L", "L", "L", "L", "L", "R", "R", "R", "R", "R", "Rk", "Rk", "Rk", "Rk", "Rk"}
                    ' TRawSortedColumn gets one kind label per TextMatrix column ("Node", "Type",
                    ' "Temp j", "Cond j" or "Heat j"). The grid pass tests these labels to decide
                    ' which cells are rescaled and which feed the four totals.
                    Dim TRawSortedColumn() As String
                    ' RowNamesArray and RowTitlesArray are indexed by TextMatrix column. The first
                    ' gives each data column its time-step label for grid row 0. The second gives
                    ' the selected node's temperature or heat title that the footer shows in row
                    ' 1.
                    Dim RowNamesArray() As String
                    Dim RowTitlesArray() As String
                    Dim LoopI As Integer
                    Dim GroupIndex As Integer
                    Dim NodeGroupIndex As Integer
                    Dim SubmodelIndex As Integer
                    Dim TimeStepI As Integer
                    ' TSortColumn holds the current sort key of each row, and TSortColumnIndex
                    ' holds the TextMatrix row each key came from. Rows are read back in sorted
                    ' order only through the index array.
                    Dim TSortColumn() As String
                    Dim TSortColumnIndex() As Integer
                    ' These four totals are indexed by TextMatrix column and split heat by link
                    ' class and sign. Positive linear and "R" values go to the two "In" sums, and
                    ' negative ones go to the two "Out" sums.
                    Dim SumHeatFlowIn() As Single
                    Dim SumHeatFlowOut() As Single
                    Dim SumRadiationIn() As Single
                    Dim SumRadiationOut() As Single
                    Dim NodeGroupCount As Integer
                    Dim TextMatrixMinRowI As Integer
                    ' HeatFlowDataValue records whether the current output row passed a heat
                    ' column. Together with ShowHeatFlows, it decides whether the output row
                    ' advances.
                    Dim HeatFlowDataValue As Boolean
                    Dim LastTypeIndex As Integer
                    Dim LocalVariables As Integer
                    Dim CondIndexI As Integer
                    ' The NodeRegionIndex pair (submodel mode) and the NodeGroupIndex pair (group
                    ' mode) hold positions in the sorted node-name list, not region numbers. The
                    ' Major to Sub3 Region variables hold the region slots looked up from those
                    ' positions.
                    Dim NodeRegionIndexI As Integer
                    Dim NodeRegionIndexJ As Integer
                    Dim NodeGroupIndexI As Integer
                    Dim NodeGroupIndexJ As Integer
                    Dim MajorRegionI As Integer
                    Dim MinorRegionI As Integer
                    Dim SubRegionI As Integer
                    Dim Sub2RegionI As Integer
                    Dim Sub3RegionI As Integer
                    Dim MajorRegionJ As Integer
                    Dim MinorRegionJ As Integer
                    Dim SubRegionJ As Integer
                    Dim Sub2RegionJ As Integer
                    Dim Sub3RegionJ As Integer
                    Dim TopLoopJ As Integer
                    Dim SubLoopI As Integer
                    Dim I As Integer
                    Dim J As Integer

                    ' Every runtime error below lands in ErrorHandler, including a CondType
                    ' outside 0 to 14 when TempLinkType is indexed.
                    On Error GoTo ErrorHandler

                    ' SigmaMultiplier rescales the radiative heat cells and totals when the grid
                    ' is built; radiative Q itself is computed with SigmaVal.
                    SigmaMultiplier = LocalSigma / SigmaVal

                    ' 5 fixed columns plus one per time step for each shown quantity. Example: 3
                    ' steps with temperatures and heat flows shown give 5 + 3 + 3 = 11 as the
                    ' upper bound.
                    TextMatrixMaxColI = 5
                    TextMatrixLineI = 0

                    ' Temps.NoTimesteps counts every step, whether or not it is flagged for
                    ' output, so a column is reserved for each step. This matches single-node
                    ' mode, which writes data for every step rather than only the flagged ones.
                    If ShowTemperatures Then
                        TextMatrixMaxColI = TextMatrixMaxColI + Temps.NoTimesteps
                    End If
                    If ShowConductances Then
                        TextMatrixMaxColI = TextMatrixMaxColI + Temps.NoTimesteps
                    End If
                    If ShowHeatFlows Then
                        TextMatrixMaxColI = TextMatrixMaxColI + Temps.NoTimesteps
                    End If

                    ' TextMatrix is indexed (column, row). It starts with 501 rows and grows only
                    ' in single-node mode.
                    ReDim TextMatrix(TextMatrixMaxColI, 500)

                    ' These three arrays share the TextMatrix column count. TRawSortedColumn is
                    ' allocated again at the same width after the rows are written, before its
                    ' labels are set.
                    ReDim TRawSortedColumn(TextMatrixMaxColI)
                    ReDim RowNamesArray(TextMatrixMaxColI)
                    ReDim RowTitlesArray(TextMatrixMaxColI)

                    ' SubmodelStr is tested first, and GroupStr only when SubmodelStr is empty. A
                    ' call that sets more than one of the three strings therefore takes the
                    ' submodel branch, and NodeStr matters only when both others are empty.
                    If SubmodelStr <> "" Then
                        Dim SubmodelGroupCollect As New tarpGroupCollection
                        If Not IsNothing(CoverLogStream) Then
                            ' Each log line is flushed at once, so the entry reaches the log even
                            ' when a later runtime error sends control to ErrorHandler.
                            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Submodel HeatFlows")
                            CoverLogStream.Flush()
                        End If
                        On Error GoTo ErrorHandler

                        ' From here on, SubmodelGroupCollect refers to Temps.LocalSubmodelGroups.
                        ' The New instance made above is replaced before any of its members is
                        ' read. This collection's names, levels, parents and node lists fill the
                        ' name and assignment tables below.
                        SubmodelGroupCollect = Temps.LocalSubmodelGroups
                        Dim MajorSubmodelCount As Integer = 0
                        Dim MinorSubmodelCount As Integer = 0
                        Dim SubSubmodelCount As Integer = 0
                        Dim Sub2SubmodelCount As Integer = 0
                        Dim Sub3SubmodelCount As Integer = 0

                        ' Each group adds at most one name to each level array (its own level, or
                        ' a deeper one when it owns nodes), plus one "Misc" slot per array. An
                        ' upper bound of Count is therefore always enough.
                        ReDim NetworkMajorSubmodelGroupNames(SubmodelGroupCollect.Count)
                        ReDim NetworkMinorSubmodelGroupNames(SubmodelGroupCollect.Count)
                        ReDim NetworkSubSubmodelGroupNames(SubmodelGroupCollect.Count)
                        ReDim NetworkSub2SubmodelGroupNames(SubmodelGroupCollect.Count)
                        ReDim NetworkSub3SubmodelGroupNames(SubmodelGroupCollect.Count)

                        ' First pass: each group's name is placed at the level given by its
                        ' GroupLevel. A GroupLevel outside 1 to 5 matches no Case. For example, a
                        ' level-0 group with nodes is still listed at all five levels by the
                        ' deeper-level loop, while a level above 5 adds nothing.
                        For LoopI = 0 To SubmodelGroupCollect.Count - 1
                            Select Case SubmodelGroupCollect.Item(LoopI).GroupLevel
                                Case 1
                                    ' Names are stored in collection order. Their positions change
                                    ' once the arrays are sorted, so positions from this pass are
                                    ' never used as region numbers.
                                    NetworkMajorSubmodelGroupNames(MajorSubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                    MajorSubmodelCount = MajorSubmodelCount + 1
                                Case 2
                                    NetworkMinorSubmodelGroupNames(MinorSubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                    MinorSubmodelCount = MinorSubmodelCount + 1
                                Case 3
                                    NetworkSubSubmodelGroupNames(SubSubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                    SubSubmodelCount = SubSubmodelCount + 1
                                Case 4
                                    NetworkSub2SubmodelGroupNames(Sub2SubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                    Sub2SubmodelCount = Sub2SubmodelCount + 1
                                Case 5
                                    NetworkSub3SubmodelGroupNames(Sub3SubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                    Sub3SubmodelCount = Sub3SubmodelCount + 1
                            End Select
                            ' An upper bound above 0 means NodesInGroup holds at least one node at
                            ' index 1 or later. A group that has only slot 0 counts as having no
                            ' nodes here and in every later check.
                            If SubmodelGroupCollect.Item(LoopI).NodesInGroup.GetUpperBound(0) > 0 Then
                                ' A group that owns nodes is also listed at every deeper level.
                                ' This is what lets the lookups below find the group's own name in
                                ' the deeper name arrays, and it gives the group's nodes a region
                                ' at all five levels.
                                For GroupIndex = SubmodelGroupCollect.Item(LoopI).GroupLevel + 1 To 5
                                    Select Case GroupIndex
                                        Case 1
                                            NetworkMajorSubmodelGroupNames(MajorSubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                            MajorSubmodelCount = MajorSubmodelCount + 1
                                        Case 2
                                            NetworkMinorSubmodelGroupNames(MinorSubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                            MinorSubmodelCount = MinorSubmodelCount + 1
                                        Case 3
                                            NetworkSubSubmodelGroupNames(SubSubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                            SubSubmodelCount = SubSubmodelCount + 1
                                        Case 4
                                            NetworkSub2SubmodelGroupNames(Sub2SubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                            Sub2SubmodelCount = Sub2SubmodelCount + 1
                                        Case 5
                                            NetworkSub3SubmodelGroupNames(Sub3SubmodelCount) = SubmodelGroupCollect.Item(LoopI).GroupName
                                            Sub3SubmodelCount = Sub3SubmodelCount + 1
                                    End Select
                                Next
                            End If
                        Next LoopI
                        ' "Misc" goes in the slot after the last real name. The sorts below stop
                        ' one short of it, so it stays at the upper bound, and that index serves
                        ' as the catch-all region for nodes outside every group.
                        NetworkMajorSubmodelGroupNames(MajorSubmodelCount) = "Misc"
                        NetworkMinorSubmodelGroupNames(MinorSubmodelCount) = "Misc"
                        NetworkSubSubmodelGroupNames(SubSubmodelCount) = "Misc"
                        NetworkSub2SubmodelGroupNames(Sub2SubmodelCount) = "Misc"
                        NetworkSub3SubmodelGroupNames(Sub3SubmodelCount) = "Misc"

                        ' Trimming makes each upper bound equal to its name count. That is the
                        ' "Misc" index the fallbacks below read through GetUpperBound(0).
                        ReDim Preserve NetworkMajorSubmodelGroupNames(MajorSubmodelCount)
                        ReDim Preserve NetworkMinorSubmodelGroupNames(MinorSubmodelCount)
                        ReDim Preserve NetworkSubSubmodelGroupNames(SubSubmodelCount)
                        ReDim Preserve NetworkSub2SubmodelGroupNames(Sub2SubmodelCount)
                        ReDim Preserve NetworkSub3SubmodelGroupNames(Sub3SubmodelCount)

                        ' With no level-1 names there is nothing to key the region tables on, so
                        ' the method ends here. TextMatrix keeps its empty rows and HeatFlowData
                        ' is left as it was.
                        If MajorSubmodelCount = 0 Then Exit Sub

                        ' The sort range ends at UpperBound - 1, so "Misc" is not moved.
                        ' BinarySearch below depends on these names being in this order and
                        ' searches the same range.
                        QuickSort(NetworkMajorSubmodelGroupNames, 0, NetworkMajorSubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                        QuickSort(NetworkMinorSubmodelGroupNames, 0, NetworkMinorSubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                        QuickSort(NetworkSubSubmodelGroupNames, 0, NetworkSubSubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                        QuickSort(NetworkSub2SubmodelGroupNames, 0, NetworkSub2SubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                        QuickSort(NetworkSub3SubmodelGroupNames, 0, NetworkSub3SubmodelGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)

                        ' Dimensions are (quantity, output step, region I, region J), and each
                        ' region axis includes the "Misc" slot. Slots 0 and 1 take linear
                        ' conductance and heat, 2 and 3 take "R", 4 and 5 take "Rk". Example: 3
                        ' level-1 names and 4 time steps give an 8 x 4 x 4 x 4 array.
                        ReDim NetworkMajorSubmodelGroupHeatFlows(7, Temps.NoTimesteps - 1, MajorSubmodelCount, MajorSubmodelCount)
                        ReDim NetworkMinorSubmodelGroupHeatFlows(7, Temps.NoTimesteps - 1, MinorSubmodelCount, MinorSubmodelCount)
                        ReDim NetworkSubSubmodelGroupHeatFlows(7, Temps.NoTimesteps - 1, SubSubmodelCount, SubSubmodelCount)
                        ReDim NetworkSub2SubmodelGroupHeatFlows(7, Temps.NoTimesteps - 1, Sub2SubmodelCount, Sub2SubmodelCount)
                        ReDim NetworkSub3SubmodelGroupHeatFlows(7, Temps.NoTimesteps - 1, Sub3SubmodelCount, Sub3SubmodelCount)

                        ' Each node membership gets one column holding five level indices, so a
                        ' node listed in several groups gets a column for each. The table starts
                        ' with 1001 columns and grows by 1000 at a time.
                        ReDim NetworkNodeSubmodelGroupAssignments(4, 1000)
                        ' Entry k of the three membership arrays describes the same membership:
                        ' its five level indices, its node name and its own column number. They
                        ' are grown and trimmed together so that this pairing holds until the
                        ' sort.
                        ReDim NetworkNodeSubmodelGroupNames(1000)
                        ReDim NetworkNodeSubmodelGroupIndexes(1000)

                        ' NodeGroupCount is the next free membership column. After the loop it
                        ' equals the total number of memberships written.
                        NodeGroupCount = 0

                        ' From here on, the five count variables no longer count names. Each holds
                        ' the index BinarySearch found for the current group at that level, or -1
                        ' when the name is absent. Groups without nodes skip the lookup, but they
                        ' also add no nodes, so the values left over from the previous group are
                        ' never used for them.
                        For GroupIndex = 0 To SubmodelGroupCollect.Count - 1
                            If SubmodelGroupCollect.Item(GroupIndex).NodesInGroup.GetUpperBound(0) > 0 Then
                                'Get Submodel High Level Group Indexes
                                Select Case SubmodelGroupCollect.Item(GroupIndex).GroupLevel
                                    ' A level-1 group has its own name looked up at all five
                                    ' levels. It is present in each array because the first pass
                                    ' listed a group with nodes at every deeper level.
                                    Case 1
                                        MajorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkMajorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        MinorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkMinorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        SubSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSubSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub2SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub2SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub3SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub3SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                    ' A level-2 group takes its level-1 index from its ParentGroup
                                    ' name, and its own name for levels 2 to 5. Example: group B
                                    ' with parent A gets A's position among the major names and
                                    ' B's position in the other four arrays.
                                    Case 2
                                        MajorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkMajorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        MinorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkMinorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        SubSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSubSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub2SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub2SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub3SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub3SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                    Case 3
                                        ' A level-3 group's level-1 ancestor is reached by looking
                                        ' its parent up by name and taking that group's
                                        ' ParentGroup. Levels 4 and 5 take one and two more hops.
                                        MajorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(SubmodelGroupCollect.Item(GroupIndex).ParentGroup).ParentGroup, NetworkMajorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        MinorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkMinorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        SubSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSubSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub2SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub2SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub3SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub3SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                    Case 4
                                        ' Three ParentGroup hops reach the level-1 ancestor of a
                                        ' level-4 group. A name outside the searched range yields
                                        ' -1 for that level.
                                        MajorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(SubmodelGroupCollect.Item(SubmodelGroupCollect.Item(GroupIndex).ParentGroup).ParentGroup).ParentGroup, NetworkMajorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        MinorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkMinorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        SubSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkSubSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub2SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub2SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub3SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub3SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                    Case 5
                                        ' Four ParentGroup hops reach the level-1 ancestor of a
                                        ' level-5 group. Each hop looks the parent up in the
                                        ' collection by name.
                                        MajorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(SubmodelGroupCollect.Item(SubmodelGroupCollect.Item(SubmodelGroupCollect.Item(GroupIndex).ParentGroup).ParentGroup).ParentGroup).ParentGroup, NetworkMajorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        MinorSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkMinorSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkMinorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        SubSubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkSubSubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSubSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub2SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).ParentGroup, NetworkSub2SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub2SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                        Sub3SubmodelCount = BinarySearch(SubmodelGroupCollect.Item(GroupIndex).GroupName, NetworkSub3SubmodelGroupNames, CompareOptions.LongThenString, -1, NetworkSub3SubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                End Select
                            End If
                            'For each node in group/subgroup
                            For NodeGroupIndex = 1 To SubmodelGroupCollect.Item(GroupIndex).NodesInGroup.GetUpperBound(0)
                                ' When the level-1 index was not found, every level of the node
                                ' points at its last slot, "Misc", so the node's links still reach
                                ' the tables.
                                If MajorSubmodelCount = -1 Then
                                    'Set lowest group names to the high level so all low level nodes will be included
                                    NetworkNodeSubmodelGroupAssignments(0, NodeGroupCount) = NetworkMajorSubmodelGroupNames.GetUpperBound(0)
                                    NetworkNodeSubmodelGroupAssignments(1, NodeGroupCount) = NetworkMinorSubmodelGroupNames.GetUpperBound(0)
                                    NetworkNodeSubmodelGroupAssignments(2, NodeGroupCount) = NetworkSubSubmodelGroupNames.GetUpperBound(0)
                                    NetworkNodeSubmodelGroupAssignments(3, NodeGroupCount) = NetworkSub2SubmodelGroupNames.GetUpperBound(0)
                                    NetworkNodeSubmodelGroupAssignments(4, NodeGroupCount) = NetworkSub3SubmodelGroupNames.GetUpperBound(0)
                                    NetworkNodeSubmodelGroupNames(NodeGroupCount) = SubmodelGroupCollect.Item(GroupIndex).NodesInGroup(NodeGroupIndex)
                                    NetworkNodeSubmodelGroupIndexes(NodeGroupCount) = NodeGroupCount
                                Else
                                    ' When the level-1 index was found, all five indices are
                                    ' stored exactly as found, so a lower level may still hold -1
                                    ' if its own lookup missed. Only a level-1 miss triggers the
                                    ' "Misc" fallback above.
                                    NetworkNodeSubmodelGroupAssignments(0, NodeGroupCount) = MajorSubmodelCount
                                    NetworkNodeSubmodelGroupAssignments(1, NodeGroupCount) = MinorSubmodelCount
                                    NetworkNodeSubmodelGroupAssignments(2, NodeGroupCount) = SubSubmodelCount
                                    NetworkNodeSubmodelGroupAssignments(3, NodeGroupCount) = Sub2SubmodelCount
                                    NetworkNodeSubmodelGroupAssignments(4, NodeGroupCount) = Sub3SubmodelCount
                                    NetworkNodeSubmodelGroupNames(NodeGroupCount) = SubmodelGroupCollect.Item(GroupIndex).NodesInGroup(NodeGroupIndex)
                                    NetworkNodeSubmodelGroupIndexes(NodeGroupCount) = NodeGroupCount
                                End If
                                NodeGroupCount = NodeGroupCount + 1
                                ' The check runs after each add, so the next write always has a
                                ' free column.
                                If NodeGroupCount > NetworkNodeSubmodelGroupAssignments.GetUpperBound(1) Then
                                    ' Growth keeps every written column. For example, after the
                                    ' 1001st membership the count is 1001, and the table is
                                    ' extended to upper bound 2001. ReDim Preserve may change only
                                    ' the last dimension of a multi-dimensional array, which is
                                    ' why memberships run along the second index.
                                    ReDim Preserve NetworkNodeSubmodelGroupAssignments(4, NodeGroupCount + 1000)
                                    ReDim Preserve NetworkNodeSubmodelGroupNames(NodeGroupCount + 1000)
                                    ReDim Preserve NetworkNodeSubmodelGroupIndexes(NodeGroupCount + 1000)
                                End If
                            Next
                        Next

                        ' Trims to the exact number written. Before sorting, column k of the
                        ' table, name k and index k describe the same membership.
                        ReDim Preserve NetworkNodeSubmodelGroupAssignments(4, NodeGroupCount - 1)
                        ' With no memberships at all, NodeGroupCount is 0, and these trims leave
                        ' the three arrays with no elements.
                        ReDim Preserve NetworkNodeSubmodelGroupNames(NodeGroupCount - 1)
                        ReDim Preserve NetworkNodeSubmodelGroupIndexes(NodeGroupCount - 1)

                        'Index arrays
                        QuickSort(NetworkNodeSubmodelGroupNames, 0, NetworkNodeSubmodelGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, NodeSubmodelGroupIndexes, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)

                        TextMatrixColI = 0
                        For GroupIndex = 0 To Temps.LocalSubmodelGroups.Count - 1
                            'Check the names because more than one submodel may have the same ID
                            If Temps.LocalSubmodelGroups.Item(GroupIndex).GroupName.ToUpper = SubmodelStr.ToUpper Then
                                ' NodesInGroup is 1-based. Slot 0 is skipped here and in the group
                                ' checks above, where an upper bound of 0 means the group has no
                                ' nodes.
                                For SubmodelIndex = 1 To Temps.LocalSubmodelGroups.Item(GroupIndex).NodesInGroup.GetUpperBound(0)
                                    ' The NodeStr parameter is reused as the current node's name.
                                    ' Its value on entry plays no part in this branch, and it is
                                    ' cleared once the branch ends.
                                    NodeStr = Temps.LocalSubmodelGroups.Item(GroupIndex).NodesInGroup(SubmodelIndex)
                                    ' Without TMMNetwork the node is skipped, so none of its
                                    ' conductors reach the tables.
                                    If Not IsNothing(TMMNetwork) Then
                                        NodeIndexI = -1
                                        If Not IsNothing(Temps) Then
                                            NodeIndexI = Heats.GetNodeIndex(NodeStr)
                                            HeatVal = Heats.GetDataPoint(NodeIndexI, 0)
                                        End If
                                        ' NodeRegionIndexI is the node's position in the sorted
                                        ' name list, or -1 when the node is in no group. Only the
                                        ' level-1 region is looked up in submodel mode.
                                        NodeRegionIndexI = BinarySearch(NodeStr, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                        If NodeRegionIndexI <> -1 Then
                                            MajorRegionI = NetworkNodeSubmodelGroupAssignments(0, NodeSubmodelGroupIndexes(NodeRegionIndexI))
                                        Else
                                            MajorRegionI = NetworkMajorSubmodelGroupNames.GetUpperBound(0)
                                        End If
                                        ' CondNodeIMaster is searched as a sorted list of each
                                        ' conductor's I-end node name, and CondNodeICondIndex at
                                        ' the same position names its CondLinks entry.
                                        ' BinarySearch may land anywhere inside a run of equal
                                        ' names.
                                        NodeIndexI = BinarySearch(NodeStr, CondNodeIMaster, CompareOptions.LongThenString, -1, 0, -1)
                                        If NodeIndexI <> -1 Then
                                            ' Walk back over equal names so the scan below starts
                                            ' at this node's first conductor. The loop stops one
                                            ' entry before the run, and the +1 below steps back
                                            ' onto it. When the walk ends at index 0, the step is
                                            ' undone only when entry 0 belongs to another node.
                                            While (NodeIndexI >= 0) AndAlso (CondNodeIMaster(NodeIndexI) = NodeStr)
                                                If NodeIndexI = 0 Then Exit While
                                                ' Example: entries 3 to 5 hold this node and the
                                                ' search lands on 5. The walk steps to 4, 3 and then
                                                ' 2, where the name differs. The check below then
                                                ' moves the cursor back to 3, the first entry of the
                                                ' run.
                                                NodeIndexI = NodeIndexI - 1
                                                If NodeIndexI = 0 Then Exit While
                                            End While
                                            If CondNodeIMaster(NodeIndexI) <> NodeStr Then
                                                NodeIndexI = NodeIndexI + 1
                                            End If

                                            While (NodeIndexI <= CondNodeIMaster.GetUpperBound(0)) AndAlso (CondNodeIMaster(NodeIndexI) = NodeStr)
                                                ' A CondIndex of -1 leaves the conductor out of the
                                                ' tables, but the cursor still advances at the
                                                ' bottom of the loop.
                                                CondIndexI = CondLinks(CondNodeICondIndex(NodeIndexI)).CondIndex
                                                If (NodeIndexI <> -1) And (CondIndexI <> -1) Then
                                                    ' The far end's name comes from its Temps index, and
                                                    ' that name is what the region lookup searches for.
                                                    NodeStrB = Temps.GetNodeStr(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeJIndex)
                                                    NodeRegionIndexJ = BinarySearch(NodeStrB, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                                    ' This compares positions in the sorted node-name
                                                    ' list, not regions. Two different grouped nodes
                                                    ' always pass this test, even when they share a
                                                    ' region. Their flows then land on the diagonal
                                                    ' cell, where the += Q and -= Q cancel while the
                                                    ' conductance is added twice. A link whose ends are
                                                    ' both ungrouped (-1 and -1) is skipped.
                                                    If NodeRegionIndexI <> NodeRegionIndexJ Then
                                                        ' A far node that is in no group falls back to the
                                                        ' "Misc" slot, so links to ungrouped nodes still
                                                        ' reach the level-1 table.
                                                        If NodeRegionIndexJ <> -1 Then
                                                            MajorRegionJ = NetworkNodeSubmodelGroupAssignments(0, NetworkNodeSubmodelGroupIndexes(NodeRegionIndexJ))
                                                        Else
                                                            MajorRegionJ = NetworkMajorSubmodelGroupNames.GetUpperBound(0)
                                                        End If
                                                        ' Each conductor restarts the step count, so its
                                                        ' flow for the n-th output step always lands in step
                                                        ' slot n of the tables.
                                                        TextMatrixColI = 0
                                                        ' TextMatrixColI counts only output steps, and both
                                                        ' the data reads and the sums use that count, not
                                                        ' TimeStepI. Example: with steps 0 and 2 flagged for
                                                        ' output, step 2 reads column 1 and is stored in
                                                        ' slot 1.
                                                        For TimeStepI = 0 To Temps.NoTimesteps - 1
                                                            If Temps.OutputTimeStepsBool(TimeStepI) Then
                                                                NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeIIndex, TextMatrixColI)
                                                                ' The value is round-tripped through its default
                                                                ' text form. With Option Strict Off, CType parses
                                                                ' that text back under the current culture.
                                                                TempValI = CType(NodeTempSingle.ToString, Single)
                                                                NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeJIndex, TextMatrixColI)
                                                                TempValJ = CType(NodeTempSingle.ToString, Single)
                                                                ' When the conductance data set has fewer steps than
                                                                ' the current output step count, step 0's
                                                                ' conductance is used for the remaining steps.
                                                                If TextMatrixColI <= Conds.NoTimesteps - 1 Then
                                                                    CondVal = Conds.GetDataPoint(CondIndexI, TextMatrixColI)
                                                                Else
                                                                    CondVal = Conds.GetDataPoint(CondIndexI, 0)
                                                                End If

                                                                If TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType) = "L" Then
                                                                    ' Linear heat flow is Q = -G(Ti - Tj), which is
                                                                    ' positive when J is hotter. Example: G = 2, Ti =
                                                                    ' 10, Tj = 30 gives Q = 40. Q is added to (I, J) and
                                                                    ' subtracted from (J, I), so the pair stays
                                                                    ' antisymmetric, while the conductance is added to
                                                                    ' both cells.
                                                                    Q = -CondVal * (TempValI - TempValJ)
                                                                    NetworkMajorSubmodelGroupHeatFlows(0, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(1, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                    NetworkMajorSubmodelGroupHeatFlows(0, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(1, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                ElseIf TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType) = "R" Then
                                                                    ' Radiative flow uses the fourth powers of the
                                                                    ' offset temperatures, computed in Double and
                                                                    ' narrowed to Single. Example: G x SigmaVal = 1E-8,
                                                                    ' Ti + Toffset = 300, Tj + Toffset = 400 gives Q =
                                                                    ' -1E-8 x (8.1E9 - 2.56E10) = 175, into I.
                                                                    Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                    NetworkMajorSubmodelGroupHeatFlows(2, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(3, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                    NetworkMajorSubmodelGroupHeatFlows(2, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(3, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                ElseIf TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType) = "Rk" Then
                                                                    ' "Rk" links use the same radiative formula but are
                                                                    ' kept apart in slots 4 and 5.
                                                                    Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                    NetworkMajorSubmodelGroupHeatFlows(4, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(5, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                    NetworkMajorSubmodelGroupHeatFlows(4, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(5, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                End If
                                                                TextMatrixColI = TextMatrixColI + 1
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                ' The cursor advances whether or not the conductor
                                                ' was used, so the loop ends at the first entry that
                                                ' belongs to another node.
                                                NodeIndexI = NodeIndexI + 1
                                            End While
                                        End If
                                        'AFTER COMPLETING LOOP, REPEAT BUT FOR CONDNODEJ
                                        NodeIndexJ = BinarySearch(NodeStr, CondNodeJMaster, CompareOptions.LongThenString, -1, 0, -1)
                                        If NodeIndexJ <> -1 Then
                                            While (NodeIndexJ >= 0) AndAlso (CondNodeJMaster(NodeIndexJ) = NodeStr)
                                                If NodeIndexJ = 0 Then Exit While
                                                NodeIndexJ = NodeIndexJ - 1
                                                If NodeIndexJ = 0 Then Exit While
                                            End While
                                            If CondNodeJMaster(NodeIndexJ) <> NodeStr Then
                                                NodeIndexJ = NodeIndexJ + 1
                                            End If
                                            ' Here the selected node is the J end, so its own
                                            ' region is looked up once before the scan; the far
                                            ' end's region is found per conductor.
                                            NodeRegionIndexJ = BinarySearch(NodeStr, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                            If NodeRegionIndexJ <> -1 Then
                                                MajorRegionJ = NetworkNodeSubmodelGroupAssignments(0, NetworkNodeSubmodelGroupIndexes(NodeRegionIndexJ))
                                            Else
                                                MajorRegionJ = NetworkMajorSubmodelGroupNames.GetUpperBound(0)
                                            End If

                                            While (NodeIndexJ <= CondNodeJMaster.GetUpperBound(0)) AndAlso (CondNodeJMaster(NodeIndexJ) = NodeStr)
                                                CondIndexI = CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondIndex
                                                If (NodeIndexJ <> -1) And (CondIndexI <> -1) Then
                                                    NodeStrB = Temps.GetNodeStr(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeIIndex)
                                                    NodeRegionIndexI = BinarySearch(NodeStrB, NodeSubmodelGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                                    If NodeRegionIndexI <> NodeRegionIndexJ Then
                                                        If NodeRegionIndexI <> -1 Then
                                                            MajorRegionI = NetworkNodeSubmodelGroupAssignments(0, NodeSubmodelGroupIndexes(NodeRegionIndexI))
                                                        Else
                                                            MajorRegionI = NetworkMajorSubmodelGroupNames.GetUpperBound(0)
                                                        End If
                                                        TextMatrixColI = 0
                                                        For TimeStepI = 0 To Temps.NoTimesteps - 1
                                                            If Temps.OutputTimeStepsBool(TimeStepI) Then
                                                                NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeIIndex, TextMatrixColI)
                                                                TempValI = CType(NodeTempSingle.ToString, Single)
                                                                NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeJIndex, TextMatrixColI)
                                                                TempValJ = CType(NodeTempSingle.ToString, Single)
                                                                If TextMatrixColI <= Conds.NoTimesteps - 1 Then
                                                                    CondVal = Conds.GetDataPoint(CondIndexI, TextMatrixColI)
                                                                Else
                                                                    CondVal = Conds.GetDataPoint(CondIndexI, 0)
                                                                End If

                                                                If TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType) = "L" Then
                                                                    Q = -CondVal * (TempValI - TempValJ)
                                                                    NetworkMajorSubmodelGroupHeatFlows(0, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(1, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                    NetworkMajorSubmodelGroupHeatFlows(0, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(1, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                ElseIf TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType) = "R" Then
                                                                    Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                    NetworkMajorSubmodelGroupHeatFlows(2, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(3, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                    NetworkMajorSubmodelGroupHeatFlows(2, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(3, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                ElseIf TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType) = "Rk" Then
                                                                    Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                    NetworkMajorSubmodelGroupHeatFlows(4, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(5, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                    NetworkMajorSubmodelGroupHeatFlows(4, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                    NetworkMajorSubmodelGroupHeatFlows(5, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                End If
                                                                TextMatrixColI = TextMatrixColI + 1
                                                            End If
                                                        Next
                                                    End If
                                                End If
                                                NodeIndexJ = NodeIndexJ + 1
                                            End While
                                            ' NodeCompareStr is set only after a J-end scan, and
                                            ' it later labels the grid's top-left cells.
                                            NodeCompareStr = NodeStr
                                        End If
                                    End If
                                Next
                            End If
                        Next
                        NodeStr = ""

                    Else
                        ' The group branch builds the name tables and assignment table the same
                        ' way as the submodel branch, but it sums heat flows into all five level
                        ' tables, not only level 1.
                        If GroupStr <> "" Then
                            Dim GroupCollect As New tarpGroupCollection
                            If Not IsNothing(CoverLogStream) Then
                                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Making BHF Group HeatFlows")
                                CoverLogStream.Flush()
                            End If
                            On Error GoTo ErrorHandler

                            ' The group branch reads Temps.LocalGroups and writes only the
                            ' NetworkGroup arrays, so submodel tables built by an earlier call are
                            ' left as they were.
                            GroupCollect = Temps.LocalGroups
                            Dim MajorGroupCount As Integer = 0
                            Dim MinorGroupCount As Integer = 0
                            Dim SubGroupCount As Integer = 0
                            Dim Sub2GroupCount As Integer = 0
                            Dim Sub3GroupCount As Integer = 0

                            ReDim NetworkMajorGroupNames(GroupCollect.Count)
                            ReDim NetworkMinorGroupNames(GroupCollect.Count)
                            ReDim NetworkSubGroupNames(GroupCollect.Count)
                            ReDim NetworkSub2GroupNames(GroupCollect.Count)
                            ReDim NetworkSub3GroupNames(GroupCollect.Count)

                            ' As in the submodel branch, each group is listed at its own level
                            ' and, if it owns nodes, at every deeper level. This gives each node's
                            ' group a name at all five levels.
                            For LoopI = 0 To GroupCollect.Count - 1
                                Select Case GroupCollect.Item(LoopI).GroupLevel
                                    Case 1
                                        NetworkMajorGroupNames(MajorGroupCount) = GroupCollect.Item(LoopI).GroupName
                                        MajorGroupCount = MajorGroupCount + 1
                                    Case 2
                                        NetworkMinorGroupNames(MinorGroupCount) = GroupCollect.Item(LoopI).GroupName
                                        MinorGroupCount = MinorGroupCount + 1
                                    Case 3
                                        NetworkSubGroupNames(SubGroupCount) = GroupCollect.Item(LoopI).GroupName
                                        SubGroupCount = SubGroupCount + 1
                                    Case 4
                                        NetworkSub2GroupNames(Sub2GroupCount) = GroupCollect.Item(LoopI).GroupName
                                        Sub2GroupCount = Sub2GroupCount + 1
                                    Case 5
                                        NetworkSub3GroupNames(Sub3GroupCount) = GroupCollect.Item(LoopI).GroupName
                                        Sub3GroupCount = Sub3GroupCount + 1
                                End Select
                                If GroupCollect.Item(LoopI).NodesInGroup.GetUpperBound(0) > 0 Then
                                    For GroupIndex = GroupCollect.Item(LoopI).GroupLevel + 1 To 5
                                        Select Case GroupIndex
                                            Case 1
                                                NetworkMajorGroupNames(MajorGroupCount) = GroupCollect.Item(LoopI).GroupName
                                                MajorGroupCount = MajorGroupCount + 1
                                            Case 2
                                                NetworkMinorGroupNames(MinorGroupCount) = GroupCollect.Item(LoopI).GroupName
                                                MinorGroupCount = MinorGroupCount + 1
                                            Case 3
                                                NetworkSubGroupNames(SubGroupCount) = GroupCollect.Item(LoopI).GroupName
                                                SubGroupCount = SubGroupCount + 1
                                            Case 4
                                                NetworkSub2GroupNames(Sub2GroupCount) = GroupCollect.Item(LoopI).GroupName
                                                Sub2GroupCount = Sub2GroupCount + 1
                                            Case 5
                                                NetworkSub3GroupNames(Sub3GroupCount) = GroupCollect.Item(LoopI).GroupName
                                                Sub3GroupCount = Sub3GroupCount + 1
                                        End Select
                                    Next
                                End If
                            Next LoopI

                            NetworkMajorGroupNames(MajorGroupCount) = "Misc"
                            NetworkMinorGroupNames(MinorGroupCount) = "Misc"
                            NetworkSubGroupNames(SubGroupCount) = "Misc"
                            NetworkSub2GroupNames(Sub2GroupCount) = "Misc"
                            NetworkSub3GroupNames(Sub3GroupCount) = "Misc"

                            ReDim Preserve NetworkMajorGroupNames(MajorGroupCount)
                            ReDim Preserve NetworkMinorGroupNames(MinorGroupCount)
                            ReDim Preserve NetworkSubGroupNames(SubGroupCount)
                            ReDim Preserve NetworkSub2GroupNames(Sub2GroupCount)
                            ReDim Preserve NetworkSub3GroupNames(Sub3GroupCount)
                            ' If there are no level-1 group names, the method returns here. The
                            ' five name arrays of this call have already been replaced, but the
                            ' heat-flow tables and HeatFlowData keep their earlier contents.
                            If MajorGroupCount = 0 Then Exit Sub
                            QuickSort(NetworkMajorGroupNames, 0, NetworkMajorGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                            QuickSort(NetworkMinorGroupNames, 0, NetworkMinorGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                            QuickSort(NetworkSubGroupNames, 0, NetworkSubGroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                            QuickSort(NetworkSub2GroupNames, 0, NetworkSub2GroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                            QuickSort(NetworkSub3GroupNames, 0, NetworkSub3GroupNames.GetUpperBound(0) - 1, True, CompareOptions.LongThenString, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)

                            ' Each table has a slot for every time step, but only the first k step
                            ' slots are filled, where k is the number of steps flagged for output.
                            ' The rest stay 0.
                            ReDim NetworkMajorGroupHeatFlows(7, Temps.NoTimesteps - 1, MajorGroupCount, MajorGroupCount)
                            ReDim NetworkMinorGroupHeatFlows(7, Temps.NoTimesteps - 1, MinorGroupCount, MinorGroupCount)
                            ReDim NetworkSubGroupHeatFlows(7, Temps.NoTimesteps - 1, SubGroupCount, SubGroupCount)
                            ReDim NetworkSub2GroupHeatFlows(7, Temps.NoTimesteps - 1, Sub2GroupCount, Sub2GroupCount)
                            ReDim NetworkSub3GroupHeatFlows(7, Temps.NoTimesteps - 1, Sub3GroupCount, Sub3GroupCount)

                            ' The membership layout is the same as in the submodel branch: one
                            ' column per node membership, holding its five level indices, with the
                            ' node's name and column number alongside.
                            ReDim NetworkNodeGroupAssignments(4, 1000)
                            ReDim NetworkNodeGroupNames(1000)
                            ReDim NetworkNodeGroupIndexes(1000)

                            NodeGroupCount = 0
                            For GroupIndex = 0 To GroupCollect.Count - 1
                                If GroupCollect.Item(GroupIndex).NodesInGroup.GetUpperBound(0) > 0 Then
                                    'Get High Level Group Indexes
                                    Select Case GroupCollect.Item(GroupIndex).GroupLevel
                                        Case 1
                                            MajorGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkMajorGroupNames, CompareOptions.LongThenString, -1, NetworkMajorGroupNames.GetUpperBound(0) - 1, -1)
                                            MinorGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkMinorGroupNames, CompareOptions.LongThenString, -1, NetworkMinorGroupNames.GetUpperBound(0) - 1, -1)
                                            SubGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSubGroupNames, CompareOptions.LongThenString, -1, NetworkSubGroupNames.GetUpperBound(0) - 1, -1)
                                            Sub2GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub2GroupNames, CompareOptions.LongThenString, -1, NetworkSub2GroupNames.GetUpperBound(0) - 1, -1)
                                            Sub3GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub3GroupNames, CompareOptions.LongThenString, -1, NetworkSub3GroupNames.GetUpperBound(0) - 1, -1)
                                        Case 2
                                            MajorGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).ParentGroup, NetworkMajorGroupNames, CompareOptions.LongThenString, -1, NetworkMajorGroupNames.GetUpperBound(0) - 1, -1)
                                            MinorGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkMinorGroupNames, CompareOptions.LongThenString, -1, NetworkMinorGroupNames.GetUpperBound(0) - 1, -1)
                                            SubGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSubGroupNames, CompareOptions.LongThenString, -1, NetworkSubGroupNames.GetUpperBound(0) - 1, -1)
                                            Sub2GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub2GroupNames, CompareOptions.LongThenString, -1, NetworkSub2GroupNames.GetUpperBound(0) - 1, -1)
                                            Sub3GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub3GroupNames, CompareOptions.LongThenString, -1, NetworkSub3GroupNames.GetUpperBound(0) - 1, -1)
                                        ' For a level-3 group, ParentGroup gives the level-2 name
                                        ' directly and two hops give the level-1 name. The group's
                                        ' own name is used at levels 3 to 5.
                                        Case 3
                                            MajorGroupCount = BinarySearch(GroupCollect.Item(GroupCollect.Item(GroupIndex).ParentGroup).ParentGroup, NetworkMajorGroupNames, CompareOptions.LongThenString, -1, NetworkMajorGroupNames.GetUpperBound(0) - 1, -1)
                                            MinorGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).ParentGroup, NetworkMinorGroupNames, CompareOptions.LongThenString, -1, NetworkMinorGroupNames.GetUpperBound(0) - 1, -1)
                                            SubGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSubGroupNames, CompareOptions.LongThenString, -1, NetworkSubGroupNames.GetUpperBound(0) - 1, -1)
                                            Sub2GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub2GroupNames, CompareOptions.LongThenString, -1, NetworkSub2GroupNames.GetUpperBound(0) - 1, -1)
                                            Sub3GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub3GroupNames, CompareOptions.LongThenString, -1, NetworkSub3GroupNames.GetUpperBound(0) - 1, -1)
                                        ' A level-4 group walks one hop for level 3, two hops for
                                        ' level 2 and three hops for level 1.
                                        Case 4
                                            MajorGroupCount = BinarySearch(GroupCollect.Item(GroupCollect.Item(GroupCollect.Item(GroupIndex).ParentGroup).ParentGroup).ParentGroup, NetworkMajorGroupNames, CompareOptions.LongThenString, -1, NetworkMajorGroupNames.GetUpperBound(0) - 1, -1)
                                            MinorGroupCount = BinarySearch(GroupCollect.Item(GroupCollect.Item(GroupIndex).ParentGroup).ParentGroup, NetworkMinorGroupNames, CompareOptions.LongThenString, -1, NetworkMinorGroupNames.GetUpperBound(0) - 1, -1)
                                            SubGroupCount = BinarySearch(GroupCollect.Item(GroupIndex).ParentGroup, NetworkSubGroupNames, CompareOptions.LongThenString, -1, NetworkSubGroupNames.GetUpperBound(0) - 1, -1)
                                            Sub2GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub2GroupNames, CompareOptions.LongThenString, -1, NetworkSub2GroupNames.GetUpperBound(0) - 1, -1)
                                            Sub3GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub3GroupNames, CompareOptions.LongThenString, -1, NetworkSub3GroupNames.GetUpperBound(0) - 1, -1)
                                        ' A level-5 group walks one to four hops, one hop per
                                        ' level above it.
                                        Case 5
                                            MajorGroupCount = BinarySearch(GroupCollect.Item(GroupCollect.Item(GroupCollect.Item(GroupCollect.Item(GroupIndex).ParentGroup).ParentGroup).ParentGroup).ParentGroup, NetworkMajorGroupNames, CompareOptions.LongThenString, -1, NetworkMajorGroupNames.GetUpperBound(0) - 1, -1)
                                            MinorGroupCount = BinarySearch(GroupCollect.Item(GroupCollect.Item(GroupCollect.Item(GroupIndex).ParentGroup).ParentGroup).ParentGroup, NetworkMinorGroupNames, CompareOptions.LongThenString, -1, NetworkMinorGroupNames.GetUpperBound(0) - 1, -1)
                                            SubGroupCount = BinarySearch(GroupCollect.Item(GroupCollect.Item(GroupIndex).ParentGroup).ParentGroup, NetworkSubGroupNames, CompareOptions.LongThenString, -1, NetworkSubGroupNames.GetUpperBound(0) - 1, -1)
                                            Sub2GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).ParentGroup, NetworkSub2GroupNames, CompareOptions.LongThenString, -1, NetworkSub2GroupNames.GetUpperBound(0) - 1, -1)
                                            Sub3GroupCount = BinarySearch(GroupCollect.Item(GroupIndex).GroupName, NetworkSub3GroupNames, CompareOptions.LongThenString, -1, NetworkSub3GroupNames.GetUpperBound(0) - 1, -1)
                                    End Select
                                End If
                                'For each node in group/subgroup
                                For NodeGroupIndex = 1 To GroupCollect.Item(GroupIndex).NodesInGroup.GetUpperBound(0)
                                    ' A level-1 miss sends all five indices of every node in the
                                    ' group to the "Misc" slots, even when the lower-level lookups
                                    ' succeeded.
                                    If MajorGroupCount = -1 Then
                                        'Set lowest group names to the high level so all low level nodes will be included
                                        NetworkNodeGroupAssignments(0, NodeGroupCount) = NetworkMajorGroupNames.GetUpperBound(0)
                                        NetworkNodeGroupAssignments(1, NodeGroupCount) = NetworkMinorGroupNames.GetUpperBound(0)
                                        NetworkNodeGroupAssignments(2, NodeGroupCount) = NetworkSubGroupNames.GetUpperBound(0)
                                        NetworkNodeGroupAssignments(3, NodeGroupCount) = NetworkSub2GroupNames.GetUpperBound(0)
                                        NetworkNodeGroupAssignments(4, NodeGroupCount) = NetworkSub3GroupNames.GetUpperBound(0)
                                        NetworkNodeGroupNames(NodeGroupCount) = GroupCollect.Item(GroupIndex).NodesInGroup(NodeGroupIndex)
                                        NetworkNodeGroupIndexes(NodeGroupCount) = NodeGroupCount
                                    Else
                                        ' Otherwise each level's index is stored exactly as found,
                                        ' including -1 when that level's lookup missed.
                                        NetworkNodeGroupAssignments(0, NodeGroupCount) = MajorGroupCount
                                        NetworkNodeGroupAssignments(1, NodeGroupCount) = MinorGroupCount
                                        NetworkNodeGroupAssignments(2, NodeGroupCount) = SubGroupCount
                                        NetworkNodeGroupAssignments(3, NodeGroupCount) = Sub2GroupCount
                                        NetworkNodeGroupAssignments(4, NodeGroupCount) = Sub3GroupCount
                                        NetworkNodeGroupNames(NodeGroupCount) = GroupCollect.Item(GroupIndex).NodesInGroup(NodeGroupIndex)
                                        NetworkNodeGroupIndexes(NodeGroupCount) = NodeGroupCount
                                    End If
                                    NodeGroupCount = NodeGroupCount + 1
                                    If NodeGroupCount > NetworkNodeGroupAssignments.GetUpperBound(1) Then
                                        ReDim Preserve NetworkNodeGroupAssignments(4, NodeGroupCount + 1000)
                                        ReDim Preserve NetworkNodeGroupNames(NodeGroupCount + 1000)
                                        ReDim Preserve NetworkNodeGroupIndexes(NodeGroupCount + 1000)
                                    End If
                                Next
                            Next

                            ReDim Preserve NetworkNodeGroupAssignments(4, NodeGroupCount - 1)
                            ReDim Preserve NetworkNodeGroupNames(NodeGroupCount - 1)
                            ReDim Preserve NetworkNodeGroupIndexes(NodeGroupCount - 1)

                            'Index arrays
                            QuickSort(NetworkNodeGroupNames, 0, NetworkNodeGroupNames.GetUpperBound(0), True, CompareOptions.LongThenString, NodeGroupIndexes, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)

                            TextMatrixColI = 0
                            For GroupIndex = 0 To Temps.LocalGroups.Count - 1
                                ' The name alone selects a group, whatever its level, so groups of
                                ' that name at different levels are all expanded here.
                                If Temps.LocalGroups.Item(GroupIndex).GroupName.ToUpper = GroupStr.ToUpper Then
                                    For SubmodelIndex = 1 To Temps.LocalGroups.Item(GroupIndex).NodesInGroup.GetUpperBound(0)
                                        NodeStr = Temps.LocalGroups.Item(GroupIndex).NodesInGroup(SubmodelIndex)
                                        If Not IsNothing(TMMNetwork) Then
                                            NodeIndexI = -1
                                            If Not IsNothing(Temps) Then
                                                NodeIndexI = Heats.GetNodeIndex(NodeStr)
                                                HeatVal = Heats.GetDataPoint(NodeIndexI, 0)
                                            End If
                                            ' One lookup gives the node's index at all five
                                            ' levels. A node missing from every group falls back
                                            ' to "Misc" at each level.
                                            NodeGroupIndexI = BinarySearch(NodeStr, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                            If NodeGroupIndexI <> -1 Then
                                                MajorRegionI = NetworkNodeGroupAssignments(0, NodeGroupIndexes(NodeGroupIndexI))
                                                MinorRegionI = NetworkNodeGroupAssignments(1, NodeGroupIndexes(NodeGroupIndexI))
                                                SubRegionI = NetworkNodeGroupAssignments(2, NodeGroupIndexes(NodeGroupIndexI))
                                                Sub2RegionI = NetworkNodeGroupAssignments(3, NodeGroupIndexes(NodeGroupIndexI))
                                                Sub3RegionI = NetworkNodeGroupAssignments(4, NodeGroupIndexes(NodeGroupIndexI))
                                            Else
                                                MajorRegionI = NetworkMajorGroupNames.GetUpperBound(0)
                                                MinorRegionI = NetworkMinorGroupNames.GetUpperBound(0)
                                                SubRegionI = NetworkSubGroupNames.GetUpperBound(0)
                                                Sub2RegionI = NetworkSub2GroupNames.GetUpperBound(0)
                                                Sub3RegionI = NetworkSub3GroupNames.GetUpperBound(0)
                                            End If
                                            NodeIndexI = BinarySearch(NodeStr, CondNodeIMaster, CompareOptions.LongThenString, -1, 0, -1)
                                            If NodeIndexI <> -1 Then
                                                While (NodeIndexI >= 0) AndAlso (CondNodeIMaster(NodeIndexI) = NodeStr)
                                                    If NodeIndexI = 0 Then Exit While
                                                    NodeIndexI = NodeIndexI - 1
                                                    If NodeIndexI = 0 Then Exit While
                                                End While
                                                If CondNodeIMaster(NodeIndexI) <> NodeStr Then
                                                    NodeIndexI = NodeIndexI + 1
                                                End If

                                                While (NodeIndexI <= CondNodeIMaster.GetUpperBound(0)) AndAlso (CondNodeIMaster(NodeIndexI) = NodeStr)
                                                    CondIndexI = CondLinks(CondNodeICondIndex(NodeIndexI)).CondIndex
                                                    If (NodeIndexI <> -1) And (CondIndexI <> -1) Then
                                                        NodeStrB = Temps.GetNodeStr(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeJIndex)
                                                        NodeGroupIndexJ = BinarySearch(NodeStrB, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                                        If NodeGroupIndexI <> NodeGroupIndexJ Then
                                                            ' The far node's five regions are looked up for each
                                                            ' conductor. A far node in no group falls back to
                                                            ' "Misc" at every level.
                                                            If NodeGroupIndexJ <> -1 Then
                                                                MajorRegionJ = NetworkNodeGroupAssignments(0, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                                MinorRegionJ = NetworkNodeGroupAssignments(1, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                                SubRegionJ = NetworkNodeGroupAssignments(2, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                                Sub2RegionJ = NetworkNodeGroupAssignments(3, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                                Sub3RegionJ = NetworkNodeGroupAssignments(4, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                            Else
                                                                MajorRegionJ = NetworkMajorGroupNames.GetUpperBound(0)
                                                                MinorRegionJ = NetworkMinorGroupNames.GetUpperBound(0)
                                                                SubRegionJ = NetworkSubGroupNames.GetUpperBound(0)
                                                                Sub2RegionJ = NetworkSub2GroupNames.GetUpperBound(0)
                                                                Sub3RegionJ = NetworkSub3GroupNames.GetUpperBound(0)
                                                            End If
                                                            TextMatrixColI = 0
                                                            For TimeStepI = 0 To Temps.NoTimesteps - 1
                                                                If Temps.OutputTimeStepsBool(TimeStepI) Then
                                                                    NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeIIndex, TextMatrixColI)
                                                                    TempValI = CType(NodeTempSingle.ToString, Single)
                                                                    NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeJIndex, TextMatrixColI)
                                                                    TempValJ = CType(NodeTempSingle.ToString, Single)
                                                                    If TextMatrixColI <= Conds.NoTimesteps - 1 Then
                                                                        CondVal = Conds.GetDataPoint(CondIndexI, TextMatrixColI)
                                                                    Else
                                                                        CondVal = Conds.GetDataPoint(CondIndexI, 0)
                                                                    End If

                                                                    If TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType) = "L" Then
                                                                        Q = -CondVal * (TempValI - TempValJ)
                                                                        ' Each link is added once per level, so every level
                                                                        ' table holds the full set of links, grouped at its
                                                                        ' own granularity.
                                                                        NetworkMajorGroupHeatFlows(0, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                        NetworkMajorGroupHeatFlows(1, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                        NetworkMajorGroupHeatFlows(0, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                        NetworkMajorGroupHeatFlows(1, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                        ' The same link is added once to each level's table,
                                                                        ' at that level's region pair. For example, one link
                                                                        ' can land at Major (0, 2) and at Minor (3, 5) when
                                                                        ' its ends sit in minor groups 3 and 5 of major
                                                                        ' groups 0 and 2.
                                                                        NetworkMinorGroupHeatFlows(0, TextMatrixColI, MinorRegionI, MinorRegionJ) += CondVal
                                                                        NetworkMinorGroupHeatFlows(1, TextMatrixColI, MinorRegionI, MinorRegionJ) += Q
                                                                        NetworkMinorGroupHeatFlows(0, TextMatrixColI, MinorRegionJ, MinorRegionI) += CondVal
                                                                        NetworkMinorGroupHeatFlows(1, TextMatrixColI, MinorRegionJ, MinorRegionI) -= Q
                                                                        NetworkSubGroupHeatFlows(0, TextMatrixColI, SubRegionI, SubRegionJ) += CondVal
                                                                        NetworkSubGroupHeatFlows(1, TextMatrixColI, SubRegionI, SubRegionJ) += Q
                                                                        NetworkSubGroupHeatFlows(0, TextMatrixColI, SubRegionJ, SubRegionI) += CondVal
                                                                        NetworkSubGroupHeatFlows(1, TextMatrixColI, SubRegionJ, SubRegionI) -= Q
                                                                        NetworkSub2GroupHeatFlows(0, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += CondVal
                                                                        NetworkSub2GroupHeatFlows(1, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += Q
                                                                        NetworkSub2GroupHeatFlows(0, TextMatrixColI, Sub2RegionJ, Sub2RegionI) += CondVal
                                                                        NetworkSub2GroupHeatFlows(1, TextMatrixColI, Sub2RegionJ, Sub2RegionI) -= Q
                                                                        NetworkSub3GroupHeatFlows(0, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += CondVal
                                                                        NetworkSub3GroupHeatFlows(1, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += Q
                                                                        NetworkSub3GroupHeatFlows(0, TextMatrixColI, Sub3RegionJ, Sub3RegionI) += CondVal
                                                                        NetworkSub3GroupHeatFlows(1, TextMatrixColI, Sub3RegionJ, Sub3RegionI) -= Q
                                                                    ElseIf TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType) = "R" Then
                                                                        Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                        NetworkMajorGroupHeatFlows(2, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                        NetworkMajorGroupHeatFlows(3, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                        NetworkMajorGroupHeatFlows(2, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                        NetworkMajorGroupHeatFlows(3, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                        NetworkMinorGroupHeatFlows(2, TextMatrixColI, MinorRegionI, MinorRegionJ) += CondVal
                                                                        NetworkMinorGroupHeatFlows(3, TextMatrixColI, MinorRegionI, MinorRegionJ) += Q
                                                                        NetworkMinorGroupHeatFlows(2, TextMatrixColI, MinorRegionJ, MinorRegionI) += CondVal
                                                                        NetworkMinorGroupHeatFlows(3, TextMatrixColI, MinorRegionJ, MinorRegionI) -= Q
                                                                        NetworkSubGroupHeatFlows(2, TextMatrixColI, SubRegionI, SubRegionJ) += CondVal
                                                                        NetworkSubGroupHeatFlows(3, TextMatrixColI, SubRegionI, SubRegionJ) += Q
                                                                        NetworkSubGroupHeatFlows(2, TextMatrixColI, SubRegionJ, SubRegionI) += CondVal
                                                                        NetworkSubGroupHeatFlows(3, TextMatrixColI, SubRegionJ, SubRegionI) -= Q
                                                                        NetworkSub2GroupHeatFlows(2, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += CondVal
                                                                        NetworkSub2GroupHeatFlows(3, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += Q
                                                                        NetworkSub2GroupHeatFlows(2, TextMatrixColI, Sub2RegionJ, Sub2RegionI) += CondVal
                                                                        NetworkSub2GroupHeatFlows(3, TextMatrixColI, Sub2RegionJ, Sub2RegionI) -= Q
                                                                        NetworkSub3GroupHeatFlows(2, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += CondVal
                                                                        NetworkSub3GroupHeatFlows(3, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += Q
                                                                        NetworkSub3GroupHeatFlows(2, TextMatrixColI, Sub3RegionJ, Sub3RegionI) += CondVal
                                                                        NetworkSub3GroupHeatFlows(3, TextMatrixColI, Sub3RegionJ, Sub3RegionI) -= Q
                                                                    ElseIf TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType) = "Rk" Then
                                                                        Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                        NetworkMajorGroupHeatFlows(4, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                        NetworkMajorGroupHeatFlows(5, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                        NetworkMajorGroupHeatFlows(4, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                        NetworkMajorGroupHeatFlows(5, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                        NetworkMinorGroupHeatFlows(4, TextMatrixColI, MinorRegionI, MinorRegionJ) += CondVal
                                                                        NetworkMinorGroupHeatFlows(5, TextMatrixColI, MinorRegionI, MinorRegionJ) += Q
                                                                        NetworkMinorGroupHeatFlows(4, TextMatrixColI, MinorRegionJ, MinorRegionI) += CondVal
                                                                        NetworkMinorGroupHeatFlows(5, TextMatrixColI, MinorRegionJ, MinorRegionI) -= Q
                                                                        NetworkSubGroupHeatFlows(4, TextMatrixColI, SubRegionI, SubRegionJ) += CondVal
                                                                        NetworkSubGroupHeatFlows(5, TextMatrixColI, SubRegionI, SubRegionJ) += Q
                                                                        NetworkSubGroupHeatFlows(4, TextMatrixColI, SubRegionJ, SubRegionI) += CondVal
                                                                        NetworkSubGroupHeatFlows(5, TextMatrixColI, SubRegionJ, SubRegionI) -= Q
                                                                        NetworkSub2GroupHeatFlows(4, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += CondVal
                                                                        NetworkSub2GroupHeatFlows(5, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += Q
                                                                        NetworkSub2GroupHeatFlows(4, TextMatrixColI, Sub2RegionJ, Sub2RegionI) += CondVal
                                                                        NetworkSub2GroupHeatFlows(5, TextMatrixColI, Sub2RegionJ, Sub2RegionI) -= Q
                                                                        NetworkSub3GroupHeatFlows(4, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += CondVal
                                                                        NetworkSub3GroupHeatFlows(5, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += Q
                                                                        NetworkSub3GroupHeatFlows(4, TextMatrixColI, Sub3RegionJ, Sub3RegionI) += CondVal
                                                                        NetworkSub3GroupHeatFlows(5, TextMatrixColI, Sub3RegionJ, Sub3RegionI) -= Q
                                                                    End If
                                                                    TextMatrixColI = TextMatrixColI + 1
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                    NodeIndexI = NodeIndexI + 1
                                                End While
                                            End If
                                            'AFTER COMPLETING LOOP, REPEAT BUT FOR CONDNODEJ
                                            NodeIndexJ = BinarySearch(NodeStr, CondNodeJMaster, CompareOptions.LongThenString, -1, 0, -1)
                                            If NodeIndexJ <> -1 Then
                                                While (NodeIndexJ >= 0) AndAlso (CondNodeJMaster(NodeIndexJ) = NodeStr)
                                                    If NodeIndexJ = 0 Then Exit While
                                                    NodeIndexJ = NodeIndexJ - 1
                                                    If NodeIndexJ = 0 Then Exit While
                                                End While
                                                If CondNodeJMaster(NodeIndexJ) <> NodeStr Then
                                                    NodeIndexJ = NodeIndexJ + 1
                                                End If
                                                ' The selected node's five regions are looked up
                                                ' once and serve as the J side of every conductor in
                                                ' this scan.
                                                NodeGroupIndexJ = BinarySearch(NodeStr, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                                If NodeGroupIndexJ <> -1 Then
                                                    MajorRegionJ = NetworkNodeGroupAssignments(0, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                    MinorRegionJ = NetworkNodeGroupAssignments(1, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                    SubRegionJ = NetworkNodeGroupAssignments(2, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                    Sub2RegionJ = NetworkNodeGroupAssignments(3, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                    Sub3RegionJ = NetworkNodeGroupAssignments(4, NetworkNodeGroupIndexes(NodeGroupIndexJ))
                                                Else
                                                    MajorRegionJ = NetworkMajorGroupNames.GetUpperBound(0)
                                                    MinorRegionJ = NetworkMinorGroupNames.GetUpperBound(0)
                                                    SubRegionJ = NetworkSubGroupNames.GetUpperBound(0)
                                                    Sub2RegionJ = NetworkSub2GroupNames.GetUpperBound(0)
                                                    Sub3RegionJ = NetworkSub3GroupNames.GetUpperBound(0)
                                                End If

                                                While (NodeIndexJ <= CondNodeJMaster.GetUpperBound(0)) AndAlso (CondNodeJMaster(NodeIndexJ) = NodeStr)
                                                    CondIndexI = CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondIndex
                                                    If (NodeIndexJ <> -1) And (CondIndexI <> -1) Then
                                                        NodeStrB = Temps.GetNodeStr(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeIIndex)
                                                        NodeGroupIndexI = BinarySearch(NodeStrB, NodeGroupNames, CompareOptions.LongThenString, -1, 0, -1)
                                                        If NodeGroupIndexI <> NodeGroupIndexJ Then
                                                            If NodeGroupIndexI <> -1 Then
                                                                MajorRegionI = NetworkNodeGroupAssignments(0, NodeGroupIndexes(NodeGroupIndexI))
                                                                MinorRegionI = NetworkNodeGroupAssignments(1, NodeGroupIndexes(NodeGroupIndexI))
                                                                SubRegionI = NetworkNodeGroupAssignments(2, NodeGroupIndexes(NodeGroupIndexI))
                                                                Sub2RegionI = NetworkNodeGroupAssignments(3, NodeGroupIndexes(NodeGroupIndexI))
                                                                Sub3RegionI = NetworkNodeGroupAssignments(4, NodeGroupIndexes(NodeGroupIndexI))
                                                            Else
                                                                MajorRegionI = NetworkMajorGroupNames.GetUpperBound(0)
                                                                MinorRegionI = NetworkMinorGroupNames.GetUpperBound(0)
                                                                SubRegionI = NetworkSubGroupNames.GetUpperBound(0)
                                                                Sub2RegionI = NetworkSub2GroupNames.GetUpperBound(0)
                                                                Sub3RegionI = NetworkSub3GroupNames.GetUpperBound(0)
                                                            End If
                                                            TextMatrixColI = 0
                                                            For TimeStepI = 0 To Temps.NoTimesteps - 1
                                                                If Temps.OutputTimeStepsBool(TimeStepI) Then
                                                                    NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeIIndex, TextMatrixColI)
                                                                    TempValI = CType(NodeTempSingle.ToString, Single)
                                                                    NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeJIndex, TextMatrixColI)
                                                                    TempValJ = CType(NodeTempSingle.ToString, Single)
                                                                    If TextMatrixColI <= Conds.NoTimesteps - 1 Then
                                                                        CondVal = Conds.GetDataPoint(CondIndexI, TextMatrixColI)
                                                                    Else
                                                                        CondVal = Conds.GetDataPoint(CondIndexI, 0)
                                                                    End If

                                                                    If TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType) = "L" Then
                                                                        Q = -CondVal * (TempValI - TempValJ)
                                                                        NetworkMajorGroupHeatFlows(0, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                        NetworkMajorGroupHeatFlows(1, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                        NetworkMajorGroupHeatFlows(0, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                        NetworkMajorGroupHeatFlows(1, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                        NetworkMinorGroupHeatFlows(0, TextMatrixColI, MinorRegionI, MinorRegionJ) += CondVal
                                                                        NetworkMinorGroupHeatFlows(1, TextMatrixColI, MinorRegionI, MinorRegionJ) += Q
                                                                        NetworkMinorGroupHeatFlows(0, TextMatrixColI, MinorRegionJ, MinorRegionI) += CondVal
                                                                        NetworkMinorGroupHeatFlows(1, TextMatrixColI, MinorRegionJ, MinorRegionI) -= Q
                                                                        NetworkSubGroupHeatFlows(0, TextMatrixColI, SubRegionI, SubRegionJ) += CondVal
                                                                        NetworkSubGroupHeatFlows(1, TextMatrixColI, SubRegionI, SubRegionJ) += Q
                                                                        NetworkSubGroupHeatFlows(0, TextMatrixColI, SubRegionJ, SubRegionI) += CondVal
                                                                        NetworkSubGroupHeatFlows(1, TextMatrixColI, SubRegionJ, SubRegionI) -= Q
                                                                        NetworkSub2GroupHeatFlows(0, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += CondVal
                                                                        NetworkSub2GroupHeatFlows(1, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += Q
                                                                        NetworkSub2GroupHeatFlows(0, TextMatrixColI, Sub2RegionJ, Sub2RegionI) += CondVal
                                                                        NetworkSub2GroupHeatFlows(1, TextMatrixColI, Sub2RegionJ, Sub2RegionI) -= Q
                                                                        NetworkSub3GroupHeatFlows(0, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += CondVal
                                                                        NetworkSub3GroupHeatFlows(1, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += Q
                                                                        NetworkSub3GroupHeatFlows(0, TextMatrixColI, Sub3RegionJ, Sub3RegionI) += CondVal
                                                                        NetworkSub3GroupHeatFlows(1, TextMatrixColI, Sub3RegionJ, Sub3RegionI) -= Q
                                                                    ElseIf TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType) = "R" Then
                                                                        Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                        NetworkMajorGroupHeatFlows(2, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                        NetworkMajorGroupHeatFlows(3, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                        NetworkMajorGroupHeatFlows(2, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                        NetworkMajorGroupHeatFlows(3, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                        NetworkMinorGroupHeatFlows(2, TextMatrixColI, MinorRegionI, MinorRegionJ) += CondVal
                                                                        NetworkMinorGroupHeatFlows(3, TextMatrixColI, MinorRegionI, MinorRegionJ) += Q
                                                                        NetworkMinorGroupHeatFlows(2, TextMatrixColI, MinorRegionJ, MinorRegionI) += CondVal
                                                                        NetworkMinorGroupHeatFlows(3, TextMatrixColI, MinorRegionJ, MinorRegionI) -= Q
                                                                        NetworkSubGroupHeatFlows(2, TextMatrixColI, SubRegionI, SubRegionJ) += CondVal
                                                                        NetworkSubGroupHeatFlows(3, TextMatrixColI, SubRegionI, SubRegionJ) += Q
                                                                        NetworkSubGroupHeatFlows(2, TextMatrixColI, SubRegionJ, SubRegionI) += CondVal
                                                                        NetworkSubGroupHeatFlows(3, TextMatrixColI, SubRegionJ, SubRegionI) -= Q
                                                                        NetworkSub2GroupHeatFlows(2, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += CondVal
                                                                        NetworkSub2GroupHeatFlows(3, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += Q
                                                                        NetworkSub2GroupHeatFlows(2, TextMatrixColI, Sub2RegionJ, Sub2RegionI) += CondVal
                                                                        NetworkSub2GroupHeatFlows(3, TextMatrixColI, Sub2RegionJ, Sub2RegionI) -= Q
                                                                        NetworkSub3GroupHeatFlows(2, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += CondVal
                                                                        NetworkSub3GroupHeatFlows(3, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += Q
                                                                        NetworkSub3GroupHeatFlows(2, TextMatrixColI, Sub3RegionJ, Sub3RegionI) += CondVal
                                                                        NetworkSub3GroupHeatFlows(3, TextMatrixColI, Sub3RegionJ, Sub3RegionI) -= Q
                                                                    ElseIf TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType) = "Rk" Then
                                                                        Q = CType(-CondVal * SigmaVal * ((TempValI + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                                        NetworkMajorGroupHeatFlows(4, TextMatrixColI, MajorRegionI, MajorRegionJ) += CondVal
                                                                        NetworkMajorGroupHeatFlows(5, TextMatrixColI, MajorRegionI, MajorRegionJ) += Q
                                                                        NetworkMajorGroupHeatFlows(4, TextMatrixColI, MajorRegionJ, MajorRegionI) += CondVal
                                                                        NetworkMajorGroupHeatFlows(5, TextMatrixColI, MajorRegionJ, MajorRegionI) -= Q
                                                                        NetworkMinorGroupHeatFlows(4, TextMatrixColI, MinorRegionI, MinorRegionJ) += CondVal
                                                                        NetworkMinorGroupHeatFlows(5, TextMatrixColI, MinorRegionI, MinorRegionJ) += Q
                                                                        NetworkMinorGroupHeatFlows(4, TextMatrixColI, MinorRegionJ, MinorRegionI) += CondVal
                                                                        NetworkMinorGroupHeatFlows(5, TextMatrixColI, MinorRegionJ, MinorRegionI) -= Q
                                                                        NetworkSubGroupHeatFlows(4, TextMatrixColI, SubRegionI, SubRegionJ) += CondVal
                                                                        NetworkSubGroupHeatFlows(5, TextMatrixColI, SubRegionI, SubRegionJ) += Q
                                                                        NetworkSubGroupHeatFlows(4, TextMatrixColI, SubRegionJ, SubRegionI) += CondVal
                                                                        NetworkSubGroupHeatFlows(5, TextMatrixColI, SubRegionJ, SubRegionI) -= Q
                                                                        NetworkSub2GroupHeatFlows(4, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += CondVal
                                                                        NetworkSub2GroupHeatFlows(5, TextMatrixColI, Sub2RegionI, Sub2RegionJ) += Q
                                                                        NetworkSub2GroupHeatFlows(4, TextMatrixColI, Sub2RegionJ, Sub2RegionI) += CondVal
                                                                        NetworkSub2GroupHeatFlows(5, TextMatrixColI, Sub2RegionJ, Sub2RegionI) -= Q
                                                                        NetworkSub3GroupHeatFlows(4, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += CondVal
                                                                        NetworkSub3GroupHeatFlows(5, TextMatrixColI, Sub3RegionI, Sub3RegionJ) += Q
                                                                        NetworkSub3GroupHeatFlows(4, TextMatrixColI, Sub3RegionJ, Sub3RegionI) += CondVal
                                                                        NetworkSub3GroupHeatFlows(5, TextMatrixColI, Sub3RegionJ, Sub3RegionI) -= Q
                                                                    End If
                                                                    TextMatrixColI = TextMatrixColI + 1
                                                                End If
                                                            Next
                                                        End If
                                                    End If
                                                    NodeIndexJ = NodeIndexJ + 1
                                                End While
                                                NodeCompareStr = NodeStr
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                            NodeStr = ""
                        Else
                            ' Single-node mode writes one TextMatrix row per conductor that
                            ' touches the node. Each row holds the far node name, the link type
                            ' and, per time step, whichever of temperature, conductance and heat
                            ' flow are shown.
                            If NodeStr <> "" Then
                                ' Without TMMNetwork nothing is written: TextMatrixLineI stays 0,
                                ' and the grid ends with its header and footer rows only.
                                If Not IsNothing(TMMNetwork) Then
                                    NodeIndexI = -1
                                    If Not IsNothing(Temps) Then
                                        ' HeatVal, the node's Heats value at step 0, becomes the
                                        ' row-1 title of every heat column.
                                        NodeIndexI = Heats.GetNodeIndex(NodeStr)
                                        HeatVal = Heats.GetDataPoint(NodeIndexI, 0)
                                    End If

                                    If Not IsNothing(Temps) Then
                                        ' StartTempSingle is read again for each step in the loops
                                        ' below, where it holds the selected node's temperature at
                                        ' that step.
                                        NodeIndexI = Temps.GetNodeIndex(NodeStr)
                                        StartTempSingle = Temps.GetDataPoint(NodeIndexI, 0)
                                    End If

                                    ' This is the same run search as in the region modes, here
                                    ' over the I-end conductors of the single node.
                                    NodeIndexI = BinarySearch(NodeStr, CondNodeIMaster, CompareOptions.LongThenString, -1, 0, -1)
                                    If NodeIndexI <> -1 Then
                                        While (NodeIndexI >= 0) AndAlso (CondNodeIMaster(NodeIndexI) = NodeStr)
                                            If NodeIndexI = 0 Then Exit While
                                            NodeIndexI = NodeIndexI - 1
                                            If NodeIndexI = 0 Then Exit While
                                        End While
                                        If CondNodeIMaster(NodeIndexI) <> NodeStr Then
                                            NodeIndexI = NodeIndexI + 1
                                        End If

                                        ' Each conductor found becomes one TextMatrix row. An
                                        ' I-end conductor and a J-end conductor of the same link
                                        ' partner each give their own row.
                                        While (NodeIndexI <= CondNodeIMaster.GetUpperBound(0)) AndAlso (CondNodeIMaster(NodeIndexI) = NodeStr)
                                            ' CondValAbs is the next column to fill: column 0 is
                                            ' the far node, 1 the link type, and data starts at 2.
                                            ' Per time step the order is temperature, conductance,
                                            ' heat. Example with all three shown and 2 steps:
                                            ' columns 2 to 7 hold T0, C0, Q0, T1, C1, Q1.
                                            CondValAbs = 2
                                            ' Unlike the region modes, this loop covers every
                                            ' step, flagged for output or not, and reads data
                                            ' column TextMatrixColI as the step number itself.
                                            For TextMatrixColI = 0 To Temps.NoTimesteps - 1
                                                StartTempSingle = Temps.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeIIndex, TextMatrixColI)
                                                NodeStrB = Temps.GetNodeStr(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeJIndex)
                                                NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).NodeJIndex, TextMatrixColI)
                                                TempValJ = CType(NodeTempSingle.ToString, Single)
                                                ' When Conds has fewer steps than Temps, the
                                                ' conductance of step 0 is used.
                                                If TextMatrixColI <= Conds.NoTimesteps - 1 Then
                                                    CondVal = Conds.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).CondIndex, TextMatrixColI)
                                                Else
                                                    CondVal = Conds.GetDataPoint(CondLinks(CondNodeICondIndex(NodeIndexI)).CondIndex, 0)
                                                End If

                                                ' The node and type columns are rewritten with the
                                                ' same values at every step of the conductor.
                                                TextMatrix(0, TextMatrixLineI) = NodeStrB
                                                ' The class stored here is read back below to choose
                                                ' the heat formula. It is read again later to sort
                                                ' the rows and to decide which totals a heat cell
                                                ' feeds.
                                                TextMatrix(1, TextMatrixLineI) = TempLinkType(CondLinks(CondNodeICondIndex(NodeIndexI)).CondType)
                                                '3/20/2018: Only show selected columns (#136)
                                                If ShowTemperatures Then
                                                    ' The temperature shown is the far node's.
                                                    ' RowTitlesArray gets the selected node's
                                                    ' temperature for that step, and the last conductor
                                                    ' written wins.
                                                    TextMatrix(CondValAbs, TextMatrixLineI) = CStr(TempValJ)
                                                    RowNamesArray(CondValAbs) = Temps.TimeSteps(TextMatrixColI)
                                                    RowTitlesArray(CondValAbs) = StartTempSingle.ToString
                                                    CondValAbs = CondValAbs + 1
                                                End If

                                                If ShowConductances Then
                                                    ' A conductance column gets no entry in
                                                    ' RowTitlesArray, so its footer row 1 stays empty.
                                                    TextMatrix(CondValAbs, TextMatrixLineI) = CStr(CondVal)
                                                    RowNamesArray(CondValAbs) = Temps.TimeSteps(TextMatrixColI)
                                                    CondValAbs = CondValAbs + 1
                                                End If

                                                ' Every type other than "L", including "Rk", uses
                                                ' the radiative formula here. Q is positive when the
                                                ' far node is hotter, meaning heat flows into the
                                                ' selected node. Example for a linear link: G = 0.5,
                                                ' selected node 20, far node 60 gives Q = 20.
                                                If TextMatrix(1, TextMatrixLineI) = "L" Then
                                                    Q = -CondVal * (StartTempSingle - TempValJ)
                                                Else
                                                    Q = CType(-CondVal * SigmaVal * ((StartTempSingle + Toffset) ^ 4 - (TempValJ + Toffset) ^ 4), Single)
                                                End If
                                                ' The heat is computed whether or not it is shown.
                                                ' Only ShowHeatFlows decides whether a cell, a title
                                                ' and a column are added.
                                                If ShowHeatFlows Then
                                                    ' Magnitudes below 0.0001 use the exponent format,
                                                    ' since "0.00000" would show them as zero.
                                                    If Abs(Q) < 0.0001 Then
                                                        TextMatrix(CondValAbs, TextMatrixLineI) = FormatPlus(Q, "0.00E-00")
                                                    Else
                                                        TextMatrix(CondValAbs, TextMatrixLineI) = FormatPlus(Q, "0.00000")
                                                    End If
                                                    ' The heat column's title is the node's Heats value
                                                    ' at step 0, whatever step the column belongs to.
                                                    RowTitlesArray(CondValAbs) = CStr(HeatVal)
                                                    RowNamesArray(CondValAbs) = Temps.TimeSteps(TextMatrixColI)
                                                    CondValAbs = CondValAbs + 1
                                                End If
                                            Next
                                            ' The row advances only after all steps of the
                                            ' conductor are written, so each TextMatrix row holds
                                            ' one conductor's full time history.
                                            TextMatrixLineI = TextMatrixLineI + 1
                                            ' Grows 500 rows at a time, so TextMatrixLineI, the
                                            ' next row to write, always stays within the upper
                                            ' bound.
                                            If TextMatrixLineI > TextMatrix.GetUpperBound(1) Then
                                                ReDim Preserve TextMatrix(TextMatrix.GetUpperBound(0), TextMatrix.GetUpperBound(1) + 500)
                                            End If
                                            NodeIndexI = NodeIndexI + 1
                                        End While
                                    End If
                                    'AFTER COMPLETING LOOP, REPEAT BUT FOR CONDNODEJ
                                    NodeIndexJ = BinarySearch(NodeStr, CondNodeJMaster, CompareOptions.LongThenString, -1, 0, -1)

                                    If NodeIndexJ <> -1 Then
                                        While (NodeIndexJ >= 0) AndAlso (CondNodeJMaster(NodeIndexJ) = NodeStr)
                                            If NodeIndexJ = 0 Then Exit While
                                            NodeIndexJ = NodeIndexJ - 1
                                            If NodeIndexJ = 0 Then Exit While
                                        End While
                                        If CondNodeJMaster(NodeIndexJ) <> NodeStr Then
                                            NodeIndexJ = NodeIndexJ + 1
                                        End If

                                        While (NodeIndexJ <= CondNodeJMaster.GetUpperBound(0)) AndAlso (CondNodeJMaster(NodeIndexJ) = NodeStr)
                                            CondValAbs = 2
                                            For TextMatrixColI = 0 To Temps.NoTimesteps - 1
                                                ' The selected node is the J end here, so its
                                                ' temperature comes from NodeJIndex and the far
                                                ' node's from NodeIIndex. TempValI holds the far
                                                ' value.
                                                StartTempSingle = Temps.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeJIndex, TextMatrixColI)
                                                NodeStrB = Temps.GetNodeStr(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeIIndex)
                                                NodeTempSingle = Temps.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).NodeIIndex, TextMatrixColI)
                                                TempValI = CType(NodeTempSingle.ToString, Single)
                                                If TextMatrixColI <= Conds.NoTimesteps - 1 Then
                                                    CondVal = Conds.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondIndex, TextMatrixColI)
                                                Else
                                                    CondVal = Conds.GetDataPoint(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondIndex, 0)
                                                End If

                                                TextMatrix(0, TextMatrixLineI) = NodeStrB
                                                TextMatrix(1, TextMatrixLineI) = TempLinkType(CondLinks(CondNodeJCondIndex(NodeIndexJ)).CondType)
                                                If ShowTemperatures Then
                                                    ' As in the I-end pass, the temperature shown is the
                                                    ' far node's.
                                                    TextMatrix(CondValAbs, TextMatrixLineI) = CStr(TempValI)
                                                    RowNamesArray(CondValAbs) = Temps.TimeSteps(TextMatrixColI)
                                                    RowTitlesArray(CondValAbs) = StartTempSingle.ToString
                                                    CondValAbs = CondValAbs + 1
                                                End If

                                                If ShowConductances Then
                                                    TextMatrix(CondValAbs, TextMatrixLineI) = CStr(CondVal)
                                                    RowNamesArray(CondValAbs) = Temps.TimeSteps(TextMatrixColI)
                                                    CondValAbs = CondValAbs + 1
                                                End If

                                                If TextMatrix(1, TextMatrixLineI) = "L" Then
                                                    ' In this pass the selected node is the J end, so
                                                    ' the difference is taken as selected minus far,
                                                    ' which keeps the same sign rule as the I-end pass.
                                                    Q = -CondVal * (StartTempSingle - TempValI)
                                                Else
                                                    ' Radiative example: with G x SigmaVal = 1E-8 and
                                                    ' offset temperatures of 300 for the selected node
                                                    ' and 400 for the far node, Q = -1E-8 x (8.1E9 -
                                                    ' 2.56E10) = 175, which is heat into the selected
                                                    ' node.
                                                    Q = CType(-CondVal * SigmaVal * ((StartTempSingle + Toffset) ^ 4 - (TempValI + Toffset) ^ 4), Single)
                                                End If
                                                If ShowHeatFlows Then
                                                    If Abs(Q) < 0.0001 Then
                                                        TextMatrix(CondValAbs, TextMatrixLineI) = FormatPlus(Q, "0.00E-00")
                                                    Else
                                                        TextMatrix(CondValAbs, TextMatrixLineI) = FormatPlus(Q, "0.00000")
                                                    End If
                                                    RowNamesArray(CondValAbs) = Temps.TimeSteps(TextMatrixColI)
                                                    RowTitlesArray(CondValAbs) = CStr(HeatVal)
                                                    CondValAbs = CondValAbs + 1
                                                End If
                                            Next
                                            TextMatrixLineI = TextMatrixLineI + 1
                                            If TextMatrixLineI > TextMatrix.GetUpperBound(1) Then
                                                ReDim Preserve TextMatrix(TextMatrix.GetUpperBound(0), TextMatrix.GetUpperBound(1) + 500)
                                            End If
                                            NodeIndexJ = NodeIndexJ + 1
                                        End While
                                        NodeCompareStr = NodeStr
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Grid rows 0 to 6 hold headers and footers; data rows start at row 7.
                    TextMatrixMinRowI = 7

                    ' Trims to the rows written. Submodel and group modes write no rows to
                    ' TextMatrix, so it ends up with none and the grid gets only its header and
                    ' footer rows.
                    ReDim Preserve TextMatrix(TextMatrix.GetUpperBound(0), TextMatrixLineI - 1)

                    ' "Node" and "Type" label TextMatrix columns 0 and 1, and the loop below
                    ' labels the data columns. The last four columns, which no data reaches, keep
                    ' Nothing as their label.
                    ReDim TRawSortedColumn(TextMatrix.GetUpperBound(0))
                    TRawSortedColumn(0) = "Node"
                    TRawSortedColumn(1) = "Type"

                    TextMatrixColI = 2
                    ' Header order must match the order the cells are written in single-node mode
                    ' (temperature, conductance, heat per step), because headers and cells are
                    ' paired only by column number. RowNamesArray is rewritten here with each
                    ' column's time-step label.
                    For LoopI = 0 To Temps.NoTimesteps - 1
                        ' Example: with 2 steps and only heat shown, columns 2 and 3 become "Heat
                        ' j" for steps 0 and 1, with the two step names in RowNamesArray.
                        If ShowTemperatures Then
                            TRawSortedColumn(TextMatrixColI) = "Temp j"
                            RowNamesArray(TextMatrixColI) = Temps.TimeSteps(LoopI)
                            TextMatrixColI = TextMatrixColI + 1
                        End If
                        If ShowConductances Then
                            TRawSortedColumn(TextMatrixColI) = "Cond j"
                            RowNamesArray(TextMatrixColI) = Temps.TimeSteps(LoopI)
                            TextMatrixColI = TextMatrixColI + 1
                        End If
                        If ShowHeatFlows Then
                            TRawSortedColumn(TextMatrixColI) = "Heat j"
                            RowNamesArray(TextMatrixColI) = Temps.TimeSteps(LoopI)
                            TextMatrixColI = TextMatrixColI + 1
                        End If
                    Next LoopI

                    LastTypeIndex = 0

                    ' Both sort arrays get one entry per TextMatrix row, and they are empty when
                    ' no rows were written.
                    ReDim TSortColumn(TextMatrixLineI - 1)
                    ReDim TSortColumnIndex(TextMatrixLineI - 1)

                    ' TSortColumnIndex maps each sorted position back to its TextMatrix row. The
                    ' sorts move keys and indexes together, and TextMatrix itself is never
                    ' reordered.
                    For TextMatrixColI = 0 To TextMatrixLineI - 1
                        ' The first key is the link class text, so the first sort gathers the rows
                        ' into "L", "R" and "Rk" blocks.
                        TSortColumn(TextMatrixColI) = TextMatrix(1, TextMatrixColI)
                        TSortColumnIndex(TextMatrixColI) = TextMatrixColI
                    Next TextMatrixColI

                    'First Sort Index by type (so all Linears and then all Radiatives are together)
                    If TextMatrixLineI > 1 Then QuickSort(TSortColumn, 0, TextMatrixLineI - 1, True, CompareOptions.LongThenString, TSortColumnIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)

                    ' LastTypeIndex ends as the last sorted position holding "L", and -1 means
                    ' there are no linear rows. The split below treats 0 to LastTypeIndex as the
                    ' linear block, which requires "L" rows to sort before the radiative types.
                    LastTypeIndex = -1
                    ' Each key is then replaced in place by the chosen column's text. The row is
                    ' read through TSortColumnIndex, so every key follows its row after the class
                    ' sort.
                    For TextMatrixColI = 0 To TextMatrixLineI - 1
                        If TSortColumn(TextMatrixColI) = "L" Then
                            LastTypeIndex = TextMatrixColI
                        End If
                        ' Fixed columns 2, 3 and 4 are the first step's temperature, conductance
                        ' and heat only when all three quantities are shown. An unknown
                        ' SortByValue is replaced by "Type then Heat", so the value sort below is
                        ' used.
                        Select Case SortByValue
                            Case "Type then Heat"
                                ' Example: with only heat shown, step 0's heat is in column 2, and
                                ' column 4 is step 2's heat, or empty when there are fewer than
                                ' three steps.
                                TSortColumn(TextMatrixColI) = TextMatrix(4, TSortColumnIndex(TextMatrixColI))
                            Case "Type then Temp"
                                TSortColumn(TextMatrixColI) = TextMatrix(2, TSortColumnIndex(TextMatrixColI))
                            Case "Type then Node"
                                TSortColumn(TextMatrixColI) = TextMatrix(0, TSortColumnIndex(TextMatrixColI))
                            Case "Type then Cond"
                                TSortColumn(TextMatrixColI) = TextMatrix(3, TSortColumnIndex(TextMatrixColI))
                            Case Else
                                SortByValue = "Type then Heat"
                                TSortColumn(TextMatrixColI) = TextMatrix(4, TSortColumnIndex(TextMatrixColI))
                        End Select
                    Next TextMatrixColI

                    'Next Sort Index by HeatFlow, Temp, Node or Cond within each type
                    If SortByValue = "Type then Node" Then
                        ' Each block is sorted on its own, so the grouping by type survives. "Type
                        ' then Node" sorts names as text; the other choices compare values. The
                        ' second sort runs only when at least two rows follow the linear block.
                        If LastTypeIndex > -1 Then QuickSort(TSortColumn, 0, LastTypeIndex, True, CompareOptions.LongThenString, TSortColumnIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                        ' Example: with 5 rows, 2 of them linear, LastTypeIndex is 1, so positions
                        ' 0 to 1 and then 2 to 4 are sorted. With 4 linear rows, the radiative
                        ' block has the single position 4, and its sort is skipped.
                        If LastTypeIndex + 1 < (TextMatrixLineI - 1) Then QuickSort(TSortColumn, LastTypeIndex + 1, TextMatrixLineI - 1, True, CompareOptions.LongThenString, TSortColumnIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                    Else
                        If LastTypeIndex > -1 Then QuickSort(TSortColumn, 0, LastTypeIndex, True, CompareOptions.Values, TSortColumnIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                        If LastTypeIndex + 1 < (TextMatrixLineI - 1) Then QuickSort(TSortColumn, LastTypeIndex + 1, TextMatrixLineI - 1, True, CompareOptions.Values, TSortColumnIndex, Nothing, Nothing, Nothing, -1, False, "tarpBinaryHeatMap.SetHeatFlowDataNetwork", False)
                    End If

                    ' Same width as TextMatrixMaxColI, so TextMatrix columns and grid columns stay
                    ' in step.
                    TotalVariables = 5
                    If ShowTemperatures Then
                        TotalVariables = TotalVariables + Temps.NoTimesteps
                    End If
                    If ShowConductances Then
                        TotalVariables = TotalVariables + Temps.NoTimesteps
                    End If
                    If ShowHeatFlows Then
                        TotalVariables = TotalVariables + Temps.NoTimesteps
                    End If

                    ' Seven header rows, then up to one row per conductor, plus a spare row and a
                    ' spare column that the final trim removes.
                    ReDim HeatFlowData(TextMatrixLineI + 7, TotalVariables)
                    ' The sums are zeroed by ReDim on every call. Index k of each sum is
                    ' TextMatrix column k, so a column's total is read back at grid column k + 3.
                    ReDim SumHeatFlowIn(TotalVariables - 1)
                    ReDim SumHeatFlowOut(TotalVariables - 1)
                    ReDim SumRadiationIn(TotalVariables - 1)
                    ReDim SumRadiationOut(TotalVariables - 1)

                    LocalVariables = TotalVariables

                    ' TopLoopJ is a sorted position, and TSortColumnIndex(TopLoopJ) is the
                    ' TextMatrix row that fills the next output row. Example: if row 3 sorts
                    ' first, grid row 7 shows TextMatrix row 3.
                    For TopLoopJ = 0 To TextMatrixLineI - 1
                        ' Columns 0 to 2 of each data row hold its 1-based rank and the "T" and
                        ' "Q" markers, which sit under the "Plot" labels in row 6.
                        HeatFlowData(TextMatrixMinRowI, 0) = (TopLoopJ + 1).ToString
                        HeatFlowData(TextMatrixMinRowI, 1) = "T"
                        HeatFlowData(TextMatrixMinRowI, 2) = "Q"
                        HeatFlowDataValue = False
                        ' Copies TextMatrix columns 0 to TotalVariables - 4, which is exactly the
                        ' node, type and data columns; grid column = TextMatrix column + 3.
                        ' Example: TotalVariables = 11 puts TextMatrix columns 0 to 7 in grid
                        ' columns 3 to 10.
                        For SubLoopI = 0 To LocalVariables - 4
                            ' The else branch is reached only from column 300000 on, so in
                            ' practice the grid column is always SubLoopI.
                            If SubLoopI < 300000 Then
                                TextMatrixColI = SubLoopI
                            Else
                                If ShowTemperatures And (SubLoopI - 3) Mod 3 = 0 Then
                                    TextMatrixColI = TextMatrixColI + 1
                                End If
                                If ShowConductances And (SubLoopI - 3) Mod 3 = 1 Then
                                    TextMatrixColI = TextMatrixColI + 1
                                End If
                                If ShowHeatFlows And (SubLoopI - 3) Mod 3 = 2 Then
                                    TextMatrixColI = TextMatrixColI + 1
                                End If
                            End If

                            ' Linear rows and non-heat columns are copied as text. Radiative heat
                            ' cells, "Rk" included, are rescaled by SigmaMultiplier.
                            If TextMatrix(1, TSortColumnIndex(TopLoopJ)) = "L" Or TRawSortedColumn(SubLoopI) <> "Heat j" Then
                                HeatFlowData(TextMatrixMinRowI, TextMatrixColI + 3) = TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ))
                            Else
                                ' Example: a SigmaMultiplier of 2 and a stored cell of "-3.50000"
                                ' give "-7". The text is parsed with CType under the current
                                ' culture before it is scaled.
                                HeatFlowData(TextMatrixMinRowI, TextMatrixColI + 3) = CStr(SigmaMultiplier * CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single)).Trim()
                            End If
                            ' The header labels come from the first data row's pass: row 0 gets
                            ' the time-step name and row 6 the column kind. With no data rows
                            ' these cells stay empty.
                            If TopLoopJ = 0 Then
                                ' Columns 0 and 1 have no time-step label, so the node and type
                                ' columns get no row-0 header. Row 6 gets each column's kind,
                                ' which the footer pass tests later.
                                HeatFlowData(0, TextMatrixColI + 3) = RowNamesArray(TextMatrixColI)
                                HeatFlowData(6, TextMatrixColI + 3) = TRawSortedColumn(TextMatrixColI)
                            End If

                            ' The Or True makes this test always pass, so totals are gathered
                            ' whatever MinHeat is; the threshold is applied only by the magnitude
                            ' test below.
                            If MinHeat > 0 Or True Then
                                ' The kind label picks out heat columns, so temperature and
                                ' conductance cells never feed the totals.
                                If TRawSortedColumn(SubLoopI) = "Heat j" Then
                                    HeatFlowDataValue = True
                                    ' Only values whose magnitude is strictly above Abs(MinHeat)
                                    ' are totalled, so a negative MinHeat filters like its
                                    ' positive counterpart and a value equal to the threshold is
                                    ' left out. Only "L" and "R" rows feed the four totals. "Rk"
                                    ' rows and exact zeros are shown in the grid but never summed.
                                    If Abs(CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single)) > Abs(MinHeat) Then
                                        ' Example with MinHeat 0.5: a linear cell "2.00000" goes
                                        ' to SumHeatFlowIn, a linear "-0.40000" is under the
                                        ' threshold and is skipped, and an "R" cell "-1.00000"
                                        ' goes to SumRadiationOut.
                                        If TextMatrix(1, TSortColumnIndex(TopLoopJ)) = "L" And CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single) > 0 Then
                                            ' Totals are kept unscaled per TextMatrix column. The
                                            ' radiative ones are multiplied by SigmaMultiplier
                                            ' only when written to the footer.
                                            SumHeatFlowIn(SubLoopI) += CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single)
                                        ElseIf TextMatrix(1, TSortColumnIndex(TopLoopJ)) = "L" And CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single) < 0 Then
                                            SumHeatFlowOut(SubLoopI) += CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single)
                                        ElseIf TextMatrix(1, TSortColumnIndex(TopLoopJ)) = "R" And CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single) > 0 Then
                                            SumRadiationIn(SubLoopI) += CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single)
                                        ElseIf TextMatrix(1, TSortColumnIndex(TopLoopJ)) = "R" And CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single) < 0 Then
                                            SumRadiationOut(SubLoopI) += CType(TextMatrix(SubLoopI, TSortColumnIndex(TopLoopJ)), Single)
                                        End If
                                    End If
                                End If
                            End If
                        Next SubLoopI
                        ' The output row advances after each conductor, whether or not heat
                        ' flows are shown.
                        If HeatFlowDataValue Or Not ShowHeatFlows Then TextMatrixMinRowI = TextMatrixMinRowI + 1

                    Next TopLoopJ

                    ' Footer pass: grid column SubLoopI shows TextMatrix column SubLoopI - 3, so
                    ' starting at 5 begins at the first data column. Row 1 gets the temperature or
                    ' source title, and rows 2 to 5 get the four totals.
                    For SubLoopI = 5 To HeatFlowData.GetUpperBound(1) - 1
                        If SubLoopI < 300000 Then
                            TextMatrixColI = SubLoopI
                            If HeatFlowData(6, TextMatrixColI) = "Temp j" Then
                                HeatFlowData(1, TextMatrixColI) = RowTitlesArray(TextMatrixColI - 3)
                            End If
                            ' Each heat column gets its own four totals, so the footer shows
                            ' separate sums for each step.
                            If HeatFlowData(6, TextMatrixColI) = "Heat j" Then
                                HeatFlowData(1, TextMatrixColI) = RowTitlesArray(TextMatrixColI - 3)
                                HeatFlowData(2, TextMatrixColI) = CStr(SumHeatFlowIn(TextMatrixColI - 3))
                                HeatFlowData(3, TextMatrixColI) = CStr(SumHeatFlowOut(TextMatrixColI - 3))
                                ' Example: a SumRadiationIn of 3.5 with a SigmaMultiplier of 2
                                ' shows as "7" before the formatting pass below.
                                HeatFlowData(4, TextMatrixColI) = CStr(SumRadiationIn(TextMatrixColI - 3) * SigmaMultiplier)
                                HeatFlowData(5, TextMatrixColI) = CStr(SumRadiationOut(TextMatrixColI - 3) * SigmaMultiplier)
                            End If
                        Else
                            If ShowTemperatures And (SubLoopI - 3) Mod 3 = 0 Then
                                TextMatrixColI = TextMatrixColI + 1
                            End If
                            If ShowConductances And (SubLoopI - 3) Mod 3 = 1 Then
                                TextMatrixColI = TextMatrixColI + 1
                            End If
                            If ShowHeatFlows And (SubLoopI - 3) Mod 3 = 2 Then
                                TextMatrixColI = TextMatrixColI + 1
                                HeatFlowData(2, TextMatrixColI) = CStr(SumHeatFlowIn(TextMatrixColI))
                                HeatFlowData(3, TextMatrixColI) = CStr(SumHeatFlowOut(TextMatrixColI))
                                HeatFlowData(4, TextMatrixColI) = CStr(SumRadiationIn(TextMatrixColI) * SigmaMultiplier)
                                HeatFlowData(5, TextMatrixColI) = CStr(SumRadiationOut(TextMatrixColI) * SigmaMultiplier)
                            End If
                        End If
                    Next SubLoopI

                    ' TextMatrixMinRowI is the next free row, so the trim keeps rows up to the
                    ' last one written and drops the spare last column.
                    HeatFlowData = RedimArrayPreserve(TextMatrixMinRowI - 1, HeatFlowData.GetUpperBound(1) - 1, HeatFlowData)
                    ' The three corner cells carry the node name from the last J-end scan; if no
                    ' such scan ran they stay Nothing.
                    HeatFlowData(0, 0) = NodeCompareStr
                    HeatFlowData(0, 1) = NodeCompareStr
                    HeatFlowData(0, 2) = NodeCompareStr
                    ' The "Plot" labels head the "T" and "Q" marker columns. The five labels in
                    ' column 3 name footer rows 1 to 5.
                    HeatFlowData(6, 1) = "Plot"
                    HeatFlowData(6, 2) = "Plot"
                    HeatFlowData(1, 3) = "Temp/Source:"
                    HeatFlowData(2, 3) = "Lin Heat In:"
                    HeatFlowData(3, 3) = "Lin Heat Out:"
                    HeatFlowData(4, 3) = "Rad Heat In:"
                    HeatFlowData(5, 3) = "Rad Heat Out:"
                    ' Row 0 and column 0 are left as text. Numeric cells are reformatted by
                    ' magnitude: for example, 0.00005 and 2500 go to exponent form, 150.237
                    ' becomes "150.24", 12.3456 becomes "12.346", 3.14159 becomes "3.142" and 0.5
                    ' becomes "0.50000".
                    For I = 0 To HeatFlowData.GetUpperBound(0)
                        For J = 0 To HeatFlowData.GetUpperBound(1)
                            ' IsNumericPlus decides which cells count as numbers. Row 0 and column
                            ' 0 are skipped, so time-step names and row ranks keep their text.
                            If I <> 0 And J <> 0 And IsNumericPlus(HeatFlowData(I, J)) Then
                                ' Each numeric cell is parsed with CType and written back in a
                                ' format chosen by its magnitude. The tests run from the extremes
                                ' inward, so 1000 exactly takes "##0.00", and 0.0001 exactly takes
                                ' "0.00000".
                                If Abs(CType(HeatFlowData(I, J), Single)) < 0.0001 Then
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "0.000E+00")
                                ElseIf Abs(CType(HeatFlowData(I, J), Single)) > 1000 Then
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "0.000E+00")
                                ElseIf Abs(CType(HeatFlowData(I, J), Single)) > 100 Then
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "##0.00")
                                ElseIf Abs(CType(HeatFlowData(I, J), Single)) > 10 Then
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "#0.000")
                                ElseIf Abs(CType(HeatFlowData(I, J), Single)) > 1 Then
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "0.000")
                                ElseIf Abs(CType(HeatFlowData(I, J), Single)) >= 0.0001 Then
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "0.00000")
                                Else
                                    HeatFlowData(I, J) = FormatPlus(CType(HeatFlowData(I, J), Single), "0.00000")
                                End If
                            End If
                        Next J
                    Next I

                    ' Exit Sub keeps the normal path from falling through into ErrorHandler.
                    Exit Sub
ErrorHandler:
                    ' The message is shown and the method returns, leaving the tables and grid as
                    ' far as they were built.
                    MsgBox("Error in SetHeatFlowNetwork" & Err.Description)
                End Sub

                ''' <summary>
                ''' Fills HeatFlowData for a node, a submodel or a group. A node, or FromTables
                ''' False, goes to SetHeatFlowDataNetwork. A submodel is looked for in the submodel
                ''' region tables from level 1 down, a group in the group tables of GroupLevel 1 to
                ''' 5. DataView 0 (transient) and 1 (one timestep) list one row per other region and
                ''' link type; 2 to 8 show the region matrix from HeatFlowMatrix, which
                ''' MakeHeatFlowMatrix must have built for the timestep shown.
                ''' </summary>
                Public Sub SetHeatFlowData(Optional NodeStr As String = "", Optional SubmodelStr As String = "", Optional GroupStr As String = "", Optional GroupLevel As Byte = 0, Optional SortByValue As String = "Type then Heat", Optional MinHeat As Single = 0, Optional FromTables As Boolean = True, Optional DataView As Byte = 0)
                    Dim Level As Integer
                    ' A node name, or FromTables False, sends the call to SetHeatFlowDataNetwork,
                    ' even when a submodel or group is named as well.
                    If NodeStr <> "" Or Not FromTables Then
                        SetHeatFlowDataNetwork(NodeStr, SubmodelStr, GroupStr, GroupLevel, SortByValue, MinHeat)
                    ElseIf SubmodelStr <> "" Then
                        ' Example: a submodel found only among the level-3 names stops the loop
                        ' with Level = 3. When no level holds the name, the loop ends with Level =
                        ' 6, RegionNames and RegionFlows return Nothing, and SetRegionHeatFlowData
                        ' clears HeatFlowData and returns.
                        For Level = 1 To 5
                            ' RegionIndex compares without regard to case, so the first level
                            ' holding any case variant of the name is chosen.
                            If RegionIndex(SubmodelStr, RegionNames(Level, True)) <> -1 Then Exit For
                        Next
                        SetRegionHeatFlowData(SubmodelStr, RegionNames(Level, True), RegionFlows(Level, True), Level, SortByValue, MinHeat, DataView)
                    Else
                        ' GroupLevel defaults to 0, which RegionNames and RegionFlows map to
                        ' Nothing. A group request must therefore pass a level from 1 to 5, or
                        ' HeatFlowData ends as Nothing.
                        SetRegionHeatFlowData(GroupStr, RegionNames(GroupLevel, False), RegionFlows(GroupLevel, False), GroupLevel, SortByValue, MinHeat, DataView)
                    End If
                End Sub

                ''' <summary>
                ''' The same for a supergroup of GroupLevel 1 to 5, read from the supergroup tables
                ''' (level 1 shares the major group tables).
                ''' </summary>
                Public Sub SetHeatFlowDataSuper(Optional NodeStr As String = "", Optional SubmodelStr As String = "", Optional GroupStr As String = "", Optional GroupLevel As Byte = 1, Optional SortByValue As String = "Type then Heat", Optional MinHeat As Single = 0, Optional FromTables As Boolean = True, Optional DataView As Byte = 0)
                    ' Node and submodel requests, and FromTables False, pass straight through to
                    ' SetHeatFlowData with the same arguments.
                    If NodeStr <> "" Or SubmodelStr <> "" Or Not FromTables Then
                        SetHeatFlowData(NodeStr, SubmodelStr, GroupStr, GroupLevel, SortByValue, MinHeat, FromTables, DataView)
                    Else
                        ' Adding 10 to GroupLevel selects the supergroup tables, so levels 1 to 5
                        ' become keys 11 to 15. The unshifted GroupLevel is passed on as Level.
                        ' Example: GroupLevel 3 reads SubSuperGroupNames and
                        ' SubSuperGroupHeatFlows, and RegionValue matches stored level 2.
                        SetRegionHeatFlowData(GroupStr, RegionNames(GroupLevel + 10, False), RegionFlows(GroupLevel + 10, False), GroupLevel, SortByValue, MinHeat, DataView)
                    End If
                End Sub

                ''' <summary>
                ''' Group names of a level: 1 to 5 for groups, 11 to 15 for supergroups, with
                ''' Submodel the submodel group names. Nothing for any other level.
                ''' </summary>
                Private Function RegionNames(ByVal Level As Integer, ByVal Submodel As Boolean) As String()
                    ' The key is Level, plus 100 for submodels. Example: Level 2 with Submodel
                    ' True gives 102 and MinorSubmodelGroupNames, while Level 1 or 11 without
                    ' Submodel gives MajorGroupNames. Keys 111 to 115 have no case and return
                    ' Nothing.
                    Select Case If(Submodel, 100, 0) + Level
                        Case 1, 11 : Return MajorGroupNames
                        Case 2 : Return MinorGroupNames
                        Case 3 : Return SubGroupNames
                        Case 4 : Return Sub2GroupNames
                        Case 5 : Return Sub3GroupNames
                        Case 12 : Return MinorSuperGroupNames
                        Case 13 : Return SubSuperGroupNames
                        Case 14 : Return Sub2SuperGroupNames
                        Case 15 : Return Sub3SuperGroupNames
                        Case 101 : Return MajorSubmodelGroupNames
                        Case 102 : Return MinorSubmodelGroupNames
                        Case 103 : Return SubSubmodelGroupNames
                        Case 104 : Return Sub2SubmodelGroupNames
                        Case 105 : Return Sub3SubmodelGroupNames
                    End Select
                    ' Any other key, such as level 0, 6 or 16, returns Nothing, which
                    ' SetRegionHeatFlowData treats as a region that cannot be found.
                    Return Nothing
                End Function

                ''' <summary>
                ''' The region heat-flow table that goes with RegionNames for the same level.
                ''' </summary>
                Private Function RegionFlows(ByVal Level As Integer, ByVal Submodel As Boolean) As Single(,,,)
                    ' The keys match RegionNames case for case, so a caller that takes both for
                    ' one level indexes this table's region axes by positions in that level's name
                    ' array.
                    Select Case If(Submodel, 100, 0) + Level
                        Case 1, 11 : Return MajorGroupHeatFlows
                        Case 2 : Return MinorGroupHeatFlows
                        Case 3 : Return SubGroupHeatFlows
                        Case 4 : Return Sub2GroupHeatFlows
                        Case 5 : Return Sub3GroupHeatFlows
                        Case 12 : Return MinorSuperGroupHeatFlows
                        Case 13 : Return SubSuperGroupHeatFlows
                        Case 14 : Return Sub2SuperGroupHeatFlows
                        Case 15 : Return Sub3SuperGroupHeatFlows
                        Case 101 : Return MajorSubmodelGroupHeatFlows
                        Case 102 : Return MinorSubmodelGroupHeatFlows
                        Case 103 : Return SubSubmodelGroupHeatFlows
                        Case 104 : Return Sub2SubmodelGroupHeatFlows
                        Case 105 : Return Sub3SubmodelGroupHeatFlows
                    End Select
                    Return Nothing
                End Function

                ''' <summary>
                ''' Position of Name in Names, compared without regard to case; -1 when absent.
                ''' </summary>
                Private Function RegionIndex(ByVal Name As String, ByVal Names() As String) As Integer
                    ' The scan is linear, so the name array need not be sorted. The first
                    ' case-insensitive match wins, and entries that are Nothing are skipped.
                    Dim I As Integer
                    If Not IsNothing(Names) Then
                        For I = 0 To Names.GetUpperBound(0)
                            ' If Name is Nothing, calling ToUpper raises a NullReferenceException
                            ' at the first entry that is not Nothing.
                            If Not IsNothing(Names(I)) AndAlso Names(I).ToUpper = Name.ToUpper Then Return I
                        Next
                    End If
                    Return -1
                End Function

                ''' <summary>
                ''' A region's group value at a timestep (a temperature from Temps, a source from
                ''' Heats), found by name at Level among the groups, then among the submodels.
                ''' Nothing when the data set holds no such region.
                ''' </summary>
                Private Function RegionValue(ByVal DataSet As tarpDataSetCollection.tarpDataSet, ByVal Name As String, ByVal Level As Integer, ByVal TimeStep As Integer) As String
                    Dim I As Integer
                    ' A group entry must match both the name and the stored level, and the stored
                    ' level is one less than Level. Example: Level 1 matches entries whose
                    ' LocalGroupLevel is 0.
                    If Not IsNothing(DataSet.LocalGroupList) And Not IsNothing(DataSet.LocalGroupLevel) Then
                        For I = 0 To DataSet.LocalGroupList.GetUpperBound(0)
                            ' Names are compared with the = operator here, not through ToUpper as
                            ' in RegionIndex. The stored value is returned as text.
                            If DataSet.LocalGroupList(I) = Name And DataSet.LocalGroupLevel(I) = Level - 1 Then Return CStr(DataSet.LocalGroupData(I, TimeStep))
                        Next
                    End If
                    ' Submodels carry no stored level, so a submodel of that name is found at any
                    ' Level. Submodels are tried only when no group matched.
                    If Not IsNothing(DataSet.LocalSubmodelList) Then
                        For I = 0 To DataSet.LocalSubmodelList.GetUpperBound(0)
                            If DataSet.LocalSubmodelList(I) = Name Then Return CStr(DataSet.LocalSubmodelData(I, TimeStep))
                        Next
                    End If
                    Return Nothing
                End Function

                ''' <summary>
                ''' Lists the flows of region Region with every other region of Names, one row per
                ''' region and link type ("L", "R", "Rk") that has conductance at an output step,
                ''' in the layout SetHeatFlowDataNetwork gives a node: rows 0 to 6 hold the step
                ''' names, the region's temperature and source, the four totals and the column
                ''' kinds; data rows start at 7 with the other region in column 3 and the type in
                ''' column 4, then Temp j, Cond j and Heat j for each output step as shown. Heat j
                ''' is the heat into Region from the other region. Rows are sorted by type, then
                ''' by SortByValue at the first step.
                ''' </summary>
                Private Sub SetRegionHeatFlowData(ByVal Region As String, ByVal Names() As String, ByVal Flows(,,,) As Single, ByVal Level As Integer, ByVal SortByValue As String, ByVal MinHeat As Single, ByVal DataView As Byte)
                    ' Position K in LinkType is the link class of table slots 2K (conductance) and
                    ' 2K + 1 (heat): 0 is "L", 1 is "R" and 2 is "Rk".
                    Dim LinkType() As String = {"L", "R", "Rk"}
                    Dim I As Integer, J As Integer, K As Integer, S As Integer, Col As Integer, Row As Integer, P As Integer
                    ' StepCount and RowCount rely on their default of 0 as counters.
                    Dim StepCount As Integer, PerStep As Integer, RowCount As Integer, Q As Single, Keep As Boolean
                    ' RowRegion, RowType, KeyNum and KeyStr run in parallel, so entry n of each
                    ' describes output row n.
                    Dim StepIndex() As Integer, RowRegion() As Integer, RowType() As Integer, KeyNum() As Single, KeyStr() As String
                    Dim SwapI As Integer, SwapS As String

                    On Error GoTo ErrorHandler
                    ' HeatFlowData is cleared first, so every early return leaves it as Nothing
                    ' rather than holding an older grid.
                    HeatFlowData = Nothing
                    I = RegionIndex(Region, Names)
                    If I = -1 Or IsNothing(Flows) Then Exit Sub
                    ' DataView 2 and above hands over to the matrix builder with the full name
                    ' list; Region only had to be found in Names. DataView 0 and 1 both take the
                    ' list path below.
                    If DataView > 1 Then
                        SetRegionHeatFlowMatrix(Names, DataView)
                        Exit Sub
                    End If

                    ' The tables hold the output steps in order, so table step S is the S-th flagged step.
                    ReDim StepIndex(Temps.NoTimesteps - 1)
                    For S = 0 To Temps.NoTimesteps - 1
                        If Temps.OutputTimeStepsBool(S) And StepCount <= Flows.GetUpperBound(1) Then
                            StepIndex(StepCount) = S
                            StepCount += 1
                        End If
                    Next
                    ' PerStep is the number of grid columns per step, from 0 to 3.
                    PerStep = If(ShowTemperatures, 1, 0) + If(ShowConductances, 1, 0) + If(ShowHeatFlows, 1, 0)

                    ' There is one possible row per region and link class, and (count) x 3 as the
                    ' upper bound leaves a spare slot. Example: 4 regions give upper bound 12,
                    ' while at most 3 x 3 = 9 rows can be kept.
                    ReDim RowRegion((Names.GetUpperBound(0) + 1) * 3), RowType((Names.GetUpperBound(0) + 1) * 3)
                    ReDim KeyNum(RowRegion.GetUpperBound(0)), KeyStr(RowRegion.GetUpperBound(0))
                    ' Link classes form the outer loop, so rows are appended in class order: every
                    ' "L" row, then the "R" rows, then the "Rk" rows.
                    For K = 0 To 2
                        For J = 0 To Names.GetUpperBound(0)
                            Keep = False
                            For S = 0 To StepCount - 1
                                ' A row is kept when its conductance is non-zero at any output
                                ' step. The region's own pair (J = I) is never listed, and heat
                                ' alone does not keep a row.
                                If J <> I And Flows(2 * K, S, I, J) <> 0 Then Keep = True
                            Next
                            ' With no output steps nothing is kept, and the grid gets headers
                            ' only.
                            If Keep And StepCount > 0 Then
                                RowRegion(RowCount) = J
                                RowType(RowCount) = K
                                KeyStr(RowCount) = Names(J)
                                Select Case SortByValue
                                    ' The Temp key is the other region's temperature at the first
                                    ' output step, parsed with Val. Val reads the leading number
                                    ' of the text and gives 0 when there is none.
                                    Case "Type then Temp" : KeyNum(RowCount) = Val(RegionValue(Temps, Names(J), Level, StepIndex(0)))
                                    ' The Cond key uses table step 0, and every other choice uses
                                    ' heat at step 0. That includes "Type then Node", which sorts
                                    ' on KeyStr and never reads KeyNum.
                                    Case "Type then Cond" : KeyNum(RowCount) = Flows(2 * K, 0, I, J)
                                    Case Else : KeyNum(RowCount) = Flows(2 * K + 1, 0, I, J)
                                End Select
                                ' Insertion keeps the rows ordered by type, then by key.
                                For P = RowCount To 1 Step -1
                                    If RowType(P - 1) < RowType(P) Then Exit For
                                    If SortByValue = "Type then Node" Then
                                        ' Names are compared by ordinal character codes, so "B"
                                        ' sorts before "a". An equal key stops the move, which
                                        ' keeps rows in arrival order.
                                        If String.CompareOrdinal(KeyStr(P - 1), KeyStr(P)) <= 0 Then Exit For
                                    ElseIf KeyNum(P - 1) <= KeyNum(P) Then
                                        Exit For
                                    End If
                                    ' The four parallel arrays are swapped together, so each row
                                    ' keeps its region, class and keys.
                                    SwapI = RowRegion(P) : RowRegion(P) = RowRegion(P - 1) : RowRegion(P - 1) = SwapI
                                    SwapI = RowType(P) : RowType(P) = RowType(P - 1) : RowType(P - 1) = SwapI
                                    Q = KeyNum(P) : KeyNum(P) = KeyNum(P - 1) : KeyNum(P - 1) = Q
                                    SwapS = KeyStr(P) : KeyStr(P) = KeyStr(P - 1) : KeyStr(P - 1) = SwapS
                                Next
                                RowCount += 1
                            End If
                        Next
                    Next

                    ' The grid has seven header rows plus one per kept row, and columns 0 to 4
                    ' plus PerStep per output step, with no spare row or column. Example: 2 rows,
                    ' 3 steps and all quantities shown give HeatFlowData(8, 13).
                    ReDim HeatFlowData(RowCount + 6, 4 + StepCount * PerStep)
                    ' The region's name fills the three corner cells, where the node grid puts
                    ' NodeCompareStr.
                    HeatFlowData(0, 0) = Names(I)
                    HeatFlowData(0, 1) = Names(I)
                    HeatFlowData(0, 2) = Names(I)
                    HeatFlowData(6, 1) = "Plot"
                    HeatFlowData(6, 2) = "Plot"
                    HeatFlowData(1, 3) = "Temp/Source:"
                    HeatFlowData(2, 3) = "Lin Heat In:"
                    HeatFlowData(3, 3) = "Lin Heat Out:"
                    HeatFlowData(4, 3) = "Rad Heat In:"
                    HeatFlowData(5, 3) = "Rad Heat Out:"
                    ' Col walks the data columns from 5 in the node grid's order for each step:
                    ' temperature, conductance, heat.
                    Col = 5
                    For S = 0 To StepCount - 1
                        If ShowTemperatures Then
                            HeatFlowData(0, Col) = Temps.TimeSteps(StepIndex(S))
                            ' Row 1 of a temperature column holds the region's own temperature,
                            ' and each data row holds the other region's temperature. Temperatures
                            ' use the real step index, while flows use the table step S.
                            HeatFlowData(1, Col) = RegionValue(Temps, Names(I), Level, StepIndex(S))
                            HeatFlowData(6, Col) = "Temp j"
                            For Row = 0 To RowCount - 1
                                HeatFlowData(Row + 7, Col) = RegionValue(Temps, Names(RowRegion(Row)), Level, StepIndex(S))
                            Next
                            Col += 1
                        End If
                        If ShowConductances Then
                            HeatFlowData(0, Col) = Temps.TimeSteps(StepIndex(S))
                            HeatFlowData(6, Col) = "Cond j"
                            For Row = 0 To RowCount - 1
                                ' The cell is the conductance between the region and the row's
                                ' region, in the row's link class, at table step S.
                                HeatFlowData(Row + 7, Col) = CStr(Flows(2 * RowType(Row), S, I, RowRegion(Row)))
                            Next
                            Col += 1
                        End If
                        If ShowHeatFlows Then
                            HeatFlowData(0, Col) = Temps.TimeSteps(StepIndex(S))
                            ' Row 1 of a heat column holds the region's value from the Heats data
                            ' set at that step, found the same way as the temperature.
                            HeatFlowData(1, Col) = RegionValue(Heats, Names(I), Level, StepIndex(S))
                            HeatFlowData(6, Col) = "Heat j"
                            ' Rows 2 to 5 start as "0" so that the totals below can parse them
                            ' with CSng before adding.
                            For P = 2 To 5
                                HeatFlowData(P, Col) = "0"
                            Next
                            For Row = 0 To RowCount - 1
                                ' Q is the heat into the region from the row's region at table
                                ' step S.
                                Q = Flows(2 * RowType(Row) + 1, S, I, RowRegion(Row))
                                HeatFlowData(Row + 7, Col) = CStr(Q)
                                ' Totals keep only flows above Abs(MinHeat); "Rk" links are shown but not summed.
                                If Abs(Q) > Abs(MinHeat) And RowType(Row) < 2 Then
                                    ' P maps class and sign to a footer row: "L" in is 2, "L" out
                                    ' is 3, "R" in is 4 and "R" out is 5. Example: an "R" flow of
                                    ' -3 gives P = 2 + 2 + 1 = 5.
                                    P = 2 + 2 * RowType(Row) + If(Q < 0, 1, 0)
                                    ' The running total is kept as text, so it is parsed, added to
                                    ' and written back each time.
                                    HeatFlowData(P, Col) = CStr(CSng(HeatFlowData(P, Col)) + Q)
                                End If
                            Next
                            Col += 1
                        End If
                    Next
                    ' The fixed columns of each data row hold its 1-based rank, the "T" and "Q"
                    ' markers, the other region's name and its link class.
                    For Row = 0 To RowCount - 1
                        HeatFlowData(Row + 7, 0) = (Row + 1).ToString
                        HeatFlowData(Row + 7, 1) = "T"
                        HeatFlowData(Row + 7, 2) = "Q"
                        HeatFlowData(Row + 7, 3) = Names(RowRegion(Row))
                        HeatFlowData(Row + 7, 4) = LinkType(RowType(Row))
                    Next
                    Exit Sub
ErrorHandler:
                    ' Any runtime error here shows a message and returns. HeatFlowData keeps
                    ' whatever part of the grid was already built.
                    MsgBox("Error in SetHeatFlowData: " & Err.Description)
                End Sub

                ''' <summary>
                ''' Builds the region matrix of DataView 2 to 8 from HeatFlowMatrix, for the regions
                ''' of Names. The regions head columns 2 on (names in row 9) and rows 10 on (names
                ''' in column 1), so column c and row c + 8 are the same region. A cell holds the
                ''' heat into the column's region from the row's region (all links, or "L", "R" or
                ''' "Rk" alone for DataView 2 to 5), or their conductance ("L", "R", "Rk" for 6 to
                ''' 8). Rows 1 to 6 of a column total the linear, radiative and radk heat into and
                ''' out of its region; rows 5 and 6 stay empty for a region without radk links.
                ''' </summary>
                Private Sub SetRegionHeatFlowMatrix(ByVal Names() As String, ByVal DataView As Byte)
                    ' Labels(K) titles row K in column 1. Row 0 is the source, rows 1 to 6 are the
                    ' in and out totals per class, 7 is the balance, 8 is the temperature, and row
                    ' 9, which holds the region names, gets an empty label.
                    Dim Labels() As String = {"Source", "Lin Heat In", "Lin Heat Out", "Rad Heat In", "Rad Heat Out", "Rdk Heat In", "Rdk Heat Out", "Balance", "Temp", ""}
                    ' N is the last index of Names, so there are N + 1 regions.
                    Dim N As Integer = Names.GetUpperBound(0), I As Integer, J As Integer, K As Integer, Row As Integer
                    Dim Q(2) As Single, G(2) As Single, Cell As Single, Sign As Integer, Into As Integer, From As Integer

                    ' The grid spans rows 0 to N + 10 and columns 0 to N + 2. Example: 3 regions
                    ' give HeatFlowData(12, 4), with region k heading column k + 2 and row k + 10.
                    ReDim HeatFlowData(N + 10, N + 2)
                    For K = 0 To 9
                        HeatFlowData(K, 1) = Labels(K)
                    Next
                    For K = 0 To N
                        ' Each name heads column k + 2 in row 9 and row k + 10 in column 1.
                        HeatFlowData(9, K + 2) = Names(K)
                        HeatFlowData(K + 10, 1) = Names(K)
                        ' Rows 1 to 4 start as "0" for every region. Rows 5 and 6 are set only
                        ' when a radk link reaches that region, and this method writes nothing in
                        ' rows 0, 7 and 8.
                        For Row = 1 To 4
                            HeatFlowData(Row, K + 2) = "0"
                        Next
                    Next
                    ' Without HeatFlowMatrix the grid keeps only its names, labels and zero
                    ' totals.
                    If IsNothing(HeatFlowMatrix) Then Exit Sub
                    For Row = 0 To HeatFlowMatrix.GetUpperBound(1)
                        ' HeatFlowMatrix is indexed (field, row), and each of its rows is one
                        ' region pair. Both names are matched to Names without regard to case, and
                        ' a pair that names a region outside Names is skipped.
                        I = RegionIndex(HeatFlowMatrix(0, Row), Names)
                        J = RegionIndex(HeatFlowMatrix(1, Row), Names)
                        If I <> -1 And J <> -1 Then
                            ' Columns 2, 3 and 6 hold the heat into I from J by "L", "R" and "Rk",
                            ' columns 4, 5 and 7 the conductances.
                            Q(0) = CSng(HeatFlowMatrix(2, Row)) : Q(1) = CSng(HeatFlowMatrix(3, Row)) : Q(2) = CSng(HeatFlowMatrix(6, Row))
                            G(0) = CSng(HeatFlowMatrix(4, Row)) : G(1) = CSng(HeatFlowMatrix(5, Row)) : G(2) = CSng(HeatFlowMatrix(7, Row))
                            For Sign = 1 To -1 Step -2
                                ' Into is the region whose column receives the cell and the
                                ' totals, and From is the region whose row it is.
                                Into = If(Sign = 1, I, J)
                                From = If(Sign = 1, J, I)
                                Select Case DataView
                                    ' DataView 2 sums the heat of all three classes. Views 3, 4
                                    ' and 5 take "L", "R" and "Rk" alone through Q(DataView - 3).
                                    Case 2 : Cell = Sign * (Q(0) + Q(1) + Q(2))
                                    Case 3, 4, 5 : Cell = Sign * Q(DataView - 3)
                                    ' The conductance views are not signed, so both cells of a
                                    ' pair show the same value. DataView 6, 7 and 8 pick "L", "R"
                                    ' and "Rk", and any higher DataView also picks "Rk".
                                    Case Else : Cell = G(Math.Min(DataView - 6, 2))
                                End Select
                                ' The cell is assigned rather than added to, while the totals
                                ' below accumulate across HeatFlowMatrix rows.
                                HeatFlowData(From + 10, Into + 2) = CStr(Cell)
                                For K = 0 To 2
                                    ' A class adds to the totals only when the pair has
                                    ' conductance or heat in it.
                                    If G(K) <> 0 Or Q(K) <> 0 Then
                                        If K = 2 And IsNothing(HeatFlowData(5, Into + 2)) Then HeatFlowData(5, Into + 2) = "0" : HeatFlowData(6, Into + 2) = "0"
                                        ' Cell is reused here for the signed heat of class K
                                        ' alone, after the view value has already been written.
                                        Cell = Sign * Q(K)
                                        ' Row 1 + 2K is the class's "In" total and the next row is
                                        ' its "Out" total, and a zero flow counts as "In".
                                        ' Example: an "R" flow of -2 into a region adds -2 to row
                                        ' 4 of its column.
                                        HeatFlowData(1 + 2 * K + If(Cell < 0, 1, 0), Into + 2) = CStr(CSng(HeatFlowData(1 + 2 * K + If(Cell < 0, 1, 0), Into + 2)) + Cell)
                                    End If
                                Next
                            Next
                        End If
                    Next
                End Sub

            End Class
        End Class
    End Class
End Namespace
