''' <summary>
''' Computes, for each node in BLNodes, the radiative backload heat from the conductors in the Radk
''' file and the temperature history. Optional Heat1/Heat2 heat rates are added, and the total is
''' converted to an equivalent sink temperature. Calculate must run before OutputBackload or
''' OutputEqSinks, because both read BLNodeList, BLValueList, SinkValueList, CondSums and
''' TempDataSet from it.
''' </summary>
Friend Class tarpBackload
    Public SheetName As String
    Public TempOffset As Single
    Public StefanBoltzman As Single
    Public StartingArrayNo As Long
    Public StartingCondNo As Long
    Public StartingNodeNo As Long
    ''' <summary>
    ''' Accepted range on read is 0 to 1. Values below 1 switch on the degraded-emissivity
    ''' correction in Calculate.
    ''' </summary>
    Public DegradedEmissivity As Single = 1.0F
    Public LowerTemperatureConstraint As Single
    Public BLNodes() As String 'User Entered Nodes to which Backload and/or Sink Temp should be applied
    Public DereferencedBLNodes() As String 'If Submodel Nodes are found, replace with Submodel-only Node
    Public IgnoreSelfView As Boolean = True 'This ignores conductors where both Nodes are in the BLNodelist
    Public IgnoreNodes() As String 'If this Node is in any Conductor entry, it will be ignored in the analysis
    Public UseTMMNodes() As String 'If this Node is in any Conductor entry, it will be included in the analysis
    Public RadkFilename As String 'Conductor File used to generate Backloads
    Public RadkFormat As String
    Public TempFormat As String
    Public TempFilename As String 'File containing Temperature History for Heat History calculation and Model Validation
    Public HeatRateFilename1 As String 'File containing Heat Rate History for results of Temp Filename For Model Validation
    Public HeatRateFormat1 As String 'Specifies Format of Radk and Temp Filenames
    Public HeatRateFilename2 As String 'File containing Heat Rate History for results of Temp Filename For Model Validation
    Public HeatRateFormat2 As String 'Specifies Format of Radk and Temp Filenames
    Public TMMFilename As String 'Name of TMM File (Matched to Temp Filename) for Model Validation
    Public TMMFormat As String 'TMM Filename Format
    Public OutputFilename As String 'Name of Output File Containing Generated Backloads: .bl and Equivalent Sink Temperatures: .sink
    Public OutputFormat As String
    Public ValidationFilename As String 'Name of File to hold Radk File Sorted for faster searching
    '+=+=+=+=+                                   +=+=+=+=+=+=+=+=+=+=+            Public Properties
    Public OutputBackloadToExcel As Boolean = False
    Public OutputSinksToExcel As Boolean = False
    Public UseT4Average As Boolean = True
    '+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+            Variables
    Private BLNodeList() As String 'Must match BLHeats Array    Holds List of Nodes for which Backloads are to be generated
    Private TempNodeList() As String 'Holds Temp'd Nodes for indexing
    Private BLHeats() As Single 'Holds Net Heat to Each Node
    ''' <summary>
    ''' Rows follow the sorted BLNodeList order. Columns are the selected time steps (the SS step
    ''' and the last cycle, in file order), not the dataset time step indices.
    ''' </summary>
    Private BLValueList(,) As Single 'Holds Backload Array Values (Node Heads, Conductor Sums)
    Private TempIndexList() As Single 'Holds indices for TempNodeList
    ''' <summary>
    ''' Same shape and order as BLValueList. It holds the total heat first, then the sink
    ''' temperature in user units.
    ''' </summary>
    Private SinkValueList(,) As Single 'Holds Equivalent Sink Values
    ''' <summary>
    ''' One conductance sum per BLNodeList position. A node whose sum is not positive gets no sink
    ''' node, conductor or array in OutputEqSinks.
    ''' </summary>
    Public CondSums() As Single 'Holds Sum of Conductor Values
    Private OutputList() As Object '=+=+=+ Output Section
    Private TimeArray1() As Single '=+=+=+ Output Section
    Private HeatArray1() As Single '=+=+=+ Output Section
    Private TimeArray2() As Single '=+=+=+ Output Section
    Private HeatArray2() As Single '=+=+=+ Output Section
    '+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+            Datasets
    ' TMM is needed for Mapping function, self-view determination (some validation information)
    '      and other usefule information for performing a 'sanity check' on the Model
    Private TMM As New ThermalModel
    Public TempDataSet As tarpDataSet 'Holds Temperature data from input SINDA File
    Public Heat1DataSet As tarpDataSet 'Holds Heat Rate data from input SINDA File
    Public Heat2DataSet As tarpDataSet 'Holds Heat Rate data from input SINDA File
    '+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+    Temperature and Heat Dataset Variables  Shortcut Variables
    Private SSIndex As Integer
    Private LastCycleStart As Integer
    Private LastCycleEnd As Integer

    ''' <summary>
    ''' Linear interpolation of a node's heat rate at TimeValue, in Heat1DataSet (Heat1 = True) or
    ''' Heat2DataSet.
    ''' </summary>
    Private Function InterpolateInHeatArray(ByVal NodeIndex As Integer, ByVal TimeValue As Single, Optional ByVal Heat1 As Boolean = True) As Single
        Dim Timestep As Long
        Dim B As Single
        Dim M As Single

        If Heat1 Then
            With Heat1DataSet
                ' Times beyond the last step are wrapped into one cycle, so the heat history is
                ' treated as repeating. For example, with a last time of 20, t = 25 is read at t =
                ' 5.
                If TimeValue > CSng(.TimeSteps(.NoTimesteps - 1)) Then
                    TimeValue = TimeValue Mod CSng(.TimeSteps(.NoTimesteps - 1))
                End If

                ' The search starts with the pair (0, 1) when index 0 is a time, else with the pair
                ' (1, 2), and passes over a pair whose two steps have the same time (a steady
                ' record before the transient one at that time).
                For Timestep = IIf(IsNumeric(.TimeSteps(0)), 1, 2) To .NoTimesteps - 1
                    If CSng(.TimeSteps(Timestep - 1)) <= TimeValue And CSng(.TimeSteps(Timestep)) >= TimeValue And CSng(.TimeSteps(Timestep - 1)) < CSng(.TimeSteps(Timestep)) Then
                        ' Example: times 10 and 20 with heats 5 and 9 give M = 0.4 and B = 9 - 0.4
                        ' * 20 = 1, so t = 15 returns 7.
                        M = (.GetDataPoint(NodeIndex, Timestep) - .GetDataPoint(NodeIndex, Timestep - 1)) / (CSng(.TimeSteps(Timestep)) - CSng(.TimeSteps(Timestep - 1)))
                        B = .GetDataPoint(NodeIndex, Timestep) - M * CSng(.TimeSteps(Timestep))
                        InterpolateInHeatArray = M * TimeValue + B
                        Exit Function
                    End If
                Next
                ' Reached only when no pair brackets the time. Once execution continues past Stop,
                ' the function returns 0.
                If Timestep = .NoTimesteps Then
                    Stop ' either this is an SS Timestep, or there are only two Timesteps: SS, FF, For which we can't interpolate
                End If
            End With
        Else
            With Heat2DataSet
                If TimeValue > CSng(.TimeSteps(.NoTimesteps - 1)) Then
                    TimeValue = TimeValue Mod CSng(.TimeSteps(.NoTimesteps - 1))
                End If

                For Timestep = IIf(IsNumeric(.TimeSteps(0)), 1, 2) To .NoTimesteps - 1
                    If .TimeSteps(Timestep - 1) <= TimeValue And .TimeSteps(Timestep) >= TimeValue And CSng(.TimeSteps(Timestep - 1)) < CSng(.TimeSteps(Timestep)) Then
                        M = (.GetDataPoint(NodeIndex, Timestep) - .GetDataPoint(NodeIndex, Timestep - 1)) / (CSng(.TimeSteps(Timestep)) - CSng(.TimeSteps(Timestep - 1)))
                        B = .GetDataPoint(NodeIndex, Timestep) - M * CSng(.TimeSteps(Timestep))
                        InterpolateInHeatArray = M * TimeValue + B
                        Exit Function
                    End If
                Next
                If Timestep = .NoTimesteps Then
                    Stop ' either this is an SS Timestep, or there are only two Timesteps: SS, FF, For which we can't interpolate
                End If
            End With
        End If
    End Function

    ''' <summary>
    ''' Defaults give Celsius input (offset 273.15) and SI sigma, and all numbering starts at 1.
    ''' </summary>
    Public Sub New()
        TempOffset = 273.15F 'Celcius
        StefanBoltzman = 5.67E-08

        ' Set to absolute zero in user units, so by default the constraint branch in Calculate
        ' stays off. It does not follow later changes to TempOffset.
        LowerTemperatureConstraint = -TempOffset
        StartingArrayNo = 1
        StartingCondNo = 1
        StartingNodeNo = 1

        ' The node lists are used from index 1 up; slot 0 is never read or written. ReDim (0)
        ' therefore means an empty list.
        ReDim BLNodes(0)
        ReDim DereferencedBLNodes(0)
        ReDim IgnoreNodes(0)
        ReDim UseTMMNodes(0)

        IgnoreSelfView = True

        TempFilename = ""
        TempFormat = ""

        HeatRateFilename1 = ""
        HeatRateFormat1 = ""

        HeatRateFilename2 = ""
        HeatRateFormat2 = ""

        RadkFilename = ""
        RadkFormat = ""

        OutputFilename = ""
        OutputFormat = ""

        '+=+=+=+=+   Datasets
        TempDataSet = New tarpDataSet
        ' TMM declared=dimensioned above. TMM is needed for mapping function, to determine self-view, valid nodes, etc
    End Sub

    ''' <summary>
    ''' Writes one [Backload] section. Every key written here must match a Case label in
    ''' ReadFromSession, or reading it back only shows an unknown-parameter message.
    ''' </summary>
    Public Sub WriteToSession(ByRef SessionTextStream As System.IO.StreamWriter)
        Dim Index As Integer
        Dim OutputString As String

        SessionTextStream.WriteLine("[Backload]")
        SessionTextStream.WriteLine("  SheetName=" & SheetName)
        OutputString = "  BLNodes="
        ' Starts at 1 because slot 0 of the list is unused.
        For Index = 1 To UBound(BLNodes)
            OutputString = OutputString & BLNodes(Index) & ","
        Next
        ' Drops the trailing comma. An empty list leaves "  BLNodes=" as it is, and that reads
        ' back as an empty list.
        If OutputString Like "*," Then OutputString = Mid(OutputString, 1, Len(OutputString) - 1)
        SessionTextStream.WriteLine(OutputString)
        SessionTextStream.WriteLine("  TempOffset=" & TempOffset)
        SessionTextStream.WriteLine("  StefanBoltzman=" & StefanBoltzman)
        SessionTextStream.WriteLine("  StartingArrayNo=" & StartingArrayNo)
        SessionTextStream.WriteLine("  StartingCondNo=" & StartingCondNo)
        SessionTextStream.WriteLine("  StartingNodeNo=" & StartingNodeNo)
        SessionTextStream.WriteLine("  DegradedEmissivity=" & DegradedEmissivity)
        SessionTextStream.WriteLine("  LowerTemperatureConstraint=" & LowerTemperatureConstraint)


        OutputString = "  IgnoreNodes="
        For Index = 1 To UBound(IgnoreNodes)
            OutputString = OutputString & IgnoreNodes(Index) & ","
        Next
        If OutputString Like "*," Then OutputString = Mid(OutputString, 1, Len(OutputString) - 1)
        SessionTextStream.WriteLine(OutputString)

        OutputString = "  UseTMMNodes="
        For Index = 1 To UBound(UseTMMNodes)
            OutputString = OutputString & UseTMMNodes(Index) & ","
        Next
        If OutputString Like "*," Then OutputString = Mid(OutputString, 1, Len(OutputString) - 1)
        SessionTextStream.WriteLine(OutputString)

        SessionTextStream.WriteLine("  IgnoreSelfView=" & IgnoreSelfView)
        SessionTextStream.WriteLine("  RadkFilename=" & RadkFilename)
        SessionTextStream.WriteLine("  RadkFormat=" & RadkFormat)
        SessionTextStream.WriteLine("  TempFilename=" & TempFilename)
        SessionTextStream.WriteLine("  TempFormat=" & TempFormat)
        SessionTextStream.WriteLine("  HeatRateFilename1=" & HeatRateFilename1)
        SessionTextStream.WriteLine("  HeatRateFormat1=" & HeatRateFormat1)
        SessionTextStream.WriteLine("  HeatRateFilename2=" & HeatRateFilename2)
        SessionTextStream.WriteLine("  HeatRateFormat2=" & HeatRateFormat2)
        SessionTextStream.WriteLine("  TMMFilename=" & TMMFilename)
        SessionTextStream.WriteLine("  TMMFormat=" & TMMFormat)
        SessionTextStream.WriteLine("  OutputFilename=" & OutputFilename)
        SessionTextStream.WriteLine("  OutputFormat=" & OutputFormat)
        SessionTextStream.WriteLine("  ValidationFilename=" & ValidationFilename)
        ' The key spelling differs from the field name. ReadFromSession matches this key, so both
        ' must change together.
        SessionTextStream.WriteLine("  OutputBackloadsToExcel=" & OutputBackloadToExcel)
        SessionTextStream.WriteLine("  OutputSinksToExcel=" & OutputSinksToExcel)
        SessionTextStream.WriteLine("  UseT^4Average=" & UseT4Average)
        ' The blank line ends the section: ReadFromSession stops at the first line without "=".
        SessionTextStream.WriteLine("")
    End Sub

    ''' <summary>
    ''' Reads key=value lines until end of file or a line without "=", which can be the blank line
    ''' WriteToSession writes or the next section header. Keys missing from the file keep their
    ''' current values.
    ''' </summary>
    Public Sub ReadFromSession(ByRef SessionTextStream As Common.StreamReaderPlus)
        Dim SessionLine As String
        Dim SessionVariable As String
        Dim SessionValue As String
        Dim ParsedValues() As String
        Dim ValuesSize As Integer
        Dim Index As Integer

        On Error GoTo ErrorHandler
        Do
            SessionLine = SessionTextStream.ReadLine

            If IsNothing(SessionLine) Then
                'End of File From Open Dialog Most Likely
                Exit Do
            End If
            If SessionLine.IndexOf("=") = -1 Then Exit Do
            ' The key is trimmed to remove the two-space indent, but the value is not, so spaces
            ' after "=" stay part of the value.
            SessionVariable = Trim(SessionLine.Substring(0, SessionLine.IndexOf("=")))
            ' A line with nothing after its first "=" gives an empty value instead of a Substring
            ' past the end of the line.
            If SessionLine.Substring(SessionLine.IndexOf("=") + 1) = "" Then
                SessionValue = ""
            Else
                SessionValue = SessionLine.Substring(SessionLine.IndexOf("=") + 1)
            End If

            Select Case SessionVariable
                Case "SheetName"
                    SheetName = SessionValue
                Case "TempOffset"
                    ' Non-numeric values fall back to the constructor default after a message;
                    ' reading continues.
                    If Not Common.IsNumericPlus(SessionValue) Then
                        MsgBox("Illegal value detected for Backload.TempOffset property: " & SessionValue & vbNewLine & "Defaulting to 273.15")
                        TempOffset = 273.15
                    Else
                        TempOffset = CSng(SessionValue)
                    End If
                Case "StefanBoltzman"
                    If Not Common.IsNumericPlus(SessionValue) Then
                        MsgBox("Illegal value detected for Backload.StefanBoltzman property: " & SessionValue & vbNewLine & "Defaulting to 5.67E-08")
                        StefanBoltzman = 5.67E-08
                    Else
                        StefanBoltzman = CSng(SessionValue)
                    End If
                Case "StartingArrayNo"
                    If Not Common.IsInteger(SessionValue) Then
                        MsgBox("Illegal value detected for Backload.StartingArrayNo property: " & SessionValue & vbNewLine & "Defaulting to 1")
                        StartingArrayNo = 1
                    Else
                        StartingArrayNo = CLng(SessionValue)
                    End If
                Case "StartingCondNo"
                    If Not Common.IsInteger(SessionValue) Then
                        MsgBox("Illegal value detected for Backload.StartingCondNo property: " & SessionValue & vbNewLine & "Defaulting to 1")
                        StartingCondNo = 1
                    Else
                        StartingCondNo = CLng(SessionValue)
                    End If
                Case "StartingNodeNo"
                    If Not Common.IsInteger(SessionValue) Then
                        MsgBox("Illegal value detected for Backload.StartingNodeNo property: " & SessionValue & vbNewLine & "Defaulting to 1")
                        StartingNodeNo = 1
                    Else
                        StartingNodeNo = CLng(SessionValue)
                    End If
                Case "DegradedEmissivity"
                    ' Values outside 0 to 1 are rejected as well as non-numeric ones. Both 0 and 1
                    ' are accepted.
                    If Not IsNumeric(SessionValue) OrElse (CSng(SessionValue) < 0 Or CSng(SessionValue) > 1) Then
                        MsgBox("Illegal value detected for Backload.DegradedEmissivity property: " & SessionValue & vbNewLine & "Defaulting to 1.0")
                        DegradedEmissivity = 1.0F
                    Else
                        DegradedEmissivity = CSng(SessionValue)
                    End If
                Case "LowerTemperatureConstraint"
                    If Not Common.IsNumericPlus(SessionValue) Then
                        MsgBox("Illegal value detected for Backload.LowerTemperatureConstraint property: " & SessionValue & vbNewLine & "Defaulting to -273.15")
                        LowerTemperatureConstraint = -273.15
                    Else
                        LowerTemperatureConstraint = CSng(SessionValue)
                    End If

                Case "IgnoreNodes"
                    If IsNothing(SessionValue) Then
                        ReDim IgnoreNodes(0)
                    ElseIf SessionValue = "" Then
                        ReDim IgnoreNodes(0)
                    Else
                        ' ParseString returns ValuesSize entries starting at 0. They are shifted
                        ' up by one so the list stays 1-based.
                        ParsedValues = Common.ParseString(SessionValue, ",", ValuesSize, True)
                        ReDim IgnoreNodes(ValuesSize)
                        For Index = 0 To ValuesSize - 1
                            IgnoreNodes(Index + 1) = ParsedValues(Index)
                        Next
                    End If
                Case "UseTMMNodes"
                    If IsNothing(SessionValue) Then
                        ReDim UseTMMNodes(0)
                    ElseIf SessionValue = "" Then
                        ReDim UseTMMNodes(0)
                    Else
                        ParsedValues = Common.ParseString(SessionValue, ",", ValuesSize, True)
                        ReDim UseTMMNodes(ValuesSize)
                        For Index = 0 To ValuesSize - 1
                            UseTMMNodes(Index + 1) = ParsedValues(Index)
                        Next
                    End If
                ' Implicit conversion from text. "True" and "False", as written by WriteToSession,
                ' convert; any other text raises an error that ends the read through ErrorHandler.
                Case "IgnoreSelfView" : IgnoreSelfView = SessionValue
                Case "BLNodes"
                    ' An empty value resets the list to no nodes instead of storing a parsed empty
                    ' entry.
                    ParsedValues = Common.ParseString(SessionValue, ",", ValuesSize, True)
                    If SessionValue <> "" Then
                        ReDim BLNodes(ValuesSize)
                        For Index = 0 To ValuesSize - 1
                            BLNodes(Index + 1) = ParsedValues(Index)
                        Next
                    Else : ReDim BLNodes(0)
                    End If
                Case "RadkFilename" : RadkFilename = SessionValue
                Case "RadkFormat" : RadkFormat = SessionValue

                Case "TempFilename" : TempFilename = SessionValue
                Case "TempFormat" : TempFormat = SessionValue

                Case "HeatRateFilename1" : HeatRateFilename1 = SessionValue
                Case "HeatRateFormat1" : HeatRateFormat1 = SessionValue
                Case "HeatRateFilename2" : HeatRateFilename2 = SessionValue
                Case "HeatRateFormat2" : HeatRateFormat2 = SessionValue

                Case "TMMFilename" : TMMFilename = SessionValue
                Case "TMMFormat" : TMMFormat = SessionValue

                Case "OutputFilename" : OutputFilename = SessionValue
                Case "OutputFormat" : OutputFormat = SessionValue

                Case "ValidationFilename" : ValidationFilename = SessionValue

                Case "OutputBackloadsToExcel" : OutputBackloadToExcel = SessionValue
                Case "OutputSinksToExcel" : OutputSinksToExcel = SessionValue

                Case "UseT^4Average" : UseT4Average = SessionValue
                ' Unknown keys are reported but do not stop the read.
                Case Else : MsgBox("Unknown parameter " & SessionVariable & " found.")
            End Select
        Loop
        Exit Sub

ErrorHandler:
        ' Any conversion error ends the read here. Fields set from earlier lines keep their new
        ' values, and later lines of the section are not read.
        MsgBox("Error occurred in tarpBackload.ReadFromSession" & vbNewLine & "Last line read was " & SessionLine & vbNewLine & Err.Description & vbNewLine & "Please contact Sample Vendor Support at support@vendor.example")
        Exit Sub
        Stop
        Resume
    End Sub


    ''' <summary>
    ''' Builds BLNodeList, CondSums, BLValueList and SinkValueList from the Radk, temperature and
    ''' heat files. Optionally it writes a validation table with one row per included conductor end.
    ''' </summary>
    Public Sub Calculate()
        Dim Line As String                      'used to read Radk
        Dim BLNodeListIndex As Integer          'holds index of I node in BLNodeList
        Dim BLNodeListIndexI As Integer          'holds index of I node in BLNodeList
        Dim BLNodeListIndexJ As Integer          'holds index of J node in BLNodeList
        Dim BLNodeListIndex2 As Integer         'indexing version of BLNodeListIndex
        Dim BLNodeCount As Integer              'holds size of BLNodeList when Nodes To List DeReference Routine
        Dim Sys As String                       ' System name for node for DeReferencing
        Dim InclusiveI As Boolean               ' Indicates that the conductor is added to Node I
        Dim InclusiveJ As Boolean               ' Indicates that the conductor is added to Node J
        Dim Node As Integer
        Dim NodeIndex As Integer
        Dim TimestepIndex As Integer
        Dim FSO As New Common.FSO2
        Dim NIndex As Integer 'Index for user-entered (expanded) node list (with dereferenced subs)
        Dim NName As String   'Holds User-entered node name to be dereferenced
        Dim InList As Boolean 'Indicates that the user-entered node already has been added to the dereferenced node list
        Dim Index As Integer
        Dim Index2 As Integer
        Dim RadkTempNum As Long
        Dim ValidationStreamWriter As Common.StreamWriterPlus
        Dim TimeIndex As Long
        Dim Inclusive As Boolean 'Indicates that this conductor should be included
        Dim ParsedValues() As String 'Holds Parsed Values if IncludeNodes names are separated by commas
        Dim ParsedValueSize As Integer
        Dim Submodel As String 'Holds Submodel name
        Dim NodeStr As String 'Holds combined node name (sub(optional).node
        Dim tmmConductor As ThermalModel.tmmConductorsCollection.tmmConductor 'Holds  TMM Conductor info
        Dim CondStr As String 'holds String date while reading List
        Dim SearchI As Integer 'Holds BinarySearch value for Submodel.NodeStr
        Dim SearchJ As Integer 'Holds BinarySearch value for Submodel.NodeStr
        Dim TimeVar As Single 'Holds Time-Interpolated value for a Given Node
        Dim CondValue As Single
        Dim CondSumIndex As Integer
        Dim ValidationStr As String
        Dim SinkIndex As Integer
        Dim BackloadIndex As Integer
        Dim SinkValue As Single
        Dim BackloadValue As Single
        Dim TempNodeIndexI As Integer
        Dim CheckSumIndex As Integer
        Dim TotalAverageT4 As Single

        '+=+=+=+=+=+=+=+=+=+       Check/DeReference nodes and collect nodes for calculating tmm conductor arrays for Validation summary
        On Error GoTo ErrorHandler
        FSO.CheckAlternateDirectories = True
        ' The 100 spare slots limit how often the list has to grow during de-duplication.
        ReDim DereferencedBLNodes(BLNodes.GetUpperBound(0) + 100)
        NIndex = 1 ' Index for DeReferencedBLNodeList  Starts at 1 and increases until No more nodes added
        For Index = 1 To BLNodes.GetUpperBound(0)
            NName = BLNodes(Index)
            InList = False
            If InList Then Continue For
            ' Searches the entries added so far. The loop leaves Index2 = NIndex + 1 only when no
            ' entry matched.
            For Index2 = 1 To NIndex
                If NName = DereferencedBLNodes(Index2) Then Exit For
            Next
            ' First occurrence only. For example, BLNodes 10, 20, 10 gives DereferencedBLNodes 10,
            ' 20.
            If Index2 = NIndex + 1 Then
                DereferencedBLNodes(NIndex) = NName
                NIndex += 1
                If NIndex > DereferencedBLNodes.GetUpperBound(0) Then ReDim Preserve DereferencedBLNodes(NIndex + 100)
            End If
        Next
        ' After this the upper bound equals the number of distinct nodes, and slot 0 stays unused.
        ReDim Preserve DereferencedBLNodes(NIndex - 1)

        '+=+=+=+=+=+ Load Data
        TempDataSet = New tarpDataSet
        ' New datasets and a new ThermalModel on every run, so data from a previous run is not
        ' reused.
        Heat1DataSet = New tarpDataSet
        Heat2DataSet = New tarpDataSet
        TMM = New ThermalModel

        '+=+=+=+ Loading Radk to get size of tmm Conductor Array
        If Not FSO.FileExists(RadkFilename) Then
            ' Both the Radk and the temperature file are required; no file is read or written
            ' before this check.
            MsgBox("Radk File: " & RadkFilename & " not found")
            Exit Sub
        End If
        If Not FSO.FileExists(TempFilename) Then
            MsgBox("Temperature File: " & TempFilename & " not found")
            Exit Sub
        End If
        ' The validation table is optional. If it cannot be opened, the calculation continues
        ' without it.
        If Not IsNothing(ValidationFilename) AndAlso ValidationFilename.Trim <> "" Then
            ValidationStreamWriter = Common.OpenStreamWriter(ValidationFilename, True, True)
            If IsNothing(ValidationStreamWriter) Then
                MsgBox("Error creating TextStream for creating Backloads:" & vbNewLine & ValidationFilename & vbNewLine & "Attempting to continue")
            End If
        End If

        '+=+=+=+    Load BLNode and CondSums Lists
        ReDim BLNodeList(DereferencedBLNodes.GetUpperBound(0) - 1)
        ' ReDim without Preserve sets every sum to 0, so sums from a previous run do not add in.
        ReDim CondSums(DereferencedBLNodes.GetUpperBound(0) - 1)
        ReDim BLHeats(DereferencedBLNodes.GetUpperBound(0) - 1)
        ' DereferencedBLNodes is 1-based and BLNodeList is 0-based.
        For Index = 1 To DereferencedBLNodes.GetUpperBound(0)
            BLNodeList(Index - 1) = DereferencedBLNodes(Index)
        Next
        ' Sorted because every lookup below uses BinarySearch on BLNodeList. From here on, all
        ' per-node arrays use the sorted position.
        Common.QuickSort(BLNodeList, 0, BLNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString)

        '++++++++++++++++++++++++++++++++++++++++++++++++++++    Generate BLValueList for Validation Summary Assistance

        Dim RadkStreamReader As Common.StreamReaderPlus = Common.OpenStreamReader(RadkFilename, True, True, True)

        If IsNothing(RadkStreamReader) Then
            MsgBox("Error creating TextStream for creating Backloads:" & vbNewLine & RadkFilename)
            Exit Sub
        End If
        Dim size1 As Single = FSO.GetFile(RadkStreamReader.Filename).Size
        Dim filepos As Single = 0
        Dim PctDone As Integer = 0
        Dim BLNodesHeaderIndex As Integer = 5
        'get CondValue for this Radk conductor
        Do
            ' Each conductor line adds one entry to TMM.tmmConductors. The entry is removed again
            ' below unless one of its ends is a backload node.
            Line = RadkStreamReader.ReadLine
            If IsNothing(Line) Then Exit Do
            filepos += Line.Length + 2

            ' "$" starts an inline comment in the Radk file.
            If Line.IndexOf("$") <> -1 Then Line = Line.Substring(0, Line.IndexOf("$"))
            ' Empty lines are skipped, and lines starting with C are comment lines.
            If Line.Length = 0 OrElse Line.Substring(0, 1).ToUpper = "C" Then Continue Do
            ' Only lines with exactly three commas are parsed as conductors.
            If Not Common.SubstringCount(Line, ",") = 3 Then Continue Do
            'Parse Line for Node names. Check for Subs
            TMM.GetConductor(Line, RadkStreamReader, "", "")
            Inclusive = False
            tmmConductor = TMM.tmmConductors(TMM.tmmConductors.Count - 1)
            ' A submodel read as "SUB." is stored as "SUB", so the node name rebuilds as "SUB.12",
            ' the form used in BLNodeList.
            If tmmConductor.SubmodelI.Length > 0 AndAlso tmmConductor.SubmodelI.Substring(tmmConductor.SubmodelI.Length - 1) = "." Then tmmConductor.SubmodelI = tmmConductor.SubmodelI.Substring(0, tmmConductor.SubmodelI.Length - 1)
            If tmmConductor.SubmodelJ.Length > 0 AndAlso tmmConductor.SubmodelJ.Substring(tmmConductor.SubmodelJ.Length - 1) = "." Then tmmConductor.SubmodelJ = tmmConductor.SubmodelJ.Substring(0, tmmConductor.SubmodelJ.Length - 1)
            ' A node with a submodel is looked up as "submodel.node". A node without one is looked
            ' up by its number alone.
            If Not tmmConductor.SubmodelI.Trim = "" Then
                CondStr = tmmConductor.SubmodelI & "." & tmmConductor.NodeI.ToString
                If Not Common.BinarySearch(CondStr, BLNodeList, CompareOptions.LongThenString, -1, 0) = -1 Then Inclusive = True
            Else
                If Not Common.BinarySearch(tmmConductor.NodeI, BLNodeList, CompareOptions.LongThenString, -1, 0) = -1 Then Inclusive = True
            End If
            If Not Inclusive Then
                If Not tmmConductor.SubmodelJ.Trim = "" Then
                    CondStr = tmmConductor.SubmodelJ & "." & tmmConductor.NodeJ.ToString
                    If Not Common.BinarySearch(CondStr, BLNodeList, CompareOptions.LongThenString, -1, 0) = -1 Then Inclusive = True
                Else
                    If Not Common.BinarySearch(tmmConductor.NodeJ, BLNodeList, CompareOptions.LongThenString, -1, 0) = -1 Then Inclusive = True
                End If
            End If
            tmmConductor = Nothing

            ' Keeps TMM limited to conductors that touch at least one backload node; the loop
            ' below relies on that.
            If Not Inclusive Then
                TMM.tmmConductors.RemoveAt(TMM.tmmConductors.Count - 1)
            End If
        Loop

        With TempDataSet
            .SheetName = SheetName & ":Temp"
            .SourceFile = TempFilename
            .SourceFormat = TempFormat
            .SourceParameter = "T"
            .GetCSVData(tarpDataSet.ValidData.AllData, True, "")

            'Here Sort BLIndexList and NodeList (and Parameter Array) for Validation Summary (the 
            '   IndexList stores the mapping from the Param NodeList to the BLIndexList
            'Build Temp'd NodeList so we can JumpIndex thruough TempDataset
            '       We get TempIndexList by TempDataset.GetNodeIndex(TempNodeList(index), j)
            ReDim TempIndexList(.NoNodes - 1)
            ' TempNodeList is sorted for searching. TempIndexList moves with it and keeps each
            ' name's original dataset index.
            ReDim TempNodeList(.NoNodes - 1)
            For Index = 0 To .NoNodes - 1
                TempNodeList(Index) = .NodeList(Index)
                TempIndexList(Index) = Index
            Next
            ' TempIndexList is passed so QuickSort reorders it together with the names.
            Common.QuickSort(TempNodeList, 0, .NoNodes - 1, True, CompareOptions.LongThenString, TempIndexList, Nothing, Nothing, Nothing, -1, False)

            '+=+=+=+=+=+=+=+=+=+=     Get Start, Finish and SS Indices for Temperature Array
            If Not (.SSIndex <> -1 Or .LastCycleStart <> -1 And .LastCycleEnd <> -1) Then
                ' Runs only when the data set's SSIndex is -1 and at least one cycle bound is -1.
                ' It scans backwards for the last transient cycle and any steady-state step before
                ' it, and hands the result to the data set, which the output routines read.
                SSIndex = -1
                LastCycleStart = -1
                LastCycleEnd = -1
                ' Example: for time steps SS, 0, 50, 100, 0, 50, 100 (indices 0 to 6), the scan
                ' gives LastCycleEnd 6, LastCycleStart 4 (where 0 follows 100) and SSIndex 0.
                For Index = .NoTimesteps - 1 To 0 Step -1
                    ' The first numeric time from the end marks the end of the last cycle.
                    If LastCycleEnd = -1 Then 'Populate with last Cycle End if not any steady state condition
                        If Common.IsNumericPlus(.TimeSteps(Index)) Then
                            LastCycleEnd = Index
                        Else
                            ' A non-numeric last step means there is no transient data; that step
                            ' is taken as the steady-state one.
                            LastCycleEnd = -1
                            LastCycleStart = -1
                            SSIndex = Index
                            Exit For
                        End If
                    Else
                        ' A cycle starts where time drops compared with the step before, or at
                        ' index 0 if no drop is found.
                        If LastCycleStart = -1 AndAlso Common.IsNumericPlus(.TimeSteps(Index)) Then
                            If Index > 0 AndAlso Common.IsNumericPlus(.TimeSteps(Index - 1)) Then
                                'this is a cycle start
                                If CSng(.TimeSteps(Index)) < CSng(.TimeSteps(Index - 1)) Then
                                    LastCycleStart = Index
                                End If
                            Else
                                If Index = 0 And Common.IsNumericPlus(.TimeSteps(Index)) Then
                                    LastCycleStart = Index
                                    SSIndex = -1
                                End If
                            End If
                        Else
                            ' An SS label ends the scan. If no drop was found, the cycle starts
                            ' right after the SS step.
                            If .TimeSteps(Index).ToUpper = "SS" Then
                                If LastCycleStart = -1 And LastCycleEnd <> -1 Then LastCycleStart = Index + 1
                                SSIndex = Index
                                Exit For
                            Else
                                ' An INITIAL label also ends the scan. Without an earlier start,
                                ' the INITIAL step opens the cycle.
                                If .TimeSteps(Index).ToUpper = "INITIAL" Then
                                    If LastCycleStart = -1 And LastCycleEnd <> -1 Then LastCycleStart = Index
                                    Exit For
                                End If
                            End If
                        End If
                    End If
                Next
                .SSIndex = SSIndex : .LastCycleStart = LastCycleStart : .LastCycleEnd = LastCycleEnd
            End If

            'Declare Timesteps not including SS and previous cycle for output
            .OutputTimeSteps = New String(.NoTimesteps - 1) {}
            .NoOutputTimeSteps = 0
            ' Flags are stored as the text "True" or "False". The output routines read them back
            ' with CBool.
            For Index = 0 To .NoTimesteps - 1
                .OutputTimeSteps(Index) = "False"
                If Index = .SSIndex Then .OutputTimeSteps(Index) = "True" : .NoOutputTimeSteps += 1
                If Index >= .LastCycleStart And Index <= .LastCycleEnd Then .OutputTimeSteps(Index) = "True" : .NoOutputTimeSteps += 1
            Next

        End With

        ' Heat files are optional. When a file is missing, its dataset stays empty and none of its
        ' rates are added.
        If FSO.FileExists(HeatRateFilename1) Then
            With Heat1DataSet
                .SheetName = SheetName & ":Heat1"
                .SourceFile = HeatRateFilename1
                .SourceFormat = HeatRateFormat1
                .SourceParameter = "Q"
                .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                ' When the temperature file format is SINDA/G, heat node names lose everything up
                ' to the first ".". For example, "SUB.12" becomes "12". A name without "." stays
                ' as it is.
                If TempFormat = "SINDA/G" Then
                    For Index = 0 To Heat1DataSet.NoNodes - 1
                        Heat1DataSet.NodeList(Index) = Heat1DataSet.NodeList(Index).Substring(Heat1DataSet.NodeList(Index).IndexOf(".") + 1)
                    Next
                End If
            End With
        End If

        If FSO.FileExists(HeatRateFilename2) Then
            With Heat2DataSet
                .SheetName = SheetName & ":Heat2"
                .SourceFile = HeatRateFilename2
                .SourceFormat = HeatRateFormat2
                .SourceParameter = "Q"
                .GetCSVData(tarpDataSet.ValidData.AllData, True, "")
                If TempFormat = "SINDA/G" Then
                    For Index = 0 To Heat2DataSet.NoNodes - 1
                        Heat2DataSet.NodeList(Index) = Heat2DataSet.NodeList(Index).Substring(Heat2DataSet.NodeList(Index).IndexOf(".") + 1)
                    Next
                End If
            End With
        End If

        ' One row per backload node. It is sized for every time step here and cut down to the
        ' selected steps further below.
        ReDim BLValueList(DereferencedBLNodes.GetUpperBound(0) - 1, TempDataSet.NoTimesteps - 1)

        'Generate Radk-based Backload values to generate Backload Array
        If Not IsNothing(ValidationStreamWriter) Then
            ' T(n) and BL(n) use the 1-based time step number from the temperature file.
            ValidationStr = "Node i,Node j,Cond"
            For Index2 = 0 To TempDataSet.NoTimesteps - 1
                If Index2 = TempDataSet.SSIndex Or Index2 >= TempDataSet.LastCycleStart And Index2 <= TempDataSet.LastCycleEnd Then
                    ValidationStr &= ",T(" & (Index2 + 1).ToString & "),BL(" & (Index2 + 1).ToString & ")"
                End If
            Next
            ValidationStreamWriter.WriteLine(ValidationStr)
        End If

        ' Each kept conductor adds sigma * G * T^4 of the far node's temperature to the near
        ' node's backload, and G to the near node's CondSums.
        For Index = 0 To TMM.tmmConductors.Count - 1
            tmmConductor = TMM.tmmConductors(Index)
            If tmmConductor.SubmodelI = "" Then
                NodeStr = CStr(tmmConductor.NodeI)
                CondStr = CStr(tmmConductor.NodeJ)
            Else
                NodeStr = tmmConductor.SubmodelI & "." & tmmConductor.NodeI
                CondStr = tmmConductor.SubmodelJ & "." & tmmConductor.NodeJ
            End If
            SearchI = Common.BinarySearch(NodeStr, BLNodeList, CompareOptions.LongThenString, -1, 0)
            SearchJ = Common.BinarySearch(CondStr, BLNodeList, CompareOptions.LongThenString, -1, 0)
            ' Cannot normally happen, because the Radk read kept only conductors with an end in
            ' BLNodeList.
            If SearchI = -1 And SearchJ = -1 Then
                Stop
            End If
            InclusiveI = False
            InclusiveJ = False
            ' With IgnoreSelfView, a conductor between two backload nodes adds to neither node.
            ' Without it, such a conductor adds to both.
            If IgnoreSelfView And SearchI <> -1 And SearchJ <> -1 Then
                'ignore
            ElseIf IgnoreSelfView And SearchI <> -1 And SearchJ = -1 Then
                InclusiveI = True
            ElseIf IgnoreSelfView And SearchI = -1 And SearchJ <> -1 Then
                InclusiveJ = True
            ElseIf Not IgnoreSelfView And (SearchI <> -1 Or SearchJ <> -1) Then
                If SearchI <> -1 Then InclusiveI = True
                If SearchJ <> -1 Then InclusiveJ = True
            End If
            ' An end whose far node has no temperature in the output is left out, as TARP's
            ' conductor reader leaves such a conductor out.
            If InclusiveI And TempDataSet.GetNodeIndex(CondStr) = -1 Then InclusiveI = False
            If InclusiveJ And TempDataSet.GetNodeIndex(NodeStr) = -1 Then InclusiveJ = False

            'handle I node
            If InclusiveI Then
                'Calculate TMM conductor value
                If Common.IsNumericPlus(tmmConductor.CondExpression) Then
                    tmmConductor.CondValue = CSng(tmmConductor.CondExpression)
                Else
                    On Error Resume Next
                    If Err.Number <> 0 Then
                        MsgBox("Error evaluating expression " & tmmConductor.CondExpression)
                        Err.Clear()
                    End If
                    On Error GoTo ErrorHandler
                End If

                'Add tmm conductor value to CondSums
                CondSums(SearchI) = CondSums(SearchI) + tmmConductor.CondValue

                'Write radk-based Backload value to file
                ValidationStr = NodeStr & "," & CondStr & "," & tmmConductor.CondValue
                ' TimeIndex is the column in BLValueList, counting only the selected steps.
                TimeIndex = 0
                For Index2 = 0 To TempDataSet.NoTimesteps - 1
                    Node = TempDataSet.GetNodeIndex(CondStr)
                    If Node = -1 Then
                        Stop
                    End If

                    If Index2 = TempDataSet.SSIndex Or Index2 >= TempDataSet.LastCycleStart And Index2 <= TempDataSet.LastCycleEnd Then
                        ' Example: sigma 5.67E-08, G 0.01 and T = 20 give 5.67E-08 * 0.01 *
                        ' 293.15^4, about 4.19.
                        BLValueList(SearchI, TimeIndex) = BLValueList(SearchI, TimeIndex) + (StefanBoltzman * tmmConductor.CondValue * (TempDataSet.GetDataPoint(Node, Index2) + TempOffset) ^ 4)
                        ValidationStr = ValidationStr & "," & TempDataSet.GetDataPoint(Node, Index2).ToString & "," & Format((StefanBoltzman * tmmConductor.CondValue * (TempDataSet.GetDataPoint(Node, Index2) + TempOffset) ^ 4), "0.0000E+00")
                        TimeIndex += 1
                    End If
                Next
                If Not IsNothing(ValidationStreamWriter) Then
                    ValidationStreamWriter.WriteLine(ValidationStr)
                End If
            End If

            'handle J node
            If InclusiveJ Then
                If Not InclusiveI Then
                    'Calculate TMM conductor value
                    If Common.IsNumericPlus(tmmConductor.CondExpression) Then
                        tmmConductor.CondValue = CSng(tmmConductor.CondExpression)
                    Else
                        On Error Resume Next
                        If Err.Number <> 0 Then
                            MsgBox("Error evaluating expression " & tmmConductor.CondExpression)
                            Err.Clear()
                        End If
                        On Error GoTo ErrorHandler
                    End If
                End If

                'Add tmm conductor value to CondSums
                CondSums(SearchJ) = CondSums(SearchJ) + tmmConductor.CondValue

                'Write radk-based Backload value to file
                ValidationStr = CondStr & "," & NodeStr & "," & tmmConductor.CondValue
                TimeIndex = 0
                For Index2 = 0 To TempDataSet.NoTimesteps - 1
                    TempNodeIndexI = TempDataSet.GetNodeIndex(NodeStr)
                    If TempNodeIndexI = -1 Then
                        Stop
                    End If
                    If Index2 = TempDataSet.SSIndex Or Index2 >= TempDataSet.LastCycleStart And Index2 <= TempDataSet.LastCycleEnd Then
                        BLValueList(SearchJ, TimeIndex) = BLValueList(SearchJ, TimeIndex) + (StefanBoltzman * tmmConductor.CondValue * (TempDataSet.GetDataPoint(TempNodeIndexI, Index2) + TempOffset) ^ 4)

                        ValidationStr = ValidationStr & "," & TempDataSet.GetDataPoint(TempNodeIndexI, Index2).ToString & "," & Format((StefanBoltzman * tmmConductor.CondValue * (TempDataSet.GetDataPoint(TempNodeIndexI, Index2) + TempOffset) ^ 4), "0.0000E+00")
                        TimeIndex += 1
                    End If
                Next

                If Not IsNothing(ValidationStreamWriter) Then
                    ValidationStreamWriter.WriteLine(ValidationStr)
                End If
            End If
            tmmConductor = Nothing
        Next

        ' TimeIndex now holds the number of selected steps. If no conductor end was included, it
        ' is still 0 and the arrays get no time columns.
        ReDim SinkValueList(BLNodeList.GetUpperBound(0), CInt(TimeIndex - 1))
        ' ReDim Preserve can change only the last dimension, which is why time is the second
        ' index.
        ReDim Preserve BLValueList(BLNodeList.GetUpperBound(0), CInt(TimeIndex - 1))
        '+++++++++++++++++++++++++++++++++++ Populate Sink Value List with Backload Values, 
        'then Add Heat1 and Heat2 if posted

        For Index = 0 To BLNodeList.GetUpperBound(0)
            ' The sink total starts from the radiative backload; heat rates are added on top in
            ' the same columns.
            For Index2 = 0 To TimeIndex - 1
                SinkValueList(Index, Index2) = BLValueList(Index, Index2)
            Next
        Next

        '+=+=+=+    Add Heat1 Nodes

        If FSO.FileExists(HeatRateFilename1) Then
            ' Only heat nodes that are also in BLNodeList are added. The column count matches the
            ' one used for BLValueList.
            For Index = 0 To Heat1DataSet.NoNodes - 1
                TimeIndex = 0
                BackloadIndex = Common.BinarySearch(Heat1DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)
                NodeIndex = Heat1DataSet.GetNodeIndex(Heat1DataSet.NodeList(Index))
                If BackloadIndex <> -1 Then
                    For Index2 = 0 To TempDataSet.NoTimesteps - 1
                        'Timesteps to be added must be: 
                        '1. SS, 2. Index2=SSIndex, 3. Index2>=LastCycleStart and <=LastCycleEnd
                        If Index2 = TempDataSet.SSIndex Or Index2 >= TempDataSet.LastCycleStart And Index2 <= TempDataSet.LastCycleEnd Then
                            ' The steady-state column takes the heat file's own SS value instead
                            ' of interpolating.
                            If TempDataSet.TimeSteps(Index2) = "SS" Then
                                SinkValueList(BackloadIndex, TimeIndex) = SinkValueList(BackloadIndex, TimeIndex) + Heat1DataSet.GetDataPoint(NodeIndex, Heat1DataSet.SSIndex)
                            Else
                                ' Transient columns interpolate the heat rate at the temperature
                                ' file's time, so the two files need not share time steps.
                                SinkValueList(BackloadIndex, TimeIndex) = SinkValueList(BackloadIndex, TimeIndex) + InterpolateInHeatArray(NodeIndex, CSng(TempDataSet.TimeSteps(Index2)))
                            End If
                            TimeIndex += 1
                        End If
                    Next
                End If
            Next
        End If

        If FSO.FileExists(HeatRateFilename2) Then
            For Index = 0 To Heat2DataSet.NoNodes - 1
                TimeIndex = 0
                BackloadIndex = Common.BinarySearch(Heat2DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)
                NodeIndex = Heat2DataSet.GetNodeIndex(Heat2DataSet.NodeList(Index))
                If BackloadIndex <> -1 Then
                    For Index2 = 0 To TempDataSet.NoTimesteps - 1
                        'Timesteps to be added must be: 
                        '1. SS, 2. Index2=SSIndex, 3. Index2>=LastCycleStart and <=LastCycleEnd
                        If Index2 = TempDataSet.SSIndex Or Index2 >= TempDataSet.LastCycleStart And Index2 <= TempDataSet.LastCycleEnd Then
                            If TempDataSet.TimeSteps(Index2) = "SS" Then
                                SinkValueList(BackloadIndex, TimeIndex) = SinkValueList(BackloadIndex, TimeIndex) + Heat2DataSet.GetDataPoint(NodeIndex, Heat2DataSet.SSIndex)
                            Else
                                SinkValueList(BackloadIndex, TimeIndex) = SinkValueList(BackloadIndex, TimeIndex) + InterpolateInHeatArray(NodeIndex, CSng(TempDataSet.TimeSteps(Index2)), False)
                            End If
                            TimeIndex += 1
                        End If
                    Next
                End If
            Next
        End If

        '+=+=+=+=    At this point Htotal = Radk-derived backload +Heat1 to Node + Heat2 to Node. Now convert to equivalent sink Temps
        For Index = 0 To BLNodeList.GetUpperBound(0)
            For Index2 = 0 To SinkValueList.GetUpperBound(1)
                ' Sink temperature = (Q / sum(G) / sigma)^(1/4) - TempOffset. Example: Q = 4.187,
                ' sum(G) = 0.01 and sigma 5.67E-08 give 293.15 K, which is 20. With one conductor
                ' and no heat, the sink equals the far node's temperature. A node with a zero sum
                ' gives a non-finite value here.
                SinkValueList(Index, Index2) = ((SinkValueList(Index, Index2) / CondSums(Index) / StefanBoltzman) ^ 0.25) - TempOffset
            Next
        Next

        '+=+=+=+=    Handle DegradedEmissivity if required
        If DegradedEmissivity < 1 Or LowerTemperatureConstraint > -TempOffset Then
            Dim TempSum As Single
            Dim RadkTVal As Single

            ' Only used when the emissivity is degraded or the lower constraint is raised. By
            ' default the sinks from the step above are kept unchanged.
            For Index = 0 To BLNodeList.GetUpperBound(0)
                TimeIndex = 0
                Node = TempDataSet.GetNodeIndex(BLNodeList(Index))
                If Node = -1 Then
                    Stop
                End If

                For Index2 = 0 To SinkValueList.GetUpperBound(1)
                    If Index2 = TempDataSet.SSIndex Or Index2 >= TempDataSet.LastCycleStart And Index2 <= TempDataSet.LastCycleEnd Then
                        RadkTVal = TempDataSet.GetDataPoint(Node, TimeIndex)
                        ' T_eq^4 = (1 - 1/e) * T_node^4 + (1/e) * T_sink^4, in absolute units.
                        ' Example: e = 0.5, node 20 and sink 30 give -7.385E+09 + 1.689E+10 =
                        ' 9.506E+09, so T_eq is about 312.25 K, which is 39.1.
                        TempSum = (1.0F - (1.0F / DegradedEmissivity)) * (RadkTVal + TempOffset) ^ 4 + ((1.0F / DegradedEmissivity) * (SinkValueList(Index, TimeIndex) + TempOffset) ^ 4)
                        ' A negative sum has no fourth root, so the sink is set to
                        ' LowerTemperatureConstraint.
                        If TempSum < 0 Then
                            SinkValueList(Index, TimeIndex) = LowerTemperatureConstraint
                        Else
                            SinkValueList(Index, TimeIndex) = (TempSum ^ 0.25) - TempOffset
                        End If
                        TimeIndex += 1
                    End If
                Next
            Next
        End If

        ' The validation table is complete only after every conductor has been processed.
        If Not IsNothing(ValidationStreamWriter) Then ValidationStreamWriter.Close()

        Exit Sub
ErrorHandler:
        ' The arrays are unfinished, so the caller writes no backloads or sinks from them.
        ErrorEncountered = True
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' Writes &lt;OutputFilename folder&gt;\&lt;base&gt;.bl. It contains the time and backload
    ''' arrays, heat arrays, steady-state assignments, transient interpolation calls and, when heat
    ''' files exist, sum lines per node. "C" lines are comments, "M" lines are generated code, and
    ''' "$" starts an inline comment.
    ''' </summary>
    Public Sub OutputBackload()
        Dim Index As Integer
        Dim Index2 As Integer
        Dim HeatArrayNo As Integer 'Holds count of number of Heat Arrays 'true bl=1 heat2=2
        Dim BackloadArrayNo As Integer 'Holds count of number of Backload Arrays 'true bl=1 heat2=2
        Dim RadkConductorNo As Integer
        Dim ArrayNo As Integer 'true bl=1 heat2=2
        Dim NodeValue As Single 'holds value used to prevent All zero arrays from being output
        Dim NodeIndex As Integer 'Holds Heat1DataSet or Heat2Dataset Node Index for a given Node
        Dim FSO As New Common.FSO2
        Dim BLStreamWriter As Common.StreamWriterPlus
        Dim RadkArrayName As String
        Dim TimeIndex As Integer 'Holds Time index of element in DataArray
        Dim OriginalIndex As Integer 'Holds Index of first non SS index. If previous array exists, this is 1, else is 0
        Dim OriginalLastCycleIndex As Integer 'Holds Length of first array, Used as In-cycle (no carry-over from previous arrays) index for all-zero 'Nodes
        Dim TimesteppedBLNodes() As String 'Holds new fourth column used to track Node Equivalence to Q array
        Dim OutputTimeList() As Object 'Holds Backload Time Array values
        Dim NodeLastStreamString As String
        Dim OutputString As String 'Holds output String
        Dim CheckNodeIndex As Integer 'Holds Index from de-linked BL to Heat Q's. This index maps the Backload index to the Heat Node index
        Dim CheckSumIndex As Integer
        Dim TempNodeIndex As Integer 'Holds Index to Temp Node for putting out no-heat-load comments
        Dim OutputArrayNo As Integer 'Tracks last-written Array number. Used to totalize steady state Node Totalizers
        Dim OutputTimeArrayNo As Integer 'Tracks last-written Array number. Used to account forsteady state and transient TimeArrays
        Dim LastTimeArrayNo As Integer 'Tracks last-written Array number. Used to track Transient Heat Arrays
        Dim TotalizeOK As Boolean 'Test flag to test to make sure we are actually outputting BL Array for all-zero does not allow totalization of SS Qaddin Code

        '+=+=+=+=+            Write Backload File
        On Error GoTo ErrorHandler
        ' The output extension is always .bl, whatever extension OutputFilename has.
        BLStreamWriter = Common.OpenStreamWriter(FSO.GetParentFolderName(OutputFilename) & "\" & FSO.GetBaseName(OutputFilename) & ".bl", True, True)
        If IsNothing(BLStreamWriter) Then
            MsgBox("Error creating Output TextStream for Backloads" & vbNewLine & RadkFilename)

            Exit Sub
        End If
        With BLStreamWriter


            '+=+=+=+==+=
            .WriteLine("C" & Space(79).Replace(" ", "-"))
            .WriteLine("C")
            .WriteLine("C Backloads generated by TARP v" & ToCVR.Major & "." & ToCVR.Minor & "." & ToCVR.Revision)
            .WriteLine("C")
            .WriteLine("C   Files:")
            .WriteLine("C     Radk : " & RadkFilename & " (" & RadkFormat & ")")
            .WriteLine("C     Temp : " & TempFilename & " (" & TempFormat & ")")
            If FSO.FileExists(HeatRateFilename1) Then
                .WriteLine("C     Heat1: " & HeatRateFilename1 & " (" & HeatRateFormat1 & ")")
            End If
            If FSO.FileExists(HeatRateFilename2) Then
                .WriteLine("C     Heat2: " & HeatRateFilename2 & " (" & HeatRateFormat2 & ")")
            End If
            If FSO.FileExists(TMMFilename) Then
                .WriteLine("C     TMM  : " & TMMFilename & " (" & TMMFilename & ")")
            End If
            .WriteLine("C")
            .WriteLine("C   Parameters:")
            .WriteLine("C     Sigma: " & StefanBoltzman)
            .WriteLine("C     Toffset: " & TempOffset)
            If IgnoreSelfView Then
                .WriteLine("C     Self View not included (where Nodes i and j both in Backload Node List)")
            Else
                .WriteLine("C     Self View is included (where Nodes i and j both in Backload Node List)")
            End If
            .WriteLine("C")
            .WriteLine("C" & Space(79).Replace(" ", "-"))

            '+=+=+=+=+=+=+=+=+=+=+=+=+=+=+=+       Write Arrays

            If TempDataSet.LastCycleEnd <> -1 And TempDataSet.LastCycleStart <> -1 Then
                ' Arrays are written only when a transient cycle exists.
                .WriteLine("C")
                .WriteLine("C Backload Arrays from Radk File: " & RadkFilename)
                .WriteLine("C                      Temp File: " & TempFilename)
                .WriteLine("C")

                '+=+=+=+=+   Output Backload-Cycle Array
                ReDim OutputTimeList(TempDataSet.NoOutputTimeSteps - 1)
                Index2 = 0

                For Index = 0 To TempDataSet.NoTimesteps - 1
                    If CBool(TempDataSet.OutputTimeSteps(Index)) And TempDataSet.TimeSteps(Index) <> "SS" Then
                        OutputTimeList(Index2) = TempDataSet.TimeSteps(Index)
                        Index2 = Index2 + 1
                    End If
                Next
                ' After the resize, the upper bound equals the number of times collected, which is
                ' the count passed to FormatArray. The last slot is not written.
                ReDim Preserve OutputTimeList(Index2)
                .WriteLine(Common.FormatArray(OutputTimeList, OutputTimeList.GetUpperBound(0), StartingArrayNo, "Backload Time Array"))
                .WriteLine("C")
                ' Array numbers follow on from the time array. The DA11MC calls below count the
                ' same way, so the order and skip rules here and there must stay in step.
                OutputTimeArrayNo = StartingArrayNo + 1L

                ReDim TimesteppedBLNodes(BLNodeList.GetUpperBound(0))
                'Dump Output Arrays
                For Index = 0 To BLNodeList.GetUpperBound(0)
                    ReDim OutputList(BLValueList.GetUpperBound(1))
                    NodeValue = 0
                    'Fill & Resize Output Array
                    If TempDataSet.SSIndex <> -1 Then
                        ' With a steady-state step, column 0 holds the SS value and is left out of
                        ' the transient array. The final resize removes the unused last slot.
                        For Index2 = 1 To BLValueList.GetUpperBound(1)
                            OutputList(Index2 - 1) = BLValueList(Index, Index2)
                            If BLValueList(Index, Index2) > NodeValue Then
                                NodeValue = BLValueList(Index, Index2)
                            End If
                        Next
                        ReDim Preserve OutputList(OutputList.GetUpperBound(0) - 1)
                    Else
                        For Index2 = 0 To BLValueList.GetUpperBound(1)
                            OutputList(Index2) = BLValueList(Index, Index2)
                            If BLValueList(Index, Index2) > NodeValue Then
                                NodeValue = BLValueList(Index, Index2)
                            End If
                        Next
                    End If

                    ' The naming style is chosen from the first node only. Numeric nodes become
                    ' "Q12"; "SUB.12" becomes "SUB.Q12".
                    If Common.IsNumericPlus(BLNodeList(0)) Then
                        TimesteppedBLNodes(Index) = "M" & Space(5) & "Q" & BLNodeList(Index) & " = Q" & BLNodeList(Index)
                    Else
                        TimesteppedBLNodes(Index) = "M" & Space(5) & Common.ReplaceString(BLNodeList(Index), ".", ".Q") & " = " & Common.ReplaceString(BLNodeList(Index), ".", ".Q")
                    End If
                    ' A node whose largest value is not above 1E-20 counts as all zero and gets no
                    ' array.
                    If NodeValue > 0.00000000000000000001 Then
                        .WriteLine(Common.FormatArray(OutputList, OutputList.GetUpperBound(0) + 1, OutputTimeArrayNo, "Backload Array for Node " & BLNodeList(Index)))
                        .WriteLine("C")
                        OutputTimeArrayNo = OutputTimeArrayNo + 1
                    Else
                        ' Zeroing the row makes the steady-state and transient sections below skip
                        ' this node as well.
                        For TimeIndex = 0 To BLValueList.GetUpperBound(1)
                            BLValueList(Index, TimeIndex) = 0.0
                        Next
                    End If
                Next

                If FSO.FileExists(HeatRateFilename1) Then
                    .WriteLine("C")
                    .WriteLine("C HeatRate Arrays from Heat1 File: " & HeatRateFilename1)
                    .WriteLine("C")
                    '+=+=+=+=+       Output Transient Heat Arrays (Heat1)
                    .WriteLine(Common.FormatArray(Heat1DataSet.TimeSteps, Heat1DataSet.NoTimesteps, OutputTimeArrayNo, "Heat1 Time Array"))
                    .WriteLine("C")
                    OutputTimeArrayNo = OutputTimeArrayNo + 1
                    For Index = 0 To Heat1DataSet.NoNodes - 1
                        'If Node is in BLNodeList, construct array and Summation
                        CheckNodeIndex = Common.BinarySearch(Heat1DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)

                        'Process Heat1 Array Output
                        If CheckNodeIndex <> -1 Then
                            ReDim OutputList(Heat1DataSet.NoTimesteps - 1)
                            ' A leading SS step is left out of the heat array, which leaves one
                            ' fewer element.
                            If Heat1DataSet.TimeSteps(0) = "SS" Then ReDim OutputList(Heat1DataSet.NoTimesteps - 2)
                            NodeValue = 0
                            For TimeIndex = IIf(Heat1DataSet.TimeSteps(0) = "SS", 1, 0) To Heat1DataSet.NoTimesteps - 1
                                NodeIndex = Heat1DataSet.GetNodeIndex(Heat1DataSet.NodeList(Index))

                                OutputList(TimeIndex - IIf(Heat1DataSet.TimeSteps(0) = "SS", 1, 0)) = Heat1DataSet.GetDataPoint(NodeIndex, TimeIndex)

                                'Generate max value for this Node. We only add to output if != to 0
                                If Heat1DataSet.GetDataPoint(NodeIndex, TimeIndex) > NodeValue Then
                                    NodeValue = Heat1DataSet.GetDataPoint(NodeIndex, TimeIndex)
                                End If
                            Next
                            'Add to Summation
                            TimesteppedBLNodes(CheckNodeIndex) = TimesteppedBLNodes(CheckNodeIndex) & " + HT" & OutputTimeArrayNo
                            'Write Heat Array if non-zero values exist
                            If NodeValue > 0.00000000000000000001 Then
                                .WriteLine(Common.FormatArray(OutputList, Heat1DataSet.NoTimesteps - IIf(Heat1DataSet.TimeSteps(0) = "SS", 1, 0), OutputTimeArrayNo, "Heat1 Array for Node " & Heat1DataSet.NodeList(Index)))
                                .WriteLine("C")
                                OutputTimeArrayNo = OutputTimeArrayNo + 1
                            Else
                                ' Zeroed so the later steady-state and transient tests for this
                                ' node see no heat.
                                For TimeIndex = 0 To Heat1DataSet.NoTimesteps - 1
                                    Heat1DataSet.SetDataPoint(NodeIndex, TimeIndex, 0)
                                Next

                            End If
                        End If
                    Next
                End If

                If FSO.FileExists(HeatRateFilename2) Then
                    .WriteLine("C")
                    .WriteLine("C HeatRate Arrays from Heat2 File: " & HeatRateFilename2)
                    .WriteLine("C")
                    '+=+=+=+   Output Transient Heat2
                    .WriteLine(Common.FormatArray(Heat2DataSet.TimeSteps, Heat2DataSet.NoTimesteps, OutputTimeArrayNo, "Heat2 Time Array"))
                    .WriteLine("C")
                    OutputTimeArrayNo = OutputTimeArrayNo + 1
                    For Index = 0 To Heat2DataSet.NoNodes - 1
                        'If Node is in BLNodeList, construct array and Summation
                        CheckNodeIndex = Common.BinarySearch(Heat2DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)
                        'Process Heat2 Array Output
                        If CheckNodeIndex <> -1 Then
                            ReDim OutputList(Heat2DataSet.NoTimesteps - 1)
                            If Heat2DataSet.TimeSteps(0) = "SS" Then ReDim OutputList(Heat2DataSet.NoTimesteps - 2)
                            NodeValue = 0
                            For TimeIndex = IIf(Heat2DataSet.TimeSteps(0) = "SS", 1, 0) To Heat2DataSet.NoTimesteps - 1
                                NodeIndex = Heat2DataSet.GetNodeIndex(Heat2DataSet.NodeList(Index))
                                OutputList(TimeIndex - IIf(Heat2DataSet.TimeSteps(0) = "SS", 1, 0)) = Heat2DataSet.GetDataPoint(NodeIndex, TimeIndex)
                                'Generate max value for this Node. We only add to output if != to 0
                                If Heat2DataSet.GetDataPoint(NodeIndex, TimeIndex) > NodeValue Then
                                    NodeValue = Heat2DataSet.GetDataPoint(NodeIndex, TimeIndex)
                                End If
                            Next
                            'Add to Summation
                            TimesteppedBLNodes(CheckNodeIndex) = TimesteppedBLNodes(CheckNodeIndex) & " + HT" & OutputTimeArrayNo
                            If NodeValue > 0.00000000000000000001 Then
                                .WriteLine(Common.FormatArray(OutputList, Heat2DataSet.NoTimesteps - IIf(Heat2DataSet.TimeSteps(0) = "SS", 1, 0), OutputTimeArrayNo, "Heat2 Array for Node " & Heat2DataSet.NodeList(Index)))
                                .WriteLine("C")
                                OutputTimeArrayNo = OutputTimeArrayNo + 1
                            Else
                                For TimeIndex = 0 To Heat2DataSet.NoTimesteps - 1
                                    Heat2DataSet.SetDataPoint(NodeIndex, TimeIndex, 0)
                                Next
                            End If
                        End If
                    Next
                End If
            Else
                'Steady State Only data. Time Array is generated here. Handled in SS part of this module
                ReDim TimesteppedBLNodes(BLNodeList.GetUpperBound(0))
                ' Steady-state only: there are no arrays, and numbering starts at StartingArrayNo
                ' for the HT terms.
                OutputTimeArrayNo = StartingArrayNo
                For Index = 0 To BLNodeList.GetUpperBound(0)
                    TimesteppedBLNodes(Index) = TimesteppedBLNodes(Index) & " + HT" & OutputTimeArrayNo
                    If Common.IsNumericPlus(BLNodeList(0)) Then
                        TimesteppedBLNodes(Index) = "M" & Space(5) & "Q" & BLNodeList(Index) & " = Q" & BLNodeList(Index)
                    Else
                        TimesteppedBLNodes(Index) = "M" & Space(5) & Common.ReplaceString(BLNodeList(Index), ".", ".Q") & " = " & Common.ReplaceString(BLNodeList(Index), ".", ".Q")
                    End If
                    OutputTimeArrayNo = OutputTimeArrayNo + 1
                Next
            End If

            ' The generated code has two branches. Steady-state values go in the NSOL.LE.1 branch,
            ' and transient interpolation calls go in the ELSE branch.
            .WriteLine("M     IF(NSOL.LE.1) THEN    $ Steady State Backloads")

            If TempDataSet.SSIndex <> -1 Then

                .WriteLine("C")
                .WriteLine("C Steady State Backloads from Radk File: " & RadkFilename)
                .WriteLine("C                             Temp File: " & TempFilename)
                .WriteLine("C")

                '+=+=+=+
                OutputTimeArrayNo = StartingArrayNo + 1L
                ' With no transient cycle, there is no time array ahead of these numbers.
                If TempDataSet.LastCycleStart = -1 And TempDataSet.LastCycleEnd = -1 Then OutputTimeArrayNo = StartingArrayNo

                '+=+=+=+++

                For Index = 0 To BLNodeList.GetUpperBound(0)
                    ' Column 0 is the steady-state column.
                    If BLValueList(Index, 0) > 0.00000000000000000001 Then
                        If Common.IsNumericPlus(BLNodeList(0)) Then
                            OutputString = "M" & Space(7) & "Q" & BLNodeList(Index) & " = " & BLValueList(Index, 0).ToString
                        Else
                            OutputString = "M" & Space(7) & Common.ReplaceString(BLNodeList(Index), ".", ".Q") & " = " & BLValueList(Index, 0).ToString
                        End If
                        .WriteLine(OutputString)
                    End If
                    ' Numbering moves on only for nodes whose transient array was written, so it
                    ' stays aligned with them.
                    If Not (TempDataSet.LastCycleStart = -1 And TempDataSet.LastCycleEnd = -1) Then
                        NodeValue = 0
                        For TimeIndex = 0 To BLValueList.GetUpperBound(1)
                            If BLValueList(Index, TimeIndex) > NodeValue Then NodeValue = BLValueList(Index, TimeIndex)
                        Next
                        If NodeValue > 0.00000000000000000001 Then OutputTimeArrayNo = OutputTimeArrayNo + 1
                    End If
                Next

                If Not (TempDataSet.LastCycleStart = -1 And TempDataSet.LastCycleEnd = -1) And FSO.FileExists(HeatRateFilename1) Then OutputTimeArrayNo = OutputTimeArrayNo + 1

                'Heat1 (1/2) code
                'Display SS Heats from Heat1.csv File
                If FSO.FileExists(HeatRateFilename1) Then
                    .WriteLine("C")
                    .WriteLine("C Steady State HeatRates from Heat1 File: " & HeatRateFilename1)
                    .WriteLine("C")

                    For Index = 0 To Heat1DataSet.NoNodes - 1
                        'NodeListIndex gives us the index of this node to the BLNodeList. If this
                        '   node IS in the BLNodeList, we create an output string, 
                        'If the node ISN'T in the List, we don't bother trying to output a string
                        CheckNodeIndex = Common.BinarySearch(Heat1DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)
                        'Process Heat1 Data Display (if heat1 data exists for this Timestep)
                        If CheckNodeIndex <> -1 Then
                            NodeIndex = Heat1DataSet.GetNodeIndex(Heat1DataSet.NodeList(Index))
                            ' A node is written when any of its heat rates is above 1E-20, as in
                            ' the array section.
                            If PeakHeat(Heat1DataSet, NodeIndex) > 0.00000000000000000001 Then
                                OutputString = "M" & Space(7) & "HT" & OutputTimeArrayNo & " = " & Heat1DataSet.GetDataPoint(NodeIndex, 0)
                                ' Pads to column 80 so the "$" comment starts in a fixed column.
                                If OutputString.Length < 80 Then OutputString = OutputString & Space(80 - OutputString.Length)
                                OutputString = OutputString & "$ Node " & BLNodeList(CheckNodeIndex)

                                ' The HT value is added to the node's sum only when the data is
                                ' steady-state only. With a cycle, the HT term was already added
                                ' in the array section.
                                If TempDataSet.LastCycleStart = -1 And TempDataSet.LastCycleEnd = -1 And TempDataSet.SSIndex <> -1 Then
                                    TimesteppedBLNodes(CheckNodeIndex) = TimesteppedBLNodes(CheckNodeIndex) & " + HT" & OutputTimeArrayNo
                                End If
                                .WriteLine(OutputString)
                                OutputTimeArrayNo = OutputTimeArrayNo + 1
                            End If
                        End If
                    Next
                End If


                If Not (TempDataSet.LastCycleStart = -1 And TempDataSet.LastCycleEnd = -1) Then OutputTimeArrayNo = OutputTimeArrayNo + 1

                'Heat2 code
                'Code here to calculate SS HeatRates.
                If FSO.FileExists(HeatRateFilename2) Then
                    .WriteLine("C")
                    .WriteLine("C Steady State HeatRates from Heat2 File: " & HeatRateFilename2)
                    .WriteLine("C")

                    For Index = 0 To Heat2DataSet.NoNodes - 1
                        'NodeListIndex gives us the index of this node to the BLNodeList. If this
                        '   node IS in the BLNodeList, we create an output string, 
                        'If the node ISN'T in the List, we don't bother trying to output a string
                        CheckNodeIndex = Common.BinarySearch(Heat2DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)
                        'Process Heat2 Data Display (if heat2 data exists for this Timestep)
                        If CheckNodeIndex <> -1 Then
                            NodeIndex = Heat2DataSet.GetNodeIndex(Heat2DataSet.NodeList(Index))
                            If PeakHeat(Heat2DataSet, NodeIndex) > 0.00000000000000000001 Then
                                OutputString = "M" & Space(7) & "HT" & OutputTimeArrayNo & " = " & Heat2DataSet.GetDataPoint(NodeIndex, 0)
                                If OutputString.Length < 80 Then OutputString = OutputString & Space(80 - OutputString.Length)
                                OutputString = OutputString & "$ Node " & BLNodeList(CheckNodeIndex)
                                .WriteLine(OutputString)
                                If TempDataSet.LastCycleStart = -1 And TempDataSet.LastCycleEnd = -1 And TempDataSet.SSIndex <> -1 Then
                                    TimesteppedBLNodes(CheckNodeIndex) = TimesteppedBLNodes(CheckNodeIndex) & " + HT" & OutputTimeArrayNo
                                End If
                                OutputTimeArrayNo = OutputTimeArrayNo + 1
                            End If
                        End If
                    Next
                End If
            Else
                .WriteLine("C")
                .WriteLine("C" & Space(7) & "No Steady State Backloads Generated")
            End If
            .WriteLine("C")
            ' Everything up to ENDIF runs only for transient solutions.
            .WriteLine("M     ELSE                  $ Transient Backloads")

            If TempDataSet.LastCycleStart <> -1 And TempDataSet.LastCycleEnd <> -1 Then
                .WriteLine("C")
                .WriteLine("C Transient Backloads from Radk File: " & RadkFilename)
                .WriteLine("C                          Temp File: " & TempFilename)
                .WriteLine("C")

                ' Recomputed from StartingArrayNo + 1, so it must skip nodes exactly as the
                ' backload array section does.
                OutputTimeArrayNo = StartingArrayNo + 1
                For Index2 = 0 To BLNodeList.GetUpperBound(0)
                    NodeValue = 0
                    ' The search stops at the first value above 1E-20, because one such value is
                    ' enough to include the node.
                    For TimeIndex = 0 To BLValueList.GetUpperBound(1)
                        If BLValueList(Index2, TimeIndex) > NodeValue Then
                            NodeValue = BLValueList(Index2, TimeIndex)
                        End If
                        If NodeValue > 0.00000000000000000001 Then
                            Exit For
                        End If
                    Next
                    If NodeValue > 0.00000000000000000001 Then
                        ' Example with StartingArrayNo 1 and a last time of 100: "CALL DA11MC(100,
                        ' TIMEN, A1, A2, 1.0, Q12)" for the first written node.
                        OutputString = "M" & Space(7) & "CALL DA11MC(" & TempDataSet.TimeSteps(TempDataSet.NoTimesteps - 1) & ", TIMEN, A" & StartingArrayNo & ", A" & OutputTimeArrayNo & ", 1.0, "
                        If Common.IsNumericPlus(BLNodeList(0)) Then
                            OutputString = OutputString & "Q" & BLNodeList(Index2) & ")"
                        Else
                            OutputString = OutputString & Common.ReplaceString(BLNodeList(Index2), ".", ".Q") & ")"
                        End If
                        .WriteLine(OutputString)
                        OutputTimeArrayNo = OutputTimeArrayNo + 1
                    End If
                Next

                'Heat1 (2/2) code
                '+=+=+=+=+           Output Transient Heat Arrays (Heat1)
                If FSO.FileExists(HeatRateFilename1) Then
                    .WriteLine("C")
                    .WriteLine("C Transient HeatRates from Heat1 File: " & HeatRateFilename1)
                    .WriteLine("C")

                    ' The heat section's time array takes one number; its node arrays follow.
                    ArrayNo = OutputTimeArrayNo
                    OutputTimeArrayNo = OutputTimeArrayNo + 1
                    For Index = 0 To Heat1DataSet.NoNodes - 1
                        'If Node is in BLNodeList, construct array and Summation
                        CheckNodeIndex = Common.BinarySearch(Heat1DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)
                        If CheckNodeIndex <> -1 Then 'NodeListIndex gives us the index of this node to the BLNodeList. If this node IS in the BLNodeList, we create an output string, if the node ISN'T in the List, we don't bother trying to output a Backload (Heat1) string
                            NodeIndex = Heat1DataSet.GetNodeIndex(Heat1DataSet.NodeList(Index))
                            If PeakHeat(Heat1DataSet, NodeIndex) > 0.00000000000000000001 Then
                                OutputString = "M" & Space(7) & "CALL DA11MC(" & Heat1DataSet.TimeSteps(Heat1DataSet.NoTimesteps - 1) & ", TIMEN, A" & ArrayNo & ", A" & OutputTimeArrayNo & ", 1.0, HT" & OutputTimeArrayNo & ")"
                                If OutputString.Length < 80 Then OutputString = OutputString & Space(80 - OutputString.Length)
                                OutputString = OutputString & "$ Node " & BLNodeList(CheckNodeIndex)

                                .WriteLine(OutputString)
                                OutputTimeArrayNo = OutputTimeArrayNo + 1
                            End If
                        End If
                    Next
                End If

                'Heat2 code
                '+=+=+=+=+   Output Transient Heat2
                If FSO.FileExists(HeatRateFilename2) Then

                    .WriteLine("C")
                    .WriteLine("C Transient HeatRates from Heat2 File: " & HeatRateFilename2)
                    .WriteLine("C")

                    ArrayNo = OutputTimeArrayNo
                    OutputTimeArrayNo = OutputTimeArrayNo + 1
                    For Index = 0 To Heat2DataSet.NoNodes - 1
                        'If Node is in BLNodeList, construct array and Summation
                        CheckNodeIndex = Common.BinarySearch(Heat2DataSet.NodeList(Index), BLNodeList, CompareOptions.LongThenString, -1, 0)

                        If CheckNodeIndex <> -1 Then 'NodeListIndex gives us the index of this node to the BLNodeList. If this node IS in the BLNodeList, we create an output string, if the node ISN'T in the List, we don't bother trying to output a Backload (Heat2) string
                            NodeIndex = Heat2DataSet.GetNodeIndex(Heat2DataSet.NodeList(Index))
                            If PeakHeat(Heat2DataSet, NodeIndex) > 0.00000000000000000001 Then
                                OutputString = "M" & Space(7) & "CALL DA11MC(" & Heat2DataSet.TimeSteps(Heat2DataSet.NoTimesteps - 1) & ", TIMEN, A" & ArrayNo & ", A" & OutputTimeArrayNo & ", 1.0, HT" & OutputTimeArrayNo & ")"
                                If OutputString.Length < 80 Then OutputString = OutputString & Space(80 - OutputString.Length)
                                OutputString = OutputString & "$ Node " & BLNodeList(CheckNodeIndex)


                                .WriteLine(OutputString)
                                OutputTimeArrayNo = OutputTimeArrayNo + 1
                            End If
                        End If
                    Next
                End If
            End If
            .WriteLine("C")
            .WriteLine("M     ENDIF")

            ' The sum lines are written only when at least one heat file exists.
            If FSO.FileExists(HeatRateFilename1) Or FSO.FileExists(HeatRateFilename2) Then
                .WriteLine("C")
                .WriteLine("C  Sum Backload, Heat1, and Heat2 Terms")
                .WriteLine("C")
                For Index = 0 To BLNodeList.GetUpperBound(0)
                    .WriteLine(TimesteppedBLNodes(Index))
                Next
            End If

        End With
        BLStreamWriter.Close()
        Exit Sub

ErrorHandler:
        Stop
        Exit Sub
        Resume
    End Sub

    ''' <summary>
    ''' Writes &lt;OutputFilename folder&gt;\&lt;base&gt;.snk. It contains sink nodes, their
    ''' conductors, sink arrays and the steady-state and transient assignments. Every section counts
    ''' only nodes with a positive CondSums, so node, conductor and array numbers stay aligned
    ''' between sections.
    ''' </summary>
    Public Sub OutputEqSinks()
        Dim Index2 As Integer
        Dim Index3 As Integer
        Dim SinkArrayNo As Integer 'Holds count of number of Backload Arrays 'true bl=1 heat2=2
        Dim NodeIndex As Integer 'Holds Eq Sink Node number
        Dim FSO As New Common.FSO2
        Dim SinkStreamWriter As Common.StreamWriterPlus
        Dim OutputTimeList() As Object 'Holds Eq Sink Time Array values
        Dim OutputString As String 'Holds output String
        Dim TempNodeIndex As Integer 'Holds Index to Temp Node for putting out no-heat-load comments
        Dim OutputArrayNo As Integer 'Tracks last-written Array number. Used to totalize steady state Node Totalizers
        Dim OutputTimeArrayNo As Integer 'Tracks last-written Array number. Used to account forsteady state and transient TimeArrays
        Dim LastTimeArrayNo As Integer 'Tracks last-written Array number. Used to track Transient Heat Arrays
        Dim SinkIndex As Integer
        Dim SinkConductorIndex As Integer

        On Error GoTo ErrorHandler
        SinkStreamWriter = Common.OpenStreamWriter(FSO.GetParentFolderName(OutputFilename) & "\" & FSO.GetBaseName(OutputFilename) & ".snk", True, True)
        If IsNothing(SinkStreamWriter) Then
            MsgBox("Error creating Output TextStream for EqSinks" & vbNewLine & RadkFilename)
            Exit Sub
        End If

        '+=+=+=+=+=+
        'Equivalent Sink Temps
        '+=+=+=+=+=+
        With SinkStreamWriter
            .WriteLine("C" & Space(79).Replace(" ", "-"))
            .WriteLine("C")
            .WriteLine("C Equivalent Sink Temperatures generated by TARP v" & ToCVR.Major & "." & ToCVR.Minor & "." & ToCVR.Revision)
            .WriteLine("C")
            .WriteLine("C   Files:")
            .WriteLine("C     Radk : " & RadkFilename & " (" & RadkFormat & ")")
            .WriteLine("C     Temp : " & TempFilename & " (" & TempFormat & ")")
            If FSO.FileExists(HeatRateFilename1) Then
                .WriteLine("C     Heat1: " & HeatRateFilename1 & " (" & HeatRateFormat1 & ")")
            End If
            If FSO.FileExists(HeatRateFilename2) Then
                .WriteLine("C     Heat2: " & HeatRateFilename2 & " (" & HeatRateFormat2 & ")")
            End If
            If FSO.FileExists(TMMFilename) Then
                .WriteLine("C     TMM  : " & TMMFilename & " (" & TMMFilename & ")")
            End If
            .WriteLine("C")
            .WriteLine("C   Parameters:")
            .WriteLine("C     Sigma: " & StefanBoltzman)
            .WriteLine("C     Toffset: " & TempOffset)
            If IgnoreSelfView Then
                .WriteLine("C     Self View not included (where Nodes i and j both in Backload Node List)")
            Else
                .WriteLine("C     Self View is included (where Nodes i and j both in Backload Node List)")
            End If
            .WriteLine("C     E_Degraded: " & DegradedEmissivity)
            .WriteLine("C     T_Constraint: " & LowerTemperatureConstraint)
            .WriteLine("C")
            .WriteLine("C" & Space(79).Replace(" ", "-"))

            .WriteLine("C")
            .WriteLine("C Eq Sink Nodes")
            .WriteLine("C")

            ' A zero start number is replaced by 1. This also changes the stored setting, so a
            ' later WriteToSession saves 1.
            If StartingNodeNo = 0 Then StartingNodeNo = 1
            If StartingArrayNo = 0 Then StartingArrayNo = 1
            If StartingCondNo = 0 Then StartingCondNo = 1
            ' Sink node numbers run on from StartingNodeNo, one per node with conductors.
            NodeIndex = StartingNodeNo

            For Index2 = 0 To BLNodeList.GetUpperBound(0)
                If CondSums(Index2) > 0.0 Then
                    ' Fields start at columns 20, 40 and 80: node number, 25.0, -1.0, then the "$"
                    ' comment.
                    OutputString = Space(7) & "-" & NodeIndex.ToString & ","
                    If OutputString.Length < 20 Then
                        OutputString &= Space(20 - OutputString.Length)
                    End If
                    OutputString &= "25.0,"
                    If OutputString.Length < 40 Then
                        OutputString &= Space(40 - OutputString.Length)
                    End If
                    OutputString &= "-1.0"
                    If OutputString.Length < 80 Then
                        OutputString &= Space(80 - OutputString.Length)
                    End If
                    OutputString &= "$ Sink Temperature Node for " & BLNodeList(Index2)
                    .WriteLine(OutputString)
                    NodeIndex = NodeIndex + 1
                End If
            Next

            .WriteLine("C")
            .WriteLine("C Eq Sink Conductor Sums from Radk File: " & RadkFilename)
            .WriteLine("C")
            NodeIndex = StartingNodeNo
            SinkConductorIndex = StartingCondNo

            For Index2 = 0 To BLNodeList.GetUpperBound(0)
                If CondSums(Index2) > 0.0 Then
                    ' Each line joins a sink conductor to its sink node and the original node,
                    ' with the summed conductance as its value.
                    OutputString = Space(7) & "-" & SinkConductorIndex.ToString & ","
                    If OutputString.Length < 20 Then
                        OutputString &= Space(20 - OutputString.Length)
                    End If
                    OutputString &= NodeIndex.ToString & ","
                    If OutputString.Length < 40 Then
                        OutputString &= Space(40 - OutputString.Length)
                    End If
                    OutputString &= BLNodeList(Index2) & ","
                    If OutputString.Length < 60 Then
                        OutputString &= Space(60 - OutputString.Length)
                    End If
                    OutputString &= CondSums(Index2).ToString
                    If OutputString.Length < 80 Then
                        OutputString &= Space(80 - OutputString.Length)
                    End If
                    .WriteLine(OutputString)

                    SinkConductorIndex = SinkConductorIndex + 1
                    NodeIndex = NodeIndex + 1
                End If
            Next

            ' The time array and sink arrays exist only when a transient cycle exists.
            If TempDataSet.LastCycleStart <> -1 And TempDataSet.LastCycleEnd <> -1 Then

                .WriteLine("C")
                .WriteLine("C Eq Sink Arrays from Radk File: " & RadkFilename)
                .WriteLine("C                     Temp File: " & TempFilename)
                If FSO.FileExists(HeatRateFilename1) Then
                    .WriteLine("C                     Heat1 File: " & HeatRateFilename1)
                End If
                If FSO.FileExists(HeatRateFilename2) Then
                    .WriteLine("C                     Heat2 File: " & HeatRateFilename2)
                End If
                .WriteLine("C")

                'Create Array to hold Array times withoutn SS entries
                ReDim OutputTimeList(TempDataSet.NoOutputTimeSteps - 1)
                Index3 = 0

                For Index2 = 0 To TempDataSet.NoTimesteps - 1
                    If CBool(TempDataSet.OutputTimeSteps(Index2)) And TempDataSet.TimeSteps(Index2) <> "SS" Then
                        OutputTimeList(Index3) = TempDataSet.TimeSteps(Index2)
                        Index3 = Index3 + 1
                    End If
                Next

                ' After the resize, the upper bound equals the number of times, which is the count
                ' passed to FormatArray.
                ReDim Preserve OutputTimeList(Index3)
                .WriteLine("C")
                .WriteLine(Common.FormatArray(OutputTimeList, OutputTimeList.GetUpperBound(0), StartingArrayNo, "Eq Sink Time Array"))
                .WriteLine("C")
                ' The DA11MC calls below start from the same number and skip the same nodes.
                OutputTimeArrayNo = StartingArrayNo + 1L

                For Index2 = 0 To BLNodeList.GetUpperBound(0)
                    If CondSums(Index2) > 0.0 Then
                        ReDim OutputList(SinkValueList.GetUpperBound(1))
                        ' With a steady-state step, column 0 is left out, as in the backload
                        ' arrays.
                        If TempDataSet.SSIndex <> -1 Then
                            For Index3 = 1 To OutputTimeList.GetUpperBound(0)
                                OutputList(Index3 - 1) = SinkValueList(Index2, Index3)
                            Next
                            ReDim Preserve OutputList(OutputList.GetUpperBound(0) - 1)
                        Else
                            For Index3 = 0 To SinkValueList.GetUpperBound(1)
                                OutputList(Index3) = SinkValueList(Index2, Index3)
                            Next
                        End If
                        .WriteLine(Common.FormatArray(OutputList, OutputList.GetUpperBound(0) + 1, OutputTimeArrayNo, "Eq Sink Array for Node " & BLNodeList(Index2)))
                        .WriteLine("C")
                        OutputTimeArrayNo = OutputTimeArrayNo + 1
                    End If
                Next
            End If

            .WriteLine("M     IF(NSOL.LE.1) THEN    $ Steady State Equivalent Sinks")

            If TempDataSet.SSIndex <> -1 Then
                NodeIndex = StartingNodeNo

                .WriteLine("C")
                .WriteLine("C Steady State Eq Sinks from Radk File: " & RadkFilename)
                .WriteLine("C                            Temp File: " & TempFilename)
                If FSO.FileExists(HeatRateFilename1) Then
                    .WriteLine("C                            Heat1 File: " & HeatRateFilename1)
                End If
                If FSO.FileExists(HeatRateFilename2) Then
                    .WriteLine("C                            Heat2 File: " & HeatRateFilename2)
                End If

                .WriteLine("C")

                For Index2 = 0 To BLNodeList.GetUpperBound(0)
                    If CondSums(Index2) > 0.0 Then
                        ' Column 0 is the steady-state sink temperature. T<n> uses the same sink
                        ' node number as the node section.
                        OutputString = "M" & Space(7) & "T" & NodeIndex.ToString & " = " & SinkValueList(Index2, 0).ToString
                        If OutputString.Length < 80 Then
                            OutputString = OutputString & Space(80 - OutputString.Length)
                        End If
                        OutputString = OutputString & "$ Node " & BLNodeList(Index2)
                        .WriteLine(OutputString)
                        NodeIndex = NodeIndex + 1
                    End If
                Next
            Else
                .WriteLine("C")
                .WriteLine("C" & Space(7) & "No Steady State Eq Sinks Generated")
            End If

            .WriteLine("C")
            .WriteLine("M     ELSE                  $ Transient Eq Sinks")


            If TempDataSet.LastCycleStart <> -1 And TempDataSet.LastCycleEnd <> -1 Then

                .WriteLine("C")
                .WriteLine("C Transient Eq Sinks from Radk File: " & RadkFilename)
                .WriteLine("C                         Temp File: " & TempFilename)
                If FSO.FileExists(HeatRateFilename1) Then
                    .WriteLine("C                         Heat1 File: " & HeatRateFilename1)
                End If
                If FSO.FileExists(HeatRateFilename2) Then
                    .WriteLine("C                         Heat2 File: " & HeatRateFilename2)
                End If
                .WriteLine("C")

                ' Restarted at the values used for the arrays, so each call names its own node's
                ' sink array.
                OutputTimeArrayNo = StartingArrayNo + 1L
                NodeIndex = StartingNodeNo

                For Index2 = 0 To BLNodeList.GetUpperBound(0)
                    If CondSums(Index2) > 0.0 Then
                        ' Example with StartingArrayNo 1 and StartingNodeNo 1: the first node gets
                        ' "CALL DA11MC(<last time>, TIMEN, A1, A2, 1.0, T1)".
                        OutputString = "M" & Space(7) & "CALL DA11MC(" & TempDataSet.TimeSteps(TempDataSet.NoTimesteps - 1) & ", TIMEN, A" & StartingArrayNo & ", A" & OutputTimeArrayNo & ", 1.0, T" & NodeIndex.ToString & ")"
                        If OutputString.Length < 80 Then
                            OutputString = OutputString & Space(80 - OutputString.Length)
                        End If
                        OutputString = OutputString & "$ Node " & BLNodeList(Index2)
                        .WriteLine(OutputString)
                        OutputTimeArrayNo = OutputTimeArrayNo + 1
                        NodeIndex = NodeIndex + 1
                    End If
                Next


            End If
            .WriteLine("C")
            .WriteLine("M     ENDIF")

        End With
        SinkStreamWriter.Close()

        Exit Sub
ErrorHandler:
        Stop
        Exit Sub
        Resume

    End Sub

    ''' <summary>
    ''' The largest value of a node over all time steps of a heat data set. A node whose peak is
    ''' not above 1E-20 takes no HT number.
    ''' </summary>
    Private Shared Function PeakHeat(ByVal HeatDataSet As tarpDataSet, ByVal NodeIndex As Integer) As Single
        Dim TimeIndex As Integer
        PeakHeat = 0
        For TimeIndex = 0 To HeatDataSet.NoTimesteps - 1
            If HeatDataSet.GetDataPoint(NodeIndex, TimeIndex) > PeakHeat Then PeakHeat = HeatDataSet.GetDataPoint(NodeIndex, TimeIndex)
        Next
    End Function

    ''' <summary>
    ''' Copies the settings only. Results and datasets are not copied, so Calculate must run on the
    ''' copy before output. DereferencedBLNodes keeps the constructor value.
    ''' </summary>
    Public Function Clone() As tarpBackload
        '+=+=+=+=+=+=+=+=+=+=+    Copies the current object to a new tarpBackload
        Dim Output As New tarpBackload
        Dim Count As Long

        With Output
            .SheetName = SheetName
            .TempOffset = TempOffset
            .StefanBoltzman = StefanBoltzman
            .StartingArrayNo = StartingArrayNo
            .StartingCondNo = StartingCondNo
            .StartingNodeNo = StartingNodeNo
            .IgnoreSelfView = IgnoreSelfView
            ReDim .BLNodes(BLNodes.GetUpperBound(0))
            ReDim .IgnoreNodes(IgnoreNodes.GetUpperBound(0))
            ReDim .UseTMMNodes(UseTMMNodes.GetUpperBound(0))
            For Count = 0 To BLNodes.GetUpperBound(0)
                .BLNodes(Count) = BLNodes(Count)
            Next
            For Count = 0 To IgnoreNodes.GetUpperBound(0)
                .IgnoreNodes(Count) = IgnoreNodes(Count)
            Next
            For Count = 0 To UseTMMNodes.GetUpperBound(0)
                .UseTMMNodes(Count) = UseTMMNodes(Count)
            Next
            .RadkFilename = RadkFilename
            .RadkFormat = RadkFormat
            .TempFilename = TempFilename
            .TempFormat = TempFormat
            .HeatRateFilename1 = HeatRateFilename1
            .HeatRateFormat1 = HeatRateFormat1
            .HeatRateFilename2 = HeatRateFilename2
            .HeatRateFormat2 = HeatRateFormat2
            .TMMFilename = TMMFilename
            .TMMFormat = TMMFormat
            .OutputFilename = OutputFilename
            .OutputFormat = OutputFormat
            .ValidationFilename = ValidationFilename
            .DegradedEmissivity = DegradedEmissivity
            .LowerTemperatureConstraint = LowerTemperatureConstraint
            .UseT4Average = UseT4Average
            .OutputBackloadToExcel = OutputBackloadToExcel
            .OutputSinksToExcel = OutputSinksToExcel

        End With
        Return Output
    End Function
End Class
