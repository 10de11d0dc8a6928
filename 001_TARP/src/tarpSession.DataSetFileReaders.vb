' Loads a data set's per-node values and timesteps from its source file into the data set's shared
' node, timestep and data arrays. GetCSVData is the entry point. It chooses a reader by
' SourceFormat: a walk over binary blocks, ReadTARPArrayFile, ReadDelimitedFile, or the
' line-by-line text parser ReadDataAlternate. Afterwards it rebuilds the output timestep selection
' and the steady state and last-cycle markers from NoTimesteps and TimeSteps, which every reader
' must set first. The two table readers collect a names-by-times table and pass it to
' StoreNodeTable, which keeps every node as varying data. ReadDataAlternate instead builds
' per-submodel ID and value lists, splits nodes into constant and varying ones, sorts them and
' flattens them into the same arrays.
Namespace TARP
    Partial Public Class tarpSession
        Inherits Control

        Partial Public Class tarpDataSetCollection
            Inherits CollectionBase

            Partial Public Class tarpDataSet
                ''' <summary>
                ''' Parses a text output listing line by line. PROBLEM TIME lines set the current
                ''' time, SUBMODEL NAME lines set the current submodel, section titles set the node
                ''' type, and node lines whose letter matches the search character give values. The
                ''' first timestep creates each submodel's ID and data lists. Later timesteps either
                ''' confirm a node's constant value or turn it into a varying series. At the end,
                ''' slots are trimmed, IDs and submodels are sorted, and everything is flattened
                ''' into the node, constant and varying arrays.
                ''' </summary>
                Public Function ReadDataAlternate(Optional ByRef DataToGet As ValidData = ValidData.AllData, Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As StatusBar = Nothing, Optional ByRef Progress As ProgressBar = Nothing, Optional ByRef FilterSubmodels As String = "")
                    Dim FSO As New Common.FSO2
                    ' Any run-time error from here on jumps to ErrTrap, including a CInt or CSng
                    ' on a malformed value or a header without the expected "=" or "VS.". The
                    ' shared arrays then keep whatever was filled before the error.
                    On Error GoTo ErrTrap

                    Dim i%, j%
                    Dim NodeTypeI As Byte
                    Dim SubmodelHeaderName$, SubmodelHeaderNameCopy$, LastSubmodelName$
                    Dim GlobalNodeCounter&
                    Dim NonConvergedSolutions$
                    Dim ParsedString$()
                    Dim NodeCounter%
                    Dim DataState$, LastDataState$
                    Dim SolutionType$, LastSolutionType$
                    Dim IterationsI%, LastIterationsI%
                    Dim TimeofInterest!, LastDataTime!, LocalVSPseudotime!, LastVSData!
                    Dim RedimTime&, ParseNodeDataTime&, NodeLoopTime&, ProblemTimeDataTime&, IterationCountDataTime&, SubmodelDataTime&
                    Dim HoldData As Byte
                    Dim InitialTime$, LastDataTimeString$, LastVS$, IterationCount$
                    Dim NumberofIterationsInteger%
                    Dim TimingString$
                    Dim PercentStep As Byte
                    Dim PercentComplete&, FileLength&, CharsRead&
                    Dim ThisStreamReader As StreamReaderPlus
                    Dim CurrentSearchCharacter$
                    Dim DataNext As Boolean
                    Dim TestString$, LastString$
                    Dim NextSubmodelSlot%
                    Dim TimerStart&, TimerEnd&
                    Dim Tiempo As Long = Now.Ticks
                    Dim VSPseudoTime$ = "-99999.0"
                    Dim VSSolution$ = "-99999.0"
                    Dim ProblemType$ = "None"
                    Dim NumberofIterations$ = CStr(-99999)

                    ' Progress is used without a null check, so a caller passing FormOutput True
                    ' must also pass a ProgressBar; Status may be Nothing only for this first
                    ' block.
                    If FormOutput Then
                        If Not IsNothing(Status) Then
                            Select Case DataToGet
                                Case ValidData.AllData
                                    Status.Panels(0).Text = SheetName & ":Getting Data"
                                Case ValidData.NodesAndTimestepsOnly
                                    Status.Panels(0).Text = "Getting Nodes/Timesteps for " & SheetName
                                Case ValidData.NodesOnly
                                    Status.Panels(0).Text = "Getting Nodes for " & SheetName
                                Case ValidData.TimestepsOnly
                                    Status.Panels(0).Text = "Getting Timesteps for " & SheetName
                            End Select
                            Status.Panels(2).Text = "0%"
                        End If
                        Progress.Value = 0
                        Progress.Visible = True
                        ' DoEvents lets pending UI events run before IsRunning is read. When it is
                        ' False, the function returns before any data set field is reset.
                        Application.DoEvents()
                        If Not tarpGlobals.IsRunning Then
                            If Not IsNothing(tarpGlobals.LogStream) Then
                                tarpGlobals.LogStream.WriteLine("User Cancelled operation")
                            End If
                            Exit Function
                        End If
                    End If

                    ' Both counts start at zero, so NoTimesteps = 1 in the loop always means the
                    ' first timestep found in this file.
                    NoTimesteps = 0
                    NoNodes = 0

                    PercentStep = 5
                    ProblemType = ""
                    VSSolution = ""
                    VSPseudoTime = ""
                    NumberofIterations = ""
                    TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Verifying source file exists"
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(TimingString)
                    End If

                    If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)
                    ' These three checks return before the file is opened, leaving every array
                    ' from a previous read untouched.
                    If Not FSO.FileExists(SourceFile) Then
                        MsgBox("Dataset File " & SourceFile & " not found for " & SheetName)
                        Exit Function
                    End If
                    If SourceFormat = "" Then
                        MsgBox("No SourceFormat defined for " & SheetName)
                        Exit Function
                    End If
                    If SourceParameter = "" Then
                        MsgBox("No SourceParameter defined for " & SheetName)
                        Exit Function
                    End If

                    TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening TextStream"
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(TimingString)
                    End If
                    If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)
                    ThisStreamReader = OpenStreamReader(SourceFile, True, True, True)
                    If IsNothing(ThisStreamReader) Then MsgBox(SourceFile & " not found for DataSet " & SheetName) : Exit Function
                    ' FileLength is in bytes, matching the stream position kept in CharsRead, so
                    ' their ratio gives the read fraction for the progress bar.
                    FileLength = FSO.GetFile(ThisStreamReader.Filename).Size
                    CharsRead = 0
                    PercentComplete = 5
                    TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": TextStream Opened"
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(TimingString)
                    End If
                    If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)
                    TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Search Character"
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(TimingString)
                    End If
                    If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)

                    ' Node data is used only when the line's one-letter state equals this string.
                    ' For "C&R_OUT", SourceParameter therefore has to be exactly T, Q, G or C.
                    CurrentSearchCharacter = SourceParameter
                    If (SourceFormat = "ESABLK" Or SourceFormat = "ESATBL") And CurrentSearchCharacter = "Q" Then CurrentSearchCharacter = "Q[RAISE]"
                    If SourceFormat = "ESABLK" And CurrentSearchCharacter = "G" Then CurrentSearchCharacter = "G[LR]"

                    TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Entering Main Loop"
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(TimingString)
                    End If
                    If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)

                    TimerStart = Now.Ticks
                    ' Starting capacities are 301 submodel slots and 101 timesteps; both grow by
                    ' 100 when full.
                    ReDim Submodels(300), TimeSteps(100)
                    TimerEnd = Now.Ticks
                    RedimTime += (TimerEnd - TimerStart)
                    ' Slot 0 is a blank placeholder that is never filled; real submodels start at
                    ' slot 1. NextSubmodelSlot always points one past the slot being filled.
                    NextSubmodelSlot = 1
                    Submodels(0) = New SubmodelData
                    Submodels(0).SubmodelName = ""
                    DataNext = True

                    If FormOutput Then Status.Panels(0).Text = SheetName & ":Processing File..."

                    Dim EndTime&, ParseStart&, NodeLoopStart&, TypeStart&
                    Dim OverallTime As Long = Now.Ticks
                    Dim FoundData As Boolean
                    Dim DataValue!
                    Do
                        TypeStart = Now.Ticks
                        TestString = ThisStreamReader.ReadLine : LastString = TestString
                        ' A Nothing line marks the end of the stream and is the only normal way
                        ' out of the loop.
                        If IsNothing(TestString) Then Exit Do
                        ' The bytes the reader has taken from the file, whatever its line ends.
                        ' CharsRead only feeds the progress estimate.
                        CharsRead = ThisStreamReader.BaseStream.Position
                        TestString = TestString.Trim
                        'Check for and read node data first, so as to minimize number of "if data"
                        DataNext = False
                        ' Every line the chain below handles starts with one of these letters. T,
                        ' Q, G and C open node data lines. The other letters open the headers
                        ' SUBMODEL NAME, PROBLEM TIME, NUMBER OF ITERATIONS, the node and
                        ' conductor section titles, and the solution type words. Any other line
                        ' skips all further tests.
                        If TestString.Length >= 1 Then
                            Select Case TestString.Substring(0, 1)
                                Case "T", "Q", "G", "C", "S", "F", "D", "A", "B", "H", "L", "R", "N", "P"
                                    DataNext = True
                            End Select
                        End If
                        If SourceFormat = "C&R_OUT" And DataNext Then
                            FoundData = False
                            ParseStart = Now.Ticks
                            ' HoldData is 1 only when this line is a node data line. It is cleared
                            ' per line because DataState keeps its value from earlier lines, and
                            ' it also gates the progress update at the end of the loop.
                            HoldData = 0
                            'check if there is data on the line that starts with T, Q, G, or C and a "=" sign after the node number
                            If TestString.Length < 10 Then GoTo NotANewDataSet
                            If TestString.Substring(0, 1) = "T" Then
                                ' A data line has its letter, then either a 6-character node
                                ' number with "=" at position 7 (e.g. "T   101= 20.5 ...") or an
                                ' 8-character number with "=" at position 9.
                                If ((TestString.Substring(7, 1)) = "=" And IsNumeric(TestString.Substring(1, 6))) Or
                                   ((TestString.Substring(9, 1)) = "=" And IsNumeric(TestString.Substring(1, 8))) Then
                                    HoldData = 1
                                    DataState = "T"
                                End If
                            ElseIf TestString.Substring(0, 1) = "Q" Then
                                If ((TestString.Substring(7, 1)) = "=" And IsNumeric(TestString.Substring(1, 6))) Or
                                   ((TestString.Substring(9, 1)) = "=" And IsNumeric(TestString.Substring(1, 8))) Then
                                    HoldData = 1
                                    DataState = "Q"
                                End If
                            ElseIf TestString.Substring(0, 1) = "G" Then
                                If ((TestString.Substring(7, 1)) = "=" And IsNumeric(TestString.Substring(1, 6))) Or
                                   ((TestString.Substring(9, 1)) = "=" And IsNumeric(TestString.Substring(1, 8))) Then
                                    HoldData = 1
                                    DataState = "G"
                                End If
                            ElseIf TestString.Substring(0, 1) = "C" Then
                                If ((TestString.Substring(7, 1)) = "=" And IsNumeric(TestString.Substring(1, 6))) Or
                                   ((TestString.Substring(9, 1)) = "=" And IsNumeric(TestString.Substring(1, 8))) Then
                                    HoldData = 1
                                    DataState = "C"
                                End If
                            End If
NotANewDataSet:
                            ParseNodeDataTime += (Now.Ticks - ParseStart)
                            TimerStart = Now.Ticks
                            ' A line counts only if it matched a node pattern and its letter is
                            ' the requested one. Header lines fall to the ElseIf chain below.
                            If HoldData And DataState = CurrentSearchCharacter Then
                                NodeLoopStart = Now.Ticks
                                'This checks if it is time to change independent variable or time and sets FoundData= True if it is
                                If LastDataTime <> TimeofInterest Or LastIterationsI <> IterationsI Or LastSolutionType <> SolutionType Then
                                    ' TimeSteps grows in steps of 100, so its upper bound can
                                    ' exceed NoTimesteps - 1; NoTimesteps is the real count.
                                    If NoTimesteps > TimeSteps.GetUpperBound(0) Then ReDim Preserve TimeSteps(NoTimesteps + 100)
                                    TimeSteps(NoTimesteps) = CStr(TimeofInterest)
                                    NoTimesteps += 1
                                    FoundData = True
                                    LastDataState = DataState
                                    LastIterationsI = IterationsI
                                    LastDataTime = TimeofInterest
                                    LastVSData = LocalVSPseudotime
                                    LastSolutionType = SolutionType
                                    ' The submodel that follows starts a new block even when it is
                                    ' the one the last timestep ended with.
                                    LastSubmodelName = ""
                                End If

                                ' The switch to a new submodel slot waits for the first matching
                                ' data line after a SUBMODEL NAME header or a new timestep. A
                                ' submodel with no matching data lines therefore gets no slot.
                                If LastSubmodelName <> SubmodelHeaderNameCopy And DataState = CurrentSearchCharacter Then
                                    ' While the first timestep is being read, leaving a submodel
                                    ' trims its lists to the GlobalNodeCounter entries it
                                    ' received. For example, 250 IDs give lists with bounds 0 to
                                    ' 249.
                                    If NoTimesteps = 1 And NextSubmodelSlot > 1 Then
                                        TimerStart = Now.Ticks
                                        ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter - 1)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter - 1)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter - 1))
                                        TimerEnd = Now.Ticks
                                        RedimTime += (TimerEnd - TimerStart)
                                    End If
                                    LastSubmodelName = SubmodelHeaderNameCopy
                                    ' A header with the first submodel's name marks the start of
                                    ' the next output block. NextSubmodelSlot goes back to 2 so slot 1
                                    ' takes the data. After that each new submodel only advances
                                    ' NextSubmodelSlot, so later blocks must list submodels in the same
                                    ' order as the first block or values land in the wrong slot.
                                    If Not IsNothing(Submodels(1)) AndAlso SubmodelHeaderNameCopy = Submodels(1).SubmodelName Then
                                        ' At the start of the second timestep, the last submodel
                                        ' of the first block has not been trimmed by the step
                                        ' above, because no further submodel change followed it.
                                        ' It is trimmed here before the counters go back to slot
                                        ' 1.
                                        If NoTimesteps = 2 Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter - 1)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter - 1)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter - 1))
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        End If
                                        NextSubmodelSlot = 2
                                        GlobalNodeCounter = 0
                                    Else
                                        GlobalNodeCounter = 0
                                        ' Submodels gains 100 more slots when the next one would
                                        ' fall past its end.
                                        If NextSubmodelSlot > Submodels.GetUpperBound(0) Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(Submodels.GetUpperBound(0) + 100)
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        End If
                                        ' Only the first timestep creates slots. Later timesteps
                                        ' only advance NextSubmodelSlot over the slots created
                                        ' then.
                                        If NoTimesteps = 1 Then
                                            Submodels(NextSubmodelSlot) = New SubmodelData
                                            With Submodels(NextSubmodelSlot)
                                                .SubmodelName = SubmodelHeaderName
                                                ' When SourceParameter starts with G, the lists
                                                ' start with 10001 entries; otherwise they start
                                                ' with 1001. Both grow further below.
                                                If SourceParameter.Substring(0, 1) = "G" Then
                                                    TimerStart = Now.Ticks
                                                    .IDList = New String(10000) {}
                                                    .IDIndexList = New String(10000) {}
                                                    .DataList = New SubmodelData.Data(10000) {}
                                                    TimerEnd = Now.Ticks
                                                    RedimTime += (TimerEnd - TimerStart)
                                                Else
                                                    TimerStart = Now.Ticks
                                                    .IDList = New String(1000) {}
                                                    .IDIndexList = New String(1000) {}
                                                    .DataList = New SubmodelData.Data(1000) {}
                                                    TimerEnd = Now.Ticks
                                                    RedimTime += (TimerEnd - TimerStart)
                                                End If
                                                .NoConstantIDs = 0
                                                .NoVaryingIDs = 0
                                            End With
                                        End If
                                        ' The slot being filled is always NextSubmodelSlot - 1.
                                        NextSubmodelSlot += 1
                                        GlobalNodeCounter = 0
                                    End If
                                End If

                                If DebugDataset And TimingString <> "Found Data Line" Then
                                    MsgBox("Found Data Line")
                                End If
                                TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Found Data Line"

                                ' The node loop reads ParsedString(1) to ParsedString(NodeCounter
                                ' - 1). Setting NodeCounter to 0 makes it add nothing, so
                                ' TimestepsOnly, and NodesOnly after the first timestep, record
                                ' timesteps without values.
                                If DataToGet <> ValidData.TimestepsOnly And DataToGet <> ValidData.NodesOnly Then
                                    ParsedString = Common.ParseString(TestString, CurrentSearchCharacter, NodeCounter, True)
                                Else
                                    If DataToGet = ValidData.NodesOnly And NoTimesteps = 1 Then
                                        ParsedString = Common.ParseString(TestString, CurrentSearchCharacter, NodeCounter, True)
                                    Else
                                        NodeCounter = 0
                                    End If
                                End If

                                ' Before writing this line's items, the current slot's three lists
                                ' grow if they could overflow. The step grows with the current
                                ' size: a bound of 1000 to 9999 adds 1000 past GlobalNodeCounter,
                                ' and a bound of 10000 or more adds 10000. A trimmed list below
                                ' 1000 is reset to a bound of 1000.
                                If NextSubmodelSlot > 1 Then
                                    If GlobalNodeCounter + NodeCounter > Submodels(NextSubmodelSlot - 1).IDList.GetUpperBound(0) Then
                                        ' The largest thresholds are tested first, so only one
                                        ' branch runs and it uses the biggest step the current
                                        ' size allows.
                                        If Submodels(NextSubmodelSlot - 1).IDList.GetUpperBound(0) >= 10000000 Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter + 10000000)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter + 10000000)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter + 10000000))
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        ElseIf Submodels(NextSubmodelSlot - 1).IDList.GetUpperBound(0) >= 1000000 Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter + 1000000)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter + 1000000)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter + 1000000))
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        ElseIf Submodels(NextSubmodelSlot - 1).IDList.GetUpperBound(0) >= 100000 Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter + 100000)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter + 100000)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter + 100000))
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        ElseIf Submodels(NextSubmodelSlot - 1).IDList.GetUpperBound(0) >= 10000 Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter + 10000)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter + 10000)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter + 10000))
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        ElseIf Submodels(NextSubmodelSlot - 1).IDList.GetUpperBound(0) >= 1000 Then
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(CInt(GlobalNodeCounter + 1000)), Submodels(NextSubmodelSlot - 1).IDIndexList(CInt(GlobalNodeCounter + 1000)), Submodels(NextSubmodelSlot - 1).DataList(CInt(GlobalNodeCounter + 1000))
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        Else
                                            TimerStart = Now.Ticks
                                            ReDim Preserve Submodels(NextSubmodelSlot - 1).IDList(1000), Submodels(NextSubmodelSlot - 1).IDIndexList(1000), Submodels(NextSubmodelSlot - 1).DataList(1000)
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                        End If
                                    End If
                                End If
                                'Dimension each data point as a data object, if it doesn't exist
                                For i = 1 To NodeCounter - 1
                                    'Find new nodes in submodel
                                    Submodels(NextSubmodelSlot - 1).IDList(GlobalNodeCounter) = CStr(CInt(ParsedString(i).Substring(0, ParsedString(i).IndexOf("=")).Trim))
                                    ' IDIndexList records each ID's position in DataList. IDList
                                    ' is sorted later while DataList keeps its original order, so
                                    ' this index is what links them back together.
                                    Submodels(NextSubmodelSlot - 1).IDIndexList(GlobalNodeCounter) = CStr(GlobalNodeCounter)
                                    DataValue = CSng(ParsedString(i).Substring(ParsedString(i).IndexOf("=") + 1).Trim)

                                    ' The first timestep stores the value as ConstantData, with
                                    ' the node type from the latest section title.
                                    If NoTimesteps = 1 Then
                                        Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter) = New SubmodelData.Data
                                        Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).ConstantData = DataValue
                                        Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).IDType = NodeTypeI
                                    ElseIf DataToGet = ValidData.AllData Then
                                        'Fill in new timestep(s)
                                        If Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).ConstantData = DataValue AndAlso IsNothing(Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData) Then
                                        ElseIf Not Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).ConstantData = DataValue And
                                               IsNothing(Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData) Then
                                            TimerStart = Now.Ticks
                                            ReDim Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData(NoTimesteps + 100)
                                            TimerEnd = Now.Ticks
                                            RedimTime += (TimerEnd - TimerStart)
                                            For j = 0 To NoTimesteps
                                                Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData(j) = Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).ConstantData
                                            Next
                                            'set the value to the non-constant value in the correct timestep
                                            Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData(NoTimesteps) = DataValue
                                        Else
                                            ' Once a node is varying, each later value goes
                                            ' straight to its timestep slot, growing the array by
                                            ' 100 when needed.
                                            If NoTimesteps > Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData.GetUpperBound(0) Then
                                                TimerStart = Now.Ticks
                                                ReDim Preserve Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData(NoTimesteps + 100)
                                                TimerEnd = Now.Ticks
                                                RedimTime += (TimerEnd - TimerStart)
                                            End If
                                            Submodels(NextSubmodelSlot - 1).DataList(GlobalNodeCounter).VaryingData(NoTimesteps) = DataValue
                                        End If
                                    End If
                                    ' GlobalNodeCounter runs across all lines of one submodel and
                                    ' is reset when a submodel or a timestep starts.
                                    GlobalNodeCounter += 1
                                Next i
                                NodeLoopTime += (Now.Ticks - NodeLoopStart)
                            ElseIf TestString.Length > 14 AndAlso TestString.Substring(0, 15) = "SUBMODEL NAME =" Then
                                TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Found Submodel Name"
                                If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)
                                'we have a new Submodel
                                SubmodelHeaderName = TestString.Substring(TestString.IndexOf("=") + 1).Trim
                                SubmodelHeaderNameCopy = SubmodelHeaderName
                                SubmodelDataTime += (Now.Ticks - TimerStart)
                            ElseIf (TestString.Length > 5 AndAlso TestString = "STDSTL") Or
                                   TestString = "FASTIC" Or TestString = "FWDBCK" Or
                                   TestString = "FORWRD" Or TestString = "STEADY" Or
                                   TestString = "TRANSIENT" Then

                                ' A change of solution type also starts a new timestep at the next
                                ' wanted data line.
                                SolutionType = TestString

                            ElseIf TestString.Length > 14 AndAlso TestString.Substring(0, 15) = "DIFFUSION NODES" Then

                                ' The node type set by a section title applies to every data line
                                ' until the next title. "RADIATIVE" and "RADIATION" titles give
                                ' the same type.
                                NodeTypeI = Common.CellTypes.DiffusionNodes

                            ElseIf TestString.Length > 15 AndAlso TestString.Substring(0, 16) = "ARITHMETIC NODES" Then

                                NodeTypeI = Common.CellTypes.ArithmeticNodes

                            ElseIf TestString.Length > 13 AndAlso TestString.Substring(0, 14) = "BOUNDARY NODES" Then

                                NodeTypeI = Common.CellTypes.BoundaryNodes

                            ElseIf TestString.Length > 12 AndAlso TestString.Substring(0, 12) = "HEATER NODES" Then

                                NodeTypeI = Common.CellTypes.HeaterNodes

                            ElseIf TestString.Length > 16 AndAlso TestString.Substring(0, 17) = "LINEAR CONDUCTORS" Then

                                NodeTypeI = Common.CellTypes.LinearConductors

                            ElseIf TestString.Length > 19 AndAlso TestString.Substring(0, 20) = "RADIATIVE CONDUCTORS" Then

                                NodeTypeI = Common.CellTypes.RadiationConductors

                            ElseIf TestString.Length > 19 AndAlso TestString.Substring(0, 20) = "RADIATION CONDUCTORS" Then

                                NodeTypeI = Common.CellTypes.RadiationConductors

                            ElseIf TestString.Length > 11 AndAlso TestString.Substring(0, 12) = "PROBLEM TIME" Then
                                TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Found Problem Time"
                                ' ProblemType is set only by iteration count lines. Before the
                                ' first of those, a problem time is treated as the initial one.
                                If IsNothing(ProblemType) Then ProblemType = "Initial"
                                If ProblemType = "" Then ProblemType = "Initial"

                                If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)
                                If ProblemType = "TR" Or 1 Then
                                    LastDataTimeString = VSSolution
                                    LastVS = VSPseudoTime
                                    ' "PROBLEM TIME = 100.0 VS. X = 99.0" gives TimeofInterest 100
                                    ' and LocalVSPseudotime 99. The text after the second "=" is
                                    ' the pseudo time. The text before "VS.", less one character
                                    ' and trimmed, is the solution time.
                                    VSSolution = TestString.Substring(TestString.IndexOf("=") + 1)
                                    VSPseudoTime = VSSolution.Substring(VSSolution.IndexOf("=") + 1)
                                    VSSolution = VSSolution.Substring(0, VSSolution.IndexOf("VS.") - 1).Trim
                                End If

                                TimeofInterest = CSng(VSSolution)
                                LocalVSPseudotime = CSng(VSPseudoTime)
                                ProblemTimeDataTime += (Now.Ticks - TimerStart)
                            ElseIf TestString.Length > 19 AndAlso TestString.Substring(0, 20) = "NUMBER OF ITERATIONS" Then
                                TimingString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Found Iteration Count"
                                If DebugDataset And Not IsNothing(tarpGlobals.LogStream) Then tarpGlobals.LogStream.Write(TimingString)
                                InitialTime = ProblemType
                                If TestString.IndexOf("NLOOPS") <> -1 Then
                                    ProblemType = "SS"
                                ElseIf TestString.IndexOf("NLOOPT") <> -1 Then
                                    ProblemType = "TR"
                                Else
                                    ProblemType = "Initial"
                                End If
                                IterationCount = NumberofIterations
                                NumberofIterations = TestString.Substring(TestString.IndexOf("=") + 1)
                                NumberofIterations = NumberofIterations.Substring(0, NumberofIterations.IndexOf("VS.") - 1).Trim
                                NumberofIterationsInteger = CInt(TestString.Substring(TestString.IndexOf("NLOOP") + 7).Trim)
                                IterationsI = CInt(NumberofIterations)

                                If Common.IsNumericPlus(CStr(NumberofIterationsInteger)) AndAlso Common.IsNumericPlus(NumberofIterations) Then
                                    ' An iteration count equal to the limit is taken as not
                                    ' converged. The message names SubmodelHeaderName, the most recent
                                    ' SUBMODEL NAME seen, and for transients the latest problem
                                    ' time.
                                    If CLng(NumberofIterations) = NumberofIterationsInteger Then
                                        If ProblemType = "TR" Then
                                            NonConvergedSolutions = NonConvergedSolutions & vbNewLine & "Solution did not converge at " & VSSolution & " for Submodel " & SubmodelHeaderName
                                        ElseIf ProblemType = "SS" Then
                                            NonConvergedSolutions = NonConvergedSolutions & vbNewLine & "Solution did not converge at steady-state for Submodel " & SubmodelHeaderName
                                        ElseIf ProblemType = "Initial" Then
                                            NonConvergedSolutions = NonConvergedSolutions & vbNewLine & "Solution did not converge at first timestep for Submodel " & SubmodelHeaderName
                                        End If
                                    End If
                                End If
                                IterationCountDataTime += (Now.Ticks - TimerStart)
                            End If
                        End If

                        'Update Progress Bar and Status Bar
                        If FormOutput And HoldData Then
                            If CharsRead / FileLength * 100 > PercentComplete + 2 Then
                                PercentComplete += 5
                                Progress.Value = PercentComplete
                                Status.Panels(2).Text = PercentComplete & "%"
                            End If
                        End If
                    Loop
                    ThisStreamReader.Close()
                    OverallTime = Now.Ticks - OverallTime
                    ' Drop unused capacity, keeping slots 0 to NextSubmodelSlot - 1, including placeholder
                    ' slot 0.
                    ReDim Preserve Submodels(NextSubmodelSlot - 1)
                    ' SubmodelList and SubmodelIndexes get one entry per kept slot, including the
                    ' blank slot 0.
                    ReDim SubmodelList(NextSubmodelSlot - 1), SubmodelIndexes(NextSubmodelSlot - 1)
                    If FormOutput Then Status.Panels(0).Text = SheetName & ":Sorting Nodes in Submodels..."

                    NoNodes = 0
                    Dim GrandTotal As Integer = 0, LogicalSumL As Integer = 0

                    Dim UnsortedIDs As Boolean
                    Dim LogicalConstantNodeCounter%, LogicalVaryingNodeCounter%
                    ' Each slot is trimmed, its constant and varying nodes are counted, and its
                    ' IDs are sorted if needed. Slot 0 has a blank name, so it adds zero counts
                    ' but still gets an entry in SubmodelList.
                    For i = 0 To Submodels.GetUpperBound(0)
                        UnsortedIDs = False
                        LogicalConstantNodeCounter = 0
                        LogicalVaryingNodeCounter = 0
                        If Submodels(i).SubmodelName <> "" Then
                            For j = 0 To Submodels(i).IDList.GetUpperBound(0)
                                ' The first Nothing ID marks the end of the used entries.
                                ' Everything from there on is spare capacity from growth and is
                                ' cut off.
                                If IsNothing(Submodels(i).IDList(j)) Then
                                    ReDim Preserve Submodels(i).IDList(j - 1), Submodels(i).IDIndexList(j - 1), Submodels(i).DataList(j - 1)
                                    Exit For
                                End If
                                If Not UnsortedIDs And j > 1 Then
                                    If CInt(Submodels(i).IDList(j - 1)) > CInt(Submodels(i).IDList(j)) Then UnsortedIDs = True
                                End If
                                ' A node is varying exactly when it has a VaryingData array, which
                                ' is created only when a value differs from its first one.
                                If IsNothing(Submodels(i).DataList(j).VaryingData) Then
                                    LogicalConstantNodeCounter += 1
                                Else
                                    LogicalVaryingNodeCounter += 1
                                End If
                            Next
                        End If
                        Submodels(i).NoConstantIDs = LogicalConstantNodeCounter
                        Submodels(i).NoVaryingIDs = LogicalVaryingNodeCounter
                        GrandTotal += LogicalConstantNodeCounter
                        LogicalSumL += LogicalVaryingNodeCounter
                        NoNodes += Submodels(i).NoConstantIDs + Submodels(i).NoVaryingIDs
                        SubmodelList(i) = Submodels(i).SubmodelName
                        SubmodelIndexes(i) = i

                        If Submodels(i).SubmodelName <> "" Then
                            ' j reaches the upper bound + 1 only when every ID is at least the one
                            ' before it. Otherwise IDList is sorted numerically, with IDIndexList
                            ' carried along. IDs 1, 5, 3 become 1, 3, 5 with indexes 0, 2, 1.
                            For j = 1 To Submodels(i).IDList.GetUpperBound(0)
                                If CInt(Submodels(i).IDList(j - 1)) > CInt(Submodels(i).IDList(j)) Then Exit For
                            Next
                            If j <> Submodels(i).IDList.GetUpperBound(0) + 1 Then
                                Call Common.QuickSort(Submodels(i).IDList, 0, Submodels(i).IDList.GetUpperBound(0), True, Common.CompareOptions.LongThenString,
                                    Submodels(i).IDIndexList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                            End If
                        End If
                        ' The bar here shows the share of submodel slots processed, not the file
                        ' position.
                        If FormOutput And Submodels.GetUpperBound(0) > 0 Then
                            Progress.Value = CInt(i / Submodels.GetUpperBound(0) * 100)
                            Status.Panels(2).Text = CStr(CInt(i / Submodels.GetUpperBound(0) * 100)) & "%"
                        End If
                    Next i
                    ' Submodel names are sorted, with their slot numbers carried in
                    ' SubmodelIndexes. The flattening below walks submodels in name order through
                    ' these slot numbers.
                    Call Common.QuickSort(SubmodelList, 0, SubmodelList.GetUpperBound(0), True, Common.CompareOptions.LongThenString,
                        SubmodelIndexes, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                    ReDim Preserve NodeList(NoNodes - 1), NodeListSorted(NoNodes - 1), NodeTypeList(NoNodes - 1), NodeTypes(NoNodes - 1),
                        NodeNosI(NoNodes - 1), NodeSubmodelsI(NoNodes - 1)

                    ' VaryingData is two-dimensional, indexed by varying node and then by
                    ' timestep, counted from 0. With no varying or no constant nodes, the arrays
                    ' are made empty rather than left from a previous read.
                    If LogicalSumL > 0 Then
                        ReDim VaryingNodeList(LogicalSumL - 1), VaryingNodeIndexes(LogicalSumL - 1), VaryingData(
                            LogicalSumL - 1, NoTimesteps - 1)
                    Else
                        ReDim VaryingNodeList(-1), VaryingNodeIndexes(-1), VaryingData(-1, -1)
                    End If
                    If GrandTotal > 0 Then
                        ReDim ConstantNodeList(GrandTotal - 1), ConstantNodeIndexes(GrandTotal - 1), ConstantData(GrandTotal - 1)
                    Else
                        ReDim ConstantNodeList(-1), ConstantNodeIndexes(-1), ConstantData(-1)
                    End If

                    'Repopulate the node lists from the submodels that will have been
                    'sorted based on node number
                    Dim LogicalConstantCounterL As Integer = 0, LogicalVaryingCounterL As Integer = 0
                    'i is index for submodels
                    For i = 0 To SubmodelList.GetUpperBound(0)
                        With Submodels(SubmodelIndexes(i))
                            'j is pointer for nodes in submodel
                            For j = 0 To .NoConstantIDs + .NoVaryingIDs - 1
                                NodeList(LogicalConstantCounterL + LogicalVaryingCounterL) = .SubmodelName & "." & .IDList(j).ToString
                                NodeListSorted(LogicalConstantCounterL + LogicalVaryingCounterL) = .SubmodelName & "." & .IDList(j).ToString
                                NodeTypes(LogicalConstantCounterL + LogicalVaryingCounterL) = .DataList(CInt(.IDIndexList(j))).IDType
                                NodeNosI(LogicalConstantCounterL + LogicalVaryingCounterL) = CInt(.IDList(j))
                                ' SubmodelList is already sorted here, so a binary search for the
                                ' name gives the submodel's position in it.
                                NodeSubmodelsI(LogicalConstantCounterL + LogicalVaryingCounterL) = Common.BinarySearch(
                                    .SubmodelName,
                                    SubmodelList, 0, -1, 0, -1)
                                ' Node types are also kept as one-letter codes; a type outside
                                ' these cases leaves the entry empty.
                                Select Case .DataList(CInt(.IDIndexList(j))).IDType
                                    Case Common.CellTypes.DiffusionNodes
                                        NodeTypeList(LogicalConstantCounterL + LogicalVaryingCounterL) = "D"
                                    Case Common.CellTypes.ArithmeticNodes
                                        NodeTypeList(LogicalConstantCounterL + LogicalVaryingCounterL) = "A"
                                    Case Common.CellTypes.BoundaryNodes
                                        NodeTypeList(LogicalConstantCounterL + LogicalVaryingCounterL) = "B"
                                    Case Common.CellTypes.HeaterNodes
                                        NodeTypeList(LogicalConstantCounterL + LogicalVaryingCounterL) = "H"
                                    Case Common.CellTypes.LinearConductors
                                        NodeTypeList(LogicalConstantCounterL + LogicalVaryingCounterL) = "L"
                                    Case Common.CellTypes.RadiationConductors
                                        NodeTypeList(LogicalConstantCounterL + LogicalVaryingCounterL) = "R"
                                End Select

                                If IsNothing(.DataList(CInt(.IDIndexList(j))).VaryingData) Then
                                    ConstantNodeIndexes(LogicalConstantCounterL) = LogicalConstantCounterL
                                    ConstantNodeList(LogicalConstantCounterL) = .SubmodelName & "." & .IDList(j).ToString
                                    ConstantData(LogicalConstantCounterL) = .DataList(CInt(.IDIndexList(j))).ConstantData
                                    LogicalConstantCounterL += 1
                                Else
                                    VaryingNodeIndexes(LogicalVaryingCounterL) = LogicalVaryingCounterL
                                    VaryingNodeList(LogicalVaryingCounterL) = .SubmodelName & "." & .IDList(j).ToString
                                    ' VaryingData of a node holds timestep k at index k, from 1,
                                    ' while the shared table is 0-based, hence column k - 1.
                                    For k As Int32 = 1 To NoTimesteps
                                        VaryingData(LogicalVaryingCounterL, k - 1) = .DataList(CInt(.IDIndexList(j))).VaryingData(k)
                                    Next
                                    LogicalVaryingCounterL += 1
                                End If
                            Next
                        End With
                    Next
                    ' Every timestep is marked for output. The flag array follows TimeSteps'
                    ' allocated size, which can be longer than NoTimesteps.
                    ReDim OutputTimeStepsBool(TimeSteps.GetUpperBound(0))
                    For i = 0 To TimeSteps.GetUpperBound(0)
                        OutputTimeStepsBool(i) = True
                    Next
                    EndTime = Now.Ticks

                    Exit Function
ErrTrap:
                    ' The reader is closed only if it was opened. The message is the only report
                    ' of the failure, since the function returns no value.
                    If Not IsNothing(ThisStreamReader) Then ThisStreamReader.Close()
                    MsgBox("Error in ReadDataAlternate:" & Err.Description)
                    Exit Function
                End Function

                ''' <summary>
                ''' Reads SourceFile into the data set according to SourceFormat: "COVER" files
                ''' through the binary block readers (the first block of SourceParameter), "TARP"
                ''' backload and sink files (.bl, .snk), delimited tables ("CSV", "SPACE", "TAB"
                ''' and their transposed "_TR" forms, one row per node after a header of
                ''' timesteps) and every other format through ReadDataAlternate. An output
                ''' timestep selection made before the read that still covers every timestep read
                ''' is kept; otherwise every timestep is output. The steady state index and the
                ''' last cycle are set when neither was chosen before. OutputToLogStream and
                ''' StatusListBox are handed to the binary reader.
                ''' </summary>
                Public Sub GetCSVData(Optional ByVal DataToGet As ValidData = ValidData.AllData, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal OutputToLogStream As Boolean = False, Optional ByVal FilterSubmodels As String = "", Optional ByVal StatusListBox As Object = Nothing)
                    ' SavedOutput keeps the selection made before the read. Readers give
                    ' OutputTimeStepsBool a new array with ReDim, so this reference still holds
                    ' the old flags.
                    Dim SavedOutput() As Boolean = OutputTimeStepsBool, i As Integer
                    Dim Wanted As String, Location As Long, FileLength As Long, BlockType As Integer, fs As IO.FileStream

                    If OutputToLogStream AndAlso Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading " & SourceParameter & " (" & SourceFormat & ") from " & SourceFile)
                    End If
                    Select Case SourceFormat.ToUpper
                        Case "COVER"
                            ' Blocks follow one another; the type byte of each is read first, a
                            ' network block is stepped over and a byte above 16 ends the walk.
                            Wanted = SourceParameter
                            ' The length is read once up front. The stream is then reopened for
                            ' each block because the block readers take the file name and an
                            ' offset.
                            fs = New IO.FileStream(SourceFile, IO.FileMode.Open, IO.FileAccess.Read)
                            FileLength = fs.Length
                            fs.Close()
                            Do While Location < FileLength
                                fs = New IO.FileStream(SourceFile, IO.FileMode.Open, IO.FileAccess.Read)
                                fs.Position = Location
                                BlockType = fs.ReadByte
                                fs.Close()
                                If BlockType < 0 Or BlockType > 16 Then Exit Do
                                If BlockType = BFDataId.BF_Network Or BlockType = BFDataId.BF_Macros Then
                                    ' The skipped block's header reader returns that block's
                                    ' length, which moves Location to the next block.
                                    Location += New ThermalModel().ReadHeaderFromBinaryFile(SourceFile, Location)
                                    Continue Do
                                End If
                                ' Reading the header replaces SourceParameter with the block's
                                ' name. That is why it is compared with Wanted here and restored
                                ' after the loop.
                                ReadHeaderFromBINFile(SourceFile, Location)
                                If SourceParameter = Wanted Then
                                    ReadDataFromBINFile(SourceFile, Location, FormOutput, Status, Progress, OutputToLogStream, StatusListBox)
                                    Exit Do
                                End If
                                ' With the last argument True, the header read returns the size of
                                ' the block, so an unwanted block is stepped over.
                                Location += ReadHeaderFromBINFile(SourceFile, Location, True)
                            Loop
                            SourceParameter = Wanted
                        Case "TARP"
                            ReadTARPArrayFile()
                        Case "CSV", "SPACE", "TAB", "CSV_TR", "SPACE_TR", "TAB_TR"
                            ReadDelimitedFile()
                        Case Else
                            ' All other formats, "C&R_OUT" among them, go through the text parser
                            ' with the caller's options.
                            ReadDataAlternate(DataToGet, FormOutput, Status, Progress, FilterSubmodels)
                    End Select

                    ' The earlier selection is kept when it exists, has more than one entry and
                    ' covers every timestep just read. Ten saved flags with eight timesteps read
                    ' keep the first eight flags; with twelve timesteps read, the reader's
                    ' all-True flags stay.
                    If Not IsNothing(SavedOutput) AndAlso NoTimesteps > 0 AndAlso SavedOutput.GetUpperBound(0) >= NoTimesteps - 1 AndAlso SavedOutput.GetUpperBound(0) > 0 Then
                        ReDim Preserve OutputTimeStepsBool(Math.Max(OutputTimeStepsBool.GetUpperBound(0), NoTimesteps - 1))
                        For i = 0 To NoTimesteps - 1
                            OutputTimeStepsBool(i) = SavedOutput(i)
                        Next i
                    End If
                    ' OutputTimeSteps lists the flagged timesteps in order, as the session load
                    ' builds it.
                    NoOutputTimeSteps = 0
                    ' OutputTimeSteps is sized for every timestep (at least one entry); only its
                    ' first NoOutputTimeSteps entries are meaningful.
                    ReDim OutputTimeSteps(Math.Max(NoTimesteps - 1, 0))
                    For i = 0 To NoTimesteps - 1
                        If OutputTimeStepsBool(i) Then
                            OutputTimeSteps(NoOutputTimeSteps) = TimeSteps(i)
                            NoOutputTimeSteps += 1
                        End If
                    Next i
                    ' Without a steady state row or a whole cycle chosen before, both are found
                    ' as the backload scan finds them: going back from the last numeric time to
                    ' the first time lower than the one before it, to an SS row (the cycle starts
                    ' after it) or to an INITIAL row (the cycle starts on it).
                    If Not (SSIndex <> -1 Or LastCycleStart <> -1 And LastCycleEnd <> -1) Then
                        LastCycleStart = -1 : LastCycleEnd = -1
                        For i = NoTimesteps - 1 To 0 Step -1
                            If LastCycleEnd = -1 Then
                                ' A last timestep that is not numeric is itself taken as the
                                ' steady state row, and no cycle is set.
                                If Not IsNumericPlus(TimeSteps(i)) Then SSIndex = i : Exit For
                                LastCycleEnd = i
                            ElseIf LastCycleStart = -1 AndAlso IsNumericPlus(TimeSteps(i)) Then
                                ' At a row whose previous row is not numeric, the cycle start is
                                ' set only when i = 0. Otherwise the next step down meets that row
                                ' as SS or INITIAL and sets it there.
                                If i = 0 OrElse Not IsNumericPlus(TimeSteps(i - 1)) Then
                                    If i = 0 Then LastCycleStart = 0
                                ElseIf CSng(TimeSteps(i)) < CSng(TimeSteps(i - 1)) Then
                                    LastCycleStart = i
                                End If
                            ElseIf TimeSteps(i).ToUpper = "SS" Then
                                If LastCycleStart = -1 Then LastCycleStart = i + 1
                                SSIndex = i
                                Exit For
                            ElseIf TimeSteps(i).ToUpper = "INITIAL" Then
                                If LastCycleStart = -1 Then LastCycleStart = i
                                Exit For
                            End If
                        Next i
                    End If
                End Sub

                ''' <summary>
                ''' Reads a delimited table: the first row holds a label and the timesteps, each
                ''' further row a node and its values. In the "_TR" forms rows and columns are
                ''' swapped. A leading "=" on a value is dropped, and an empty or non-numeric cell
                ''' reads as 0.
                ''' </summary>
                Private Sub ReadDelimitedFile()
                    Dim Reader As StreamReaderPlus, LineIn As String, Delimiter As String, Transposed As Boolean
                    Dim Rows As New List(Of String()), i As Integer, j As Integer
                    Dim Names() As String, Times() As String, Values(,) As Single, Cell As String, Row() As String

                    Select Case SourceFormat.ToUpper
                        ' Anything other than tab or space formats, CSV included, splits on
                        ' commas.
                        Case "TAB", "TAB_TR" : Delimiter = vbTab
                        Case "SPACE", "SPACE_TR" : Delimiter = " "
                        Case Else : Delimiter = ","
                    End Select
                    Transposed = SourceFormat.ToUpper Like "*_TR"
                    Reader = OpenStreamReader(SourceFile, True, True, True)
                    If IsNothing(Reader) Then
                        MsgBox("Dataset File " & SourceFile & " not found for " & SheetName)
                        Exit Sub
                    End If
                    Do
                        LineIn = Reader.ReadLine
                        If IsNothing(LineIn) Then Exit Do
                        If LineIn.Trim = "" Then Continue Do
                        ' Space-separated rows drop empty entries, so runs of spaces count as one
                        ' separator. Other delimiters keep empty cells, which later read as 0.
                        If Delimiter = " " Then
                            Rows.Add(LineIn.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
                        Else
                            Rows.Add(Split(LineIn, Delimiter))
                        End If
                    Loop
                    Reader.Close()
                    ' A file with no non-blank lines returns here and leaves the data from any
                    ' earlier read in place.
                    If Rows.Count = 0 Then Exit Sub

                    ' For "Node,0,10,20" followed by "SUB.1,5,6,7", Names is {"SUB.1"}, Times is
                    ' {"0","10","20"} and Values(0, *) is 5, 6, 7. In the "_TR" form the first row
                    ' lists node names and each later row starts with a time.
                    If Transposed Then
                        ReDim Names(Rows(0).GetUpperBound(0) - 1), Times(Rows.Count - 2)
                    Else
                        ReDim Names(Rows.Count - 2), Times(Rows(0).GetUpperBound(0) - 1)
                    End If
                    ReDim Values(Names.GetUpperBound(0), Times.GetUpperBound(0))
                    For i = 0 To Names.GetUpperBound(0)
                        Names(i) = If(Transposed, Rows(0)(i + 1), Rows(i + 1)(0)).Trim
                    Next i
                    For j = 0 To Times.GetUpperBound(0)
                        Times(j) = If(Transposed, Rows(j + 1)(0), Rows(0)(j + 1)).Trim
                    Next j
                    ' A short row leaves its missing cells at 0.
                    For i = 0 To Names.GetUpperBound(0)
                        For j = 0 To Times.GetUpperBound(0)
                            If Transposed Then
                                Row = Rows(j + 1) : Cell = If(i + 1 <= Row.GetUpperBound(0), Row(i + 1), "")
                            Else
                                Row = Rows(i + 1) : Cell = If(j + 1 <= Row.GetUpperBound(0), Row(j + 1), "")
                            End If
                            ' TrimStart removes every leading "=", so "=5.0" and "==5.0" both read
                            ' as 5.0.
                            Cell = Cell.Trim.TrimStart("="c)
                            If IsNumericPlus(Cell) Then Values(i, j) = CSng(Cell)
                        Next j
                    Next i
                    StoreNodeTable(Names, Times, Values)
                End Sub

                ''' <summary>
                ''' Reads a backload (.bl, SourceParameter "BL") or equivalent sink (.snk, "Sink")
                ''' file as OutputBackload and OutputEqSinks write it: the "Backload" or "Eq Sink"
                ''' time array, one array per node ("... Array for Node SUB.12") and the steady
                ''' state lines of the IF(NSOL.LE.1) block, which become a first "SS" timestep.
                ''' Heat rate arrays in the file are skipped, and a node without a value reads 0.
                ''' A sink file's conductor sums become the nodes' weights (NodeWeighting).
                ''' </summary>
                Private Sub ReadTARPArrayFile()
                    Dim Reader As StreamReaderPlus, LineIn As String, Prefix As String, Comment As String
                    Dim TimeList As New List(Of String), Steady As New Dictionary(Of String, Single), Arrays As New Dictionary(Of String, List(Of Single))
                    Dim NodeOrder As New List(Of String), Current As List(Of Single) = Nothing, InSteady As Boolean, InTimes As Boolean
                    Dim Sums As New Dictionary(Of String, Single), InSums As Boolean, Fields() As String
                    Dim Item As String, NodeName As String, i As Integer, j As Integer, Offset As Integer
                    Dim Names() As String, Times() As String, Values(,) As Single

                    ' SourceParameter "Sink" selects the "Eq Sink" labels; any other value reads
                    ' the file as a backload.
                    Prefix = IIf(SourceParameter = "Sink", "Eq Sink", "Backload")
                    Reader = OpenStreamReader(SourceFile, True, True, True)
                    If IsNothing(Reader) Then
                        MsgBox("Dataset File " & SourceFile & " not found for " & SheetName)
                        Exit Sub
                    End If
                    Do
                        LineIn = Reader.ReadLine
                        If IsNothing(LineIn) Then Exit Do
                        ' Lines starting with C or M are comment or control lines. They end any
                        ' array being collected and switch the steady and sum sections on or off.
                        If LineIn.StartsWith("C") Or LineIn.StartsWith("M") Then
                            Current = Nothing : InTimes = False
                            ' The sum section starts at its title line and stays on through bare
                            ' "C" lines. Any other C or M line ends it.
                            InSums = LineIn.StartsWith("C Eq Sink Conductor Sums") Or (InSums And LineIn.Trim = "C")
                            If LineIn.StartsWith("C Steady State " & Prefix) Then InSteady = True
                            If LineIn.StartsWith("C Steady State HeatRates") Or LineIn Like "M*ELSE*" Then InSteady = False
                            If InSteady And LineIn.StartsWith("M") And LineIn.IndexOf("=") <> -1 Then
                                ' Backload lines name the node as SUB.Q12 (or Q12); sink lines
                                ' carry it after "$ Node".
                                If LineIn.IndexOf("$ Node ") <> -1 Then
                                    NodeName = LineIn.Substring(LineIn.IndexOf("$ Node ") + 7).Trim
                                Else
                                    ' "M   SUB.Q12 = 3.5" gives node "SUB.12", and "M Q12 = 3.5"
                                    ' gives "12". Text after "$" is cut from the value, and a
                                    ' repeated node keeps the last value.
                                    NodeName = LineIn.Substring(1, LineIn.IndexOf("=") - 1).Trim
                                    NodeName = If(NodeName.IndexOf(".Q") <> -1, NodeName.Replace(".Q", "."), NodeName.Substring(1))
                                End If
                                Item = LineIn.Substring(LineIn.IndexOf("=") + 1)
                                If Item.IndexOf("$") <> -1 Then Item = Item.Substring(0, Item.IndexOf("$"))
                                If IsNumericPlus(Item.Trim) Then
                                    Steady(NodeName) = CSng(Item.Trim)
                                    If Not NodeOrder.Contains(NodeName) Then NodeOrder.Add(NodeName)
                                End If
                            End If
                        ElseIf LineIn.IndexOf("= $") <> -1 Then
                            ' Array titles sit in the comment after "= $". Any title other than
                            ' the time array or a node array, such as a heat rate array, leaves
                            ' Current Nothing and InTimes False, so its numbers are ignored.
                            Comment = LineIn.Substring(LineIn.IndexOf("= $") + 3).Trim
                            Current = Nothing : InTimes = False
                            If Comment = Prefix & " Time Array" Then
                                ' A later time array replaces an earlier one instead of appending
                                ' to it.
                                TimeList.Clear()
                                InTimes = True
                            ElseIf Comment.StartsWith(Prefix & " Array for Node ") Then
                                ' " Array for Node " is 16 characters, so "Backload Array for Node
                                ' SUB.12" gives "SUB.12". A node array that appears again replaces
                                ' the earlier one.
                                NodeName = Comment.Substring(Prefix.Length + 16).Trim
                                Current = New List(Of Single)
                                Arrays(NodeName) = Current
                                If Not NodeOrder.Contains(NodeName) Then NodeOrder.Add(NodeName)
                            End If
                        ElseIf InSums Then
                            ' "-n, n, SUB.12, G": the conductor sum of the node's sink, its weight.
                            Fields = LineIn.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                            If Fields.Length >= 4 AndAlso IsNumericPlus(Fields(3)) Then Sums(Fields(2)) = CSng(Fields(3))
                        Else
                            ' Numbers go to the time list while a time array is open and to the
                            ' current node's array while one is open. Other numbers are dropped.
                            For Each Item In LineIn.Split(New Char() {","c, " "c}, StringSplitOptions.RemoveEmptyEntries)
                                If IsNumericPlus(Item) Then
                                    If InTimes Then TimeList.Add(Item)
                                    If Not IsNothing(Current) Then Current.Add(CSng(Item))
                                End If
                            Next
                        End If
                    Loop
                    Reader.Close()

                    ' With any steady values present, column 0 becomes the "SS" timestep and the
                    ' time array starts at column 1.
                    Offset = IIf(Steady.Count > 0, 1, 0)
                    ReDim Names(NodeOrder.Count - 1), Times(TimeList.Count + Offset - 1), Values(NodeOrder.Count - 1, TimeList.Count + Offset - 1)
                    If Offset = 1 Then Times(0) = "SS"
                    For j = 0 To TimeList.Count - 1
                        Times(j + Offset) = TimeList(j)
                    Next j
                    For i = 0 To NodeOrder.Count - 1
                        Names(i) = NodeOrder(i)
                        If Steady.ContainsKey(Names(i)) Then Values(i, 0) = Steady(Names(i))
                        If Arrays.ContainsKey(Names(i)) Then
                            ' Values beyond the number of times are dropped, and a shorter node
                            ' array leaves its last columns at 0.
                            For j = 0 To Math.Min(Arrays(Names(i)).Count, TimeList.Count) - 1
                                Values(i, j + Offset) = Arrays(Names(i))(j)
                            Next j
                        End If
                    Next i
                    StoreNodeTable(Names, Times, Values)
                    ' Sink weights follow VaryingNodeList, as the binary writer and the group
                    ' calculation take them.
                    ReDim NodeWeighting(Math.Max(NoNodes - 1, 0))
                    For i = 0 To NoNodes - 1
                        ' A node with no conductor sum, and every node of a backload file, gets
                        ' weight 0.
                        If Sums.ContainsKey(VaryingNodeList(i)) Then NodeWeighting(i) = Sums(VaryingNodeList(i))
                    Next i
                End Sub

                ''' <summary>
                ''' Fills the node lists, timesteps and data from one value row per node, every
                ''' node kept as varying data. NodeList keeps the order given; the sorted
                ''' VaryingNodeList maps to it through VaryingNodeIndexes.
                ''' </summary>
                Private Sub StoreNodeTable(ByVal Names() As String, ByVal Times() As String, ByVal Values(,) As Single)
                    ' SubmodelList keeps slot 0 blank, as ReadDataAlternate and the binary readers do.
                    Dim i As Integer, j As Integer, Submodels As New List(Of String) From {""}, Submodel() As String

                    ' An empty Names array gives NoNodes 0, and the node arrays are sized with an
                    ' upper bound of -1.
                    NoNodes = Names.GetUpperBound(0) + 1
                    NoTimesteps = Times.GetUpperBound(0) + 1
                    TimeSteps = Times
                    ReDim NodeList(NoNodes - 1), NodeListSorted(NoNodes - 1), NodeTypeList(NoNodes - 1), NodeTypes(NoNodes - 1), NodeNosI(NoNodes - 1), NodeSubmodelsI(NoNodes - 1), Submodel(NoNodes - 1)
                    ' No node here is constant, so the constant arrays are emptied rather than
                    ' left from a previous read.
                    ReDim ConstantNodeList(-1), ConstantNodeIndexes(-1), ConstantData(-1)
                    ReDim VaryingNodeList(NoNodes - 1), VaryingNodeIndexes(NoNodes - 1)
                    ' VaryingData takes the table as given, with rows in Names order, so
                    ' VaryingNodeIndexes must map sorted names back to these rows.
                    VaryingData = Values
                    For i = 0 To NoNodes - 1
                        NodeList(i) = Names(i)
                        NodeListSorted(i) = Names(i)
                        VaryingNodeList(i) = Names(i)
                        VaryingNodeIndexes(i) = i
                        ' "SUB.12" gives submodel SUB and node number 12; a bare number has no
                        ' submodel.
                        Submodel(i) = If(Names(i).IndexOf(".") = -1, "", Names(i).Substring(0, Names(i).IndexOf(".")))
                        If Not Submodels.Contains(Submodel(i)) Then Submodels.Add(Submodel(i))
                        ' The text after the last-found dot position (or the whole name, when
                        ' there is no dot) becomes the node number if numeric; otherwise NodeNosI
                        ' stays 0.
                        If IsNumericPlus(Names(i).Substring(Names(i).IndexOf(".") + 1)) Then NodeNosI(i) = CInt(Names(i).Substring(Names(i).IndexOf(".") + 1))
                    Next i
                    SubmodelList = Submodels.ToArray
                    If NoNodes > 0 Then
                        QuickSort(SubmodelList, 0, SubmodelList.GetUpperBound(0), True, CompareOptions.LongThenString, "StoreNodeTable", False)
                        For i = 0 To NoNodes - 1
                            ' After the names are sorted, each node's submodel index is its
                            ' position in the sorted list, with "" for nodes without a submodel.
                            NodeSubmodelsI(i) = Array.IndexOf(SubmodelList, Submodel(i))
                        Next i
                        QuickSort(NodeListSorted, 0, NoNodes - 1, True, CompareOptions.LongThenString, "StoreNodeTable", False)
                        ' VaryingNodeIndexes is sorted along with the names. Names "B.2", "A.1"
                        ' give VaryingNodeList "A.1", "B.2" and indexes 1, 0, which point back to
                        ' their NodeList and VaryingData rows.
                        QuickSort(VaryingNodeList, 0, NoNodes - 1, True, CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "StoreNodeTable", False)
                    End If
                    ' Every timestep starts marked for output; GetCSVData may then restore an
                    ' earlier selection.
                    ReDim OutputTimeStepsBool(NoTimesteps - 1)
                    For j = 0 To NoTimesteps - 1
                        OutputTimeStepsBool(j) = True
                    Next j
                End Sub
            End Class
        End Class
    End Class
End Namespace
