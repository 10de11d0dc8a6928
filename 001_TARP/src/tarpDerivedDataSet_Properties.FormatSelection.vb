' Rebuilds the unit-conversion combo boxes whenever the user picks a source format in either of
' the two format lists, and records the chosen format and parameter code on the current derived
' data set. The selected text is split at its first hyphen into a format part and a parameter
' code. Unless the form is initializing, the code also resets the record's four conversion indices
' to the session's preferred default units. It then picks a row of the record's two-dimensional
' ConversionUnits table, fills the first From/To pair of combos from it, and shows the second pair
' only for codes that need an area unit. Finally it applies the stored indices as the combos'
' selections. Both lists share the same combos and the same ConvertParam fields, so the most
' recent selection in either list decides what is shown.
Namespace TARP
Partial Friend Class tarpDerivedDataSet_Properties
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------
    'Purpose: to track initialization on form.
    '----------------------------------------------------------


    Sub UserFormat_SelectedIndexChanged(ByVal Sender As Object, ByVal eventArgs As System.EventArgs) Handles UserFormatA.SelectedIndexChanged, UserFormatB.SelectedIndexChanged

        '----------------------------------------------
        'clear combos on unit selection
        '----------------------------------------------
        Param1_From.Items.Clear()
        Param1_To.Items.Clear()
        Param2_From.Items.Clear()
        Param2_To.Items.Clear()
        ' The second label and combo pair start hidden on every change. Only the area-dependent
        ' branches below make them visible again, so every other code leaves them hidden and
        ' empty.
        Val_Conversion2.Visible = False
        Param2_From.Visible = False
        Param2_To.Visible = False

        ' The parsed format is written through Existing_Record, and the parameter code is then
        ' read back through CurrentDerivedDataSet in the Select statements below.
        Dim Existing_Record As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet = CurrentDerivedDataSet
        With Me
            '----------------------------------------------
            'populate combos
            '----------------------------------------------
            If Sender.name = "UserFormatA" Then

                With Existing_Record
                    ' The text before the first hyphen becomes the format and the text after it
                    ' the parameter code, so an entry such as "ABC-QS" gives format "ABC" and
                    ' parameter "QS". With no hyphen, InStr returns 0 and Mid is called with
                    ' length -1, which raises an exception. Every entry in UserFormatA must
                    ' therefore contain a hyphen.
                    .SourceFormatA = Mid(UserFormatA.Text, 1, InStr(1, UserFormatA.Text, "-", vbTextCompare) - 1)
                    ' Mid without a length takes everything after the first hyphen, so any later
                    ' hyphens stay in the parameter code, and it then matches none of the cases
                    ' below.
                    .SourceParameterA = Mid(UserFormatA.Text, InStr(1, UserFormatA.Text, "-", vbTextCompare) + 1)
                    ' Defaults are applied only on a user change. While Initializing is set, the
                    ' indices already on the record are kept and reapplied to the combos at the
                    ' end of this branch.
                    If Not Initializing Then
                        With CurrentDerivedDataSet
                            ' Each code sets its From and To indices to the same preferred
                            ' default, so a fresh selection starts with no conversion. The value
                            ' -1 marks the second pair as unused. Codes not listed here, such as
                            ' "DT", leave the existing indices untouched.
                            Select Case .SourceParameterA
                                Case "T"
                                    .ConvertParam1From = tarpSession.tarpPreference.DefaultTempUnits
                                    .ConvertParam1To = tarpSession.tarpPreference.DefaultTempUnits
                                    .ConvertParam2From = -1
                                    .ConvertParam2To = -1
                                ' In these literals a doubled quote stands for one quote
                                ' character, so "QS""" is the code QS followed by a quote mark.
                                ' "F" gets heat-load defaults here but has no case in the
                                ' combo-filling Select below, so its combos stay empty.
                                Case "Q", "QS", "QA", "QE", "QI", "QR", "F", "QS""", "QA""", "QE"""
                                    .ConvertParam1From = tarpSession.tarpPreference.DefaultHeatUnits
                                    .ConvertParam1To = tarpSession.tarpPreference.DefaultHeatUnits
                                    .ConvertParam2From = -1
                                    .ConvertParam2To = -1
                                ' The heat code Q followed by a quote mark is the only heat code
                                ' that also defaults a second, area unit.
                                Case "Q"""
                                    .ConvertParam1From = tarpSession.tarpPreference.DefaultHeatUnits
                                    .ConvertParam1To = tarpSession.tarpPreference.DefaultHeatUnits
                                    .ConvertParam2From = tarpSession.tarpPreference.DefaultAreaUnits
                                    .ConvertParam2To = tarpSession.tarpPreference.DefaultAreaUnits
                                ' Conductance codes always set both pairs, because the filling
                                ' step below always shows the area pair for them.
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
                End With

                Dim i As Integer
                ' The code selects a row of ConversionUnits: 1 temperature, 2 heat load, 3 length
                ' used for area, 4 linear conductance and 5 capacitance. Row 0 is not read here.
                Select Case CurrentDerivedDataSet.SourceParameterA
                    Case "T", "DT"
                        Me.Val_Conversion1.Text = "Temperature"
                        Dim x As Integer = 1 'The row in the array that holds temperature
                        ' UBound with rank 2 gives the last index of the second dimension, so
                        ' every column of the chosen row is visited.
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            ' The IsNothing check guards the Substring call, which would fail on a
                            ' Nothing entry.
                            If Not IsNothing(Existing_Record.ConversionUnits(x, i)) Then
                                ' Asc 63 is the question mark, and a leading one is replaced by
                                ' the degree sign. The new string is written back into the
                                ' record's array, so the change persists and later calls find no
                                ' question mark there.
                                If Asc(Existing_Record.ConversionUnits(x, i).Substring(0, 1)) = 63 Then
                                    Existing_Record.ConversionUnits(x, i) = "°" + Existing_Record.ConversionUnits(x, i).Substring(1)
                                End If
                            End If

                            ' In VB, comparing a Nothing string with "" counts as equal, so both
                            ' missing and empty entries are skipped. Skipping shifts later
                            ' positions: if column 1 is blank, column 2 becomes the combo's index
                            ' 1.
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next
                    ' Unlike the defaults above, "F" is absent here and Q followed by a quote is
                    ' included, so that code gets the heat-load row as its first pair.
                    Case "Q", "QS", "QA", "QE", "QI", "QR", "Q""", "QS""", "QA""", "QE"""
                        Me.Val_Conversion1.Text = "Heat Load"
                        Dim x As Integer = 2
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next
                        ' This test reads the record's SourceParameter property, not the
                        ' SourceParameterA parsed above. The area pair is filled only when that
                        ' property equals Q followed by a quote.
                        If Existing_Record.SourceParameter = "Q""" Then
                            Me.Val_Conversion2.Text = "Area"
                            Me.Val_Conversion2.Visible = True
                            Me.Param2_From.Visible = True
                            Me.Param2_To.Visible = True
                            ' Reassigning x reuses the branch's row variable for the length row
                            ' that supplies the area units.
                            x = 3 'The row in the array that holds length for 3D Area
                            For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                                If Existing_Record.ConversionUnits(x, i) <> "" Then
                                    Me.Param2_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                    Me.Param2_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                                End If
                            Next
                        End If
                    Case "G", "GL", "GR"
                        Me.Val_Conversion1.Text = "Lin Cond."
                        Dim x As Integer = 4
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next

                        ' Conductance codes always show the area pair, which matches the defaults
                        ' that give them an area unit.
                        Me.Val_Conversion2.Text = "Rad Cond. (Area)"
                        Me.Val_Conversion2.Visible = True
                        Me.Param2_From.Visible = True
                        Me.Param2_To.Visible = True
                        x = 3
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param2_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param2_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next


                    Case "C"
                        Me.Val_Conversion1.Text = "Capacitance"
                        ' The second label's text is cleared here; the pair itself was already
                        ' hidden at the top of the method.
                        Me.Val_Conversion2.Text = ""

                        Dim x As Integer = 5
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next

                    ' Unlisted codes fill no combos, so the selection step below skips every combo
                    ' and Val_Conversion1 keeps whatever text it had before.
                    Case Else
                End Select

                ' Stored indices are applied only to combos that received items. They are
                ' positions in the filtered combo list, not array columns. An index of -1 clears a
                ' selection, while an index at or beyond the item count makes SelectedIndex throw.
                If .Param1_From.Items.Count <> 0 Then .Param1_From.SelectedIndex = Existing_Record.ConvertParam1From
                If .Param1_To.Items.Count <> 0 Then .Param1_To.SelectedIndex = Existing_Record.ConvertParam1To
                ' For codes without an area unit the Param2 combos are empty, so the -1 stored for
                ' them is never assigned.
                If .Param2_From.Items.Count <> 0 Then .Param2_From.SelectedIndex = Existing_Record.ConvertParam2From
                If .Param2_To.Items.Count <> 0 Then .Param2_To.SelectedIndex = Existing_Record.ConvertParam2To

            Else
                ' Any sender whose late-bound name is not UserFormatA ends up here. The B list
                ' follows the same path as the A list but parses into SourceFormatB and
                ' SourceParameterB, and the same hyphen requirement applies.
                With Existing_Record
                    .SourceFormatB = Mid(UserFormatB.Text, 1, InStr(1, UserFormatB.Text, "-", vbTextCompare) - 1)
                    .SourceParameterB = Mid(UserFormatB.Text, InStr(1, UserFormatB.Text, "-", vbTextCompare) + 1)
                    ' Both lists write the same ConvertParam fields, so a change in the B list
                    ' replaces defaults set by an earlier change in the A list.
                    If Not Initializing Then
                        With CurrentDerivedDataSet
                            Select Case .SourceParameterB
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
                                Case "Q"""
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
                End With


                Dim i As Integer
                ' Row selection mirrors the A branch, and the results go into the same combos,
                ' replacing whatever the A list put there.
                Select Case CurrentDerivedDataSet.SourceParameterB
                    Case "T", "DT"
                        Me.Val_Conversion1.Text = "Temperature"
                        Dim x As Integer = 1 'The row in the array that holds temperature
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Not IsNothing(Existing_Record.ConversionUnits(x, i)) Then
                                ' As in the A branch, a leading question mark becomes a degree
                                ' sign, and the change is written back into the record's array.
                                If Asc(Existing_Record.ConversionUnits(x, i).Substring(0, 1)) = 63 Then
                                    Existing_Record.ConversionUnits(x, i) = "°" + Existing_Record.ConversionUnits(x, i).Substring(1)
                                End If
                            End If
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next
                    Case "Q", "QS", "QA", "QE", "QI", "QR", "Q""", "QS""", "QA""", "QE"""
                        Me.Val_Conversion1.Text = "Heat Load"
                        Dim x As Integer = 2
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next
                        ' As in the A branch, this reads SourceParameter, not SourceParameterB.
                        If Existing_Record.SourceParameter = "Q""" Then
                            Me.Val_Conversion2.Text = "Area"
                            Me.Val_Conversion2.Visible = True
                            Me.Param2_From.Visible = True
                            Me.Param2_To.Visible = True
                            x = 3 'The row in the array that holds length for 3D Area
                            For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                                If Existing_Record.ConversionUnits(x, i) <> "" Then
                                    Me.Param2_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                    Me.Param2_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                                End If
                            Next
                        End If
                    Case "G", "GL", "GR"
                        Me.Val_Conversion1.Text = "Lin Cond."
                        Dim x As Integer = 4
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next
                        ' The area pair is always shown for conductance codes, using the length
                        ' row 3.
                        Me.Val_Conversion2.Text = "Rad Cond. (Area)"
                        Me.Val_Conversion2.Visible = True
                        Me.Param2_From.Visible = True
                        Me.Param2_To.Visible = True
                        x = 3
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param2_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param2_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next
                    Case "C"
                        Me.Val_Conversion1.Text = "Capacitance"
                        ' The pair is already hidden, so only its label text needs clearing.
                        Me.Val_Conversion2.Text = ""

                        Dim x As Integer = 5
                        For i = 0 To UBound(Existing_Record.ConversionUnits, 2)
                            If Existing_Record.ConversionUnits(x, i) <> "" Then
                                Me.Param1_From.Items.Add(Existing_Record.ConversionUnits(x, i))
                                Me.Param1_To.Items.Add(Existing_Record.ConversionUnits(x, i))
                            End If
                        Next

                    ' Unlisted codes, including "F", leave all four combos empty.
                    Case Else
                End Select

                ' The same rules apply as for the A list: only filled combos take an index, and
                ' indices count filtered positions.
                If .Param1_From.Items.Count <> 0 Then .Param1_From.SelectedIndex = Existing_Record.ConvertParam1From
                If .Param1_To.Items.Count <> 0 Then .Param1_To.SelectedIndex = Existing_Record.ConvertParam1To
                If .Param2_From.Items.Count <> 0 Then .Param2_From.SelectedIndex = Existing_Record.ConvertParam2From
                If .Param2_To.Items.Count <> 0 Then .Param2_To.SelectedIndex = Existing_Record.ConvertParam2To

            End If
        End With
    End Sub


End Class
End Namespace
