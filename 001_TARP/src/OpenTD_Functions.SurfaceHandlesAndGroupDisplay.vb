' Collects Thermal Desktop entity handles tied to nodes or to surface and solid types, and sets
' which nodes the drawing shows for a chosen set of TARP groups. GetSurfaceObjectHandlesFromNodeId
' filters the handles attached to matching nodes down to a fixed list of surface and FD solid type
' names. GetAllSurfaceHandles gathers every surface and solid entity and returns each handle with
' an "x" prefix. DisplayOnlyGroupList expands each requested group into its own nodes plus those
' of groups whose full name contains it as a colon-separated part, removes duplicates, resets
' visibility through TD commands and then passes the node list to visibility helpers chosen by the
' display mode. TurnVisibilityOnOfSelectedHandles selects a handle list and sends the TD
' visibility and isolate commands for it.
Imports System.Reflection
Imports OpenTDv63
Imports OpenTDv63.OpenTDv63Enums
Imports OpenTDv63.RadCAD
Imports OpenTDv63.RadCAD.FdSolid

Namespace TARP
Partial Module OpenTD_Functions

    ''' <summary>
    ''' Nodes are matched by their ToString text, so several nodes can match one NodeID; their
    ''' handles are appended in order with no duplicate removal, and the result is empty when
    ''' nothing matches.
    ''' </summary>
    Public Function GetSurfaceObjectHandlesFromNodeId(ByVal TD As ThermalDesktop, ByVal NodeID As String) As List(Of String)
        Dim ThermalNodeObjects As List(Of Node)
        Dim surface As Node
        Dim j As Integer
        Dim typeOfObjects As List(Of EntityDescriptor)

        Dim ThermalNodeObjectHandleList As New List(Of String)
        ThermalNodeObjects = (From Node In TD.GetNodes Where Node.ToString() = NodeID).ToList
        If ThermalNodeObjects.Count > 0 Then
            For Each surface In ThermalNodeObjects
                'only gets Physical surfaces and ortho. not solids subnode list
                typeOfObjects = TD.GetEntityTypes(surface.AttachedConicsHandles)
                ' Index j pairs each type returned by GetEntityTypes with the handle at the same
                ' position in AttachedConicsHandles.
                For j = 0 To typeOfObjects.Count - 1
                    ' The raw type name is uppercased before matching, so letter case does not
                    ' matter; any type not listed is skipped.
                    Select Case (typeOfObjects(j).RawType.ToString.ToUpper)
                        Case "RCRECTANGLE", "RCCYLINDER", "RCDISK", "RCCONE", "RCSPHERE", "RCPARABOLOID", "RCTORUS", "RCELLIPSE", "RCELLIPSOID", "RCELLIPTICCYLINDER", "RCELLIPTICCONE", "RCPARABOLICTROUGH", "RCOGIVE", "RCPOLYGON", "RCSCARFEDCYLINDER", "RCSCARFEDCONE", "RCMESHFD", "RCLINEARTRI", "RCQUADRATICTRI", "RCLINEARQUAD", "RCQUADRATICQUAD", "RCFDBRICK", "RCFDDISK", "RCFDSPHERE", "RCFDELLIPSOID"
                            ThermalNodeObjectHandleList.Add(surface.AttachedConicsHandles(j))
                    End Select
                Next

                ' Object handles are checked after conics handles, so for each node its conics
                ' matches come first in the list.
                typeOfObjects = TD.GetEntityTypes(surface.AttachedObjectHandles)

                For j = 0 To typeOfObjects.Count - 1
                    Select Case (typeOfObjects(j).RawType.ToString.ToUpper)
                        Case "RCRECTANGLE", "RCCYLINDER", "RCDISK", "RCCONE", "RCSPHERE", "RCPARABOLOID", "RCTORUS", "RCELLIPSE", "RCELLIPSOID", "RCELLIPTICCYLINDER", "RCELLIPTICCONE", "RCPARABOLICTROUGH", "RCOGIVE", "RCPOLYGON", "RCSCARFEDCYLINDER", "RCSCARFEDCONE", "RCMESHFD", "RCLINEARTRI", "RCQUADRATICTRI", "RCLINEARQUAD", "RCQUADRATICQUAD", "RCFDBRICK", "RCFDDISK", "RCFDSPHERE", "RCFDELLIPSOID"
                            ThermalNodeObjectHandleList.Add(surface.AttachedObjectHandles(j))
                    End Select
                Next
            Next
        End If
        GetSurfaceObjectHandlesFromNodeId = ThermalNodeObjectHandleList
    End Function
    ''' <summary>
    ''' Union chains the getters into one sequence and drops entries that compare equal, so an
    ''' entity returned by two getters is listed once.
    ''' </summary>
    Public Function GetAllSurfaceHandles(ByVal TD As ThermalDesktop) As List(Of String)
        Dim Surfaces As New List(Of String)

        Dim entities As IEnumerable(Of RcEntityData) = TD.GetRectangles(False)
        entities = entities.Union(TD.GetDisks(False))
        entities = entities.Union(TD.GetCylinders(False))
        entities = entities.Union(TD.GetCones(False))
        entities = entities.Union(TD.GetSpheres(False))
        entities = entities.Union(TD.GetParaboloids(False))
        entities = entities.Union(TD.GetToruses(False))
        entities = entities.Union(TD.GetEllipses(False))
        entities = entities.Union(TD.GetEllipsoids(False))
        entities = entities.Union(TD.GetEllipticCones(False))
        entities = entities.Union(TD.GetEllipticCylinders(False))
        entities = entities.Union(TD.GetEllipticCones(False))
        entities = entities.Union(TD.GetOffsetParaboloids(False))
        entities = entities.Union(TD.GetParabolicTroughs(False))
        entities = entities.Union(TD.GetOgives(False))
        entities = entities.Union(TD.GetPolygons(False))
        entities = entities.Union(TD.GetScarfedCylinders(False))
        entities = entities.Union(TD.GetScarfedCones(False))
        entities = entities.Union(TD.GetMeshFDs(False))
        entities = entities.Union(TD.GetLinearTris(False))
        entities = entities.Union(TD.GetLinearQuads(False))
        entities = entities.Union(TD.GetQuadraticTris(False))
        entities = entities.Union(TD.GetQuadraticQuads(False))


        For Each CurrentRCEntity In entities
            ' The returned strings are handles with an "x" prefix, not bare handles.
            Surfaces.Add("x" & CurrentRCEntity.Handle)
        Next

        ' Solids go into a separate sequence because RcFdSolidData is a different element type and
        ' cannot be unioned with the RcEntityData sequence.
        Dim solids As IEnumerable(Of RcFdSolidData) = TD.GetSolidBricks(False)
        solids = solids.Union(TD.GetSolidCones(False))
        solids = solids.Union(TD.GetSolidCylinders(False))
        solids = solids.Union(TD.GetSolidSpheres(False))
        solids = solids.Union(TD.GetSolidEllipsoids(False))
        For Each CurrentSolidEntity In solids
            Surfaces.Add("x" & CurrentSolidEntity.Handle)
        Next

        Return Surfaces
    End Function
    Public Sub DisplayOnlyGroupList(TD As ThermalDesktop, ListOfGroups As List(Of String), tarpGroups As tarpSession.tarpGroupCollection, Optional Display As DisplayTypeTD = DisplayTypeTD.Display)
        Dim NodeListToDisplay As New List(Of String)
        Dim b, a, d As Integer
        Dim currentGroupName As String = ""
        With tarpGroups
            For i As Integer = 0 To ListOfGroups.Count - 1
                ' Names for which Item(name, True) is false are skipped, so they add no nodes.
                If .Item(ListOfGroups(i), True) Then
                    currentGroupName = ListOfGroups(i)
                    With .Item(currentGroupName)
                        ' The loop starts at index 1, so element 0 of NodesInGroup is never added.
                        For d = 1 To .NodesInGroup.GetUpperBound(0)
                            NodeListToDisplay.Add(.NodesInGroup(d))
                        Next
                    End With
                    Dim currentLevel = tarpGroups.Item(currentGroupName).GroupLevel
                    ' Levels run from 5 down to the group's own level. For a level-3 group, levels
                    ' 5, 4 and 3 are scanned; if the level is above 5, no related groups are
                    ' added.
                    For v = 5 To currentLevel Step -1
                        For b = 0 To tarpGroups.Count - 1 Step 1   'each group
                            ' The matching is case-insensitive. For group "PANEL", the names
                            ' "PANEL:A", "SYS:PANEL:B" and "SYS:PANEL" match, but "PANELX:A" does
                            ' not.
                            If (tarpGroups.Item(b).FullGroupName.ToUpper Like currentGroupName.ToUpper + ":*" Or
                                tarpGroups.Item(b).FullGroupName.ToUpper Like "*:" + currentGroupName.ToUpper + ":*" Or
                                tarpGroups.Item(b).FullGroupName.ToUpper Like "*:" + currentGroupName.ToUpper) And
                                    tarpGroups.Item(b).GroupLevel = v Then

                                With tarpGroups.Item(b)
                                    For d = 1 To .NodesInGroup.GetUpperBound(0)
                                        NodeListToDisplay.Add(.NodesInGroup(d))
                                    Next
                                End With
                            End If
                        Next
                    Next
                End If
            Next
        End With

        ' After sorting, equal names sit next to each other. Walking backward removes each entry
        ' that equals its predecessor without shifting the items still to be visited. For example,
        ' [A,B,B,C] becomes [A,B,C].
        NodeListToDisplay.Sort()
        For a = (NodeListToDisplay.Count - 1) To 0 Step -1
            If a > 0 Then
                If NodeListToDisplay(a) = NodeListToDisplay(a - 1) Then
                    NodeListToDisplay.RemoveAt(a)
                End If
            End If
        Next
        Dim ListOfNodeToDisplay() As String = NodeListToDisplay.ToArray


        Dim result1 As Integer
        ' The view is unisolated and reset by ToggleTDVisibility before any new visibility is
        ' applied.
        TD.SendCommand("UNISOLATE ", True, 1000)
        ToggleTDVisibility(TD, False, True, False)
        Dim AssyFiles As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        If Display = DisplayTypeTD.DisplayOnly Then
            ' The 1999 starting date lets any real creation time win the first comparison.
            Dim LargestCreationDate As Date = "1/1/1999"
            ' The assembly folder is only searched when CompileAs64Bit is set; otherwise AssyFiles
            ' stays Nothing and this branch is skipped.
            If CompileAs64Bit And My.Computer.FileSystem.DirectoryExists("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232") Then
                AssyFiles = My.Computer.FileSystem.GetFiles(
                    "C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232", FileIO.SearchOption.SearchAllSubDirectories, "OpenTDv232.dll")

            End If


            If AssyFiles IsNot Nothing AndAlso AssyFiles.Count > 0 Then


                For z = 0 To AssyFiles.Count - 1
                    ' The file with the latest creation time ends up in OpenTDPath.
                    If My.Computer.FileSystem.GetFileInfo(AssyFiles(z)).CreationTime > LargestCreationDate Then
                        OpenTDPath = AssyFiles(z)
                        LargestCreationDate = My.Computer.FileSystem.GetFileInfo(AssyFiles(z)).CreationTime

                    End If
                Next

                result1 = TurnVisibilityOnONLYOfSelectedNodes(TD, ListOfNodeToDisplay, True, False, True)
                ' A result of 0 ends the sub here; any other result falls through to the general
                ' visibility steps below.
                If result1 = 0 Then
                    Exit Sub
                End If

            End If
        End If
        If Display = DisplayTypeTD.DisplayOnly Then
            TurnOffVisibilityOfAllEntities(TD)
        End If
        ' Display and DisplayOnly share one call, with DisplayOnly having first hidden all
        ' entities. Isolate differs only in its last argument, and any other mode passes False for
        ' both flags.
        If Display = DisplayTypeTD.DisplayOnly Or Display = DisplayTypeTD.Display Then
            TurnVisibilityOnOfSelectedNodes(TD, ListOfNodeToDisplay, True, False)
        ElseIf Display = DisplayTypeTD.Isolate Then
            TurnVisibilityOnOfSelectedNodes(TD, ListOfNodeToDisplay, True, True)

        Else
            TurnVisibilityOnOfSelectedNodes(TD, ListOfNodeToDisplay, False, False)
        End If
    End Sub

    Public Sub TurnVisibilityOnOfSelectedHandles(ByVal TD As ThermalDesktop, ByVal Handlelist As List(Of String), Optional ByVal VisOn As Boolean = True, Optional ByVal Isolate As Boolean = False)

        Dim HandleListToDisplay As New List(Of String)

        ' An empty or missing list shows a message and returns before any selection or command is
        ' sent.
        If Handlelist Is Nothing OrElse Handlelist.Count = 0 Then
            MsgBox("No associated surface handles for any of these nodes...you may need to re-enable Loading of All entities on TD connections")
            Exit Sub
        End If


        HandleListToDisplay.Sort()
        TD.SetSelection(Handlelist)
        If VisOn Then
            TD.SendCommand("rcvison ", False, 1000)
        Else
            TD.SendCommand("rcvisoff ", False, 1000)
        End If

        ' The handle list is selected again before the optional isolate step.
        TD.SetSelection(Handlelist)

        ' Isolation only happens when turning visibility on, so Isolate has no effect when VisOn
        ' is False.
        If VisOn And Isolate Then
            TD.SendCommand("isolateobjects ", False, 1000)
        End If

    End Sub

End Module
End Namespace
