' Copies, prunes, deduplicates and reports on groups of node IDs, and writes and reads groups and
' group albums as indented key=value text blocks. Each group keeps its node IDs in NodesInGroup
' from slot 1 up, with slot 0 as a placeholder. Removal works in two steps: entries are first
' marked with the string DELETE, then survivors are slid down toward slot 1 and the array is
' trimmed. Lookups go through BinarySearch with LongThenString ordering, so any list searched that
' way must already be sorted in that order. Albums keep their views from slot 1 of GroupViews in
' the same way, are unique by name, and adding or removing one also changes the tree view.
Imports System.IO

Namespace TARP
Partial Public Class tarpSession : Inherits Control

    Partial Public Class tarpGroupCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Builds an independent copy: every array is recreated and filled element by element, so
        ''' later edits to the copy's arrays do not reach the source groups. The new group at
        ''' position i is assumed to be the one just added by Add, since fields are written through
        ''' Item(i).
        ''' </summary>
        Public Function Clone() As tarpGroupCollection
            Dim mTarpGroups As New tarpGroupCollection
            Dim i, j As Integer
            '
            For i = 0 To Count() - 1
                '
                mTarpGroups.Add(Me(i).GroupName, Me(i).ParentGroup, True)
                ' Add is given only the name and parent, so the remaining fields are copied here
                ' one by one.
                With mTarpGroups.Item(i)
                    .GroupName = Me(i).GroupName
                    .FullGroupName = Me(i).FullGroupName
                    .GroupLevel = Me(i).GroupLevel
                    .ParentGroup = Me(i).ParentGroup
                    .Filter = Me(i).Filter
                    .HasNodes = Me(i).HasNodes
                    If IsNothing(Me(i).NodesInGroup) Then
                        .NodesInGroup = Nothing
                    Else
                        ' Same upper bound as the source, so slot 0 and every node slot keep their
                        ' positions.
                        ReDim .NodesInGroup(Me(i).NodesInGroup.GetUpperBound(0))
                        For j = 0 To Me(i).NodesInGroup.GetUpperBound(0)
                            .NodesInGroup(j) = Me(i).NodesInGroup(j)
                        Next j
                    End If
                    If IsNothing(Me(i).SortedNodesInGroup) Then
                        ' A missing sorted list is filled from NodesInGroup (slots 1 up) in its
                        ' stored order, from slot 0; an empty group gets one "" entry. The copy
                        ' then always has SortedNodesInGroup, but that array is not necessarily
                        ' sorted.
                        ReDim .SortedNodesInGroup(Math.Max(Me(i).NodesInGroup.GetUpperBound(0) - 1, 0))
                        .SortedNodesInGroup(0) = ""
                        For j = 1 To Me(i).NodesInGroup.GetUpperBound(0)
                            .SortedNodesInGroup(j - 1) = Me(i).NodesInGroup(j)
                        Next j
                    Else
                        ReDim .SortedNodesInGroup(Me(i).SortedNodesInGroup.GetUpperBound(0))
                        For j = 0 To Me(i).SortedNodesInGroup.GetUpperBound(0)
                            .SortedNodesInGroup(j) = Me(i).SortedNodesInGroup(j)
                        Next j
                    End If
                    If IsNothing(Me(i).AllNodesInGroup) Then
                        .AllNodesInGroup = Nothing
                    Else
                        ReDim .AllNodesInGroup(Me(i).AllNodesInGroup.GetUpperBound(0))
                        For j = 0 To Me(i).AllNodesInGroup.GetUpperBound(0)
                            .AllNodesInGroup(j) = Me(i).AllNodesInGroup(j)
                        Next j
                    End If
                    If IsNothing(Me(i).AllSortedNodesInGroup) Then
                        .AllSortedNodesInGroup = Nothing
                    Else
                        ReDim .AllSortedNodesInGroup(Me(i).AllSortedNodesInGroup.GetUpperBound(0))
                        For j = 0 To Me(i).AllSortedNodesInGroup.GetUpperBound(0)
                            .AllSortedNodesInGroup(j) = Me(i).AllSortedNodesInGroup(j)
                        Next j
                    End If
                End With
            Next i
            '
            Return mTarpGroups
        End Function

        ''' <summary>
        ''' Works on the session-wide tarpGroups, not on this instance's items. It drops from each
        ''' group every node that is missing from CompleteSortedNodelist. That list must be sorted
        ''' in LongThenString order for BinarySearch, which returns -1 when the ID is absent.
        ''' </summary>
        Public Function CleanUpGroups(ByVal CompleteSortedNodelist() As String)
            Dim i, j, k As Integer
            '
            For i = 0 To tarpSession.tarpGroups.Count - 1
                '
                For j = 1 To tarpSession.tarpGroups(i).NodesInGroup.GetUpperBound(0)
                    ' Only slots 1 and up are tested, so slot 0 is never marked.
                    If BinarySearch(tarpGroups(i).NodesInGroup(j), CompleteSortedNodelist, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                        tarpGroups(i).NodesInGroup(j) = "DELETE"
                    End If
                Next j
                '
                k = 1
                ' k is the next slot to fill. Example: {slot0, "10", DELETE, "20"} moves "20" into
                ' slot 2, leaving k = 3, and the trim below keeps slots 0 to 2. Order of surviving
                ' nodes is unchanged.
                For j = 1 To tarpSession.tarpGroups(i).NodesInGroup.GetUpperBound(0)
                    If tarpSession.tarpGroups(i).NodesInGroup(j) <> "DELETE" Then
                        If j <> k Then
                            tarpSession.tarpGroups(i).NodesInGroup(k) = tarpSession.tarpGroups(i).NodesInGroup(j)
                            tarpSession.tarpGroups(i).NodesInGroup(j) = "DELETE"
                        End If
                        k = k + 1
                    End If
                Next j
                '
                ReDim Preserve tarpSession.tarpGroups(i).NodesInGroup(0 To k - 1)
                '
            Next i
            '
        End Function

        Public Sub PurgeEmptyGroups()
            Dim i, j As Integer
            '
            For i = 0 To tarpSession.tarpGroups.Count - 1
                For j = 0 To tarpSession.tarpGroups(i).NodesInGroup.GetUpperBound(0)
                Next j
            Next i
            '
        End Sub

        ''' <summary>
        ''' Runs in two passes. The first removes repeats inside each group and records one (ID,
        ''' group) pair per surviving node. The second sorts those pairs by ID and, for an ID listed
        ''' in more than one group, strips it from all but the group whose entry sorts first. When
        ''' FormOutput is True, Status must have at least three panels and Progress must not be
        ''' Nothing.
        ''' </summary>
        Public Function RemoveDuplicateNodesInGroups(Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing)
            Dim i, j, k, l As Integer
            Dim DuplicateNodeID() As String
            Dim DuplicateNodeGroup() As String
            Dim FoundADuplicate As Boolean = False
            On Error GoTo ErrorHandler
            '
            ReDim DuplicateNodeID(0)
            ReDim DuplicateNodeGroup(0)
            l = 0
            Dim LastPctComplete As Integer = 0
            Dim PctStep As Integer = 1
            '
            If FormOutput Then
                Status.Panels(0).Text = "Removing Duplicate Nodes from Groups (Compiling)"
                Status.Panels(2).Text = "0%"
                Progress.Visible = True
                Progress.Value = 0
            End If
            '
            For i = 0 To Count() - 1
                '
                If FormOutput Then
                    ' Progress advances by at most PctStep per group, and only after the true
                    ' percentage passes the last shown value plus one step. With 101 groups, group
                    ' 3 (3%) moves the bar from 0 to 1.
                    If Int(100 * i / (Count() - 1)) > (LastPctComplete + PctStep) Then
                        LastPctComplete = LastPctComplete + PctStep
                        Progress.Value = LastPctComplete
                        Status.Panels(2).Text = LastPctComplete.ToString & "%"
                    End If
                End If
                '
                ReDim Preserve DuplicateNodeID(0 To DuplicateNodeID.GetUpperBound(0) + Me(i).NodesInGroup.GetUpperBound(0) + 1)
                ' Each group can add at most its node count to the pair lists, so growing both
                ' arrays by the group's upper bound plus one keeps them large enough for index l.
                ReDim Preserve DuplicateNodeGroup(0 To DuplicateNodeGroup.GetUpperBound(0) + Me(i).NodesInGroup.GetUpperBound(0) + 1)
                '
                For j = 1 To Me(i).NodesInGroup.GetUpperBound(0)
                    ' When the same ID appears earlier in this group, the earlier copy is marked.
                    ' The last occurrence survives and keeps its place, and the entry already
                    ' recorded for the earlier copy stands as this group's copy.
                    For k = 0 To j - 1
                        If Me(i).NodesInGroup(k) = Me(i).NodesInGroup(j) And Me(i).NodesInGroup(j) <> "DELETE" Then
                            Me(i).NodesInGroup(k) = "DELETE"
                            FoundADuplicate = True
                            Exit For
                        End If
                    Next k
                    '
                    If k = j And Me(i).NodesInGroup(j) <> "DELETE" Then
                        ' k equals j only when the inner loop finished without Exit For, meaning
                        ' no earlier copy was found. The node is then recorded in the parallel ID
                        ' and group arrays.
                        DuplicateNodeID(l) = Me(i).NodesInGroup(j)
                        DuplicateNodeGroup(l) = Me(i).GroupName
                        l = l + 1
                    End If
                    '
                Next j
                '
                If FoundADuplicate Then
                    ' Same compaction as in CleanUpGroups. It runs only for groups where a repeat
                    ' was marked, and the flag is reset afterwards for the next group.
                    k = 1
                    For j = 1 To Me(i).NodesInGroup.GetUpperBound(0)
                        If Me(i).NodesInGroup(j) <> "DELETE" Then
                            If j <> k Then
                                Me(i).NodesInGroup(k) = Me(i).NodesInGroup(j)
                                Me(i).NodesInGroup(j) = "DELETE"
                            End If
                            k = k + 1
                        End If
                    Next j
                    '
                    ReDim Preserve Me(i).NodesInGroup(0 To k - 1)
                    FoundADuplicate = False
                    '
                End If
                '
            Next i
            '
            If FormOutput Then
                Status.Panels(0).Text = "Removing Duplicate Nodes from Groups (Sorting)"
                Status.Panels(2).Text = ""
                Progress.Visible = True
                Progress.Value = 0
            End If
            '
            ReDim Preserve DuplicateNodeID(0 To l - 1)
            ' Trims both lists to the l recorded pairs. With l = 0 they become empty, and the loop
            ' below does nothing.
            ReDim Preserve DuplicateNodeGroup(0 To l - 1)
            '
            QuickSort(DuplicateNodeID, 0, l - 1, True, Common.CompareOptions.LongThenString, DuplicateNodeGroup, Nothing, Nothing, Nothing, -1, False, "CheckForDuplicateNodesInGroups", False)
            '
            For i = 1 To l - 1
                ' After sorting, copies of one ID sit next to each other. Example: pairs (42, A)
                ' and (42, B) make the second entry remove 42 from B. With three groups, the two
                ' later entries strip two groups, so only the first-sorted group keeps it.
                If DuplicateNodeID(i - 1) = DuplicateNodeID(i) Then
                    For j = 0 To Me(DuplicateNodeGroup(i)).NodesInGroup.GetUpperBound(0)
                        If Me(DuplicateNodeGroup(i)).NodesInGroup(j) = DuplicateNodeID(i) Then
                            Me(DuplicateNodeGroup(i)).NodesInGroup(j) = "DELETE"
                        End If
                    Next j
                End If
            Next i
            '
            For i = 0 To Count() - 1
                '
                l = 1
                ' Final compaction over all groups, reusing l as the write slot because the pair
                ' lists are no longer needed.
                For j = 1 To Me(i).NodesInGroup.GetUpperBound(0)
                    If Me(i).NodesInGroup(j) <> "DELETE" Then
                        If j <> l Then
                            Me(i).NodesInGroup(l) = Me(i).NodesInGroup(j)
                            Me(i).NodesInGroup(j) = "DELETE"
                        End If
                        l = l + 1
                    End If
                Next j
                '
                ReDim Preserve Me(i).NodesInGroup(0 To l - 1)
                '
            Next i
            '
            If FormOutput Then
                Status.Panels(0).Text = ""
                Status.Panels(2).Text = ""
                Progress.Visible = False
                Progress.Value = 0
            End If
            '
            Exit Function
            '
