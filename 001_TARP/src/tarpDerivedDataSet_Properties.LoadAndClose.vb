' Loads a derived data set's settings into this properties form when it opens and writes the
' edited settings back when it closes. On load, the form sizes itself to its controls and fills
' the time unit and source format lists. It turns on and saves any format preference the data
' set's source needs, copies the data set's fields into the controls, and reads timesteps from
' source file A when none are held. On close, the control values go back into
' CurrentDerivedDataSet, the output timestep arrays and last cycle bounds are rebuilt from the
' list selections, and the main form's working node list is refilled.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Friend Class tarpDerivedDataSet_Properties
    Inherits System.Windows.Forms.Form

    #Region "Upgrade Support "
	''' <summary>
	''' Returns the shared form, building a new one around a new derived data set and the session
	''' preferences when none is held or the held one is disposed. m_InitializingDefInstance is True
	''' only while that constructor runs. Setting the property replaces the held form as given.
	''' </summary>
	Public Shared Property DefInstance() As TARP.tarpDerivedDataSet_Properties
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New tarpDerivedDataSet_Properties(New tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet, tarpSession.tarpPreferences)
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
    #End Region
    ''' <summary>
    ''' Initializing stays True from here to the last line of this handler, so code that reads it
    ''' sees True while the controls are being filled.
    ''' </summary>
    Private Sub tarpDataSet_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim FSO As New Common.FSO2

        Initializing = True
        ' In heat map or compare heat map mode the sheet name cannot be edited. The filter and
        ' transpose controls are disabled for the same modes near the end of this handler.
        If (tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap) Then UserSheetName.Enabled = False
        Dim I As Integer
        Dim FormHeight As Long
        Dim FormWidth As Long
        Dim ProgressBar_Present As Boolean = False
        Dim ProgressBar_Object As ProgressBar = Nothing
        Dim StatusBar_Present As Boolean = False
        Dim StatusBar_Object As StatusBar = Nothing
        Dim ToolBar_Present As Boolean = False
        Dim ToolBar_Object As ToolBar = Nothing
        Dim Menu_Present As Boolean = False
        Dim Menu_Object As MainMenu = Nothing

        FormHeight = 0
        FormWidth = 0
        ' Finds the furthest bottom and right edges of ordinary controls, leaving out progress,
        ' tool and status bars, main menus and the control named Menu_line. Matching uses the
        ' type's short name, so a subclass with another name counts as an ordinary control.
        For I = 0 To Me.Controls.Count - 1
            If Me.Controls(I).GetType.Name = "ProgressBar" Or Me.Controls(I).GetType.Name = "ToolBar" Or Me.Controls(I).GetType.Name = "StatusBar" Or Me.Controls(I).GetType.Name = "MainMenu" Then
                If Me.Controls(I).GetType.Name = "ProgressBar" Then
                    ProgressBar_Object = CType(Me.Controls(I), ProgressBar)
                    ProgressBar_Present = True  'The last ProgressBar object on the form is used
                End If
                If Me.Controls(I).GetType.Name = "StatusBar" Then
                    StatusBar_Object = CType(Me.Controls(I), StatusBar)
                    StatusBar_Present = True
                End If
                If Me.Controls(I).GetType.Name = "ToolBar" And Me.Controls(I).Name = "Main_ToolBar" Then
                    ToolBar_Object = CType(Me.Controls(I), ToolBar)
                    ToolBar_Present = True
                End If
                ' Menu_Present comes from the form's Menu property, but it is only tested when one
                ' of the four bar types is found. A form with a menu and none of those controls
                ' gets no extra height.
                If Not IsNothing(Menu) Then Menu_Present = True
            ElseIf Me.Controls(I).Name <> "Menu_line" Then
                If FormHeight < Me.Controls(I).Top + Me.Controls(I).Height Then FormHeight = Me.Controls(I).Top + Me.Controls(I).Height
                If FormWidth < Me.Controls(I).Left + Me.Controls(I).Width Then FormWidth = Me.Controls(I).Left + Me.Controls(I).Width
            End If
        Next I

        ' Example: a lowest control with Top 300 and Height 25 gives FormHeight 325, so the form
        ' is 325 + 45 + 10 = 380 tall before the menu and status bar additions.
        Me.Height = (FormHeight + 45 + 10)

        If Menu_Present Then Me.Height = Me.Height + 12  'Adjust for menu

        If Not IsNothing(StatusBar_Object) Then Me.Height = Me.Height + StatusBar_Object.Height
        ' Example: a right-most edge of 500 gives a width of 530, or 520 when the border style is
        ' FixedSingle.
        Me.Width = FormWidth + 20 + 10

        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10

        Time_Label.Text = "Time"

        'Initialize global time increment strings on screen
        Time_From.Items.Clear()
        Time_To.Items.Clear()

        Time_From.Tag = ""


        ' Row 0 of ConversionUnits holds the unit names along dimension 2. Blank names are skipped
        ' and both lists get the same entries, so the stored indexes count only non-blank units.
        For I = 0 To UBound(CurrentDerivedDataSet.ConversionUnits, 2)
            If CurrentDerivedDataSet.ConversionUnits(0, I) <> "" Then
                Time_From.Items.Add((CurrentDerivedDataSet.ConversionUnits(0, I)))
                Time_To.Items.Add((CurrentDerivedDataSet.ConversionUnits(0, I)))
            End If
        Next I

        ' Setting SelectedIndex outside the list's range throws ArgumentOutOfRangeException, so
        ' the stored indexes must fit the units listed above. A value of -1 leaves nothing
        ' selected.
        Time_From.SelectedIndex = CurrentDerivedDataSet.ConvertTimeFrom
        Time_To.SelectedIndex = CurrentDerivedDataSet.ConvertTimeTo

        'initialize selected data format
        Select Case CurrentDerivedDataSet.SourceFormat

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
        ' Preferences are saved on every load, whether or not a switch above changed them.
        tarpSession.tarpPreferences.SavePreferences()

        ' Under Option Strict Off these preferences are tested as Booleans, so any nonzero value
        ' adds a group, while the checks above compare with 1. Fluint and COVeR are never switched
        ' on above. Their groups appear only when already enabled.
        If tarpSession.tarpPreference.IncludeSINDA85 Then
            UserFormatA.Items.Add("C&R_OUT-T")
            UserFormatA.Items.Add("C&R_OUT-Q")
            UserFormatA.Items.Add("C&R_OUT-G")
            UserFormatA.Items.Add("C&R_OUT-C")
            UserFormatA.Items.Add("C&R_SAV-T")
            UserFormatA.Items.Add("C&R_SAV-Q")
            UserFormatA.Items.Add("C&R_SAV-G")
            UserFormatA.Items.Add("C&R_SAV-C")
            UserFormatA.Items.Add("C&R_CSR-T")
            UserFormatA.Items.Add("C&R_CSR-Q")
            UserFormatA.Items.Add("C&R_CSR-G")
            UserFormatA.Items.Add("C&R_CSR-C")
        End If
        If tarpSession.tarpPreference.IncludeFluint Then
            UserFormatA.Items.Add("FLUINT-LT")
            UserFormatA.Items.Add("FLUINT-LP")
            UserFormatA.Items.Add("FLUINT-LX")
            UserFormatA.Items.Add("FLUINT-LV")
            UserFormatA.Items.Add("FLUINT-LD")
            UserFormatA.Items.Add("FLUINT-LH")
            UserFormatA.Items.Add("FLUINT-LQ")
            UserFormatA.Items.Add("FLUINT-LM")
        End If
        If tarpSession.tarpPreference.IncludeSindaG Then
            UserFormatA.Items.Add("SINDA/G-T")
            UserFormatA.Items.Add("SINDA/G-Q")
            UserFormatA.Items.Add("SINDA/G-G")
            UserFormatA.Items.Add("SINDA/G-C")
            UserFormatA.Items.Add("SINDA/G-F")
        End If
        If tarpSession.tarpPreference.IncludeCOVeR Then
            UserFormatA.Items.Add("COVeR-T")
            UserFormatA.Items.Add("COVeR-Q")
            UserFormatA.Items.Add("COVeR-G")
            UserFormatA.Items.Add("COVeR-C")
        End If
        If tarpSession.tarpPreference.IncludeTAK Then
            UserFormatA.Items.Add("TAK-T")
            UserFormatA.Items.Add("TAK-Q")
            UserFormatA.Items.Add("TAK-G")
            UserFormatA.Items.Add("TAK-C")
        End If
        If tarpSession.tarpPreference.IncludeESABLK Then
            UserFormatA.Items.Add("ESABLK-T")
            UserFormatA.Items.Add("ESABLK-QS")
            UserFormatA.Items.Add("ESABLK-QA")
            UserFormatA.Items.Add("ESABLK-QE")
            UserFormatA.Items.Add("ESABLK-QI")
            UserFormatA.Items.Add("ESABLK-QR")
            UserFormatA.Items.Add("ESABLK-Q")
            UserFormatA.Items.Add("ESABLK-GL")
            UserFormatA.Items.Add("ESABLK-GR")
            UserFormatA.Items.Add("ESABLK-G")
            UserFormatA.Items.Add("ESABLK-C")
        End If
        If tarpSession.tarpPreference.IncludeESATBL Then
            UserFormatA.Items.Add("ESATBL-T")
            UserFormatA.Items.Add("ESATBL-QS")
            UserFormatA.Items.Add("ESATBL-QA")
            UserFormatA.Items.Add("ESATBL-QE")
            UserFormatA.Items.Add("ESATBL-QI")
            UserFormatA.Items.Add("ESATBL-QR")
            UserFormatA.Items.Add("ESATBL-Q")
            UserFormatA.Items.Add("ESATBL-C")
        End If
        If tarpSession.tarpPreference.IncludeTMG Then
            UserFormatA.Items.Add("TMG-T")
            UserFormatA.Items.Add("TMG-Q")
        End If
        If tarpSession.tarpPreference.IncludeTSS Then
            UserFormatA.Items.Add("TSS-Q")
            ' Chr(34) appends a double quote, giving a second entry that differs from the one
            ' above only by that character.
            UserFormatA.Items.Add("TSS-Q" & Chr(34))
        End If
        If tarpSession.tarpPreference.IncludeDesktop Then
            UserFormatA.Items.Add("DESKTOP-Q")
            UserFormatA.Items.Add("DESKTOP-Q" & Chr(34))
            UserFormatA.Items.Add("DESKTOP-QS")
            UserFormatA.Items.Add("DESKTOP-QS" & Chr(34))
            UserFormatA.Items.Add("DESKTOP-QA")
            UserFormatA.Items.Add("DESKTOP-QA" & Chr(34))
            UserFormatA.Items.Add("DESKTOP-QE")
            UserFormatA.Items.Add("DESKTOP-QE" & Chr(34))
        End If
        If tarpSession.tarpPreference.IncludeMisc Then
            UserFormatA.Items.Add("CSV-T")
            UserFormatA.Items.Add("CSV-Q")
            UserFormatA.Items.Add("CSV-G")
            UserFormatA.Items.Add("CSV-C")
            UserFormatA.Items.Add("SPACE-T")
            UserFormatA.Items.Add("SPACE-Q")
            UserFormatA.Items.Add("SPACE-G")
            UserFormatA.Items.Add("SPACE-C")
            UserFormatA.Items.Add("TAB-T")
            UserFormatA.Items.Add("TAB-Q")
            UserFormatA.Items.Add("TAB-G")
            UserFormatA.Items.Add("TAB-C")
            UserFormatA.Items.Add("CSV_TR-T")
            UserFormatA.Items.Add("CSV_TR-Q")
            UserFormatA.Items.Add("CSV_TR-G")
            UserFormatA.Items.Add("CSV_TR-C")
            UserFormatA.Items.Add("SPACE_TR-T")
            UserFormatA.Items.Add("SPACE_TR-Q")
            UserFormatA.Items.Add("SPACE_TR-G")
            UserFormatA.Items.Add("SPACE_TR-C")
            UserFormatA.Items.Add("TAB_TR-T")
            UserFormatA.Items.Add("TAB_TR-Q")
            UserFormatA.Items.Add("TAB_TR-G")
            UserFormatA.Items.Add("TAB_TR-C")
        End If
        ' UserFormatB gets the same entries in the same order as UserFormatA, so both source
        ' pickers offer the same choices.
        UserFormatB.Items.Clear()
        For I = 0 To UserFormatA.Items.Count - 1
            UserFormatB.Items.Add((UserFormatA.Items.Item(I)))

        Next I
        With CurrentDerivedDataSet

            DerivedType.Text = .DerivedType
            ' Indexes 0 to 5 map to Min, Avg, Max, TimeMin, TimeMax and Delta. The close handler
            ' reads the same indexes back, and SetSelected throws if the list holds fewer than six
            ' items.
            Additional_Parameters.SetSelected(0, .IncludeMin)
            Additional_Parameters.SetSelected(1, .IncludeAvg)
            Additional_Parameters.SetSelected(2, .IncludeMax)
            Additional_Parameters.SetSelected(3, .IncludeTimeMin)
            Additional_Parameters.SetSelected(4, .IncludeTimeMax)
            Additional_Parameters.SetSelected(5, .IncludeDelta)

            'Initialize filter checkboxes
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

            ' Tag always keeps the full path. Only the displayed text switches between the full
            ' path and the bare file name.
            If tarpSession.tarpPreference.ShowFullPath Then
                UserFilenameA.Text = CurrentDerivedDataSet.SourceFileA
                UserFilenameA.Tag = .SourceFileA

            Else
                UserFilenameA.Text = FSO.GetFileName(.SourceFileA)
                UserFilenameA.Tag = .SourceFileA
            End If

            DerivedType.Text = .DerivedType

            txtTimeIncrement.Text = .TimeIncrement
            ' This shows the stored value in full, and the text is written back on close. For
            ' example, 0.123456 stays 0.123456 and 0.0000012 is shown as 1.2E-06.
            SmallDifference.Text = CStr(.SmallDifference)
            ' The text takes the same family-parameter shape as the list entries. For example,
            ' format "TAK" with parameter "T" gives "TAK-T".
            UserFormatA.Text = .SourceFormatA & "-" & .SourceParameterA
            UserFormatA.Refresh()

            If tarpSession.tarpPreference.ShowFullPath Then
                UserFilenameB.Text = .SourceFileB
                UserFilenameB.Tag = .SourceFileB
            Else
                UserFilenameB.Text = FSO.GetFileName(.SourceFileB)
                UserFilenameB.Tag = .SourceFileB
            End If
            UserFormatB.Text = .SourceFormatB & "-" & .SourceParameterB
            UserFormatB.Refresh()

            'Initialize parameter conversion strings
            Param1_From.SelectedIndex = .ConvertParam1From
            Param1_To.SelectedIndex = .ConvertParam1To
            ' The Param2 indexes are restored only when Param2_From has entries. The Param1
            ' indexes are set unconditionally.
            If Param2_From.Items.Count > 0 Then
                Param2_From.SelectedIndex = .ConvertParam2From
                Param2_To.SelectedIndex = .ConvertParam2To

            End If

            UserSheetName.Text = .SheetName

        End With 'CurrentDerivedDataSet
        'Load timestep list
        If CurrentDerivedDataSet.TimeSteps.GetUpperBound(0) = 0 And Trim(CurrentDerivedDataSet.SourceFileA) <> "" And VB.Dir(CurrentDerivedDataSet.SourceFileA) <> "" Then
            tarpGlobals.IsRunning = True
            CurrentDerivedDataSet.GetCSVData(tarpSession.tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, False, "", Nothing)
            tarpGlobals.IsRunning = False
        End If
        ' An upper bound other than 0 means more than one timestep is held. The single-slot case
        ' is handled in the Else branch.
        If CurrentDerivedDataSet.TimeSteps.GetUpperBound(0) <> 0 Then

            Timestep_List.Items.Clear()
            Last_Orbit_Definition.Items.Clear()
            'Load the items back into the list
            For I = 0 To CurrentDerivedDataSet.NoTimesteps - 1
                With CurrentDerivedDataSet
                    ' Non-numeric steps such as "SS", or any step when the from and to units
                    ' match, are shown unchanged. Other steps are scaled in single precision by
                    ' ConversionArray(0, from, to, 0). For example, a factor of 60 turns "1.5"
                    ' into "90". The loop reads NoTimesteps entries, so TimeSteps must hold at
                    ' least that many.
                    If Common.IsNumericPlus(.TimeSteps(I)) = False Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(I))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(I))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(I)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add((CStr(CSng(.TimeSteps(I)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0))))
                    End If
                End With
                'Load time steps and last cycle items
                If I = CurrentDerivedDataSet.NoTimesteps - 1 Then
                    If I <= CurrentDerivedDataSet.OutputTimeStepsBool.GetUpperBound(0) Then
                        If Not CurrentDerivedDataSet.OutputTimeStepsBool(I) Then Timestep_List.SetSelected((I), False)
                    End If
                End If
                ' Selection is restored only for steps that OutputTimeStepsBool covers, and later
                ' steps stay unselected. A last cycle row is selected only inside LastCycleStart
                ' to LastCycleEnd and when its step is selected. Example: with bounds 3 to 5 and
                ' step 4 unselected, rows 3 and 5 are selected.
                If I <= CurrentDerivedDataSet.OutputTimeStepsBool.GetUpperBound(0) Then Timestep_List.SetSelected((I), CurrentDerivedDataSet.OutputTimeStepsBool(I))
                If I >= CurrentDerivedDataSet.LastCycleStart And I <= CurrentDerivedDataSet.LastCycleEnd And Timestep_List.GetSelected(I) Then Last_Orbit_Definition.SetSelected(I, True)
            Next I
        Else
            ' A single held step is shown unconverted. Its selection reads OutputTimeStepsBool(0),
            ' so that array must have at least one slot.
            If Not IsNothing(CurrentDerivedDataSet.TimeSteps) Then
                If Not IsNothing(CurrentDerivedDataSet.TimeSteps(0)) Then
                    Timestep_List.Items.Clear()
                    Last_Orbit_Definition.Items.Clear()
                    Timestep_List.Items.Add(CurrentDerivedDataSet.TimeSteps(0))
                    Last_Orbit_Definition.Items.Add(CurrentDerivedDataSet.TimeSteps(0))
                    Timestep_List.SetSelected(0, CurrentDerivedDataSet.OutputTimeStepsBool(0))
                    If 0 >= CurrentDerivedDataSet.LastCycleStart And 0 <= CurrentDerivedDataSet.LastCycleEnd And Timestep_List.GetSelected(0) Then Last_Orbit_Definition.SetSelected(0, True)
                End If
            End If
        End If
        If (tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap) Then
            Output_Only_Label.Enabled = False
            Referenced_Nodes_Only.Enabled = False
            Filter_Output.Enabled = False
            Filter_Criteria.Enabled = False
            Transpose_Output.Enabled = False
        End If
        ' The counts are taken after the selections are restored, so they match what the lists
        ' show.
        lblTimestepCount.Text = "Total Number of Timesteps: " & CStr(Timestep_List.Items.Count)
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & CStr(Timestep_List.SelectedItems.Count)
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & CStr(Last_Orbit_Definition.SelectedItems.Count)
        Initializing = False

    End Sub

    ''' <summary>
    ''' The close handler copies the control values back into the data set and rebuilds the derived
    ''' output timestep data.
    ''' </summary>
    Private Sub tarpDataSet_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        'Store the edited settings and refresh the working node list
        Dim I As Integer
        Dim k As Integer
        Dim FirstValidCycle As Boolean = False

        With CurrentDerivedDataSet
            ' The old sheet name must be compared before the assignment below overwrites it. The
            ' main form's remembered key then follows the rename: for example,
            ' "DerivedDataSet:Run1" becomes "DerivedDataSet:Run2".
            If (.SheetName <> UserSheetName.Text) Then
                If tarpGlobals.MainForm.LastDataSetSelected = "DerivedDataSet:" & .SheetName Then
                    tarpGlobals.MainForm.LastDataSetSelected = "DerivedDataSet:" & UserSheetName.Text
                End If
            End If
            .SheetName = UserSheetName.Text
            .DerivedType = DerivedType.Text
            .TimeIncrement = txtTimeIncrement.Text
            .SmallDifference = SmallDifference.Text
            .ConvertTimeFrom = Time_From.SelectedIndex
            .ConvertTimeTo = Time_To.SelectedIndex
            ' A Param1 list with no selection stores 0. The time and Param2 indexes are stored as
            ' they are, including -1.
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

            ' The CheckState value is stored directly, where Unchecked is 0 and Checked is 1.
            .FilterOutput = Filter_Output.CheckState
            .FilterCriteria = Filter_Criteria.Text

            .ReferencedNodesOnly = Referenced_Nodes_Only.CheckState

            .IncludeMin = Additional_Parameters.GetSelected(0)
            .IncludeAvg = Additional_Parameters.GetSelected(1)
            .IncludeMax = Additional_Parameters.GetSelected(2)
            .IncludeTimeMin = Additional_Parameters.GetSelected(3)
            .IncludeTimeMax = Additional_Parameters.GetSelected(4)
            .IncludeDelta = Additional_Parameters.GetSelected(5)

            ' OutputTimeSteps is filled from index 1, and slot 0 is left empty. It holds the
            ' displayed, possibly converted, texts. SSIndex ends as the index of the last selected
            ' row reading "SS" in any case, or -1 when there is none.
            .NoOutputTimeSteps = 0
            .SSIndex = -1
            k = 1

            ' The array is sized to the row count here and trimmed below to the number actually
            ' selected.
            ReDim .OutputTimeSteps(Timestep_List.Items.Count)
            ' A selection array shorter than the list is grown to hold an entry for every step.
            ReDim Preserve .OutputTimeStepsBool(Math.Max(.OutputTimeStepsBool.GetUpperBound(0), Timestep_List.Items.Count - 1))
            ' Entries of OutputTimeStepsBool past the list's count keep their earlier values,
            ' since the array is only ever grown.
            For I = 0 To Timestep_List.Items.Count - 1
                .OutputTimeStepsBool(I) = Timestep_List.GetSelected(I)
                If .OutputTimeStepsBool(I) Then
                    .OutputTimeSteps(k) = Timestep_List.Items(I).ToString
                    k = k + 1
                End If
                If .OutputTimeStepsBool(I) And Timestep_List.Items(I).ToString.ToUpper = "SS" Then .SSIndex = I
                If Timestep_List.GetSelected(I) Then .NoOutputTimeSteps = .NoOutputTimeSteps + 1
            Next I

            ' Example: five rows with rows 0, 2 and 3 selected leave k at 4, so the array is cut
            ' to indexes 0 to 3 and NoOutputTimeSteps is 3. With nothing selected, only the empty
            ' slot 0 remains.
            ReDim Preserve .OutputTimeSteps(k - 1)

            'Finally, determine this derived dataset's last valid cycle
            ' With rows listed and none chosen, no last cycle is stored.
            If Last_Orbit_Definition.Items.Count > 0 Then .LastCycleStart = -1 : .LastCycleEnd = -1
            ' The bounds run from the first to the last row that is selected in both lists, and
            ' unselected rows between them fall inside. Example: qualifying rows 2, 3 and 6 give a
            ' start of 2 and an end of 6.
            For I = 0 To Last_Orbit_Definition.Items.Count - 1
                If Last_Orbit_Definition.GetSelected(I) And Timestep_List.GetSelected(I) Then
                    If Not FirstValidCycle Then
                        .LastCycleStart = I
                        FirstValidCycle = True
                    End If
                    .LastCycleEnd = I
                End If
            Next
        End With

        ' The working node list is emptied and then refilled by PopulateWorkingNodeList, which is
        ' called with Get_Nodes as its sender and fresh EventArgs.
        tarpGlobals.MainForm.Working_Node_List.Items.Clear()
        tarpGlobals.MainForm.PopulateWorkingNodeList(tarpGlobals.MainForm.Get_Nodes, New System.EventArgs())

    End Sub
End Class
End Namespace
