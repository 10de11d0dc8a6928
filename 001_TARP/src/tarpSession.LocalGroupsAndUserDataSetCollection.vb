#Region "Option Statements"
Option Strict Off
Option Explicit On
#End Region

#Region "Imports Statements"
Imports System.IO
Imports System.Collections
Imports System.Collections.CollectionBase
Imports Microsoft.Office.Interop
Imports System.Convert
Imports System.Math
Imports OpenTDv63
#End Region

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpDataSetCollection
        Inherits CollectionBase
        Partial Public Class tarpDataSet
            Partial Public Class GroupAndParamCalculationWithArguments

#Region "Public Fields"

#End Region

#Region "CalculateLocalGroupsandParameters"
                ''' <summary>
                ''' This builds the nested group slots and their node lists, then fills
                ''' LocalGroupData per slot and timestep. The values are weighted, averaged or
                ''' summed depending on SourceParameter and then unit-converted.
                ''' </summary>
                Public Sub CalculateLocalGroupsandParameters()
                    Dim i, j, group, subgroup1, subgroup2, subgroup3, subgroup4, subgroup5 As Integer
                    Dim tempdblarr(0, 0) As Single
                    Dim i1, j1, b, count, countgroup1, countgroup2, countgroup3, countgroup4, countgroup5 As Integer
                    Dim k As Integer
                    Dim NodesInEquivalent As Integer
                    Dim NodesInField() As String
                    Dim GroupArray As tarpGroupCollection
                    Dim NodeIndex As Integer
                    Dim vectorname() As String
                    Dim sr As StreamReaderPlus

                    Dim groupnumwithin As Byte

                    On Error GoTo errhandler:
                    Dim FSO As New Common.FSO2
                    ' Local groups of the data set take precedence over the session groups.
                    If Not IsNothing(DataSet.LocalGroups) Then
                        GroupArray = DataSet.LocalGroups.Clone
                    Else
                        If Not IsNothing(tarpGroups) Then
                            GroupArray = tarpSession.tarpGroups.Clone
                        End If
                    End If
                    Dim strarr() As String
                    Dim dblarr() As String
                    Dim NodeCount As Integer
                    ' An upper bound above 0 means the weights were given directly. A
                    ' NodeWeighting with a single element therefore still takes the sink-file
                    ' path.
                    If DataSet.NodeWeighting.GetUpperBound(0) > 0 Then
                        'That is, the user specifies the values
                        NodeCount = DataSet.NodeWeighting.GetUpperBound(0)
                        ReDim strarr(NodeCount)
                        ReDim dblarr(NodeCount)
                        '# CHANGE Aug 7,2002 : in HeatStoragePlot all nodes must be equivalent sinks,
                        'it is not just the special nodes which are weighted, so NodeWeighting has to be of length all the nodes
                        '
                        '# STEPS
                        '1) Find number of Steady State sink items (SteadyStateLoadsheetItems) = NodeWeighting.GetUpperBound
                        '2) Loop through the constant nodes, then the varying nodes
                        '3) set strarr from the node list and dblarr = NodeWeighting(i)
                        '4) keep track of the number of SteadyStateLoadSheetItems (CountOfSteadyStateLoadSheetItems)
                        '5) redimension the array strarr(CountOfSteadyStateLoadSheetItems),
                        '   dblarr(CountOfSteadyStateLoadSheetItems)
                        '
                        Dim CountOfSteadyStateLoadSheetItems As Integer = 0
                        If Not (IsNothing(DataSet.ConstantNodeList)) Then
                            For k = 0 To DataSet.ConstantNodeList.GetUpperBound(0)
                                strarr(CountOfSteadyStateLoadSheetItems) = DataSet.ConstantNodeList(k)
                                ' NodeWeighting is consumed in one running order: constant nodes
                                ' first, then varying nodes. Weight n belongs to the n-th node of
                                ' that combined list.
                                dblarr(CountOfSteadyStateLoadSheetItems) = DataSet.NodeWeighting(CountOfSteadyStateLoadSheetItems)
                                CountOfSteadyStateLoadSheetItems += 1
                            Next
                        End If
                        ' On this path VaryingNodeList must be set, since it is read without a
                        ' Nothing check.
                        For k = 0 To DataSet.VaryingNodeList.GetUpperBound(0)
                            strarr(CountOfSteadyStateLoadSheetItems) = DataSet.VaryingNodeList(k)
                            dblarr(CountOfSteadyStateLoadSheetItems) = DataSet.NodeWeighting(CountOfSteadyStateLoadSheetItems)
                            CountOfSteadyStateLoadSheetItems += 1
                        Next
                        ' The counter ends one past the last filled slot. For example, 3 constant
                        ' and 4 varying nodes give 7, which becomes an upper bound of 6.
                        CountOfSteadyStateLoadSheetItems -= 1
                        ReDim Preserve strarr(CountOfSteadyStateLoadSheetItems)
                        ReDim Preserve dblarr(CountOfSteadyStateLoadSheetItems)
                    Else
                        ' Only the folder and base name of WeightingFile are kept, and the
                        ' extension becomes .snk. For example, folder\model.dat becomes
                        ' folder\model.snk. The field itself is overwritten.
                        WeightingFile = FSO.GetParentFolderName(WeightingFile) & "\" & FSO.GetBaseName(WeightingFile) & ".snk"
                        NodeCount = 0
                        sr = New StreamReaderPlus(WeightingFile)
                        Dim t As String
                        t = sr.ReadLine
                        Dim FoundEquivalents As Boolean = False
                        Dim StartedEquivalentBlock As Boolean = False
                        Dim strFields() As String
                        Dim dumlen As Integer
                        While Not IsNothing(t)
                            ' This header clears both flags, so a following block starts reading
                            ' its node list and weights afresh.
                            If t = "M     IF(NSOL.LE.1) THEN    $ Steady State Equivalent Sinks" Then
                                'This resets the loop back to continue reading the file...
                                'This is so that:
                                'after reading the NSOL statement we break out of loop
                                'after the declare constant block we then redefine the node list and node weighting arrays
                                'after SNK files are read in we come and reloop into the if block which reads in the nodeweighting array
                                StartedEquivalentBlock = False
                                FoundEquivalents = False
                            End If
                            ' The specific "C Eq Sink" markers must be tested before the general
                            ' "C*" comment test, because they also start with C. With no wildcard
                            ' in the pattern, this Like behaves as an exact match.
                            If t Like "C Eq Sink Nodes" Then
                                FoundEquivalents = True
                            ElseIf t Like "C Eq Sink Conductor Sums from Radk File:*" Then
                                StartedEquivalentBlock = True
                                FoundEquivalents = False
                                ReDim strarr(NodeCount)
                                ReDim dblarr(NodeCount)
                                NodeCount = 0
                            ElseIf t Like "C Eq Sink Arrays from Radk File:*" Then
                                StartedEquivalentBlock = False
                                FoundEquivalents = False
                            ElseIf t Like "C*" Then
                                'other comment lines are skipped
                            Else
                                If FoundEquivalents Then
                                    ' Lines after "C Eq Sink Nodes" are only counted. The count
                                    ' sizes strarr and dblarr when the "Conductor Sums" marker
                                    ' arrives, and then restarts at zero for filling.
                                    NodeCount += 1
                                ElseIf StartedEquivalentBlock Then
                                    ' After the "Conductor Sums" marker, each data line supplies a
                                    ' node name from field 2 and a weight from field 3. This
                                    ' continues until the "Arrays" marker or the NSOL header turns
                                    ' the block off.
                                    strFields = Common.ParseString(t, ",", dumlen, True)
                                    strarr(NodeCount) = strFields(2)
                                    If Not strFields(3).IndexOf("$") = -1 Then
                                        ' Any trailing "$" comment is cut off. Then the rest is
                                        ' trimmed, so "0.25$ note" becomes "0.25".
                                        dblarr(NodeCount) = strFields(3).Substring(0, strFields(3).IndexOf("$")).Trim
                                    Else
                                        dblarr(NodeCount) = strFields(3)
                                    End If
                                    NodeCount += 1
                                End If
                            End If
                            t = sr.ReadLine
                        End While
                        sr.Close()
                        sr = Nothing
                    End If

                    'remove blank (*) nodes
                    If IsNothing(strarr(strarr.GetUpperBound(0))) Then
                        ReDim Preserve dblarr(strarr.GetUpperBound(0) - 1)
                        ReDim Preserve strarr(strarr.GetUpperBound(0) - 1)
                    End If

                    'sort the node weighting along with the node names
                    Common.QuickSort(strarr, 0, strarr.GetUpperBound(0), True, Common.CompareOptions.ArrayAndString, dblarr, Nothing, Nothing, Nothing, -1, False, "GroupAndParameterCalculationWithArguments.CalculateLocalGroupsAndParameters", False)

                    'find starting location for group
                    Dim LocalGroupArray As New tarpSession.tarpGroupCollection
                    ' Each level-1 group reserves 5 slots and each deeper level reserves one slot
                    ' fewer: 4, 3, 2, and 1 at level 5. This also caps the nesting at five levels.
                    ' Levels deeper than 5 are never placed.
                    groupnumwithin = 5
                    '   GroupLevels -here is the number of items in a group... including the subgroups
                    '   You initialize the LocalGroupList to the number of groups * number of levels per group... say 10 groups * 5 sub levels.  
                    '   Higher Level Assignment is  to put the Main and Level one subgroups together, then add on the 
                    '   Level 2 subgroups, then Level 3 subgroups, then Level 4 subgroups, and add them to the end of the 
                    '   list.  This is because the main group, level 1 group and subgroups may be surrounded by the level 2 subgroups
                    'Note that groupnumwithin is the size of storage along with vectornames for a multiple group

                    'In the main routines dimension the vectorname array (and temporary arrays) by the number of groups * group storage( current 5)

                    ReDim DataSet.LocalGroupList(GroupArray.Count * groupnumwithin)
                    ReDim DataSet.LocalGroupLevel(GroupArray.Count * groupnumwithin)
                    ReDim vectorname(GroupArray.Count * groupnumwithin)
                    count = 0

                    For group = 0 To GroupArray.Count - 1
                        ' Index 0 of NodesInGroup is not a node. Nodes start at index 1, so the
                        ' sorted copy is one shorter.
                        ReDim GroupArray(group).SortedNodesInGroup(GroupArray(group).NodesInGroup.GetUpperBound(0) - 1)
                        If GroupArray(group).NodesInGroup.GetUpperBound(0) > 0 Then
                            For i1 = 1 To GroupArray(group).NodesInGroup.GetUpperBound(0)
                                GroupArray(group).SortedNodesInGroup(i1 - 1) = GroupArray(group).NodesInGroup(i1)
                            Next
                            Common.QuickSort(GroupArray(group).SortedNodesInGroup, 0, GroupArray(group).SortedNodesInGroup.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "GroupAndParamCalculation.CalculateLocalGroupsAndParameters-SortedNodesInGroup", False)
                        Else
                            ' A group with no nodes still gets a one-entry sorted list holding "".
                            ReDim GroupArray(group).SortedNodesInGroup(0)
                            GroupArray(group).SortedNodesInGroup(0) = ""
                        End If
                        ' Only level-1 groups start a tree. A deeper group is reached only when
                        ' its ParentGroup matches the name of a group one level up. A group whose
                        ' parent is never found gets no slots.
                        If GroupArray(group).GroupLevel = 1 Then
                            'this is the first group 
                            countgroup1 = count
                            count = count + groupnumwithin
                            If GroupArray(group).NodesInGroup.GetUpperBound(0) <> 0 Or 1 Then
                                For i1 = 0 To groupnumwithin - 1
                                    ' Slot i1 of a level-1 group gets level i1 (0..4), and every
                                    ' slot collects the group's own nodes. Only slot 0 also
                                    ' collects the nodes of all descendants, as done in the nested
                                    ' loops below.
                                    DataSet.LocalGroupList(countgroup1 + i1) = GroupArray(group).GroupName
                                    DataSet.LocalGroupLevel(countgroup1 + i1) = i1
                                    ' place group names with countgroup1 from j1 = 1 to nodesingroup value
                                    For j1 = 1 To GroupArray(group).NodesInGroup.GetUpperBound(0)
                                        vectorname(countgroup1 + i1) = vectorname(countgroup1 + i1) & "|" & GroupArray(group).NodesInGroup(j1)
                                    Next
                                Next
                                ' find any level 2 groups with this as the parent
                            End If
                            For subgroup1 = 0 To GroupArray.Count - 1
                                If GroupArray(subgroup1).GroupLevel = 2 And GroupArray(subgroup1).ParentGroup = GroupArray(group).GroupName And (groupnumwithin > 1) Then
                                    ' Have the main group list terminate at the first subgroup level
                                    countgroup2 = count
                                    count = count + (groupnumwithin - 1)
                                    If GroupArray(subgroup1).NodesInGroup.GetUpperBound(0) <> 0 Or 1 Then
                                        For i1 = 0 To groupnumwithin - 2
                                            DataSet.LocalGroupList(countgroup2 + i1) = GroupArray(subgroup1).GroupName
                                            ' Level-2 slots carry levels 1..4, level-3 slots 2..4,
                                            ' and so on. The first slot of a group at depth d
                                            ' therefore has level d-1 and holds that group's whole
                                            ' subtree.
                                            DataSet.LocalGroupLevel(countgroup2 + i1) = i1 + 1
                                            ' place group names with countgroup2 from j1 = 1 to nodesingroup value
                                            For j1 = 1 To GroupArray(subgroup1).NodesInGroup.GetUpperBound(0)
                                                vectorname(countgroup2 + i1) = vectorname(countgroup2 + i1) & "|" & GroupArray(subgroup1).NodesInGroup(j1)
                                                'main group title
                                                If i1 = 0 Then vectorname(countgroup1 + i1) = vectorname(countgroup1 + i1) & "|" & GroupArray(subgroup1).NodesInGroup(j1)
                                            Next
                                        Next
                                    End If
                                    'recurse into the group one level deeper
                                    For subgroup2 = 0 To GroupArray.Count - 1
                                        If GroupArray(subgroup2).GroupLevel = 3 And GroupArray(subgroup2).ParentGroup = GroupArray(subgroup1).GroupName And (groupnumwithin > 2) Then
                                            'lwr limit based on one count in and i1+1
                                            countgroup3 = count
                                            'groupnumwithin is the number of columns available for the vectorname...  decrement by 1 for the previous vector column name
                                            count = count + (groupnumwithin - 2)

                                            If GroupArray(subgroup2).NodesInGroup.GetUpperBound(0) <> 0 Or 1 Then
                                                For i1 = 0 To groupnumwithin - 3
                                                    DataSet.LocalGroupList(countgroup3 + i1) = GroupArray(subgroup2).GroupName
                                                    DataSet.LocalGroupLevel(countgroup3 + i1) = (i1 + 2)
                                                    ' place group names with countgroup3 from j1 = 1 to nodesingroup value
                                                    For j1 = 1 To GroupArray(subgroup2).NodesInGroup.GetUpperBound(0)
                                                        vectorname(countgroup3 + i1) = vectorname(countgroup3 + i1) & "|" & GroupArray(subgroup2).NodesInGroup(j1)
                                                        If i1 = 0 Then vectorname(countgroup2 + i1) = vectorname(countgroup2 + i1) & "|" & GroupArray(subgroup2).NodesInGroup(j1)
                                                        If i1 = 0 Then vectorname(countgroup1 + i1) = vectorname(countgroup1 + i1) & "|" & GroupArray(subgroup2).NodesInGroup(j1)
                                                    Next
                                                Next
                                            End If
                                            For subgroup3 = 0 To GroupArray.Count - 1
                                                If GroupArray(subgroup3).GroupLevel = 4 And GroupArray(subgroup3).ParentGroup = GroupArray(subgroup2).GroupName And (groupnumwithin > 3) Then
                                                    ' lwr limit based on one count in and i1+1
                                                    countgroup4 = count
                                                    count = count + (groupnumwithin - 3)
                                                    If GroupArray(subgroup3).NodesInGroup.GetUpperBound(0) <> 0 Or 1 Then
                                                        For i1 = 0 To groupnumwithin - 4
                                                            ' assign the top group's group name and level
                                                            ' level 1 = 1, level 2 = 2 etc
                                                            DataSet.LocalGroupList(countgroup4 + i1) = GroupArray(subgroup3).GroupName
                                                            DataSet.LocalGroupLevel(countgroup4 + i1) = (i1 + 3)
                                                            ' place group names with countgroup4 from j1 = 1 to nodesingroup value
                                                            For j1 = 1 To GroupArray(subgroup3).NodesInGroup.GetUpperBound(0)
                                                                vectorname(countgroup4 + i1) = vectorname(countgroup4 + i1) & "|" & GroupArray(subgroup3).NodesInGroup(j1)
                                                                'main group title
                                                                If i1 = 0 Then vectorname(countgroup3 + i1) = vectorname(countgroup3 + i1) & "|" & GroupArray(subgroup3).NodesInGroup(j1)
                                                                If i1 = 0 Then vectorname(countgroup2 + i1) = vectorname(countgroup2 + i1) & "|" & GroupArray(subgroup3).NodesInGroup(j1)
                                                                If i1 = 0 Then vectorname(countgroup1 + i1) = vectorname(countgroup1 + i1) & "|" & GroupArray(subgroup3).NodesInGroup(j1)
                                                            Next
                                                        Next
                                                    End If
                                                    For subgroup4 = 0 To GroupArray.Count - 1
                                                        If GroupArray(subgroup4).GroupLevel = 5 And GroupArray(subgroup4).ParentGroup = GroupArray(subgroup3).GroupName And (groupnumwithin > 4) Then
                                                            ' assign a group name if there are members
                                                            ' lwr limit based on one count in and i1+1
                                                            countgroup5 = count
                                                            count = count + (groupnumwithin - 4)
                                                            If GroupArray(subgroup4).NodesInGroup.GetUpperBound(0) <> 0 Or 1 Then
                                                                For i1 = 0 To groupnumwithin - 5
                                                                    ' assign the top group's group name and level
                                                                    ' level 1 = 1, level 2 = 2 etc
                                                                    DataSet.LocalGroupList(countgroup5 + i1) = GroupArray(subgroup4).GroupName
                                                                    DataSet.LocalGroupLevel(countgroup5 + i1) = (i1 + 4)
                                                                    ' place group names with countgroup5 from j1 = 1 to nodesingroup value
                                                                    For j1 = 1 To GroupArray(subgroup4).NodesInGroup.GetUpperBound(0)
                                                                        vectorname(countgroup5 + i1) = vectorname(countgroup5 + i1) & "|" & GroupArray(subgroup4).NodesInGroup(j1)

                                                                        'main group title
                                                                        If i1 = 0 Then vectorname(countgroup4 + i1) = vectorname(countgroup4 + i1) & "|" & GroupArray(subgroup4).NodesInGroup(j1)
                                                                        If i1 = 0 Then vectorname(countgroup3 + i1) = vectorname(countgroup3 + i1) & "|" & GroupArray(subgroup4).NodesInGroup(j1)
                                                                        If i1 = 0 Then vectorname(countgroup2 + i1) = vectorname(countgroup2 + i1) & "|" & GroupArray(subgroup4).NodesInGroup(j1)
                                                                        If i1 = 0 Then vectorname(countgroup1 + i1) = vectorname(countgroup1 + i1) & "|" & GroupArray(subgroup4).NodesInGroup(j1)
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
                    'Now the arraysize of the name array can be trimmed
                    count -= 1
                    ReDim Preserve DataSet.LocalGroupList(count)
                    ReDim Preserve DataSet.LocalGroupLevel(count)
                    ReDim Preserve vectorname(count)
                    For i1 = 0 To count
                        If IsNothing(vectorname(i1)) Then
                            vectorname(i1) = ""
                        Else
                            ' Every appended node carries a leading "|", so the first character is
                            ' dropped. Slots that never received a node become "" instead.
                            vectorname(i1) = vectorname(i1).Substring(1)
                        End If
                    Next

                    'now compress the array to get rid of the blank entries
                    b = 0
                    ' The compaction works in place and keeps the original order. LocalGroupList,
                    ' LocalGroupLevel and vectorname stay aligned by index, and empty slots are
                    ' removed.
                    For i1 = 0 To count
                        If vectorname(i1) = "" Then
                            ' nothing to do
                        Else
                            If i1 <> b Then
                                DataSet.LocalGroupList(b) = DataSet.LocalGroupList(i1)
                                DataSet.LocalGroupLevel(b) = DataSet.LocalGroupLevel(i1)
                                vectorname(b) = vectorname(i1)
                            End If
                            b += 1
                        End If
                    Next

                    count = b - 1
                    ReDim Preserve DataSet.LocalGroupList(count)
                    ReDim Preserve DataSet.LocalGroupLevel(count)
                    ReDim Preserve vectorname(count)

                    'end filling namearray
                    'end of redimension of initial arrays

                    With DataSet
                        ' For G, GL and GR nothing below runs, and LocalGroupData is left as it
                        ' was.
                        If Not (.SourceParameter = "G" Or .SourceParameter = "GL" Or .SourceParameter = "GR") Then
                            'redimension the vector for the number of timesteps, number of nodes works better
                            ReDim .LocalGroupData(count, .NoTimesteps - 1)
                            ReDim tempdblarr(count, .NoTimesteps - 1)
                            ' NodeGWT holds the weight sum per slot and GWcount the number of
                            ' matched nodes. Both feed the divisions below.
                            Dim NodeGWT(count), GWcount(count) As Single
                            Dim Fields() As String
                            Dim dumlen As Integer
                            b = 0
                            For j1 = 0 To count
                                Fields = Common.ParseString(vectorname(j1), "|", dumlen, True)
                                NodesInEquivalent = dumlen
                                For i1 = 0 To NodesInEquivalent - 1
                                    'for each element, get the data over the timesteps
                                    i = DataSet.GetNodeIndex(Fields(i1))
                                    'bypass nonexistent nodes
                                    If i = -1 Then
                                        'Check if nonequivalent sink "-" case
                                        i = DataSet.GetNodeIndex("-" + Fields(i1))
                                    End If
                                    If i <> -1 Then
                                        'find the node in the weighting list
                                        Dim dumstr As String
                                        ' The weight is looked up the same way: first the plain
                                        ' name, then the "-" name.
                                        NodeIndex = Common.BinarySearch(Fields(i1), strarr, Common.CompareOptions.ArrayAndString, -1, 0, -1)
                                        If NodeIndex = -1 Then
                                            dumstr = "-" & Fields(i1)
                                            NodeIndex = Common.BinarySearch(dumstr, strarr, Common.CompareOptions.ArrayAndString, -1, 0, -1)
                                        End If
                                        Dim NodeWeight As Single = 0
                                        If NodeIndex <> -1 Then NodeWeight = CType(dblarr(NodeIndex), Single)
                                        NodeGWT(j1) += NodeWeight
                                        GWcount(j1) += 1.0

                                        Dim DataSetNodeIndex As Integer = i
                                        If DataSetNodeIndex = -1 Then Stop

                                        For k = 0 To .NoTimesteps - 1
                                            Dim dblval As Single = .GetDataPoint(DataSetNodeIndex, k)
                                            If .SourceParameter = "T" Or .SourceParameter = "Sink" Then
                                                '# LOCALGROUPDATA = LGDATA + (TFJ+ABS(TOFFSET))^4 * WEIGHTING
                                                If UseT4Calculation Then

                                                    DataSet.LocalGroupData(j1, k) = CType(DataSet.LocalGroupData(j1, k) + (dblval + Abs(Toffset)) ^ CType(4, Single) * NodeWeight, Single)
                                                Else
                                                    'LocalGroupData = avg (TF*Weighting)/weighting... temperature
                                                    DataSet.LocalGroupData(j1, k) = CType(DataSet.LocalGroupData(j1, k) + dblval * NodeWeight, Single)
                                                End If
                                                ' temporary storage for the average temperature
                                                If UseT4Calculation Then
                                                    tempdblarr(j1, k) = CType(tempdblarr(j1, k) + (dblval + Abs(Toffset)) ^ CType(4, Single), Single)
                                                Else
                                                    tempdblarr(j1, k) = CType(tempdblarr(j1, k) + dblval * 1.0, Single)
                                                End If
                                            Else
                                                'LocalGroupData = sum of the values
                                                DataSet.LocalGroupData(j1, k) = CType(DataSet.LocalGroupData(j1, k) + dblval, Single)
                                                tempdblarr(j1, k) = CType(tempdblarr(j1, k) + dblval * 1.0, Single)
                                            End If
                                        Next
                                    End If ' end bypass

                                Next
                                If .SourceParameter = "T" Or .SourceParameter = "Sink" Then
                                    ' With the preference at zero, a zero weight sum falls to the
                                    ' branch below. There, Single division by zero yields NaN or
                                    ' Infinity rather than raising an error.
                                    If NodeGWT(j1) = 0 And tarpPreference.ReturnUnweightedForZeroWeightingSum <> 0 Then
                                        'no weighting... but still variable values... take the average unweighted value
                                        For k = 0 To .NoTimesteps - 1
                                            If UseT4Calculation Then

                                                DataSet.LocalGroupData(j1, k) = CType(((tempdblarr(j1, k) / GWcount(j1)) ^ CType(0.25, Single)) - (Abs(Toffset)), Single)
                                            Else
                                                ' This is the plain mean over matched nodes. If no
                                                ' node matched, GWcount is 0 and the result is NaN.
                                                DataSet.LocalGroupData(j1, k) = CType(tempdblarr(j1, k) / GWcount(j1), Single)
                                            End If
                                        Next
                                    Else
                                        For k = 0 To .NoTimesteps - 1
                                            If UseT4Calculation Then
                                                ' This is a fourth-power weighted mean: sum of
                                                ' w*(T+|Toffset|)^4, divided by the weight sum,
                                                ' taken to the 0.25 power, minus |Toffset|. For
                                                ' example, T=10 and T=30 with weight 1 each and
                                                ' Toffset 0 give ((10^4+30^4)/2)^0.25 = 410000^0.25,
                                                ' about 25.3. The linear mean would be 20.
                                                DataSet.LocalGroupData(j1, k) = CType(((DataSet.LocalGroupData(j1, k) / NodeGWT(j1)) ^ CType(0.25, Single)) - CType(Abs(Toffset), Single), Single)
                                            Else
                                                DataSet.LocalGroupData(j1, k) = CType(DataSet.LocalGroupData(j1, k) / NodeGWT(j1), Single)
                                            End If

                                        Next
                                    End If
                                End If
                                'Convert the Parameter of the Local Group Data here
                                For k = 0 To .NoTimesteps - 1
                                    ' Conversion runs only when a unit pair differs. Index 0 of
                                    ' ConversionArray is a multiplier, and temperature also adds
                                    ' the offset at index 1: v*a + b.
                                    If .ConvertParam1From <> .ConvertParam1To Or .ConvertParam2From <> .ConvertParam2To Then
                                        If .SourceParameter = "T" Then
                                            .LocalGroupData(j1, k) = CType(.LocalGroupData(j1, k) * CType(.ConversionArray(1, .ConvertParam1From, .ConvertParam1To, 0), Single) + CType(.ConversionArray(1, .ConvertParam1From, .ConvertParam1To, 1), Single), Single)
                                        ElseIf .SourceParameter = "Q" Then
                                            .LocalGroupData(j1, k) = CType(.LocalGroupData(j1, k) * CType(.ConversionArray(2, .ConvertParam1From, .ConvertParam1To, 0), Single), Single)
                                        ElseIf .SourceParameter = "Q""" Then
                                            ' Q" is scaled by the multiplier at index 2 for the
                                            ' first unit pair and divided by the one at index 3
                                            ' for the second pair.
                                            .LocalGroupData(j1, k) = CType(.LocalGroupData(j1, k) * CType(.ConversionArray(2, .ConvertParam1From, .ConvertParam1To, 0), Single) / CType(.ConversionArray(3, .ConvertParam2From, .ConvertParam2To, 0), Single), Single)
                                        ElseIf .SourceParameter = "G" Then
                                            If .NodeTypeList(j1) = "L" Then
                                                .LocalGroupData(j1, k) = CType(.LocalGroupData(j1, k) * CType(.ConversionArray(4, .ConvertParam1From, .ConvertParam1To, 0), Single), Single)
                                            Else
                                                .LocalGroupData(j1, k) = CType(.LocalGroupData(j1, k) * CType(.ConversionArray(3, .ConvertParam1From, .ConvertParam1To, 0), Single), Single)
                                            End If
                                        ElseIf .SourceParameter = "C" Then
                                            .LocalGroupData(j1, k) = CType(.LocalGroupData(j1, k) * CType(.ConversionArray(5, .ConvertParam1From, .ConvertParam1To, 0), Single), Single)
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    End With
                ' Exit Sub keeps normal completion out of the handler.
                Exit Sub

errhandler:
                    ' Any error ends the routine after this message. Arrays already redimensioned
                    ' keep their partial contents.
                    If Not IsNothing(sr) Then sr.Close()
                    MsgBox("Error in CalculateGroupsandParameters Wrapper Function: " & Err.Description)
                    
                End Sub

#End Region

            End Class

#Region "CalculateLocalGroupsAndParameters"
            ''' <summary>
            ''' Builds the group slots of LocalGroups (the session groups when LocalGroups is
            ''' Nothing) as CalculateLocalSubmodelsAndParameters builds the submodel ones: a
            ''' level-1 group takes five slots at levels 0 to 4, a level-2 child four at levels 1
            ''' to 4, and so on; the first slot of a group holds its nodes and those of every
            ''' group below it, the others only its own, and slots without nodes are dropped.
            ''' LocalGroupData gets one row per slot, a column per timestep and a last column
            ''' with the mean over LastCycleStart..LastCycleEnd: temperatures and sinks are
            ''' weighted by AdditionalFiles.WeightingValues, other parameters summed. For G, GL
            ''' and GR, and for a data set that holds no timesteps (one COVeR made for a block its
            ''' file lacks), only the lists are built. LocalParameterData gets one row per
            ''' parameter of LocalParameters: Difference subtracts the later nodes from the first,
            ''' Min/Max Nodes and Min/Max Group take the extreme over nodes or over a group's first
            ''' slot.
            ''' </summary>
            Public Sub CalculateLocalGroupsAndParameters(ByVal FormOutput As Boolean, ByVal Status As StatusBar, ByVal Progress As ProgressBar)
                Dim Groups As tarpGroupCollection, Params As tarpParameterCollection
                Dim Slots As New List(Of String), Levels As New List(Of Byte), Members As New List(Of String)
                Dim i As Integer, l As Integer, m As Integer, n As Integer, node As Integer, NodeCount As Integer
                Dim Nodes() As String, Weight As Single, SumWeight As Single, SumCount As Single, Sum() As Single
                Dim Value As Single, Count As Integer, Mean As Double, WeightIndex As Integer

                On Error GoTo ErrorHandler
                If FormOutput Then Status.Panels(0).Text = SheetName & ":Calculating Groups and Parameters"
                Groups = IIf(IsNothing(LocalGroups), tarpGroups, LocalGroups)
                Params = IIf(IsNothing(LocalParameters), New tarpParameterCollection, LocalParameters)
                If IsNothing(Groups) Then Groups = New tarpGroupCollection

                For i = 0 To Groups.Count - 1
                    ' Each group also gets the sorted copy of its nodes (slot 0 left out) that the
                    ' sheet writers read; a group without nodes gets one empty entry.
                    With Groups(i)
                        ReDim .SortedNodesInGroup(Math.Max(.NodesInGroup.GetUpperBound(0) - 1, 0))
                        .SortedNodesInGroup(0) = ""
                        Array.Copy(.NodesInGroup, 1, .SortedNodesInGroup, 0, .NodesInGroup.GetUpperBound(0))
                        QuickSort(.SortedNodesInGroup, 0, .SortedNodesInGroup.GetUpperBound(0), True, CompareOptions.LongThenString, "CalculateLocalGroupsAndParameters", False)
                    End With
                    If Groups(i).GroupLevel = 1 Then AddGroupSlots(Groups, i, Slots, Levels, Members)
                Next i
                For i = Slots.Count - 1 To 0 Step -1
                    If Members(i) = "" Then
                        Slots.RemoveAt(i) : Levels.RemoveAt(i) : Members.RemoveAt(i)
                    Else
                        Members(i) = Members(i).Substring(1)
                    End If
                Next i
                LocalGroupList = Slots.ToArray
                LocalGroupLevel = Levels.ToArray

                If Not (SourceParameter = "G" Or SourceParameter = "GL" Or SourceParameter = "GR") And NoTimesteps > 0 Then
                    ReDim LocalGroupData(Slots.Count - 1, NoTimesteps)
                    For l = 0 To Slots.Count - 1
                        Nodes = Common.ParseString(Members(l), "|", NodeCount, True)
                        SumWeight = 0 : SumCount = 0
                        ReDim Sum(NoTimesteps - 1)
                        For m = 0 To NodeCount - 1
                            ' A name not found is tried again with a leading "-".
                            node = GetNodeIndex(Nodes(m))
                            If node = -1 Then node = GetNodeIndex("-" & Nodes(m))
                            If node = -1 Then Continue For
                            ' No weighting table, or "*" in its first entry, weights every node 1;
                            ' a node missing from the table weighs 0.
                            Weight = 1.0
                            If Not IsNothing(AdditionalFiles) AndAlso Not IsNothing(AdditionalFiles.WeightingNodes) AndAlso AdditionalFiles.WeightingNodes(0) <> "*" Then
                                WeightIndex = Common.BinarySearch(Nodes(m), AdditionalFiles.WeightingNodes, CompareOptions.LongThenString, -1, 0, -1)
                                Weight = IIf(WeightIndex = -1, 0, AdditionalFiles.WeightingValues(Math.Max(WeightIndex, 0)))
                            End If
                            SumWeight += Weight
                            SumCount += 1
                            For n = 0 To NoTimesteps - 1
                                Value = GetDataPoint(node, n)
                                If SourceParameter = "T" Or SourceParameter = "Sink" Then
                                    LocalGroupData(l, n) += Value * Weight
                                    Sum(n) += Value
                                Else
                                    LocalGroupData(l, n) += Value
                                End If
                            Next n
                        Next m
                        For n = 0 To NoTimesteps - 1
                            If SourceParameter = "T" Or SourceParameter = "Sink" Then
                                If SumWeight = 0 And tarpPreference.ReturnUnweightedForZeroWeightingSum <> 0 Then
                                    LocalGroupData(l, n) = Sum(n) / SumCount
                                Else
                                    LocalGroupData(l, n) = LocalGroupData(l, n) / SumWeight
                                End If
                            End If
                            LocalGroupData(l, n) = ConvertValue(LocalGroupData(l, n))
                        Next n
                        ' The last column holds the mean over the last cycle; without a cycle
                        ' it is 0/0.
                        Count = 0 : Mean = 0
                        If LastCycleStart <> -1 And LastCycleEnd <> -1 Then
                            For n = LastCycleStart To Math.Min(LastCycleEnd, NoTimesteps - 1)
                                Mean += LocalGroupData(l, n)
                                Count += 1
                            Next n
                        End If
                        LocalGroupData(l, NoTimesteps) = Mean / Count
                    Next l
                End If

                ReDim LocalParameterList(Params.Count - 1), LocalParameterData(Params.Count - 1, NoTimesteps)
                For m = 0 To Params.Count - 1
                    LocalParameterList(m) = Params(m).ParameterName
                    For n = 0 To NoTimesteps - 1
                        Select Case Params(m).ParameterType
                            Case ParameterTypes.MaxNodes, ParameterTypes.MaxGroup
                                LocalParameterData(m, n) = Single.NegativeInfinity
                            Case ParameterTypes.MinNodes, ParameterTypes.MinGroup
                                LocalParameterData(m, n) = Single.PositiveInfinity
                        End Select
                    Next n
                    For i = 1 To Params(m).NodesInParameter.GetUpperBound(0)
                        If Params(m).ParameterType = ParameterTypes.MinGroup Or Params(m).ParameterType = ParameterTypes.MaxGroup Then
                            ' A group is looked up by name; its first slot holds all its nodes.
                            For l = 0 To LocalGroupList.GetUpperBound(0)
                                If LocalGroupList(l).ToUpper = Params(m).NodesInParameter(i).ToUpper Then Exit For
                            Next l
                            If l > LocalGroupList.GetUpperBound(0) Then Continue For
                            Nodes = Common.ParseString(Members(l), "|", NodeCount, True)
                        Else
                            Nodes = New String() {Params(m).NodesInParameter(i)}
                            NodeCount = 1
                        End If
                        For l = 0 To NodeCount - 1
                            node = GetNodeIndex(Nodes(l))
                            If node = -1 Then Continue For
                            For n = 0 To NoTimesteps - 1
                                Value = GetDataPoint(node, n)
                                Select Case Params(m).ParameterType
                                    Case ParameterTypes.Difference
                                        LocalParameterData(m, n) = IIf(i = 1, Value, LocalParameterData(m, n) - Value)
                                    Case ParameterTypes.MaxNodes, ParameterTypes.MaxGroup
                                        If Value > LocalParameterData(m, n) Then LocalParameterData(m, n) = Value
                                    Case ParameterTypes.MinNodes, ParameterTypes.MinGroup
                                        If Value < LocalParameterData(m, n) Then LocalParameterData(m, n) = Value
                                End Select
                            Next n
                        Next l
                    Next i
                    For n = 0 To NoTimesteps - 1
                        LocalParameterData(m, n) = ConvertValue(LocalParameterData(m, n), Params(m).ParameterType = ParameterTypes.Difference)
                    Next n
                Next m
                Exit Sub

