' Handles the sheet-name box and the action buttons of the table properties form, and raises
' TableChanged whenever CurrentTable is edited. The name check compares the typed text, ignoring
' case, with the names of data sets, plots, other tables, graphical tables, groups and parameters.
' It also rejects characters Excel forbids, and only then stores the name in both Tag and
' CurrentTable. Clear resets the table's arrays, and Apply to All copies this table's formatting,
' arrays and global conditionals onto the other tables. Copy and Paste formatting move the three
' condition rows through the shared FormattingClipboard string, so Paste does nothing until Copy
' has filled it.
Imports TARP.tarpSession

Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    Private Sub Sheet_Name_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Sheet_Name.Validating
        ' Cancel is held locally and written back at the syntaxerror label, so every rejection
        ' path hands its result to the event the same way by jumping there.
        Dim Cancel As Boolean = eventArgs.Cancel
        Dim index As Integer
        Dim SheetName As String
        SheetName = Sheet_Name.Text
        ' Tag must hold the last accepted name before validation runs. The match is
        ' case-sensitive, so a name that differs only in case still runs every check below; the
        ' one against tarpTables skips this table's own entry.
        If Sheet_Name.Text = Sheet_Name.Tag.ToString Then
            Exit Sub
        End If

        ' Every loop upper-cases both sides, so "Flow" clashes with "FLOW"; on a clash the box is
        ' reset to the stored name before cancelling.
        For index = 0 To tarpDataSets.Count - 1
            If tarpDataSets(index).SheetName.ToUpper = SheetName.ToUpper Then
                MsgBox(SheetName & " already exists as a DataSet")
                Sheet_Name.Text = CurrentTable.SheetName
                Cancel = True
                GoTo syntaxerror
            End If
        Next index
        For index = 0 To tarpPlots.Count - 1
            If tarpPlots(index).SheetName.ToUpper = SheetName.ToUpper Then
                MsgBox(SheetName & " already exists as a Plot")
                Sheet_Name.Text = CurrentTable.SheetName
                Cancel = True
                GoTo syntaxerror
            End If
        Next index
        For index = 0 To tarpTables.Count - 1
            ' The first test skips any table whose name exactly equals CurrentTable.SheetName,
            ' which still holds the old name at this point, so the table never clashes with
            ' itself.
            If tarpTables(index).SheetName <> CurrentTable.SheetName AndAlso tarpTables(index).SheetName.ToUpper = SheetName.ToUpper Then
                MsgBox(SheetName & " already exists as a Table")
                Sheet_Name.Text = CurrentTable.SheetName
                Cancel = True
                GoTo syntaxerror
            End If
        Next index

        For index = 0 To tarpGraphicalTables.Count - 1
            If tarpGraphicalTables(index).SheetName.ToUpper = SheetName.ToUpper Then
                MsgBox(SheetName & " already exists as a GraphicalTable")
                Sheet_Name.Text = CurrentTable.SheetName
                Cancel = True
                GoTo syntaxerror
            End If
        Next index

        ' Groups and parameters are checked by their own name fields, so a group named "Temps"
        ' also blocks a table named "temps".
        For index = 0 To tarpGroups.Count - 1
            If tarpGroups(index).GroupName.ToUpper = SheetName.ToUpper Then
                MsgBox(SheetName & " already exists as a Group")
                Sheet_Name.Text = CurrentTable.SheetName
                Cancel = True
                GoTo syntaxerror
            End If
        Next index

        For index = 0 To tarpParameters.Count - 1
            If tarpParameters(index).ParameterName.ToUpper = SheetName.ToUpper Then
                MsgBox(SheetName & " already exists as a Parameter")
                Sheet_Name.Text = CurrentTable.SheetName
                Cancel = True
                GoTo syntaxerror
            End If
        Next index

        ' All six IndexOf calls must return -1 for the name to pass; "A/B" fails on the first and
        ' is reset like a duplicate.
        If (SheetName.IndexOf("/") = -1) And (SheetName.IndexOf("\") = -1) And (SheetName.IndexOf("*") = -1) And (SheetName.IndexOf("?") = -1) And (SheetName.IndexOf("[") = -1) And (SheetName.IndexOf("]") = -1) Then
            'Sheet name is good
        Else
            MsgBox("The following characters are not allowed in Excel sheet names: / \ ? * [ and ]")
            Sheet_Name.Text = CurrentTable.SheetName
            Cancel = True
            GoTo syntaxerror
        End If

        ' Tag, the table and the change flag are updated only after every check has passed, so a
        ' rejected name leaves the stored name and Tag untouched.
        Sheet_Name.Tag = SheetName
        CurrentTable.SheetName = SheetName
        TableChanged = True
syntaxerror:
        eventArgs.Cancel = Cancel
    End Sub
    Private Sub Sheet_Name_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sheet_Name.Leave
        ' A fresh CancelEventArgs is passed, so the Cancel result is thrown away and focus still
        ' moves on, but a bad name is still reset; if Validating already accepted the text, Tag
        ' matches and the call returns at once.
        Sheet_Name_Validating(Sheet_Name, New System.ComponentModel.CancelEventArgs())
    End Sub
    Private Sub Clear_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clear.Click
        ' ReDim to (0) leaves one-element arrays rather than empty ones, and the preview is
        ' redrawn from them afterwards.
        ReDim CurrentTable.Parameters(0)
        ReDim CurrentTable.SourceSheets(0)
        ReDim CurrentTable.Conditional1(0)
        ReDim CurrentTable.Conditional2(0)
        ReDim CurrentTable.Conditional3(0)
        DisplayTablePreview()
        TableChanged = True
    End Sub
    Private Sub Apply_to_All_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Apply_to_All.Click
        Dim index1, index2 As Integer
        ' Tables are matched by sheet name, so the entry sharing the current name is skipped and
        ' receives nothing.
        For index1 = 0 To tarpTables.Count - 1
            If CurrentTable.SheetName <> tarpTables.Item(index1).SheetName Then
                With CurrentTable
                    tarpTables.Item(index1).ConditionalsAreBold = .ConditionalsAreBold
                    tarpTables.Item(index1).FormatBorders = .FormatBorders
                    tarpTables.Item(index1).SheetsOnTop = .SheetsOnTop
                    tarpTables.Item(index1).RepeatHeaders = .RepeatHeaders
                    tarpTables.Item(index1).NumericFormat = .NumericFormat
                    tarpTables.Item(index1).UseNodeSheetRowFormat = .UseNodeSheetRowFormat
                    ' Each target array is resized to the source's upper bound and then filled
                    ' index by index, so after the loop every other table's array has the same
                    ' length as this one's; the target's SheetName is never touched.
                    ReDim tarpTables.Item(index1).Parameters(.Parameters.GetUpperBound(0))
                    For index2 = 0 To .Parameters.GetUpperBound(0)
                        tarpTables.Item(index1).Parameters(index2) = .Parameters(index2)
                    Next index2
                    ReDim tarpTables.Item(index1).SourceSheets(.SourceSheets.GetUpperBound(0))
                    For index2 = 0 To .SourceSheets.GetUpperBound(0)
                        tarpTables.Item(index1).SourceSheets(index2) = .SourceSheets(index2)
                    Next index2


                    ReDim tarpTables.Item(index1).Conditional1(.Conditional1.GetUpperBound(0))
                    For index2 = 0 To .Conditional1.GetUpperBound(0)
                        tarpTables.Item(index1).Conditional1(index2) = .Conditional1(index2)
                    Next index2
                    ReDim tarpTables.Item(index1).Conditional2(.Conditional2.GetUpperBound(0))
                    For index2 = 0 To .Conditional2.GetUpperBound(0)
                        tarpTables.Item(index1).Conditional2(index2) = .Conditional2(index2)
                    Next index2
                    ReDim tarpTables.Item(index1).Conditional3(.Conditional3.GetUpperBound(0))
                    For index2 = 0 To .Conditional3.GetUpperBound(0)
                        tarpTables.Item(index1).Conditional3(index2) = .Conditional3(index2)
                    Next index2
                    ' The eight global conditionals and the two ignore flags are copied as plain
                    ' assignments, with no resizing needed.
                    tarpTables.Item(index1).GlobalConditional1 = .GlobalConditional1

                    tarpTables.Item(index1).GlobalConditional2 = .GlobalConditional2

                    tarpTables.Item(index1).GlobalConditional3 = .GlobalConditional3

                    tarpTables.Item(index1).GlobalConditional4 = .GlobalConditional4

                    tarpTables.Item(index1).GlobalConditional5 = .GlobalConditional5

                    tarpTables.Item(index1).GlobalConditional6 = .GlobalConditional6

                    tarpTables.Item(index1).GlobalConditional7 = .GlobalConditional7

                    tarpTables.Item(index1).GlobalConditional8 = .GlobalConditional8
                    tarpTables.Item(index1).IgnoreGlobalConditionalForRedundant = .IgnoreGlobalConditionalForRedundant
                    tarpTables.Item(index1).IgnoreGlobalConditionalForHeaterControl = .IgnoreGlobalConditionalForHeaterControl
                End With
            End If
        Next index1
    End Sub
    ''' <summary>
    ''' One handler serves three check boxes; it only flags the change, since the box values are
    ''' read elsewhere.
    ''' </summary>
    Private Sub Repeat_Headers_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Repeat_Headers.CheckStateChanged, Format_Borders.CheckStateChanged, Conditionals_Are_Bold.CheckStateChanged
        TableChanged = True
    End Sub
    ''' <summary>
    ''' Only the change flag is set here; the selected format itself is not written to CurrentTable
    ''' in this handler.
    ''' </summary>
    Private Sub Data_Format_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Data_Format.SelectedIndexChanged
        TableChanged = True
    End Sub
    Private Sub Sheets_On_Top_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Sheets_On_Top.CheckedChanged
        ' The guards stop the toggle while no table is loaded or while the form is filling its
        ' controls, so setting the box during load does not flip the stored value.
        If IsNothing(CurrentTable) Then Exit Sub
        If Initializing Then Exit Sub
        ' The stored flag is toggled rather than read from Checked, so it stays in step only if
        ' each event matches one real change after initialization.
        CurrentTable.SheetsOnTop = Not CurrentTable.SheetsOnTop
        DisplayTablePreview()
        TableChanged = True
    End Sub
    Private Sub CopyFormatting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyFormatting.Click
        Dim TempString As String
        ' Each condition is written as five comma-joined fields ended by ';', for example
        ' "Red,White,>,10,0;", repeated for conditions 1 to 3, so field text must not itself
        ' contain ',' or ';'.
        TempString = Condition1_ForeColor.Text & "," & Condition1_BackColor.Text & "," & Condition1_Compare.Text & "," & Condition1_Limit.Text & "," & Condition1_Margin.Text & ";"
        TempString = TempString & Condition2_ForeColor.Text & "," & Condition2_BackColor.Text & "," & Condition2_Compare.Text & "," & Condition2_Limit.Text & "," & Condition2_Margin.Text & ";"
        TempString = TempString & Condition3_ForeColor.Text & "," & Condition3_BackColor.Text & "," & Condition3_Compare.Text & "," & Condition3_Limit.Text & "," & Condition3_Margin.Text & ";"
        FormattingClipboard = TempString
    End Sub
    Private Sub PasteFormatting_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteFormatting.Click
        Dim SectionedString() As String
        Dim ItemString() As String
        Dim cpos As Long
        ' Nothing and the empty string both mean nothing has been copied yet, so the form is left
        ' as it is.
        If IsNothing(FormattingClipboard) Then Exit Sub
        If FormattingClipboard = "" Then Exit Sub
        ' The three ';' groups become sections 0 to 2, and each is split on ',' into items 0 to 4
        ' in the same order CopyFormatting wrote them.
        SectionedString = ParseString(FormattingClipboard, ";", cpos, True)
        ItemString = ParseString(SectionedString(0), ",", cpos, True)
        Condition1_ForeColor.Text = ItemString(0)
        Condition1_BackColor.Text = ItemString(1)
        Condition1_Compare.Text = ItemString(2)
        Condition1_Limit.Text = ItemString(3)
        Condition1_Margin.Text = ItemString(4)
        ItemString = ParseString(SectionedString(1), ",", cpos, True)
        Condition2_ForeColor.Text = ItemString(0)
        Condition2_BackColor.Text = ItemString(1)
        Condition2_Compare.Text = ItemString(2)
        Condition2_Limit.Text = ItemString(3)
        Condition2_Margin.Text = ItemString(4)
        ItemString = ParseString(SectionedString(2), ",", cpos, True)
        Condition3_ForeColor.Text = ItemString(0)
        Condition3_BackColor.Text = ItemString(1)
        Condition3_Compare.Text = ItemString(2)
        Condition3_Limit.Text = ItemString(3)
        Condition3_Margin.Text = ItemString(4)
    End Sub
End Class
End Namespace
