' Rebuilds the whole session from a text session file, and supplies the reset that runs before the
' load. ReadSession first clears every collection and then reads the file from the top several
' times. The first pass adds the top-level groups. Four more passes add child groups whose parents
' now exist. An optional step flattens groups that are too deep. A last pass loads workbook
' settings, additional file paths, and every data set, plot, table and parameter section. Each
' section object reads its own lines from the shared reader, and its placeholder tree node is then
' renamed. Once everything is loaded, the source file of each data set is rescanned to rebuild its
' output timestep list, and a missing limit file is searched for beside the data sources.
Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    ''' <summary>
    ''' Loads a session file into the shared collections, replacing their contents. The file is
    ''' reopened and scanned several times because group sections may appear in any order but must
    ''' be added parent-first. If a reopen fails, a message is shown and the method exits with the
    ''' session only partly loaded.
    ''' </summary>
    Public Sub ReadSession(ByVal SessionFile As String)

        Dim ParameterID As String
        Dim ParameterVal As String
        Dim TextLine As String
        ' Scratch group filled from one [Group] section; only its name, parent, nodes and filter
        ' are copied into the entry that the collection creates, and the object itself is never
        ' added.
        Dim cGroup As tarpGroupCollection.tarpGroup
        ' Deepest group level added so far, compared later with MaxGroupLevel to decide whether to
        ' offer trimming.
        Dim GroupLevel As Integer
        Dim MaxGroupLevel As Integer
        ' tm and tn hold upper bounds of node arrays while a deep group's nodes are merged into an
        ' ancestor.
        Dim tm As Integer
        Dim tn As Integer
        Dim tpType As String

        Dim i As Integer
        Dim j As Integer
        Dim i2 As Integer

        ' DebugText is the checkpoint text shown by the error handler; it is only set when the
        ' [Additional Files] header is reached.
        Dim TextDate As Date
        Dim DebugText As String
        Dim reader As StreamReaderPlus
        Dim FSO As New Common.FSO2
        ' Any runtime error from here on jumps to TroubleShoot, which reports the last line read
        ' and closes the current reader.
        On Error GoTo TroubleShoot

        ' Stored before loading starts, so the session keeps its file name even if the load stops
        ' part way.
        SessionFilename = SessionFile
        Cursor.Current = Cursors.WaitCursor

        ' Sections below are appended to the collections, so without this reset a reload would
        ' duplicate items and their tree nodes.
        ClearSession()

        reader = OpenStreamReader(SessionFile, True, True, True)
        ' A reader of Nothing means the file could not be opened; nothing has been loaded yet at
        ' this point.
        If IsNothing(reader) Then
            MsgBox("Error creating TextStream for reading TARP Session File:" & vbCrLf & SessionFile)
            Exit Sub
        End If
        Do
            TextLine = reader.ReadLine
            If IsNothing(TextLine) Then Exit Do
            ' A line without " =" (space before the equals sign) is taken whole as the ID, which
            ' is how headers such as "[Group]" match. Otherwise the key is the text before the
            ' first "=" and the value is the text after it, both trimmed. For example, "HeatMap =
            ' True" gives "HeatMap" and "True", while "HeatMap=True" becomes one ID that matches
            ' no case.
            If TextLine.IndexOf(" =") = -1 Then
                ParameterID = TextLine.Trim
            Else
                ParameterID = TextLine.Substring(0, TextLine.IndexOf("=")).Trim
                ParameterVal = TextLine.Substring(TextLine.IndexOf("=") + 1).Trim
            End If
            ' Only [Group] does anything in this pass; Version and blank lines are named but
            ' ignored, and any other key falls through.
            Select Case ParameterID
                Case "[Group]"
                    cGroup = New tarpGroupCollection.tarpGroup
                    ' ReadFromSession consumes the group's own lines from this same reader, so the
                    ' outer loop resumes after the section.
                    cGroup.ReadFromSession(reader)
                    ' Only groups under "Root" are added now, so the later passes can find them as
                    ' parents.
                    If cGroup.ParentGroup = "Root" Then
                        ' Add builds a fresh entry keyed by group name; the parsed nodes and
                        ' filter are then copied onto that entry.
                        tarpGroups.Add(cGroup.GroupName, cGroup.ParentGroup, False)
                        tarpGroups(cGroup.GroupName).NodesInGroup = cGroup.NodesInGroup
                        tarpGroups(cGroup.GroupName).Filter = cGroup.Filter
                        cGroup = Nothing
                    End If
                Case "Version"
                Case ""
            End Select
        Loop
        reader.Close()

        ' GroupLevel starts at 1 and rises to the deepest level added; MaxGroupLevel is fixed at 5
        ' in this method.
        GroupLevel = 1
        MaxGroupLevel = 5
        ' Second pass: a child group is added only when its parent is already in the collection. A
        ' child that appears in the file before its parent is missed here and picked up by a later
        ' pass.
        reader = OpenStreamReader(SessionFile, True, True, True)
        If IsNothing(reader) Then
            MsgBox("Error creating TextStream for reading TARP Session File:" & vbCrLf & SessionFile)
            Exit Sub
        End If
        Do
            TextLine = reader.ReadLine
            If IsNothing(TextLine) Then Exit Do
            If TextLine.IndexOf(" =") = -1 Then
                ParameterID = TextLine.Trim
            Else
                ParameterID = TextLine.Substring(0, TextLine.IndexOf("=")).Trim
                ParameterVal = TextLine.Substring(TextLine.IndexOf("=") + 1).Trim
            End If
            Select Case ParameterID
                Case "[Group]"
                    cGroup = New tarpGroupCollection.tarpGroup
                    cGroup.ReadFromSession(reader)
                    If cGroup.ParentGroup <> "Root" Then
                        ' The search is linear over all groups added so far; Exit For stops at the
                        ' first group whose name equals the wanted parent.
                        For i = 0 To tarpGroups.Count - 1
                            If tarpGroups(i).GroupName = cGroup.ParentGroup Then
                                tarpGroups.Add(cGroup.GroupName, cGroup.ParentGroup, False)
                                tarpGroups(cGroup.GroupName).NodesInGroup = cGroup.NodesInGroup
                                tarpGroups(cGroup.GroupName).Filter = cGroup.Filter
                                ' The level is read back from the newly created entry rather than
                                ' from the parsed group.
                                If GroupLevel < tarpGroups(cGroup.GroupName).GroupLevel Then GroupLevel = tarpGroups(cGroup.GroupName).GroupLevel
                                cGroup = Nothing
                                Exit For
                            End If
                        Next
                    End If
                Case "Version"
                Case ""
            End Select
        Loop
        reader.Close()

        ' Third pass: adds any non-Root group that is not yet in the collection, matched by name,
        ' without looking for its parent.
        reader = OpenStreamReader(SessionFile, True, True, True)
        If IsNothing(reader) Then
            MsgBox("Error creating TextStream for reading TARP Session File:" & vbCrLf & SessionFile)
            Exit Sub
        End If
        Do
            TextLine = reader.ReadLine
            If IsNothing(TextLine) Then Exit Do
            If TextLine.IndexOf(" =") = -1 Then
                ParameterID = TextLine.Trim
            Else
                ParameterID = TextLine.Substring(0, TextLine.IndexOf("=")).Trim
                ParameterVal = TextLine.Substring(TextLine.IndexOf("=") + 1).Trim
            End If
            Select Case ParameterID
                Case "[Group]"
                    cGroup = New tarpGroupCollection.tarpGroup
                    cGroup.ReadFromSession(reader)
                    If cGroup.ParentGroup <> "Root" Then
                        For i = 0 To tarpGroups.Count - 1
                            ' When no name matches, the For loop finishes with i equal to Count,
                            ' which the next test uses to mean "not present".
                            If tarpGroups(i).GroupName = cGroup.GroupName Then Exit For
                        Next
                        If i = tarpGroups.Count Then
                            tarpGroups.Add(cGroup.GroupName, cGroup.ParentGroup, False)
                            tarpGroups(cGroup.GroupName).NodesInGroup = cGroup.NodesInGroup
                            tarpGroups(cGroup.GroupName).Filter = cGroup.Filter
                            If GroupLevel < tarpGroups(cGroup.GroupName).GroupLevel Then GroupLevel = tarpGroups(cGroup.GroupName).GroupLevel
                            cGroup = Nothing
                        End If
                    End If
                Case "Version"
                Case ""
            End Select
        Loop
        reader.Close()

        ' Fourth pass, identical to the third; each extra pass can add groups that an earlier pass
        ' could not place.
        reader = OpenStreamReader(SessionFile, True, True, True)
        If IsNothing(reader) Then
            MsgBox("Error creating TextStream for reading TARP Session File:" & vbCrLf & SessionFile)
            Exit Sub
        End If
        Do
            TextLine = reader.ReadLine
            If IsNothing(TextLine) Then Exit Do
            If TextLine.IndexOf(" =") = -1 Then
                ParameterID = TextLine.Trim
            Else
                ParameterID = TextLine.Substring(0, TextLine.IndexOf("=")).Trim
                ParameterVal = TextLine.Substring(TextLine.IndexOf("=") + 1).Trim
            End If
            Select Case ParameterID
                Case "[Group]"
                    cGroup = New tarpGroupCollection.tarpGroup
                    cGroup.ReadFromSession(reader)
                    If cGroup.ParentGroup <> "Root" Then
                        For i = 0 To tarpGroups.Count - 1
                            If tarpGroups(i).GroupName = cGroup.GroupName Then Exit For
                        Next
                        If i = tarpGroups.Count Then
                            tarpGroups.Add(cGroup.GroupName, cGroup.ParentGroup, False)
                            tarpGroups(cGroup.GroupName).NodesInGroup = cGroup.NodesInGroup
                            tarpGroups(cGroup.GroupName).Filter = cGroup.Filter
                            If GroupLevel < tarpGroups(cGroup.GroupName).GroupLevel Then GroupLevel = tarpGroups(cGroup.GroupName).GroupLevel
                            cGroup = Nothing
                        End If
                    End If
                Case "Version"
                Case ""
            End Select
        Loop
        reader.Close()

        ' Fifth pass, identical to the third and fourth.
        reader = OpenStreamReader(SessionFile, True, True, True)
        If IsNothing(reader) Then
            MsgBox("Error creating TextStream for reading TARP Session File:" & vbCrLf & SessionFile)
            Exit Sub
        End If
        Do
            TextLine = reader.ReadLine
            If IsNothing(TextLine) Then Exit Do
            If TextLine.IndexOf(" =") = -1 Then
                ParameterID = TextLine.Trim
            Else
                ParameterID = TextLine.Substring(0, TextLine.IndexOf("=")).Trim
                ParameterVal = TextLine.Substring(TextLine.IndexOf("=") + 1).Trim
            End If
            Select Case ParameterID
                Case "[Group]"
                    cGroup = New tarpGroupCollection.tarpGroup
                    cGroup.ReadFromSession(reader)
                    If cGroup.ParentGroup <> "Root" Then
                        For i = 0 To tarpGroups.Count - 1
                            If tarpGroups(i).GroupName = cGroup.GroupName Then Exit For
                        Next
                        If i = tarpGroups.Count Then
                            tarpGroups.Add(cGroup.GroupName, cGroup.ParentGroup, False)
                            tarpGroups(cGroup.GroupName).NodesInGroup = cGroup.NodesInGroup
                            tarpGroups(cGroup.GroupName).Filter = cGroup.Filter
                            If GroupLevel < tarpGroups(cGroup.GroupName).GroupLevel Then GroupLevel = tarpGroups(cGroup.GroupName).GroupLevel
                            cGroup = Nothing
                        End If
                    End If
                Case "Version"
                Case ""
            End Select
        Loop
        reader.Close()

        Dim cg As tarpGroupCollection.tarpGroup

        ' The prompt appears only when the deepest loaded level exceeds a positive MaxGroupLevel.
        ' YES keeps every group, and NO flattens the groups that are too deep.
        If MaxGroupLevel > 0 And MaxGroupLevel < GroupLevel Then
            If MsgBox("Session file includes groups at level " & GroupLevel & ", but the" & vbCrLf & _
                      "Preferences only allow groups to level " & MaxGroupLevel & "." & vbCrLf & vbCrLf & _
                      "Do you wish to:" & vbCrLf & _
                      "   YES: Expand Preferences to allow groups at level " & GroupLevel & vbCrLf & _
                      "   NO:  Delete groups below level " & MaxGroupLevel & vbCrLf & _
                      "        (Nodes in deleted child groups will be promoted)", _
                      MsgBoxStyle.YesNo, "Groups encountered below MaxGroupLevel") = MsgBoxResult.No Then
                ' Levels are handled deepest first, 5 then 4, 3 and 2, and each loop walks
                ' backwards so that Remove only shifts entries already visited. The target
                ' ancestor is reached by following ParentGroup once for each level between the
                ' group and MaxGroupLevel.
                For i = tarpGroups.Count - 1 To 0 Step -1
                    If tarpGroups(i).GroupLevel = 5 Then
                        If MaxGroupLevel = 4 Then
                            ' MaxGroupLevel 4: a level-5 group's nodes move to its parent.
                            cg = tarpGroups(tarpGroups(i).ParentGroup)
                            tm = cg.NodesInGroup.GetUpperBound(0)
                            ' Node arrays are used from index 1, and index 0 is never copied, so
                            ' the ancestor grows by the child's upper bound. For example, an
                            ' ancestor upper bound of 4 and a child upper bound of 3 give a new
                            ' upper bound of 7, and child nodes 1 to 3 land at 5 to 7.
                            ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                            tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                            For j = 1 To tn
                                cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                            Next
                        ElseIf MaxGroupLevel = 3 Then
                            ' MaxGroupLevel 3: two ParentGroup steps, to the grandparent.
                            cg = tarpGroups(tarpGroups(tarpGroups(i).ParentGroup).ParentGroup)
                            tm = cg.NodesInGroup.GetUpperBound(0)
                            ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                            tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                            For j = 1 To tn
                                cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                            Next
                        ElseIf MaxGroupLevel = 2 Then
                            ' MaxGroupLevel 2: three ParentGroup steps up.
                            cg = tarpGroups(tarpGroups(tarpGroups(tarpGroups(i).ParentGroup).ParentGroup).ParentGroup)
                            tm = cg.NodesInGroup.GetUpperBound(0)
                            ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                            tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                            For j = 1 To tn
                                cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                            Next
                        ElseIf MaxGroupLevel = 1 Then
                            ' MaxGroupLevel 1: four ParentGroup steps, to the top-level ancestor.
                            cg = tarpGroups(tarpGroups(tarpGroups(tarpGroups(tarpGroups(i).ParentGroup).ParentGroup).ParentGroup).ParentGroup)
                            tm = cg.NodesInGroup.GetUpperBound(0)
                            ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                            tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                            For j = 1 To tn
                                cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                            Next
                        End If
                        ' Removal sits inside the level test but outside the MaxGroupLevel
                        ' branches, so every level-5 group reaching this point is removed.
                        tarpGroups.Remove(tarpGroups(i).GroupName, True)
                    End If
                Next
                ' Level-4 groups only need flattening when the allowed depth is below 4; the
                ' ancestor lies one step closer than for a level-5 group.
                If MaxGroupLevel < 4 Then
                    For i = tarpGroups.Count - 1 To 0 Step -1
                        If tarpGroups(i).GroupLevel = 4 Then
                            If MaxGroupLevel = 3 Then
                                ' MaxGroupLevel 3: a level-4 group's nodes go to its parent, using
                                ' the same index-1 append as above.
                                cg = tarpGroups(tarpGroups(i).ParentGroup)
                                tm = cg.NodesInGroup.GetUpperBound(0)
                                ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                                tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                                For j = 1 To tn
                                    cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                                Next
                            ElseIf MaxGroupLevel = 2 Then
                                cg = tarpGroups(tarpGroups(tarpGroups(i).ParentGroup).ParentGroup)
                                tm = cg.NodesInGroup.GetUpperBound(0)
                                ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                                tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                                For j = 1 To tn
                                    cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                                Next
                            ElseIf MaxGroupLevel = 1 Then
                                cg = tarpGroups(tarpGroups(tarpGroups(tarpGroups(i).ParentGroup).ParentGroup).ParentGroup)
                                tm = cg.NodesInGroup.GetUpperBound(0)
                                ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                                tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                                For j = 1 To tn
                                    cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                                Next
                            End If
                            tarpGroups.Remove(tarpGroups(i).GroupName, True)
                        End If
                    Next
                End If
                ' Level-3 groups are flattened only for an allowed depth of 2 or 1.
                If MaxGroupLevel < 3 Then
                    For i = tarpGroups.Count - 1 To 0 Step -1
                        If tarpGroups(i).GroupLevel = 3 Then
                            If MaxGroupLevel = 2 Then
                                cg = tarpGroups(tarpGroups(i).ParentGroup)
                                tm = cg.NodesInGroup.GetUpperBound(0)
                                ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                                tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                                For j = 1 To tn
                                    cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                                Next
                            ElseIf MaxGroupLevel = 1 Then
                                cg = tarpGroups(tarpGroups(tarpGroups(i).ParentGroup).ParentGroup)
                                tm = cg.NodesInGroup.GetUpperBound(0)
                                ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                                tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                                For j = 1 To tn
                                    cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                                Next
                            End If
                            tarpGroups.Remove(tarpGroups(i).GroupName, True)
                        End If
                    Next
                End If
                ' Level-2 groups are flattened only for an allowed depth of 1, into their
                ' top-level parent.
                If MaxGroupLevel < 2 Then
                    For i = tarpGroups.Count - 1 To 0 Step -1
                        If tarpGroups(i).GroupLevel = 2 Then
                            If MaxGroupLevel = 1 Then
                                cg = tarpGroups(tarpGroups(i).ParentGroup)
                                tm = cg.NodesInGroup.GetUpperBound(0)
                                ReDim Preserve cg.NodesInGroup(tm + tarpGroups(i).NodesInGroup.GetUpperBound(0))
                                tn = tarpGroups(i).NodesInGroup.GetUpperBound(0)
                                For j = 1 To tn
                                    cg.NodesInGroup(tm + j) = tarpGroups(i).NodesInGroup(j)
                                Next
                            End If
                            tarpGroups.Remove(tarpGroups(i).GroupName, True)
                        End If
                    Next
                End If
                ' Preferences are saved on all three paths out of this check: NO, YES, and no
                ' prompt.
                tarpPreferences.SavePreferences()
            Else
                tarpPreferences.SavePreferences()
            End If
        Else
            tarpPreferences.SavePreferences()
        End If

        ' Final pass loads everything except groups. The [Group] header has no case here, so a
        ' group's body lines go through this loop as ordinary keys and are ignored unless one
        ' matches a case.
        reader = OpenStreamReader(SessionFile, True, True, True)
        If IsNothing(reader) Then
            MsgBox("Error creating TextStream for reading TARP Session File:" & vbCrLf & SessionFile)
            Exit Sub
        End If
        Do
            TextLine = reader.ReadLine
            If IsNothing(TextLine) Then Exit Do
            If TextLine.IndexOf(" =") = -1 Then
                ParameterID = TextLine.Trim
            Else
                ParameterID = TextLine.Substring(0, TextLine.IndexOf("=")).Trim
                ParameterVal = TextLine.Substring(TextLine.IndexOf("=") + 1).Trim
            End If

            Select Case ParameterID

                ' The header line carries no data; its settings follow as separate key lines.
                Case "[WorkBook Properties]"

                Case "IncDesc"
                    ' CBool raises an error on text that is neither a Boolean nor a number, which
                    ' sends control to the error handler.
                    tarpWorkBookProperties.IncludeDescription = CBool(ParameterVal)

                Case "HeatMap"
                    tarpWorkBookProperties.HeatMap = CBool(ParameterVal)

                Case "CompareHeatMap"
                    tarpWorkBookProperties.CompareHeatMap = CBool(ParameterVal)

                Case "[Additional Files]"
                    ' Sets the checkpoint text shown by the error handler; it is also shown at
                    ' once when the debug flag is non-zero.
                    TextDate = Now()
                    DebugText = TextDate.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading Additional Files"
                    If tarpPreference.DebugGUI <> 0 Then MsgBox(DebugText)

                ' "InputFile" and "InputFileA" both fill InputFileA. If the stored folder no
                ' longer exists, the user is told and the path is moved to the session file's
                ' folder with the same file name. For example, "D:\old\a.csv" read from a session
                ' in "C:\s" becomes "C:\s\a.csv".
                Case "InputFile"
                    AdditionalFiles.InputFileA = ParameterVal
                    If ParameterVal <> "" Then
                        If Not FSO.FolderExists(FSO.GetParentFolderName(AdditionalFiles.InputFileA)) Then
                            MsgBox("Folder " & FSO.GetParentFolderName(AdditionalFiles.InputFileA) & " not found" & vbCrLf & _
                                   "Input file " & FSO.GetFileName(AdditionalFiles.InputFileA) & " will be output to" & vbCrLf & _
                                   FSO.GetParentFolderName(SessionFile))
                            AdditionalFiles.InputFileA = FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(AdditionalFiles.InputFileA)
                        End If
                    End If

                Case "InputFileA"
                    AdditionalFiles.InputFileA = ParameterVal
                    If ParameterVal <> "" Then
                        If Not FSO.FolderExists(FSO.GetParentFolderName(AdditionalFiles.InputFileA)) Then
                            MsgBox("Folder " & FSO.GetParentFolderName(AdditionalFiles.InputFileA) & " not found" & vbCrLf & _
                                   "Input file " & FSO.GetFileName(AdditionalFiles.InputFileA) & " will be output to" & vbCrLf & _
                                   FSO.GetParentFolderName(SessionFile))
                            AdditionalFiles.InputFileA = FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(AdditionalFiles.InputFileA)
                        End If
                    End If

                ' Same folder check and relocation, applied to the second input file.
                Case "InputFileB"
                    AdditionalFiles.InputFileB = ParameterVal
                    If ParameterVal <> "" Then
                        If Not FSO.FolderExists(FSO.GetParentFolderName(AdditionalFiles.InputFileB)) Then
                            MsgBox("Folder " & FSO.GetParentFolderName(AdditionalFiles.InputFileB) & " not found" & vbCrLf & _
                                   "Input file " & FSO.GetFileName(AdditionalFiles.InputFileB) & " will be output to" & vbCrLf & _
                                   FSO.GetParentFolderName(SessionFile))
                            AdditionalFiles.InputFileB = FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(AdditionalFiles.InputFileB)
                        End If
                    End If

                Case "LimitFile"
                    ' Stored exactly as read; if it does not exist, it is looked for beside the
                    ' data set sources after loading.
                    AdditionalFiles.LimitFile = ParameterVal

                Case "WeightingFile"
                    AdditionalFiles.WeightingFile = ParameterVal

                Case "DescriptionFile"
                    AdditionalFiles.DescriptionFile = ParameterVal

                Case "GroupLinkFile"
                    AdditionalFiles.GroupLinkFile = ParameterVal

                Case "UnitConversionFile"
                    AdditionalFiles.UnitConversionFile = ParameterVal
                    ' A missing or empty path falls back to Unit_Conversion.csv in the program's
                    ' home folder.
                    If Not FSO.FileExists(ParameterVal) Then
                        AdditionalFiles.UnitConversionFile = tarpGlobals.HomePath & "\Unit_Conversion.csv"
                    End If

                Case "ExcelOutputFile"
                    AdditionalFiles.ExcelOutputFile = ParameterVal
                    ' A blank output name is kept blank; only a non-blank one is checked and, if
                    ' its folder is gone, moved beside the session file.
                    If ParameterVal.Trim = "" Then
                    Else
                        If Not FSO.FolderExists(FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile)) Then
                            MsgBox("Folder " & FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) & " not found" & vbCrLf _
                                   & "Excel file " & FSO.GetFileName(AdditionalFiles.ExcelOutputFile) & " will be output to" & vbCrLf _
                                   & FSO.GetParentFolderName(SessionFile))
                            AdditionalFiles.ExcelOutputFile = FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(AdditionalFiles.ExcelOutputFile)
                        End If
                    End If

                Case "[DataSet]"
                    ' Every section type follows one pattern. The item is added under a
                    ' placeholder name, reads its own lines from the shared reader, and the tree
                    ' node created under that placeholder is renamed to the name just loaded. The
                    ' placeholder passed to Add must match the name looked up afterwards.
                    tarpDataSets.Add("NewDataSet")
                    tarpDataSets(tarpDataSets.Count - 1).ReadFromSession(reader)
                    ' If the source file is not at its stored path but a file of the same name
                    ' sits beside the session file, that path is used. Otherwise the path is left
                    ' unchanged, and the timestep rescan below skips the item.
                    If Not FSO.FileExists(tarpDataSets(tarpDataSets.Count - 1).SourceFile) Then
                        If FSO.FileExists(FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(tarpDataSets(tarpDataSets.Count - 1).SourceFile)) Then
                            tarpDataSets(tarpDataSets.Count - 1).SourceFile = FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(tarpDataSets(tarpDataSets.Count - 1).SourceFile)
                        End If
                    End If
                    GetNodeFromName("NewDataSet").Text = tarpDataSets(tarpDataSets.Count - 1).SheetName

                Case "[DerivedDataSet]"
                    tarpDerivedDataSets.Add("NewDerivedDataSet")
                    tarpDerivedDataSets(tarpDerivedDataSets.Count - 1).ReadFromSession(reader)
                    ' For derived data sets only SourceFileA is relocated; the active source
                    ' fields are set from it later.
                    If Not FSO.FileExists(tarpDerivedDataSets(tarpDerivedDataSets.Count - 1).SourceFileA) Then
                        If FSO.FileExists(FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(tarpDerivedDataSets(tarpDerivedDataSets.Count - 1).SourceFileA)) Then
                            tarpDerivedDataSets(tarpDerivedDataSets.Count - 1).SourceFileA = FSO.GetParentFolderName(SessionFile) & "\" & FSO.GetFileName(tarpDerivedDataSets(tarpDerivedDataSets.Count - 1).SourceFileA)
                        End If
                    End If
                    GetNodeFromName("NewDerivedDataSet").Text = tarpDerivedDataSets(tarpDerivedDataSets.Count - 1).SheetName

                Case "[MinMaxDataSet]"
                    tarpMinMaxDataSets.Add("NewMinMaxDataSet")
                    tarpMinMaxDataSets(tarpMinMaxDataSets.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewMinMaxDataSet").Text = tarpMinMaxDataSets(tarpMinMaxDataSets.Count - 1).SheetName

                Case "[UserDataSet]"
                    tarpUserDataSets.Add("NewUserDataSet")
                    tarpUserDataSets(tarpUserDataSets.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewUserDataSet").Text = tarpUserDataSets(tarpUserDataSets.Count - 1).SheetName

                Case "[Plot]"
                    tarpPlots.Add("NewPlot")
                    tarpPlots(tarpPlots.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewPlot").Text = tarpPlots(tarpPlots.Count - 1).SheetName

                Case "[DynamicPlot]"
                    tarpDynamicPlots.Add("NewDynPlot")
                    tarpDynamicPlots(tarpDynamicPlots.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewDynPlot").Text = tarpDynamicPlots(tarpDynamicPlots.Count - 1).SheetName

                Case "[StripChart]"
                    tarpStripCharts.Add("NewStripChart")
                    tarpStripCharts(tarpStripCharts.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewStripChart").Text = tarpStripCharts(tarpStripCharts.Count - 1).SheetName

                Case "[Table]"
                    tarpTables.Add("NewTable")
                    tarpTables(tarpTables.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewTable").Text = tarpTables(tarpTables.Count - 1).SheetName

                Case "[GraphicalTable]"
                    ' Graphical tables use the same "NewTable" placeholder as plain tables; each
                    ' placeholder node is renamed right after its Add.
                    tarpGraphicalTables.Add("NewTable")
                    tarpGraphicalTables(tarpGraphicalTables.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewTable").Text = tarpGraphicalTables(tarpGraphicalTables.Count - 1).SheetName

                Case "[RadkManipulation]"
                    tarpRadkManipulations.Add("NewRadk")
                    tarpRadkManipulations(tarpRadkManipulations.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewRadk").Text = tarpRadkManipulations(tarpRadkManipulations.Count - 1).SheetName

                Case "[RadkCompare]"
                    tarpRadkCompares.Add("NewRadkCompare")
                    tarpRadkCompares(tarpRadkCompares.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewRadkCompare").Text = tarpRadkCompares(tarpRadkCompares.Count - 1).SheetName

                Case "[Backload]"
                    tarpBackloads.Add("NewBackload")
                    tarpBackloads(tarpBackloads.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewBackload").Text = tarpBackloads(tarpBackloads.Count - 1).SheetName

                Case "[BinaryHeatMap]"
                    tarpBinaryHeatmaps.Add("NewBinHeatMap")
                    tarpBinaryHeatmaps(tarpBinaryHeatmaps.Count - 1).ReadFromSession(reader)
                    ' Binary heat maps are labelled by ObjectName and group albums by AlbumName,
                    ' not by SheetName.
                    GetNodeFromName("NewBinHeatMap").Text = tarpBinaryHeatmaps(tarpBinaryHeatmaps.Count - 1).ObjectName

                Case "[StaticHeatMap]"
                    tarpStaticHeatmaps.Add("NewStatHeatMap")
                    tarpStaticHeatmaps(tarpStaticHeatmaps.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewStatHeatMap").Text = tarpStaticHeatmaps(tarpStaticHeatmaps.Count - 1).SheetName

                Case "[GroupAlbum]"
                    tarpGroupAlbums.Add("NewGroupAlbum")
                    tarpGroupAlbums(tarpGroupAlbums.Count - 1).ReadFromSession(reader)
                    GetNodeFromName("NewGroupAlbum").Text = tarpGroupAlbums(tarpGroupAlbums.Count - 1).AlbumName

                Case "[Parameter]"
                    ' A parameter is created as a Difference type, so its placeholder node reads
                    ' "NewParameter (Dif)". After reading, the node shows the real name and a
                    ' short type tag, so a MaxGroup parameter named P becomes "P (MaxGrp)".
                    tarpParameters.Add("NewParameter", ParameterTypes.Difference, False)
                    tarpParameters(tarpParameters.Count - 1).ReadFromSession(reader)
                    ' A type outside these five cases leaves tpType with whatever it held before.
                    Select Case tarpParameters(tarpParameters.Count - 1).ParameterType
                        Case tarpSession.ParameterTypes.Difference
                            tpType = "Dif"
                        Case tarpSession.ParameterTypes.MaxGroup
                            tpType = "MaxGrp"
                        Case tarpSession.ParameterTypes.MaxNodes
                            tpType = "MaxNds"
                        Case tarpSession.ParameterTypes.MinGroup
                            tpType = "MinGrp"
                        Case tarpSession.ParameterTypes.MinNodes
                            tpType = "MinNds"
                    End Select
                    GetNodeFromName("NewParameter (Dif)").Text = tarpParameters(tarpParameters.Count - 1).ParameterName & " (" & tpType & ")"

                Case "Version"

                Case ""

            End Select
        Loop
        reader.Close()

        ' Read group link file
        If FSO.FileExists(AdditionalFiles.GroupLinkFile) And tarpPreference.ImportGroupsFromGroupLinkFile Then
            LoadGroupsAndMakeMaxMinParams(AdditionalFiles.GroupLinkFile)
        End If

        ' Identify source files, timestep information
        ' Fix timestep information as needed

        For i = 0 To tarpDataSets.Count - 1
            ' The busy flag is raised around each rescan and cleared after it, whether or not the
            ' source file exists.
            tarpGlobals.IsRunning = True
            With tarpDataSets(i)
                ' A data set whose source file is missing keeps its loaded timestep settings
                ' untouched.
                If FSO.FileExists(.SourceFile) Then
                    ' 1. Validate source file, get information
                    .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, True, tarpGlobals.MainForm.Status, tarpGlobals.MainForm.Progress, False, "", Nothing)

                    ' 2a. Check output timestep information and fix as required
                    If .TimestepOutputInterval <> 0 Then
                        ' The flag array is resized to one entry per timestep and then filled with
                        ' a repeating pattern of TimestepOutputInterval Trues followed by
                        ' TimestepSkipInterval Falses, looping through Fix0 until it is full. For
                        ' example, 7 timesteps with output 2 and skip 1 give T T F T T F T.
                        ReDim Preserve .OutputTimeStepsBool(.NoTimesteps - 1)
                        i2 = 0
Fix0:
                        For j = 1 To .TimestepOutputInterval
                            ' Guard against writing past the array, for the case where the pattern
                            ' outruns the resized flags.
                            If i2 > .OutputTimeStepsBool.GetUpperBound(0) Then
                                MsgBox("Error: timestep inconsistency found for DataSet " & (i + 1))
                                GoTo FixX0
                            End If
                            .OutputTimeStepsBool(i2) = True
                            i2 = i2 + 1
                            ' Stops as soon as the last timestep has been set, even in the middle
                            ' of an output or skip run.
                            If i2 > .NoTimesteps - 1 Then
                                GoTo FixX0
                            End If
                        Next
                        For j = 1 To .TimestepSkipInterval
                            If i2 > .OutputTimeStepsBool.GetUpperBound(0) Then
                                MsgBox("Error: timestep inconsistency found for DataSet " & (i + 1))
                                GoTo FixX0
                            End If
                            .OutputTimeStepsBool(i2) = False
                            i2 = i2 + 1
                            If i2 > .NoTimesteps - 1 Then
                                GoTo FixX0
                            End If
                        Next
                        ' Starts the next output-then-skip cycle.
                        GoTo Fix0
FixX0:
                    Else
                        ' With no interval, the loaded flags are kept, and the array is resized to
                        ' upper bound NoTimesteps so that every timestep index can be read; any
                        ' new entries are False.
                        If .NoTimesteps <> .OutputTimeStepsBool.GetUpperBound(0) Then
                            ReDim Preserve .OutputTimeStepsBool(.NoTimesteps)
                        End If
                    End If
                    ' 2b. Count output timsteps, create output timestep list as string
                    i2 = 0
                    ' Sized with room to spare, filled with the TimeSteps entries whose flag is
                    ' True, then trimmed to the count. In the 7-step example this keeps 5 entries;
                    ' with no flags set, ReDim to -1 leaves an empty array and a count of 0.
                    ReDim .OutputTimeSteps(.NoTimesteps)
                    For j = 0 To .NoTimesteps - 1
                        If .OutputTimeStepsBool(j) Then
                            .OutputTimeSteps(i2) = .TimeSteps(j)
                            i2 = i2 + 1
                        End If
                    Next
                    ReDim Preserve .OutputTimeSteps(i2 - 1)
                    .NoOutputTimeSteps = i2

                    ' 3. Reset Dataset reload tag
                    .Reload = False
                    tarpGlobals.IsRunning = False

                    ' 4. Range check Cycle Start/End
                    If .LastCycleStart > .NoTimesteps - 1 Then .LastCycleStart = .NoTimesteps - 1
                    If .LastCycleEnd > .NoTimesteps - 1 Then .LastCycleEnd = .NoTimesteps - 1
                End If
            End With
            tarpGlobals.IsRunning = False
        Next

        ' Derived data sets go through the same rescan and timestep rebuild, after their active
        ' source fields are reset from the saved A copies.
        For i = 0 To tarpDerivedDataSets.Count - 1
            tarpGlobals.IsRunning = True
            With tarpDerivedDataSets(i)
                If FSO.FileExists(.SourceFileA) Then
                    ' Reset Derived Dataset sources
                    .SourceFile = .SourceFileA
                    .SourceParameter = .SourceParameterA
                    .SourceFormat = .SourceFormatA

                    ' 1. Validate source file, get information
                    .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, True, tarpGlobals.MainForm.Status, tarpGlobals.MainForm.Progress, False, "", Nothing)

                    ' 2a. Check output timestep information and fix as required
                    If .TimestepOutputInterval <> 0 Then
                        ReDim Preserve .OutputTimeStepsBool(.NoTimesteps - 1)
                        i2 = 0
Fix1:
                        For j = 1 To .TimestepOutputInterval
                            If i2 > .OutputTimeStepsBool.GetUpperBound(0) Then
                                MsgBox("Error: timestep inconsistency found for DataSet " & (i + 1))
                                GoTo FixX1
                            End If
                            .OutputTimeStepsBool(i2) = True
                            i2 = i2 + 1
                            If i2 > .NoTimesteps - 1 Then
                                GoTo FixX1
                            End If
                        Next
                        For j = 1 To .TimestepSkipInterval
                            If i2 > .OutputTimeStepsBool.GetUpperBound(0) Then
                                MsgBox("Error: timestep inconsistency found for DataSet " & (i + 1))
                                GoTo FixX1
                            End If
                            .OutputTimeStepsBool(i2) = False
                            i2 = i2 + 1
                            If i2 > .NoTimesteps - 1 Then
                                GoTo FixX1
                            End If
                        Next
                        GoTo Fix1
FixX1:
                    Else
                        If .NoTimesteps <> .OutputTimeStepsBool.GetUpperBound(0) Then
                            ReDim Preserve .OutputTimeStepsBool(.NoTimesteps)
                        End If
                    End If
                    ' 2b. Count output timsteps, create output timestep list as string
                    i2 = 0
                    ReDim .OutputTimeSteps(.NoTimesteps)
                    For j = 0 To .NoTimesteps - 1
                        If .OutputTimeStepsBool(j) Then
                            .OutputTimeSteps(i2) = .TimeSteps(j)
                            i2 = i2 + 1
                        End If
                    Next
                    ReDim Preserve .OutputTimeSteps(i2 - 1)
                    .NoOutputTimeSteps = i2

                    ' 3. Reset Dataset reload tag
                    .Reload = False
                    tarpGlobals.IsRunning = False

                    ' 4. Range check Cycle Start/End
                    If .LastCycleStart > .NoTimesteps - 1 Then .LastCycleStart = .NoTimesteps - 1
                    If .LastCycleEnd > .NoTimesteps - 1 Then .LastCycleEnd = .NoTimesteps - 1
                End If
            End With
            tarpGlobals.IsRunning = False
        Next

        ' Min/max data sets are scanned from the first entry of SourceFiles only, then rebuilt the
        ' same way as plain data sets.
        For i = 0 To tarpMinMaxDataSets.Count - 1
            tarpGlobals.IsRunning = True
            With tarpMinMaxDataSets(i)
                If FSO.FileExists(.SourceFiles(0)) Then
                    .SourceFile = .SourceFiles(0)

                    ' 1. Validate source file, get information
                    .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, True, tarpGlobals.MainForm.Status, tarpGlobals.MainForm.Progress, False, "", Nothing)

                    ' 2a. Check output timestep information and fix as required
                    If .TimestepOutputInterval <> 0 Then
                        ReDim Preserve .OutputTimeStepsBool(.NoTimesteps - 1)
                        i2 = 0
Fix2:
                        For j = 1 To .TimestepOutputInterval
                            If i2 > .OutputTimeStepsBool.GetUpperBound(0) Then
                                MsgBox("Error: timestep inconsistency found for DataSet " & (i + 1))
                                GoTo FixX2
                            End If
                            .OutputTimeStepsBool(i2) = True
                            i2 = i2 + 1
                            If i2 > .NoTimesteps - 1 Then
                                GoTo FixX2
                            End If
                        Next
                        For j = 1 To .TimestepSkipInterval
                            If i2 > .OutputTimeStepsBool.GetUpperBound(0) Then
                                MsgBox("Error: timestep inconsistency found for DataSet " & (i + 1))
                                GoTo FixX2
                            End If
                            .OutputTimeStepsBool(i2) = False
                            i2 = i2 + 1
                            If i2 > .NoTimesteps - 1 Then
                                GoTo FixX2
                            End If
                        Next
                        GoTo Fix2
FixX2:
                    Else
                        If .NoTimesteps <> .OutputTimeStepsBool.GetUpperBound(0) Then
                            ReDim Preserve .OutputTimeStepsBool(.NoTimesteps)
                        End If
                    End If
                    ' 2b. Count output timsteps, create output timestep list as string
                    i2 = 0
                    ReDim .OutputTimeSteps(.NoTimesteps)
                    For j = 0 To .NoTimesteps - 1
                        If .OutputTimeStepsBool(j) Then
                            .OutputTimeSteps(i2) = .TimeSteps(j)
                            i2 = i2 + 1
                        End If
                    Next
                    ReDim Preserve .OutputTimeSteps(i2 - 1)
                    .NoOutputTimeSteps = i2

                    ' 3. Reset Dataset reload tag
                    .Reload = False
                    tarpGlobals.IsRunning = False

                    ' 4. Range check Cycle Start/End
                    If .LastCycleStart > .NoTimesteps - 1 Then .LastCycleStart = .NoTimesteps - 1
                    If .LastCycleEnd > .NoTimesteps - 1 Then .LastCycleEnd = .NoTimesteps - 1
                End If
            End With
            tarpGlobals.IsRunning = False
        Next

        ' If the limit file is not found as stored, it is joined to each data set's source folder
        ' in turn, and the first path that exists replaces it. IO.Path.Combine returns the second
        ' part unchanged when that part is rooted, so an absolute stored path is simply tested
        ' again.
        If Not FSO.FileExists(AdditionalFiles.LimitFile) Then
            If tarpDataSets.Count > 0 Then
                For i = 0 To tarpDataSets.Count - 1
                    If tarpDataSets(i).SourceFile <> Nothing And tarpDataSets(i).SourceFile <> "" Then
                        If FSO.FileExists(IO.Path.Combine(FSO.GetParentFolderName(tarpDataSets(i).SourceFile), AdditionalFiles.LimitFile)) Then
                            AdditionalFiles.LimitFile = IO.Path.Combine(FSO.GetParentFolderName(tarpDataSets(i).SourceFile), AdditionalFiles.LimitFile)
                            Exit For
                        End If
                    End If
                Next
            End If
        End If

        ' Keeps normal completion from falling into the error handler.
        Exit Sub

' The message names the last checkpoint and the last line read; the checkpoint is empty if the
' error happens before [Additional Files] is reached.
TroubleShoot:
        tarpGlobals.IsRunning = False
        MsgBox("Error occurred in tarpSession.ReadSession" & vbCrLf & _
               "Last known checkpoint was " & DebugText & vbCrLf & _
               "Last line read was " & TextLine & vbCrLf & _
               Err.Description & vbCrLf & _
               "Please contact Contoso Engineering at support@contoso.example")
        ' Closes whichever reader was current when the error happened.
        If Not IsNothing(reader) Then reader.Close()
    End Sub

    ''' <summary>
    ''' Empties every collection of the session, with the tree nodes of their items.
    ''' </summary>
    Public Sub ClearSession()
        ' Each loop walks from the last index down, so removing item i never moves an item still
        ' to be visited; items are removed by their name key.
        Dim i As Integer

        For i = tarpDataSets.Count - 1 To 0 Step -1
            tarpDataSets.Remove(tarpDataSets(i).SheetName)
        Next

        For i = tarpDerivedDataSets.Count - 1 To 0 Step -1
            tarpDerivedDataSets.Remove(tarpDerivedDataSets(i).SheetName)
        Next

        For i = tarpMinMaxDataSets.Count - 1 To 0 Step -1
            tarpMinMaxDataSets.Remove(tarpMinMaxDataSets(i).SheetName)
        Next

        For i = tarpUserDataSets.Count - 1 To 0 Step -1
            tarpUserDataSets.Remove(tarpUserDataSets(i).SheetName)
        Next

        For i = tarpPlots.Count - 1 To 0 Step -1
            tarpPlots.Remove(tarpPlots(i).SheetName)
        Next

        For i = tarpDynamicPlots.Count - 1 To 0 Step -1
            tarpDynamicPlots.Remove(tarpDynamicPlots(i).SheetName)
        Next

        For i = tarpStripCharts.Count - 1 To 0 Step -1
            tarpStripCharts.Remove(tarpStripCharts(i).SheetName)
        Next

        For i = tarpTables.Count - 1 To 0 Step -1
            tarpTables.Remove(tarpTables(i).SheetName)
        Next

        For i = tarpGraphicalTables.Count - 1 To 0 Step -1
            tarpGraphicalTables.Remove(tarpGraphicalTables(i).SheetName)
        Next

        ' Groups are removed with the same extra True argument used when ReadSession flattens deep
        ' groups.
        For i = tarpGroups.Count - 1 To 0 Step -1
            tarpGroups.Remove(tarpGroups(i).GroupName, True)
        Next

        For i = tarpGroupAlbums.Count - 1 To 0 Step -1
            tarpGroupAlbums.Remove(tarpGroupAlbums(i).AlbumName)
        Next

        For i = tarpParameters.Count - 1 To 0 Step -1
            tarpParameters.Remove(tarpParameters(i).ParameterName)
        Next

        For i = tarpRadkManipulations.Count - 1 To 0 Step -1
            tarpRadkManipulations.Remove(tarpRadkManipulations(i).SheetName)
        Next

        For i = tarpRadkCompares.Count - 1 To 0 Step -1
            tarpRadkCompares.Remove(tarpRadkCompares(i).SheetName)
        Next

        For i = tarpBackloads.Count - 1 To 0 Step -1
            tarpBackloads.Remove(tarpBackloads(i).SheetName)
        Next

        For i = tarpBinaryHeatmaps.Count - 1 To 0 Step -1
            ' Binary heat maps are keyed by ObjectName, matching how ReadSession labels their tree
            ' nodes.
            tarpBinaryHeatmaps.Remove(tarpBinaryHeatmaps(i).ObjectName)
        Next

        For i = tarpStaticHeatmaps.Count - 1 To 0 Step -1
            tarpStaticHeatmaps.Remove(tarpStaticHeatmaps(i).SheetName)
        Next
    End Sub
End Class
End Namespace
