' Builds lookup tables that pair thermal-model node IDs of the form "SUBMODEL.ID" with drawing
' handles, in both directions: ID to handle and handle to ID. The handles cover each node's own
' object, the surfaces, finite-difference solids and finite-element solids whose node lists name
' it, and insulation (MLI) node names derived from each entity's MLI settings. For the whole
' model, the method can instead reload a list saved earlier, whose path is held in a drawing note
' titled "TARP_MLI". After a full build it can write the result to a "_NodeHandle.lst" file beside
' the drawing and record that path in the same note. With a selection, only the selected entities
' are processed, and their entries are merged into the Local* lookup arrays, which grow across
' calls. All lookups are sorted parallel arrays whose companion arrays are reordered with them,
' and every BinarySearch here depends on those sorts having run first.
Imports System.IO

Namespace TARP
Partial Module OpenTD_Functions
#Region "Subroutines"
    Public Sub AssociateNodesWithSurfaceHandles(ByVal TD As OpenTDv63.ThermalDesktop, Optional ByVal Selection As List(Of OpenTDv63.EntityDescriptor) = Nothing, Optional ByVal SaveMLIAssociationsToTD As Boolean = False)
        Dim i, j, k As Integer
        Dim CurrentNode As String
        Dim TempNode As OpenTDv63.Node
        Dim TempString As String = ""
        Dim TempLong As Long = 0
        Dim CurrentNodeHandle As String
        Dim TempMLIString As String
        Dim CurrentMLINode As String
        Dim tmpMLIList As New List(Of String)
        Dim tmpMLIHandles As New List(Of String)
        Dim tmpUserNodeList As New List(Of String)
        Dim tmpMLISourceList As New List(Of String)
        Dim UserNodeCount As Integer = 0
        Dim CurrentModelNodeIndex As Integer
        ' ModelNodeList, ModelSurfaceList and ReturnModelSurfaceHandleList are parallel. Entry n
        ' pairs a node name with the "x"-prefixed handle of the entity that lists it. After
        ' sorting, the same entry also pairs that name with the node's own handle.
        Dim ModelNodeList(), ReturnModelSurfaceHandleList(), ModelSurfaceList() As String
        Dim tmpMLINodeList(), tmpMLIHandleList() As String
        Dim UserNodeList(), ReturnUserNodeHandleList() As String
        Dim ObjTypeIndex As Byte
        Dim LineNodeMasterNodeList(), LineNodeMasterSurfaceHandleList(), ReturnLineNodeMasterNodeHandleList(), ReturnLineNodeMasterSurfaceList() As String
        ' NodeHandleLookup holds "x" plus each node's handle, sorted, and NodeNameReturn holds the
        ' matching "SUBMODEL.ID" at the same index. Finite-element solids use this pair to turn
        ' attached node handles into names without calling TD.GetNode for each node.
        Dim NodeHandleLookup(), NodeNameReturn() As String
        Dim CurrentEntityList As New List(Of OpenTDv63.RadCAD.RcEntityData)
        Dim FDSolidEntityList As New List(Of OpenTDv63.RadCAD.FdSolid.RcFdSolidData)
        Dim FESolidEntityList As New List(Of OpenTDv63.RadCAD.FEM.RcSolidElement)
        Dim CurrentEntitySetCol As IEnumerable(Of OpenTDv63.RadCAD.RcEntityData)
        Dim LinearQuadsAll As List(Of OpenTDv63.RadCAD.FEM.LinearQuad)
        Dim LinearTriAll As List(Of OpenTDv63.RadCAD.FEM.LinearTri)
        Dim QuadQuadAll As List(Of OpenTDv63.RadCAD.FEM.QuadraticQuad)
        Dim QuadtriAll As List(Of OpenTDv63.RadCAD.FEM.QuadraticTri)
        Dim NodeSetCol As New List(Of OpenTDv63.Node)
        Dim TempNodeSet As New List(Of OpenTDv63.Node)
        Dim FDSolidEntitySetCol As IEnumerable(Of OpenTDv63.RadCAD.FdSolid.RcFdSolidData)
        Dim FESolidEntitySetCol As IEnumerable(Of OpenTDv63.RadCAD.FEM.RcSolidElement)
        Dim ErrorHandle As String = ""
        Dim NoteString As String
        Dim TempObject As Object
        Dim TempNodeHandle As String
        Dim NodeLookupIndex As Integer
        Dim SolidFECount As Long
        Dim LineCount As Integer
        Dim NoOfMLIFiles As Integer = 0
        'Note: an upper bound of 50 K results in arrays of length 50001 (starting at index=0)!!
        ModelNodeList = New String(50000) {}
        ModelSurfaceList = New String(50000) {}
        ReturnModelSurfaceHandleList = New String(50000) {}
        ' One Notes object serves two purposes: finding a saved association file at the start and
        ' recording a new one at the end, so both steps act on the same title/text lists.
        Dim TDNotes As OpenTDv63.Notes = TD.GetNotes()

        ' Only whole-model runs offer to reload saved associations; selection runs always rebuild
        ' from the selected entities.
        If IsNothing(Selection) Then
            If TDNotes.Titles.Count > 0 Then
                For i = 0 To TDNotes.Titles.Count - 1
                    ' The match on "TARP_MLI" is exact. The note's text at the same index is taken
                    ' as the path of the saved list.
                    If TDNotes.Titles.Item(i) = "TARP_MLI" Then
                        If MsgBox("Existing Node-Surface Associations found...do you wish to load these?", vbYesNo) = vbYes Then
                            'Load existing MLI Node-Handle associations
                            If New FileInfo(TDNotes.Texts.Item(i)).Exists Then
                                Dim sr As New Common.StreamReaderPlus(TDNotes.Texts.Item(i))
                                TDReadStatus = "Loading Existing Node-Handle Associations"
                                ' The arrays start with 1,000,001 slots each. Each time they fill,
                                ' they grow by another 2,000,000, and they are trimmed to the
                                ' number of lines read once the file ends.
                                LookupByNodeID = New String(1000000) {}
                                LookupByHandle = New String(1000000) {}
                                ReturnByNodeID = New String(1000000) {}
                                ReturnByHandle = New String(1000000) {}
                                MLINodeList = New String(1000000) {}
                                Do Until sr.EndOfStream
                                    TempString = sr.ReadLine()
                                    If Not IsNothing(TempString) Then
                                        ' Each line is expected as ID:handle and is split at the
                                        ' first colon. For example, "SUB.5:x1A" gives the ID
                                        ' "SUB.5" and the handle "x1A".
                                        LookupByNodeID(LineCount) = TempString.Substring(0, TempString.IndexOf(":"))
                                        ReturnByNodeID(LineCount) = TempString.Substring(TempString.IndexOf(":") + 1)
                                        ' The same pair is stored in both directions. Continuing
                                        ' the example, LookupByNodeID "SUB.5" returns "x1A", and
                                        ' LookupByHandle "x1A" returns "SUB.5".
                                        LookupByHandle(LineCount) = ReturnByNodeID(LineCount)
                                        ' ReturnByHandle takes the node ID without the "~"
                                        ' marker, like LookupByNodeID.
                                        ReturnByHandle(LineCount) = LookupByNodeID(LineCount)
                                        ' A leading "~" marks an MLI node. It is removed from both
                                        ' node-ID arrays so lookups use the bare ID, and the bare
                                        ' ID is added to MLINodeList. NoOfMLIFiles is simply the
                                        ' running count of such lines.
                                        If LookupByNodeID(LineCount).Substring(0, 1) = "~" Then
                                            LookupByNodeID(LineCount) = LookupByNodeID(LineCount).Substring(1)
                                            ReturnByHandle(LineCount) = LookupByNodeID(LineCount)
                                            MLINodeList(NoOfMLIFiles) = LookupByNodeID(LineCount)
                                            NoOfMLIFiles += 1
                                        End If
                                        LineCount += 1
                                        ' Growth happens only when LineCount passes the current
                                        ' upper bound, so at most one ReDim runs per two million
                                        ' lines.
                                        If LineCount > LookupByNodeID.GetUpperBound(0) Then
                                            ReDim Preserve LookupByNodeID(LineCount + 2000000), ReturnByNodeID(LineCount + 2000000), LookupByHandle(LineCount + 2000000), ReturnByHandle(LineCount + 2000000), MLINodeList(LineCount + 2000000)
                                        End If
                                    End If
                                Loop
                                sr.Close()
                                ' With no "~" lines, NoOfMLIFiles is 0, and ReDim to -1 leaves
                                ' MLINodeList as an empty array rather than Nothing.
                                ReDim Preserve MLINodeList(NoOfMLIFiles - 1)
                                ReDim Preserve LookupByNodeID(LineCount - 1), ReturnByNodeID(LineCount - 1), LookupByHandle(LineCount - 1), ReturnByHandle(LineCount - 1)
                                TDReadStatus = "Sorting Handle-NodeID Lookups"
                                ' Only the handle side is sorted here. The file was written in the
                                ' order of the already sorted LookupByNodeID, so once the "~"
                                ' markers are removed, the node-ID side reloads in sorted order.
                                QuickSort(LookupByHandle, 0, LineCount - 1, True, CompareOptions.LongThenString, ReturnByHandle)
                                ' The flag is set and the method returns, so none of the drawing
                                ' reads below run after a successful reload.
                                NodeAssociationComplete = True
                                TDReadStatus = ""
                                Exit Sub
                            End If
                        End If
                    End If
                Next
            End If

            'Read the FEM surfaces first; if the drawing fails to deliver them, reconnect and iterate the database instead
            Dim dwgpath As String = TD.ConnectConfig.DwgPathname
            ' ReopenTD records whether any bulk FEM read failed. Once it is True, the remaining
            ' bulk reads are skipped and all four FEM surface lists are rebuilt by iterating the
            ' drawing database instead.
            Dim ReopenTD As Boolean = False
            ' With this handler active, an exception in the next call jumps straight to the label
            ' with Err.Number set. On success, execution reaches the label anyway, with Err.Number
            ' still 0.
            On Error GoTo GetLinearQuadsALLEG
            TDReadStatus = "Reading All Linear Quads"
            LinearQuadsAll = TD.GetLinearQuads
