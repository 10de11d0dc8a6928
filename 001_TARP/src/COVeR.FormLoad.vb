' Initializes the COVeR form when it loads. It sets up tooltips and builds the fixed header layout
' of the plot-data and heat-flow grids. It then fills the unit combo boxes from the session's unit
' conversion file, copies the session preferences into the option controls, sizes the group-tab
' panels and navigation tree, and resets the GUI and keystroke logs. Everything runs under a
' single On Error handler, so a failure at any step shows the error description, closes the
' unit-file reader if it was opened, and skips the rest of the setup. The load ends by invoking
' the toolbar's second-button handler and redrawing the picture box.
#Region "Imports statements"
Imports TARP.Common
Imports TARP.OpenTDv63
#End Region
Namespace TARP
Partial Public Class COVeR
    Inherits System.Windows.Forms.Form

#Region "Global Variables"
#End Region

#Region "Controls"

#End Region

#Region "COVeR Form Load"
    Private Sub COVeR_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The handler stays active for the whole method. The Skip label sits just below, so normal
        ' flow passes through it with Err.Number at 0 and continues, while any later exception
        ' jumps back there, reports the description and exits.
        On Error GoTo Skip
        ' Declared before the handler so that Skip can close the unit-file reader when an error
        ' occurs after it was opened.
        Dim sr As Common.StreamReaderPlus = Nothing
        StillInTempTreeSelect = False
