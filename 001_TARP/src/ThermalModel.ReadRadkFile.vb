' Reads a radk conduction file into the thermal model in three stages that share a temporary
' "_Expanded.tmp" file and the globals tmmRadkNodeList and tmmRadkSubmodels. ExpandIncludes first
' writes the input, with its includes merged in, to that temp file. A first pass over it gathers
' the node names of the conductor lines into a sorted global list, and the submodel list is
' derived from that list. A second pass builds each conductor through GetConductor into
' tmmConductors, and then the temp file is deleted. Finally the conductances touching each node
' are summed, and one node per gathered name goes into tmmNodes with that sum as its CapValue.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.IO
Imports Excel = Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic
Imports TARP.tarpSession
Imports TARP.ThermalModel


Namespace TARP

Partial Public Class ThermalModel

#Region "DESCRIPTION: Population Routine for Radk File"
    '-------------------------------------------------------------------------------
    '-      READ_RADK_FILE
    '-------------------------------------------------------------------------------
    Public Sub ReadRadkFile(Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing, _
                            Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing)
        ' With FormOutput True, both Status and Progress must be given. Status.Panels(0) gets
        ' stage text and counts, Panels(2) gets a percentage, and nothing here checks either
        ' control for Nothing.
        Dim L As Integer
        Dim InputStr As String
        ' For a FileType that matches no case below, the header marker stays "HEADER" and the note
        ' and continuation markers stay Nothing. VB string comparison treats Nothing as an empty
        ' string, so no line is then taken as a note or continuation.
        Dim RadkHeaderChr As String = "HEADER"
        Dim RadkNoteChr As String
        Dim RadkContinuationChr As String
        Dim RadkComments As String
        Dim Header As String
        Dim Item() As String
        Dim StartIndex As Integer
        Dim NameIndex As Integer
        Dim MaxBatch As Integer
        ' Batch holds names not yet merged into the sorted list. Slots 0 to MaxBatch give 1001
        ' entries, and StartIndex is the next free slot.
        Dim Batch() As String
        Dim IEqu1 As Boolean, IEqu2 As Boolean
        Dim X1 As Integer
        Dim Indx4 As Integer
        Dim Submodel As String
        Dim i As Integer
        ' Step size, in percent, by which the progress bar advances during the summing stage.
        Dim ProgressIndicator As Integer
        Dim FSO As FSO2 = New FSO2
        Dim BookMark As tarpSession.StreamReaderPlus

        ProgressIndicator = 5
        ' Every run-time error below, including bad splits, missing dots and failed conversions,
        ' jumps to SubError, which reports the state and deletes the temp file.
        On Error GoTo SubError

        'Check for errors first
        If Me.FileName = "" Then
            MsgBox("No Filename specified for Thermal Model")
            Exit Sub
        End If
        If tarpSession.SessionFilename <> "" Then
            ' Relative paths resolve beside the session file, which becomes the only alternate
            ' directory of FSO and also the process's current directory.
            FSO.CheckAlternateDirectories = True
            ReDim FSO.AlternateDirectories(0)
            FSO.AlternateDirectories(0) = FSO.GetParentFolderName(tarpSession.SessionFilename)
            ChDir(FSO.GetParentFolderName(tarpSession.SessionFilename))
        End If
        ' This check runs after the directory change, so a relative FileName is tested from the
        ' session file's folder.
        If FSO.FileExists(Me.FileName) = False Then
            MsgBox("Filename specified for Thermal Model not found")
            Exit Sub
        End If
        If FormOutput = True Then
            Status.Panels(0).Text = "Expanding Included Files"
        End If

        'Expand and Replace any Includes
        ExpandIncludes(FileName, FSO.GetParentFolderName(FileName) + "\" + FSO.GetBaseName(FileName) + "_Expanded.tmp", "")

        ' The temp file name comes from FileName's folder and base name, so "model.rad" gives
        ' "model_Expanded.tmp" in the same folder. Both passes read this file.
        BookMark = OpenStreamReader(FSO.GetParentFolderName(FileName) + "\" + FSO.GetBaseName(FileName) + "_Expanded.tmp", True, True, True)

        ' SINDA/G headers are recognised by "BCD 3" once trimmed. TAK and TSS have no continuation
        ' marker, so lines starting with "*" are treated as data there.
        Select Case Me.FileType
            Case "C&R_OUT"
                RadkHeaderChr = "HEADER"
                RadkNoteChr = "C"
                RadkContinuationChr = "*"
            Case "DESKTOP"
                RadkHeaderChr = "HEADER"
                RadkNoteChr = "C"
                RadkContinuationChr = "*"
            Case "SINDA/G"
                RadkHeaderChr = "       BCD 3"
                RadkNoteChr = "C"
                RadkContinuationChr = "*"
            Case "TAK"
                RadkHeaderChr = "HEADER"
                RadkNoteChr = "C"
                RadkContinuationChr = ""
            Case "TSS"
                RadkHeaderChr = "HEADER"
                RadkNoteChr = "C"
                RadkContinuationChr = ""
        End Select

        ' Header ends up fixed at "CONDUCTOR DATA" for both passes, so every data line that
        ' reaches the conductor branch is parsed as a conductor.
        Header = ""
        RadkComments = ""
        Header = "CONDUCTOR DATA"

        ' Names are merged into the sorted list in batches of 1001. The list is then resorted once
        ' per batch instead of once per new name.
        MaxBatch = 1000
        ' The list is reset to one empty slot. An upper bound of 0 is how the code below knows no
        ' batch has been merged yet.
        ReDim tarpGlobals.tmmRadkNodeList(0)
        ReDim Batch(MaxBatch)

        'Process to read into memory only subnodes. This is due to the radk file being
        'randomly arranged, and therefore having garbage nodes (i.e. unlisted in the NOD file).
        '-----------------------------------------------------------------------------
        '-First pass
        '-----------------------------------------------------------------------------
        'Get subnodes from conductors
        Do
            ' Nothing marks the end of the expanded file.
            InputStr = BookMark.ReadLine

            If IsNothing(InputStr) Then Exit Do
            ' Tabs are removed. Blank lines are then skipped without clearing the pending notes.
            If InputStr.IndexOf(vbTab) <> -1 Then ReplaceString(InputStr, vbTab, "")
            If InputStr.Trim = "" Then GoTo Label0

            'Read Comments
            If InputStr.ToUpper.Substring(0, 1) = RadkNoteChr Then
                ' The marker is tested on the first character before trimming, so a note needs its
                ' marker in column one. Notes are joined with "|" and the marker is dropped. A
                ' bare marker adds nothing. Appending stops only once the text reaches 1024
                ' characters, so it can run past that: 1000 characters plus a 50-character note
                ' gives 1051.
                If RadkComments.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> RadkNoteChr Then
                        RadkComments = RadkComments + VB.IIf(RadkComments = "", "", "|").ToString + InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf RadkContinuationChr <> "" AndAlso InputStr.ToUpper.Substring(0, 1) = RadkContinuationChr Then
                ' Continuation lines feed the same pending text as notes, under the same length
                ' limit.
                If RadkComments.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> RadkContinuationChr Then
                        RadkComments = RadkComments + VB.IIf(RadkComments = "", "", "|").ToString + InputStr.Substring(1).Trim
                    End If
                End If
            Else
                'Parse data into appropriate fields
                If InputStr.ToUpper.Trim Like "$*" Then
                    ' "$" and header lines fall through to the reset of RadkComments below. FAC,
                    ' PSTART and PSTOP lines jump past it and keep pending notes.
                    InputStr = ""
                ElseIf InputStr.ToUpper.Trim Like (RadkHeaderChr.Trim & "*") Then
                    ' A header line starts with the format's marker, trimmed ("BCD 3" for
                    ' SINDA/G, else "HEADER"). The submodel is the text after the first comma
                    ' ("HEADER CONDUCTOR DATA, WALL" gives "WALL"). With no comma, IndexOf returns
                    ' -1 and the whole trimmed line is kept.
                    Submodel = InputStr.Substring(InputStr.IndexOf(",") + 1).Trim()
                ElseIf InputStr.Trim.ToUpper Like ("FAC" & "*") Then
                    ' FAC, PSTART and PSTOP lines are skipped entirely and do not clear pending
                    ' notes.
                    GoTo Label0
                ElseIf InputStr.ToUpper.Trim Like ("PSTART" & "*") Then
                    GoTo Label0
                ElseIf InputStr.ToUpper.Trim Like ("PSTOP" & "*") Then
                    GoTo Label0
                Else
                    If Header = "CONDUCTOR DATA" Then
                        Item = InputStr.Split(",")
                        Item(1) = Item(1).Trim
                        Item(2) = Item(2).Trim

                        IEqu1 = False
                        IEqu2 = False

                        ' Before the first merge, only the batch can hold known names, so it is
                        ' scanned linearly. After that, the sorted list is binary searched, and
                        ' the batch is scanned only when a name is still missing.
                        If tarpGlobals.tmmRadkNodeList.GetUpperBound(0) = 0 Then
                            For L = 0 To StartIndex - 1
                                If Item(1) = Batch(L) Then IEqu1 = True
                                If Item(2) = Batch(L) Then IEqu2 = True
                                If IEqu1 And IEqu2 Then Exit For
                            Next
                        Else
                            If BinarySearch(Item(1), tarpGlobals.tmmRadkNodeList) <> -1 Then
                                IEqu1 = True
                            End If
                            If BinarySearch(Item(2), tarpGlobals.tmmRadkNodeList) <> -1 Then
                                IEqu2 = True
                            End If
                            If IEqu1 = False Or IEqu2 = False Then
                                For L = 0 To StartIndex - 1
                                    If Item(1) = Batch(L) Then IEqu1 = True
                                    If Item(2) = Batch(L) Then IEqu2 = True
                                    If IEqu1 And IEqu2 Then Exit For
                                Next
                            End If
                        End If

                        If Not (IEqu1) Then
                            Batch(StartIndex) = Item(1)
                            If StartIndex = MaxBatch Then
                                If tarpGlobals.tmmRadkNodeList.GetUpperBound(0) = 0 Then
                                    ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + MaxBatch)
                                    For NameIndex = 0 To MaxBatch
                                        tarpGlobals.tmmRadkNodeList(NameIndex) = Batch(NameIndex)
                                    Next
                                    QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                                    ReDim Batch(MaxBatch)
                                    StartIndex = 0
                                Else
                                    ' StartIndex is reused here as the append offset. With the
                                    ' list at upper bound 1000, the batch lands in slots 1001 to
                                    ' 2001.
                                    StartIndex = tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 1
                                    ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + MaxBatch + 1)
                                    For NameIndex = 0 To MaxBatch
                                        tarpGlobals.tmmRadkNodeList(NameIndex + StartIndex) = Batch(NameIndex)
                                    Next
                                    QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                                    ReDim Batch(MaxBatch)
                                    StartIndex = 0
                                End If
                            Else
                                StartIndex = StartIndex + 1
                            End If
                        End If
                        If Not (IEqu2) Then
                            Batch(StartIndex) = Item(2)
                            If StartIndex = MaxBatch Then
                                If tarpGlobals.tmmRadkNodeList.GetUpperBound(0) = 0 Then
                                    ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + MaxBatch)
                                    For NameIndex = 0 To MaxBatch
                                        tarpGlobals.tmmRadkNodeList(NameIndex) = Batch(NameIndex)
                                    Next
                                    QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                                    ReDim Batch(MaxBatch)
                                    StartIndex = 0
                                Else
                                    StartIndex = tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 1
                                    ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + MaxBatch + 1)
                                    For NameIndex = 0 To MaxBatch
                                        tarpGlobals.tmmRadkNodeList(NameIndex + StartIndex) = Batch(NameIndex)
                                    Next
                                    QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                                    ReDim Batch(MaxBatch)
                                    StartIndex = 0
                                End If
                            Else
                                StartIndex = StartIndex + 1
                            End If
                        End If
                        ' The panel count is rewritten only after it grows by at least 20, which
                        ' limits redraws. Non-numeric panel text is first reset to "0" so CInt
                        ' cannot fail.
                        If FormOutput = True Then
                            If Not IsNumeric(Status.Panels(0).Text) Then Status.Panels(0).Text = "0"
                            If tmmConductors.Count > (CInt(Status.Panels(0).Text) + 19) Then
                                Status.Panels(0).Text = tmmConductors.Count.ToString
                                Status.Refresh()
                            End If
                        End If
                    End If
                    ' Only a data line clears the pending notes here. In the second pass,
                    ' GetConductor receives them first.
                    RadkComments = ""
                End If
            End If