GetLinearQuadsALLEG:
            ' On failure, a new ThermalDesktop connected to the same drawing path replaces TD for
            ' the rest of this method.
            If Err.Number > 0 Then
                ReopenTD = True
                TD = New OpenTDv63.ThermalDesktop
                TD.ConnectConfig.DwgPathname = dwgpath
                TD.Connect()
            End If
            ' Err is cleared after each step so that the next label's test sees only an error from
            ' its own call.
            Err.Clear()
            On Error GoTo GetQuadraticQuadsAllEG
            TDReadStatus = "Reading All Quadratics Quads"
            QuadQuadAll = TD.GetQuadraticQuads
GetQuadraticQuadsAllEG:
            If Err.Number > 0 Then
                ReopenTD = True
                TD = New OpenTDv63.ThermalDesktop
                TD.ConnectConfig.DwgPathname = dwgpath
                TD.Connect()
            End If
            Err.Clear()

            ' The linear-tri read is attempted only if both quad reads succeeded. After any
            ' reconnect, the iterator path below fills every list.
            If Not ReopenTD Then
                On Error GoTo GetLinearTriAllEG
                TDReadStatus = "Reading All Linear Tris"
                LinearTriAll = TD.GetLinearTris
GetLinearTriAllEG:
                If Err.Number > 0 Then
                    ReopenTD = True
                    TD = New OpenTDv63.ThermalDesktop
                    TD.ConnectConfig.DwgPathname = dwgpath
                    TD.Connect()
                End If
            End If
            Err.Clear()
            ' This handler is replaced on the next line whenever the quadratic-tri read runs, and
            ' is set again after that block.
            On Error GoTo ReopenAllEntities
            If Not ReopenTD Then
                ' Quadratic tris follow the same pattern as the reads above and are skipped once a
                ' reconnect has happened.
                On Error GoTo GetQuadtriAllEG
                TDReadStatus = "Reading All Quadratics Tris"
                QuadtriAll = TD.GetQuadraticTris
GetQuadtriAllEG:
                If Err.Number > 0 Then
                    ReopenTD = True
                    TD = New OpenTDv63.ThermalDesktop
                    TD.ConnectConfig.DwgPathname = dwgpath
                    TD.Connect()
                End If
                Err.Clear()
            End If
            ' From here on, an untrapped runtime error jumps to ReopenAllEntities, which reports
            ' ObjTypeIndex and ErrorHandle. This covers the database iteration and the per-type
            ' entity loop of the whole-model path.
            On Error GoTo ReopenAllEntities
            ' All four lists are recreated empty, so any entities read by bulk calls before the
            ' failure are not counted twice.
            If ReopenTD Then
                Dim DbIter As OpenTDv63.IDbIterator
                DbIter = TD.CreateDbIterator(True, True)
                LinearQuadsAll = New List(Of OpenTDv63.RadCAD.FEM.LinearQuad)
                LinearTriAll = New List(Of OpenTDv63.RadCAD.FEM.LinearTri)
                QuadQuadAll = New List(Of OpenTDv63.RadCAD.FEM.QuadraticQuad)
                QuadtriAll = New List(Of OpenTDv63.RadCAD.FEM.QuadraticTri)
                TDReadStatus = "Iterating on All Linear Quads and Tris"
                While Not (DbIter.Done)
                    ' The status text carries the current object's handle and type name, so a
                    ' stall or error can be tied to a specific object.
                    TDReadStatus = "Iterating on All Linear Quads and Tris (" & DbIter.DbObject.handle & "," & DbIter.DbObject.typename & ")"
                    ' Type names are compared in upper case. Objects of other types are passed
                    ' over, and DbIter.Step below advances the iterator for every object either
                    ' way.
                    Select Case DbIter.DbObject.typename.toupper
                        Case "RCLINEARQUAD2"
                            LinearQuadsAll.Add(TD.GetLinearQuad(DbIter.DbObject.Handle))
                        Case "RCLINEARTRI2"
                            LinearTriAll.Add(TD.GetLinearTri(DbIter.DbObject.Handle))
                        Case "RCQUADRATICQUAD2"
                            QuadQuadAll.Add(TD.GetQuadraticQuad(DbIter.DbObject.Handle))
                        Case "RCQUADRATICTRI2"
                            QuadtriAll.Add(TD.GetQuadraticTri(DbIter.DbObject.Handle))
                    End Select
                    DbIter.Step()
                End While
            End If
        End If
