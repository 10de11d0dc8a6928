' Loads a thermal model input file into this class's node and conductor collections. Included
' files are first expanded into a temporary "_Expanded.tmp" copy beside the input, and that copy
' is then read three times. The first pass gathers submodel names and register name/value pairs.
' The second pass feeds NODE DATA cards to GetNode to build a sorted node-name list. The third
' pass rebuilds nodes and hands CONDUCTOR DATA cards, after register substitution and optional
' radiation-conductor filtering, to GetConductor. Every pass tracks the current header block and
' submodel, and joins the comment lines just before each card into one description string.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Environment
Imports Microsoft
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Array
Imports System.Double
Imports System.Runtime.InteropServices.Marshal

Namespace TARP
Partial Public Class ThermalModel
    ''' <summary>
    ''' ReadNodes and ReadConductors decide what the third pass stores, and ReadAll is only
    ''' forwarded to the CSR reader. When FormOutput is True, Status and Progress must be supplied,
    ''' because they are dereferenced without a check. StatusListBox is optional and only gets
    ''' timestamped progress lines.
    ''' </summary>
    Public Sub ReadModel(Optional ByVal ReadNodes As Boolean = True, Optional ByVal ReadConductors As Boolean = True, Optional ByVal ReadAll As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing, Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal OutputToLogStream As Boolean = False, Optional ByVal StatusListBox As System.Windows.Forms.ListBox = Nothing)
        Dim FSO As New FSO2
        Dim strReader As StreamReaderPlus
        Dim InputStr As String
        Dim HeaderKey As String
        Dim HeaderLine As String
        Dim CommentChar As String
        Dim CommentChar2 As String
        Dim CurHdr As String
        Dim CurSubmodel As String
        Dim RegName(), RegVal() As String
        Dim RegPair As Integer
        Dim Index As Integer
        Dim ReplaceCount As Integer
        Dim TMMSubmodelCount As Integer = 0
        Dim RegisterCount As Integer
        ' Register names (tmpStr2) and their values (tmpStr3) are parallel arrays. Each starts
        ' with 1001 slots and grows by 1000 when full, and after the first pass both are trimmed
        ' to the exact count.
        Dim tmpStr2(1000), tmpStr3(1000) As String
        ' Progress is reported in 5-percent steps. For example, with 5 already shown, a reading of
        ' 9.8% does not exceed 5+5, so the next step appears only once the fraction passes 10%.
        Dim DisplayFreq As Integer = 5
        Dim tmpStr As String
        Dim FileSize As Long
        Dim oSW As StreamWriterPlus
        Dim SubsBltStr As String
        Dim SubsNotBltStr As String
        Dim NextCount As Integer
        Dim tkk As Integer
        Dim tPos As Long
        Dim tList As Long
        Dim tmpStr1 As String
        Dim tArrSort As Boolean
        Dim tArr() As String
        Dim tVals() As String
        Dim tIndex As Integer
        Dim tJK As String
        Dim tIx As String
        Dim tPrevNode As String
        Dim tJ As Double
        Dim tJ2 As Double
        Dim tPrevTemp As Double
        Dim tPos2 As Long
        Dim tRadkHF As Double
        Dim tKeepFilt As Boolean
        Dim tSpInt As Double
        Dim tSpVal As Double
        Dim tFiltInt As Double
        Dim tFiltVal As Double
        Dim tRadkCount As Long
        Dim dNext As Long
        Dim hI, hJ As Integer

        ' Any runtime error in any of the three passes jumps to L18, which shows one message box
        ' and then leaves the method instead of raising to the caller.
        On Error GoTo L18
        ' Toggled by marker lines in the expanded file and passed to GetConductor with every
        ' conductor card, so each conductor is tagged by whether it lies inside that marked block.
        Dim tRadkFile As Boolean = False

        ' The filter is later matched as a plain substring against upper-cased card text, so it is
        ' upper-cased here and wildcard stars are removed; "*wall*" becomes "WALL".
        ConductorTextFilter = ConductorTextFilter.ToUpper
        If ConductorTextFilter.Contains("*") = True Then ConductorTextFilter = ConductorTextFilter.Replace("*", "")

        ' Wrapping the list in commas lets each name be found as ",NAME," without partial matches.
        ' For example "a,b" becomes ",A,B," and an empty list becomes ",".
        If IsNothing(SubmodelsNotBuilt) Then SubmodelsNotBuilt = ""
        SubsNotBltStr = SubmodelsNotBuilt
        SubsNotBltStr = SubsNotBltStr.ToUpper
        If SubsNotBltStr = "" Then SubsNotBltStr = ","
        If SubsNotBltStr.Substring(0, 1) <> "," Then SubsNotBltStr = "," & SubsNotBltStr
        If SubsNotBltStr.Substring(SubsNotBltStr.Length - 1, 1) <> "," Then SubsNotBltStr = SubsNotBltStr & ","

        ' Each built-submodel name is trimmed and suffixed with "." to match how TMMSubmodels
        ' stores names. An empty last entry from a trailing comma is dropped, and the array is
        ' sorted so BinarySearch can test membership after the first pass.
        If SubmodelsBuilt <> "" Then
            tArr = SubmodelsBuilt.Split(",")
            If tArr(tArr.GetUpperBound(0)) = "" Then ReDim Preserve tArr(tArr.GetUpperBound(0) - 1)
            For Index = 0 To tArr.GetUpperBound(0)
                tArr(Index) = tArr(Index).Trim & "."
            Next
            QuickSort(tArr, 0, tArr.GetUpperBound(0), True, CompareOptions.LongThenString, "ReadModel:SubmodelsBuilt")
        End If

        ' The conductor list is pre-sized so that very large models do not trigger repeated
        ' regrowth while conductors are added.
        If ReadConductors Then tmmConductors.Capacity = 28000000

        If FileName = "" Then
            MsgBox("No Filename specified for Thermal Model")
            Exit Sub
        End If

        ' When a session file exists, relative paths resolve against the session's folder: it
        ' becomes the current directory and FSO is told to search there as well.
        If tarpSession.SessionFilename <> "" Then
            FSO.CheckAlternateDirectories = True
            ReDim FSO.AlternateDirectories(0)
            FSO.AlternateDirectories(0) = FSO.GetParentFolderName(tarpSession.SessionFilename)
            ChDir(FSO.GetParentFolderName(tarpSession.SessionFilename))
        End If

        If Not FSO.FileExists(FileName) Then
            MsgBox("Filename specified for Thermal Model not found")
            Exit Sub
        End If

        ' A CSR-type file whose name ends in SIZES goes to a separate reader. Any other CSR file
        ' falls through and is parsed as C&R_OUT text, and that change is written back to the
        ' FileType field, so later calls see it too.
        If FileName Like "*SIZES" And FileType = "C&R_CSR" Then
            ReadCR_CSR_File(ReadNodes, ReadConductors, ReadAll, FormOutput, Status, Progress)
            Exit Sub
        End If

        If FileType = "C&R_CSR" Then FileType = "C&R_OUT"

        If FormOutput Then Status.Panels(0).Text = "Expanding Included Files"

        If IsNothing(StatusListBox) = False Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Expanding INSERTs in Input File")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        ' Any stale expanded copy is deleted before ExpandIncludes writes a fresh one. Its length
        ' sets the denominator for progress, while tPos adds line lengths without line
        ' terminators, so the shown percentage runs a little below the true position.
        If File.Exists(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp") Then Kill(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp")
        ExpandIncludes(FileName, FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp", RadkFileName)
        FileSize = (New FileInfo(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp")).Length
        strReader = OpenStreamReader(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp")

        ' Per format, HeaderKey is the prefix that marks a block header card. CommentChar and
        ' CommentChar2 are the first-column characters that mark comment lines, and an empty
        ' CommentChar2 disables the second marker.
        Select Case FileType
            Case "C&R_OUT"
                HeaderKey = "HEADER"
                CommentChar = "C"
                CommentChar2 = "*"
            Case "C&R_CSR"
                HeaderKey = ""
                CommentChar = ""
                CommentChar2 = ""
            Case "SINDA/G"
                HeaderKey = "       BCD 3"
                CommentChar = "C"
                CommentChar2 = "*"
            Case "TAK"
                HeaderKey = "HEADER"
                CommentChar = "C"
                CommentChar2 = ""
        End Select
        CurHdr = ""
        HeaderLine = ""

        If IsNothing(StatusListBox) = False Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Expanded Input File (Register Pass)")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        ' First pass: only header cards and REGISTER DATA lines are acted on. Comments are still
        ' gathered so that HeaderLine handling matches the later passes.
        NextCount = 0
        tPos = 0
        Do
            InputStr = strReader.ReadLine()
            If Not IsNothing(InputStr) Then tPos = tPos + InputStr.Length
            If FormOutput Then
                ' Example: with FileSize 1,000,000 and tPos 61,000, 6.1 > 0+5, so NextCount
                ' becomes 5. At most one 5% step is taken per line, so the bar can trail the true
                ' position slightly.
                If tPos / FileSize * 100 > NextCount + DisplayFreq Then
                    NextCount = NextCount + DisplayFreq
                    Progress.Value = NextCount
                    If IsNothing(StatusListBox) = False And (NextCount Mod 5 = 0) Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Expanded Input File (Register Pass) " & NextCount & "%")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    Status.Panels(2).Text = NextCount & "%"
                End If
            End If
            If IsNothing(InputStr) Then Exit Do
            If InputStr.IndexOf(vbTab) <> -1 Then ReplaceString(InputStr, vbTab, "")
            If InputStr.Trim() = "" Then
                Continue Do
            ElseIf InputStr.ToUpper.Substring(0, 1) = CommentChar Then
                If InputStr.Trim.ToUpper <> CommentChar Then
                    If HeaderLine.Length < 1024 Then
                        HeaderLine = HeaderLine _
                                & IIf(HeaderLine = "", "", "|").ToString _
                                & InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf CommentChar2 <> "" AndAlso InputStr.ToUpper.Substring(0, 1) = CommentChar2 Then
                If InputStr.Trim.ToUpper <> CommentChar2 Then
                    If HeaderLine.Length < 1024 Then
                        HeaderLine = HeaderLine _
                                & IIf(HeaderLine = "", "", "|").ToString _
                                & InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf InputStr.ToUpper.Trim Like "$*" Then
                ' Skip comment lines.
                InputStr = ""
            ElseIf InputStr.Trim.ToUpper Like "FAC*" Then
                ' FAC cards, and in C&R_OUT the PSTOP, PSTART and REM cards, are skipped without
                ' clearing HeaderLine. Comments written before them therefore still attach to the
                ' next real card.
                Continue Do
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "PSTOP" Then
                Continue Do
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "PSTART" Then
                Continue Do
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "REM*" Then
                Continue Do
            ElseIf FileType = "SINDA/G" And InputStr.ToUpper Like "       REM*" Then
                Continue Do
            ElseIf FileType = "SINDA/G" And InputStr.ToUpper Like "       END*" Then
                ' A SINDA/G END card closes the current block, so lines after it belong to no
                ' header until the next header card appears.
                CurHdr = ""
                HeaderLine = ""
            Else
                ' For a header card, the text after HeaderKey is cut at "$" and split on commas:
                ' the first field is the block name and the second is the submodel. For example,
                ' "HEADER NODE DATA, WALL, X $ note" gives CurHdr "NODE DATA" and CurSubmodel
                ' "WALL".
                If InputStr.ToUpper Like HeaderKey & "*" Then
                    CurHdr = InputStr.Substring(HeaderKey.Length)
                    If CurHdr.IndexOf("$") <> -1 Then
                        CurHdr = CurHdr.Substring(0, CurHdr.IndexOf("$")).Trim.ToUpper
                    End If
                    If CurHdr.IndexOf(",") <> -1 Then
                        CurSubmodel = CurHdr.Substring(CurHdr.IndexOf(",") + 1).Trim.ToUpper
                        If CurSubmodel.IndexOf(",") <> -1 Then
                            CurSubmodel = CurSubmodel.Substring(0, CurSubmodel.IndexOf(",")).Trim.ToUpper
                        End If
                        CurHdr = CurHdr.Substring(0, CurHdr.IndexOf(",")).Trim.ToUpper
                    Else
                        CurHdr = CurHdr.Trim.ToUpper
                        CurSubmodel = ""
                    End If
                    CurSubmodel = CurSubmodel.ToUpper
                    ' Submodel names are stored with a trailing "." and kept sorted so
                    ' BinarySearch can detect repeats. A new name is appended and the whole array
                    ' is re-sorted, while a name already present is left alone. For example, WALL
                    ' seen twice is stored once as "WALL.".
                    If CurSubmodel <> "" Then
                        If TMMSubmodelCount = 0 Then
                            ReDim Preserve TMMSubmodels(0)
                            If CurSubmodel.Substring(CurSubmodel.Length - 1) <> "." Then
                                TMMSubmodels(0) = CurSubmodel & "."
                            Else
                                TMMSubmodels(0) = CurSubmodel
                            End If
                            TMMSubmodelCount = 1
                        Else
                            If CurSubmodel.Substring(CurSubmodel.Length - 1) <> "." Then
                                CurSubmodel = CurSubmodel & "."
                            End If
                            If BinarySearch(CurSubmodel, TMMSubmodels) = -1 Then
                                ReDim Preserve TMMSubmodels(TMMSubmodels.GetUpperBound(0) + 1)
                                If CurSubmodel.Substring(CurSubmodel.Length - 1) <> "." Then
                                    TMMSubmodels(TMMSubmodels.GetUpperBound(0)) = CurSubmodel & "."
                                Else
                                    TMMSubmodels(TMMSubmodels.GetUpperBound(0)) = CurSubmodel
                                End If
                                QuickSort(TMMSubmodels, 0, TMMSubmodels.GetUpperBound(0), True, CompareOptions.LongThenString)
                            End If
                        End If
                    End If
                    If FormOutput Then Status.Panels(0).Text = "Processing " & CurHdr & IIf(CurSubmodel = "", "", "," & CurSubmodel).ToString
                ElseIf CurHdr = "REGISTER DATA" Then
                    ' Remove any text after a '$' in-line.
                    If InputStr.IndexOf("$") <> -1 Then
                        InputStr = InputStr.Substring(0, InputStr.IndexOf("$"))
                    End If
                    ' Register cards are upper-cased, and an optional "INT:" prefix is removed.
                    ' The text is split at the first "=", so "int: NCELL = 4 $ count" yields the
                    ' name "NCELL" and the value "4".
                    InputStr = InputStr.ToUpper.Trim
                    If InputStr.StartsWith("INT:", StringComparison.Ordinal) Then InputStr = InputStr.Substring(4).Trim
                    If InputStr.IndexOf("=") <> -1 Then
                        tmpStr2(RegisterCount) = InputStr.Substring(0, InputStr.IndexOf("=")).Trim
                        tmpStr3(RegisterCount) = InputStr.Substring(InputStr.IndexOf("=") + 1).Trim
                        RegisterCount = RegisterCount + 1
                        ' Once the slot just filled reaches the upper bound, both arrays grow
                        ' together by about 1000, keeping them index-aligned.
                        If RegisterCount > tmpStr2.GetUpperBound(0) Then ReDim Preserve tmpStr2(RegisterCount + 1000), tmpStr3(RegisterCount + 1000)
                    Else
                        MsgBox("InputStr " & InputStr & vbCrLf & "Could not be processed since it does not contain an ""=""")
                    End If
                End If
                ' HeaderLine is cleared after every header or data card, so it only ever holds the
                ' comments directly above the next card.
                HeaderLine = ""
            End If
        Loop
        strReader.Close()
        ' The arrays are trimmed to the real count, which gives empty arrays when no registers
        ' were found. Names are then sorted with the values array passed along so each value stays
        ' paired with its name.
        ReDim Preserve tmpStr2(RegisterCount - 1), tmpStr3(RegisterCount - 1)
        If RegisterCount > 0 Then
            QuickSort(tmpStr2, 0, RegisterCount - 1, False, CompareOptions.LongThenString, tmpStr3)
        End If

        ' When a built list is given, the not-built list is rebuilt from scratch: every submodel
        ' from the first pass that is not GLOBAL and not in tArr is added. This replaces
        ' SubmodelsNotBuilt entirely.
        If SubmodelsBuilt <> "" Then
            SubsNotBltStr = ","
            For Index = 0 To TMMSubmodels.GetUpperBound(0)
                If TMMSubmodels(Index) = "GLOBAL." Or TMMSubmodels(Index) = "GLOBAL" Then Continue For
                If BinarySearch(TMMSubmodels(Index), tArr) = -1 Then SubsNotBltStr = SubsNotBltStr & TMMSubmodels(Index).Trim & ","
            Next
        End If
        ' Dots are removed because later passes compare against CurSubmodel, which carries no
        ' trailing dot. For example, ",B.," becomes ",B,".
        SubsNotBltStr = SubsNotBltStr.Replace(".", "")

        ' Second pass: node cards are read so the node-name list can be built. Header parsing
        ' matches the first pass but does not register submodels again.
        strReader = OpenStreamReader(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp")
        CurHdr = ""
        HeaderLine = ""
        If FormOutput Then Progress.Visible = True : Progress.Value = 0 : Status.Panels(0).Text = "Processing Nodes:"

        If IsNothing(StatusListBox) = False Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Expanded Input File (Node Pass)")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If


        NextCount = 0
        tPos = 0
        Do
            InputStr = strReader.ReadLine()
            If Not IsNothing(InputStr) Then tPos = tPos + InputStr.Length
            If FormOutput Then
                If tPos / FileSize * 100 > NextCount + DisplayFreq Then
                    NextCount = NextCount + DisplayFreq
                    Progress.Value = NextCount
                    If IsNothing(StatusListBox) = False And (NextCount Mod 5 = 0) Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Expanded Input File (Node Pass) " & NextCount & "%")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    Status.Panels(2).Text = NextCount & "%"
                End If
            End If
            If IsNothing(InputStr) Then Exit Do
            If InputStr.IndexOf(vbTab) <> -1 Then ReplaceString(InputStr, vbTab, "")
            If InputStr.Trim() = "" Then
                Continue Do
            ElseIf InputStr.ToUpper.Substring(0, 1) = CommentChar Then
                If HeaderLine.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> CommentChar Then
                        HeaderLine = HeaderLine _
                                   & IIf(HeaderLine = "", "", "|").ToString _
                                   & InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf CommentChar2 <> "" AndAlso InputStr.ToUpper.Substring(0, 1) = CommentChar2 Then
                If HeaderLine.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> CommentChar2 Then
                        HeaderLine = HeaderLine _
                                   & IIf(HeaderLine = "", "", "|").ToString _
                                   & InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf InputStr.ToUpper.Trim Like "$*" Then
                ' Skip comment lines.
                InputStr = ""
            ElseIf InputStr.Trim.ToUpper Like "FAC*" Then
                Continue Do
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "PSTOP" Then
                Continue Do
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "PSTART" Then
                Continue Do
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "REM*" Then
                Continue Do
            ElseIf FileType = "SINDA/G" And InputStr.ToUpper Like "       REM*" Then
                Continue Do
            ElseIf FileType = "SINDA/G" And InputStr.ToUpper Like "       END*" Then
                CurHdr = ""
                HeaderLine = ""
            Else
                If InputStr.ToUpper Like HeaderKey & "*" Then
                    CurHdr = InputStr.Substring(HeaderKey.Length)
                    If CurHdr.IndexOf("$") <> -1 Then
                        CurHdr = CurHdr.Substring(0, CurHdr.IndexOf("$")).Trim.ToUpper
                    End If
                    If CurHdr.IndexOf(",") <> -1 Then
                        CurSubmodel = CurHdr.Substring(CurHdr.IndexOf(",") + 1).Trim.ToUpper
                        If CurSubmodel.IndexOf(",") <> -1 Then
                            CurSubmodel = CurSubmodel.Substring(0, CurSubmodel.IndexOf(",")).Trim.ToUpper
                        End If
                        CurHdr = CurHdr.Substring(0, CurHdr.IndexOf(",")).Trim.ToUpper
                    Else
                        CurHdr = CurHdr.Trim.ToUpper
                        CurSubmodel = ""
                    End If
                    If FormOutput Then Status.Panels(0).Text = "Processing " & CurHdr & IIf(CurSubmodel = "", "", "," & CurSubmodel).ToString
                ElseIf SubsNotBltStr.IndexOf("," & CurSubmodel & ",") <> -1 Then
                    ' Submodel is not built
                ElseIf CurHdr = "NODE DATA" Then
                    ReplaceCount = 0
                    Do While ReplaceCount <> 0
                        ReplaceCount = 0
                        For Index = 0 To RegisterCount - 1
                            Do While InputStr.IndexOf(tmpStr2(Index)) <> -1
                                InputStr = ReplaceString(InputStr, tmpStr2(Index), tmpStr3(Index))
                                ReplaceCount = ReplaceCount + 1
                            Loop
                        Next
                    Loop
                    ' Only cards starting with GEN, SIM, SPM, DIM or DPM get register names
                    ' replaced by their values. ReplaceRegister is applied once per register, in
                    ' sorted-name order.
                    If InputStr.Trim.ToUpper.Substring(0, 3) = "GEN" Or InputStr.Trim.ToUpper.Substring(0, 3) = "SIM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "SPM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "DIM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "DPM" Then
                        For Index = 0 To RegisterCount - 1
                            InputStr = ReplaceRegister(InputStr, tmpStr2(Index), tmpStr3(Index))
                        Next
                    End If

                    ' GetNode receives the open reader together with the card, the current
                    ' submodel and the pending comment text. Reading then resumes from wherever
                    ' the stream stands after the call.
                    GetNode(InputStr, strReader, CurSubmodel, HeaderLine)
                End If
                HeaderLine = ""
            End If
        Loop
        strReader.Close()
        ' Each node contributes its submodel text followed by its number with minus signs removed,
        ' so node -12 and node 12 of the same submodel give the same entry. The sorted result is
        ' kept as TMMNodeList.
        ReDim TMMNodeList(tmmNodes.Count - 1)
        For Index = 0 To tmmNodes.Count - 1
            TMMNodeList(Index) = tmmNodes.Item(Index).Submodel & tmmNodes.Item(Index).NodeNo.ToString.Replace("-", "")
        Next
        QuickSort(TMMNodeList, 0, TMMNodeList.GetUpperBound(0), True, CompareOptions.LongThenString)

        ' The node collection is emptied here, so the third pass rebuilds it only when ReadNodes
        ' is True.
        tmmNodes = New tmmNodesCollection

        ' Third pass: nodes are re-read if requested, and conductor cards are filtered and stored.
        ' This loop has no early Continue, so the progress block at its end runs for every line.
        strReader = OpenStreamReader(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp")
        If FormOutput Then Progress.Value = 0 : Status.Panels(0).Text = "Processing Conductors:"
        tPos = 0
        NextCount = 0

        If IsNothing(StatusListBox) = False Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Expanded Input File (Cond Pass)")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        Dim srFltr As New StreamWriterPlus(tarpGlobals.TARPScratchDirectory & "\FilterCheck.log")
        ' Each temperature is converted in place to Sigma*(T+TOffset)^4. The heat through a
        ' radiation conductor can then be estimated as its value times the difference of two
        ' converted entries.
        If IsNothing(SortedTempList) = False Then
            For Index = 0 To SortedTempList.GetUpperBound(0)
                SortedTempList(Index) = Sigma * (SortedTempList(Index) + TOffset) ^ 4
            Next
        End If
        ' The tFilt* totals track kept radiation conductors and the tSp* totals track filtered
        ' ones. The *Int totals sum the estimated heat, and the *Val totals sum the conductor
        ' values.
        tSpInt = 0
        tSpVal = 0
        tFiltInt = 0
        tFiltVal = 0

        tRadkCount = 0
        Do
            InputStr = strReader.ReadLine()
            If Not IsNothing(InputStr) Then tPos = tPos + InputStr.Length
            If IsNothing(InputStr) Then Exit Do
            ' Marker lines must match exactly, including case and spacing, and they are tested
            ' before tabs are stripped. Because they begin with "C" they are also taken into
            ' HeaderLine as comments.
            If InputStr = "C ***BEGIN RADK FILE***" Then
                ' The next line will be a radk
                tRadkFile = True
            ElseIf InputStr = "C ***END RADK FILE***" Then
                ' The next line will be part of the current model
                tRadkFile = False
            End If
            If InputStr.IndexOf(vbTab) <> -1 Then
                ReplaceString(InputStr, vbTab, "")
            End If
            If InputStr.Trim() = "" Then
                ' Blank line
            ElseIf InputStr.ToUpper.Substring(0, 1) = CommentChar Then
                If HeaderLine.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> CommentChar Then
                        HeaderLine = HeaderLine _
                                   & IIf(HeaderLine = "", "", "|").ToString _
                                   & InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf CommentChar2 <> "" AndAlso InputStr.ToUpper.Substring(0, 1) = CommentChar2 Then
                If HeaderLine.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> CommentChar2 Then
                        HeaderLine = HeaderLine _
                                   & IIf(HeaderLine = "", "", "|").ToString _
                                   & InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf InputStr.ToUpper.Trim Like "$*" Then
                ' Skip comment lines.
                InputStr = ""
            ElseIf InputStr.Trim.ToUpper Like "FAC*" Then
                ' Ignored card
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "PSTOP" Then
                ' Ignored card
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "PSTART" Then
                ' Ignored card
            ElseIf FileType = "C&R_OUT" And InputStr.ToUpper.Trim Like "REM*" Then
                ' Ignored card
            ElseIf FileType = "SINDA/G" And InputStr.ToUpper Like "       REM*" Then
                ' Ignored card
            ElseIf FileType = "SINDA/G" And InputStr.ToUpper Like "       END*" Then
                CurHdr = ""
                HeaderLine = ""
            Else
                If InputStr.ToUpper Like HeaderKey & "*" Then
                    CurHdr = InputStr.Substring(HeaderKey.Length)
                    If CurHdr.IndexOf("$") <> -1 Then
                        CurHdr = CurHdr.Substring(0, CurHdr.IndexOf("$")).Trim.ToUpper
                    End If
                    If CurHdr.IndexOf(",") <> -1 Then
                        CurSubmodel = CurHdr.Substring(CurHdr.IndexOf(",") + 1).Trim.ToUpper
                        If CurSubmodel.IndexOf(",") <> -1 Then
                            CurSubmodel = CurSubmodel.Substring(0, CurSubmodel.IndexOf(",")).Trim.ToUpper
                        End If
                        CurHdr = CurHdr.Substring(0, CurHdr.IndexOf(",")).Trim.ToUpper
                    Else
                        CurHdr = CurHdr.Trim.ToUpper
                        CurSubmodel = ""
                    End If
                ElseIf SubsNotBltStr.IndexOf("," & CurSubmodel & ",") <> -1 Then
                    ' Submodel is not built
                ElseIf CurHdr = "NODE DATA" And ReadNodes Then
                    ReplaceCount = 0
                    Do While ReplaceCount <> 0
                        ReplaceCount = 0
                        For Index = 0 To RegisterCount - 1
                            Do While InputStr.IndexOf(tmpStr2(Index)) <> -1
                                InputStr = ReplaceString(InputStr, tmpStr2(Index), tmpStr3(Index))
                                ReplaceCount = ReplaceCount + 1
                            Loop
                        Next
                    Loop
                    If InputStr.Trim.ToUpper.Substring(0, 3) = "GEN" Or InputStr.Trim.ToUpper.Substring(0, 3) = "SIM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "SPM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "DIM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "DPM" Then
                        For Index = 0 To RegisterCount - 1
                            InputStr = ReplaceRegister(InputStr, tmpStr2(Index), tmpStr3(Index))
                        Next
                    End If
                    GetNode(InputStr, strReader, CurSubmodel, HeaderLine)
                ElseIf CurHdr = "CONDUCTOR DATA" And ReadConductors Then
                    ' A conductor card is kept only when no text filter is set or the upper-cased
                    ' card contains the filter. The test runs before register substitution, so it
                    ' matches the text as written.
                    If ConductorTextFilter = "" OrElse InputStr.ToUpper.Contains(ConductorTextFilter) = True Then
                        ReplaceCount = 0
                        Do While ReplaceCount <> 0
                            ReplaceCount = 0
                            For Index = 0 To RegisterCount - 1
                                Do While InputStr.IndexOf(tmpStr2(Index)) <> -1
                                    InputStr = ReplaceString(InputStr, tmpStr2(Index), tmpStr3(Index))
                                    ReplaceCount = ReplaceCount + 1
                                Loop
                            Next
                        Loop
                        If InputStr.Trim.ToUpper.Substring(0, 3) = "GEN" Or InputStr.Trim.ToUpper.Substring(0, 3) = "SIM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "SPM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "DIM" Or InputStr.Trim.ToUpper.Substring(0, 3) = "DPM" Then
                            For Index = 0 To RegisterCount - 1
                                InputStr = ReplaceRegister(InputStr, tmpStr2(Index), tmpStr3(Index))
                            Next
                        End If

                        ' Radiation filtering applies only when a threshold is set, the trimmed
                        ' card starts with "-", and the card has at least three commas. Field 1 is
                        ' node I, field 2 is node J and field 3 is the value.
                        tKeepFilt = True
                        ' If there is a radk filter, and this is a radiation conductor
                        If (MinRadkFilter > 0 Or MinRadkHFFilter > 0) AndAlso _
                           InputStr.Trim.Substring(0, 1) = "-" AndAlso _
                           InputStr Like ("*,*,*,*") Then

                            ' Remove any trailing comments
                            Dim tLine As String = InputStr.Trim
                            ' Text from the last "$" onward is removed so that commas inside the
                            ' comment do not shift the fields.
                            If tLine.Contains("$") Then tLine = tLine.Substring(0, tLine.LastIndexOf("$")).Trim

                            ' In heat mode, a numeric value below MinRadkFilter is dropped before
                            ' any lookup. A value that is not numeric, such as a register name,
                            ' skips the heat test and the card is kept.
                            If MinRadkHFFilter > 0 Then
                                '' We need the temps, this is going to be slow
                                tVals = tLine.Split(",")

                                ' Get the Radk value first, then check temps.  This saves time
                                ' The radk value may be in a register, need to check if value is numeric
                                If MinRadkFilter > 0 AndAlso IsNumeric(tVals(3)) AndAlso CSng(tVals(3)) < MinRadkFilter Then tKeepFilt = False
                                If tKeepFilt AndAlso IsNumeric(tVals(3)) Then

                                    ' Check temps
                                    tJK = tVals(1).Trim
                                    tIx = tVals(2).Trim

                                    ' Check for repeat assuming Radks are grouped by Node I
                                    If tJK = tPrevNode Then
                                        tJ = tPrevTemp
                                    Else
                                        ' SortedTempList is index-aligned with SortedNodeList, so
                                        ' a position found in one gives the temperature from the
                                        ' other.
                                        tPos2 = BinarySearch(tJK, SortedNodeList)
                                    End If
                                    ' Begin new code to fix 2gb lookup bug 2/13/13
                                    If tPos2 <> -1 Then
                                        If tJK <> tPrevNode Then tJ = SortedTempList(tPos2)
                                        ' Node J is first searched for in the 20 entries after the
                                        ' previous J position (tList). Index 21 marks a miss or
                                        ' the end of the list, which falls back to BinarySearch.
                                        ' For example, with tList 100 and J at 103, the match
                                        ' comes at Index 3.
                                        For Index = 1 To 20
                                            If tList + Index > SortedNodeList.GetUpperBound(0) Then Index = 21 : Exit For
                                            If SortedNodeList(tList + Index) = tIx Then
                                                tPos2 = tList + Index
                                                Exit For
                                            End If
                                        Next
                                        If Index = 21 Then tPos2 = BinarySearch(tIx, SortedNodeList)
                                        ' End new code to fix 2gb lookup bug 2/13/13
                                        If tPos2 <> -1 Then
                                            tJ2 = SortedTempList(tPos2)
                                            ' Estimated heat is |value*(tJ-tJ2)|. For example, a
                                            ' value of 0.5 with converted entries 400 and 100
                                            ' gives 150, which is dropped if MinRadkHFFilter is
                                            ' 200, unless the card contains "SPACE".
                                            tRadkHF = Abs(CDbl(tVals(3)) * (tJ - tJ2))
                                            ' If the radk is less than the filter, then don't keep it
                                            If tRadkHF < MinRadkHFFilter Then tKeepFilt = False
                                            ' Check for SPACE Radks to not be filtered
                                            If InputStr.ToUpper.Contains("SPACE") Then tKeepFilt = True
                                        End If

                                        ' Set up for next iteration
                                        tPrevNode = tJK
                                        ' Node I, its converted temperature and node J's position
                                        ' are kept for the next card's shortcut lookups.
                                        tPrevTemp = tJ
                                        tList = tPos2

                                        If tKeepFilt Then
                                            tFiltInt = tFiltInt + tRadkHF
                                            tFiltVal = tFiltVal + CDbl(tVals(3))
                                        Else
                                            tSpInt = tSpInt + tRadkHF
                                            tSpVal = tSpVal + CDbl(tVals(3))
                                        End If
                                    End If
                                End If

                            ElseIf MinRadkFilter > 0 Then
                                '' Only checking values, no temps needed
                                If tLine.Substring(0, 1) = "-" Then
                                    ' Commas may appear in comments near the end of the card if DOS2UNIX is used
                                    Dim tLast As String = tLine.Substring(tLine.LastIndexOf(",") + 1).Trim
                                    ' In value-only mode the last comma field is taken as the
                                    ' value, so it is compared without any temperature lookup. A
                                    ' card containing "SPACE" is always kept.
                                    If IsNumeric(tLast) AndAlso CSng(tLast) < MinRadkFilter Then tKeepFilt = False
                                    If InputStr.ToUpper.Contains("SPACE") Then tKeepFilt = True
                                End If
                            End If
                            ' Each radiation conductor dropped by either test is counted for the
                            ' progress display and the final summary.
                            If Not tKeepFilt Then tRadkCount = tRadkCount + 1
                        End If

                        If tKeepFilt Then
                            ' tArr holds the sorted built-submodel list only when SubmodelsBuilt
                            ' was given. tRadkFile tells GetConductor whether this card lies
                            ' within the marked block.
                            GetConductor(InputStr, strReader, CurSubmodel, HeaderLine, False, tArr, tRadkFile)
                        End If
                    End If
                End If
                HeaderLine = ""
            End If
            ' CInt rounds the fraction before the comparison. The list-box line shows the
            ' conductor count minus one and the filtered count, and the status panel refreshes
            ' each time another 10000 conductors have been added, tracked by dNext.
            If FormOutput Then
                If CInt(tPos / FileSize * 100) > NextCount + DisplayFreq Then
                    NextCount = NextCount + DisplayFreq
                    If IsNothing(StatusListBox) = False And (NextCount Mod 5 = 0) Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Expanded Input File (Cond Pass) " & NextCount & "%--" & (tmmConductors.Count - 1).ToString & "/" & tRadkCount.ToString)
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    Progress.Value = NextCount
                End If
                If tmmConductors.Count >= dNext + 10000 Then
                    Status.Panels(0).Text = "Processing Conductors:" & tmmConductors.Count.ToString & " (Filtered:" & tRadkCount & ")"
                    Status.Panels(2).Text = NextCount & "%"
                    Status.Refresh()
                    dNext = dNext + 10000
                End If
            End If
        Loop
        strReader.Close()
        srFltr.Close()

        ' The expanded copy is deleted only after all three passes have closed their readers.
        Kill(FSO.GetParentFolderName(FileName) & "\" & FSO.GetBaseName(FileName) & "_Expanded.tmp")

        If FormOutput Then
            Status.Panels(0).Text = ""
            Progress.Visible = False
        End If

        ' The summary is written only in heat-filter mode with a list box present. Each percentage
        ' divides by kept plus filtered, so if both sums are zero the figures format as NaN.
        If IsNothing(StatusListBox) = False And MinRadkHFFilter > 0 Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Total Radks Kept: " & (tmmConductors.Count - 1).ToString)
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Total Radks Filtered: " & tRadkCount.ToString)
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Total Radk Sum Kept: " & tFiltVal.ToString("0.000E+00") & " (" & (100 * tFiltVal / (tFiltVal + tSpVal)).ToString("0.00") & " %)")
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Total Radk Sum Filtered: " & tSpVal.ToString("0.000E+00") & " (" & (100 * tSpVal / (tFiltVal + tSpVal)).ToString("0.00") & " %)")
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Total Radk Heat Kept: " & tFiltInt.ToString("0.000E+00") & " (" & (100 * tFiltInt / (tFiltInt + tSpInt)).ToString("0.00") & " %)")
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Total Radk Heat Filtered: " & tSpInt.ToString("0.000E+00") & " (" & (100 * tSpInt / (tFiltInt + tSpInt)).ToString("0.00") & " %)")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If
        Exit Sub
L18:
        ' The message reports the error text together with the last line, header and submodel
        ' read, which locates the failing card in the expanded file.
        MsgBox("Error reading thermal model: " & FSO.GetBaseName(FileName) _
            & vbCrLf & Err.Description _
            & vbCrLf & "Last known InputStr was: " _
            & vbCrLf & InputStr _
            & vbCrLf & "Last known Header was: " & CurHdr _
            & vbCrLf & "Last known Submodel (if any) was: " & CurSubmodel)

    End Sub

End Class
End Namespace
