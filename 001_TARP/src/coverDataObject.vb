' Builds a binary cover (.cvr) file from a thermal solver's output and related files, appending
' one section per data set and then a closing trailer record. CreateFile first prepares the
' sub-network settings and groups, chooses the cover path, and tags the output's format by
' scanning its opening lines; that tag then drives every later reader. Temperatures, heat loads,
' capacitances and conductances are each read into a data set, trimmed by timestep flags and node
' subsets, written, and usually released. Later steps depend on earlier ones: heat flows reuse
' Temps, the sub-network lists and the submodel list, and backloads read Temps' source. The
' trailer lists each source file's path, size and write time.
Imports System.IO

Namespace TARP
Partial Public Class coverDataObject

    ''' <summary>
    ''' Runs every stage in one fixed order, each gated by its own Process flag. Progress is
    ''' reported only through StatusListBox, never through the StatusBox parameter. Sections are
    ''' appended to CoverFilename as they finish, so a run that stops part way leaves the earlier
    ''' sections on disk.
    ''' </summary>
    Public Sub CreateFile(Optional ByVal StatusBox As TextBox = Nothing)

        ' Any runtime error anywhere below jumps to the handler at the end, which closes the
        ' trailer stream if one exists and shows the error text. No step is retried, and flags
        ' such as IsRunning keep whatever value they held when the error was raised.
        On Error GoTo L0

        ' TMMNodes and NodeSets start as Nothing and get values only from FindSubNetwork. This is
        ' why the node-subset steps test IsNothing before they read an upper bound.
        Dim TMMNodes() As String
        Dim NodeSets() As String
        ' Filters is rebuilt for each data set as a 1-based array of flags. Slot 0 is never set
        ' True, and slot k decides whether timestep k is written to the cover file.
        Dim Filters() As Boolean
        Dim i As Integer
        Dim SrcFormat As String
        Dim SubmodelList As String
        Dim calcRadkBool As Boolean
        Dim sr As Common.StreamReaderPlus

        Dim line As String
        Dim jj As Integer
        Dim FSO As New Common.FSO2
        Dim TimeNow As Date
        Dim th As ThermalModel

        Dim OptimizeForMemory As Boolean
        ' This becomes True only when filtering is on, at least one node is named, and
        ' FilterOnlyForTMM is set. It decides whether the sub-network is found before the
        ' temperatures are read. It also decides whether the heat-flow step may reuse the model
        ' that was read for that purpose.
        Dim FilterOnlySelectedNodes As Boolean

        OptimizeForMemory = False
        FilterOnlySelectedNodes = False
        ' Records whether any radk file name was given at all. Together with ProcessRadks, it
        ' selects the radk-tagging branch of the heat-flow step rather than a plain sort.
        calcRadkBool = (RadkFile <> "")

        th = Nothing

        TimeNow = Now()

        ' The sub-network is found before the data are read when the filter names nodes. Like the
        ' lists below, FilterByNodes holds its entries below its upper bound.
        If TurnOnFilter = True Then
            ' An upper bound of 0 means no node was named. For example, two named nodes give an
            ' upper bound of 2, with the names held at 0 and 1.
            If FilterByNodes.GetUpperBound(0) <> 0 Then
                If FilterOnlyForTMM = True Then
                    FilterOnlySelectedNodes = True
                End If
            End If
        End If

        If TurnOnFilter = True Then

            ' BHF must be filled before any FindSubNetwork call, because both calls below pass its
            ' NodeSubNetwork, SubNetworkLevels and BoundaryNodes straight through.
            BHF.SubNetworkLevels = SubNetworkLevels
            ' Entries are shifted up by one. For example, Boundaries with upper bound 3 holds its
            ' names at 0, 1 and 2; BHF.BoundaryNodes is ReDim'd to upper bound 3 and receives them
            ' at 1, 2 and 3, so slot 0 stays empty. NodeSubNetwork below is filled the same way.
            ReDim BHF.BoundaryNodes(Boundaries.GetUpperBound(0))

            For i = 0 To Boundaries.GetUpperBound(0) - 1
                BHF.BoundaryNodes(i + 1) = Boundaries(i)
            Next
            ReDim BHF.NodeSubNetwork(FilterByNodes.GetUpperBound(0))

            For i = 0 To FilterByNodes.GetUpperBound(0) - 1
                BHF.NodeSubNetwork(i + 1) = FilterByNodes(i)
            Next
        End If

        '   Load all Groups data
        If GroupFile <> "" Then
            ' A missing group file leaves both Groups and GroupFilename untouched. The groups
            ' are read with the session tree detached, since Groups is dropped at the end.
            If FSO.FileExists(GroupFile) = True Then
                Dim hold As TreeView = tarpSession.TreeView
                tarpSession.TreeView = Nothing
                Groups.LoadGroupsFromFile(GroupFile)
                tarpSession.TreeView = hold
                GroupFilename = GroupFile
            End If
        End If
        '   Load all Groups data

        '   Process ALL Temperatures
        If OutputFile <> "" Then
            ' The cover name, the format tag and all four output data sets depend on the output
            ' file existing. When it does not exist, CoverFilename keeps whatever value it already
            ' held for the later steps that write to it, and SrcFormat stays unassigned.
            If FSO.FileExists(OutputFile) = True Then

                '   Determine filename to use
                If CoverFilename.Trim = "" Then
                    ' The default name puts the output's base name with a .cvr extension in the
                    ' output's own folder. For example, runs\case1.out becomes runs\case1.cvr.
                    CoverFilename = FSO.GetParentFolderName(OutputFile) & "\" & FSO.GetBaseName(OutputFile) & ".cvr"
                    If FSO.FileExists(CoverFilename) = True Then
                        ' Deleting the old file lets the first section start a new file. Declining
                        ' clears CoverFilename and leaves before anything is written. Groups may
                        ' already have been loaded by then.
                        If MsgBox("File exists.  Do you wish to delete?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            Kill(CoverFilename)
                        Else
                            CoverFilename = ""
                            Exit Sub
                        End If
                    End If
                Else
                    ' A name given by the caller is kept only if its folder exists. Otherwise the
                    ' default name built from the output file is used.
                    If FSO.FolderExists(FSO.GetParentFolderName(CoverFilename)) = True Then
                        CoverFilename = CoverFilename
                    Else
                        CoverFilename = FSO.GetParentFolderName(OutputFile) & "\" & FSO.GetBaseName(OutputFile) & ".cvr"
                    End If
                    ' Whichever name was chosen gets the same overwrite prompt, and the same early
                    ' exit when the user declines.
                    If FSO.FileExists(CoverFilename) = True Then
                        If MsgBox("File exists.  Do you wish to delete?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            Kill(CoverFilename)
                        Else
                            CoverFilename = ""
                            Exit Sub
                        End If
                    End If
                End If

                ' The threshold is 750,000,000 bytes. When CompileAs64Bit is True, no prompt is
                ' shown and the performance setting is kept.
                If FSO.GetFile(OutputFile).Size > 750000000 Then
                    If CompileAs64Bit = True Then
                        OptimizeForMemory = False
                    Else
                        If MsgBox("Large file size detected (>750 MB).  This may cause issues with an" & vbCrLf & _
                                  "OutOfMemoryException.  Do you wish to Optimize for Memory instead" & vbCrLf & _
                                  "of Performance when processing Conductors?  It is recommended to first" & vbCrLf & _
                                  "try with Performance Optimized and if it fails, retry with Memory Optimized." & vbCrLf & vbCrLf & _
                                  "Yes to Optimize for Memory, No to Optimize for Performance.", _
                                  MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            OptimizeForMemory = True
                        Else
                            OptimizeForMemory = False
                        End If
                    End If
                End If

                If ProcessTemps = True Then
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Processing Output Temperatures...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    ' A fresh data set replaces Temps, so node lists, timesteps and filters from a
                    ' previous call cannot leak into this one.
                    Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
                    With Temps
                        '   Determine what format the [SOUCE] file is in
                        SrcFormat = ""
                        .SourceFile = OutputFile
                        ' Two cases are tagged without opening the file: a file named exactly
                        ' SIZES (a case-sensitive comparison), or an extension equal to SAV in any
                        ' letter case once any dot is removed.
                        If FSO.GetFileName(.SourceFile) = "SIZES" Then
                            SrcFormat = "C&R_CSR"
                        ElseIf FSO.GetExtensionName(.SourceFile).Replace(".", "").ToUpper = "SAV" Then
                            SrcFormat = "C&R_SAV"
                        Else
                            ' Otherwise the first 500 lines are scanned, and the first line
                            ' matching a known banner sets the tag and a source parameter.
                            ' SrcFormat is still empty at this point, so every "Not SrcFormat
                            ' Like" guard passes. The order of the ElseIf tests then decides which
                            ' tag wins when one line matches several patterns.
                            sr = Common.OpenStreamReader(.SourceFile)
                            For jj = 1 To 500
                                line = sr.ReadLine
                                If IsNothing(line) = True Then Exit For
                                ' Like patterns use * for any run of characters. A banner
                                ' therefore matches anywhere on its line, except in the tests
                                ' below that anchor the pattern at the start of the trimmed line.
                                If line Like "*EUROPEAN  SPACE  AGENCY*" And Not SrcFormat Like "ESA*" Then
                                    SrcFormat = "ESABLK"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf Trim(line) Like "*'85 (SINDA '85)*" And Not SrcFormat Like "C&R_OUT*" Then
                                    SrcFormat = "C&R_OUT"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf Trim(line) Like "*S I N D A / F L U I N T*" And Not SrcFormat Like "C&R_OUT*" Then
                                    SrcFormat = "C&R_OUT"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf Trim(line) Like "*Cullimore and Ring Technologies, Inc.*" And Not SrcFormat Like "C&R_OUT*" Then
                                    SrcFormat = "C&R_OUT"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf (line Like "*J.D.GASKI SINDA/G*" Or line Like "*GASKI SINDA/G*") And Not SrcFormat Like "SINDA/G*" Then
                                    SrcFormat = "SINDA/G"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf Trim(line) Like "-99999*" And Not SrcFormat Like "TMG*" Then
                                    SrcFormat = "TMG"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf Trim(line) Like "Options for run:*" And Not (SrcFormat Like "TMG-G*" Or SrcFormat Like "TMG-Q REPF*") Then
                                    SrcFormat = "TMG"
                                    .SourceParameter = "G"
                                    Exit For
                                ElseIf Trim(line) Like "Thermal Analysis Kit*" And Not SrcFormat Like "TAK-*" Then
                                    SrcFormat = "TAK"
                                    .SourceParameter = "T"
                                    Exit For
                                ElseIf Trim(line) = "C ***************** HEATRATE ARRAY DATA *****************" And Not SrcFormat Like "TSS-*" Then
                                    SrcFormat = "TSS"
                                    .SourceParameter = "Q"
                                    Exit For
                                ElseIf Trim(line) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not SrcFormat Like "DESKTOP-*" Then
                                    SrcFormat = "DESKTOP"
                                    .SourceParameter = "Q"
                                    Exit For
                                End If
                            Next
                            ' The message appears only when all 500 iterations run without a
                            ' match, because a For loop that completes leaves jj at 501. A shorter
                            ' file hits Exit For on end of file with jj at 500 or less, so no
                            ' message is shown, and SrcFormat remains empty either way.
                            If jj = 501 Then MsgBox("Format could not be identified")
                            sr.Close()
                            ' FileWritten is passed to every WriteDataToBINFile call and set True
                            ' after each write. The first section written in this run therefore
                            ' sees False, and every later section sees True. Only this branch
                            ' resets it.
                            FileWritten = False
                        End If
                        '   Determine what format the [SOUCE] file is in

                        '   First, determine whether to use the full, filtered network or only one particular submodel's nodes...
                        If InputFile <> "" AndAlso FSO.FileExists(InputFile) = True And FilterOnlySelectedNodes = True Then
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Input File...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                            th = New ThermalModel
                            th.FileName = InputFile
                            ' The model reader receives the OUT tag in place of the SAV tag, and
                            ' every other tag passes unchanged. The heat-flow step and the
                            ' standalone radk step use the same mapping.
                            If SrcFormat = "C&R_SAV" Then
                                th.FileType = "C&R_OUT"
                            Else
                                th.FileType = SrcFormat
                            End If
                            If RadkFile <> "" Then th.RadkFileName = RadkFile
                            th.ReadModel(True, True, True, FormOutput, Status, Progress)
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Input File...")
                            End If
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Determining SubNetwork...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                            ' IsRunning is set True before each long read, search or write and set
                            ' back to False afterwards. It therefore marks whether one of these
                            ' operations is in progress.
                            IsRunning = True
                            th.FindSubNetwork(BHF.NodeSubNetwork, BHF.SubNetworkLevels, _
                                              BHF.BoundaryNodes, TMMNodes, NodeSets, Groups)
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Determined SubNetwork...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                        '   First, determine whether to use the full, filtered network or only one particular submodel's nodes...

                        If OptimizePerformanceforNetwork = False Then
                            ' The model read for the sub-network is dropped here unless
                            ' OptimizePerformanceforNetwork is True. Keeping it lets the heat-flow
                            ' step skip a second read, but only when FilterOnlySelectedNodes is
                            ' also True.
                            th = Nothing
                            GC.Collect()
                        End If

                        '   Initialize model object
                        .NoNodes = 0
                        .NoTimesteps = 0
                        ' Whatever source parameter the format scan set is overwritten here. This
                        ' reader always asks for temperatures, whichever banner was found.
                        .SourceParameter = "T"

                        .SourceFile = OutputFile
                        .SourceFormat = SrcFormat
                        .SheetName = "Temperatures"
                        '   Initialize model object

                        '   Get Temps data from the [SOURCE] file
                        IsRunning = True
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Temps from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        ' Reads the full temperature data from the output file. NoNodes and
                        ' NoTimesteps afterwards decide whether this set is written at all.
                        .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, , , StatusListBox)
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Temps from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = False
                        '   Get Temps data from the [SOURCE] file

                        If TurnOnFilter = True Then

                            '   Determine which specified Timesteps we want...
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtering Temps for SubNetwork...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                            ' The requested timestep flags are copied up by one. For example,
                            ' FilterByTimesteps with upper bound 3 holds flags at 0, 1 and 2;
                            ' these land in Filters at 1, 2 and 3, and slot 0 stays False.
                            ReDim Filters(FilterByTimesteps.GetUpperBound(0))
                            For i = 0 To FilterByTimesteps.GetUpperBound(0) - 1
                                Filters(i + 1) = FilterByTimesteps(i)
                            Next
                            '   Shrink [HEATRATE] data to only selected nodes...
                            If IsNothing(TMMNodes) = False Then
                                ' An upper bound of 0 marks an empty list, so the subset is
                                ' applied only when FindSubNetwork returned at least one node and
                                ' FilterOnlyForTMM is set.
                                If TMMNodes.GetUpperBound(0) <> 0 Then
                                    If FilterOnlyForTMM = True Then
                                        .MakeNodeSubset(TMMNodes)
                                    End If
                                End If
                            End If
                            '   Shrink [HEATRATE] data to only selected nodes...
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtered Temps for SubNetwork...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        Else
                            ' Without filtering, every timestep is kept. For example, with
                            ' NoTimesteps of 4, Filters gets slots 0 to 4, and slots 1 to 4 are
                            ' True.
                            ReDim Filters(.NoTimesteps)
                            For i = 1 To .NoTimesteps
                                Filters(i) = True
                            Next
                        End If

                        '   Output set of data to the .cvr cover file
                        IsRunning = True
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Temps to cvr File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        ' A set with no nodes or no timesteps is skipped. FileWritten then keeps
                        ' its value, so the next set that is written still sees whether anything
                        ' came before it.
                        If .NoNodes <> 0 And .NoTimesteps > 0 Then
                            .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, , Filters)
                            FileWritten = True
                        End If
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Wrote Temps to cvr File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = False
                        '   Output set of data to the .cvr cover file

                    End With
                    ' Temps is kept when all five performance flags are True, or when a later step
                    ' still reads Temps for the submodel list, node counts, steady-state
                    ' temperatures or backload source.
                    If (OptimizePerformanceforTemp = False OrElse OptimizePerformanceforHeat = False OrElse OptimizePerformanceforCond = False OrElse OptimizePerformanceforCap = False OrElse OptimizePerformanceforNetwork = False) _
                        AndAlso ProcessConds = False AndAlso ProcessHeatFlows = False AndAlso ProcessBackloads = False AndAlso ProcessSinks = False Then
                        Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
                        GC.Collect()
                    End If

                End If

                If ProcessHeats = True Then
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Processing Output Heats...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    Heats = New tarpSession.tarpDataSetCollection.tarpDataSet
                    With Heats
                        '   Initialize model object
                        .NoNodes = 0
                        .NoTimesteps = 0
                        ' Heat loads are read with source parameter Q from the same output file
                        ' and format tag as the temperatures.
                        .SourceParameter = "Q"

                        .SourceFile = OutputFile
                        .SourceFormat = SrcFormat
                        .SheetName = "Heat Loads"
                        '   Initialize model object

                        '   Get Heats data from the [SOURCE] file
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Heats from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = True
                        .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, , , StatusListBox)
                        IsRunning = False
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Heats from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        '   Get Heats data from the [SOURCE] file

                        If TurnOnFilter = True Then

                            '   Determine which specified Timesteps we want...
                            ReDim Filters(FilterByTimesteps.GetUpperBound(0))
                            For i = 0 To FilterByTimesteps.GetUpperBound(0) - 1
                                Filters(i + 1) = FilterByTimesteps(i)
                            Next

                            '   Shrink [HEATRATE] data to only selected nodes...
                            If IsNothing(TMMNodes) = False Then
                                If TMMNodes.GetUpperBound(0) <> 0 Then
                                    If FilterOnlyForTMM = True Then
                                        If IsNothing(StatusListBox) = False Then
                                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtering Heats for SubNetwork...")
                                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                            StatusListBox.Refresh()
                                        End If
                                        .MakeNodeSubset(TMMNodes)
                                        If IsNothing(StatusListBox) = False Then
                                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtered Temps for SubNetwork...")
                                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                            StatusListBox.Refresh()
                                        End If
                                    End If
                                End If
                            End If
                            '   Shrink [HEATRATE] data to only selected nodes...
                        Else
                            ReDim Filters(.NoTimesteps)
                            For i = 1 To .NoTimesteps
                                Filters(i) = True
                            Next
                        End If

                        ' ReDim without Preserve replaces NodeListSorted with an array of empty
                        ' entries sized to NodeList's upper bound. Any sorted list the read
                        ' produced is discarded before the write.
                        ReDim .NodeListSorted(.NodeList.GetUpperBound(0))

                        '   Output set of data to the .cvr cover file
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Heats to cvr File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = True
                        If .NoNodes <> 0 And .NoTimesteps > 0 Then
                            .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, , Filters)
                            FileWritten = True
                        End If
                        IsRunning = False
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Write Heats to cvr File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        '   Output set of data to the .cvr cover file

                    End With
                    ' Heats is replaced by an empty set, and a collection is forced, once its
                    ' section is written. Heat loads are not read again later in this method.
                    Heats = New tarpSession.tarpDataSetCollection.tarpDataSet
                    GC.Collect()

                End If

                If ProcessCaps = True Then
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Processing Output Caps...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    ' Caps is filled in place rather than replaced first. It is replaced by a
                    ' fresh set only after its section is written, so the next run starts from
                    ' that empty set.
                    With Caps
                        '   Initialize model object
                        .NoNodes = 0
                        .NoTimesteps = 0
                        .SourceParameter = "C"

                        .SourceFile = OutputFile
                        .SourceFormat = SrcFormat
                        .SheetName = "Capacitances"
                        '   Initialize model object

                        '   Get Caps data from the [SOURCE] file
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Caps from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = True
                        .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, , , StatusListBox)
                        IsRunning = False
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Caps from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        '   Get Caps data from the [SOURCE] file

                        If TurnOnFilter = True Then

                            ' A capacitance set with a single timestep keeps that timestep. The
                            ' flags copied from FilterByTimesteps, sized for the output's
                            ' timesteps, are applied only when there is more than one.
                            If Caps.NoTimesteps = 1 Then
                                ReDim Filters(.NoTimesteps)
                                For i = 1 To .NoTimesteps
                                    Filters(i) = True
                                Next
                            Else
                                '   Determine which specified Timesteps we want...
                                ReDim Filters(FilterByTimesteps.GetUpperBound(0))
                                For i = 0 To FilterByTimesteps.GetUpperBound(0) - 1
                                    Filters(i + 1) = FilterByTimesteps(i)
                                Next
                            End If

                            '   Shrink [HEATRATE] data to only selected nodes...
                            If IsNothing(TMMNodes) = False Then
                                ' Capacitances use the same node subset as the temperatures and
                                ' heat loads, taken from TMMNodes.
                                If TMMNodes.GetUpperBound(0) <> 0 Then
                                    If FilterOnlyForTMM = True Then
                                        If IsNothing(StatusListBox) = False Then
                                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtering Caps for SubNetwork...")
                                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                            StatusListBox.Refresh()
                                        End If
                                        .MakeNodeSubset(TMMNodes)
                                        If IsNothing(StatusListBox) = False Then
                                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtered Caps for SubNetwork...")
                                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                            StatusListBox.Refresh()
                                        End If
                                    End If
                                End If
                            End If
                            '   Shrink [HEATRATE] data to only selected nodes...
                        Else
                            ReDim Filters(.NoTimesteps)
                            For i = 1 To .NoTimesteps
                                Filters(i) = True
                            Next
                        End If
                        '   Output set of data to the .cvr cover file
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Caps to cvr File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = True
                        If .NoNodes <> 0 And .NoTimesteps > 0 Then
                            .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, , Filters)
                            FileWritten = True
                        End If
                        IsRunning = False
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Wrote Caps to cvr File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        '   Output set of data to the .cvr cover file
                    End With
                    Caps = New tarpSession.tarpDataSetCollection.tarpDataSet
                    GC.Collect()
                End If

                If ProcessConds = True Then
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Processing Output Conds...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    Conds = New tarpSession.tarpDataSetCollection.tarpDataSet
                    With Conds
                        '   Initialize model object
                        .NoNodes = 0
                        .NoTimesteps = 0
                        .SourceParameter = "G"

                        .SourceFile = OutputFile
                        .SourceFormat = SrcFormat
                        .SheetName = "Conductances"
                        '   Initialize model object

                        '   Get Conds data from the [SOURCE] file
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Conds from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        IsRunning = True
                        .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, , , StatusListBox)
                        IsRunning = False
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Conds from Output File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        '   Get Conds data from the [SOURCE] file

                        If TurnOnFilter = True Then

                            ' As with capacitances, a single-timestep conductance set is always
                            ' kept whole.
                            If Conds.NoTimesteps = 1 Then
                                ReDim Filters(.NoTimesteps)
                                For i = 1 To .NoTimesteps
                                    Filters(i) = True
                                Next
                            Else
                                '   Determine which specified Timesteps we want...
                                ReDim Filters(FilterByTimesteps.GetUpperBound(0))
                                For i = 0 To FilterByTimesteps.GetUpperBound(0) - 1
                                    Filters(i + 1) = FilterByTimesteps(i)
                                Next
                            End If

                            '   Shrink [HEATRATE] data to only selected nodes...
                            If IsNothing(NodeSets) = False Then
                                If NodeSets.GetUpperBound(0) <> 0 Then
                                    If FilterOnlyForTMM = True Then
                                        If IsNothing(StatusListBox) = False Then
                                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtering Conds for SubNetwork...")
                                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                            StatusListBox.Refresh()
                                        End If
                                        .MakeNodeSubset(NodeSets)
                                        If IsNothing(StatusListBox) = False Then
                                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Filtered Conds for SubNetwork...")
                                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                            StatusListBox.Refresh()
                                        End If
                                    End If
                                End If
                            End If
                            '   Shrink [HEATRATE] data to only selected nodes...
                        Else
                            ReDim Filters(.NoTimesteps)
                            For i = 1 To .NoTimesteps
                                Filters(i) = True
                            Next
                        End If
                        '   Output set of data to the .cvr cover file
                        If .NoNodes <> 0 And .NoTimesteps > 0 Then
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Conds to cvr File...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                            IsRunning = True
                            ' When Filters has more slots than the conductance timesteps, the set
                            ' is written with no filter. For example, Filters with upper bound 10
                            ' against TimeSteps with upper bound 1 writes unfiltered; equal or
                            ' fewer slots pass the flags through.
                            If Filters.GetUpperBound(0) > .TimeSteps.GetUpperBound(0) Then
                                .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, _
                                                    , , StatusListBox)
                            Else
                                .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, _
                                                    , Filters, StatusListBox)
                            End If
                            FileWritten = True
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Wrote Conds to cvr File...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        Else
                            ' An empty conductance set only raises this warning. The heat-flow
                            ' step below still runs if it was requested.
                            MsgBox("Warning: No Conductors found in output.  If heatflows were requested, errors will likely occur")
                        End If
                        IsRunning = False
                        '   Output set of data to the .cvr cover file

                    End With
                    ' Builds a comma-wrapped list of submodel names, so that IndexOf on ",name,"
                    ' matches whole names only. For example, Temps {A, B} and Conds {B, C} give
                    ' ",A,B,C,". Temps is still filled here because ProcessConds keeps it.
                    SubmodelList = ","
                    For i = 0 To Temps.SubmodelList.GetUpperBound(0)
                        SubmodelList = SubmodelList & Temps.SubmodelList(i) & ","
                    Next
                    For i = 0 To Conds.SubmodelList.GetUpperBound(0)
                        If SubmodelList.IndexOf("," & Conds.SubmodelList(i) & ",") = -1 Then
                            SubmodelList = SubmodelList & Conds.SubmodelList(i) & ","
                        End If
                    Next
                    ' Conds is released only after its submodel names have been merged into the
                    ' list above.
                    Conds = New tarpSession.tarpDataSetCollection.tarpDataSet
                    GC.Collect()
                End If
            End If
        End If
        '   Process ALL Temperatures

        '   Process CoverData
        If ProcessHeatFlows = True Then
            ' The heat-flow step needs an existing input file. Without one, nothing is read or
            ' written here, and only the model object is reset at the end.
            If InputFile <> "" AndAlso FSO.FileExists(InputFile) = True Then
                If IsNothing(StatusListBox) = False Then
                    StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Processing Input File...")
                    StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                    StatusListBox.Refresh()
                End If
                ' The model from the early sub-network step is reused only when
                ' OptimizePerformanceforNetwork and FilterOnlySelectedNodes are both True. In
                ' every other case the input is read again here with the heat-flow settings.
                If OptimizePerformanceforNetwork = False Or FilterOnlySelectedNodes = False Then
                    If RadkTextFilter = "" Then
                        ' With no text filter, the model is pre-sized from the current node counts
                        ' plus 10%. For example, Temps.NoNodes of 1000 gives 1100.
                        th = New ThermalModel(Temps.NoNodes * 1.1, Conds.NoNodes * 1.1)
                    Else
                        th = New ThermalModel
                    End If
                    ' The radk text and minimum-value filters, Sigma and the temperature offset
                    ' must be set before ReadModel, since the read below is the only one this
                    ' model gets.
                    th.ConductorTextFilter = RadkTextFilter
                    th.MinRadkFilter = MinRadkValue
                    th.MinRadkHFFilter = MinRadkHFValue
                    th.FileName = InputFile
                    If SrcFormat = "C&R_SAV" Then
                        th.FileType = "C&R_OUT"
                    Else
                        th.FileType = SrcFormat
                    End If
                    th.Sigma = txtSigma
                    th.TOffset = txtToffset
                    If RadkFile <> "" Then th.RadkFileName = RadkFile

                    ' A minimum heat-flow radk filter needs a steady-state temperature for each
                    ' node. When Temps has a steady-state column, parallel arrays are built of the
                    ' sorted node names and their temperatures at that column.
                    If th.MinRadkHFFilter > 0 And Temps.SSIndex <> -1 Then
                        Dim NodeList(Temps.NoNodes - 1) As String
                        Dim TempList(Temps.NoNodes - 1) As Double
                        For i = 0 To NodeList.GetUpperBound(0)
                            NodeList(i) = Temps.NodeListSorted(i)
                            TempList(i) = Temps.GetDataPoint(Temps.GetNodeIndex(NodeList(i)), Temps.SSIndex)
                        Next
                        th.SortedNodeList = NodeList
                        th.SortedTempList = TempList
                    End If

                    ' SubmodelList is assigned only when conductances were processed, so it can be
                    ' Nothing here. Substring(1) drops the leading comma; for example ",A,B,C,"
                    ' becomes "A,B,C,".
                    If Not IsNothing(SubmodelList) AndAlso SubmodelList.Length > 0 Then
                        th.SubmodelsBuilt = SubmodelList.Substring(1)
                    End If
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Input File...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    th.ReadModel(True, True, True, FormOutput, Status, Progress, True, StatusListBox)

                    IsRunning = True
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Input File...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Determining SubNetwork...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    ' Besides here, TMMNodes and NodeSets are assigned only by the sub-network step
                    ' before the temperatures. The later node subsets and the compression step
                    ' read whatever FindSubNetwork leaves in them.
                    th.FindSubNetwork(BHF.NodeSubNetwork, BHF.SubNetworkLevels, _
                                      BHF.BoundaryNodes, TMMNodes, NodeSets, Groups)
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Determined SubNetwork...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                End If
                ' Compression runs only when FindSubNetwork produced node sets, whichever call
                ' filled them.
                If NodeSets.GetUpperBound(0) <> 0 Then
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Compressing SubNetwork...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    th.CompressSubNetwork(NodeSets)
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Compressed SubNetwork...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                End If
                IsRunning = True

                If ProcessRadks = True And calcRadkBool = True Then

                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Determining Radks...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    GC.Collect()

                    '   Sort thermal model object on [SOURCE] file
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Sorting on Node i/j...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    ' The tagging below places each conductor at the slot given by its
                    ' IndexForNodeI and then binary-searches the IDs found there. It therefore
                    ' relies on the sort made here.
                    th.SortOnNodeIJ()
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Sorted on Node i/j...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    '   Sort thermal model object on [SOURCE] file

                    '   Tag certain conductors as Radiation Conductances
                    If RadkFile <> "" AndAlso FSO.FileExists(RadkFile) = True Then
                        ' The radk file is read into its own model, so its conductors and node
                        ' values can be matched against the input network by ID.
                        Radks = New ThermalModel

                        Radks.FileName = RadkFile
                        Radks.FileType = SrcFormat
                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Reading Radk File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If

                        Radks.ReadRadkFile(FormOutput, Status, Progress)

                        If IsNothing(StatusListBox) = False Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Read Radk File...")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If

                        ' A radk file with no conductors leaves the network untagged. In that case
                        ' the node capacitance values are not replaced either.
                        If Radks.tmmConductors.Count > 0 Then

                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Tagging Radk Conductors...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                            Dim ID1 As String
                            Dim ID2 As String
                            Dim index1 As Integer
                            ' These four arrays have upper bound Count, so they hold one more slot
                            ' than there are conductors. Slots that IndexForNodeI never fills stay
                            ' Nothing and are trimmed further down.
                            Dim IndexP(th.tmmConductors.Count) As Integer
                            Dim IndexI(th.tmmConductors.Count) As String
                            Dim IndexJ(th.tmmConductors.Count) As String
                            Dim IndexC(th.tmmConductors.Count) As String
                            Dim Vals(Radks.tmmNodes.Count - 1) As Single
                            Dim IndexN(Radks.tmmNodes.Count - 1) As String

                            '   Create a sorted list of the hfCapacitors
                            For i = 0 To th.tmmConductors.Count - 1
                                index1 = th.tmmConductors(i).IndexForNodeI
                                IndexI(index1) = th.tmmConductors(i).SubmodelI.Trim & th.tmmConductors(i).NodeI
                                IndexJ(index1) = th.tmmConductors(i).SubmodelJ.Trim & th.tmmConductors(i).NodeJ
                                IndexC(index1) = th.tmmConductors(i).CondNo
                                IndexP(index1) = i
                            Next
                            For i = 0 To Radks.tmmNodes.Count - 1
                                Vals(i) = Radks.tmmNodes(i).CapValue
                                IndexN(i) = Radks.tmmNodes(i).Submodel.Trim & Radks.tmmNodes(i).NodeNo
                            Next
                            ' Sorts the radk node IDs and carries Vals along with them, so that
                            ' Vals(k) stays the value of node IndexN(k) after sorting.
                            Common.QuickSort(IndexN, 0, Radks.tmmNodes.Count - 1, _
                                             True, Common.CompareOptions.String, Vals, , , , , , "CoverDataSelection.ButtonCreate")
                            For i = 0 To th.tmmNodes.Count - 1
                                ' Each network node takes the radk file's value for the same ID,
                                ' or 0.0 when the radk file has no such node.
                                index1 = Common.BinarySearch(th.tmmNodes(i).NodeID, IndexN, Common.CompareOptions.String)
                                If index1 = -1 Then
                                    th.tmmNodes(i).CapValue = 0.0
                                Else
                                    th.tmmNodes(i).CapValue = Vals(index1)
                                End If
                            Next
                            ' Trailing empty slots are removed from IndexI and IndexJ, so that the
                            ' binary search compares only filled IDs.
                            While IsNothing(IndexI(IndexI.GetUpperBound(0)))
                                ReDim Preserve IndexI(IndexI.GetUpperBound(0) - 1)
                            End While
                            While IsNothing(IndexJ(IndexJ.GetUpperBound(0)))
                                ReDim Preserve IndexJ(IndexJ.GetUpperBound(0) - 1)
                            End While
                            For i = 0 To Radks.tmmConductors.Count - 1
                                ID1 = Radks.tmmConductors(i).SubmodelI.Trim & Radks.tmmConductors(i).NodeI
                                ID2 = Radks.tmmConductors(i).SubmodelJ.Trim & Radks.tmmConductors(i).NodeJ
                                ' BinarySearch may land on any of several conductors that share
                                ' one I ID. A result of -1 means no conductor starts at that node,
                                ' and the radk conductor is skipped.
                                index1 = Common.BinarySearch(ID1, IndexI, Common.CompareOptions.String)
                                If index1 = -1 Then Continue For
                                If index1 > 0 Then
                                    ' Walks back to the first of the equal I IDs, stopping at slot
                                    ' 0. For example, IDs [A1, A1, A1, B2] found at slot 1 move to
                                    ' slot 0.
                                    While IndexI(index1 - 1) = IndexI(index1)
                                        index1 = index1 - 1
                                        If index1 < 1 Then Exit While
                                    End While
                                End If
                                ' Scans forward through the run of equal I IDs until J ID and
                                ' conductor number also match. It leaves the run at the first
                                ' different I ID. Reaching the end of the array skips to the next
                                ' radk conductor, because Continue For applies to the enclosing
                                ' For.
                                While Not (IndexI(index1) = ID1 AndAlso IndexJ(index1) = ID2 AndAlso _
                                    CInt(IndexC(index1)) = Radks.tmmConductors(i).CondNo)
                                    If IndexI(index1) <> ID1 Then Exit While
                                    index1 = index1 + 1
                                    If index1 > IndexI.GetUpperBound(0) Then Continue For
                                End While
                                ' The test is repeated because the scan also stops on a different
                                ' I ID. For example, [A1, A1, A1, B2] with no match at slots 0 to
                                ' 2 stops at B2 and tags nothing.
                                If IndexI(index1) = ID1 AndAlso IndexJ(index1) = ID2 And _
                                    CInt(IndexC(index1)) = Radks.tmmConductors(i).CondNo Then
                                    ' A matched conductor is tagged Rk and takes its value from
                                    ' the radk file, replacing the value read from the input.
                                    th.tmmConductors(IndexP(index1)).CondType = "Rk"
                                    th.tmmConductors(IndexP(index1)).CondValue = Radks.tmmConductors(i).CondValue
                                End If
                            Next
                            If IsNothing(StatusListBox) = False Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Tagged Radk Conductors...")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                    End If
                Else
                    GC.Collect()
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Sorting on Node i/j...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If

                    th.SortOnNodeIJ()
                    If IsNothing(StatusListBox) = False Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Sorted on Node i/j...")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                End If
                '   Tag certain conductors as Radiation Conductances


                '   Output Conductances or TD Node/Submodel/Conductor Data
                If IsNothing(StatusListBox) = False Then
                    StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Input Conds to cvr File...")
                    StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                    StatusListBox.Refresh()
                End If
                IsRunning = True
                ' Appends the network after the data sections, passing the cover file's byte
                ' length as read just before the call.
                th.WriteToBinaryFile(CoverFilename, FSO.GetFile(CoverFilename).Size, , , _
                                     FormOutput, Status, Progress, , , StatusListBox)
                IsRunning = False
                If IsNothing(StatusListBox) = False Then
                    StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Wrote Input Conds to cvr File...")
                    StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                    StatusListBox.Refresh()
                End If
                '   Output Conductances or TD Node/Submodel/Conductor Data

            End If

            ' Replacing th lets the network, which can be large, be collected before the
            ' environment heat and backload steps.
            th = New ThermalModel
            GC.Collect()

        End If


        If ProcessEnvHeats = True Then

            If EnvHeatFile <> "" Then
                If FSO.FileExists(EnvHeatFile) = True Then
                    EnvHeats = New tarpSession.tarpDataSetCollection.tarpDataSet
                    ' The format scan is repeated on the environment heat file and may overwrite
                    ' SrcFormat. Here the guards matter: if the banner belongs to the same tag
                    ' family as the current tag, that branch is skipped and the scan goes on,
                    ' leaving SrcFormat unchanged.
                    With EnvHeats
                        .SourceFile = EnvHeatFile
                        sr = Common.OpenStreamReader(.SourceFile)
                        For jj = 1 To 500
                            line = sr.ReadLine
                            If IsNothing(line) = True Then Exit For
                            If line Like "*EUROPEAN  SPACE  AGENCY*" And Not SrcFormat Like "ESA*" Then
                                SrcFormat = "ESABLK"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(line) Like "*'85 (SINDA '85)*" And Not SrcFormat Like "C&R_OUT*" Then
                                SrcFormat = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(line) Like "*S I N D A / F L U I N T*" And Not SrcFormat Like "C&R_OUT*" Then
                                SrcFormat = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(line) Like "*Cullimore and Ring Technologies, Inc.*" And Not SrcFormat Like "C&R_OUT*" Then
                                SrcFormat = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf (line Like "*J.D.GASKI SINDA/G*" Or line Like "*GASKI SINDA/G*") And Not SrcFormat Like "SINDA/G*" Then
                                SrcFormat = "SINDA/G"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(line) Like "-99999*" And Not SrcFormat Like "TMG*" Then
                                SrcFormat = "TMG"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(line) Like "Options for run:*" And Not (SrcFormat Like "TMG-G*" Or SrcFormat Like "TMG-Q REPF*") Then
                                SrcFormat = "TMG"
                                .SourceParameter = "G"
                                Exit For
                            ElseIf Trim(line) Like "Thermal Analysis Kit*" And Not SrcFormat Like "TAK-*" Then
                                SrcFormat = "TAK"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(line) = "C ***************** HEATRATE ARRAY DATA *****************" And Not SrcFormat Like "TSS-*" Then
                                SrcFormat = "TSS"
                                .SourceParameter = "Q"
                                Exit For
                            ElseIf Trim(line) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not SrcFormat Like "DESKTOP-*" Then
                                SrcFormat = "DESKTOP"
                                .SourceParameter = "Q"
                                Exit For
                            End If
                        Next
                        If jj = 501 Then MsgBox("Format could not be identified")
                        sr.Close()
                        .NoNodes = 0
                        .NoTimesteps = 0
                        ' The scan's source parameter is overwritten, since this file is always
                        ' read as heat rates.
                        .SourceParameter = "Q"

                        .SourceFile = EnvHeatFile
                        .SourceFormat = SrcFormat
                        IsRunning = True
                        .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress)
                        If .NoNodes <> 0 And .NoTimesteps > 0 Then
                            ' Unlike the output data sets, this write passes False in the slot
                            ' after Progress and gives no timestep filter, so every timestep read
                            ' is kept.
                            .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, False)
                            FileWritten = True
                        End If
                        IsRunning = False
                    End With
                End If
            End If
        End If


        '   Process Heatflows
        If ProcessRadks = True Then
            ' Radks get a section of their own only when there is no usable input file. With an
            ' input file, they are handled inside the heat-flow step, and only if heat flows were
            ' requested.
            If RadkFile <> "" AndAlso FSO.FileExists(RadkFile) = True AndAlso (InputFile = "" OrElse FSO.FileExists(InputFile) = False) Then
                Radks = New ThermalModel

                Radks.FileName = RadkFile
                ' Uses the same SAV-to-OUT mapping as the model reads. SrcFormat here is the
                ' output's tag, or the environment heat file's tag when that scan changed it.
                If SrcFormat = "C&R_SAV" Then
                    Radks.FileType = "C&R_OUT"
                Else
                    Radks.FileType = SrcFormat
                End If
                Radks.ReadRadkFile(FormOutput, Status, Progress)

                IsRunning = True
                ' Like the network section, this passes the cover file's current byte length as
                ' read just before the call.
                Radks.WriteRadksToBinaryFile(CoverFilename, FSO.GetFile(CoverFilename).Size, FormOutput, Status, Progress)
                IsRunning = False

                '   Output Radiation Conductances or TD Node/Submodel/Conductor Data

            End If
        End If
        '   Process Backloads


        If ProcessBackloads = True Or ProcessSinks = True Then
            ' Backloads and sinks share one calculation. BL is filled and computed once, and then
            ' each requested result is written out from it.
            Dim BL As New tarpSession.tarpBackloadCollection.tarpBackload
            Dim BLTemps As New tarpSession.tarpDataSetCollection.tarpDataSet
            BL.ValidationFilename = "C:\Temp\Validation.uds"
            ' Non-numeric text falls back to standard values: 5.67E-08 for the Stefan–Boltzmann
            ' constant, and 273.15 as the offset between Celsius and Kelvin.
            If IsNumeric(txtSigma) Then
                BL.StefanBoltzman = txtSigma
            Else
                BL.StefanBoltzman = 5.67E-08
            End If
            If IsNumeric(txtToffset) Then
                BL.TempOffset = txtToffset
            Else
                BL.TempOffset = 273.15
            End If
            With BL
                .SheetName = "BL"
                ' The temperature source comes from Temps, which is why Temps is kept whenever
                ' backloads or sinks are requested.
                .TempFilename = Temps.SourceFile
                .TempFormat = Temps.SourceFormat
                .TempDataSet.SourceFile = Temps.SourceFile
                .TempDataSet.SourceFormat = Temps.SourceFormat
                .TempDataSet.SourceParameter = "T"
                .TempDataSet.SheetName = "BL"
                IsRunning = True
                .TempDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, FormOutput, Status, Progress, False)
                IsRunning = False

                ' When the read gives no sorted node list, one is built by copying NodeList and
                ' sorting the copy. BLNodes then takes every sorted name.
                If IsNothing(.TempDataSet.NodeListSorted) Then
                    ReDim .TempDataSet.NodeListSorted(.TempDataSet.NodeList.GetUpperBound(0))
                    For i = 0 To .TempDataSet.NoNodes - 1
                        .TempDataSet.NodeListSorted(i) = .TempDataSet.NodeList(i)
                    Next
                    Common.QuickSort(.TempDataSet.NodeListSorted, 0, .TempDataSet.NodeListSorted.GetUpperBound(0), , , "CreateFile:BL")
                End If
                ReDim .BLNodes(.TempDataSet.NoNodes - 1)
                For i = 0 To .TempDataSet.NoNodes - 1
                    .BLNodes(i) = .TempDataSet.NodeListSorted(i)
                Next
                .RadkFilename = RadkFile
                .RadkFormat = "Desktop"
                .HeatRateFilename1 = EnvHeatFile
                ' The detected heat-rate format is cut at its first dash; for example, "TSS-Q"
                ' becomes "TSS". A result of just "-", or one with no dash at all, reaches Stop,
                ' which suspends execution as a breakpoint would.
                .HeatRateFormat1 = Common.AutoDetermineFormat(.HeatRateFilename1)
                If .HeatRateFormat1 = "-" Then
                    Stop
                ElseIf .HeatRateFormat1.IndexOf("-") <> -1 Then
                    .HeatRateFormat1 = .HeatRateFormat1.Substring(0, .HeatRateFormat1.IndexOf("-"))
                Else
                    Stop
                End If
                ' Results go to scratch files, Temp.bl for backloads and Temp.snk for sinks. These
                ' are read back below as sets tagged TARP.
                .OutputFilename = Path.Combine(COVeRScratchDirectory, "Temp.bl")
                .OutputFormat = Temps.SourceFormat
                .IgnoreSelfView = False
                IsRunning = True
                .Calculate(FormOutput, Status, Progress)
                IsRunning = False
            End With
            If ProcessBackloads = True Then
                IsRunning = True
                BL.OutputBackload()
                IsRunning = False
                ' Backloads is created only when it is Nothing, and otherwise refilled in place.
                ' EqSinks below is always replaced by a new set.
                If IsNothing(Backloads) Then Backloads = New tarpSession.tarpDataSetCollection.tarpDataSet
                With Backloads
                    .SourceFile = Path.Combine(COVeRScratchDirectory, "Temp.bl")
                    .SourceFormat = "TARP"
                    .SourceParameter = "BL"
                    .SheetName = "Backloads"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress)
                    If .NoNodes <> 0 And .NoTimesteps > 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress)
                        FileWritten = True
                    End If
                    IsRunning = False
                End With
            End If
            If ProcessSinks = True Then
                IsRunning = True
                BL.OutputEqSinks()
                IsRunning = False
                EqSinks = New tarpSession.tarpDataSetCollection.tarpDataSet
                With EqSinks
                    .SourceFile = Path.Combine(COVeRScratchDirectory, "Temp.snk")
                    .SourceFormat = "TARP"
                    .SourceParameter = "Sink"
                    .SheetName = "Sinks"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress)
                    If .NoNodes <> 0 And .NoTimesteps > 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress)
                        FileWritten = True
                    End If
                    IsRunning = False
                End With
            End If
        End If

        ' The trailer is appended at the end of the cover file. A FileMode.Open stream starts at
        ' position 0, so Position is set to Length first to avoid overwriting the sections.
        Dim CvrFile As New FileStream(CoverFilename, FileMode.Open)
        CvrFile.Position = CvrFile.Length()
        Dim cvrWriter As New BinaryWriter(CvrFile)

        Dim tempString As String
        ' A record-type byte comes first. It is followed by three fields for each of four sources,
        ' in order: output, input, environment heats, radk.
        cvrWriter.Write(CByte(BFDataId.BF_FileRecord))

        tempString = OutputFile
        ' Each path is cut or padded to exactly 2048 characters. For example, a 40-character path
        ' gets 2008 trailing spaces, and a 3000-character path keeps its first 2048.
        If tempString.Length > 2048 Then
            tempString = tempString.Substring(0, 2048)
        Else
            tempString = tempString & Space(2048 - tempString.Length)
        End If
        ' BinaryWriter.Write(String) stores a length prefix before the characters. It is followed
        ' by the file length as a 64-bit integer and the write time as formatted text.
        cvrWriter.Write(tempString)
        cvrWriter.Write(My.Computer.FileSystem.GetFileInfo(OutputFile).Length)
        cvrWriter.Write(Format(My.Computer.FileSystem.GetFileInfo(OutputFile).LastWriteTime, "MM/dd/yyyy hh:mm:ss"))

        tempString = InputFile
        ' Dir returns a non-empty name only for an existing file. An input file that is missing or
        ' blank writes a placeholder record instead.
        If Dir(InputFile) <> "" And InputFile.Trim() <> "" Then
            If tempString.Length > 2048 Then
                tempString = tempString.Substring(0, 2048)
            Else
                tempString = tempString & Space(2048 - tempString.Length)
            End If
            cvrWriter.Write(tempString)
            cvrWriter.Write(My.Computer.FileSystem.GetFileInfo(InputFile).Length)
            cvrWriter.Write(Format(My.Computer.FileSystem.GetFileInfo(InputFile).LastWriteTime, "MM/dd/yyyy hh:mm:ss"))
        Else
            ' The placeholder is padded to 2048 characters like a real path. It is followed by a
            ' zero length and a fixed date string, so every source takes the same three fields.
            tempString = "NoFileSpecified"
            If tempString.Length > 2048 Then
                tempString = tempString.Substring(0, 2048)
            Else
                tempString = tempString & Space(2048 - tempString.Length)
            End If
            cvrWriter.Write(tempString)
            ' CLng makes the zero a 64-bit value, the same size as the FileInfo.Length value
            ' written for a real file.
            cvrWriter.Write(CLng(0))
            cvrWriter.Write("01/01/1900 00:00:00")
        End If

        tempString = EnvHeatFile
        If Dir(EnvHeatFile) <> "" And EnvHeatFile.Trim() <> "" Then
            If tempString.Length > 2048 Then
                tempString = tempString.Substring(0, 2048)
            Else
                tempString = tempString & Space(2048 - tempString.Length)
            End If
            cvrWriter.Write(tempString)
            cvrWriter.Write(My.Computer.FileSystem.GetFileInfo(EnvHeatFile).Length)
            cvrWriter.Write(Format(My.Computer.FileSystem.GetFileInfo(EnvHeatFile).LastWriteTime, "MM/dd/yyyy hh:mm:ss"))
        Else
            tempString = "NoFileSpecified"
            If tempString.Length > 2048 Then
                tempString = tempString.Substring(0, 2048)
            Else
                tempString = tempString & Space(2048 - tempString.Length)
            End If
            cvrWriter.Write(tempString)
            cvrWriter.Write(CLng(0))
            cvrWriter.Write("01/01/1900 00:00:00")
        End If

        tempString = RadkFile
        ' RadkFile is checked for Nothing before Dir and Trim are called on it, and AndAlso stops
        ' at the first failing test.
        If Not IsNothing(RadkFile) AndAlso Dir(RadkFile) <> "" AndAlso RadkFile.Trim() <> "" Then
            If tempString.Length > 2048 Then
                tempString = tempString.Substring(0, 2048)
            Else
                tempString = tempString & Space(2048 - tempString.Length)
            End If
            cvrWriter.Write(tempString)
            cvrWriter.Write(My.Computer.FileSystem.GetFileInfo(RadkFile).Length)
            cvrWriter.Write(Format(My.Computer.FileSystem.GetFileInfo(RadkFile).LastWriteTime, "MM/dd/yyyy hh:mm:ss"))
        Else
            tempString = "NoFileSpecified"
            If tempString.Length > 2048 Then
                tempString = tempString.Substring(0, 2048)
            Else
                tempString = tempString & Space(2048 - tempString.Length)
            End If
            cvrWriter.Write(tempString)
            cvrWriter.Write(CLng(0))
            cvrWriter.Write("01/01/1900 00:00:00")
        End If

        cvrWriter.Close()
        CvrFile.Close()

        ' Groups is emptied only after a successful run. The error path leaves the loaded groups
        ' in place.
        Groups = New tarpSession.tarpGroupCollection

        Exit Sub
' Reached only through On Error, since the success path ends with Exit Sub. The stream is closed
' when one was opened, and Err.Description is shown to the user.
L0:
        If Not IsNothing(CvrFile) Then CvrFile.Close()
        MsgBox("Error in CoverObjects.CreateFile:" & Err.Description)

    End Sub
End Class
End Namespace
