' Shows and edits the settings of one min/max dataset: its sheet name, source format, unit
' conversions, time steps, last-cycle range, output filters and the list of source files. The
' constructor binds the dataset object to the Shared CurrentDataSet and takes a Clone. The Load
' handler builds every list from the dataset and preferences. Most change handlers write straight
' into CurrentDataSet as the user edits. The Closed handler copies all control values back into
' the dataset and refreshes the main form's node list. The Initializing flag must be True while
' code fills the controls, so the change handlers do not treat those programmatic changes as user
' edits.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.Office.Interop
Namespace TARP
''' <summary>
''' A modal-style properties window bound to a single dataset. Its dataset and preferences live in
''' Shared fields, so every instance of this form reads and writes the same objects.
''' </summary>
Friend Class tarpMinMaxDataSet_Properties_New
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The dataset being edited, held by reference rather than copied. Edits made here land
    ''' directly in the caller's object. Because the field is Shared, constructing a second
    ''' instance, including through DefInstance, repoints it for every open instance.
    ''' </summary>
    Friend Shared CurrentDataSet As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet
    ''' <summary>
    ''' A Clone snapshot of the dataset taken when the constructor runs, before any handler has
    ''' touched CurrentDataSet.
    ''' </summary>
    Friend Shared OriginalDataSet As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet
    Friend Shared CurrentPreferences As tarpSession.tarpPreference
    ''' <summary>
    ''' The sheet name the dataset had when the form opened. UserSheetName_Validating uses it so the
    ''' dataset may keep its own name without being reported as a duplicate of itself.
    ''' </summary>
    Public CurrentSheetName As String

    ''' <summary>
    ''' True while the constructor or Load handler is filling controls. The change handlers that
    ''' test it return at once, so filling a control neither overwrites dataset fields nor resets
    ''' unit choices to preference defaults.
    ''' </summary>
    Public Initializing As Boolean

    ''' <summary>
    ''' The lazily created default instance returned by DefInstance.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As tarpMinMaxDataSet_Properties_New
    ''' <summary>
    ''' Set only around DefInstance's own construction call, so the constructor registers that new
    ''' object as the default instance.
    ''' </summary>
    Private Shared m_InitializingDefInstance As Boolean

    ''' <summary>
    ''' Both arguments are ByRef, but only their object references are stored. Controls are filled
    ''' from the dataset after InitializeComponent, and Initializing stays True throughout, so
    ''' designer-raised change events are ignored.
    ''' </summary>
    Public Sub New(ByRef Dataset As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet, _
    ByRef Preferences As tarpSession.tarpPreference)

        Me.Initializing = True
        ' An instance becomes the default only if none exists yet and it is created either through
        ' DefInstance or as the form that is the assembly's startup type.
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                Try
                    ' EntryPoint can be Nothing, for example when the assembly is loaded as a
                    ' library. The empty Catch swallows the resulting exception, and no default
                    ' instance is registered.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        CurrentDataSet = Dataset
        ' The Clone has to be taken before any handler runs, because every later edit changes
        ' CurrentDataSet in place.
        OriginalDataSet = Dataset.Clone
        CurrentPreferences = Preferences
        With CurrentDataSet
            ' The format box always shows "SourceFormat-SourceParameter", for example "TMG" and
            ' "Q" give "TMG-Q". Later code splits this text at the first '-', so the format part
            ' must not itself contain a '-'.
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserSheetName.Text = .SheetName
            CurrentSheetName = .SheetName
        End With
        ' The window caption uses the sheet name at open time and is not updated when the name is
        ' edited.
        Me.Text = "DataSet Properties for " & CurrentDataSet.SheetName
        Me.Initializing = False

    End Sub

    ''' <summary>
    ''' Creates a new instance whenever there is none or the last one was disposed. The new instance
    ''' is built with an empty dataset, so the Shared CurrentDataSet is replaced by that empty
    ''' object at the same moment.
    ''' </summary>
    Public Shared Property DefInstance() As tarpMinMaxDataSet_Properties_New
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                m_InitializingDefInstance = True
                ' m_InitializingDefInstance is raised only for this call, which makes the
                ' constructor store Me as the default instance.
                m_vb6FormDefInstance = New tarpMinMaxDataSet_Properties_New(New tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet, tarpSession.tarpPreferences)
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal Value As tarpMinMaxDataSet_Properties_New)
            m_vb6FormDefInstance = Value
        End Set
    End Property


    'UPGRADE_WARNING: Event tarpDataSet_Properties.Load may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub tarpDataSet_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' Sizes the window to fit its controls, fills the unit, format, selection and time-step
        ' lists from CurrentDataSet, and may load the source file's time steps. Initializing is
        ' held True for the whole routine.
        Dim FSO As New FSO2
        Dim i As Integer

        Me.Initializing = True

        ' In either heat-map mode, the sheet name cannot be edited.
        If tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap Then
            UserSheetName.Enabled = False
        End If
        'UPGRADE_WARNING: Couldn't resolve default property of object MaxTop. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim MaxTop, MaxLeft As Long
        Dim ProgressBarExists, StatusBarExists, ToolBarExists, MenuBarExists As Boolean
        Dim ProgressBar1 As System.Windows.Forms.ProgressBar = Nothing
        Dim StatusBar1 As System.Windows.Forms.StatusBar = Nothing
        Dim ToolBar1 As System.Windows.Forms.ToolBar = Nothing
        Dim Menu1 As System.Windows.Forms.MainMenu = Nothing

        ' The loop finds the furthest bottom edge (Top+Height) and right edge (Left+Width) over
        ' all child controls. Bars, the main menu and the control named "Menu_line" are left out,
        ' so their size does not inflate the window.
        MaxTop = 0
        MaxLeft = 0

        'Determine the largest Left and Top of all controls on the form, excluding progressbars, status bar, and tool bars
        'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls().Top. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        For i = 0 To Me.Controls.Count - 1
            ' Matching uses the runtime type's short name, so only controls of exactly these class
            ' names are treated as bars or menus.
            If Me.Controls.Item(i).GetType.Name = "ProgressBar" Or _
              Me.Controls.Item(i).GetType.Name = "ToolBar" Or _
              Me.Controls.Item(i).GetType.Name = "StatusBar" Or _
              Me.Controls.Item(i).GetType.Name = "MainMenu" Then
                If Me.Controls.Item(i).GetType.Name = "ProgressBar" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    ProgressBar1 = Me.Controls.Item(i)
                    ProgressBarExists = True
                End If
                If Me.Controls.Item(i).GetType.Name = "StatusBar" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    StatusBar1 = Me.Controls.Item(i)
                    StatusBarExists = True
                End If
                ' Only a ToolBar whose Name is "Main_ToolBar" counts as the tool bar.
                If Me.Controls.Item(i).GetType.Name = "ToolBar" And Me.Controls.Item(i).Name = "Main_ToolBar" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls().Name. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    ToolBar1 = Me.Controls.Item(i)
                    ToolBarExists = True
                End If
                ' This tests the form's own Menu property, not the control under inspection, so
                ' MenuBarExists is set whenever a form menu exists and at least one bar-type
                ' control was found.
                If Not IsNothing(Menu) Then
                    MenuBarExists = True
                End If
            ElseIf Not Me.Controls.Item(i).Name = "Menu_line" Then
                ' MaxTop ends as the largest bottom edge, for example controls ending at 120 and
                ' 300 give 300.
                If MaxTop < Me.Controls.Item(i).Top + Me.Controls.Item(i).Height Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls().Top. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls().Height. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    MaxTop = Me.Controls.Item(i).Top + Me.Controls.Item(i).Height
                End If
                If MaxLeft < Me.Controls.Item(i).Left + Me.Controls.Item(i).Width Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls().Left. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    'UPGRADE_WARNING: Couldn't resolve default property of object Me.Controls().Width. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    MaxLeft = Me.Controls.Item(i).Left + Me.Controls.Item(i).Width
                End If
            End If
        Next

        ' Height is the lowest bottom edge plus 45 and 10. For example, MaxTop 300 gives 355. A
        ' form menu adds 12 (367), and a status bar adds its own height.
        Me.Height = CInt(MaxTop + 45 + 10)
        If MenuBarExists Then
            Me.Height = Me.Height + 12
        End If
        If Not IsNothing(StatusBar1) Then
            Me.Height = Me.Height + StatusBar1.Height
        End If

        'UPGRADE_WARNING: Couldn't resolve default property of object MaxLeft. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Me.Width = CInt(MaxLeft + 20 + 10)
        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.Width = Me.Width - 10
        End If

        Me.Time_Label.Text = "Time"

        ' Tag is cleared and both time lists are rebuilt from row 0 of ConversionUnits, which
        ' holds the time units. Blank entries are skipped.
        Time_From.Items.Clear()
        Time_To.Items.Clear()
        Time_From.Tag = ""
        ' UBound(…, 2) is the last column of the two-dimensional units table, so every column of
        ' row 0 is examined.
        For i = 0 To UBound(CurrentDataSet.ConversionUnits, 2)
            If Not CurrentDataSet.ConversionUnits(0, i) = "" Then
                Time_From.Items.Add(CurrentDataSet.ConversionUnits(0, i))
                Time_To.Items.Add(CurrentDataSet.ConversionUnits(0, i))
            End If
        Next i
        ' The stored indices are positions in the filtered list, so they only line up with
        ' ConversionUnits columns when the blank entries come after the used ones.
        Time_From.SelectedIndex = CurrentDataSet.ConvertTimeFrom
        Time_To.SelectedIndex = CurrentDataSet.ConvertTimeTo
        ' If the dataset's format belongs to a family hidden by the preferences, that family is
        ' switched on so the list built below contains the dataset's own format. Only these exact
        ' names are matched. Any other SourceFormat, such as "C&R_SAV", "FLUINT" or "COVeR",
        ' switches on the Miscellaneous family instead.
        Select Case CurrentDataSet.SourceFormat
            Case "C&R_OUT"
                ' The preference is a shared flag that is set to 1 here. It is persisted by
                ' SavePreferences below and therefore stays on for later sessions.
                If tarpSession.tarpPreference.IncludeSINDA85 <> 1 Then MsgBox("C&R_OUT format detected, but C&R_OUT formats not currently displayed.  Enabling C&R_OUT formats") : tarpSession.tarpPreference.IncludeSINDA85 = 1
            Case "SINDA/G"
                If tarpSession.tarpPreference.IncludeSindaG <> 1 Then MsgBox("SINDA/G format detected, but SINDA/G formats not currently displayed.  Enabling SINDA/G formats") : tarpSession.tarpPreference.IncludeSindaG = 1
            Case "ESATBL"
                If tarpSession.tarpPreference.IncludeESATBL <> 1 Then MsgBox("ESATBL format detected, but ESATBL formats not currently displayed.  Enabling ESATBL formats") : tarpSession.tarpPreference.IncludeESATBL = 1
            Case "ESABLK"
                If tarpSession.tarpPreference.IncludeESABLK <> 1 Then MsgBox("ESABLK format detected, but ESABLK formats not currently displayed.  Enabling ESABLK formats") : tarpSession.tarpPreference.IncludeESABLK = 1
            Case "TAK"
                If tarpSession.tarpPreference.IncludeTAK <> 1 Then MsgBox("TAK format detected, but TAK formats not currently displayed.  Enabling TAK formats") : tarpSession.tarpPreference.IncludeTAK = 1
            Case "TMG"
                If tarpSession.tarpPreference.IncludeTMG <> 1 Then MsgBox("TMG format detected, but TMG formats not currently displayed.  Enabling TMG formats") : tarpSession.tarpPreference.IncludeTMG = 1
            Case "TSS"
                If tarpSession.tarpPreference.IncludeTSS <> 1 Then MsgBox("TSS format detected, but TSS formats not currently displayed.  Enabling TSS formats") : tarpSession.tarpPreference.IncludeTSS = 1
            ' "RadCad" and "DESKTOP" both switch on the Desktop family.
            Case "RadCad", "DESKTOP"
                If tarpSession.tarpPreference.IncludeDesktop <> 1 Then MsgBox("RadCad format detected, but RadCad formats not currently displayed.  Enabling RadCad formats") : tarpSession.tarpPreference.IncludeDesktop = 1
            Case Else
                If tarpSession.tarpPreference.IncludeMisc <> 1 Then MsgBox("Miscellaneous format detected, but Miscellaneous formats not currently displayed.  Enabling Miscellaneous formats") : tarpSession.tarpPreference.IncludeMisc = 1
        End Select

        ' Runs on every load, whether or not any flag was changed above.
        tarpSession.tarpPreferences.SavePreferences()

        ' Each entry is "FORMAT-PARAMETER". The parameter after the first '-' selects the unit
        ' family in UserFormat_SelectedIndexChanged: T temperature, Q-variants heat, G-variants
        ' conductance, C capacitance. Families are appended in this fixed order and the list is
        ' not cleared first.
        If tarpSession.tarpPreference.IncludeSINDA85 Then
            Me.UserFormat.Items.Add(("C&R_OUT-T"))
            Me.UserFormat.Items.Add(("C&R_OUT-Q"))
            Me.UserFormat.Items.Add(("C&R_OUT-G"))
            Me.UserFormat.Items.Add(("C&R_OUT-C"))
            Me.UserFormat.Items.Add(("C&R_SAV-T"))
            Me.UserFormat.Items.Add(("C&R_SAV-Q"))
            Me.UserFormat.Items.Add(("C&R_SAV-G"))
            Me.UserFormat.Items.Add(("C&R_SAV-C"))
            Me.UserFormat.Items.Add(("C&R_CSR-T"))
            Me.UserFormat.Items.Add(("C&R_CSR-Q"))
            Me.UserFormat.Items.Add(("C&R_CSR-G"))
            Me.UserFormat.Items.Add(("C&R_CSR-C"))
        End If
        If tarpSession.tarpPreference.IncludeFluint Then
            Me.UserFormat.Items.Add(("FLUINT-LT"))
            Me.UserFormat.Items.Add(("FLUINT-LP"))
            Me.UserFormat.Items.Add(("FLUINT-LX"))
            Me.UserFormat.Items.Add(("FLUINT-LV"))
            Me.UserFormat.Items.Add(("FLUINT-LD"))
            Me.UserFormat.Items.Add(("FLUINT-LH"))
            Me.UserFormat.Items.Add(("FLUINT-LQ"))
            Me.UserFormat.Items.Add(("FLUINT-LM"))
        End If
        If tarpSession.tarpPreference.IncludeSindaG Then
            Me.UserFormat.Items.Add(("SINDA/G-T"))
            Me.UserFormat.Items.Add(("SINDA/G-Q"))
            Me.UserFormat.Items.Add(("SINDA/G-G"))
            Me.UserFormat.Items.Add(("SINDA/G-C"))
            Me.UserFormat.Items.Add(("SINDA/G-F"))
        End If
        If tarpSession.tarpPreference.IncludeCOVeR Then
            Me.UserFormat.Items.Add(("COVeR-T"))
            Me.UserFormat.Items.Add(("COVeR-Q"))
            Me.UserFormat.Items.Add(("COVeR-G"))
            Me.UserFormat.Items.Add(("COVeR-C"))
        End If
        If tarpSession.tarpPreference.IncludeTAK Then
            Me.UserFormat.Items.Add(("TAK-T"))
            Me.UserFormat.Items.Add(("TAK-Q"))
            Me.UserFormat.Items.Add(("TAK-G"))
            Me.UserFormat.Items.Add(("TAK-C"))
        End If
        If tarpSession.tarpPreference.IncludeESABLK Then
            Me.UserFormat.Items.Add(("ESABLK-T"))
            Me.UserFormat.Items.Add(("ESABLK-QS"))
            Me.UserFormat.Items.Add(("ESABLK-QA"))
            Me.UserFormat.Items.Add(("ESABLK-QE"))
            Me.UserFormat.Items.Add(("ESABLK-QI"))
            Me.UserFormat.Items.Add(("ESABLK-QR"))
            Me.UserFormat.Items.Add(("ESABLK-Q"))
            Me.UserFormat.Items.Add(("ESABLK-GL"))
            Me.UserFormat.Items.Add(("ESABLK-GR"))
            Me.UserFormat.Items.Add(("ESABLK-G"))
            Me.UserFormat.Items.Add(("ESABLK-C"))
        End If
        If tarpSession.tarpPreference.IncludeESATBL Then
            Me.UserFormat.Items.Add(("ESATBL-T"))
            Me.UserFormat.Items.Add(("ESATBL-QS"))
            Me.UserFormat.Items.Add(("ESATBL-QA"))
            Me.UserFormat.Items.Add(("ESATBL-QE"))
            Me.UserFormat.Items.Add(("ESATBL-QI"))
            Me.UserFormat.Items.Add(("ESATBL-QR"))
            Me.UserFormat.Items.Add(("ESATBL-Q"))
            Me.UserFormat.Items.Add(("ESATBL-C"))
        End If
        If tarpSession.tarpPreference.IncludeTMG Then
            Me.UserFormat.Items.Add(("TMG-T"))
            Me.UserFormat.Items.Add(("TMG-Q"))
        End If
        If tarpSession.tarpPreference.IncludeTSS Then
            Me.UserFormat.Items.Add(("TSS-Q"))
            ' The trailing double quote is part of the parameter: TSS-Q" has parameter Q", which
            ' alone among heat parameters also gets an area unit list.
            Me.UserFormat.Items.Add(("TSS-Q"""))
        End If
        If tarpSession.tarpPreference.IncludeDesktop Then
            Me.UserFormat.Items.Add(("DESKTOP-Q"))
            ' DESKTOP-Q" also has parameter Q" and so gets the area list. The QS", QA" and QE"
            ' entries are treated as plain heat parameters.
            Me.UserFormat.Items.Add(("DESKTOP-Q"""))
            Me.UserFormat.Items.Add(("DESKTOP-QS"))
            Me.UserFormat.Items.Add(("DESKTOP-QS"""))
            Me.UserFormat.Items.Add(("DESKTOP-QA"))
            Me.UserFormat.Items.Add(("DESKTOP-QA"""))
            Me.UserFormat.Items.Add(("DESKTOP-QE"))
            Me.UserFormat.Items.Add(("DESKTOP-QE"""))
        End If
        If tarpSession.tarpPreference.IncludeMisc Then
            Me.UserFormat.Items.Add(("CSV-T"))
            Me.UserFormat.Items.Add(("CSV-Q"))
            Me.UserFormat.Items.Add(("CSV-G"))
            Me.UserFormat.Items.Add(("CSV-C"))
            Me.UserFormat.Items.Add(("SPACE-T"))
            Me.UserFormat.Items.Add(("SPACE-Q"))
            Me.UserFormat.Items.Add(("SPACE-G"))
            Me.UserFormat.Items.Add(("SPACE-C"))
            Me.UserFormat.Items.Add(("TAB-T"))
            Me.UserFormat.Items.Add(("TAB-Q"))
            Me.UserFormat.Items.Add(("TAB-G"))
            Me.UserFormat.Items.Add(("TAB-C"))
            Me.UserFormat.Items.Add(("CSV_TR-T"))
            Me.UserFormat.Items.Add(("CSV_TR-Q"))
            Me.UserFormat.Items.Add(("CSV_TR-G"))
            Me.UserFormat.Items.Add(("CSV_TR-C"))
            Me.UserFormat.Items.Add(("SPACE_TR-T"))
            Me.UserFormat.Items.Add(("SPACE_TR-Q"))
            Me.UserFormat.Items.Add(("SPACE_TR-G"))
            Me.UserFormat.Items.Add(("SPACE_TR-C"))
            Me.UserFormat.Items.Add(("TAB_TR-T"))
            Me.UserFormat.Items.Add(("TAB_TR-Q"))
            Me.UserFormat.Items.Add(("TAB_TR-G"))
            Me.UserFormat.Items.Add(("TAB_TR-C"))
        End If

        ' Rows 0 to 5 of Additional_Parameters map to min, average, max, time of min, time of max
        ' and delta. The Closed handler reads the same rows back, so the two mappings must stay in
        ' step.
        With CurrentDataSet
            Additional_Parameters.SetSelected(0, .IncludeMin)
            Additional_Parameters.SetSelected(1, .IncludeAvg)
            Additional_Parameters.SetSelected(2, .IncludeMax)
            Additional_Parameters.SetSelected(3, .IncludeTimeMin)
            Additional_Parameters.SetSelected(4, .IncludeTimeMax)
            Additional_Parameters.SetSelected(5, .IncludeDelta)
            If .ReferencedNodesOnly Then
                Referenced_Nodes_Only.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Referenced_Nodes_Only.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            If .FilterOutput Then
                Filter_Output.CheckState = System.Windows.Forms.CheckState.Checked
            Else
                Filter_Output.CheckState = System.Windows.Forms.CheckState.Unchecked
            End If
            Filter_Criteria.Text = .FilterCriteria

            ' The format text is set again now that the format list has been built above.
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserFormat.Refresh()
            Param1_From.SelectedIndex = .ConvertParam1From
            Param1_To.SelectedIndex = .ConvertParam1To
            ' The second unit pair is set only when its list has items. Only the Q" and
            ' conductance parameters fill it.
            If Param2_From.Items.Count > 0 Then
                Param2_From.SelectedIndex = .ConvertParam2From
                Param2_To.SelectedIndex = .ConvertParam2To
            End If
            UserSheetName.Text = .SheetName
        End With

        ' An upper bound of 0 means no time steps are held yet. They are loaded only if the source
        ' path is non-blank and Dir finds the file. GetCSVData is asked for nodes and time steps
        ' only, with IsRunning raised around the call.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) = 0 And Not Trim(CurrentDataSet.SourceFile) = "" And Not Dir(CurrentDataSet.SourceFile) = "" Then
            tarpGlobals.IsRunning = True
            Call CurrentDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, False, "", Nothing)
            tarpGlobals.IsRunning = False
        End If

        ' Rebuilds both time-step lists row for row, so index i in Timestep_List,
        ' Last_Orbit_Definition, TimeSteps and OutputTimeStepsBool always refers to the same step.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) <> 0 Then
            Timestep_List.Items.Clear()
            Last_Orbit_Definition.Items.Clear()

            For i = 0 To CurrentDataSet.NoTimesteps - 1
                With CurrentDataSet
                    ' Non-numeric labels, or identical from and to units, are shown as stored.
                    ' Otherwise the value is multiplied by the factor ConversionArray(0, from, to,
                    ' 0). For example, "120" with a factor of 0.5 is shown as "60".
                    If Not IsNumericPlus(.TimeSteps(i)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(i))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                End With
                If i = CurrentDataSet.NoTimesteps - 1 Then
                    If i <= CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) Then
                        If CurrentDataSet.OutputTimeStepsBool(i) = False Then Timestep_List.SetSelected(i, False)
                    End If
                End If
                ' Rows beyond the end of OutputTimeStepsBool keep their default state, so a
                ' selection array shorter than the list does not raise an index error.
                If i <= CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) Then Timestep_List.SetSelected(i, CurrentDataSet.OutputTimeStepsBool(i))
                ' A row is marked in the last-cycle list only if it lies within
                ' LastCycleStart..LastCycleEnd and is also selected for output. For example, a
                ' range of 5 to 9 with row 7 unselected marks rows 5, 6, 8 and 9.
                If i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(i) Then
                    Last_Orbit_Definition.SetSelected(i, True)
                End If
            Next i
        ElseIf Not IsNothing(CurrentDataSet.TimeSteps) Then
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
        ' Heat-map workbooks ignore node filtering, so all filter controls are disabled.
        If tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap Then
            Output_Only_Label.Enabled = False
            Referenced_Nodes_Only.Enabled = False
            Filter_Output.Enabled = False
            Filter_Criteria.Enabled = False

        End If
        ' The files list is rebuilt from SourceFiles, and format and sheet name are restated after
        ' the time-step work above.
        FilesToProcess.Items.Clear()
        With CurrentDataSet
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserFormat.Refresh()
            UserSheetName.Text = .SheetName


            If Not IsNothing(.SourceFiles) Then
                For i = 0 To .SourceFiles.GetUpperBound(0)
                    FilesToProcess.Items.Add(.SourceFiles(i))
                Next
            End If
        End With
        If CurrentDataSet.ProcessAllTimesteps Then
            Me.ProcessAllTimesteps.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            Me.ProcessAllTimesteps.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' Start and end times are shown as stored text. The Closed handler blanks them when all
        ' time steps are processed.
        Me.StartTime.Text = CurrentDataSet.StartTime
        Me.EndTime.Text = CurrentDataSet.EndTime

        Me.Initializing = False

    End Sub


    ''' <summary>
    ''' Copies every control back into CurrentDataSet, derives the output time-step arrays and cycle
    ''' range, then splits the format text and stores the file list. It then refreshes the main
    ''' form's working node list and finally stores the time window.
    ''' </summary>
    Private Sub tarpDataSet_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        Dim Cycle_Start_Found As Boolean
        Dim i, OutPutTimeStepCounter As Integer
        Cycle_Start_Found = False

        With CurrentDataSet
            .SheetName = Me.UserSheetName.Text
            .ConvertTimeFrom = Me.Time_From.SelectedIndex
            .ConvertTimeTo = Me.Time_To.SelectedIndex
            ' A Param1 box with no selection is stored as unit index 0. The Param2 indices are
            ' stored as they are, including -1.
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
            .ConvertParam2From = Me.Param2_From.SelectedIndex
            .ConvertParam2To = Me.Param2_To.SelectedIndex
            ' Under Option Strict Off, a CheckState converts to Boolean: Unchecked gives False,
            ' while Checked and Indeterminate give True.
            .FilterOutput = Me.Filter_Output.CheckState

            .FilterCriteria = Me.Filter_Criteria.Text
            .ReferencedNodesOnly = Me.Referenced_Nodes_Only.CheckState
            .IncludeMin = Me.Additional_Parameters.GetSelected(0)
            .IncludeAvg = Me.Additional_Parameters.GetSelected(1)
            .IncludeMax = Me.Additional_Parameters.GetSelected(2)
            .IncludeTimeMin = Me.Additional_Parameters.GetSelected(3)
            .IncludeTimeMax = Me.Additional_Parameters.GetSelected(4)
            .IncludeDelta = Me.Additional_Parameters.GetSelected(5)

            ' SSIndex stays -1 unless a selected row reads "SS".
            .NoOutputTimeSteps = 0
            .SSIndex = -1
            OutPutTimeStepCounter = 1
            ' OutputTimeSteps is 1-based, and slot 0 is left unused. It is sized for the worst
            ' case here and trimmed after the loop. For example, 10 rows with rows 2, 4 and 7
            ' selected end with entries 1 to 3 and NoOutputTimeSteps = 3.
            ReDim .OutputTimeSteps(Me.Timestep_List.Items.Count)
            ' A selection array shorter than the list is grown to hold an entry for every row.
            ReDim Preserve .OutputTimeStepsBool(Math.Max(.OutputTimeStepsBool.GetUpperBound(0), Me.Timestep_List.Items.Count - 1))
            For i = 0 To Me.Timestep_List.Items.Count - 1
                ' OutputTimeStepsBool keeps one flag per row. The labels saved in OutputTimeSteps
                ' are the displayed text, so they are converted values when a time conversion is
                ' active.
                .OutputTimeStepsBool(i) = Me.Timestep_List.GetSelected(i)
                If .OutputTimeStepsBool(i) Then
                    .OutputTimeSteps(OutPutTimeStepCounter) = Me.Timestep_List.Items.Item(i).ToString
                    OutPutTimeStepCounter = OutPutTimeStepCounter + 1
                End If
                ' The comparison ignores case, and if several selected rows read "SS", the last
                ' one wins.
                If .OutputTimeStepsBool(i) And Me.Timestep_List.Items.Item(i).ToString.ToUpper = "SS" Then
                    .SSIndex = i
                End If
                If Me.Timestep_List.GetSelected(i) Then .NoOutputTimeSteps = .NoOutputTimeSteps + 1
            Next i
            ' Trims the array to the selected count. With nothing selected, the counter is still 1
            ' and the array keeps only the unused slot 0.
            ReDim Preserve .OutputTimeSteps(OutPutTimeStepCounter - 1)
            ' The range is stored as 0-based list indices: the first and last positions selected
            ' in both lists. Gaps inside the range still count, so selecting 5, 6 and 9 gives 5 to
            ' 9. If rows are listed and none is selected, both become -1; with no rows the previous
            ' LastCycleStart and LastCycleEnd are kept.
            If Me.Last_Orbit_Definition.Items.Count > 0 Then .LastCycleStart = -1 : .LastCycleEnd = -1
            For i = 0 To Me.Last_Orbit_Definition.Items.Count - 1
                If Me.Last_Orbit_Definition.GetSelected(i) And Me.Timestep_List.GetSelected(i) Then
                    If Not Cycle_Start_Found Then
                        .LastCycleStart = i
                        Cycle_Start_Found = True
                    End If
                    .LastCycleEnd = i
                End If
            Next i
            Cycle_Start_Found = False

            With CurrentDataSet
                .SheetName = Me.UserSheetName.Text
                ' Splits at the first '-', so "SINDA/G-T" gives "SINDA/G" and "T", and "TSS-Q""
                ' keeps the quote in the parameter. The text must contain a '-'.
                .SourceFormat = Me.UserFormat.Text.Substring(0, Me.UserFormat.Text.IndexOf("-"))
                .SourceParameter = Me.UserFormat.Text.Substring(Me.UserFormat.Text.IndexOf("-") + 1)
                ' With no files listed this is ReDim (-1), which leaves an empty array rather than
                ' Nothing.
                ReDim .SourceFiles(Me.FilesToProcess.Items.Count - 1)
                For i = 0 To Me.FilesToProcess.Items.Count - 1
                    .SourceFiles(i) = Me.FilesToProcess.Items.Item(i)
                Next i

                ' The main form's working node list is cleared and repopulated by calling its
                ' handler with its Get_Nodes control as sender, so it reflects the edited dataset.
                tarpGlobals.MainForm.Working_Node_List.Items.Clear()
                tarpGlobals.MainForm.PopulateWorkingNodeList(tarpGlobals.MainForm.Get_Nodes, New System.EventArgs)
            End With

            'Timestep processing constants
            .ProcessAllTimesteps = Me.ProcessAllTimesteps.Checked
            ' When all time steps are processed, the start and end text are blanked. Otherwise the
            ' trimmed box values are saved.
            If .ProcessAllTimesteps Then
                .StartTime = ""
                .EndTime = ""
            Else
                .StartTime = Me.StartTime.Text.Trim
                .EndTime = Me.EndTime.Text.Trim
            End If

        End With

    End Sub

    ''' <summary>
    ''' Invoked directly from UserFileBrowse_Click and AddUser_Click after their dialogs close. It
    ''' enforces the demo-mode file rule, checks that the chosen file exists, guesses the format
    ''' from the dataset's source file header, reloads its time steps and rebuilds both time-step
    ''' lists. Errors jump to Err_Renamed, which closes the reader and reports the error.
    ''' </summary>
    Private Sub UserFilename_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Dim FSO As New FSO2

        On Error GoTo Err_Renamed

        Dim NoMatch As Byte
        Dim i As Integer
        Dim InString As String

        If Me.Initializing Then Exit Sub

        ' In demo mode the dialog is reopened until the user picks one of the two sample files
        ' with one of its exact expected byte sizes. Choosing nothing (an empty name) leaves the
        ' routine.
        If Not ValidLicense Then
            With FileOpen
                Dim GoodFile As Boolean = False
                Do Until GoodFile
                    Select Case .FileName.ToUpper
                        Case ""
                            Exit Sub
                        ' Paths are compared in upper case, so the letter case of the chosen path
                        ' does not matter.
                        Case (AppPath & "\Samples\sample_heatmap.out").ToUpper
                            If FSO.FileExists(AppPath & "\Samples\sample_heatmap.out") AndAlso FSO.GetFile(AppPath & "\Samples\sample_heatmap.out").Size = 4419676 Then GoodFile = True
                            If FSO.FileExists(AppPath & "\Samples\sample_heatmap.out") AndAlso FSO.GetFile(AppPath & "\Samples\sample_heatmap.out").Size = 5073349 Then GoodFile = True 'Updated to handle smaller heatmap sample
                        Case (AppPath & "\Samples\sample_heatmap.inp").ToUpper
                            If FSO.FileExists(AppPath & "\Samples\sample_heatmap.inp") AndAlso FSO.GetFile(AppPath & "\Samples\sample_heatmap.inp").Size = 55771 Then GoodFile = True
                            If FSO.FileExists(AppPath & "\Samples\sample_heatmap.inp") AndAlso FSO.GetFile(AppPath & "\Samples\sample_heatmap.inp").Size = 55789 Then GoodFile = True 'Updated to handle smaller heatmap sample
                        Case Else
                    End Select
                    If GoodFile Then Exit Do
                    MsgBox("Only sample files may be opened in Demo Mode..Please select a TARP sample file")
                    .FileName = ""
                    .RestoreDirectory = False
                    .InitialDirectory = AppPath & "\Samples"
                    .ShowDialog()
                Loop
            End With
        End If

        'Check to see if the selected filename contains an entry in the DataSetCollection
        'If Yes then use parameter settings
        'If No then use the preferences

        Dim Is_Volatile As Boolean = True

        ' The existence check uses the dialog's file name, while everything after it works on
        ' CurrentDataSet.SourceFile.
        If Not FSO.FileExists(FileOpen.FileName) Then
            MsgBox("File " & FileOpen.FileName & " not found.  Please select files using FileOpen button.")

            Exit Sub
        End If
        ' With no source file recorded on the dataset, nothing is detected or reloaded.
        If CurrentDataSet.SourceFile = "" Then
            Exit Sub
        Else
            Is_Volatile = True
        End If

        Dim CurrentFile As Common.StreamReaderPlus = OpenStreamReader(CurrentDataSet.SourceFile, True, True, True)
        NoMatch = 1
        Do
            InString = CurrentFile.ReadLine
            ' A banner test fires only when SourceFormat does not already match the pattern
            ' written beside it, so a dataset already set to that family keeps its current
            ' setting.
            If InString Like "*EUROPEAN  SPACE  AGENCY*" And Not CurrentDataSet.SourceFormat Like "ESA*" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "ESABLK"
                CurrentDataSet.SourceParameter = "T"
                Exit Do
            ElseIf Trim(InString) Like "*'85 (SINDA '85)*" And Not (CurrentDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDataSet.SourceFormat Like "FLUINT*") Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "C&R_OUT"
                CurrentDataSet.SourceParameter = "T"
                Exit Do
            ElseIf Trim(InString) Like "*Cullimore and Ring Technologies, Inc.*" And Not (CurrentDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDataSet.SourceFormat Like "FLUINT*") Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "C&R_OUT"
                CurrentDataSet.SourceParameter = "T"
                Exit Do
            ElseIf InString Like "*J.D.GASKI SINDA/G*" And Not CurrentDataSet.SourceFormat Like "SINDA/G*" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "SINDA/G"
                CurrentDataSet.SourceParameter = "T"
                Exit Do
            ElseIf Trim(InString) Like "-99999*" And Not CurrentDataSet.SourceFormat Like "TMG*" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "TMG"
                CurrentDataSet.SourceParameter = "T"
                Exit Do
            ElseIf Trim(InString) Like "Options for run:*" And Not (CurrentDataSet.SourceFormat Like "TMG-G*" Or CurrentDataSet.SourceFormat Like "TMG-Q REPF*") Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "TMG"
                CurrentDataSet.SourceParameter = "G"
                Exit Do
            ElseIf Trim(InString) Like "TAK*" And Not CurrentDataSet.SourceFormat Like "TAK-*" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "TAK"
                CurrentDataSet.SourceParameter = "T"
                Exit Do
            ElseIf Trim(InString) = "C ***************** HEATRATE ARRAY DATA *****************" And Not CurrentDataSet.SourceFormat Like "TSS-*" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "TSS"
                CurrentDataSet.SourceParameter = "Q"
                Exit Do
            ElseIf Trim(InString) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not CurrentDataSet.SourceFormat Like "DESKTOP-*" Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                CurrentDataSet.SourceFormat = "DESKTOP"
                CurrentDataSet.SourceParameter = "Q"
                Exit Do
            End If
            NoMatch = NoMatch + 1
        Loop Until NoMatch = 101
        CurrentFile.Close()
        ' Only a detected format changes the displayed text. Setting it can raise
        ' UserFormat_SelectedIndexChanged, which rebuilds the unit lists.
        If Not NoMatch = 101 Then UserFormat.Text = CurrentDataSet.SourceFormat & "-" & CurrentDataSet.SourceParameter
        If Is_Volatile = False Then
            Exit Sub
        End If

        ' Before reloading, every cycle index and SS index is reset to -1, and the step and
        ' selection arrays are cut to a single element, so results from the previous file cannot
        ' mix with the new one.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) = 0 Or Not Trim(CurrentDataSet.SourceFile) = "" And FSO.FileExists(CurrentDataSet.SourceFile) Then
            tarpGlobals.IsRunning = True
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
                Call .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, False, "", Nothing)
            End With
            tarpGlobals.IsRunning = False
        End If

        tarpGlobals.MainForm.Working_Node_List.Items.Clear()

        ' Rows are rebuilt with the same time conversion used in the Load handler.
        If CurrentDataSet.TimeSteps.GetUpperBound(0) <> 0 Or CurrentDataSet.NoTimesteps > 0 Then
            Timestep_List.Items.Clear()
            Last_Orbit_Definition.Items.Clear()
            For i = 0 To CurrentDataSet.NoTimesteps - 1
                With CurrentDataSet
                    If Not IsNumericPlus(.TimeSteps(i)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(i))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                End With
                ' A selection array of one element (just reset) means no saved selection, so every
                ' row is selected for output.
                If CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) = 0 Then
                    Timestep_List.SetSelected(i, True)
                Else
                    Timestep_List.SetSelected(i, CurrentDataSet.OutputTimeStepsBool(i))
                End If
                If i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd Then
                    If Timestep_List.GetSelected(i) Then
                        Last_Orbit_Definition.SetSelected(i, True)
                    End If
                End If
            Next i
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

        Exit Sub

' Closes the reader if one was opened. Error 76 and error 55 get specific messages, and any other
' error shows its description.
Err_Renamed:
        If Not IsNothing(CurrentFile) Then CurrentFile.Close()
        If Err.Number = 76 Then
            MsgBox("Path not Found..Unable to load nodes into Filter Listbox..")
        ElseIf Err.Number = 55 Then
            MsgBox("File already open..Unable to load nodes into Filter Listbox..")
        Else
            MsgBox("Error in DataSetProperties.UserFilename.TextChanged" & vbCrLf & Err.Description & vbCrLf & "Please contact Sample Software Ltd at support@samplesoft.example")
        End If
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Shows the file dialog, runs format detection, then searches the chosen file's folder and all
    ''' subfolders for names matching PatternStr. For example, "*.out, *.csv" loses its spaces and
    ''' splits into {"*.out","*.csv"}. Results are listed relative to that folder.
    ''' </summary>
    Private Sub UserFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFileBrowse.Click
        With Me.FileOpen
            .Title = "Please Select Any File in Folder to Search..."
            .ShowDialog()
        End With
        UserFilename_TextChanged(sender, e)
        Dim FilePath As String = Me.FileOpen.FileName
        If IsNothing(FilePath) Then Exit Sub
        If FilePath.Trim = "" Then
            Exit Sub
        End If
        ' Cancelling the dialog leaves an empty name, and the routine exits before searching.
        Dim directoryname As String = FileIO.FileSystem.GetParentPath(FilePath)

        Dim files As Object = FileIO.FileSystem.GetFiles(directoryname, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, Me.PatternStr.Text.Replace(" ", "").Split(","c))

        ' The trailing backslash matters, because AddSelected_Click joins DirectoryStr and a
        ' listed relative name directly.
        Me.DirectoryStr.Text = directoryname & "\"

        Dim i As Integer
        AvailableFile_List.Items.Clear()
        For i = 0 To files.count - 1
            ' Removing the folder plus "\" turns "C:\data\sub\a.out" under "C:\data" into
            ' "sub\a.out".
            AvailableFile_List.Items.Add(files(i).replace(directoryname & "\", ""))
        Next
    End Sub


    ''' <summary>
    ''' Rebuilds the unit lists for the chosen parameter. It first stores the split format and
    ''' parameter. Outside initialization it resets the unit indices to preference defaults, and it
    ''' always fills the lists from a ConversionUnits row (1 temperature, 2 heat, 3 area, 4
    ''' conductance, 5 capacitance). Finally it reapplies the stored indices.
    ''' </summary>
    Public Sub UserFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFormat.SelectedIndexChanged
        Dim i, j As Integer

        Param1_From.Items.Clear()
        Param1_To.Items.Clear()
        Param2_From.Items.Clear()
        Param2_To.Items.Clear()

        Val_Conversion2.Visible = False
        Param2_From.Visible = False
        Param2_To.Visible = False

        With CurrentDataSet
            ' InStr is 1-based. For "TMG-Q" the '-' is at 4, so Mid(…, 1, 3) = "TMG" and Mid(…, 5)
            ' = "Q".
            .SourceFormat = Mid(UserFormat.Text, 1, InStr(1, UserFormat.Text, "-", CompareMethod.Text) - 1)
            .SourceParameter = Mid(UserFormat.Text, InStr(1, UserFormat.Text, "-", CompareMethod.Text) + 1)
        End With

        'Code to skip upon initialization
        If Me.Initializing = False Then
            With CurrentDataSet
                ' During initialization the dataset's saved unit indices are kept. A user choice
                ' instead resets from and to to the same preference default, so no conversion
                ' applies until the user picks different units. Parameters not listed leave the
                ' indices unchanged.
                Select Case .SourceParameter
                    Case "T"
                        .ConvertParam1From = tarpSession.tarpPreference.DefaultTempUnits
                        .ConvertParam1To = tarpSession.tarpPreference.DefaultTempUnits
                        ' -1 marks the second unit pair as not used for this parameter.
                        .ConvertParam2From = -1
                        .ConvertParam2To = -1
                    Case "Q", "QS", "QA", "QE", "QI", "QR", "F", "QS""", "QA""", "QE"""
                        .ConvertParam1From = tarpSession.tarpPreference.DefaultHeatUnits
                        .ConvertParam1To = tarpSession.tarpPreference.DefaultHeatUnits
                        .ConvertParam2From = -1
                        .ConvertParam2To = -1
                    ' Q" is the only heat parameter that also carries an area unit pair.
                    Case "Q""" 'TSS Format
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
                End Select
            End With
        End If

        With CurrentDataSet
            Select Case .SourceParameter
                Case "T"
                    Me.Val_Conversion1.Text = "Temperature"
                    j = 1
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If Not IsNothing(.ConversionUnits(j, i)) Then
                            ' A unit whose first character is '?' (code 63) has it replaced by the
                            ' degree sign. This rewrites the entry inside ConversionUnits itself,
                            ' so the fix persists.
                            If Asc(.ConversionUnits(j, i).Substring(0, 1)) = 63 Then .ConversionUnits(j, i) = "°" & .ConversionUnits(j, i).Substring(1)
                        End If
                        If Not .ConversionUnits(j, i) = "" Then
                            Param1_From.Items.Add(.ConversionUnits(j, i))
                            Param1_To.Items.Add(.ConversionUnits(j, i))
                        End If
                    Next
                Case "Q", "QS", "QA", "QE", "QR", "QI", "Q""", "QS""", "QA""", "QE"""
                    Me.Val_Conversion1.Text = "Heat Load"
                    j = 2
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If Not .ConversionUnits(j, i) = "" Then
                            Param1_From.Items.Add(.ConversionUnits(j, i))
                            Param1_To.Items.Add(.ConversionUnits(j, i))
                        End If
                    Next
                    ' Only Q" shows and fills the second (area) unit pair. The other heat
                    ' parameters leave it hidden.
                    If CurrentDataSet.SourceParameter = "Q""" Then
                        'TSS Format
                        Me.Val_Conversion2.Text = "Area"
                        Me.Val_Conversion2.Visible = True
                        Param2_From.Visible = True
                        Param2_To.Visible = True
                        j = 3
                        For i = 0 To UBound(.ConversionUnits, 2)
                            If Not .ConversionUnits(j, i) = "" Then
                                Param2_From.Items.Add(.ConversionUnits(j, i))
                                Param2_To.Items.Add(.ConversionUnits(j, i))
                            End If
                        Next
                    End If
                ' Conductance parameters use row 4 for the first pair and the area row 3 for the
                ' second, labelled as radiative.
                Case "G", "GL", "GR"
                    Me.Val_Conversion1.Text = "Lin Cond."
                    j = 4
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If Not .ConversionUnits(j, i) = "" Then
                            Param1_From.Items.Add(.ConversionUnits(j, i))
                            Param1_To.Items.Add(.ConversionUnits(j, i))
                        End If
                    Next
                    Me.Val_Conversion2.Text = "Rad Cond. (Area)"
                    Me.Val_Conversion2.Visible = True
                    Param2_From.Visible = True
                    Param2_To.Visible = True
                    j = 3
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If Not .ConversionUnits(j, i) = "" Then
                            Param2_From.Items.Add(.ConversionUnits(j, i))
                            Param2_To.Items.Add(.ConversionUnits(j, i))
                        End If
                    Next
                Case "C"
                    Me.Val_Conversion1.Text = "Capacitance"
                    Me.Val_Conversion2.Text = ""
                    j = 5
                    For i = 0 To UBound(.ConversionUnits, 2)
                        If Not .ConversionUnits(j, i) = "" Then
                            Param1_From.Items.Add(.ConversionUnits(j, i))
                            Param1_To.Items.Add(.ConversionUnits(j, i))
                        End If
                    Next
                Case Else
            End Select
            ' A non-zero item count converts to True. A stored index of -1 clears the selection,
            ' and an index past the list end raises an error.
            If Param1_From.Items.Count Then Param1_From.SelectedIndex = .ConvertParam1From
            If Param1_To.Items.Count Then Param1_To.SelectedIndex = .ConvertParam1To
            If Param2_From.Items.Count Then Param2_From.SelectedIndex = .ConvertParam2From
            If Param2_To.Items.Count Then Param2_To.SelectedIndex = .ConvertParam2To
        End With

    End Sub

    ''' <summary>
    ''' Rejects names containing ':', '\' or '*' and names already used, ignoring case, by another
    ''' dataset, a plot, a table or a graphical table. On rejection the box reverts to the dataset's
    ''' current name and Cancel keeps focus. On acceptance the name is written to the dataset and to
    ''' TARP.DefInstance.
    ''' </summary>
    Private Sub UserSheetName_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles UserSheetName.Validating
        ' The Cancel flag is collected locally and written back once, at Finished.
        Dim Cancel As Boolean = eventArgs.Cancel
        ' Validation is skipped while controls are being filled.
        If Me.Initializing Then Exit Sub
        Dim index As Integer
        Dim htext As String
        htext = Me.UserSheetName.Text
        If InStr(1, htext, ":") Then
            MsgBox("Character "":"" is not allowed in Sheet names or Group/Parameter names")
            Me.UserSheetName.Text = CurrentDataSet.SheetName
            Cancel = True
            GoTo Finished
        End If
        If InStr(1, htext, "\") Then
            MsgBox("Character ""\"" is not allowed in Sheet names or Group/Parameter names")
            Me.UserSheetName.Text = CurrentDataSet.SheetName
            Cancel = True
            GoTo Finished
        End If
        If InStr(1, htext, "*") Then
            MsgBox("Character ""*"" is not allowed in Sheet names or Group/Parameter names")
            Me.UserSheetName.Text = CurrentDataSet.SheetName
            Cancel = True
            GoTo Finished

        End If


        For index = 0 To tarpSession.tarpDataSets.Count - 1
            ' The dataset's own original name is exempt. For example, if CurrentSheetName is
            ' "Run1", typing "RUN1" passes, but "Run2" is rejected when another dataset already
            ' uses it.
            If tarpSession.tarpDataSets.Item(index).SheetName.ToUpper = htext.ToUpper And tarpSession.tarpDataSets.Item(index).SheetName.ToUpper <> CurrentSheetName.ToUpper Then
                MsgBox(Me.UserSheetName.Text & " is already in use as a DataSet")
                Me.UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo Finished
            End If
        Next index
        ' Plots, tables and graphical tables have no exemption, so any case-insensitive match with
        ' one of them is rejected.
        For index = 0 To tarpSession.tarpPlots.Count - 1
            If tarpSession.tarpPlots.Item(index).SheetName.ToUpper = htext.ToUpper Then
                MsgBox(Me.UserSheetName.Text & " is already in use as a Plot")
                Me.UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo Finished
            End If
        Next index
        For index = 0 To tarpSession.tarpTables.Count - 1
            If tarpSession.tarpTables.Item(index).SheetName.ToUpper = htext.ToUpper Then
                MsgBox(Me.UserSheetName.Text & " is already in use as a Table")
                Me.UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo Finished
            End If
        Next index
        For index = 0 To tarpSession.tarpGraphicalTables.Count - 1
            If tarpSession.tarpGraphicalTables.Item(index).SheetName.ToUpper = htext.ToUpper Then
                MsgBox(Me.UserSheetName.Text & " is already in use as a GraphicalTable")
                Me.UserSheetName.Text = CurrentDataSet.SheetName
                Cancel = True
                GoTo Finished
            End If
        Next index
        ' Reached only after every check passed, and it stores the typed text as entered.
        CurrentDataSet.SheetName = Me.UserSheetName.Text
        TARP.DefInstance.UserSheetName.Text = Me.UserSheetName.Text

Finished:
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Pressing Enter reruns the file search with the current patterns. Nothing happens until
    ''' DirectoryStr has been set, normally by the browse button.
    ''' </summary>
    Private Sub PatternStr_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PatternStr.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Enter Then
            Dim directoryname As String = Me.DirectoryStr.Text
            If directoryname = "" Then Exit Sub
            Dim i As Integer
            Dim files As Object
            Dim txt As String = Me.PatternStr.Text.Replace(" ", "")
            files = FileIO.FileSystem.GetFiles(directoryname, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, txt.Split(","c))
            AvailableFile_List.Items.Clear()
            For i = 0 To files.count - 1
                ' DirectoryStr already ends with "\", so removing it leaves names without a
                ' leading backslash, the same form the browse button produces.
                AvailableFile_List.Items.Add(files(i).replace(directoryname, ""))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Repeats the Enter-key search whenever the pattern box loses focus, so edited patterns apply
    ''' without pressing Enter.
    ''' </summary>
    Private Sub PatternStr_lostfocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PatternStr.LostFocus
        Dim directoryname As String = Me.DirectoryStr.Text
        If directoryname = "" Then Exit Sub
        Dim i As Integer
        Dim files As Object
        Dim txt As String = Me.PatternStr.Text.Replace(" ", "")
        files = FileIO.FileSystem.GetFiles(directoryname, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, txt.Split(","c))
        AvailableFile_List.Items.Clear()
        For i = 0 To files.count - 1
            AvailableFile_List.Items.Add(files(i).replace(directoryname, ""))
        Next
    End Sub
    ''' <summary>
    ''' Appends the selected relative names as full paths. The first entry in FilesToProcess is
    ''' treated as the dataset's source file. When it differs from the recorded one, the format is
    ''' detected again and the time steps are reloaded, as in UserFilename_TextChanged.
    ''' </summary>
    Private Sub AddSelected_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSelected.Click
        Dim i As Integer

        For i = 0 To AvailableFile_List.SelectedItems.Count - 1
            FilesToProcess.Items.Add(DirectoryStr.Text & AvailableFile_List.SelectedItems(i))
        Next
        ' An empty list, or a first entry that is Nothing, leaves the dataset untouched.
        If FilesToProcess.Items.Count = 0 OrElse IsNothing(FilesToProcess.Items.Item(0)) Then Exit Sub

        ' The check compares only the first entry, so adding more files after it never triggers a
        ' reload.
        If CurrentDataSet.SourceFile <> FilesToProcess.Items.Item(0) Then
            CurrentDataSet.SourceFile = CStr(FilesToProcess.Items.Item(0))

            Dim CurrentFile As Common.StreamReaderPlus = OpenStreamReader(CurrentDataSet.SourceFile, True, True, True)
            Dim InString As String
            Dim NoMatch As Integer

            ' Same header scan as in UserFilename_TextChanged: at most 100 lines, and the first
            ' banner match wins.
            NoMatch = 1
            Do
                InString = CurrentFile.ReadLine
                If InString Like "*EUROPEAN  SPACE  AGENCY*" And Not CurrentDataSet.SourceFormat Like "ESA*" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "ESABLK"
                    CurrentDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(InString) Like "*'85 (SINDA '85)*" And Not (CurrentDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDataSet.SourceFormat Like "FLUINT*") Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "C&R_OUT"
                    CurrentDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(InString) Like "*Cullimore and Ring Technologies, Inc.*" And Not (CurrentDataSet.SourceFormat Like "C&R_OUT*" Or CurrentDataSet.SourceFormat Like "FLUINT*") Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "C&R_OUT"
                    CurrentDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf InString Like "*J.D.GASKI SINDA/G*" And Not CurrentDataSet.SourceFormat Like "SINDA/G*" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "SINDA/G"
                    CurrentDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(InString) Like "-99999*" And Not CurrentDataSet.SourceFormat Like "TMG*" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "TMG"
                    CurrentDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(InString) Like "Options for run:*" And Not (CurrentDataSet.SourceFormat Like "TMG-G*" Or CurrentDataSet.SourceFormat Like "TMG-Q REPF*") Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "TMG"
                    CurrentDataSet.SourceParameter = "G"
                    Exit Do
                ElseIf Trim(InString) Like "TAK*" And Not CurrentDataSet.SourceFormat Like "TAK-*" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "TAK"
                    CurrentDataSet.SourceParameter = "T"
                    Exit Do
                ElseIf Trim(InString) = "C ***************** HEATRATE ARRAY DATA *****************" And Not CurrentDataSet.SourceFormat Like "TSS-*" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "TSS"
                    CurrentDataSet.SourceParameter = "Q"
                    Exit Do
                ElseIf Trim(InString) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not CurrentDataSet.SourceFormat Like "DESKTOP-*" Then
                    'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.SourceFormat. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    CurrentDataSet.SourceFormat = "DESKTOP"
                    CurrentDataSet.SourceParameter = "Q"
                    Exit Do
                End If
                NoMatch = NoMatch + 1
            Loop Until NoMatch = 101
            CurrentFile.Close()
            If Not NoMatch = 101 Then UserFormat.Text = CurrentDataSet.SourceFormat & "-" & CurrentDataSet.SourceParameter

            ' All cycle and SS indices are reset and the arrays cut to one element before
            ' reloading, so the new file's steps replace the old ones completely.
            If CurrentDataSet.TimeSteps.GetUpperBound(0) = 0 Or Not Trim(CurrentDataSet.SourceFile) = "" And FileIO.FileSystem.FileExists(CurrentDataSet.SourceFile) Then
                tarpGlobals.IsRunning = True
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
                    Call .GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, False, "", Nothing)
                End With
                tarpGlobals.IsRunning = False
            End If

            tarpGlobals.MainForm.Working_Node_List.Items.Clear()

            If CurrentDataSet.TimeSteps.GetUpperBound(0) <> 0 Or CurrentDataSet.NoTimesteps > 0 Then
                Timestep_List.Items.Clear()
                Last_Orbit_Definition.Items.Clear()
                For i = 0 To CurrentDataSet.NoTimesteps - 1
                    With CurrentDataSet
                        If Not IsNumericPlus(.TimeSteps(i)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                            Timestep_List.Items.Add(.TimeSteps(i))
                            Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                        Else
                            Timestep_List.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                            Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        End If
                    End With
                    ' A one-element selection array means no saved selection, so all rows start
                    ' selected.
                    If CurrentDataSet.OutputTimeStepsBool.GetUpperBound(0) = 0 Then
                        Timestep_List.SetSelected(i, True)
                    Else
                        Timestep_List.SetSelected(i, CurrentDataSet.OutputTimeStepsBool(i))
                    End If
                    If i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(i) Then
                        Last_Orbit_Definition.SetSelected(i, True)
                    End If
                Next i
            End If
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Else
            'Do nothing if CurrentDataSet.SourceFile hasn't changed
        End If

    End Sub

    ''' <summary>
    ''' Shows the file dialog, runs format detection on the dataset's current source file, then
    ''' appends the chosen path to the list of files to process.
    ''' </summary>
    Private Sub AddUser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddUser.Click
        With Me.FileOpen
            .Title = "Please Select Output File"
            .ShowDialog()
            UserFilename_TextChanged(sender, e)
            If Not IsNothing(.FileName) Then
                FilesToProcess.Items.Add(.FileName)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Handles both time unit boxes. It records which index changed, then rebuilds both time-step
    ''' lists with the new conversion factor while keeping the saved selections and last-cycle
    ''' marks.
    ''' </summary>
    Private Sub Time_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Time_From.SelectedIndexChanged, Time_To.SelectedIndexChanged
        Dim i As Integer
        If Me.Initializing Then Exit Sub

        ' The box is identified by its Name through late binding, which Option Strict Off allows.
        If eventSender.Name = "Time_From" Then
            CurrentDataSet.ConvertTimeFrom = Time_From.SelectedIndex
        ElseIf eventSender.Name = "Time_To" Then
            CurrentDataSet.ConvertTimeTo = Time_To.SelectedIndex
        End If

        With CurrentDataSet
            If Not IsNothing(CurrentDataSet.TimeSteps) Then
                Timestep_List.Items.Clear()
                Last_Orbit_Definition.Items.Clear()
                For i = 0 To CurrentDataSet.NoTimesteps - 1
                    If Not IsNumericPlus(.TimeSteps(i)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object .TimeSteps(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Timestep_List.Items.Add(.TimeSteps(i))
                        'UPGRADE_WARNING: Couldn't resolve default property of object .TimeSteps(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        'UPGRADE_WARNING: Couldn't resolve default property of object .TimeSteps(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object .ConvertTimeTo. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object .ConvertTimeFrom. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                    If i = .NoTimesteps And .OutputTimeStepsBool.GetUpperBound(0) <> 0 Then
                        If .OutputTimeStepsBool(i) = False Then Timestep_List.SetSelected(i, False)
                    End If
                    ' A one-element selection array selects every row. A longer array supplies
                    ' each row's flag, and rows past its end are left as they are.
                    If .OutputTimeStepsBool.GetUpperBound(0) = 0 Then
                        Timestep_List.SetSelected(i, True)
                    ElseIf i <= .OutputTimeStepsBool.GetUpperBound(0) Then
                        Timestep_List.SetSelected(i, .OutputTimeStepsBool(i))
                    End If
                    ' Rows are marked in the last-cycle list only inside the stored range and only
                    ' while also selected for output.
                    If i >= .LastCycleStart And i <= .LastCycleEnd And Timestep_List.GetSelected(i) Then
                        Last_Orbit_Definition.SetSelected(i, True)
                    End If
                Next i
            End If
        End With

    End Sub
    ''' <summary>
    ''' Outside initialization, each unit box stores its SelectedIndex directly. The Param2 boxes
    ''' have extra handling when their first item is "N/A".
    ''' </summary>
    Private Sub Param1_From_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param1_From.SelectedIndexChanged
        If Me.Initializing Then Exit Sub

        CurrentDataSet.ConvertParam1From = Param1_From.SelectedIndex
    End Sub
    Private Sub Param1_To_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param1_To.SelectedIndexChanged

        If Me.Initializing Then Exit Sub
        CurrentDataSet.ConvertParam1To = Param1_To.SelectedIndex
    End Sub
    Private Sub Param2_From_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param2_From.SelectedIndexChanged
        If Me.Initializing Then Exit Sub

        ' When the first item is "N/A", list positions are one ahead of unit indices. For example,
        ' picking position 3 stores 2. Picking "N/A" (position 0) stores -1, sets the to-unit to
        ' -1 and disables the to-box.
        If VB6.GetItemString(Param2_From, 0) = "N/A" Then
            CurrentDataSet.ConvertParam2From = Param2_From.SelectedIndex - 1
            If Param2_From.SelectedIndex = 0 Then
                'UPGRADE_WARNING: Couldn't resolve default property of object CurrentDataSet.ConvertParam2To. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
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
        If Me.Initializing Then Exit Sub

        CurrentDataSet.ConvertParam2To = Param2_To.SelectedIndex
    End Sub
    ''' <summary>
    ''' When True, TimeStep_List_SelectedIndexChanged returns immediately.
    ''' </summary>
    Public Pattern As Boolean = False
    ''' <summary>
    ''' Keeps OutputTimeStepsBool in step with the output selection and redraws the last-cycle list.
    ''' It acts only when the list holds exactly NoTimesteps rows, so while rows are added one at a
    ''' time elsewhere it does nothing until the last row is present.
    ''' </summary>
    Private Sub TimeStep_List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timestep_List.SelectedIndexChanged
        Dim i As Integer
        If Pattern Then Exit Sub
        With CurrentDataSet
            'Automatically assume time steps are selected/unselected in groups
            'i.e. only outputting the last few cycles only

            If .NoTimesteps = Timestep_List.Items.Count Then

                Last_Orbit_Definition.Items.Clear()

                ' A fresh array of exactly NoTimesteps entries replaces the stored one.
                Dim OutputTimeStepsBool(.NoTimesteps - 1) As Boolean
                For i = 0 To .NoTimesteps - 1
                    OutputTimeStepsBool(i) = Timestep_List.GetSelected(i)
                    With CurrentDataSet
                        If Not IsNumericPlus(.TimeSteps(i)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object .TimeSteps(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            Last_Orbit_Definition.Items.Add(.TimeSteps(i))
                        Else
                            Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(i)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        End If
                    End With
                    ' LastCycleStart and LastCycleEnd are not changed here. A row deselected for
                    ' output simply loses its last-cycle mark.
                    If i >= CurrentDataSet.LastCycleStart And i <= CurrentDataSet.LastCycleEnd And Timestep_List.GetSelected(i) Then
                        Last_Orbit_Definition.SetSelected(i, True)
                    End If
                Next i
                ' CopyArray gives the dataset its own copy of the local array.
                CurrentDataSet.OutputTimeStepsBool = VB6.CopyArray(OutputTimeStepsBool)
                ' Scrolls the last-cycle list to the same top row as the time-step list.
                Last_Orbit_Definition.TopIndex = Timestep_List.TopIndex
            End If
        End With
    End Sub

    ''' <summary>
    ''' On leaving the last-cycle list, marks on rows not selected for output are dropped. The first
    ''' and last remaining marks then become LastCycleStart and LastCycleEnd. For example, marks on
    ''' 3, 4 and 8 give 3 to 8. With no marks, the stored range is left unchanged.
    ''' </summary>
    Private Sub Last_Orbit_Definition_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Last_Orbit_Definition.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim i, BeginI, EndI As Integer
        BeginI = -1
        EndI = -1
        With CurrentDataSet

            For i = 0 To Last_Orbit_Definition.Items.Count - 1
                Last_Orbit_Definition.SetSelected(i, Last_Orbit_Definition.GetSelected(i) And Timestep_List.GetSelected(i))
                If Last_Orbit_Definition.GetSelected(i) Then
                    If BeginI = -1 Then BeginI = i
                    EndI = i
                End If
            Next
            If Not BeginI = -1 Then
                CurrentDataSet.LastCycleStart = BeginI
            End If
            If Not EndI = -1 Then
                CurrentDataSet.LastCycleEnd = EndI
            End If
        End With

        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Undoes any last-cycle mark placed on a row that is not selected for output, so the
    ''' last-cycle selection stays a subset of the output selection.
    ''' </summary>
    Private Sub Last_Orbit_Definition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Last_Orbit_Definition.SelectedIndexChanged
        Dim i As Integer
        With CurrentDataSet
            For i = 0 To Last_Orbit_Definition.Items.Count - 1
                If Last_Orbit_Definition.GetSelected(i) And Not Timestep_List.GetSelected(i) Then
                    Last_Orbit_Definition.SetSelected(i, False)
                End If
            Next
        End With
    End Sub

    ''' <summary>
    ''' Checking Referenced_Nodes_Only disables Filter_Output. Indeterminate counts as checked
    ''' because any non-zero CheckState converts to True.
    ''' </summary>
    Private Sub Referenced_Nodes_Only_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Referenced_Nodes_Only.CheckStateChanged
        Filter_Output.Enabled = Not CBool(Referenced_Nodes_Only.CheckState)

    End Sub

    Private Sub Filter_Output_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Filter_Output.CheckStateChanged
        ' After the update, see if we are checked and decide if we need to
        ' Referenced the check box 
        Referenced_Nodes_Only.Enabled = Not CBool(Filter_Output.CheckState)
        ' Filter_Criteria is editable only while Filter_Output is checked. The CheckState converts
        ' to Boolean, so Unchecked (0) disables it.
        Filter_Criteria.Enabled = Filter_Output.CheckState
    End Sub

    ''' <summary>
    ''' The start and end time boxes and their labels are enabled only while ProcessAllTimesteps is
    ''' unchecked.
    ''' </summary>
    Private Sub ProcessAllTimesteps_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessAllTimesteps.CheckedChanged
        If Me.ProcessAllTimesteps.Checked Then
            Me.lblStartTime.Enabled = False
            Me.StartTime.Enabled = False
            Me.lblEndTime.Enabled = False
            Me.EndTime.Enabled = False
        Else
            Me.lblStartTime.Enabled = True
            Me.StartTime.Enabled = True
            Me.lblEndTime.Enabled = True
            Me.EndTime.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Delete removes the selected file from the list. Removing the first entry changes which file
    ''' AddSelected_Click compares against the recorded source the next time files are added.
    ''' </summary>
    Private Sub FilesToProcess_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles FilesToProcess.KeyUp
        If e.KeyCode = Windows.Forms.Keys.Delete Then
            If Me.FilesToProcess.SelectedIndex >= 0 Then
                Me.FilesToProcess.Items.RemoveAt(Me.FilesToProcess.SelectedIndex)
            End If
        End If
    End Sub
End Class
End Namespace
