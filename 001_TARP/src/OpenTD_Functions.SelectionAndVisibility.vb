Option Explicit On
Imports OpenTDv63
Namespace TARP
Partial Module OpenTD_Functions

    '2020-01-21: ADDED THIS FUNCTION TO THE OPENTD_FUNCTIONS MODULE.


    ''' <summary>
    ''' Returns the sorted, de-duplicated node numbers of every supported surface or solid in
    ''' Selection. When IgnoreMLINodes is True, numbers found in the active MLI list are dropped.
    ''' </summary>
    Public Function GetNodesFromTDSelection(ByVal TD As ThermalDesktop, ByVal Selection As List(Of EntityDescriptor), Optional ByVal IgnoreMLINodes As Boolean = True) As String()
        Dim i, j, J2, k, K2 As Integer
        Dim ListString As String
        Dim tempselection As New SelectionOptions
        ' Starts with room for 1001 node numbers and grows as needed.
        Dim tempgnds(1000) As String
        Dim gndcount As Integer = 0

        ' Without a completed association, the node lookup is built from this selection only and
        ' the Local arrays are searched. Otherwise the module-wide arrays are searched.
        If Not NodeAssociationComplete Then
            AssociateNodesWithSurfaceHandles(TD, Selection, False)
            For Each TDObject In Selection
                ' Only the listed raw types add nodes. Any other entity in the selection is
                ' skipped without a message.
                Select Case TDObject.rawtype.toupper
                    Case "RCRECTANGLE", "RCDISK", "RCCYLINDER", "RCCONE", "RCSPHERE", "RCPARABOLOID", "RCTORUS", "RCELLIPSE", "RCELLIPSOID", "RCELLIPTICCONE", "RCELLIPTICCYLINDER", "RCOFFSETPARABOLOID", "RCPARABOLICTROUGH", "RCOGIVE", "RCPOLYGON", "RCSCARFEDCYLINDER", "RCSCARFEDCONE", "RCMESHFD", "RCLINEARTRI2", "RCLINEARQUAD2", "RCQUADRATICTRI", "RCQUADRATICQUAD", "FDSOLIDBRICK", "FDSOLIDCONE", "FDSOLIDCYLINDER", "FDSOLIDSPHERE", "FDSOLIDELLIPSOID", "RCLINEARBRICK2", "RCLINEARPYRAMID2", "RCLINEARTET2", "RCLINEARWEDGE2", "RCQUADRATICBRICK", "RCQUADRATICPYRAMID", "RCQUADRATICTET", "RCQUADRATICWEDGE", "RCNODE"
                        ' The "x" prefix must match how handles are stored in the lookup arrays.
                        ' TurnOffVisibilityOfAllEntities strips it off again.
                        ListString = "x" & TDObject.Connection.Handle
                        'This new code is for finding ALL nodes associated with the Surface/Solid element.
                        j = BinarySearch(ListString, LocalLookupByHandle, CompareOptions.LongThenString, -1, 0, -1)
                        ' BinarySearch returns one matching index, but a handle owns several
                        ' nodes. Walk down to K2 and up to J2 to cover the whole run of equal
                        ' handles. This needs LocalLookupByHandle sorted by handle.
                        If Not j = -1 Then
                            K2 = j
                            If j > 0 Then
                                While (LocalLookupByHandle(K2 - 1) = ListString)
                                    K2 -= 1
                                    ' Stop at index 0 so the next test never reads index -1.
                                    If K2 = 0 Then Exit While
                                End While
                            End If
                            J2 = j
                            If j < LocalLookupByHandle.GetUpperBound(0) Then
                                While (LocalLookupByHandle(J2 + 1) = ListString)
                                    J2 += 1
                                    If J2 = LocalLookupByHandle.GetUpperBound(0) Then Exit While
                                End While
                            End If
                            ' The last index written below is gndcount + J2 - K2. For example,
                            ' with gndcount = 1000 and a run of 3 (J2 - K2 = 2), the array must
                            ' reach index 1002.
                            If (tempgnds.GetUpperBound(0) < (gndcount + J2 - K2)) Then
                                ReDim Preserve tempgnds(gndcount + J2 - K2)
                            End If
                            For i = K2 To J2
                                ' LocalReturnByHandle is parallel to LocalLookupByHandle, so index
                                ' i gives the node for handle i.
                                tempgnds(gndcount) = LocalReturnByHandle(i)
                                gndcount += 1
                            Next i
                        Else
                            ' A missing handle is reported, and the loop goes on with the
                            ' remaining entities.
                            MsgBox("Handle in Selection Set not Found:" & ListString)
                        End If
                    Case Else

                End Select
            Next

        Else
            For Each TDObject In Selection
                Select Case TDObject.rawtype.toupper
                    Case "RCRECTANGLE", "RCDISK", "RCCYLINDER", "RCCONE", "RCSPHERE", "RCPARABOLOID", "RCTORUS", "RCELLIPSE", "RCELLIPSOID", "RCELLIPTICCONE", "RCELLIPTICCYLINDER", "RCOFFSETPARABOLOID", "RCPARABOLICTROUGH", "RCOGIVE", "RCPOLYGON", "RCSCARFEDCYLINDER", "RCSCARFEDCONE", "RCMESHFD", "RCLINEARTRI2", "RCLINEARQUAD2", "RCQUADRATICTRI", "RCQUADRATICQUAD", "FDSOLIDBRICK", "FDSOLIDCONE", "FDSOLIDCYLINDER", "FDSOLIDSPHERE", "FDSOLIDELLIPSOID", "RCLINEARBRICK2", "RCLINEARPYRAMID2", "RCLINEARTET2", "RCLINEARWEDGE2", "RCQUADRATICBRICK", "RCQUADRATICPYRAMID", "RCQUADRATICTET", "RCQUADRATICWEDGE", "RCNODE"
                        ListString = "x" & TDObject.Connection.Handle
                        'This new code is for finding ALL nodes associated with the Surface/Solid element.
                        j = BinarySearch(ListString, LookupByHandle, CompareOptions.LongThenString, -1, 0, -1)
                        ' Same run walk as above, on the module-wide arrays. LookupByHandle must
                        ' be sorted, and ReturnByHandle must be parallel to it.
                        If Not j = -1 Then
                            K2 = j
                            If j > 0 Then
                                While (LookupByHandle(K2 - 1) = ListString)
                                    K2 -= 1
                                    If K2 = 0 Then Exit While
                                End While
                            End If
                            J2 = j
                            If j < LookupByHandle.GetUpperBound(0) Then
                                While (LookupByHandle(J2 + 1) = ListString)
                                    J2 += 1
                                    If J2 = LookupByHandle.GetUpperBound(0) Then Exit While
                                End While
                            End If
                            If (tempgnds.GetUpperBound(0) < (gndcount + J2 - K2)) Then
                                ReDim Preserve tempgnds(gndcount + J2 - K2)
                            End If
                            For i = K2 To J2
                                tempgnds(gndcount) = ReturnByHandle(i)
                                gndcount += 1
                            Next i
                        Else
                            MsgBox("Handle in Selection Set not Found:" & ListString)
                        End If
                    Case Else

                End Select
            Next
        End If

        'This is to eliminate duplicate nodes that may be generated if nodes are on boundaries or edges (esp for facesheets)
        gndcount = gndcount - 1
        ' Trims the unused slots so the sort and the scan see only filled entries.
        ReDim Preserve tempgnds(gndcount)
        If gndcount < 0 Then Return tempgnds
        QuickSort(tempgnds, 0, gndcount, True, CompareOptions.LongThenString, "Unknown", False)
        k = 0
        ' After sorting, duplicates sit next to each other. k is the next write position, and
        ' tempgnds(k - 1) is the last node kept.
        For j = 0 To gndcount
            If k = 0 OrElse Not tempgnds(j) = tempgnds(k - 1) Then 'These are new unique nodes
                If IgnoreMLINodes Then
                    ' The MLI list checked must belong to the same association as the lookup
                    ' arrays used above. A list that is Nothing means there is nothing to filter.
                    If (NodeAssociationComplete AndAlso IsNothing(MLINodeList)) Then
                        'Selection is not null, but there are no MLI Nodes so don't do any checks.
                        tempgnds(k) = tempgnds(j)
                        k += 1
                    ElseIf (Not NodeAssociationComplete AndAlso IsNothing(LocalMLINodelist)) Then
                        tempgnds(k) = tempgnds(j)
                        k += 1
                    Else
                        'We need to ignore ITEM if it is an MLI Node.
                        If (NodeAssociationComplete AndAlso Not BinarySearch(tempgnds(j), MLINodeList, CompareOptions.LongThenString, -1, 0, -1) = -1) _
                            OrElse (Not NodeAssociationComplete AndAlso Not BinarySearch(tempgnds(j), LocalMLINodelist, CompareOptions.LongThenString, -1, 0, -1) = -1) Then
                            'Do Nothing- Ignore this item
                        Else
                            tempgnds(k) = tempgnds(j)
                            k += 1
                        End If
                    End If
                Else
                    tempgnds(k) = tempgnds(j)
                    k += 1
                End If
            End If
        Next j
        ' Keeps only the k unique entries written.
        ReDim Preserve tempgnds(k - 1)
        Return tempgnds


    End Function

    ''' <summary>
    ''' The TD commands flip a state rather than set it. Each command is sent only when the current
    ''' preference differs from the requested one, because sending it unconditionally would undo a
    ''' matching state. Nodes drives both TD nodes and FEM user nodes.
    ''' </summary>
    Public Sub ToggleTDVisibility(ByVal TD As ThermalDesktop, ByVal Nodes As Boolean, ByVal Surfaces As Boolean, ByVal Solids As Boolean)
        'This Sub will toggle TD variables based on the
        'user's preference.   Since "toggles" are used in TD,
        'there needs to be a preference Boolean that says
        'what to set it to, as well as the present state.
        With TD.UserPreferences
            If .GraphicsVisibility.showNodes = True And Nodes = False Then
                ' The trailing space submits the command, as Enter would.
                TD.SendCommand("RCTOGGLETDRCNODEVIS ", False, 1000) 'turn TD node visibility off
            End If
            If .GraphicsVisibility.showNodes = False And Nodes = True Then
                TD.SendCommand("RCTOGGLETDRCNODEVIS ", False, 1000) 'turn TD node visibility on
            End If
            If .GraphicsVisibility.showSurfaces = True And Surfaces = False Then
                TD.SendCommand("RCTOGGLESURFACEVIS ", False, 1000) 'turn surface visibility off
            End If
            If .GraphicsVisibility.showSurfaces = False And Surfaces = True Then
                TD.SendCommand("RCTOGGLESURFACEVIS ", False, 1000) 'turn surface visibility on
            End If
            'Check FEM node visibility - showUserNodes.   FEM Nodes = User Nodes

            If .GraphicsVisibility.showUserNodes = True And Nodes = False Then
                TD.SendCommand("RCTOGGLEUSERNODEVIS ", False, 1000) 'turn FEM node visibility off
            End If
            If .GraphicsVisibility.showUserNodes = False And Nodes = True Then
                TD.SendCommand("RCTOGGLEUSERNODEVIS ", False, 1000) 'turn FEM node visibility on
            End If

            'Check FEM Solid visibility - showSolidFiniteElements.

            If .GraphicsVisibility.showSolidFiniteElements = True And Solids = False Then
                TD.SendCommand("RCTOGGLESOLIDFEVIS ", False, 1000) 'turn solid FE visibility off
            End If
            If .GraphicsVisibility.showSolidFiniteElements = False And Solids = True Then
                TD.SendCommand("RCTOGGLESOLIDFEVIS ", False, 1000) 'turn solid FE visibility on
            End If
            ' The categories from here on are only ever turned off, never back on.
            If .GraphicsVisibility.showAssemblies = True Then
                TD.SendCommand("RCTOGGLEASSEMBLYVIS ", False, 1000) 'turn assemblies off
            End If
            If .GraphicsVisibility.showConductors = True Then
                TD.SendCommand("RCTOGGLECONDVIS ", False, 1000) 'turn conductors off
            End If
            If .GraphicsVisibility.showContactors = True Then
                TD.SendCommand("RCTOGGLECONTACTORVIS ", False, 1000) 'turn contactors off
            End If
            If .GraphicsVisibility.showHeatLoads = True Then
                TD.SendCommand("RCTOGGLEHEATLOADVIS ", False, 1000) ' turn heat loads off
            End If
            If .GraphicsVisibility.showMeshDisplayers = True Then
                TD.SendCommand("RCTOGGLEMESHDISPLAYERVIS ", False, 1000) 'turn mesh displayer visibility off
            End If
            If .GraphicsVisibility.showMeshManagers = True Then
                TD.SendCommand("RCTOGGLEMESHERVIS ", False, 1000) 'turn mesh manager managers off
            End If
            If .GraphicsVisibility.showOrienters = True Then
                TD.SendCommand("RCTOGGLEMATERIALORIENTERVIS ", False, 1000) 'turn Material Orienters off
            End If
            If .GraphicsVisibility.showTrackers = True Then
                TD.SendCommand("RCTOGGLETRACKERVIS ", False, 1000) 'turn trackers off.
            End If
        End With
    End Sub 'ToggleVisibilities

    ''' <summary>
    ''' Hides the entities behind the stored handles with one command, or every entity when no
    ''' association exists.
    ''' </summary>
    Public Sub TurnOffVisibilityOfAllEntities(ByVal TD As ThermalDesktop)
        'This sub will loop through all entities in the model and turn them off.  This
        'is substanitally faster than iterating through entities in more traditional
        'OpenTD programs and setting visibility to false.
        'If NodeAssociation has already occured, then find the handles of the surfaces
        ' this way; otherwise, loop through all entities and then perform node association
        'and get handles that way.
        Dim sellist As New List(Of String)
        Dim i As Integer
        ' Any failure, such as an empty or unset LookupByHandle, jumps to L0.
        On Error GoTo L0
        If NodeAssociationComplete Then
            ' LookupByHandle is sorted, so comparing each entry with the previous one adds every
            ' handle only once.
            sellist.Add(LookupByHandle(0).Replace("x", ""))
            For i = 1 To LookupByHandle.GetUpperBound(0)
                If Not LookupByHandle(i) = LookupByHandle(i - 1) Then sellist.Add(LookupByHandle(i).Replace("x", ""))
            Next i

            ' rcvisoff acts on the selection set here.
            TD.SetSelection(sellist)
            TD.SendCommand("rcvisoff ", False, 1000)
            Exit Sub
        End If

        ' Without association there are no stored handles, so everything is hidden at once.
        TD.SendCommand("rcvisoff all  ", False, 1000)
        Exit Sub
L0:
        MsgBox("Error in TurnOffVisibilityofAllEntities:" & Err.Description & vbNewLine & _
        "Index: " & i & ", Lookup Handle:" & If(LookupByHandle IsNot Nothing AndAlso i >= 0 AndAlso i <= LookupByHandle.GetUpperBound(0), LookupByHandle(i), ""))


    End Sub

End Module
End Namespace
