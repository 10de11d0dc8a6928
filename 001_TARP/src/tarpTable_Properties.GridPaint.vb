' Paints merged header cells over two grids: in one frozen row, neighbouring cells with the same
' non-empty text are drawn as one shaded, bordered box with the text centred across it. One Paint
' handler serves both grids. It picks the background colour and the row to scan from the sender's
' name, and reads grid members late-bound through Object. The brushes and pen created at the start
' are disposed on both the normal exit and the error exit.
Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    Private Sub Grid_Paint(sender As Object, e As PaintEventArgs) Handles Table_Preview.Paint, PredefinedTableSample.Paint
        Dim fnt As Font = sender.Font
        Dim pt As New System.Drawing.SolidBrush(sender.GridColor)
        Dim bg As New System.Drawing.SolidBrush(Color.LightGray)
        Dim pn As New System.Drawing.Pen(pt)
        Dim r As Integer
        Dim c As Integer
        Dim k As Integer
        Dim MC As Integer
        Dim L As Single
        Dim t As Single
        Dim w As Single
        Dim h As Single
        Dim th As Single
        Dim C0 As Integer
        Dim C1 As Single
        Dim MV0 As String
        Dim MC0 As Integer
        ' The sample grid gets a white background instead of light grey. Its first row is frozen
        ' so that row qualifies for merging below.
        If sender.name = "PredefinedTableSample" Then
            bg.Dispose()
            bg = New SolidBrush(Color.White)
            If sender.rows.count > 0 Then
                sender.Rows(0).Frozen = True
            End If
        End If
        ' Any failure while painting jumps to EH. EH still resumes layout and disposes the drawing
        ' objects.
        On Error GoTo EH
        MyBase.OnPaint(e)
        Me.SuspendLayout()
        r = 0
        ' In the preview grid, the merged row moves to index 3 when row 2 is frozen. Otherwise row
        ' 0 is scanned.
        If sender.name = "Table_Preview" Then
            If sender.rows.count > 2 AndAlso sender.rows(2).frozen Then
                r = 3
            End If
        End If
        MV0 = ""
        MC0 = -1
        ' Only the single row r is processed, and only when that row is frozen.
        For k = r To r
            If sender.rows.count > k AndAlso sender.Rows(k).Frozen Then
                MV0 = sender.Rows(k).Cells(0).Value
                C0 = 0
                For c = 1 To sender.Columns.Count - 1
                    ' C0 marks where the current run of equal, non-empty values starts. For
                    ' example, with A,A,A,B the run closes at c=2 because the next cell differs,
                    ' so one box spans columns 0 to 2. The lone B never forms a run.
                    If (MV0 <> "") And MV0 = sender.Rows(k).Cells(c).Value Then
                        If c = sender.Columns.Count - 1 Then
                            MC0 = c
                        Else
                            If MV0 <> sender.Rows(k).Cells(c + 1).Value Then
                                MC0 = c
                            End If
                        End If
                    Else
                        C0 = c
                        MC0 = -1
                        MV0 = sender.Rows(k).Cells(c).Value
                    End If
                    ' MC0 is set only on a run's last column, so each merged box is drawn once.
                    If MC0 <> -1 Then
                        L = sender.GetCellDisplayRectangle(C0, k, True).Left - 1
                        t = sender.GetCellDisplayRectangle(C0, k, True).Top - 1
                        h = sender.GetCellDisplayRectangle(C0, k, True).Height
                        C1 = 0
                        For MC = C0 To MC0
                            C1 = C1 + sender.GetCellDisplayRectangle(MC, k, True).Width
                        Next
                        ' The box is clipped so it does not extend past the grid's right edge.
                        If sender.width < L + C1 Then
                            C1 = sender.width - L
                        End If
                        ' A zero height means the cell is not displayed, so nothing is drawn.
                        If h <> 0 Then
                            e.Graphics.FillRectangle(bg, L, t, C1, h)
                            e.Graphics.DrawLine(pn, L, t, L, t + h)
                            e.Graphics.DrawLine(pn, L, t, L + C1, t)
                            e.Graphics.DrawLine(pn, L + C1, t + h, L, t + h)
                            e.Graphics.DrawLine(pn, L + C1, t + h, L + C1, t)
                            w = e.Graphics.MeasureString(MV0, fnt).Width
                            th = e.Graphics.MeasureString(MV0, fnt).Height
                            ' Text is drawn only if it fits inside the merged width.
                            If w <= C1 Then
                                e.Graphics.DrawString(MV0, fnt, Brushes.Black, L + (C1 - w) / 2, t + (h - th) / 2)
                            End If
                        End If
                    End If
                    ' This handles a visible cell whose left neighbour has zero display width,
                    ' such as a column scrolled out of view, when the cell's text is wider than
                    ' the cell. The box restarts at this column and absorbs following equal cells,
                    ' and the text is centred even if it overflows.
                    If c > 0 AndAlso sender.GetCellDisplayRectangle(c, k, True).Width <> 0 AndAlso
                        sender.GetCellDisplayRectangle(c - 1, k, True).Width = 0 AndAlso
                        sender.GetCellDisplayRectangle(c, k, True).Width < e.Graphics.MeasureString(sender.rows(k).cells(c).value, fnt).Width Then
                        MV0 = sender.Rows(k).Cells(c).Value
                        C0 = c
                        L = sender.GetCellDisplayRectangle(C0, k, True).Left - 1
                        t = sender.GetCellDisplayRectangle(C0, k, True).Top - 1
                        h = sender.GetCellDisplayRectangle(C0, k, True).Height
                        C1 = sender.GetCellDisplayRectangle(C0, k, True).width

                        For MC = c + 1 To sender.columns.count - 1
                            If MV0 = sender.Rows(k).Cells(MC).Value Then
                                C1 = C1 + sender.GetCellDisplayRectangle(MC, k, True).width
                            Else
                                Exit For
                            End If
                        Next
                        e.Graphics.FillRectangle(bg, L, t, C1, h)
                        e.Graphics.DrawLine(pn, L, t, L, t + h)
                        e.Graphics.DrawLine(pn, L, t, L + C1, t)
                        e.Graphics.DrawLine(pn, L + C1, t + h, L, t + h)
                        e.Graphics.DrawLine(pn, L + C1, t + h, L + C1, t)
                        w = e.Graphics.MeasureString(MV0, fnt).Width
                        th = e.Graphics.MeasureString(MV0, fnt).Height
                        e.Graphics.DrawString(MV0, fnt, Brushes.Black, L + (C1 - w) / 2, t + (h - th) / 2)
                    End If
                Next
            End If
        Next
        ' Layout resumes and the drawing objects are freed on the normal path. EH repeats this
        ' cleanup for the error path.
        Me.ResumeLayout()
        pn.Dispose()
        pt.Dispose()
        bg.Dispose()
        Exit Sub
EH:
        Me.ResumeLayout()
        pn.Dispose()
        pt.Dispose()
        bg.Dispose()
    End Sub
End Class
End Namespace
