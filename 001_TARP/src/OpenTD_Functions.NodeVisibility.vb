' Shows or hides the Thermal Desktop surfaces tied to a list of node ids given as "set.number"
' strings. Both routines first gather surface handles. Before node association is complete they
' read the Local lookup pair and also take the conic and element handles attached to matching
' nodes from TD.GetNodes; afterwards they read only the main lookup pair. The handles are sorted
' and de-duplicated, then either selected and toggled with rcvison/rcvisoff (optionally isolated)
' or, in the function, passed to DisplayOnly on a late-bound OpenTDv232 connection to the same
' drawing. Both depend on shared module state: NodeAssociationComplete, the lookup arrays and
' OpenTDPath.
Imports OpenTDv63

Imports System.Math
Imports System.IO
Imports System.IO.Compression.ZipFile
Imports System.IO.Compression.ZipArchiveEntry
Imports System.IO.Compression
Imports System.Windows
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.FileIO
Imports SearchOption = Microsoft.VisualBasic.FileIO.SearchOption
Imports OpenTDv63.Utility
Imports TARP.ReturnLocalizedKeyword

Namespace TARP
Partial Module OpenTD_Functions
#Region "Background Processing"

    Sub TurnVisibilityOnOfSelectedNodes(ByVal TD As ThermalDesktop, ByVal Nodelist() As String, Optional ByVal VisOn As Boolean = True, Optional ByVal Isolate As Boolean = False)
        ' Purpose: Turn the visibility of the surfaces associated with a list of node ids on or off
        ' Inputs: 
        '    TD As ThermalDesktop: The main ThermalDesktop object from Thermal Desktop that was spawned in the calling method
        '    Nodelist As string(): An array of strings containing node ids that need to be looked up and turned on or off
        '    VisOn: True if the desired visibility is "ON" False if the desired visibility is "OFF"
        '    Isolate: True if the selection process should use isolate, false if not (only applies if VisOn is True)
        ' Outputs: none
        ' Dependencies: OpenTDv63
        Dim SurfList As New List(Of String)
        Dim SortedSurfList As New List(Of String)
        Dim AllNodes As List(Of Node) = TD.GetNodes
        Dim Node As Node
        Dim ConicHandles As String
        Dim ObjectHandles As List(Of String)
        Dim AttachedObjectType As List(Of EntityDescriptor)
        Dim NotFoundNodes As String = ""
        Dim NotFoundNodesList() As String
        Dim NodeSet As String
        Dim NodeNumber As Long
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' Before association, handles come from the Local lookup pair plus a live query of TD's
        ' nodes, and unmatched ids are reported. Afterwards only the association arrays are
        ' consulted and nothing is reported as missing.
        If NodeAssociationComplete = False Then
            For i = 0 To Nodelist.GetUpperBound(0)
                ' BinarySearch returns -1 on a miss. On a hit it may land anywhere inside a run of
                ' equal keys, so the two loops below walk back to the run's first entry and then
                ' forward over every match. For example, keys A,B,B,B,C with a hit at index 2 back
                ' up to 1 and collect indices 1 to 3.
                j = BinarySearch(Nodelist(i), LocalLookupByNodeID)
                If j <> -1 Then
                    Do While j > 0 'check for previous matches on this key (because key matches must be contiguous)
                        If LocalLookupByNodeID(j - 1) = Nodelist(i) Then
                            j -= 1
                        Else
                            Exit Do
                        End If
                    Loop
                    Do While j <= LocalLookupByNodeID.GetUpperBound(0) 'process all keys that match the current target
                        If LocalLookupByNodeID(j) = Nodelist(i) Then
                            ' Every lowercase "x" is stripped from the stored handle before it
                            ' joins the list.
                            SurfList.Add(LocalReturnByNodeID(j).Replace("x", ""))
                            j += 1
                        Else
                            Exit Do
                        End If
                    Loop
                End If
                Dim CurrentSet As List(Of Node)
                ' Each id must have the form "set.number"; "MAIN.12" gives set "MAIN" and number
                ' 12. An id without a dot makes IndexOf return -1 and Substring throw, and a
                ' non-numeric tail makes CLng throw.
                NodeSet = Nodelist(i).Substring(0, Nodelist(i).IndexOf("."))
                NodeNumber = CLng(Nodelist(i).Substring(Nodelist(i).IndexOf(".") + 1))
                CurrentSet = Nothing
                ' The node query runs even when the lookup arrays already produced handles, so
                ' both sources can add the same handle; the sort-and-dedupe step later removes
                ' such repeats.
                CurrentSet = (From nd As Node In AllNodes Where nd.Set = NodeSet And nd.ID = NodeNumber).ToList
                If CurrentSet.Count = 0 Then
                    ' j is still -1 only when the lookup search missed, so an id is reported only
                    ' if neither the lookup arrays nor the node query found it.
                    If j = -1 Then
                        NotFoundNodes = NotFoundNodes & "|" & Nodelist(i)
                    End If
                Else
                    For Each Node In CurrentSet
                        ' Conic handles are added as-is, while attached objects are filtered by
                        ' type below.
                        SurfList.AddRange(Node.AttachedConicsHandles)
                        If Node.AttachedObjectHandles.Count > 0 Then
                            ' Types are paired with handles by the shared index k, so this relies
                            ' on GetEntityTypes returning one descriptor per handle in the same
                            ' order.
                            AttachedObjectType = TD.GetEntityTypes(Node.AttachedObjectHandles)
                            For k = 0 To AttachedObjectType.Count - 1
                                Select Case AttachedObjectType(k).RawType.ToString.ToUpper
                                    ' Only these twelve linear and quadratic element types are
                                    ' added as surfaces; any other attached object type is
                                    ' skipped.
                                    Case "RCLINEARBRICK2", "RCLINEARPYRAMID2", "RCLINEARTET2", "RCLINEARWEDGE2", "RCQUADRATICBRICK2", "RCQUADRATICPYRAMID2", "RCQUADRATICTET2", "RCQUADRATICWEDGE2", "RCLINEARTRI2", "RCLINEARQUAD2", "RCQUADRATICTRI2", "RCQUADRATICQUAD2"
                                        SurfList.Add(Node.AttachedObjectHandles(k))
                                End Select
                            Next
                        End If
                    Next
                End If
            Next
            If NotFoundNodes <> "" Then
                ' NotFoundNodes begins with a separator, so element 0 of the split is empty and
                ' prints as a blank entry line.
                NotFoundNodesList = Split(NotFoundNodes, "|")
                NotFoundNodes = "Some nodes were not found in the model...these may be MLI nodes" & vbCrLf & "for which no surface can be uniquely indentified or nodes that" & vbCrLf & "do not exist in this model.  These include:"
                For i = 0 To NotFoundNodesList.GetUpperBound(0)
                    NotFoundNodes = NotFoundNodes & vbCrLf & "  " & NotFoundNodesList(i)
                    ' Listing stops after index 9 and summarises the rest. With 13 split elements
                    ' (upper bound 12) it prints ten entries, then "and 3 others".
                    If i = 9 Then
                        NotFoundNodes = NotFoundNodes & vbCrLf & " and " & (NotFoundNodesList.GetUpperBound(0) - 9).ToString & " others"
                        Exit For
                    End If
                Next
                MsgBox(NotFoundNodes)
            End If
            ' Leaving here keeps the current selection and visibility unchanged.
            If SurfList.Count = 0 Then
                MsgBox("No associated surface handles for any of these nodes...you may need to re-enable Loading of All entities on TD connections")
                Exit Sub
            End If
            ' Sorting brings equal handles together, so one pass that compares each handle with
            ' the last kept entry removes duplicates. For example, B,A,B sorts to A,B,B and
            ' reduces to A,B.
            SurfList.Sort()
            SortedSurfList.Add(SurfList(0))
            For i = 1 To SurfList.Count - 1
                If SurfList(i) <> SortedSurfList.Last Then SortedSurfList.Add(SurfList(i)) 'eliminate duplicates
            Next
            ' The handles are selected first because the rcvison/rcvisoff commands act on the
            ' current selection.
            TD.SetSelection(SortedSurfList)
            If VisOn = True Then
                TD.SendCommand("rcvison ")
            Else
                TD.SendCommand("rcvisoff ")
            End If
            ' The selection is set again so that isolateobjects acts on the same handles after the
            ' visibility command has run.
            TD.SetSelection(SortedSurfList)
            ' Isolate has no effect when VisOn is False.
            If VisOn = True And Isolate = True Then TD.SendCommand("isolateobjects ")
            Exit Sub
        Else
            ' After association only the main lookup arrays are searched, using the same
            ' back-up-then-scan walk over contiguous equal keys.
            For i = 0 To Nodelist.GetUpperBound(0)
                j = BinarySearch(Nodelist(i), LookupByNodeID)
                If j <> -1 Then
                    Do While j > 0 'check for previous matches on this key (because key matches must be contiguous)
                        If LookupByNodeID(j - 1) = Nodelist(i) Then
                            j -= 1
                        Else
                            Exit Do
                        End If
                    Loop
                    Do While j <= LookupByNodeID.GetUpperBound(0) 'process all keys that match the current target
                        If LookupByNodeID(j) = Nodelist(i) Then
                            SurfList.Add(ReturnByNodeID(j).Replace("x", ""))
                            j += 1
                        Else
                            Exit Do
                        End If
                    Loop
                End If
            Next
        End If
        SurfList.Sort()
        ' An empty result ends silently here, unlike the pre-association branch, which shows a
        ' message.
        If SurfList.Count = 0 Then
            Exit Sub
        End If
        SortedSurfList.Add(SurfList(0))
        For i = 1 To SurfList.Count - 1
            If SurfList(i) <> SortedSurfList.Last Then SortedSurfList.Add(SurfList(i)) 'eliminate duplicates
        Next
        TD.SetSelection(SortedSurfList)
        If VisOn = True Then
            TD.SendCommand("rcvison ")
        Else
            TD.SendCommand("rcvisoff ")
        End If
        TD.SetSelection(SortedSurfList)
        If VisOn = True And Isolate = True Then TD.SendCommand("isolateobjects ")
    End Sub
    ''' <summary>
    ''' Returns 1 when no handles are found or the late-bound display call throws. Returns 0 when
    ''' DisplayOnly completes, and the select-and-command fallback also ends with 0, the function's
    ''' default value.
    ''' </summary>
    Function TurnVisibilityOnONLYOfSelectedNodes(ByVal TD As ThermalDesktop, ByVal Nodelist() As String, Optional ByVal VisOn As Boolean = True, Optional ByVal Isolate As Boolean = False, Optional ByVal IgnoreNodesNotFound As Boolean = True) As Integer
        ' Purpose: Display only the surfaces associated with a list of node ids
        ' Inputs: 
        '    TD As ThermalDesktop: The main ThermalDesktop object from Thermal Desktop that was spawned in the calling method
        '    Nodelist As string(): An array of strings containing node ids that need to be looked up and turned on or off
        '    VisOn: True if the desired visibility is "ON" False if the desired visibility is "OFF"
        '    Isolate: True if the selection process should use isolate, false if not (only applies if VisOn is True)
        '    IgnoreNodesNotFound: True if nodes that were not found should not be reported
        ' Outputs: 
        '    Integer: 0 on success, 1 on failure
        ' Dependencies: OpenTDv63
        Dim BaseFolder As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        Dim BaseFolder2 As System.Collections.ObjectModel.ReadOnlyCollection(Of String)

        Dim SurfList As New List(Of String)
        Dim SortedSurfList As New List(Of String)
        Dim AllNodes As List(Of Node) = TD.GetNodes
        Dim Node As Node
        Dim ConicHandles As String
        Dim ObjectHandles As List(Of String)
        Dim AttachedObjectType As List(Of EntityDescriptor)
        Dim NotFoundNodes As String = ""
        Dim NotFoundNodesList() As String
        Dim NodeSet As String
        Dim NodeNumber As Long
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' Handle gathering, reporting and dedupe follow the subroutine. The final display step
        ' differs: it prefers the late-bound DisplayOnly route when a library path is known.
        If NodeAssociationComplete = False Then
            For i = 0 To Nodelist.GetUpperBound(0)
                j = BinarySearch(Nodelist(i), LocalLookupByNodeID)
                If j <> -1 Then
                    Do While j > 0 'check for previous matches on this key (because key matches must be contiguous)
                        If LocalLookupByNodeID(j - 1) = Nodelist(i) Then
                            j -= 1
                        Else
                            Exit Do
                        End If
                    Loop
                    Do While j <= LocalLookupByNodeID.GetUpperBound(0) 'process all keys that match the current target
                        If LocalLookupByNodeID(j) = Nodelist(i) Then
                            SurfList.Add(LocalReturnByNodeID(j).Replace("x", ""))
                            j += 1
                        Else
                            Exit Do
                        End If
                    Loop
                End If
                Dim CurrentSet As List(Of Node)
                NodeSet = Nodelist(i).Substring(0, Nodelist(i).IndexOf("."))
                NodeNumber = CLng(Nodelist(i).Substring(Nodelist(i).IndexOf(".") + 1))
                CurrentSet = Nothing
                CurrentSet = (From nd As Node In AllNodes Where nd.Set = NodeSet And nd.ID = NodeNumber).ToList
                If CurrentSet.Count = 0 Then
                    If j = -1 Then
                        NotFoundNodes = NotFoundNodes & "|" & Nodelist(i)
                    End If
                Else
                    For Each Node In CurrentSet
                        SurfList.AddRange(Node.AttachedConicsHandles)
                        If Node.AttachedObjectHandles.Count > 0 Then
                            AttachedObjectType = TD.GetEntityTypes(Node.AttachedObjectHandles)
                            For k = 0 To AttachedObjectType.Count - 1
                                Select Case AttachedObjectType(k).RawType.ToString.ToUpper
                                    Case "RCLINEARBRICK2", "RCLINEARPYRAMID2", "RCLINEARTET2", "RCLINEARWEDGE2", "RCQUADRATICBRICK2", "RCQUADRATICPYRAMID2", "RCQUADRATICTET2", "RCQUADRATICWEDGE2", "RCLINEARTRI2", "RCLINEARQUAD2", "RCQUADRATICTRI2", "RCQUADRATICQUAD2"
                                        SurfList.Add(Node.AttachedObjectHandles(k))
                                End Select
                            Next
                        End If
                    Next
                End If
            Next
            If NotFoundNodes <> "" Then
                NotFoundNodesList = Split(NotFoundNodes, "|")
                NotFoundNodes = "Some nodes were not found in the model...these may be MLI nodes" & vbCrLf & "for which no surface can be uniquely indentified or nodes that" & vbCrLf & "do not exist in this model.  These include:"
                For i = 0 To NotFoundNodesList.GetUpperBound(0)
                    NotFoundNodes = NotFoundNodes & vbCrLf & "  " & NotFoundNodesList(i)
                    If i = 9 Then
                        NotFoundNodes = NotFoundNodes & vbCrLf & " and " & (NotFoundNodesList.GetUpperBound(0) - 9).ToString & " others"
                        Exit For
                    End If
                Next
                ' The not-found text is always built, but it is shown only when
                ' IgnoreNodesNotFound is False.
                If IgnoreNodesNotFound = False Then MsgBox(NotFoundNodes)
            End If
            If SurfList.Count = 0 Then
                ' This message appears whatever IgnoreNodesNotFound is set to, and the caller then
                ' receives 1.
                MsgBox("No associated surface handles for any of these nodes...you may need to re-enable Loading of All entities on TD connections")
                Return 1
            End If
            SurfList.Sort()
            SortedSurfList.Add(SurfList(0))
            For i = 1 To SurfList.Count - 1
                If SurfList(i) <> SortedSurfList.Last Then SortedSurfList.Add(SurfList(i)) 'eliminate duplicates
            Next
            ' The baseline lies earlier than any expected creation time, so the first file found
            ' is taken and later ones replace it only if created after it.
            Dim latestVersionTime As Date = CDate("1/1/1999")
            ' The search runs only when CompileAs64Bit is set and the OpenTDv232 folder exists
            ' under the GAC_MSIL directory. Otherwise BaseFolder stays Nothing and the loop below
            ' is skipped.
            If CompileAs64Bit = True And My.Computer.FileSystem.DirectoryExists("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232") Then
                BaseFolder = My.Computer.FileSystem.GetFiles("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232", FileIO.SearchOption.SearchAllSubDirectories, "OpenTDv232.dll")
            End If


            '~~> Check if folders exist
            If BaseFolder IsNot Nothing AndAlso BaseFolder.Count > 0 Then
                ' Among all copies found in subfolders, the one with the newest creation time
                ' becomes OpenTDPath.
                For i = 0 To BaseFolder.Count - 1
                    If My.Computer.FileSystem.GetFileInfo(BaseFolder.Item(i)).CreationTime > latestVersionTime Then
                        OpenTDPath = BaseFolder.Item(i)
                        latestVersionTime = My.Computer.FileSystem.GetFileInfo(BaseFolder.Item(i)).CreationTime
                    End If
                Next
            End If
            ' OpenTDPath is module-level, so a path found on an earlier call still selects this
            ' route even when the current search finds nothing.
            If OpenTDPath <> "" Then
                Try
                    Dim OpenTDAssembly As System.Reflection.Assembly
                    OpenTDAssembly = System.Reflection.Assembly.LoadFile(OpenTDPath)
                    ' dynObj is typed Object, so Connect and visibilitymanager are resolved at run
                    ' time against the loaded assembly. This opens a second session on the same
                    ' drawing path as TD.
                    Dim dynObj = OpenTDAssembly.CreateInstance("OpenTDv232.ThermalDesktop")
                    Try
                        dynObj.Connect(TD.ConnectConfig.DwgPathname)

                        ' DisplayOnly receives the sorted, de-duplicated handles; VisOn and
                        ' Isolate are not applied on this route.
                        dynObj.visibilitymanager.DisplayOnly(SortedSurfList)
                    Finally
                        ' Disposal runs in Finally, so the second connection is released even if
                        ' Connect or DisplayOnly throws. The outer Catch then turns that exception
                        ' into a return of 1.
                        Dim disposableObj As IDisposable = TryCast(dynObj, IDisposable)
                        If disposableObj IsNot Nothing Then disposableObj.Dispose()
                    End Try

                    Return 0
                Catch ex As Exception
                    Return 1
                End Try
            End If
            ' Reached only when no library path is known. It uses the same select, toggle,
            ' reselect and isolate sequence as the subroutine.
            TD.SetSelection(SortedSurfList)
            If VisOn = True Then
                TD.SendCommand("rcvison ")
            Else
                TD.SendCommand("rcvisoff ")
            End If
            TD.SetSelection(SortedSurfList)
            If VisOn = True And Isolate = True Then TD.SendCommand("isolateobjects ")
            Exit Function
        Else
            For i = 0 To Nodelist.GetUpperBound(0)
                j = BinarySearch(Nodelist(i), LookupByNodeID)
                If j <> -1 Then
                    Do While j > 0 'check for previous matches on this key (because key matches must be contiguous)
                        If LookupByNodeID(j - 1) = Nodelist(i) Then
                            j -= 1
                        Else
                            Exit Do
                        End If
                    Loop
                    Do While j <= LookupByNodeID.GetUpperBound(0) 'process all keys that match the current target
                        If LookupByNodeID(j) = Nodelist(i) Then
                            SurfList.Add(ReturnByNodeID(j).Replace("x", ""))
                            j += 1
                        Else
                            Exit Do
                        End If
                    Loop
                End If
            Next
        End If
        SurfList.Sort()
        ' After association, an empty result returns 1 without any message.
        If SurfList.Count = 0 Then Return 1
        SortedSurfList.Add(SurfList(0))
        For i = 1 To SurfList.Count - 1
            If SurfList(i) <> SortedSurfList.Last Then SortedSurfList.Add(SurfList(i)) 'eliminate duplicates
        Next
        ' This repeats the newest-copy search and late-bound DisplayOnly route of the
        ' pre-association branch, using separate variables.
        Dim latestVersionTime2 As Date = CDate("1/1/1999")
        If CompileAs64Bit = True And My.Computer.FileSystem.DirectoryExists("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232") Then
            BaseFolder2 = My.Computer.FileSystem.GetFiles("C:\Windows\Microsoft.NET\assembly\GAC_MSIL\OpenTDv232", FileIO.SearchOption.SearchAllSubDirectories, "OpenTDv232.dll")
        End If


        '~~> Check if folders exist
        If BaseFolder2 IsNot Nothing AndAlso BaseFolder2.Count > 0 Then
            For i = 0 To BaseFolder2.Count - 1
                If My.Computer.FileSystem.GetFileInfo(BaseFolder2.Item(i)).CreationTime > latestVersionTime2 Then
                    OpenTDPath = BaseFolder2.Item(i)
                    latestVersionTime2 = My.Computer.FileSystem.GetFileInfo(BaseFolder2.Item(i)).CreationTime
                End If
            Next
        End If
        If OpenTDPath <> "" Then
            Try
                Dim OpenTDAssembly As System.Reflection.Assembly
                OpenTDAssembly = System.Reflection.Assembly.LoadFile(OpenTDPath)
                Dim dynObj = OpenTDAssembly.CreateInstance("OpenTDv232.ThermalDesktop")
                Try
                    dynObj.Connect(TD.ConnectConfig.DwgPathname)

                    dynObj.visibilitymanager.DisplayOnly(SortedSurfList)
                Finally
                    Dim disposableObj As IDisposable = TryCast(dynObj, IDisposable)
                    If disposableObj IsNot Nothing Then disposableObj.Dispose()
                End Try

                Return 0
            Catch ex As Exception
                Return 1
            End Try
        End If
        ' Fallback when no library path is known: the selection is toggled by command, so VisOn
        ' and Isolate take effect only here.
        TD.SetSelection(SortedSurfList)
        If VisOn = True Then
            TD.SendCommand("rcvison ")
        Else
            TD.SendCommand("rcvisoff ")
        End If
        TD.SetSelection(SortedSurfList)
        If VisOn = True And Isolate = True Then TD.SendCommand("isolateobjects ")
    End Function

#End Region
End Module
End Namespace