ErrorHandler:
            '
            MsgBox("Error in CheckForDuplicateNodesInGroups")
            '
            If FormOutput Then
                Status.Panels(0).Text = ""
                Status.Panels(2).Text = ""
                Progress.Visible = False
                Progress.Value = 0
            End If
            '
            '
        End Function

        ''' <summary>
        ''' Writes a text report and changes no group's node list. It does overwrite every group's
        ''' SortedNodesInGroup with a freshly sorted copy of its nodes, so that array must not be
        ''' relied on to keep an earlier value. Cross-group checks compare each pair of groups once,
        ''' with i &lt; k, so each shared node is reported once per pair.
        ''' </summary>
        Public Sub ListDuplicateNodesInGroups(ByVal Filename As String)
            Dim i, j, k As Integer
            Dim DuplicateNodeID() As String
            Dim DuplicateNodeGroup() As String
            Dim FoundADuplicate As Boolean = False
            Dim Output As tarpSession.StreamWriterPlus
            '
            On Error GoTo ErrorHandler
            ' From here on, any runtime error jumps to ErrorHandler, which closes the file if it
            ' was opened.
            Output = New StreamWriterPlus(Filename)
            If IsNothing(Output) Then
                MsgBox("Error opening file: " & Filename)
                Exit Sub
            End If
            '
            ReDim DuplicateNodeID(0)
            ReDim DuplicateNodeGroup(0)
            For i = 0 To Count() - 1
                ' Slot 0 of the rebuilt array is left unset, matching the slot-1-based layout of
                ' NodesInGroup.
                ReDim Me(i).SortedNodesInGroup(0 To Me(i).NodesInGroup.GetUpperBound(0))
                For j = 1 To Me(i).NodesInGroup.GetUpperBound(0)
                    Me(i).SortedNodesInGroup(j) = Me(i).NodesInGroup(j)
                Next j
                ' Sorting is skipped when there are zero or one nodes, since the range 1 to 1 is
                ' already in order.
                If Me(i).SortedNodesInGroup.GetUpperBound(0) > 1 Then
                    QuickSort(Me(i).SortedNodesInGroup, 1, Me(i).SortedNodesInGroup.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "ListDuplicateNodesInGroups", False)
                End If
                ' One line is written for each adjacent equal pair, so a node listed three times
                ' in a group produces two lines.
                For j = 2 To Me(i).SortedNodesInGroup.GetUpperBound(0)
                    If Me(i).SortedNodesInGroup(j - 1) = Me(i).SortedNodesInGroup(j) Then
                        Output.WriteLine("Node: " & Me(i).SortedNodesInGroup(j) & " appears multiple times in " & Me(i).GroupName)
                    End If
                Next j
            Next i
            '
            For i = 0 To Count() - 1
                For j = 1 To Me(i).SortedNodesInGroup.GetUpperBound(0)
                    For k = i + 1 To Count() - 1
                        ' Each later group's sorted array was built in the first loop, so
                        ' BinarySearch can search it directly.
                        If BinarySearch(Me(i).SortedNodesInGroup(j), Me(k).SortedNodesInGroup, CompareOptions.LongThenString, -1, 0, -1) <> -1 Then
                            Output.WriteLine("Node: " & Me(i).SortedNodesInGroup(j) & " appears in both " & Me(i).GroupName & " and " & Me(k).GroupName)
                        End If
                    Next k
                Next j
            Next i
            '
            Output.Close()
            '
            Exit Sub
            '
