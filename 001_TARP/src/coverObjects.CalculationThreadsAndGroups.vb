' Drives the group and submodel calculations for the six datasets held by coverObjects (Temps,
' Heats, Caps, EnvHeats, Backloads, EqSinks), each of which has its own worker-thread field.
' LaunchPostLoadCalculations and CalculateGroups call the StartCalculateGroup* methods. Each of
' those runs the dataset's CalculateLocalGroupsAndParameters either inline or on a new background
' thread, depending on UseThreads. DefineGroups pushes a group collection into every dataset's
' LocalGroups and then recalculates. The Kill* methods abort chosen worker threads, and
' QueryThreads reports the live ones as a bit mask, so a caller can cancel or poll work that was
' started but never awaited.
Imports Microsoft.VisualBasic.Compatibility

Namespace TARP
Partial Public Class coverObjects
    ''' <summary>
    ''' Runs after a load in a fixed order: cond links, then submodel groups and their parameters on
    ''' Temps, then the six group calculations, then an optional group file. Each stage is bracketed
    ''' by timestamped lines written to CoverLogStream. The Flush calls push each line out at once,
    ''' so the log shows how far the sequence got even if a later step stops.
    ''' </summary>
    Public Sub LaunchPostLoadCalculations()
        Dim FSO As New Common.FSO2
        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorting Cond Links")
        CoverLogStream.Flush()
        ' StartMakeCondLinks is called on this thread. Nothing below checks MakeCondLinksThread
        ' before moving on.
        Me.StartMakeCondLinks()
        ' Busy-waits until the tick count has moved 100 ms past the value read here. The loop only
        ' burns time on the calling thread; it neither sleeps nor checks on the cond-link work.
        Dim tcks As Long = Environment.TickCount
        While Environment.TickCount < tcks + 100
        End While
        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorted Cond Links")
        CoverLogStream.Flush()
        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Defining Submodels")
        CoverLogStream.Flush()
        Me.DefineSubmodels()
        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Defined Submodels")
        CoverLogStream.Flush()
        ' Temps receives the result of Submodels.Clone, and its submodel max/min parameters are
        ' built from that result, not from Submodels itself.
        Temps.LocalSubmodelGroups = Submodels.Clone
        Temps.LocalSubmodelParameters = New tarpParameterCollection
        Temps.LocalSubmodelParameters.MakeMaxMinParameters(Temps.LocalSubmodelGroups)

        ' LoadForm is optional, so the status indicator is touched only when a form is attached.
        If Not IsNothing(LoadForm) Then
            LoadForm.Status.Visible = True
        End If

        ' The array has six slots (indices 0 to 5), one per dataset. Each Start method
        ' dereferences its dataset without a null check, so all six datasets must exist before
        ' this point.
        Dim tsks(5) As Action
        tsks(0) = AddressOf StartCalculateGroupTemps
        tsks(1) = AddressOf StartCalculateGroupHeats
        tsks(2) = AddressOf StartCalculateGroupCaps
        tsks(3) = AddressOf StartCalculateGroupEnvHeats
        tsks(4) = AddressOf StartCalculateGroupBackloads
        tsks(5) = AddressOf StartCalculateGroupEqSinks
        ' Parallel.Invoke returns once all six Start calls have returned. When UseThreads is True
        ' each call only launches a thread, so the calculations can still be running when the
        ' status is hidden. When UseThreads is False the calculations run inline on Invoke's
        ' workers and have finished by the time it returns.
        System.Threading.Tasks.Parallel.Invoke(tsks)


        If Not IsNothing(LoadForm) Then
            LoadForm.Status.Visible = False
        End If
        ' The group file is optional. If GroupFilename does not exist, this step is skipped and
        ' tarpSession.tarpGroups keeps whatever it held before.
        If FSO.FileExists(GroupFilename) Then
            CoverData.DefineGroups(GroupFilename)
            ' tarpSession.tarpGroups is set from CoverData.Groups after CoverData.DefineGroups has
            ' loaded the file.
            tarpSession.tarpGroups = CoverData.Groups
        End If
    End Sub
    ''' <summary>
    ''' Stops all twelve worker-thread fields: cond links, the three submodel calculations, the six
    ''' group calculations and both heat-flow builders. Fields that are Nothing are skipped, so this
    ''' can be called before any thread has been created.
    ''' </summary>
    Public Sub KillThreads()
        With MakeCondLinksThread
            If Not IsNothing(MakeCondLinksThread) Then
                ' Abort is requested only when the thread is alive and its ThreadState is anything
                ' other than exactly Running. ThreadState is a flags value, so a running
                ' background thread reports Background and passes this test. The spin that follows
                ' waits while the state equals exactly Running, without sleeping.
                If MakeCondLinksThread.IsAlive = True And MakeCondLinksThread.ThreadState <> System.Threading.ThreadState.Running Then MakeCondLinksThread.Abort()
                Do Until MakeCondLinksThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateSubmodelTempsThread
            If Not IsNothing(CalculateSubmodelTempsThread) Then
                If CalculateSubmodelTempsThread.IsAlive = True And CalculateSubmodelTempsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateSubmodelTempsThread.Abort()
                Do Until CalculateSubmodelTempsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateSubmodelHeatsThread
            If Not IsNothing(CalculateSubmodelHeatsThread) Then
                If CalculateSubmodelHeatsThread.IsAlive = True And CalculateSubmodelHeatsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateSubmodelHeatsThread.Abort()
                Do Until CalculateSubmodelHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateSubmodelCapsThread
            If Not IsNothing(CalculateSubmodelCapsThread) Then
                If CalculateSubmodelCapsThread.IsAlive = True And CalculateSubmodelCapsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateSubmodelCapsThread.Abort()
                Do Until CalculateSubmodelCapsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupTempsThread
            If Not IsNothing(CalculateGroupTempsThread) Then
                If CalculateGroupTempsThread.IsAlive = True And CalculateGroupTempsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupTempsThread.Abort()
                Do Until CalculateGroupTempsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupHeatsThread
            If Not IsNothing(CalculateGroupHeatsThread) Then
                If CalculateGroupHeatsThread.IsAlive = True And CalculateGroupHeatsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupHeatsThread.Abort()
                Do Until CalculateGroupHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupCapsThread
            If Not IsNothing(CalculateGroupCapsThread) Then
                If CalculateGroupCapsThread.IsAlive = True And CalculateGroupCapsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupCapsThread.Abort()
                Do Until CalculateGroupCapsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupEnvHeatsThread
            If Not IsNothing(CalculateGroupEnvHeatsThread) Then
                If CalculateGroupEnvHeatsThread.IsAlive = True And CalculateGroupEnvHeatsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupEnvHeatsThread.Abort()
                Do Until CalculateGroupEnvHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupBackloadsThread
            If Not IsNothing(CalculateGroupBackloadsThread) Then
                If CalculateGroupBackloadsThread.IsAlive = True And CalculateGroupBackloadsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupBackloadsThread.Abort()
                Do Until CalculateGroupBackloadsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupEqSinksThread
            If Not IsNothing(CalculateGroupEqSinksThread) Then
                If CalculateGroupEqSinksThread.IsAlive = True And CalculateGroupEqSinksThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupEqSinksThread.Abort()
                Do Until CalculateGroupEqSinksThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With MakeSubmodelHeatFlowsThread
            If Not IsNothing(MakeSubmodelHeatFlowsThread) Then
                If MakeSubmodelHeatFlowsThread.IsAlive = True And MakeSubmodelHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running Then MakeSubmodelHeatFlowsThread.Abort()
                Do Until MakeSubmodelHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With MakeGroupHeatFlowsThread
            If Not IsNothing(MakeGroupHeatFlowsThread) Then
                If MakeGroupHeatFlowsThread.IsAlive = True And MakeGroupHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running Then MakeGroupHeatFlowsThread.Abort()
                Do Until MakeGroupHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
    End Sub
    ''' <summary>
    ''' Stops only the six group-calculation threads and MakeGroupHeatFlowsThread. The cond-link
    ''' thread, the three submodel threads and MakeSubmodelHeatFlowsThread are left alone, so
    ''' submodel results in progress survive a regrouping.
    ''' </summary>
    Public Sub KillGroupThreads()
        With CalculateGroupTempsThread
            If Not IsNothing(CalculateGroupTempsThread) Then
                If CalculateGroupTempsThread.IsAlive = True And CalculateGroupTempsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupTempsThread.Abort()
                Do Until CalculateGroupTempsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupHeatsThread
            If Not IsNothing(CalculateGroupHeatsThread) Then
                If CalculateGroupHeatsThread.IsAlive = True And CalculateGroupHeatsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupHeatsThread.Abort()
                Do Until CalculateGroupHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupCapsThread
            If Not IsNothing(CalculateGroupCapsThread) Then
                If CalculateGroupCapsThread.IsAlive = True And CalculateGroupCapsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupCapsThread.Abort()
                Do Until CalculateGroupCapsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupEnvHeatsThread
            If Not IsNothing(CalculateGroupEnvHeatsThread) Then
                If CalculateGroupEnvHeatsThread.IsAlive = True And CalculateGroupEnvHeatsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupEnvHeatsThread.Abort()
                Do Until CalculateGroupEnvHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupBackloadsThread
            If Not IsNothing(CalculateGroupBackloadsThread) Then
                If CalculateGroupBackloadsThread.IsAlive = True And CalculateGroupBackloadsThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupBackloadsThread.Abort()
                Do Until CalculateGroupBackloadsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With CalculateGroupEqSinksThread
            If Not IsNothing(CalculateGroupEqSinksThread) Then
                If CalculateGroupEqSinksThread.IsAlive = True And CalculateGroupEqSinksThread.ThreadState <> System.Threading.ThreadState.Running Then CalculateGroupEqSinksThread.Abort()
                Do Until CalculateGroupEqSinksThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
        With MakeGroupHeatFlowsThread
            If Not IsNothing(MakeGroupHeatFlowsThread) Then
                If MakeGroupHeatFlowsThread.IsAlive = True And MakeGroupHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running Then MakeGroupHeatFlowsThread.Abort()
                Do Until MakeGroupHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
    End Sub
    ''' <summary>
    ''' Does the same abort-and-spin as KillThreads for MakeGroupHeatFlowsThread alone.
    ''' </summary>
    Public Sub KillGroupHeatFlowCalculationThread()
        With MakeGroupHeatFlowsThread
            If Not IsNothing(MakeGroupHeatFlowsThread) Then
                If MakeGroupHeatFlowsThread.IsAlive = True And MakeGroupHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running Then MakeGroupHeatFlowsThread.Abort()
                Do Until MakeGroupHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
    End Sub
    ''' <summary>
    ''' Does the same abort-and-spin as KillThreads for MakeSubmodelHeatFlowsThread alone.
    ''' </summary>
    Public Sub KillSubmodelHeatFlowCalculationThread()
        With MakeSubmodelHeatFlowsThread
            If Not IsNothing(MakeSubmodelHeatFlowsThread) Then
                If MakeSubmodelHeatFlowsThread.IsAlive = True And MakeSubmodelHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running Then MakeSubmodelHeatFlowsThread.Abort()
                Do Until MakeSubmodelHeatFlowsThread.ThreadState <> System.Threading.ThreadState.Running
                Loop
            End If
        End With
    End Sub
    ''' <summary>
    ''' Returns a bit mask of the worker threads that are alive right now. Each thread adds its own
    ''' power of two, so the result ranges from 0 (none alive, or none created) to 4095 (all twelve
    ''' alive). For example, live group-temp and group-cap threads give 16 + 64 = 80. The value is a
    ''' snapshot, and threads may finish right after it is taken.
    ''' </summary>
    Public Function QueryThreads() As Integer
        Dim Flags As Integer = 0
        With MakeCondLinksThread
            If Not IsNothing(MakeCondLinksThread) Then
                If MakeCondLinksThread.IsAlive Then
                    Flags += 1
                End If
            End If
        End With
        With CalculateSubmodelTempsThread
            If Not IsNothing(CalculateSubmodelTempsThread) Then
                If CalculateSubmodelTempsThread.IsAlive Then
                    Flags += 2
                End If
            End If
        End With
        With CalculateSubmodelHeatsThread
            If Not IsNothing(CalculateSubmodelHeatsThread) Then
                If CalculateSubmodelHeatsThread.IsAlive Then
                    Flags += 4
                End If
            End If
        End With
        With CalculateSubmodelCapsThread
            If Not IsNothing(CalculateSubmodelCapsThread) Then
                If CalculateSubmodelCapsThread.IsAlive Then
                    Flags += 8
                End If
            End If
        End With
        With CalculateGroupTempsThread
            If Not IsNothing(CalculateGroupTempsThread) Then
                If CalculateGroupTempsThread.IsAlive Then
                    Flags += 16
                End If
            End If
        End With
        With CalculateGroupHeatsThread
            If Not IsNothing(CalculateGroupHeatsThread) Then
                If CalculateGroupHeatsThread.IsAlive Then
                    Flags += 32
                End If
            End If
        End With
        With CalculateGroupCapsThread
            If Not IsNothing(CalculateGroupCapsThread) Then
                If CalculateGroupCapsThread.IsAlive Then
                    Flags += 64
                End If
            End If
        End With
        With CalculateGroupEnvHeatsThread
            If Not IsNothing(CalculateGroupEnvHeatsThread) Then
                If CalculateGroupEnvHeatsThread.IsAlive Then
                    Flags += 128
                End If
            End If
        End With
        ' EqSinks has bit 256 and Backloads has bit 512, which is the reverse of their order in
        ' the Kill and Start methods. Code that decodes the mask must use these values.
        With CalculateGroupEqSinksThread
            If Not IsNothing(CalculateGroupEqSinksThread) Then
                If CalculateGroupEqSinksThread.IsAlive Then
                    Flags += 256
                End If
            End If
        End With
        With CalculateGroupBackloadsThread
            If Not IsNothing(CalculateGroupBackloadsThread) Then
                If CalculateGroupBackloadsThread.IsAlive Then
                    Flags += 512
                End If
            End If
        End With
        ' Bits 1024 and 2048 belong to the two heat-flow builders, so a mask of 2048 or more means
        ' at least one of them is still alive.
        With MakeSubmodelHeatFlowsThread
            If Not IsNothing(MakeSubmodelHeatFlowsThread) Then
                If MakeSubmodelHeatFlowsThread.IsAlive Then
                    Flags += 1024
                End If
            End If
        End With
        With MakeGroupHeatFlowsThread
            If Not IsNothing(MakeGroupHeatFlowsThread) Then
                If MakeGroupHeatFlowsThread.IsAlive Then
                    Flags += 2048
                End If
            End If
        End With
        Return Flags
    End Function
    ''' <summary>
    ''' Recomputes the Temps dataset's local groups and parameters. The five methods below repeat
    ''' this pattern for their own dataset, thread field, thread name and priority.
    ''' </summary>
    Public Sub StartCalculateGroupTemps()
        ' When UseThreads is False, the calculation runs on the caller's thread and has finished
        ' when this method returns. No thread field is created or changed on this path.
        If UseThreads = False Then
            Temps.CalculateLocalGroupsAndParameters()
            Exit Sub
        End If
        With CalculateGroupTempsThread
            If Not IsNothing(CalculateGroupTempsThread) Then
                ' A previous thread is aborted and cleared only when its ThreadState is exactly
                ' Running. If this test fails, the field is simply overwritten with the new thread
                ' below.
                If CalculateGroupTempsThread.IsAlive = True And CalculateGroupTempsThread.ThreadState = System.Threading.ThreadState.Running Then
                    CalculateGroupTempsThread.Abort()
                    Do Until CalculateGroupTempsThread.ThreadState <> System.Threading.ThreadState.Running
                    Loop
                    CalculateGroupTempsThread = Nothing
                End If
            End If
        End With
        ' The delegate is bound to the Temps instance held at this moment. Assigning a different
        ' dataset to Temps later does not change which object the started thread works on.
        Dim tmpDataSet As tarpDataSetCollection.tarpDataSet = Temps
        CalculateGroupTempsThread = New System.Threading.Thread(AddressOf tmpDataSet.CalculateLocalGroupsAndParameters)
        With CalculateGroupTempsThread
            ' A background thread does not keep the process alive at exit. Temps and Heats run at
            ' Normal priority, while Caps, EnvHeats, Backloads and EqSinks run at BelowNormal.
            .IsBackground = True
            .Priority = Threading.ThreadPriority.Normal
            .Name = "CalculatingGroupTemps"
            ' Start returns at once. Completion is not signalled here, and QueryThreads bit 16
            ' shows whether this thread is still alive.
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Does the same as StartCalculateGroupTemps for Heats, at Normal priority. Its liveness shows
    ''' as QueryThreads bit 32.
    ''' </summary>
    Public Sub StartCalculateGroupHeats()
        If UseThreads = False Then
            Heats.CalculateLocalGroupsAndParameters()
            Exit Sub
        End If
        With CalculateGroupHeatsThread
            If Not IsNothing(CalculateGroupHeatsThread) Then
                If CalculateGroupHeatsThread.IsAlive = True And CalculateGroupHeatsThread.ThreadState = System.Threading.ThreadState.Running Then
                    CalculateGroupHeatsThread.Abort()
                    Do Until CalculateGroupHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                    Loop
                    CalculateGroupHeatsThread = Nothing
                End If
            End If
        End With
        Dim tmpDataSet As tarpDataSetCollection.tarpDataSet = Heats
        CalculateGroupHeatsThread = New System.Threading.Thread(AddressOf tmpDataSet.CalculateLocalGroupsAndParameters)
        With CalculateGroupHeatsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.Normal
            .Name = "CalculatingGroupHeats"
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Does the same for Caps, at BelowNormal priority. Its liveness shows as QueryThreads bit 64.
    ''' </summary>
    Public Sub StartCalculateGroupCaps()
        If UseThreads = False Then
            Caps.CalculateLocalGroupsAndParameters()
            Exit Sub
        End If
        With CalculateGroupCapsThread
            If Not IsNothing(CalculateGroupCapsThread) Then
                If CalculateGroupCapsThread.IsAlive = True And CalculateGroupCapsThread.ThreadState = System.Threading.ThreadState.Running Then
                    CalculateGroupCapsThread.Abort()
                    Do Until CalculateGroupCapsThread.ThreadState <> System.Threading.ThreadState.Running
                    Loop
                    CalculateGroupCapsThread = Nothing
                End If
            End If
        End With
        Dim tmpDataSet As tarpDataSetCollection.tarpDataSet = Caps
        CalculateGroupCapsThread = New System.Threading.Thread(AddressOf tmpDataSet.CalculateLocalGroupsAndParameters)
        With CalculateGroupCapsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupCaps"
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Does the same for EnvHeats, at BelowNormal priority. Its liveness shows as QueryThreads bit
    ''' 128.
    ''' </summary>
    Public Sub StartCalculateGroupEnvHeats()
        If UseThreads = False Then
            EnvHeats.CalculateLocalGroupsAndParameters()
            Exit Sub
        End If
        With CalculateGroupEnvHeatsThread
            If Not IsNothing(CalculateGroupEnvHeatsThread) Then
                If CalculateGroupEnvHeatsThread.IsAlive = True And CalculateGroupEnvHeatsThread.ThreadState = System.Threading.ThreadState.Running Then
                    CalculateGroupEnvHeatsThread.Abort()
                    Do Until CalculateGroupEnvHeatsThread.ThreadState <> System.Threading.ThreadState.Running
                    Loop
                    CalculateGroupEnvHeatsThread = Nothing
                End If
            End If
        End With
        Dim tmpDataSet As tarpDataSetCollection.tarpDataSet = EnvHeats
        CalculateGroupEnvHeatsThread = New System.Threading.Thread(AddressOf tmpDataSet.CalculateLocalGroupsAndParameters)
        With CalculateGroupEnvHeatsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupEnvHeats"
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Does the same for Backloads, at BelowNormal priority. Its liveness shows as QueryThreads bit
    ''' 512.
    ''' </summary>
    Public Sub StartCalculateGroupBackloads()
        If UseThreads = False Then
            Backloads.CalculateLocalGroupsAndParameters()
            Exit Sub
        End If
        With CalculateGroupBackloadsThread
            If Not IsNothing(CalculateGroupBackloadsThread) Then
                If CalculateGroupBackloadsThread.IsAlive = True And CalculateGroupBackloadsThread.ThreadState = System.Threading.ThreadState.Running Then
                    CalculateGroupBackloadsThread.Abort()
                    Do Until CalculateGroupBackloadsThread.ThreadState <> System.Threading.ThreadState.Running
                    Loop
                    CalculateGroupBackloadsThread = Nothing
                End If
            End If
        End With
        Dim tmpDataSet As tarpDataSetCollection.tarpDataSet = Backloads
        CalculateGroupBackloadsThread = New System.Threading.Thread(AddressOf tmpDataSet.CalculateLocalGroupsAndParameters)
        With CalculateGroupBackloadsThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupBackloads"
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Does the same for EqSinks, at BelowNormal priority. Its liveness shows as QueryThreads bit
    ''' 256.
    ''' </summary>
    Public Sub StartCalculateGroupEqSinks()
        If UseThreads = False Then
            EqSinks.CalculateLocalGroupsAndParameters()
            Exit Sub
        End If
        With CalculateGroupEqSinksThread
            If Not IsNothing(CalculateGroupEqSinksThread) Then
                If CalculateGroupEqSinksThread.IsAlive = True And CalculateGroupEqSinksThread.ThreadState = System.Threading.ThreadState.Running Then
                    CalculateGroupEqSinksThread.Abort()
                    Do Until CalculateGroupEqSinksThread.ThreadState <> System.Threading.ThreadState.Running
                    Loop
                    CalculateGroupEqSinksThread = Nothing
                End If
            End If
        End With
        Dim tmpDataSet As tarpDataSetCollection.tarpDataSet = EqSinks
        CalculateGroupEqSinksThread = New System.Threading.Thread(AddressOf tmpDataSet.CalculateLocalGroupsAndParameters)
        With CalculateGroupEqSinksThread
            .IsBackground = True
            .Priority = Threading.ThreadPriority.BelowNormal
            .Name = "CalculatingGroupEqSinks"
            .Start()
        End With
    End Sub
    ''' <summary>
    ''' Builds the submodel groups from the Temps dataset, and does nothing while Temps is Nothing.
    ''' LaunchPostLoadCalculations clones the result into Temps right after this call.
    ''' </summary>
    Public Sub DefineSubmodels()
        If Not IsNothing(Temps) Then
            Submodels.MakeGroupsFromSubmodels(Temps)
        End If
    End Sub
    ''' <summary>
    ''' Loads a group definition file into Groups and gives every existing dataset a cloned copy
    ''' before recalculating. DoNotAddToTree is passed only to the Temps max/min parameter build.
    ''' </summary>
    Public Sub DefineGroups(ByVal FileName As String, Optional ByVal DoNotAddToTree As Boolean = False)
        ' Any runtime error, including a Nothing Temps or a failed file load, jumps to ErrHandler.
        ' There it shows a message box and exits without rethrowing, so datasets updated before
        ' the failure keep their new LocalGroups.
        On Error GoTo ErrHandler
        ' Groups is created only when missing. Otherwise LoadGroupsFromFile is called on the
        ' existing collection.
        If IsNothing(Groups) = True Then
            Groups = New tarpGroupCollection
        End If
        Groups.LoadGroupsFromFile(FileName)
        ' Temps gets the result of its own Clone call, and its LocalParameters is replaced with a
        ' fresh collection rebuilt from those groups. Any earlier max/min parameters are
        ' discarded.
        Temps.LocalGroups = Groups.Clone()
        Temps.LocalParameters = New tarpParameterCollection
        Temps.LocalParameters.MakeMaxMinParameters(Temps.LocalGroups, DoNotAddToTree)
        ' Each optional dataset receives the result of a separate Clone call and is skipped when
        ' Nothing. Only Temps has its parameters rebuilt here.
        If IsNothing(Heats) = False Then Heats.LocalGroups = Groups.Clone()
        If IsNothing(Caps) = False Then Caps.LocalGroups = Groups.Clone()
        If IsNothing(EnvHeats) = False Then EnvHeats.LocalGroups = Groups.Clone()
        If IsNothing(Backloads) = False Then Backloads.LocalGroups = Groups.Clone()
        If IsNothing(EqSinks) = False Then EqSinks.LocalGroups = Groups.Clone()
        ' Recalculation runs only after every dataset has its new LocalGroups, so no calculation
        ' thread starts with a mix of old and new groups.
        Me.CalculateGroups()
        Exit Sub
ErrHandler:
        MsgBox("Error in coverObjects.DefineGroups Method:" & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Installs a group collection supplied by the caller. Unlike the file overload, it calls no
    ''' Clone: Groups and every existing dataset's LocalGroups are assigned the same tarpGroups
    ''' value.
    ''' </summary>
    Public Sub DefineGroups(ByVal tarpGroups As tarpGroupCollection)
        ' Errors are reported by message box and then swallowed, the same as in the file overload.
        On Error GoTo ErrHandler
        Groups = tarpGroups
        Temps.LocalGroups = Groups
        Temps.LocalParameters = New tarpParameterCollection
        ' Unlike the file overload, there is no DoNotAddToTree choice here, so
        ' MakeMaxMinParameters is called with its default for that argument.
        Temps.LocalParameters.MakeMaxMinParameters(Temps.LocalGroups)
        If IsNothing(Heats) = False Then Heats.LocalGroups = Groups
        If IsNothing(Caps) = False Then Caps.LocalGroups = Groups
        If IsNothing(EnvHeats) = False Then EnvHeats.LocalGroups = Groups
        If IsNothing(Backloads) = False Then Backloads.LocalGroups = Groups
        If IsNothing(EqSinks) = False Then EqSinks.LocalGroups = Groups
        Me.CalculateGroups()
        Exit Sub
