Namespace TARP
    Partial Public Class tarpSession
        Inherits System.Windows.Forms.Control

#Region "tarpUserDataSet"
        Partial Public Class tarpUserDataSetCollection
            Inherits System.Collections.CollectionBase

            ''' <summary>
            ''' Class to hold values for a UserDataSet
            ''' </summary>
            Partial Public Class tarpUserDataSet
                Inherits tarpDataSetCollection.tarpDataSet

                ''' <summary>
                ''' Builds VaryingData from the results named by SourceFile, InputFile, EnvHeatFile
                ''' and RadkFile, with one row per user row and one column per time step. It then
                ''' fills TimeSteps, NodeList and OutputTimeStepsBool. UserRows is read from index
                ''' 1, so element 0 never takes part.
                ''' </summary>
                Public Sub Calculate()

                    ' FSO supplies the file checks and the path pieces used to find SourceFile and
                    ' build CoverFilename. A new Common.FSO2 is made on each call and is dropped
                    ' when the Sub ends.
                    Dim FSO As New Common.FSO2
                    ' j walks the user rows in each row loop, always starting at 1. It is reused
                    ' for time step indexes when TimeSteps and OutputTimeStepsBool are filled. k
                    ' walks time steps and the group lists. Loops reuse these variables in turn,
                    ' so a loop must set its own counter and not rely on the value the previous
                    ' loop left.
                    Dim i As Integer, j As Integer
                    Dim k As Integer
                    Dim NodeName As String
                    Dim NominalName As String
                    ' TempLevel holds -2, -1 or a group level. Because it is declared as Object,
                    ' its comparisons with GroupLevel and with the constants, and its CByte and
                    ' CInt conversions, all work on the boxed value at run time.
                    Dim TempLevel As Object
                    ' NodeIndex takes the result of each index lookup or binary search below. -1
                    ' means the name was not found, and each reading branch tests for -1 before it
                    ' touches any data.
                    Dim NodeIndex As Integer
                    ' index2 holds the position of a row's second name, the part after "|". Only
                    ' the heat flow and conductance branch uses it, and there both positions must
                    ' be found before anything is read.
                    Dim index2 As Integer
                    Dim CalcStartTime As Date
                    Dim Mod62 As ThermalModel
                    Dim ModID As Integer
                    Dim Message As String
                    Dim TSIndex As Integer
                    Dim TimeStep As String
                    Dim TopDataDirectory As String
                    Dim FirstPass As Boolean = False
                    ' Only the node-to-node branch uses these. There each conductor's value is
                    ' worked out in Flow as a Single and then added into the row, and CondKey and
                    ' CondIndex tie the conductor to its ends and to its conductance series.
                    Dim Flow As Single, CondKey As String, CondIndex As Integer

                    ' TC keeps the session's tree while the Sub runs. TreeViewControl is set to
                    ' Nothing so the session has no tree attached while its data is reloaded. The
                    ' tree is given back from TC in the error handler, on the missing-source exit
                    ' and after LoadFile.
                    Dim TC As TreeView = TreeViewControl
                    TreeViewControl = Nothing

                    ' The label L0 sits right below, so the first pass reaches it with Err.Number
                    ' 0 and runs the Else branch. Any later run-time error jumps back to L0, shows
                    ' the message, joins the session's tree again if it is still held in TC and
                    ' leaves the Sub. Nothing else after the failing step runs, including the reset
                    ' of IsRunning at the end.
                    On Error GoTo L0

L0:
                    If Err.Number <> 0 Then
                        MsgBox("Error in UserDataSet.Calculate method" & vbCrLf & Err.Description)
                        ' TC is cleared once the tree has been given back after LoadFile. An error
                        ' raised after that point therefore does not assign the tree again, while
                        ' an error raised before it restores the tree here.
                        If Not IsNothing(TC) Then TreeViewControl = TC
                    Else
                        Mod62 = Nothing
                        CalcStartTime = Now
                        Dim ApplicationDir As String = ""
                        'TOPLevel Data
                        If ValidLicense = False Then Exit Sub

                        'Create the Cover Input file.  If there is one in the directory already delete it....

                        If FSO.FileExists(SourceFile) Then
                            ' The cover file name is built from the parent folder and base name
                            ' of SourceFile, with the .uds extension. When SourceFile is empty or
                            ' missing, the calculation ends here with the session's tree joined
                            ' again, so no earlier cover file is read.
                            CoverFilename = FSO.GetParentFolderName(SourceFile) + "\" + FSO.GetBaseName(SourceFile) + ".uds"
                        Else
                            ' This exit comes before VaryingData, TimeSteps, NodeList or any
                            ' HeatFlowData flag is touched, so they keep whatever an earlier run
                            ' left in them.
                            MsgBox("Source File not specified for UserDataSet...exiting")
                            TreeViewControl = TC
                            Exit Sub
                        End If
                        ' Any old cover file is removed, so CreateFile does not start from an
                        ' existing file.
                        If FSO.FileExists(CoverFilename) Then
                            ' Kill deletes the file directly. If the file cannot be removed, the
                            ' run-time error sends control to L0, the message is shown and the
                            ' calculation stops before any data is read.
                            Kill(CoverFilename)
                        End If

                        'Parse the UserRows into the HeatFlowData object
                        '1.  Set flags
                        HeatFlowData.ProcessTemps = False
                        ' All Process flags are cleared first, so only what this set's rows ask
                        ' for is loaded. HFCalculateNodes, HFCalculateSubmodels and
                        ' HFCalculateGroups are only ever set to True in this method, never
                        ' cleared, so they keep any value they had before this call.
                        HeatFlowData.ProcessHeats = False
                        HeatFlowData.ProcessConds = False
                        HeatFlowData.ProcessCaps = False
                        HeatFlowData.ProcessEnvHeats = False
                        HeatFlowData.ProcessHeatFlows = False
                        HeatFlowData.ProcessRadks = False
                        HeatFlowData.ProcessBackloads = False
                        HeatFlowData.ProcessSinks = False

                        ' Each row is three level letters (NOD, SUB or GRP), one skipped
                        ' character, a variable name and its argument in parentheses. Example: in
                        ' "NOD HF(A|B)" the "(" is at index 6, so Substring(4, 2) gives "HF". A
                        ' row with no "(" gives a negative length, throws and ends in the L0
                        ' handler.
                        For j = 1 To UserRows.GetUpperBound(0)

                            'Look at the variable name extracted from the UserData Set
                            Select Case UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4).Trim.ToUpper

                                ' TEMP, TMAX and TMIN all read from the Temps data later on,
                                ' including the Max and Min parameter series for submodels and
                                ' groups, so ProcessTemps is the only flag these three need.
                                Case "TEMP"

                                    'Need Temps
                                    HeatFlowData.ProcessTemps = True

                                Case "TMAX"

                                    'Need Temps
                                    HeatFlowData.ProcessTemps = True

                                Case "TMIN"

                                    'Need Temps
                                    HeatFlowData.ProcessTemps = True

                                Case "HEAT"

                                    'Need Heats
                                    HeatFlowData.ProcessHeats = True
                                    'Need Temps: the output file's format is found on reading
                                    'them, and each row is as wide as their time steps
                                    HeatFlowData.ProcessTemps = True

                                ' ENV rows read only from EnvHeats in the second pass, copying its
                                ' own count of time steps for found names, so no other data set is
                                ' asked for.
                                Case "ENV"

                                    'Need Env Heats
                                    HeatFlowData.ProcessEnvHeats = True

                                ' HF and its HFL, HFR and HFK variants need conductances, heats
                                ' and temperatures as well as the flows themselves. The level
                                ' prefix decides which HFCalculate flag is raised.
                                Case "HF"

                                    'Need HeatFlows
                                    HeatFlowData.ProcessHeatFlows = True
                                    'Need Conds
                                    HeatFlowData.ProcessConds = True
                                    'Need Heat Flows
                                    HeatFlowData.ProcessHeats = True
                                    ' Temperatures are needed because node-to-node rows of the HF
                                    ' family multiply each conductor's value by a temperature
                                    ' difference or by a difference of fourth powers.
                                    HeatFlowData.ProcessTemps = True
                                    ' The level prefix is compared exactly, so only upper-case
                                    ' NOD, SUB or GRP raise one of these flags. A row starting
                                    ' with other letters raises none of the three but is still
                                    ' read later, at the submodel level.
                                    If UserRows(j).Substring(0, 3) = "NOD" Then HFCalculateNodes = True
                                    If UserRows(j).Substring(0, 3) = "SUB" Then HFCalculateSubmodels = True
                                    If UserRows(j).Substring(0, 3) = "GRP" Then HFCalculateGroups = True

                                Case "HFL"

                                    'Need HeatFlows
                                    HeatFlowData.ProcessHeatFlows = True
                                    'Need Conds
                                    HeatFlowData.ProcessConds = True
                                    'Need Heat Flows
                                    HeatFlowData.ProcessHeats = True
                                    HeatFlowData.ProcessTemps = True
                                    ' HFL and HFR raise HFCalculateGroups for every level, not
                                    ' only for GRP rows.
                                    HFCalculateGroups = True
                                    If UserRows(j).Substring(0, 3) = "NOD" Then HFCalculateNodes = True
                                    If UserRows(j).Substring(0, 3) = "SUB" Then HFCalculateSubmodels = True
                                    If UserRows(j).Substring(0, 3) = "GRP" Then HFCalculateGroups = True

                                Case "HFR"

                                    'Need HeatFlows
                                    HeatFlowData.ProcessHeatFlows = True
                                    'Need Conds
                                    HeatFlowData.ProcessConds = True
                                    'Need Heat Flows
                                    HeatFlowData.ProcessHeats = True
                                    HeatFlowData.ProcessTemps = True
                                    HFCalculateGroups = True
                                    If UserRows(j).Substring(0, 3) = "NOD" Then HFCalculateNodes = True
                                    If UserRows(j).Substring(0, 3) = "SUB" Then HFCalculateSubmodels = True
                                    If UserRows(j).Substring(0, 3) = "GRP" Then HFCalculateGroups = True

                                Case "HFK"

                                    'Need HeatFlows
                                    HeatFlowData.ProcessHeatFlows = True
                                    'Need Conds
                                    HeatFlowData.ProcessConds = True
                                    'Need Heat Flows
                                    HeatFlowData.ProcessHeats = True
                                    HeatFlowData.ProcessTemps = True
                                    ' HFK is the only heat flow variant that also asks for
                                    ' radiation data. HF, HFL and HFR leave ProcessRadks as the
                                    ' earlier rows of this pass set it.
                                    HeatFlowData.ProcessRadks = True
                                    If UserRows(j).Substring(0, 3) = "NOD" Then HFCalculateNodes = True
                                    If UserRows(j).Substring(0, 3) = "SUB" Then HFCalculateSubmodels = True
                                    If UserRows(j).Substring(0, 3) = "GRP" Then HFCalculateGroups = True

                                ' Sinks also need environment heats, radiation and temperatures.
                                Case "SINK"

                                    'Need Sinks
                                    HeatFlowData.ProcessSinks = True
                                    'Need Env Heats
                                    HeatFlowData.ProcessEnvHeats = True
                                    'Need Rads
                                    HeatFlowData.ProcessRadks = True
                                    'Need Temps
                                    HeatFlowData.ProcessTemps = True

                                ' Backloads need radiation and temperatures but not environment
                                ' heats, unlike SINK.
                                Case "BL"

                                    'Need BackLoads
                                    HeatFlowData.ProcessBackloads = True
                                    'Need Rads
                                    HeatFlowData.ProcessRadks = True
                                    'Need Temps
                                    HeatFlowData.ProcessTemps = True

                                Case "COND"

                                    'Need Conds
                                    HeatFlowData.ProcessConds = True

                                Case "GL", "GR"

                                    'Need Conds
                                    HeatFlowData.ProcessConds = True
                                    'Need Temps and the network, which the rows are read over
                                    HeatFlowData.ProcessTemps = True
                                    HeatFlowData.ProcessHeatFlows = True

                                ' GK differs from GL and GR in also needing radiation data.
                                Case "GK"

                                    'Need Conds
                                    HeatFlowData.ProcessConds = True
                                    'NEED Rads
                                    HeatFlowData.ProcessRadks = True
                                    'Need Temps and the network, as for GL and GR
                                    HeatFlowData.ProcessTemps = True
                                    HeatFlowData.ProcessHeatFlows = True

                                Case "CAP"

                                    'Need Caps
                                    HeatFlowData.ProcessCaps = True
                                    'Need Temps, as for HEAT
                                    HeatFlowData.ProcessTemps = True

                                ' Every name handled by the loops further down must also be listed
                                ' here, or the data it reads is never asked for in the cover file.
                                Case Else

                                    'Problem....
                                    MsgBox("Variable in " + UserRows(j) + " not found")

                            End Select

                        Next

                        Toffset = Toffset
                        ' SigmaVal, not Sigma, is the constant the node-to-node radiation formula
                        ' multiplies by, so it is refreshed from Sigma on every run before any row
                        ' is read.
                        SigmaVal = Sigma

                        ' Toffset and Sigma are also handed to HeatFlowData before the cover file
                        ' is built. The node-to-node radiation formula further down adds
                        ' coverGlobals.Toffset to each temperature, not this value, so the two
                        ' must agree for the flows to match.
                        HeatFlowData.txtToffset = Toffset
                        HeatFlowData.txtSigma = Sigma

                        ' The performance options are set to True on every run, for temperature,
                        ' heat, conductance, capacitance and network data alike, whatever they
                        ' held before.
                        HeatFlowData.OptimizePerformanceforTemp = True
                        HeatFlowData.OptimizePerformanceforHeat = True
                        HeatFlowData.OptimizePerformanceforCond = True
                        HeatFlowData.OptimizePerformanceforCap = True
                        HeatFlowData.OptimizePerformanceforNetwork = True

                        ' The session's results file becomes the cover file's output file. The
                        ' input, environment heat and radiation file names are passed on from the
                        ' session unchanged.
                        HeatFlowData.OutputFile = SourceFile
                        HeatFlowData.InputFile = InputFile
                        HeatFlowData.EnvHeatFile = EnvHeatFile
                        HeatFlowData.RadkFile = RadkFile

                        'Create the input files...
                        CalcStartTime = Now

                        ' CoverFilename is the same path that was deleted above and that LoadFile
                        ' reads below, so the file CreateFile writes is the one that is then
                        ' loaded.
                        HeatFlowData.CoverFilename = CoverFilename
                        ' Writes the cover file from the flags and file names set above. Those
                        ' must all be in place before this call, and the file must exist before
                        ' LoadFile reads it. CreateFile reads the group file into Groups, which
                        ' starts empty so that a later run does not ask about the groups of the
                        ' last one.
                        HeatFlowData.Groups = New tarpGroupCollection
                        HeatFlowData.CreateFile(Nothing)

                        ' IsRunning is raised before LoadFile and again after it. It is lowered
                        ' only at the very end of the Sub, once every step has completed.
                        IsRunning = True

                        'Create the COVER Object
                        HeatFlowData.Groups = New tarpGroupCollection

                        TreeViewControl = Nothing
                        ' The group collection was replaced just above, so the groups read here
                        ' are the only ones the GRP level lookup below sees. The file is read
                        ' while TreeViewControl is Nothing.
                        HeatFlowData.LoadFile(CoverFilename, True)
                        IsRunning = True

                        ' The tree is given back to the session once loading is done. From here TC
                        ' is Nothing, so the error handler no longer touches TreeViewControl.
                        TreeViewControl = TC
                        TC = Nothing

                        'Wait for threads to terminate...
                        Do Until HeatFlowData.QueryThreads = 0
                        Loop
                        ' By now the QueryThreads loop above has waited, without yielding, until
                        ' no threads remain, so the arrays read below are complete. Row j of
                        ' UserRows fills VaryingData row j - 1. Every row is as wide as the Temps
                        ' time step count, so no other data set read below may have more time
                        ' steps than Temps. Example: UserRows up to index 4 and 100 temperature
                        ' steps give rows 0 to 3 and columns 0 to 99.
                        ReDim VaryingData(UserRows.GetUpperBound(0) - 1, HeatFlowData.Temps.NoTimesteps - 1)
                        ' VaryingNodeList and VaryingNodeIndexes have one zero-based entry per
                        ' user row, matching the first dimension of VaryingData. With UserRows
                        ' holding only element 0, the bound is -1, all three arrays are empty and
                        ' the loop below does not run.
                        ReDim VaryingNodeList(UserRows.GetUpperBound(0) - 1)
                        ReDim VaryingNodeIndexes(UserRows.GetUpperBound(0) - 1)
                        ' This second pass reads each row's values from the loaded data. It parses
                        ' the variable name exactly as the flag pass did, so a row whose name
                        ' matched nothing there falls to Case Else here as well.
                        For j = 1 To UserRows.GetUpperBound(0)
                            Dim differentiator As Integer
                            ' Each row starts from the submodel level with no second name: -2 marks
                            ' a node, -1 a submodel and 0 or more a group level, which a GRP row
                            ' raises to its groups' level.
                            TempLevel = -1
                            Dim SubNominalName As String = Nothing
                            '1.  Remove the variable stuff
                            NodeName = UserRows(j).Substring(UserRows(j).IndexOf("(") + 1)
                            ' A row with no "|" has a single name and SubNominalName stays
                            ' Nothing. The two-name lookups further down then receive Nothing as
                            ' their second name.
                            If NodeName.IndexOf("|") = -1 Then
                                NodeName = NodeName.Replace(")", "").Trim
                            Else
                                'The Named value has a differentiator.  E.g. TEMP(NODE1|G1).....
                                SubNominalName = NodeName.Substring(NodeName.IndexOf("|") + 1).Replace(")", "").Trim
                                NodeName = NodeName.Substring(0, NodeName.IndexOf("|")).Trim
                            End If
                            ' A prefix other than NOD, SUB or GRP leaves TempLevel at -1, so such
                            ' a row is looked up by the submodel branches below.
                            If UserRows(j).Substring(0, 3) = "NOD" Then TempLevel = -2
                            If UserRows(j).Substring(0, 3) = "SUB" Then TempLevel = -1
                            If UserRows(j).Substring(0, 3) = "GRP" Then
                                ' The groups searched here are the ones LoadFile read from the
                                ' cover file into the fresh collection. A GRP row whose names
                                ' match none of them is read as a submodel by the branches below.
                                For k = 0 To HeatFlowData.Groups.Count - 1
                                    If NodeName = HeatFlowData.Groups.Item(k).GroupName Then
                                        ' The level taken is the highest GroupLevel among groups
                                        ' named NodeName or SubNominalName of this row. Example:
                                        ' G1 at level 2 and G2 at level 3 give 3. With no matching
                                        ' group, TempLevel stays -1.
                                        If HeatFlowData.Groups.Item(k).GroupLevel > TempLevel Then TempLevel = HeatFlowData.Groups.Item(k).GroupLevel
                                    End If
                                    If SubNominalName = HeatFlowData.Groups.Item(k).GroupName Then
                                        If HeatFlowData.Groups.Item(k).GroupLevel > TempLevel Then TempLevel = HeatFlowData.Groups.Item(k).GroupLevel
                                    End If
                                Next
                            End If
                            ' NominalName is parsed exactly as in the flag pass: the characters
                            ' from index 4 up to the "(", trimmed and upper-cased. So "NOD temp
                            ' (X)" and "NOD TEMP(X)" pick the same case.
                            NominalName = UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4).Trim.ToUpper
                            Select Case NominalName
                                Case "TEMP"
                                    ' The row text and its VaryingData row number are stored side
                                    ' by side. When the sort reorders the names,
                                    ' VaryingNodeIndexes still gives the data row each name
                                    ' belongs to.
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.Temps.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.Temps.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            ' The message is shown once for each row whose name is
                                            ' not found. A missing name used in several rows
                                            ' raises several messages before the run goes on.
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                ' A name that is not found gets the same fill value
                                                ' at every time step after the message, so its row
                                                ' still has full width.
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.Temps.GetSubmodelIndex(NodeName, 1, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Temps.LocalSubmodelData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.Temps.GetGroupIndex(NodeName, CByte(TempLevel), False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Temps.LocalGroupData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                Case "TMAX"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    ' At node level, TMAX and TMIN return the plain node
                                    ' temperature series, the same as TEMP. Only submodels and
                                    ' groups use the Max and Min parameters.
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.Temps.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.Temps.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        ' Submodel and group maxima are looked up as parameters
                                        ' named with a "Max" prefix, e.g. "MaxWALL" for the name
                                        ' WALL.
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.Temps.GetSubmodelParameterIndex("Max" + NodeName, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Temps.LocalSubmodelParameterData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.Temps.GetParameterIndex("Max" + NodeName, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Temps.LocalParameterData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                Case "TMIN"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.Temps.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.Temps.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        ' As for TMAX, but with a "Min" prefix.
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.Temps.GetSubmodelParameterIndex("Min" + NodeName, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Temps.LocalSubmodelParameterData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.Temps.GetParameterIndex("Min" + NodeName, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Temps.LocalParameterData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' HEAT values come from the Heats data, and Heats.NoTimesteps
                                ' points are copied for a found name. The width of VaryingData was
                                ' set from Temps.
                                Case "HEAT"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.Heats.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.Heats.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.Heats.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Heats.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.Heats.GetSubmodelIndex(NodeName, 1, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Heats.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Heats.LocalSubmodelData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.Heats.GetGroupIndex(NodeName, CByte(TempLevel), False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Heats.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Heats.LocalGroupData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' ENV rows copy node, submodel or group series from EnvHeats in
                                ' the same three-level pattern as TEMP, using EnvHeats' own step
                                ' count for found names.
                                Case "ENV"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.EnvHeats.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.EnvHeats.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.EnvHeats.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.EnvHeats.GetSubmodelIndex(NodeName, 1, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.EnvHeats.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.EnvHeats.LocalSubmodelData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.EnvHeats.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.EnvHeats.GetGroupIndex(NodeName, CByte(TempLevel), False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.EnvHeats.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.EnvHeats.LocalGroupData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.EnvHeats.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' SINK rows copy node, submodel or group series from EqSinks in
                                ' the same three-level pattern, with EqSinks' own step count for
                                ' found names.
                                Case "SINK"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.EqSinks.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.EqSinks.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.EqSinks.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.EqSinks.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.EqSinks.GetSubmodelIndex(NodeName, 1, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.EqSinks.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.EqSinks.LocalSubmodelData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.EqSinks.GetGroupIndex(NodeName, CByte(TempLevel), False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.EqSinks.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.EqSinks.LocalGroupData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.EqSinks.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' BL rows copy from Backloads in the same three-level pattern.
                                ' Their values are later replaced by the plotted series in the
                                ' copy-back loop at the end.
                                Case "BL"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.Backloads.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.Backloads.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.Backloads.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Backloads.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.Backloads.GetSubmodelIndex(NodeName, 1, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Backloads.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Backloads.LocalSubmodelData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.Backloads.GetGroupIndex(NodeName, CByte(TempLevel), False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Backloads.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Backloads.LocalGroupData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' CAP rows copy node, submodel or group series from Caps, using
                                ' Caps' own step count for found names.
                                Case "CAP"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    If TempLevel = -2 Then
                                        '1.  Node
                                        NodeIndex = HeatFlowData.Caps.GetNodeIndex(NodeName)
                                        If NodeIndex <> -1 Then
                                            For k = 0 To HeatFlowData.Caps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = HeatFlowData.Caps.GetDataPoint(NodeIndex, k)
                                            Next
                                        Else
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Caps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  submodel
                                            NodeIndex = HeatFlowData.Caps.GetSubmodelIndex(NodeName, 1, False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Caps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Caps.LocalSubmodelData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            NodeIndex = HeatFlowData.Caps.GetGroupIndex(NodeName, CByte(TempLevel), False)
                                            If NodeIndex <> -1 Then
                                                For k = 0 To HeatFlowData.Caps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = HeatFlowData.Caps.LocalGroupData(NodeIndex, k)
                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.Caps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' All seven two-name variables share this branch. differentiator
                                ' picks what is read, and the row's level picks where it is read
                                ' from: the node conductor list, the submodel tables or the group
                                ' tables.
                                Case "HF", "HFL", "HFR", "HFK", "GL", "GR", "GK"
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    '2.  HF(to;From|G2)
                                    'Get the differentiator....
                                    Select Case UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4).Trim.ToUpper
                                        ' differentiator picks the first index of the heat flow
                                        ' arrays: GL 0, HFL 1, GR 2, HFR 3, GK 4, HFK 5. HF uses
                                        ' -1, which below means the sum of indices 1, 3 and 5, so
                                        ' an HF value equals HFL + HFR + HFK.
                                        Case "HF"
                                            differentiator = -1
                                        Case "HFL"
                                            differentiator = 1
                                        Case "HFR"
                                            differentiator = 3
                                        Case "HFK"
                                            differentiator = 5
                                        Case "GL"
                                            differentiator = 0
                                        Case "GR"
                                            differentiator = 2
                                        Case "GK"
                                            differentiator = 4
                                    End Select
                                    ' Node-to-node rows are built from the model's conductor list
                                    ' rather than a stored table. Both names must be nodes found
                                    ' in Temps, because their temperatures are read by index for
                                    ' the flow variants.
                                    If TempLevel = -2 Then
                                        '1.  Node/Node
                                        NodeIndex = HeatFlowData.Temps.GetNodeIndex(NodeName)
                                        index2 = HeatFlowData.Temps.GetNodeIndex(SubNominalName)
                                        If NodeIndex <> -1 And index2 <> -1 Then
                                            ' Nodes have no heat flow arrays: the conductors joining the two nodes
                                            ' are summed here as MakeGroupHeatFlows sums them for groups, only
                                            ' those of the row's type (L, R, Rk) unless HF. GL, GR and GK sum the
                                            ' conductances; the flows are into I from J, G(Tj - Ti) for a linear
                                            ' and Sigma G((Tj + Toffset)^4 - (Ti + Toffset)^4) for a radiation
                                            ' conductor.
                                            For Each Cond As ThermalModel.tmmConductorsCollection.tmmConductor In HeatFlowData.BHF.TMMNetwork.tmmConductors
                                                ' Each conductor's key is its two ends, each written
                                                ' as submodel name plus node number without sign.
                                                ' Example: SubmodelI "WALL", NodeI -12, SubmodelJ
                                                ' "SKIN" and NodeJ 3 give "WALL12|SKIN3". That key
                                                ' matches a row naming WALL12 and SKIN3 in either
                                                ' order.
                                                CondKey = Cond.SubmodelI & Math.Abs(Cond.NodeI) & "|" & Cond.SubmodelJ & Math.Abs(Cond.NodeJ)
                                                ' Array.IndexOf gives 0 for "L", 1 for "R" and 2 for
                                                ' "Rk", and differentiator \ 2 maps GL and HFL to 0,
                                                ' GR and HFR to 1, and GK and HFK to 2. Example: HFR
                                                ' has differentiator 3, and 3 \ 2 = 1, so only "R"
                                                ' conductors count. HF, at -1, takes every matching
                                                ' conductor whatever its type.
                                                If (CondKey = NodeName & "|" & SubNominalName Or CondKey = SubNominalName & "|" & NodeName) And (differentiator = -1 Or Array.IndexOf({"L", "R", "Rk"}, Cond.CondType) = differentiator \ 2) Then
                                                    ' The conductance series is found by the conductor's
                                                    ' own submodel and unsigned number. Example: "WALL"
                                                    ' and -7 give "WALL7".
                                                    CondIndex = HeatFlowData.Conds.GetNodeIndex(Cond.Submodel & Math.Abs(Cond.CondNo))
                                                    For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                        ' When Conds has fewer time steps than Temps, every
                                                        ' step it lacks reads step 0. Example: one stored
                                                        ' conductance and 100 temperature steps make every k
                                                        ' use that single value.
                                                        Flow = HeatFlowData.Conds.GetDataPoint(CondIndex, IIf(k < HeatFlowData.Conds.NoTimesteps, k, 0))
                                                        ' An odd differentiator turns the conductance into a
                                                        ' flow. Because -1 Mod 2 is -1 in VB, HF computes
                                                        ' flows too. GL, GR and GK are even and add the bare
                                                        ' conductance. Any CondType other than "L" goes
                                                        ' through the radiation formula.
                                                        If differentiator Mod 2 <> 0 And Cond.CondType = "L" Then
                                                            ' Example: G = 2, Tj = 30 and Ti = 20 give 2 × (30 −
                                                            ' 20) = 20. The value is positive because the second
                                                            ' named node is warmer.
                                                            Flow = Flow * (HeatFlowData.Temps.GetDataPoint(index2, k) - HeatFlowData.Temps.GetDataPoint(NodeIndex, k))
                                                        ElseIf differentiator Mod 2 <> 0 Then
                                                            Flow = Flow * SigmaVal * ((HeatFlowData.Temps.GetDataPoint(index2, k) + coverGlobals.Toffset) ^ 4 - (HeatFlowData.Temps.GetDataPoint(NodeIndex, k) + coverGlobals.Toffset) ^ 4)
                                                        End If
                                                        ' Each contribution is added to the row, which
                                                        ' starts at zero from the ReDim, so parallel
                                                        ' conductors between the same two nodes sum. If no
                                                        ' conductor matches, the row stays all zero rather
                                                        ' than taking the not-found fill value.
                                                        VaryingData(j - 1, k) += Flow
                                                    Next
                                                End If
                                            Next
                                        Else
                                            ' This message names only the first node, even when it
                                            ' is the second name that was not found.
                                            MsgBox("Node: " + NodeName + " not found")
                                            For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                VaryingData(j - 1, k) = 9.9999E+36!
                                            Next
                                        End If
                                    Else
                                        If TempLevel = -1 Then
                                            '2.  Submodel
                                            ' Submodels are the top level (Major, TempLevel -1 + 1 = 0) of the
                                            ' submodel heat flow tables, found by name in their sorted names.
                                            NodeIndex = Common.BinarySearch(NodeName, HeatFlowData.BHF.MajorSubmodelGroupNames, , -1, HeatFlowData.BHF.MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                            index2 = Common.BinarySearch(SubNominalName, HeatFlowData.BHF.MajorSubmodelGroupNames, , -1, HeatFlowData.BHF.MajorSubmodelGroupNames.GetUpperBound(0) - 1, -1)
                                            If NodeIndex <> -1 And index2 <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    If differentiator = -1 Then

                                                        Select Case CInt(TempLevel) + 1

                                                            Case 0

                                                                ' The tables are indexed by type, then time step,
                                                                ' then the first name's position, then the second's.
                                                                ' Swapping the two names in a row therefore reads
                                                                ' the opposite entry.
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MajorSubmodelGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MajorSubmodelGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MajorSubmodelGroupHeatFlows(5, k, NodeIndex, index2)

                                                            Case 1
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MinorSubmodelGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MinorSubmodelGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MinorSubmodelGroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 2
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.SubSubmodelGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.SubSubmodelGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.SubSubmodelGroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 3
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub2SubmodelGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.Sub2SubmodelGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.Sub2SubmodelGroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 4
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub3SubmodelGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                   HeatFlowData.BHF.Sub3SubmodelGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                   HeatFlowData.BHF.Sub3SubmodelGroupHeatFlows(5, k, NodeIndex, index2)
                                                        End Select
                                                    Else
                                                        Select Case CInt(TempLevel) + 1

                                                            Case 0
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MajorSubmodelGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 1
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MinorSubmodelGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 2
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.SubSubmodelGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 3
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub2SubmodelGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 4
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub3SubmodelGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                        End Select
                                                    End If
                                                    ' Submodel-to-submodel values are stored with their
                                                    ' sign reversed. The group branch below keeps the
                                                    ' stored sign.
                                                    VaryingData(j - 1, k) = -VaryingData(j - 1, k)
                                                Next
                                            Else
                                                ' A submodel pair with either name missing fills the
                                                ' row in the same way as any other name that is not
                                                ' found.
                                                MsgBox("Submodel " + NodeName + " not found")
                                                For k = 0 To HeatFlowData.EqSinks.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        Else
                                            '3.  Group
                                            Select Case TempLevel
                                                ' Group levels 1 to 5 pick the Major, Minor, Sub,
                                                ' Sub2 or Sub3 name list. Both names are searched in
                                                ' the same list, so both groups must sit at the
                                                ' level TempLevel was raised to.
                                                Case 1
                                                    NodeIndex = Common.BinarySearch(NodeName, HeatFlowData.BHF.MajorGroupNames, , -1, HeatFlowData.BHF.MajorGroupNames.GetUpperBound(0) - 1, -1)
                                                    index2 = Common.BinarySearch(SubNominalName, HeatFlowData.BHF.MajorGroupNames, , -1, HeatFlowData.BHF.MajorGroupNames.GetUpperBound(0) - 1, -1)
                                                Case 2
                                                    NodeIndex = Common.BinarySearch(NodeName, HeatFlowData.BHF.MinorGroupNames, , -1, HeatFlowData.BHF.MinorGroupNames.GetUpperBound(0) - 1, -1)
                                                    index2 = Common.BinarySearch(SubNominalName, HeatFlowData.BHF.MinorGroupNames, , -1, HeatFlowData.BHF.MinorGroupNames.GetUpperBound(0) - 1, -1)
                                                Case 3
                                                    NodeIndex = Common.BinarySearch(NodeName, HeatFlowData.BHF.SubGroupNames, , -1, HeatFlowData.BHF.SubGroupNames.GetUpperBound(0) - 1, -1)
                                                    index2 = Common.BinarySearch(SubNominalName, HeatFlowData.BHF.SubGroupNames, , -1, HeatFlowData.BHF.SubGroupNames.GetUpperBound(0) - 1, -1)
                                                Case 4
                                                    NodeIndex = Common.BinarySearch(NodeName, HeatFlowData.BHF.Sub2GroupNames, , -1, HeatFlowData.BHF.Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                                    index2 = Common.BinarySearch(SubNominalName, HeatFlowData.BHF.Sub2GroupNames, , -1, HeatFlowData.BHF.Sub2GroupNames.GetUpperBound(0) - 1, -1)
                                                Case 5
                                                    NodeIndex = Common.BinarySearch(NodeName, HeatFlowData.BHF.Sub3GroupNames, , -1, HeatFlowData.BHF.Sub3GroupNames.GetUpperBound(0) - 1, -1)
                                                    index2 = Common.BinarySearch(SubNominalName, HeatFlowData.BHF.Sub3GroupNames, , -1, HeatFlowData.BHF.Sub3GroupNames.GetUpperBound(0) - 1, -1)
                                                Case Else

                                            End Select

                                            ' Both groups must be found in the name list for the
                                            ' row's level. Otherwise the message below names both,
                                            ' and the row takes the fill value at every step.
                                            If NodeIndex <> -1 And index2 <> -1 Then
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    If differentiator = -1 Then
                                                        ' TempLevel - 1 selects the array to match the name
                                                        ' list chosen above. Level 1 reads
                                                        ' MajorGroupHeatFlows, level 3 reads
                                                        ' SubGroupHeatFlows and level 5 reads
                                                        ' Sub3GroupHeatFlows.
                                                        Select Case CInt(TempLevel) - 1

                                                            Case 0

                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MajorGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MajorGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MajorGroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 1
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MinorGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MinorGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.MinorGroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 2
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.SubGroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.SubGroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.SubGroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 3
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub2GroupHeatFlows(1, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.Sub2GroupHeatFlows(3, k, NodeIndex, index2) +
                                                                            HeatFlowData.BHF.Sub2GroupHeatFlows(5, k, NodeIndex, index2)
                                                            Case 4
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub3GroupHeatFlows(1, k, NodeIndex, index2) +
                                                                   HeatFlowData.BHF.Sub3GroupHeatFlows(3, k, NodeIndex, index2) +
                                                                   HeatFlowData.BHF.Sub3GroupHeatFlows(5, k, NodeIndex, index2)
                                                        End Select
                                                    Else
                                                        Select Case CInt(TempLevel) - 1

                                                            Case 0
                                                                ' A single-type read uses the differentiator
                                                                ' directly as the first index. Example: GL at level
                                                                ' 1 reads MajorGroupHeatFlows(0, k, NodeIndex,
                                                                ' index2).
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MajorGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 1
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.MinorGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 2
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.SubGroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 3
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub2GroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                            Case 4
                                                                VaryingData(j - 1, k) = HeatFlowData.BHF.Sub3GroupHeatFlows(differentiator, k, NodeIndex, index2)
                                                        End Select
                                                    End If
                                                    Select Case differentiator
                                                        Case 0, 2, 4
                                                    End Select

                                                Next
                                            Else
                                                MsgBox("Group " + NodeName + " or Group " + SubNominalName + " not found")
                                                For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                                    VaryingData(j - 1, k) = 9.9999E+36!
                                                Next
                                            End If
                                        End If
                                    End If
                                ' COND rows ask for conductance data in the flag pass, but nothing
                                ' is read for them here. Their VaryingData row stays at the zeros
                                ' from ReDim, and their VaryingNodeList entry stays Nothing.
                                Case "COND"
                                    'NA
                                Case Else
                                    ' A variable not found above keeps its row, filled as a name
                                    ' that is not found.
                                    VaryingNodeList(j - 1) = UserRows(j)
                                    VaryingNodeIndexes(j - 1) = j - 1
                                    For k = 0 To HeatFlowData.Temps.NoTimesteps - 1
                                        VaryingData(j - 1, k) = 9.9999E+36!
                                    Next
                            End Select
                        Next

                        'Sort the list to make sure its in order.
                        Common.QuickSort(VaryingNodeList, 1, VaryingNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

                        '4.  Get the Timesteps
                        NoTimesteps = HeatFlowData.Temps.NoTimesteps
                        ' The time step list comes from the first of Temps, Heats, Caps and
                        ' EnvHeats that has a positive count. VaryingData was sized from Temps
                        ' alone, so a fallback here can leave NoTimesteps different from its
                        ' width.
                        If NoTimesteps <= 0 Then
                            ' Whichever data set supplies the count also supplies the time step
                            ' values. In each branch that sets TimeSteps, its length and
                            ' NoTimesteps therefore come from the same set.
                            NoTimesteps = HeatFlowData.Heats.NoTimesteps
                            If NoTimesteps <= 0 Then
                                NoTimesteps = HeatFlowData.Caps.NoTimesteps
                                If NoTimesteps <= 0 Then
                                    NoTimesteps = HeatFlowData.EnvHeats.NoTimesteps
                                    If NoTimesteps <= 0 Then
                                        MsgBox("Timestep List unable to be determined")
                                        Stop
                                    Else
                                        ReDim TimeSteps(NoTimesteps - 1)
                                        For j = 0 To NoTimesteps - 1
                                            TimeSteps(j) = HeatFlowData.EnvHeats.TimeSteps(j)
                                        Next
                                    End If
                                Else
                                    ReDim TimeSteps(NoTimesteps - 1)
                                    For j = 0 To NoTimesteps - 1
                                        TimeSteps(j) = HeatFlowData.Caps.TimeSteps(j)
                                    Next
                                End If
                            Else
                                ReDim TimeSteps(NoTimesteps - 1)
                                For j = 0 To NoTimesteps - 1
                                    TimeSteps(j) = HeatFlowData.Heats.TimeSteps(j)
                                Next
                            End If
                        Else
                            ' On the usual path Temps has time steps, and its time step values are
                            ' copied one by one into TimeSteps, which is zero-based with
                            ' NoTimesteps entries.
                            ReDim TimeSteps(NoTimesteps - 1)
                            For j = 0 To NoTimesteps - 1
                                TimeSteps(j) = HeatFlowData.Temps.TimeSteps(j)
                            Next
                        End If
                        If NoTimesteps <= 0 Then NoTimesteps = HeatFlowData.EnvHeats.NoTimesteps

                        '3.  Plot the User rows per standard....
                        Dim myPlot As New Plotting
                        ' SCounter counts the series filled so far, and it is also the index of
                        ' the next one in myPlot.Series.
                        Dim SCounter As Integer = 0
                        ' myPlot works from HeatFlowData, the data set loaded above, so it sees
                        ' the same files and groups the rows were read from.
                        myPlot.CoverData = HeatFlowData
                        ' One slot per UserRows index. The array is cut down below to the series
                        ' actually filled.
                        ReDim myPlot.Series(UserRows.GetUpperBound(0))
                        Dim Plots As Boolean
                        For j = 1 To UserRows.GetUpperBound(0)
                            Plots = False
                            ' Only SINK, BL and ENV rows go through Plotting; every other row
                            ' keeps the values read above. The name is compared as written, not
                            ' trimmed or upper-cased as in the earlier Select, so a lower-case
                            ' "sink" is read above but not plotted.
                            Select Case UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4)
                                ' GoTo NextRow jumps past the line that resets Plots, so Plots
                                ' stays True only for these three names.
                                Case "SINK", "BL", "ENV"
                                    Plots = True
                                    GoTo NextRow
                            End Select
                            Plots = False
NextRow:
                            If Plots = True Then
                                ' Each plotted row gets a new series at position SCounter. The
                                ' series are packed in row order with no gaps, which the copy-back
                                ' loop depends on.
                                myPlot.Series(SCounter) = New Plotting.PlotSeries
                                ' The name is matched here without trimming, the same as in the
                                ' selection just above. Every row that reached this point
                                ' therefore gets a DataType, and SINK and ENV become "Snk" and
                                ' "Env".
                                Select Case UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4)
                                    Case "SINK"
                                        myPlot.Series(SCounter).DataType = "Snk"
                                    Case "BL"
                                        myPlot.Series(SCounter).DataType = "BL"
                                    Case "ENV"
                                        myPlot.Series(SCounter).DataType = "Env"
                                End Select
                                ' A prefix other than NOD, SUB or GRP leaves NodeSubGroup as the
                                ' new series had it.
                                Select Case UserRows(j).Substring(0, 3)
                                    Case "NOD"
                                        myPlot.Series(SCounter).NodeSubGroup = "Nod"
                                    Case "SUB"
                                        myPlot.Series(SCounter).NodeSubGroup = "Sub"
                                    Case "GRP"
                                        myPlot.Series(SCounter).NodeSubGroup = "Grp"
                                End Select

                                With myPlot.Series(SCounter)
                                    ' Every plotted series gets the same fixed style: a red solid
                                    ' line of weight 1, an empty label and the primary axis.
                                    .LineColor = "Red"
                                    .LineType = "Solid"
                                    .LineWeight = 1
                                    .Label = ""
                                    .PlotOnSecAxis = False
                                End With
                                'Get the From Node/Submodel/Group
                                myPlot.Series(SCounter).Source = UserRows(j).Substring(UserRows(j).IndexOf("(") + 1).Replace(")", "")
                                'Add Spacing for Groups
                                Select Case UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4)
                                    Case "BL"
                                        ' Source is the argument text with ")" removed, e.g. "GRP
                                        ' SINK(G1)" gives "G1". A name matching a local group,
                                        ' ignoring case, is indented two spaces per group level,
                                        ' e.g. four spaces at level 2. Only the first match
                                        ' counts. Node and submodel names stay as they are.
                                        For k = 0 To HeatFlowData.Backloads.LocalGroupList.GetUpperBound(0)
                                            ' The comparison ignores case, but the indented Source
                                            ' is rebuilt from the row text as written, so the
                                            ' row's own casing is kept.
                                            If myPlot.Series(SCounter).Source.ToUpper = HeatFlowData.Backloads.LocalGroupList(k).ToUpper Then
                                                myPlot.Series(SCounter).Source =
                                                            Space(HeatFlowData.Backloads.LocalGroupLevel(k) * 2) +
                                                            UserRows(j).Substring(UserRows(j).IndexOf("(") + 1).Replace(")", "")
                                                Exit For
                                            End If
                                        Next
                                    Case "SINK"
                                        ' SINK names are matched against the EqSinks group list,
                                        ' the same data set the SINK values were read from.
                                        For k = 0 To HeatFlowData.EqSinks.LocalGroupList.GetUpperBound(0)
                                            If myPlot.Series(SCounter).Source.ToUpper = HeatFlowData.EqSinks.LocalGroupList(k).ToUpper Then
                                                myPlot.Series(SCounter).Source =
                                                            Space(HeatFlowData.EqSinks.LocalGroupLevel(k) * 2) +
                                                            UserRows(j).Substring(UserRows(j).IndexOf("(") + 1).Replace(")", "")
                                                Exit For
                                            End If
                                        Next
                                    Case "ENV"
                                        ' ENV names are matched against the EnvHeats group list,
                                        ' the data set the ENV values were read from.
                                        For k = 0 To HeatFlowData.EnvHeats.LocalGroupList.GetUpperBound(0)
                                            If myPlot.Series(SCounter).Source.ToUpper = HeatFlowData.EnvHeats.LocalGroupList(k).ToUpper Then
                                                myPlot.Series(SCounter).Source =
                                                            Space(HeatFlowData.EnvHeats.LocalGroupLevel(k) * 2) +
                                                            UserRows(j).Substring(UserRows(j).IndexOf("(") + 1).Replace(")", "")
                                                Exit For
                                            End If
                                        Next
                                    Case Else
                                        'Node or submodel....don't worry.
                                End Select
                                ' SCounter rises only for plotted rows, so after the loop it
                                ' equals the number of SINK, BL and ENV rows.
                                SCounter = SCounter + 1
                            End If
                        Next
                        ' If no row was plotted, SCounter is 0 and Series becomes an empty array.
                        ReDim Preserve myPlot.Series(SCounter - 1)
                        ' After this call, the loop below reads each series' YData and writes it
                        ' over the values read earlier for the same row.
                        myPlot.GeneratePlotData(0.001, "Type then Heat")
                        'Copy the plotted series back
                        SCounter = 0
                        ' SCounter pairs plotted series with rows by order alone. This loop must
                        ' therefore skip exactly the rows the loop above skipped, using the same
                        ' exact name match.
                        For j = 1 To UserRows.GetUpperBound(0)
                            Select Case UserRows(j).Substring(4, UserRows(j).IndexOf("(") - 4)
                                Case "SINK", "BL", "ENV"
                                Case Else
                                    'Ignore
                                    GoTo NextDriver2
                            End Select
                            ' The copy stops one short of YData's upper bound, and every copied
                            ' point must fall within the VaryingData row width.
                            For k = 0 To myPlot.Series(SCounter).YData.GetUpperBound(0) - 1
                                ' CSng narrows each plotted value to Single. k starts at 0, so the
                                ' plotted series replaces the row from its first time step onward.
                                VaryingData(j - 1, k) = CSng(myPlot.Series(SCounter).YData(k))
                            Next
                            SCounter = SCounter + 1
NextDriver2:
                        Next

                        ' OutputTimeStepsBool gets NoTimesteps + 1 entries, and only the first
                        ' NoTimesteps are set, so the last stays False. Example: 100 steps give
                        ' entries 0 to 100, with 0 to 99 True.
                        ReDim OutputTimeStepsBool(NoTimesteps)
                        For j = 0 To NoTimesteps - 1
                            OutputTimeStepsBool(j) = True
                        Next
                        ' SourceParameter is set to "T" on every run that reaches this point,
                        ' whatever variables the rows asked for.
                        SourceParameter = "T"
                        ' NoNodes counts user rows, not model nodes. NodeList holds each row's
                        ' full text in UserRows order, unlike the sorted VaryingNodeList.
                        NoNodes = UserRows.GetUpperBound(0)
                        ' NodeList is zero-based, so user row j goes to NodeList(j - 1).
                        ReDim NodeList(NoNodes - 1)
                        ' NoNodes equals the upper bound of UserRows, so this copies rows 1 to
                        ' NoNodes and leaves out element 0, as every loop here does.
                        For j = 1 To NoNodes
                            NodeList(j - 1) = UserRows(j)
                        Next
                        ' Reached only when every step above has run. After an error, IsRunning
                        ' stays as it was last set.
                        IsRunning = False
                    End If

                End Sub


            End Class


        End Class
#End Region

    End Class
End Namespace