ErrorHandler:
                MsgBox("Error in CalculateLocalGroupsAndParameters Method: " & Err.Description)
            End Sub

            ''' <summary>
            ''' The same calculation without a calling form, as the COVeR threads start it.
            ''' </summary>
            Public Sub CalculateLocalGroupsAndParameters()
                CalculateLocalGroupsAndParameters(False, Nothing, Nothing)
            End Sub

            ''' <summary>
            ''' Adds the slots of one group and, below them, those of its child groups in
            ''' collection order. Returns the group's nodes with those of all groups below it that
            ''' it does not already hold, each preceded by "|", which is also what its first slot
            ''' holds.
            ''' </summary>
            Private Function AddGroupSlots(ByVal Groups As tarpGroupCollection, ByVal GroupIndex As Integer, ByVal Slots As List(Of String), ByVal Levels As List(Of Byte), ByVal Members As List(Of String)) As String
                Dim First As Integer = Slots.Count, i As Integer, Own As String = "", Level As Integer = Groups(GroupIndex).GroupLevel, NodeName As String
                For i = 1 To Groups(GroupIndex).NodesInGroup.GetUpperBound(0)
                    Own &= "|" & Groups(GroupIndex).NodesInGroup(i)
                Next i
                For i = Level - 1 To 4
                    Slots.Add(Groups(GroupIndex).GroupName) : Levels.Add(i) : Members.Add(Own)
                Next i
                For i = 0 To Groups.Count - 1
                    If Level < 5 AndAlso Groups(i).GroupLevel = Level + 1 AndAlso Groups(i).ParentGroup = Groups(GroupIndex).GroupName Then
                        For Each NodeName In AddGroupSlots(Groups, i, Slots, Levels, Members).Split("|"c)
                            If NodeName <> "" AndAlso Not (Members(First) & "|").Contains("|" & NodeName & "|") Then Members(First) &= "|" & NodeName
                        Next
                    End If
                Next i
                Return Members(First)
            End Function

            ''' <summary>
            ''' Converts a value of SourceParameter to the target units when a unit pair differs,
            ''' as the group and parameter rows of the submodel calculation are converted. A
            ''' temperature difference takes the scale but not the offset.
            ''' </summary>
            Private Function ConvertValue(ByVal Value As Single, Optional ByVal IsDifference As Boolean = False) As Single
                If ConvertParam1From = ConvertParam1To And ConvertParam2From = ConvertParam2To Then Return Value
                Select Case SourceParameter
                    Case "T", "Sink"
                        If IsDifference Then Return Value * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                        Return Value * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                    Case "Q"
                        Return Value * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                    Case "Q"""
                        Return Value * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                    Case "C"
                        Return Value * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)
                End Select
                Return Value
            End Function
