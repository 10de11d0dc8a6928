Namespace TARP
Partial Public Class coverObjects

    ''' <summary>
    ''' Writes each requested data kind into one .cvr file in a fixed order: temperatures, heat
    ''' loads, conductances, capacitances, network, environmental heats, radks, backloads, then
    ''' sinks.
    ''' </summary>
    Sub CreateFile()

        'Creates output file and optionally filters data

        Dim fso As New Common.FSO2
        Dim stream As Common.StreamReaderPlus
        Dim Parameter As String
        Dim optimizePerformanceForThisFile As Boolean = False
        Dim isTMMFileCreated As Boolean = False
        Dim tmmObject As ThermalModel = Nothing
        Dim startTime As Date = Now
        Dim FileType As String
        Dim lineNo As Integer
        Dim subPropList() As String
        Dim conductorsInSubNetwork() As String
        Dim boolSelectTimestep() As Boolean

        'Set isTMMFileCreated if a TMM file has already been created
        Dim filterConductors As Integer
        If IsNothing(subPropList) OrElse subPropList.GetUpperBound(0) = 0 OrElse Not FilterOnlyForTMM Then
            filterConductors = 0
        Else
            filterConductors = 1
        End If
        If filterConductors Then isTMMFileCreated = True

        ' Data storage optimisation is forced on for every run, whatever the saved preference.
        tarpSession.tarpPreference.OptimizeDataStorage = 1

        'Now convert the input file back into the TARP binary file, but only process nodes that are requested
        If TurnOnFilter Then

            coverGlobals.CoverData.BHF.SubNetworkLevels = SubNetworkLevels
            ' BHF arrays are 1-based, and element 0 is left unused. With 3 boundaries the upper
            ' bound is 3 and slots 1 to 3 are filled.
            ReDim coverGlobals.CoverData.BHF.BoundaryNodes(Boundaries.GetUpperBound(0) + 1)
            For i As Integer = 0 To Boundaries.GetUpperBound(0)
                coverGlobals.CoverData.BHF.BoundaryNodes(i + 1) = Boundaries(i)
            Next
            ReDim coverGlobals.CoverData.BHF.NodeSubNetwork(FilterByNodes.GetUpperBound(0) + 1)
            For i As Integer = 0 To FilterByNodes.GetUpperBound(0)
                coverGlobals.CoverData.BHF.NodeSubNetwork(i + 1) = FilterByNodes(i)
            Next

        End If

        ' Groups are loaded before the sub-network search, which receives them as an argument.
        If GroupFile <> "" AndAlso fso.FileExists(GroupFile) Then
            coverGlobals.CoverData.Groups.LoadGroupsFromFile(GroupFile)
            coverGlobals.CoverData.GroupFilename = GroupFile
        End If

        Dim confirmOverwrite As Boolean
        ' Temperatures, heat loads, conductances and capacitances are read only when the output
        ' file exists. Later stages still run without it.
        If OutputFile <> "" AndAlso fso.FileExists(OutputFile) Then

            'See if the TARP file was specified in the coverForm or needs to be found here
            If CoverFile.Trim = "" Then
                ' The .cvr file takes the output file's folder and base name. For example,
                ' "model.out" gives "model.cvr" beside it.
                CoverFilename = fso.GetParentFolderName(OutputFile) & "\" & fso.GetBaseName(OutputFile) & ".cvr"
                If fso.FileExists(CoverFilename) Then
                    ' Declining leaves CoverFilename empty and exits before any data is read, so
                    ' the existing file is kept untouched.
                    If MsgBox("File exists.  Do you wish to delete?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Kill(CoverFilename)
                    Else : CoverFilename = "" : Exit Sub
                    End If
                End If
            Else

                'Determine if a path is specified or a filename.  If a path, we know we have to create
                'a new one.  If a file, then we just use it (or may delete it if it exists)
                If fso.FolderExists(CoverFile) Then
                    CoverFilename = IO.Path.Combine(CoverFile, fso.GetBaseName(OutputFile) & ".cvr")
                ElseIf fso.FolderExists(fso.GetParentFolderName(CoverFile)) Then
                    CoverFilename = CoverFile
                Else
                    CoverFilename = fso.GetParentFolderName(OutputFile) & "\" & fso.GetBaseName(OutputFile) & ".cvr"
                End If
                If fso.FileExists(CoverFilename) Then
                    If MsgBox("File exists.  Do you wish to delete?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        Kill(CoverFilename)
                    Else : CoverFilename = "" : Exit Sub
                    End If
                End If

            End If
            'Now we want to return the filename in the form
            CoverFile = CoverFilename

            ' 7.5 * 10 ^ 8 is 750,000,000 bytes. On 64-bit builds the question is skipped. The
            ' answer only affects the conductance stage further down.
            If fso.GetFile(OutputFile).Size > 7.5 * 10 ^ 8 Then
                If tarpGlobals.CompileAs64Bit Then
                    optimizePerformanceForThisFile = False
                Else
                    If MsgBox("Large file size detected (>750 MB).  This may cause issues with an" & vbCrLf & _
                                "OutOfMemoryException.  Do you wish to Optimize for Memory instead" & vbCrLf & _
                                "of Performance when processing Conductors?  It is recommended to first" & vbCrLf & _
                                "try with Performance Optimized and if it fails, retry with Memory Optimized." & vbCrLf & vbCrLf & _
                                "Yes to Optimize for Memory, No to Optimize for Performance.", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        optimizePerformanceForThisFile = True
                    Else
                        optimizePerformanceForThisFile = False
                    End If
                End If
            End If

            ' OptimizeForMemory is a shared preference (0 for performance, 1 for memory). It is
            ' set again before each stage, so each data kind is read under its own flag.
            If OptimizePerformanceforTemp Then
                tarpSession.tarpPreference.OptimizeForMemory = 0
            Else
                tarpSession.tarpPreference.OptimizeForMemory = 1
            End If

            'If Temperatures are to be output, read them and output them
            If ProcessTemps Then

                coverGlobals.CoverData.Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
                With coverGlobals.CoverData.Temps

                    FileType = ""
                    .SourceFile = OutputFile
                    If fso.GetFileName(.SourceFile) = "SIZES" Then  'If file is 'sizes'
                        FileType = "C&R_CSR"
                    Else
                        stream = Common.OpenStreamReader(.SourceFile, True, True, True)
                        ' Only the first 500 lines are scanned. The first marker matched wins, so
                        ' the order of this ElseIf chain decides between headers that carry more
                        ' than one marker.
                        For lineNo = 1 To 500
                            Dim sLine As String = stream.ReadLine
                            If IsNothing(sLine) Then Exit For

                            If sLine Like "*EUROPEAN  SPACE  AGENCY*" And Not FileType Like "ESA*" Then
                                FileType = "ESABLK"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(sLine) Like "*'85 (SINDA '85)*" And Not FileType Like "C&R_OUT*" Then
                                FileType = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(sLine) Like "*S I N D A / F L U I N T*" And Not FileType Like "C&R_OUT*" Then
                                FileType = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(sLine) Like "*Cullimore and Ring Technologies, Inc.*" And Not FileType Like "C&R_OUT*" Then
                                FileType = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf (sLine Like "*J.D.GASKI SINDA/G*" Or sLine Like "*GASKI SINDA/G*") And Not FileType Like "SINDA/G*" Then
                                FileType = "SINDA/G"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(sLine) Like "-99999*" And Not FileType Like "TMG*" Then
                                FileType = "TMG"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(sLine) Like "Options for run:*" And Not FileType Like "TMG-G*" And Not FileType Like "TMG-Q REPF*" Then
                                FileType = "TMG"
                                .SourceParameter = "G"
                                Exit For
                            ElseIf Trim(sLine) Like "Thermal Analysis Kit*" And Not FileType Like "TAK-*" Then
                                FileType = "TAK"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(sLine) = "C ***************** HEATRATE ARRAY DATA *****************" And Not FileType Like "TSS-*" Then
                                FileType = "TSS"
                                .SourceParameter = "Q"
                                Exit For
                            ElseIf Trim(sLine) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not FileType Like "DESKTOP-*" Then
                                FileType = "DESKTOP"
                                .SourceParameter = "Q"
                                Exit For
                            End If
                        Next
                        ' lineNo is 501 only when all 500 lines were read with no match. A shorter
                        ' file that matches nothing exits early without this message, and FileType
                        ' stays "".
                        If lineNo = 501 Then MsgBox("Format could not be identified")
                        stream.Close()
                        ' FileWritten is cleared only here, before the first write into the .cvr
                        ' file. Every successful write sets it and passes it to the next one.
                        FileWritten = False
                    End If

                    ' A model is read here only when conductor filtering was turned on at the top
                    ' of this routine.
                    If (inputFile <> "" AndAlso fso.FileExists(inputFile)) And isTMMFileCreated Then
                        'Read the Network File and get only the nodes of interest
                        'using this network subPropList.  Then read the OutputFile
                        tmmObject = New ThermalModel
                        tmmObject.FileName = inputFile
                        tmmObject.FileType = FileType
                        tmmObject.ReadModel(True, True, True, FormOutput, Status, Progress)
                        IsRunning = True
                        tmmObject.FindSubNetwork(coverGlobals.CoverData.BHF.NodeSubNetwork, coverGlobals.CoverData.BHF.SubNetworkLevels, coverGlobals.CoverData.BHF.BoundaryNodes, subPropList, conductorsInSubNetwork, coverGlobals.CoverData.Groups, False, Nothing, Nothing)
                    End If

                    ' With network performance off, the model read above is dropped, and the
                    ' heat-flow stage reads it again.
                    If Not OptimizePerformanceforNetwork Then
                        'POSSIBLE: Move this up or eliminate if not used
                        tmmObject = Nothing
                        GC.Collect()  'Force clean up
                    End If

                    .NoNodes = 0
                    .NoTimesteps = 0
                    ' SourceParameter is forced to "T" whatever detection set above. Detection
                    ' contributes only FileType here.
                    .SourceParameter = "T"
                    .SourceFile = OutputFile
                    .SourceFormat = FileType
                    .SheetName = "Temperatures"
                    IsRunning = True
                    'POSSIBLE RACE CONDITION DETECTED HERE
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    IsRunning = False

                    'Get precomputed temperature selection information
                    If TurnOnFilter Then
                        ' Timestep selection is shifted by one, so boolSelectTimestep(1) is the
                        ' first timestep. For example, 4 timesteps give 5 entries with 1 to 4
                        ' copied.
                        ReDim boolSelectTimestep(FilterByTimesteps.GetUpperBound(0) + 1)
                        For i As Integer = 0 To FilterByTimesteps.GetUpperBound(0)
                            boolSelectTimestep(i + 1) = FilterByTimesteps(i)
                        Next
                        If Not IsNothing(subPropList) AndAlso subPropList.GetUpperBound(0) <> 0 AndAlso FilterOnlyForTMM Then
                            .MakeNodeSubset(subPropList)
                        End If
                    Else
                        ' Must follow GetCSVData because NoTimesteps is only known after the read.
                        ' Without a filter every timestep from 1 to NoTimesteps is selected.
                        ReDim boolSelectTimestep(.NoTimesteps)
                        For i As Integer = 1 To .NoTimesteps : boolSelectTimestep(i) = True : Next
                    End If

                    IsRunning = True
                    ' A data set with no nodes writes nothing and leaves FileWritten unchanged.
                    If .NoNodes <> 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, boolSelectTimestep)
                        FileWritten = True  'Ensures that if heat load file (later) is opened this file handle is reset
                    End If
                    IsRunning = False
                End With

                'This code is to prevent multiple garbage disposals (Due to recursion) from filling up the memory at the same time
                If Not (OptimizePerformanceforTemp AndAlso OptimizePerformanceforHeat AndAlso OptimizePerformanceforCond AndAlso OptimizePerformanceforCap AndAlso OptimizePerformanceforNetwork) Then
                    Dim tempsSourceFile As String = coverGlobals.CoverData.Temps.SourceFile
                    Dim tempsSourceFormat As String = coverGlobals.CoverData.Temps.SourceFormat
                    coverGlobals.CoverData.Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
                    coverGlobals.CoverData.Temps.SourceFile = tempsSourceFile
                    coverGlobals.CoverData.Temps.SourceFormat = tempsSourceFormat
                    GC.Collect()
                End If

            End If

            If OptimizePerformanceforHeat Then
                tarpSession.tarpPreference.OptimizeForMemory = 0
            Else
                tarpSession.tarpPreference.OptimizeForMemory = 1
            End If

            'See if the user wants Environmental heat loads
            If ProcessHeats Then

                coverGlobals.CoverData.Heats = New tarpSession.tarpDataSetCollection.tarpDataSet
                With coverGlobals.CoverData.Heats
                    .NoNodes = 0
                    .NoTimesteps = 0
                    .SourceParameter = "Q"
                    .SourceFile = OutputFile
                    .SourceFormat = FileType
                    .SheetName = "Heat Loads"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    IsRunning = False

                    'Get precomputed temperature selection information
                    If TurnOnFilter Then
                        ReDim boolSelectTimestep(FilterByTimesteps.GetUpperBound(0) + 1)
                        For i As Integer = 0 To FilterByTimesteps.GetUpperBound(0)
                            boolSelectTimestep(i + 1) = FilterByTimesteps(i)
                        Next

                        If Not IsNothing(subPropList) AndAlso subPropList.GetUpperBound(0) <> 0 AndAlso FilterOnlyForTMM Then
                            .MakeNodeSubset(subPropList)
                        End If
                    Else
                        ReDim boolSelectTimestep(.NoTimesteps)
                        For i As Integer = 1 To .NoTimesteps : boolSelectTimestep(i) = True : Next

                    End If
                    ' For heat loads only, NodeListSorted is resized to match NodeList before
                    ' writing.
                    ReDim .NodeListSorted(.NodeList.GetUpperBound(0))

                    IsRunning = True
                    If .NoNodes <> 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, boolSelectTimestep)
                        FileWritten = True  'Ensures that if heat load file (later) is opened this file handle is reset
                    End If
                    IsRunning = False
                End With

                'This code is to prevent multiple garbage disposals (Due to recursion) from filling up the memory at the same time
                If Not (OptimizePerformanceforTemp AndAlso OptimizePerformanceforHeat AndAlso OptimizePerformanceforCond AndAlso OptimizePerformanceforCap AndAlso OptimizePerformanceforNetwork) Then
                    coverGlobals.CoverData.Heats = New tarpSession.tarpDataSetCollection.tarpDataSet
                    GC.Collect()
                End If

            End If

            'If Conductance heat flows are to be output, let's get the conductances
            If optimizePerformanceForThisFile Then
                tarpSession.tarpPreference.OptimizeForMemory = 1
            Else
                If OptimizePerformanceforCond Then
                    tarpSession.tarpPreference.OptimizeForMemory = 0
                Else
                    tarpSession.tarpPreference.OptimizeForMemory = 1
                    GC.Collect()
                End If
            End If
            If ProcessConds Then

                coverGlobals.CoverData.Conds = New tarpSession.tarpDataSetCollection.tarpDataSet
                With coverGlobals.CoverData.Conds

                    .NoNodes = 0
                    .NoTimesteps = 0
                    .SourceParameter = "G"
                    .SourceFile = OutputFile
                    .SourceFormat = FileType
                    .SheetName = "Conductances"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    IsRunning = False

                    'Get precomputed temperature selection information
                    If TurnOnFilter Then
                        ReDim boolSelectTimestep(FilterByTimesteps.GetUpperBound(0) + 1)
                        For i As Integer = 0 To FilterByTimesteps.GetUpperBound(0)
                            boolSelectTimestep(i + 1) = FilterByTimesteps(i)
                        Next

                        ' Conductances are filtered by the sub-network's conductor list, not by
                        ' the node list used for the other data kinds.
                        If Not IsNothing(conductorsInSubNetwork) AndAlso conductorsInSubNetwork.GetUpperBound(0) <> 0 AndAlso FilterOnlyForTMM Then
                            .MakeNodeSubset(conductorsInSubNetwork)
                        End If
                    Else
                        ReDim boolSelectTimestep(.NoTimesteps)
                        For i As Integer = 1 To .NoTimesteps : boolSelectTimestep(i) = True : Next
                    End If

                    If .NoNodes <> 0 Then
                        IsRunning = True
                        ' When the selection has more entries than this data set has timesteps,
                        ' Nothing is passed instead of the selection.
                        If boolSelectTimestep.GetUpperBound(0) > .TimeSteps.GetUpperBound(0) Then
                            .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, Nothing)
                        Else
                            .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, boolSelectTimestep)
                        End If
                        FileWritten = True  'Ensures that if heat load file (later) is opened this file handle is reset
                    Else

                        MsgBox("Warning: No Conductors found in output.  If heatflows were requested, errors will likely occur")
                    End If
                    IsRunning = False
                End With

                'This code is to prevent multiple garbage disposals (Due to recursion) from filling up the memory at the same time
                If Not (OptimizePerformanceforTemp AndAlso OptimizePerformanceforHeat AndAlso OptimizePerformanceforCond AndAlso OptimizePerformanceforCap AndAlso OptimizePerformanceforNetwork) Then
                    coverGlobals.CoverData.Conds = New tarpSession.tarpDataSetCollection.tarpDataSet
                    GC.Collect()
                End If

            End If

            If OptimizePerformanceforCap Then
                tarpSession.tarpPreference.OptimizeForMemory = 0
            Else
                tarpSession.tarpPreference.OptimizeForMemory = 1
            End If

            'If Capacitances are to be output, which is the default, Read them and output them
            If ProcessCaps Then

                ' Unlike the other stages, Caps is not replaced before reading. It must already
                ' exist and is reset only after writing.
                With coverGlobals.CoverData.Caps
                    .NoNodes = 0
                    .NoTimesteps = 0
                    .SourceParameter = "C"
                    .SourceFile = OutputFile
                    .SourceFormat = FileType
                    .SheetName = "Capacitances"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    IsRunning = False

                    If TurnOnFilter Then
                        ReDim boolSelectTimestep(FilterByTimesteps.GetUpperBound(0) + 1)
                        For i As Integer = 0 To FilterByTimesteps.GetUpperBound(0)
                            boolSelectTimestep(i + 1) = FilterByTimesteps(i)
                        Next

                        If Not IsNothing(subPropList) AndAlso subPropList.GetUpperBound(0) <> 0 AndAlso FilterOnlyForTMM Then
                            .MakeNodeSubset(subPropList)
                        End If
                    Else
                        ReDim boolSelectTimestep(.NoTimesteps)
                        For i As Integer = 1 To .NoTimesteps : boolSelectTimestep(i) = True : Next
                    End If

                    IsRunning = True
                    If .NoNodes <> 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, boolSelectTimestep)
                        FileWritten = True  'Ensures that if heat load file (later) is opened this file handle is reset
                    End If
                    IsRunning = False
                End With

                'This code is to prevent multiple garbage disposals (Due to recursion) from filling up the memory at the same time
                If Not (OptimizePerformanceforTemp AndAlso OptimizePerformanceforHeat AndAlso OptimizePerformanceforCond AndAlso OptimizePerformanceforCap AndAlso OptimizePerformanceforNetwork) Then
                    coverGlobals.CoverData.Caps = New tarpSession.tarpDataSetCollection.tarpDataSet
                    GC.Collect()
                End If

            End If

        End If

        If ProcessHeatFlows Then

            If InputFile <> "" AndAlso fso.FileExists(InputFile) Then

                'coverGlobals.CoverData is defined much earlier in the program as is coverGlobals.CoverData
                'There is only one, so we don't have to pass it around except for some things
                'like this node subset for the TMM.

                'BHF is the information that was stored in the cf__ file regarding boundary nodes,
                'subsets, etc.  This information is needed by the TMM, so we will store
                'the path to the TMM in the BHF.  We can have more then one TMM passed between
                'functions since we don't actually pass it, but just the path to find the file
                'that has that network stored in it.
                If OptimizePerformanceforNetwork = False Or isTMMFileCreated = False Then

                    tmmObject = New ThermalModel
                    tmmObject.FileName = inputFile
                    tmmObject.FileType = FileType
                    tmmObject.ReadModel(True, True, True, FormOutput, Status, Progress)
                    IsRunning = True
                    tmmObject.FindSubNetwork(coverGlobals.CoverData.BHF.NodeSubNetwork, coverGlobals.CoverData.BHF.SubNetworkLevels, coverGlobals.CoverData.BHF.BoundaryNodes, subPropList, conductorsInSubNetwork, coverGlobals.CoverData.Groups, False, Nothing, Nothing)

                End If
                ' An upper bound of 0 is taken as no conductor selection, so the full network is
                ' kept. conductorsInSubNetwork must not be Nothing here.
                If conductorsInSubNetwork.GetUpperBound(0) <> 0 Then tmmObject.CompressSubNetwork(conductorsInSubNetwork)

                IsRunning = True
                If ProcessRadks Then

                    'Cleanup object is set to nothing
                    GC.Collect()
                    tmmObject.SortOnNodeIJ(True, True)
                    If radkfile <> "" AndAlso fso.FileExists(RadkFile) Then
                        coverGlobals.CoverData.Radks = New ThermalModel
                        coverGlobals.CoverData.Radks.FileName = RadkFile
                        coverGlobals.CoverData.Radks.FileType = FileType
                        coverGlobals.CoverData.Radks.ReadRadkFile(FormOutput, Status, Progress)

                        If coverGlobals.CoverData.Radks.tmmConductors.Count > 0 Then

                            ' These arrays have Count+1 slots and are filled by IndexForNodeI
                            ' rather than loop order. Slots that no conductor maps to stay
                            ' Nothing.
                            Dim tmmConI(tmmObject.tmmConductors.Count), tmmConJ(tmmObject.tmmConductors.Count), tmmConN(tmmObject.tmmConductors.Count) As String
                            Dim tmmConT(tmmObject.tmmConductors.Count) As Integer
                            Dim capV(coverGlobals.CoverData.Radks.tmmNodes.Count - 1) As Single
                            Dim capN(coverGlobals.CoverData.Radks.tmmNodes.Count - 1) As String
                            Dim index2 As Integer

                            For i As Integer = 0 To tmmObject.tmmConductors.Count - 1
                                index2 = tmmObject.tmmConductors(i).IndexForNodeI
                                tmmConI(index2) = tmmObject.tmmConductors(i).SubmodelI.Trim & tmmObject.tmmConductors(i).NodeI
                                tmmConJ(index2) = tmmObject.tmmConductors(i).SubmodelJ.Trim & tmmObject.tmmConductors(i).NodeJ
                                tmmConN(index2) = tmmObject.tmmConductors(i).CondNo
                                ' tmmConT keeps each conductor's position in tmmObject, so a match
                                ' found in the reordered arrays can update the right conductor.
                                tmmConT(index2) = i 'So we can update the network
                            Next
                            For i As Integer = 0 To coverGlobals.CoverData.Radks.tmmNodes.Count - 1
                                capV(i) = coverGlobals.CoverData.Radks.tmmNodes(i).CapValue
                                capN(i) = coverGlobals.CoverData.Radks.tmmNodes(i).Submodel.Trim & coverGlobals.CoverData.Radks.tmmNodes(i).NodeNo
                            Next
                            ' capV is passed with capN, so each capacitance stays paired with its
                            ' node name after sorting.
                            Common.QuickSort(capN, 0, coverGlobals.CoverData.Radks.tmmNodes.Count - 1, True, 0, capV, Nothing, Nothing, Nothing, -1, False, "CoverDataSelection.ButtonCreate", False) 'So we can add these values to the regular nodes
                            ' The network's node list is replaced entirely by the radk nodes and
                            ' their capacitances, in sorted name order.
                            tmmObject.tmmNodes.Clear()
                            For i As Integer = 0 To coverGlobals.CoverData.Radks.tmmNodes.Count - 1
                                tmmObject.tmmNodes.Add(capN(i))
                                With tmmObject.tmmNodes(i)
                                    .NodeID = capN(i)
                                    ' Node IDs are split at the first dot, keeping the dot in
                                    ' Submodel. For example "MAIN.12" gives Submodel "MAIN." and
                                    ' NodeNo 12. With no dot, IndexOf is -1, so Submodel is empty
                                    ' and the whole ID goes to CInt.
                                    .Submodel = capN(i).Substring(0, capN(i).IndexOf(".") + 1)
                                    .NodeNo = CInt(capN(i).Substring(capN(i).IndexOf(".") + 1))
                                    .CapValue = capV(i)
                                End With
                            Next

                            'This ensures there are no undimensioned elements at the end of the Arrays
                            While IsNothing(tmmConI(tmmConI.GetUpperBound(0)))
                                ' Trailing Nothing entries are trimmed so the search and the
                                ' comparisons below never meet an empty tail. Only the end is
                                ' trimmed, not gaps in the middle.
                                ReDim Preserve tmmConI(tmmConI.GetUpperBound(0) - 1)
                            End While
                            While IsNothing(tmmConJ(tmmConJ.GetUpperBound(0)))
                                ReDim Preserve tmmConJ(tmmConJ.GetUpperBound(0) - 1)
                            End While

                            'Ok, we have our list of conductors from the radks and our list of conductors from the
                            'subNetwork.  Let's go through the list of conductors pulled from the subNetwork finding
                            'each of their associate values from the radk file object created above.  When we get a match,
                            'set the .RadkValue of the object in the Radk arraylist to the .CondR of the object in the
                            'subNetwork arrayList.
                            Dim indexI As Integer
                            Dim Temp_i, Temp_j As String
                            For i As Integer = 0 To coverGlobals.CoverData.Radks.tmmConductors.Count - 1
                                Temp_i = coverGlobals.CoverData.Radks.tmmConductors(i).SubmodelI.Trim & coverGlobals.CoverData.Radks.tmmConductors(i).NodeI
                                Temp_j = coverGlobals.CoverData.Radks.tmmConductors(i).SubmodelJ.Trim & coverGlobals.CoverData.Radks.tmmConductors(i).NodeJ
                                indexI = Common.BinarySearch(Temp_i, tmmConI, 0, -1, 0, -1)
                                If indexI = -1 Then Stop
                                'This should go backwards in case there are conductors in both subtraction and addition cases
                                If indexI > 0 Then
                                    Do While tmmConI(indexI - 1) = tmmConI(indexI)
                                        indexI -= 1
                                        If indexI <= 0 Then Exit Do
                                    Loop
                                End If
                                While Not (tmmConI(indexI) = Temp_i AndAlso tmmConJ(indexI) = Temp_j AndAlso CInt(tmmConN(indexI)) = coverGlobals.CoverData.Radks.tmmConductors(i).CondNo)
                                    If tmmConI(indexI) <> Temp_i Then Exit While
                                    If indexI >= tmmConI.GetUpperBound(0) Then Exit While
                                    indexI += 1
                                End While
                                If tmmConI(indexI) = Temp_i AndAlso tmmConJ(indexI) = Temp_j And CInt(tmmConN(indexI)) = coverGlobals.CoverData.Radks.tmmConductors(i).CondNo Then
                                    'ok, we found a match
                                    tmmObject.tmmConductors(tmmConT(indexI)).CondType = "Rk"
                                    tmmObject.tmmConductors(tmmConT(indexI)).CondValue = coverGlobals.CoverData.Radks.tmmConductors(i).CondValue
                                End If
                            Next
                        End If
                    End If
                Else
                    GC.Collect()
                    tmmObject.SortOnNodeIJ(True, True)
                End If

                IsRunning = True
                'POSSIBLE RACE CONDITION DETECTED HERE
                tmmObject.WriteToBinaryFile(CoverFilename, If(CoverFilename <> "" AndAlso fso.FileExists(CoverFilename), fso.GetFile(CoverFilename).Size, 0), Nothing, Nothing, FormOutput, Status, Progress, False, False)
                IsRunning = False
            End If
            'coverGlobals.CoverData has no further use at this time and can be cleared out
            'POSSIBLE: REMOVE TMM if not required.
            If OptimizePerformanceforNetwork = False Then
                tmmObject = New ThermalModel
                GC.Collect()  'Force clean up
            End If
        End If

        If ProcessEnvHeats Then

            If EnvHeatFile <> "" AndAlso fso.FileExists(EnvHeatFile) Then

                coverGlobals.CoverData.EnvHeats = New tarpSession.tarpDataSetCollection.tarpDataSet
                With coverGlobals.CoverData.EnvHeats

                    .SourceFile = EnvHeatFile
                    stream = Common.OpenStreamReader(.SourceFile, True, True, True)
                    ' Detection here starts from the FileType found for the output file. Each
                    ' guard skips banners of that same family. For example, after a "C&R_OUT"
                    ' output file, the C&R banners in this file do not match and the scan moves
                    ' on.
                    For lineNo = 1 To 500
                        Dim sLine As String = stream.ReadLine
                        If IsNothing(sLine) Then Exit For

                        If sLine Like "*EUROPEAN  SPACE  AGENCY*" And Not FileType Like "ESA*" Then
                            FileType = "ESABLK"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf Trim(sLine) Like "*'85 (SINDA '85)*" And Not FileType Like "C&R_OUT*" Then
                            FileType = "C&R_OUT"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf Trim(sLine) Like "*S I N D A / F L U I N T*" And Not FileType Like "C&R_OUT*" Then
                            FileType = "C&R_OUT"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf Trim(sLine) Like "*Cullimore and Ring Technologies, Inc.*" And Not FileType Like "C&R_OUT*" Then
                            FileType = "C&R_OUT"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf (sLine Like "*J.D.GASKI SINDA/G*" Or sLine Like "*GASKI SINDA/G*") And Not FileType Like "SINDA/G*" Then
                            FileType = "SINDA/G"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf Trim(sLine) Like "-99999*" And Not FileType Like "TMG*" Then
                            FileType = "TMG"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf Trim(sLine) Like "Options for run:*" And Not FileType Like "TMG-G*" And Not FileType Like "TMG-Q REPF*" Then
                            FileType = "TMG"
                            .SourceParameter = "G"
                            Exit For
                        ElseIf Trim(sLine) Like "Thermal Analysis Kit*" And Not FileType Like "TAK-*" Then
                            FileType = "TAK"
                            .SourceParameter = "T"
                            Exit For
                        ElseIf Trim(sLine) = "C ***************** HEATRATE ARRAY DATA *****************" And Not FileType Like "TSS-*" Then
                            FileType = "TSS"
                            .SourceParameter = "Q"
                            Exit For
                        ElseIf Trim(sLine) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not FileType Like "DESKTOP-*" Then
                            FileType = "DESKTOP"
                            .SourceParameter = "Q"
                            Exit For
                        End If
                    Next
                    If lineNo = 501 Then MsgBox("Format could not be identified")
                    stream.Close()

                    .NoNodes = 0
                    .NoTimesteps = 0
                    ' Forced to "Q" whatever detection set; only FileType carries over from the
                    ' scan.
                    .SourceParameter = "Q"
                    .SourceFile = EnvHeatFile
                    .SourceFormat = FileType
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    If .NoNodes <> 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, False, Nothing)
                        FileWritten = True  'Ensures that if heat load file (later) is opened this file handle is reset
                    End If
                    IsRunning = False

                End With

            End If
        End If

        'Needed because tmmObject is nowhere else in the subroutine: Even though the radks object was
        'not dimensioned here, it was taken care of in the above code
        If ProcessRadks Then

            ' Radks are written on their own only when there is no usable network input file.
            ' Otherwise they were merged into the network conductors as "Rk" above.
            If RadkFile <> "" AndAlso fso.FileExists(RadkFile) AndAlso (inputFile = "" OrElse Not fso.FileExists(inputFile)) Then

                coverGlobals.CoverData.Radks = New ThermalModel
                coverGlobals.CoverData.Radks.FileName = RadkFile
                coverGlobals.CoverData.Radks.FileType = FileType
                coverGlobals.CoverData.Radks.ReadRadkFile(FormOutput, Status, Progress)
                IsRunning = True
                'POSSIBLE RACE CONDITION DETECTED HERE
                coverGlobals.CoverData.Radks.WriteRadksToBinaryFile(CoverFilename, If(CoverFilename <> "" AndAlso fso.FileExists(CoverFilename), fso.GetFile(CoverFilename).Size, 0), FormOutput, Status, Progress)
                IsRunning = False

            End If
        End If

        'Basically, we want to calculate how much the backload is for the nodes of interest and output them
        'to the TARP-type data file.
        If ProcessBackloads Or ProcessSinks Then

            Dim backloadObject As New tarpSession.tarpBackloadCollection.tarpBackload
            Dim newDataSet As New tarpSession.tarpDataSetCollection.tarpDataSet

            'backloadObject will hold the stefanBoltzman and tempOffset for each model
            'If >0.000 and/or <1.00, they get calculated for generic models
            If IsNumeric(txtSigma) Then
                backloadObject.StefanBoltzman = CSng(txtSigma)
            Else
                ' The default is the Stefan-Boltzmann constant in SI units, 5.67e-8 W/(m²·K⁴),
                ' used when the text is not numeric.
                backloadObject.StefanBoltzman = CSng(0.0000000567)
            End If
            If IsNumeric(txtToffset) Then
                backloadObject.TempOffset = CSng(txtToffset)
            Else
                'Assumes temps are in Kelvin
                backloadObject.TempOffset = CSng(273.15)
            End If


            'the backloadObject will hold the temperature data read in from the temperature file, radks number,
            'radk versus cond, environmental heats, etc.  It will also hold information on backload
            'new data calculations, mainly the 'qn' and 'qa' values

            'temperature data
            With backloadObject
                .SheetName = "BL"
                ' Backloads take the temperature source file and format from Temps, so
                ' temperatures must have been read earlier in this call.
                .TempFilename = coverGlobals.CoverData.Temps.SourceFile
                .TempFormat = coverGlobals.CoverData.Temps.SourceFormat
                .TempDataSet.SourceFile = coverGlobals.CoverData.Temps.SourceFile
                .TempDataSet.SourceFormat = coverGlobals.CoverData.Temps.SourceFormat
                .TempDataSet.SourceParameter = "T"
                .TempDataSet.SheetName = "BL"

                'POSSIBLE PROBLEM: Add additional option in GetCSVData to only get the nodes and timesteps of interest
                'POSSIBLE PROBLEM: Add multi-threading to increase speed of reading data.
                IsRunning = True
                ' Only node and timestep lists are read here, not the values.
                .TempDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, FormOutput, Status, Progress, False, "")
                IsRunning = False
                ' A sorted copy is built only when the read did not supply one. Nodes are ordered
                ' by number, then by string.
                If IsNothing(.TempDataSet.NodeListSorted) Then
                    ReDim .TempDataSet.NodeListSorted(.TempDataSet.NodeList.GetUpperBound(0))
                    For i As Integer = 0 To .TempDataSet.NoNodes - 1
                        .TempDataSet.NodeListSorted(i) = .TempDataSet.NodeList(i)
                    Next
                    Common.QuickSort(.TempDataSet.NodeListSorted, 0, .TempDataSet.NodeListSorted.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "CreateFile:BL", False)  'A faster method is not needed since this doesn't get done very much
                End If

                'This is an array of nodes which have backload information.  It is sorted, which is important
                'so when we get the temperature data from the temperature file we know it is sorted
                ReDim .BLNodes(.TempDataSet.NoNodes - 1)
                For i As Integer = 0 To .TempDataSet.NoNodes - 1
                    .BLNodes(i) = .TempDataSet.NodeListSorted(i)
                Next

                'The radk data is combined into a single TMM object and dealt with accordingly.
                .RadkFilename = RadkFile
                .RadkFormat = "Desktop"

                'heat rate data: we need to deal with all three flows here: incident flow (on), reflected flow (off/Ref), and absorbed flow; source labeled as FromOn and Absorbed and FromOff
                .HeatRateFilename1 = EnvHeatFile
                ' A detected format of the form "X-Y" is cut to "X". A bare "-" or a result with
                ' no dash halts at Stop.
                .HeatRateFormat1 = Common.AutoDetermineFormat(.HeatRateFilename1, "")
                If .HeatRateFormat1 = "-" Then
                    Stop
                Else
                    If .HeatRateFormat1.IndexOf("-") <> -1 Then
                        .HeatRateFormat1 = .HeatRateFormat1.Substring(0, .HeatRateFormat1.IndexOf("-"))
                    Else
                        Stop
                    End If
                End If

                ' Backloads are read back from this same scratch path below, so the two must stay
                ' the same.
                .OutputFilename = IO.Path.Combine(COVeRScratchDirectory, "Temp.bl")
                .OutputFormat = coverGlobals.CoverData.Temps.SourceFormat
                .IgnoreSelfView = False
                IsRunning = True
                .Calculate(FormOutput, Status, Progress)
                IsRunning = False
                'Zero Eq Sinks are allowed in TMM

            End With

            'Upon completion of the calculations, copy the output to the local output file
            If ProcessBackloads Then

                IsRunning = True
                backloadObject.OutputBackload()
                IsRunning = False

                ' The Backloads data set is reused if it already exists, while EqSinks is always
                ' replaced.
                If IsNothing(coverGlobals.CoverData.Backloads) Then coverGlobals.CoverData.Backloads = New tarpSession.tarpDataSetCollection.tarpDataSet
                With coverGlobals.CoverData.Backloads
                    .SourceFile = IO.Path.Combine(COVeRScratchDirectory, "Temp.bl")
                    .SourceFormat = "TARP"
                    .SourceParameter = "BL"
                    .SheetName = "Backloads"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    If .NoNodes <> 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, Nothing)
                        FileWritten = True
                    End If
                    IsRunning = False
                End With

            End If
            If ProcessSinks Then

                IsRunning = True
                backloadObject.OutputEqSinks()
                IsRunning = False
                coverGlobals.CoverData.EqSinks = New tarpSession.tarpDataSetCollection.tarpDataSet
                With coverGlobals.CoverData.EqSinks
                    ' Sinks are read from "Temp.snk" in the scratch folder. Only the backload
                    ' output path is set above.
                    .SourceFile = IO.Path.Combine(COVeRScratchDirectory, "Temp.snk")
                    .SourceFormat = "TARP"
                    .SourceParameter = "Sink"
                    .SheetName = "Sinks"
                    IsRunning = True
                    .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "")
                    If .NoNodes <> 0 Then
                        .WriteDataToBINFile(CoverFilename, FileWritten, FormOutput, Status, Progress, True, Nothing)
                        FileWritten = True
                    End If
                    IsRunning = False
                End With

            End If
        End If

        ' Groups are reset at the end, so the next run starts without the groups loaded from this
        ' GroupFile.
        coverGlobals.CoverData.Groups = New tarpSession.tarpGroupCollection
    End Sub

End Class
End Namespace
