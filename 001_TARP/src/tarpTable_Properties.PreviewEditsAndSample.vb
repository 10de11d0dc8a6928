' Handles editing of the table preview grid and the predefined-table sample on the table
' properties form. Pressing Delete removes the current column from the grid and from the parallel
' per-column arrays of CurrentTable (Parameters, SourceSheets, Conditional1 to 3). When the last
' NodeInfo column goes, it first collapses the three extra rows. A right-button drag is spread
' over MouseDown, MouseMove and MouseUp through the shared ColumnDragging and SelectedColumn
' fields, and swaps the dragged column with each column the pointer enters. Choosing a predefined
' table fills a two-row sample grid from the flat PredefinedTables list.
Imports TARP.Common

Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    Private Sub Table_Preview_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Table_Preview.KeyUp

        Dim c As Integer
        Dim u As Integer

        ' With no columns there is no current cell to act on, so the handler returns early.
        If Table_Preview.Columns.Count = 0 Then
            Exit Sub
        End If

        If e.KeyCode = Keys.Delete Then

            ' A frozen row 2 marks the state where rows 2 to 4 sit between the header rows and the
            ' data; the NodeInfo handling and the later row shifts depend on this test.
            If Table_Preview.Rows(2).Frozen Then
                If CurrentTable.SourceSheets(Table_Preview.CurrentCell.ColumnIndex) = "NodeInfo" Then
                    ' Search for another NodeInfo column. The loop finishes with c equal to
                    ' Columns.Count only when none is found; e.g. with 4 columns and no other
                    ' match, c ends at 4.
                    For c = 1 To Table_Preview.Columns.Count - 1
                        If c <> Table_Preview.CurrentCell.ColumnIndex And CurrentTable.SourceSheets(c) = "NodeInfo" Then
                            Exit For
                        End If
                    Next c
                    If c = Table_Preview.Columns.Count Or (Table_Preview.Columns.Count = 2 AndAlso CurrentTable.SourceSheets(1) = "NodeInfo") Then
                        ' Answering No leaves both the grid and CurrentTable untouched.
                        If MsgBox("Deleting this column will remove any Conditional Formatting.  OK to Proceed?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                        ' Column 0 moves up three rows so its labels still line up once the last
                        ' three rows are removed; e.g. with 8 rows, rows 3 to 7 land in rows 0 to
                        ' 4.
                        For c = 0 To Table_Preview.Rows.Count - 4
                            Table_Preview.Rows(c).Cells(0).Value = Table_Preview.Rows(c + 3).Cells(0).Value
                        Next c
                        ' Rows 3 and 4 become the new header rows 0 and 1, and every column's
                        ' conditional entries are cleared, as the prompt warns.
                        For c = 1 To Table_Preview.Columns.Count - 1
                            Table_Preview.Rows(0).Cells(c).Value = Table_Preview.Rows(3).Cells(c).Value
                            Table_Preview.Rows(1).Cells(c).Value = Table_Preview.Rows(4).Cells(c).Value
                            CurrentTable.Conditional1(c) = ""
                            CurrentTable.Conditional2(c) = ""
                            CurrentTable.Conditional3(c) = ""
                        Next c
                        ' Dropping the last three rows ends the frozen three-row state, so the
                        ' column shift further down no longer touches rows 2 to 4.
                        For c = 1 To 3
                            Table_Preview.Rows.RemoveAt(Table_Preview.Rows.Count - 1)
                        Next c
                        ' The two header rows stay frozen. Any rows 2 to 4 that remain become
                        ' ordinary rows, blanked with a white background.
                        Table_Preview.Rows(0).Frozen = True
                        Table_Preview.Rows(1).Frozen = True
                        If Table_Preview.Rows.Count > 2 Then
                            Table_Preview.Rows(2).Frozen = False
                            For c = 1 To Table_Preview.Columns.Count - 1
                                Table_Preview.Rows(2).Cells(c).Style.BackColor = Color.White
                                Table_Preview.Rows(2).Cells(c).Value = ""
                            Next c
                        End If
                        If Table_Preview.Rows.Count > 3 Then
                            Table_Preview.Rows(3).Frozen = False
                            For c = 1 To Table_Preview.Columns.Count - 1
                                Table_Preview.Rows(3).Cells(c).Style.BackColor = Color.White
                                Table_Preview.Rows(3).Cells(c).Value = ""
                            Next c
                        End If
                        If Table_Preview.Rows.Count > 4 Then
                            Table_Preview.Rows(4).Frozen = False
                            For c = 1 To Table_Preview.Columns.Count - 1
                                Table_Preview.Rows(4).Cells(c).Style.BackColor = Color.White
                                Table_Preview.Rows(4).Cells(c).Value = ""
                            Next c
                        End If
                    End If
                End If
            End If

            ' If it is allowed, delete the column by first deallocating any associated memory
            ' and then compressing the array.
            With CurrentTable
                ' Column 0 is never deleted. The arrays are indexed by grid column, so entries and
                ' grid cells right of the current column both move one place left. The grid's last
                ' column is then removed and the arrays shrink by one; e.g. with upper bound 3 and
                ' column 1 current, entries 2 and 3 move to 1 and 2 and the arrays end at index 2.
                If Table_Preview.CurrentCell.ColumnIndex <> 0 Then
                    u = .Parameters.GetUpperBound(0)
                    For c = Table_Preview.CurrentCell.ColumnIndex To u - 1
                        .Parameters(c) = .Parameters(c + 1)
                        .SourceSheets(c) = .SourceSheets(c + 1)
                        .Conditional1(c) = .Conditional1(c + 1)
                        .Conditional2(c) = .Conditional2(c + 1)
                        .Conditional3(c) = .Conditional3(c + 1)
                        Table_Preview.Rows(0).Cells(c).Value = Table_Preview.Rows(0).Cells(c + 1).Value
                        Table_Preview.Rows(1).Cells(c).Value = Table_Preview.Rows(1).Cells(c + 1).Value
                        If Table_Preview.Rows(2).Frozen Then
                            Table_Preview.Rows(2).Cells(c).Value = Table_Preview.Rows(2).Cells(c + 1).Value
                            Table_Preview.Rows(3).Cells(c).Value = Table_Preview.Rows(3).Cells(c + 1).Value
                            Table_Preview.Rows(4).Cells(c).Value = Table_Preview.Rows(4).Cells(c + 1).Value
                        End If
                    Next c
                    Table_Preview.Columns.RemoveAt(Table_Preview.Columns.Count - 1)
                    ReDim Preserve .Parameters(u - 1)
                    ReDim Preserve .SourceSheets(u - 1)
                    ReDim Preserve .Conditional1(u - 1)
                    ReDim Preserve .Conditional2(u - 1)
                    ReDim Preserve .Conditional3(u - 1)
                End If

                ' TableChanged is set even when column 0 was current and nothing was removed;
                ' conditional formatting is redrawn only while the frozen extra rows remain.
                TableChanged = True
                If Table_Preview.Rows.Count > 2 Then
                    If Table_Preview.Rows(2).Frozen Then
                        Call DisplayConditionalFormatting(Table_Preview, New System.EventArgs)
                    End If
                End If
            End With
        End If
    End Sub

    Private Sub Table_Preview_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Table_Preview.MouseDown

        ' Only the right button starts a drag. The column dragged is the current cell's column,
        ' not the one under the pointer.
        If e.Button = MouseButtons.Right Then
            ColumnDragging = True
            SelectedColumn = Table_Preview.CurrentCell.ColumnIndex
        End If
    End Sub

    Private Sub Table_Preview_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Table_Preview.MouseMove

        Dim c As Integer
        Dim v As Integer
        Dim s As String
        Dim x As Long

        If ColumnDragging And e.Button = MouseButtons.Right Then
            ' Hit-testing the pointer gives the column underneath, or -1 when it is over no
            ' column.
            v = sender.hittest(e.X, e.Y).columnindex
            x = 0
            c = 1
            With Me.CreateGraphics
                Dim smult As Single, smulty As Single
                Dim dpix As Single, dpiy As Single
                ' Get the DPI (dots per inch) values.
                dpix = .DpiX
                dpiy = .DpiY
                smult = 1440 / dpix
                smulty = 1440 / dpiy
            End With
            x = x + 1
            ' Column 0 and positions outside the columns are never swap targets. Each swap
            ' exchanges rows 0 and 1 (and rows 2 to 4 when row 2 is frozen) plus the five parallel
            ' arrays, keeping grid and CurrentTable in step.
            If v <> SelectedColumn And v > 0 Then
                s = Table_Preview.Rows(0).Cells(v).Value
                Table_Preview.Rows(0).Cells(v).Value = Table_Preview.Rows(0).Cells(SelectedColumn).Value
                Table_Preview.Rows(0).Cells(SelectedColumn).Value = s

                s = Table_Preview.Rows(1).Cells(v).Value
                Table_Preview.Rows(1).Cells(v).Value = Table_Preview.Rows(1).Cells(SelectedColumn).Value
                Table_Preview.Rows(1).Cells(SelectedColumn).Value = s

                If Table_Preview.Rows(2).Frozen Then
                    s = Table_Preview.Rows(2).Cells(v).Value
                    Table_Preview.Rows(2).Cells(v).Value = Table_Preview.Rows(2).Cells(SelectedColumn).Value
                    Table_Preview.Rows(2).Cells(SelectedColumn).Value = s

                    s = Table_Preview.Rows(3).Cells(v).Value
                    Table_Preview.Rows(3).Cells(v).Value = Table_Preview.Rows(3).Cells(SelectedColumn).Value
                    Table_Preview.Rows(3).Cells(SelectedColumn).Value = s

                    s = Table_Preview.Rows(4).Cells(v).Value
                    Table_Preview.Rows(4).Cells(v).Value = Table_Preview.Rows(4).Cells(SelectedColumn).Value
                    Table_Preview.Rows(4).Cells(SelectedColumn).Value = s
                End If

                With CurrentTable
                    s = .Parameters(v)
                    .Parameters(v) = .Parameters(SelectedColumn)
                    .Parameters(SelectedColumn) = s

                    s = .SourceSheets(v)
                    .SourceSheets(v) = .SourceSheets(SelectedColumn)
                    .SourceSheets(SelectedColumn) = s

                    s = .Conditional1(v)
                    .Conditional1(v) = .Conditional1(SelectedColumn)
                    .Conditional1(SelectedColumn) = s

                    s = .Conditional2(v)
                    .Conditional2(v) = .Conditional2(SelectedColumn)
                    .Conditional2(SelectedColumn) = s

                    s = .Conditional3(v)
                    .Conditional3(v) = .Conditional3(SelectedColumn)
                    .Conditional3(SelectedColumn) = s
                End With

                ' Following the column to its new index lets later moves carry it further; e.g.
                ' from column 1, entering 2 and then 3 swaps 1 with 2 and then 2 with 3, so it
                ' ends at 3 with the others shifted left.
                SelectedColumn = v
            End If
        End If

    End Sub

    Private Sub Table_Preview_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Table_Preview.MouseUp

        If e.Button = MouseButtons.Right Then

            ' Ending the drag resets SelectedColumn to -1, so MouseMove does nothing until the
            ' next right-button press.
            ColumnDragging = False
            SelectedColumn = -1

        End If
    End Sub

    Private Sub Predefined_Table_List_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Predefined_Table_List.SelectedIndexChanged

        Dim fso As Common.FSO2
        Dim c As Integer
        Dim d As String
        Dim units As String
        Dim sheet_text As String
        Dim sheets() As String
        Dim unit_text() As String

        fso = New Common.FSO2
        Dim mapped As Boolean

        ' Fill out Excel Data Definitions and Input Variables.
        sheet_text = ""
        units = ""
        ' PredefinedTables holds three entries per table. For list index i, the sheet list and
        ' unit list sit at 3i+2 and 3i+3 in either order, e.g. 5 and 6 for i = 1. Text starting
        ' with Data or Lim is read as the unit list, and mapped records that it came first.
        d = PredefinedTables(Predefined_Table_List.SelectedIndex * 3 + 2)
        If d Like "Data*" Or d Like "Lim*" Then
            units = d
            mapped = True
        Else
            sheet_text = d
            mapped = False
        End If
        d = PredefinedTables(Predefined_Table_List.SelectedIndex * 3 + 3)
        If d Like "Data*" Or d Like "Lim*" Then
            units = d
        Else
            sheet_text = d
        End If
        sheets = Common.ParseString(sheet_text, ",", c, True)
        unit_text = Common.ParseString(units, ",", c, True)

        ' Both lists must have the same number of items; Stop halts under the debugger when they
        ' differ.
        If Not (sheets.GetUpperBound(0) = unit_text.GetUpperBound(0)) Then Stop
        With PredefinedTableSample
            .Rows.Clear()
            .Columns.Clear()
            ' The sample gets one centred, auto-sized column per list item and exactly two rows.
            For c = 1 To sheets.GetUpperBound(0) + 1
                .Columns.Add("", "")
                .Columns(.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                .Columns(.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
            Next c
            .Rows.Add()
            .Rows.Add()

            ' Rows keep the order the lists had in PredefinedTables: unit list on top when mapped,
            ' sheet list on top otherwise.
            If mapped Then
                For c = 0 To sheets.GetUpperBound(0)
                    .Rows(0).Cells(c).Value = unit_text(c)
                    .Rows(1).Cells(c).Value = sheets(c)
                Next c
            Else
                For c = 0 To sheets.GetUpperBound(0)
                    .Rows(0).Cells(c).Value = sheets(c)
                    .Rows(1).Cells(c).Value = unit_text(c)
                Next c
            End If
        End With
    End Sub

End Class
End Namespace
