Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Module holding the program's shared state and its console entry point. main checks the licence,
''' then ConvertFiles reads the model files named on the command line and writes their data into one
''' .cvr file. ValidateLicenseFile, helped by ReadBinaryLine, parses the licence file.
''' </summary>
Module ToCVR
    ''' <summary>
    ''' Session whose storage preferences main sets once, before any file is read.
    ''' </summary>
    Public CurSession As New tarpSession
    Public IsCover As Boolean
    Public Apppath As String


    ''' <summary>
    ''' Both flags are set only by ValidateLicenseFile, from the decrypted product-level line, and
    ''' are reset to False on every pass that reaches that step.
    ''' </summary>
    Public TarpPro As Boolean = False
    Public TarpCover As Boolean = False
    Public tarpDebug As Boolean
    Public Major As Integer
    Public Minor As Integer
    Public Revision As Integer
    ''' <summary>
    ''' Raised just before each data read or network write in ConvertFiles and lowered right after
    ''' it.
    ''' </summary>
    Public IsRunning As Boolean
    Public LogStream As StreamWriterPlus
    ''' <summary>
    ''' Path of the .cvr being built. It is derived from the output file's name and shared by every
    ''' write in ConvertFiles; it stays unset when no output file is processed.
    ''' </summary>
    Public CoverFilename As String
    ''' <summary>
    ''' False until the first data set writes to the .cvr. Each successful write sets it True, and
    ''' the current value is handed to the next WriteDataToBINFile.
    ''' </summary>
    Public FileWritten As Boolean
    ''' <summary>
    ''' Cleared by ConvertFiles just before the backload calculation and read straight after it;
    ''' Calculate reports failure through this flag, not through a return value.
    ''' </summary>
    Public ErrorEncountered As Boolean
    ''' <summary>
    ''' Scratch folder under the user's application-data folder, created by main; the backload
    ''' step's output files are read back from here.
    ''' </summary>
    Public COVeRScratchDirectory As String

    ''' <summary>
    ''' Windows Forms dialogs such as the OpenFileDialog used for the licence prompt need a
    ''' single-threaded apartment, which this attribute gives the entry thread.
    ''' </summary>
    <STAThread()>
    Public Sub main()

        Dim tmmoutset As tarpDataSet
        Dim ourLicenseIsValid As Boolean
        Dim CMDline As String
        Dim LicenseDialog As OpenFileDialog

        Dim TMMIfile As String

        CurSession.tarpPreferences.OptimizeDataStorage = 1
        CurSession.tarpPreferences.MaxAllowableGroupLevel = 5
        CurSession.tarpPreferences.CompressNonVaryingConds = 1

        ' Builds the scratch folder two levels below the roaming application-data folder, creating
        ' each missing level in turn.
        Dim WorkPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
        WorkPath = Path.Combine(WorkPath, "BRIRENEX")
        WorkPath = Path.Combine(WorkPath, "COVeR")
        If Not Directory.Exists(WorkPath) Then Directory.CreateDirectory(WorkPath)
        WorkPath = Path.Combine(WorkPath, "TEMP")
        If Not Directory.Exists(WorkPath) Then Directory.CreateDirectory(WorkPath)
        COVeRScratchDirectory = WorkPath

        tmmoutset = New tarpDataSet
        LicenseDialog = New OpenFileDialog

        If True Then
            ' The licence is first looked for at a fixed path under application data.
            WorkPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "BRIRENEX\TARP\TARP.lic")
            If File.Exists(WorkPath) Then
                If Not IsNothing(CMDline) AndAlso CMDline.ToUpper.IndexOf("-ND") <> -1 Then
                    ourLicenseIsValid = ValidateLicenseFile(WorkPath, False, True)
                Else
                    ourLicenseIsValid = ValidateLicenseFile(WorkPath, False, True)
                End If
                ' An invalid stored licence is not fatal: the user is asked to pick another file,
                ' and WorkPath now points at that choice.
                If Not ourLicenseIsValid Then
                    LicenseDialog.Title = "The current TARP.lic file is invalid...Please specify valid License file"
                    LicenseDialog.Filter = "All Files (*.*)|*.*|License Files (*.lic)|*.lic"
                    LicenseDialog.FilterIndex = 2
                    LicenseDialog.FileName = ""
                    ' If the dialog is cancelled, FileName stays empty, File.Exists below returns
                    ' False and the licence stays invalid.
                    LicenseDialog.ShowDialog()
                    WorkPath = LicenseDialog.FileName
                End If
            Else
                LicenseDialog.Title = "Please specify valid License file"
                LicenseDialog.Filter = "All Files (*.*)|*.*|License Files (*.lic)|*.lic"
                LicenseDialog.FilterIndex = 2
                LicenseDialog.FileName = ""
                LicenseDialog.ShowDialog()
                WorkPath = LicenseDialog.FileName
            End If
            ' Second chance: only a picked file that validates is copied over the stored licence,
            ' overwriting it, so the next run finds it at the fixed path.
            If Not ourLicenseIsValid Then
                If File.Exists(WorkPath) Then
                    If Not IsNothing(CMDline) AndAlso CMDline.ToUpper.IndexOf("-ND") <> -1 Then
                        ourLicenseIsValid = ValidateLicenseFile(WorkPath, False, True)
                    Else
                        ourLicenseIsValid = ValidateLicenseFile(WorkPath, False, True)
                    End If
                    If ourLicenseIsValid Then
                        File.Copy(WorkPath, Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "BRIRENEX\TARP\TARP.lic"), True)
                    Else
                        MsgBox("Opening TARP in Demo Mode")
                    End If
                End If
            End If
        End If

        ' Without a valid licence the process ends here; End stops the whole program, so
        ' ConvertFiles never runs.
        If Not ourLicenseIsValid Then
            Console.WriteLine("This function is only avaiable for licensed installations of TARP")
            Console.WriteLine("Please contact CalteBex at licensing@vendor.example for a license file")
            End
        End If
        Console.WriteLine("Valid License Found")
        ' Command returns the program's arguments without the executable name; ConvertFiles adds
        ' its own leading token.
        ConvertFiles(Command)

        End

    End Sub

    ''' <summary>
    ''' What main runs behind the licence check: converts the files that CommandLine names
    ''' (as ToCVR's command line, e.g. "-TQGC x.out -N x.inp -H x.hrt -R x.rdk -BS") to a .cvr.
    ''' </summary>
    Public Sub ConvertFiles(ByVal CommandLine As String)

        ' One data set per quantity read from the output file: temperatures, heats, conductances
        ' and capacitances. Each is written to the same .cvr in that order.
        Dim tempset As tarpDataSet
        Dim heatset As tarpDataSet
        Dim condset As tarpDataSet
        Dim capset As tarpDataSet
        ' bumpspot and space2 are character positions in CMDline used by the file-name scans
        ' below; -1 means no further space was found.
        Dim bumpspot As Integer
        Dim i As Integer
        Dim CMDline As String
        Dim CVRfile As String
        Dim TMMoutfile As String
        Dim TMMinfile As String
        Dim RadkFile As String
        Dim EnvHeatFile As String
        Dim CVRformat As String
        Dim thisline As String
        Dim space2 As Integer
        ' Per-timestep flags passed to each write. They are rebuilt for every data set because
        ' each set may report a different number of timesteps.
        Dim boolNeedsUpdate() As Boolean
        Dim firstP As Integer
        Dim sr As StreamReaderPlus
        Dim FileBase As FSO2
        Dim bl As Boolean
        Dim eqsink As Boolean
        FileBase = New FSO2

        ' Option letters are upper-cased; file names keep their case.
        CMDline = System.Text.RegularExpressions.Regex.Replace(CommandLine.Trim, "(^| )-\w+", Function(m) m.Value.ToUpper)
        ' Quotes are removed, so a quoted path containing spaces becomes bare text; the
        ' existence-based scan below recovers where such a path ends.
        CMDline = CMDline.Replace("""", "")
        ' The patterns below all need a space before each option, so a "TOCVR " prefix is added
        ' when it is missing. For example, "-T a.out" becomes "TOCVR -T a.out".
        If Not CMDline.ToUpper Like "TOCVR*" Then
            CMDline = "TOCVR " & CMDline
        End If
        Console.WriteLine(CMDline)

        ' A line holding only the prefix, or nothing, means no options were given, so usage is
        ' printed and nothing is converted.
        If CMDline.Trim = "" Or CMDline.Trim = "TOCVR" Then
            Console.WriteLine("TOCVR.EXE")
            Console.WriteLine("--------------------------------------------------------------------------------")
            Console.WriteLine("ERROR: No Parameters or Input Files Specified")
            Console.WriteLine("")
            Console.WriteLine("Usage: ToCSV.exe -parameter1 filename1 [-parameter2 filename2] ...")
            Console.WriteLine("Where: parameter = [T,Q,G,C] or combinations for TMM Output file")
            Console.WriteLine("       parameter = [N] for TMM Input File")
            Console.WriteLine("       parameter = [H] for Environmental Heating File")
            Console.WriteLine("       parameter = [R] for Radiation Coupling File")
            Console.WriteLine("       parameter = [B,S,BS] no filename specified to calculate backloads/sinks")
            Console.WriteLine("                   must be used with H and R options and files specified")
            Console.WriteLine("       filename = Valid output file including path")
            Console.WriteLine("Example: ToCSV.exe -TQ TMM.out -H TMM.hrt -R TMM.rdk -BS")
            Console.WriteLine("       Temp and Heat Output, Heat Rates, Radks, and Backloads and Sinks")
            Console.WriteLine("--------------------------------------------------------------------------------")
            Exit Sub
        End If
        ' The regex above upper-cases "-h" and "-help" but leaves the slash forms as typed. A lone
        ' "-H" with no file after it lands here as a help request, not as a heating-file option.
        If CMDline.Trim = "TOCVR /?" Or CMDline.Trim = "TOCVR -?" Or CMDline.Trim = "TOCVR /h" Or CMDline.Trim = "TOCVR -H" Or _
           CMDline.Trim = "TOCVR /help" Or CMDline.Trim = "TOCVR -HELP" Then
            Console.WriteLine("TOCVR.EXE")
            Console.WriteLine("--------------------------------------------------------------------------------")
            Console.WriteLine("Usage: ToCSV.exe -parameter1 filename1 [-parameter2 filename2] ...")
            Console.WriteLine("Where: parameter = [T,Q,G,C] or combinations for TMM Output file")
            Console.WriteLine("       parameter = [N] for TMM Input File")
            Console.WriteLine("       parameter = [H] for Environmental Heating File")
            Console.WriteLine("       parameter = [R] for Radiation Coupling File")
            Console.WriteLine("       parameter = [B,S,BS] no filename specified to calculate backloads/sinks")
            Console.WriteLine("                   must be used with H and R options and files specified")
            Console.WriteLine("       filename = Valid output file including path")
            Console.WriteLine("Example: ToCSV.exe -TQ TMM.out -H TMM.hrt -R TMM.rdk -BS")
            Console.WriteLine("       Temp and Heat Output, Heat Rates, Radks, and Backloads and Sinks")
            Console.WriteLine("--------------------------------------------------------------------------------")
            Exit Sub
        End If

        CVRfile = ""

        ' Each pattern needs a space after the option, so this option must be followed by a file
        ' name. One to four letters from T, Q, G and C are accepted in any order, such as -TQ or
        ' -GCTQ.
        If CMDline Like "* [-][TQGC][TQGC][TQGC][TQGC] *" _
        Or CMDline Like "* [-][TQGC][TQGC][TQGC] *" _
        Or CMDline Like "* [-][TQGC][TQGC] *" _
        Or CMDline Like "* [-][TQGC] *" Then
            ' The first of " -T", " -Q", " -G" and " -C" that is found marks the option; a
            ' combined option such as -QC is found through its first letter.
            space2 = CMDline.IndexOf(" -T")
            If space2 = -1 Then space2 = CMDline.IndexOf(" -Q")
            If space2 = -1 Then space2 = CMDline.IndexOf(" -G")
            If space2 = -1 Then space2 = CMDline.IndexOf(" -C")
            ' space2 moves to the space after the option token, just before the file name;
            ' bumpspot becomes the space after the file name's first word.
            space2 = CMDline.IndexOf(" ", space2 + 2)
            bumpspot = CMDline.IndexOf(" ", space2 + 1)


            ' If everything after the option is one existing file, that file is the last argument
            ' and is taken whole.
            If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                bumpspot = CMDline.Length
            End If

            ' Widens the candidate one space-separated word at a time until it names an existing
            ' file, so paths with spaces work without quotes. Example: "TOCVR -T C:\My Run\a.out
            ' -H b.hrt" first tries "C:\My", then "C:\My Run\a.out", which exists.
            Do Until bumpspot = -1 OrElse FileBase.FileExists(CMDline.Substring(space2 + 1, bumpspot - space2 - 1))
                bumpspot = CMDline.IndexOf(" ", bumpspot + 1)
                ' When no space is left, the rest of the line is tried; if that is not a file
                ' either, bumpspot stays -1 and the option is treated as absent.
                If bumpspot = -1 Then ' last guy is not separated by "-"
                    If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                        bumpspot = CMDline.Length
                    Else
                        Exit Do
                    End If
                End If
            Loop
            If bumpspot <> -1 Then
                TMMoutfile = CMDline.Substring(space2 + 1, bumpspot - space2 - 1)
            Else
                TMMoutfile = Nothing
            End If

        End If
        ' Same scan as for the output file, anchored on " -N" for the model input file.
        If CMDline Like "* [-]N *" Then
            space2 = CMDline.IndexOf(" -N") + 2
            space2 = CMDline.IndexOf(" ", space2)
            bumpspot = CMDline.IndexOf(" ", space2 + 1)

            If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                bumpspot = CMDline.Length
            End If

            Do Until bumpspot = -1 OrElse FileBase.FileExists(CMDline.Substring(space2 + 1, bumpspot - space2 - 1))
                bumpspot = CMDline.IndexOf(" ", bumpspot + 1)
                If bumpspot = -1 Then ' last guy is not separated by "-"
                    If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                        bumpspot = CMDline.Length
                    Else
                        Exit Do
                    End If
                End If
            Loop
            If bumpspot <> -1 Then
                TMMinfile = CMDline.Substring(space2 + 1, bumpspot - space2 - 1)
            Else
                TMMinfile = Nothing
            End If
        End If

        ' Same scan, anchored on " -H" for the environmental heating file.
        If CMDline Like "* [-]H *" Then

            space2 = CMDline.IndexOf(" -H") + 2
            space2 = CMDline.IndexOf(" ", space2)
            bumpspot = CMDline.IndexOf(" ", space2 + 1)

            If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                bumpspot = CMDline.Length
            End If

            Do Until bumpspot = -1 OrElse FileBase.FileExists(CMDline.Substring(space2 + 1, bumpspot - space2 - 1))
                bumpspot = CMDline.IndexOf(" ", bumpspot + 1)
                If bumpspot = -1 Then ' last guy is not separated by "-"
                    If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                        bumpspot = CMDline.Length
                    Else
                        Exit Do
                    End If
                End If
            Loop

            If bumpspot <> -1 Then
                EnvHeatFile = CMDline.Substring(space2 + 1, bumpspot - space2 - 1)
            Else
                EnvHeatFile = Nothing
            End If

        End If
        ' Same scan, anchored on " -R"; the result is handed to the backload calculation as its
        ' coupling file.
        If CMDline Like "* [-]R *" Then
            space2 = CMDline.IndexOf(" -R") + 2
            space2 = CMDline.IndexOf(" ", space2)
            bumpspot = CMDline.IndexOf(" ", space2 + 1)

            If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                bumpspot = CMDline.Length
            End If

            Do Until bumpspot = -1 OrElse FileBase.FileExists(CMDline.Substring(space2 + 1, bumpspot - space2 - 1))
                bumpspot = CMDline.IndexOf(" ", bumpspot + 1)
                If bumpspot = -1 Then ' last guy is not separated by "-"
                    If FileBase.FileExists(CMDline.Substring(space2 + 1)) Then
                        bumpspot = CMDline.Length
                    Else
                        Exit Do
                    End If
                End If
            Loop
            If bumpspot <> -1 Then
                RadkFile = CMDline.Substring(space2 + 1, bumpspot - space2 - 1)
            Else
                RadkFile = Nothing
            End If

        End If

        tempset = New tarpDataSet
        heatset = New tarpDataSet
        condset = New tarpDataSet
        capset = New tarpDataSet


        ' An unset TMMoutfile is Nothing, which VB's = treats as equal to "". The whole
        ' output-file block is therefore skipped when no output file was found.
        If Not TMMoutfile = "" Then
            If FileBase.FileExists(TMMoutfile) Then

                If CVRfile.Trim = "" Then

                    ' The .cvr sits beside the output file with the same base name:
                    ' C:\run\model.out gives C:\run\model.cvr.
                    CoverFilename = FileBase.GetParentFolderName(TMMoutfile) & "\" & FileBase.GetBaseName(TMMoutfile) & ".cvr"

                    If FileBase.FileExists(CoverFilename) Then
                        If True Then
                            ' Any existing .cvr is deleted, so the first write below finds no file
                            ' at that path.
                            Kill(CoverFilename)
                        Else
                            CoverFilename = ""
                            End
                        End If
                    End If

                Else

                    If FileBase.FolderExists(CVRfile) Then
                        CoverFilename = CVRfile
                    Else

                        CoverFilename = FileBase.GetParentFolderName(TMMoutfile) & "\" & FileBase.GetBaseName(TMMoutfile) & ".cvr"
                    End If

                    If FileBase.FileExists(CoverFilename) Then
                        If True Then
                            Kill(CoverFilename)
                        Else
                            CoverFilename = ""
                            End
                        End If
                    End If

                End If

                CVRfile = CoverFilename
                If Not IsNothing(CVRfile) Then
                    Console.WriteLine("COVeR File: " & CVRfile)
                End If

                With tempset
                    CVRformat = ""

                    .SourceFile = TMMoutfile

                    ' Identifies the output file's format from banner text within its first 500
                    ' lines. The checks run in order and the first match ends the scan. CVRformat
                    ' starts empty here, so none of the "Not CVRformat Like" guards blocks a
                    ' check.
                    sr = OpenStreamReader(.SourceFile, True, True, True)
                    i = 1
                    Do Until i > 500
                        thisline = sr.ReadLine
                        If IsNothing(thisline) Then Exit Do
                        'ESA Block
                        If thisline Like "*EUROPEAN  SPACE  AGENCY*" And Not CVRformat Like "ESA*" Then
                            CVRformat = "ESABLK"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA '85
                        If Trim(thisline) Like "*'85 (SINDA '85)*" And Not CVRformat Like "SINDA85*" Then
                            CVRformat = "SINDA85"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA/FLUINT
                        If Trim(thisline) Like "*S I N D A / F L U I N T*" And Not CVRformat Like "SINDA85*" Then
                            CVRformat = "SINDA85"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA 5 (Cullimore and Ring)
                        If (Trim(thisline) Like "*Cullimore and Ring Technologies, Inc.*") And Not CVRformat Like "SINDA85*" Then
                            CVRformat = "SINDA85"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA/G and 4.8p
                        If ((thisline Like "*J.D.GASKI SINDA/G*") Or (thisline Like "*GASKI SINDA/G*")) And Not CVRformat Like "SINDA/G*" Then
                            CVRformat = "SINDA/G"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'TMG-Temperatures
                        If Trim(thisline) Like "-99999*" And Not (CVRformat Like "TMG-T*" Or CVRformat Like "TMG-Q QNODEF*") Then
                            CVRformat = "TMG"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'TMG- Conductances
                        If Trim(thisline) Like "Options for run:*" And Not (CVRformat Like "TMG-G*" Or CVRformat Like "TMG-Q REPF*") Then
                            CVRformat = "TMG"
                            .SourceParameter = "G"
                            Exit Do
                        End If
                        If Trim(thisline) Like "Thermal Analysis Kit*" And Not CVRformat Like "TAK-*" Then
                            CVRformat = "TAK"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        ' TSS Heat Rates
                        If Trim(thisline) = "C ***************** HEATRATE ARRAY DATA *****************" And Not CVRformat Like "TSS-*" Then
                            CVRformat = "TSS"
                            .SourceParameter = "Q"
                            Exit Do
                        End If
                        ' TSS Desktop
                        If Trim(thisline) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not CVRformat Like "DESKTOP-*" Then
                            CVRformat = "DESKTOP"
                            .SourceParameter = "Q"
                            Exit Do
                        End If
                        i = i + 1
                    Loop

                    ' i reaches 501 only when 500 lines were read with no match. A shorter file
                    ' that matches nothing ends the loop earlier, shows no message, and leaves
                    ' CVRformat empty.
                    If i = 501 Then
                        MsgBox("Format could not be identified")
                    End If
                    sr.Close()

                    ' The .cvr is empty at this point. The first set that has nodes writes with
                    ' FileWritten False, and every later write passes True.
                    FileWritten = False
                    .NoNodes = 0
                    .NoTimesteps = 0
                    ' The SourceParameter chosen during detection is replaced here, so each data
                    ' set reads the quantity its own letter names.
                    .SourceParameter = "T"
                    .SourceFile = TMMoutfile
                    .SourceFormat = CVRformat
                    .SheetName = "Temperatures"
                    Console.WriteLine("Processing: " & TMMoutfile & " for Temperatures")
                    IsRunning = True
                    ' Reads the whole file for this quantity; NoNodes and NoTimesteps come back
                    ' filled in, replacing the zeros set above.
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False

                    ' The array holds indices 0 to NoTimesteps, but only index 1 upward is marked.
                    ' With NoTimesteps = 3 the flags are False, True, True, True.
                    ReDim boolNeedsUpdate(.NoTimesteps)
                    For firstP = 1 To .NoTimesteps
                        boolNeedsUpdate(firstP) = True
                    Next
                    ' A file holding no temperatures adds nothing to the .cvr and leaves
                    ' FileWritten unchanged.
                    If Not .NoNodes = 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, True, boolNeedsUpdate)
                        FileWritten = True
                    End If
                    Console.WriteLine("Temps written to: " & CVRfile)

                End With

                ' Heats are read from the same output file, using the format detected for the
                ' temperatures.
                With heatset
                    .NoNodes = 0
                    .NoTimesteps = 0
                    .SourceParameter = "Q"
                    .SourceFile = TMMoutfile
                    .SourceFormat = CVRformat
                    .SheetName = "Heat Loads"
                    Console.WriteLine("Processing: " & TMMoutfile & " for Heats")
                    IsRunning = True
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False
                    ReDim boolNeedsUpdate(.NoTimesteps)
                    For firstP = 1 To .NoTimesteps
                        boolNeedsUpdate(firstP) = True
                    Next
                    ' Only the heat set resizes NodeListSorted, to NodeList's upper bound; ReDim
                    ' without Preserve also clears its contents before the write.
                    ReDim .NodeListSorted(.NodeList.GetUpperBound(0))
                    If Not heatset.NoNodes = 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, True, boolNeedsUpdate)
                        FileWritten = True
                    End If
                    Console.WriteLine("Heats written to: " & CVRfile)
                End With

                ' Conductances follow the same read, flag and write steps as the temperatures.
                With condset
                    .NoNodes = 0
                    .NoTimesteps = 0
                    .SourceParameter = "G"
                    .SourceFile = TMMoutfile
                    .SourceFormat = CVRformat
                    .SheetName = "Conductances"
                    Console.WriteLine("Processing: " & TMMoutfile & " for Conductors")
                    IsRunning = True
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False
                    ReDim boolNeedsUpdate(.NoTimesteps)
                    For firstP = 1 To .NoTimesteps
                        boolNeedsUpdate(firstP) = True
                    Next
                    If Not .NoNodes = 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, True, boolNeedsUpdate)
                        FileWritten = True
                    End If
                    Console.WriteLine("Conductors written to: " & CVRfile)
                End With

                ' Capacitances are the last quantity taken from the output file.
                With capset
                    .NoNodes = 0
                    .NoTimesteps = 0
                    .SourceParameter = "C"
                    .SourceFile = TMMoutfile
                    .SourceFormat = CVRformat
                    .SheetName = "Capacitances"
                    Console.WriteLine("Processing: " & TMMoutfile & " for Capacitances")
                    IsRunning = True
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False
                    ReDim boolNeedsUpdate(.NoTimesteps)
                    For firstP = 1 To .NoTimesteps
                        boolNeedsUpdate(firstP) = True
                    Next
                    If Not capset.NoNodes = 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, True, boolNeedsUpdate)
                        FileWritten = True
                    End If
                    Console.WriteLine("Capacitances written to: " & CVRfile)
                End With

            End If

        End If

        ' The network from the input file is added only when a .cvr already exists on disk, that
        ' is, after at least one data set above wrote to it. A run with -N but no output file
        ' skips this step.
        Dim mytmm As New ThermalModel
        If Not TMMinfile = "" Then
            If FileBase.FileExists(TMMinfile) AndAlso Not String.IsNullOrEmpty(CoverFilename) AndAlso FileBase.FileExists(CoverFilename) Then
                mytmm.FileName = TMMinfile
                ' The format detected from the output file is reused as the model's file type; it
                ' is Nothing when no output file was processed.
                mytmm.FileType = CVRformat
                mytmm.ReadModel(True, True, True)
                IsRunning = True
                Console.WriteLine("Processing: " & TMMinfile & " for Network")
                ' The .cvr's current size is passed to the network write, so the value reflects
                ' everything the data sets above have written.
                mytmm.WriteToBinaryFile(CoverFilename, FileBase.GetFile(CoverFilename).Size, Nothing, Nothing, True)
                IsRunning = False

                Console.WriteLine("Network written to: " & CVRfile)
            End If
        End If

        ' Environmental heats come from their own file, which is identified by repeating the
        ' banner scan on it.
        Dim envout As New tarpDataSet
        If Not EnvHeatFile = "" Then
            If FileBase.FileExists(EnvHeatFile) Then

                With envout
                    .SourceFile = EnvHeatFile

                    sr = OpenStreamReader(.SourceFile, True, True, True)
                    i = 1
                    Do Until i > 500
                        thisline = sr.ReadLine
                        If IsNothing(thisline) Then Exit Do
                        'ESA Block
                        If thisline Like "*EUROPEAN  SPACE  AGENCY*" And Not CVRformat Like "ESA*" Then
                            CVRformat = "ESABLK"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA '85
                        If Trim(thisline) Like "*'85 (SINDA '85)*" And Not CVRformat Like "SINDA85*" Then
                            CVRformat = "SINDA85"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA/FLUINT
                        If Trim(thisline) Like "*S I N D A / F L U I N T*" And Not CVRformat Like "SINDA85*" Then
                            CVRformat = "SINDA85"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA 5 (Cullimore and Ring)
                        If (Trim(thisline) Like "*Cullimore and Ring Technologies, Inc.*") And Not CVRformat Like "SINDA85*" Then
                            CVRformat = "SINDA85"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'SINDA/G and 4.8p
                        If ((thisline Like "*J.D.GASKI SINDA/G*") Or (thisline Like "*GASKI SINDA/G*")) And Not CVRformat Like "SINDA/G*" Then
                            CVRformat = "SINDA/G"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'TMG-Temperatures
                        If Trim(thisline) Like "-99999*" And Not (CVRformat Like "TMG-T*" Or CVRformat Like "TMG-Q QNODEF*") Then
                            CVRformat = "TMG"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        'TMG- Conductances
                        If Trim(thisline) Like "Options for run:*" And Not (CVRformat Like "TMG-G*" Or CVRformat Like "TMG-Q REPF*") Then
                            CVRformat = "TMG"
                            .SourceParameter = "G"
                            Exit Do
                        End If
                        If Trim(thisline) Like "Thermal Analysis Kit*" And Not CVRformat Like "TAK-*" Then
                            CVRformat = "TAK"
                            .SourceParameter = "T"
                            Exit Do
                        End If
                        ' TSS Heat Rates
                        If Trim(thisline) = "C ***************** HEATRATE ARRAY DATA *****************" And Not CVRformat Like "TSS-*" Then
                            CVRformat = "TSS"
                            .SourceParameter = "Q"
                            Exit Do
                        End If
                        ' TSS Desktop
                        If Trim(thisline) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not CVRformat Like "DESKTOP-*" Then
                            CVRformat = "DESKTOP"
                            .SourceParameter = "Q"
                            Exit Do
                        End If
                        i = i + 1
                    Loop

                    If i = 501 Then
                        MsgBox("Format could not be identified")
                    End If
                    sr.Close()

                    .NoNodes = 0
                    .NoTimesteps = 0
                    ' Whatever the detection chose, this set is read as heats ("Q").
                    .SourceParameter = "Q"
                    .SourceFile = EnvHeatFile
                    .SourceFormat = CVRformat
                    Console.WriteLine("Processing: " & EnvHeatFile & " for EnvHeats")
                    IsRunning = True
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False

                    If Not .NoNodes = 0 Then
                        ' Unlike the other sets, this write passes False and no per-timestep
                        ' flags.
                        .WriteDataToBINFile(CoverFilename, FileWritten, False, Nothing)
                        FileWritten = True
                    End If
                    Console.WriteLine("EnvHeats written to: " & CVRfile)
                End With

            End If
        End If

        eqsink = False
        bl = False

        ' These are bare option letters with no file: -S asks for sinks, -B for backloads, and -BS
        ' or -SB for both. Each is matched either at the end of the line or when followed by a
        ' space.
        If CMDline Like "* [-]S" Or CMDline Like "* [-]S *" Then eqsink = True
        If CMDline Like "* [-]B" Or CMDline Like "* [-]B *" Then bl = True
        If CMDline Like "* [-]BS" Or CMDline Like "* [-]BS *" Then
            eqsink = True
            bl = True
        End If
        If CMDline Like "* [-]SB" Or CMDline Like "* [-]SB *" Then
            eqsink = True
            bl = True
        End If

        Dim backloadset As New tarpDataSet
        Dim eqsinkset As New tarpDataSet
        ' Backloads and sinks share one calculation over the temperature, coupling and heating
        ' files; which outputs are kept is decided after it.
        If bl Or eqsink Then
            Dim backload As New tarpBackload
            Dim BacklaodDS As New tarpDataSet

            With backload
                .TempFilename = tempset.SourceFile
                .TempFormat = tempset.SourceFormat
                .TempDataSet.SourceFile = tempset.SourceFile
                .TempDataSet.SourceFormat = tempset.SourceFormat
                .TempDataSet.SourceParameter = "T"
                IsRunning = True
                ' Only node numbers and timesteps are read here, which is enough to build the node
                ' list for the calculation.
                .TempDataSet.GetCSVData(tarpDataSet.ValidData.NodesAndTimestepsOnly, True, "")
                IsRunning = False
                ' BLNodes is used from index 1. With 2 nodes it is sized 0 to 2, and sorted nodes
                ' 0 and 1 go to indices 1 and 2; index 0 stays empty.
                ReDim .BLNodes(.TempDataSet.NoNodes)
                For i = 0 To .TempDataSet.NoNodes - 1
                    .BLNodes(i + 1) = .TempDataSet.NodeListSorted(i)
                Next
                .RadkFilename = RadkFile
                ' The coupling file's format is fixed rather than detected.
                .RadkFormat = "Desktop"

                .HeatRateFilename1 = EnvHeatFile
                ' AutoDetermineFormat returns "-" when it cannot tell the format. Any other result
                ' must contain "-", and only the part before the first one is kept, so "ABC-Q"
                ' becomes "ABC"; a result with no "-" is rejected too.
                .HeatRateFormat1 = AutoDetermineFormat(.HeatRateFilename1, "")
                If .HeatRateFormat1 = "-" Then
                    Console.WriteLine("ERROR: Heat rate file format could not be identified")
                    Exit Sub
                Else
                    If Not .HeatRateFormat1.IndexOf("-") = -1 Then
                        .HeatRateFormat1 = .HeatRateFormat1.Substring(0, .HeatRateFormat1.IndexOf("-"))
                    Else
                        Console.WriteLine("ERROR: Heat rate file format could not be identified")
                        Exit Sub
                    End If
                End If
                ' The calculation is pointed at Temp.bl in the scratch folder, the same file the
                ' backload set below reads.
                .OutputFilename = Path.Combine(COVeRScratchDirectory, "Temp.bl")
                .OutputFormat = tempset.SourceFormat

                .IgnoreSelfView = False

                Console.WriteLine("Calculating Backloads and Sinks")
                ' The flag is reset first, so only a failure raised during this Calculate call
                ' stops the run.
                ErrorEncountered = False
                .Calculate()
                If ErrorEncountered Then
                    Console.WriteLine("ERROR: Backloads and sinks could not be calculated")
                    Exit Sub
                End If

            End With

            If bl = True Then
                ' Backloads are produced from the finished calculation; the set then reads Temp.bl
                ' from the scratch folder as an ordinary data set.
                backload.OutputBackload()
                If IsNothing(backloadset) Then backloadset = New tarpDataSet
                With backloadset
                    .SourceFile = Path.Combine(COVeRScratchDirectory, "Temp.bl")
                    .SourceFormat = "TARP"
                    .SourceParameter = "BL"
                    .SheetName = "Backloads"
                    IsRunning = True
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False
                    ' FileWritten is carried over from the earlier writes, so the backloads join
                    ' the same .cvr.
                    If Not backloadset.NoNodes = 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, True, Nothing)
                        FileWritten = True
                    End If
                    Console.WriteLine("Backloads written to: " & CVRfile)
                End With

            End If

            If eqsink = True Then
                ' Sinks are read back from Temp.snk in the scratch folder, not from
                ' OutputFilename; both outputs come from the one calculation done above.
                backload.OutputEqSinks()
                If IsNothing(eqsinkset) Then eqsinkset = New tarpDataSet
                With eqsinkset
                    .SourceFile = Path.Combine(COVeRScratchDirectory, "Temp.snk")
                    .SourceFormat = "TARP"
                    .SourceParameter = "Sink"
                    .SheetName = "Sinks"
                    IsRunning = True
                    .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                    IsRunning = False
                    If Not eqsinkset.NoNodes = 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, True, Nothing)
                        FileWritten = True
                    End If
                    Console.WriteLine("EqSinks written to: " & CVRfile)
                End With

            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns True when the licence file parses, names an accepted licence kind, holds a readable
    ''' end date and passes the machine, expiry and install-location checks. Failures show a message
    ''' box and return False. It also sets TarpPro and TarpCover. PrintInfo shows a summary box, and
    ''' DisplayNearEndDateWarning controls the near-expiry warning.
    ''' </summary>
    Public Function ValidateLicenseFile(ByVal LicenseFile As String, _
     Optional ByVal PrintInfo As Boolean = False, _
     Optional ByVal DisplayNearEndDateWarning As Boolean = True) As Boolean

        'For reading TARP.LIC file
        Dim ComputerName As String, EndDate As String, LicenseVersion As String, ProductLevel As String
        Dim n As Long, linenum As Long, LineContents As String
        Dim ErrorCount As Byte
        Dim LinesPerLicense As Byte
        Dim ProductVersion As String
        Dim tempstring As String

        Dim tStart As Date
        Dim myFJS As New FSO2
        Dim ThisDrive As IO.DriveInfo

        ErrorCount = 0
        ' Any runtime error jumps to ErrorTrap, which waits about two seconds and then uses Resume
        ' to rerun the failing statement, up to ten times in all.
        On Error GoTo ErrorTrap

        ' A missing file is reported here, before the error handler can be reached.
        If Not myFJS.FileExists(LicenseFile) Then
            MsgBox("License file not found...Opening in Demo Mode.")
            ValidateLicenseFile = False
            Exit Function
        End If

        ' FreeFile gives an unused file number; binary mode lets ReadBinaryLine read byte by byte.
        n = FreeFile()
        FileOpen(n, LicenseFile, OpenMode.Binary)


        ' The first line decides the layout. If it decrypts to the version marker, five data lines
        ' follow it; otherwise the file has four data lines and this line is already the first of
        ' them.
        LineContents = ReadBinaryLine(n)
        tempstring = DecryptStr(LineContents, "LICENSE_KEY_1")
        If tempstring = "TARP v2.x" Then
            ProductVersion = tempstring
            LinesPerLicense = 5
            ' Reads past the marker, so that linenum 1 below handles the first data line in both
            ' layouts.
            LineContents = ReadBinaryLine(n)

        Else
            ProductVersion = "TARP v1.x"
            LinesPerLicense = 4
            ProductLevel = ""
        End If


        For linenum = 1 To LinesPerLicense
            If linenum <> 1 Then
                LineContents = ReadBinaryLine(n)
            End If
            If linenum < LinesPerLicense And EOF(n) = True Then
                MsgBox("Premature end of License file reached...Please contact Technical Supoprt at licensing@vendor.example")
                ValidateLicenseFile = False
                Exit Function

            End If
            Select Case linenum
                Case 1
                    If ProductVersion = "TARP v1.x" Then
                        ComputerName = DecryptStr(LineContents, "LICENSE_KEY_1")
                    End If

                    If ProductVersion = "TARP v2.x" And DecryptStr(LineContents, "LICENSE_KEY_1") = "GENERAL" Then
                        ComputerName = "GENERAL"
                    ElseIf ProductVersion = "TARP v2.x" And DecryptStr(LineContents, "LICENSE_KEY_1") = "GOVERNMENT" Then
                        ComputerName = "GOVERNMENT"
                    Else
                        If ProductVersion = "TARP v2.x" Then ComputerName = DecryptStr(LineContents, "LICENSE_KEY_2")
                    End If

                Case 2
                    If ProductVersion = "TARP v1.x" Then
                        EndDate = DecryptStr(LineContents, "LICENSE_KEY_1")
                    End If
                    If ProductVersion = "TARP v2.x" Then
                        EndDate = DecryptStr(LineContents, "LICENSE_KEY_2")
                    End If
                Case 3
                    If ProductVersion = "TARP v1.x" Then
                        LicenseVersion = DecryptStr(LineContents, UCase(ComputerName))
                    End If
                    If ProductVersion = "TARP v2.x" Then
                        LicenseVersion = DecryptStr(LineContents, UCase(ComputerName) & EndDate)
                    End If
                Case 4
                    If ProductVersion = "TARP v1.x" Then
                        LineContents = DecryptStr(LineContents, "LICENSE_KEY_1")
                    End If
                    If ProductVersion = "TARP v2.x" Then
                        ProductLevel = DecryptStr(LineContents, "LICENSE_KEY_2")
                    End If


                Case 5
                    If ProductVersion = "TARP v2.x" Then
                        LineContents = DecryptStr(LineContents, "LICENSE_KEY_2")
                    End If


            End Select

        Next linenum
        FileClose(n)

        ' A value stays Nothing when its line was never assigned in this layout.
        If IsNothing(ComputerName) Then
            MsgBox("Computer name could not be read from license file")
            ValidateLicenseFile = False
            Exit Function
        End If
        If IsNothing(EndDate) Then
            MsgBox("End Date could not be read from license file")
            ValidateLicenseFile = False
            Exit Function
        End If
        If IsNothing(LicenseVersion) Then
            MsgBox("License Version could not be read from license file")
            ValidateLicenseFile = False
            Exit Function
        End If
        ' Only the two listed licence kinds are accepted.
        If Not (LicenseVersion = "Stand-Alone Version" Or LicenseVersion = "Network Version") Then
            MsgBox("License Version could not be read from license file")
            ValidateLicenseFile = False
            Exit Function
        End If

        ' Set True provisionally. The checks below can turn it False without leaving, so their
        ' later messages still appear.
        ValidateLicenseFile = True

        ' A date that ends in "-DATE" keeps only the text before that suffix, so "X-DATE" becomes
        ' "X".
        If EndDate.ToString Like "*[-]DATE" Then
            EndDate = Mid(EndDate, 1, InStr(1, EndDate, "-DATE", CompareMethod.Text) - 1)
        End If
        ' IsDate and CDate both read the date using the current culture's formats.
        If IsDate(EndDate) = False Then
            MsgBox("End Date could not be read from license file")
            ValidateLicenseFile = False
            Exit Function
        End If
        ' Stand-alone licences are bound to one machine: the stored name must equal the
        ' COMPUTERNAME environment variable, ignoring case.
        If LicenseVersion = "Stand-Alone Version" And Not (UCase(ComputerName) = UCase(Environ("COMPUTERNAME"))) Then
            MsgBox("Computer name does not match current machine." & vbNewLine & _
             "Please contact Technical Support at licensing@vendor.example" & vbNewLine & _
             "Opening TARP in Demo Mode")
            ValidateLicenseFile = False
        End If

        ' Past the end date the licence fails; otherwise, within 28 days of it, only a warning is
        ' shown. DateDiff with "d" counts calendar-day boundaries, so an end date 28 days ahead
        ' still warns.
        If DateTime.Now > CDate(EndDate) Then
            MsgBox("License has expired.  Please contact CalteBex at licensing@vendor.example" & vbNewLine & "Opening TARP in Demo Mode")
            ValidateLicenseFile = False
        ElseIf DateDiff("d", DateTime.Now, CDate(EndDate)) <= 28 And DisplayNearEndDateWarning = True Then
            MsgBox("Within last 4 weeks of valid license." & vbNewLine & _
             "Please contact Technical Support at licensing@vendor.example")
        End If

        ' For a still-valid stand-alone licence, the install location decides. The flag is
        ' cleared, then set again when the application's base folder starts with a fixed drive's
        ' letter. Drives are checked in enumeration order and any network drive clears the flag,
        ' so a network drive listed after the matching fixed drive leaves it False unless the test
        ' below restores it.
        If LicenseVersion = "Stand-Alone Version" And ValidateLicenseFile Then
            ValidateLicenseFile = False
            For Each ThisDrive In myFJS.Drives
                If ThisDrive.DriveType = IO.DriveType.Network Then
                    MsgBox("Mapped Drives not supported")
                    ValidateLicenseFile = False
                ElseIf ThisDrive.DriveType = IO.DriveType.Fixed Then
                    If AppDomain.CurrentDomain.BaseDirectory Like ThisDrive.Name.Substring(0, 1) & ":*" Then
                        ValidateLicenseFile = True
                    End If
                ElseIf ThisDrive.DriveType = IO.DriveType.CDRom Or
                        ThisDrive.DriveType = IO.DriveType.Removable Then
                End If
            Next
            ' Also accepts a base folder given as a UNC path on this machine, such as one starting
            ' "\\" followed by the machine name, compared in upper case.
            If UCase(AppDomain.CurrentDomain.BaseDirectory) Like "\\" & UCase(Environ("COMPUTERNAME")) & "*" Then ValidateLicenseFile = True


            If Not ValidateLicenseFile Then
                MsgBox("The application path is not resident on this computer." & _
                        vbNewLine & "TARP must be installed on a local machine.")
                Exit Function
            End If
        End If

        ' An unknown product level leaves both flags False.
        TarpPro = False : TarpCover = False
        If ProductLevel = "TARP Pro Version" Then TarpPro = True
        If ProductLevel = "CoVER+TARP Pro Version" Then
            TarpPro = True
            TarpCover = True
        End If

        ' Summary for the caller who asked for it; the version text is chosen from the flags just
        ' set.
        If PrintInfo = True Then
            MsgBox("App Path: " & AppDomain.CurrentDomain.BaseDirectory & vbNewLine & _
             "Computer: " & ComputerName & vbNewLine & _
             "License : " & LicenseVersion & vbNewLine & _
             "Version : " & IIf(TarpCover, "CoVER+Tarp Pro", IIf(TarpPro, "TARP Pro", "TARP")) & vbNewLine & _
             "End Date: " & EndDate)


        End If

        Exit Function


ErrorTrap:
        ' The empty loop spins for about two seconds before Resume retries the failed statement.
        ' ErrorCount is never reset, so ten errors across the whole call use up the retries.
        If ErrorCount < 10 Then
            tStart = Now
            'pause for a number of seconds
            Do Until DateDiff(DateInterval.Second, tStart, Now) >= 2
            Loop

            ErrorCount = ErrorCount + 1
            Resume
        End If

        ' Once the retries are used up, the file is closed and the function returns the value it
        ' last assigned, or False if none.
        MsgBox("Error in validate_license_file." & vbNewLine & "Please contact CalteBex at licensing@vendor.example")

        FileClose(n)
        Exit Function

        Stop
        Resume

    End Function

    ''' <summary>
    ''' Reads one line byte by byte from the file's current position. Chr turns each byte into a
    ''' character, mapping bytes 128 to 255 through the system ANSI code page. A closing CR LF is
    ''' dropped, and at end of file the text read so far is returned, so an empty line gives "".
    ''' </summary>
    Public Function ReadBinaryLine(ByVal FileSpec As Integer) As String
        Dim OneByte As Byte

        ReadBinaryLine = ""
        ' Do Until False never ends on its own; only the two Exit Do statements leave it.
        Do Until False
            FileGet(FileSpec, OneByte)
            ReadBinaryLine = ReadBinaryLine & Chr(OneByte)
            If ReadBinaryLine Like "*" & Chr(&HD) & Chr(&HA) Then
                ReadBinaryLine = Mid(ReadBinaryLine, 1, Len(ReadBinaryLine) - 2)
                Exit Do
            End If
            ' EOF is tested after the byte has been appended, so a last line without CR LF keeps
            ' its final byte.
            If EOF(FileSpec) = True Then Exit Do
        Loop
    End Function

End Module
