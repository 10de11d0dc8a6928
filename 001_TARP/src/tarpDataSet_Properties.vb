' Edits one dataset's properties: source file, format and parameter, sheet name, unit conversions,
' timestep selection and the last-cycle range. The constructor binds the shared CurrentDataSet to
' the caller's dataset and keeps a Clone in OriginalDataSet. Load fills the controls from
' CurrentDataSet, the change handlers write into it as the user edits, and Closed copies the final
' control state back and rebuilds the main form's working node list. The Initializing flag is
' raised during construction and Load, so handlers fired by filling controls skip their dataset
' updates. Picking a new file re-reads its header to guess the format and reloads timesteps
' through GetCSVData. Timestep_List, Last_Orbit_Definition and the count labels are kept in step
' row by row.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace TARP
Partial Friend Class tarpDataSet_Properties
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Shared, so every instance of this form edits the same dataset, and constructing a second
    ''' instance rebinds it for the first as well.
    ''' </summary>
    Friend Shared CurrentDataSet As tarpSession.tarpDataSetCollection.tarpDataSet
    ''' <summary>
    ''' Set to the Clone taken at construction, before any edit is made through this form.
    ''' </summary>
    Friend Shared OriginalDataSet As tarpSession.tarpDataSetCollection.tarpDataSet
    Friend Shared CurrentPreferences As tarpSession.tarpPreference
    ''' <summary>
    ''' The sheet name as it was when the form opened. UserSheetName_Validating uses it so that the
    ''' dataset's own name is not reported as a duplicate of itself.
    ''' </summary>
    Public CurrentSheetName As String
    ''' <summary>
    ''' True while the constructor and Load fill controls. Handlers test it so that programmatic
    ''' changes do not overwrite dataset fields or reset conversion defaults.
    ''' </summary>
    Public Initializing As Boolean
    ''' <summary>
    ''' Raised by IncludeCount_ValueChanged while it toggles many rows.
    ''' TimeStep_List_SelectedIndexChanged then returns at once instead of rebuilding the last-cycle
    ''' list after every row.
    ''' </summary>
    Public Pattern As Boolean = False

    ''' <summary>
    ''' Both arguments are kept by reference for the life of the form. Preferences are also stored
    ''' in the shared CurrentPreferences, which UserFileBrowse_Click saves.
    ''' </summary>
    Sub New(ByRef Dataset As tarpSession.tarpDataSetCollection.tarpDataSet, ByRef Preferences As tarpSession.tarpPreference)
        MyBase.New()
        Initializing = True
        ' Registers the default instance. When the DefInstance getter is doing the constructing,
        ' this new form becomes the default; otherwise it becomes the default only if it is the
        ' entry point's type. Any reflection failure is swallowed.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Must follow InitializeComponent, because the controls filled below exist only after it
        ' runs.
        CurrentDataSet = Dataset
        OriginalDataSet = Dataset.Clone
        CurrentPreferences = Preferences
        With CurrentDataSet
            UserFilename.Text = .SourceFile
            ' The combo text has the form Format-Parameter. UserFormat_SelectedIndexChanged splits
            ' it again at the first hyphen, so CSV_TR and Q give "CSV_TR-Q".
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserSheetName.Text = .SheetName
            CurrentSheetName = .SheetName
        End With
        Me.Text = "DataSet Properties for " & CurrentDataSet.SheetName
        ' Cleared here, but Load raises it again while it fills the rest of the controls.
        Initializing = False
    End Sub

#Region "Upgrade Support "
    Private Shared m_vb6FormDefInstance As tarpDataSet_Properties
    Private Shared m_InitializingDefInstance As Boolean
    ''' <summary>
    ''' Creates the default form on demand when none exists or the previous one was disposed. The
    ''' new form is bound to a fresh empty dataset and the session preferences.
    ''' </summary>
    Public Shared Property DefInstance() As tarpDataSet_Properties
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' Tells the constructor to store itself as the default instance, even when this
                ' form is not the start-up type.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New tarpDataSet_Properties(New tarpSession.tarpDataSetCollection.tarpDataSet, tarpSession.tarpPreferences)
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As tarpDataSet_Properties)
            m_vb6FormDefInstance = Value
        End Set
    End Property
