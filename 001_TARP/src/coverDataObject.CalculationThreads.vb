' Runs the background calculations that follow loading of results into a coverDataObject. It
' defines groups and submodel groups, gives each data set (Temps, Heats, Caps, EnvHeats,
' Backloads, EqSinks) its own clone of them, and starts one worker thread per calculation.
' LaunchPostLoadCalculations sets the order: MakeCondLinks on BHF first, then group definition,
' then submodel parameters on the calling thread, and submodel heat flows last. Each Start method
' stops whatever thread its field already holds before storing and starting a new one. The Kill
' methods stop sets of these threads, and QueryThreads packs which of them are still alive into a
' bit mask.
Imports System.Threading
Imports tarpDataOperations.tarpDataOperations
Imports TARP.tarpSession
Namespace TARP
Partial Public Class coverDataObject

    ''' <summary>
    ''' DefineGroups or DefineSubmodels fills this collection. Each data set then receives its own
    ''' Clone, and tarpGroups takes a clone after CleanUpGroups has run.
    ''' </summary>
    Public Groups As New tarpGroupCollection 'group sets currently associated with data objects, initially these are local groups.
    ''' <summary>
    ''' Filled from the submodels of Temps in LaunchPostLoadCalculations. Each data set that gets
    ''' submodel groups receives a separate Clone, so a change to one copy does not reach the
    ''' others.
    ''' </summary>
    Public Submodels As New tarpGroupCollection
    ''' <summary>
    ''' LaunchPostLoadCalculations checks this path with FileExists. When no file is there, groups
    ''' are built from the submodels instead.
    ''' </summary>
    Public GroupFilename As String
    ''' <summary>
    ''' Owner of the methods that the cond-link and heat-flow threads run. StartMakeCondLinks,
    ''' StartMakeSubmodelHeatFlows and StartMakeGroupHeatFlows all bind their threads to the
    ''' instance held here when they are called.
    ''' </summary>
    Public BHF As tarpBinaryHeatMap
    ''' <summary>
    ''' The post-load steps assume Temps is present: its NodeListSorted cleans the groups and its
    ''' submodels seed Submodels. Heats, Caps and EnvHeats are checked for Nothing before the
    ''' post-load steps use them, and all five data sets below are checked before group definition
    ''' uses them.
    ''' </summary>
    Public Temps As tarpDataSet
    Public Heats As tarpDataSet
    Public Caps As tarpDataSet
    Public EnvHeats As tarpDataSet
    Public Backloads As tarpDataSet
    Public EqSinks As tarpDataSet

    ''' <summary>
    ''' Each thread field holds the last thread started for one calculation. Its Start method
    ''' replaces it, and the Kill methods and QueryThreads read it. A field stays Nothing until its
    ''' Start method first runs, and both the Kill methods and QueryThreads skip a Nothing field.
    ''' </summary>
    Private MakeCondLinksThread As Thread
    Private CalculateSubmodelTempsThread As Thread
    Private CalculateSubmodelHeatsThread As Thread
    Private CalculateSubmodelCapsThread As Thread
    Private CalculateGroupTempsThread As Thread
    Private CalculateGroupHeatsThread As Thread
    Private CalculateGroupCapsThread As Thread
    Private CalculateGroupEnvHeatsThread As Thread
    Private CalculateGroupEqSinksThread As Thread
    Private CalculateGroupBackloadsThread As Thread
    Private MakeSubmodelHeatFlowsThread As Thread
    Private MakeGroupHeatFlowsThread As Thread
    Private CalculateSubmodelEnvHeatsThread As Thread
    Private CalculateSubmodelBackloadsThread As Thread
    Private CalculateSubmodelEqSinksThread As Thread
    Public Status As StatusBar

    ''' <summary>
    ''' Runs after results are loaded. It first starts link sorting in the background, then defines
    ''' groups: from GroupFilename when that file exists, otherwise from the model's submodels.
    ''' Either way Groups is cleaned against Temps.NodeListSorted before tarpGroups takes its clone,
    ''' so tarpGroups holds the cleaned set. Last it starts the submodel calculations.
    ''' </summary>
    Public Sub LaunchPostLoadCalculations()
        ' Used only for the FileExists check that chooses between the group-file branch and the
        ' submodel branch.
        Dim F2 As New Common.FSO2
        ' Logging happens only when a log stream is open. Each entry is flushed at once so it is
        ' written before the next step starts.
        If IsNothing(CoverLogStream) = False Then
            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorting Cond Links")
            CoverLogStream.Flush()
        End If
        ' Starts MakeCondLinks in the background, but only when HFCalculateNodes is True. Group
        ' definition below then proceeds on this thread while that work runs.
        StartMakeCondLinks()
        ' Busy-waits for about 100 milliseconds of TickCount, which gives the new thread a head
        ' start before this thread continues. The loop spins rather than sleeping.
        Dim LastTickCount As Long = Environment.TickCount
        Do While Environment.TickCount < LastTickCount + 100
        Loop
        If IsNothing(CoverLogStream) = False Then
            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Defining Submodels")
            CoverLogStream.Flush()
        End If
        ' Hides the status control of the load form, when a load form exists.
        If IsNothing(LoadForm) = False Then LoadForm.Status.Visible = False

        ' A group file that exists takes precedence over building groups from submodels.
        ' DefineGroups is passed True so that its parameters stay out of the tree.
        If F2.FileExists(GroupFilename) = True Then
            DefineGroups(GroupFilename, True)
            Groups.CleanUpGroups(Temps.NodeListSorted)
            tarpGroups = Groups.Clone()

        Else
            ' Temps must be set here. DefineSubmodels skips all of its work without Temps, and the
            ' next line reads Temps.NodeListSorted either way.
            DefineSubmodels()

            Groups.CleanUpGroups(Temps.NodeListSorted)
            tarpGroups = Groups.Clone()
            ' Only this branch adds the groups to CoverForm.TempTree under the "Groups" heading.
            ' The file branch leaves that tree unchanged.
            Groups.AddGroupsToTree(CoverForm.TempTree, "Groups", True)
        End If

        ' Each submodel is also a group of its own nodes, from which the submodel plots and
        ' submodel heat flows are calculated. These groups and their parameters are COVeR's own,
        ' so they are made with the session tree detached.
        Dim hold As TreeView = tarpSession.TreeView
        tarpSession.TreeView = Nothing
        ' Builds one group per submodel from Temps. Every data set below receives its own clone of
        ' the result.
        Submodels.MakeGroupsFromSubmodels(Temps)
        Temps.LocalSubmodelGroups = Submodels.Clone
        ' These calculations run on the calling thread, not on worker threads.
        ' LaunchPostLoadCalculations therefore does not return until submodel parameters are
        ' finished for every data set that is present.
        Temps.CalculateLocalSubmodelsAndParameters()
        ' Heats, Caps and EnvHeats get submodel groups only when they are loaded. Backloads and
        ' EqSinks are not given submodel groups in this method.
        If IsNothing(Heats) = False Then Heats.LocalSubmodelGroups = Submodels.Clone : Heats.CalculateLocalSubmodelsAndParameters()
        If IsNothing(Caps) = False Then Caps.LocalSubmodelGroups = Submodels.Clone : Caps.CalculateLocalSubmodelsAndParameters()
        If IsNothing(EnvHeats) = False Then EnvHeats.LocalSubmodelGroups = Submodels.Clone : EnvHeats.CalculateLocalSubmodelsAndParameters()
        ' The session tree is put back only after all four calculations return, so none of their
        ' groups or parameters are added to it.
        tarpSession.TreeView = hold
        ' Submodel heat flows start last, once the submodel groups exist. The thread is started
        ' only when HFCalculateSubmodels is True.
        StartMakeSubmodelHeatFlows()

    End Sub

    ''' <summary>
    ''' Stops the twelve threads that QueryThreads reports, using the same steps for each one. It
    ''' does not touch the submodel env-heat, backload and eq-sink threads or the numbered heat-flow
    ''' helpers; the two heat-flow Kill methods below handle those helpers. The fields keep their
    ''' thread references afterwards.
    ''' </summary>
    Public Sub KillThreads()
        Dim TheThread As Thread
        TheThread = MakeCondLinksThread
        If IsNothing(TheThread) = False Then
            ' Abort is requested only for a thread whose IsAlive is True and whose state flags are
            ' nonzero. ThreadState.Running is zero, so the Xor leaves the state unchanged, and the
            ' Background flag on every thread this file starts makes those flags nonzero.
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            ' The loop body runs at most once: it clears only the local variable and exits. The
            ' method therefore does not wait for an aborted thread to finish, and the field still
            ' refers to it.
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateSubmodelTempsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateSubmodelHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateSubmodelCapsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupTempsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupCapsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupEnvHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupBackloadsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupEqSinksThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = MakeSubmodelHeatFlowsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = MakeGroupHeatFlowsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Stops only the group-level threads: the six group data-set calculations and
    ''' MakeGroupHeatFlowsThread. Cond-link and submodel threads keep running. Each thread is
    ''' handled with the same steps as in KillThreads.
    ''' </summary>
    Public Sub KillGroupThreads()
        Dim TheThread As Thread
        TheThread = CalculateGroupTempsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupCapsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupEnvHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupBackloadsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = CalculateGroupEqSinksThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = MakeGroupHeatFlowsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Stops the group heat-flow thread and the SecondGroupHFThread, ThirdGroupHFThread and
    ''' FourthGroupHFThread helpers. Each one is handled with the same abort-then-clear steps as in
    ''' KillThreads, so none of them is awaited.
    ''' </summary>
    Public Sub KillGroupHeatFlowCalculationThread()
        Dim TheThread As Thread
        TheThread = MakeGroupHeatFlowsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = SecondGroupHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = ThirdGroupHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = FourthGroupHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Stops the submodel heat-flow thread and its four numbered helpers, First through Fourth.
    ''' Each one is handled with the same abort-then-clear steps, and none of them is awaited.
    ''' </summary>
    Public Sub KillSubmodelHeatFlowCalculationThread()
        Dim TheThread As Thread
        TheThread = MakeSubmodelHeatFlowsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = FirstSubmodelHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = SecondSubmodelHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = ThirdSubmodelHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        TheThread = FourthSubmodelHFThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

    End Sub

    ''' <summary>
    ''' Returns a bit mask that holds one power of two for each live thread, so a caller can test a
    ''' single calculation with And. For example, if only the submodel temperature thread (2) and
    ''' the group heats thread (32) are alive, the result is 34. With none alive or none started,
    ''' the result is 0; with all twelve alive it is 4095.
    ''' </summary>
    Public Function QueryThreads() As Integer
        Dim ThreadFlags As Integer
        ThreadFlags = 0
        ' A field that is Nothing counts as not running, just like a thread that has finished.
        If IsNothing(MakeCondLinksThread) = False Then
            If MakeCondLinksThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 1
            End If
        End If
        If IsNothing(CalculateSubmodelTempsThread) = False Then
            If CalculateSubmodelTempsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 2
            End If
        End If
        If IsNothing(CalculateSubmodelHeatsThread) = False Then
            If CalculateSubmodelHeatsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 4
            End If
        End If
        If IsNothing(CalculateSubmodelCapsThread) = False Then
            If CalculateSubmodelCapsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 8
            End If
        End If
        If IsNothing(CalculateGroupTempsThread) = False Then
            If CalculateGroupTempsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 16
            End If
        End If
        If IsNothing(CalculateGroupHeatsThread) = False Then
            If CalculateGroupHeatsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 32
            End If
        End If
        If IsNothing(CalculateGroupCapsThread) = False Then
            If CalculateGroupCapsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 64
            End If
        End If
        If IsNothing(CalculateGroupEnvHeatsThread) = False Then
            If CalculateGroupEnvHeatsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 128
            End If
        End If
        ' The bit order differs from KillThreads here: eq-sinks take 256 and backloads take 512.
        If IsNothing(CalculateGroupEqSinksThread) = False Then
            If CalculateGroupEqSinksThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 256
            End If
        End If
        If IsNothing(CalculateGroupBackloadsThread) = False Then
            If CalculateGroupBackloadsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 512
            End If
        End If
        ' The submodel env-heat, backload and eq-sink threads and the numbered heat-flow helpers
        ' have no bit. A result of zero therefore says nothing about whether those threads have
        ' ended.
        If IsNothing(MakeSubmodelHeatFlowsThread) = False Then
            If MakeSubmodelHeatFlowsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 1024
            End If
        End If

        If IsNothing(MakeGroupHeatFlowsThread) = False Then
            If MakeGroupHeatFlowsThread.IsAlive = True Then
                ThreadFlags = ThreadFlags + 2048
            End If
        End If

        Return ThreadFlags

    End Function

    ''' <summary>
    ''' Runs BHF.MakeCondLinks on a new thread, but only when HFCalculateNodes is True. When it is
    ''' False, this method neither stops nor starts anything.
    ''' </summary>
    Public Sub StartMakeCondLinks()
        Dim TheThread As Thread
        If HFCalculateNodes = True Then
            TheThread = MakeCondLinksThread
            If IsNothing(TheThread) = False Then
                If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
                Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                    TheThread = Nothing
                    Exit Do
                Loop
            End If


            ' The thread is bound to the BHF instance held at this moment. Its AboveNormal
            ' priority ranks it above the Normal and BelowNormal data-set threads but below the
            ' Highest heat-flow threads.
            MakeCondLinksThread = New Threading.Thread(AddressOf BHF.MakeCondLinks)
            MakeCondLinksThread.Name = "MakingCondLinks"
            MakeCondLinksThread.IsBackground = True
            MakeCondLinksThread.Priority = Threading.ThreadPriority.AboveNormal
            MakeCondLinksThread.Start()

        End If

    End Sub

    ''' <summary>
    ''' Restarts Temps.CalculateLocalSubmodelsAndParameters on its own thread, first stopping any
    ''' earlier run held in the field.
    ''' </summary>
    Public Sub StartCalculateSubmodelTemps()

        Dim TheThread As Thread
        TheThread = CalculateSubmodelTempsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        ' The delegate is bound to whatever data set Temps holds at this call. Replacing Temps
        ' later does not redirect the running thread.
        CalculateSubmodelTempsThread = New Threading.Thread(AddressOf Temps.CalculateLocalSubmodelsAndParameters)
        With CalculateSubmodelTempsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.Normal
            .Name = "CalculatingSubmodelTemps"
            .Start()
        End With
    End Sub


    ''' <summary>
    ''' Follows the same restart steps as StartCalculateSubmodelTemps, for Heats at Normal priority.
    ''' Heats must be loaded before this is called, because unlike the post-load code it is not
    ''' checked for Nothing.
    ''' </summary>
    Public Sub StartCalculateSubmodelHeats()

        Dim TheThread As Thread
        TheThread = CalculateSubmodelHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        CalculateSubmodelHeatsThread = New Threading.Thread(AddressOf Heats.CalculateLocalSubmodelsAndParameters)
        With CalculateSubmodelHeatsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.Normal
            .Name = "CalculatingSubmodelHeats"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for Caps, at BelowNormal priority so that it yields to the
    ''' temperature and heat threads.
    ''' </summary>
    Public Sub StartCalculateSubmodelCaps()

        Dim TheThread As Thread
        TheThread = CalculateSubmodelCapsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        CalculateSubmodelCapsThread = New Threading.Thread(AddressOf Caps.CalculateLocalSubmodelsAndParameters)
        With CalculateSubmodelCapsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingSubmodelcaps"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for EnvHeats at BelowNormal priority. Neither QueryThreads
    ''' nor KillThreads covers this thread.
    ''' </summary>
    Public Sub StartCalculateSubmodelEnvHeats()

        Dim TheThread As Thread
        TheThread = CalculateSubmodelEnvHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        CalculateSubmodelEnvHeatsThread = New Threading.Thread(AddressOf EnvHeats.CalculateLocalSubmodelsAndParameters)
        With CalculateSubmodelEnvHeatsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingSubmodelenvheats"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for Backloads at BelowNormal priority. Neither QueryThreads
    ''' nor KillThreads covers this thread.
    ''' </summary>
    Public Sub StartCalculateSubmodelBackloads()

        Dim TheThread As Thread
        TheThread = CalculateSubmodelBackloadsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        CalculateSubmodelBackloadsThread = New Threading.Thread(AddressOf Backloads.CalculateLocalSubmodelsAndParameters)
        With CalculateSubmodelBackloadsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingSubmodelBackloads"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for EqSinks at BelowNormal priority. Neither QueryThreads nor
    ''' KillThreads covers this thread.
    ''' </summary>
    Public Sub StartCalculateSubmodelEqSinks()

        Dim TheThread As Thread
        TheThread = CalculateSubmodelEqSinksThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        CalculateSubmodelEqSinksThread = New Threading.Thread(AddressOf EqSinks.CalculateLocalSubmodelsAndParameters)
        With CalculateSubmodelEqSinksThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingSubmodelEqSinks"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Starts BHF.MakeSubmodelHeatFlowsAthruJ when HFCalculateSubmodels is True. Unlike the other
    ''' Start methods, it does not stop an earlier thread first, so the field and
    ''' KillSubmodelHeatFlowCalculationThread reach only the newest thread.
    ''' </summary>
    Public Sub StartMakeSubmodelHeatFlows()
        If HFCalculateSubmodels = True Then
            MakeSubmodelHeatFlowsThread = New Threading.Thread(AddressOf BHF.MakeSubmodelHeatFlowsAthruJ)
            MakeSubmodelHeatFlowsThread.IsBackground = True
            ' Highest priority ranks heat flows above every data-set calculation started in this
            ' file.
            MakeSubmodelHeatFlowsThread.Priority = Threading.ThreadPriority.Highest
            MakeSubmodelHeatFlowsThread.Name = "CalculatingSubmodelHeatFlows"
            MakeSubmodelHeatFlowsThread.Start()

        End If
    End Sub

    ''' <summary>
    ''' Restarts the group calculation for Temps. The data set is copied into a local before
    ''' AddressOf, which fixes the data set the thread works on at this call.
    ''' </summary>
    Public Sub StartCalculateGroupTemps()

        Dim TheThread As Thread
        TheThread = CalculateGroupTempsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If

        Dim TempsRef As tarpDataSet = Temps
        CalculateGroupTempsThread = New Threading.Thread(AddressOf TempsRef.CalculateLocalGroupsAndParameters)
        With CalculateGroupTempsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.Normal
            .Name = "CalculatingGroupTemps"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for Heats at Normal priority, with the delegate bound through
    ''' a local copy.
    ''' </summary>
    Public Sub StartCalculateGroupHeats()

        Dim TheThread As Thread
        TheThread = CalculateGroupHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        Dim HeatsRef As tarpDataSet = Heats
        CalculateGroupHeatsThread = New Threading.Thread(AddressOf HeatsRef.CalculateLocalGroupsAndParameters)
        With CalculateGroupHeatsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.Normal
            .Name = "CalculatingGroupHeat"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for Caps at BelowNormal priority.
    ''' </summary>
    Public Sub StartCalculateGroupCaps()

        Dim TheThread As Thread
        TheThread = CalculateGroupCapsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        Dim CapsRef As tarpDataSet = Caps
        CalculateGroupCapsThread = New Threading.Thread(AddressOf CapsRef.CalculateLocalGroupsAndParameters)
        With CalculateGroupCapsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupCap"
            .Start()
        End With
    End Sub


    ''' <summary>
    ''' Follows the same restart steps for EnvHeats at BelowNormal priority.
    ''' </summary>
    Public Sub StartCalculateGroupEnvHeats()

        Dim TheThread As Thread
        TheThread = CalculateGroupEnvHeatsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        Dim EnvHeatsRef As tarpDataSet = EnvHeats
        CalculateGroupEnvHeatsThread = New Threading.Thread(AddressOf EnvHeatsRef.CalculateLocalGroupsAndParameters)
        With CalculateGroupEnvHeatsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupEnvHeat"
            .Start()
        End With
    End Sub


    ''' <summary>
    ''' Follows the same restart steps for Backloads at BelowNormal priority; QueryThreads reports
    ''' it as bit 512.
    ''' </summary>
    Public Sub StartCalculateGroupBackloads()

        Dim TheThread As Thread
        TheThread = CalculateGroupBackloadsThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        Dim BackloadsRef As tarpDataSet = Backloads
        CalculateGroupBackloadsThread = New Threading.Thread(AddressOf BackloadsRef.CalculateLocalGroupsAndParameters)
        With CalculateGroupBackloadsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupBackloads"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Follows the same restart steps for EqSinks at BelowNormal priority; QueryThreads reports it
    ''' as bit 256.
    ''' </summary>
    Public Sub StartCalculateGroupEqSinks()

        Dim TheThread As Thread
        TheThread = CalculateGroupEqSinksThread
        If IsNothing(TheThread) = False Then
            If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
            Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                TheThread = Nothing
                Exit Do
            Loop
        End If
        Dim EqSinksRef As tarpDataSet = EqSinks
        CalculateGroupEqSinksThread = New Threading.Thread(AddressOf EqSinksRef.CalculateLocalGroupsAndParameters)
        With CalculateGroupEqSinksThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupEqSinks"
            .Start()
        End With
    End Sub

    ''' <summary>
    ''' Restarts group heat flows when HFCalculateGroups is True. When it is False, any group
    ''' heat-flow thread already running is left alone.
    ''' </summary>
    Public Sub StartMakeGroupHeatFlows()
        If HFCalculateGroups = True Then
            Dim TheThread As Thread
            TheThread = MakeGroupHeatFlowsThread
            If IsNothing(TheThread) = False Then
                If TheThread.IsAlive And TheThread.ThreadState Xor ThreadState.Running Then TheThread.Abort()
                Do While (TheThread.ThreadState Xor ThreadState.Running) <> 0
                    TheThread = Nothing
                    Exit Do
                Loop
            End If
            ' The preference picks between two BHF methods: MakeGroupHeatFlowsSub3AthruJ when
            ' ProcessHeatFlowsWithThreads is set, and MakeGroupHeatFlows otherwise. Either way the
            ' method runs on this one thread at Highest priority.
            If tarpPreference.ProcessHeatFlowsWithThreads Then
                MakeGroupHeatFlowsThread = New Threading.Thread(AddressOf BHF.MakeGroupHeatFlowsSub3AthruJ)
            Else
                MakeGroupHeatFlowsThread = New Threading.Thread(AddressOf BHF.MakeGroupHeatFlows)
            End If
            With MakeGroupHeatFlowsThread
                .IsBackground = True
                .Priority = Threading.ThreadPriority.Highest
                .Name = "CalculatingGroupHeatFlows"
                .Start()
            End With
        End If

    End Sub

    ''' <summary>
    ''' Builds groups from the submodels of Temps and gives each data set that is present its own
    ''' clone. When Temps is Nothing it does nothing at all, leaving Groups and the LocalGroups of
    ''' every data set unchanged.
    ''' </summary>
    Public Sub DefineSubmodels()
        If IsNothing(Temps) = False Then
            ' MLIOffset is passed through to MakeGroupsFromSubmodels together with Temps.
            Groups.MakeGroupsFromSubmodels(Temps, MLIOffset)
            ' Top-level groups are added before any cloning, so the copy held by each data set
            ' includes them.
            If MakeTopLevelGroups = True Then
                Groups.MakeTopLevelGroupsFromPrefix()
            End If
            ' Each data set gets a separate Clone, so no two of them share group objects. A later
            ' change to Groups needs a fresh clone before any data set sees it.
            Temps.LocalGroups = Groups.Clone()
            ' A new parameter collection replaces any earlier one, so parameters built from a
            ' previous group set do not carry over.
            Temps.LocalParameters = New tarpParameterCollection
            ' Parameters are built only for Temps, from Temps.LocalGroups. They are not the
            ' session's, so they stay out of its tree.
            Temps.LocalParameters.MakeMaxMinParameters(Temps.LocalGroups, True)
            If IsNothing(Heats) = False Then Heats.LocalGroups = Groups.Clone()
            If IsNothing(Caps) = False Then Caps.LocalGroups = Groups.Clone()
            If IsNothing(EnvHeats) = False Then EnvHeats.LocalGroups = Groups.Clone()
            If IsNothing(Backloads) = False Then Backloads.LocalGroups = Groups.Clone()
            If IsNothing(EqSinks) = False Then EqSinks.LocalGroups = Groups.Clone()
            ' Called last, once every data set that is present holds its groups.
            CalculateGroups()
        End If

    End Sub
    ''' <summary>
    ''' Loads groups from FileName and hands them out in the same way as DefineSubmodels.
    ''' DoNotAddToTree is passed to MakeMaxMinParameters, and LaunchPostLoadCalculations passes True
    ''' for it.
    ''' </summary>
    Public Sub DefineGroups(ByVal FileName As String, Optional DoNotAddToTree As Boolean = False)

        ' Any error in the steps below jumps to L0, shows a message box and ends the method. The
        ' steps after the failing one are skipped, so data sets later in the list keep their
        ' earlier LocalGroups.
        On Error GoTo L0

        ' Groups is created only when it is Nothing; otherwise the existing collection is loaded
        ' into.
        If IsNothing(Groups) = True Then Groups = New tarpGroupCollection
        Groups.LoadGroupsFromFile(FileName, False)
        ' Temps is used here without a Nothing check; if it is missing, the error handler reports
        ' the failure.
        Temps.LocalGroups = Groups.Clone()
        Temps.LocalParameters = New tarpParameterCollection
        Temps.LocalParameters.MakeMaxMinParameters(Temps.LocalGroups, DoNotAddToTree)
        If IsNothing(Heats) = False Then Heats.LocalGroups = Groups.Clone()
        If IsNothing(Caps) = False Then Caps.LocalGroups = Groups.Clone()
        If IsNothing(EnvHeats) = False Then EnvHeats.LocalGroups = Groups.Clone()
        If IsNothing(Backloads) = False Then Backloads.LocalGroups = Groups.Clone()
        If IsNothing(EqSinks) = False Then EqSinks.LocalGroups = Groups.Clone()
        CalculateGroups()

        ' Exit Sub keeps the normal path from running into the error handler below.
        Exit Sub
L0:
        MsgBox("Error in coverObjects.DefineGroups Method:" & Err.Description)
    End Sub


End Class
End Namespace
