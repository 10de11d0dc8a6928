' Builds per-group rows for a dataset's local submodels and fills them with time series and with
' max, min and difference parameters, all taken from the dataset's node data. The method first
' walks the group tree, up to five levels deep, and gives each group a block of level rows that
' hold node names. It then drops the rows that stay empty. Unless the source parameter is G, GL or
' GR, it sums or weight-averages node values into each row per timestep, converts units, adds a
' last-cycle mean column, and then rebuilds and evaluates the parameters. A lock flag in
' coverGlobals for each parameter type is taken at the start and released on both the normal and
' the error exit.
Option Strict Off
Option Explicit On

Imports OpenTDv63
Imports System.Globalization

Namespace TARP
    Partial Public Class tarpSession
        Inherits System.Windows.Forms.Control

        Partial Public Class tarpDataSetCollection
            Inherits CollectionBase

            Partial Public Class tarpDataSet

                ''' <summary>
                ''' Results are left in the dataset members LocalSubmodelList, LocalSubmodelLevel,
                ''' LocalSubmodelData, LocalSubmodelParameters, LocalSubmodelParameterList and
                ''' LocalSubmodelParameterData, so callers read those after it returns. GetNodeIndex
                ''' and GetDataPoint must already resolve this dataset's nodes, and NoTimesteps must
                ''' be set. Errors are shown in a message box, not thrown to the caller.
                ''' </summary>
                Public Sub CalculateLocalSubmodelsAndParameters()
                    'This method calculates new gage data for gage values that are within the physical range of the
                    'Local Submodel but the source data gages are defined as different submodels.
                    On Error GoTo ErrorHandler
                    Dim i As Integer
                    Dim j As Integer
                    Dim k As Integer
                    Dim l As Integer
                    Dim lists() As String
                    Dim ListCount As Integer
                    Dim weight() As Single
                    ' Created as a 1x1 array so it is never Nothing. Once the row count is known,
                    ' it is resized to one row per submodel row and one column per timestep.
                    Dim sum(,) As Single = New Single(0, 0) {}
                    Dim m As Integer
                    Dim n As Integer
                    Dim ModelData As Single
                    Dim CurrentNodeWeighting As Single

                    'Cannot Calc Local Submodels without nodes
                    If LocalSubmodelGroups.Count = 0 Then Exit Sub
                    'Cannot do any timestep dependent calculations without time steps
                    If NoTimesteps < 0 Then Exit Sub
                    ' T, Q, C and Env each have their own flag, so calculations for different
                    ' types do not block each other. A second request for a type that is already
                    ' running returns at once and leaves the outputs untouched. Any other source
                    ' parameter takes no lock at all.
                    If SourceParameter = "T" Then
                        If coverGlobals.LockSubmodelTempCalculations = False Then
                            coverGlobals.LockSubmodelTempCalculations = True
                        Else
                            'Locked so perform no calculation
                            Exit Sub
                        End If
                    ElseIf SourceParameter = "Q" Then
                        If coverGlobals.LockSubmodelHeatCalculations = False Then
                            coverGlobals.LockSubmodelHeatCalculations = True
                        Else
                            'Locked so perform no calculation
                            Exit Sub
                        End If
                    ElseIf SourceParameter = "C" Then
                        If coverGlobals.LockSubmodelCapCalculations = False Then
                            coverGlobals.LockSubmodelCapCalculations = True
                        Else
                            'Locked so perform no calculation
                            Exit Sub
                        End If
                    ElseIf SourceParameter = "Env" Then
                        If coverGlobals.LockSubmodelEnvHeatCalculations = False Then
                            coverGlobals.LockSubmodelEnvHeatCalculations = True
                        Else
                            'Locked so perform no calculation
                            Exit Sub
                        End If
                    End If
                    ' The log stream is optional; each entry is flushed right away, so it is
                    ' already written if the program stops later in the method.
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & SheetName & "-" & SourceParameter & ": CalculateLocalSubmodelsAndParameters")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                    Dim node As Integer
                    Dim sum2() As Single
                    Dim n2 As Integer
                    Dim n3 As Integer
                    Dim SubModelIndex1 As Integer
                    Dim SubModelIndex2 As Integer
                    Dim SubModelIndex3 As Integer
                    Dim SubModelIndex4 As Integer
                    Dim SubModelIndex5 As Integer
                    Dim WeightIndex As Integer
                    'Initialize the Local Submodel Groups
                    Dim LocalSubmodelCollection As tarpGroupCollection = New tarpGroupCollection
                    'Set Constant Submodel size (Group + N Levels)
                    Dim LocalSubmodelSize As Byte
                    ' The tree has five level slots. A group at GroupLevel L gets 6 - L rows, with
                    ' level values L - 1 through 4. For example, a level-1 group gets 5 rows with
                    ' values 0 to 4, and a level-4 group gets 2 rows with values 3 and 4.
                    LocalSubmodelSize = 5
                    Dim Sort As Boolean
                    Dim SortFirstIndex As Integer
                    Dim SortLastIndex As Integer
                    'Get total number of submodel groups possible
                    ReDim LocalSubmodelList(LocalSubmodelGroups.Count * LocalSubmodelSize)
                    ReDim LocalSubmodelLevel(LocalSubmodelGroups.Count * LocalSubmodelSize)
                    'Flag filled submodel levels
                    Dim levelincluded() As String
                    ' Holds one pipe-prefixed string of node names per row. A row that is never
                    ' written stays Nothing and is treated as empty after the loop.
                    ReDim levelincluded(LocalSubmodelGroups.Count * LocalSubmodelSize)
                    'Sort each group in the Local Submodel (assume that psort is false)
                    For j = 0 To LocalSubmodelGroups.Count - 1
                        ' NodesInGroup is read from index 1 upward, so the sorted copy is
                        ' zero-based and has one element fewer. A group whose NodesInGroup has
                        ' upper bound 0 gets a single empty-string entry instead.
                        ReDim LocalSubmodelGroups(j).SortedNodesInGroup(LocalSubmodelGroups(j).NodesInGroup.GetUpperBound(0) - 1)
                        If LocalSubmodelGroups(j).NodesInGroup.GetUpperBound(0) > 0 Then
                            'Sort by slot numbers
                            For i = 1 To LocalSubmodelGroups(j).NodesInGroup.GetUpperBound(0)
                                LocalSubmodelGroups(j).SortedNodesInGroup(i - 1) = LocalSubmodelGroups(j).NodesInGroup(i)
                            Next
                            Sort = True
                            SortFirstIndex = 0
                            SortLastIndex = LocalSubmodelGroups(j).SortedNodesInGroup.GetUpperBound(0)
                            ' Sorts the copied range in place with the LongThenString comparison.
                            ' Only SortedNodesInGroup is reordered; the row strings built below
                            ' come from the unsorted NodesInGroup.
                            Common.QuickSort(LocalSubmodelGroups(j).SortedNodesInGroup, SortFirstIndex, SortLastIndex, Sort, Common.CompareOptions.LongThenString, "CalculateLocalSubmodelsAndParameters", False)
                        Else
                            ReDim LocalSubmodelGroups(j).SortedNodesInGroup(0)
                            LocalSubmodelGroups(j).SortedNodesInGroup(0) = ""
                        End If
                        ' Only level-1 groups start a block. Deeper groups are reached only
                        ' through the nested searches by ParentGroup name, so a group whose parent
                        ' chain never reaches a level-1 group gets no rows. k is the next free row
                        ' index and starts at 0.
                        If LocalSubmodelGroups(j).GroupLevel = 1 Then
                            'Handle 1st level groups
                            SubModelIndex1 = k
                            k = k + LocalSubmodelSize
                            'Add any 1st level groups
                            If LocalSubmodelGroups.Item(j).NodesInGroup.GetUpperBound(0) <> 0 Or True Then
                                For i = 0 To LocalSubmodelSize - 1
                                    LocalSubmodelList(SubModelIndex1 + i) = LocalSubmodelGroups.Item(j).GroupName
                                    ' Row SubModelIndex1 + i takes level value i. Every row of the
                                    ' block receives the group's own nodes.
                                    LocalSubmodelLevel(SubModelIndex1 + i) = i
                                    For l = 1 To LocalSubmodelGroups.Item(j).NodesInGroup.GetUpperBound(0)
                                        levelincluded(SubModelIndex1 + i) &= "|" & LocalSubmodelGroups.Item(j).NodesInGroup(l)
                                    Next
                                Next
                            End If
                            'Look for 2nd level groups in the 1st level group
                            For m = 0 To LocalSubmodelGroups.Count - 1
                                ' A child is matched by GroupLevel 2 and by a ParentGroup equal to
                                ' this group's name. Each match reserves the next four rows after
                                ' everything placed so far, so a child's block follows its
                                ' parent's block or the whole subtree of its previous sibling.
                                If LocalSubmodelGroups.Item(m).GroupLevel = 2 And LocalSubmodelGroups.Item(m).ParentGroup = LocalSubmodelGroups.Item(j).GroupName And LocalSubmodelSize > 1 Then
                                    SubModelIndex2 = k
                                    k = k + (LocalSubmodelSize - 1)
                                    If LocalSubmodelGroups.Item(m).NodesInGroup.GetUpperBound(0) <> 0 Or True Then
                                        For i = 0 To LocalSubmodelSize - 2
                                            LocalSubmodelList(SubModelIndex2 + i) = LocalSubmodelGroups.Item(m).GroupName
                                            LocalSubmodelLevel(SubModelIndex2 + i) = i + 1
                                            For l = 1 To LocalSubmodelGroups.Item(m).NodesInGroup.GetUpperBound(0)
                                                levelincluded(SubModelIndex2 + i) &= "|" & LocalSubmodelGroups.Item(m).NodesInGroup(l)
                                                ' Only the child's first row (i = 0) also copies its
                                                ' nodes into the parent's first row. An ancestor's
                                                ' first row therefore holds its own nodes plus those
                                                ' of every descendant, while its other rows hold
                                                ' only its own nodes.
                                                If i = 0 Then
                                                    levelincluded(SubModelIndex1 + i) &= "|" & LocalSubmodelGroups.Item(m).NodesInGroup(l)
                                                End If
                                            Next
                                        Next
                                    End If
                                    'Look for 3rd level groups
                                    For n = 0 To LocalSubmodelGroups.Count - 1
                                        ' Follows the same pattern one level down. Three rows take
                                        ' level values 2 to 4, and each node of the first row is
                                        ' also added to the first rows of the parent and
                                        ' grandparent blocks.
                                        If LocalSubmodelGroups.Item(n).GroupLevel = 3 And LocalSubmodelGroups.Item(n).ParentGroup = LocalSubmodelGroups.Item(m).GroupName And LocalSubmodelSize > 2 Then
                                            SubModelIndex3 = k
                                            k = k + (LocalSubmodelSize - 2)
                                            If LocalSubmodelGroups.Item(n).NodesInGroup.GetUpperBound(0) <> 0 Or True Then
                                                For i = 0 To LocalSubmodelSize - 3
                                                    LocalSubmodelList(SubModelIndex3 + i) = LocalSubmodelGroups.Item(n).GroupName
                                                    LocalSubmodelLevel(SubModelIndex3 + i) = i + 2
                                                    For l = 1 To LocalSubmodelGroups.Item(n).NodesInGroup.GetUpperBound(0)
                                                        levelincluded(SubModelIndex3 + i) &= "|" & LocalSubmodelGroups.Item(n).NodesInGroup(l)
                                                        If i = 0 Then
                                                            levelincluded(SubModelIndex2 + i) &= "|" & LocalSubmodelGroups.Item(n).NodesInGroup(l)
                                                        End If
                                                        If i = 0 Then
                                                            levelincluded(SubModelIndex1 + i) &= "|" & LocalSubmodelGroups.Item(n).NodesInGroup(l)
                                                        End If
                                                    Next
                                                Next
                                            End If
                                            'Look for 4th level groups
                                            For n2 = 0 To LocalSubmodelGroups.Count - 1
                                                ' A level-4 group gets two rows with level values 3
                                                ' and 4. Its nodes reach the first row of all three
                                                ' ancestors.
                                                If LocalSubmodelGroups.Item(n2).GroupLevel = 4 And LocalSubmodelGroups.Item(n2).ParentGroup = LocalSubmodelGroups.Item(n).GroupName And LocalSubmodelSize > 3 Then
                                                    SubModelIndex4 = k
                                                    k = k + (LocalSubmodelSize - 3)
                                                    If LocalSubmodelGroups.Item(n2).NodesInGroup.GetUpperBound(0) <> 0 Or True Then
                                                        For i = 0 To LocalSubmodelSize - 4
                                                            LocalSubmodelList(SubModelIndex4 + i) = LocalSubmodelGroups.Item(n2).GroupName
                                                            LocalSubmodelLevel(SubModelIndex4 + i) = i + 3
                                                            For l = 1 To LocalSubmodelGroups.Item(n2).NodesInGroup.GetUpperBound(0)
                                                                levelincluded(SubModelIndex4 + i) &= "|" & LocalSubmodelGroups.Item(n2).NodesInGroup(l)
                                                                If i = 0 Then
                                                                    levelincluded(SubModelIndex3 + i) &= "|" & LocalSubmodelGroups.Item(n2).NodesInGroup(l)
                                                                End If
                                                                If i = 0 Then
                                                                    levelincluded(SubModelIndex2 + i) &= "|" & LocalSubmodelGroups.Item(n2).NodesInGroup(l)
                                                                End If
                                                                If i = 0 Then
                                                                    levelincluded(SubModelIndex1 + i) &= "|" & LocalSubmodelGroups.Item(n2).NodesInGroup(l)
                                                                End If
                                                            Next
                                                        Next
                                                    End If
                                                    'Look for 5th level groups
                                                    For n3 = 0 To LocalSubmodelGroups.Count - 1
                                                        ' A level-5 group gets a single row with level value
                                                        ' 4. Its nodes are added to the first row of each of
                                                        ' the four ancestors.
                                                        If LocalSubmodelGroups.Item(n3).GroupLevel = 5 And LocalSubmodelGroups.Item(n3).ParentGroup = LocalSubmodelGroups.Item(n2).GroupName And LocalSubmodelSize > 4 Then
                                                            SubModelIndex5 = k
                                                            k = k + (LocalSubmodelSize - 4)
                                                            If LocalSubmodelGroups.Item(n3).NodesInGroup.GetUpperBound(0) <> 0 Or True Then
                                                                For i = 0 To LocalSubmodelSize - 5
                                                                    LocalSubmodelList(SubModelIndex5 + i) = LocalSubmodelGroups.Item(n3).GroupName
                                                                    LocalSubmodelLevel(SubModelIndex5 + i) = i + 4
                                                                    For l = 1 To LocalSubmodelGroups.Item(n3).NodesInGroup.GetUpperBound(0)
                                                                        levelincluded(SubModelIndex5 + i) &= "|" & LocalSubmodelGroups.Item(n3).NodesInGroup(l)
                                                                        If i = 0 Then
                                                                            levelincluded(SubModelIndex4 + i) &= "|" & LocalSubmodelGroups.Item(n3).NodesInGroup(l)
                                                                        End If
                                                                        If i = 0 Then
                                                                            levelincluded(SubModelIndex3 + i) &= "|" & LocalSubmodelGroups.Item(n3).NodesInGroup(l)
                                                                        End If
                                                                        If i = 0 Then
                                                                            levelincluded(SubModelIndex2 + i) &= "|" & LocalSubmodelGroups.Item(n3).NodesInGroup(l)
                                                                        End If
                                                                        If i = 0 Then
                                                                            levelincluded(SubModelIndex1 + i) &= "|" & LocalSubmodelGroups.Item(n3).NodesInGroup(l)
                                                                        End If
                                                                    Next
                                                                Next
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If
                                    Next
                                End If
                            Next
                        End If
                    Next
                    ' k becomes the last used index. Example with two groups: level-1 group A has
                    ' nodes 10 and 20, and level-2 child B has node 30. A fills rows 0-4 and B
                    ' fills rows 5-8, leaving k at 9. Row 0 holds |10|20|30, rows 1-4 hold |10|20,
                    ' rows 5-8 hold |30, and k becomes 8.
                    k = k - 1
                    'Size submodel lists
                    ReDim Preserve LocalSubmodelList(k)
                    ReDim Preserve LocalSubmodelLevel(k)
                    ReDim Preserve levelincluded(k)
                    'Remove empty rows
                    For j = 0 To k
                        ' Unwritten rows become empty strings. Every appended name starts with a
                        ' pipe, so dropping the first character leaves names separated by single
                        ' pipes.
                        If IsNothing(levelincluded(j)) Then
                            levelincluded(j) = ""
                        Else
                            levelincluded(j) = levelincluded(j).Substring(1)
                        End If
                    Next
                    j = 0
                    ' Compacts the arrays in place and keeps their order. Each non-empty row moves
                    ' down to index j together with its name and level, and j ends as the number
                    ' of kept rows. For example, rows '', 'a', '', 'b' become 'a', 'b' with k = 1.
                    For i = 0 To k
                        If levelincluded(i) = "" Then
                            'Empty
                        Else
                            'Not Empty
                            If i = j Then
                            Else
                                levelincluded(j) = levelincluded(i)
                                LocalSubmodelList(j) = LocalSubmodelList(i)
                                LocalSubmodelLevel(j) = LocalSubmodelLevel(i)
                            End If
                            j = j + 1
                        End If
                    Next
                    ' k is the last kept index again. If no row had any nodes, k is -1 and the
                    ' three arrays end up with no elements.
                    k = j - 1
                    ReDim Preserve LocalSubmodelList(k)
                    ReDim Preserve LocalSubmodelLevel(k)
                    ReDim Preserve levelincluded(k)
                    ' For G, GL and GR only the row lists above are built. The data, parameters
                    ' and unit conversion below are skipped, and LocalSubmodelData keeps whatever
                    ' it held before.
                    If Not (SourceParameter = "G" Or SourceParameter = "GL" Or SourceParameter = "GR") Then
                        ReDim Preserve LocalSubmodelList(k)
                        ReDim Preserve LocalSubmodelLevel(k)
                        ' Has one column beyond the timesteps: column NoTimesteps later receives
                        ' the last-cycle mean. sum keeps only the timestep columns.
                        ReDim LocalSubmodelData(k, NoTimesteps)
                        ReDim sum(k, NoTimesteps - 1)
                        ReDim weight(k)        'This is the total weighting for each of the Partial Model Groups
                        ReDim sum2(k)     'This is the total Number of Nodes in Each of the Partial Model Groups
                        j = 0
                        'Build and commit all of the Partial Node Groups and Fill in the node Data
                        For l = 0 To k
                            ' Splits each row's names back out. Rows for the same group at
                            ' different levels can hold different node sets, because only a
                            ' group's first row includes its descendants.
                            lists = Common.ParseString(levelincluded(l), "|", ListCount, True)
                            For m = 0 To ListCount - 1
                                ' A name is tried as given and then with a leading minus. A name
                                ' found in neither form is skipped entirely and counts toward
                                ' neither weight nor sum2.
                                node = GetNodeIndex(lists(m))
                                If node = -1 Then
                                    'Handle negative additive nodes
                                    node = GetNodeIndex("-" & lists(m))
                                End If
                                If node = -1 Then Continue For
                                ' With no weighting table, every node weighs 1.0. A table whose
                                ' first entry is * also gives 1.0. Otherwise the name is looked
                                ' up, and a miss gives weight 0: that node then adds nothing to a
                                ' weighted temperature but is still counted in sum2.
                                If IsNothing(AdditionalFiles.WeightingNodes) Then
                                    'If no weighting table is defined, then assume default values
                                    CurrentNodeWeighting = 1.0
                                Else
                                    If AdditionalFiles.WeightingNodes(0) = "*" Then
                                        'If "*" is used, then assign 1.0
                                        CurrentNodeWeighting = 1.0
                                    Else
                                        'Otherwise, lookup value from table
                                        WeightIndex = Common.BinarySearch(lists(m), AdditionalFiles.WeightingNodes, CompareOptions.LongThenString, -1, 0, -1)
                                        If WeightIndex = -1 Then
                                            CurrentNodeWeighting = 0
                                        Else
                                            CurrentNodeWeighting = AdditionalFiles.WeightingValues(WeightIndex)
                                        End If
                                    End If
                                End If
                                weight(l) = weight(l) + CurrentNodeWeighting
                                sum2(l) = sum2(l) + 1.0
                                ' The index is looked up again with the same two-step lookup as
                                ' above, so it matches the node that was just weighted.
                                node = GetNodeIndex(lists(m))
                                If node = -1 Then node = GetNodeIndex("-" & lists(m))
                                If node = -1 Then
                                    Stop
                                End If
                                For n = 0 To NoTimesteps - 1
                                    ModelData = GetDataPoint(node, n)
                                    If SourceParameter = "T" Then
                                        'Must perform temp
                                        ' averages as temp * capacity factors so that the temp sum
                                        'is weighed by the number of elements the capacity factor relfects
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) + ModelData * CurrentNodeWeighting
                                        ' sum keeps the unweighted total for the fallback average
                                        ' used when a row's weights add up to zero.
                                        sum(l, n) = sum(l, n) + ModelData * 1.0F
                                    Else
                                        ' Other parameter types are plain totals over the row's
                                        ' nodes, and weights are ignored. For example, heat values
                                        ' 4 and 6 give 10.
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) + ModelData
                                    End If
                                Next
                            Next
                            'Average data
                            If SourceParameter = "T" Then
                                'Perform temp average by dividing capfactor*tmpsum by capfactor sum
                                'The if then handles in the case where the user selected the return error if sum=0 pref value
                                If weight(l) = 0 And tarpPreference.ReturnUnweightedForZeroWeightingSum <> 0 Then
                                    ' Example: nodes at 10 and 20 with weights 3 and 1 take the
                                    ' other branch, giving (30 + 20) / 4 = 12.5. If both weights
                                    ' are 0 and the preference is set, this branch gives (10 + 20)
                                    ' / 2 = 15.
                                    For n = 0 To NoTimesteps - 1
                                        LocalSubmodelData(l, n) = sum(l, n) / sum2(l)
                                    Next
                                Else
                                    For n = 0 To NoTimesteps - 1
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) / weight(l)
                                    Next
                                End If
                            End If
                            ' Conversion is applied to the finished average because temperature
                            ' uses a factor plus an offset. With factor 1, offset 5 and a weight
                            ' total of 4, converting the weighted sum 50 before dividing gives 55
                            ' / 4 = 13.75, not 12.5 + 5 = 17.5. Heat and capacity take a factor
                            ' only, so order does not matter for them. The mean column is not
                            ' converted here.
                            For n = 0 To NoTimesteps - 1
                                If ConvertParam1From <> ConvertParam1To Or ConvertParam2From <> ConvertParam2To Then
                                    If SourceParameter = "T" Then
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                                    ElseIf SourceParameter = "Q" Then
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                                    ElseIf SourceParameter = "Q""" Then
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                                    ElseIf SourceParameter = "G" Then
                                        If NodeTypeList(l) = "L" Then
                                            LocalSubmodelData(l, n) = LocalSubmodelData(l, n) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)
                                        Else
                                            LocalSubmodelData(l, n) = LocalSubmodelData(l, n) * ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                                        End If
                                    ElseIf SourceParameter = "C" Then
                                        LocalSubmodelData(l, n) = LocalSubmodelData(l, n) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)
                                    End If
                                End If
                            Next
                        Next
                        ' Runs after conversion, so the mean column is built from converted values
                        ' and needs no conversion of its own.
                        For j = 0 To LocalSubmodelData.GetUpperBound(0)
                            'Update the max mean and min values
                            Dim Count As Integer
                            Dim Sum3 As Double
                            ' Count and Sum3 are reset explicitly: a Dim without an initializer
                            ' inside a loop body keeps its value from the previous pass.
                            Count = 0
                            Sum3 = 0
                            ' Both cycle bounds must be set. The mean covers the inclusive range,
                            ' so start 2 and end 4 averages timesteps 2, 3 and 4 and divides by 3.
                            If Not LastCycleStart = -1 And Not LastCycleEnd = -1 Then
                                'Last cycle is defined
                                For i = LastCycleStart To LastCycleEnd
                                    ' The cycle bounds are checked against the timestep columns,
                                    ' which leave out the mean column. On overrun a message is
                                    ' shown and the outer loop is also left, so the remaining rows
                                    ' keep no cycle mean.
                                    If i < LocalSubmodelData.GetUpperBound(1) Then
                                        Sum3 = Sum3 + LocalSubmodelData(j, i)
                                        Count = Count + 1
                                    Else
                                        MsgBox("ERROR: Number of timesteps is inconsistent.  Software assumes same number of timesteps for Temp, Heat, and Cap Outputs.")
                                        Exit For
                                    End If
                                Next
                                ' After a full pass, i equals LastCycleEnd + 1. If i is still
                                ' within the range, the inner loop was cut short by the overrun
                                ' message.
                                If i <= LastCycleEnd Then
                                    Exit For
                                End If
                            End If
                            LocalSubmodelData(j, LocalSubmodelData.GetUpperBound(1)) = Sum3 / Count
                        Next

                        'Calculate associated local submodel Parameters
                        LocalSubmodelParameters = Nothing
                        If IsNothing(LocalSubmodelParameters) Then
                            LocalSubmodelParameters = New tarpParameterCollection
                            LocalSubmodelParameters.MakeMaxMinParameters(LocalSubmodelGroups, False)
                        End If
                        ' Parameter data has timestep columns only and no mean column. The names
                        ' are copied out in the same order as the parameters.
                        ReDim LocalSubmodelParameterData(LocalSubmodelParameters.Count - 1, NoTimesteps - 1)
                        ReDim LocalSubmodelParameterList(LocalSubmodelParameters.Count - 1)
                        'Bug fix: Ensure that all weightings are
                        'used when using max / min for parameter calculations
                        'One bug was that only the first weighting was used

                        'First Initialize the list of node and group names
                        For l = 0 To LocalSubmodelParameters.Count - 1
                            LocalSubmodelParameterList(l) = LocalSubmodelParameters(l).ParameterName
                            For j = 0 To NoTimesteps - 1
                                ' Max parameters start at negative infinity and min parameters at
                                ' positive infinity, so the first node value always replaces the
                                ' start value. Difference parameters start at zero.
                                Select Case LocalSubmodelParameters(l).ParameterType
                                    Case ParameterTypes.MaxNodes, ParameterTypes.MaxGroup
                                        LocalSubmodelParameterData(l, j) = Single.NegativeInfinity
                                    Case ParameterTypes.MinNodes, ParameterTypes.MinGroup
                                        LocalSubmodelParameterData(l, j) = Single.PositiveInfinity
                                    Case Else
                                        LocalSubmodelParameterData(l, j) = 0.0
                                End Select
                            Next
                        Next
                        For m = 0 To LocalSubmodelParameters.Count - 1
                            'Locate Local Submodel and extract data
                            Dim dstp As tarpSession.tarpParameterCollection.tarpParameter
                            dstp = LocalSubmodelParameters(m)
                            Select Case dstp.ParameterType
                                ' The node at position 1 sets each timestep's value, and each
                                ' later node is subtracted from it. For example, 50, 20 and 5 give
                                ' 25. Unknown names are skipped without the minus-prefixed retry
                                ' used for rows.
                                Case ParameterTypes.Difference
                                    For j = 1 To dstp.NodesInParameter.GetUpperBound(0)
                                        node = GetNodeIndex(dstp.NodesInParameter(j))
                                        If node = -1 Then Continue For
                                        For n = 0 To NoTimesteps - 1
                                            ModelData = GetDataPoint(node, n)
                                            If j = 1 Then
                                                LocalSubmodelParameterData(m, n) = ModelData
                                            Else
                                                LocalSubmodelParameterData(m, n) = LocalSubmodelParameterData(m, n) - ModelData
                                            End If
                                        Next
                                    Next
                                ' Each group name is matched against row names without regard to
                                ' case, and the loop stops at the first hit. After compaction,
                                ' that first hit is the group's own first row, which carries its
                                ' descendants' nodes too. If that row were empty, all of the
                                ' group's rows would be empty and removed.
                                Case ParameterTypes.MinGroup, ParameterTypes.MaxGroup
                                    For j = 1 To dstp.NodesInParameter.GetUpperBound(0)
                                        For i = 0 To k 'Local Submodel List
                                            If dstp.NodesInParameter(j).ToUpper = LocalSubmodelList(i).ToUpper Then Exit For
                                        Next
                                        ' If no row matches, i ends at k + 1, and this parameter's
                                        ' remaining names are not processed.
                                        If i = k + 1 Then Exit For
                                        lists = Common.ParseString(levelincluded(i), "|", ListCount, True)
                                        For n = 0 To ListCount - 1
                                            node = GetNodeIndex(lists(n))
                                            If node = -1 Then Continue For
                                            ' n2 is reused here as the timestep index, since the
                                            ' tree search above is finished. Each value is
                                            ' compared against the running min or max for that
                                            ' timestep.
                                            For n2 = 0 To NoTimesteps - 1
                                                ModelData = GetDataPoint(node, n2)
                                                If LocalSubmodelParameters(m).ParameterType = ParameterTypes.MinGroup Then
                                                    If LocalSubmodelParameterData(m, n2) > ModelData Then LocalSubmodelParameterData(m, n2) = ModelData
                                                ElseIf LocalSubmodelParameters(m).ParameterType = ParameterTypes.MaxGroup Then
                                                    If LocalSubmodelParameterData(m, n2) < ModelData Then LocalSubmodelParameterData(m, n2) = ModelData
                                                End If
                                            Next
                                        Next
                                    Next
                                Case ParameterTypes.MinNodes, ParameterTypes.MaxNodes
                                    For j = 1 To dstp.NodesInParameter.GetUpperBound(0)
                                        ' Node parameters use the named nodes directly, with no
                                        ' group expansion. Names that do not resolve are skipped.
                                        node = GetNodeIndex(dstp.NodesInParameter(j))
                                        If node = -1 Then Continue For
                                        For n = 0 To NoTimesteps - 1
                                            ModelData = GetDataPoint(node, n)
                                            If LocalSubmodelParameters(m).ParameterType = ParameterTypes.MinNodes Then
                                                If LocalSubmodelParameterData(m, n) > ModelData Then LocalSubmodelParameterData(m, n) = ModelData
                                            ElseIf LocalSubmodelParameters(m).ParameterType = ParameterTypes.MaxNodes Then
                                                If LocalSubmodelParameterData(m, n) < ModelData Then LocalSubmodelParameterData(m, n) = ModelData
                                            End If
                                        Next
                                    Next
                            End Select
                            dstp = Nothing
                        Next

                        'NOTE: Don't need to prescan since will never run into problem with
                        'local submodel temps and averaging where two different nodes in a group are
                        'different based on different capacity values

                        'Update Units for Local Submodels
                        If ConvertParam1From <> ConvertParam1To Or ConvertParam2From <> ConvertParam2To Then
                            'Need to be careful dealing with temperatures in the event that different unit types must be considered at the same time
                            For l = 0 To LocalSubmodelParameterData.GetUpperBound(0)
                                For j = 0 To LocalSubmodelParameterData.GetUpperBound(1)
                                    If SourceParameter = "T" Then
                                        ' A difference of two temperatures loses the offset, so it
                                        ' takes only the factor. With factor 2 and offset 5,
                                        ' values 30 and 20 convert to 65 and 45, and their
                                        ' difference of 20 equals the raw difference 10 times 2.
                                        If LocalSubmodelParameters(l).ParameterType = ParameterTypes.Difference Then
                                            LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                                        Else
                                            LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                                        End If
                                    ElseIf SourceParameter = "Q" Then
                                        ' Heat and capacity values, whether max, min or
                                        ' difference, are scaled by the factor only. The Q" case
                                        ' divides by a second factor chosen by ConvertParam2From
                                        ' and ConvertParam2To.
                                        LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                                    ElseIf SourceParameter = "Q""" Then
                                        LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                                    ElseIf SourceParameter = "G" Then
                                        If NodeTypeList(l) = "L" Then
                                            LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)
                                        Else
                                            LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                                        End If
                                    ElseIf SourceParameter = "C" Then
                                        LocalSubmodelParameterData(l, j) = LocalSubmodelParameterData(l, j) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)
                                    End If
                                Next
                            Next
                        End If
                    End If

                    ' Clears the flag taken at the start so the next request for this type runs.
                    ' For G, GL and GR no flag was taken, so none is cleared.
                    If SourceParameter = "T" Then
                        coverGlobals.LockSubmodelTempCalculations = False
                    ElseIf SourceParameter = "Q" Then
                        coverGlobals.LockSubmodelHeatCalculations = False
                    ElseIf SourceParameter = "C" Then
                        coverGlobals.LockSubmodelCapCalculations = False
                    ElseIf SourceParameter = "Env" Then
                        coverGlobals.LockSubmodelEnvHeatCalculations = False
                    End If

                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & SheetName & ": Completed CalculateLocalSubmodelsAndParameters")
                        coverGlobals.CoverLogStream.Flush()
                    End If

                    Exit Sub
ErrorHandler:
                    MsgBox("Error in CalculateLocalSubmodelsAndParameters Method: " & Err.Description)
                    ' Mirrors the normal release, so an error does not leave this parameter type
                    ' permanently locked.
                    If SourceParameter = "T" Then
                        coverGlobals.LockSubmodelTempCalculations = False
                    ElseIf SourceParameter = "Q" Then
                        coverGlobals.LockSubmodelHeatCalculations = False
                    ElseIf SourceParameter = "C" Then
                        coverGlobals.LockSubmodelCapCalculations = False
                    ElseIf SourceParameter = "Env" Then
                        coverGlobals.LockSubmodelEnvHeatCalculations = False
                    End If
                    ' Marks the failure in the log so the entry taken at the start is not left
                    ' without an outcome.
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & SheetName & ": Error In CalculateLocalSubmodelsAndParameters")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                End Sub

            End Class

        End Class

    End Class

End Namespace