#End Region

    'UPGRADE_NOTE: Event argument e was added to myBase.Load. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A318D323-D0CD-4CC9-8145-FF64A7A5DD29"'
    Private Sub tarpDataSet_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Sizes the window to its controls, fills the unit and format lists, copies the dataset's
        ' flags into the controls and loads timesteps from the source file when none are held yet.
        ' It finishes with the three count labels. Initializing stays true until the end.
        Dim i As Integer
        Dim FSO2 As New FSO2
        Initializing = True
        ' In either heat-map mode the sheet name cannot be edited here.
        If tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap Then UserSheetName.Enabled = False
        'now resize the Window to accomodate all visible controls
        Dim max_height As Long = 0
        Dim max_width As Long = 0
        Dim HasProgressBar As Boolean = False
        Dim progress_bar As ProgressBar = Nothing
        Dim HasStatusBar As Boolean = False
        Dim status_bar As StatusBar = Nothing
        Dim HasTopToolBar As Boolean = False
        Dim Top_ToolBar As ToolBar = Nothing
        Dim HasMenu As Boolean = False
        Dim Main_Menu As MainMenu = Nothing

        max_height = 0
        max_width = 0
        ' Finds the extents of the laid-out controls. Bar-type controls are recorded but excluded,
        ' and so is the control named Menu_line. For example, a control at Top 200 with Height 30
        ' raises max_height to 230 unless a lower edge is already further down.
        For i = 0 To Me.Controls.Count - 1
            ' Matches by exact type name, so a subclass with a different name is measured like an
            ' ordinary control.
            If Me.Controls.Item(i).GetType.Name = "ProgressBar" Or Me.Controls.Item(i).GetType.Name = "ToolBar" Or Me.Controls.Item(i).GetType.Name = "StatusBar" Or Me.Controls.Item(i).GetType.Name = "MainMenu" Then
                If Me.Controls.Item(i).GetType.Name = "ProgressBar" Then
                    progress_bar = Me.Controls.Item(i)
                    HasProgressBar = True
                End If
                If Me.Controls.Item(i).GetType.Name = "StatusBar" Then
                    status_bar = Me.Controls.Item(i)
                    HasStatusBar = True
                End If
                ' Only a toolbar named Main_ToolBar counts as the top toolbar.
                If Me.Controls.Item(i).GetType.Name = "ToolBar" And (Me.Controls.Item(i).Name) = "Main_ToolBar" Then
                    Top_ToolBar = Me.Controls.Item(i)
                    HasTopToolBar = True
                End If
                ' HasMenu can be set only inside this branch, so a form menu adds height only when
                ' at least one bar-type control is present.
                If Not IsNothing(Me.Menu) Then
                    HasMenu = True
                End If
            ElseIf Not Me.Controls.Item(i).Name = "Menu_line" Then
                If max_height < Me.Controls.Item(i).Top + Me.Controls.Item(i).Height Then
                    max_height = Me.Controls.Item(i).Top + Me.Controls.Item(i).Height
                End If
                If max_width < Me.Controls.Item(i).Left + Me.Controls.Item(i).Width Then
                    max_width = Me.Controls.Item(i).Left + Me.Controls.Item(i).Width
                End If
            End If
        Next i

        ' Adds fixed allowances to the content extent: a lowest edge at 230 gives a height of 285,
        ' then 12 more with a menu and the status bar's height if there is one.
        Me.Height = max_height + 45 + 10
        If HasMenu Then
            Me.Height = Me.Height + 12
        End If
        If Not IsNothing(status_bar) Then
            Me.Height = Me.Height + status_bar.Height
        End If

        'must add the extra height of toolbar or title bar, additional borders, menu, etc

        Me.Width = max_width + 20 + 10
        ' Width is the extent plus 30, less 10 for a fixed single border, so an extent of 400
        ' gives 430 for a sizeable form or 420 for a fixed one.
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then
            'Width includes the borders for non-resizable forms
            'but not for sizeable border...
            'must add the extra width of borders, additional border widths, scrollbars, etc
            Me.Width = Me.Width - 10
        End If

        Time_Label.Text = "Time"
        Time_From.Items.Clear()
        Time_To.Items.Clear()
        Time_From.Tag = ""
        ' Row 0 of ConversionUnits holds the time unit names. Blank entries are skipped, and
        ' SelectedIndex is then set straight from ConvertTimeFrom and ConvertTimeTo. Combo
        ' position and array column match only while no blank comes before a used name.
        For i = 0 To UBound(CurrentDataSet.ConversionUnits, 2)
            If CurrentDataSet.ConversionUnits(0, i) <> "" Then 'Removed blank values From conversion list
                Time_From.Items.Add(CurrentDataSet.ConversionUnits(0, i))
                Time_To.Items.Add(CurrentDataSet.ConversionUnits(0, i))
            End If
        Next i
        Time_From.SelectedIndex = CurrentDataSet.ConvertTimeFrom
        Time_To.SelectedIndex = CurrentDataSet.ConvertTimeTo
        ' If the current format's family is hidden by the preferences, it is switched on with a
        ' message so that the UserFormat list built below contains the current entry. Any family
        ' without its own case, such as CSV, falls to the miscellaneous flag.
        Select Case CurrentDataSet.SourceFormat
            Case "C&R_OUT"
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
            Case "RadCad", "DESKTOP"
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
        ' Runs whether or not a flag was changed above.
        tarpSession.tarpPreferences.SavePreferences() 'save if changed

        ' Each Include preference is tested as a Boolean, so any nonzero value adds that family's
        ' entries. Every entry is family, hyphen, parameter.
        If tarpSession.tarpPreference.IncludeSINDA85 Then
            UserFormat.Items.Add("C&R_OUT-T")
            UserFormat.Items.Add("C&R_OUT-Q")
            UserFormat.Items.Add("C&R_OUT-G")
            UserFormat.Items.Add("C&R_OUT-C")

            UserFormat.Items.Add("C&R_SAV-T")
            UserFormat.Items.Add("C&R_SAV-Q")
            UserFormat.Items.Add("C&R_SAV-G")
            UserFormat.Items.Add("C&R_SAV-C")

            UserFormat.Items.Add("C&R_CSR-T")
            UserFormat.Items.Add("C&R_CSR-Q")
            UserFormat.Items.Add("C&R_CSR-G")
            UserFormat.Items.Add("C&R_CSR-C")
        End If

        If tarpSession.tarpPreference.IncludeFluint Then
            UserFormat.Items.Add("FLUINT-TL")
            UserFormat.Items.Add("FLUINT-PL")
            UserFormat.Items.Add("FLUINT-XL")
            UserFormat.Items.Add("FLUINT-VL")
            UserFormat.Items.Add("FLUINT-DL")
            UserFormat.Items.Add("FLUINT-HL")
            UserFormat.Items.Add("FLUINT-QL")
            UserFormat.Items.Add("FLUINT-ML")
            UserFormat.Items.Add("FLUINT-FR")
            UserFormat.Items.Add("FLUINT-REY")
            UserFormat.Items.Add("FLUINT-FRC")
            UserFormat.Items.Add("FLUINT-DP")
        End If

        If tarpSession.tarpPreference.IncludeSindaG Then
            UserFormat.Items.Add("SINDA/G-T")
            UserFormat.Items.Add("SINDA/G-Q")
            UserFormat.Items.Add("SINDA/G-G")
            UserFormat.Items.Add("SINDA/G-C")
            UserFormat.Items.Add("SINDA/G-F")
        End If

        If tarpSession.tarpPreference.IncludeCOVeR Then
            UserFormat.Items.Add("COVeR-T")
            UserFormat.Items.Add("COVeR-Q")
            UserFormat.Items.Add("COVeR-G")
            UserFormat.Items.Add("COVeR-C")
        End If

        If tarpSession.tarpPreference.IncludeTAK Then
            UserFormat.Items.Add("TAK-T")
            UserFormat.Items.Add("TAK-Q")
            UserFormat.Items.Add("TAK-G")
            UserFormat.Items.Add("TAK-C")
        End If

        If tarpSession.tarpPreference.IncludeESABLK Then
            UserFormat.Items.Add("ESABLK-T")
            UserFormat.Items.Add("ESABLK-QS")
            UserFormat.Items.Add("ESABLK-QA")
            UserFormat.Items.Add("ESABLK-QE")
            UserFormat.Items.Add("ESABLK-QI")
            UserFormat.Items.Add("ESABLK-QR")
            UserFormat.Items.Add("ESABLK-Q")
            UserFormat.Items.Add("ESABLK-GL")
            UserFormat.Items.Add("ESABLK-GR")
            UserFormat.Items.Add("ESABLK-G")
            UserFormat.Items.Add("ESABLK-C")
        End If

        If tarpSession.tarpPreference.IncludeESATBL Then
            UserFormat.Items.Add("ESATBL-T")
            UserFormat.Items.Add("ESATBL-QS")
            UserFormat.Items.Add("ESATBL-QA")
            UserFormat.Items.Add("ESATBL-QE")
            UserFormat.Items.Add("ESATBL-QI")
            UserFormat.Items.Add("ESATBL-QR")
            UserFormat.Items.Add("ESATBL-Q")
            UserFormat.Items.Add("ESATBL-C")
        End If

        If tarpSession.tarpPreference.IncludeTMG Then
            UserFormat.Items.Add("TMG-T")
            UserFormat.Items.Add("TMG-Q")
        End If

        If tarpSession.tarpPreference.IncludeTSS Then
            UserFormat.Items.Add("TSS-Q")
            ' The doubled quote is VB's escape for one quote character, so this entry's parameter
            ' is Q followed by a quote, which the handlers below treat apart from plain Q.
            UserFormat.Items.Add("TSS-Q""")
        End If

        If tarpSession.tarpPreference.IncludeDesktop Then
            UserFormat.Items.Add("DESKTOP-Q")
            UserFormat.Items.Add("DESKTOP-Q""")
            UserFormat.Items.Add("DESKTOP-QS")
            UserFormat.Items.Add("DESKTOP-QS""")
            UserFormat.Items.Add("DESKTOP-QA")
            UserFormat.Items.Add("DESKTOP-QA""")
            UserFormat.Items.Add("DESKTOP-QE")
            UserFormat.Items.Add("DESKTOP-QE""")
        End If

        If tarpSession.tarpPreference.IncludeMisc Then
            UserFormat.Items.Add("CSV-T")
            UserFormat.Items.Add("CSV-Q")
            UserFormat.Items.Add("CSV-G")
            UserFormat.Items.Add("CSV-C")
            UserFormat.Items.Add("SPACE-T")
            UserFormat.Items.Add("SPACE-Q")
            UserFormat.Items.Add("SPACE-G")
            UserFormat.Items.Add("SPACE-C")
            UserFormat.Items.Add("TAB-T")
            UserFormat.Items.Add("TAB-Q")
            UserFormat.Items.Add("TAB-G")
            UserFormat.Items.Add("TAB-C")
            UserFormat.Items.Add("CSV_TR-T")
            UserFormat.Items.Add("CSV_TR-Q")
            UserFormat.Items.Add("CSV_TR-G")
            UserFormat.Items.Add("CSV_TR-C")
            UserFormat.Items.Add("SPACE_TR-T")
            UserFormat.Items.Add("SPACE_TR-Q")
            UserFormat.Items.Add("SPACE_TR-G")
            UserFormat.Items.Add("SPACE_TR-C")
            UserFormat.Items.Add("TAB_TR-T")
            UserFormat.Items.Add("TAB_TR-Q")
            UserFormat.Items.Add("TAB_TR-G")
            UserFormat.Items.Add("TAB_TR-C")
        End If

        ' Rows 0 to 5 of Additional_Parameters stand for Min, Avg, Max, TimeMin, TimeMax and
        ' Delta. Closed reads the same row numbers back, so the list order must not change.
        With CurrentDataSet
            Additional_Parameters.SetSelected(0, .IncludeMin)
            Additional_Parameters.SetSelected(1, .IncludeAvg)
            Additional_Parameters.SetSelected(2, .IncludeMax)
            Additional_Parameters.SetSelected(3, .IncludeTimeMin)
            Additional_Parameters.SetSelected(4, .IncludeTimeMax)
            Additional_Parameters.SetSelected(5, .IncludeDelta)
            If .ReferencedNodesOnly Then
                Referenced_Nodes_Only.CheckState = CheckState.Checked
            Else
                Referenced_Nodes_Only.CheckState = CheckState.Unchecked
            End If
            If .FilterOutput Then
                Filter_Output.CheckState = CheckState.Checked
            Else
                Filter_Output.CheckState = CheckState.Unchecked
            End If
            If .DoNotOutputNodalData Then
                DoNotOutputNodeData.CheckState = CheckState.Checked
            Else
                DoNotOutputNodeData.CheckState = CheckState.Unchecked
            End If
            Filter_Criteria.Text = .FilterCriteria
            ' Tag always keeps the full path for UserFileView_Click, while Text may show only the
            ' file name.
            If tarpSession.tarpPreference.ShowFullPath Then
                UserFilename.Text = .SourceFile
                UserFilename.Tag = .SourceFile
            Else
                UserFilename.Text = FSO2.GetFileName(.SourceFile)
                UserFilename.Tag = .SourceFile
            End If
            ' When this text matches a list entry, the combo selects it and
            ' UserFormat_SelectedIndexChanged fills the Param combos. Because Initializing is
            ' true, the handler keeps the stored conversion indices instead of resetting them to
            ' the preference defaults.
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter

            UserFormat.Refresh()
            ' A stored index of -1 means no conversion for that parameter, so both combos are
            ' disabled. The second parameter is looked at only when its list was filled for this
            ' format.
            If .ConvertParam1From = -1 Then
                Param1_From.Enabled = False
                Param1_To.Enabled = False
            ElseIf Param1_From.Items.Count > 0 Then
                Param1_From.SelectedIndex = .ConvertParam1From
                Param1_To.SelectedIndex = .ConvertParam1To
            End If
            If Param2_From.Items.Count > 0 Then
                If .ConvertParam2From = -1 Then
                    Param2_From.Enabled = False
                    Param2_To.Enabled = False
                Else
                    Param2_From.SelectedIndex = .ConvertParam2From
                    Param2_To.SelectedIndex = .ConvertParam2To
                End If
            End If
            UserSheetName.Text = .SheetName
        End With

        'If we don't have any timesteps
        If CurrentDataSet.TimeSteps.GetUpperBound(0) = 0 And Trim(CurrentDataSet.SourceFile) <> "" And Dir(CurrentDataSet.SourceFile, FileAttribute.Normal) <> "" Then
            ' Only slot 0 exists, so no timesteps have been read yet. If the source file exists
            ' (Dir returns an empty string when it does not), only node and timestep names are
            ' loaded. IsRunning is set around the call.
            IsRunning = True
            CurrentDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing)
            IsRunning = False
        End If

        ' An upper bound above 0 means timesteps are loaded. Otherwise only the single entry in
        ' slot 0, if any, is shown.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) <> 0 Then
            Timestep_List.Items.Clear()
            Last_Orbit_Definition.Items.Clear()
            For i = 0 To CurrentDataSet.NoTimesteps - 1

                With CurrentDataSet
                    ' Numeric timesteps are shown converted: value times ConversionArray(0, from,
                    ' to, 0). With a factor of 0.5, "120" is listed as "60". Non-numeric labels
                    ' such as SS, and any case where from equals to, are shown as stored.
                    If Not IsNumericPlus(.TimeSteps(i)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(i))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                End With
                ' On the final row the selection array may end before this index, in which case
                ' the row is left as it is.
                If i = (CurrentDataSet.NoTimesteps - 1) Then
                    If i > CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) Then 'happens when a minimum log output was written instead of the full file
                    ElseIf Not CurrentDataSet.OutputTimeStepsBool(i) Then
                        Timestep_List.SetSelected(i, 0)
                    End If
                End If
                ' Rows inside the stored selection array take its value, and rows past its end
                ' stay unselected. Items are added before they are selected, so until the final
                ' row the Timestep_List handler sees fewer rows than NoTimesteps and returns.
                If i <= CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) Then Timestep_List.SetSelected(i, CurrentDataSet.OutputTimeStepsBool(i))
                ' A last-cycle row is selected only when it lies between LastCycleStart and
                ' LastCycleEnd and is also selected for output. With Start 2 and End 4, a selected
                ' row 3 is marked but an unselected row 4 is not.
                If (i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(i)) Then Last_Orbit_Definition.SetSelected(i, True)
            Next i
        Else
            ' When TimeSteps is Nothing, both lists are left as they are.
            If IsNothing(CurrentDataSet.TimeSteps) Then

            ElseIf Not IsNothing(CurrentDataSet.TimeSteps(0)) Then
                Timestep_List.Items.Clear()
                Last_Orbit_Definition.Items.Clear()
                Timestep_List.Items.Add(CurrentDataSet.TimeSteps(0))
                Last_Orbit_Definition.Items.Add(CurrentDataSet.TimeSteps(0))
                ' Assumes OutputTimeStepsBool has slot 0.
                Timestep_List.SetSelected(0, CurrentDataSet.OutputTimeStepsBool(0))
                If (0 >= CurrentDataSet.LastCycleStart And 0 <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(0)) Then Last_Orbit_Definition.SetSelected(0, True)

            End If
        End If

        ' In heat-map modes the per-node output filtering options are locked.
        If tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap Then
            Output_Only_Label.Enabled = False
            Referenced_Nodes_Only.Enabled = False
            Filter_Output.Enabled = False
            Filter_Criteria.Enabled = False
            Transpose_Output.Enabled = False
            DoNotOutputNodeData.Enabled = False
        End If
        ' The same three labels are refreshed by the selection handlers, so the counts follow
        ' every change.
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
        Initializing = False
    End Sub

    ''' <summary>
    ''' Copies the final control state into CurrentDataSet when the form closes. It then rebuilds
    ''' the output timestep arrays and last-cycle range, and refreshes the main form's node list.
    ''' </summary>
    Private Sub tarpDataSet_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Dim i, m As Integer
        Dim selecting As Boolean
        selecting = False

        With CurrentDataSet
            .SheetName = UserSheetName.Text
            .ConvertTimeFrom = Time_From.SelectedIndex
            .ConvertTimeTo = Time_To.SelectedIndex
            ' A blank first-parameter combo is saved as index 0. The second parameter is saved as
            ' it stands, so -1 there still means no conversion.
            If Param1_From.SelectedIndex = -1 Then
                .ConvertParam1From = 0
            Else
                .ConvertParam1From = Param1_From.SelectedIndex
            End If
            If Param1_To.SelectedIndex = -1 Then
                .ConvertParam1To = 0
            Else
                .ConvertParam1To = Param1_To.SelectedIndex
            End If
            .ConvertParam2From = Param2_From.SelectedIndex
            .ConvertParam2To = Param2_To.SelectedIndex
            ' Only Unchecked maps to False, so an Indeterminate box counts as checked.
            .FilterOutput = IIf(Filter_Output.CheckState = CheckState.Unchecked, False, True)
            .FilterCriteria = Filter_Criteria.Text
            .ReferencedNodesOnly = IIf(Referenced_Nodes_Only.CheckState = CheckState.Unchecked, False, True)
            .DoNotOutputNodalData = IIf(DoNotOutputNodeData.CheckState = CheckState.Unchecked, False, True)
            .IncludeMin = Additional_Parameters.GetSelected(0)
            .IncludeAvg = Additional_Parameters.GetSelected(1)
            .IncludeMax = Additional_Parameters.GetSelected(2)
            .IncludeTimeMin = Additional_Parameters.GetSelected(3)
            .IncludeTimeMax = Additional_Parameters.GetSelected(4)
            .IncludeDelta = Additional_Parameters.GetSelected(5)

            ' OutputTimeSteps is filled from index 1, with slot 0 left unused. With rows "0", "10"
            ' and "SS" and rows 0 and 2 selected, it ends as (1)="0" and (2)="SS", with
            ' NoOutputTimeSteps 2 and SSIndex 2.
            .NoOutputTimeSteps = 0

            .SSIndex = -1
            m = 1
            ReDim .OutputTimeSteps(Timestep_List.Items.Count)
            ' A selection array shorter than the list is grown to hold an entry for every row.
            ReDim Preserve .OutputTimeStepsBool(Math.Max(.OutputTimeStepsBool.GetUpperBound(0), Timestep_List.Items.Count - 1))
            For i = 0 To Timestep_List.Items.Count - 1
                .OutputTimeStepsBool(i) = Timestep_List.GetSelected(i)
                If .OutputTimeStepsBool(i) = True Then
                    ' Stores the list text, so a timestep shown in converted units is saved in
                    ' those units.
                    .OutputTimeSteps(m) = Timestep_List.Items.Item(i).ToString
                    m = m + 1
                End If
                ' Case-insensitive. If several selected rows read SS, the last one wins, and -1
                ' remains when none is selected.
                If (.OutputTimeStepsBool(i) = True And Timestep_List.Items.Item(i).ToString.ToUpper = "SS") Then .SSIndex = i
                If Timestep_List.GetSelected(i) Then .NoOutputTimeSteps = .NoOutputTimeSteps + 1
            Next i
            ReDim Preserve .OutputTimeSteps(m - 1)

            ' LastCycleStart and LastCycleEnd become the first and last index selected in both
            ' lists. Any unselected rows between them still fall inside the range. If rows are
            ' listed and none is selected, both become -1; with no rows the previous values stay.
            If Last_Orbit_Definition.Items.Count > 0 Then .LastCycleStart = -1 : .LastCycleEnd = -1
            For i = 0 To Last_Orbit_Definition.Items.Count - 1
                ' For example, rows 3, 4 and 5 selected in Last_Orbit_Definition with row 5 not
                ' selected for output give LastCycleStart 3 and LastCycleEnd 4.
                If (Last_Orbit_Definition.GetSelected(i) = True And Timestep_List.GetSelected(i) = True) Then
                    If selecting = False Then
                        .LastCycleStart = i
                        selecting = True
                    End If
                    .LastCycleEnd = i
                End If
            Next i

            ' The main form's working node list is cleared and rebuilt from the edited dataset,
            ' with MainForm.Get_Nodes passed as the sender.
            MainForm.Working_Node_List.Items.Clear()
            MainForm.PopulateWorkingNodeList(MainForm.Get_Nodes, New EventArgs)
        End With
    End Sub

    '	'UPGRADE_WARNING: Event parameter eventSender can not be defined. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="81899EE2-BC00-4848-8779-4DB24CBAE956"'
    Private Sub UserFileBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFileBrowse.Click
        ' Shows the open dialog with a filter chosen from the current format. In demo mode it
        ' keeps asking until a sample file is picked. It stores the chosen path, resets the
        ' timestep selection arrays and remembers the folder in the preferences.
        Dim FSO2 As New FSO2
        On Error GoTo ErrHandler
        With FileOpen
            .FileName = ""
            .Title = "Select Thermal Model Output File"
            ' Filter pairs are description|pattern. FilterIndex counts from 1: all files, output
            ' files, the three model output groups, heatrate files, then radk files (7).
            .Filter = "All Files (*.*)|" & _
                "*.*" & _
                "|Output Files (*.out,*.sot)|" & _
                "*.out;*.sot" & _
                "|TMG Output Files (TEMPF,*.tempf)|" & _
                "TEMPF;*.tempf" & _
                "|TMG Output Files (QNODEF,*.qnodef,REPF,*.repf)|" & _
                "QNODEF;*.qnodef;REPF;*.repf" & _
                "|TMG Output Files (REPF,*.repf)|" & _
                "REPF;*.repf" & _
                "|Heatrate Output Files (*.h,*.hr,*.hrt,*.hra,*.uv,*.ir,*.flx)|" & _
                "*.h;*.hr;*.hrt;*.hra;*.uv;*.ir;*.flx" & _
                "|Radk Output Files (*.k,*.rk,*.rad,*.rdk,*.rks)|" & _
                "*.k;*.rk;*.rad;*.rdk;*.rks"
            ' Families with parameter-specific entries pick an index per parameter. A parameter
            ' with no case here leaves FilterIndex unchanged, and unlisted formats use the
            ' all-files filter.
            Select Case CurrentDataSet.SourceFormat
                Case "C&R_OUT", "SINDA/G", "ESABLK", "ESATBL"
                    .FilterIndex = 2
                Case "TMG"
                    Select Case CurrentDataSet.SourceParameter
                        Case "T"
                            .FilterIndex = 3
                        Case "Q"
                            .FilterIndex = 4
                        Case "G"
                            .FilterIndex = 5
                    End Select
                Case "TSS", "DESKTOP"
                    Select Case CurrentDataSet.SourceParameter
                        Case "Q"
                            .FilterIndex = 6
                        Case "Q"""
                            .FilterIndex = 6
                        Case "G"
                            .FilterIndex = 7
                    End Select
                Case Else
                    .FilterIndex = 1
            End Select
            ' Opens in the saved output folder when it is set and still exists, and in c:\
            ' otherwise.
            If tarpSession.tarpPreference.StartupFolderOut = "" Then
                .InitialDirectory = "c:\"
            Else
                If FSO2.FolderExists(tarpSession.tarpPreference.StartupFolderOut) Then
                    .InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
                Else
                    .InitialDirectory = "c:\"
                End If
            End If
            .ShowDialog()
            ' FileName was cleared before ShowDialog, so after Cancel it stays empty, FileExists
            ' fails and the routine returns with nothing changed.
            If IsNothing(.FileName) Then Exit Sub
            If FSO2.FileExists(.FileName) = False Then Exit Sub

            ' Without a valid license, only the listed sample files with exactly the listed byte
            ' sizes are accepted. Names are compared case-insensitively. Any other choice brings
            ' the dialog back in the Samples folder, and an empty name ends the routine.
            If Not ValidLicense Then 'checks for Valid License key
                Dim valid_sdf As Boolean = False
                Do While Not valid_sdf
                    Select Case UCase(.FileName)
                        Case ""
                            Exit Sub
                        Case UCase(AppPath & "\Samples\sample_heatmap.out")
                            If FSO2.FileExists(AppPath & "\Samples\sample_heatmap.out") Then
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.out").Size = 4419676 Then valid_sdf = True
                            End If
                        Case UCase(AppPath & "\Samples\sample_heatmap.out")
                            If FSO2.FileExists(AppPath & "\Samples\sample_heatmap.out") Then
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.out").Size = 5073349 Then valid_sdf = True
                            End If
                        Case UCase(AppPath & "\Samples\sample_heatmap.inp")
                            If FSO2.FileExists(AppPath & "\Samples\sample_heatmap.inp") Then
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.inp").Size = 55771 Then valid_sdf = True
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.inp").Size = 55789 Then valid_sdf = True
                            End If
                        Case Else
                    End Select
                    If valid_sdf Then
                        Exit Do
                    Else
                        MsgBox("Only sample files may be opened in Demo Mode..Please select a TARP sample file")
                        .FileName = ""
                        .RestoreDirectory = False
                        .InitialDirectory = AppPath & "\Samples"
                        .ShowDialog()
                    End If
                Loop
            End If

            ' The selection arrays shrink to one slot, which the file-reading code treats as
            ' select all. SourceFile is set before UserFilename.Text because changing the text
            ' fires UserFilename_TextChanged, which reads that file.
            If Not .FileName = "" Then
                CurrentDataSet.SourceFile = .FileName
                CurrentDataSet.OutputTimeStepsBool = New Boolean(0) {}
                CurrentDataSet.OutputTimeSteps = New String(0) {}
                If tarpSession.tarpPreference.ShowFullPath Then
                    UserFilename.Text = .FileName
                    UserFilename.Tag = .FileName
                Else
                    UserFilename.Text = FSO2.GetFileName(.FileName)
                    UserFilename.Tag = .FileName
                End If
                ' The parent folder becomes the next starting folder and is saved right away.
                tarpSession.tarpPreference.StartupFolderOut = FSO2.GetParentFolderName(.FileName) 'use FSO
                CurrentPreferences.SavePreferences()
            End If
        End With
        Exit Sub