Skip:   If Err.Number <> 0 Then
            If sr IsNot Nothing Then sr.Close()
            MsgBox("Error in COVeR_Load Method:" & vbCrLf & Err.Description)
            Exit Sub
        End If
        ' Because this stays True, the toolbar call at the end runs whether or not CoverFilename
        ' exists.
        Dim UseDefaults As Boolean = True

        ' Keeps a delegate to the picture box's Refresh in _Refresh so the graphics area can be
        ' redrawn through it.
        _Refresh = AddressOf PictureBox1.Refresh
        ' One ToolTip serves all five areas, and an AutoPopDelay of 8000 ms keeps each multi-line
        ' help text visible for eight seconds.
        Dim tt As New ToolTip() With {.AutoPopDelay = 8000}
        tt.SetToolTip(PlotDataGrid, "PLOT DATA GRID: This area displays the plot data values." & vbCrLf &
                "Click on a cell in the Show row to toggle the Visibility for the Series" & vbCrLf &
                "Click on a cell in the Color row to toggle the Line Color for the Series" & vbCrLf &
                "Click on a cell in the Linetype row to change the Line Type for the Series" & vbCrLf &
                "Click on a cell in the Axis row to toggle Primary/Secondary axis for the Series" & vbCrLf &
                "Use Crtl-C or Ctrl-Ins to copy the Plot Data to the Clipboard")
        tt.SetToolTip(HeatFlowGrid, "HEAT FLOW DATA GRID: This area displays the Heat Flow connections." & vbCrLf &
                "Click on the T to add the temperature of the selected row to the plot" & vbCrLf &
                "Click on the Q to add the heat flow of the selected row to the plot" & vbCrLf &
                "Click on an adjoining Node/Group J to make it the new Node/Group I" & vbCrLf &
                "Use the Toggle and Options above to further control the display" & vbCrLf &
                "Use Crtl-C or Ctrl-Ins to copy the Plot Data to the Clipboard")
        tt.SetToolTip(PictureBox1, "GRAPHICS AREA: This area displays either a plot or a Graphical HeatMap." & vbCrLf &
                "Double Click in this area to toggle between Plot display and Graphical HeatMap Display" & vbCrLf &
                "Use Ctrl-C or Ctrl-Ins to copy the image to the Clipboard" & vbCrLf &
                "The current plot coordinates at the pointer location are shown in the bottom right of the Status Bar" & vbCrLf &
                "To measure a slope, hold down the Ctrl key and Click and Drag with the Left Mouse Button" & vbCrLf &
                "To Zoom in to a region, Click and Drag with the Left Mouse Button")
        tt.SetToolTip(Status, "STATUS AREA: This area displays the completion of various threads used for calculations." & vbCrLf &
                "Panels are shown for completion of loading Temperatures, Heats, Conductances, and Capacitances [1-4]" & vbCrLf &
                "Calculation progress is also shown for the Nodal Network, Submodel Network, and Group Network [5-7]" & vbCrLf &
                "The current plot coordinates at the pointer location are shown in the bottom right of the Status Bar" & vbCrLf &
                "To measure a slope, hold down the Ctrl key and Click and Drag with the Left Mouse Button" & vbCrLf &
                "To Zoom in to a region, Click and Drag with the Left Mouse Button")
        tt.SetToolTip(TempTree, "NAVIGATION AREA: This area displays the Submodel, Node, and Groups available for processing." & vbCrLf &
                "Selecting a Submodel, Node, or Group will display a Plot of the availble data for the selected entity" & vbCrLf &
                "This data may include Temperatures, Heat Loads, Capacitances, Environmental Heat, Sink Temperatures, or Backloads" & vbCrLf &
                "The data itself is displayed in the Plot Data Grid to the right" & vbCrLf &
                "If a Graphical Heat Map is displayed, then the selected Group or Submodel will be highlighted" & vbCrLf)


        ' Used only for the CoverFilename existence check at the end of the method.
        Dim FileSystem As New FSO2()
        Dim iCol As Integer, iRow As Integer
        ' The plot grid is a fixed table of 8 columns and 7 rows with no headers. Row 0 holds the
        ' '+' and 'Load' cells, and rows 1 to 5 hold the Show/Color/LineType/Axis/Desc settings
        ' labelled in column 1, with one series per column from column 2. Row 6 is the only
        ' unfrozen row and is numbered 1 in column 0.
        With PlotDataGrid
            .SuspendLayout()
            .Columns.Clear()
            .Rows.Clear()
            .ColumnHeadersVisible = False
            .RowHeadersVisible = False
            For iCol = 1 To 8
                .Columns.Add("Col" & iCol, "Col" & iCol)
                ' Only column 0 is frozen, because the condition holds just for iCol = 1.
                If iCol < 2 Then .Columns(iCol - 1).Frozen = True
            Next iCol
            Dim myStyle As Font = .Font
            ' Bold italic copy of the grid's own font, applied to the frozen settings rows.
            myStyle = New Font(myStyle.Name, myStyle.Size, FontStyle.Italic Or FontStyle.Bold)

            For iRow = 1 To 7
                .Rows.Add()
                .Rows(iRow - 1).Cells(0).Style.BackColor = Color.LightGray
                ' Rows 0 to 5 are frozen and shaded across every column so they stay in view while
                ' scrolling; row 6 only gets its shaded first cell.
                If iRow < 7 Then
                    .Rows(iRow - 1).Frozen = True
                    For iCol = 0 To .Columns.Count - 1
                        .Rows(iRow - 1).Cells(iCol).Style.BackColor = Color.LightGray
                        .Rows(iRow - 1).Cells(iCol).Style.Font = myStyle
                    Next iCol
                End If
            Next iRow
            .Rows(6).Cells(0).Style.Font = myStyle
            .Rows(6).Cells(0).Value = "1"
            .Rows(1).Cells(1).Value = "Show"
            .Rows(2).Cells(1).Value = "Color"
            .Rows(3).Cells(1).Value = "LineType"
            .Rows(4).Cells(1).Value = "Axis"
            .Rows(5).Cells(1).Value = "Desc"

            ' Columns 2 to 6 carry the default series: T, Tmin and Tmax are shown on the primary
            ' axis, while Q and C are hidden on the secondary axis. Column 7 is left empty.
            .Rows(1).Cells(2).Value = "Yes"
            .Rows(2).Cells(2).Value = "Black"
            .Rows(3).Cells(2).Value = "Solid"
            .Rows(4).Cells(2).Value = "Pri"
            .Rows(5).Cells(2).Value = "Nod/Grp.T"

            .Rows(1).Cells(3).Value = "Yes"
            .Rows(2).Cells(3).Value = "Blue"
            .Rows(3).Cells(3).Value = "Dashed"
            .Rows(4).Cells(3).Value = "Pri"
            .Rows(5).Cells(3).Value = "Nod/Grp.Tmin"

            .Rows(1).Cells(4).Value = "Yes"
            .Rows(2).Cells(4).Value = "Red"
            .Rows(3).Cells(4).Value = "Dashed"
            .Rows(4).Cells(4).Value = "Pri"
            .Rows(5).Cells(4).Value = "Nod/Grp.Tmax"

            .Rows(1).Cells(5).Value = "No"
            .Rows(2).Cells(5).Value = "Red"
            .Rows(3).Cells(5).Value = "Solid"
            .Rows(4).Cells(5).Value = "Sec"
            .Rows(5).Cells(5).Value = "Nod/Grp.Q"

            .Rows(1).Cells(6).Value = "No"
            .Rows(2).Cells(6).Value = "Green"
            .Rows(3).Cells(6).Value = "Solid"
            .Rows(4).Cells(6).Value = "Sec"
            .Rows(5).Cells(6).Value = "Nod/Grp.C"

            ' Sizing only touches columns and rows currently on screen. Each displayed row takes
            ' row 0's height, which is measured before row 0 gets its larger font below.
            For iCol = 0 To .ColumnCount - 1
                If .Columns(iCol).Displayed Then .AutoResizeColumn(iCol)
            Next iCol
            For iRow = 0 To .Rows.Count - 1
                If .Rows(iRow).Displayed Then
                    .Rows(iRow).Height = .Rows(0).Height
                End If
            Next iRow
            .Rows(0).Cells(0).Value = "+"
            .Rows(0).Cells(0).Style.BackColor = Color.Black
            .Rows(0).Cells(0).Style.ForeColor = Color.White
            ' Two points larger than the settings font; the 'Load' cell then drops the italic but
            ' keeps this larger size.
            myStyle = New Font(myStyle.Name, myStyle.Size + 2, FontStyle.Bold Or FontStyle.Italic)
            .Rows(0).Cells(0).Style.Font = myStyle

            .Rows(0).Cells(1).Value = "Load"
            .Rows(0).Cells(1).Style.BackColor = Color.Black
            .Rows(0).Cells(1).Style.ForeColor = Color.White
            myStyle = New Font(myStyle.Name, myStyle.Size, FontStyle.Bold)
            .Rows(0).Cells(1).Style.Font = myStyle

            ' Paired with SuspendLayout above so the grid lays out once after all the edits.
            .ResumeLayout()
        End With

        ' The heat-flow grid is a fixed 20 by 20 table. Columns 0 to 4 describe the selected row,
        ' and columns 5 to 19 hold five adjoining j entries of three columns each (Temp, Cond,
        ' Heat).
        With HeatFlowGrid
            .SuspendLayout()
            .Rows.Clear()
            .Columns.Clear()
            .RowHeadersVisible = False
            .ColumnHeadersVisible = False
            For iCol = 1 To 20
                .Columns.Add("", "")
                ' Columns 0 to 4 are frozen so the row number, the T and Q cells, the node and the
                ' type stay visible while scrolling through the j groups.
                If iCol <= 5 Then .Columns(iCol - 1).Frozen = True
            Next iCol
            For iRow = 1 To 20
                .Rows.Add()
                .Rows(iRow - 1).Cells(0).Style.BackColor = Color.LightGray
                .Rows(iRow - 1).Cells(1).Style.BackColor = Color.LightGray
                .Rows(iRow - 1).Cells(2).Style.BackColor = Color.LightGray
                .Rows(iRow - 1).Cells(3).Style.BackColor = Color.LightGray
                .Rows(iRow - 1).Cells(4).Style.BackColor = Color.LightGray
                ' Rows 0 to 6 (the summary lines and the header row) are frozen and shaded in
                ' every column; lower rows only shade the five frozen columns.
                If iRow <= 7 Then
                    .Rows(iRow - 1).Frozen = True
                    For iCol = 0 To .Columns.Count - 1
                        .Rows(iRow - 1).Cells(iCol).Style.BackColor = Color.LightGray
                    Next iCol
                End If
            Next iRow
            With HeatFlowGrid
                ' Rows 1 to 5 label the summary values in column 3, and row 6 is the header row.
                .Rows(1).Cells(3).Value = "Temp/Source:"
                .Rows(2).Cells(3).Value = "Lin Heat In:"
                .Rows(3).Cells(3).Value = "Lin Heat Out:"
                .Rows(4).Cells(3).Value = "Rad Heat In:"
                .Rows(5).Cells(3).Value = "Rad Heat Out:"
                .Rows(6).Cells(1).Value = "Plot"
                .Rows(6).Cells(2).Value = "Plot"
                .Rows(6).Cells(3).Value = "Node"
                .Rows(6).Cells(4).Value = "Type"
                ' Headers repeat every three columns: Temp j sits at 5, 8, 11, 14 and 17, with
                ' Cond j one column later and Heat j two columns later.
                .Rows(6).Cells(5).Value = "Temp j"
                .Rows(6).Cells(8).Value = "Temp j"
                .Rows(6).Cells(11).Value = "Temp j"
                .Rows(6).Cells(14).Value = "Temp j"
                .Rows(6).Cells(17).Value = "Temp j"
                .Rows(6).Cells(6).Value = "Cond j"
                .Rows(6).Cells(9).Value = "Cond j"
                .Rows(6).Cells(12).Value = "Cond j"
                .Rows(6).Cells(15).Value = "Cond j"
                .Rows(6).Cells(18).Value = "Cond j"
                .Rows(6).Cells(7).Value = "Heat j"
                .Rows(6).Cells(10).Value = "Heat j"
                .Rows(6).Cells(13).Value = "Heat j"
                .Rows(6).Cells(16).Value = "Heat j"
                .Rows(6).Cells(19).Value = "Heat j"

                ' Data rows 7 to 19 are numbered from 1, so row 7 shows 1 and row 19 shows 13.
                ' Each of these rows offers T and Q cells for plotting.
                For iRow = 7 To 19
                    .Rows(iRow).Cells(0).Value = iRow - 6
                    .Rows(iRow).Cells(1).Value = "T"
                    .Rows(iRow).Cells(2).Value = "Q"
                Next iRow

                ' These fixed widths apply first; the autosize loop after this block then replaces
                ' them for any column that is on screen.
                .Columns(0).Width = 60
                .Columns(1).Width = 30
                .Columns(2).Width = 30
                .Columns(3).Width = 120
                .Columns(4).Width = 60
                For iCol = 0 To .Columns.Count - 1
                    .Columns(iCol).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Next iCol
            End With
            For iCol = 0 To HeatFlowGrid.ColumnCount - 1
                If HeatFlowGrid.Columns(iCol).Displayed Then HeatFlowGrid.AutoResizeColumn(iCol)
            Next iCol
            For iRow = 0 To HeatFlowGrid.Rows.Count - 1
                If HeatFlowGrid.Rows(iRow).Displayed Then
                    HeatFlowGrid.Rows(iRow).Height = HeatFlowGrid.Rows(0).Height
                End If
            Next iRow
            .ResumeLayout()
            .Refresh()
        End With


        ' The unit combo boxes are rebuilt only when the conversion file exists; otherwise they
        ' keep whatever items they already had.
        If System.IO.File.Exists(tarpSession.AdditionalFiles.UnitConversionFile) Then
            Dim NextLine As String
            Dim NumFields As Integer
            sr = OpenStreamReader(tarpSession.AdditionalFiles.UnitConversionFile, True, True, True)
            ' Both the To and From lists of every category are emptied first, so after the loop
            ' they hold only units read from this file.
            TimeUnitsTo.Items.Clear()
            TimeUnitsFrom.Items.Clear()
            TempUnitsTo.Items.Clear()
            TempUnitsFrom.Items.Clear()
            HeatUnitsTo.Items.Clear()
            HeatUnitsFrom.Items.Clear()
            CapUnitsTo.Items.Clear()
            CapUnitsFrom.Items.Clear()
            RadCondUnitsTo.Items.Clear()
            RadCondUnitsFrom.Items.Clear()
            LinCondUnitsTo.Items.Clear()
            LinCondUnitsFrom.Items.Clear()
            Do
                NextLine = sr.ReadLine()
                ' A Nothing line marks the end of the file.
                If IsNothing(NextLine) Then Exit Do
                Dim StrArr() As String = ParseString(NextLine, ",", NumFields, True)
                Dim LineType As Integer = -1
                ' Only the first field selects the category. Lines with any other first field keep
                ' LineType at -1 and add nothing.
                Select Case StrArr(0)
                    Case "Time"
                        LineType = 0
                    Case "Temperature"
                        LineType = 1
                    Case "Heat"
                        LineType = 2
                    ' Area lines feed the radiation conductance lists and Conductance lines feed
                    ' the linear conductance lists, as the two Select blocks below map them.
                    Case "Area"
                        LineType = 3
                    Case "Conductance"
                        LineType = 4
                    Case "Capacitance"
                        LineType = 5
                    Case Else

                End Select
                ' On temperature lines, a leading '?' (character code 63) in any field becomes the
                ' degree sign, and a bare F or C becomes °F or °C. An empty field makes Substring
                ' throw, which sends control to the Skip handler and ends the load.
                If LineType = 1 Then
                    For iRow = 0 To NumFields - 1
                        If Asc(StrArr(iRow).Substring(0, 1)) = 63 Then
                            Mid(StrArr(iRow), 1, 1) = "°"
                        End If
                        If StrArr(iRow) = "F" Then StrArr(iRow) = "°F"
                        If StrArr(iRow) = "C" Then StrArr(iRow) = "°C"
                    Next iRow
                End If
                ' ComboBox2Update is used only when LineType is 0 to 5, which is exactly when this
                ' Select assigns it.
                Dim ComboBox2Update As ComboBox
                Select Case LineType
                    Case 0
                        ComboBox2Update = TimeUnitsTo
                    Case 1
                        ComboBox2Update = TempUnitsTo
                    Case 2
                        ComboBox2Update = HeatUnitsTo
                    Case 3
                        ComboBox2Update = RadCondUnitsTo
                    Case 4
                        ComboBox2Update = LinCondUnitsTo
                    Case 5
                        ComboBox2Update = CapUnitsTo
                End Select
                ' Only the second field is added. When no item matches, the For loop leaves iRow
                ' equal to Items.Count, so the unit is appended; for example, with three items and
                ' no match iRow ends at 3. A match exits early with a smaller iRow, and nothing is
                ' added.
                If LineType >= 0 Then
                    With ComboBox2Update
                        For iRow = 0 To .Items.Count - 1
                            If .Items(iRow).ToString = StrArr(1) Then Exit For
                        Next iRow
                        If iRow = .Items.Count Then .Items.Add(StrArr(1))
                    End With
                End If
                ' The same unit goes into the matching From list, so the To and From lists of a
                ' category end up with the same entries in the same order.
                Select Case LineType
                    Case 0
                        ComboBox2Update = TimeUnitsFrom
                    Case 1
                        ComboBox2Update = TempUnitsFrom
                    Case 2
                        ComboBox2Update = HeatUnitsFrom
                    Case 3
                        ComboBox2Update = RadCondUnitsFrom
                    Case 4
                        ComboBox2Update = LinCondUnitsFrom
                    Case 5
                        ComboBox2Update = CapUnitsFrom
                End Select
                If LineType >= 0 Then
                    With ComboBox2Update
                        For iRow = 0 To .Items.Count - 1
                            If .Items(iRow).ToString = StrArr(1) Then Exit For
                        Next iRow
                        If iRow = .Items.Count Then .Items.Add(StrArr(1))
                    End With
                End If
            Loop
            ' Closed here on normal completion; if an error occurs later, the Skip handler calls
            ' Close again.
            sr.Close()

        End If
        ' Preference values are copied into the controls. The From boxes take the source units and
        ' the To boxes take the display units.
        SigmaComboBox.Text = tarpSession.tarpPreference.StefanBoltzman
        DecimalPlaces.Text = tarpSession.tarpPreference.DecimalFormat

        TimeUnitsFrom.Text = tarpSession.tarpPreference.TimeUnits
        TempUnitsFrom.Text = tarpSession.tarpPreference.TempUnits
        HeatUnitsFrom.Text = tarpSession.tarpPreference.HeatUnits
        CapUnitsFrom.Text = tarpSession.tarpPreference.CapUnits
        LinCondUnitsFrom.Text = tarpSession.tarpPreference.LinCondUnits
        RadCondUnitsFrom.Text = tarpSession.tarpPreference.RadCondUnits

        TimeUnitsTo.Text = tarpSession.tarpPreference.DisplayTimeUnits
        TempUnitsTo.Text = tarpSession.tarpPreference.DisplayTempUnits
        HeatUnitsTo.Text = tarpSession.tarpPreference.DisplayHeatUnits
        CapUnitsTo.Text = tarpSession.tarpPreference.DisplayCapUnits
        LinCondUnitsTo.Text = tarpSession.tarpPreference.DisplayLinCondUnits
        RadCondUnitsTo.Text = tarpSession.tarpPreference.DisplayRadCondUnits

        IncludeTemp.Checked = tarpSession.tarpPreference.IncludeTemperatures
        IncludeHeat.Checked = tarpSession.tarpPreference.IncludeHeats
        IncludeEnv.Checked = tarpSession.tarpPreference.IncludeEnvHeats
        IncludeSink.Checked = tarpSession.tarpPreference.IncludeSinks
        IncludeCap.Checked = tarpSession.tarpPreference.IncludeCaps
        IncludeBL.Checked = tarpSession.tarpPreference.IncludeBackloads
        TextFont.Text = tarpSession.tarpPreference.GraphicsFont
        TextFontSize.Text = tarpSession.tarpPreference.GraphicsFontSize
        ' SelectedIndex must be a valid index into OutputMatrixOptions; an out-of-range preference
        ' throws, and control lands in the Skip handler.
        OutputMatrixOptions.SelectedIndex = tarpSession.tarpPreference.ShowMatrixHeatFlows
        LinkCanvasAndTreeSelection.Checked = tarpSession.tarpPreference.LinkGroupSelection
        SaveUndoActions.Checked = tarpSession.tarpPreference.SaveUndoActions
        HighlightVisibleConnectors.Checked = tarpSession.tarpPreference.HighlightVisibleConnectors
        DrawCompoundConnectors.Checked = tarpSession.tarpPreference.DrawCompoundConnectors
        CompactToolTip.Checked = tarpSession.tarpPreference.CompactToolTip
        RemoveEnvFromHeatToSpace.Checked = tarpSession.tarpPreference.RemoveEnvFromHeatToSpace
        DrawSpecialHeatToSpace.Checked = tarpSession.tarpPreference.DrawSpecialHeatToSpace
        CombineStructureAndInsulationBoxes.Checked = tarpSession.tarpPreference.CombineStructureAndInsulationBoxes

        ' Shows the saved interval only if it equals one of the listed items. With no match, the
        ' loop ends with iRow equal to the item count and the text falls back to 10.
        For iRow = 0 To AutoSaveInterval.Items.Count - 1
            If AutoSaveInterval.Items(iRow) = tarpSession.tarpPreference.AutoSaveInterval Then
                AutoSaveInterval.Text = AutoSaveInterval.Items(iRow)
                Exit For
            End If
        Next iRow
        If iRow = AutoSaveInterval.Items.Count Then AutoSaveInterval.Text = 10

        ' Splits the group tab's height evenly between GroupList and NodesInGroup after reserving
        ' room for the toolbar, the filter box and 18 pixels of gaps. For example, a tab of 500
        ' with a toolbar of 25 and a filter of 20 gives (500-25-12-20-6)/2 = 218.5, which CInt
        ' rounds to 218. The toolbar then sits at 224, NodesInGroup at 252, the filter at 473 and
        ' its label at 476.
        GroupList.Top = 3
        GroupList.Height = CInt((GroupTab.Height - GroupToolbar.Height - 12 - txtFilter.Height - 6) / 2)
        GroupToolbar.Top = GroupList.Height + 6
        NodesInGroup.Top = GroupList.Height + 9 + GroupToolbar.Height
        NodesInGroup.Height = CInt((GroupTab.Height - GroupToolbar.Height - 12 - txtFilter.Height - 6) / 2)
        txtFilter.Top = GroupList.Height + 12 + GroupToolbar.Height + NodesInGroup.Height
        lblFilter.Top = GroupList.Height + 12 + GroupToolbar.Height + NodesInGroup.Height + 3

        ' Docking to Fill and refreshing sizes the tree to the tab. The checks below then set it
        ' to the tab's width and to the tab's height less the canvas toolbar, and undocking leaves
        ' it at those bounds.
        TempTree.Dock = DockStyle.Fill
        TempTree.Refresh()
        If TempTree.Height <> TempTab.Height - CanvasToolBar.Height Then TempTree.Height = TempTab.Height - CanvasToolBar.Height
        If TempTree.Width <> TempTab.Width Then TempTree.Width = TempTab.Width
        TempTree.Dock = DockStyle.None

        CoverGUILog = Nothing
        ' New String(5000) {} gives 5001 slots (indices 0 to 5000), and the keystroke log below
        ' gets 2001; both indexes restart at 0.
        CoverGUILog = New String(5000) {}
        CoverGUIIndex = 0
        CoverKeystrokeLog = Nothing
        CoverKeystrokeLog = New String(2000) {}
        CoverKeystrokeIndex = 0

        ' Simulates a click on the toolbar's second button (index 1) by calling its handler
        ' directly with matching event arguments.
        If FileSystem.FileExists(CoverFilename) Or UseDefaults Then
            Call ToolBar1_ButtonClick(ToolBar1.Buttons(1), New ToolBarButtonClickEventArgs(ToolBar1.Buttons(1)))
        End If
        ' Redraws the graphics area after the toolbar handler has run.
        PictureBox1.Refresh()
    End Sub
#End Region

End Class
End Namespace
