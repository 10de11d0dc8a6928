Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.Office.Interop

Namespace TARP
Partial Friend Class tarpUserDataSet_Properties
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    Public Shared Property DefInstance() As tarpUserDataSet_Properties
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New tarpUserDataSet_Properties(New tarpSession.tarpUserDataSetCollection.tarpUserDataSet, tarpSession.tarpPreferences)
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As tarpUserDataSet_Properties)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    Private Sub tarpDataSet_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Counter As Integer
        Dim FSO2 As New Common.FSO2


        On Error GoTo ErrorHandler

        ' This flag is True while Load fills the controls from CurrentDataSet. Only the normal end
        ' of Load sets it back to False.
        Initializing = True

        'Disable of formats that autodefine sheet name
        If tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap Then
            UserSheetName.Enabled = False
        End If

        'All other display
setup:
        '-----------------------------------------------------------------------------
        'Set sizing based upon WorkSheet Object
        'Retrieve objects higher right, and use these as the outer bounds
        '-----------------------------------------------------------------------------
        Dim Form_Height, Form_Width As Long
        Dim Progress_Bar_Exists, StatusBar_Exists, ToolBar_Exists, Menu_Exists As Boolean
        Dim ProgressBar_Object As System.Windows.Forms.ProgressBar
        Dim StatusBar_Object As System.Windows.Forms.StatusBar
        Dim ToolBar_Object As System.Windows.Forms.ToolBar
        Dim Menu_Object As System.Windows.Forms.MainMenu

        'Initialisation
        Form_Height = 0
        Form_Width = 0

        For Counter = 0 To Me.Controls.Count - 1
            'Check for progress bar, status bar, toolbar, menubar existence
            If Me.Controls(Counter).GetType.Name = "ProgressBar" Or
                    Me.Controls(Counter).GetType.Name = "ToolBar" Or
                    Me.Controls(Counter).GetType.Name = "StatusBar" Or
                    Me.Controls(Counter).GetType.Name = "MainMenu" Then

                If Me.Controls(Counter).GetType.Name = "ProgressBar" Then
                    ProgressBar_Object = Me.Controls(Counter)
                    Progress_Bar_Exists = True
                End If

                If Me.Controls(Counter).GetType.Name = "StatusBar" Then
                    StatusBar_Object = Me.Controls(Counter)
                    StatusBar_Exists = True
                End If

                If Me.Controls(Counter).GetType.Name = "ToolBar" And Me.Controls(Counter).Name = "Main_ToolBar" Then
                    ToolBar_Object = Me.Controls(Counter)
                    ToolBar_Exists = True
                End If

                If Not IsNothing(Me.Menu) Then
                    Menu_Exists = True
                End If
            Else
                If (Me.Controls(Counter).Name <> "Menu_line") Then

                    If Form_Height < Me.Controls(Counter).Top + Me.Controls(Counter).Height Then
                        Form_Height = Me.Controls(Counter).Top + Me.Controls(Counter).Height
                    End If

                    If Form_Width < Me.Controls(Counter).Left + Me.Controls(Counter).Width Then
                        Form_Width = Me.Controls(Counter).Left + Me.Controls(Counter).Width
                    End If

                End If
            End If
        Next Counter

        'Set Form sizing
        Me.Height = Form_Height + 3 * 15 + 10

        If Menu_Exists Then Me.Height = Me.Height + 12
        If Not IsNothing(StatusBar_Object) Then Me.Height = Me.Height + StatusBar_Object.Height

        Me.Width = Form_Width + 4 * 5 + 10
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10

        'Set Dialogue Box
        Select Case CurrentDataSet.SourceFormat
            ' The dataset's own format must be in the format list, so its preference flag is
            ' switched on before the list is built below. Any format not named here falls under
            ' the Miscellaneous flag.
            Case "C&R_OUT"
                ' C&R_OUT is governed by the IncludeSINDA85 flag.
                If tarpSession.tarpPreference.IncludeSINDA85 <> 1 Then
                    MsgBox("C&R_OUT format detected, but C&R_OUT formats not currently displayed.  Enabling C&R_OUT formats")
                    tarpSession.tarpPreference.IncludeSINDA85 = 1
                End If
            Case "SINDA/G"
                If tarpSession.tarpPreference.IncludeSindaG <> 1 Then
                    MsgBox("SINDA/G format detected, but SINDA/G formats not currently displayed.  Enabling SINDA/G formats")
                    tarpSession.tarpPreference.IncludeSindaG = 1
                End If
            Case "ESATBL"
                If tarpSession.tarpPreference.IncludeESATBL <> 1 Then
                    MsgBox("ESATBL format detected, but ESATBL formats not currently displayed.  Enabling ESATBL formats")
                    tarpSession.tarpPreference.IncludeESATBL = 1
                End If
            Case "ESABLK"
                If tarpSession.tarpPreference.IncludeESABLK <> 1 Then
                    MsgBox("ESABLK format detected, but ESABLK formats not currently displayed.  Enabling ESABLK formats")
                    tarpSession.tarpPreference.IncludeESABLK = 1
                End If
            Case "TAK"
                If tarpSession.tarpPreference.IncludeTAK <> 1 Then
                    MsgBox("TAK format detected, but TAK formats not currently displayed.  Enabling TAK formats")
                    tarpSession.tarpPreference.IncludeTAK = 1
                End If
            Case "TMG"
                If tarpSession.tarpPreference.IncludeTMG <> 1 Then
                    MsgBox("TMG format detected, but TMG formats not currently displayed.  Enabling TMG formats")
                    tarpSession.tarpPreference.IncludeTMG = 1
                End If
            Case "TSS"
                If tarpSession.tarpPreference.IncludeTSS <> 1 Then
                    MsgBox("TSS format detected, but TSS formats not currently displayed.  Enabling TSS formats")
                    tarpSession.tarpPreference.IncludeTSS = 1
                End If
            Case "RadCad"
                ' RadCad is governed by the IncludeDesktop flag.
                If tarpSession.tarpPreference.IncludeDesktop <> 1 Then
                    MsgBox("RadCad format detected, but RadCad formats not currently displayed.  Enabling RadCad formats")
                    tarpSession.tarpPreference.IncludeDesktop = 1
                End If
            Case Else
                If tarpSession.tarpPreference.IncludeMisc <> 1 Then
                    MsgBox("Miscellaneous format detected, but Miscellaneous formats not currently displayed.  Enabling Miscellaneous formats")
                    tarpSession.tarpPreference.IncludeMisc = 1
                End If
        End Select

        ' Saved on every load, so a format switched on above stays on after this dialog closes.
        tarpSession.tarpPreferences.SavePreferences()

        'Add formats
        If tarpSession.tarpPreference.IncludeSINDA85 Then
            ' This one preference adds three formats.
            UserFormat.Items.Add("C&R_OUT")
            UserFormat.Items.Add("C&R_SAV")
            UserFormat.Items.Add("C&R_CSR")
        End If
        If tarpSession.tarpPreference.IncludeFluint Then
        End If
        If tarpSession.tarpPreference.IncludeSindaG Then UserFormat.Items.Add("SINDA/G")
        If tarpSession.tarpPreference.IncludeCOVeR Then
        End If
        If tarpSession.tarpPreference.IncludeTAK Then UserFormat.Items.Add("TAK")
        If tarpSession.tarpPreference.IncludeESABLK Then UserFormat.Items.Add("ESABLK")
        If tarpSession.tarpPreference.IncludeESATBL Then
        End If
        If tarpSession.tarpPreference.IncludeTMG Then
        End If

        If tarpSession.tarpPreference.IncludeTSS Then
        End If
        If tarpSession.tarpPreference.IncludeDesktop Then
        End If

        If tarpSession.tarpPreference.IncludeMisc Then
        End If

        'Generate format list
        With CurrentDataSet
            ' Items 0 to 5 are Min, Avg, Max, TimeMin, TimeMax and Delta. The list needs at least
            ' six items, and Closed reads the same indexes back.
            Additional_Parameters.SetSelected(0, .IncludeMin)
            Additional_Parameters.SetSelected(1, .IncludeAvg)
            Additional_Parameters.SetSelected(2, .IncludeMax)
            Additional_Parameters.SetSelected(3, .IncludeTimeMin)
            Additional_Parameters.SetSelected(4, .IncludeTimeMax)
            Additional_Parameters.SetSelected(5, .IncludeDelta)

            ' Tag always holds the full path. Text shows either the full path or just the file
            ' name.
            If tarpSession.tarpPreference.ShowFullPath Then
                OutputFile.Text = .SourceFile
                OutputFile.Tag = .SourceFile
            Else
                OutputFile.Text = FSO2.GetFileName(.SourceFile)
                OutputFile.Tag = .SourceFile
            End If

            ' Set after the items are added, so a listed format shows as the current entry.
            UserFormat.Text = .SourceFormat
            UserFormat.Refresh()
            UserSheetName.Text = .SheetName
            InputFile.Text = .InputFile
            EnvHeatFile.Text = .EnvHeatFile
            RadkFile.Text = .RadkFile

        End With


        'Resolve nodes not populated on file load, thus resulting in many timesteps
        If CurrentDataSet.TimeSteps.GetUpperBound(0) = 0 And Trim(CurrentDataSet.SourceFile) <> "" And Dir(CurrentDataSet.SourceFile) <> "" Then
            ' An upper bound of 0 means at most one timestep came in with the file. The file is
            ' read again for nodes and timesteps only, and only when the path is not blank and the
            ' file exists. IsRunning is set for the length of the call.
            tarpGlobals.IsRunning = True
            CurrentDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, False, "", Nothing)
            tarpGlobals.IsRunning = False
        End If


        'Generate TimeStepping list
        If CurrentDataSet.TimeSteps.GetUpperBound(0) <> 0 Then
            ' Several timesteps. The loop runs to NoTimesteps - 1, so NoTimesteps must not exceed
            ' the length of TimeSteps or of OutputTimeStepsBool.
            Timestep_List.Items.Clear()
            Last_Orbit_Definition.Items.Clear()

            For Counter = 0 To CurrentDataSet.NoTimesteps - 1
                With CurrentDataSet
                    ' Non-numeric steps such as "SS", and steps whose units need no change, are
                    ' shown as they stand. Other steps are scaled by the ConversionArray factor,
                    ' e.g. a step of 120 with a factor of 0.5 shows as "60".
                    If Common.IsNumericPlus(.TimeSteps.GetValue(Counter)) = False Or (.ConvertTimeFrom = .ConvertTimeTo) Then
                        'No need to convert step, because they are not numeric...
                        Timestep_List.Items.Add(.TimeSteps.GetValue(Counter))
                        Last_Orbit_Definition.Items.Add(.TimeSteps.GetValue(Counter))
                    Else
                        'Convert Step..
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps.GetValue(Counter)) * .ConversionArray.GetValue(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        ' Both lists get the same items in the same order. The last-cycle list is
                        ' matched to the timestep list by index, both here and in Closed.
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps.GetValue(Counter)) * .ConversionArray.GetValue(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If

                    'Set last timstep selected if matches timestep in spreadsheet
                    If Counter = CurrentDataSet.NoTimesteps - 1 Then
                        If Counter <= CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) Then
                            'Select correct value for last step (handles transient file when last start step determined by criteria changed)

                            'Handle scenario where last orbit was not selected.  For this special scenario trim off the last orbit
                            If CurrentDataSet.OutputTimeStepsBool.GetValue(Counter) = False Then
                                Timestep_List.SetSelected(Counter, False)
                            End If
                        End If
                    End If

                    'Handle all regular scenarios on how to populate the checkbox of the timestep list
                    Timestep_List.SetSelected(Counter, CurrentDataSet.OutputTimeStepsBool(Counter))

                    ' A step is marked in the last cycle only if it lies between LastCycleStart
                    ' and LastCycleEnd and is also selected as an output step. This check must
                    ' come after the timestep selection is set.
                    If Counter >= CurrentDataSet.LastCycleStart And Counter <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(Counter) Then
                        Last_Orbit_Definition.SetSelected(Counter, True)
                    End If
                End With
                'Next orbit
            Next Counter

        ElseIf Not IsNothing(CurrentDataSet.TimeSteps) Then
            ' Single-timestep case. Only element 0 is shown and tested against the last-cycle
            ' range.
            If Not IsNothing(CurrentDataSet.TimeSteps(0)) Then
                Timestep_List.Items.Clear()
                Last_Orbit_Definition.Items.Clear()

                Timestep_List.Items.Add(CurrentDataSet.TimeSteps(0))
                Last_Orbit_Definition.Items.Add(CurrentDataSet.TimeSteps(0))
                Timestep_List.SetSelected(0, CurrentDataSet.OutputTimeStepsBool(0))

                If 0 >= CurrentDataSet.LastCycleStart And 0 <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(0) Then
                    Last_Orbit_Definition.SetSelected(0, True)
                End If
            End If
        End If

        ' Counts are taken after both lists are filled and selected.
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count

        'Generate Group list
        Dim CurrentGroup As Integer
        Dim keyword_node As TreeNode
        Dim Group_Node As TreeNode
        Dim GroupPath As String

        Dim TreeView_Object As TreeView

        'problem with groups IN groups... (A group within a group won't be displayed until the full depth has been explored.
        TreeView_Object = GroupTree
        keyword_node = Nothing
        ' The "Groups" root node comes from the form's tree. If it is missing, the Group option is
        ' disabled and Load ends here, which skips user rows, Sigma and Toffset.
        For Counter = 0 To TreeView_Object.Nodes.Count - 1
            If TreeView_Object.Nodes(Counter).Text = "Groups" Then
                keyword_node = TreeView_Object.Nodes(Counter)
                Exit For
            End If
        Next Counter

        If IsNothing(keyword_node) Then
            Group.Enabled = False
            Exit Sub
        Else
            ' Cleared first so that loading again does not add the same groups twice.
            keyword_node.Nodes.Clear()

            'Check if tarpUserDataSets() is an empty array
            With CurrentDataSet.Groups
                If .Count < 1 Then
                    Group.Enabled = False
                End If

                'Generate level 1 (Top level) groups  (e.g. Groups others)
                For CurrentGroup = 0 To .Count - 1
                    ' Levels are built in separate passes, so every parent node exists before its
                    ' children are added. Only levels 1 to 5 are shown.
                    If CurrentDataSet.Groups(CurrentGroup).GroupLevel = 1 Then keyword_node.Nodes.Add(CurrentDataSet.Groups(CurrentGroup).GroupName)
                Next CurrentGroup

                'Generate level 2 groups (e.g. Groups GROUPNAME2)
                'note that groups can it seems are replicated.
                For CurrentGroup = 0 To .Count - 1
                    If CurrentDataSet.Groups(CurrentGroup).GroupLevel = 2 Then
                        ' Level 2 nodes are found by the path "Groups\" plus the parent's name.
                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentGroup).ParentGroup

                        'GroupPath In Format Groups\GROUPNAME2
                        Group_Node = Common.GetNodeFromName(GroupPath, TreeView_Object, Nothing, False)

                        Group_Node.Nodes.Add(.Item(CurrentGroup).GroupName)
                    End If
                Next CurrentGroup

                'Generate level 3 groups (e.g. Groups GROUPNAME2\GROUPNAME3)
                For CurrentGroup = 0 To .Count - 1
                    If CurrentDataSet.Groups(CurrentGroup).GroupLevel = 3 Then

                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentDataSet.Groups(CurrentGroup).ParentGroup).ParentGroup & "\" & CurrentDataSet.Groups(CurrentGroup).ParentGroup

                        'GroupPath In Format Groups\GROUPNAME2\GROUPNAME3
                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentDataSet.Groups(CurrentGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        ' The path comes from the parent's FullGroupName with ":" replaced by "\",
                        ' e.g. "A:B" becomes "Groups\A\B". It must match the node texts already
                        ' added.
                        Group_Node = Common.GetNodeFromName(GroupPath, TreeView_Object, Nothing, False)

                        Group_Node.Nodes.Add(CurrentDataSet.Groups(CurrentGroup).GroupName)
                    End If
                Next CurrentGroup

                'Generate level 4 groups (e.g. TG3\GROUPNAME2\GROUPNAME3\GROUPNAME4)
                For CurrentGroup = 0 To .Count - 1
                    If CurrentDataSet.Groups(CurrentGroup).GroupLevel = 4 Then
                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentDataSet.Groups(CurrentGroup).ParentGroup).ParentGroup & "\" & CurrentDataSet.Groups(CurrentGroup).ParentGroup
                        'GroupPath In Format TG3\GROUPNAME2\GROUPNAME3\GROUPNAME4
                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentDataSet.Groups(CurrentGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        Group_Node = Common.GetNodeFromName(GroupPath, TreeView_Object, Nothing, False)

                        Group_Node.Nodes.Add(CurrentDataSet.Groups(CurrentGroup).GroupName)
                    End If
                Next CurrentGroup

                'Generate level 5 groups (e.g. TG3\GROUPNAME2\GROUPNAME3\GROUPNAME4\GROUPNAME5)
                For CurrentGroup = 0 To .Count - 1
                    If CurrentDataSet.Groups(CurrentGroup).GroupLevel = 5 Then
                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentDataSet.Groups(CurrentGroup).ParentGroup).ParentGroup & "\" & CurrentDataSet.Groups(CurrentGroup).ParentGroup
                        'GroupPath In Format TG3\GROUPNAME2\GROUPNAME3\GROUPNAME4\GROUPNAME5

                        GroupPath = "Groups\" & CurrentDataSet.Groups(CurrentDataSet.Groups(CurrentGroup).ParentGroup).FullGroupName.Replace(":", "\")
                        Group_Node = Common.GetNodeFromName(GroupPath, TreeView_Object, Nothing, False)
                        Group_Node.Nodes.Add(CurrentDataSet.Groups(CurrentGroup).GroupName)
                    End If
                Next CurrentGroup
            End With
        End If

        If Not IsNothing(CurrentDataSet.UserRows) Then
            ' UserRows is 1-based, and element 0 is never shown. Closed writes it back the same
            ' way.
            For Counter = 1 To CurrentDataSet.UserRows.GetUpperBound(0)
                DataList.Items.Add(CurrentDataSet.UserRows(Counter))
            Next Counter
        End If

        ' Sigma and Toffset are shown as text. Closed assigns the text back to them.
        txtSigma.Text = CurrentDataSet.Sigma
        txtToffset.Text = CurrentDataSet.Toffset


        Initializing = False
        Exit Sub

