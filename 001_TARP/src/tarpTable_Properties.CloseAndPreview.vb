' Handles closing of a table properties form and draws a grid preview of the table layout being
' edited. OK_Click copies the form's check boxes, numeric format, eight global conditional rules
' and a redundant-ignore bitmask into CurrentTable, then clears TableChanged and closes.
' Cancel_Click restores CurrentTable from OriginalTable and closes. Closing by either button
' raises Closed with TableChanged already False, so the save prompt there only appears when the
' window is closed some other way while edits are pending. DisplayTablePreview rebuilds
' Table_Preview from CurrentTable's 1-based arrays, and ImageCombo_DrawItem owner-draws the colour
' combo boxes.
Imports System.Math
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports Microsoft.Office.Interop
Imports OpenTDv63

Namespace TARP

Partial Class tarpTable_Properties

    Inherits System.Windows.Forms.Form

    Private u As Boolean

    ''' <summary>
    ''' Runs after the form closes; only when TableChanged is still True does it ask whether to keep
    ''' the edits, otherwise it does nothing beyond the sheet name validation.
    ''' </summary>
    Private Sub tarpTable_Properties_Closed(sender As Object, e As EventArgs) Handles MyBase.Closed
        ' The sheet name validation is invoked with a fresh CancelEventArgs whose Cancel value is
        ' never read, so closing continues whatever the validation decides.
        Sheet_Name_Validating(Sheet_Name, New System.ComponentModel.CancelEventArgs)

        If TableChanged Then

            If MsgBox("Do you wish to save changes to " & OriginalTable.SheetName & "?",
                      MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                ' Answering No reverts every edit by copying the saved OriginalTable back over
                ' CurrentTable.
                CurrentTable.CopyFrom(OriginalTable, True)
            Else
                ' Answering Yes writes only the check boxes and the numeric format; the
                ' GlobalConditional fields and ignore settings keep whatever values CurrentTable
                ' already holds.
                With CurrentTable
                    ' CBool of a CheckState gives False for Unchecked (0) and True for Checked (1)
                    ' or Indeterminate (2).
                    .FormatBorders = CBool(Format_Borders.CheckState)
                    .RepeatHeaders = CBool(Repeat_Headers.CheckState)
                    .SheetsOnTop = CBool(Sheets_On_Top.CheckState)
                    .ConditionalsAreBold = CBool(Conditionals_Are_Bold.CheckState)
                    .GroupSubHeadingsAtLeft = CBool(GroupSubHeadingsAtLeft.CheckState)
                    .UseNodeSheetRowFormat = CBool(UseNodeSheetRowFormat.CheckState)
                    ' Requires an item to be selected in Data_Format, since SelectedItem is
                    ' dereferenced directly.
                    .NumericFormat = Data_Format.SelectedItem.ToString
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' Commits all form settings to CurrentTable and closes; validation of the sheet name runs
    ''' first but its outcome does not stop the commit.
    ''' </summary>
    Private Sub OK_Click(sender As Object, e As EventArgs) Handles OK.Click
        Sheet_Name_Validating(Sheet_Name, New System.ComponentModel.CancelEventArgs)

        CurrentTable.FormatBorders = CBool(Format_Borders.CheckState)
        CurrentTable.RepeatHeaders = CBool(Repeat_Headers.CheckState)
        CurrentTable.SheetsOnTop = CBool(Sheets_On_Top.CheckState)
        CurrentTable.ConditionalsAreBold = CBool(Conditionals_Are_Bold.CheckState)
        CurrentTable.GroupSubHeadingsAtLeft = CBool(GroupSubHeadingsAtLeft.CheckState)
        CurrentTable.UseNodeSheetRowFormat = CBool(UseNodeSheetRowFormat.CheckState)
        CurrentTable.NumericFormat = Data_Format.SelectedItem.ToString

        With CurrentTable

            ' All eight rules are blanked first, so a rule whose limit box is empty is stored as
            ' an empty string rather than keeping an older value.
            .GlobalConditional1 = ""
            .GlobalConditional2 = ""
            .GlobalConditional3 = ""
            .GlobalConditional4 = ""
            .GlobalConditional5 = ""
            .GlobalConditional6 = ""
            .GlobalConditional7 = ""
            .GlobalConditional8 = ""
            ' Each rule is packed as compare text, limit, "+", margin, "=", fore colour index,
            ' ";", back colour index; for example compare "<", limit "100", margin "5", fore index
            ' 2 and back index 0 give "<100+5=2;0".
            If Global_Limit_1.Text <> "" Then .GlobalConditional1 = Global_Compare_1.Text & Global_Limit_1.Text & "+" & Global_Margin_1.Text & "=" & Global_ForeColor_1.SelectedIndex.ToString & ";" & Global_BackColor_1.SelectedIndex.ToString
            If Global_Limit_2.Text <> "" Then .GlobalConditional2 = Global_Compare_2.Text & Global_Limit_2.Text & "+" & Global_Margin_2.Text & "=" & Global_ForeColor_2.SelectedIndex.ToString & ";" & Global_BackColor_2.SelectedIndex.ToString
            If Global_Limit_3.Text <> "" Then .GlobalConditional3 = Global_Compare_3.Text & Global_Limit_3.Text & "+" & Global_Margin_3.Text & "=" & Global_ForeColor_3.SelectedIndex.ToString & ";" & Global_BackColor_3.SelectedIndex.ToString
            If Global_Limit_4.Text <> "" Then .GlobalConditional4 = Global_Compare_4.Text & Global_Limit_4.Text & "+" & Global_Margin_4.Text & "=" & Global_ForeColor_4.SelectedIndex.ToString & ";" & Global_BackColor_4.SelectedIndex.ToString
            If Global_Limit_5.Text <> "" Then .GlobalConditional5 = Global_Compare_5.Text & Global_Limit_5.Text & "+" & Global_Margin_5.Text & "=" & Global_ForeColor_5.SelectedIndex.ToString & ";" & Global_BackColor_5.SelectedIndex.ToString
            If Global_Limit_6.Text <> "" Then .GlobalConditional6 = Global_Compare_6.Text & Global_Limit_6.Text & "+" & Global_Margin_6.Text & "=" & Global_ForeColor_6.SelectedIndex.ToString & ";" & Global_BackColor_6.SelectedIndex.ToString
            If Global_Limit_7.Text <> "" Then .GlobalConditional7 = Global_Compare_7.Text & Global_Limit_7.Text & "+" & Global_Margin_7.Text & "=" & Global_ForeColor_7.SelectedIndex.ToString & ";" & Global_BackColor_7.SelectedIndex.ToString
            If Global_Limit_8.Text <> "" Then .GlobalConditional8 = Global_Compare_8.Text & Global_Limit_8.Text & "+" & Global_Margin_8.Text & "=" & Global_ForeColor_8.SelectedIndex.ToString & ";" & Global_BackColor_8.SelectedIndex.ToString

            .IgnoreGlobalConditionalForHeaterControl = Ignore_Limit_Number.Text
            ' Reset to 0 before the flags below add to it, so the result reflects only the current
            ' check boxes.
            .IgnoreGlobalConditionalForRedundant = 0

            ' Check box n adds bit n-1 (1, 2, 4 ... 128); for example boxes 1 and 3 checked give 1
            ' + 4 = 5.
            If IgnoreRedundant1.Checked Then .IgnoreGlobalConditionalForRedundant += 1
            If IgnoreRedundant2.Checked Then .IgnoreGlobalConditionalForRedundant += 2
            If IgnoreRedundant3.Checked Then .IgnoreGlobalConditionalForRedundant += 4
            If IgnoreRedundant4.Checked Then .IgnoreGlobalConditionalForRedundant += 8
            If IgnoreRedundant5.Checked Then .IgnoreGlobalConditionalForRedundant += 16
            If IgnoreRedundant6.Checked Then .IgnoreGlobalConditionalForRedundant += 32
            If IgnoreRedundant7.Checked Then .IgnoreGlobalConditionalForRedundant += 64
            If IgnoreRedundant8.Checked Then .IgnoreGlobalConditionalForRedundant += 128
        End With

        ' Cleared before Close so the Closed handler sees no pending changes and skips the save
        ' prompt.
        TableChanged = False
        Me.Close()
    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles Cancel.Click
        ' Restores the saved copy and clears the flag so the Closed handler does not prompt again.
        CurrentTable.CopyFrom(OriginalTable, True)
        TableChanged = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Rebuilds Table_Preview from CurrentTable: column 0 holds row labels, column i holds
    ''' parameter i, the top rows show headings and one row follows per node number.
    ''' </summary>
    Sub DisplayTablePreview()

        ' Nothing to preview until a table has been assigned.
        If IsNothing(CurrentTable) Then Exit Sub
        Dim i, j As Integer
        Dim NeedsConditional As Boolean
        With CurrentTable
            ' The arrays are used from index 1, with index 0 skipped; conditional rows are shown
            ' when any source sheet is "NodeInfo".
            For i = 1 To .Parameters.GetUpperBound(0)
                If .SourceSheets(i) = "NodeInfo" Then
                    NeedsConditional = True
                    Exit For
                End If
            Next

            ' Rebuilding the columns is retried up to 1000 times, with any exception swallowed;
            ' the first attempt that completes leaves the loop early.
            For j = 1 To 1000
                Try
                    Table_Preview.Columns.Clear()
                    ' One more column than the parameter upper bound, because column 0 is the
                    ' label column; an upper bound of 3 gives 4 columns.
                    For i = 1 To .Parameters.GetUpperBound(0) + 1
                        Table_Preview.Columns.Add("", "")
                        Table_Preview.Columns(i - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                    Next
                    Exit For
                Catch
                End Try
            Next
            ' A For loop that runs to completion leaves j at 1001, meaning every attempt failed,
            ' so the rest of the preview is skipped.
            If j = 1001 Then GoTo 10             '***** if can't add columns, FORGET IT

            ' The NodeInfo layout has five frozen grey heading rows: three conditionals, then
            ' source sheet and parameter in the order set by SheetsOnTop.
            If NeedsConditional Then
                Table_Preview.Rows.Clear()
                Table_Preview.Columns(0).Frozen = True


                For i = 1 To 5
                    Table_Preview.Rows.Add()
                    Table_Preview.Rows(i - 1).Frozen = True
                    For j = 0 To Table_Preview.Columns.Count - 1
                        Table_Preview.Rows(i - 1).Cells(j).Style.BackColor = Color.LightGray
                    Next
                Next
                Table_Preview.Rows(0).Cells(0).Value = "Conditional1"
                Table_Preview.Rows(1).Cells(0).Value = "Conditional2"
                Table_Preview.Rows(2).Cells(0).Value = "Conditional3"
                If .SheetsOnTop Then
                    Table_Preview.Rows(3).Cells(0).Value = "SourceSheet"
                    Table_Preview.Rows(4).Cells(0).Value = "Parameter"
                Else
                    Table_Preview.Rows(3).Cells(0).Value = "Parameter"
                    Table_Preview.Rows(4).Cells(0).Value = "SourceSheet"
                End If

                ' An upper bound of 0 means no node numbers are stored at index 1 or above, so a
                ' single placeholder row is added at row index 5, just below the headings.
                If .NodeNos.GetUpperBound(0) = 0 Then
                    Table_Preview.Rows.Add()
                    Table_Preview.Rows(5).Cells(0).Value = "No Nodes Added"
                    Table_Preview.Rows(5).Cells(0).Style.BackColor = Color.LightGray
                Else
                    ' One row per node number, appended after the heading rows, with the number as
                    ' the grey label in column 0.
                    For i = 1 To .NodeNos.GetUpperBound(0)
                        Table_Preview.Rows.Add()
                        Table_Preview.Rows(Table_Preview.Rows.Count - 1).Cells(0).Value = .NodeNos(i)
                        Table_Preview.Rows(Table_Preview.Rows.Count - 1).Cells(0).Style.BackColor = Color.LightGray
                    Next
                End If

                For i = 0 To Table_Preview.Columns.Count - 1
                    Table_Preview.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Table_Preview.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Next

                Table_Preview.AutoResizeRows()
                Table_Preview.AutoResizeColumns()
            Else
                ' The plain layout has only two frozen grey heading rows, so its placeholder row
                ' sits at index 2.
                For i = 0 To Table_Preview.Columns.Count - 1
                    Table_Preview.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Next

                Table_Preview.Rows.Clear()
                For i = 1 To 2
                    Table_Preview.Rows.Add()
                    Table_Preview.Rows(i - 1).Frozen = True
                    For j = 0 To Table_Preview.Columns.Count - 1
                        Table_Preview.Rows(i - 1).Cells(j).Style.BackColor = Color.LightGray
                    Next
                Next

                If .NodeNos.GetUpperBound(0) = 0 Then
                    Table_Preview.Rows.Add()
                    Table_Preview.Rows(2).Cells(0).Value = "No Nodes Added"
                    Table_Preview.Rows(2).Cells(0).Style.BackColor = Color.LightGray
                Else
                    For i = 1 To .NodeNos.GetUpperBound(0)
                        Table_Preview.Rows.Add()
                        Table_Preview.Rows(Table_Preview.Rows.Count - 1).Cells(0).Value = .NodeNos(i)
                        Table_Preview.Rows(Table_Preview.Rows.Count - 1).Cells(0).Style.BackColor = Color.LightGray
                    Next
                End If
                Table_Preview.Columns(0).Frozen = True

                ' Label order must match the order used when filling the heading cells further
                ' down.
                If .SheetsOnTop Then
                    Table_Preview.Rows(0).Cells(0).Value = "SourceSheet"
                    Table_Preview.Rows(1).Cells(0).Value = "Parameter"
                Else
                    Table_Preview.Rows(0).Cells(0).Value = "Parameter"
                    Table_Preview.Rows(1).Cells(0).Value = "SourceSheet"
                End If
            End If

            ' Fills the heading cells of column i; each branch writes rows in the same order as
            ' the labels set above, for example SheetsOnTop with NodeInfo gives rows 0 to 2 as
            ' conditionals, row 3 as source sheet and row 4 as parameter.
            For i = 1 To .Parameters.GetUpperBound(0)
                If .SheetsOnTop And Not NeedsConditional Then
                    Table_Preview.Rows(0).Cells(i).Value = .SourceSheets(i).ToString
                    Table_Preview.Rows(1).Cells(i).Value = .Parameters(i).ToString

                ElseIf .SheetsOnTop And NeedsConditional Then
                    Table_Preview.Rows(0).Cells(i).Value = .Conditional1(i).ToString
                    Table_Preview.Rows(1).Cells(i).Value = .Conditional2(i).ToString
                    Table_Preview.Rows(2).Cells(i).Value = .Conditional3(i).ToString
                    Table_Preview.Rows(3).Cells(i).Value = .SourceSheets(i).ToString
                    Table_Preview.Rows(4).Cells(i).Value = .Parameters(i).ToString

                ElseIf Not NeedsConditional Then
                    Table_Preview.Rows(0).Cells(i).Value = .Parameters(i).ToString
                    Table_Preview.Rows(1).Cells(i).Value = .SourceSheets(i).ToString

                ElseIf NeedsConditional Then
                    Table_Preview.Rows(0).Cells(i).Value = .Conditional1(i).ToString
                    Table_Preview.Rows(1).Cells(i).Value = .Conditional2(i).ToString
                    Table_Preview.Rows(2).Cells(i).Value = .Conditional3(i).ToString
                    Table_Preview.Rows(3).Cells(i).Value = .Parameters(i).ToString
                    Table_Preview.Rows(4).Cells(i).Value = .SourceSheets(i).ToString
                End If
            Next
        End With
10:
    End Sub

    ''' <summary>
    ''' Owner-draws every global and condition colour combo box, placing the image from
    ''' TextColorImages with the same index as the item before the item's text.
    ''' </summary>
    Private Sub ImageCombo_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles Global_BackColor_1.DrawItem, Global_ForeColor_1.DrawItem, Global_BackColor_8.DrawItem, Global_ForeColor_8.DrawItem, Global_BackColor_4.DrawItem, Global_ForeColor_4.DrawItem, Global_BackColor_7.DrawItem, Global_ForeColor_7.DrawItem, Global_BackColor_3.DrawItem, Global_ForeColor_3.DrawItem, Global_BackColor_6.DrawItem, Global_ForeColor_6.DrawItem, Global_BackColor_2.DrawItem, Global_ForeColor_2.DrawItem, Global_BackColor_5.DrawItem, Global_ForeColor_5.DrawItem, Condition1_ForeColor.DrawItem, Condition1_BackColor.DrawItem, Condition2_ForeColor.DrawItem, Condition2_BackColor.DrawItem, Condition3_ForeColor.DrawItem, Condition3_BackColor.DrawItem
        Dim LocalImages As ImageList = TextColorImages
        Dim combo As ComboBox = CType(sender, ComboBox)

        ' Text color: black, or white when the item is selected.
        Dim b As System.Drawing.Color = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Black)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            b = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.White)
        End If
        Dim f As Font = e.Font
        ' DrawItem can be raised with Index -1 when there is no item to draw, so only the default
        ' drawing happens then.
        If e.Index >= 0 Then
            e.DrawBackground()
            e.DrawFocusRectangle()
            ' The image index is the item index, so TextColorImages must hold one image per item
            ' in the same order.
            LocalImages.Draw(e.Graphics, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Index)
            Using tbrush As New SolidBrush(b)
                ' Text starts 4 pixels past the image width; with 16-pixel images it is drawn at
                ' Left + 20.
                e.Graphics.DrawString(combo.Items(e.Index).ToString(), f, tbrush, e.Bounds.Left + 4 + LocalImages.ImageSize.Width, e.Bounds.Top + 2)
            End Using
        End If
    End Sub

End Class
End Namespace
