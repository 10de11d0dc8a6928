' Loads a thermal model's node and conductor lists from three binary files into the model's
' tmmNodes and tmmConductors collections and the tarpGlobals node and submodel arrays. A header
' file named by FileName supplies the submodel, node and conductor counts; the NODTRE file beside
' it then supplies each submodel's nodes, and the CONDTRE file supplies each submodel's conductors
' with their two end nodes. The node pass must finish before the conductor pass, because conductor
' ends are given as node sequence numbers that are resolved through the nodes just added and
' through the sorted tarpGlobals.tmmNodeList. Any runtime error or thrown exception ends in a
' message box rather than reaching the caller.
Imports VB = Microsoft.VisualBasic
Imports System.IO

Namespace TARP
Partial Public Class ThermalModel

    ''' <summary>
    ''' When FormOutput is True, Status and Progress are used directly, so both must be supplied in
    ''' that case.
    ''' </summary>
    Sub ReadCR_CSR_File(Optional ByVal ReadNodes As Boolean = True, Optional ByVal ReadConductors As Boolean = True, Optional ByVal ReadAll As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing)

        Dim f2 As New Common.FSO2

        ' Step, in percent, by which the progress display advances; PrevPct holds the last
        ' percentage shown.
        Dim e As Single = 1
        Dim PrevPct As Single

        On Error GoTo errorhandler

        ' Receives values that are read only to move the reader past fields whose contents are not
        ' kept.
        Dim SubTot As Long

        If FileName = "" Then
            MsgBox("No Filename specified for Thermal Model")
            Exit Sub
        Else
            ' A relative FileName is resolved against the session file's folder, both through the
            ' alternate directory given to the existence check and through the process's current
            ' directory, which the FileStream below relies on.
            If Not tarpSession.SessionFilename = "" Then
                f2.CheckAlternateDirectories = True
                ReDim f2.AlternateDirectories(0)
                f2.AlternateDirectories(0) = f2.GetParentFolderName(tarpSession.SessionFilename)
                ChDir(f2.GetParentFolderName(tarpSession.SessionFilename))
            End If

            If Not f2.FileExists(FileName) Then
                MsgBox("Filename specified for Thermal Model not found")
                Exit Sub
            End If
        End If

        If FormOutput Then
            Progress.Visible = True
        End If

        ' The header is a fixed sequence of 8-byte fields, so every read below must stay in place
        ' for the later fields to land at the right offsets.
        Dim sz As New FileStream(FileName, FileMode.Open)
        Dim c As New BinaryReader(sz)

        Dim cr, csr, cout, compressed, versiontag, maxvarsz As Long
        Dim Nmax As Long
        Dim Nd, Na, Nb, NTot, Nh, Nofn, Nodes, Ngrd As Long
        Dim tot, Cmax, lprtcd, lprtcr, ldbgcr, ldbgcd As Long
        Dim System_Type As Long
        Dim SYS_LGTH As Double
        Dim Err_tol As Long
        Dim Cr_Version_Date, Cd_Version_Date As Long

        'read some integers to determine pointers
        Nofn = c.ReadInt64      'Number of submodels
        cr = c.ReadInt64
        csr = c.ReadInt64
        ' These four fields are skipped.
        SubTot = c.ReadInt64()
        SubTot = c.ReadInt64()
        SubTot = c.ReadInt64()
        SubTot = c.ReadInt64()
        Nodes = c.ReadInt64     'Number of nodes
        tot = c.ReadInt64       'Number of conductors
        Nd = c.ReadInt64
        Na = c.ReadInt64
        Nb = c.ReadInt64
        Nh = c.ReadInt64
        Ngrd = c.ReadInt64
        Cmax = c.ReadInt64
        NTot = c.ReadInt64
        maxvarsz = c.ReadInt64
        System_Type = c.ReadInt64
        SubTot = c.ReadInt64
        lprtcd = c.ReadInt64
        lprtcr = c.ReadInt64
        ldbgcr = c.ReadInt64
        ldbgcd = c.ReadInt64
        Err_tol = c.ReadInt64
        cout = c.ReadInt64
        compressed = c.ReadInt64
        Cr_Version_Date = c.ReadInt64
        Cd_Version_Date = c.ReadInt64
        ' The one Double is also 8 bytes wide, so the fields that follow keep the 8-byte spacing.
        SYS_LGTH = c.ReadDouble
        Nmax = c.ReadInt64
        versiontag = c.ReadInt64

        c.Close()
        sz.Close()

        ' NODTRE is taken from the folder of FileName's full path, not from the current directory.
        sz = New FileStream(f2.GetParentFolderName(Path.GetFullPath(FileName)) & "\NODTRE", FileMode.Open)
        c = New BinaryReader(sz)

        ' Indexed from 1 by CurrentNode + I, so the total node count in NODTRE must not exceed the
        ' header's Nodes value.
        Dim LocalNodeID(Nodes) As String
        Dim BaseD(Nofn), BaseA(Nofn), BaseB(Nofn), BaseH(Nofn) As Long
        Dim SubmodelNames(Nofn) As String
        Dim I As Integer
        Dim NumSubCircuitNodes As Integer
        Dim SCIndex As Integer
        Dim CurrentNode As Long = 0
        ' Nodes already in tmmNodes keep their positions; the nodes appended from NODTRE start at
        ' NodeBase, which the sequence check and the conductor lookups depend on.
        Dim NodeBase As Integer = tmmNodes.Count

        ReDim tarpGlobals.tmmSubmodels(Nofn)

        sz.Position = 0
        ' NODTRE starts with one 8-byte field that is skipped.
        SubTot = c.ReadInt64
        ' Each pass of the For restarts at submodel 1 and overwrites the per-submodel arrays, so
        ' the file is read as repeated groups of up to Nofn submodels until its end.
        While sz.Position < sz.Length
            'loop through the file and get each of the nodes
            For SCIndex = 1 To Nofn

                'next submodel
                SubmodelNames(SCIndex) = New String(c.ReadChars(32))
                SubmodelNames(SCIndex) = SubmodelNames(SCIndex).Trim()
                ' A blank 32-character name ends the current group of submodels early.
                If SubmodelNames(SCIndex) = "" Then
                    Exit For
                End If
                'get node counts for the current sub-circuit
                BaseD(SCIndex) = c.ReadInt64
                ' The counts are stored in the order D, A, H, B, while the node type ranges below
                ' are laid out as D, A, B, H.
                BaseA(SCIndex) = c.ReadInt64
                BaseH(SCIndex) = c.ReadInt64
                BaseB(SCIndex) = c.ReadInt64

                'read ids for all nodes in current submodel
                NumSubCircuitNodes = BaseD(SCIndex) + BaseA(SCIndex) + BaseB(SCIndex) + BaseH(SCIndex)
                For I = 1 To NumSubCircuitNodes

                    'get node label for current sub circuit
                    LocalNodeID(I + CurrentNode) = SubmodelNames(SCIndex) & "." & c.ReadInt64.ToString
                    ' The second field of each node record is its 1-based sequence number in
                    ' NODTRE, kept in PreceedingComment for the check and the conductor mapping
                    ' below.
                    SubTot = c.ReadInt64
                    tmmNodes.Add(LocalNodeID(I + CurrentNode))
                    tmmNodes(tmmNodes.Count - 1).Submodel = SubmodelNames(SCIndex)
                    ' The node number is the text after the first dot of the ID, e.g. "WALL.12"
                    ' gives 12.
                    tmmNodes(tmmNodes.Count - 1).NodeNo = CLng(tmmNodes(tmmNodes.Count - 1).NodeID.Substring(tmmNodes(tmmNodes.Count - 1).NodeID.IndexOf(".") + 1))
                    tmmNodes(tmmNodes.Count - 1).PreceedingComment = SubTot

                    'As it is, it is easier to save node "type" instead of generating it on the fly.
                    If I <= BaseD(SCIndex) Then
                        ' Types follow cumulative count ranges: with D=2, A=1, B=0, H=3, positions
                        ' 1-2 are D, 3 is A and 4-6 are H.
                        tmmNodes(tmmNodes.Count - 1).NodeType = "D"
                    ElseIf I <= BaseD(SCIndex) + BaseA(SCIndex) Then
                        tmmNodes(tmmNodes.Count - 1).NodeType = "A"
                    ElseIf I <= BaseD(SCIndex) + BaseA(SCIndex) + BaseB(SCIndex) Then
                        tmmNodes(tmmNodes.Count - 1).NodeType = "B"
                    ElseIf I <= BaseD(SCIndex) + BaseA(SCIndex) + BaseB(SCIndex) + BaseH(SCIndex) Then
                        tmmNodes(tmmNodes.Count - 1).NodeType = "H"
                    End If

                Next I

                ' Moves the array offset past this submodel so the next submodel's nodes follow on
                ' in LocalNodeID.
                CurrentNode = CurrentNode + (BaseD(SCIndex) + BaseA(SCIndex) + BaseB(SCIndex) + BaseH(SCIndex))

            Next
        End While

        c.Close()
        sz.Close()

        Dim CommentString() As String
        Dim NodeLCNO() As Integer

        ' These arrays cover every node in tmmNodes, including those present before this call.
        ReDim CommentString(tmmNodes.Count - 1), NodeLCNO(tmmNodes.Count - 1), tarpGlobals.tmmNodeList(tmmNodes.Count - 1)

        For I = 0 To tmmNodes.Count - 1
            CommentString(I) = tmmNodes(I).NodeID
            tarpGlobals.tmmNodeList(I) = tmmNodes(I).NodeID
            NodeLCNO(I) = CInt(tmmNodes(I).PreceedingComment)

            ' Every node read from NODTRE must have a stored sequence number equal to its
            ' position after NodeBase plus one.
            If I >= NodeBase AndAlso NodeLCNO(I) <> I + 1 - NodeBase Then
                ' With NodeBase = 10, the node at position 12 must carry sequence number 3; the
                ' exception is caught by errorhandler and reported there.
                Throw New InvalidDataException("Node sequence number " & NodeLCNO(I) & " does not match its position in NODTRE")
            End If
        Next


        ' tmmNodeList must be sorted here because the conductor pass finds node positions in it by
        ' binary search.
        Common.QuickSort(tarpGlobals.tmmNodeList, 0, tmmNodes.Count - 1, True, Common.CompareOptions.LongThenString, "Unknown", False)

        ' CONDTRE lies in the same folder as NODTRE and also starts with one skipped 8-byte field.
        sz = New FileStream(f2.GetParentFolderName(Path.GetFullPath(FileName)) & "\CONDTRE", FileMode.Open)
        c = New BinaryReader(sz)

        Dim numsubcktconductors As Integer
        Dim RadCondNames() As String
        Dim NodeA() As Integer
        Dim NodeB() As Integer
        Dim NumLRConductorsSC(), NumRadConductorsSC() As Long
        Dim NodeONode2() As Long

        CurrentNode = 0
        ReDim RadCondNames(tot), NodeA(tot), NodeB(tot), NumLRConductorsSC(Nofn), NumRadConductorsSC(Nofn)

        sz.Position = 0
        SubTot = c.ReadInt64
        ' Cache from node sequence number to position in the sorted tmmNodeList; -1 marks a node
        ' not yet looked up, so each node is searched for at most once.
        ReDim NodeONode2(tarpGlobals.tmmNodeList.GetUpperBound(0) + 1)
        For I = 0 To tarpGlobals.tmmNodeList.GetUpperBound(0)
            NodeONode2(NodeLCNO(I)) = -1
        Next

        If FormOutput Then
            Status.Panels(0).Text = "Reading " & tot & " Conductors/Node Pairs..."
        End If

        ' Stops at the end of the file or once the header's conductor count is reached, whichever
        ' comes first.
        While sz.Position < sz.Length AndAlso CurrentNode < tot
            ' tmmSubmodels is reallocated on each pass, so it ends up holding the names from the
            ' last group read.
            ReDim tarpGlobals.tmmSubmodels(Nofn)

            For SCIndex = 1 To Nofn
                ' Stops mid-group once all tot conductors have been read.
                If CurrentNode = tot Then Exit For

                SubmodelNames(SCIndex) = New String(c.ReadChars(32))
                SubmodelNames(SCIndex) = SubmodelNames(SCIndex).Trim()
                tarpGlobals.tmmSubmodels(SCIndex) = SubmodelNames(SCIndex)

                'get conductor counts for the current sub-circuit
                NumLRConductorsSC(SCIndex) = c.ReadInt64
                NumRadConductorsSC(SCIndex) = c.ReadInt64

                ' Each submodel lists its L conductors first and then its R conductors.
                numsubcktconductors = NumLRConductorsSC(SCIndex) + NumRadConductorsSC(SCIndex)

                'read ids for all conductors in current submodel
                For I = 1 To numsubcktconductors

                    'get conductor label for current sub circuit
                    RadCondNames(I + CurrentNode) = SubmodelNames(SCIndex) & "." & c.ReadInt64.ToString
                    ' The second field of each conductor record is skipped; the next two are the
                    ' sequence numbers of its end nodes.
                    SubTot = c.ReadInt64
                    ' NodeA and NodeB are 1-based node sequence numbers, so subtracting 1 and
                    ' adding NodeBase gives the position in tmmNodes.
                    NodeA(I + CurrentNode) = c.ReadInt64
                    NodeB(I + CurrentNode) = c.ReadInt64

                    tmmConductors.Add(RadCondNames(I + CurrentNode))

                    tmmConductors(tmmConductors.Count - 1).SubmodelIndex = SCIndex
                    ' The conductor number is the text after the first dot, as for nodes.
                    tmmConductors(tmmConductors.Count - 1).CondNo = CLng(RadCondNames(I + CurrentNode).Substring(RadCondNames(I + CurrentNode).IndexOf(".") + 1))

                    If I <= NumLRConductorsSC(SCIndex) Then
                        tmmConductors(tmmConductors.Count - 1).CondType = "L"
                    ElseIf I <= (NumLRConductorsSC(SCIndex) + NumRadConductorsSC(SCIndex)) Then
                        tmmConductors(tmmConductors.Count - 1).CondType = "R"
                    End If

                    Dim Submodel1, Submodel2 As String
                    Dim NodeLC1, NodeLC2 As Integer

                    ' With NodeBase = 10 and NodeA = 3, the first end node is tmmNodes(12).
                    Submodel1 = tmmNodes(NodeBase + NodeA(I + CurrentNode) - 1).Submodel
                    NodeLC1 = tmmNodes(NodeBase + NodeA(I + CurrentNode) - 1).NodeNo
                    Submodel2 = tmmNodes(NodeBase + NodeB(I + CurrentNode) - 1).Submodel
                    NodeLC2 = tmmNodes(NodeBase + NodeB(I + CurrentNode) - 1).NodeNo

                    ' Only the first conductor touching a node pays for the binary search; later
                    ' ones reuse the cached position.
                    If NodeONode2(NodeA(I + CurrentNode)) = -1 Then
                        NodeONode2(NodeA(I + CurrentNode)) = Common.BinarySearch(Submodel1 & "." & NodeLC1, tarpGlobals.tmmNodeList, Common.CompareOptions.StringOnly, -1, 0, -1)
                    End If
                    If NodeONode2(NodeB(I + CurrentNode)) = -1 Then
                        NodeONode2(NodeB(I + CurrentNode)) = Common.BinarySearch(Submodel2 & "." & NodeLC2, tarpGlobals.tmmNodeList, Common.CompareOptions.StringOnly, -1, 0, -1)
                    End If

                    ' NodeIIndex and NodeJIndex are positions in the sorted tmmNodeList, not in
                    ' tmmNodes.
                    tmmConductors(tmmConductors.Count - 1).NodeIIndex = NodeONode2(NodeA(I + CurrentNode))
                    tmmConductors(tmmConductors.Count - 1).NodeJIndex = NodeONode2(NodeB(I + CurrentNode))

                    If FormOutput Then
                        ' Checked only every 40000 conductors, and PrevPct rises by at most e per
                        ' check: with tot = 100000 and PrevPct = 0, the check at 40000 shows 1.0%
                        ' even though about 40% has been read.
                        If tmmConductors.Count Mod 40000 = 0 Then
                            If (tmmConductors.Count - 1) / tot * 100 > PrevPct + e Then
                                PrevPct = PrevPct + e
                                If PrevPct <= 100 Then
                                    Status.Panels(2).Text = VB.Format(PrevPct, "0.0") & "%"
                                    Status.Refresh()
                                    Progress.Value = CInt(PrevPct)
                                End If
                            End If
                        End If
                    End If

                Next

                ' Moves the conductor array offset past this submodel.
                CurrentNode = CurrentNode + (NumLRConductorsSC(SCIndex) + NumRadConductorsSC(SCIndex))
            Next

        End While

        c.Close()
        sz.Close()

        If FormOutput Then
            Progress.Visible = False
        End If


        Exit Sub
errorhandler:
        ' Reports the error, then closes whichever of the reader and stream are open, so the file
        ' being read at the time is not left locked.
        MsgBox("Error in ReadCR_CSR_File: " & Err.Description)
        If c IsNot Nothing Then c.Close()
        If sz IsNot Nothing Then sz.Close()
        Exit Sub

    End Sub


End Class
End Namespace
