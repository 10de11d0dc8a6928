' Dialog that edits one strip chart in place: its sheet name, title, time-axis range and
' divisions, number of stacked sub-charts, and the line, marker, source and sub-chart settings of
' each series. The constructor points the shared CurrentPlot at the caller's chart and keeps a
' snapshot in OriginalPlot. Cancel, or answering No at close, copies the snapshot back, while OK
' or Yes calls SavePlot. Series edits happen in one set of form controls: Series_List.Tag records
' which list rows are selected, and SeriesPropertyChanged marks control edits not yet written.
' Those edits are flushed into every selected series before the selection changes, the chart count
' changes or the plot is saved. List row R stands for SeriesData(R + 1), since series are stored
' from index 1.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Namespace TARP
Friend Class tarpStripChart_Properties
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set by any series-control edit, and cleared once those edits are written to the rows listed
    ''' in Series_List.Tag or once those rows are reset.
    ''' </summary>
    Dim SeriesPropertyChanged As Boolean
    ''' <summary>
    ''' Drives the save prompt in the Closed handler; OK and Cancel clear it before closing, and
    ''' loaders save and restore it so that filling controls does not count as an edit.
    ''' </summary>
    Dim PlotChanged As Boolean
    Dim ActiveSeries As Short
    Public Shared Initializing As Boolean
    ''' <summary>
    ''' Re-entry guard, shared across instances: while it is set, Series_List_SelectedIndexChanged
    ''' returns at once, so replacing row labels does not trigger a flush or reload.
    ''' </summary>
    Public Shared InSeriesListSelection As Boolean
    ''' <summary>
    ''' Display names indexed by stored code; the owner-drawn combos take their images by item
    ''' index, so item order must follow these tables.
    ''' </summary>
    Dim ColorNames() As String
    Dim SymbolNames() As String
    Dim LineTypeNames() As String
    Dim WeightNames() As String
    ''' <summary>
    ''' The chart being edited; changes land on the caller's object as they are made, so undo
    ''' depends on OriginalPlot.
    ''' </summary>
    Friend Shared CurrentPlot As tarpSession.tarpStripChartCollection.tarpStripChart
    ''' <summary>
    ''' Snapshot taken in the constructor and copied back by Cancel or by a No answer at close.
    ''' </summary>
    Friend Shared OriginalPlot As tarpSession.tarpStripChartCollection.tarpStripChart
    Friend Shared CurrentPreferences As tarpSession.tarpPreference
    Public Shared ImageComboChanged As Boolean

	''' <summary>
	''' Registers the new form as the default instance when DefInstance is building it, or when the
	''' running program's entry point is declared on this form type; an existing default instance is
	''' left as it is, and failures in that lookup are ignored.
	''' </summary>
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New(ByRef Plot As tarpSession.tarpStripChartCollection.tarpStripChart)
		MyBase.New()
		If m_vb6FormDefInstance Is Nothing Then
			If m_InitializingDefInstance Then
				m_vb6FormDefInstance = Me
			Else
				Try
					If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
						m_vb6FormDefInstance = Me
					End If
				Catch
				End Try
			End If
		End If
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' CurrentPlot and OriginalPlot are Shared, so opening another dialog redirects both for
		' any dialog still open.
		CurrentPlot = Plot
        OriginalPlot = Plot.Clone(True)
        ' The snapshot takes the current sheet name so the save prompt names the plot as it was
        ' when opened, even after a rename.
        OriginalPlot.SheetName = CurrentPlot.SheetName
        Me.Text = "Plot Properties for " & CurrentPlot.SheetName
	End Sub
	Private Shared m_vb6FormDefInstance As tarpStripChart_Properties
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' Returns the live default instance, building one around a new empty chart if none exists or
	''' the last one was disposed; the flag set around the constructor call makes that constructor
	''' register the new form.
	''' </summary>
	Public Shared Property DefInstance() As tarpStripChart_Properties
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New tarpStripChart_Properties(New tarpSession.tarpStripChartCollection.tarpStripChart)
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As tarpStripChart_Properties)
			m_vb6FormDefInstance = Value
		End Set
	End Property

    ''' <summary>
    ''' Sizes the form to its contents, fills the name tables and combos, and loads the plot into
    ''' the controls. Selecting the first series row here runs Series_List_SelectedIndexChanged,
    ''' whose control updates raise change handlers; PlotChanged is cleared at the end so none of
    ''' that counts as an edit.
    ''' </summary>
    Private Sub tarpPlot_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Initializing = True
        Dim I As Integer
        Dim HasSecondary As Boolean
        Dim left_pos_plus_width As Long
        Dim top_pos_plus_height As Long
        Dim HasProgressBar As Boolean = False
        Dim ProgBar As System.Windows.Forms.ProgressBar
        Dim HasStatusBar As Boolean = False
        Dim Stat_bar As System.Windows.Forms.StatusBar
        Dim HasToolbar As Boolean = False
        Dim ToolBar As System.Windows.Forms.ToolBar
        Dim HasMenu As Boolean = False
        Dim MenuBar As System.Windows.Forms.MainMenu
        left_pos_plus_width = 0
        top_pos_plus_height = 0

        ' Finds the bounding box of ordinary controls, skipping bars, menus and the control named
        ' Menu_line. HasMenu is only set when at least one bar-type control is present.
        For I = 0 To Controls.Count - 1
            If (Controls.Item(I).GetType.Name = "ProgressBar") Or (Controls.Item(I).GetType.Name = "ToolBar") Or (Controls.Item(I).GetType.Name = "StatusBar") Or (Controls.Item(I).GetType.Name = "MainMenu") Then
                If Controls.Item(I).GetType.Name = "ProgressBar" Then
                    ProgBar = Controls.Item(I)
                    HasProgressBar = True
                End If
                If Controls.Item(I).GetType.Name = "StatusBar" Then
                    Stat_bar = Controls.Item(I)
                    HasStatusBar = True
                End If
                If (Controls.Item(I).GetType.Name = "ToolBar") And (Controls.Item(I).Name = "Main_ToolBar") Then
                    ToolBar = Controls.Item(I)
                    HasToolbar = True
                End If
                If IsNothing(Me.Menu) = False Then
                    HasMenu = True
                End If
            ElseIf Controls.Item(I).Name <> "Menu_line" Then
                If top_pos_plus_height < Controls.Item(I).Top + Controls.Item(I).Height Then
                    top_pos_plus_height = Controls.Item(I).Top + Controls.Item(I).Height
                End If
                If left_pos_plus_width < Controls.Item(I).Left + Controls.Item(I).Width Then
                    left_pos_plus_width = Controls.Item(I).Left + Controls.Item(I).Width
                End If
            End If
        Next I
        ' Example: a lowest control bottom of 300 and a rightmost edge of 400 give Height 355 and
        ' Width 430. A menu adds 12, a status bar adds its own height, and a FixedSingle border
        ' takes 10 off the width, giving 420.
        Me.Height = CInt(top_pos_plus_height + 45 + 10) 'Standard for the System Control box
        If HasMenu Then Me.Height = Me.Height + 12 'Font size for the System Control box Menu
        If IsNothing(Stat_bar) = False Then Me.Height = Me.Height + Stat_bar.Height 'Add the statusbar and/or toolbar if it is being used
        Me.Width = CInt(left_pos_plus_width + 20 + 10) 'Border average
        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10 'Fiddle factor

        ' These are upper bounds, not sizes: LineTypeNames has 6 entries and ColorNames has 57.
        ' Entry 0 of the line-type and weight tables is blank and is skipped when the combos are
        ' filled.
        ReDim LineTypeNames(5)
        ReDim ColorNames(56)
        ReDim WeightNames(4)
        ReDim SymbolNames(9)
        LineTypeNames(0) = ""
        LineTypeNames(1) = "Solid"
        LineTypeNames(2) = "Dashed"
        LineTypeNames(3) = "Dotted"
        LineTypeNames(4) = "Dash-Dot"
        LineTypeNames(5) = "Dash-Dot-Dot"
        ' Some names repeat (Pink at 7 and 26, DarkBlue at 11, 25 and 56). UpdateFormFromSeries
        ' selects the first item whose text matches, so a stored repeated name always shows at its
        ' first position.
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
        SymbolNames(0) = "None"
        SymbolNames(1) = "Square"
        SymbolNames(2) = "Diamond"
        SymbolNames(3) = "Triangle"
        SymbolNames(4) = "X"
        SymbolNames(5) = "Star"
        SymbolNames(6) = "Dot"
        SymbolNames(7) = "Dash"
        SymbolNames(8) = "Circle"
        SymbolNames(9) = "Plus"
        WeightNames(0) = ""
        WeightNames(1) = "Hairline"
        WeightNames(2) = "Thin"
        WeightNames(3) = "Medium"
        WeightNames(4) = "Thick"

        ' Source lists data set sheet names in collection order; loading a series whose source is
        ' not in this list leaves the Source selection unchanged.
        Source.Items.Clear()
        'Get the basic data for each DataSet available as options

        For I = 0 To tarpSession.tarpDataSets.Count - 1
            Source.Items.Add(tarpSession.tarpDataSets.Item(I).SheetName)
        Next
        ' The sub-chart count is held to 2 through 6 before it reaches the NoCharts control, and
        ' SeriesChartNo then offers 1 up to that count.
        If CurrentPlot.NoCharts < 2 Then CurrentPlot.NoCharts = 2
        If CurrentPlot.NoCharts > 6 Then CurrentPlot.NoCharts = 6
        NoCharts.Value = CurrentPlot.NoCharts
        SeriesChartNo.Items.Clear()

        For I = 1 To CurrentPlot.NoCharts
            SeriesChartNo.Items.Add(I)
        Next

        ' Line_Style and Line_Weight start at entry 1, so their item index is one less than the
        ' table index, while Line_Color and Marker_Symbol start at 0.
        For I = 1 To LineTypeNames.GetUpperBound(0)
            Line_Style.Items.Add(LineTypeNames(I))
        Next I
        Line_Style.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        For I = 0 To ColorNames.GetUpperBound(0)
            Line_Color.Items.Add(ColorNames(I))
        Next I
        Line_Color.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        For I = 1 To WeightNames.GetUpperBound(0)
            Line_Weight.Items.Add(WeightNames(I))
        Next I
        Line_Weight.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        For I = 0 To SymbolNames.GetUpperBound(0)
            Marker_Symbol.Items.Add(SymbolNames(I))
        Next
        Marker_Symbol.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Marker_ForeColor.Items.Add("Default")
        Marker_ForeColor.Items.Add("None")
        For I = 1 To ColorNames.GetUpperBound(0)
            Marker_ForeColor.Items.Add(ColorNames(I))
        Next I
        Marker_ForeColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Marker_BackColor.Items.Add("Default")
        Marker_BackColor.Items.Add("None")
        For I = 1 To ColorNames.GetUpperBound(0)
            Marker_BackColor.Items.Add(ColorNames(I))
        Next I
        Marker_BackColor.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        HasSecondary = False
        Series_List.Items.Clear()
        ' Rows read source:node (sub-chart), and row I - 1 stands for SeriesData(I). Any series on
        ' the secondary axis sets HasSecondary.
        For I = 1 To CurrentPlot.SeriesData.GetUpperBound(0) 'For each series, add the source variable and the node number to the list
            If CurrentPlot.SeriesData(I).PrimaryAxis = False Then HasSecondary = True
            Series_List.Items.Add(CurrentPlot.SeriesData(I).SourceSheetName & ":" & CurrentPlot.SeriesData(I).NodeNo & " (" & CurrentPlot.SeriesData(I).ChartLocation.ToString & ")")
        Next I
        If Series_List.Items.Count > 0 Then Series_List.SetSelected(0, True)
        ' The series controls are disabled when the plot has no series or its first series has no
        ' node number; OrElse keeps SeriesData(1) from being read when only slot 0 exists.
        If CurrentPlot.SeriesData.GetUpperBound(0) = 0 OrElse CurrentPlot.SeriesData(1).NodeNo = "" Then
            Series_Frame.Enabled = False
        Else
            Series_Frame.Enabled = True
        End If

        With CurrentPlot

            'Plot name and Excel sheet name
            Plot_Sheet.Tag = .SheetName
            Plot_Sheet.Text = .SheetName
            Plot_Title.Text = .Title
            ' The values -100000 and 100000 are the axis sentinels for an automatic range and are
            ' shown as Default Min and Default Max; SavePlot turns those words back into the
            ' sentinels.
            XMin.Text = IIf(.XAxis.Minimum = -100000.0#, "Default Min", .XAxis.Minimum.ToString()).ToString()
            XMax.Text = IIf(.XAxis.Maximum = 100000.0#, "Default Max", .XAxis.Maximum.ToString()).ToString()
            XMajor.Text = .XAxis.MajorDivision.ToString()
            XMinor.Text = .XAxis.MinorDivision.ToString()
            If .ShowTimeAxisOnEachChart Then
                ShowTimeAxis.Checked = True
            Else
                ShowTimeAxis.Checked = False
            End If
            ' UseDescriptionsAsLabels is stored as a number, and any nonzero value shows as
            ' checked.
            UseDescAsLabels.CheckState = CInt(IIf(.UseDescriptionsAsLabels <> 0, CheckState.Checked, CheckState.Unchecked))
        End With
        Initializing = False
        PlotChanged = False
    End Sub
    ''' <summary>
    ''' Runs on every close path. The name check first commits or rejects a pending sheet-name edit,
    ''' which may itself set PlotChanged; unsaved changes are then either saved or undone by copying
    ''' the snapshot back.
    ''' </summary>
    Private Sub tarpPlot_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
        plot_sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs(False))
        If PlotChanged Then
            If MsgBox("Do you wish to save changes to " & OriginalPlot.SheetName & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                CurrentPlot.CopyFrom(OriginalPlot, True)
            Else
                SavePlot()
            End If
        End If
    End Sub
	''' <summary>
	''' Commits the name and saves, then clears PlotChanged so the Closed handler does not ask
	''' again.
	''' </summary>
	Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        plot_sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs(False))
        SavePlot()
        PlotChanged = False

        Me.Close()
	End Sub

	''' <summary>
	''' Restores the caller's chart from the snapshot; clearing PlotChanged stops Closed from
	''' prompting.
	''' </summary>
	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        CurrentPlot.CopyFrom(OriginalPlot, True)
        PlotChanged = False
        Me.Close()
	End Sub

	''' <summary>
	''' Writes the form back into CurrentPlot: pending series edits first, with the same control
	''' values going to every selected series, then the plot-wide fields. Axis text is assigned to
	''' numeric properties through conversion under Option Strict Off. Text that
	''' Common.IsNumericPlus rejects is replaced first, so 'abc' in XMin becomes Default Min and
	''' stores -100000, and a rejected XMajor stores 1000.
	''' </summary>
	Public Sub SavePlot()
		Dim I, K As Integer
		Dim Parts() As String

		' Tag holds a leading comma followed by zero-based row numbers, such as ',0,2' for rows 0
		' and 2. The loop reads pieces 1 to K - 1 as rows, and row R is written to SeriesData(R +
		' 1).
		If SeriesPropertyChanged And Not IsNothing(Series_List.Tag) Then
            Parts = Common.ParseString(Series_List.Tag.ToString, ",", K, True)
			For I = 1 To K - 1
                UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(Parts(I)) + 1))
			Next I

		End If

		If Not Common.IsNumericPlus(XMin.Text) Then XMin.Text = "Default Min"
        If Not Common.IsNumericPlus(XMax.Text) Then XMax.Text = "Default Max"
		If Not Common.IsNumericPlus(XMajor.Text) Then XMajor.Text = "1000."
		If Not Common.IsNumericPlus(XMinor.Text) Then XMinor.Text = "200."

		If XMin.Text = "Default Min" Then
			CurrentPlot.XAxis.Minimum = -100000
		Else
			CurrentPlot.XAxis.Minimum = XMin.Text
		End If

		If XMax.Text = "Default Max" Then
			CurrentPlot.XAxis.Maximum = 100000
		Else
			CurrentPlot.XAxis.Maximum = XMax.Text
		End If
		CurrentPlot.XAxis.MajorDivision = XMajor.Text
		CurrentPlot.XAxis.MinorDivision = XMinor.Text
		CurrentPlot.Title = Plot_Title.Text
		CurrentPlot.SheetName = Plot_Sheet.Text
        CurrentPlot.ShowTimeAxisOnEachChart = ShowTimeAxis.Checked
        CurrentPlot.NoCharts = NoCharts.Value
        CurrentPlot.UseDescriptionsAsLabels = CByte(IIf(UseDescAsLabels.CheckState = CheckState.Checked, 1, 0))
    End Sub

	''' <summary>
	''' Leaving the box validates at once. The Validating event that follows then returns early,
	''' because the text equals Plot_Sheet.Tag whether the name was accepted or reverted.
	''' </summary>
	Private Sub Plot_Sheet_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Plot_Sheet.Leave
        plot_sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs(False))
	End Sub
	''' <summary>
	''' Plot_Sheet.Tag holds the last accepted name, so unchanged text is not rechecked. A new name
	''' must avoid : \ and *, must not match any data set, plot, table or graphical table sheet,
	''' group or parameter name ignoring case, and must not be empty or contain the sheet-name
	''' characters listed below. An accepted name is applied to CurrentPlot at once and Cancel is
	''' left alone. A rejected name sets Cancel, which only keeps focus when this runs as the real
	''' Validating event.
	''' </summary>
	Private Sub plot_sheet_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Plot_Sheet.Validating
		Dim Cancel As Boolean = eventArgs.Cancel
		Dim I As Integer

		If Plot_Sheet.Text = Plot_Sheet.Tag.ToString Then Exit Sub
		Dim SheetText As String = Plot_Sheet.Text
			' A rejected name, here or in the checks further down, reverts the text to the
			' chart's current name.
			If InStr(1, SheetText, ":") Then
				MsgBox("Character "":"" is not allowed in Sheet names or Group/Parameter names")
				Plot_Sheet.Text = CurrentPlot.SheetName
				Cancel = True
			Else
				If InStr(1, SheetText, "\") Then
					MsgBox("Character ""\"" is not allowed in Sheet names or Group/Parameter names")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
				Else
					If InStr(1, SheetText, "*") Then
						MsgBox("Character ""*"" is not allowed in Sheet names or Group/Parameter names")
						Plot_Sheet.Text = CurrentPlot.SheetName
						Cancel = True
					Else
						' Example: renaming to 'run1' while a data set is named 'RUN1' fails here,
						' because both sides are upper-cased before comparing.
						For I = 0 To tarpSession.tarpDataSets.Count - 1
							If tarpSession.tarpDataSets(I).SheetName.ToUpper = SheetText.ToUpper Then
								MsgBox(SheetText & " already exists as a DataSet")
                                Plot_Sheet.Text = CurrentPlot.SheetName
                                Cancel = True
								GoTo Exit_here
							End If
						Next

						For I = 0 To tarpSession.tarpPlots.Count - 1
							If tarpSession.tarpPlots(I).SheetName.ToUpper = SheetText.ToUpper Then
								MsgBox(SheetText & " already exists as a Plot")
                                Plot_Sheet.Text = CurrentPlot.SheetName
                                Cancel = True
								GoTo Exit_here
							End If
						Next

						For I = 0 To tarpSession.tarpTables.Count - 1
							If tarpSession.tarpTables(I).SheetName.ToUpper = SheetText.ToUpper Then
								MsgBox(SheetText & " already exists as a Table")
                                Plot_Sheet.Text = CurrentPlot.SheetName
                                Cancel = True
								GoTo Exit_here
							End If
						Next
						For I = 0 To tarpSession.tarpGraphicalTables.Count - 1
							If tarpSession.tarpGraphicalTables(I).SheetName.ToUpper = SheetText.ToUpper Then
								MsgBox(SheetText & " already exists as a GraphicalTable")
                                Plot_Sheet.Text = CurrentPlot.SheetName
                                Cancel = True
								GoTo Exit_here
							End If
						Next

						For I = 0 To tarpSession.tarpGroups.Count - 1
							If tarpSession.tarpGroups(I).GroupName.ToUpper = SheetText.ToUpper Then
								MsgBox(SheetText & " already exists as a Group")
                                Plot_Sheet.Text = CurrentPlot.SheetName
                                Cancel = True
								GoTo Exit_here
							End If
						Next
						For I = 0 To tarpSession.tarpParameters.Count - 1
							If tarpSession.tarpParameters(I).ParameterName.ToUpper = SheetText.ToUpper Then
								MsgBox(SheetText & " already exists as a Parameter")
                                Plot_Sheet.Text = CurrentPlot.SheetName
                                Cancel = True
								GoTo Exit_here
							End If
						Next
						' The emptiness test comes after the name searches, so empty text is
						' caught by a search first if any stored name is empty.
						If SheetText = "" Then
							MsgBox("Sheet names cannot be empty")
							Plot_Sheet.Text = CurrentPlot.SheetName
							Cancel = True
							GoTo Exit_here
						End If
						' Backslash and asterisk were already rejected above, so in practice this
						' test catches / ? [ and ].
						If (SheetText.IndexOf("/") = -1) And (SheetText.IndexOf("\") = -1) And (SheetText.IndexOf("*") = -1) And (SheetText.IndexOf("?") = -1) And (SheetText.IndexOf("[") = -1) And (SheetText.IndexOf("]") = -1) Then
						Else
							MsgBox("The following characters are not allowed in Excel sheet names: / \ ? * [ and ]")
                            Plot_Sheet.Text = CurrentPlot.SheetName
                            Cancel = True
							GoTo Exit_here
						End If
						' Tag and the chart name are updated together so that later calls see the
						' name as already accepted.
						Plot_Sheet.Tag = Plot_Sheet.Text
                        CurrentPlot.SheetName = SheetText
                        PlotChanged = True
                        Exit Sub
					End If
				End If
			End If

Exit_here:
		eventArgs.Cancel = Cancel
	End Sub

	''' <summary>
	''' Saves first so the axis being spread includes unsaved edits. Each strip chart with a
	''' different sheet name is then given the result of XAxis.Clone rather than a shared reference.
	''' </summary>
	Private Sub Apply_Axes_to_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Apply_Axes_to_All.Click
		Dim I As Integer

		SavePlot()
		For I = 0 To tarpSession.tarpStripCharts.Count - 1
			If CurrentPlot.SheetName <> tarpSession.tarpStripCharts(I).SheetName Then
				tarpSession.tarpStripCharts(I).XAxis = CurrentPlot.XAxis.Clone
			End If
		Next
	End Sub

	''' <summary>
	''' Fires during Load as the fields are filled; Load clears PlotChanged afterwards.
	''' </summary>
	Private Sub Axis_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMin.SelectedIndexChanged, XMax.SelectedIndexChanged, XMin.TextChanged, XMax.TextChanged, XMajor.TextChanged, XMinor.TextChanged, Plot_Title.TextChanged
        PlotChanged = True
	End Sub

    Private Sub ShowTimeAxis_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowTimeAxis.CheckedChanged
        PlotChanged = True
    End Sub
	''' <summary>
	''' Copies the twelve series controls into one series. SavePlot and the selection and
	''' chart-count handlers call it once per selected row, so every selected series receives the
	''' same settings. Values are assigned as text and rely on conversion under Option Strict Off
	''' for numeric fields such as ChartLocation.
	''' </summary>
	Private Function UpdateSeriesFromForm(ByRef SeriesData As tarpSession.tarpPlotCollection.tarpPlotSeries)
		Dim I As Integer
        Dim SaveChanged As Boolean = PlotChanged

        For I = 0 To 11
            Select Case I
                Case 0 : SeriesData.Linetype = Line_Style.Text
                Case 1 : SeriesData.Color = Line_Color.Text
                Case 2 : SeriesData.Weight = Line_Weight.Text
                Case 3 : SeriesData.MarkerType = Marker_Symbol.Text
                Case 4 : SeriesData.MarkerForeColor = Marker_ForeColor.Text
                Case 5 : SeriesData.MarkerBackColor = Marker_BackColor.Text
                Case 6
                    ' Typed text can lie outside the boxes' range until they validate it, and
                    ' CType to Byte throws outside 0-255. Text that is not numeric or out of range
                    ' falls back to 3 for size and 1 for frequency.
                    If Common.IsNumericPlus(Marker_Size.Text) AndAlso CDbl(Marker_Size.Text) >= -0.5 AndAlso CDbl(Marker_Size.Text) < 255.5 Then
                        ' Example: '4.6' passes the range test and converts to 5, while '300'
                        ' fails it and stores 3.
                        SeriesData.MarkerSize = CType(Marker_Size.Text, Byte)
                    Else
                        SeriesData.MarkerSize = 3
                    End If
                Case 7 : SeriesData.MarkerShadow = CBool(IIf(Shadow.CheckState = CheckState.Checked, True, False))
                Case 8
                    If Common.IsNumericPlus(Marker_Freq.Text) AndAlso CDbl(Marker_Freq.Text) >= -0.5 AndAlso CDbl(Marker_Freq.Text) < 255.5 Then
                        SeriesData.MarkerFrequency = CType(Marker_Freq.Text, Byte)
                    Else
                        SeriesData.MarkerFrequency = 1
                    End If
                Case 9 : SeriesData.SourceSheetName = Source.Text
                Case 10 : SeriesData.ChartLocation = SeriesChartNo.Text
                Case 11 : SeriesData.LabelText = LabelText.Text
            End Select
        Next I
        PlotChanged = SaveChanged
    End Function
	''' <summary>
	''' Shows one series in the controls. Cases 0 to 5 select the combo item whose text equals the
	''' stored name; if none matches, that combo keeps whatever it showed before. Each control
	''' change raises its handler, which sets PlotChanged and SeriesPropertyChanged; PlotChanged is
	''' restored here, and the caller clears SeriesPropertyChanged.
	''' </summary>
	Private Sub UpdateFormFromSeries(ByRef SeriesData As tarpSession.tarpPlotCollection.tarpPlotSeries)
		Dim I, J As Integer
		Dim ComboObject As System.Windows.Forms.ComboBox
		Dim Scratch As String
        Dim SaveChanged As Boolean = PlotChanged

        For I = 0 To 11
            Select Case I
                Case 0 : ComboObject = Line_Style
                Case 1 : ComboObject = Line_Color
                Case 2 : ComboObject = Line_Weight
                Case 3 : ComboObject = Marker_Symbol
                Case 4 : ComboObject = Marker_ForeColor
                Case 5 : ComboObject = Marker_BackColor
                ' A stored size below 1 is turned into 3 by marker_size_TextChanged as soon as it
                ' is shown, so 0 shows as 3.
                Case 6 : Marker_Size.Text = SeriesData.MarkerSize
                Case 7
                    If SeriesData.MarkerShadow = True Then
                        Shadow.CheckState = CheckState.Checked
                    Else
                        Shadow.CheckState = CheckState.Unchecked
                    End If
                Case 8 : Marker_Freq.Text = SeriesData.MarkerFrequency
                Case 9
                    For J = 0 To Source.Items.Count - 1
                        If Source.Items(J).ToString = SeriesData.SourceSheetName Then
                            Source.SelectedIndex = J
                            Exit For
                        End If
                    Next J
                Case 10 : SeriesChartNo.Text = SeriesData.ChartLocation
                Case 11 : LabelText.Text = SeriesData.LabelText
            End Select
            ' The first Select picks the combo and the second picks the stored name to look for in
            ' it; both are keyed on the same I, so they stay paired.
            If I < 6 Then
                Select Case I
                    Case 0 : Scratch = SeriesData.Linetype
                    Case 1 : Scratch = SeriesData.Color
                    Case 2 : Scratch = SeriesData.Weight
                    Case 3 : Scratch = SeriesData.MarkerType
                    Case 4 : Scratch = SeriesData.MarkerForeColor
                    Case 5 : Scratch = SeriesData.MarkerBackColor
                End Select
                ' ImageCombo_SelectedIndexChanged applies the same enable rule whenever the symbol
                ' selection changes.
                If I = 3 And ComboObject.Text = "None" Then
                    Marker_ForeColor.Enabled = False
                    Marker_BackColor.Enabled = False
                    Label_back_color.Enabled = False
                    Label_fore_color.Enabled = False
                ElseIf I = 3 Then
                    Marker_ForeColor.Enabled = True
                    Marker_BackColor.Enabled = True
                    Label_back_color.Enabled = True
                    Label_fore_color.Enabled = True
                End If
                For J = 0 To ComboObject.Items.Count - 1
                    If ComboObject.Items(J).ToString = Scratch Then
                        ComboObject.SelectedIndex = J
                        Exit For
                    End If
                Next J
            End If
        Next I
        PlotChanged = SaveChanged
	End Sub
	''' <summary>
	''' Flushes pending edits to the rows that were selected, then records the new selection in Tag
	''' and shows the first selected series. Example: selecting rows 0 and 2 sets Tag to ',0,2' and
	''' shows SeriesData(1); later edits are written to SeriesData(1) and SeriesData(3).
	''' </summary>
	Private Sub Series_List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Series_List.SelectedIndexChanged
        ' The guard is also set by the Source and SeriesChartNo handlers while they replace rows.
        If InSeriesListSelection Then Exit Sub
        InSeriesListSelection = True

        Dim I As Integer
		Dim Parts() As String
		Dim FirstShown As Boolean
        If SeriesPropertyChanged Then 'The previously-selected series properties have changed, so record them in the major structure before moving on to the new stuff. 10/3/2014
            If Not IsNothing(Series_List.Tag) Then
                Dim K As Integer
                Parts = Common.ParseString(Series_List.Tag.ToString, ",", K, True)
                For I = 1 To K - 1
                    UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(Parts(I)) + 1))
                Next I
            End If
        End If

        ' Tag starts empty so that the concatenation below produces the leading comma the parsing
        ' loops skip.
        Series_List.Tag = ""
        FirstShown = False
		For I = 0 To Series_List.Items.Count - 1
			If Series_List.GetSelected(I) Then
				If Not FirstShown Then
					FirstShown = True
					UpdateFormFromSeries(CurrentPlot.SeriesData(I + 1))
				End If
                Series_List.Tag = Series_List.Tag.ToString & "," & I
			End If
        Next I
        SeriesPropertyChanged = False 'The current series properties are the ones just selected. 10/3/2014
        InSeriesListSelection = False
    End Sub

    ''' <summary>
    ''' Only the labels of the selected rows change here; the series' SourceSheetName is written
    ''' later, when UpdateSeriesFromForm flushes the form. This also fires when UpdateFormFromSeries
    ''' selects a source, and the selection handler clears the flag that results.
    ''' </summary>
    Private Sub Source_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Source.SelectedIndexChanged
        SeriesPropertyChanged = True
        PlotChanged = True
        InSeriesListSelection = True
        Dim I As Integer
        'Change the source of the selected variable to the currently displayed one
        For I = 0 To Series_List.Items.Count - 1
            If Series_List.GetSelected(I) Then
                Series_List.Items(I) = Source.Text & ":" & CurrentPlot.SeriesData(I + 1).NodeNo & " (" & CurrentPlot.SeriesData(I + 1).ChartLocation & ")"
            End If
        Next


        InSeriesListSelection = False
    End Sub

    ''' <summary>
    ''' Mirrors Source_SelectedIndexChanged: relabels the selected rows with the chosen sub-chart
    ''' number and keeps each series' stored source; ChartLocation itself is set when the form is
    ''' flushed.
    ''' </summary>
    Private Sub SeriesChartNo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SeriesChartNo.SelectedIndexChanged
        SeriesPropertyChanged = True
        PlotChanged = True
        InSeriesListSelection = True
        Dim I As Integer
        'Change the sub-chart of the selected variable to the currently displayed one
        For I = 0 To Series_List.Items.Count - 1
            If Series_List.GetSelected(I) Then
                Series_List.Items(I) = CurrentPlot.SeriesData(I + 1).SourceSheetName & ":" & CurrentPlot.SeriesData(I + 1).NodeNo & " (" & SeriesChartNo.Text & ")"
            End If
        Next


        InSeriesListSelection = False
    End Sub

    Private Sub LabelText_TextChanged(sender As Object, e As EventArgs) Handles LabelText.TextChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
    Private Sub UseDescAsLabels_CheckedChanged(sender As Object, e As EventArgs) Handles UseDescAsLabels.CheckedChanged
        PlotChanged = True
    End Sub
    ''' <summary>
    ''' Frequency text is range-checked only when it is written, by UpdateSeriesFromForm.
    ''' </summary>
    Private Sub marker_freq_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marker_Freq.TextChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

	''' <summary>
	''' Text that Common.IsNumericPlus rejects, or that converts below 1, is replaced with 3; the
	''' replacement raises this handler again, which then accepts it. CInt rounds, so '0.4' becomes
	''' 0 and is replaced.
	''' </summary>
	Private Sub marker_size_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marker_Size.TextChanged
		Dim I As Integer
		If Not Common.IsNumericPlus(Marker_Size.Text) Then
			Marker_Size.Text = "3"
        ElseIf CInt(Marker_Size.Text) < 1 Then
            Marker_Size.Text = "3"
        Else
            I = CType(Marker_Size.Text, Integer)
        End If

        SeriesPropertyChanged = True
        PlotChanged = True
	End Sub

	Private Sub Shadow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shadow.CheckedChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
	''' <summary>
	''' No action is taken here; the check box is read directly by ImageCombo_SelectedIndexChanged.
	''' </summary>
	Private Sub Disable_NonFillable_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Set_Back_to_None_for_NonFillable.CheckStateChanged
	End Sub

	''' <summary>
	''' Copies this plot's series styling to every other strip chart, position by position, for
	''' positions both charts have. Each target series is replaced by a clone of the matching series
	''' here, then gets back its own source sheet, node, axis side and sub-chart. Example: with 3
	''' series here and 2 there, positions 1 and 2 are restyled and position 3 is ignored.
	''' </summary>
	Private Sub Apply_series_To_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Apply_Series_To_All.Click
		Dim First, I As Integer
        Dim SaveNodeNo As String
        Dim SaveSourceSheet As String
        Dim SavePrimary As Boolean
        Dim SaveChartLocation As Integer

        ' SavePlot runs first so that unsaved control edits are part of what is copied.
        SavePlot()
		For I = 0 To tarpSession.tarpStripCharts.Count - 1
			If CurrentPlot.SheetName <> tarpSession.tarpStripCharts(I).SheetName Then
                For First = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
                    If First <= tarpSession.tarpStripCharts(I).SeriesData.GetUpperBound(0) Then
                        SaveSourceSheet = tarpSession.tarpStripCharts.Item(I).SeriesData(First).SourceSheetName
                        SaveNodeNo = tarpSession.tarpStripCharts.Item(I).SeriesData(First).NodeNo
                        SavePrimary = tarpSession.tarpStripCharts.Item(I).SeriesData(First).PrimaryAxis
                        SaveChartLocation = tarpSession.tarpStripCharts.Item(I).SeriesData(First).ChartLocation
                        tarpSession.tarpStripCharts(I).SeriesData(First) = CurrentPlot.SeriesData(First).Clone(True)
                        tarpSession.tarpStripCharts.Item(I).SeriesData(First).SourceSheetName = SaveSourceSheet
                        tarpSession.tarpStripCharts.Item(I).SeriesData(First).NodeNo = SaveNodeNo
                        tarpSession.tarpStripCharts.Item(I).SeriesData(First).PrimaryAxis = SavePrimary
                        tarpSession.tarpStripCharts.Item(I).SeriesData(First).ChartLocation = CByte(SaveChartLocation)
                    End If
                Next
            End If
        Next

    End Sub
    ''' <summary>
    ''' Owner-draws each item of the six image combos: the image at the item's index, from the list
    ''' chosen by the sender's name, then the item text to its right. Marker fore and back colour
    ''' share MarkerColorImages, and both combos have the same item layout, so one image order
    ''' serves both. Text is black, or white on the selected highlight.
    ''' </summary>
    Private Sub ImageCombo_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Line_Style.DrawItem, Line_Color.DrawItem, Line_Weight.DrawItem, Marker_Symbol.DrawItem, Marker_ForeColor.DrawItem, Marker_BackColor.DrawItem

        Dim clr As Color
        Dim fnt As Font
        Dim imgList As System.Windows.Forms.ImageList
        Dim cbo As System.Windows.Forms.ComboBox
        If sender.Name = "Line_Style" Then
            imgList = LineTypeImages
            cbo = Line_Style
        ElseIf sender.Name = "Line_Color" Then
            imgList = LineColorImages
            cbo = Line_Color
        ElseIf sender.Name = "Line_Weight" Then
            imgList = WeightImages
            cbo = Line_Weight
        ElseIf sender.Name = "Marker_Symbol" Then
            imgList = SymbolImages
            cbo = Marker_Symbol
        ElseIf sender.Name = "Marker_ForeColor" Then
            imgList = MarkerColorImages
            cbo = Marker_ForeColor
        ElseIf sender.Name = "Marker_BackColor" Then
            imgList = MarkerColorImages
            cbo = Marker_BackColor
        End If
        clr = Color.FromKnownColor(KnownColor.Black)
        If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then clr = Color.FromKnownColor(KnownColor.White)
        fnt = e.Font
        ' Index -1 is the combo's empty edit area, and nothing is drawn for it.
        If e.Index >= 0 Then
            e.DrawBackground() 'Draw a white background if item is not selected and blue background if item is selected
            e.DrawFocusRectangle() 'Draw focus rectangle if item selected
            'Draw the icon
            imgList.Draw(e.Graphics, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Index)
            'Write the item text
            Using brsh As New SolidBrush(clr)
                ' Text starts 4 pixels past the image; with 16-pixel images, for example, it
                ' starts 20 pixels from the item's left edge.
                e.Graphics.DrawString(cbo.Items(e.Index).ToString, fnt, brsh, e.Bounds.Left + 4 + imgList.ImageSize.Width, e.Bounds.Top + 2)
            End Using
        End If

    End Sub
    ''' <summary>
    ''' Keeps marker and line colours in step according to three check boxes. A None symbol disables
    ''' the marker colour controls. Marker_Color_Same_As_Line ties line colour to marker fore
    ''' colour, Marker_Back_Same_As_Fore ties the two marker colours, and
    ''' Set_Back_to_None_for_NonFillable forces back colour None for outline-only symbols. Writing
    ''' .Text on another combo can raise this handler for that combo; the None tests on the fore and
    ''' back branches stop the chain when None is written.
    ''' </summary>
    Private Sub ImageCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Line_Style.SelectedIndexChanged, Line_Color.SelectedIndexChanged, Line_Weight.SelectedIndexChanged, Marker_Symbol.SelectedIndexChanged, Marker_ForeColor.SelectedIndexChanged, Marker_BackColor.SelectedIndexChanged

        If sender.Name = "Marker_Symbol" Then
            If Marker_Symbol.Text = "None" Then
                Marker_ForeColor.Enabled = False
                Marker_BackColor.Enabled = False
                Label_back_color.Enabled = False
                Label_fore_color.Enabled = False
            Else
                Marker_ForeColor.Enabled = True
                Marker_BackColor.Enabled = True
                Label_back_color.Enabled = True
                Label_fore_color.Enabled = True
                If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked Then
                    ' Example: with the box checked, choosing Star sets the back colour to None,
                    ' while choosing Square leaves it as it is.
                    If Marker_Symbol.Text = "X" Or Marker_Symbol.Text = "Dash" Or Marker_Symbol.Text = "Minus" Or Marker_Symbol.Text = "Plus" Or Marker_Symbol.Text = "Star" Then
                        Marker_BackColor.Text = "None"
                    End If
                End If
            End If
        ElseIf sender.Name = "Line_Color" Then
            ' Example: setting Line_Color to Red with same-as-line checked sets Marker_ForeColor
            ' to Red. Then, if the symbol is X, the back colour becomes None; otherwise it follows
            ' Red when back-same-as-fore is checked.
            If Marker_Color_Same_As_Line.CheckState = CheckState.Checked Then Marker_ForeColor.Text = Line_Color.Text
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso (Marker_Symbol.Text = "X" Or Marker_Symbol.Text = "Dash" Or Marker_Symbol.Text = "Minus" Or Marker_Symbol.Text = "Plus" Or Marker_Symbol.Text = "Star") Then
                Marker_BackColor.Text = "None"
            ElseIf Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                Marker_BackColor.Text = Line_Color.Text
            End If
        ElseIf sender.Name = "Marker_ForeColor" And Marker_ForeColor.Text <> "None" Then
            If Marker_Color_Same_As_Line.CheckState = CheckState.Checked Then Line_Color.Text = Marker_ForeColor.Text
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso (Marker_Symbol.Text = "X" Or Marker_Symbol.Text = "Dash" Or Marker_Symbol.Text = "Minus" Or Marker_Symbol.Text = "Plus" Or Marker_Symbol.Text = "Star") Then
                Marker_BackColor.Text = "None"
            ElseIf Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                Marker_BackColor.Text = Marker_ForeColor.Text
            End If
        ElseIf sender.Name = "Marker_BackColor" And Marker_BackColor.Text <> "None" Then
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso (Marker_Symbol.Text = "X" Or Marker_Symbol.Text = "Dash" Or Marker_Symbol.Text = "Minus" Or Marker_Symbol.Text = "Plus" Or Marker_Symbol.Text = "Star") Then
                Marker_BackColor.Text = "None"
            Else
                ' Back colour drives line colour only when both links are on, because otherwise
                ' line and back colour are not tied.
                If Marker_Color_Same_As_Line.CheckState = CheckState.Checked AndAlso Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then Line_Color.Text = Marker_BackColor.Text
                If Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then Marker_ForeColor.Text = Marker_BackColor.Text
            End If
        End If

        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

    ''' <summary>
    ''' CurrentPlot is Shared and may be Nothing here, so it is tested before the series are
    ''' touched; the sub-chart combo is rebuilt either way.
    ''' </summary>
    Private Sub NoCharts_ValueChanged(sender As Object, e As EventArgs) Handles NoCharts.TextChanged
        Dim K, Start As Integer
        ' Pending edits of the selected series are written while the rows in Tag still match.
        If SeriesPropertyChanged AndAlso Not IsNothing(CurrentPlot) AndAlso Not IsNothing(Series_List.Tag) Then
            Dim N As Integer
            Dim Parts() As String = Common.ParseString(Series_List.Tag.ToString, ",", N, True)
            For K = 1 To N - 1
                UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(Parts(K)) + 1))
            Next K
        End If
        If SeriesChartNo.Text.Trim <> "" Then
            Start = CInt(SeriesChartNo.Text)
        Else
            Start = 1
        End If
        SeriesChartNo.Items.Clear()
        For K = 1 To CByte(NoCharts.Value)
            SeriesChartNo.Items.Add(K)
        Next K
        If IsNothing(CurrentPlot) Then
            Exit Sub
        Else
            ' Series placed on a sub-chart above the new count are dropped. Example: locations 1,
            ' 3, 2 with a count of 2 mark the second series; slots 1 and 2 end up holding the
            ' first and third, and SeriesData is cut to upper bound 2.
            For K = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
                If CurrentPlot.SeriesData(K).ChartLocation > CByte(NoCharts.Value) Then
                    CurrentPlot.SeriesData(K).SourceSheetName = "Deleted"
                End If
            Next K
            ' J is the next free slot; survivors shift down in order, each copied with
            ' Clone(False).
            Dim J As Integer = 1
            For K = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
                If CurrentPlot.SeriesData(K).SourceSheetName <> "Deleted" Then
                    If K <> J Then CurrentPlot.SeriesData(J) = CurrentPlot.SeriesData(K).Clone(False)
                    J = J + 1
                End If
            Next K
            ' ReDim Preserve keeps slot 0 and the J - 1 survivors.
            ReDim Preserve CurrentPlot.SeriesData(J - 1)
            ' Row numbers no longer match the old Tag, so the selection record and the
            ' pending-edit flag are reset, and the list is rebuilt with nothing selected.
            Series_List.Tag = ""
            SeriesPropertyChanged = False
            Series_List.Items.Clear()
            For K = 1 To CurrentPlot.SeriesData.GetUpperBound(0) 'For each series, add the source variable and the node number to the list
                Series_List.Items.Add(CurrentPlot.SeriesData(K).SourceSheetName & ":" & CurrentPlot.SeriesData(K).NodeNo & " (" & CurrentPlot.SeriesData(K).ChartLocation.ToString & ")")
            Next K
            PlotChanged = True
        End If
    End Sub
End Class
End Namespace
