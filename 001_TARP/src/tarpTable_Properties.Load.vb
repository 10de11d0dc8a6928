' Sets up the table properties form when it loads. It first sizes the form from the extents of its
' ordinary controls. Then, only when tarpGlobals.CurSession is set, it fills the color, sheet,
' limit and predefined-table lists and copies the current table's settings into the controls. Data
' moves one way, from tarpSession and CurrentTable into the form, and nothing is written back
' here. The color lists must be filled before the stored global conditionals are parsed, because
' those strings hold list positions that become SelectedIndex values. Initializing is raised on
' entry and is cleared, with TableChanged, only after the last control is set.
Namespace TARP
Partial Friend Class tarpTable_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form is loaded, so every list below starts from whatever the designer put
    ''' in it before items are added.
    ''' </summary>
    Private Sub tarpTable_Properties_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim x As Integer
        Dim ts As String, FileName As String
        Dim FilePath As String
        Dim FSO As New Common.FSO2
        ' Initializing stays True through every control assignment in this method. It is cleared
        ' only at the end of the session branch, so when the form closes early for lack of a
        ' session it is left True.
        Initializing = True

        Dim objReader As System.IO.TextReader
        ' These are Long so the extent sums cannot overflow while being compared. They are
        ' converted back with CInt only when assigned to the form size.
        Dim PropctrlBottom As Long      'Bottom of lowest proportional control on form
        Dim PropctrlRight As Long       'Right of rightmost proportional control on form
        Dim HasPriorProgressBar As Boolean = False
        Dim PriorProgressBar As ProgressBar = Nothing
        Dim HasPriorStatusBar As Boolean = False
        Dim PriorStatusBar As StatusBar = Nothing
        Dim HasPriorToolBar As Boolean = False
        Dim PriorToolBar As ToolBar = Nothing
        Dim HasPriorMenu As Boolean = False
        Dim PriorMenu As MainMenu = Nothing

        'Set Proportional values
        '-----------------------------------------------------------------------------------
        PropctrlBottom = 0                          'Bottom of lowest proportional control on form
        PropctrlRight = 0                           'Right edge of rightmost proportional control on form

        ' A single pass over the form's top-level controls. Bars are recorded separately and kept
        ' out of the extents, so the form size below depends only on the remaining controls.
        For x = 0 To Me.Controls.Count - 1
            ' The type is matched by its short name only, so a control of any class with one of
            ' these names is treated as a bar and does not count toward the form's size.
            If Me.Controls(x).GetType.Name = "ProgressBar" Or Me.Controls(x).GetType.Name = "ToolBar" Or Me.Controls(x).GetType.Name = "StatusBar" Or Me.Controls(x).GetType.Name = "MainMenu" Then
                If Me.Controls(x).GetType.Name = "ProgressBar" Then PriorProgressBar = CType(Me.Controls(x), System.Windows.Forms.ProgressBar) : HasPriorProgressBar = True 'Capture original bar
                If Me.Controls(x).GetType.Name = "StatusBar" Then PriorStatusBar = CType(Me.Controls(x), System.Windows.Forms.StatusBar) : HasPriorStatusBar = True 'Capture original bar
                ' A toolbar is recorded only when it is named Main_ToolBar. Other toolbars are
                ' still skipped by the extent measurement, but they are not captured.
                If Me.Controls(x).GetType.Name = "ToolBar" And Me.Controls(x).Name = "Main_ToolBar" Then PriorToolBar = CType(Me.Controls(x), System.Windows.Forms.ToolBar) : HasPriorToolBar = True 'Capture original bar
                ' This tests the form's Menu property rather than the current control.
                ' HasPriorMenu becomes True as soon as any bar-type control is found while a menu
                ' is attached.
                If Not IsNothing(Menu) Then HasPriorMenu = True
            Else
                ' The control named Menu_line is excluded from the extents just like the bars, so
                ' its position never stretches the form.
                If Me.Controls(x).Name <> "Menu_line" Then
                    ' The bottom edge is Top + Height. Only the largest value seen is kept, giving
                    ' the lowest point reached by any measured control.
                    If PropctrlBottom < Me.Controls(x).Top + Me.Controls(x).Height Then
                        PropctrlBottom = Me.Controls(x).Top + Me.Controls(x).Height
                    End If
                    If PropctrlRight < Me.Controls(x).Left + Me.Controls(x).Width Then
                        PropctrlRight = Me.Controls(x).Left + Me.Controls(x).Width
                    End If
                End If
            End If
        Next

        ' The form height is the lowest bottom plus fixed padding. For example, if the lowest
        ' control ends at 400, Height becomes 400 + 45 + 10 = 455.
        Me.Height = CInt(PropctrlBottom + 45 + 10)
        ' Continuing the example, an attached menu adds 12, giving 467. A captured status bar 22
        ' high then adds its own height, giving 489.
        If HasPriorMenu Then Me.Height = Me.Height + 12
        If Not IsNothing(PriorStatusBar) Then Me.Height = Me.Height + PriorStatusBar.Height
        ' The width is the rightmost edge plus padding. For example, a rightmost edge at 600 gives
        ' 600 + 20 + 10 = 630.
        Me.Width = CInt(PropctrlRight + 20 + 10) 'Adjust Width of form based off of rightmost control
        ' A FixedSingle border takes 10 back off the width, so the example gives 620. Other border
        ' styles keep the full padding.
        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.Width = Me.Width - 10
        End If

        ' Without a session there is nothing to show, so the form closes after sizing and none of
        ' the lists or settings below are filled.
        If IsNothing(tarpGlobals.CurSession) Then
            Close()
        Else
            'Declarations
            ColorNames = New String(56) {}
            ColorNames(0) = "Default"
            ColorNames(1) = "Black"
            ColorNames(2) = "White"
            ColorNames(3) = "Red"
            ColorNames(4) = "BrightGreen"
            ColorNames(5) = "Blue"
            ColorNames(6) = "Yellow"
            ColorNames(7) = "Pink"
            ColorNames(8) = "Turquoise"
            ColorNames(9) = "DarkRed"
            ColorNames(10) = "Green"
            ColorNames(11) = "DarkBlue"
            ColorNames(12) = "DarkYellow"
            ColorNames(13) = "Violet"
            ColorNames(14) = "Teal"
            ColorNames(15) = "Gray25"
            ColorNames(16) = "Gray50"
            ColorNames(17) = "Periwinkle"
            ColorNames(18) = "Plum"
            ColorNames(19) = "Ivory"
            ColorNames(20) = "LightTurquoise"
            ColorNames(21) = "DarkPurple"
            ColorNames(22) = "Coral"
            ColorNames(23) = "OceanBlue"
            ColorNames(24) = "IceBlue"
            ColorNames(25) = "DarkBlue"
            ColorNames(26) = "Pink"
            ColorNames(27) = "Yellow"
            ColorNames(28) = "Turquoise"
            ColorNames(29) = "Violet"
            ColorNames(30) = "DarkRed"
            ColorNames(31) = "Teal"
            ColorNames(32) = "Blue"
            ColorNames(33) = "SkyBlue"
            ColorNames(34) = "LightTurquoise"
            ColorNames(35) = "LightGreen"
            ColorNames(36) = "LightYellow"
            ColorNames(37) = "PaleBlue"
            ColorNames(38) = "Rose"
            ColorNames(39) = "Lavender"
            ColorNames(40) = "Tan"
            ColorNames(41) = "LightBlue"
            ColorNames(42) = "Aqua"
            ColorNames(43) = "Lime"
            ColorNames(44) = "Gold"
            ColorNames(45) = "LightOrange"
            ColorNames(46) = "Orange"
            ColorNames(47) = "BlueGray"
            ColorNames(48) = "Gray40"
            ColorNames(49) = "DarkTeal"
            ColorNames(50) = "SeaGreen"
            ColorNames(51) = "DarkGreen"
            ColorNames(52) = "OliveGreen"
            ColorNames(53) = "Brown"
            ColorNames(54) = "Plum"
            ColorNames(55) = "Indigo"
            ColorNames(56) = "DarkBlue"

            ' The same 57 names go into every foreground and background list, in the same order. A
            ' given index therefore means the same color in all 22 lists.
            For x = 0 To ColorNames.GetUpperBound(0)
                Condition1_ForeColor.Items.Add(ColorNames(x))
                Condition1_BackColor.Items.Add(ColorNames(x))
                Condition2_ForeColor.Items.Add(ColorNames(x))
                Condition2_BackColor.Items.Add(ColorNames(x))
                Condition3_ForeColor.Items.Add(ColorNames(x))
                Condition3_BackColor.Items.Add(ColorNames(x))

                Global_ForeColor_1.Items.Add(ColorNames(x))
                Global_BackColor_1.Items.Add(ColorNames(x))
                Global_ForeColor_2.Items.Add(ColorNames(x))
                Global_BackColor_2.Items.Add(ColorNames(x))
                Global_ForeColor_3.Items.Add(ColorNames(x))
                Global_BackColor_3.Items.Add(ColorNames(x))
                Global_ForeColor_4.Items.Add(ColorNames(x))
                Global_BackColor_4.Items.Add(ColorNames(x))
                Global_ForeColor_5.Items.Add(ColorNames(x))
                Global_BackColor_5.Items.Add(ColorNames(x))
                Global_ForeColor_6.Items.Add(ColorNames(x))
                Global_BackColor_6.Items.Add(ColorNames(x))
                Global_ForeColor_7.Items.Add(ColorNames(x))
                Global_BackColor_7.Items.Add(ColorNames(x))
                Global_ForeColor_8.Items.Add(ColorNames(x))
                Global_BackColor_8.Items.Add(ColorNames(x))
            Next

            ' These are default conditional colors picked by name. Some names appear more than
            ' once in the list, and a name lookup lands on the item whose Equals matches first,
            ' which is the lowest index.
            Condition1_ForeColor.SelectedItem = "White"
            Condition1_BackColor.SelectedItem = "Red"
            Condition2_ForeColor.SelectedItem = "Black"
            Condition2_BackColor.SelectedItem = "Yellow"
            Condition3_ForeColor.SelectedItem = "Red"
            Condition3_BackColor.SelectedItem = "White"

            ' With OwnerDrawFixed the lists no longer paint their own item text; each item is
            ' painted by the control's DrawItem handling. This is set after the items and defaults
            ' are in place.
            Condition1_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
            Condition1_BackColor.DrawMode = DrawMode.OwnerDrawFixed
            Condition2_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
            Condition2_BackColor.DrawMode = DrawMode.OwnerDrawFixed
            Condition3_ForeColor.DrawMode = DrawMode.OwnerDrawFixed
            Condition3_BackColor.DrawMode = DrawMode.OwnerDrawFixed

            Global_ForeColor_1.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_1.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_2.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_2.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_3.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_3.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_4.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_4.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_5.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_5.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_6.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_6.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_7.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_7.DrawMode = DrawMode.OwnerDrawFixed
            Global_ForeColor_8.DrawMode = DrawMode.OwnerDrawFixed
            Global_BackColor_8.DrawMode = DrawMode.OwnerDrawFixed

            ' The limit file is recorded only when a name is given and FSO reports that the file
            ' exists. CurrentLimitFile is reset first so a value from an earlier table cannot
            ' carry over.
            FileName = tarpSession.AdditionalFiles.LimitFile

            CurrentLimitFile = ""
            If FileName <> "" Then
                If FSO.FileExists(FileName) Then
                    CurrentLimitFile = FileName
                End If
            End If

            'Find how many parms use "min", "max", or "avg"
            Dim vartype As Integer
            ' vartype starts at 1 and becomes 3 on the first parameter outside the accepted set.
            ' Only Min, Max, Avg, SS and names starting with TS are accepted. The scan starts at
            ' index 1, so slot 0 is never checked.
            vartype = 1
            ' For example, parameters Min, Avg and TS2 leave vartype at 1, while Min followed by
            ' Lim1 sets it to 3 at Lim1 and stops the scan.
            For x = 1 To CurrentTable.Parameters.GetUpperBound(0)
                If CurrentTable.Parameters(x) <> "Min" AndAlso CurrentTable.Parameters(x) <> "Max" AndAlso CurrentTable.Parameters(x) <> "Avg" AndAlso CurrentTable.Parameters(x) <> "SS" AndAlso Not CurrentTable.Parameters(x) Like "TS*" Then
                    'Variable type designator. =1 Min/Max/Avg; =2 OpenTD Pre-Defined; 3=Other
                    vartype = 3
                    Exit For
                End If
            Next x

            'This code creates an listing of all of the sheets in the current workbook that have "data" sheets
            '   Sheets_Muli is a listbox so you can select more than one sheet in the listbox
            '   Sheets_NonMulti is a combobox so you can only select one item
            For x = 0 To tarpSession.tarpDataSets.Count - 1
                Sheets_Multi1.Items.Add(tarpSession.tarpDataSets(x).SheetName)
                Sheets_NonMulti1.Items.Add(tarpSession.tarpDataSets(x).SheetName)
                Sheets_Multi2.Items.Add(tarpSession.tarpDataSets(x).SheetName)
                Sheets_NonMulti2.Items.Add(tarpSession.tarpDataSets(x).SheetName)
            Next

            For x = 0 To tarpSession.tarpDerivedDataSets.Count - 1
                Sheets_Multi1.Items.Add(tarpSession.tarpDerivedDataSets(x).SheetName)
                Sheets_NonMulti1.Items.Add(tarpSession.tarpDerivedDataSets(x).SheetName)
                Sheets_Multi2.Items.Add(tarpSession.tarpDerivedDataSets(x).SheetName)
                Sheets_NonMulti2.Items.Add(tarpSession.tarpDerivedDataSets(x).SheetName)
            Next
            For x = 0 To tarpSession.tarpMinMaxDataSets.Count - 1
                Sheets_Multi1.Items.Add(tarpSession.tarpMinMaxDataSets(x).SheetName)
                Sheets_NonMulti1.Items.Add(tarpSession.tarpMinMaxDataSets(x).SheetName)
                Sheets_Multi2.Items.Add(tarpSession.tarpMinMaxDataSets(x).SheetName)
                Sheets_NonMulti2.Items.Add(tarpSession.tarpMinMaxDataSets(x).SheetName)
            Next
            ' A backload adds no sheet, one sheet or two sheets, depending on its two output
            ' flags. The suffixes _BL and _Snk set the two sheets apart from each other and from
            ' the backload's base SheetName.
            For x = 0 To tarpSession.tarpBackloads.Count - 1
                If tarpSession.tarpBackloads(x).OutputBackloadToExcel Then
                    Sheets_Multi1.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_BL")
                    Sheets_NonMulti1.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_BL")
                    Sheets_Multi2.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_BL")
                    Sheets_NonMulti2.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_BL")
                End If
                If tarpSession.tarpBackloads(x).OutputSinksToExcel Then
                    Sheets_Multi1.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_Snk")
                    Sheets_NonMulti1.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_Snk")
                    Sheets_Multi2.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_Snk")
                    Sheets_NonMulti2.Items.Add(tarpSession.tarpBackloads(x).SheetName & "_Snk")
                End If
            Next

            'This code sets values for the table properties
            If CurrentTable.SheetsOnTop Then 'Checks if sheets should be at the top
                Sheets_On_Top.CheckState = CheckState.Checked
            Else
                Sheets_On_Top.CheckState = CheckState.Unchecked
            End If

            If CurrentTable.FormatBorders Then 'Checks if borders should be formatted
                Format_Borders.CheckState = CheckState.Checked
            Else
                Format_Borders.CheckState = CheckState.Unchecked
            End If

            If CurrentTable.RepeatHeaders Then  'Checks if headers should be repeated
                Repeat_Headers.CheckState = CheckState.Checked
            Else
                Repeat_Headers.CheckState = CheckState.Unchecked
            End If

            If CurrentTable.ConditionalsAreBold Then
                Conditionals_Are_Bold.CheckState = CheckState.Checked
            Else
                Conditionals_Are_Bold.CheckState = CheckState.Unchecked
            End If

            If CurrentTable.GroupSubHeadingsAtLeft Then
                GroupSubHeadingsAtLeft.CheckState = CheckState.Checked
            Else
                GroupSubHeadingsAtLeft.CheckState = CheckState.Unchecked
            End If

            If CurrentTable.UseNodeSheetRowFormat Then
                UseNodeSheetRowFormat.CheckState = CheckState.Checked
            Else
                UseNodeSheetRowFormat.CheckState = CheckState.Unchecked
            End If

            ' Tag keeps the name exactly as loaded, while Text is the copy the user edits. The two
            ' can be compared later to see whether the name changed.
            Sheet_Name.Tag = CurrentTable.SheetName
            Sheet_Name.Text = CurrentTable.SheetName

            Data_Format.SelectedItem = CurrentTable.NumericFormat 'Retrieves the numeric format
            ' This needs at least one entry in Sheets_NonMulti1; with an empty list, setting index
            ' 0 throws. Parameters1 is guarded against emptiness, but Operation_List likewise
            ' needs at least one item.
            Sheets_NonMulti1.SelectedIndex = 0 'Sets initial values in combo boxes Parameters 1 & 2
            If Parameters1.Items.Count <> 0 Then Parameters1.SelectedIndex = 0
            Operation_List.SelectedIndex = 0

            ' The preview grid is rebuilt from nothing, so columns from a previous load do not
            ' pile up. Its column count must be in place before DisplayTablePreview runs.
            With CurrentTable
                Table_Preview.Columns.Clear()

                'Initialize the Preview Table
                For x = 1 To .Parameters.GetUpperBound(0) + 1
                    Table_Preview.Columns.Add("", "")
                    Table_Preview.Columns(Table_Preview.Columns.Count - 1).AutoSizeMode = DataGridViewAutoSizeColumnMode.AllCells
                Next
            End With
            DisplayTablePreview()

            'Retrieve limit values that are on the NodeInfo sheet and use them to select conditional limits 1,2, and 3
            Condition1_Limit.Items.Clear()
            Condition2_Limit.Items.Clear()
            Condition3_Limit.Items.Clear()
            Global_Limit_1.Items.Clear()
            Global_Limit_2.Items.Clear()
            Global_Limit_3.Items.Clear()
            Global_Limit_4.Items.Clear()
            Global_Limit_5.Items.Clear()
            Global_Limit_6.Items.Clear()
            Global_Limit_7.Items.Clear()
            Global_Limit_8.Items.Clear()
            ' Only parameters whose source sheet is NodeInfo become limit choices. SourceSheets is
            ' read by the same index as Parameters, so it must have at least as many slots. Slots
            ' holding Nothing are skipped.
            For x = 1 To CurrentTable.Parameters.GetUpperBound(0)
                If CurrentTable.SourceSheets(x) = "NodeInfo" And Not IsNothing(CurrentTable.Parameters(x)) Then
                    Condition1_Limit.Items.Add(CurrentTable.Parameters(x))
                    Condition2_Limit.Items.Add(CurrentTable.Parameters(x))
                    Condition3_Limit.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_1.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_2.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_3.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_4.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_5.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_6.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_7.Items.Add(CurrentTable.Parameters(x))
                    Global_Limit_8.Items.Add(CurrentTable.Parameters(x))
                End If
            Next

            ' IgnoreGlobalConditionalForRedundant is a bit mask: bit value 1 maps to box 1, 2 to
            ' box 2, and so on up to 128 for box 8. For example, 5 = 1 + 4 checks boxes 1 and 3. A
            ' clear bit leaves its box unchanged rather than unchecking it.
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 1) = 1 Then
                IgnoreRedundant1.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 2) = 2 Then
                IgnoreRedundant2.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 4) = 4 Then
                IgnoreRedundant3.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 8) = 8 Then
                IgnoreRedundant4.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 16) = 16 Then
                IgnoreRedundant5.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 32) = 32 Then
                IgnoreRedundant6.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 64) = 64 Then
                IgnoreRedundant7.Checked = True
            End If
            If (CurrentTable.IgnoreGlobalConditionalForRedundant And 128) = 128 Then
                IgnoreRedundant8.Checked = True
            End If

            ' An empty or blank conditional leaves the slot-1 controls at their defaults.
            ' Otherwise the string is read as an optional operator, then limit+margin=fore;back.
            If CurrentTable.GlobalConditional1.Trim = "" Then
            Else
                ' For example, ">=Lim1+5=3;6" gives Compare ">=", Limit "Lim1", Margin "5",
                ' foreground index 3 and background index 6.
                ts = CurrentTable.GlobalConditional1
                ' "<=" is tested before "<", and ">=" before ">", because "<*" and ">*" would also
                ' match the two-character operators and leave the "=" in ts.
                If ts Like "<=*" Then
                    Global_Compare_1.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_1.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_1.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_1.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                ' Each delimiter must be present, in order. If "+", "=" or ";" is missing, IndexOf
                ' returns -1, and Substring(0, -1) throws instead of leaving the field blank.
                Global_Limit_1.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_1.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                ' The colors are stored as list positions, not names. The value must convert with
                ' CInt and fall between 0 and 56, or setting SelectedIndex throws.
                Global_ForeColor_1.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_1.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 2 is parsed exactly like conditional 1, into the _2 controls.
            If CurrentTable.GlobalConditional2.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional2
                If ts Like "<=*" Then
                    Global_Compare_2.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_2.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_2.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_2.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_2.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_2.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_2.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_2.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 3 is parsed exactly like conditional 1, into the _3 controls.
            If CurrentTable.GlobalConditional3.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional3
                If ts Like "<=*" Then
                    Global_Compare_3.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_3.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_3.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_3.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_3.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_3.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_3.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_3.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 4 is parsed exactly like conditional 1, into the _4 controls.
            If CurrentTable.GlobalConditional4.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional4
                If ts Like "<=*" Then
                    Global_Compare_4.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_4.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_4.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_4.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_4.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_4.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_4.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_4.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 5 is parsed exactly like conditional 1, into the _5 controls.
            If CurrentTable.GlobalConditional5.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional5
                If ts Like "<=*" Then
                    Global_Compare_5.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_5.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_5.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_5.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_5.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_5.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_5.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_5.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 6 is parsed exactly like conditional 1, into the _6 controls.
            If CurrentTable.GlobalConditional6.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional6
                If ts Like "<=*" Then
                    Global_Compare_6.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_6.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_6.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_6.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_6.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_6.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_6.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_6.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 7 is parsed exactly like conditional 1, into the _7 controls.
            If CurrentTable.GlobalConditional7.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional7
                If ts Like "<=*" Then
                    Global_Compare_7.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_7.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_7.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_7.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_7.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_7.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_7.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_7.SelectedIndex = CInt(ts)
            End If
            ' Global conditional 8, the last slot, is parsed exactly like conditional 1, into the
            ' _8 controls. Its color indices must also fall within the 57 list entries.
            If CurrentTable.GlobalConditional8.Trim = "" Then
            Else
                ts = CurrentTable.GlobalConditional8
                If ts Like "<=*" Then
                    Global_Compare_8.Text = "<="
                    ts = ts.Substring(2)
                ElseIf ts Like "<*" Then
                    Global_Compare_8.Text = "<"
                    ts = ts.Substring(1)
                ElseIf ts Like ">=*" Then
                    Global_Compare_8.Text = ">="
                    ts = ts.Substring(2)
                ElseIf ts Like ">*" Then
                    Global_Compare_8.Text = ">"
                    ts = ts.Substring(1)
                Else
                    'If not starting with a symbol, then it should be an "="
                End If
                Global_Limit_8.Text = ts.Substring(0, ts.IndexOf("+"))
                ts = ts.Substring(ts.IndexOf("+") + 1)
                Global_Margin_8.Text = ts.Substring(0, ts.IndexOf("="))
                ts = ts.Substring(ts.IndexOf("=") + 1)
                Global_ForeColor_8.SelectedIndex = CInt(ts.Substring(0, ts.IndexOf(";")))
                ts = ts.Substring(ts.IndexOf(";") + 1)
                Global_BackColor_8.SelectedIndex = CInt(ts)
            End If
            'The following code places the values of all of the properties
            Ignore_Limit_Number.Text = CurrentTable.IgnoreGlobalConditionalForHeaterControl.ToString

            'Predefined table listings: name, source sheets, parameters
            PredefinedTables(1) = "MultipleCases (SS,Min,Avg,Max)"
            ' PredefinedTables must allow indices up to 48. Slot 0 is not written here.
            PredefinedTables(2) = "Data1,Data1,Data1,Data1,Data2,Data2,Data2,Data2"
            PredefinedTables(3) = "SS,Min,Avg,Max,SS,Min,Avg,Max"
            PredefinedTables(4) = "MultipleCases (Min,Avg,Max)"
            PredefinedTables(5) = "Data1,Data1,Data1,Data2,Data2,Data2"
            PredefinedTables(6) = "Min,Avg,Max,Min,Avg,Max"
            PredefinedTables(7) = "MultipleCases (Min,Max)"
            PredefinedTables(8) = "Data1,Data1,Data2,Data2"
            PredefinedTables(9) = "Min,Max,Min,Max"
            PredefinedTables(10) = "CompareOutputs (SS,Min,Avg,Max)"
            PredefinedTables(11) = "SS,SS,Min,Min,Avg,Avg,Max,Max"
            PredefinedTables(12) = "Data1,Data2,Data1,Data2,Data1,Data2,Data1,Data2"
            PredefinedTables(13) = "CompareOutputs (Min,Avg,Max)"
            PredefinedTables(14) = "Min,Min,Avg,Avg,Max,Max"
            PredefinedTables(15) = "Data1,Data2,Data1,Data2,Data1,Data2"
            PredefinedTables(16) = "CompareOutputs (Min,Max)"
            PredefinedTables(17) = "Min,Min,Max,Max"
            PredefinedTables(18) = "Data1,Data2,Data1,Data2"
            PredefinedTables(19) = "DeltaMin1 (Min)"
            PredefinedTables(20) = "Min,Min,Min,Min-Min,Min-Min"
            PredefinedTables(21) = "Data1,Data2,Data3,Data2-Data1,Data3-Data1"
            PredefinedTables(22) = "DeltaAvg1 (Avg)"
            PredefinedTables(23) = "Avg,Avg,Avg,Avg-Avg,Avg-Avg"
            PredefinedTables(24) = "Data1,Data2,Data3,Data2-Data1,Data3-Data1"
            PredefinedTables(25) = "DeltaMax1 (Max)"
            PredefinedTables(26) = "Max,Max,Max,Max-Max,Max-Max"
            PredefinedTables(27) = "Data1,Data2,Data3,Data2-Data1,Data3-Data1"
            PredefinedTables(28) = "DeltaMin2 (Min)"
            PredefinedTables(29) = "Min,Min,Min-Min,Min,Min-Min"
            PredefinedTables(30) = "Data1,Data2,Data2-Data1,Data3,Data3-Data1"
            PredefinedTables(31) = "DeltaAvg2 (Avg)"
            PredefinedTables(32) = "Avg,Avg,Avg-Avg,Avg,Avg-Avg"
            PredefinedTables(33) = "Data1,Data2,Data2-Data1,Data3,Data3-Data1"
            PredefinedTables(34) = "DeltaMax2 (Max)"
            PredefinedTables(35) = "Max,Max,Max-Max,Max,Max-Max"
            PredefinedTables(36) = "Data1,Data2,Data2-Data1,Data3,Data3-Data1"
            PredefinedTables(37) = "Limits2 (Min,Max)"
            PredefinedTables(38) = "NodeInfo,NodeInfo,Data1,Data1,Data2,Data2"
            PredefinedTables(39) = "Lim1,Lim2,Min,Max,Min,Max"
            PredefinedTables(40) = "Limits2 (Min,Avg,Max)"
            PredefinedTables(41) = "NodeInfo,NodeInfo,Data1,Data1,Data1,Data2,Data2,Data2"
            PredefinedTables(42) = "Lim1,Lim2,Min,Avg,Max,Min,Avg,Max"
            PredefinedTables(43) = "Limits4 (Min,Max)"
            PredefinedTables(44) = "NodeInfo,NodeInfo,NodeInfo,NodeInfo,Data1,Data1,Data2,Data2"
            PredefinedTables(45) = "Lim1,Lim2,Lim3,Lim4,Min,Max,Min,Max"
            PredefinedTables(46) = "Limits4 (Min,Avg,Max)"
            PredefinedTables(47) = "NodeInfo,NodeInfo,NodeInfo,NodeInfo,Data1,Data1,Data1,Data2,Data2,Data2"
            PredefinedTables(48) = "Lim1,Lim2,Lim3,Lim4,Min,Avg,Max,Min,Avg,Max"

            'Load Predefined tables to table list
            Predefined_Table_List.Items.Clear()
            ' (x - 1) * 3 + 1 picks only the name slot of each group: 1, 4, 7 and so on up to 46.
            ' For example, x = 3 gives 7, "MultipleCases (Min,Max)". A list position p then maps
            ' back to name index p * 3 + 1.
            For x = 1 To 16
                Predefined_Table_List.Items.Add(PredefinedTables((x - 1) * 3 + 1))
            Next x

            ' Initializing and TableChanged are reset only after every control has been set. The
            ' values assigned during loading therefore leave the table counted as unchanged.
            Initializing = False
            TableChanged = False
        End If
    End Sub

End Class
End Namespace