' Error 32755 and error 0 close silently; any other error is shown with its description.
ErrHandler:
        If Not (Err.Number = 32755) And Not (Err.Number = 0) Then
            MsgBox("Error in DataSetProperties.UserFileBrowse.Click" & vbCrLf & Err.Description & vbCrLf & "Please contact Northwind Analytics at support@northwind.example")
        End If

    End Sub

    '	'UPGRADE_WARNING: Event parameter eventSender can not be defined. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="81899EE2-BC00-4848-8779-4DB24CBAE956"'
    Private Sub UserFilename_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFilename.TextChanged
        ' Reacts to a new file name. It checks the demo restriction, scans up to 100 header lines
        ' to guess the format, reloads node and timestep names through GetCSVData and rebuilds
        ' both timestep lists.
        Dim temp As String
        Dim TimeStep As Integer
        Dim Result As Boolean
        Dim FSO2 As New FSO2

        On Error GoTo ErrHandler

        ' Ignores the text changes made by the constructor and Load.
        If Initializing = True Then Exit Sub

        If UserFilename.Text = "" Then Exit Sub

        ' The demo check runs on the dialog's last chosen file, not on the text in the box.
        If Not ValidLicense Then 'checks for Valid License key
            With FileOpen
                Dim valid_sdf As Boolean = False
                Do While Not valid_sdf
                    Select Case UCase(.FileName)
                        Case ""
                            Exit Sub
                        Case UCase(AppPath & "\Samples\sample_heatmap.out")
                            If FSO2.FileExists(AppPath & "\Samples\sample_heatmap.out") Then
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.out").Size = 4419676 Then valid_sdf = True
                            End If
                            If FSO2.FileExists(AppPath & "\Samples\sample_heatmap.out") Then
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.out").Size = 5073349 Then valid_sdf = True
                            End If
                        Case UCase(AppPath & "\Samples\sample_heatmap.inp")
                            If FSO2.FileExists(AppPath & "\Samples\sample_heatmap.inp") Then
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.inp").Size = 55771 Then valid_sdf = True
                                If FSO2.GetFile(AppPath & "\Samples\sample_heatmap.inp").Size = 55789 Then valid_sdf = True
                            End If
                        Case Else
                    End Select
                    If valid_sdf Then
                        Exit Do
                    Else
                        MsgBox("Only sample files may be opened in Demo Mode..Please select a TARP sample file")
                        .FileName = ""
                        .RestoreDirectory = False
                        .InitialDirectory = AppPath & "\Samples"
                        .ShowDialog()
                    End If
                Loop
            End With

        End If
        Result = True

        If Not FSO2.FileExists(FileOpen.FileName) Then
            MsgBox("File " & FileOpen.FileName & " not found.  Please select files using FileOpen button.")
            Exit Sub
        End If

        If CurrentDataSet.SourceFile = "" Then Exit Sub
        '       *  Open file, determine source format, and compare to UserFormat str
        Result = True
        ' The first header marker found in the first 100 lines sets SourceFormat and
        ' SourceParameter. A marker is passed over when the format already belongs to the family
        ' it implies: with SourceFormat ESATBL, the ESA marker leaves it unchanged and the scan
        ' goes on.
        Dim file_stream As StreamReaderPlus = OpenStreamReader(CurrentDataSet.SourceFile, True, True, True)
        For TimeStep = 1 To 100
            temp = file_stream.ReadLine
            If (temp Like "*EUROPEAN  SPACE  AGENCY*") And Not CurrentDataSet.SourceFormat Like "ESA*" Then
                CurrentDataSet.SourceFormat = "ESABLK"
                CurrentDataSet.SourceParameter = "T"
                Exit For
            ElseIf (Trim(temp) Like "*'85 (SINDA '85)*") And Not (CurrentDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDataSet.SourceFormat Like "FLUINT*") Then
                CurrentDataSet.SourceFormat = "C&R_OUT"
                CurrentDataSet.SourceParameter = "T"
                Exit For
            ElseIf (Trim(temp) Like "*Cullimore and Ring Technologies, Inc.*") And Not (CurrentDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDataSet.SourceFormat Like "FLUINT*") Then
                CurrentDataSet.SourceFormat = "C&R_OUT"
                CurrentDataSet.SourceParameter = "T"
                Exit For
            ElseIf (temp Like "*J.D.GASKI SINDA/G*") And Not CurrentDataSet.SourceFormat Like "SINDA/G*" Then
                CurrentDataSet.SourceFormat = "SINDA/G"
                CurrentDataSet.SourceParameter = "T"
                Exit For
            ElseIf (Trim(temp) Like "-99999*") And Not CurrentDataSet.SourceFormat Like "TMG*" Then
                CurrentDataSet.SourceFormat = "TMG"
                CurrentDataSet.SourceParameter = "T"
                Exit For
            ElseIf (Trim(temp) Like "Options for run:*") And Not (CurrentDataSet.SourceFormat Like "TMG-G*" Or CurrentDataSet.SourceFormat Like "TMG-Q REPF*") Then
                CurrentDataSet.SourceFormat = "TMG"
                CurrentDataSet.SourceParameter = "G"
                Exit For
            ElseIf (Trim(temp) Like "TAK*") And Not CurrentDataSet.SourceFormat Like "TAK-*" Then
                CurrentDataSet.SourceFormat = "TAK"
                CurrentDataSet.SourceParameter = "T"
                Exit For
            ElseIf (Trim(temp) = "C ***************** HEATRATE ARRAY DATA *****************") And Not CurrentDataSet.SourceFormat Like "TSS-*" Then
                CurrentDataSet.SourceFormat = "TSS"
                CurrentDataSet.SourceParameter = "Q"
                Exit For
            ElseIf (Trim(temp) Like "C SINDA/FLUINT data created with Thermal Desktop*") And Not CurrentDataSet.SourceFormat Like "DESKTOP-*" Then
                CurrentDataSet.SourceFormat = "DESKTOP"
                CurrentDataSet.SourceParameter = "Q"
                Exit For
            End If
        Next TimeStep
        file_stream.Close()
        ' The loop counter reaches 101 only when no marker matched. So the combo text is rewritten
        ' only after a detection, and that change fires UserFormat_SelectedIndexChanged, which
        ' resets conversions to the preference defaults.
        If TimeStep <> 101 Then UserFormat.Text = CurrentDataSet.SourceFormat & "-" & CurrentDataSet.SourceParameter

        If Not Result Then Exit Sub

        ' Clears every index and cut-down timestep array before re-reading, so nothing from the
        ' previous file's timesteps survives into the new load.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) = 0 Or (Trim(CurrentDataSet.SourceFile) <> "" And FSO2.FileExists(CurrentDataSet.SourceFile)) Then
            IsRunning = True
            With CurrentDataSet
                .SSIndex = -1
                .SSIndexFiltered = -1
                .LastCycleEnd = -1
                .LastCycleEndFiltered = -1
                .LastCycleStart = -1
                .LastCycleStartFiltered = -1
                ReDim .TimeSteps(0)
                ReDim .OutputTimeStepsBool(0)
                ReDim .OutputTimeSteps(0)
                .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing)
            End With

            IsRunning = False
        End If

        'If we don't have any nodes, but have timesteps
        MainForm.Working_Node_List.Items.Clear()
        ' Rebuilds both lists from the reloaded timesteps. A one-slot selection array, as left by
        ' the reset above, selects every row.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) <> 0 Or CurrentDataSet.NoTimesteps > 0 Then
            Timestep_List.Items.Clear()
            Last_Orbit_Definition.Items.Clear()
            For TimeStep = 0 To CurrentDataSet.NoTimesteps - 1

                With CurrentDataSet
                    If Not IsNumericPlus(.TimeSteps(TimeStep)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(TimeStep))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(TimeStep))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(TimeStep)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(TimeStep)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                End With
                If CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) = 0 Then
                    Timestep_List.SetSelected(TimeStep, True)
                Else
                    Timestep_List.SetSelected(TimeStep, CurrentDataSet.OutputTimeStepsBool(TimeStep))
                End If

                If (TimeStep >= CurrentDataSet.LastCycleStart And TimeStep <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(TimeStep)) Then
                    Last_Orbit_Definition.SetSelected(TimeStep, True)
                End If
            Next TimeStep
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        ' The stream is closed only if it was opened before the error.
        If Not IsNothing(file_stream) Then file_stream.Close()
        If (Err.Number = 76) Then
            MsgBox("Path not Found..Unable to load nodes into Filter Listbox..")
        ElseIf (Err.Number = 55) Then
            MsgBox("File already open..Unable to load nodes into Filter Listbox..")
        ElseIf (Err.Number = 32755) Then 'avoid error if pressed Cancel 
            ' Cancel clears the file name instead of showing a message.
            UserFilename.Text = ""
        Else : MsgBox("Error in DataSetProperties.UserFilename.TextChanged" & vbCrLf & Err.Description & vbCrLf & "Please contact Northwind Analytics at support@northwind.example")
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    'UPGRADE_WARNING: Event parameter eventSender can not be defined. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="81899EE2-BC00-4848-8779-4DB24CBAE956"'
    Private Sub UserFileView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFileView.Click
        ' Tag holds the full path set when a file was chosen. Workbook-like names open in the
        ' configured spreadsheet program, and all other files open in the text editor.
        If UserFilename.Tag.ToString Like "*.xls*" Then
            OpenInProgram(UserFilename.Tag.ToString, tarpSession.tarpPreference.ExcelPath, "")
        Else
            OpenInProgram(UserFilename.Tag.ToString, tarpSession.tarpPreference.TextEditorPath, "")
        End If
    End Sub
    ''' <summary>
    ''' Splits the selected entry into format and parameter at the first hyphen, so "CSV_TR-Q" gives
    ''' CSV_TR and Q. It then fills the unit combos for that parameter and selects the stored
    ''' conversion indices.
    ''' </summary>
    Public Sub UserFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFormat.SelectedIndexChanged
        Dim Col As Integer
        Dim i As Integer

        Param1_From.Items.Clear()
        Param1_To.Items.Clear()
        Param2_From.Items.Clear()
        Param2_To.Items.Clear()
        Val_Conversion2.Visible = False
        Param2_From.Visible = False
        Param2_To.Visible = False
        With CurrentDataSet
            .SourceFormat = Mid(UserFormat.Text, 1, InStr(1, UserFormat.Text, "-", vbTextCompare) - 1)
            .SourceParameter = Mid(UserFormat.Text, InStr(1, UserFormat.Text, "-", vbTextCompare) + 1)
            ' Only a user change resets the conversions to the preference defaults. The first
            ' matching Case wins, so plain Q leaves the second parameter at -1, while Q with a
            ' trailing quote gets the area defaults.
            If Not Initializing Then
                With CurrentDataSet
                    Select Case .SourceParameter
                        Case "T"
                            .ConvertParam1From = tarpSession.tarpPreference.DefaultTempUnits
                            .ConvertParam1To = tarpSession.tarpPreference.DefaultTempUnits
                            .ConvertParam2From = -1
                            .ConvertParam2To = -1
                        Case "Q", "QS", "QA", "QE", "QI", "QR", "F", "QS""", "QA""", "QE"""
                            .ConvertParam1From = tarpSession.tarpPreference.DefaultHeatUnits
                            .ConvertParam1To = tarpSession.tarpPreference.DefaultHeatUnits
                            .ConvertParam2From = -1
                            .ConvertParam2To = -1
                        Case "Q", "Q"""
                            .ConvertParam1From = tarpSession.tarpPreference.DefaultHeatUnits
                            .ConvertParam1To = tarpSession.tarpPreference.DefaultHeatUnits
                            .ConvertParam2From = tarpSession.tarpPreference.DefaultAreaUnits
                            .ConvertParam2To = tarpSession.tarpPreference.DefaultAreaUnits
                        Case "G", "GL", "GR"
                            .ConvertParam1From = tarpSession.tarpPreference.DefaultCondUnits
                            .ConvertParam1To = tarpSession.tarpPreference.DefaultCondUnits
                            .ConvertParam2From = tarpSession.tarpPreference.DefaultAreaUnits
                            .ConvertParam2To = tarpSession.tarpPreference.DefaultAreaUnits
                        Case "C"
                            .ConvertParam1From = tarpSession.tarpPreference.DefaultCapUnits
                            .ConvertParam1To = tarpSession.tarpPreference.DefaultCapUnits
                            .ConvertParam2From = -1
                            .ConvertParam2To = -1
                        Case Else
                    End Select

                End With
            End If
            ' The first index of ConversionUnits chooses the quantity (1 temperature, 2 heat, 3
            ' area, 4 linear conductance, 5 capacitance, with 0 as time in Load). The second index
            ' walks that quantity's unit names, and blanks are skipped.
            Select Case CurrentDataSet.SourceParameter
                Case "T"
                    Val_Conversion1.Text = "Temperature"
                    Col = 1
                    For i = 0 To UBound(.ConversionUnits, 2)
                        ' A leading '?' (character code 63) is replaced with a degree sign, so
                        ' "?F" becomes "°F". The change is written back into the dataset's array.
                        If Not IsNothing(.ConversionUnits(Col, i)) AndAlso Asc(.ConversionUnits(Col, i).Substring(0, 1)) = 63 Then .ConversionUnits(Col, i) = "°" & .ConversionUnits(Col, i).Substring(1)
                        If .ConversionUnits(Col, i) <> "" Then
                            Param1_From.Items.Add(.ConversionUnits(Col, i))
                            Param1_To.Items.Add(.ConversionUnits(Col, i))
                        End If
                    Next
                Case "Q", "QS", "QA", "QE", "QR", "QI", "Q""", "QS""", "QA""", "QE"""
                    Val_Conversion1.Text = "Heat Load"
                    Col = 2
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If .ConversionUnits(Col, i) <> "" Then
                            Param1_From.Items.Add(.ConversionUnits(Col, i))
                            Param1_To.Items.Add(.ConversionUnits(Col, i))
                        End If
                    Next
                    ' Among the heat parameters, only Q with a trailing quote adds an Area second
                    ' parameter. The conductance family always adds one.
                    If .SourceParameter = "Q""" Then
                        Val_Conversion2.Text = "Area"
                        Val_Conversion2.Visible = True
                        Param2_From.Visible = True
                        Param2_To.Visible = True
                        Col = 3
                        For i = 0 To UBound(.ConversionUnits, 2)
                            If .ConversionUnits(Col, i) <> "" Then
                                Param2_From.Items.Add(.ConversionUnits(Col, i))
                                Param2_To.Items.Add(.ConversionUnits(Col, i))
                            End If
                        Next i
                    End If
                Case "G", "GL", "GR"
                    Val_Conversion1.Text = "Lin Cond."
                    Col = 4
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If .ConversionUnits(Col, i) <> "" Then
                            Param1_From.Items.Add(.ConversionUnits(Col, i))
                            Param1_To.Items.Add(.ConversionUnits(Col, i))
                        End If
                    Next
                    Val_Conversion2.Text = "Rad Cond. (Area)"
                    Val_Conversion2.Visible = True
                    Param2_From.Visible = True
                    Param2_To.Visible = True
                    Col = 3
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If .ConversionUnits(Col, i) <> "" Then
                            Param2_From.Items.Add(.ConversionUnits(Col, i))
                            Param2_To.Items.Add(.ConversionUnits(Col, i))
                        End If
                    Next
                Case "C"
                    Val_Conversion1.Text = "Capacitance"
                    Val_Conversion2.Text = ""
                    Col = 5
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If .ConversionUnits(Col, i) <> "" Then
                            Param1_From.Items.Add(.ConversionUnits(Col, i))
                            Param1_To.Items.Add(.ConversionUnits(Col, i))
                        End If
                    Next
                Case Else
            End Select
            ' A nonzero item count counts as True. Each stored index is then selected directly,
            ' and a stored -1 leaves the combo with no selection.
            If Param1_From.Items.Count Then Param1_From.SelectedIndex = .ConvertParam1From
            If Param1_To.Items.Count Then Param1_To.SelectedIndex = .ConvertParam1To
            If Param2_From.Items.Count Then Param2_From.SelectedIndex = .ConvertParam2From
            If Param2_To.Items.Count Then Param2_To.SelectedIndex = .ConvertParam2To
        End With

    End Sub

    ''' <summary>
    ''' Rejects sheet names containing ':', '\' or '*', and names already used by another dataset,
    ''' plot, table or graphical table. A rejected name is put back to the dataset's name and focus
    ''' is held. An accepted name is written to the dataset at once.
    ''' </summary>
    Private Sub UserSheetName_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles UserSheetName.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim Count As Integer
        Dim NewSheetName As String

        If Initializing Then Exit Sub
        NewSheetName = UserSheetName.Text
        If InStr(1, NewSheetName, ":") Then
            MsgBox("Character "":"" is not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDataSet.SheetName
            Cancel = True
            GoTo ExitSub
        ElseIf InStr(1, NewSheetName, "\") Then
            MsgBox("Character ""\"" is not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDataSet.SheetName
            Cancel = True
            GoTo ExitSub
        ElseIf InStr(1, NewSheetName, "*") Then
            MsgBox("Character ""*"" is not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDataSet.SheetName
            Cancel = True
            GoTo ExitSub
        End If
        For Count = 0 To tarpSession.tarpDataSets.Count - 1
            ' Names are compared in upper case. The dataset's name at form open is excluded, so
            ' changing "Sheet1" to "SHEET1" passes for its own dataset.
            If tarpSession.tarpDataSets.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper And tarpSession.tarpDataSets.Item(Count).SheetName.ToUpper <> CurrentSheetName.ToUpper Then
                MsgBox(UserSheetName.Text & " is already in use as a DataSet")
                UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo ExitSub
            End If
        Next Count
        For Count = 0 To tarpSession.tarpPlots.Count - 1
            If tarpSession.tarpPlots.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then
                MsgBox(UserSheetName.Text & " is already in use as a Plot")
                UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo ExitSub
            End If
        Next Count
        For Count = 0 To tarpSession.tarpTables.Count - 1
            If tarpSession.tarpTables.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then
                MsgBox(UserSheetName.Text & " is already in use as a Table")
                UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo ExitSub
            End If
        Next Count
        For Count = 0 To tarpSession.tarpGraphicalTables.Count - 1
            If tarpSession.tarpGraphicalTables.Item(Count).SheetName.ToUpper = NewSheetName.ToUpper Then
                MsgBox(UserSheetName.Text & " is already in use as a GraphicalTable")
                UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo ExitSub
            End If
        Next Count

        'All tests passed
        CurrentDataSet.SheetName = UserSheetName.Text
        ' The accepted name is also written to the UserSheetName control of TARP.DefInstance.
        TARP.DefInstance.UserSheetName.Text = UserSheetName.Text

ExitSub:
        ' Cancel started from the incoming value, so a cancel set earlier by another handler is
        ' kept.
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Records which time unit changed, using the sender's Name through late binding, then rebuilds
    ''' both timestep lists with the new conversion. Selections are restored from
    ''' OutputTimeStepsBool, and a one-slot array selects every row.
    ''' </summary>
    Private Sub Time_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Time_From.SelectedIndexChanged, Time_To.SelectedIndexChanged
        Dim i As Integer

        If Initializing Then Exit Sub

        If eventSender.Name = "Time_From" Then
            CurrentDataSet.ConvertTimeFrom = Time_From.SelectedIndex
        ElseIf eventSender.Name = "Time_To" Then
            CurrentDataSet.ConvertTimeTo = Time_To.SelectedIndex
        End If


        With CurrentDataSet
            'for time change
            If Not IsNothing(CurrentDataSet.TimeSteps) Then
                Timestep_List.Items.Clear()
                Last_Orbit_Definition.Items.Clear()
                For i = 0 To CurrentDataSet.NoTimesteps - 1
                    If Not (IsNumericPlus(.TimeSteps(i)) = True) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(i))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                    If i = .NoTimesteps And .OutputTimeStepsBool.GetUpperBound(0) <> 0 Then
                        If Not .OutputTimeStepsBool(i) Then Timestep_List.SetSelected(i, 0)
                    End If
                    If .OutputTimeStepsBool.GetUpperBound(0) = 0 Then
                        Timestep_List.SetSelected(i, True)
                    ElseIf i <= .OutputTimeStepsBool.GetUpperBound(0) Then
                        Timestep_List.SetSelected(i, .OutputTimeStepsBool(i))
                    End If

                    ' Keeps the last-cycle marks aligned with the output selection, using the same
                    ' range rule as Load.
                    If (i >= .LastCycleStart And i <= .LastCycleEnd And Timestep_List.GetSelected(i)) Then
                        Last_Orbit_Definition.SetSelected(i, True)
                    End If
                Next i
            End If
        End With

    End Sub

    Private Sub Param1_From_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param1_From.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDataSet.ConvertParam1From = Param1_From.SelectedIndex
    End Sub

    Private Sub Param1_To_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param1_To.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDataSet.ConvertParam1To = Param1_To.SelectedIndex
    End Sub

    ''' <summary>
    ''' When the first entry reads "N/A", combo positions are one higher than unit indices. Position
    ''' 0 stores -1 and disables Param2_To, and position 3 stores 2. Without that entry, positions
    ''' and indices match.
    ''' </summary>
    Private Sub Param2_From_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param2_From.SelectedIndexChanged
        If Initializing Then Exit Sub
        If VB6.GetItemString(Param2_From, 0) = "N/A" Then
            CurrentDataSet.ConvertParam2From = Param2_From.SelectedIndex - 1
            If Param2_From.SelectedIndex = 0 Then
                CurrentDataSet.ConvertParam2To = -1
                Param2_To.Enabled = False
            Else
                Param2_To.Enabled = True
            End If
        Else
            CurrentDataSet.ConvertParam2From = Param2_From.SelectedIndex
            Param2_To.Enabled = True
        End If
    End Sub
    Private Sub Param2_To_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param2_To.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDataSet.ConvertParam2To = Param2_To.SelectedIndex
    End Sub
    ''' <summary>
    ''' Rebuilds Last_Orbit_Definition after every output-selection change and copies the selection
    ''' into OutputTimeStepsBool. It runs only once the list holds exactly NoTimesteps rows and no
    ''' pattern fill is in progress.
    ''' </summary>
    Private Sub TimeStep_List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timestep_List.SelectedIndexChanged
        If Pattern Then Exit Sub
        Dim temp As Integer
        Dim i As Integer
        Dim timestepsboolean() As Boolean
        temp = CurrentDataSet.NoTimesteps
        If temp <> Timestep_List.Items.Count Then Exit Sub 'still configuring

        Last_Orbit_Definition.Items.Clear()
        ' The array is sized to NoTimesteps. With zero timesteps, the upper bound of -1 gives an
        ' empty array.
        ReDim timestepsboolean(temp - 1)
        For i = 0 To temp - 1
            timestepsboolean(i) = Timestep_List.GetSelected(i)
            With CurrentDataSet
                If Not (IsNumericPlus(.TimeSteps(i)) = True) Or .ConvertTimeFrom = .ConvertTimeTo Then
                    Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                Else
                    Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                End If
            End With
            ' Rows newly deselected for output lose their last-cycle mark. LastCycleStart and
            ' LastCycleEnd themselves are not changed here.
            If (i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(i)) Then Last_Orbit_Definition.SetSelected(i, True)
        Next i

        CurrentDataSet.OutputTimeStepsBool = VB6.CopyArray(timestepsboolean)
        ' Scrolls the last-cycle list to the same first row, so row i lines up across the two
        ' lists.
        Last_Orbit_Definition.TopIndex = Timestep_List.TopIndex
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count

    End Sub

    ''' <summary>
    ''' When the last-cycle list loses focus, rows not selected for output are dropped and the first
    ''' and last remaining rows become the range. With rows 2 to 6 marked and row 6 not output, the
    ''' range becomes 2 to 5. If no row remains marked, the previous range is kept.
    ''' </summary>
    Private Sub Last_Orbit_Definition_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Last_Orbit_Definition.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim FirstTrue As Integer = -1
        Dim i As Integer
        Dim LastTrue As Integer = -1

        For i = 0 To Last_Orbit_Definition.Items.Count - 1
            Last_Orbit_Definition.SetSelected(i, Last_Orbit_Definition.GetSelected(i) And Timestep_List.GetSelected(i))
            If Last_Orbit_Definition.GetSelected(i) = True Then
                If FirstTrue = -1 Then
                    FirstTrue = i
                End If
                LastTrue = i
            End If
        Next i

        If Not FirstTrue = -1 Then CurrentDataSet.LastCycleStart = FirstTrue
        If Not LastTrue = -1 Then CurrentDataSet.LastCycleEnd = LastTrue
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Any last-cycle row whose timestep is not selected for output is cleared, then the counts are
    ''' refreshed. Clearing a row can raise this handler again, which then finds nothing left to
    ''' clear.
    ''' </summary>
    Private Sub Last_Orbit_Definition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Last_Orbit_Definition.SelectedIndexChanged
        Dim temp As Integer
        For temp = 0 To Last_Orbit_Definition.Items.Count - 1
            If Last_Orbit_Definition.GetSelected(temp) = True And Timestep_List.GetSelected(temp) = False Then
                Last_Orbit_Definition.SetSelected(temp, 0)
            End If
        Next temp
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
    End Sub


    ''' <summary>
    ''' Selects timesteps in a repeating pattern: IncludeCount rows on, then SkipCount rows off.
    ''' With Include 2 and Skip 1 over 7 rows, rows 0, 1, 3, 4 and 6 are selected. Both values must
    ''' fit a Byte for Convert.ToByte. The Timestep_List handler runs once at the end instead of
    ''' once per row.
    ''' </summary>
    Private Sub IncludeCount_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles IncludeCount.ValueChanged, SkipCount.ValueChanged
        Dim i As Integer
        If Initializing Then Exit Sub

        Pattern = True
        Dim Progress As Byte = 1
        For i = 0 To Timestep_List.Items.Count - 1
            If Progress <= Convert.ToByte(IncludeCount.Value) Then
                Timestep_List.SetSelected(i, True)
            Else
                Timestep_List.SetSelected(i, False)
            End If
            ' Progress counts 1 to Include+Skip within each cycle. At the last position it is set
            ' to 0 so that the increment starts the next cycle at 1.
            If Progress = Convert.ToByte(IncludeCount.Value) + Convert.ToByte(SkipCount.Value) Then Progress = 0 'restart the pattern
            Progress += 1
        Next

        'must update the filter and last cycles
        Pattern = False
        TimeStep_List_SelectedIndexChanged(Timestep_List, New EventArgs)
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
    End Sub

    Private Sub Referenced_Nodes_Only_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Referenced_Nodes_Only.CheckStateChanged
        ' CheckState converts to False only when Unchecked. Checking Referenced_Nodes_Only
        ' disables Filter_Output, and checking Filter_Output disables Referenced_Nodes_Only, so at
        ' most one of them can be turned on.
        Filter_Output.Enabled = Not CBool(Referenced_Nodes_Only.CheckState)
    End Sub

    Private Sub Filter_Output_CheckStateChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Filter_Output.CheckStateChanged
        Referenced_Nodes_Only.Enabled = Not CBool(Filter_Output.CheckState)
        ' The criteria box is usable only while Filter_Output is checked or indeterminate.
        Filter_Criteria.Enabled = CBool(Filter_Output.CheckState)
    End Sub


End Class
End Namespace
