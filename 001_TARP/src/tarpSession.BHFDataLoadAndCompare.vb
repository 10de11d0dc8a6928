' Reads a tagged binary results file into the heat-map object's data sets and thermal network, and
' also loads two such files side by side. Each file is walked as a chain of blocks starting at
' byte 0. At each step the code opens the file, seeks to the running offset, reads one tag byte
' and closes the stream; only a matching tag lets ReadDataFromBINFile read the block, and then the
' value returned by ReadHeaderFromBINFile moves the offset on to the next tag. The order is fixed:
' tag 0, then 1, then 2, then 12, then 11 or 16 for the network, so a block is found only where
' the block before it ended. LoadBHFData fills the Temps, Heats, Conds, Caps and TMMNetwork
' members, while CompareBHFData keeps one offset per file and fills sets and networks local to the
' method.
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports TARP.nz.co.NIWA


Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase

        Partial Public Class tarpBinaryHeatMap

            ''' <summary>
            ''' Temps, Heats, Conds and Caps are replaced with new sets on every call, so no data
            ''' from an earlier file survives. A set whose tag is not found comes back empty, apart
            ''' from its sheet name. The network instance is reused if one exists and is cleared if
            ''' its tag is missing.
            ''' </summary>
            Public Sub LoadBHFData(ByVal CoverFilename As String, Optional ByVal IsGroup As Boolean = True)
                Dim E As New tarpDataSetCollection.tarpDataSet
                Dim BINStream As StreamReaderPlus, CurLine As String
                Dim LineCount As Integer
                Dim FSO As New Common.FSO2
                Dim BoundaryList() As String
                Dim NBTTRTCount As Integer, NBTTRTFile As String
                Dim INPCount As Integer, INPFile As String
                Dim BinaryHeatMapOffset As Integer
                Dim TRTList As Integer, SortedINPFile As String
                Dim FS As FileStream

                ' Logging is optional: each write is guarded on the stream being set and is
                ' flushed at once, so the log shows every stage that finished even if a later read
                ' throws.
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Loading BHF Data in function")
                    coverGlobals.CoverLogStream.Flush()
                End If

            ' A new set is made on each call. If the tag does not match, it stays empty and only
            ' SheetName is set.
            Temps = New tarpDataSetCollection.tarpDataSet
            Temps.SheetName = "Temp"
                With Temps
                    ' Offset 0 is where every chain starts.
                    BinaryHeatMapOffset = 0
                    ' The probe stream opens with FileShare.ReadWrite, so it does not block other
                    ' handles on the file. It is closed on both branches before any block reader
                    ' opens the file by name.
                    FS = New FileStream(CoverFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset
                    ' ReadByte returns -1 at end of file. An empty file, or an offset at or past
                    ' the end, therefore matches no tag.
                    If FS.ReadByte = 0 Then
                        FS.Close()
                        ' The reader takes the file name and offset rather than this stream, so it
                        ' reads the block on its own. The offset still points at the tag byte, not
                        ' past it.
                        .ReadDataFromBINFile(CoverFilename, BinaryHeatMapOffset)
                        .SheetName = "Temp"
                        ' SourceParameter is set only when the block is present; an absent block
                        ' leaves the set's default value.
                        .SourceParameter = "T"
                        If .NoNodes > 0 Then
                            ' The header length is added only when the set has at least one node.
                            ' With none the offset stays on this block's tag byte, so
                            ' every later tag test reads that same byte, fails, and leaves its set
                            ' and the network unread.
                            BinaryHeatMapOffset = BinaryHeatMapOffset + .ReadHeaderFromBINFile(CoverFilename, BinaryHeatMapOffset, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Temps")
                    coverGlobals.CoverLogStream.Flush()
                End If

                ' Heats is replaced before its tag test, so a file with no heat block clears any
                ' heat data loaded from an earlier file.
                Heats = New tarpDataSetCollection.tarpDataSet
                Heats.SheetName = "Heat"
                With Heats
                    FS = New FileStream(CoverFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset
                    ' Looked for at the offset the temperature block left, or at byte 0 if that
                    ' block was absent or had no nodes.
                    If FS.ReadByte = 1 Then
                        FS.Close()
                        ' The header call that follows uses the same offset as this data read; the
                        ' offset changes only after both calls.
                        .ReadDataFromBINFile(CoverFilename, BinaryHeatMapOffset)
                        .SheetName = "Heat"
                        .SourceParameter = "Q"
                        If .NoNodes > 0 Then
                            ' Worked example: if the temperature header call returned 4000, the
                            ' heat tag was read at byte 4000. If this call then returns 2500, the
                            ' conductance tag is read at byte 6500. The offsets build up in block
                            ' order.
                            BinaryHeatMapOffset = BinaryHeatMapOffset + .ReadHeaderFromBINFile(CoverFilename, BinaryHeatMapOffset, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Heats")
                    coverGlobals.CoverLogStream.Flush()
                End If

                Conds = New tarpDataSetCollection.tarpDataSet
                Conds.SheetName = "Conds"
                With Conds
                    FS = New FileStream(CoverFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset
                    ' Tag 2 is tested at the offset left by the heat block. If the heat block was
                    ' absent or empty, it is tested where the temperature block left off, because
                    ' such a block adds nothing to the offset.
                    If FS.ReadByte = 2 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename, BinaryHeatMapOffset)
                        ' The sheet name is "Conds" until the block is read, and then it becomes
                        ' "Cond". Any lookup by sheet name sees a different name depending on
                        ' whether the block was present.
                        .SheetName = "Cond"
                        .SourceParameter = "G"
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset = BinaryHeatMapOffset + .ReadHeaderFromBINFile(CoverFilename, BinaryHeatMapOffset, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Conds")
                    coverGlobals.CoverLogStream.Flush()
                End If
                ' Caps is also replaced before its tag test.
                Caps = New tarpDataSetCollection.tarpDataSet
                Caps.SheetName = "Cap"
                With Caps
                    FS = New FileStream(CoverFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset
                    ' Each test looks only at the current offset. A file that stored the tag-12
                    ' block before the tag-2 block would therefore not have it found.
                    If FS.ReadByte = 12 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename, BinaryHeatMapOffset)
                        .SheetName = "Cap"
                        .SourceParameter = "C"
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset = BinaryHeatMapOffset + .ReadHeaderFromBINFile(CoverFilename, BinaryHeatMapOffset, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Caps")
                    coverGlobals.CoverLogStream.Flush()
                End If

                ' After the four sets, the same running offset is probed for either of the two
                ' network tags.
                FS = New FileStream(CoverFilename, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                FS.Position = BinaryHeatMapOffset
                Dim NetworkFlag As Integer = FS.ReadByte
                ' Or does not short-circuit in VB, but both sides are plain integer comparisons,
                ' so the result is the same as OrElse here.
                If NetworkFlag = 11 Or NetworkFlag = 16 Then
                    FS.Close()
                    tarpGlobals.IsRunning = True
                    ' Reads into the TMMNetwork instance held by the field, creating one if an
                    ' earlier load cleared it. IsRunning is True only for the duration of the read.
                    If IsNothing(TMMNetwork) Then
                        TMMNetwork = New ThermalModel
                    End If
                    ' The network reader gets the file name and the running offset. Where it
                    ' starts depends on every block before it having moved the offset on
                    ' correctly.
                    TMMNetwork.ReadFromBinaryFile(CoverFilename, BinaryHeatMapOffset)
                    tarpGlobals.IsRunning = False
                Else
                    ' A missing network tag leaves TMMNetwork as Nothing, and the IsNothing test
                    ' above then creates a fresh instance on the next load that finds the tag.
                    TMMNetwork = Nothing
                    FS.Close()
                End If
            ' This message is logged whether or not a network was read.
            If Not IsNothing(coverGlobals.CoverLogStream) Then
                coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Network")
                coverGlobals.CoverLogStream.Flush()
            End If
            End Sub
            ''' <summary>
            ''' Loads two files using the same tag chain, taking them in turns stage by stage: file
            ''' 1 then file 2 for temperatures, then for heats, conductances and capacities, then
            ''' both networks. Each file has its own offset, so a missing or empty block in one file
            ''' never shifts the other. Sheet names get a 1 or 2 suffix, except the two conductance
            ''' sets, which are both "Conds". SourceParameter is not set here.
            ''' </summary>
            Public Sub CompareBHFData(ByVal CoverFilename1 As String, ByVal CoverFilename2 As String, Optional ByVal IsGroup As Boolean = True)
                Dim E As New tarpDataSetCollection.tarpDataSet
                Dim BINStream As StreamReaderPlus, CurLine As String
                Dim LineCount As Integer
                Dim FSO As New Common.FSO2
                Dim BoundaryList() As String
                Dim NBTTRTCount As Integer, NBTTRTFile As String
                Dim INPCount As Integer, INPFile As String
                Dim BinaryHeatMapOffset1 As Integer, BinaryHeatMapOffset2 As Integer
                Dim TRTList As Integer, SortedINPFile As String
                Dim FS As FileStream

                Dim Temps1 As tarpDataSetCollection.tarpDataSet
                Dim Temps2 As tarpDataSetCollection.tarpDataSet
                Dim Heats1 As tarpDataSetCollection.tarpDataSet
                Dim Heats2 As tarpDataSetCollection.tarpDataSet
                Dim Conds1 As tarpDataSetCollection.tarpDataSet
                Dim Conds2 As tarpDataSetCollection.tarpDataSet
                Dim Caps1 As tarpDataSetCollection.tarpDataSet
                Dim Caps2 As tarpDataSetCollection.tarpDataSet
                ' Both networks are created up front. A file whose network tag is missing later
                ' has its network set to Nothing, so at the end each one is either a loaded
                ' network or Nothing.
                Dim TMMNetwork1 As New ThermalModel
                Dim TMMNetwork2 As New ThermalModel

                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Loading BHF Data in function")
                    coverGlobals.CoverLogStream.Flush()
                End If

                ' The local was declared without New just above, so it is always Nothing here and
                ' the set is created on each call. The same holds for each of the eight sets
                ' below.
                If IsNothing(Temps1) Then
                    Temps1 = New tarpDataSetCollection.tarpDataSet
                End If
                Temps1.SheetName = "Temp1"
                Dim FlagByte As Integer
                With Temps1
                    ' File 1's chain starts at byte 0, as in LoadBHFData.
                    BinaryHeatMapOffset1 = 0
                    FS = New FileStream(CoverFilename1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset1
                    If FS.ReadByte = 0 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename1, BinaryHeatMapOffset1)
                        ' The same rule holds per file: a set with no nodes leaves that file's
                        ' offset on the current tag, and the rest of that file's chain is skipped.
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset1 = BinaryHeatMapOffset1 + .ReadHeaderFromBINFile(CoverFilename1, BinaryHeatMapOffset1, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Temps")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Temps2) Then
                    Temps2 = New tarpDataSetCollection.tarpDataSet
                End If
                Temps2.SheetName = "Temp2"
                With Temps2
                    BinaryHeatMapOffset2 = 0
                    FS = New FileStream(CoverFilename2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset2
                    ' File 2 is probed at its own offset, which nothing read from file 1 affects.
                    If FS.ReadByte = 0 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename2, BinaryHeatMapOffset2)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset2 = BinaryHeatMapOffset2 + .ReadHeaderFromBINFile(CoverFilename2, BinaryHeatMapOffset2, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Temps")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Heats1) Then
                    Heats1 = New tarpDataSetCollection.tarpDataSet
                End If
                Heats1.SheetName = "Heat1"
                With Heats1
                    FS = New FileStream(CoverFilename1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset1
                    If FS.ReadByte = 1 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename1, BinaryHeatMapOffset1)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset1 = BinaryHeatMapOffset1 + .ReadHeaderFromBINFile(CoverFilename1, BinaryHeatMapOffset1, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Heats")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Heats2) Then
                    Heats2 = New tarpDataSetCollection.tarpDataSet
                End If
                Heats2.SheetName = "Heat2"
                With Heats2
                    FS = New FileStream(CoverFilename2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    ' Example: if the temperature header call for file 1 returned 4000 and file
                    ' 2's first byte was not 0, then Heats1's tag was read at byte 4000 of file 1
                    ' and Heats2's is read at byte 0 of file 2.
                    FS.Position = BinaryHeatMapOffset2
                    If FS.ReadByte = 1 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename2, BinaryHeatMapOffset2)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset2 = BinaryHeatMapOffset2 + .ReadHeaderFromBINFile(CoverFilename2, BinaryHeatMapOffset2, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Heats")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Conds1) Then
                    Conds1 = New tarpDataSetCollection.tarpDataSet
                End If
                ' Both conductance sets keep the name "Conds", whether or not their block is read.
                Conds1.SheetName = "Conds"
                With Conds1
                    FS = New FileStream(CoverFilename1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset1
                    If FS.ReadByte = 2 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename1, BinaryHeatMapOffset1)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset1 = BinaryHeatMapOffset1 + .ReadHeaderFromBINFile(CoverFilename1, BinaryHeatMapOffset1, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Conds")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Conds2) Then
                    Conds2 = New tarpDataSetCollection.tarpDataSet
                End If
                Conds2.SheetName = "Conds"
                With Conds2
                    FS = New FileStream(CoverFilename2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset2
                    If FS.ReadByte = 2 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename2, BinaryHeatMapOffset2)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset2 = BinaryHeatMapOffset2 + .ReadHeaderFromBINFile(CoverFilename2, BinaryHeatMapOffset2, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Conds")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Caps1) Then
                    Caps1 = New tarpDataSetCollection.tarpDataSet
                End If
                Caps1.SheetName = "Cap1"
                With Caps1
                    FS = New FileStream(CoverFilename1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset1
                    ' As in LoadBHFData, tag 12 is found only directly after wherever the
                    ' conductance step left file 1's offset.
                    If FS.ReadByte = 12 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename1, BinaryHeatMapOffset1)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset1 = BinaryHeatMapOffset1 + .ReadHeaderFromBINFile(CoverFilename1, BinaryHeatMapOffset1, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Caps")
                    coverGlobals.CoverLogStream.Flush()
                End If

                If IsNothing(Caps2) Then
                    Caps2 = New tarpDataSetCollection.tarpDataSet
                End If
                Caps2.SheetName = "Cap2"
                With Caps2
                    FS = New FileStream(CoverFilename2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    FS.Position = BinaryHeatMapOffset2
                    If FS.ReadByte = 12 Then
                        FS.Close()
                        .ReadDataFromBINFile(CoverFilename2, BinaryHeatMapOffset2)
                        If .NoNodes > 0 Then
                            BinaryHeatMapOffset2 = BinaryHeatMapOffset2 + .ReadHeaderFromBINFile(CoverFilename2, BinaryHeatMapOffset2, True)
                        End If
                    Else
                        FS.Close()
                    End If
                End With
                ' The two conductance sets are dropped and a full collection is forced before the
                ' networks are read, so the memory those sets hold can be reclaimed first. Both
                ' offsets have already moved past those blocks, so the network reads do not need
                ' the sets.
                Conds1 = Nothing
                Conds2 = Nothing
                GC.Collect()
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Caps")
                    coverGlobals.CoverLogStream.Flush()
                End If


                ' File 1's network is probed at the offset left after its capacity block, or
                ' earlier if any blocks were missing or had no nodes.
                FS = New FileStream(CoverFilename1, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                FS.Position = BinaryHeatMapOffset1
            FlagByte = FS.ReadByte
                If FlagByte = 11 Or FlagByte = 16 Then
                    FS.Close()
                    ' IsRunning is raised around each network read separately, so it drops back to
                    ' False between the two files.
                    tarpGlobals.IsRunning = True
                    TMMNetwork1.ReadFromBinaryFile(CoverFilename1, BinaryHeatMapOffset1)
                    tarpGlobals.IsRunning = False
                Else
                    TMMNetwork1 = Nothing
                    FS.Close()
                End If
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Network")
                    coverGlobals.CoverLogStream.Flush()
                End If

            ' File 2's network tag is read at file 2's own running offset, which is unrelated to
            ' the position just used in file 1.
            FS = New FileStream(CoverFilename2, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            FS.Position = BinaryHeatMapOffset2
            FlagByte = FS.ReadByte
                If FlagByte = 11 Or FlagByte = 16 Then
                    FS.Close()
                    tarpGlobals.IsRunning = True
                    TMMNetwork2.ReadFromBinaryFile(CoverFilename2, BinaryHeatMapOffset2)
                    tarpGlobals.IsRunning = False
                Else
                    ' TMMNetwork2 becomes Nothing when file 2 has no network tag at its offset,
                    ' whatever happened with file 1.
                    TMMNetwork2 = Nothing
                    FS.Close()
                End If
                If Not IsNothing(coverGlobals.CoverLogStream) Then
                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadBHFData: Loaded Network")
                    coverGlobals.CoverLogStream.Flush()
                End If
            End Sub


        End Class 'tarpBinaryHeatMap
    End Class 'tarpBinaryHeatMapCollection


End Class
End Namespace
