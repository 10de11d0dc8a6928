' Reads a thermal model text file in SINDA85, SINDA/G or TAK style into in-memory node and
' conductor lists, and writes the conductor connectivity to a binary block. ReadModel first calls
' ExpandIncludes to inline included files into a temporary "_Expanded.tmp" file beside the model.
' It then reads that file twice: once to collect register name/value pairs, and once to pass each
' line of the node and conductor data blocks, together with the shared reader, to GetNode or
' GetConductor. Those two methods may read continuation lines themselves and append one or more
' entries to tmmNodes or tmmConductors. WriteToBinaryFile later walks tmmConductors to build a
' sorted submodel table and fixed-size records, and ReadHeaderFromBinaryFile can work out the size
' of such a block from its header alone. FileName and FileType must be set before ReadModel runs,
' and ReadModel adds to the collections without clearing them first.
Option Explicit On
Imports System.IO

Public Class ThermalModel

    ''' <summary>
    ''' Nodes in the order their lines appear in NODE DATA blocks. Add does not check NodeID for
    ''' uniqueness, so a node defined twice is stored twice, and key lookups return the earlier
    ''' entry.
    ''' </summary>
    Public tmmNodes As New tmmNodesCollection
    ''' <summary>
    ''' Conductors in file order from CONDUCTOR DATA blocks. Generated and repeated forms add
    ''' several entries for one text line. WriteToBinaryFile may set CondNo to 0 on entries that its
    ''' filter drops, which changes these objects for later use.
    ''' </summary>
    Public tmmConductors As New tmmConductorsCollection

    ''' <summary>
    ''' Path of the model text. A relative path is resolved against the current directory, which
    ''' ReadModel switches to the session file's folder when a session file is set.
    ''' </summary>
    Public FileName As String = ""
    ''' <summary>
    ''' Compared exactly, and case-sensitively, against "SINDA85", "SINDA/G" and "TAK". It picks the
    ''' header marker and comment characters in ReadModel, the include line-range syntax in
    ''' ExpandIncludes and the repeated-row conductor form in GetConductor.
    ''' </summary>
    Public FileType As String = ""
    ''' <summary>
    ''' A list of tmmNode objects kept on CollectionBase's inner List. Every lookup by NodeID is a
    ''' linear scan, and a missing ID produces a message box and Nothing rather than an exception.
    ''' </summary>
    Public Class tmmNodesCollection
        Inherits CollectionBase
        ''' <summary>
        ''' The new node is appended at the end with only NodeID set. GetNode depends on this: it
        ''' fills the remaining fields right away through the last index, Count - 1.
        ''' </summary>
        Public Sub Add(ByVal NodeID As String)
            Dim anItem As New tmmNode()
            anItem.NodeID = NodeID
            List.Add(anItem)
        End Sub
        ''' <summary>
        ''' Deletes only the first node whose NodeID matches exactly. Any later duplicates stay in
        ''' the list.
        ''' </summary>
        Public Sub Remove(ByVal NodeID As String)
            Dim i As Integer
            Dim RemoveIndex As Integer
            ' When the loop finishes without Exit For, Visual Basic leaves i equal to Count, and
            ' the check below reads that as "not found". Example: with 3 nodes and no match, i
            ' ends at 3.
            For i = 0 To Count - 1
                If Me(i).NodeID = NodeID Then
                    RemoveIndex = i
                    Exit For
                End If
            Next
            If i = Count Then MsgBox(NodeID & " is not defined as a Node") : Exit Sub
            If (RemoveIndex > Count - 1 Or RemoveIndex < 0) Then MsgBox("Invalid Index") : Exit Sub

            List.RemoveAt(RemoveIndex)
        End Sub
        ''' <summary>
        ''' An index outside 0 to Count - 1 returns Nothing instead of throwing, so callers that use
        ''' the result directly must allow for Nothing. An Integer argument selects this overload
        ''' over the string key.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tmmNode
            Get
                If (index < 0 Or index > Count - 1) Then
                    Return Nothing
                End If
                Return List(index)
            End Get
        End Property
        ''' <summary>
        ''' Matches the full stored key, which includes the submodel prefix and its dot, for example
        ''' "WALL.12" and not "WALL12" or "12". On a miss it shows a message box and returns
        ''' Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal NodeID As String) As tmmNode
            Get
                For i = 0 To Count - 1
                    If CType(List(i), tmmNode).NodeID = NodeID Then
                        Return List(i)
                    End If
                Next
                MsgBox("Node " & NodeID & " not found..")
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' One node as GetNode builds it. TempExpression and CapExpression keep the model's text;
        ''' the numeric TempValue and CapValue and the Location are not set by the parsing in this
        ''' class.
        ''' </summary>
        Public Class tmmNode
            Public PreceedingComment As String
            Public TrailingComment As String
            ''' <summary>
            ''' Lookup key: the submodel prefix with its trailing dot, followed by the node number
            ''' without its sign. Example: node -5 in submodel WALL gets "WALL.5".
            ''' </summary>
            Public NodeID As String
            ''' <summary>
            ''' Either empty or a submodel name followed by a dot, such as "WALL.", because GetNode
            ''' appends the dot before storing it.
            ''' </summary>
            Public Submodel As String
            ''' <summary>
            ''' Keeps the sign from the model text. GetNode combines this sign with the sign of the
            ''' capacitance term to choose NodeType.
            ''' </summary>
            Public NodeNo As Integer
            ''' <summary>
            ''' One of "H", "A", "B" or "D": "H" when both the node number and the capacitance term
            ''' are negative, "A" when only the capacitance is negative, "B" when only the number is
            ''' negative, and "D" when neither is.
            ''' </summary>
            Public NodeType As String
            ''' <summary>
            ''' The three-letter keyword that produced the node, such as "GEN" or "SIV", or three
            ''' spaces for a plain numbered line.
            ''' </summary>
            Public NodeGenerationType As String
            Public TempExpression As String
            Public TempValue As Single
            Public CapExpression As String
            Public CapValue As Single
            Public Location As New Pt3D
        End Class
    End Class
    ''' <summary>
    ''' A list of tmmConductor objects. Its string key is not stored; it is rebuilt on each
    ''' comparison as Submodel followed by CondNo.
    ''' </summary>
    Public Class tmmConductorsCollection
        Inherits CollectionBase
        ''' <summary>
        ''' The CondID argument is not stored. The new conductor is empty until GetConductor fills
        ''' it through the last index, and it only gets a key once Submodel and CondNo are set.
        ''' </summary>
        Public Sub Add(ByVal CondID As String)
            Dim anItem As New tmmConductor()
            List.Add(anItem)
        End Sub
        Public Sub Remove(ByVal CondID As String)
            Dim i As Integer
            Dim RemoveIndex As Integer
            For i = 0 To Count - 1
                ' The key is built by concatenation. Example: Submodel "WALL." and CondNo 12 give
                ' "WALL.12", and CondNo -12 gives "WALL.-12", so the sign is part of the key.
                If Me(i).Submodel & Me(i).CondNo.ToString = CondID Then
                    RemoveIndex = i
                    Exit For
                End If
            Next
            If i = Count Then MsgBox(CondID & " is not defined as a Conductor") : Exit Sub
            If (RemoveIndex > Count - 1 Or RemoveIndex < 0) Then MsgBox("Invalid Index") : Exit Sub
            List.RemoveAt(RemoveIndex)
        End Sub
        ''' <summary>
        ''' An out-of-range index returns Nothing rather than throwing, in the same way as the node
        ''' list.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tmmConductor
            Get
                If (index < 0 Or index > Count - 1) Then
                    Return Nothing
                End If
                Return List(index)
            End Get
        End Property
        ''' <summary>
        ''' Uses the same Submodel &amp; CondNo key as Remove. The first match wins, and a miss
        ''' shows a message box and returns Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal CondID As String) As tmmConductor
            Get
                For i = 0 To Count - 1
                    If CType(List(i), tmmConductor).Submodel & CType(List(i), tmmConductor).CondNo = CondID Then
                        Return List(i)
                    End If
                Next
                MsgBox("Conductor " & CondID & " not found..")
                Return Nothing
            End Get
        End Property
        Public Class tmmConductor
            Public PreceedingComment As String
            Public TrailingComment As String
            Public Submodel As String
            Public CondNo As Integer
            ''' <summary>
            ''' "R" when CondNo is negative and "L" otherwise. Every parsing branch in GetConductor
            ''' sets it from the sign alone.
            ''' </summary>
            Public CondType As String
            ''' <summary>
            ''' The generating keyword, for example "GEN" or "SIM", or an empty string for a plain
            ''' four-field line. It is not set by the repeated-row forms.
            ''' </summary>
            Public CondGenerationType As String
            Public NodeI As Integer
            Public SubmodelI As String
            Public NodeJ As Integer
            Public SubmodelJ As String
            ''' <summary>
            ''' The conductance text from the model. Some keyword forms combine several fields into
            ''' it, and references of the form A followed by a digit or "(" get the current submodel
            ''' prefix. Node-only keywords leave it unset.
            ''' </summary>
            Public CondExpression As String
            Public CondValue As Single
        End Class
    End Class
    Public Class tmmArray
    End Class
    Public Class tmmVariable
    End Class

    ''' <summary>
    ''' Runs two passes over the expanded file. The first pass collects REGISTER DATA pairs; the
    ''' second pass hands NODE DATA lines to GetNode and CONDUCTOR DATA lines to GetConductor,
    ''' subject to ReadNodes and ReadConductors. Comment lines that come just before a data line are
    ''' passed along as that line's preceding comment.
    ''' </summary>
    Public Sub ReadModel(Optional ReadNodes As [Boolean] = True, Optional ReadConductors As [Boolean] = True, Optional ReadAll As [Boolean] = False)
        Dim FSO2 As New FSO2
        Dim ModelStream As StreamReaderPlus
        Dim i As Integer
        Dim DataStr As String
        Dim j As Integer
        ' Parallel arrays of register names and values. j counts the filled pairs, and both arrays
        ' grow in steps of 1000 whenever j reaches the upper bound.
        Dim RegisterNames(1000) As String
        Dim RegisterValues(1000) As String
        Dim Header As String
        Dim CommentChar As String
        Dim CommentStrChar As String
        Dim EndData As String
        Dim SubmodelName As String
        Dim subDataStr As String
        Dim NumVars As Integer
        Dim TempComment As String
        Dim LastComment As String
        ' Any runtime error jumps to ErrHandler. The handler closes the reader, deletes the
        ' temporary file and reports the last line, header and submodel it saw.
        On Error GoTo ErrHandler
        If FileName = "" Then
            MsgBox("No Filename specified for Thermal Model")
            Exit Sub
        End If
        ' When a session file is open, its folder becomes an alternate directory for FSO2 lookups
        ' and also the current directory, so a relative FileName is found next to the session
        ' file.
        If CurSession.SessionFilename <> "" Then
            FSO2.CheckAlternateDirectories = True
            ReDim FSO2.AlternateDirectories(0)
            FSO2.AlternateDirectories(0) = FSO2.GetParentFolderName(CurSession.SessionFilename)
            ChDir(FSO2.GetParentFolderName(CurSession.SessionFilename))
        End If
        If FSO2.FileExists(FileName) = False Then
            MsgBox("Filename specified for Thermal Model not found")
            Exit Sub
        End If


        ' ExpandIncludes writes "<base name>_Expanded.tmp" into the model's folder. Both passes
        ' read this file rather than the original, so include directives are already resolved by
        ' the time lines are examined.
        ExpandIncludes(FileName, FSO2.GetParentFolderName(FileName) & "\" & FSO2.GetBaseName(FileName) & "_Expanded.tmp")
        With Me
            ModelStream = OpenStreamReader(FSO2.GetParentFolderName(FileName) & "\" & FSO2.GetBaseName(FileName) & "_Expanded.tmp", True, True, True)
            ' EndData is the text that starts a block header line. For SINDA/G it is the "BCD 3"
            ' card indented by seven spaces. TAK has no star comment, so CommentStrChar is empty
            ' and the star branch below is skipped.
            Select Case FileType
                Case "SINDA85"
                    EndData = "HEADER"
                    CommentChar = "C"
                    CommentStrChar = "*"
                Case "SINDA/G"
                    EndData = "       BCD 3"
                    CommentChar = "C"
                    CommentStrChar = "*"
                Case "TAK"
                    EndData = "HEADER"
                    CommentChar = "C"
                    CommentStrChar = ""
            End Select
            Header = ""
            SubmodelName = ""
            TempComment = ""
            ' First pass: only headers and REGISTER DATA matter here. Node and conductor lines are
            ' left for the second pass, so register values from the whole file are already known
            ' when data lines are parsed.
            Do
                DataStr = ModelStream.ReadLine()
                If IsNothing(DataStr) Then
                    Exit Do
                End If
                If DataStr.IndexOf(vbTab) <> -1 Then
                    ReplaceString(DataStr, vbTab, "")
                End If
                ' Blank lines are dropped without clearing the pending comment, so a comment block
                ' separated from its data line by blank lines still attaches to that line.
                If DataStr.Trim = "" Then
                    Continue Do
                End If
                ' The test uses the untrimmed line, so only a C (either case) in column one marks
                ' a comment. A CAL, CYC or CSP data line must therefore be indented, or it is
                ' taken as a comment.
                If DataStr.ToUpper.Substring(0, 1) = CommentChar Then
                    If DataStr.Trim.ToUpper <> CommentChar Then
                        ' Comment lines are joined with "|" after their first character is
                        ' dropped. Appending stops once 1024 characters are held, although the
                        ' last piece added may go past that limit. Example: "C Outer wall"
                        ' followed by "C layer 2" gives "Outer wall|layer 2".
                        If TempComment.Length < 1024 Then
                            TempComment &= IIf(TempComment = "", "", "|").ToString & DataStr.Substring(1).Trim
                        End If
                    End If
                ElseIf ((CommentStrChar <> "") AndAlso (DataStr.ToUpper.Substring(0, 1) = CommentStrChar)) Then
                    If DataStr.Trim.ToUpper <> CommentStrChar Then
                        If TempComment.Length < 1024 Then
                            TempComment &= IIf(TempComment = "", "", "|").ToString & DataStr.Substring(1).Trim
                        End If
                    End If
                Else
                    ' A line starting with "$" becomes empty and falls through to the reset below,
                    ' so it throws away any comment gathered before it.
                    If DataStr.ToUpper.Trim Like "$*" Then
                        DataStr = ""
                    ElseIf DataStr.Trim.ToUpper Like "FAC*" Then
                        Continue Do
                    ElseIf FileType = "SINDA85" And DataStr.ToUpper.Trim Like "PSTOP" Then
                        Continue Do
                    ElseIf FileType = "SINDA85" And DataStr.ToUpper.Trim Like "PSTART" Then
                        Continue Do
                    ElseIf FileType = "SINDA/G" And DataStr.ToUpper Like "       REM*" Then
                        Continue Do
                    ElseIf FileType = "SINDA/G" And DataStr.ToUpper Like "       END*" Then

                        Header = ""
                        TempComment = ""
                    ElseIf DataStr.ToUpper Like EndData & "*" Then
                        Header = DataStr.Substring(EndData.Length)
                        If Header.IndexOf(",") <> -1 Then
                            SubmodelName = Header.Substring(Header.IndexOf(",") + 1).Trim.ToUpper
                            If SubmodelName.IndexOf(",") <> -1 Then SubmodelName = SubmodelName.Substring(0, SubmodelName.IndexOf(",")).Trim.ToUpper
                            Header = Header.Substring(0, Header.IndexOf(",")).Trim.ToUpper
                        Else
                            Header = Header.Trim.ToUpper
                            SubmodelName = ""
                        End If
                    ElseIf Header = "REGISTER DATA" Then
                        If DataStr.IndexOf("$") <> -1 Then DataStr = DataStr.Substring(0, DataStr.IndexOf("$"))
                        DataStr = DataStr.ToUpper.Trim
                        If DataStr.StartsWith("INT:") Then DataStr = DataStr.Substring(4).Trim
                        If DataStr.IndexOf("=") <> -1 Then
                            RegisterNames(j) = DataStr.Substring(0, DataStr.IndexOf("=")).Trim
                            RegisterValues(j) = DataStr.Substring(DataStr.IndexOf("=") + 1).Trim
                            j += 1
                            ' Growing to j + 1000 as soon as j passes the upper bound means the
                            ' next pair always has a slot to go into.
                            If j > RegisterNames.GetUpperBound(0) Then
                                ReDim Preserve RegisterNames(j + 1000)
                                ReDim Preserve RegisterValues(j + 1000)
                            End If
                        Else
                            MsgBox("InputStr " & DataStr & vbCrLf & "Could not be processed since it does not contain an ""=""")
                        End If
                    End If
                    ' Every line that is not a comment and gets this far ends the comment run, so
                    ' a comment block attaches only to the data line directly after it.
                    TempComment = ""
                End If
            Loop
            ModelStream.Close()
            ' Shrinks both arrays to the filled count. When j is 0 this leaves empty arrays and
            ' the sort below is skipped.
            ReDim Preserve RegisterNames(j - 1)
            ReDim Preserve RegisterValues(j - 1)

            ' Sorts by name and passes RegisterValues as the companion array, so each value moves
            ' with its name.
            If j > 0 Then QuickSort(RegisterNames, 0, j - 1, False, CompareOptions.LongThenString, RegisterValues)
            ' Second pass: reopens the same file and resets the dialect markers, header, submodel
            ' and comment, so it starts from the same state as the first pass.
            ModelStream = OpenStreamReader(FSO2.GetParentFolderName(FileName) & "\" & FSO2.GetBaseName(FileName) & "_Expanded.tmp", True, True, True)

            Select Case FileType
                Case "SINDA85"
                    EndData = "HEADER"
                    CommentChar = "C"
                    CommentStrChar = "*"
                Case "SINDA/G"
                    EndData = "       BCD 3"
                    CommentChar = "C"
                    CommentStrChar = "*"
                Case "TAK"
                    EndData = "HEADER"
                    CommentChar = "C"
                    CommentStrChar = ""
            End Select
            Header = ""
            SubmodelName = ""
            TempComment = ""
            Do
                DataStr = ModelStream.ReadLine()
                If IsNothing(DataStr) Then
                    Exit Do
                End If
                If DataStr.IndexOf(vbTab) <> -1 Then
                    ReplaceString(DataStr, vbTab, "")
                End If
                If DataStr.Trim = "" Then
                    Continue Do
                End If
                ' The comment and header handling below matches the first pass, so both passes see
                ' identical block boundaries.
                If DataStr.ToUpper.Substring(0, 1) = CommentChar Then
                    If TempComment.Length < 1024 Then
                        If DataStr.Trim.ToUpper <> CommentChar Then
                            TempComment &= IIf(TempComment = "", "", "|").ToString & DataStr.Substring(1).Trim
                        End If
                    End If
                ElseIf ((CommentStrChar <> "") AndAlso DataStr.ToUpper.Substring(0, 1) = CommentStrChar) Then
                    If TempComment.Length < 1024 Then
                        If DataStr.Trim.ToUpper <> CommentStrChar Then
                            TempComment &= IIf(TempComment = "", "", "|").ToString & DataStr.Substring(1).Trim
                        End If
                    End If
                Else
                    If DataStr.ToUpper.Trim Like "$*" Then
                        DataStr = ""
                    ElseIf DataStr.Trim.ToUpper Like "FAC*" Then
                        Continue Do
                    ElseIf FileType = "SINDA85" And DataStr.ToUpper.Trim Like "PSTOP" Then
                        Continue Do
                    ElseIf FileType = "SINDA85" And DataStr.ToUpper.Trim Like "PSTART" Then
                        Continue Do
                    ElseIf FileType = "SINDA/G" And DataStr.ToUpper Like "       REM*" Then
                        Continue Do
                    ElseIf FileType = "SINDA/G" And DataStr.ToUpper Like "       END*" Then

                        Header = ""
                        TempComment = ""
                    ElseIf DataStr.ToUpper Like EndData & "*" Then
                        Header = DataStr.Substring(EndData.Length)
                        If Header.IndexOf(",") <> -1 Then
                            SubmodelName = Header.Substring(Header.IndexOf(",") + 1).Trim.ToUpper
                            If SubmodelName.IndexOf(",") <> -1 Then SubmodelName = SubmodelName.Substring(0, SubmodelName.IndexOf(",")).Trim.ToUpper
                            Header = Header.Substring(0, Header.IndexOf(",")).Trim.ToUpper
                        Else
                            Header = Header.Trim.ToUpper
                            SubmodelName = ""
                        End If

                    ElseIf ((Header = "NODE DATA") And ReadNodes = True) Then
                        NumVars = 0
                        Do Until NumVars = 0
                            NumVars = 0
                            For i = 0 To j - 1
                                Do Until DataStr.IndexOf(RegisterNames(i)) = -1
                                    DataStr = ReplaceString(DataStr, RegisterNames(i), RegisterValues(i))
                                    NumVars += 1
                                Loop
                            Next
                        Loop
                        ' Only GEN, SIM, SPM, DIM and DPM lines have every register applied
                        ' through ReplaceRegister, in sorted-name order, before parsing. A trimmed
                        ' line shorter than three characters makes Substring throw and ends the
                        ' read through the handler.
                        If DataStr.Trim.ToUpper.Substring(0, 3) = "GEN" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "SIM" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "SPM" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "DIM" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "DPM" Then
                            For i = 0 To j - 1
                                DataStr = ReplaceRegister(DataStr, RegisterNames(i), RegisterValues(i))
                            Next
                        End If

                        ' GetNode reads from the same ModelStream. Any continuation lines it
                        ' consumes are gone from this loop, which carries on after them. The
                        ' submodel is passed without its dot, which GetNode adds itself.
                        GetNode(DataStr, ModelStream, SubmodelName, TempComment)
                    ElseIf ((Header = "CONDUCTOR DATA") And ReadConductors = True) Then
                        NumVars = 0
                        Do Until NumVars = 0
                            NumVars = 0
                            For i = 0 To j - 1
                                Do Until DataStr.IndexOf(RegisterNames(i)) = -1
                                    DataStr = ReplaceString(DataStr, RegisterNames(i), RegisterValues(i))
                                    NumVars += 1
                                Loop
                            Next

                        Loop

                        If DataStr.Trim.ToUpper.Substring(0, 3) = "GEN" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "SIM" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "SPM" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "DIM" Or _
                            DataStr.Trim.ToUpper.Substring(0, 3) = "DPM" Then
                            For i = 0 To j - 1
                                DataStr = ReplaceRegister(DataStr, RegisterNames(i), RegisterValues(i))
                            Next
                        End If
                        ' Runs GC.Collect whenever the conductor count is a multiple of 200000.
                        ' That includes a count of 0, so the first conductor line triggers it, and
                        ' it fires again on every line while the count stays on such a multiple.
                        If (.tmmConductors.Count Mod 200000 = 0) Then
                            GC.Collect()
                        End If
                        ' GetConductor, like GetNode, may read more lines from ModelStream to
                        ' finish a multi-line statement before control returns here.
                        GetConductor(DataStr, ModelStream, SubmodelName, TempComment)
                    End If

                    ' The pending comment is used up by the line that received it, so the next
                    ' data line starts with none.
                    TempComment = ""
                End If
            Loop
            ModelStream.Close()
            ' The temporary file is deleted here, and also by the error handler.
            Kill(FSO2.GetParentFolderName(FileName) & "\" & FSO2.GetBaseName(FileName) & "_Expanded.tmp")
        End With

        Exit Sub
ErrHandler:
        If Not IsNothing(ModelStream) Then ModelStream.Close()
        ' Deletes the temporary file if it exists, so a failed read leaves nothing behind next to
        ' the model.
        If FSO2.FileExists(FSO2.GetParentFolderName(FileName) & "\" & FSO2.GetBaseName(FileName) & "_Expanded.tmp") Then Kill(FSO2.GetParentFolderName(FileName) & "\" & FSO2.GetBaseName(FileName) & "_Expanded.tmp")
        ' The message shows the last line, header and submodel reached, which identifies where in
        ' the expanded text the read stopped.
        MsgBox("Error reading thermal model: " & FSO2.GetBaseName(FileName) & vbCrLf & _
            "Last known InputStr was: " & vbCrLf & _
            DataStr & vbCrLf & _
            "Last knwon Header was: " & Header & vbCrLf & _
            "Last known Submodel (if any) was: " & SubmodelName)

        Exit Sub
        Resume
    End Sub
    Public Function WriteToBinaryFile(ByVal FileName As String, Optional ByVal Location As Long = 1, Optional ByVal NodesToOutput() As String = Nothing, Optional ByVal CondsToOutput() As String = Nothing, Optional ByVal SortOutput As Boolean = False) As Long
        On Error GoTo ErrHandler
        Dim Index As Integer
        Dim CondArray() As Integer
        Dim Str() As String
        Dim Counter As Integer
        Dim TempStr As String
        Dim Test As Boolean
        Dim CompareStr As String
        Dim DASA As Integer

        Dim unitType As Byte = 0
        Dim unitLength As Short = 5
        Dim Submodels(0) As String
        Submodels(0) = ""
        Dim i As Integer

        Dim FileStream As FileStream
        Dim CVRWrite As BinaryWriter

        ' If IsRunning is False nothing is written. The flag is checked again between stages, and
        ' each later check jumps to CleanUp.
        If IsRunning = False Then Exit Function
        With Me
            For Counter = 0 To .tmmConductors.Count - 1
                ' The first conductor's submodel overwrites the "" placeholder. With no conductors
                ' the table stays as the single "" entry, so the header reports one submodel.
                If Counter = 0 Then
                    Submodels(0) = .tmmConductors(Counter).Submodel
                Else
                    i = BinarySearch(.tmmConductors(Counter).Submodel, Submodels)
                    If i = -1 Then
                        ReDim Preserve Submodels(Submodels.GetUpperBound(0) + 1)
                        Submodels(Submodels.GetUpperBound(0)) = .tmmConductors(Counter).Submodel
                        QuickSort(Submodels, 0, Submodels.GetUpperBound(0), True, CompareOptions.LongThenString)
                    End If
                End If
                i = BinarySearch(.tmmConductors(Counter).SubmodelI, Submodels)
                If i = -1 Then
                    ReDim Preserve Submodels(Submodels.GetUpperBound(0) + 1)
                    Submodels(Submodels.GetUpperBound(0)) = .tmmConductors(Counter).SubmodelI
                    ' With exactly two entries a single compare and swap puts them in order;
                    ' larger tables go through QuickSort with the same comparison option.
                    If UBound(Submodels) = 1 Then
                        If CompareValues(Submodels(0), Submodels(1), ">", CompareOptions.LongThenString) Then
                            TempStr = Submodels(0)
                            Submodels(0) = Submodels(1)
                            Submodels(1) = TempStr
                        End If
                    Else
                        QuickSort(Submodels, 0, Submodels.GetUpperBound(0), True, CompareOptions.LongThenString)
                    End If
                End If
                i = BinarySearch(.tmmConductors(Counter).SubmodelJ, Submodels)
                If i = -1 Then
                    ReDim Preserve Submodels(Submodels.GetUpperBound(0) + 1)
                    Submodels(Submodels.GetUpperBound(0)) = .tmmConductors(Counter).SubmodelJ
                    If UBound(Submodels) = 1 Then
                        If CompareValues(Submodels(0), Submodels(1), ">", CompareOptions.LongThenString) Then
                            TempStr = Submodels(0)
                            Submodels(0) = Submodels(1)
                            Submodels(1) = TempStr
                        End If
                    Else
                        QuickSort(Submodels, 0, Submodels.GetUpperBound(0), True, CompareOptions.LongThenString)
                    End If
                End If
            Next

            ' OpenOrCreate does not truncate, so bytes beyond the end of the newly written block
            ' keep whatever the file held before.
            FileStream = New System.IO.FileStream(FileName, System.IO.FileMode.OpenOrCreate)
            CVRWrite = New System.IO.BinaryWriter(FileStream)
            unitLength = 8
            Counter = 0


            unitLength = 256 'Increased from 8 characters to 256 characters

            'Get an array of the conductors that are to be output if either output array is specified.
            If IsNothing(NodesToOutput) Then ReDim NodesToOutput(0)
            If IsNothing(CondsToOutput) Then ReDim CondsToOutput(0)

            For Index = 0 To .tmmConductors.Count - 1
                ' Filtering applies only when both arrays have more than one element; otherwise
                ' every conductor is kept. NodesToOutput is tested only for its size. In filter
                ' mode a conductor is kept when its prefixed number, or the prefixed absolute
                ' value, is found in CondsToOutput, so "WALL.12" also keeps CondNo -12.
                If NodesToOutput.GetUpperBound(0) <> 0 And CondsToOutput.GetUpperBound(0) <> 0 Then
                    If .tmmConductors(Index).Submodel.Trim = "" Then
                        ' With no submodel, the bare number is searched. CondsToOutput has to be
                        ' in the order BinarySearch expects for these lookups to find their
                        ' entries.
                        If BinarySearch(.tmmConductors(Index).CondNo, CondsToOutput) <> -1 Then
                            Test = True
                        ElseIf BinarySearch(Math.Abs(.tmmConductors(Index).CondNo), CondsToOutput) <> -1 Then
                            Test = True
                        Else
                            Test = False
                        End If
                    Else
                        If BinarySearch(.tmmConductors(Index).Submodel & .tmmConductors(Index).CondNo, CondsToOutput) <> -1 Then
                            Test = True
                        ElseIf BinarySearch(.tmmConductors(Index).Submodel & Math.Abs(.tmmConductors(Index).CondNo), CondsToOutput) <> -1 Then
                            Test = True
                        Else
                            Test = False
                        End If
                    End If
                Else
                    Test = True
                End If
                ' Dropped conductors are marked by setting CondNo to 0 in the model itself, and
                ' the record loop skips CondNo 0. Counter counts the conductors that are kept.
                If Test = False Then
                    .tmmConductors(Index).CondNo = 0
                Else
                    Counter += 1
                End If

            Next
            ' Moves to the start of the block. The default of 1 leaves the first byte of the file
            ' untouched.
            FileStream.Position = Location

            CVRWrite.Write(CByte(11))
            ' The submodel count is written as one byte. More than 255 distinct strings overflow
            ' the conversion and send control to the error handler.
            CVRWrite.Write(CType(Submodels.GetUpperBound(0) + 1, Byte))
            ' Negating the count tells ReadHeaderFromBinaryFile that the names are 256 characters
            ' wide. Together with the two bytes before it, the header is 1 + 1 + 4 = 6 bytes.
            CVRWrite.Write(-Counter)

            CompareStr = ""
            If IsRunning = False Then GoTo CleanUp
            ' BinaryWriter.Write(String) adds a length prefix, and for 256 single-byte characters
            ' that prefix is two bytes, so each entry takes 258 bytes. Example: "WALL." is stored
            ' as "WALL." followed by 251 spaces; longer names are cut to 256 characters.
            For j = 0 To Submodels.GetUpperBound(0)
                TempStr = Submodels(j)
                If TempStr.Length > unitLength Then
                    TempStr = TempStr.Substring(0, unitLength)
                Else
                    TempStr = TempStr & Space(unitLength - TempStr.Length)
                End If
                CVRWrite.Write(TempStr)
            Next

            unitType = 0
            unitLength = 5
            If IsRunning = False Then GoTo CleanUp
            ' SortOutput orders the records by the text of SubmodelI followed by NodeI. CondArray
            ' carries the original positions through the sort, so the record loop can still reach
            ' each conductor.
            If SortOutput Then
                ReDim Str(.tmmConductors.Count - 1)
                ReDim CondArray(.tmmConductors.Count - 1)
                For Index = 0 To .tmmConductors.Count - 1
                    Str(Index) = .tmmConductors(Index).SubmodelI & .tmmConductors(Index).NodeI

                    CondArray(Index) = Index
                Next
                QuickSort(Str, 0, .tmmConductors.Count - 1, True, CompareOptions.LongThenString, CondArray)
            End If

            For Counter = 0 To .tmmConductors.Count - 1
                If SortOutput Then
                    Index = CondArray(Counter)
                Else
                    Index = Counter
                End If
                If .tmmConductors(Index).CondNo <> 0 Then
                    ' Each submodel is written as its position in the sorted table, so the table
                    ' order written above must not change between the two steps.
                    CVRWrite.Write(CType(BinarySearch(.tmmConductors(Index).Submodel, Submodels), Byte))
                    CVRWrite.Write(.tmmConductors(Index).CondNo)
                    If .tmmConductors(Index).CondNo = 0 Then
                        Stop
                    End If
                    CVRWrite.Write(CType(BinarySearch(.tmmConductors(Index).SubmodelI, Submodels), Byte))
                    CVRWrite.Write(.tmmConductors(Index).NodeI)
                    CVRWrite.Write(CType(BinarySearch(.tmmConductors(Index).SubmodelJ, Submodels), Byte))
                    CVRWrite.Write(.tmmConductors(Index).NodeJ)
                End If
            Next
        End With
' Closes the writer and then the stream. Reaching here from ErrHandler means a partial block may
' already be in the file.
CleanUp:
        If Not IsNothing(CVRWrite) Then
            CVRWrite.Close()
        End If
        If Not IsNothing(FileStream) Then FileStream.Close()
        ' Nothing converts to 0 for a Long, so the function returns 0 on every path.
        Return Nothing
' Stop halts under a debugger. The method then resumes at CleanUp so the file is closed.
ErrHandler:
        Stop
        Resume CleanUp
    End Function

    ''' <summary>
    ''' Returns the byte length of the block that starts at Location, worked out from its 6-byte
    ''' header alone. There is no error handler, so a missing file or a short read raises an
    ''' exception to the caller.
    ''' </summary>
    Public Function ReadHeaderFromBinaryFile(ByVal FileName As String, Optional ByVal Location As Long = 1) As Long
        Dim FileStream As New FileStream(FileName, System.IO.FileMode.Open)
        Dim CVRRead As New System.IO.BinaryReader(FileStream)
        Dim [type] As Byte
        Dim length As Short
        Dim count As Byte
        Dim Num As Int32
        Dim Ret As Int64


        length = 8
        length = 256 'Increased from 8 characters to 256 characters

        FileStream.Position = Location

        [type] = CVRRead.ReadByte()
        count = CVRRead.ReadByte()
        Num = CVRRead.ReadInt32()
        ' A negative record count marks 256-character names and a positive one marks 8-character
        ' names, and the sign is then dropped to give the record count.
        If Num < 0 Then
            length = 256
            Num = -Num
        Else
            length = 8
        End If

        ' The length is the 6 header bytes, plus each name with its length prefix (2 bytes at
        ' width 256, 1 byte at width 8), plus 15 bytes per record. Example: 3 names and a count of
        ' -100 give 6 + 258*3 + 15*100 = 2280. The result does not include Location, so the next
        ' block starts at Location + Ret.
        Ret = 6 + (length + CInt(IIf(length = 256, 2, 1))) * count + 3 * Num * 5

        CVRRead.Close()
        FileStream.Close()
        Return Ret

    End Function

    ''' <summary>
    ''' Copies InputFile to OutputFile with each include directive replaced by the lines of the
    ''' named file, nested up to ten levels, with tabs widened and backslash continuations joined. A
    ''' missing InputFile returns without creating OutputFile.
    ''' </summary>
    Public Sub ExpandIncludes(ByVal InputFile As String, ByVal OutputFile As String)
        On Error GoTo ErrHandler
        Dim FSO2 As New FSO2
        If CurSession.SessionFilename <> "" Then
            FSO2.CheckAlternateDirectories = True
            ReDim FSO2.AlternateDirectories(0)
            FSO2.AlternateDirectories(0) = FSO2.GetParentFolderName(CurSession.SessionFilename)
        End If
        If FSO2.FileExists(InputFile) = False Then
            Exit Sub
        End If
        Dim InputStr As String
        Dim IncludeFile As String
        Dim WorkStr1 As String
        Dim WorkStr2 As String
        ' Per-level arrays indexed by the current depth i, where level 0 is InputFile. LineNumbers
        ' counts the lines read at each level, and StartLines and StopLines give an optional line
        ' range, with 0 meaning no limit. Going deeper than index 10 raises an index error and
        ' lands in the handler.
        Dim TextStream(0 To 10) As StreamReaderPlus
        Dim j As Long
        ' Only slot 0 is used for output, so j stays 0 and every level writes to the same
        ' OutputFile.
        Dim TextStreamOut(0 To 10) As StreamWriterPlus
        Dim LineNumbers(0 To 10) As Long
        Dim StartLines(0 To 10) As Long
        Dim StopLines(0 To 10) As Long
        Dim i As Long
        Dim k As Integer
        Dim StreamInputs(-1) As String
        Dim StartFilePath As String
        Dim Station As Integer
        Dim SINDAInp As Boolean

        i = 0
        j = 0
        TextStream(i) = OpenStreamReader(InputFile, True, True, True)
        TextStreamOut(j) = OpenStreamWriter(OutputFile, True, True)
        Do
            InputStr = TextStream(i).ReadLine()
            LineNumbers(i) += 1
            ' Lines before the start line are counted and then discarded. The count includes
            ' continuation lines, so a range is measured in physical lines.
            If Not IsNothing(InputStr) And LineNumbers(i) < StartLines(i) Then Continue Do
            If StopLines(i) > 0 And LineNumbers(i) > StopLines(i) Then InputStr = Nothing
            ' The end of an include file or of its line range pops back to the file that included
            ' it. Only the end of the top-level file stops the loop.
            If IsNothing(InputStr) Then
                If i = 0 Then
                    Exit Do
                End If
                TextStream(i).Close()
                i = i - 1
                Continue Do
            Else
                ' Each tab becomes seven spaces, so the expanded file contains no tab characters.
                InputStr = InputStr.Replace(vbTab, "       ")
                ' A line whose trimmed text ends in "\" loses that backslash and has the next raw
                ' line appended, and this repeats for chains. Example: "GEN10,3,\" followed by
                ' "1,1,2,1,0.5" becomes "GEN10,3,1,1,2,1,0.5".
                Do Until InputStr.Trim Like "*\" = False
                    InputStr = InputStr.TrimEnd()
                    If Not IsNothing(InputStr) Then
                        InputStr = InputStr.Substring(0, Len(InputStr) - 1) & TextStream(i).ReadLine()
                        LineNumbers(i) += 1
                    Else
                        MsgBox("Error in ThermalModel.ExpandIncludes.  Unable to process line " & vbCrLf & InputStr)
                        Stop
                    End If
                Loop
            End If
            If Not IsNothing(InputStr) Then
                ' Directive keywords are matched case-insensitively after trimming. Directive
                ' lines are never copied to the output.
                If (InputStr.ToUpper.Trim Like "INCLUDE*" Or _
                    InputStr.ToUpper.Trim Like "INSERT*" Or _
                    InputStr.ToUpper.Trim Like "$ADD*" Or _
                    InputStr.ToUpper.Trim Like "$INCLUDE*") Then
                    ' A later "$" starts a trailing comment, which is cut off. The first character
                    ' is dropped at the same time, which does not matter because only the text
                    ' after the first space is used as the path.
                    If InputStr.IndexOf("$", 1) <> -1 Then
                        InputStr = InputStr.Substring(1, InputStr.IndexOf("$", 1) - 1)
                    End If
                    InputStr = InputStr.Trim
                    ' The path is everything after the first space. A path starting ".\" or "./"
                    ' is resolved against the folder of the top-level InputFile, even for a nested
                    ' include. Example: "./sub/wall.inp" becomes that folder plus "\sub\wall.inp".
                    IncludeFile = InputStr.Substring(InputStr.IndexOf(" ") + 1).Trim
                    If IncludeFile Like ".\*" Or IncludeFile Like "./*" Then
                        IncludeFile = FSO2.GetParentFolderName(InputFile) & IncludeFile.Substring(1)
                    End If
                    IncludeFile = IncludeFile.Replace("/", "\")
                    Station = 0
                    k = 0
                    If FileType = "SINDA85" And IncludeFile.LastIndexOf(",") <> -1 Then
                        WorkStr1 = IncludeFile.Substring(IncludeFile.LastIndexOf(",") + 1).Trim
                        IncludeFile = IncludeFile.Substring(0, IncludeFile.LastIndexOf(","))
                        If WorkStr1.IndexOf(":") = -1 Then
                            Station = 1
                            If IsNumericPlus(WorkStr1) Then
                                k = WorkStr1
                            Else
                                IncludeFile &= "," & WorkStr1
                            End If
                        Else
                            WorkStr2 = WorkStr1.Substring(0, WorkStr1.LastIndexOf(":")).Trim
                            If IsNumericPlus(WorkStr2) Then
                                Station = WorkStr2
                            Else
                                MsgBox("Unable to parse Include string " & vbCrLf & InputStr)
                            End If
                            WorkStr2 = WorkStr1.Substring(WorkStr1.LastIndexOf(":") + 1).Trim
                            If IsNumericPlus(WorkStr2) Then
                                k = WorkStr2
                            Else
                                MsgBox("Unable to parse Include string " & vbCrLf & InputStr)
                            End If
                        End If
                    ElseIf FileType = "SINDA/G" And IncludeFile.LastIndexOf(" ") <> -1 Then
                        WorkStr2 = IncludeFile.Substring(IncludeFile.LastIndexOf(" ") + 1)
                        IncludeFile = IncludeFile.Substring(0, IncludeFile.IndexOf(" ")).Trim
                        If WorkStr2.IndexOf(" ") = -1 Then
                            Station = 1
                            k = CInt(WorkStr2)
                        Else
                            Station = WorkStr2.Substring(1, WorkStr2.IndexOf(" ") - 1)
                            k = WorkStr2.Substring(WorkStr2.IndexOf(" ") + 1)
                        End If
                    End If
                    ' The included file is read from line Station through line k; 0 leaves that
                    ' end open.
                    StartLines(i + 1) = Station
                    StopLines(i + 1) = k
                    LineNumbers(i + 1) = 0
                    ' Tries the path as given, then the top-level file's folder joined directly,
                    ' then that folder with "\", and finally a leading "..\" form. Each success
                    ' pushes a new reader one level deeper.
                    If FSO2.FileExists(IncludeFile) Then
                        i += 1
                        TextStream(i) = OpenStreamReader(IncludeFile, True, True, True)
                    ElseIf FSO2.FileExists(FSO2.GetParentFolderName(InputFile) & IncludeFile) Then
                        i += 1
                        TextStream(i) = OpenStreamReader(FSO2.GetParentFolderName(InputFile) & IncludeFile, True, True, True)
                    ElseIf FSO2.FileExists(FSO2.GetParentFolderName(InputFile) & "\" & IncludeFile) Then
                        i += 1
                        TextStream(i) = OpenStreamReader(FSO2.GetParentFolderName(InputFile) & "\" & IncludeFile, True, True, True)
                    ElseIf IncludeFile Like "..\*" Then
                        ' For a "..\" path, the top-level file's folder is split on "\". Each
                        ' leading "..\" is stripped from the name and one folder part is blanked,
                        ' and the remaining parts are joined with "\" in front of the name.
                        StreamInputs = ParseString(FSO2.GetParentFolderName(InputFile), "\", Station)
                        Do Until Not (IncludeFile Like "..\*")
                            If Station < 0 Then Exit Do
                            StreamInputs(Station - 1) = ""
                            Station = Station - 1
                            IncludeFile = IncludeFile.Substring(3)
                        Loop
                        WorkStr1 = ""
                        For k = 0 To Station
                            WorkStr1 = WorkStr1 & StreamInputs(k) & "\"
                        Next
                        IncludeFile = WorkStr1 & IncludeFile
                        i += 1
                        TextStream(i) = OpenStreamReader(IncludeFile, True, True, True)
                    Else
                        ' When no path matches, there is a message and a Stop, and no level is
                        ' pushed, so the directive line is dropped and reading carries on in the
                        ' current file.
                        MsgBox("Include File " & IncludeFile & " not found")
                        Stop
                    End If
                Else
                    If Not IsNothing(InputStr) Then
                        TextStreamOut(j).WriteLine(InputStr)
                    End If
                End If
            End If
        Loop
        ' The main loop exits only at the end of level 0, so i is normally 0 here. j never
        ' changes.
        If i <> 0 Then
            MsgBox("Stream Input Index is not Zero at end of all files")
            Stop
        End If
        If j <> 0 Then
            MsgBox("Stream Output Index is not Zero at end of all files")
            Stop
        End If
        TextStream(0).Close()
        TextStreamOut(0).Close()

        Exit Sub
ErrHandler:
        ' The handler reports the last line with the error text, also logs it when a log stream is
        ' open, closes the readers up to the current depth and the output, and sets
        ' ErrorEncountered for callers.
        MsgBox("Error in ThermalModel.ExpandIncludes.  Last line processed was " & vbCrLf & _
               InputStr & vbCrLf & Err.Description & vbCrLf & _
               "at line number " & Err.Erl)
        If Not IsNothing(LogStream) Then
            LogStream.WriteLine("Error in ThermalModel.ExpandIncludes.  Last line processed was " & vbCrLf & _
                   InputStr & vbCrLf & Err.Description & vbCrLf & _
                   "at line number " & Err.Erl)

        End If
        If Not IsNothing(TextStream) Then
            For k = 0 To Math.Min(CInt(i), UBound(TextStream))
                If Not IsNothing(TextStream(k)) Then TextStream(k).Close()
            Next
        End If
        If Not IsNothing(TextStreamOut) AndAlso Not IsNothing(TextStreamOut(0)) Then TextStreamOut(0).Close()

        ErrorEncountered = True

        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Parses one conductor statement into one or more tmmConductors entries. A line starting with
    ''' a number is a plain or repeated conductor; a line starting with a keyword is a generated
    ''' form whose fields depend on the keyword. Fields after the number are counted from 1 in the
    ''' comments below.
    ''' </summary>
    Public Sub GetConductor(ByVal InputStr As String, ByVal TextStream As StreamReaderPlus, Optional ByVal CurrentSubmodel As String = "", Optional ByVal CurrentComment As String = "")
        On Error GoTo ErrHandler
        Dim NumStr As String
        Dim BasicStr() As String
        Dim Num As Integer
        Dim Index As Integer
        Dim j As Integer
        Dim NodeNum As String

        Dim i As Integer
        Dim CommentStr As String


        ' The submodel gets a trailing dot so that it can be put directly in front of node numbers
        ' and conductor numbers in keys such as "WALL.12".
        If CurrentSubmodel <> "" Then
            CurrentSubmodel &= "."
        End If
        ' Reads past any line starting with C, and any FAC lines after it, taking the next line
        ' trimmed. If the file ends first, nothing is added.
        Do Until InputStr.Substring(0, 1).ToUpper <> "C"
            InputStr = TextStream.ReadLine
            If IsNothing(InputStr) Then
                Exit Sub
            End If
            InputStr = InputStr.Trim
            Do Until InputStr.ToUpper Like "FAC*" = False
                InputStr = TextStream.ReadLine
                If IsNothing(InputStr) Then Exit Sub
                InputStr = InputStr.Trim
            Loop
        Loop
        ' Text after "$" becomes the trailing comment of the first conductor created from this
        ' statement.
        If InputStr.IndexOf("$") <> -1 Then
            CommentStr = InputStr.Substring(InputStr.IndexOf("$") + 1).Trim
            InputStr = InputStr.Substring(0, InputStr.IndexOf("$")).Trim
        End If
        ' All spaces are removed, expressions included, and the text is upper-cased. Example: "SIV
        ' 5, 1, 2, A 3" becomes "SIV5,1,2,A3". A result shorter than four characters makes the
        ' next Substring throw into the handler.
        InputStr = ReplaceString(InputStr, " ", "").ToUpper
        ' A comma straight after a three-letter keyword is removed, so "GEN,10,3" and "GEN10,3"
        ' parse the same way.
        If InputStr.Substring(3, 1) = "," And IsNumericPlus(InputStr.Substring(0, 3)) = False Then
            InputStr = InputStr.Substring(0, 3) & InputStr.Substring(4)
        End If
        ' A trailing comma is dropped so that it does not produce an empty last field when the
        ' line is split.
        If InputStr Like "*," Then
            InputStr = InputStr.Substring(0, InputStr.Length - 1)
        End If
        ' The statement is split on commas into BasicStr; the field count decides which form
        ' applies below.
        BasicStr = ParseString(InputStr, ",", Num)
        If IsNumericPlus(BasicStr(0)) Then ' Only numeric values are reported
            ' Exactly four fields make one conductor: number, node I, node J and conductance.
            ' Example: "12,1,CORE.7,0.5" links node 1 of the current submodel to node 7 of CORE
            ' with conductance "0.5".
            If BasicStr.GetUpperBound(0) = 3 Then

                tmmConductors.Add(CurrentSubmodel & BasicStr(0))
                With tmmConductors(tmmConductors.Count - 1)
                    .CondNo = BasicStr(0)
                    .Submodel = CurrentSubmodel
                    If IsNumericPlus(BasicStr(1)) Then
                        .SubmodelI = CurrentSubmodel
                        .NodeI = BasicStr(1)
                    Else
                        ' A qualified node such as "CORE.7" is split at its dot into SubmodelI
                        ' "CORE." and NodeI 7. An unqualified node takes the current submodel.
                        .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                        .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                    End If

                    If IsNumericPlus(BasicStr(2)) Then
                        .SubmodelJ = CurrentSubmodel
                        .NodeJ = BasicStr(2)
                    Else
                        .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                        .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                    End If
                    .CondExpression = BasicStr(3)
                    .CondGenerationType = ""
                    If .CondNo < 0 Then
                        .CondType = "R"
                    Else
                        .CondType = "L"
                    End If
                    .TrailingComment = CommentStr
                    .PreceedingComment = CurrentComment.Trim
                End With
            Else

                ' An odd field count means the statement continues. Lines are read, stripped of
                ' comments, spaces and trailing commas, and appended until the count becomes even.
                ' Reaching end of file first shows a message and adds nothing.
                Do Until (BasicStr.GetUpperBound(0) + 1) Mod 2 = 0 ' Multistring Conductor statement
                    InputStr = InputStr.Trim
                    NumStr = TextStream.ReadLine
                    If IsNothing(NumStr) Then
                        MsgBox("End of file reached prior to multi-line conductor being completed")
                        Exit Sub
                    End If
                    NumStr = NumStr.Trim
                    If NumStr.IndexOf("$") <> -1 Then
                        NumStr = NumStr.Substring(0, NumStr.IndexOf("$")).Trim
                    End If
                    NumStr = ReplaceString(NumStr, " ", "")
                    If NumStr Like "*," Then NumStr = NumStr.Substring(0, NumStr.Length - 1)
                    InputStr &= "," & NumStr
                    BasicStr = ParseString(InputStr, ",", Num)
                Loop
                ' SINDA/G repeated rows: when the fourth field is not an integer, every group of
                ' four fields is one conductor. Example: "10,1,2,0.5,11,2,3,0.7" gives conductor
                ' 10 (1 to 2, 0.5) and conductor 11 (2 to 3, 0.7).
                If FileType = "SINDA/G" And IsInteger(BasicStr(3)) = False Then
                    For Index = 0 To (BasicStr.GetUpperBound(0) + 1) / 4 - 1 'Repeating values in a row
                        tmmConductors.Add(CurrentSubmodel & CInt(BasicStr(Index * 4)).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = BasicStr(Index * 4)
                            .Submodel = CurrentSubmodel
                            If IsNumericPlus(BasicStr(4 * Index + 1)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = BasicStr(4 * Index + 1)

                            Else
                                .SubmodelI = BasicStr(4 * Index + 1).Substring(0, BasicStr(4 * Index + 1).IndexOf(".") + 1)
                                .NodeI = BasicStr(4 * Index + 1).Substring(BasicStr(4 * Index + 1).IndexOf(".") + 1)
                            End If

                            If IsNumericPlus(BasicStr(4 * Index + 2)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = BasicStr(4 * Index + 2)
                            Else
                                .SubmodelJ = BasicStr(4 * Index + 2).Substring(0, BasicStr(4 * Index + 2).IndexOf(".") + 1)
                                .NodeJ = BasicStr(4 * Index + 2).Substring(BasicStr(4 * Index + 2).IndexOf(".") + 1)
                            End If
                            .CondExpression = BasicStr(4 * Index + 3)
                            ' A reference of the form A followed by a digit or "(" gets the
                            ' submodel prefix. Example: in WALL, "A12" becomes "WALL.A12" and
                            ' "A(3)" becomes "WALL.A(3)"; with no submodel it stays as it is.
                            If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                                .CondExpression = CurrentSubmodel & .CondExpression
                            End If
                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                Else ' SINDA85
                    ' SINDA85 repeated pairs: one number, node pairs, and a shared last field.
                    ' Example: "5,1,2,3,4,0.5" gives two conductors, both numbered 5, from 1 to 2
                    ' and from 3 to 4, each with "0.5".
                    For Index = 1 To (BasicStr.GetUpperBound(0) - 1) / 2 'Repeating values in a line
                        tmmConductors.Add(CurrentSubmodel & CInt(BasicStr(0)).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = BasicStr(0)
                            .Submodel = CurrentSubmodel

                            If IsNumericPlus(BasicStr(2 * Index - 1)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = BasicStr(2 * Index - 1)
                            Else
                                .SubmodelI = BasicStr(2 * Index - 1).Substring(0, BasicStr(2 * Index - 1).IndexOf(".") + 1)
                                .NodeI = BasicStr(2 * Index - 1).Substring(BasicStr(2 * Index - 1).IndexOf(".") + 1)
                            End If

                            If IsNumericPlus(BasicStr(2 * Index)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = BasicStr(2 * Index)
                            Else
                                .SubmodelJ = BasicStr(2 * Index).Substring(0, BasicStr(2 * Index).IndexOf(".") + 1)
                                .NodeJ = BasicStr(2 * Index).Substring(BasicStr(2 * Index).IndexOf(".") + 1)
                            End If
                            .CondExpression = BasicStr(BasicStr.GetUpperBound(0))
                            If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                                .CondExpression = CurrentSubmodel & .CondExpression
                            End If
                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                End If
            End If
        Else
            ' A keyword form: the number follows the three-letter keyword. Example: "SIV5" gives
            ' "5". A number that is not numeric is reported and nothing is added.
            NodeNum = BasicStr(0).Substring(3).Trim
            ' For four-letter keywords the number starts after the fourth letter, or after a comma
            ' that follows it.
            If (BasicStr(0).Substring(0, 4) = "SIVA" Or _
                BasicStr(0).Substring(0, 4) = "SIVM" Or _
                BasicStr(0).Substring(0, 4) = "SPVA" Or _
                BasicStr(0).Substring(0, 4) = "SPVM" Or _
                BasicStr(0).Substring(0, 4) = "SIMA" Or _
                BasicStr(0).Substring(0, 4) = "SIMM" Or _
                BasicStr(0).Substring(0, 4) = "SPMA" Or _
                BasicStr(0).Substring(0, 4) = "SPMM") Then
                If BasicStr(0).Substring(4, 1) = "," Then
                    NodeNum = BasicStr(0).Substring(5).Trim
                Else
                    NodeNum = BasicStr(0).Substring(4).Trim
                End If
            End If
            If IsNumericPlus(NodeNum) = False Then
                MsgBox("Illegal value found for Cond number.  Must be numeric." & _
                       "  Last line processed was" & vbCrLf & InputStr)
                Exit Sub
            End If
            ' Dispatch uses only the first three letters, so four-letter keywords such as "SIVA"
            ' are handled by the case for their three-letter prefix.
            Select Case BasicStr(0).Substring(0, 3)
                ' CAL fields 1 and 2 are the nodes, and fields 3 to 6 make the expression
                ' field3*field4*field5/field6. Example: "CAL5,1,2,K,W,T,L" gives "K*W*T/L".
                Case "CAL"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If
                        .CondExpression = BasicStr(3) & "*" & BasicStr(4) & "*" & BasicStr(5) & "/" & BasicStr(6)
                        .CondGenerationType = "CAL"
                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "GEN"
                    ' A negative start with a positive step has the step negated, so numbers keep
                    ' moving away from zero. Example: "GEN-10,3,-1,..." gives -10, -11 and -12,
                    ' all of type "R".
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        ' Each item is numbered start + (Index - 1) * step, and both node ends
                        ' advance by their own increments. For example, "GEN10,3,1,1,1,2,1,0.5"
                        ' gives 10 (1-2), 11 (2-3) and 12 (3-4), each with conductance 0.5.
                        tmmConductors.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            If IsNumericPlus(BasicStr(3)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = CInt(BasicStr(3)) + CInt(BasicStr(4)) * (Index - 1)
                            Else
                                .SubmodelI = BasicStr(3).Substring(0, BasicStr(3).IndexOf(".") + 1)
                                .NodeI = CInt(BasicStr(3).Substring(BasicStr(3).IndexOf(".") + 1)) + CInt(BasicStr(4)) * (Index - 1)
                            End If
                            If IsNumericPlus(BasicStr(5)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = CInt(BasicStr(5)) + CInt(BasicStr(6)) * (Index - 1)
                            Else
                                .SubmodelJ = BasicStr(5).Substring(0, BasicStr(5).IndexOf(".") + 1)
                                .NodeJ = CInt(BasicStr(5).Substring(BasicStr(5).IndexOf(".") + 1)) + CInt(BasicStr(6)) * (Index - 1)
                            End If
                            .CondExpression = BasicStr(7)
                            .CondGenerationType = "GEN"
                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' Single conductor: fields 1 and 2 are the nodes and field 3 is the conductance,
                ' which gets the submodel prefix when it refers to an A entry.
                Case "SIV", "SPV", "SIVM", "SPVM", "SIVA", "SPVA"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel

                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If
                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If

                        .CondExpression = BasicStr(3)
                        If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                            .CondExpression = CurrentSubmodel & .CondExpression
                        End If
                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' The same count, step and node layout as GEN, but the conductance is
                ' field7*field8. Example: fields 7 and 8 of "A3" and "2." give "A3*2.", which
                ' becomes "WALL.A3*2." inside WALL.
                Case "SIM", "SPM", "SIMM", "SPMM", "SIMA", "SPMA"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmConductors.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            If IsNumericPlus(BasicStr(3)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = CInt(BasicStr(3)) + CInt(BasicStr(4)) * (Index - 1)
                            Else
                                .SubmodelI = BasicStr(3).Substring(0, BasicStr(3).IndexOf(".") + 1)
                                .NodeI = CInt(BasicStr(3).Substring(BasicStr(3).IndexOf(".") + 1)) + CInt(BasicStr(4)) * (Index - 1)
                            End If
                            If IsNumericPlus(BasicStr(5)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = CInt(BasicStr(5)) + CInt(BasicStr(6)) * (Index - 1)
                            Else
                                .SubmodelJ = BasicStr(5).Substring(0, BasicStr(5).IndexOf(".") + 1)
                                .NodeJ = CInt(BasicStr(5).Substring(BasicStr(5).IndexOf(".") + 1)) + CInt(BasicStr(6)) * (Index - 1)
                            End If
                            .CondExpression = BasicStr(7) & "*" & BasicStr(8)
                            If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                                .CondExpression = CurrentSubmodel & .CondExpression
                            End If
                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            .CondGenerationType = BasicStr(0).Substring(0, 3)
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' Fields 1 and 2 are the nodes, and the conductance is field4*field5. Field 3 is
                ' not used in the expression.
                Case "DIV", "DPV"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If
                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If
                        .CondExpression = BasicStr(4) & "*" & BasicStr(5)
                        If .CondExpression Like "A#*" Or .CondExpression Like "A(#*)" Then
                            .CondExpression = CurrentSubmodel & .CondExpression
                        End If
                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated like GEN, with a conductance that combines two products in series:
                ' 1./(1./(field7*field8) + 1./(field9*field10)). Example: 2, 3, 4 and 5 give
                ' "1./(1./(2*3) + 1./(4*5))". Each product gets its own prefix check.
                Case "DIM", "DPM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmConductors.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            If IsNumericPlus(BasicStr(3)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = CInt(BasicStr(3)) + CInt(BasicStr(4)) * (Index - 1)
                            Else
                                .SubmodelI = BasicStr(3).Substring(0, BasicStr(3).IndexOf(".") + 1)
                                .NodeI = CInt(BasicStr(3).Substring(BasicStr(3).IndexOf(".") + 1)) + CInt(BasicStr(4)) * (Index - 1)
                            End If
                            If IsNumericPlus(BasicStr(5)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = CInt(BasicStr(5)) + CInt(BasicStr(6)) * (Index - 1)
                            Else
                                .SubmodelJ = BasicStr(5).Substring(0, BasicStr(5).IndexOf(".") + 1)
                                .NodeJ = CInt(BasicStr(5).Substring(BasicStr(5).IndexOf(".") + 1)) + CInt(BasicStr(6)) * (Index - 1)
                            End If
                            NumStr = BasicStr(7) & "*" & BasicStr(8)
                            If NumStr Like "A#*" Or NumStr Like "A(#*)" Then
                                NumStr = CurrentSubmodel & NumStr
                            End If
                            .CondExpression = "1./(1./(" & NumStr & ") + " & "1./("
                            NumStr = BasicStr(9) & "*" & BasicStr(10)
                            If NumStr Like "A#*" Or NumStr Like "A(#*)" Then
                                NumStr = CurrentSubmodel & NumStr
                            End If
                            .CondExpression &= NumStr & "))"
                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            .CondGenerationType = BasicStr(0).Substring(0, 3)
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' BIV stores only the nodes and the keyword, and CondExpression is left unset.
                Case "BIV"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel

                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If
                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated like GEN, storing only the node ends for each generated conductor; no
                ' expression is built.
                Case "BIM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmConductors.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel

                            If IsNumericPlus(BasicStr(3)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = CInt(BasicStr(3)) + CInt(BasicStr(4)) * (Index - 1)
                            Else
                                .SubmodelI = BasicStr(3).Substring(0, BasicStr(3).IndexOf(".") + 1)
                                .NodeI = CInt(BasicStr(3).Substring(BasicStr(3).IndexOf(".") + 1)) + CInt(BasicStr(4)) * (Index - 1)
                            End If

                            If IsNumericPlus(BasicStr(5)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = CInt(BasicStr(5)) + CInt(BasicStr(6)) * (Index - 1)
                            Else
                                .SubmodelJ = BasicStr(5).Substring(0, BasicStr(5).IndexOf(".") + 1)
                                .NodeJ = CInt(BasicStr(5).Substring(BasicStr(5).IndexOf(".") + 1)) + CInt(BasicStr(6)) * (Index - 1)
                            End If

                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            .CondGenerationType = BasicStr(0).Substring(0, 3)
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' PIV is parsed like BIV: nodes, type and keyword, with no expression.
                Case "PIV"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If
                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If

                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated like BIM. Only the first generated conductor receives the statement's
                ' comments.
                Case "PIM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmConductors.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel

                            If IsNumericPlus(BasicStr(3)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = CInt(BasicStr(3)) + CInt(BasicStr(4)) * (Index - 1)
                            Else
                                .SubmodelI = BasicStr(3).Substring(0, BasicStr(3).IndexOf(".") + 1)
                                .NodeI = CInt(BasicStr(3).Substring(BasicStr(3).IndexOf(".") + 1)) + CInt(BasicStr(4)) * (Index - 1)
                            End If

                            If IsNumericPlus(BasicStr(5)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = CInt(BasicStr(5)) + CInt(BasicStr(6)) * (Index - 1)
                            Else
                                .SubmodelJ = BasicStr(5).Substring(0, BasicStr(5).IndexOf(".") + 1)
                                .NodeJ = CInt(BasicStr(5).Substring(BasicStr(5).IndexOf(".") + 1)) + CInt(BasicStr(6)) * (Index - 1)
                            End If

                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            .CondGenerationType = BasicStr(0).Substring(0, 3)
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' TVS, PER, SIT, CYC, DLT and CSP below each add one conductor with nodes from
                ' fields 1 and 2 and no expression.
                Case "TVS"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If

                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "PER"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If

                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "SIT"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If

                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "CYC"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel

                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If


                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "DLT"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel

                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If

                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "CSP"
                    tmmConductors.Add(CurrentSubmodel & NodeNum)
                    With tmmConductors(tmmConductors.Count - 1)
                        .CondNo = NodeNum
                        .Submodel = CurrentSubmodel
                        If IsNumericPlus(BasicStr(1)) Then
                            .SubmodelI = CurrentSubmodel
                            .NodeI = BasicStr(1)
                        Else
                            .SubmodelI = BasicStr(1).Substring(0, BasicStr(1).IndexOf(".") + 1)
                            .NodeI = BasicStr(1).Substring(BasicStr(1).IndexOf(".") + 1)
                        End If

                        If IsNumericPlus(BasicStr(2)) Then
                            .SubmodelJ = CurrentSubmodel
                            .NodeJ = BasicStr(2)
                        Else
                            .SubmodelJ = BasicStr(2).Substring(0, BasicStr(2).IndexOf(".") + 1)
                            .NodeJ = BasicStr(2).Substring(BasicStr(2).IndexOf(".") + 1)
                        End If


                        If .CondNo < 0 Then
                            .CondType = "R"
                        Else
                            .CondType = "L"
                        End If
                        .CondGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated like BIM, with nodes only. Any other keyword falls through the Select
                ' and adds nothing, without a message.
                Case "CSM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmConductors.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmConductors(tmmConductors.Count - 1)
                            .CondNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel

                            If IsNumericPlus(BasicStr(3)) Then
                                .SubmodelI = CurrentSubmodel
                                .NodeI = CInt(BasicStr(3)) + CInt(BasicStr(4)) * (Index - 1)
                            Else
                                .SubmodelI = BasicStr(3).Substring(0, BasicStr(3).IndexOf(".") + 1)
                                .NodeI = CInt(BasicStr(3).Substring(BasicStr(3).IndexOf(".") + 1)) + CInt(BasicStr(4)) * (Index - 1)
                            End If

                            If IsNumericPlus(BasicStr(5)) Then
                                .SubmodelJ = CurrentSubmodel
                                .NodeJ = CInt(BasicStr(5)) + CInt(BasicStr(6)) * (Index - 1)
                            Else
                                .SubmodelJ = BasicStr(5).Substring(0, BasicStr(5).IndexOf(".") + 1)
                                .NodeJ = CInt(BasicStr(5).Substring(BasicStr(5).IndexOf(".") + 1)) + CInt(BasicStr(6)) * (Index - 1)
                            End If

                            If .CondNo < 0 Then
                                .CondType = "R"
                            Else
                                .CondType = "L"
                            End If
                            .CondGenerationType = BasicStr(0).Substring(0, 3)
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
            End Select
        End If
        Exit Sub
' Conductors added before the error stay in the list. The handler reports and logs the line and
' sets ErrorEncountered for callers.
ErrHandler:
        MsgBox("Error in ThermalModel.GetConductor.  Last line read was " & vbCrLf & _
               InputStr & vbCrLf & Err.Description & vbCrLf & _
               "at line number " & Err.Erl)
        If Not IsNothing(LogStream) Then
            LogStream.WriteLine("Error in ThermalModel.GetConductor.  Last line read was " & vbCrLf & _
                   InputStr & vbCrLf & Err.Description & vbCrLf & _
                   "at line number " & Err.Erl)
        End If
        ErrorEncountered = True

        Exit Sub
        Resume
    End Sub
    ''' <summary>
    ''' Parses one node statement into one or more tmmNodes entries. A numeric first field gives a
    ''' single node, and a keyword first field gives single or generated nodes, with the capacitance
    ''' text and NodeType worked out per keyword.
    ''' </summary>
    Public Sub GetNode(ByVal InputStr As String, ByVal TextStream As StreamReaderPlus, Optional ByVal CurrentSubmodel As String = "", Optional ByVal CurrentComment As String = "")
        On Error GoTo ErrHandler
        Dim NumStr As String
        Dim BasicStr() As String
        Dim Num As Integer
        Dim Index As Integer
        Dim j As Integer
        Dim NodeNum As String
        Dim CommentStr As String
        Dim StrExpression As String
        If CurrentSubmodel <> "" Then
            CurrentSubmodel &= "."
        End If
        ' Reads past lines that are exactly "C", or that start with the seven-space SINDA/G REM
        ' card. If the file ends first, nothing is added.
        Do Until InputStr.Substring(0).ToUpper <> "C" And Not InputStr.StartsWith("       REM")
            InputStr = TextStream.ReadLine()
            If IsNothing(InputStr) Then
                Exit Sub
            End If
            InputStr = InputStr.Trim
        Loop
        If InputStr.IndexOf("$") <> -1 Then
            CommentStr = InputStr.Substring(InputStr.IndexOf("$") + 1).Trim
            InputStr = InputStr.Substring(0, InputStr.IndexOf("$")).Trim
        End If
        ' The same normalisation as in GetConductor: spaces removed, upper case, and the comma
        ' after a three-letter keyword dropped. Example: "GEN, 20, 3" becomes "GEN20,3".
        InputStr = ReplaceString(InputStr, " ", "").ToUpper
        If InputStr.Substring(3, 1) = "," And IsNumericPlus(InputStr.Substring(0, 3)) = False Then
            InputStr = InputStr.Substring(0, 3) & InputStr.Substring(4)
        End If
        BasicStr = ParseString(InputStr, ",", Num)
        ' A plain node uses field 0 as the number, field 1 as the temperature and field 2 as the
        ' capacitance. Any further fields are ignored, and fewer than three fields raise an error
        ' into the handler.
        If IsNumericPlus(BasicStr(0)) Then ' Only numeric values are reported
            ' The key drops a leading minus while NodeNo keeps it. Example: "-5" in WALL gives key
            ' "WALL.5" and NodeNo -5.
            tmmNodes.Add(CurrentSubmodel & IIf(BasicStr(0).Substring(0, 1) = "-", BasicStr(0).Substring(1), BasicStr(0)).ToString)
            With tmmNodes(tmmNodes.Count - 1)
                .NodeNo = CInt(BasicStr(0))
                .Submodel = CurrentSubmodel
                .TempExpression = BasicStr(1)
                .CapExpression = BasicStr(2)
                .NodeGenerationType = "   "
                ' The type comes from two signs. Example: NodeNo -5 with capacitance "-1." gives
                ' "H", 5 with "-1." gives "A", -5 with "1." gives "B", and 5 with "1." gives "D".
                If .CapExpression Like "-*" Then
                    If .NodeNo < 0 Then
                        .NodeType = "H"
                    Else
                        .NodeType = "A"
                    End If
                Else
                    If .NodeNo < 0 Then
                        .NodeType = "B"
                    Else
                        .NodeType = "D"
                    End If
                End If
                .TrailingComment = CommentStr
                .PreceedingComment = CurrentComment.Trim
            End With
        Else
            ' The number follows the keyword. A non-numeric value shows a message and adds
            ' nothing. An unrecognised keyword falls through the Select below without a message.
            NodeNum = BasicStr(0).Substring(3).Trim
            If IsNumericPlus(NodeNum) = False Then
                MsgBox("Illegal value found for Node number.  Must be numeric")
                Exit Sub
            End If
            Select Case BasicStr(0).Substring(0, 3)
                ' CAL nodes use the same fields as a plain node, and are tagged "CAL".
                Case "CAL"
                    tmmNodes.Add(CurrentSubmodel & NodeNum)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NodeNum
                        .Submodel = CurrentSubmodel
                        .TempExpression = BasicStr(1)
                        .CapExpression = BasicStr(2)
                        .NodeGenerationType = "CAL"
                        If .CapExpression Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "GEN"
                    ' GEN fields: 1 is the count, 2 the step, 3 the temperature and 4 the
                    ' capacitance. A negative start with a positive step has the step negated.
                    ' Example: "GEN-20,3,1,70.,0.5" gives -20, -21 and -22 with keys "20", "21"
                    ' and "22", each of type "B".
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        If CInt(NodeNum) < 0 Then
                            ' For a negative number the first character of its text, the minus
                            ' sign, is removed from the key.
                            tmmNodes.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString.Substring(1))
                        Else
                            tmmNodes.Add(CurrentSubmodel & (CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        End If
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = BasicStr(3)
                            .CapExpression = BasicStr(4)
                            .NodeGenerationType = "GEN"
                            If .CapExpression Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = CommentStr
                            .PreceedingComment = CurrentComment.Trim
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' The capacitance is field2*field3 with the prefix check. The type uses the sign
                ' of field 3 alone, not the sign of the product.
                Case "SIV", "SPV"
                    tmmNodes.Add(CurrentSubmodel & NodeNum)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NodeNum
                        .Submodel = CurrentSubmodel
                        .TempExpression = BasicStr(1)
                        .CapExpression = BasicStr(2) & "*" & BasicStr(3)
                        If .CapExpression Like "A#*" Or .CapExpression Like "A(#*)" Then
                            .CapExpression = CurrentSubmodel & .CapExpression
                        End If
                        If BasicStr(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated like GEN, with temperature in field 3, capacitance field4*field5 and
                ' the type from the sign of field 5. Math.Abs removes the sign from each key.
                Case "SIM", "SPM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmNodes.Add(CurrentSubmodel & Math.Abs(CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = BasicStr(3)
                            .CapExpression = BasicStr(4) & "*" & BasicStr(5)
                            If .CapExpression Like "A#*" Or .CapExpression Like "A(#*)" Then
                                .CapExpression = CurrentSubmodel & .CapExpression
                            End If
                            If BasicStr(5) Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = CommentStr
                            .PreceedingComment = CurrentComment.Trim
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' The capacitance is a series combination:
                ' 1./(1./(field2*field3)+1./(field4*field5)). Example: 2, 3, 4 and 5 give
                ' "1./(1./(2*3)+1./(4*5))". The type follows the sign of field 3.
                Case "DIV", "DPV"
                    tmmNodes.Add(CurrentSubmodel & NodeNum)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NodeNum
                        .Submodel = CurrentSubmodel
                        .TempExpression = BasicStr(1)
                        StrExpression = BasicStr(2) & "*" & BasicStr(3)
                        If StrExpression Like "A#*" Or StrExpression Like "A(#*)" Then
                            StrExpression = CurrentSubmodel & StrExpression
                        End If
                        .CapExpression = "1./(1./(" & StrExpression & ")+1./("
                        StrExpression = BasicStr(4) & "*" & BasicStr(5)
                        If StrExpression Like "A#*" Or StrExpression Like "A(#*)" Then
                            StrExpression = CurrentSubmodel & StrExpression
                        End If
                        .CapExpression = .CapExpression & StrExpression & "))"
                        If BasicStr(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated form of DIV: temperature in field 3 and the series capacitance built
                ' from fields 4 to 7, with the type from the sign of field 5.
                Case "DIM", "DPM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmNodes.Add(CurrentSubmodel & Math.Abs(CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = BasicStr(3)
                            StrExpression = BasicStr(4) & "*" & BasicStr(5)
                            If StrExpression Like "A#*" Or StrExpression Like "A(#*)" Then
                                StrExpression = CurrentSubmodel & StrExpression
                            End If
                            .CapExpression = "1./(1./(" & StrExpression & ")+1./("
                            StrExpression = BasicStr(6) & "*" & BasicStr(7)
                            If StrExpression Like "A#*" Or StrExpression Like "A(#*)" Then
                                StrExpression = CurrentSubmodel & StrExpression
                            End If
                            .CapExpression = .CapExpression & StrExpression & "))"
                            If BasicStr(5) Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = CommentStr
                            .PreceedingComment = CurrentComment.Trim
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' BIV stores the temperature and the type, taken from the sign of field 3.
                ' CapExpression is left unset.
                Case "BIV"
                    tmmNodes.Add(CurrentSubmodel & NodeNum)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NodeNum
                        .Submodel = CurrentSubmodel
                        .TempExpression = BasicStr(1)
                        If BasicStr(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Generated like DIM, with the same series capacitance built from fields 4 to 7.
                Case "BIM"
                    If CInt(NodeNum) < 0 AndAlso CInt(BasicStr(2)) > 0 Then BasicStr(2) = "-" & BasicStr(2)
                    For Index = 1 To BasicStr(1)
                        tmmNodes.Add(CurrentSubmodel & Math.Abs(CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))).ToString)
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NodeNum) + (Index - 1) * CInt(BasicStr(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = BasicStr(3)
                            StrExpression = BasicStr(4) & "*" & BasicStr(5)
                            If StrExpression Like "A#*" Or StrExpression Like "A(#*)" Then
                                StrExpression = CurrentSubmodel & StrExpression
                            End If
                            .CapExpression = "1./(1./(" & StrExpression & ")+1./("
                            StrExpression = BasicStr(6) & "*" & BasicStr(7)
                            If StrExpression Like "A#*" Or StrExpression Like "A(#*)" Then
                                StrExpression = CurrentSubmodel & StrExpression
                            End If
                            .CapExpression = .CapExpression & StrExpression & "))"
                            If BasicStr(5) Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = CommentStr
                            .PreceedingComment = CurrentComment.Trim
                            If Index = 1 Then
                                .TrailingComment = CommentStr
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                ' SIT and CYC store only the temperature, the type from the sign of field 3, and
                ' the keyword.
                Case "SIT"
                    tmmNodes.Add(CurrentSubmodel & NodeNum)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NodeNum
                        .Submodel = CurrentSubmodel
                        .TempExpression = BasicStr(1)
                        If BasicStr(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "CYC"
                    tmmNodes.Add(CurrentSubmodel & NodeNum)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NodeNum
                        .Submodel = CurrentSubmodel
                        .TempExpression = BasicStr(1)
                        If BasicStr(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = BasicStr(0).Substring(0, 3)
                        .TrailingComment = CommentStr
                        .PreceedingComment = CurrentComment.Trim
                    End With

            End Select
        End If
        Exit Sub
ErrHandler:
        ' Nodes added before the error stay in the list. The handler reports and logs the line and
        ' sets ErrorEncountered for callers.
        MsgBox("Error in ThermalModel.GetNode.  Last line read was " & vbCrLf & _
               InputStr & vbCrLf & Err.Description & vbCrLf & _
               "at line number " & Err.Erl)
        If Not IsNothing(LogStream) Then
            LogStream.WriteLine("Error in ThermalModel.GetNode.  Last line read was " & vbCrLf & _
                   InputStr & vbCrLf & Err.Description & vbCrLf & _
                   "at line number " & Err.Erl)
        End If
        ErrorEncountered = True

        Exit Sub
        Resume
    End Sub

End Class
