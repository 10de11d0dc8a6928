Namespace TARP
Partial Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One handler serves the operation list, both sheet lists and both parameter lists. Each list
    ''' is only refilled when it is the sender, but the visibility sections at the end run for every
    ''' one of them.
    ''' </summary>
    Private Sub Operation_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Operation_List.SelectedIndexChanged, Sheets_NonMulti1.SelectedIndexChanged, Parameters1.SelectedIndexChanged, Parameters2.SelectedIndexChanged, Sheets_NonMulti2.SelectedIndexChanged
        Dim i As Integer
        'if parameters_list1 value is changed upon doing this the list for timesteps1 will populate
        If sender.Name = "Sheets_NonMulti1" Then

            Parameters1.Items.Clear()
            ' A sheet name is checked against every collection, and each match appends its own
            ' parameters to the list.
            For i = 0 To tarpSession.tarpDataSets.Count - 1
                If Sheets_NonMulti1.SelectedItem.ToString = tarpSession.tarpDataSets(i).SheetName Then
                    Dim tdset As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    If tdset.IncludeMin = True Then Parameters1.Items.Add("Min")
                    If tdset.IncludeAvg = True Then Parameters1.Items.Add("Avg")
                    If tdset.IncludeMax = True Then Parameters1.Items.Add("Max")
                    If Not (tdset.SSIndex = -1) Then Parameters1.Items.Add("SS")
                    ' "Timestep" is offered only when the sheet holds more than one timestep.
                    If tdset.NoTimesteps > 1 Then Parameters1.Items.Add("Timestep")
                    tdset = Nothing
                End If
            Next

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

            For i = 0 To tarpSession.tarpMinMaxDataSets.Count - 1
                If Sheets_NonMulti1.SelectedItem.ToString = tarpSession.tarpMinMaxDataSets(i).SheetName Then
                    Dim tarpMinMaxDataSet As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet = tarpSession.tarpMinMaxDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    ' Min/max sheets always offer these four parameters, whatever their include
                    ' flags say.
                    Parameters1.Items.Add("Min")
                    Parameters1.Items.Add("Max")
                    Parameters1.Items.Add("MinCase")
                    Parameters1.Items.Add("MaxCase")
                    tarpMinMaxDataSet = Nothing
                End If
            Next

            For i = 0 To tarpSession.tarpBackloads.Count - 1
                ' Backload sheets are listed with "_BL" or "_Snk" added to the backload name, so
                ' both are stripped before matching. They are removed wherever they occur, so
                ' "Wall_BL" and "Wall_Snk" both find backload "Wall".
                If Sheets_NonMulti1.SelectedItem.ToString.Replace("_BL", "").Replace("_Snk", "") = tarpSession.tarpBackloads(i).SheetName Then
                    Dim tarpBackload As tarpSession.tarpBackloadCollection.tarpBackload = tarpSession.tarpBackloads(Sheets_NonMulti1.SelectedItem.ToString.Replace("_BL", "").Replace("_Snk", ""))
                    If tarpBackload.TempDataSet.IncludeMin = True Then Parameters1.Items.Add("Min")
                    If tarpBackload.TempDataSet.IncludeAvg = True Then Parameters1.Items.Add("Avg")
                    If tarpBackload.TempDataSet.IncludeMax = True Then Parameters1.Items.Add("Max")
                    ' Backloads always offer "SS", with no SSIndex check as for the other sheet
                    ' kinds.
                    Parameters1.Items.Add("SS")
                    tarpBackload = Nothing
                End If
            Next

            ' If limits input file exists
            If Not Me.CurrentLimitFile = "" Then

                Parameters1.Items.Add("Limit")
                Parameters2.Items.Add("Limit")

                ' Open file and read 1st line

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                ' Only the first line is read, because it holds the limit names.
                Str_buffer = reader.ReadLine
                Dim numFound As Integer

                Dim strArray() As String
                Dim delimStr As String = ","

                strArray = Common.ParseString(Str_buffer, delimStr, numFound, True)

                ' Add names of limits to Limits1

                Limits1.Items.Clear()
                ' Field 0 of the header line is skipped, and limit names start at index 1. A
                ' header "Node,HiLim,LoLim" lists HiLim and LoLim. A header with one field or none
                ' leaves the box empty.
                For i = 1 To numFound - 1
                    Limits1.Items.Add(strArray(i))
                Next
            End If

            'Add "Time To Limit" values to parameters list
            If Not Me.CurrentLimitFile = "" Then
                ' Time-to-limit parameters are offered only when a limits file is loaded, because
                ' they pick a limit from Limits1.
                Parameters1.Items.Add("TimeToHighLim")
                Parameters1.Items.Add("TimeToLowLim")
                Parameters1.Items.Add("TimeAboveHigh")
                Parameters1.Items.Add("TimeBelowLow")
                Parameters1.Items.Add("TimeToHiOrLow")

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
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

        ElseIf sender.Name = "Sheets_NonMulti2" Then
            ' Add names and settings of limits to the Parameters_List2 and delete any other entries
            Parameters2.Items.Clear()
            ' Only regular data sets are looked up for the second sheet.
            Dim tarpDataSet As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Sheets_NonMulti2.SelectedItem.ToString)
            If tarpDataSet.IncludeMin = True Then Parameters2.Items.Add("Min")
            If tarpDataSet.IncludeAvg = True Then Parameters2.Items.Add("Avg")
            If tarpDataSet.IncludeMax = True Then Parameters2.Items.Add("Max")
            If Not (tarpDataSet.SSIndex = -1) Then Parameters2.Items.Add("SS")
            If tarpDataSet.NoTimesteps > 1 Then Parameters2.Items.Add("Timestep")
            tarpDataSet = Nothing

            If Not Me.CurrentLimitFile = "" Then

                Parameters2.Items.Add("Limit")

                ' Open file and read 1st line

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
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

                ' The second parameter list only takes "Limit" and "TimeToHiOrLow" from the limits
                ' file. These are the two values the non-Difference visibility check switches on.
                Parameters2.Items.Add("TimeToHiOrLow")

                ' Open file and read 1st line

                Dim reader As Common.StreamReaderPlus = Common.OpenStreamReader(Me.CurrentLimitFile, True, True, True)
                Dim Str_buffer As String
                Str_buffer = reader.ReadLine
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
            ' SelectedItem is Nothing when nothing is selected, for example after the list is
            ' cleared, so it is checked before ToString.
            If Not IsNothing(Parameters1.SelectedItem) AndAlso Parameters1.SelectedItem.ToString = "Timestep" Then
                ' The timesteps come from the selected sheet, so nothing is listed until a sheet
                ' is picked.
                If Not (Sheets_NonMulti1.SelectedIndex = -1) Then
                    Timesteps1.Items.Clear()
                    Dim tdset As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(Sheets_NonMulti1.SelectedItem.ToString)
                    For i = 0 To tdset.NoTimesteps - 1
                        ' Only timesteps flagged for output are listed, so a position in
                        ' Timesteps1 does not match the timestep index i.
                        If tdset.OutputTimeStepsBool(i) = True Then
                            If Not (tdset.ConvertTimeFrom = tdset.ConvertTimeTo) Then
                                If Not tdset.TimeSteps(i) = "SS" Then
                                    ' Timesteps are rescaled only when the from and to units
                                    ' differ. "SS" entries skip CSng because they are not numbers.
                                    ' With a factor of 0.5, "10" shows as "5".
                                    Timesteps1.Items.Add(CStr(CSng(tdset.TimeSteps(i)) * tdset.ConversionArray(0, tdset.ConvertTimeFrom, tdset.ConvertTimeTo, 0)))
                                Else
                                    Timesteps1.Items.Add("SS")
                                End If
                            Else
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
            ' With no parameter picked, only the label is greyed and the boxes keep their last
            ' state.
            Timesteps_Label1.Enabled = False
        ElseIf Parameters1.SelectedItem.ToString = "Limit" Or Parameters1.SelectedItem.ToString = "TimeToHiOrLow" Or Parameters1.SelectedItem.ToString = "TimeToLowLim" Or Parameters1.SelectedItem.ToString = "TimeToHighLim" Or Parameters1.SelectedItem.ToString = "TimeAboveHigh" Or Parameters1.SelectedItem.ToString = "TimeBelowLow" Then
            ' Any limit-based parameter swaps the timestep box for the limits box in the same
            ' slot, and relabels it.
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
            Timesteps_Label1.Enabled = False
        End If

        '***********************************************Select Box Visibility According to Operation Selected****************************************************
        'if operations list changed then potentially timesteps_list1 will be disabled and limits_List1 list and timesteps_List2 will have to be greyed appropriately
        If IsNothing(Operation_List.SelectedItem) Then
        ElseIf Not Operation_List.SelectedItem.ToString = "Difference" Then

            ' "Value" takes one sheet, and every other operation except Difference takes several.
            If Operation_List.SelectedItem.ToString = "Value" Then
                Sheets_NonMulti1.Visible = True
                Sheets_Multi1.Visible = False
            Else
                Sheets_NonMulti1.Visible = False
                Sheets_Multi1.Visible = True
            End If

            ' Outside Difference, the second set of boxes stays visible but is disabled below, and
            ' only its timestep/limit view follows Parameters2.
            Sheets_Multi2.Visible = True
            Sheets_NonMulti2.Visible = False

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
            ' Difference compares against a single second sheet, so the non-multi list is used.
            ' Timesteps are shown until Parameters2 asks for limits.
            Sheets_Multi2.Visible = False
            Sheets_NonMulti2.Visible = True
            Timesteps2.Visible = True
            Limits2.Visible = False

            If IsNothing(Parameters2.SelectedItem) Then
                Timesteps_Label2.Enabled = False
            ElseIf Parameters2.SelectedItem.ToString = "Limit" Then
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
                ' A parameter that needs neither timesteps nor limits leaves the label greyed.
                Timesteps_Label2.Enabled = False
            End If

            ' Only Difference enables the second sheet, parameter and timestep/limit boxes.
            Sheets_Label2.Enabled = True
            Parameters_Label2.Enabled = True
            Sheets_Multi2.Enabled = True
            Sheets_NonMulti2.Enabled = True
            Parameters2.Enabled = True
            Limits2.Enabled = True
            Timesteps2.Enabled = True

        End If

    End Sub

End Class
End Namespace
