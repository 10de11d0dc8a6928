' Resolves a list of entity names into node names for display in Thermal Desktop. Group names are
' expanded through a tarpGroupCollection into their own nodes plus those of matching subgroups,
' then sorted and de-duplicated. Node or handle lists pass through unchanged. For DisplayOnly, it
' also records the path of the newest OpenTDv232.dll found in the GAC into tarpGlobals.OpenTDPath.
Imports OpenTDv63
Imports System.Runtime.InteropServices
Namespace TARP
Partial Module OpenTD_Functions
#Region "Create and Modify"
#End Region

#Region "Display and Analysis"


    Public Enum EntityDisplayTD
        Nodes
        Groups
        TDHandles
    End Enum
    Public Enum DisplayTypeTD
        Display
        DisplayOnly
        UnDisplay
        Isolate
    End Enum
    ''' <summary>
    ''' Only the Groups type reads tarpGroups, so that argument may be omitted for Nodes and
    ''' TDHandles.
    ''' </summary>
    Public Sub DisplayInTD(ByVal TD As ThermalDesktop, ByVal ListOfEntities As List(Of String), ByVal Type As EntityDisplayTD, Optional ByVal tarpGroups As tarpSession.tarpGroupCollection = Nothing, Optional ByVal Display As DisplayTypeTD = DisplayTypeTD.Display)
        Dim NodeList As New List(Of String)


        ' Without the collection no group can be resolved, so the user is told and nothing further
        ' runs.
        If Type = EntityDisplayTD.Groups And
    IsNothing(tarpGroups) Then MsgBox("Display of tarpGroups requires tarpGroupCollection argument to be passed") : Exit Sub


        Dim i As Integer
        If Type = EntityDisplayTD.Groups Then
            Dim GroupNames As List(Of String) = ListOfEntities
            Dim tempGroup As String = ""
            For i = 0 To GroupNames.Count - 1
                If tarpGroups.Item(GroupNames.Item(i), True) Then
                    tempGroup = GroupNames.Item(i)
                    With tarpGroups.Item(tempGroup)
                        ' NodesInGroup is read from index 1 to its upper bound, so element 0 is
                        ' never added.
                        For g = 1 To .NodesInGroup.GetUpperBound(0)
                            NodeList.Add(.NodesInGroup(g))
                        Next
                    End With
                    ' Counts down from level 5 to this group's level, so a group at level 5 or
                    ' deeper is checked only at its own level. For example, a level-3 group scans
                    ' levels 5, 4 and then 3.
                    For level As Integer = 5 To tarpGroups.Item(tempGroup).GroupLevel Step -1
                        For g = 0 To tarpGroups.Count - 1
                            ' Matches a case-insensitive colon-separated segment of the full name.
                            ' For example, group "B" matches "B:X", "A:B:C" and "A:B".
                            If (tarpGroups.Item(g).FullGroupName.ToUpper Like (tempGroup.ToUpper & ":*") Or
                            tarpGroups.Item(g).FullGroupName.ToUpper Like ("*:" & tempGroup.ToUpper & ":*") Or
                            tarpGroups.Item(g).FullGroupName.ToUpper Like ("*:" & tempGroup.ToUpper)) And tarpGroups.Item(g).GroupLevel = level Then
                                For j = 1 To tarpGroups.Item(g).NodesInGroup.GetUpperBound(0)
                                    NodeList.Add(tarpGroups.Item(g).NodesInGroup(j))
                                Next
                            End If
                        Next
                    Next
                End If
            Next

            ' Sorting puts equal names side by side. The backward walk then removes each repeat
            ' without shifting the entries still to be checked.
            NodeList.Sort()
            For i = NodeList.Count - 1 To 0 Step -1
                If i > 0 Then
                    If NodeList.Item(i) = NodeList.Item(i - 1) Then
                        NodeList.RemoveAt(i)
                    End If
                End If
            Next
        End If
        ' Assigns the caller's list itself rather than a copy.
        If Type <> EntityDisplayTD.Groups Then NodeList = ListOfEntities


        If Display = DisplayTypeTD.DisplayOnly Then
            Dim OpenTDv232Date As Date = "1/1/1999"
            Dim OpenTDFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

            If tarpGlobals.CompileAs64Bit = True And My.Computer.FileSystem.DirectoryExists("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232") Then
                OpenTDFiles = My.Computer.FileSystem.GetFiles("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232", FileIO.SearchOption.SearchAllSubDirectories, "OpenTDv232.dll")
            End If

            If OpenTDFiles IsNot Nothing AndAlso OpenTDFiles.Count > 0 Then
                For i = 0 To OpenTDFiles.Count - 1
                    ' Keeps the file with the latest creation time that is after the starting
                    ' cutoff.
                    If My.Computer.FileSystem.GetFileInfo(OpenTDFiles.Item(i)).CreationTime > OpenTDv232Date Then
                        tarpGlobals.OpenTDPath = OpenTDFiles.Item(i)
                        OpenTDv232Date = My.Computer.FileSystem.GetFileInfo(OpenTDFiles.Item(i)).CreationTime
                    End If
                Next
            End If
        End If
    End Sub
#End Region


End Module
End Namespace