ErrorHandler:
        ' Any error ends Load here, so the controls after the failing step stay unfilled.
        MsgBox("Error in UserDataSet_Poroperties.LoadFrom: " & Err.Description)
    End Sub

    ''' <summary>
    ''' Runs on every close, so the controls are always written back to CurrentDataSet.
    ''' </summary>
    Private Sub tarpDataSet_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        Dim Counter As Integer
        Dim IncludeCycle As Boolean

        IncludeCycle = False

        'Set Dialogue Box
        With CurrentDataSet
            .SheetName = UserSheetName.Text
            .InputFile = InputFile.Text
            .EnvHeatFile = EnvHeatFile.Text
            .RadkFile = RadkFile.Text
            .SourceFile = OutputFile.Tag
            .Sigma = txtSigma.Text
            .Toffset = txtToffset.Text

            'Get Model Family Headers from DataList
            ReDim CurrentDataSet.UserRows(DataList.Items.Count)

            ' UserRows is resized to hold Count rows at indexes 1 to Count. Index 0 stays empty.
            For Counter = 1 To DataList.Items.Count
                .UserRows(Counter) = DataList.Items(Counter - 1)
            Next Counter

            .IncludeMin = Additional_Parameters.GetSelected(0)
            .IncludeAvg = Additional_Parameters.GetSelected(1)
            .IncludeMax = Additional_Parameters.GetSelected(2)

            .IncludeTimeMin = Additional_Parameters.GetSelected(3)
            .IncludeTimeMax = Additional_Parameters.GetSelected(4)
            .IncludeDelta = Additional_Parameters.GetSelected(5)

            'Reinitialse of output TimestepSelection
            .NoOutputTimeSteps = 0
            ' -1 means no selected "SS" step. Otherwise it holds that step's index in
            ' Timestep_List, not its index in OutputTimeSteps.
            .SSIndex = -1 'Initialistion

            'Generate NumberOfTimesteps, and set bolSelect to true where selected
            Dim TimeStepCounter As Integer
            ' OutputTimeSteps is filled from index 1. With 10 steps of which 4 are selected, the
            ' counter ends at 5 and the array is cut to an upper bound of 4.
            TimeStepCounter = 1

            'Count total number of steps as given by the checkbox count selection
            ReDim .OutputTimeSteps(Timestep_List.Items.Count)

            For Counter = 0 To Timestep_List.Items.Count - 1
                ' OutputTimeStepsBool is not resized here, so it must already have at least as
                ' many elements as the list has items.
                .OutputTimeStepsBool(Counter) = Timestep_List.GetSelected(Counter)

                If .OutputTimeStepsBool(Counter) Then
                    'Rebuild OutputTimeSteps( vector using only selected ones
                    .OutputTimeSteps(TimeStepCounter) = Timestep_List.Items(Counter).ToString
                    TimeStepCounter = TimeStepCounter + 1
                End If

                ' "SS" is matched in any letter case.
                If .OutputTimeStepsBool(Counter) And Timestep_List.Items(Counter).ToString.ToUpper = "SS" Then .SSIndex = Counter

                If Timestep_List.GetSelected(Counter) Then
                    .NoOutputTimeSteps = .NoOutputTimeSteps + 1
                End If
            Next Counter

            'Redimension
            ReDim Preserve .OutputTimeSteps(TimeStepCounter - 1)

            'Set Last Cycle Start and End
            If Last_Orbit_Definition.Items.Count > 0 Then CurrentDataSet.LastCycleStart = -1 : CurrentDataSet.LastCycleEnd = -1
            For Counter = 0 To Last_Orbit_Definition.Items.Count - 1
                ' Start is the first index and End the last index that are selected in both lists.
                ' If rows are listed and no step qualifies, both stay -1 as set above.
                If Last_Orbit_Definition.GetSelected(Counter) And Timestep_List.GetSelected(Counter) Then
                    If Not IncludeCycle Then
                        CurrentDataSet.LastCycleStart = Counter
                        IncludeCycle = True
                    End If
                    CurrentDataSet.LastCycleEnd = Counter
                End If
            Next Counter
        End With

        ' The main form's node list is cleared and rebuilt so that it reflects the changes just
        ' saved.
        tarpGlobals.MainForm.Working_Node_List.Items.Clear()
        tarpGlobals.MainForm.PopulateWorkingNodeList(tarpGlobals.MainForm.Get_Nodes, New System.EventArgs())
    End Sub

    ''' <summary>
    ''' One handler for the four Browse buttons, told apart by the sender's Name. A cancelled
    ''' dialog leaves the boxes as they were.
    ''' </summary>
    Private Sub FileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputFileBrowse.Click, OutputFileBrowse.Click, EnvHeatFileBrowse.Click, RadkFileBrowse.Click
        Dim FSO As New Common.FSO2

        With FileOpen
            .Filter = "All Files (*.*)|*.*"
            Select Case sender.Name
                Case "InputFileBrowse"
                    .Filter &= "|TMM Input Files (*.inp;*.s85;*.dat;*.sin;*.esa;*.d;*.tak)|*.inp;*.s85;*.sin;*.dat;*.esa;*.d;*.tak"
                    .Title = "Please select Thermal Model Input File"
                Case "OutputFileBrowse"
                    .Filter &= "|Output Files (*.out,*.sot)|*.out;*.sot"
                    .Title = "Please select Thermal Model Output File"
                Case "EnvHeatFileBrowse"
                    .Filter &= "|Heatrate Output Files (*.h,*.hr,*.hrt,*.hra,*.uv,*.ir,*.flx)|*.h;*.hr;*.hrt;*.hra;*.uv;*.ir;*.flx"
                    .Title = "Please select Env Heat File"
                Case "RadkFileBrowse"
                    .Filter &= "|Radk Files (*.rdk;*.rad;*.radk;*.rks;*.rk;*.k)|*.rdk;*.rad;*.radk;*.rks;*.rk;*.k"
                    .Title = "Please select Radk File"
            End Select
            .FilterIndex = 2
            .FileName = ""
            .ShowDialog()
            If .FileName = "" Or Not FSO.FileExists(.FileName) Then Exit Sub
            Select Case sender.Name
                Case "InputFileBrowse" : InputFile.Text = .FileName
                Case "EnvHeatFileBrowse" : EnvHeatFile.Text = .FileName
                Case "RadkFileBrowse" : RadkFile.Text = .FileName
                Case "OutputFileBrowse"
                    ' Tag holds the full path; the box shows it all only when ShowFullPath is set.
                    OutputFile.Tag = .FileName
                    If tarpSession.tarpPreference.ShowFullPath Then OutputFile.Text = .FileName Else OutputFile.Text = FSO.GetFileName(.FileName)
            End Select
        End With
    End Sub

    ''' <summary>
    ''' The file named by the box beside the button opens in the preferred text editor.
    ''' </summary>
    Private Sub FileView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InputFileView.Click, OutputFileView.Click, EnvHeatFileView.Click, RadkFileView.Click
        Dim FileName As String = ""

        Select Case sender.Name
            Case "InputFileView" : FileName = InputFile.Text
            Case "OutputFileView" : FileName = OutputFile.Tag
            Case "EnvHeatFileView" : FileName = EnvHeatFile.Text
            Case "RadkFileView" : FileName = RadkFile.Text
        End Select
        OpenInProgram(FileName, tarpSession.tarpPreference.TextEditorPath, "")
    End Sub

    ''' <summary>
    ''' Offers only the data the named files can give, as UserDataSet.Calculate reads them:
    ''' temperatures, heat loads, capacitances and GL/GR conductances from the output file, heat
    ''' flows also need the input file's network, ENV the env heat file, GK, HFK and BL the radk
    ''' file, and SINK both. As in the COVeR plot builder, a node has no Min or Max temperature and a
    ''' submodel no backload or sink. Only the I to J data (heat flows and conductances) take a
    ''' Node/Group J.
    ''' </summary>
    Private Sub DataChoice_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
            InputFile.TextChanged, OutputFile.TextChanged, EnvHeatFile.TextChanged, RadkFile.TextChanged,
            Nodal.CheckedChanged, Submodel.CheckedChanged, Group.CheckedChanged,
            Temperature.CheckedChanged, MinTemp.CheckedChanged, MaxTemp.CheckedChanged, Heat.CheckedChanged,
            EnvHeat.CheckedChanged, SinkTemp.CheckedChanged, Backload.CheckedChanged, Capacitance.CheckedChanged,
            TotHeatFlow.CheckedChanged, LinHeatFlow.CheckedChanged, RadHeatFlow.CheckedChanged, RadkHeatFlow.CheckedChanged,
            LinCond.CheckedChanged, RadCond.CheckedChanged, RadkCond.CheckedChanged
        Dim FSO As New Common.FSO2
        Dim HaveOutput, HaveInput, HaveEnv, HaveRadk As Boolean

        ' A full path typed in the box becomes the file, as Browse does.
        If sender Is OutputFile AndAlso FSO.FileExists(OutputFile.Text) Then OutputFile.Tag = OutputFile.Text
        HaveOutput = FSO.FileExists(OutputFile.Tag)
        HaveInput = FSO.FileExists(InputFile.Text)
        HaveEnv = FSO.FileExists(EnvHeatFile.Text)
        HaveRadk = FSO.FileExists(RadkFile.Text)

        Temperature.Enabled = HaveOutput
        MinTemp.Enabled = HaveOutput And Not Nodal.Checked
        MaxTemp.Enabled = HaveOutput And Not Nodal.Checked
        Heat.Enabled = HaveOutput
        Capacitance.Enabled = HaveOutput
        LinCond.Enabled = HaveOutput
        RadCond.Enabled = HaveOutput
        TotHeatFlow.Enabled = HaveOutput And HaveInput
        LinHeatFlow.Enabled = HaveOutput And HaveInput
        RadHeatFlow.Enabled = HaveOutput And HaveInput
        RadkHeatFlow.Enabled = HaveOutput And HaveInput And HaveRadk
        RadkCond.Enabled = HaveOutput And HaveRadk
        EnvHeat.Enabled = HaveEnv
        Backload.Enabled = HaveOutput And HaveRadk And Not Submodel.Checked
        SinkTemp.Enabled = HaveOutput And HaveEnv And HaveRadk And Not Submodel.Checked

        lblNodeGroupJ.Enabled = TotHeatFlow.Checked Or LinHeatFlow.Checked Or RadHeatFlow.Checked Or RadkHeatFlow.Checked Or LinCond.Checked Or RadCond.Checked Or RadkCond.Checked
        NodeGroupJ.Enabled = lblNodeGroupJ.Enabled
        AddNodeGroupJ.Enabled = lblNodeGroupJ.Enabled
    End Sub

    ''' <summary>
    ''' Copies the group or submodel chosen in the tree, or for a node the one chosen in the main
    ''' window's node list, into the I or J box.
    ''' </summary>
    Private Sub AddNodeGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddNodeGroupI.Click, AddNodeGroupJ.Click
        Dim Name As String = ""

        If Nodal.Checked Then
            If Not IsNothing(tarpGlobals.MainForm.Working_Node_List.SelectedItem) Then Name = tarpGlobals.MainForm.Working_Node_List.SelectedItem.ToString
        ElseIf Not IsNothing(GroupTree.SelectedNode) AndAlso Not IsNothing(GroupTree.SelectedNode.Parent) Then
            Name = GroupTree.SelectedNode.Text
        End If
        If Name = "" Then Exit Sub
        If sender.Name = "AddNodeGroupI" Then NodeGroupI.Text = Name Else NodeGroupJ.Text = Name
    End Sub

    ''' <summary>
    ''' Adds one row in the form Calculate reads: level, ":", data code, then the node or group in
    ''' brackets, with "|" before J for the I to J data, e.g. "NOD:HF(A|B)" or "GRP:TEMP(G1)". The
    ''' codes are the text before ":" on the chosen buttons.
    ''' </summary>
    Private Sub AddToList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToList.Click
        Dim Row As String = ""
        Dim Choice As RadioButton

        If NodeGroupI.Text.Trim = "" Or (NodeGroupJ.Enabled And NodeGroupJ.Text.Trim = "") Then Exit Sub
        For Each Choice In GroupBox1.Controls
            If Choice.Checked Then Row = Choice.Text.Substring(0, Choice.Text.IndexOf(":"))
        Next
        For Each Choice In GroupBox2.Controls.OfType(Of RadioButton)()
            If Choice.Checked And Choice.Enabled Then Row = Row & ":" & Choice.Text.Substring(0, Choice.Text.IndexOf(":"))
        Next
        If Row.IndexOf(":") = -1 Then Exit Sub
        Row = Row & "(" & NodeGroupI.Text.Trim
        If NodeGroupJ.Enabled Then Row = Row & "|" & NodeGroupJ.Text.Trim
        DataList.Items.Add(Row & ")")
    End Sub

    Private Sub AddToListUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddToListUser.Click
        If UserInput.Text.Trim <> "" Then DataList.Items.Add(UserInput.Text.Trim)
    End Sub

    ''' <summary>
    ''' Delete removes the chosen rows. The loop walks backwards so RemoveAt does not shift rows
    ''' still to be checked.
    ''' </summary>
    Private Sub DataList_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DataList.KeyUp
        Dim i As Integer
        If e.KeyCode = Keys.Delete Then
            For i = DataList.Items.Count - 1 To 0 Step -1
                If DataList.GetSelected(i) Then DataList.Items.RemoveAt(i)
            Next
        End If
    End Sub

    Private Sub UserFormat_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFormat.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDataSet.SourceFormat = UserFormat.Text
    End Sub

    ''' <summary>
    ''' The name is rejected if it contains ":", "\" or "*", or if it matches, ignoring case, a
    ''' data set, another user data set, a plot, a table or a graphical table. A rejected name is
    ''' replaced with the stored one and keeps the focus.
    ''' </summary>
    Private Sub UserSheetName_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles UserSheetName.Validating
        Dim Count As Integer
        Dim NewSheetName As String = UserSheetName.Text
        Dim InUse As String = ""

        If Initializing Then Exit Sub
        If InStr(1, NewSheetName, ":") Or InStr(1, NewSheetName, "\") Or InStr(1, NewSheetName, "*") Then
            MsgBox("Characters "":"", ""\"" and ""*"" are not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDataSet.SheetName
            eventArgs.Cancel = True
            Exit Sub
        End If
        For Count = 0 To tarpSession.tarpDataSets.Count - 1
            If tarpSession.tarpDataSets.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then InUse = "DataSet"
        Next Count
        For Count = 0 To tarpSession.tarpUserDataSets.Count - 1
            If tarpSession.tarpUserDataSets.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper And tarpSession.tarpUserDataSets.Item(Count) IsNot CurrentDataSet Then InUse = "UserDataSet"
        Next Count
        For Count = 0 To tarpSession.tarpPlots.Count - 1
            If tarpSession.tarpPlots.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then InUse = "Plot"
        Next Count
        For Count = 0 To tarpSession.tarpTables.Count - 1
            If tarpSession.tarpTables.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then InUse = "Table"
        Next Count
        For Count = 0 To tarpSession.tarpGraphicalTables.Count - 1
            If tarpSession.tarpGraphicalTables.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then InUse = "GraphicalTable"
        Next Count
        If InUse <> "" Then
            MsgBox(UserSheetName.Text & " is already in use as a " & InUse)
            UserSheetName.Text = CurrentDataSet.SheetName
            eventArgs.Cancel = True
        Else
            CurrentDataSet.SheetName = UserSheetName.Text
            TARP.DefInstance.UserSheetName.Text = UserSheetName.Text
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds Last_Orbit_Definition on every selection change, so last-cycle rows stay a subset
    ''' of the output rows, and stores the selection as OutputTimeStepsBool with NoTimesteps
    ''' entries.
    ''' </summary>
    Private Sub Timestep_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timestep_List.SelectedIndexChanged
        Dim i As Integer
        Dim Selected() As Boolean

        If Pattern Or Initializing Then Exit Sub
        If CurrentDataSet.NoTimesteps <> Timestep_List.Items.Count Then Exit Sub
        ReDim Selected(CurrentDataSet.NoTimesteps - 1)
        Last_Orbit_Definition.Items.Clear()
        For i = 0 To CurrentDataSet.NoTimesteps - 1
            Selected(i) = Timestep_List.GetSelected(i)
            Last_Orbit_Definition.Items.Add(Timestep_List.Items(i))
            If i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd And Selected(i) Then Last_Orbit_Definition.SetSelected(i, True)
        Next i
        CurrentDataSet.OutputTimeStepsBool = Selected
        Last_Orbit_Definition.TopIndex = Timestep_List.TopIndex
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
    End Sub

    ''' <summary>
    ''' A last-cycle row stays selected only while the same output row is selected.
    ''' </summary>
    Private Sub Last_Orbit_Definition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Last_Orbit_Definition.SelectedIndexChanged
        Dim i As Integer
        For i = 0 To Last_Orbit_Definition.Items.Count - 1
            If Last_Orbit_Definition.GetSelected(i) And Not Timestep_List.GetSelected(i) Then Last_Orbit_Definition.SetSelected(i, False)
        Next i
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
    End Sub

    ''' <summary>
    ''' The first and last selected last-cycle rows become LastCycleStart and LastCycleEnd, as
    ''' Closed reads them.
    ''' </summary>
    Private Sub Last_Orbit_Definition_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Last_Orbit_Definition.Validating
        Dim i As Integer
        Dim First As Integer = -1

        For i = 0 To Last_Orbit_Definition.Items.Count - 1
            If Last_Orbit_Definition.GetSelected(i) And Timestep_List.GetSelected(i) Then
                If First = -1 Then First = i
                CurrentDataSet.LastCycleEnd = i
            End If
        Next i
        If First <> -1 Then CurrentDataSet.LastCycleStart = First
    End Sub

    ''' <summary>
    ''' Selects IncludeCount timesteps, then skips SkipCount, repeating. For example, Include 2 and
    ''' Skip 1 over 7 timesteps select indexes 0, 1, 3, 4 and 6.
    ''' </summary>
    Private Sub IncludeCount_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles IncludeCount.ValueChanged, SkipCount.ValueChanged
        Dim i As Integer
        If Initializing Then Exit Sub

        Pattern = True
        For i = 0 To Timestep_List.Items.Count - 1
            Timestep_List.SetSelected(i, i Mod (IncludeCount.Value + SkipCount.Value) < IncludeCount.Value)
        Next
        Pattern = False
        Timestep_List_SelectedIndexChanged(Timestep_List, New EventArgs)
    End Sub
End Class
End Namespace
