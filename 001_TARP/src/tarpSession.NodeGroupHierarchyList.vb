' Builds three parallel arrays over every node of every group in tarpGroups: the node name, its
' group's index, and a five-slot "|"-joined ancestry path. The arrays are filled group by group,
' trimmed to the node count and sorted by node name through Common.QuickSort. They are then
' scanned for names that occur in more than one group. An optional status bar and progress bar
' report each stage.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports System.Drawing
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class tarpSession
	Inherits System.Windows.Forms.Control
#Region "Local Variable Declarations"

    ''' <summary>
    ''' The method's parameters of the same names shadow these public fields, so the method uses its
    ''' arguments, not these fields.
    ''' </summary>
    Public FormOutput As Boolean
    Public Progress As System.Windows.Forms.ProgressBar
    Public Status As System.Windows.Forms.StatusBar

#End Region


    ''' <summary>
    ''' Entry i of each of these arrays describes the same node.
    ''' </summary>
    Dim HierarchyNodeList() As String
    Dim HierarchyNodeGroupIndex() As Integer
    Dim HierarchyNodeHierarchy() As String

    ''' <summary>
    ''' When FormOutput is True, both Status (with at least three panels) and Progress must be
    ''' supplied, because neither is checked for Nothing.
    ''' </summary>
    Public Sub MakeNodeGroupHierarchyList(Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing, Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing)
        ReDim HierarchyNodeList(50000)
        ReDim HierarchyNodeGroupIndex(50000)
        ReDim HierarchyNodeHierarchy(50000)
        Dim GroupIndex, NodeIndex As Integer
        Dim NodeCount As Integer = 0
        Dim ProgressStep As Integer = 1
        Dim ProgressPercent As Integer = 0

        If FormOutput Then
            Status.Panels(0).Text = "Making Group Hierarchy List"
        End If

        For GroupIndex = 0 To tarpGroups.Count - 1
            If FormOutput Then
                ' The bar advances one step at most per group, and only after the computed percent
                ' passes the current one by more than a step. For example, with 201 groups, group
                ' 4 gives Int(400/200)=2, which is greater than 1, so the bar shows 1%.
                If GroupIndex > 0 AndAlso Int(100 * GroupIndex / (tarpGroups.Count - 1)) > ProgressPercent + ProgressStep Then
                    ProgressPercent = ProgressPercent + ProgressStep
                    Status.Panels(2).Text = ProgressPercent.ToString() & "%"
                    Progress.Visible = True
                    Progress.Value = ProgressPercent
                    Progress.Refresh()
                End If
            End If

            ' When this group's nodes would run past the current end, all three arrays grow
            ' together by 50000 slots.
            If HierarchyNodeList.GetUpperBound(0) < NodeCount + tarpGroups(GroupIndex).SortedNodesInGroup.GetUpperBound(0) + 1 Then
                ReDim Preserve HierarchyNodeList(HierarchyNodeList.GetUpperBound(0) + 50000)
                ReDim Preserve HierarchyNodeGroupIndex(HierarchyNodeList.GetUpperBound(0))
                ReDim Preserve HierarchyNodeHierarchy(HierarchyNodeList.GetUpperBound(0))
            End If

            ' A group whose node array holds a single blank entry adds nothing.
            If tarpGroups(GroupIndex).SortedNodesInGroup.GetUpperBound(0) > 0 OrElse tarpGroups(GroupIndex).SortedNodesInGroup(0).Trim() <> "" Then
                For NodeIndex = 0 To tarpGroups(GroupIndex).SortedNodesInGroup.GetUpperBound(0)
                    HierarchyNodeList(NodeCount) = tarpGroups(GroupIndex).SortedNodesInGroup(NodeIndex)
                    HierarchyNodeGroupIndex(NodeCount) = GroupIndex
                    ' The path lists the ancestors' ParentGroup values, outermost first, then
                    ' repeats the group's own name to fill five slots. For example, a level 2
                    ' group gives ParentGroup|Name|Name|Name|Name.
                    Select Case tarpGroups(GroupIndex).GroupLevel
                        Case 1
                            HierarchyNodeHierarchy(NodeCount) = tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName
                        Case 2
                            HierarchyNodeHierarchy(NodeCount) = tarpGroups(GroupIndex).ParentGroup & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName
                        Case 3
                            HierarchyNodeHierarchy(NodeCount) = tarpGroups(tarpGroups(GroupIndex).ParentGroup).ParentGroup & "|" & tarpGroups(GroupIndex).ParentGroup & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName
                        Case 4
                            HierarchyNodeHierarchy(NodeCount) = tarpGroups(tarpGroups(tarpGroups(GroupIndex).ParentGroup).ParentGroup).ParentGroup & "|" & tarpGroups(tarpGroups(GroupIndex).ParentGroup).ParentGroup & "|" & tarpGroups(GroupIndex).ParentGroup & "|" & tarpGroups(GroupIndex).GroupName & "|" & tarpGroups(GroupIndex).GroupName
                        Case 5
                            HierarchyNodeHierarchy(NodeCount) = tarpGroups(tarpGroups(tarpGroups(tarpGroups(GroupIndex).ParentGroup).ParentGroup).ParentGroup).ParentGroup & "|" & tarpGroups(tarpGroups(tarpGroups(GroupIndex).ParentGroup).ParentGroup).ParentGroup & "|" & tarpGroups(tarpGroups(GroupIndex).ParentGroup).ParentGroup & "|" & tarpGroups(GroupIndex).ParentGroup & "|" & tarpGroups(GroupIndex).GroupName
                    End Select
                    NodeCount = NodeCount + 1
                Next
            End If
        Next

        ' NodeCount now becomes the last used index. With no nodes it is -1, which leaves the
        ' arrays empty and skips the scan below.
        NodeCount = NodeCount - 1
        ReDim Preserve HierarchyNodeList(NodeCount)
        ReDim Preserve HierarchyNodeGroupIndex(NodeCount)
        ReDim Preserve HierarchyNodeHierarchy(NodeCount)

        If FormOutput Then
            Status.Panels(0).Text = "Sorting Group Hierarchy List"
            Status.Panels(2).Text = ""
            Progress.Value = 0
        End If

        ' The group index and path arrays are passed with the node list so their entries can
        ' follow the sort.
        Common.QuickSort(HierarchyNodeList, 0, NodeCount, True, Common.CompareOptions.LongThenString, HierarchyNodeGroupIndex, HierarchyNodeHierarchy, Nothing, Nothing, -1, False, "CreateGroupsOnDataSet", False)

        ' Sorting puts equal names side by side, so comparing each entry with the one before finds
        ' the repeats. A node in three groups gives two messages.
        For GroupIndex = 1 To NodeCount
            If HierarchyNodeList(GroupIndex) = HierarchyNodeList(GroupIndex - 1) Then
                MsgBox("Node " & HierarchyNodeList(GroupIndex) & " found in multiple groups:" & vbCrLf & HierarchyNodeHierarchy(GroupIndex - 1) & vbCrLf & HierarchyNodeHierarchy(GroupIndex) & vbCrLf & "First values will be used", MsgBoxStyle.OkOnly)
            End If
        Next
    End Sub

End Class
End Namespace
