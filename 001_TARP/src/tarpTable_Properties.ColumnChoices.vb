' Keeps a set of dependent choice lists for building one table column in step with each other, and
' appends the chosen column to CurrentTable. Operation_List_SelectedIndexChanged refills a side's
' parameter list from the session's data set collections and from the limit file's header line
' whenever a new sheet is picked. It fills a timestep list when "Timestep" is chosen, then shows
' or hides the timestep or limit lists and enables the second side only for "Difference".
' Add_To_Table_Click reads those selections and asks TableColumnParameter for each side's stored
' text, which may also rewrite the sheet name. It then grows the table's parallel arrays by one
' and refreshes the preview, so a column can only be added once a sheet, a parameter and any
' timestep or limit have been picked.
Namespace TARP
Partial Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves the operation list, both sheet lists and both parameter lists. Each list
    ''' is only refilled when it is the sender, but the visibility sections at the end run for every
    ''' one of them. A sheet's parameters are refilled only when another sheet is chosen: Mono raises
    ''' the event again on a click on the selected sheet, and a refill would drop the parameter the
    ''' sheet's double-click adds.
    ''' </summary>
    Private Sub Operation_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Operation_List.SelectedIndexChanged, Sheets_NonMulti1.SelectedIndexChanged, Parameters1.SelectedIndexChanged, Parameters2.SelectedIndexChanged, Sheets_NonMulti2.SelectedIndexChanged
        Dim i As Integer
        ' Static locals keep their values between events, holding the last sheet whose parameters
        ' were listed on each side, so choosing the same sheet again skips the refill.
        Static Sheet1Shown, Sheet2Shown As String
        'if parameters_list1 value is changed upon doing this the list for timesteps1 will populate
        If sender.Name = "Sheets_NonMulti1" AndAlso Sheets_NonMulti1.SelectedItem.ToString <> Sheet1Shown Then
            Sheet1Shown = Sheets_NonMulti1.SelectedItem.ToString

            Parameters1.Items.Clear()
            ' The sheet name is matched by index scan and the set is then fetched by name; entries
            ' go in the fixed order Min, Avg, Max, SS, Timestep, each only when the set's flags
            ' allow it, and "Timestep" needs more than one timestep.
            For i = 0 To tarpSession.tarpDataSets.Count - 1
                If Sheets_NonMulti1.SelectedItem.ToString = tarpSession.tarpDataSets(i).SheetName Then
                    Dim tdset As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    If tdset.IncludeMin = True Then Parameters1.Items.Add("Min")
                    If tdset.IncludeAvg = True Then Parameters1.Items.Add("Avg")
                    If tdset.IncludeMax = True Then Parameters1.Items.Add("Max")
                    If Not (tdset.SSIndex = -1) Then Parameters1.Items.Add("SS")
                    If tdset.NoTimesteps > 1 Then Parameters1.Items.Add("Timestep")
                    tdset = Nothing
                End If
            Next

            ' Derived data sets follow the same rules; entries are appended rather than merged, so
            ' a name present in several collections lists its parameters once per collection.
            For i = 0 To tarpSession.tarpDerivedDataSets.Count - 1
                If Sheets_NonMulti1.SelectedItem.ToString = tarpSession.tarpDerivedDataSets(i).SheetName Then
                    Dim TARPDerivedDataSet As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet = tarpSession.tarpDerivedDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    If TARPDerivedDataSet.IncludeMin = True Then Parameters1.Items.Add("Min")
                    If TARPDerivedDataSet.IncludeAvg = True Then Parameters1.Items.Add("Avg")
                    If TARPDerivedDataSet.IncludeMax = True Then Parameters1.Items.Add("Max")
                    If Not (TARPDerivedDataSet.SSIndex = -1) Then Parameters1.Items.Add("SS")
                    If TARPDerivedDataSet.NoTimesteps > 1 Then Parameters1.Items.Add("Timestep")
                    TARPDerivedDataSet = Nothing
                End If
            Next

            ' A min/max data set always offers these four parameters; TableColumnParameter later
            ' maps Min and MinCase to the set's "Min" sheet and Max and MaxCase to its "Max"
            ' sheet.
            For i = 0 To tarpSession.tarpMinMaxDataSets.Count - 1
                If Sheets_NonMulti1.SelectedItem.ToString = tarpSession.tarpMinMaxDataSets(i).SheetName Then
                    Dim tarpMinMaxDataSet As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet = tarpSession.tarpMinMaxDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    Parameters1.Items.Add("Min")
                    Parameters1.Items.Add("Max")
                    Parameters1.Items.Add("MinCase")
                    Parameters1.Items.Add("MaxCase")
                    tarpMinMaxDataSet = Nothing
                End If
            Next

            For i = 0 To tarpSession.tarpBackloads.Count - 1
                ' Backload sheets appear in the list with "_BL" or "_Snk" in their names, which
                ' are removed before matching; for example "Pump_BL" matches the backload named
                ' "Pump". Replace strips these strings anywhere in the name.
                If Sheets_NonMulti1.SelectedItem.ToString.Replace("_BL", "").Replace("_Snk", "") = tarpSession.tarpBackloads(i).SheetName Then
                    Dim tarpBackload As tarpSession.tarpBackloadCollection.tarpBackload = tarpSession.tarpBackloads(Sheets_NonMulti1.SelectedItem.ToString.Replace("_BL", "").Replace("_Snk", ""))
                    If tarpBackload.TempDataSet.IncludeMin = True Then Parameters1.Items.Add("Min")
                    If tarpBackload.TempDataSet.IncludeAvg = True Then Parameters1.Items.Add("Avg")
                    If tarpBackload.TempDataSet.IncludeMax = True Then Parameters1.Items.Add("Max")
                    ' Backloads always offer "SS", with no SSIndex check.
                    Parameters1.Items.Add("SS")
                    tarpBackload = Nothing
                End If
            Next

            ' If limits input file exists
            If Not Me.CurrentLimitFile = "" Then

                Parameters1.Items.Add("Limit")
                ' Side 2 is also offered "Limit" here, without a duplicate, so it is available
                ' before a second sheet has been chosen.
                If Not Parameters2.Items.Contains("Limit") Then Parameters2.Items.Add("Limit")

                ' Open file and read 1st line

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
                reader.Close()
                Dim numFound As Integer

                Dim strArray() As String
                Dim delimStr As String = ","

                strArray = Common.ParseString(Str_buffer, delimStr, numFound, True)

                ' Add names of limits to Limits1

                Limits1.Items.Clear()
                ' Counting starts at 1 to skip the first header field. For example, if the header
                ' parses to Node, HighA, LowA with numFound 3, Limits1 receives HighA and LowA.
                For i = 1 To numFound - 1
                    Limits1.Items.Add(strArray(i))
                Next
            End If

            'Add "Time To Limit" values to parameters list
            If Not Me.CurrentLimitFile = "" Then
                ' Side 1 gets all five time-to-limit parameters, while side 2 gets only
                ' TimeToHiOrLow. The header is read again here and Limits1 is refilled with the
                ' same names.
                Parameters1.Items.Add("TimeToHighLim")
                Parameters1.Items.Add("TimeToLowLim")
                Parameters1.Items.Add("TimeAboveHigh")
                Parameters1.Items.Add("TimeBelowLow")
                Parameters1.Items.Add("TimeToHiOrLow")

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
                reader.Close()
                Dim numFound As Integer

                Dim strArray() As String
                Dim delimStr As String = ","

                strArray = Common.ParseString(Str_buffer, delimStr, numFound, True)

                ' Add names of limits to Limits1

                Limits1.Items.Clear()
                For i = 1 To numFound - 1
                    Limits1.Items.Add(strArray(i))
                Next
            End If

        ElseIf sender.Name = "Sheets_NonMulti2" AndAlso Sheets_NonMulti2.SelectedItem.ToString <> Sheet2Shown Then
            Sheet2Shown = Sheets_NonMulti2.SelectedItem.ToString
            ' Add names and settings of limits to the Parameters_List2 and delete any other entries
            Parameters2.Items.Clear()
            ' The second sheet is looked up only in the plain data set collection, not among
            ' derived, min/max or backload sets.
            Dim tarpDataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Sheets_NonMulti2.SelectedItem.ToString)
            If tarpDataSet.IncludeMin = True Then Parameters2.Items.Add("Min")
            If tarpDataSet.IncludeAvg = True Then Parameters2.Items.Add("Avg")
            If tarpDataSet.IncludeMax = True Then Parameters2.Items.Add("Max")
            If Not (tarpDataSet.SSIndex = -1) Then Parameters2.Items.Add("SS")
            If tarpDataSet.NoTimesteps > 1 Then Parameters2.Items.Add("Timestep")
            tarpDataSet = Nothing

            If Not Me.CurrentLimitFile = "" Then

                ' Parameters2 was cleared just above, so this "Limit" cannot duplicate the one
                ' side 1 may have added.
                Parameters2.Items.Add("Limit")

                ' Open file and read 1st line

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
                reader.Close()
                Dim numFound As Integer

                Dim strArray() As String
                Dim delimStr As String = ","

                strArray = Common.ParseString(Str_buffer, delimStr, numFound, True)

                ' Add names of limits to Limits2

                Limits2.Items.Clear()
                For i = 1 To numFound - 1
                    Limits2.Items.Add(strArray(i))
                Next
            End If

            'Add "Time To Limit" values to parameters list
            If Not Me.CurrentLimitFile = "" Then

                Parameters2.Items.Add("TimeToHiOrLow")

                ' Open file and read 1st line

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
                reader.Close()
                Dim numFound As Integer

                Dim strArray() As String
                Dim delimStr As String = ","

                strArray = Common.ParseString(Str_buffer, delimStr, numFound, True)

                ' Add names of limits to Limits2

                Limits2.Items.Clear()
                For i = 1 To numFound - 1
                    Limits2.Items.Add(strArray(i))
                Next
            End If
        End If

        ' new block of code to populate timesteps_list1 part implemented

        If sender.Name = "Parameters1" Then
            ' The timestep list is rebuilt only when "Timestep" is the chosen parameter and a
            ' sheet is selected; choosing any other parameter leaves Timesteps1 as it was.
            If Not IsNothing(Parameters1.SelectedItem) AndAlso Parameters1.SelectedItem.ToString = "Timestep" Then
                If Not (Sheets_NonMulti1.SelectedIndex = -1) Then
                    Timesteps1.Items.Clear()
                    ' A derived data set sheet, which also offers "Timestep", lists its own
                    ' timesteps.
                    Dim tdset As tarpSession.tarpDataSetCollection.tarpDataSet = Nothing
                    For i = 0 To tarpSession.tarpDerivedDataSets.Count - 1
                        ' If more than one derived set has this name, the last one found wins;
                        ' with no match, the plain data set of that name supplies the timesteps.
                        If Sheets_NonMulti1.SelectedItem.ToString = tarpSession.tarpDerivedDataSets(i).SheetName Then tdset = tarpSession.tarpDerivedDataSets(i)
                    Next
                    If IsNothing(tdset) Then tdset = tarpSession.tarpDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    For i = 0 To tdset.NoTimesteps - 1
                        ' Timesteps not flagged for output are left out, so list positions differ
                        ' from raw timestep indices. With three timesteps where only 0 and 2 are
                        ' flagged, the second entry is raw timestep 2, yet TableColumnParameter
                        ' stores it as "TS(1)" from its list position.
                        If tdset.OutputTimeStepsBool(i) = True Then
                            If Not (tdset.ConvertTimeFrom = tdset.ConvertTimeTo) Then
                                If Not tdset.TimeSteps(i) = "SS" Then
                                    ' A numeric timestep is read as Single, scaled by the
                                    ' conversion factor for the set's from/to time units, and
                                    ' shown as text; for example, 120 with a factor of 0.5 is
                                    ' listed as 60. "SS" cannot be scaled, so it is shown as is.
                                    Timesteps1.Items.Add(CStr(CSng(tdset.TimeSteps(i)) * tdset.ConversionArray(0, tdset.ConvertTimeFrom, tdset.ConvertTimeTo, 0)))
                                Else
                                    Timesteps1.Items.Add("SS")
                                End If
                            Else
                                ' With equal from/to units, the stored text is listed unchanged.
                                Timesteps1.Items.Add(tdset.TimeSteps(i))
                            End If
                        Else

                        End If
                    Next
                    tdset = Nothing
                End If
            End If

        End If

        If sender.Name = "Parameters2" Then
            If Not IsNothing(Parameters2.SelectedItem) AndAlso Parameters2.SelectedItem.ToString = "Timestep" Then
                If Not (Sheets_NonMulti2.SelectedIndex = -1) Then
                    Timesteps2.Items.Clear()
                    Dim tdset As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Sheets_NonMulti2.SelectedItem.ToString)
                    For i = 0 To tdset.NoTimesteps - 1
                        If tdset.OutputTimeStepsBool(i) = True Then
                            If Not (tdset.ConvertTimeFrom = tdset.ConvertTimeTo) Then
                                If Not tdset.TimeSteps(i) = "SS" Then
                                    Timesteps2.Items.Add(CStr(CSng(tdset.TimeSteps(i)) * tdset.ConversionArray(0, tdset.ConvertTimeFrom, tdset.ConvertTimeTo, 0)))
                                Else
                                    Timesteps2.Items.Add("SS")
                                End If
                            Else
                                Timesteps2.Items.Add(tdset.TimeSteps(i))
                            End If
                        Else

                        End If
                    Next
                    tdset = Nothing
                End If
            End If

        End If

        '*****************************************************Visibility of TIMESTEPS1 and LIMITS 1 BOXES**********************************************************
        If IsNothing(Parameters1.SelectedItem) Then
            Timesteps_Label1.Enabled = False
        ElseIf Parameters1.SelectedItem.ToString = "Limit" Or Parameters1.SelectedItem.ToString = "TimeToHiOrLow" Or Parameters1.SelectedItem.ToString = "TimeToLowLim" Or Parameters1.SelectedItem.ToString = "TimeToHighLim" Or Parameters1.SelectedItem.ToString = "TimeAboveHigh" Or Parameters1.SelectedItem.ToString = "TimeBelowLow" Then
            Timesteps1.Visible = False
            Timesteps1.Enabled = False
            Limits1.Visible = True
            Limits1.Enabled = True
            Timesteps_Label1.Text = "Limits 1"
            Timesteps_Label1.Enabled = True
        ElseIf Parameters1.SelectedItem.ToString = "Timestep" Then
            Timesteps1.Visible = True
            Timesteps1.Enabled = True
            Limits1.Visible = False
            Limits1.Enabled = False
            Timesteps_Label1.Text = "Timesteps 1"
            Timesteps_Label1.Enabled = True
        Else
            ' Parameters such as Min, Avg, Max or SS need no further choice, so only the label is
            ' disabled and list visibility is left as it was.
            Timesteps_Label1.Enabled = False
        End If

        '***********************************************Select Box Visibility According to Operation Selected****************************************************
        'if operations list changed then potentially timesteps_list1 will be disabled and limits_List1 list and timesteps_List2 will have to be greyed appropriately
        If IsNothing(Operation_List.SelectedItem) Then
        ElseIf Not Operation_List.SelectedItem.ToString = "Difference" Then

            ' "Value" uses the single-select sheet list; the other non-difference operations use
            ' the multi-select list, which Add_To_Table_Click joins into "Min(...)" or "Max(...)".
            If Operation_List.SelectedItem.ToString = "Value" Then
                Sheets_NonMulti1.Visible = True
                Sheets_Multi1.Visible = False
            Else
                Sheets_NonMulti1.Visible = False
                Sheets_Multi1.Visible = True
            End If

            Sheets_Multi2.Visible = True
            Sheets_NonMulti2.Visible = False

            ' Side 2 still swaps between timesteps and limits here, but everything on it is
            ' disabled below, so it only shows what was last chosen.
            If IsNothing(Parameters2.SelectedItem) Then
            ElseIf Parameters2.SelectedItem.ToString = "Limit" Or Parameters2.SelectedItem.ToString = "TimeToHiOrLow" Then
                Timesteps2.Visible = False
                Limits2.Visible = True
                Timesteps_Label2.Text = "Limits 2"
            ElseIf Parameters2.SelectedItem.ToString = "Timestep" Then
                Timesteps2.Visible = True
                Limits2.Visible = False
                Timesteps_Label2.Text = "Timesteps 2"
            End If

            Sheets_Label2.Enabled = False
            Parameters_Label2.Enabled = False
            Timesteps_Label2.Enabled = False
            Sheets_Multi2.Enabled = False
            Sheets_NonMulti2.Enabled = False
            Parameters2.Enabled = False
            Limits2.Enabled = False
            Timesteps2.Enabled = False

        ElseIf Operation_List.SelectedItem.ToString = "Difference" Then
            ' A difference compares one sheet with one sheet, so side 2 uses the single-select
            ' list and becomes fully enabled.
            Sheets_Multi2.Visible = False
            Sheets_NonMulti2.Visible = True
            Timesteps2.Visible = True
            Limits2.Visible = False

            If IsNothing(Parameters2.SelectedItem) Then
                Timesteps_Label2.Enabled = False
            ElseIf Parameters2.SelectedItem.ToString = "Limit" Or Parameters2.SelectedItem.ToString = "TimeToHiOrLow" Then
                Timesteps2.Visible = False
                Limits2.Visible = True
                Timesteps_Label2.Text = "Limits 2"
                Timesteps_Label2.Enabled = True
            ElseIf Parameters2.SelectedItem.ToString = "Timestep" Then
                Timesteps2.Visible = True
                Limits2.Visible = False
                Timesteps_Label2.Text = "Timesteps 2"
                Timesteps_Label2.Enabled = True
            Else
                Timesteps_Label2.Enabled = False
            End If

            Sheets_Label2.Enabled = True
            Parameters_Label2.Enabled = True
            Sheets_Multi2.Enabled = True
            Sheets_NonMulti2.Enabled = True
            Parameters2.Enabled = True
            Limits2.Enabled = True
            Timesteps2.Enabled = True

        End If

    End Sub

    ''' <summary>
    ''' Appends one column built from the operation, sheet, parameter and timestep or limit
    ''' choices, in the forms the workbook reads: "TS(n)" for output timestep n, "NodeInfo" with
    ''' the limit name for a limit, "Min(S1;S2)" or "Max(S1;S2)" over several sheets, and
    ''' "A - B" with "P1 - P2" for a difference. A double-click in any of the choice lists adds the
    ''' same way. Nothing is added while a choice is missing.
    ''' </summary>
    Private Sub Add_To_Table_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Add_To_Table.Click, _
            Limits1.DoubleClick, Limits2.DoubleClick, Parameters1.DoubleClick, Parameters2.DoubleClick,
            Sheets_NonMulti1.DoubleClick, Sheets_NonMulti2.DoubleClick, Timesteps1.DoubleClick, Timesteps2.DoubleClick
        Dim i, u As Integer
        Dim Operation, Sheet, Param, Sheet2, Param2 As String

        ' When no operation is selected, the column is built as a plain "Value".
        If IsNothing(Operation_List.SelectedItem) Then Operation = "Value" Else Operation = Operation_List.SelectedItem.ToString
        If Operation = "Min of Sheets" Or Operation = "Max of Sheets" Then
            If Sheets_Multi1.SelectedItems.Count = 0 Then Exit Sub
            ' The first three letters of the operation give "Min" or "Max". IIf puts ";" only
            ' before the second and later sheets, so selecting S1 and S2 gives "Min(S1;S2)".
            Sheet = Operation.Substring(0, 3) & "("
            For i = 0 To Sheets_Multi1.SelectedItems.Count - 1
                Sheet = Sheet & IIf(i = 0, "", ";") & Sheets_Multi1.SelectedItems(i).ToString
            Next
            Sheet = Sheet & ")"
        Else
            If IsNothing(Sheets_NonMulti1.SelectedItem) Then Exit Sub
            Sheet = Sheets_NonMulti1.SelectedItem.ToString
        End If
        ' Sheet is passed ByRef and may come back as "NodeInfo" or with a "Min"/"Max" prefix, so
        ' this call must come before Sheet is stored or joined.
        Param = TableColumnParameter(Parameters1, Timesteps1, Limits1, Sheet)
        If Param = "" Then Exit Sub

        ' Both sides are joined only after each has been rewritten; sheet A with "TS(2)" and sheet
        ' B with "Max" store "A - B" and "TS(2) - Max".
        If Operation = "Difference" Then
            If IsNothing(Sheets_NonMulti2.SelectedItem) Then Exit Sub
            Sheet2 = Sheets_NonMulti2.SelectedItem.ToString
            Param2 = TableColumnParameter(Parameters2, Timesteps2, Limits2, Sheet2)
            If Param2 = "" Then Exit Sub
            Sheet = Sheet & " - " & Sheet2
            Param = Param & " - " & Param2
        End If

        With CurrentTable
            ' The five arrays are parallel and must grow together so index u names the same column
            ' in each. The Parameters array must already exist for GetUpperBound to work.
            u = .Parameters.GetUpperBound(0) + 1
            ReDim Preserve .Parameters(u)
            ReDim Preserve .SourceSheets(u)
            ReDim Preserve .Conditional1(u)
            ReDim Preserve .Conditional2(u)
            ReDim Preserve .Conditional3(u)
            .SourceSheets(u) = Sheet
            .Parameters(u) = Param
            ' New columns start with empty conditions.
            .Conditional1(u) = ""
            .Conditional2(u) = ""
            .Conditional3(u) = ""
        End With
        ' A limit column feeds the condition limit lists, as the predefined tables do.
        If Sheet = "NodeInfo" Then
            Condition1_Limit.Items.Add(Param)
            Condition2_Limit.Items.Add(Param)
            Condition3_Limit.Items.Add(Param)
        End If
        ' Marks the table as edited and redraws the preview with the new column.
        TableChanged = True
        DisplayTablePreview()
    End Sub

    ''' <summary>
    ''' The stored parameter for one side of a column, or "" when a choice is missing. A limit
    ''' turns Sheet into "NodeInfo". A min/max data set sheet becomes its "Min" or "Max" sheet,
    ''' picked by the parameter.
    ''' </summary>
    Private Function TableColumnParameter(ByVal Parameters As ListBox, ByVal Timesteps As ListBox, ByVal Limits As ListBox, ByRef Sheet As String) As String
        Dim i As Integer
        Dim Param As String

        ' An empty string is the "choice missing" signal that makes Add_To_Table_Click add
        ' nothing.
        If IsNothing(Parameters.SelectedItem) Then Return ""
        Param = Parameters.SelectedItem.ToString
        Select Case Param
            Case "Timestep"
                If Timesteps.SelectedIndex = -1 Then Return ""
                ' The index is the position in the filtered timestep list, not the raw timestep
                ' number.
                Return "TS(" & Timesteps.SelectedIndex & ")"
            Case "Limit"
                If IsNothing(Limits.SelectedItem) Then Return ""
                ' Returning here skips the min/max sheet renaming below, so limit columns always
                ' keep "NodeInfo".
                Sheet = "NodeInfo"
                Return Limits.SelectedItem.ToString
            Case "TimeToHighLim", "TimeToLowLim", "TimeAboveHigh", "TimeBelowLow"
                If IsNothing(Limits.SelectedItem) Then Return ""
                Select Case Param
                    ' Only the "above" and "below" names are shortened; "TimeAboveHigh" with limit
                    ' HighA gives "Time>High HighA", while TimeToHighLim keeps its name, giving
                    ' "TimeToHighLim HighA".
                    Case "TimeAboveHigh" : Param = "Time>High"
                    Case "TimeBelowLow" : Param = "Time<Low"
                End Select
                Return Param & " " & Limits.SelectedItem.ToString
            Case "TimeToHiOrLow"
                ' The high limit is the first chosen and the low limit the second.
                If Limits.SelectedItems.Count < 2 Then Return ""
                ' Only the first two selected limits are used; HighA and LowA give "TimeTo
                ' HighA|LowA".
                Return "TimeTo " & Limits.SelectedItems(0).ToString & "|" & Limits.SelectedItems(1).ToString
        End Select
        For i = 0 To tarpSession.tarpMinMaxDataSets.Count - 1
            ' Parameters starting with "Min" (Min, MinCase) select the set's "Min" sheet and all
            ' others its "Max" sheet; sheet Run1 with MaxCase becomes "MaxRun1".
            If Sheet = tarpSession.tarpMinMaxDataSets(i).SheetName Then Sheet = IIf(Param Like "Min*", "Min", "Max") & Sheet
        Next
        ' Min, Avg, Max, SS and the case parameters are stored under their own names.
        Return Param
    End Function

End Class
End Namespace
