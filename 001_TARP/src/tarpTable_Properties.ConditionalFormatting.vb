' Keeps up to three conditional-formatting rules for each column of the current table in step
' across three places: the condition controls, rows 0 to 2 of the preview grid, and the table's
' Conditional1 to Conditional3 arrays. One handler serves every condition control and every grid
' click, and the sender's Name picks the direction. Edits in the controls are checked and encoded
' into a string of the form compare, limit, "+", margin, "=", fore index, ";", back index, which
' goes to both the grid row and the array. A grid click decodes the stored strings back into the
' controls. Rules form a hierarchy: a lower rule is saved only beneath a valid higher one, and
' clearing a rule that has lower rules asks whether to promote or delete them. A static busy flag
' keeps the control events raised by the handler's own updates from running it again.
Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs for every change to a condition combo box or margin box, and for clicks on the preview
    ''' grid. Control senders are encoded into CurrentTable, and Table_Preview senders are decoded
    ''' into the controls. The method also calls itself with Table_Preview as sender to redisplay
    ''' the stored rules after a delete prompt.
    ''' </summary>
    Private Sub DisplayConditionalFormatting(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                                                           Handles Condition1_Limit.SelectedIndexChanged, _
                                                                                   Condition1_Compare.SelectedIndexChanged, _
                                                                                   Condition2_Limit.SelectedIndexChanged, _
                                                                                   Condition2_Compare.SelectedIndexChanged, _
                                                                                   Condition3_Limit.SelectedIndexChanged, _
                                                                                   Condition3_Compare.SelectedIndexChanged, _
                                                                                   Condition1_ForeColor.SelectedIndexChanged, _
                                                                                   Condition1_BackColor.SelectedIndexChanged, _
                                                                                   Condition2_ForeColor.SelectedIndexChanged, _
                                                                                   Condition2_BackColor.SelectedIndexChanged, _
                                                                                   Condition3_ForeColor.SelectedIndexChanged, _
                                                                                   Condition3_BackColor.SelectedIndexChanged, _
                                                                                   Condition1_Margin.TextChanged, _
                                                                                   Condition2_Margin.TextChanged, _
                                                                                   Condition3_Margin.TextChanged, _
                                                                                   Table_Preview.Click
        'This subroutine changes the conditional formatting for the current cell in the Data Grid View depending on the contents of the object and the position of the cursor selecting it on the page.

        Dim isTowerObject As Boolean
        'If nothing is selected in the Data Grid View, exit the subroutine
        If IsNothing(CurrentTable) Then Exit Sub
        'if the page is still being initialized, don't try to decorate any cells
        If Me.Initializing Then Exit Sub
        ' Grid clicks on column 0 are ignored here. The later checks also treat column 0 as
        ' carrying no conditions.
        If sender.Name = "Table_Preview" AndAlso Me.Table_Preview.CurrentCell.ColumnIndex = 0 Then Exit Sub

        ' Static makes the flag survive between calls for this form instance. Setting
        ' SelectedIndex, SelectedText or Text on the condition controls below raises the same
        ' events this method handles. While the flag is set, those nested calls return at once, so
        ' a half-populated set of controls is never encoded back into CurrentTable.
        Static m_busy As Boolean = False
        If m_busy Then Exit Sub
        ' Every exit below clears the flag first. An exit that skipped this would leave the
        ' handler ignoring all later events.
        m_busy = True

        Dim I As Integer
        ' isTowerObject becomes True when any SourceSheets entry from index 1 up to the upper
        ' bound of Parameters equals "NodeInfo". SourceSheets is indexed with the bound of
        ' Parameters, so it needs at least that many entries. The flag gates both the grid-click
        ' path and the enabling pass at the end.
        With Me.CurrentTable
            'if a source sheet is a tower info sheet, set isTowerObject to true
            For I = 1 To .Parameters.GetUpperBound(0)
                If .SourceSheets(I) = "NodeInfo" Then
                    isTowerObject = True
                    Exit For
                End If
            Next

            ' On a table with a NodeInfo source, a grid click goes on to redisplay only when the
            ' clicked column's own sheet is not NodeInfo.
            If isTowerObject And sender.Name = "Table_Preview" Then
                'if a tower exists for this object, check for tower field object or ordinary field object
                Dim theSheet As String = ""
                'if the sheets are at the top, the query row is row 3, the sheets are queried
                If Me.CurrentTable.SheetsOnTop Then
                    ' Rows 0 to 2 hold the encoded rules, so the sheet name sits in row 3 when
                    ' sheets are on top and in row 4 otherwise.
                    theSheet = Me.Table_Preview.Rows(3).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value
                    'else the sheets are on the bottom, the query row is row 4, the sheets are queried
                Else
                    theSheet = Me.Table_Preview.Rows(4).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value
                End If
                'if this is a tower field
                If theSheet = "NodeInfo" Or Me.Table_Preview.CurrentCell.ColumnIndex = 0 Then
                    ' A NodeInfo column takes no conditions. The frame is disabled and the guard
                    ' is cleared before leaving, so the next event is handled normally.
                    Me.Conditional_Frame.Enabled = False
                    m_busy = False
                    Exit Sub
                Else
                    Me.Conditional_Frame.Enabled = True
                End If
            ElseIf sender.Name = "Table_Preview" Then
                ' On a table without a NodeInfo source sheet, both outcomes below exit the same
                ' way with the guard cleared. A grid click there therefore never repopulates or
                ' re-enables the condition controls.
                Dim theField = ""
                If Me.CurrentTable.SheetsOnTop Then
                    theField = Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value
                Else
                    theField = Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value
                End If
                If theField = "NodeInfo" Or Me.Table_Preview.CurrentCell.ColumnIndex = 0 Then
                    m_busy = False
                    Exit Sub
                End If
                m_busy = False
                Exit Sub
            End If

            ' Control edits: a rule counts as valid only when at least one colour differs from
            ' Default, a comparison and a limit are selected, and the margin passes
            ' Common.IsNumericPlus. Rule 2 is examined only inside a valid rule 1, and rule 3 only
            ' inside a valid rule 2. A lower rule is therefore never saved while a higher one is
            ' incomplete in the controls.
            If sender.Name <> "Table_Preview" Then
                'if a combo box is being set and any other value than the default is selected...
                If (Me.Condition1_ForeColor.SelectedItem.ToString <> "Default" OrElse Me.Condition1_BackColor.SelectedItem.ToString <> "Default") AndAlso Me.Condition1_Compare.SelectedIndex <> -1 AndAlso Me.Condition1_Limit.SelectedIndex <> -1 AndAlso Common.IsNumericPlus(Me.Condition1_Margin.Text) Then
                    'add a new condition for the column.  enforce the conditional hierarchy (same condition can't exist on two lines)
                    Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = Me.Condition1_Compare.SelectedItem.ToString + Me.Condition1_Limit.SelectedItem.ToString + "+" + Me.Condition1_Margin.Text + "=" + Me.Condition1_ForeColor.SelectedIndex.ToString + ";" + Me.Condition1_BackColor.SelectedIndex.ToString
                    ' The same encoded string goes to grid row 0 and to Conditional1 for the
                    ' current column. Example: compare ">=" with margin 5, ForeColor index 2 and
                    ' BackColor index 3 stores ">=" followed by the limit text and then "+5=2;3".
                    ' Colours are stored by index, not by name, so the colour lists must keep
                    ' their order for stored rules to decode the same way.
                    Me.CurrentTable.Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex) = Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value

                    ' A rule 2 that is incomplete but not reset to Default leaves its stored
                    ' string as it was, neither saved nor cleared. The same holds for rule 3
                    ' below.
                    If (Me.Condition2_ForeColor.SelectedItem.ToString <> "Default" OrElse Me.Condition2_BackColor.SelectedItem.ToString <> "Default") AndAlso Me.Condition2_Compare.SelectedIndex <> -1 AndAlso Me.Condition2_Limit.SelectedIndex <> -1 AndAlso Common.IsNumericPlus(Me.Condition2_Margin.Text) Then
                        Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = Me.Condition2_Compare.SelectedItem.ToString + Me.Condition2_Limit.SelectedItem.ToString + "+" + Me.Condition2_Margin.Text + "=" + Me.Condition2_ForeColor.SelectedIndex.ToString + ";" + Me.Condition2_BackColor.SelectedIndex.ToString
                        Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) = Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value

                        If (Me.Condition3_ForeColor.SelectedItem.ToString <> "Default" OrElse Me.Condition3_BackColor.SelectedItem.ToString <> "Default") AndAlso Me.Condition3_Compare.SelectedIndex <> -1 AndAlso Me.Condition3_Limit.SelectedIndex <> -1 AndAlso Common.IsNumericPlus(Me.Condition3_Margin.Text) Then
                            Me.Table_Preview.Rows(2).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = Me.Condition3_Compare.SelectedItem.ToString + Me.Condition3_Limit.SelectedItem.ToString + "+" + Me.Condition3_Margin.Text + "=" + Me.Condition3_ForeColor.SelectedIndex.ToString + ";" + Me.Condition3_BackColor.SelectedIndex.ToString
                            Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) = Me.Table_Preview.Rows(2).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value
                        ElseIf Me.Condition3_ForeColor.SelectedItem.ToString = "Default" AndAlso Me.Condition3_BackColor.SelectedItem.ToString = "Default" Then
                            ' Condition 3 set back to default colours is cleared without a prompt,
                            ' since no lower rule depends on it.
                            Me.Table_Preview.Rows(2).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = ""
                            Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                        End If
                    ElseIf Me.Condition2_ForeColor.SelectedItem.ToString = "Default" AndAlso Me.Condition2_BackColor.SelectedItem.ToString = "Default" Then
                        'if condition two is set back to default and a condition two value exists...
                        If Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value <> "" Then
                            ' Clearing rule 2 while rule 3 still exists would leave a gap in the
                            ' hierarchy, so the user chooses what happens to rule 3.
                            If Me.Table_Preview.Rows(2).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value <> "" Then
                                '...and there is a condition three value, user can cancel, continue and promote, or continue and delete.
                                m_busy = False
                                ' The guard is cleared before the prompt so the redisplay call
                                ' after it is not blocked. That call sets the guard again around
                                ' its own control updates and clears it on leaving.
                                Select Case MsgBox("Setting both the ForeColor and BackColor to default removes conditional formatting." + vbNewLine + _
                                                   "SubConditions currently exist." + vbNewLine + _
                                                   "  To Promote these conditions, select YES.  " + vbNewLine + _
                                                   "  To Delete these conditions, select NO" + vbNewLine + _
                                                   "  To Cancel this operation, select CANCEL", MsgBoxStyle.YesNoCancel, "Condition Deleting")
                                    Case MsgBoxResult.Yes
                                        ' Yes moves rule 3 up into rule 2 and empties rule 3. Only
                                        ' the arrays change here; grid rows 1 and 2 are rewritten
                                        ' from the arrays by the redisplay call below.
                                        Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) = Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex)
                                        Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                    Case MsgBoxResult.No
                                        ' No discards both rule 2 and rule 3 for this column.
                                        Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                        Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                    ' Cancel still reaches the redisplay. It decodes the unchanged
                                    ' rule 2 back into the controls, which returns the colours the
                                    ' user just set to Default to their stored indexes.
                                    Case MsgBoxResult.Cancel
                                        'exit the subroutine with no changes
                                End Select
                                'parse all the conditions back into the fields to redisplay them
                                DisplayConditionalFormatting(Me.Table_Preview, New System.EventArgs)
                            Else
                                'if there is no sub-conditions, continue
                                Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = ""
                                ' With no rule 3 beneath it, rule 2 is emptied directly in both
                                ' the grid row and the array, and no prompt is needed.
                                Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                            End If
                        End If
                    End If
                ElseIf Me.Condition1_ForeColor.SelectedItem.ToString = "Default" AndAlso Me.Condition1_BackColor.SelectedItem.ToString = "Default" Then
                    'if a combo box is being set and only the default value is selected...
                    'if there is no condition one value, condition one and two can be empty.  
                    If Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value <> "" Then
                        ' Emptying an empty rule 1 needs nothing, since both lower rules can only
                        ' exist beneath it. A non-empty rule 1 with a rule 2 below it leads to the
                        ' same three-way choice as for rule 2.
                        If Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value <> "" Then
                            'if there is a sub condition one value and a condition two value, user can cancel, continue but promote, or continue and delete for condition one
                            m_busy = False
                            Select Case MsgBox("Setting both the ForeColor and BackColor to default removes conditional formatting." + vbNewLine + _
                                               "SubConditions currently exist." + vbNewLine + _
                                               "  To Promote these conditions, select YES.  " + vbNewLine + _
                                               "  To Delete these conditions, select NO" + vbNewLine + _
                                               "  To Cancel this operation, select CANCEL", MsgBoxStyle.YesNoCancel, "Condition Deleting")
                                Case MsgBoxResult.Yes
                                    ' Yes shifts every rule up one level: rule 2 becomes rule 1,
                                    ' rule 3 becomes rule 2, and rule 3 is emptied. If rule 3 was
                                    ' already empty, rule 2 ends up empty too.
                                    Me.CurrentTable.Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex) = Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex)
                                    Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) = Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex)
                                    Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                Case MsgBoxResult.No
                                    ' No discards all three rules for this column, since rules 2
                                    ' and 3 cannot stand without rule 1.
                                    Me.CurrentTable.Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                    Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                    Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                                Case MsgBoxResult.Cancel
                                    'exit the subroutine with no changes
                            End Select
                            ' Redisplays from the stored arrays, so the controls and grid rows 0
                            ' to 2 show the chosen outcome. After Cancel this restores rule 1's
                            ' stored colours in the combo boxes.
                            DisplayConditionalFormatting(Me.Table_Preview, New System.EventArgs)
                        Else
                            'if there is no sub-conditions, continue
                            Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = ""
                            ' With no rule 2, rule 1 is emptied in both the grid row and the array
                            ' without a prompt.
                            Me.CurrentTable.Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex) = ""
                        End If
                    End If
                End If
            Else 'the properties were set in the grid directly rather then the data object.
                'do not change the text fields in Datagrid while condition text boxes are already being actively modified
                Dim theproperty As String
                ' Decoding is reached only from a grid click, or a redisplay call, on a table with
                ' a NodeInfo source whose current column's sheet is not NodeInfo. Each stored rule
                ' is copied into its grid row before being split back into the controls.
                theproperty = Me.CurrentTable.Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex)
                Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = theproperty
                ' The two-character operators are tested before their one-character prefixes,
                ' because ">*" would also match ">=...". The index mapping is 0 "<", 1 "<=", 2
                ' ">=", 3 ">", which must match the Compare item order for a saved rule to
                ' round-trip. If no operator matches, Compare keeps its selection and nothing is
                ' stripped.
                If theproperty <> "" Then
                    'find the conditional comparison
                    If theproperty Like ">=*" Then
                        Me.Condition1_Compare.SelectedIndex = 2
                        theproperty = theproperty.Substring(2)
                    ElseIf theproperty Like ">*" Then
                        Me.Condition1_Compare.SelectedIndex = 3
                        theproperty = theproperty.Substring(1)
                    ElseIf theproperty Like "<=*" Then
                        Me.Condition1_Compare.SelectedIndex = 1
                        theproperty = theproperty.Substring(2)
                    ElseIf theproperty Like "<*" Then
                        Me.Condition1_Compare.SelectedIndex = 0
                        theproperty = theproperty.Substring(1)
                    End If
                    'find the conditional comparison limit
                    For I = 0 To Me.Condition1_Limit.Items.Count - 1
                        ' The limit text ends at the first "+", so a Limit item whose text
                        ' contains "+" could not be matched. If no item matches, the previous
                        ' Limit selection stays. A stored string lacking "+", "=" or ";" makes
                        ' IndexOf return -1, and the following Substring call then throws.
                        If Me.Condition1_Limit.Items(I).ToString = theproperty.Substring(0, theproperty.IndexOf("+")) Then
                            Me.Condition1_Limit.SelectedIndex = I
                            Exit For
                        End If
                    Next
                    'find the conditional plus or minus sign
                    theproperty = theproperty.Substring(theproperty.IndexOf("+") + 1)
                    'find the conditional plusminus value
                    Me.Condition1_Margin.Text = theproperty.Substring(0, theproperty.IndexOf("="))
                    'find the forecolor value
                    theproperty = theproperty.Substring(theproperty.IndexOf("=") + 1)
                    ' Worked trace: "<=", the limit text, then "+2.5=1;6" selects Compare index 1,
                    ' strips two characters, matches the limit, and sets Margin to "2.5". It then
                    ' sets ForeColor index 1 and BackColor index 6. Those index strings are
                    ' converted to Integer implicitly on assignment.
                    Me.Condition1_ForeColor.SelectedIndex = theproperty.Substring(0, theproperty.IndexOf(";"))
                    'find the backcolor value
                    Me.Condition1_BackColor.SelectedIndex = theproperty.Substring(theproperty.IndexOf(";") + 1)
                Else
                    ' An empty rule loads preset colours with margin 0 but no comparison or limit.
                    ' The events these assignments raise are swallowed by the guard. A later edit
                    ' saves the rule only once both a comparison and a limit are picked, so the
                    ' presets alone are never stored.
                    Me.Condition1_ForeColor.SelectedIndex = 2
                    Me.Condition1_BackColor.SelectedIndex = 3
                    Me.Condition1_ForeColor.SelectedText = "White"
                    Me.Condition1_BackColor.SelectedText = "Red"
                    Me.Condition1_Limit.SelectedIndex = -1
                    Me.Condition1_Compare.SelectedIndex = -1
                    Me.Condition1_Margin.Text = "0"
                End If

                ' Rules 2 and 3 are decoded exactly like rule 1; only their empty-rule presets
                ' differ.
                theproperty = Me.CurrentTable.Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex)
                Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = theproperty
                If theproperty <> "" Then
                    'find the conditional comparison
                    If theproperty Like ">=*" Then
                        Me.Condition2_Compare.SelectedIndex = 2
                        theproperty = theproperty.Substring(2)
                    ElseIf theproperty Like ">*" Then
                        Me.Condition2_Compare.SelectedIndex = 3
                        theproperty = theproperty.Substring(1)
                    ElseIf theproperty Like "<=*" Then
                        Me.Condition2_Compare.SelectedIndex = 1
                        theproperty = theproperty.Substring(2)
                    ElseIf theproperty Like "<*" Then
                        Me.Condition2_Compare.SelectedIndex = 0
                        theproperty = theproperty.Substring(1)
                    End If
                    'find the conditional comparison limit
                    For I = 0 To Me.Condition2_Limit.Items.Count - 1
                        If Me.Condition2_Limit.Items(I).ToString = theproperty.Substring(0, theproperty.IndexOf("+")) Then
                            Me.Condition2_Limit.SelectedIndex = I
                            Exit For
                        End If
                    Next
                    'find the conditional plus or minus sign
                    theproperty = theproperty.Substring(theproperty.IndexOf("+") + 1)
                    'find the conditional plusminus value
                    Me.Condition2_Margin.Text = theproperty.Substring(0, theproperty.IndexOf("="))
                    'find the forecolor value
                    theproperty = theproperty.Substring(theproperty.IndexOf("=") + 1)
                    Me.Condition2_ForeColor.SelectedIndex = theproperty.Substring(0, theproperty.IndexOf(";"))
                    'find the backcolor value
                    Me.Condition2_BackColor.SelectedIndex = theproperty.Substring(theproperty.IndexOf(";") + 1)
                Else
                    ' Preset for an empty rule 2: ForeColor index 1 and BackColor index 6, with
                    ' margin 0 and no comparison or limit selected.
                    Me.Condition2_ForeColor.SelectedIndex = 1
                    Me.Condition2_BackColor.SelectedIndex = 6
                    Me.Condition2_ForeColor.SelectedText = "Black"
                    Me.Condition2_BackColor.SelectedText = "Yellow"
                    Me.Condition2_Limit.SelectedIndex = -1
                    Me.Condition2_Compare.SelectedIndex = -1
                    Me.Condition2_Margin.Text = "0"
                End If

                theproperty = Me.CurrentTable.Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex)
                Me.Table_Preview.Rows(2).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = theproperty
                If theproperty <> "" Then
                    'find the conditional comparison
                    If theproperty Like ">=*" Then
                        Me.Condition3_Compare.SelectedIndex = 2
                        theproperty = theproperty.Substring(2)
                    ElseIf theproperty Like ">*" Then
                        Me.Condition3_Compare.SelectedIndex = 3
                        theproperty = theproperty.Substring(1)
                    ElseIf theproperty Like "<=*" Then
                        Me.Condition3_Compare.SelectedIndex = 1
                        theproperty = theproperty.Substring(2)
                    ElseIf theproperty Like "<*" Then
                        Me.Condition3_Compare.SelectedIndex = 0
                        theproperty = theproperty.Substring(1)
                    End If
                    'find the conditional comparison limit
                    For I = 0 To Me.Condition3_Limit.Items.Count - 1
                        If Me.Condition3_Limit.Items(I).ToString = theproperty.Substring(0, theproperty.IndexOf("+")) Then
                            Me.Condition3_Limit.SelectedIndex = I
                            Exit For
                        End If
                    Next
                    'find the conditional plus or minus sign
                    theproperty = theproperty.Substring(theproperty.IndexOf("+") + 1)
                    'find the conditional plusminus value
                    Me.Condition3_Margin.Text = theproperty.Substring(0, theproperty.IndexOf("="))
                    'find the forecolor value
                    theproperty = theproperty.Substring(theproperty.IndexOf("=") + 1)
                    Me.Condition3_ForeColor.SelectedIndex = theproperty.Substring(0, theproperty.IndexOf(";"))
                    'find the backcolor value
                    Me.Condition3_BackColor.SelectedIndex = theproperty.Substring(theproperty.IndexOf(";") + 1)
                Else
                    ' Preset for an empty rule 3: ForeColor index 3 and BackColor index 2. Its
                    ' margin starts at 5 rather than 0.
                    Me.Condition3_ForeColor.SelectedIndex = 3
                    Me.Condition3_BackColor.SelectedIndex = 2
                    Me.Condition3_ForeColor.SelectedText = "Red"
                    Me.Condition3_BackColor.SelectedText = "White"
                    Me.Condition3_Limit.SelectedIndex = -1
                    Me.Condition3_Compare.SelectedIndex = -1
                    Me.Condition3_Margin.Text = "5"
                End If

            End If

            'toggle the enabling of the conditional formatting section based on the toggle condition of the cell type
            'this enabled and disabled state is determined by the tower as set by the user
            If isTowerObject Then
                ' Enabling follows the hierarchy. Rule 1 is always editable on a table with a
                ' NodeInfo source. Rule 2 becomes editable only once Conditional1 for this column
                ' is non-empty, and rule 3 only once Conditional2 is, so the user cannot start a
                ' lower rule before the one above it exists.
                Me.Conditional_Frame.Enabled = True
                'condition one always enabled
                Me.Condition1.Enabled = True
                Me.Condition1_Make.Enabled = True
                Me.Condition1_ForeColor.Enabled = True
                Me.Condition1_Background.Enabled = True
                Me.Condition1_BackColor.Enabled = True
                Me.Condition1_If.Enabled = True
                Me.Condition1_Compare.Enabled = True
                Me.Condition1_Than.Enabled = True
                Me.Condition1_Limit.Enabled = True
                Me.Condition1_PlusMinus.Enabled = True
                Me.Condition1_Margin.Enabled = True
                'condition two enabled if condition one contains a value
                If .Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex) <> "" Then
                    ' Each non-empty stored rule is written back into its grid row, so the grid
                    ' matches CurrentTable after either the editing or the decoding path. Empty
                    ' rules leave their rows as they are.
                    Me.Table_Preview.Rows(0).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = .Conditional1(Me.Table_Preview.CurrentCell.ColumnIndex)
                    Me.Condition2.Enabled = True
                    Me.Condition2_Make.Enabled = True
                    Me.Condition2_ForeColor.Enabled = True
                    Me.Condition2_Background.Enabled = True
                    Me.Condition2_BackColor.Enabled = True
                    Me.Condition2_If.Enabled = True
                    Me.Condition2_Compare.Enabled = True
                    Me.Condition2_Than.Enabled = True
                    Me.Condition2_Limit.Enabled = True
                    Me.Condition2_PlusMinus.Enabled = True
                    Me.Condition2_Margin.Enabled = True
                Else
                    Me.Condition2.Enabled = False
                    Me.Condition2_Make.Enabled = False
                    Me.Condition2_ForeColor.Enabled = False
                    Me.Condition2_Background.Enabled = False
                    Me.Condition2_BackColor.Enabled = False
                    Me.Condition2_If.Enabled = False
                    Me.Condition2_Compare.Enabled = False
                    Me.Condition2_Than.Enabled = False
                    Me.Condition2_Limit.Enabled = False
                    Me.Condition2_PlusMinus.Enabled = False
                    Me.Condition2_Margin.Enabled = False
                End If
                'condition three enabled if condition two contains a value
                If .Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex) <> "" Then
                    Me.Table_Preview.Rows(1).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = .Conditional2(Me.Table_Preview.CurrentCell.ColumnIndex)
                    Me.Condition3.Enabled = True
                    Me.Condition3_Make.Enabled = True
                    Me.Condition3_ForeColor.Enabled = True
                    Me.Condition3_Background.Enabled = True
                    Me.Condition3_BackColor.Enabled = True
                    Me.Condition3_If.Enabled = True
                    Me.Condition3_Compare.Enabled = True
                    Me.Condition3_Than.Enabled = True
                    Me.Condition3_Limit.Enabled = True
                    Me.Condition3_PlusMinus.Enabled = True
                    Me.Condition3_Margin.Enabled = True
                Else
                    Me.Condition3.Enabled = False
                    Me.Condition3_Make.Enabled = False
                    Me.Condition3_ForeColor.Enabled = False
                    Me.Condition3_Background.Enabled = False
                    Me.Condition3_BackColor.Enabled = False
                    Me.Condition3_If.Enabled = False
                    Me.Condition3_Compare.Enabled = False
                    Me.Condition3_Than.Enabled = False
                    Me.Condition3_Limit.Enabled = False
                    Me.Condition3_PlusMinus.Enabled = False
                    Me.Condition3_Margin.Enabled = False
                End If
                ' Rule 3 has no lower rule to enable, so only its grid row is refreshed.
                If .Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex) <> "" Then
                    Me.Table_Preview.Rows(2).Cells(Me.Table_Preview.CurrentCell.ColumnIndex).Value = .Conditional3(Me.Table_Preview.CurrentCell.ColumnIndex)
                End If
            Else
                'if the current object is not a tower object then disable all conditional formatting fields.
                Me.Conditional_Frame.Enabled = False
                ' Without a NodeInfo source sheet, the frame and the rule 1 controls are disabled.
                ' The rule 2 and rule 3 controls keep whatever Enabled state they already had.
                Me.Condition1.Enabled = False
                Me.Condition1_Make.Enabled = False
                Me.Condition1_ForeColor.Enabled = False
                Me.Condition1_Background.Enabled = False
                Me.Condition1_BackColor.Enabled = False
                Me.Condition1_If.Enabled = False
                Me.Condition1_Compare.Enabled = False
                Me.Condition1_Than.Enabled = False
                Me.Condition1_Limit.Enabled = False
                Me.Condition1_PlusMinus.Enabled = False
                Me.Condition1_Margin.Enabled = False
            End If
        End With

        ' Cleared on the normal path so the next user event is processed. A nested redisplay call
        ' also ends here, so the caller resumes with the flag clear and then runs its own enabling
        ' pass.
        m_busy = False
    End Sub

End Class
End Namespace
