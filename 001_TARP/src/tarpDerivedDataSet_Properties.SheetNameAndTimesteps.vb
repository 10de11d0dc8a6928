' Event handlers of the derived-dataset properties form that check the sheet name, record
' unit-conversion choices and keep two timestep lists in step with CurrentDerivedDataSet. Most
' handlers return at once while Initializing is set, so loading the form does not write back into
' the dataset. Timestep_List holds the output timesteps, and Last_Orbit_Definition shows the same
' items but may only keep selections that are also selected in Timestep_List.
' IncludeCount_ValueChanged sets Pattern to silence the per-item change events, then calls
' TimeStep_List_SelectedIndexChanged once to store the selection in OutputTimeStepsBool and
' refresh the count labels.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Imports TARP.tarpSession
Namespace TARP
Partial Friend Class tarpDerivedDataSet_Properties
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Rejects names containing ":", "\" or "*", then rejects any name already used, ignoring case,
    ''' by a dataset, plot, table or graphical table. On rejection the text box is reset to the
    ''' stored SheetName and Cancel keeps focus in the box. On success the name goes to the dataset
    ''' and to the main window's UserSheetName.
    ''' </summary>
    Private Sub UserSheetName_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles UserSheetName.Validating
        ' Cancel is copied to a local and written back at EventExitSub, so every path, including
        ' the GoTo exits, sets eventArgs.Cancel.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim New_Name As String
        Dim Index As Integer
        If Initializing Then Exit Sub
        New_Name = UserSheetName.Text
        If InStr(1, New_Name, ":") <> 0 Then
            MsgBox("Character "":"" is not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDerivedDataSet.SheetName
            Cancel = True
        ElseIf InStr(1, New_Name, "\") <> 0 Then
            MsgBox("Character ""\"" is not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDerivedDataSet.SheetName
            Cancel = True
        ElseIf InStr(1, New_Name, "*") <> 0 Then
            MsgBox("Character ""*"" is not allowed in Sheet names or Group/Parameter names")
            UserSheetName.Text = CurrentDerivedDataSet.SheetName
            Cancel = True
        Else
            For Index = 0 To tarpDataSets.Count - 1
                ' The dataset whose name equals CurrentSheetName is skipped, so keeping or
                ' re-casing its own name passes, e.g. "Run1" to "RUN1". The plot, table and
                ' graphical table loops have no such exclusion.
                If tarpDataSets(Index).SheetName.ToUpper = New_Name.ToUpper And tarpDataSets(Index).SheetName.ToUpper <> CurrentSheetName.ToUpper Then
                    MsgBox(UserSheetName.Text & " is already in use as a DataSet")
                    UserSheetName.Text = CurrentDerivedDataSet.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next Index
            For Index = 0 To tarpPlots.Count - 1
                If tarpPlots(Index).SheetName.ToUpper = New_Name.ToUpper Then
                    MsgBox(UserSheetName.Text & " is already in use as a Plot")
                    UserSheetName.Text = CurrentDerivedDataSet.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next Index
            For Index = 0 To tarpTables.Count - 1
                If tarpTables(Index).SheetName.ToUpper = New_Name.ToUpper Then
                    MsgBox(UserSheetName.Text & " is already in use as a Table")
                    UserSheetName.Text = CurrentDerivedDataSet.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next Index
            For Index = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(Index).SheetName.ToUpper = New_Name.ToUpper Then
                    MsgBox(UserSheetName.Text & " is already in use as a GraphicalTable")
                    UserSheetName.Text = CurrentDerivedDataSet.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next Index
            ' Reached only when every character and uniqueness check has passed.
            CurrentDerivedDataSet.SheetName = UserSheetName.Text
            TARP.DefInstance.UserSheetName.Text = UserSheetName.Text
        End If
EventExitSub:
        eventArgs.Cancel = Cancel
    End Sub
    ''' <summary>
    ''' Stores the chosen time unit index, then rebuilds both lists from TimeSteps. Numeric entries
    ''' are scaled by ConversionArray(0, From, To, 0) unless From equals To, and other entries are
    ''' shown as text. For example, with a factor of 60 the timestep "2.5" shows as "150".
    ''' Selections are then restored from OutputTimeStepsBool and LastCycleStart..LastCycleEnd.
    ''' </summary>
    Private Sub Time_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Time_From.SelectedIndexChanged, Time_To.SelectedIndexChanged
        If Initializing Then Exit Sub
        ' Both combo boxes share this handler, and late binding on eventSender.Name tells them
        ' apart, which relies on Option Strict Off.
        If eventSender.Name = "Time_From" Then
            CurrentDerivedDataSet.ConvertTimeFrom = Time_From.SelectedIndex
        ElseIf eventSender.Name = "Time_To" Then
            CurrentDerivedDataSet.ConvertTimeTo = Time_To.SelectedIndex
        End If
        With CurrentDerivedDataSet
            Dim Timestep As Integer
            If Not IsNothing(CurrentDerivedDataSet.TimeSteps) Then
                Timestep_List.Items.Clear()
                Last_Orbit_Definition.Items.Clear()
                For Timestep = 0 To CurrentDerivedDataSet.NoTimesteps - 1
                    If Not IsNumericPlus(.TimeSteps(Timestep)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Timestep_List.Items.Add(.TimeSteps(Timestep))
                        Last_Orbit_Definition.Items.Add(.TimeSteps(Timestep))
                    Else
                        Timestep_List.Items.Add(CStr(CSng(.TimeSteps(Timestep)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(Timestep)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                    If Timestep = .NoTimesteps And .OutputTimeStepsBool.GetUpperBound(0) <> 0 Then   'No output times selected.  Don't un-select last timestep - force at least past SS/Transient.
                        If .OutputTimeStepsBool(Timestep) = False Then Timestep_List.SetSelected(Timestep, False)
                    End If
                    ' An OutputTimeStepsBool with upper bound 0 counts as not yet set, so every
                    ' timestep is selected.
                    If .OutputTimeStepsBool.GetUpperBound(0) = 0 Then 'Output times not yet set- set them to 1
                        Timestep_List.SetSelected(Timestep, True)
                    ElseIf Timestep <= .OutputTimeStepsBool.GetUpperBound(0) Then
                        Timestep_List.SetSelected(Timestep, .OutputTimeStepsBool(Timestep))
                    End If
                    ' A last-cycle row is selected only if it lies inside the stored cycle range
                    ' and is also an output timestep.
                    If Timestep >= .LastCycleStart And Timestep <= .LastCycleEnd Then
                        If Timestep_List.GetSelected(Timestep) = True Then Last_Orbit_Definition.SetSelected(Timestep, True)
                    End If
                Next
            End If
        End With
    End Sub
    Private Sub Param1_From_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param1_From.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDerivedDataSet.ConvertParam1From = Param1_From.SelectedIndex
    End Sub
    Private Sub Param1_To_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param1_To.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDerivedDataSet.ConvertParam1To = Param1_To.SelectedIndex
    End Sub
    Private Sub Param2_From_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param2_From.SelectedIndexChanged
        If Initializing Then Exit Sub
        If VB6.GetItemString(Param2_From, 0) = "N/A" Then
            CurrentDerivedDataSet.ConvertParam2From = CShort(Param2_From.SelectedIndex - 1)
            If Param2_From.SelectedIndex = 0 Then
                CurrentDerivedDataSet.ConvertParam2To = -1
                Param2_To.Enabled = False
            Else
                Param2_To.Enabled = True
            End If
        Else
            CurrentDerivedDataSet.ConvertParam2From = CShort(Param2_From.SelectedIndex)
            Param2_To.Enabled = True
        End If
    End Sub
    Private Sub Param2_To_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Param2_To.SelectedIndexChanged
        If Initializing Then Exit Sub
        CurrentDerivedDataSet.ConvertParam2To = Param2_To.SelectedIndex
    End Sub
    ''' <summary>
    ''' Rebuilds Last_Orbit_Definition with the same unit conversion as Time_SelectedIndexChanged.
    ''' It then saves the Timestep_List selection as OutputTimeStepsBool and refreshes the three
    ''' count labels. The event fires once per item whose selection changes.
    ''' </summary>
    Private Sub TimeStep_List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timestep_List.SelectedIndexChanged
        If Pattern = True Then Exit Sub   'This is called while setting timestep include pattern (IncludeCount_ValueChanged below).
        'This does not need to be called while setting timesteps.  This routine is
        'Also called any time a timestep is selected OR UN-selected, so sub will get
        'Called for each timestep that is changed.
        Dim NoTimesteps As Integer

        NoTimesteps = CurrentDerivedDataSet.NoTimesteps
        'Had a problem here, because CurrentDerivedDataSet.SelectedTimesteps.length is dynamic, so grows as more
        'timesteps are selected.
        If NoTimesteps = Timestep_List.Items.Count Then
            Dim Timestep As Integer
            Dim SelectedTimesteps(NoTimesteps - 1) As Boolean
            'Rebuild Lastorbit_definition again
            Last_Orbit_Definition.Items.Clear()
            For Timestep = 0 To NoTimesteps - 1
                SelectedTimesteps(Timestep) = Timestep_List.GetSelected(Timestep)
                With CurrentDerivedDataSet
                    If Not IsNumericPlus(.TimeSteps(Timestep)) Or .ConvertTimeFrom = .ConvertTimeTo Then
                        Last_Orbit_Definition.Items.Add(.TimeSteps(Timestep))
                    Else
                        Last_Orbit_Definition.Items.Add(CStr(CSng(.TimeSteps(Timestep)) * .ConversionArray(0, .ConvertTimeFrom, .ConvertTimeTo, 0)))
                    End If
                End With
                If Timestep >= CurrentDerivedDataSet.LastCycleStart And Timestep <= CurrentDerivedDataSet.LastCycleEnd Then
                    If Timestep_List.GetSelected(Timestep) = True Then Last_Orbit_Definition.SetSelected(Timestep, True)
                End If
            Next
            ' The new array replaces the stored one as a whole, sized to NoTimesteps, rather than
            ' being grown item by item.
            CurrentDerivedDataSet.OutputTimeStepsBool = VB6.CopyArray(SelectedTimesteps)
            ' Matches the scroll position so that rows in the two lists line up side by side.
            Last_Orbit_Definition.TopIndex = Timestep_List.TopIndex
            lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
            lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
            lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
        End If
    End Sub
    ''' <summary>
    ''' Clears any last cycle selection that is not also an output timestep. It then stores the
    ''' first and last remaining selected indexes, 0-based as Load and Closed use them. If nothing
    ''' remains selected, the stored start and end are left unchanged.
    ''' Cancel is passed through unchanged.
    ''' </summary>
    Private Sub Last_Orbit_Definition_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Last_Orbit_Definition.Validating
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim LastTSOnTemp, LastTSOffTemp As Integer
        Dim Index As Integer
        LastTSOnTemp = -1
        LastTSOffTemp = -1
        'Only allow selection that is both in the last cycle list AND the output list
        For Index = 0 To Last_Orbit_Definition.Items.Count - 1
            Last_Orbit_Definition.SetSelected(Index, Last_Orbit_Definition.GetSelected(Index) And Timestep_List.GetSelected(Index))
            If Last_Orbit_Definition.GetSelected(Index) = True Then
                ' The first selected index becomes the start, and each later one overwrites the
                ' end. Selections at 3, 4 and 7 give start 3 and end 7, with the gap included in
                ' the range.
                If LastTSOnTemp = -1 Then LastTSOnTemp = Index
                LastTSOffTemp = Index
            End If
        Next Index
        If LastTSOnTemp <> -1 Then CurrentDerivedDataSet.LastCycleStart = LastTSOnTemp
        If LastTSOffTemp <> -1 Then CurrentDerivedDataSet.LastCycleEnd = LastTSOffTemp
        eventArgs.Cancel = Cancel
    End Sub
    'Capture Changes in last orbit timesteps
    Private Sub Last_Orbit_Definition_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Last_Orbit_Definition.SelectedIndexChanged
        Dim Index As Integer
        For Index = 0 To Last_Orbit_Definition.Items.Count - 1
            If Last_Orbit_Definition.GetSelected(Index) = True And Timestep_List.GetSelected(Index) = False Then
                Last_Orbit_Definition.SetSelected(Index, False)
            End If
        Next
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count
    End Sub
    ''' <summary>
    ''' Selects timesteps in a repeating pattern: Count runs from 1 to IncludeCount + SkipCount, the
    ''' first IncludeCount positions of each run are selected and the rest are cleared. With Include
    ''' 2 and Skip 1, indexes 0 and 1 are selected, 2 is cleared, 3 and 4 are selected, and so on.
    ''' With Include 0, nothing is selected.
    ''' </summary>
    Private Sub IncludeCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IncludeCount.ValueChanged, SkipCount.ValueChanged
        If Initializing Then Exit Sub
        Pattern = True  'Disable TimeStep_List_SelectedIndexChanged - Called below directly, after list completed.
        Dim j As Integer
        ' Count and the CByte conversions limit both spinner values and their sum to the Byte
        ' range.
        Dim Count As Byte
        Count = 1
        For j = 0 To Timestep_List.Items.Count - 1
            If Count <= CByte(IncludeCount.Value) Then
                Timestep_List.SetSelected(j, True)
            Else
                Timestep_List.SetSelected(j, False)
            End If
            ' Resetting to 0 and then adding 1 starts the next run at 1.
            If Count = CByte(IncludeCount.Value) + CByte(SkipCount.Value) Then
                Count = 0
            End If
            Count = Count + 1
        Next
        Pattern = False
        ' Called directly after Pattern is cleared, so the stored selection and the last-cycle
        ' list are rebuilt once for the whole pattern instead of once per item.
        TimeStep_List_SelectedIndexChanged(Timestep_List, New System.EventArgs())
        lblTimestepCount.Text = "Total Number of Timesteps: " & Timestep_List.Items.Count
        lblOutputTimestepCount.Text = "Total Number of Output Timesteps: " & Timestep_List.SelectedItems.Count
        lblLastCycleTimestepCount.Text = "Total Number of Timesteps in Last Cycle: " & Last_Orbit_Definition.SelectedItems.Count

    End Sub
    Private Sub Referenced_Nodes_Only_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Referenced_Nodes_Only.CheckStateChanged
        ' Referenced_Nodes_Only and Filter_Output exclude each other: checking one disables the
        ' other.
        Filter_Output.Enabled = Not CBool(Referenced_Nodes_Only.CheckState)
    End Sub
    Private Sub Filter_Output_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Filter_Output.CheckStateChanged
        Referenced_Nodes_Only.Enabled = Not CBool(Filter_Output.CheckState)
        ' Filter_Criteria can only be edited while Filter_Output is checked.
        Filter_Criteria.Enabled = CBool(Filter_Output.CheckState)
    End Sub
    ''' <summary>
    ''' Shows or enables controls by exact match on the selected type's text. "DataSet (A - B)"
    ''' enables the second file's controls and shows the small-difference field, and "dT/dt *
    ''' TimeIncr" shows the time increment field. Any other text hides or disables both groups.
    ''' </summary>
    Private Sub DerivedType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DerivedType.SelectedIndexChanged
        If sender.text = "DataSet (A - B)" Then
            lblUserFilenameB.Enabled = True
            lblUserFormatB.Enabled = True
            UserFilenameB.Enabled = True
            UserFormatB.Enabled = True
            UserFileViewB.Enabled = True
            UserFileBrowseB.Enabled = True
            lblSmallDifference.Visible = True
            SmallDifference.Visible = True
        Else
            lblUserFilenameB.Enabled = False
            lblUserFormatB.Enabled = False
            UserFilenameB.Enabled = False
            UserFormatB.Enabled = False
            UserFileViewB.Enabled = False
            UserFileBrowseB.Enabled = False
            lblSmallDifference.Visible = False
            SmallDifference.Visible = False
        End If

        If sender.text = "dT/dt * TimeIncr" Then
            lblTimeIncrement.Visible = True
            txtTimeIncrement.Visible = True

        Else
            lblTimeIncrement.Visible = False
            txtTimeIncrement.Visible = False
        End If
    End Sub
End Class
End Namespace
