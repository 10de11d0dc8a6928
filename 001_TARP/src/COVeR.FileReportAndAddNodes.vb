' Builds a statistics message listing the folder, file name and last-modified date of each tracked
' file, followed by counts of timesteps, nodes, conductors and linear versus other TMM conductors.
' A button handler expands the selected tree entry. Under "Nodes" it attaches note text taken from
' the sorted node list. For a group it walks the group's colon-separated full name down from the
' tree's second root and appends the group's member nodes. A combo-box handler clears the
' remembered last-selection fields and calls the tree's after-select handler, so the current
' selection is processed again.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports OpenTDv63
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Common.FSO2
Imports VariableTypeConverters
Imports System.IO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Six files each get the same three-line block of Path, File and Date, and the blocks are
    ''' concatenated in a fixed order into one message.
    ''' </summary>
    Public Sub Report()
        Dim Msg As String
        Dim i As Integer
        Dim fso As New Common.FSO2
        ' DateLastModified is read only when the file exists, so a missing file still shows its
        ' folder and name, with an empty Date line.
        If fso.FileExists(CoverData.OutputFile) Then
            Msg = "Output File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.OutputFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.OutputFile) & VB.vbCrLf & "  Date: " & CStr(fso.GetFile(CoverData.OutputFile).DateLastModified)
        Else
            Msg = "Output File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.OutputFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.OutputFile) & VB.vbCrLf & "  Date: "
        End If
        If fso.FileExists(CoverData.InputFile) Then
            Msg = Msg & VB.vbCrLf & "Input File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.InputFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.InputFile) & VB.vbCrLf & "  Date: " & CStr(fso.GetFile(CoverData.InputFile).DateLastModified)
        Else
            Msg = Msg & VB.vbCrLf & "Input File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.InputFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.InputFile) & VB.vbCrLf & "  Date: "
        End If
        If fso.FileExists(CoverData.EnvHeatFile) Then
            Msg = Msg & VB.vbCrLf & "Env File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.EnvHeatFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.EnvHeatFile) & VB.vbCrLf & "  Date: " & CStr(fso.GetFile(CoverData.EnvHeatFile).DateLastModified)
        Else
            Msg = Msg & VB.vbCrLf & "Env File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.EnvHeatFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.EnvHeatFile) & VB.vbCrLf & "  Date: "
        End If
        If fso.FileExists(CoverData.RadkFile) Then
            Msg = Msg & VB.vbCrLf & "Radk File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.RadkFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.RadkFile) & VB.vbCrLf & "  Date: " & CStr(fso.GetFile(CoverData.RadkFile).DateLastModified)
        Else
            Msg = Msg & VB.vbCrLf & "Radk File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.RadkFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.RadkFile) & VB.vbCrLf & "  Date: "
        End If
        If fso.FileExists(CoverFilename) Then
            Msg = Msg & VB.vbCrLf & "COVeR File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverFilename) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverFilename) & VB.vbCrLf & "  Date: " & CStr(fso.GetFile(CoverFilename).DateLastModified)
        Else
            Msg = Msg & VB.vbCrLf & "COVeR File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverFilename) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverFilename) & VB.vbCrLf & "  Date: "
        End If
        If fso.FileExists(CoverData.GroupFile) Then
            Msg = Msg & VB.vbCrLf & "Group File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.GroupFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.GroupFile) & VB.vbCrLf & "  Date: " & CStr(fso.GetFile(CoverData.GroupFile).DateLastModified)
        Else
            Msg = Msg & VB.vbCrLf & "Group File:" & VB.vbCrLf & "  Path: " & fso.GetParentFolderName(CoverData.GroupFile) & VB.vbCrLf & "  File: " & fso.GetFileName(CoverData.GroupFile) & VB.vbCrLf & "  Date: "
        End If

        ' These counts come from CoverData.BHF, while the add-nodes handler below reads
        ' CoverData.Temps and CoverData.Groups.
        Msg = Msg & VB.vbCrLf & VB.vbCrLf & "No Timesteps: " & CoverData.BHF.Temps.NoTimesteps.ToString
        Msg = Msg & VB.vbCrLf & "No Nodes: " & CoverData.BHF.Temps.NoNodes.ToString
        Msg = Msg & VB.vbCrLf & "No Conds: " & CoverData.BHF.Conds.NoNodes.ToString
        Msg = Msg & VB.vbCrLf & "No TMM Nodes: " & CoverData.BHF.TMMNetwork.tmmNodes.Count.ToString
        Msg = Msg & VB.vbCrLf & "No TMM Conds: " & CoverData.BHF.TMMNetwork.tmmConductors.Count.ToString

        ' Any conductor whose CondType is not exactly "L" is counted as radiative. For example,
        ' the types L, R, L give LinC 2 and RadC 1.
        Dim LinC, RadC As Long
        For i = 0 To CoverData.BHF.TMMNetwork.tmmConductors.Count - 1
            If CoverData.BHF.TMMNetwork.tmmConductors(i).CondType = "L" Then
                LinC += 1
            Else
                RadC += 1
            End If
        Next
        Msg = Msg & VB.vbCrLf & "No TMM Lin Conds: " & LinC.ToString
        Msg = Msg & VB.vbCrLf & "No TMM Rad Conds: " & RadC.ToString
        VB.MsgBox(Msg, , "COVeR File Statistics")
    End Sub

    Private Sub AddNodesToTree_Click(sender As Object, e As EventArgs) Handles AddNodesToTree.Click
        Dim i, j As Integer
        Dim Nd, Note As String
        Dim IsGroup As Boolean = False
        ' Only a selected entry that has a parent can be expanded, so root entries such as "Nodes"
        ' or "Groups" themselves do nothing.
        If IsNothing(TempTree.SelectedNode) Then Exit Sub
        If IsNothing(TempTree.SelectedNode.Parent) Then Exit Sub
        If TempTree.SelectedNode.Parent.Text = "Nodes" Then
            With CoverData.Temps
                For i = 0 To .NoNodes - 1
                    ' Entries are expected in the form name.note, with an optional leading "-".
                    ' For example, "-12.Top plate" gives Note "Top plate" and Nd "12".
                    Nd = .NodeListSorted(i)
                    If Not IsNothing(Nd) Then
                        Note = Nd.Substring(Nd.IndexOf(".") + 1)
                        Nd = Nd.Substring(0, Nd.IndexOf("."))
                        If Nd.Substring(0, 1) = "-" Then Nd = Nd.Substring(1)
                        If Nd = TempTree.SelectedNode.Text Then
                            ' Every list entry whose name matches the selected text adds its note
                            ' as a child of the tree node found by that name, so duplicate names
                            ' add several notes.
                            Dim tr As TreeNode = Common.GetNodeFromName(Nd, TempTree, Nothing, False)
                            tr.Nodes.Add(Note)
                        End If
                    End If
                Next
                ' The tree is rebuilt after the notes are added.
                TempTree.MakeFullNodeTree(Nothing, 0)
            End With
        ElseIf TempTree.SelectedNode.Parent.Text = "Groups" Then
            ' The chain checks the parent, grandparent and so on, up to five levels up. A "Groups"
            ' ancestor sets IsGroup. A "SuperGroups" ancestor matches an empty branch, so nothing
            ' is added. Running out of ancestors at the parent through fourth-ancestor checks
            ' exits.
            IsGroup = True
        ElseIf TempTree.SelectedNode.Parent.Text = "SuperGroups" Then
        ElseIf IsNothing(TempTree.SelectedNode.Parent.Parent) Then
            Exit Sub
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent) _
         And TempTree.SelectedNode.Parent.Parent.Text = "Groups" Then
            IsGroup = True
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent) _
         And TempTree.SelectedNode.Parent.Parent.Text = "SuperGroups" Then
        ElseIf IsNothing(TempTree.SelectedNode.Parent.Parent.Parent) Then
            Exit Sub
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent.Parent) _
         And TempTree.SelectedNode.Parent.Parent.Parent.Text = "Groups" Then
            IsGroup = True
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent.Parent) _
         And TempTree.SelectedNode.Parent.Parent.Parent.Text = "SuperGroups" Then
        ElseIf IsNothing(TempTree.SelectedNode.Parent.Parent.Parent.Parent) Then
            Exit Sub
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent.Parent.Parent) _
         And TempTree.SelectedNode.Parent.Parent.Parent.Parent.Text = "Groups" Then
            IsGroup = True
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent.Parent.Parent) _
         And TempTree.SelectedNode.Parent.Parent.Parent.Parent.Text = "SuperGroups" Then
        ElseIf Not IsNothing(TempTree.SelectedNode.Parent.Parent.Parent.Parent.Parent) _
         AndAlso TempTree.SelectedNode.Parent.Parent.Parent.Parent.Parent.Text = "Groups" Then
            IsGroup = True
        End If
        ' The second root node of the tree is the starting point for walking the group path.
        Dim n As TreeNode = TempTree.Nodes(1)
        If IsGroup Then
            With CoverData.Groups(TempTree.SelectedNode.Text)
                ' FullGroupName splits into names from the outermost group to the innermost. At
                ' each level the walk descends into the first child whose text equals that name.
                Dim path() As String = .FullGroupName.Split(":"c)
                For i = 0 To path.Count - 1
                    Dim p As TreeNode = n
                    For j = 0 To n.Nodes.Count - 1
                        If n.Nodes(j).Text = path(i) Then
                            n = n.Nodes(j)
                            Exit For
                        End If
                    Next
                    ' The inner loop leaves j equal to the child count only when no child matched.
                    ' If the walk is not already at a node named like the selected group, it stops
                    ' there with a message.
                    If j = p.Nodes.Count And n.Text <> TempTree.SelectedNode.Text Then
                        VB.MsgBox("Group node found in Tree...this should not happen")
                        Exit For
                    End If
                Next
                ' Nodes are appended only when the walk ended on a node carrying the selected
                ' group's text.
                If n.Text = TempTree.SelectedNode.Text Then
                    ' Do we have .NodesInGroup?
                    If .NodesInGroup.Count = 1 AndAlso IsNothing(.NodesInGroup(0)) Then
                        VB.MsgBox("Group  has no nodes assigned directly.  Please expand the Child Groups instead...")
                    Else
                        ' When the group node already has children, the members go under a new
                        ' "Nodes..." child, so they stay separate from child groups.
                        If n.Nodes.Count <> 0 Then n = n.Nodes.Add("Nodes...")
                        ' Indexing starts at 1, so entry 0 of NodesInGroup is never added to the
                        ' tree.
                        For i = 1 To .NodesInGroup.Count - 1
                            n.Nodes.Add(.NodesInGroup(i))
                        Next
                    End If
                End If
            End With
        End If
    End Sub

    Public Delegate Sub PictureBox1_Refresh()

    Private Sub SigmaComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SigmaComboBox.SelectedIndexChanged
        If IsNothing(TempTree) OrElse IsNothing(TempTree.SelectedNode) Then Exit Sub
        ' The event arguments wrap the currently selected node, so the after-select handler can be
        ' called directly with the existing selection.
        Dim ev As New TreeViewEventArgs(TempTree.SelectedNode)
        ' All the remembered selection fields are blanked and the group level is reset to 0 before
        ' the call, so no earlier selection state carries into the re-run of TempTree_AfterSelect.
        LastTempTreeNodeSelection = ""
        LastTempTreeSubmodelSelection = ""
        LastTempTreeSuperGroupSelection = ""
        LastTempTreeGroupSelection = ""
        LastTempTreeGroupLevel = 0
        TempTree_AfterSelect(TempTree, ev)
    End Sub

End Class
End Namespace