ReopenAllEntities:
        ' This label is reached both by falling through and by error jumps. A nonzero Err.Number
        ' means a step failed, and the message then replaces all further processing for this call.
        If Err.Number <> 0 Then
            MsgBox("Error in AssociateNodesWithSurfaceHandles: Index " & ObjTypeIndex & vbCrLf _
               & "Handle " & ErrorHandle & vbCrLf _
               & Err.Description)
        Else
            'loop through all types of entities
            For ObjTypeIndex = 1 To 22
                TDReadStatus = "Reading All ObjTypeIndex = " & ObjTypeIndex

                If IsNothing(Selection) Then
                    'Read entire model
                    NodeAssociationComplete = False
                    Select Case ObjTypeIndex
                        Case 0
                            CurrentEntitySetCol = TD.GetRectangles()
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetDisks())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetCylinders())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetCones())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetSpheres())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetParaboloids())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetToruses())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetEllipses())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetEllipsoids())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetEllipticCones())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetEllipticCylinders())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetOffsetParaboloids())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetParabolicTroughs())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetOgives())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetPolygons())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetScarfedCylinders())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetScarfedCones())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetMeshFDs())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetLinearTris())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetLinearQuads())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetQuadraticTris())
                            CurrentEntitySetCol = CurrentEntitySetCol.Union(TD.GetQuadraticQuads())
                        Case 1
                            TDReadStatus = "Reading All Rectangles"
                            CurrentEntitySetCol = TD.GetRectangles()
                            NoteString = "Rectangles"
                        Case 2
                            TDReadStatus = "Reading All Disks"
                            CurrentEntitySetCol = TD.GetDisks()
                            NoteString = "Disks"
                        Case 3
                            TDReadStatus = "Reading All Cylinders"
                            CurrentEntitySetCol = TD.GetCylinders()
                            NoteString = "Cylinders"
                        Case 4
                            TDReadStatus = "Reading All Cones"
                            CurrentEntitySetCol = TD.GetCones()
                            NoteString = "Cones"
                        Case 5
                            TDReadStatus = "Reading All Spheres"
                            CurrentEntitySetCol = TD.GetSpheres()
                            NoteString = "Spheres"
                        Case 6
                            TDReadStatus = "Reading All Paraboloids"
                            CurrentEntitySetCol = TD.GetParaboloids()
                            NoteString = "Paraboloids"
                        Case 7
                            TDReadStatus = "Reading All Toruses"
                            CurrentEntitySetCol = TD.GetToruses()
                            NoteString = "Toruses"
                        Case 8
                            TDReadStatus = "Reading All Ellipses"
                            CurrentEntitySetCol = TD.GetEllipses()
                            NoteString = "Ellipses"
                        Case 9
                            TDReadStatus = "Reading All Ellipsoids"
                            CurrentEntitySetCol = TD.GetEllipsoids()
                            NoteString = "Ellipsoids"
                        Case 10
                            TDReadStatus = "Reading All EllipticCones"
                            CurrentEntitySetCol = TD.GetEllipticCones()
                            NoteString = "EllipcticCones"
                        Case 11
                            TDReadStatus = "Reading All EllipticCylinders"
                            CurrentEntitySetCol = TD.GetEllipticCylinders()
                            NoteString = "EllipticCylinders"
                        Case 12
                            TDReadStatus = "Reading All Paraboloids"
                            CurrentEntitySetCol = TD.GetOffsetParaboloids()
                            NoteString = "OffsetParaboloids"
                        Case 13
                            TDReadStatus = "Reading All ParabolicTroughs"
                            CurrentEntitySetCol = TD.GetParabolicTroughs()
                            NoteString = "ParabolicTroughs"
                        Case 14
                            TDReadStatus = "Reading All Ogives"
                            CurrentEntitySetCol = TD.GetOgives()
                            NoteString = "Ogives"
                        Case 15
                            TDReadStatus = "Reading All Polygons"
                            CurrentEntitySetCol = TD.GetPolygons()
                            NoteString = "Polygons"
                        Case 16
                            TDReadStatus = "Reading All ScarfedCylinders"
                            CurrentEntitySetCol = TD.GetScarfedCylinders()
                            NoteString = "ScarfedCylinders"
                        Case 17
                            TDReadStatus = "Reading All ScarfedCones"
                            CurrentEntitySetCol = TD.GetScarfedCones()
                            NoteString = "ScarfedCones"
                        Case 18
                            TDReadStatus = "Reading All MeshFDs"
                            CurrentEntitySetCol = TD.GetMeshFDs()
                            NoteString = "MeshFDs"
                        ' Cases 19 and 20 fetch nothing here. The loop below reads LinearTriAll or
                        ' LinearQuadsAll, which were filled earlier either by bulk reads or by the
                        ' database iterator.
                        Case 19
                            NoteString = "LinearTris"
                        Case 20
                            NoteString = "LinearQuads"
                        Case 21
                            TDReadStatus = "Reading All QuadratricTris"
                            CurrentEntitySetCol = TD.GetQuadraticTris()
                            NoteString = "QuadraticTris"
                        Case 22
                            TDReadStatus = "Reading All QuadraticQuads"
                            CurrentEntitySetCol = TD.GetQuadraticQuads()
                            NoteString = "QuadraticQuads"
                    End Select

                    ' Since passes start at 1, this block runs once, on the first pass. Solids, FE
                    ' solids and the node-handle lookup are therefore built a single time.
                    If ObjTypeIndex <= 1 Then
                        'Read fdsolid entities
                        TDReadStatus = "Reading All FDSolidEntities"
                        ' LINQ Union joins the five solid families into one sequence and drops
                        ' duplicate items.
                        FDSolidEntitySetCol = TD.GetSolidBricks()
                        FDSolidEntitySetCol = FDSolidEntitySetCol.Union(TD.GetSolidCones())
                        FDSolidEntitySetCol = FDSolidEntitySetCol.Union(TD.GetSolidCylinders())
                        FDSolidEntitySetCol = FDSolidEntitySetCol.Union(TD.GetSolidSpheres())
                        FDSolidEntitySetCol = FDSolidEntitySetCol.Union(TD.GetSolidEllipsoids())

                        'Read fesolid entities
                        TDReadStatus = "Reading All FESolidEntities"
                        FESolidEntitySetCol = TD.GetLinearBricks()
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetLinearPyramids())
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetLinearTets())
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetLinearWedges())
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetQuadraticBricks())
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetQuadraticPyramids())
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetQuadraticTets())
                        FESolidEntitySetCol = FESolidEntitySetCol.Union(TD.GetQuadraticWedges())

                        'Read all nodes and populate sorted lookup by node handle
                        TDReadStatus = "Reading All Nodes"
                        ' NodeSetCol keeps every model node. The node pass after the entity loop
                        ' walks this same collection.
                        NodeSetCol = TD.GetNodes()

                        TDReadStatus = "Making Node-Handle Lookups (0%)"
                        ' Both arrays are sized exactly to the node count. An empty model gives
                        ' zero-length arrays.
                        NodeHandleLookup = New String(NodeSetCol.Count - 1) {}
                        NodeNameReturn = New String(NodeSetCol.Count - 1) {}
                        For i = 0 To NodeSetCol.Count - 1
                            ' The "x" prefix matches the key built from FE attached-node handles
                            ' later, so those BinarySearch calls compare like with like.
                            NodeHandleLookup(i) = "x" & NodeSetCol(i).Handle
                            TempNode = TD.GetNode(NodeSetCol(i).Handle)
                            ' The name is built as submodel name, a dot, then the numeric ID, for
                            ' example "WALL.12".
                            NodeNameReturn(i) = TempNode.Submodel.Name & "." & TempNode.Id.ToString
                            ' The two characters after "(" are read back as the last reported
                            ' percent, so the status is rewritten only after progress moves more
                            ' than one point past it. For example, with "(0%)", i = 30 of 1000
                            ' gives 3 > 1 and updates the status to 3%.
                            If 100 * i / NodeSetCol.Count > CInt(TDReadStatus.Substring(TDReadStatus.IndexOf("(") + 1, 2).Replace("%", "")) + 1 Then TDReadStatus = "Making Node-Handkle Lookups (" & CInt(100 * i / NodeSetCol.Count).ToString & "%)" & i.ToString
                        Next
                        TDReadStatus = "Sorting Node-Handle Lookups"
                        ' Names travel with their keys during sorting, so the index BinarySearch
                        ' returns in NodeHandleLookup also indexes the right name in
                        ' NodeNameReturn.
                        QuickSort(NodeHandleLookup, 0, NodeHandleLookup.GetUpperBound(0), True, CompareOptions.LongThenString, NodeNameReturn)
                    End If
                Else  'From Selection Set
                    TDReadStatus = "Reading Selection Set"
                    ' Selected entities are gathered into the same three entity sets used by the
                    ' whole-model path, so the processing code below serves both paths.
                    NodeSetCol.Clear()
                    'Iterate through selection to find nodes and RadCAD entities
                    For Each TDObject In Selection
                        ' Fresh lists are created on each pass because the first non-empty list
                        ' becomes the entity set itself. Clearing and reusing one list would empty
                        ' that set.
                        CurrentEntityList = New List(Of OpenTDv63.RadCAD.RcEntityData)
                        FDSolidEntityList = New List(Of OpenTDv63.RadCAD.FdSolid.RcFdSolidData)
                        FESolidEntityList = New List(Of OpenTDv63.RadCAD.FEM.RcSolidElement)
                        CurrentEntityList.Clear()
                        FDSolidEntityList.Clear()
                        FESolidEntityList.Clear()

                        ' Dispatch is by upper-case RawType. Selected nodes collect in TempNodeSet
                        ' for the final merge. An unrecognized type raises a message box and is
                        ' otherwise skipped.
                        Select Case TDObject.RawType.ToUpper
                            Case "RCRECTANGLE"
                                CurrentEntityList.Add(TD.GetRectangle(TDObject.Connection.Handle))
                            Case "RCDISK"
                                CurrentEntityList.Add(TD.GetDisk(TDObject.Connection.Handle))
                            Case "RCCYLINDER"
                                CurrentEntityList.Add(TD.GetCylinder(TDObject.Connection.Handle))
                            Case "RCCONE"
                                CurrentEntityList.Add(TD.GetCone(TDObject.Connection.Handle))
                            Case "RCSPHERE"
                                CurrentEntityList.Add(TD.GetSphere(TDObject.Connection.Handle))
                            Case "RCPARABOLOID"
                                CurrentEntityList.Add(TD.GetParaboloid(TDObject.Connection.Handle))
                            Case "RCTORUS"
                                CurrentEntityList.Add(TD.GetTorus(TDObject.Connection.Handle))
                            Case "RCELLIPSE"
                                CurrentEntityList.Add(TD.GetEllipse(TDObject.Connection.Handle))
                            Case "RCELLIPSOID"
                                CurrentEntityList.Add(TD.GetEllipsoid(TDObject.Connection.Handle))
                            Case "RCELLIPTICCONE"
                                CurrentEntityList.Add(TD.GetEllipticCone(TDObject.Connection.Handle))
                            Case "RCELLIPTICCYLINDER"
                                CurrentEntityList.Add(TD.GetEllipticCylinder(TDObject.Connection.Handle))
                            Case "RCOFFSETPARABOLOID"
                                CurrentEntityList.Add(TD.GetOffsetParaboloid(TDObject.Connection.Handle))
                            Case "RCPARABOLICTROUGH"
                                CurrentEntityList.Add(TD.GetParabolicTrough(TDObject.Connection.Handle))
                            Case "RCOGIVE"
                                CurrentEntityList.Add(TD.GetOgive(TDObject.Connection.Handle))
                            Case "RCPOLYGON"
                                CurrentEntityList.Add(TD.GetPolygon(TDObject.Connection.Handle))
                            Case "RCSCARFEDCYLINDER"
                                CurrentEntityList.Add(TD.GetScarfedCylinder(TDObject.Connection.Handle))
                            Case "RCSCARFEDCONE"
                                CurrentEntityList.Add(TD.GetScarfedCone(TDObject.Connection.Handle))
                            Case "RCMESHFD"
                                CurrentEntityList.Add(TD.GetMeshFD(TDObject.Connection.Handle))
                            Case "RCLINEARTRI2"
                                CurrentEntityList.Add(TD.GetLinearTri(TDObject.Connection.Handle))
                            Case "RCLINEARQUAD2"
                                CurrentEntityList.Add(TD.GetLinearQuad(TDObject.Connection.Handle))
                            Case "RCQUADRATICTRI"
                                CurrentEntityList.Add(TD.GetQuadraticTri(TDObject.Connection.Handle))
                            Case "RCQUADRATICQUAD"
                                CurrentEntityList.Add(TD.GetQuadraticQuad(TDObject.Connection.Handle))
                            Case "FDSOLIDBRICK"
                                FDSolidEntityList.Add(TD.GetSolidBrick(TDObject.Connection.Handle))
                            Case "FDSOLIDCONE"
                                FDSolidEntityList.Add(TD.GetSolidCone(TDObject.Connection.Handle))
                            Case "FDSOLIDCYLINDER"
                                FDSolidEntityList.Add(TD.GetSolidCylinder(TDObject.Connection.Handle))
                            Case "FDSOLIDSPHERE"
                                FDSolidEntityList.Add(TD.GetSolidSphere(TDObject.Connection.Handle))
                            Case "FDSOLIDELLIPSOID"
                                FDSolidEntityList.Add(TD.GetSolidEllipsoid(TDObject.Connection.Handle))
                            Case "RCLINEARBRICK2"
                                FESolidEntityList.Add(TD.GetLinearBrick(TDObject.Connection.Handle))
                            Case "RCLINEARPYRAMID2"
                                FESolidEntityList.Add(TD.GetLinearPyramid(TDObject.Connection.Handle))
                            Case "RCLINEARTET2"
                                FESolidEntityList.Add(TD.GetLinearTet(TDObject.Connection.Handle))
                            Case "RCLINEARWEDGE2"
                                FESolidEntityList.Add(TD.GetLinearWedge(TDObject.Connection.Handle))
                            Case "RCQUADRATICBRICK"
                                FESolidEntityList.Add(TD.GetQuadraticBrick(TDObject.Connection.Handle))
                            Case "RCQUADRATICPYRAMID"
                                FESolidEntityList.Add(TD.GetQuadraticPyramid(TDObject.Connection.Handle))
                            Case "RCQUADRATICTET"
                                FESolidEntityList.Add(TD.GetQuadraticTet(TDObject.Connection.Handle))
                            Case "RCQUADRATICWEDGE"
                                FESolidEntityList.Add(TD.GetQuadraticWedge(TDObject.Connection.Handle))
                            Case "RCNODE"
                                TempNodeSet.Add(TD.GetNode(TDObject.Connection.Handle))
                            Case Else
                                MsgBox(TDObject.RawType.ToUpper & " not handled")
                        End Select
                        If CurrentEntityList.Count <> 0 Then
                            ' The first hit makes the one-item list the set. Later hits append
                            ' that single item through LINQ Append, which builds a lazy chain that
                            ' Count enumerates each time it is called.
                            If IsNothing(CurrentEntitySetCol) OrElse CurrentEntitySetCol.Count = 0 Then
                                CurrentEntitySetCol = CurrentEntityList
                            Else
                                CurrentEntitySetCol = CurrentEntitySetCol.Append(CurrentEntityList(0))
                            End If
                        End If

                        If FDSolidEntityList.Count <> 0 Then
                            If IsNothing(FDSolidEntitySetCol) OrElse FDSolidEntitySetCol.Count = 0 Then
                                FDSolidEntitySetCol = FDSolidEntityList
                            Else
                                FDSolidEntitySetCol = FDSolidEntitySetCol.Append(FDSolidEntityList(0))
                            End If
                        End If
                        If FESolidEntityList.Count <> 0 Then
                            If IsNothing(FESolidEntitySetCol) OrElse FESolidEntitySetCol.Count = 0 Then
                                FESolidEntitySetCol = FESolidEntityList
                            Else
                                FESolidEntitySetCol = FESolidEntitySetCol.Append(FESolidEntityList(0))
                            End If
                        End If
                    Next
                    'Read all nodes and populate sorted lookup by node handle
                    NodeSetCol = TD.GetNodes()
                    ReDim NodeHandleLookup(NodeSetCol.Count - 1)
                    ReDim NodeNameReturn(NodeSetCol.Count - 1)
                    For i = 0 To NodeSetCol.Count - 1
                        NodeHandleLookup(i) = "x" & NodeSetCol(i).Handle
                        TempNode = TD.GetNode(NodeSetCol(i).Handle)
                        NodeNameReturn(i) = TempNode.Submodel.Name & "." & TempNode.Id.ToString
                    Next
                    ' Sorting here serves the same purpose as on the whole-model path: it keeps
                    ' keys and names aligned for BinarySearch.
                    QuickSort(NodeHandleLookup, 0, NodeHandleLookup.GetUpperBound(0), True, CompareOptions.LongThenString, NodeNameReturn)
                End If

                ' AndAlso binds tighter than OrElse, so there are three alternatives: pass 19 with
                ' linear tris, pass 20 with linear quads, or any non-empty current entity set.
                If ObjTypeIndex = 19 AndAlso Not IsNothing(LinearTriAll) AndAlso LinearTriAll.Count <> 0 OrElse
                   ObjTypeIndex = 20 AndAlso Not IsNothing(LinearQuadsAll) AndAlso LinearQuadsAll.Count <> 0 OrElse
                   Not IsNothing(CurrentEntitySetCol) AndAlso CurrentEntitySetCol.Count <> 0 Then
                    Dim LoopStart As Integer = 0
                    ' LoopEnd is used only for the percentage shown in TDReadStatus.
                    Dim LoopEnd As Integer = If(ObjTypeIndex = 19, LinearTriAll.Count,
                                    If(ObjTypeIndex = 20, LinearQuadsAll.Count, CurrentEntitySetCol.Count))
                    TDReadStatus = "Processing All " & NoteString & "(0%)"
                    ' IIf returns Object, so CurrentRCEntity is late bound. Members such as
                    ' TopNodeNames and UseTopMLI are resolved at run time on whichever entity type
                    ' is present.
                    For Each CurrentRCEntity In IIf(ObjTypeIndex = 19, LinearTriAll, IIf(ObjTypeIndex = 20, LinearQuadsAll, CurrentEntitySetCol))
                        TempObject = CurrentRCEntity
                        ' ErrorHandle always holds the entity currently being processed, so an
                        ' error message can name it.
                        ErrorHandle = CurrentRCEntity.handle
                        ' The arrays grow by a margin large enough for one entity's nodes. For
                        ' example, at UserNodeCount 30000 with an upper bound of 50000, 55000 >
                        ' 50000, so all three grow to 55001 slots.
                        If UserNodeCount + 25000 > ModelNodeList.GetUpperBound(0) Then  'Need to enlarge arrays
                            ReDim Preserve ModelNodeList(UserNodeCount + 25000)
                            ReDim Preserve ReturnModelSurfaceHandleList(UserNodeCount + 25000)
                            ReDim Preserve ModelSurfaceList(UserNodeCount + 25000)
                        End If
                        ' Each top-side node name is paired with this entity's handle. A node
                        ' shared by several entities therefore appears once per entity.
                        For Each CurrentNode In CurrentRCEntity.TopNodeNames
                            ModelNodeList(UserNodeCount) = CurrentNode
                            ModelSurfaceList(UserNodeCount) = "x" & CurrentRCEntity.Handle
                            UserNodeCount = UserNodeCount + 1
                        Next
                        ' When SameSideNumbering is 1, only the top names are recorded. Any other
                        ' value adds the bottom-side names as well.
                        If CurrentRCEntity.SameSideNumbering <> 1 Then
                            For Each CurrentNode In CurrentRCEntity.BotNodeNames
                                ModelNodeList(UserNodeCount) = CurrentNode
                                ModelSurfaceList(UserNodeCount) = "x" & CurrentRCEntity.Handle
                                UserNodeCount = UserNodeCount + 1
                            Next
                        End If

                        ' The submodel option picks where MLI names come from. With option 0, the
                        ' submodel comes from each source name and the offset is applied. With
                        ' option 1, a fixed submodel is used with no offset. With option 2, a
                        ' fixed submodel is used and the offset is added.
                        If CurrentRCEntity.UseTopMLI = 1 Then
                            Select Case CurrentRCEntity.TopInsulationNodeSubmodelIdOption
                                Case 0
                                    TempString = ""
                                    TempLong = CurrentRCEntity.TopMLINumOffset()
                                Case 1
                                    TempString = CurrentRCEntity.TopMLISubmodel.ToString()
                                    TempLong = 0
                                Case 2
                                    TempString = CurrentRCEntity.TopMLISubmodel.ToString
                                    TempLong = CurrentRCEntity.TopMLINumOffset()
                            End Select
                            ' An empty override list makes the MLI names derive from the entity's
                            ' own top node names.
                            If CurrentRCEntity.TopMLIOverride.Count = 0 Then
                                tmpMLISourceList = CurrentRCEntity.TopNodeNames
                            Else
                                tmpMLISourceList = CurrentRCEntity.TopMLIOverride
                            End If
                            For Each TempMLIString In tmpMLISourceList
                                'find submodel
                                If TempString = "" Then
                                    If TempMLIString.IndexOf(".") <> -1 Then
                                        CurrentMLINode = TempMLIString.Substring(0, TempMLIString.IndexOf(".")) & "."
                                    Else
                                        CurrentMLINode = ""
                                    End If
                                Else
                                    CurrentMLINode = TempString & "."
                                End If
                                'find node name
                                If CurrentMLINode <> "" Then
                                    ' With offset 0, the part after the dot is copied as is.
                                    ' Otherwise it must be an integer and gets the offset added,
                                    ' so "WALL.12" with offset 1000 becomes "WALL.1012". A name
                                    ' with a non-integer part is dropped.
                                    If TempLong = 0 Then
                                        CurrentMLINode = CurrentMLINode & TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)
                                    Else
                                        If IsInteger(TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)) Then
                                            CurrentMLINode = CurrentMLINode & (CLng(TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)) + TempLong).ToString
                                        Else
                                            CurrentMLINode = ""
                                        End If
                                    End If
                                End If
                                ' Each MLI name is paired with the entity handle in tmpMLIHandles,
                                ' kept index for index with tmpMLIList.
                                If CurrentMLINode <> "" Then
                                    tmpMLIList.Add(CurrentMLINode)
                                    tmpMLIHandles.Add("x" & CurrentRCEntity.Handle)
                                End If
                            Next
                        End If
                        ' The bottom side repeats the top-side MLI rules using the bottom
                        ' settings, the bottom override list and the bottom node names.
                        If CurrentRCEntity.UseBotMLI = 1 Then
                            Select Case CurrentRCEntity.BotInsulationNodeSubmodelIdOption
                                Case 0
                                    TempString = ""
                                    TempLong = CurrentRCEntity.BotMLINumOffset()
                                Case 1
                                    TempString = CurrentRCEntity.BotMLISubmodel.ToString()
                                    TempLong = 0
                                Case 2
                                    TempString = CurrentRCEntity.BotMLISubmodel.ToString
                                    TempLong = CurrentRCEntity.BotMLINumOffset()
                            End Select
                            If CurrentRCEntity.BotMLIOverride.Count = 0 Then
                                tmpMLISourceList = CurrentRCEntity.BotNodeNames
                            Else
                                tmpMLISourceList = CurrentRCEntity.BotMLIOverride
                            End If
                            For Each TempMLIString In tmpMLISourceList
                                'find submodel
                                If TempString = "" Then
                                    If TempMLIString.IndexOf(".") <> -1 Then
                                        CurrentMLINode = TempMLIString.Substring(0, TempMLIString.IndexOf(".")) & "."
                                    Else
                                        CurrentMLINode = ""
                                    End If
                                Else
                                    CurrentMLINode = TempString & "."
                                End If
                                'find node name
                                If CurrentMLINode <> "" Then
                                    If TempLong = 0 Then
                                        CurrentMLINode = CurrentMLINode & TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)
                                    Else
                                        If IsInteger(TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)) Then
                                            CurrentMLINode = CurrentMLINode & (CLng(TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)) + TempLong).ToString
                                        Else
                                            CurrentMLINode = ""
                                        End If
                                    End If
                                End If
                                If CurrentMLINode <> "" Then
                                    tmpMLIList.Add(CurrentMLINode)
                                    tmpMLIHandles.Add("x" & CurrentRCEntity.Handle)
                                End If
                            Next
                        End If
                        ' LoopStart counts processed entities and feeds the same "(NN%)" throttle
                        ' used for the node lookup.
                        LoopStart = LoopStart + 1
                        If LoopEnd > 0 AndAlso 100 * LoopStart / LoopEnd > CInt(TDReadStatus.Substring(TDReadStatus.IndexOf("(") + 1, 2).Replace("%", "")) + 1 Then 'percent found within brackets
                            TDReadStatus = "Processing All " & NoteString & "(" & CInt(100 * LoopStart / LoopEnd).ToString & "%)" & LoopStart
                        End If
                        TempObject = Nothing
                    Next
                End If
                ' The pass-1 test keeps solids from being processed again on later passes of a
                ' whole-model run.
                If Not IsNothing(FDSolidEntitySetCol) AndAlso FDSolidEntitySetCol.Count <> 0 And ObjTypeIndex <= 1 Then  'ObjTypeIndex <= 1 condition so only singles performed when selection set
                    'Loop though all solid entities and populate lookup list
                    TDReadStatus = "Processing All SolidEntities"
                    For Each CurrentSolidEntity In FDSolidEntitySetCol
                        TempObject = CurrentSolidEntity
                        ErrorHandle = CurrentSolidEntity.handle
                        If UserNodeCount + 25000 > ModelNodeList.GetUpperBound(0) Then  'Need to enlarge arrays
                            ReDim Preserve ModelNodeList(UserNodeCount + 25000)
                            ReDim Preserve ReturnModelSurfaceHandleList(UserNodeCount + 25000)
                            ReDim Preserve ModelSurfaceList(UserNodeCount + 25000)
                        End If
                        ' Every node of the solid maps to the solid's handle, whichever face it
                        ' lies on.
                        For Each CurrentNode In CurrentSolidEntity.NodeNames
                            ModelNodeList(UserNodeCount) = CurrentNode
                            ModelSurfaceList(UserNodeCount) = "x" & CurrentSolidEntity.Handle
                            UserNodeCount = UserNodeCount + 1
                        Next

                        'One MLI set per solid face (six)
                        For i = 0 To 5
                            ' The same three submodel/offset options as for surfaces apply, read
                            ' per face from MliSubmodelNames(i) and MliOffset(i).
                            Select Case CurrentSolidEntity.MliInsulationNodeSubmodelIdOption(i)
                                Case 0
                                    TempString = ""
                                    TempLong = CurrentSolidEntity.MliOffset(i)
                                Case 1
                                    TempString = CurrentSolidEntity.MliSubmodelNames(i)
                                    TempLong = 0
                                Case 2
                                    TempString = CurrentSolidEntity.MliSubmodelNames(i)
                                    TempLong = CurrentSolidEntity.MliOffset(i)
                            End Select

                            tmpMLISourceList = New List(Of String)
                            ' A nonzero UseFaceMli builds the source list from the face's own
                            ' nodes. Zero uses that face's MliOverrides entry instead, and an
                            ' empty entry adds nothing.
                            If CurrentSolidEntity.UseFaceMli(i) <> 0 Then
                                Select Case i
                                    Case 0 'x, y
                                        For j = 0 To (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownW.Boundaries.Count + 1) - 1
                                            tmpMLISourceList.Add(CurrentSolidEntity.NodeNames(j * (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1)))
                                        Next
                                    Case 1 'y, z
                                        For j = 0 To (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownW.Boundaries.Count + 1) - 1
                                            tmpMLISourceList.Add(CurrentSolidEntity.NodeNames(j * (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) + CurrentSolidEntity.BreakdownU.Boundaries.Count))
                                        Next
                                    Case 2 'z, x
                                        ' In the same 3×2×2 example, face 2 walks U in the outer
                                        ' loop and W in the inner loop at V = 0, giving 0, 6, 1,
                                        ' 7, 2, 8. Face 3 adds 3 for V at its maximum, giving 3,
                                        ' 9, 4, 10, 5, 11.
                                        For j = 0 To CurrentSolidEntity.BreakdownU.Boundaries.Count
                                            For k = 0 To CurrentSolidEntity.BreakdownW.Boundaries.Count
                                                tmpMLISourceList.Add(CurrentSolidEntity.NodeNames(k * (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) + j))
                                            Next
                                        Next
                                    Case 3 'z, x
                                        For j = 0 To CurrentSolidEntity.BreakdownU.Boundaries.Count
                                            For k = 0 To CurrentSolidEntity.BreakdownW.Boundaries.Count
                                                tmpMLISourceList.Add(CurrentSolidEntity.NodeNames(k * (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) + j + (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) * CurrentSolidEntity.BreakdownV.Boundaries.Count))
                                            Next
                                        Next
                                    Case 4 'y, x
                                        ' Face 4 is the W = 0 layer, which is the first nu·nv
                                        ' nodes: 0 through 5 in the example.
                                        For j = 0 To (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) - 1
                                            tmpMLISourceList.Add(CurrentSolidEntity.NodeNames(j))
                                        Next
                                    Case 5 'x, z
                                        ' Face 5 is the last layer read backwards from the final
                                        ' node: 11, 10, 9, 8, 7, 6 in the example.
                                        For j = 0 To (CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) - 1
                                            tmpMLISourceList.Add(CurrentSolidEntity.NodeNames((CurrentSolidEntity.BreakdownU.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownV.Boundaries.Count + 1) * (CurrentSolidEntity.BreakdownW.Boundaries.Count + 1) - 1 - j))
                                        Next
                                End Select
                            Else
                                tmpMLISourceList = CType(CurrentSolidEntity.MliOverrides(i), List(Of String))
                            End If
                            ' The names are built with exactly the surface MLI rules, so a given
                            ' option and offset produce the same node name from either kind of
                            ' entity.
                            For Each TempMLIString In tmpMLISourceList
                                'find submodel
                                If TempString = "" Then
                                    If TempMLIString.IndexOf(".") <> -1 Then
                                        CurrentMLINode = TempMLIString.Substring(0, TempMLIString.IndexOf(".")) & "."
                                    Else
                                        CurrentMLINode = ""
                                    End If
                                Else
                                    CurrentMLINode = TempString & "."
                                End If
                                'find node name
                                If CurrentMLINode <> "" Then
                                    If TempLong = 0 Then
                                        CurrentMLINode = CurrentMLINode & TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)
                                    Else
                                        If IsInteger(TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)) Then 'if offset number, then add offset
                                            CurrentMLINode = CurrentMLINode & (CLng(TempMLIString.Substring(TempMLIString.IndexOf(".") + 1)) + TempLong).ToString
                                        Else
                                            CurrentMLINode = ""
                                        End If
                                    End If
                                End If
                                'Add to MLI list
                                If CurrentMLINode <> "" Then
                                    tmpMLIList.Add(CurrentMLINode)
                                    tmpMLIHandles.Add("x" & CurrentSolidEntity.Handle)
                                End If
                            Next
                        Next
                        TempObject = Nothing
                    Next
                End If
                ' SolidFECount drives the percentage shown for the FE solid pass.
                SolidFECount = 0
                If Not IsNothing(FESolidEntitySetCol) AndAlso FESolidEntitySetCol.Count <> 0 And ObjTypeIndex <= 1 Then
                    TDReadStatus = "Processing All SolidFEs (0%)"
                    For Each CurrentSolidFE In FESolidEntitySetCol
                        TempObject = CurrentSolidFE
                        ErrorHandle = CurrentSolidFE.Handle
                        If UserNodeCount + 25000 > ModelNodeList.GetUpperBound(0) Then  'Need to enlarge arrays
                            ReDim Preserve ModelNodeList(UserNodeCount + 25000)
                            ReDim Preserve ReturnModelSurfaceHandleList(UserNodeCount + 25000)
                            ReDim Preserve ModelSurfaceList(UserNodeCount + 25000)
                        End If

                        ' Attached node handles are turned into "SUBMODEL.ID" through the sorted
                        ' handle lookup. Only a handle that is missing from it costs a direct
                        ' TD.GetNode call.
                        For Each FENodeID As String In CurrentSolidFE.AttachedNodeHandles
                            TempNodeHandle = "x" & FENodeID
                            NodeLookupIndex = BinarySearch(TempNodeHandle, NodeHandleLookup)
                            If NodeLookupIndex <> -1 Then
                                CurrentNodeHandle = NodeNameReturn(NodeLookupIndex)
                            Else
                                TempNode = TD.GetNode(FENodeID)
                                CurrentNodeHandle = TempNode.Submodel.Name & "." & TempNode.Id.ToString
                            End If
                            ModelNodeList(UserNodeCount) = CurrentNodeHandle
                            ' ErrorHandle still holds this element's handle from above, so it
                            ' serves as the surface key here.
                            ModelSurfaceList(UserNodeCount) = "x" & ErrorHandle
                            UserNodeCount = UserNodeCount + 1
                        Next
                        TempObject = Nothing
                        SolidFECount = SolidFECount + 1
                        If 100 * SolidFECount / FESolidEntitySetCol.Count > CInt(TDReadStatus.Substring(TDReadStatus.IndexOf("(") + 1, 2).Replace("%", "")) + 1 Then TDReadStatus = "Processing All SolidFEs (" & CInt(100 * SolidFECount / FESolidEntitySetCol.Count).ToString & "%)" & SolidFECount
                    Next
                End If

                ' A selection run stops after one pass.
                If Not IsNothing(Selection) Then Exit For
            Next 'next ObjTypeIndex

            ' After all passes, UserNodeCount is the total number of node/entity pairs. Trimming
            ' to it leaves no Nothing entries for the sort.
            ReDim Preserve ModelNodeList(UserNodeCount - 1)
            ReDim Preserve ReturnModelSurfaceHandleList(UserNodeCount - 1)
            ReDim Preserve ModelSurfaceList(UserNodeCount - 1)
            TDReadStatus = "Sorting ModelNodeList"
            ' ModelSurfaceList moves with the names. ReturnModelSurfaceHandleList is still empty
            ' at this point, which is why it is filled only after this sort, against the sorted
            ' order.
            QuickSort(ModelNodeList, 0, UserNodeCount - 1, True, CompareOptions.LongThenString, ModelSurfaceList)

            TDReadStatus = "Processing NodeID-Handles for Nodes"
            ' UserNodeCount is reused from here on to count user-defined nodes that no entity
            ' lists.
            UserNodeList = New String(1000) {}
            ReturnUserNodeHandleList = New String(1000) {}
            UserNodeCount = 0
            For Each TempNode In NodeSetCol
                If TempNode.UserDefined Then
                    ' The key is the upper-cased submodel text, a dot and the ID. It matches only
                    ' entity node names written in that same form.
                    CurrentNodeHandle = TempNode.Submodel.ToString.ToUpper & "." & TempNode.Id.ToString
                    ' BinarySearch returns one of possibly several equal entries. The scans down
                    ' and up fill the whole run. For example, a node on three surfaces has three
                    ' adjacent entries, and all three get the node's own handle.
                    CurrentModelNodeIndex = BinarySearch(CurrentNodeHandle, ModelNodeList)
                    If CurrentModelNodeIndex <> -1 Then
                        ReturnModelSurfaceHandleList(CurrentModelNodeIndex) = "x" & TempNode.Handle
                        i = 1
                        While CurrentModelNodeIndex - i >= 0 AndAlso ModelNodeList(CurrentModelNodeIndex - i) = CurrentNodeHandle
                            ReturnModelSurfaceHandleList(CurrentModelNodeIndex - i) = "x" & TempNode.Handle
                            i = i + 1
                        End While
                        i = 1
                        While CurrentModelNodeIndex + i <= ModelNodeList.GetUpperBound(0) AndAlso ModelNodeList(CurrentModelNodeIndex + i) = CurrentNodeHandle
                            ReturnModelSurfaceHandleList(CurrentModelNodeIndex + i) = "x" & TempNode.Handle
                            i = i + 1
                        End While
                    Else
                        'User node without a surface
                        UserNodeList(UserNodeCount) = TempNode.Submodel.ToString.ToUpper & "." & TempNode.Id.ToString
                        ReturnUserNodeHandleList(UserNodeCount) = "x" & TempNode.Handle
                        ' The array grows by 2000 once it is full.
                        UserNodeCount = UserNodeCount + 1
                        If UserNodeCount > UserNodeList.GetUpperBound(0) Then
                            ReDim Preserve UserNodeList(UserNodeCount + 2000)
                            ReDim Preserve ReturnUserNodeHandleList(UserNodeCount + 2000)
                        End If
                    End If
                Else
                    ' A node that is not user-defined is recorded only through the entities that
                    ' list it. If none list it, the node is left out.
                    CurrentNodeHandle = TempNode.Submodel.ToString.ToUpper & "." & TempNode.Id.ToString
                    CurrentModelNodeIndex = BinarySearch(CurrentNodeHandle, ModelNodeList)
                    If CurrentModelNodeIndex <> -1 Then
                        ReturnModelSurfaceHandleList(CurrentModelNodeIndex) = "x" & TempNode.Handle
                        i = 1
                        While CurrentModelNodeIndex - i >= 0 AndAlso ModelNodeList(CurrentModelNodeIndex - i) = CurrentNodeHandle
                            ReturnModelSurfaceHandleList(CurrentModelNodeIndex - i) = "x" & TempNode.Handle
                            i = i + 1
                        End While
                        i = 1
                        While CurrentModelNodeIndex + i <= ModelNodeList.GetUpperBound(0) AndAlso ModelNodeList(CurrentModelNodeIndex + i) = CurrentNodeHandle
                            ReturnModelSurfaceHandleList(CurrentModelNodeIndex + i) = "x" & TempNode.Handle
                            i = i + 1
                        End While
                    End If
                End If
            Next
            ' When no user nodes were found, UserNodeList keeps its 1001 Nothing slots. The test
            ' on UserNodeList(0) below relies on that.
            If UserNodeCount > 0 Then
                ReDim Preserve UserNodeList(UserNodeCount - 1), ReturnUserNodeHandleList(UserNodeCount - 1)
            End If
            'Grab all MLI nodes
            TDReadStatus = "Processing NodeID-Handles for MLI"
            ' MLI names are sorted with their handles so that duplicates sit together for the
            ' de-duplication that follows.
            If tmpMLIList.Count > 0 Then
                tmpMLINodeList = New String(tmpMLIList.Count - 1) {}
                tmpMLINodeList = tmpMLIList.ToArray
                tmpMLIHandleList = tmpMLIHandles.ToArray
                QuickSort(tmpMLINodeList, 0, tmpMLINodeList.GetUpperBound(0), True, CompareOptions.LongThenString, tmpMLIHandleList)
            End If
            If IsNothing(Selection) Then
                'Make master Node-Surface Handle List
                If IsNothing(tmpMLINodeList) OrElse tmpMLINodeList.GetUpperBound(0) < 0 Then
                    ' Capacity covers two model blocks, the user nodes and the MLI names. Upper
                    ' bounds are counts minus one, so the +10 absorbs the difference. For example,
                    ' 100 model entries, 5 user nodes and 20 MLI names give 198+4+19+10 = 231
                    ' slots, against 225 needed.
                    ReDim LookupByNodeID(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + 10)
                    ReDim LookupByHandle(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + 10)
                    ReDim ReturnByNodeID(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + 10)
                    ReDim ReturnByHandle(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + 10)
                Else
                    ReDim LookupByNodeID(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + tmpMLINodeList.GetUpperBound(0) + 10)
                    ReDim LookupByHandle(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + tmpMLINodeList.GetUpperBound(0) + 10)
                    ReDim ReturnByNodeID(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + tmpMLINodeList.GetUpperBound(0) + 10)
                    ReDim ReturnByHandle(ModelNodeList.GetUpperBound(0) * 2 + UserNodeList.GetUpperBound(0) + tmpMLINodeList.GetUpperBound(0) + 10)
                End If
                TDReadStatus = "Making NodeID-Handle Lookups for Nodes"
                UserNodeCount = 0
                ' Block one pairs each listed node name with the node's own handle, in both
                ' directions.
                For i = 0 To ModelNodeList.GetUpperBound(0)
                    LookupByNodeID(UserNodeCount) = ModelNodeList(i)
                    ReturnByNodeID(UserNodeCount) = ReturnModelSurfaceHandleList(i)
                    LookupByHandle(UserNodeCount) = ReturnModelSurfaceHandleList(i)
                    ReturnByHandle(UserNodeCount) = ModelNodeList(i)
                    UserNodeCount = UserNodeCount + 1
                Next
                ' Block two adds user nodes that no entity lists. Without it, those nodes would
                ' have no lookup entry at all.
                If Not IsNothing(UserNodeList(0)) Then
                    TDReadStatus = "Making NodeID-Handle Lookups for User Nodes"
                    For i = 0 To UserNodeList.GetUpperBound(0)
                        LookupByNodeID(UserNodeCount) = UserNodeList(i)
                        ReturnByNodeID(UserNodeCount) = ReturnUserNodeHandleList(i)
                        LookupByHandle(UserNodeCount) = ReturnUserNodeHandleList(i)
                        ReturnByHandle(UserNodeCount) = UserNodeList(i)
                        UserNodeCount = UserNodeCount + 1
                    Next
                End If
                TDReadStatus = "Making NodeID-Handle Lookups for Surfaces"
                ' Block three repeats the model names, this time paired with the handles of the
                ' entities that carry them. A node ID can therefore return several handles.
                For i = 0 To ModelNodeList.GetUpperBound(0)
                    LookupByNodeID(UserNodeCount) = ModelNodeList(i)
                    ReturnByNodeID(UserNodeCount) = ModelSurfaceList(i)
                    LookupByHandle(UserNodeCount) = ModelSurfaceList(i)
                    ReturnByHandle(UserNodeCount) = ModelNodeList(i)
                    UserNodeCount = UserNodeCount + 1
                Next

                TDReadStatus = "Making NodeID-Handle Lookups for MLI"
                ' Block four adds MLI names with their entity handles, and MLINodeList receives a
                ' copy of the sorted names.
                If Not IsNothing(tmpMLINodeList) AndAlso Not tmpMLINodeList.GetUpperBound(0) < 0 Then
                    ReDim MLINodeList(tmpMLINodeList.GetUpperBound(0))
                    For i = 0 To tmpMLINodeList.GetUpperBound(0)
                        LookupByNodeID(UserNodeCount) = tmpMLINodeList(i)
                        ReturnByNodeID(UserNodeCount) = tmpMLIHandleList(i)
                        LookupByHandle(UserNodeCount) = tmpMLIHandleList(i)
                        ReturnByHandle(UserNodeCount) = tmpMLINodeList(i)
                        MLINodeList(i) = tmpMLINodeList(i)
                        UserNodeCount = UserNodeCount + 1
                    Next
                End If
                ' The arrays are trimmed to the number of filled entries, so neither sort sees
                ' spare Nothing slots.
                ReDim Preserve LookupByNodeID(UserNodeCount - 1), ReturnByNodeID(UserNodeCount - 1), LookupByHandle(UserNodeCount - 1), ReturnByHandle(UserNodeCount - 1)
                TDReadStatus = "Sorting LookupByNode"
                ' Each side is sorted on its own key with its companion. After this, an index in
                ' LookupByNodeID no longer matches the same index in LookupByHandle.
                MergeSort(LookupByNodeID, 0, UserNodeCount - 1, True, CompareOptions.LongThenString, , , ReturnByNodeID)
                TDReadStatus = "Sorting LookupByHandle"
                MergeSort(LookupByHandle, 0, UserNodeCount - 1, True, CompareOptions.LongThenString, , , ReturnByHandle)
                If Not IsNothing(tmpMLINodeList) AndAlso Not tmpMLINodeList.GetUpperBound(0) < 0 Then
                    TDReadStatus = "Identifying MLI nodes in Lookups"
                    ' Sorting followed by an in-place compaction keeps one copy of each name. For
                    ' example, A.1, A.1, A.2 leaves j at 1 and the list as A.1, A.2. A single name
                    ' skips the loop and stays.
                    QuickSort(MLINodeList, 0, MLINodeList.GetUpperBound(0), True, CompareOptions.LongThenString)
                    j = 0
                    For i = 1 To MLINodeList.GetUpperBound(0)
                        If Not MLINodeList(i) = MLINodeList(j) Then j = j + 1 : MLINodeList(j) = MLINodeList(i)
                    Next
                    ReDim Preserve MLINodeList(j)
                End If
                ' The list file sits beside the drawing and shares its base name, so model.dwg
                ' gives model_NodeHandle.lst.
                Dim NodeListFileName As String = Path.Combine(Path.GetDirectoryName(TD.ConnectConfig.DwgPathname.ToString), Path.GetFileNameWithoutExtension(TD.ConnectConfig.DwgPathname.ToString) & "_NodeHandle.lst")
                If SaveMLIAssociationsToTD Then
                    ' The writer's False argument is passed on each save, so the list file is
                    ' rebuilt from scratch.
                    Dim sw As New Common.StreamWriterPlus(NodeListFileName, False)
                    'Write results to a file and store its path in the drawing notes
                    'MLI nodes are marked with "~"
                    TDReadStatus = "Storing Node-Handle Lookups in File (0%)"
                    TempString = ""
                    For j = 0 To LookupByNodeID.GetUpperBound(0)
                        ' Consecutive entries with the same ID and the same return value are
                        ' written only once.
                        If j > 0 Then 'Skip duplicates of the previous entry
                            If LookupByNodeID(j) = LookupByNodeID(j - 1) AndAlso ReturnByNodeID(j) = ReturnByNodeID(j - 1) Then Continue For
                        End If
                        If TempString = "" Then
                            ' MLINodeList must be sorted and de-duplicated here, because the "~"
                            ' marker depends on BinarySearch finding the ID in it.
                            If BinarySearch(LookupByNodeID(j), MLINodeList) <> -1 Then
                                TempString = "~" & LookupByNodeID(j) & ":" & ReturnByNodeID(j)
                            Else
                                TempString = LookupByNodeID(j) & ":" & ReturnByNodeID(j)
                            End If
                        Else
                            If BinarySearch(LookupByNodeID(j), MLINodeList) <> -1 Then
                                TempString = TempString & vbNewLine & "~" & LookupByNodeID(j) & ":" & ReturnByNodeID(j)
                            Else
                                TempString = TempString & vbNewLine & LookupByNodeID(j) & ":" & ReturnByNodeID(j)
                            End If
                        End If

                        sw.WriteLine(TempString)
                        TempString = ""
                        ' The progress reuses the bracketed-percent throttle, this time dividing
                        ' by the upper bound of the lookup.
                        If 100 * j / LookupByNodeID.GetUpperBound(0) > CInt(TDReadStatus.Substring(TDReadStatus.IndexOf("(") + 1, 2).Replace("%", "")) + 1 Then TDReadStatus = "Storing Node-Handle Lookups in TD (" & CInt(100 * j / LookupByNodeID.GetUpperBound(0)).ToString & "%)" & j.ToString
                    Next
                    sw.Close()
                    If TDNotes.Titles.Count > 0 Then
                        ' When no title matches, the For counter ends one past the last index. For
                        ' example, with three notes and no match, j = 3, which triggers the add
                        ' below.
                        For j = 0 To TDNotes.Titles.Count - 1
                            If TDNotes.Titles(j) = "TARP_MLI" Then
                                TDNotes.Texts(j) = NodeListFileName
                                Exit For
                            End If
                        Next
                        If j = TDNotes.Titles.Count Then
                            TDNotes.Titles.Add("TARP_MLI")
                            TDNotes.Texts.Add(NodeListFileName)
                        End If
                    Else
                        TDNotes.Titles.Add("TARP_MLI")
                        TDNotes.Texts.Add(NodeListFileName)
                    End If
                    ' Update commits the note change to the drawing, and SaveAs writes the drawing
                    ' to its own path so the note persists for later reloads.
                    TDNotes.Update()
                    TD.SaveAs(TD.ConnectConfig.DwgPathname)
                End If
                ' This marks the whole-model lookups as ready, for the same flag a successful
                ' reload sets.
                NodeAssociationComplete = True
            Else
                If IsNothing(tmpMLINodeList) OrElse tmpMLINodeList.GetUpperBound(0) < 0 Then
                    ' The selection path uses only the two model blocks plus MLI. No user-node
                    ' block is added, so capacity is 2·model + MLI + 10.
                    ReDim LineNodeMasterNodeList(ModelNodeList.GetUpperBound(0) * 2 + 10)
                    ReDim LineNodeMasterSurfaceHandleList(ModelNodeList.GetUpperBound(0) * 2 + 10)
                    ReDim ReturnLineNodeMasterNodeHandleList(ModelNodeList.GetUpperBound(0) * 2 + 10)
                    ReDim ReturnLineNodeMasterSurfaceList(ModelNodeList.GetUpperBound(0) * 2 + 10)
                Else
                    ReDim LineNodeMasterNodeList(ModelNodeList.GetUpperBound(0) * 2 + tmpMLINodeList.GetUpperBound(0) + 10)
                    ReDim LineNodeMasterSurfaceHandleList(ModelNodeList.GetUpperBound(0) * 2 + tmpMLINodeList.GetUpperBound(0) + 10)
                    ReDim ReturnLineNodeMasterNodeHandleList(ModelNodeList.GetUpperBound(0) * 2 + tmpMLINodeList.GetUpperBound(0) + 10)
                    ReDim ReturnLineNodeMasterSurfaceList(ModelNodeList.GetUpperBound(0) * 2 + tmpMLINodeList.GetUpperBound(0) + 10)
                    ' LocalMLINodelist is sized again in the MLI block below, before it is filled.
                    ReDim LocalMLINodelist(tmpMLINodeList.GetUpperBound(0))
                End If
                UserNodeCount = 0
                For i = 0 To ModelNodeList.GetUpperBound(0)
                    ' As on the whole-model path, the first block pairs names with node handles
                    ' and the second with entity handles.
                    LineNodeMasterNodeList(UserNodeCount) = ModelNodeList(i)
                    ReturnLineNodeMasterNodeHandleList(UserNodeCount) = ReturnModelSurfaceHandleList(i)
                    LineNodeMasterSurfaceHandleList(UserNodeCount) = ReturnModelSurfaceHandleList(i)
                    ReturnLineNodeMasterSurfaceList(UserNodeCount) = ModelNodeList(i)
                    UserNodeCount = UserNodeCount + 1
                Next
                For i = 0 To ModelNodeList.GetUpperBound(0)
                    LineNodeMasterNodeList(UserNodeCount) = ModelNodeList(i)
                    ReturnLineNodeMasterNodeHandleList(UserNodeCount) = ModelSurfaceList(i)
                    LineNodeMasterSurfaceHandleList(UserNodeCount) = ModelSurfaceList(i)
                    ReturnLineNodeMasterSurfaceList(UserNodeCount) = ModelNodeList(i)
                    UserNodeCount = UserNodeCount + 1
                Next
                If Not IsNothing(tmpMLINodeList) AndAlso Not tmpMLINodeList.GetUpperBound(0) < 0 Then
                    ReDim LocalMLINodelist(tmpMLINodeList.GetUpperBound(0))
                    For i = 0 To tmpMLINodeList.GetUpperBound(0)
                        LineNodeMasterNodeList(UserNodeCount) = tmpMLINodeList(i)
                        ReturnLineNodeMasterNodeHandleList(UserNodeCount) = tmpMLIHandleList(i)
                        LineNodeMasterSurfaceHandleList(UserNodeCount) = tmpMLIHandleList(i)
                        ReturnLineNodeMasterSurfaceList(UserNodeCount) = tmpMLINodeList(i)
                        LocalMLINodelist(i) = tmpMLINodeList(i)
                        UserNodeCount = UserNodeCount + 1
                    Next
                End If

                If Not IsNothing(tmpMLINodeList) AndAlso Not tmpMLINodeList.GetUpperBound(0) < 0 Then
                    ' Sorting and compacting in place leaves one copy of each selected MLI name,
                    ' as with MLINodeList.
                    QuickSort(LocalMLINodelist, 0, LocalMLINodelist.GetUpperBound(0), True, CompareOptions.LongThenString)
                    j = 0
                    For i = 1 To LocalMLINodelist.GetUpperBound(0)
                        If Not LocalMLINodelist(i) = LocalMLINodelist(j) Then j = j + 1 : LocalMLINodelist(j) = LocalMLINodelist(i)
                    Next
                    ReDim Preserve LocalMLINodelist(j)
                End If
                ' The trim to UserNodeCount entries drops the spare slots left by the +10 margin.
                ReDim Preserve LineNodeMasterNodeList(UserNodeCount - 1), ReturnLineNodeMasterNodeHandleList(UserNodeCount - 1), LineNodeMasterSurfaceHandleList(UserNodeCount - 1), ReturnLineNodeMasterSurfaceList(UserNodeCount - 1)
                'Add the entries of the selection set to the local lookups
                Dim NewEntryCount As Integer = 0
                ' The first selection adopts the new arrays directly. Later selections merge into
                ' the existing Local* arrays, which were sorted at the end of the previous call.
                If IsNothing(LocalLookupByHandle) Then
                    LocalLookupByHandle = LineNodeMasterSurfaceHandleList
                    LocalReturnByHandle = ReturnLineNodeMasterSurfaceList
                    LocalLookupByNodeID = LineNodeMasterNodeList
                    LocalReturnByNodeID = ReturnLineNodeMasterNodeHandleList
                Else
                    ' TempLocalLength marks the end of the old, sorted portion. BinarySearch is
                    ' limited to that range, so newly appended rows are never searched.
                    Dim TempLocalLength As Integer = LocalLookupByNodeID.GetUpperBound(0)
                    ReDim Preserve LocalLookupByNodeID(LocalLookupByNodeID.GetUpperBound(0) + LineNodeMasterNodeList.GetUpperBound(0) + 1), LocalReturnByNodeID(LocalReturnByNodeID.GetUpperBound(0) + LineNodeMasterNodeList.GetUpperBound(0) + 1), LocalLookupByHandle(LocalLookupByHandle.GetUpperBound(0) + LineNodeMasterNodeList.GetUpperBound(0) + 1), LocalReturnByHandle(LocalReturnByHandle.GetUpperBound(0) + LineNodeMasterNodeList.GetUpperBound(0) + 1)
                    For i = 0 To LineNodeMasterSurfaceHandleList.GetUpperBound(0)
                        ' A row is appended only if its handle is not already present in the old
                        ' lookup. For example, a surface handle merged by an earlier selection
                        ' adds nothing the second time.
                        j = BinarySearch(LineNodeMasterSurfaceHandleList(i), LocalLookupByHandle, , , TempLocalLength)
                        If j = -1 Then
                            NewEntryCount = NewEntryCount + 1
                            LocalLookupByNodeID(TempLocalLength + NewEntryCount) = LineNodeMasterNodeList(i)
                            LocalReturnByNodeID(TempLocalLength + NewEntryCount) = ReturnLineNodeMasterNodeHandleList(i)
                            LocalLookupByHandle(TempLocalLength + NewEntryCount) = ReturnLineNodeMasterNodeHandleList(i)
                            LocalReturnByHandle(TempLocalLength + NewEntryCount) = LineNodeMasterNodeList(i)
                        End If
                    Next
                    ' The arrays are trimmed to the old length plus the rows actually added.
                    ReDim Preserve LocalLookupByNodeID(TempLocalLength + NewEntryCount), LocalReturnByNodeID(TempLocalLength + NewEntryCount), LocalLookupByHandle(TempLocalLength + NewEntryCount), LocalReturnByHandle(TempLocalLength + NewEntryCount)
                    UserNodeCount = LocalReturnByHandle.GetUpperBound(0) + 1
                End If
                ' Nodes that were selected directly are appended in both directions, node ID to
                ' handle and handle to node ID. This happens whether or not an entity already
                ' listed them.
                If TempNodeSet.Count > 0 Then
                    'add selected nodes not covered by entities
                    j = LocalLookupByNodeID.GetUpperBound(0) + 1
                    ReDim Preserve LocalLookupByNodeID(LocalLookupByNodeID.GetUpperBound(0) + TempNodeSet.Count)
                    ReDim Preserve LocalLookupByHandle(LocalLookupByHandle.GetUpperBound(0) + TempNodeSet.Count)
                    ReDim Preserve LocalReturnByNodeID(LocalReturnByNodeID.GetUpperBound(0) + TempNodeSet.Count)
                    ReDim Preserve LocalReturnByHandle(LocalReturnByHandle.GetUpperBound(0) + TempNodeSet.Count)
                    For i = 0 To TempNodeSet.Count - 1
                        LocalLookupByNodeID(j + i) = TempNodeSet(i).Submodel.ToString.ToUpper & "." & TempNodeSet(i).Id.ToString
                        LocalReturnByNodeID(j + i) = "x" & TempNodeSet(i).Handle.ToString

                        LocalReturnByHandle(j + i) = TempNodeSet(i).Submodel.ToString.ToUpper & "." & TempNodeSet(i).Id.ToString
                        LocalLookupByHandle(j + i) = "x" & TempNodeSet(i).Handle.ToString
                    Next
                    UserNodeCount = LocalReturnByHandle.GetUpperBound(0) + 1
                End If
                'Sort All
                QuickSort(LocalLookupByNodeID, 0, UserNodeCount - 1, True, CompareOptions.LongThenString, LocalReturnByNodeID)
                QuickSort(LocalLookupByHandle, 0, UserNodeCount - 1, True, CompareOptions.LongThenString, LocalReturnByHandle)
            End If
            ' An empty status marks the end of processing for whichever path ran.
            TDReadStatus = ""
        End If
    End Sub
#End Region

End Module
End Namespace
