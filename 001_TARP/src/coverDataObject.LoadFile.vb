' Reads a binary cover file made of typed blocks and loads each block into this object's data sets
' and thermal models, then derives the last-cycle time-step range and a temperature offset.
' LoadFile resets every set and model, then walks the file: at each position it reads one type
' byte, hands the block to the matching reader, and advances by the count that reader's header
' call returns. A file-record block carries the paths, sizes and write times of four source files,
' which are checked against the disk and stored. After the walk, Temps' time steps set the
' averaging window and its last-step values choose Toffset, and post-load calculations run only
' when asked.
Imports System.IO
Imports TARP.tarpGlobals, TARP.tarpSession.tarpDataSetCollection, TARP.tarpSession

Namespace TARP
Partial Public Class coverDataObject

    ''' <summary>
    ''' Fills Temps, Heats, Conds, Caps, EnvHeats, Backloads, EqSinks, Radks and BHF.TMMNetwork from
    ''' CoverFilename. Passing False for LaunchPostLoadCalculationsFlag loads the data and sets the
    ''' offsets but skips LaunchPostLoadCalculations. Any error not raised inside the file-record
    ''' checks ends the load through Handler, which leaves the sets partly filled and does not run
    ''' the post-load step.
    ''' </summary>
    Public Sub LoadFile(ByVal CoverFilename As String, Optional ByVal LaunchPostLoadCalculationsFlag As Boolean = True)

        ' PURPOSE: Launches process of reading data from Bfile level

        Dim BlockTemps As tarpDataSet
        Dim EndTime As Integer
        Dim fs As FileStream
        Dim j As Integer
        Dim MinTemp As Single
        Dim MaxTemp As Single
        Dim startTime As Integer

        ' Every run-time error from here on jumps to Handler. The file-record branch switches to
        ' Resume Next for its own checks and then switches back.
        On Error GoTo Handler


        ' Each log line is flushed at once, so the log shows how far the load got even when a
        ' later step fails.
        If Not IsNothing(coverGlobals.CoverLogStream) Then
            coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Loading BHF Data")
            coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & "COVeR Filename:" & Me.CoverFilename)
            CoverLogStream.Flush()
        End If

        BlockTemps = New tarpDataSet
        ' Clears all earlier results before the load, so nothing from a previous file survives
        ' into this one.
        Temps = Nothing
        Heats = Nothing
        Caps = Nothing
        Conds = Nothing

        EnvHeats = Nothing
        EqSinks = Nothing
        Backloads = Nothing
        ' Radks and BHF.TMMNetwork get new, empty models. Their block readers below then fill
        ' these new instances rather than adding to old ones.
        Radks = New ThermalModel

        BHF.TMMNetwork = New ThermalModel
        BHF.Temps = Nothing
        BHF.Heats = Nothing
        BHF.Caps = Nothing
        BHF.Conds = Nothing

        If Not IsNothing(coverGlobals.CoverLogStream) Then
            coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Loading BHF Data in function")
            CoverLogStream.Flush()
        End If

        ' now check if building BHF and load TMM data in BHF data
        If IsNothing(BHF.Temps) Then
            ' BHF.Temps was cleared above, so this test always passes and Temps starts as a new
            ' set. The same holds for Heats, Conds and Caps below.
            Temps = New tarpDataSet
        End If
        With Temps
            .SheetName = "Temp"
        End With

        If IsNothing(BHF.Heats) Then
            Heats = New tarpDataSet
        End If
        With Heats
            .SheetName = "Heat"
        End With

        If IsNothing(BHF.Conds) Then
            Conds = New tarpDataSet
        End If
        With Conds
            .SheetName = "Cond"
        End With

        If IsNothing(BHF.Caps) Then
            Caps = New tarpDataSet
        End If
        With Caps
            .SheetName = "Cap"
        End With

        ' EnvHeats, Backloads and EqSinks were also set to Nothing above, so each of these checks
        ' creates a new set. These three are not attached to BHF.
        If IsNothing(EnvHeats) Then
            EnvHeats = New tarpDataSet
        End If
        With EnvHeats
            .SheetName = "EnvHeat"
        End With

        If IsNothing(Backloads) Then
            Backloads = New tarpDataSet
        End If
        With Backloads
            .SheetName = "Backload"
        End With

        If IsNothing(EqSinks) Then
            EqSinks = New tarpDataSet
        End If
        With EqSinks
            .SheetName = "EqSink"
        End With

        ' BHF now points at the same four set objects as this class's fields. Blocks read through
        ' BHF.Temps and the other three therefore land in Temps, Heats, Conds and Caps, which the
        ' time-step and temperature code below reads.
        BHF.Temps = Temps
        BHF.Heats = Heats
        BHF.Conds = Conds
        BHF.Caps = Caps
        ' Byte offset of the next block's type byte. Each branch moves it past the block it has
        ' just read.
        Dim Bfilepos As Long = 0

        ' A Nothing filename returns with the sets empty but named. No time-step scan, offset
        ' choice or post-load step runs.
        If IsNothing(CoverFilename) Then Return
        ' This first open only reads the file length, which bounds the block walk, and then closes
        ' the stream.
        fs = New FileStream(CoverFilename, FileMode.Open)    'Open BF

        Dim e As Long = fs.Length

        fs.Close()

        ' The walk ends when the offset reaches the file length or an unknown type byte is met.
        ' Every reader must return a positive count, or the same block would be read again.
        While Bfilepos < e
            ' The stream is reopened only to read one type byte and is closed again, because each
            ' block reader below opens the file by name at Bfilepos itself.
            fs = New FileStream(CoverFilename, FileMode.Open)
            fs.Position = Bfilepos
            Dim DataType As Byte
            DataType = fs.ReadByte
            fs.Close()

            ' The type byte picks the target. Two blocks of the same type reload the same set, so
            ' the later block is the one that stays loaded.
            Select Case DataType
                Case BFDataId.BF_Temper
                    With BHF.Temps
                        ' Without a LoadForm, the reader gets False and Nothing for its progress
                        ' arguments. With one, it gets that form's status and progress controls
                        ' and, for the four BHF sets, CoverData.StatusListBox.
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, True, CoverData.StatusListBox)
                        End If
                        .SheetName = "Temp"
                        .SourceParameter = "T"
                        ' Bfilepos moves on by the count the header read returns, so the next pass
                        ' reads the following block's type byte.
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Temps")
                        CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_Heat
                    With BHF.Heats
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, True, CoverData.StatusListBox)
                        End If
                        .SheetName = "Heat"
                        .SourceParameter = "Q"
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Heats")
                        CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_Conducts
                    With BHF.Conds
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, True, CoverData.StatusListBox)
                        End If
                        .SheetName = "Cond"
                        .SourceParameter = "G"
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Conds")
                        CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_Caps
                    With BHF.Caps
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, True, CoverData.StatusListBox)
                        End If
                        .SheetName = "Cap"
                        .SourceParameter = "C"
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Caps")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                ' Three block types share one branch and are all read into the same BHF.TMMNetwork
                ' model.
                Case BFDataId.BF_Network, BFDataId.BF_Macros, BFDataId.BF_RadkNetwork
                    ' IsRunning is True only while the network block is read and its header length
                    ' is taken.
                    IsRunning = True
                    If IsNothing(LoadForm) Then
                        BHF.TMMNetwork.ReadFromBinaryFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                    Else
                        BHF.TMMNetwork.ReadFromBinaryFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, True, CoverData.StatusListBox)
                    End If
                    ' The header call passes False and two Nothing arguments. Its return value
                    ' still sets how far Bfilepos moves.
                    Bfilepos = Bfilepos + BHF.TMMNetwork.ReadHeaderFromBinaryFile(CoverFilename, Bfilepos, False, Nothing, Nothing)
                    IsRunning = False
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Network")
                        coverGlobals.CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_EnvHeats
                    With EnvHeats
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            ' Unlike the four BHF sets, EnvHeats, Backloads and EqSinks get False
                            ' and Nothing for the last two arguments even when a LoadForm exists,
                            ' so no status list box is passed.
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, False, Nothing)
                        End If
                        .SheetName = "EnvHeat"
                        .SourceParameter = "Env"
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded EnvHeats")
                        CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_Backload
                    With Backloads
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, False, Nothing)
                        End If
                        .SheetName = "Backload"
                        .SourceParameter = "BL"
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Backloads")
                        CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_Sinks
                    With EqSinks
                        If IsNothing(LoadForm) Then
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, False, Nothing, Nothing, False, Nothing)
                        Else
                            .ReadDataFromBINFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress, False, Nothing)
                        End If
                        .SheetName = "EqSinks"
                        .SourceParameter = "Sink"
                        Bfilepos = Bfilepos + .ReadHeaderFromBINFile(CoverFilename, Bfilepos, True)
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadBHFData: Loaded Eqsinks")
                        CoverLogStream.Flush()
                    End If
                Case BFDataId.BF_Radks
                    ' Radks uses its own ReadRadks calls rather than the network readers, and it
                    ' keeps IsRunning True for the same span as the network branch.
                    With Radks
                        IsRunning = True
                        If IsNothing(LoadForm) Then
                            Radks.ReadRadksFromBinaryFile(CoverFilename, Bfilepos, False, Nothing, Nothing)
                        Else
                            Radks.ReadRadksFromBinaryFile(CoverFilename, Bfilepos, True, LoadForm.Status, LoadForm.Progress)
                        End If
                        Bfilepos = Bfilepos + .ReadRadksHeaderFromBinaryFile(CoverFilename, Bfilepos, True, Nothing, Nothing)
                        IsRunning = False
                    End With
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Loaded Radks")
                        CoverLogStream.Flush()
                    End If
                ' A record of four source files, each stored as a string path, an Int64 size and a
                ' string write time. In order they are the output, input, env-heat and radk files.
                ' Mismatches only raise notes: loading goes on and the paths are still kept.
                Case BFDataId.BF_FileRecord
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Loading Source File Info")
                        CoverLogStream.Flush()
                    End If
                    Dim bw As BinaryReader
                    ' A BinaryReader over a new stream reads the record's fields in order. Its
                    ' final position is then used as the next block's offset.
                    fs = New FileStream(CoverFilename, FileMode.Open)
                    bw = New BinaryReader(fs)
                    ' The +1 skips the type byte that was already read at Bfilepos.
                    fs.Position = Bfilepos + 1
                    Dim fileName As String
                    Dim FileLength As Long
                    Dim FileDate As String
                    ' ReadString reads a length-prefixed string, so each path is read to its
                    ' stored length. The size and write time follow it directly.
                    fileName = bw.ReadString.Trim
                    FileLength = bw.ReadInt64
                    FileDate = bw.ReadString

                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Output File:" & fileName)
                        CoverLogStream.Flush()
                    End If
                    ' From here to the restore below, a failing call moves on to the next
                    ' statement instead of jumping to Handler. A bad stored path therefore
                    ' produces a note, not an aborted load.
                    On Error Resume Next
                    ' vTest is preset to a marker. If Dir raises, the assignment is skipped, so
                    ' the marker plus a nonzero Err.Number shows the path could not even be
                    ' queried.
                    Dim vTest As String = "NotOK"
                    vTest = Dir(fileName)
                    If (vTest = "NotOK") And (Err.Number <> 0) Then
                        Err.Clear()
                        MsgBox("NOTE: File for OutputFile could not be read.  This path was not valid." & vbCrLf _
                                   & fileName & vbCrLf & _
                                   "This may indicate that the data in the cvr file is out of date.")
                    Else
                        ' Dir returns an empty string when the path is valid but no file is there.
                        If Dir(fileName) = "" Then
                            If Not IsNothing(coverGlobals.CoverLogStream) Then
                                coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Checking Dir()")
                                CoverLogStream.Flush()
                            End If
                            MsgBox("NOTE: File for OutputFile no longer exists." & vbCrLf & _
                                   "This may indicate that the data in the cvr file is out of date.")
                        Else
                            ' The stored size is compared first. The write time is only compared
                            ' when the sizes match, so each file gives at most one note.
                            If FileLength <> My.Computer.FileSystem.GetFileInfo(fileName).Length Then
                                If Not IsNothing(coverGlobals.CoverLogStream) Then
                                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Checking Length")
                                    CoverLogStream.Flush()
                                End If
                                MsgBox("NOTE: File size for OutputFile does not match current file parameters." & vbCrLf & _
                                   "This may indicate that the data in the cvr file is out of date.")
                            Else
                                ' The stored time is compared as text with the file's current
                                ' LastWriteTime, formatted with the same pattern. Any difference
                                ' in format, not just in time, raises the note.
                                If FileDate <> My.Computer.FileSystem.GetFileInfo(fileName).LastWriteTime.ToString("MM/dd/yyyy hh:mm:ss") Then
                                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Checking Date")
                                        CoverLogStream.Flush()
                                    End If
                                    MsgBox("NOTE: File date for OutputFile does not match current file parameters." & vbCrLf &
                                       "This may indicate that the data in the cvr file is out of date.")
                                End If
                            End If
                        End If
                    End If
                    ' OutputFile takes the stored path even when one of the checks above raised a
                    ' note.
                    OutputFile = fileName

                    ' The input file's triplet comes next in the record, read with the same
                    ' reader.
                    fileName = bw.ReadString.Trim
                    FileLength = bw.ReadInt64
                    FileDate = bw.ReadString

                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: InpFile: " & fileName)
                        CoverLogStream.Flush()
                    End If
                    ' The text "NoFileSpecified" marks an unused slot. It skips the checks and
                    ' leaves InputFile as it was.
                    If fileName <> "NoFileSpecified" Then

                        vTest = "NotOK"
                        vTest = Dir(fileName)
                        If vTest = "NotOK" And Err.Number <> 0 Then
                            Err.Clear()
                            MsgBox("NOTE: File for InputFile could not be read.  This path was not valid." & vbCrLf _
                                   & fileName & vbCrLf & _
                                   "This may indicate that the data in the cvr file is out of date.")
                        Else
                            If Dir(fileName) = "" Then
                                MsgBox("NOTE: File for InputFile no longer exists." & vbCrLf & _
                                       "This may indicate that the data in the cvr file is out of date.")
                            Else
                                If FileLength <> My.Computer.FileSystem.GetFileInfo(fileName).Length Then
                                    MsgBox("NOTE: File size for InputFile does not match current file parameters." & vbCrLf _
                                           & "This may indicate that the data in the cvr file is out of date.")
                                Else
                                    If FileDate <> My.Computer.FileSystem.GetFileInfo(fileName).LastWriteTime.ToString("MM/dd/yyyy hh:mm:ss") Then
                                        MsgBox("NOTE: File date for InputFile does not match current file parameters." & vbCrLf _
                                           & "This may indicate that the data in the cvr file is out of date.")
                                    End If
                                End If
                            End If
                        End If
                        InputFile = fileName
                    End If

                    ' The env-heat file's triplet. It follows the same sentinel and check order,
                    ' and is stored in EnvHeatFile.
                    fileName = bw.ReadString.Trim
                    FileLength = bw.ReadInt64
                    FileDate = bw.ReadString

                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: EnvFile: " & fileName)
                        coverGlobals.CoverLogStream.Flush()
                    End If
                    If fileName <> "NoFileSpecified" Then
                        vTest = "NotOK"
                        vTest = Dir(fileName)
                        If vTest = "NotOK" And Err.Number <> 0 Then
                            Err.Clear()
                            MsgBox("NOTE: File for InputFile could not be read.  This path was not valid." & vbCrLf _
                                   & fileName & vbCrLf & _
                                   "This may indicate that the data in the cvr file is out of date.")
                        Else
                            If Dir(fileName) = "" Then
                                MsgBox("NOTE: File for EnvHeatFile no longer exists." & vbCrLf & _
                                       "This may indicate that the data in the cvr file is out of date.")
                            Else
                                If FileLength <> My.Computer.FileSystem.GetFileInfo(fileName).Length Then
                                    MsgBox("NOTE: File size for EnvHeatFile does not match current file parameters." & vbCrLf _
                                           & "This may indicate that the data in the cvr file is out of date.")
                                Else
                                    If FileDate <> My.Computer.FileSystem.GetFileInfo(fileName).LastWriteTime.ToString("MM/dd/yyyy hh:mm:ss") Then
                                        MsgBox("NOTE: File date for EnvHeatFile does not match current file parameters." & vbCrLf _
                                           & "This may indicate that the data in the cvr file is out of date.")
                                    End If
                                End If
                            End If
                        End If
                        EnvHeatFile = fileName
                    End If

                    ' The radk file's triplet is the last of the four in the record and is stored
                    ' in RadkFile.
                    fileName = bw.ReadString.Trim
                    FileLength = bw.ReadInt64
                    FileDate = bw.ReadString

                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: RadkFile: " & fileName)
                        coverGlobals.CoverLogStream.Flush()
                    End If
                    If fileName <> "NoFileSpecified" Then
                        vTest = "NotOK"
                        vTest = Dir(fileName)
                        If vTest = "NotOK" And Err.Number <> 0 Then
                            Err.Clear()
                            MsgBox("NOTE: File for InputFile could not be read.  This path was not valid." & vbCrLf _
                                   & fileName & vbCrLf & _
                                   "This may indicate that the data in the cvr file is out of date.")
                        Else
                            If Dir(fileName) = "" Then
                                MsgBox("NOTE: File for RadkFile no longer exists." & vbCrLf & _
                                       "This may indicate that the data in the cvr file is out of date.")
                            Else
                                If FileLength <> My.Computer.FileSystem.GetFileInfo(fileName).Length Then
                                    MsgBox("NOTE: File size for RadkFile does not match current file parameters." & vbCrLf _
                                           & "This may indicate that the data in the cvr file is out of date.")
                                Else
                                    If FileDate <> My.Computer.FileSystem.GetFileInfo(fileName).LastWriteTime.ToString("MM/dd/yyyy hh:mm:ss") Then
                                        MsgBox("NOTE: File date for RadkFile does not match current file parameters." & vbCrLf _
                                           & "This may indicate that the data in the cvr file is out of date.")
                                    End If
                                End If
                            End If
                        End If
                        RadkFile = fileName
                    End If

                    ' Errors jump to Handler again for the rest of the load.
                    On Error GoTo Handler
                    If Not IsNothing(coverGlobals.CoverLogStream) Then
                        coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":LoadFile: Loaded Radkfile Info")
                        CoverLogStream.Flush()
                    End If
                    ' The record ends where the reads above stopped, as its paths may take more
                    ' bytes than characters.
                    Bfilepos = fs.Position
                    ' The reader and stream are closed only after Bfilepos has taken the stream's
                    ' position.
                    bw.Close()
                    fs.Close()
                Case Else
                    Stop
                    ' A type byte of no known block ends the read with what was loaded so far.
                    Exit While
            End Select
        End While

        ' Look for avg start and end time steps
        startTime = -1
        ' Scans Temps' time-step labels from the last one back to find the last cycle. For
        ' example, with labels SS,0,10,20,0,10,20 at indexes 0 to 6: EndTime becomes 6; at index
        ' 4, 0 is below the 20 before it, so startTime becomes 4; the scan then stops at SS. The
        ' result is the window 4 to 6.
        EndTime = -1
        For j = Temps.NoTimesteps - 1 To 0 Step -1
            ' The first pass looks at the last label. If it fails IsNumericPlus, both bounds stay
            ' -1 and the scan stops, which means no averaging window.
            If EndTime = -1 Then
                If IsNumericPlus(Temps.TimeSteps(j)) Then
                    EndTime = j         ' Get index of last time step
                Else
                    EndTime = -1
                    startTime = -1
                    Exit For
                End If
            Else
                ' A numeric label that is smaller than the numeric label just before it marks
                ' where the time values restarted, so that index starts the last cycle.
                If (startTime = -1 AndAlso IsNumericPlus(Temps.TimeSteps(j))) Then
                    If j > 0 AndAlso IsNumericPlus(Temps.TimeSteps(j - 1)) Then
                        If CSng(Temps.TimeSteps(j)) < CSng(Temps.TimeSteps(j - 1)) Then
                            startTime = j

                        End If
                    Else
                        ' When the scan reaches index 0 while still on numeric labels, the whole
                        ' list is treated as one cycle starting at 0.
                        If j = 0 And IsNumericPlus(Temps.TimeSteps(j)) Then
                            startTime = j
                        End If
                    End If

                Else
                    ' Non-numeric labels met before a start is found are skipped, except for two.
                    ' SS starts the window one step after itself: with SS,0,10,20 the window is 1
                    ' to 3. The scan stops at SS even when a start was already found.
                    If Temps.TimeSteps(j).ToUpper = "SS" Then        ' Get start index for time steps
                        If startTime = -1 And EndTime <> -1 Then
                            startTime = j + 1
                        End If
                        Exit For
                    Else
                        ' INITIAL, unlike SS, is included in the window: with INITIAL,0,10,20 the
                        ' window is 0 to 3.
                        If Temps.TimeSteps(j).ToUpper = "INITIAL" Then        ' Get start index for time steps
                            If startTime = -1 And EndTime <> -1 Then
                                startTime = j
                            End If
                            Exit For
                        End If
                    End If
                End If
            End If
        Next
        ' Heats gets the window found from Temps' labels, so both sets average over the same
        ' steps.
        Temps.LastCycleStart = startTime
        Temps.LastCycleEnd = EndTime
        Heats.LastCycleStart = startTime
        Heats.LastCycleEnd = EndTime
        ' One flag per time step, all False after the ReDim. With zero time steps the array is
        ' empty.
        ReDim AveragedData(Temps.NoTimesteps - 1)
        ' Steps are only flagged when both bounds were found. Otherwise the window stays empty.
        If Not startTime = -1 And Not EndTime = -1 Then
            For j = startTime To EndTime
                AveragedData(j) = True
            Next
        End If
        '''''''''''''''''''''''''''''''''''
        '  Do final housekeeping
        '''''''''''''''''''''''''''''''''''
        If Not IsNothing(coverGlobals.CoverLogStream) Then
            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Loaded BHF Data")
            CoverLogStream.Flush()
        End If
        ' Look for min and max temp.  If compound data with very low temperatures, set Toffset to 0
        MinTemp = 10000
        ' Sentinel starting values. They are replaced by the first node's value at the last time
        ' step. With no nodes they stay at 10000 and -10000, and the maximum test below then picks
        ' a nonzero offset.
        MaxTemp = -10000
        With Temps
            ' Only the last time step of each node is looked at when finding the range.
            For j = 0 To .NoNodes - 1
                If .GetDataPoint(j, .NoTimesteps - 1) < MinTemp Then
                    MinTemp = .GetDataPoint(j, .NoTimesteps - 1)
                End If
                If .GetDataPoint(j, .NoTimesteps - 1) > MaxTemp Then
                    MaxTemp = .GetDataPoint(j, .NoTimesteps - 1)
                End If
            Next

            ' If cover runing first time, set toffset to value in Toffset
            ' Otherwise check if you want to recalcualte based on temperature levels
            Toffset = 0
            ' Toffset starts at 0 and stays 0 unless the range is low. A minimum below -273.17
            ' gives 459.6. Otherwise, a minimum below 0 or a maximum below 120 (for example 20 to
            ' 100) picks by txtToffset. A range of 150 to 300 keeps 0.
            If MinTemp < -273.17 Then
                Toffset = 459.6
            ElseIf (MinTemp < 0 Or MaxTemp < 120) Then
                ' txtToffset is converted with CSng. If it is not numeric, the conversion raises
                ' and the load ends through Handler before the post-load step.
                If CSng(txtToffset) > 273.15 Then
                    Toffset = 459.6
                Else
                    Toffset = 273.15
                End If
            End If
        End With
        If (Not IsNothing(coverGlobals.CoverLogStream)) Then
            coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Calling PostLaunchCalculations")
            coverGlobals.CoverLogStream.Flush()
        End If
        ' This runs after Toffset and the averaging window are set, so the post-load step sees
        ' this file's values.
        If LaunchPostLoadCalculationsFlag Then
            LaunchPostLoadCalculations()
        End If

        ' The warning appears only when the network has conductors and their count differs from
        ' the node count of the Cond data. An empty network never warns.
        If (Conds.NoNodes <> BHF.TMMNetwork.tmmConductors.Count) And BHF.TMMNetwork.tmmConductors.Count <> 0 Then
            MsgBox("WARNING: Number of Conductors from Output file <> Number of Conductors from Input File" & vbCrLf _
                    & "This may be due to unbuilt submodels or filtering, but it could also indicate a mismatch in files")
        End If

        Return
Handler:

        ' The handler shows the error text and returns. The load is not retried, and whatever was
        ' read before the error stays loaded.
        If Err.Number Then
            MsgBox("Error in coverObjects.LoadFile Method:" & Err.Description)
        End If
        Return
    End Sub

End Class
End Namespace