Label0:
        Loop

        '-----------------------------------------------------------------------------

        If StartIndex <> 0 Then
            ' This merges the partly filled last batch, slots 0 to StartIndex-1. With no earlier
            ' merge, the list is sized to exactly those names, so StartIndex 3 gives slots 0 to 2.
            ' Otherwise the batch is trimmed and appended after the current end. With StartIndex 0
            ' there is nothing left to merge.
            If tarpGlobals.tmmRadkNodeList.GetUpperBound(0) = 0 Then
                ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + StartIndex - 1)
                For NameIndex = 0 To StartIndex - 1
                    tarpGlobals.tmmRadkNodeList(NameIndex) = Batch(NameIndex)
                Next
                QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                ReDim Batch(MaxBatch)
                StartIndex = 0
            Else
                ReDim Preserve Batch(StartIndex - 1)
                StartIndex = tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + 1
                ReDim Preserve tarpGlobals.tmmRadkNodeList(tarpGlobals.tmmRadkNodeList.GetUpperBound(0) + Batch.GetUpperBound(0) + 1)
                For NameIndex = 0 To Batch.GetUpperBound(0)
                    tarpGlobals.tmmRadkNodeList(NameIndex + StartIndex) = Batch(NameIndex)
                Next
                QuickSort(tarpGlobals.tmmRadkNodeList, 0, tarpGlobals.tmmRadkNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                ReDim Batch(MaxBatch)
                StartIndex = 0
            End If
        End If

        ' A submodel name is the part of a node name before its first dot, so "WALL.12" gives
        ' "WALL". A name without a dot makes Substring throw. X1 tracks the last filled slot of
        ' the 1001 available.
        X1 = 0
        ReDim tarpGlobals.tmmRadkSubmodels(1000)
        ' Submodel is Nothing when the file has no header line. Otherwise it holds the last header
        ' seen and is placed first in the list.
        If IsNothing(Submodel) Then Submodel = ""
        ' Each prefix is compared only with the last one kept, so repeats collapse only when they
        ' are adjacent in the sorted node list.
        If Submodel = "" Then
            tarpGlobals.tmmRadkSubmodels(0) = tarpGlobals.tmmRadkNodeList(0).Substring(0, tarpGlobals.tmmRadkNodeList(0).IndexOf("."))
            For i = 1 To tarpGlobals.tmmRadkNodeList.GetUpperBound(0)
                If tarpGlobals.tmmRadkSubmodels(X1) <> tarpGlobals.tmmRadkNodeList(i).Substring(0, tarpGlobals.tmmRadkNodeList(i).IndexOf(".")) Then
                    X1 = X1 + 1
                    tarpGlobals.tmmRadkSubmodels(X1) = tarpGlobals.tmmRadkNodeList(i).Substring(0, tarpGlobals.tmmRadkNodeList(i).IndexOf("."))
                End If
            Next
            ReDim Preserve tarpGlobals.tmmRadkSubmodels(X1)
        Else
            ' The header's submodel takes slot 0. Prefixes equal to it, or to the last kept entry,
            ' are skipped. The loop starts at 0 because slot 0 was not taken from the node list.
            tarpGlobals.tmmRadkSubmodels(0) = Submodel
            For i = 0 To tarpGlobals.tmmRadkNodeList.GetUpperBound(0)
                If tarpGlobals.tmmRadkSubmodels(X1) <> tarpGlobals.tmmRadkNodeList(i).Substring(0, tarpGlobals.tmmRadkNodeList(i).IndexOf(".")) AndAlso Submodel <> tarpGlobals.tmmRadkNodeList(i).Substring(0, tarpGlobals.tmmRadkNodeList(i).IndexOf(".")) Then
                    X1 = X1 + 1
                    tarpGlobals.tmmRadkSubmodels(X1) = tarpGlobals.tmmRadkNodeList(i).Substring(0, tarpGlobals.tmmRadkNodeList(i).IndexOf("."))
                End If
            Next
            ReDim Preserve tarpGlobals.tmmRadkSubmodels(X1)
        End If

        ' The trimmed submodel list is sorted with the same ordering used for the node list.
        QuickSort(tarpGlobals.tmmRadkSubmodels, 0, tarpGlobals.tmmRadkSubmodels.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
        '-----------------------------------------------------------------------------
        '-Second pass
        '-----------------------------------------------------------------------------
        'Process to read into memory only conductors. 

        'Open file again for second pass
        '-----------------------------------------------------------------------------
        BookMark.Close()
        ' The file is reopened to read from the start. Header and pending notes are reset so the
        ' second pass begins in the same state as the first.
        BookMark = OpenStreamReader(FSO.GetParentFolderName(FileName) + "\" + FSO.GetBaseName(FileName) + "_Expanded.tmp", True, True, True)
        Header = ""
        RadkComments = ""
        Header = "CONDUCTOR DATA"

        Do
            InputStr = BookMark.ReadLine
            If IsNothing(InputStr) Then Exit Do
            If InputStr.IndexOf(vbTab) <> -1 Then ReplaceString(InputStr, vbTab, "")
            If InputStr.Trim = "" Then GoTo Label1

            'Read Comments
            If InputStr.ToUpper.Substring(0, 1) = RadkNoteChr Then
                If RadkComments.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> RadkNoteChr Then
                        RadkComments = RadkComments + VB.IIf(RadkComments = "", "", "|").ToString + InputStr.Substring(1).Trim
                    End If
                End If
            ElseIf RadkContinuationChr <> "" AndAlso InputStr.ToUpper.Substring(0, 1) = RadkContinuationChr Then
                If RadkComments.Length < 1024 Then
                    If InputStr.Trim.ToUpper <> RadkContinuationChr Then
                        RadkComments = RadkComments + VB.IIf(RadkComments = "", "", "|").ToString + InputStr.Substring(1).Trim
                    End If
                End If
            Else
                'Parse data into appropriate fields
                If InputStr.ToUpper.Trim Like "$*" Then
                    InputStr = ""
                ElseIf InputStr.ToUpper.Trim Like (RadkHeaderChr.Trim & "*") Then
                    Submodel = InputStr.Substring(InputStr.IndexOf(",") + 1).Trim()
                ElseIf InputStr.Trim.ToUpper Like ("FAC" & "*") Then
                    GoTo Label1
                ElseIf InputStr.ToUpper.Trim Like ("PSTART" & "*") Then
                    GoTo Label1
                ElseIf InputStr.ToUpper.Trim Like ("PSTOP" & "*") Then
                    GoTo Label1
                Else
                    If Header = "CONDUCTOR DATA" Then
                        ' GC.Collect runs whenever the conductor count is a multiple of 200000.
                        ' That includes before the first conductor, when the count is 0.
                        If tmmConductors.Count Mod 200000 = 0 Then GC.Collect()
                        ' GetConductor receives the line, the reader, the current submodel and the
                        ' pending notes. The next line assumes it appended exactly one conductor,
                        ' which it then marks as type K.
                        GetConductor(InputStr, BookMark, Submodel, RadkComments, True, Nothing, False)
                        tmmConductors(tmmConductors.Count - 1).CondType = "K"
                        If FormOutput = True Then
                            If Not IsNumeric(Status.Panels(0).Text) Then Status.Panels(0).Text = "0"
                            If tmmConductors.Count > (CInt(Status.Panels(0).Text) + 19) Then
                                Status.Panels(0).Text = tmmConductors.Count.ToString
                                Status.Refresh()
                            End If
                        End If
                    End If
                    RadkComments = ""
                End If
            End If

' Every line passes through this refresh, skipped lines included, so the count shown keeps up with
' tmmConductors.
Label1:
            If FormOutput = True Then
                If Not IsNumeric(Status.Panels(0).Text) Then Status.Panels(0).Text = "0"
                If tmmConductors.Count > (CInt(Status.Panels(0).Text) + 19) Then
                    Status.Panels(0).Text = tmmConductors.Count.ToString
                    Status.Refresh()
                End If
            End If
        Loop

        'Closes input file
        '-----------------------------------------------------------------------------
        BookMark.Close()
        ' The temp file is deleted only after both passes have finished with it.
        Kill(FSO.GetParentFolderName(FileName) + "\" + FSO.GetBaseName(FileName) + "_Expanded.tmp")

        ' The progress bar restarts at 0 for the summing stage.
        If FormOutput = True Then
            Status.Panels(0).Text = "Processing Radks"
            Progress.Visible = True
            Progress.Value = 0
        End If

        'Find all the subnodes in system.  Look through IJ for each subnode.  When found, add
        'conductivities together.

        Dim Proceed As Boolean = False
        ' RadkNodeList and RadkNodeConductance are parallel arrays: a node name and the summed
        ' conductance of the conductors touching it. RadkNodeCount is the next free slot during
        ' the unsorted phase and the upper bound once sorted.
        Dim RadkNodeCount As Integer = 0
        Dim RadkNodeList() As String
        ReDim RadkNodeList(1000)
        Dim RadkNodeConductance() As Single
        ReDim RadkNodeConductance(1000)
        Dim ItemName As String

        For Indx4 = 0 To tmmConductors.Count - 1
            'Populate conductance values from the conductor expressions
            tmmConductors(Indx4).CondValue = CSng(tmmConductors(Indx4).CondExpression)
            ' Every conductor read from a radk file is typed K, whatever GetConductor set.
            tmmConductors(Indx4).CondType = "K"
            If Proceed = False Then
                'if the first conductance, or the same J node as the previous conductance
                If (Indx4 = 0) OrElse (tmmConductors(Indx4 - 1).SubmodelJ & tmmConductors(Indx4 - 1).NodeJ = tmmConductors(Indx4).SubmodelJ & tmmConductors(Indx4).NodeJ) Then
                    ' The arrays grow by 1000 slots when the next free slot is past their end.
                    If RadkNodeList.GetUpperBound(0) < RadkNodeCount Then
                        ReDim Preserve RadkNodeList(RadkNodeCount + 1000)
                        ReDim Preserve RadkNodeConductance(RadkNodeCount + 1000)
                    End If
                    RadkNodeList(RadkNodeCount) = tmmConductors(Indx4).SubmodelI & tmmConductors(Indx4).NodeI
                    RadkNodeConductance(RadkNodeCount) = CSng(tmmConductors(Indx4).CondExpression)
                    RadkNodeCount = RadkNodeCount + 1
                    If Indx4 = 0 Then
                        RadkNodeList(RadkNodeCount) = tmmConductors(Indx4).SubmodelJ & tmmConductors(Indx4).NodeJ
                        RadkNodeConductance(RadkNodeCount) = CSng(tmmConductors(Indx4).CondExpression)
                        RadkNodeCount = RadkNodeCount + 1
                    Else
                        RadkNodeConductance(1) = RadkNodeConductance(1) + CSng(tmmConductors(Indx4).CondExpression)
                    End If
                Else
                    ' The first conductor with a different J node ends the first phase. The count
                    ' becomes the upper bound, the arrays are trimmed and sorted together, and
                    ' that same conductor then falls through to the sorted insert below.
                    RadkNodeCount = RadkNodeCount - 1
                    ReDim Preserve RadkNodeList(RadkNodeCount)
                    ReDim Preserve RadkNodeConductance(RadkNodeCount)
                    ' RadkNodeConductance is passed so each summed value moves with its name.
                    QuickSort(RadkNodeList, 0, RadkNodeCount, True, CompareOptions.LongThenString, RadkNodeConductance)
                    Proceed = True
                End If
            End If
            If Proceed = True Then
                ItemName = tmmConductors(Indx4).SubmodelI & tmmConductors(Indx4).NodeI
                'Populate first subnode into the sorted list
                If BinarySearch(ItemName, RadkNodeList) = -1 Then
                    ' A new name is inserted in order. BinarySearch fills BeforeVal with a
                    ' candidate position, which moves up one slot unless the name falls strictly
                    ' between the entry there and the one before. The arrays then grow by one, and
                    ' entries from that position up shift right.
                    Dim BeforeVal As Integer = 0
                    BinarySearch(ItemName, RadkNodeList, , , , BeforeVal)
                    If BeforeVal <> 0 Then
                        If Not (CompareValues(ItemName, RadkNodeList(BeforeVal), "<", CompareOptions.LongThenString) And CompareValues(ItemName, RadkNodeList(BeforeVal - 1), ">", CompareOptions.LongThenString)) Then
                            BeforeVal += 1
                        End If
                    End If
                    RadkNodeCount += 1
                    ReDim Preserve RadkNodeList(RadkNodeCount), RadkNodeConductance(RadkNodeCount)
                    For NameIndex = RadkNodeCount To BeforeVal + 1 Step -1
                        RadkNodeList(NameIndex) = RadkNodeList(NameIndex - 1)
                        RadkNodeConductance(NameIndex) = RadkNodeConductance(NameIndex - 1)
                    Next
                    RadkNodeList(BeforeVal) = ItemName
                    RadkNodeConductance(BeforeVal) = CSng(tmmConductors(Indx4).CondExpression)
                Else
                    RadkNodeConductance(BinarySearch(ItemName, RadkNodeList)) += tmmConductors(Indx4).CondValue
                End If
                'Populate second subnode into the sorted list
                ItemName = tmmConductors(Indx4).SubmodelJ & tmmConductors(Indx4).NodeJ
                If BinarySearch(ItemName, RadkNodeList) = -1 Then
                    Dim BeforeVal As Integer = 0
                    BinarySearch(ItemName, RadkNodeList, , , , BeforeVal)
                    ' For the J node, the candidate is first capped at the last index so
                    ' RadkNodeList(BeforeVal) can be read. Position 0 is used as is.
                    If BeforeVal > RadkNodeList.GetUpperBound(0) Then BeforeVal = RadkNodeList.GetUpperBound(0)
                    If BeforeVal <> 0 Then
                        If Not (CompareValues(ItemName, RadkNodeList(BeforeVal), "<", CompareOptions.LongThenString) And CompareValues(ItemName, RadkNodeList(BeforeVal - 1), ">", CompareOptions.LongThenString)) Then
                            BeforeVal += 1
                        End If
                    End If
                    RadkNodeCount += 1
                    ReDim Preserve RadkNodeList(RadkNodeCount), RadkNodeConductance(RadkNodeCount)
                    For NameIndex = RadkNodeCount To BeforeVal + 1 Step -1
                        RadkNodeList(NameIndex) = RadkNodeList(NameIndex - 1)
                        RadkNodeConductance(NameIndex) = RadkNodeConductance(NameIndex - 1)
                    Next
                    RadkNodeList(BeforeVal) = ItemName
                    RadkNodeConductance(BeforeVal) = CSng(tmmConductors(Indx4).CondExpression)
                Else
                    ' A J node already in the list gets this conductance added to its sum.
                    RadkNodeConductance(BinarySearch(ItemName, RadkNodeList)) += CSng(tmmConductors(Indx4).CondExpression)
                End If
            End If
            If FormOutput Then
                ' Progress moves in steps of ProgressIndicator. With 1000 conductors it reaches 5
                ' at index 60 (6 > 0+5) and 10 at index 110 (11 > 5+5).
                If Int(100 * Indx4 / tmmConductors.Count) > Progress.Value + ProgressIndicator Then
                    Progress.Value = Progress.Value + ProgressIndicator
                    Status.Panels(2).Text = Progress.Value.ToString & "%"
                End If
            End If
        Next

        ' If every conductor shared one J node, or there were none, the first phase never ended,
        ' so its arrays are trimmed and sorted here.
        If Proceed = False Then
            RadkNodeCount = RadkNodeCount - 1
            ReDim Preserve RadkNodeList(RadkNodeCount)
            ReDim Preserve RadkNodeConductance(RadkNodeCount)
            QuickSort(RadkNodeList, 0, RadkNodeCount, True, CompareOptions.LongThenString, RadkNodeConductance)
        End If

        ' Each summed name becomes a node whose CapValue holds the summed conductance. Indexing
        ' tmmNodes by Indx4 reaches the node just added only when tmmNodes was empty on entry. The
        ' name is split at its first dot: "WALL.12" gives Submodel "WALL.", with the dot kept, and
        ' NodeNo 12.
        For Indx4 = 0 To RadkNodeCount
            tmmNodes.Add(RadkNodeList(Indx4))
            tmmNodes(Indx4).CapValue = RadkNodeConductance(Indx4)
            tmmNodes(Indx4).Submodel = RadkNodeList(Indx4).Substring(0, RadkNodeList(Indx4).IndexOf(".") + 1)
            tmmNodes(Indx4).NodeNo = CInt(RadkNodeList(Indx4).Substring(RadkNodeList(Indx4).IndexOf(".") + 1))
        Next
        ' Clearing the status and hiding the bar mark the end of a successful read.
        If FormOutput = True Then
            Status.Panels(0).Text = ""
            Status.Panels(2).Text = ""
            Progress.Visible = False
        End If

        ' This keeps the normal path out of the error handler below.
        Exit Sub

SubError:
        ' The message reports the file, the last line read, the header and the submodel. The
        ' reader is then closed and the temp file deleted if it exists, so a failed read leaves no
        ' "_Expanded.tmp" beside the model.
        MsgBox("Error reading radk file: " & FSO.GetBaseName(FileName) & vbCrLf & "Last known InputStr was: " & vbCrLf & InputStr & vbCrLf & "Last known Header was: " & Header & vbCrLf & "Last known Submodel (if any) was: " & Submodel)
        If Not IsNothing(BookMark) Then BookMark.Close()
        If FSO.FileExists(FSO.GetParentFolderName(FileName) + "\" + FSO.GetBaseName(FileName) + "_Expanded.tmp") Then Kill(FSO.GetParentFolderName(FileName) + "\" + FSO.GetBaseName(FileName) + "_Expanded.tmp")
        If FormOutput = True Then
            Status.Panels(0).Text = ""
            Status.Panels(2).Text = ""
            Progress.Visible = False
        End If
    End Sub

#End Region

End Class
End Namespace