ErrorHandler:
            '
            MsgBox("Error in ListDuplicateNodesInGroups")
            If Not IsNothing(Output) Then Output.Close()
            '
        End Sub


        ''' <summary>
        ''' One named group of node IDs and how it is shown, serialized as a [Group] block.
        ''' </summary>
        Public Class tarpGroup

            Public GroupName As String
            Public FullGroupName As String
            Public GroupLevel As Integer
            ''' <summary>
            ''' Starts with a single placeholder slot, so an empty group has upper bound 0 and node
            ''' loops starting at 1 do nothing.
            ''' </summary>
            Public NodesInGroup(0) As String
            Public SortedNodesInGroup() As String
            Public AllNodesInGroup() As String
            Public AllSortedNodesInGroup() As String
            ''' <summary>
            ''' Stored and written back as an opaque comma-separated string. Nothing here parses it.
            ''' </summary>
            Public ViewInfo As String = "0,0,0,1,1,1,0,1"
            Public ParentGroup As String
            Public Filter As String = ""
            Public HasNodes As Boolean

            ''' <summary>
            ''' The block ends with a blank line. ReadFromSession stops on a line without "=", so
            ''' that blank line is what ends the read.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                Dim i As Integer

                With SessionTextStream
                    .WriteLine("[Group]")
                    .WriteLine("  GroupName=" & GroupName)
                    .WriteLine("  ParentName=" & ParentGroup)
                    .WriteLine("  ViewInfo=" & ViewInfo)
                    .WriteLine("  Filter=" & Filter)
                    Dim LineToWrite As String = "  Nodes="
                    ' Nodes are joined with commas from slot 1. Example: {slot0, "10", "20"} gives
                    ' "  Nodes=10,20" after the trailing comma is removed.
                    For i = 1 To UBound(NodesInGroup)
                        LineToWrite = LineToWrite & NodesInGroup(i) & ","
                    Next i
                    ' An empty group leaves "  Nodes=" with no trailing comma, so nothing is cut.
                    If LineToWrite Like "*," Then LineToWrite = Mid(LineToWrite, 1, Len(LineToWrite) - 1)
                    .WriteLine(LineToWrite)
                    .WriteLine("")
                End With

            End Sub

            ''' <summary>
            ''' Reads key=value lines into this group until end of stream or a line without "=". The
            ''' [Group] header line has no "=", so the caller must have read it already. Unknown
            ''' keys are reported and skipped, and reading continues.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)

                Dim i, NumWordsInString As Integer
                Dim InString, Token, TarpWord(), TarpString As String
                On Error GoTo ErrorHandler

                ' A block with no ParentName line ends up under Root.
                ParentGroup = "Root"
                Do While (True)

                    InString = SessionTextStream.ReadLine()
                    If IsNothing(InString) Then Exit Sub
                    If InString.IndexOf("=") = -1 Then
                        Exit Sub
                    End If

                    ' The key is trimmed, but the value keeps everything after the first "=",
                    ' including any spaces.
                    Token = Trim(InString.Substring(0, InString.IndexOf("=")))
                    If InString.Substring(InString.IndexOf("=") + 1) = "" Then
                        TarpString = ""
                    Else
                        TarpString = InString.Substring(InString.IndexOf("=") + 1)
                    End If
                    'Note that we do the following so the code works with SINDA (for conversion purposes) as well as Themisto C&R_OUT = group-level command file.
                    TarpString = TarpString.Replace("SINDA85", "C&R_OUT")

                    ' Values reach the assignments below after the Replace above, so any field
                    ' containing the older token is stored with the new one.
                    Select Case Token
                        Case "GroupName" : GroupName = TarpString
                        Case "ParentName" : ParentGroup = TarpString
                        Case "Filter" : Filter = TarpString
                        Case "ViewInfo" : ViewInfo = TarpString
                        Case "Nodes"
                            If TarpString.Trim = "" Then
                                ReDim NodesInGroup(0)
                            Else
                                ' Parsed words go into slots 1 to N and are upper-cased. Example:
                                ' "10,abc" gives NodesInGroup(2) with "10" and "ABC".
                                TarpWord = ParseString(TarpString, ",", NumWordsInString, True)
                                If NumWordsInString > 0 Then
                                    ReDim NodesInGroup(NumWordsInString)
                                Else
                                    ReDim NodesInGroup(0)
                                End If
                                For i = 0 To NumWordsInString - 1
                                    NodesInGroup(i + 1) = TarpWord(i).ToUpper
                                Next i
                            End If
                        Case Else
                            MsgBox("Unknown parameter " & Token & " found.")
                    End Select

                Loop

                Exit Sub
ErrorHandler:
                MsgBox("Error occurred in tarpGroup.ReadFromSession" & vbCrLf & "Last line read was " & InString & vbCrLf & Err.Description & vbCrLf & "Please contact Northwind Support at support@northwind.example")

            End Sub

        End Class

    End Class

    Partial Public Class tarpGroupAlbumCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Album names are unique: a repeated name only shows a message. The new album is tied to
        ''' the session's tarpGroups, and a tree node with the album's name is added under the
        ''' GroupAlbums node.
        ''' </summary>
        Public Sub Add(ByVal NewName As String)
            Dim i As Integer
            '
            For i = 0 To Count() - 1
                If (Me(i).AlbumName = NewName) Then
                    MsgBox(NewName & " is already defined as a GroupAlbum")
                    Exit Sub
                End If
            Next i
            '
            Dim NewGroupAlbum As New tarpGroupAlbum(tarpGroups)
            NewGroupAlbum.AlbumName = NewName
            List.Add(NewGroupAlbum)
            '
            tarpSession.GetNodeFromName("GroupAlbums").Nodes.Add(NewName)
            ' The node is looked up again by name so that its parent, the GroupAlbums node, can be
            ' expanded to show it.
            tarpSession.GetNodeFromName(NewName).Parent.Expand()
            '
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpGroupAlbum
            Get
                Return DirectCast(List.Item(index), tarpGroupAlbum)
            End Get
        End Property

        ''' <summary>
        ''' Linear search by exact name. When nothing matches, a message is shown and a new album is
        ''' returned that is not in the list, so changes made to it are not kept in the collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal AlbumName As String) As tarpGroupAlbum
            Get
                Dim i As Integer
                '
                For i = 0 To Count() - 1
                    If DirectCast(List.Item(i), tarpGroupAlbum).AlbumName = AlbumName Then
                        Return DirectCast(List.Item(i), tarpGroupAlbum)
                    End If
                Next i
                MsgBox("AlbumName " & AlbumName & " not found..")
                Return New tarpGroupAlbum
            End Get
        End Property

        ''' <summary>
        ''' Finds the album by name and removes its tree node and its list entry, in that order.
        ''' Both removals happen only when a GroupAlbums node exists.
        ''' </summary>
        Public Sub Remove(ByVal AlbumName As String)
            Dim i, iGroupAlbum As Integer
            '
            For i = 0 To Count() - 1
                ' After this loop, i equals Count only when no album matched, which the test below
                ' uses to report an unknown name.
                If Me(i).AlbumName = AlbumName Then
                    iGroupAlbum = i
                    Exit For
                End If
            Next i
            '
            If i = Count() Then
                MsgBox(AlbumName & " is not defined as a GroupAlbum")
                Exit Sub
            ElseIf iGroupAlbum > Count() - 1 Or iGroupAlbum < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                If NameExists("GroupAlbums") Then
                    TreeViewControl.Nodes.Remove(GetNodeFromName(AlbumName))
                    List.RemoveAt(iGroupAlbum)
                End If
            End If
        End Sub

        Partial Public Class tarpGroupAlbum

            ''' <summary>
            ''' A named set of saved views over groups, serialized as a [GroupAlbum] block.
            ''' </summary>
            Public AlbumName As String
            Public DwgFilename As String
            Public OutputToPPT As Boolean = True
            Public OutputToXL As Boolean = False
            Public OutputToPNGs As Boolean = False
            ''' <summary>
            ''' Slot 0 holds a default view. WriteToSession writes views only from slot 1 up.
            ''' </summary>
            Public GroupViews() As tarpGroupView
            Public NewTD As New OpenTDv63.ThermalDesktop
            Public tarpGroups As tarpGroupCollection


            ''' <summary>
            ''' Parameterless form, used when a name lookup misses. It leaves tarpGroups unset.
            ''' </summary>
            Public Sub New()
                '
                ' By default, we start off each GroupAlbum with a single GroupView
                '
                ReDim GroupViews(0)
                GroupViews(0) = New tarpGroupView
                '
            End Sub

            ''' <summary>
            ''' Keeps a reference to the given group collection rather than a copy.
            ''' </summary>
            Public Sub New(ByVal ArgTarpGroups As tarpGroupCollection)
                '
                ' By default, we start off each GroupAlbum with a single GroupView
                '
                tarpGroups = ArgTarpGroups
                ReDim GroupViews(0)
                GroupViews(0) = New tarpGroupView
                '
            End Sub

            ''' <summary>
            ''' Writes the album header and flags, then three lines for each view from slot 1: its
            ''' name, its camera and target data, and its group list. The flags are written with
            ''' string concatenation, so they appear as True or False.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As System.IO.StreamWriter)
                Dim i, j As Integer
                Dim LineToWrite As String
                '
                With SessionTextStream
                    .WriteLine("[GroupAlbum]")
                    .WriteLine("  AlbumName=" & AlbumName)
                    .WriteLine("  DwgFilename=" & DwgFilename)
                    .WriteLine("  OutputToPPT=" & OutputToPPT)
                    .WriteLine("  OutputToXL=" & OutputToXL)
                    .WriteLine("  OutputToPNGs=" & OutputToPNGs)
                    For i = 1 To UBound(GroupViews)
                        LineToWrite = "  GroupView=" & GroupViews(i).GroupViewName
                        .WriteLine(LineToWrite)
                        ' Eight values in fixed order (camera X, Y, Z, target X, Y, Z, twist,
                        ' size), each with four decimals. Example: a CameraX of 1.5 is written as
                        ' 1.5000.
                        LineToWrite = "    ViewInfo=" & GroupViews(i).CameraX.ToString("0.0000") & "," & GroupViews(i).CameraY.ToString("0.0000") & "," & GroupViews(i).CameraZ.ToString("0.0000") & "," & GroupViews(i).TargetX.ToString("0.0000") & "," & GroupViews(i).TargetY.ToString("0.0000") & "," & GroupViews(i).TargetZ.ToString("0.0000") & "," & GroupViews(i).ViewTwist.ToString("0.0000") & "," & GroupViews(i).ViewSize.ToString("0.0000")
                        .WriteLine(LineToWrite)
                        LineToWrite = "    GroupList="
                        ' Group names are joined with "|", then the trailing separator is cut.
                        ' Example: {"A", "B"} gives "    GroupList=A|B".
                        For j = 0 To GroupViews(i).GroupList.GetUpperBound(0)
                            LineToWrite = LineToWrite & GroupViews(i).GroupList(j) & "|"
                        Next j
                        .WriteLine(LineToWrite.Substring(0, LineToWrite.Length - 1))
                    Next i
                    .WriteLine("")
                End With
            End Sub
        End Class

    End Class

End Class
End Namespace