#End Region

#Region "Enumerations"
            ''' <summary>
            ''' Numbering starts at 1, so 0 is not a member.
            ''' </summary>
            Public Enum ValidData
                NodesOnly = 1
                TimestepsOnly
                NodesAndTimestepsOnly
                AllData
            End Enum
#End Region

        End Class
    End Class
#Region "Custom Collections"
    Partial Public Class tarpUserDataSetCollection
        Inherits CollectionBase

#Region "Constructor"
        Sub New()
        End Sub
#End Region

#Region "Add/Remove/Populate"
        ''' <summary>
        ''' A sheet name is rejected when it is already used by a data set, plot, table, graphical
        ''' table, RadkCompare or user data set. On a match only a message is shown and nothing is
        ''' added.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)
            Dim iCount As Integer
            For iCount = 0 To tarpDataSets.Count - 1
                If tarpDataSets(iCount).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
                    GoTo AlreadyIn
                End If
            Next
            For iCount = 0 To tarpPlots.Count - 1
                If tarpPlots(iCount).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Plot")
                    GoTo AlreadyIn
                End If
            Next
            For iCount = 0 To tarpTables.Count - 1
                If tarpTables(iCount).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Table")
                    GoTo AlreadyIn
                End If
            Next
            For iCount = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(iCount).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a GraphicalTable")
                    GoTo AlreadyIn
                End If
            Next
            For iCount = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(iCount).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a RadkCompare")
                    GoTo AlreadyIn
                End If
            Next
            For iCount = 0 To Count - 1
                If Item(iCount).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a UserDataSet")
                    GoTo AlreadyIn
                End If
            Next
            Dim DataSet As New tarpUserDataSet
            DataSet.SheetName = SheetName
            Me.List.Add(DataSet)
            ' The tree entry is added only when TreeViewControl exists, so the tree can hold fewer
            ' entries than the list.
            If Not IsNothing(TreeViewControl) Then
                GetNodeFromName("UserDataSets").Nodes.Add(SheetName)
            End If
AlreadyIn:
        End Sub
        Public Sub Remove(ByVal SheetName As String)
            Dim Index As Integer
            ' With no match the For counter ends at Count, which the next test reads as "not
            ' found". This includes an empty collection.
            For Index = 0 To Count - 1
                If Item(Index).SheetName = SheetName Then
                    Exit For
                End If
            Next
            If Index = Count Then
                MsgBox(SheetName & " is not defined as a DataSet")
            ElseIf Index > Count - 1 Or Index < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                ' When TreeViewControl is set, the tree node is removed before the
                ' list entry.
                If Not IsNothing(TreeViewControl) Then
                    TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
                End If
                Me.List.RemoveAt(Index)
            End If
        End Sub
#End Region

#Region "Properties"
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpUserDataSet
            Get
                ' An index outside 0..Count-1 returns Nothing instead of raising, so callers must
                ' check the result.
                If index < 0 Or index > Count - 1 Then
                    Return Nothing
                Else
                    Return CType(List.Item(index), tarpUserDataSet)
                End If
            End Get
        End Property
#End Region

    End Class
#End Region

End Class
End Namespace
