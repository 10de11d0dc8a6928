' Draws a preview of colored limit bands with an error bar under the user-point rows. When the
' form closes, it writes the dialog's choices back into CurrentTable, and it also runs the combo
' boxes that feed those choices. Choosing a user point's sheet refills that row's timestep list
' from the matching data set. Closing later turns the chosen list position into a "TS(n)" string,
' so the order in which that list is filled fixes the numbers stored. The symbol, color, line
' style and weight combos are owner-drawn, pairing each item with the image at the same index in
' one of several image lists.
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class tarpGraphicalTable_Properties
    Inherits System.Windows.Forms.Form

    Private Sub tarpGraphicalTable_Properties_Paint(sender As Object, e As PaintEventArgs) Handles Me.Paint
        ' Draw preview
        Dim Li As New Pen(Color.Black, 4)
        Dim aBrush As SolidBrush
        Dim G As Graphics = e.Graphics
        Dim X, Y, W, H As Integer

        ' Get reference area for preview
        X = OuterLimitLow.Left
        ' The preview spans from the left edge of the lower outer limit box to the right edge of
        ' the upper outer limit box, so it lines up with the limit controls above it.
        W = OuterLimitHigh.Left + OuterLimitHigh.Width - X
        ' The band sits 5 pixels below the sixth user point's back color box and is exactly one
        ' box high.
        Y = UP6_BackColor.Top + UP6_BackColor.Height + 5
        H = 1 * UP6_BackColor.Height
        ' The division yields a Double that is rounded into the Integer, so W = 403 gives 50.375
        ' and W22 = 50; each band below is inset by one more W22 on both sides.
        Dim W22 As Integer = W / 8 ' 1/2 inch

        ' Example with W = 400 and W22 = 50: red covers all 400, yellow starts at X+50 and covers
        ' 300, white starts at X+100 and covers 200, leaving equal red and yellow strips at both
        ' ends.
        aBrush = New SolidBrush(Color.Red)
        G.FillRectangle(aBrush, X, Y, W, H)
        ' Each brush is released before the variable is pointed at a new one; the last, white
        ' brush stays alive until after the error bar is drawn.
        aBrush.Dispose()
        aBrush = New SolidBrush(Color.Yellow)
        G.FillRectangle(aBrush, X + W22, Y, W - 2 * W22, H)
        aBrush.Dispose()
        aBrush = New SolidBrush(Color.White)
        G.FillRectangle(aBrush, X + 2 * W22, Y, W - 4 * W22, H)

        ' Draw error bar
        G.DrawLine(Li, CSng(X + 2.7 * W22), CSng(Y + H / 2), CSng(X + 4.8 * W22), CSng(Y + H / 2))
        ' The bar runs from 2.7 to 4.8 W22 from X, inside the white band that covers 2 to 6 W22;
        ' with W22 = 50 that is X+135 to X+240, and these end caps cover the middle half of the
        ' band height.
        G.DrawLine(Li, CSng(X + 2.7 * W22), CSng(Y + H / 4), CSng(X + 2.7 * W22), CSng(Y + H / 4 * 3))
        G.DrawLine(Li, CSng(X + 4.8 * W22), CSng(Y + H / 4), CSng(X + 4.8 * W22), CSng(Y + H / 4 * 3))

        ' dispose of used objects
        aBrush.Dispose()
        Li.Dispose()

    End Sub

    ''' <summary>
    ''' This handler does not set e.Cancel; whenever the form closes it copies the form's current
    ''' state into CurrentTable field by field.
    ''' </summary>
    Private Sub tarpGraphicalTable_Properties_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Update re_assigned properties in tarpSession
        ' ----------------------------------------------
        ' Define limit values for tarpGraphicalTable

        ' Lower cutoff 
        If Not IsNothing(OuterLimitLow.SelectedItem) Then CurrentTable.LowerOuterLimit = OuterLimitLow.SelectedItem.ToString
        ' As for the lower outer limit, each limit is overwritten only when its list has a
        ' selection, so an empty selection keeps the table's previous limit.
        If Not IsNothing(InnerLimitLow.SelectedItem) Then CurrentTable.LowerInnerLimit = InnerLimitLow.SelectedItem.ToString
        If Not IsNothing(InnerLimitHigh.SelectedItem) Then CurrentTable.UpperInnerLimit = InnerLimitHigh.SelectedItem.ToString
        If Not IsNothing(OuterLimitHigh.SelectedItem) Then CurrentTable.UpperOuterLimit = OuterLimitHigh.SelectedItem.ToString
        Dim u, CC As Integer

        ' Min and Max
        If MinSheet.SelectedIndices.Count > 0 Then
            ' ReDim takes the count as the upper bound, and the loop fills slots 1 to count, so
            ' the array is one-based and slot 0 stays Nothing; three selected sheets give
            ' MinSheets(0 To 3) with names in 1 to 3. With no selection the old array is left as
            ' it was.
            ReDim CurrentTable.MinSheets(MinSheet.SelectedIndices.Count)
            For u = 0 To MinSheet.SelectedItems.Count - 1
                CurrentTable.MinSheets(u + 1) = MinSheet.SelectedItems.Item(u).ToString
            Next
        End If
        If MaxSheet.SelectedIndices.Count > 0 Then
            ' MaxSheets gets the same one-based layout, and keeps its previous contents when
            ' nothing is selected.
            ReDim CurrentTable.MaxSheets(MaxSheet.SelectedIndices.Count)
            For u = 0 To MaxSheet.SelectedItems.Count - 1
                CurrentTable.MaxSheets(u + 1) = MaxSheet.SelectedItems.Item(u).ToString
            Next
        End If

        ' Reset table title and sheetnames if modified
        CurrentTable.Title = Plot_Title.Text
        ' Title and sheet name are copied unconditionally, so an emptied text box stores an empty
        ' string.
        CurrentTable.SheetName = Plot_Sheet.Text

        ' The error bar settings are stored as the text shown in each combo, not as an index.
        CurrentTable.ErrorBar.LineStyle = Line_Style.Text
        CurrentTable.ErrorBar.LineColor = Line_Color.Text
        CurrentTable.ErrorBar.LineWeight = Line_Weight.Text

        ' User points
        If UP1_Sheet.Text.Trim <> "" AndAlso UP1_Symbol.Text.Trim <> "" AndAlso UP1_ForeColor.Text.Trim <> "" AndAlso
                UP1_BackColor.Text.Trim <> "" AndAlso UP1_Timestep.Text.Trim <> "" Then
            ' A point is stored only when sheet, symbol, both colors and timestep all have
            ' non-blank text; if any one is blank the Else branch resets the whole point, dropping
            ' its earlier settings.
            CurrentTable.UserPoint1.SheetName = UP1_Sheet.Text
            CurrentTable.UserPoint1.Symbol = UP1_Symbol.Text
            CurrentTable.UserPoint1.ForeColor = UP1_ForeColor.Text
            CurrentTable.UserPoint1.BackColor = UP1_BackColor.Text
            ' Any check state other than Checked, including Indeterminate, stores False.
            If UP1_Shadow.CheckState = CheckState.Checked Then
                CurrentTable.UserPoint1.Shadow = True
            Else
                CurrentTable.UserPoint1.Shadow = False
            End If
            ' A size text that is not numeric is skipped, and the point keeps its previous size.
            If IsNumeric(UP1_Size.Text) Then CurrentTable.UserPoint1.Size = CInt(UP1_Size.Text)
            CurrentTable.UserPoint1.Description = UP1_Description.Text
            ' Update timestep format to TS(n)
            Select Case UP1_Timestep.Text
                ' The three summary entries are stored by name, not by position.
                Case "Min", "Avg", "Max"
                    CurrentTable.UserPoint1.TimeStep = UP1_Timestep.Text
                Case Else
                    ' Other entries are stored by list position rather than text: with items 0,
                    ' 10, 20, Min, choosing 20 stores "TS(2)". The list holds only steps flagged
                    ' for output, so n counts flagged steps, not the data set's raw step index.
                    CurrentTable.UserPoint1.TimeStep = "TS(" & UP1_Timestep.SelectedIndex & ")"
            End Select
        Else
            ' Reset values
            CurrentTable.UserPoint1.SheetName = ""
            ' An incomplete row resets to blank texts, no shadow, size 5 and a default
            ' description: "User Point n" for points 1 to 3, an empty string for points 4 to 6.
            CurrentTable.UserPoint1.Symbol = ""
            CurrentTable.UserPoint1.ForeColor = ""
            CurrentTable.UserPoint1.BackColor = ""
            CurrentTable.UserPoint1.TimeStep = ""
            CurrentTable.UserPoint1.Shadow = False
            CurrentTable.UserPoint1.Size = 5
            CurrentTable.UserPoint1.Description = "User Point 1"
        End If

        ' Points 2 to 6 follow the same rules as point 1; the size, description and timestep
        ' assignments come in a different order, which changes nothing because each writes a
        ' separate field.
        If UP2_Sheet.Text.Trim <> "" AndAlso UP2_Symbol.Text.Trim <> "" AndAlso UP2_ForeColor.Text.Trim <> "" AndAlso
                UP2_BackColor.Text.Trim <> "" AndAlso UP2_Timestep.Text.Trim <> "" Then
            CurrentTable.UserPoint2.SheetName = UP2_Sheet.Text
            CurrentTable.UserPoint2.Symbol = UP2_Symbol.Text
            CurrentTable.UserPoint2.ForeColor = UP2_ForeColor.Text
            CurrentTable.UserPoint2.BackColor = UP2_BackColor.Text
            If UP2_Shadow.CheckState = CheckState.Checked Then
                CurrentTable.UserPoint2.Shadow = True
            Else
                CurrentTable.UserPoint2.Shadow = False
            End If
            ' Update timestep format to TS(n)
            Select Case UP2_Timestep.Text
                Case "Min", "Avg", "Max"
                    CurrentTable.UserPoint2.TimeStep = UP2_Timestep.Text
                Case Else
                    CurrentTable.UserPoint2.TimeStep = "TS(" & UP2_Timestep.SelectedIndex & ")"
            End Select
            ' IsNumeric also accepts decimal text, which CInt rounds half to even, so "7.5" stores
            ' 8 and "6.5" stores 6.
            If IsNumeric(UP2_Size.Text) Then CurrentTable.UserPoint2.Size = CInt(UP2_Size.Text)
            CurrentTable.UserPoint2.Description = UP2_Description.Text
        Else
            ' Reset values
            CurrentTable.UserPoint2.SheetName = ""
            CurrentTable.UserPoint2.Symbol = ""
            CurrentTable.UserPoint2.ForeColor = ""
            CurrentTable.UserPoint2.BackColor = ""
            CurrentTable.UserPoint2.TimeStep = ""
            CurrentTable.UserPoint2.Shadow = False
            CurrentTable.UserPoint2.Size = 5
            CurrentTable.UserPoint2.Description = "User Point 2"
        End If

        If UP3_Sheet.Text.Trim <> "" AndAlso UP3_Symbol.Text.Trim <> "" AndAlso UP3_ForeColor.Text.Trim <> "" AndAlso
                Up3_BackColor.Text.Trim <> "" AndAlso UP3_Timestep.Text.Trim <> "" Then
            CurrentTable.UserPoint3.SheetName = UP3_Sheet.Text
            CurrentTable.UserPoint3.Symbol = UP3_Symbol.Text
            CurrentTable.UserPoint3.ForeColor = UP3_ForeColor.Text
            CurrentTable.UserPoint3.BackColor = Up3_BackColor.Text
            If UP3_Shadow.CheckState = CheckState.Checked Then
                CurrentTable.UserPoint3.Shadow = True
            Else
                CurrentTable.UserPoint3.Shadow = False
            End If
            If IsNumeric(UP3_Size.Text) Then CurrentTable.UserPoint3.Size = CInt(UP3_Size.Text)
            CurrentTable.UserPoint3.Description = UP3_Description.Text
            ' Update timestep format to TS(n)
            Select Case UP3_Timestep.Text
                Case "Min", "Avg", "Max"
                    CurrentTable.UserPoint3.TimeStep = UP3_Timestep.Text
                Case Else
                    CurrentTable.UserPoint3.TimeStep = "TS(" & UP3_Timestep.SelectedIndex & ")"
            End Select
        Else
            ' Reset values
            CurrentTable.UserPoint3.SheetName = ""
            CurrentTable.UserPoint3.Symbol = ""
            CurrentTable.UserPoint3.ForeColor = ""
            CurrentTable.UserPoint3.BackColor = ""
            CurrentTable.UserPoint3.TimeStep = ""
            CurrentTable.UserPoint3.Shadow = False
            CurrentTable.UserPoint3.Size = 5
            CurrentTable.UserPoint3.Description = "User Point 3"
        End If
        If UP4_Sheet.Text.Trim <> "" AndAlso UP4_Symbol.Text.Trim <> "" AndAlso UP4_ForeColor.Text.Trim <> "" AndAlso
                UP4_BackColor.Text.Trim <> "" AndAlso UP4_Timestep.Text.Trim <> "" Then
            CurrentTable.UserPoint4.SheetName = UP4_Sheet.Text
            CurrentTable.UserPoint4.Symbol = UP4_Symbol.Text
            CurrentTable.UserPoint4.ForeColor = UP4_ForeColor.Text
            CurrentTable.UserPoint4.BackColor = UP4_BackColor.Text
            If UP4_Shadow.CheckState = CheckState.Checked Then
                CurrentTable.UserPoint4.Shadow = True
            Else
                CurrentTable.UserPoint4.Shadow = False
            End If
            ' Update timestep format to TS(n)
            Select Case UP4_Timestep.Text
                Case "Min", "Avg", "Max"
                    CurrentTable.UserPoint4.TimeStep = UP4_Timestep.Text
                Case Else
                    CurrentTable.UserPoint4.TimeStep = "TS(" & UP4_Timestep.SelectedIndex & ")"
            End Select
            If IsNumeric(UP4_Size.Text) Then CurrentTable.UserPoint4.Size = CInt(UP4_Size.Text)
            CurrentTable.UserPoint4.Description = UP4_Description.Text
        Else
            ' Reset values
            CurrentTable.UserPoint4.SheetName = ""
            CurrentTable.UserPoint4.Symbol = ""
            CurrentTable.UserPoint4.ForeColor = ""
            CurrentTable.UserPoint4.BackColor = ""
            CurrentTable.UserPoint4.TimeStep = ""
            CurrentTable.UserPoint4.Shadow = False
            CurrentTable.UserPoint4.Size = 5
            CurrentTable.UserPoint4.Description = ""
        End If
        If UP5_Sheet.Text.Trim <> "" AndAlso UP5_Symbol.Text.Trim <> "" AndAlso UP5_ForeColor.Text.Trim <> "" AndAlso
                UP5_BackColor.Text.Trim <> "" AndAlso UP5_Timestep.Text.Trim <> "" Then
            CurrentTable.UserPoint5.SheetName = UP5_Sheet.Text
            CurrentTable.UserPoint5.Symbol = UP5_Symbol.Text
            CurrentTable.UserPoint5.ForeColor = UP5_ForeColor.Text
            CurrentTable.UserPoint5.BackColor = UP5_BackColor.Text
            If UP5_Shadow.CheckState = CheckState.Checked Then
                CurrentTable.UserPoint5.Shadow = True
            Else
                CurrentTable.UserPoint5.Shadow = False
            End If
            ' Update timestep format to TS(n)
            Select Case UP5_Timestep.Text
                Case "Min", "Avg", "Max"
                    CurrentTable.UserPoint5.TimeStep = UP5_Timestep.Text
                Case Else
                    CurrentTable.UserPoint5.TimeStep = "TS(" & UP5_Timestep.SelectedIndex & ")"
            End Select
            If IsNumeric(UP5_Size.Text) Then CurrentTable.UserPoint5.Size = CInt(UP5_Size.Text)
            CurrentTable.UserPoint5.Description = UP5_Description.Text
        Else
            ' Reset values
            CurrentTable.UserPoint5.SheetName = ""
            CurrentTable.UserPoint5.Symbol = ""
            CurrentTable.UserPoint5.ForeColor = ""
            CurrentTable.UserPoint5.BackColor = ""
            CurrentTable.UserPoint5.TimeStep = ""
            CurrentTable.UserPoint5.Shadow = False
            CurrentTable.UserPoint5.Size = 5
            CurrentTable.UserPoint5.Description = ""
        End If
        If UP6_Sheet.Text.Trim <> "" AndAlso UP6_Symbol.Text.Trim <> "" AndAlso UP6_ForeColor.Text.Trim <> "" AndAlso
                UP6_BackColor.Text.Trim <> "" AndAlso UP6_Timestep.Text.Trim <> "" Then
            CurrentTable.UserPoint6.SheetName = UP6_Sheet.Text
            CurrentTable.UserPoint6.Symbol = UP6_Symbol.Text
            CurrentTable.UserPoint6.ForeColor = UP6_ForeColor.Text
            CurrentTable.UserPoint6.BackColor = UP6_BackColor.Text
            If UP6_Shadow.CheckState = CheckState.Checked Then
                CurrentTable.UserPoint6.Shadow = True
            Else
                CurrentTable.UserPoint6.Shadow = False
            End If
            ' Update timestep format to TS(n)
            Select Case UP6_Timestep.Text
                Case "Min", "Avg", "Max"
                    CurrentTable.UserPoint6.TimeStep = UP6_Timestep.Text
                Case Else
                    CurrentTable.UserPoint6.TimeStep = "TS(" & UP6_Timestep.SelectedIndex & ")"
            End Select
            If IsNumeric(UP6_Size.Text) Then CurrentTable.UserPoint6.Size = CInt(UP6_Size.Text)
            CurrentTable.UserPoint6.Description = UP6_Description.Text
        Else
            ' Reset values
            CurrentTable.UserPoint6.SheetName = ""
            CurrentTable.UserPoint6.Symbol = ""
            CurrentTable.UserPoint6.ForeColor = ""
            CurrentTable.UserPoint6.BackColor = ""
            CurrentTable.UserPoint6.TimeStep = ""
            CurrentTable.UserPoint6.Shadow = False
            CurrentTable.UserPoint6.Size = 5
            CurrentTable.UserPoint6.Description = ""
        End If

    End Sub

    ''' <summary>
    ''' A chosen sheet fills the row's timestep list with that data set's output timesteps, in the
    ''' order Closing counts them for "TS(n)", then Min, Avg and Max where the data set includes
    ''' them. Load sets each row's timestep after this has filled its list.
    ''' </summary>
    Private Sub UP_Sheet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
            UP1_Sheet.SelectedIndexChanged, UP2_Sheet.SelectedIndexChanged, UP3_Sheet.SelectedIndexChanged,
            UP4_Sheet.SelectedIndexChanged, UP5_Sheet.SelectedIndexChanged, UP6_Sheet.SelectedIndexChanged
        Dim i As Integer
        Dim Timesteps As ComboBox

        ' The sheet combo is matched by its Name through late binding on sender; any name not
        ' listed falls through to the sixth row's timestep list.
        Select Case sender.Name
            Case "UP1_Sheet" : Timesteps = UP1_Timestep
            Case "UP2_Sheet" : Timesteps = UP2_Timestep
            Case "UP3_Sheet" : Timesteps = UP3_Timestep
            Case "UP4_Sheet" : Timesteps = UP4_Timestep
            Case "UP5_Sheet" : Timesteps = UP5_Timestep
            Case Else : Timesteps = UP6_Timestep
        End Select
        ' The list is cleared before the selection check, so clearing the sheet leaves an empty
        ' timestep list instead of the previous data set's steps.
        Timesteps.Items.Clear()
        If sender.SelectedIndex = -1 Then Exit Sub

        ' The data set is looked up by the selected sheet item's text.
        Dim tdset As tarpSession.tarpDataSetCollection.tarpDataSet = tarpSession.tarpDataSets(sender.SelectedItem.ToString)
        For i = 0 To tdset.NoTimesteps - 1
            ' Steps without the output flag are skipped entirely, so they take no position in the
            ' list.
            If tdset.OutputTimeStepsBool(i) = True Then
                ' When ConvertTimeFrom and ConvertTimeTo differ, numeric steps are multiplied by
                ' the matching ConversionArray factor, so a step of 10 with a factor of 60 is
                ' listed as 600; "SS" is added as plain text because CSng cannot read it.
                If Not (tdset.ConvertTimeFrom = tdset.ConvertTimeTo) And Not tdset.TimeSteps(i) = "SS" Then
                    Timesteps.Items.Add(CStr(CSng(tdset.TimeSteps(i)) * tdset.ConversionArray(0, tdset.ConvertTimeFrom, tdset.ConvertTimeTo, 0)))
                Else
                    Timesteps.Items.Add(tdset.TimeSteps(i))
                End If
            End If
        Next
        ' The summary entries go after all steps, so the numeric positions Closing stores still
        ' start at 0 with the first listed step.
        If tdset.IncludeMin Then Timesteps.Items.Add("Min")
        If tdset.IncludeAvg Then Timesteps.Items.Add("Avg")
        If tdset.IncludeMax Then Timesteps.Items.Add("Max")
    End Sub

    Private Sub ImageCombo_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles _
            Line_Style.DrawItem, UP1_Symbol.DrawItem, UP2_Symbol.DrawItem, UP3_Symbol.DrawItem, UP4_Symbol.DrawItem, UP5_Symbol.DrawItem, UP6_Symbol.DrawItem,
            UP1_ForeColor.DrawItem, UP2_ForeColor.DrawItem, UP3_ForeColor.DrawItem, UP4_ForeColor.DrawItem,
            UP1_BackColor.DrawItem, UP2_BackColor.DrawItem, Up3_BackColor.DrawItem, UP4_BackColor.DrawItem, UP5_BackColor.DrawItem, UP6_BackColor.DrawItem,
            Line_Color.DrawItem, Line_Weight.DrawItem, UP5_ForeColor.DrawItem, UP6_ForeColor.DrawItem
        ' Uses the images to draw the list items
        Dim textColor As Color
        Dim fnt As Font
        Dim imglist As ImageList

        ' get the right image list
        If sender.name = "Line_Color" Then
            imglist = LineColorImages
        ElseIf sender.name = "Line_Style" Then
            imglist = LineTypeImages
        ElseIf sender.name = "Line_Weight" Then
            imglist = WeightImages
        ElseIf sender.name Like "*Color" Then
            imglist = MarkerColorImages
        ElseIf sender.name Like "*Symbol" Then
            imglist = SymbolImages
        Else
            imglist = LineTypeImages
        End If

        Dim cmb As ComboBox = DirectCast(sender, ComboBox)
        textColor = Color.FromKnownColor(Drawing.KnownColor.Black)

        ' Determine if the item is selected
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
            textColor = Color.FromKnownColor(Drawing.KnownColor.White)
        End If

        ' Get the font
        fnt = e.Font

        ' If the size is out of range, don't draw anything
        If e.Index < 0 Then
            ' A negative index occurs when there is no item to draw, and returning here skips both
            ' background and image, which would otherwise be drawn with an invalid index.
            Return
        End If

        ' draw the background
        e.DrawBackground()
        e.DrawFocusRectangle()

        ' draw the representative image
        imglist.Draw(e.Graphics, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Index)

        ' draw the string
        Using textBrush As New SolidBrush(textColor)
            ' The image is chosen by the item's index, so each image list must hold its images in
            ' the same order as the combo's items. The text starts 4 pixels plus the image width
            ' from the left edge, for example 20 pixels with 16-pixel images, just past the image
            ' drawn at a 2-pixel offset.
            e.Graphics.DrawString(cmb.Items(e.Index).ToString,
                fnt,
                textBrush,
                e.Bounds.Left + 4 + imglist.ImageSize.Width,
                e.Bounds.Top + 2)
        End Using
    End Sub


End Class
End Namespace