ErrHandler:
        MsgBox("Error in coverObjects.DefineGroups(tarpGroups) Method:" & Err.Description)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Starts the group calculation for each dataset that exists, then the group heat-flow build.
    ''' It returns without waiting for any started thread; QueryThreads bits 16 to 512 and 2048 show
    ''' which ones are still alive.
    ''' </summary>
    Public Sub CalculateGroups()
        ' This flag is fixed at False, so the Parallel.Invoke branch is never taken and the
        ' sequential branch below always runs.
        Dim UseParallelLoops As Boolean = False
        If UseParallelLoops = True Then
            Dim tsks(6) As Action
            tsks(0) = AddressOf Me.StartCalculateGroupTemps
            tsks(1) = AddressOf Me.StartCalculateGroupHeats
            tsks(2) = AddressOf Me.StartCalculateGroupCaps
            tsks(3) = AddressOf Me.StartCalculateGroupEnvHeats
            tsks(4) = AddressOf Me.StartCalculateGroupBackloads
            tsks(5) = AddressOf Me.StartCalculateGroupEqSinks
            tsks(6) = AddressOf Me.StartMakeGroupHeatFlows
            System.Threading.Tasks.Parallel.Invoke(tsks)
        Else
            ' Each dataset is checked for Nothing before its Start method is called, because the
            ' Start methods dereference their dataset without a check.
            If IsNothing(Temps) = False Then Me.StartCalculateGroupTemps()
            Dim tcks2 As Long = Environment.TickCount
            ' The bound is the tick count just read, so each of these loops exits on its first
            ' test and adds no delay between the Start calls.
            While Environment.TickCount < tcks2
            End While
            If IsNothing(Heats) = False Then Me.StartCalculateGroupHeats()
            Dim tcks4 As Long = Environment.TickCount
            While Environment.TickCount < tcks4
            End While
            If IsNothing(Caps) = False Then Me.StartCalculateGroupCaps()
            Dim tcks5 As Long = Environment.TickCount
            While Environment.TickCount < tcks5
            End While
            If IsNothing(EnvHeats) = False Then Me.StartCalculateGroupEnvHeats()
            Dim tcks6 As Long = Environment.TickCount
            While Environment.TickCount < tcks6
            End While
            If IsNothing(Backloads) = False Then Me.StartCalculateGroupBackloads()
            Dim tcks7 As Long = Environment.TickCount
            While Environment.TickCount < tcks7
            End While
            If IsNothing(EqSinks) = False Then Me.StartCalculateGroupEqSinks()
            ' StartMakeGroupHeatFlows is called whatever datasets exist. With threads enabled, it
            ' can begin while the group calculations started above are still running.
            Me.StartMakeGroupHeatFlows()
            Dim tcks8 As Long = Environment.TickCount
            While Environment.TickCount < tcks8
            End While

        End If
    End Sub


End Class
End Namespace
