' Loads the plot properties dialog and writes the user's edits back to the plot. On load it sizes
' the form to its controls, fills the style, color, weight, symbol and source lists, and copies
' CurrentPlot's axes, series, events and title into the controls. Control edits set PlotChanged.
' SavePlot writes the controls back into CurrentPlot, while Cancel, or answering No when the form
' closes, restores CurrentPlot from OriginalPlot through CopyFrom. Before a new sheet name is
' stored, plot_sheet_Validating checks it against every kind of name that tarpSession holds.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Namespace TARP
Partial Friend Class tarpPlot_Properties
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Creates the shared form on demand, bound to a new empty tarpPlot, when none exists or the
	''' last one was disposed. m_InitializingDefInstance is True only while that constructor runs.
	''' The setter replaces the shared instance directly.
	''' </summary>
	Public Shared Property DefInstance() As tarpPlot_Properties
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_vb6FormDefInstance = New tarpPlot_Properties(New tarpSession.tarpPlotCollection.tarpPlot)
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region
	
	''' <summary>
	''' Sets Initializing for the whole load and clears it at the end, together with PlotChanged, so
	''' values put into the controls while filling them do not count as user edits.
	''' </summary>
	Private Sub tarpPlot_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

		Initializing = True

		Dim index As Integer
		Dim ObjectFound As Boolean
		Dim ProgressBarExists As Boolean
		Dim objProgBar As System.Windows.Forms.ProgressBar
		Dim StatusBarExists As Boolean
		Dim stbStatusBar As System.Windows.Forms.StatusBar
        Dim ToolBarExists As Boolean
		Dim tlbToolBar As System.Windows.Forms.ToolBar
		Dim MenuExists As Boolean
		Dim mnuMainMenu As System.Windows.Forms.MainMenu
        Dim MaxControlHt As Int64
		Dim MaxControlWid As Int64

		'This code accomplishes two tasks.  First, it sizes the form to fit the
		'controls on it.  Second, it "pretty-prints"
		'the controls on the form if possible.

		MaxControlHt = 0
		MaxControlWid = 0

		' Walks every control once. Progress bars, tool bars, status bars and menus are only
		' recorded. Every other control except Menu_line pushes the running maximum bottom and
		' right edges.
		For index = 0 To Me.Controls.Count - 1
			'Code to handle StatusBar and ToolBar (if any):
			ObjectFound = (Me.Controls(index).GetType.Name = "ProgressBar") Or (Me.Controls(index).GetType.Name = "ToolBar") Or (Me.Controls(index).GetType.Name = "StatusBar") Or (Me.Controls(index).GetType.Name = "MainMenu")
			If ObjectFound Then
				If Me.Controls(index).GetType.Name = "ProgressBar" Then
					objProgBar = Me.Controls(index)
					ProgressBarExists = True
				End If

				If Me.Controls(index).GetType.Name = "StatusBar" Then
					stbStatusBar = Me.Controls(index)
					StatusBarExists = True
				End If

				' A tool bar is recorded only if its name is exactly Main_ToolBar; other tool bars
				' are neither recorded nor measured.
				If Me.Controls(index).GetType.Name = "ToolBar" And Me.Controls(index).Name = "Main_ToolBar" Then
					tlbToolBar = Me.Controls(index)
					ToolBarExists = True
				End If

				' Tests the form's Menu property, not the control, so MenuExists becomes True only
				' when at least one special control was found and the form has a menu.
				If Not IsNothing(Menu) Then MenuExists = True


			Else
				'Code to Pretty-Print the controls on this form.
				'(At the moment I have no way to be sure of this, but I think that
				'"Line" controls are drawn *before* other controls.  Since this
				'form is usually sized so that there is no white space at the bottom,
				'the "Line" which separates the buttons on the bottom of the form
				'is painted *before* it is resized to fill the form.  This code
				'prevents it from getting so lengthy that one "sees" it to resizing.
				'If Toolbars, StatusBars, or MainMenus are added to this form,
				'it is my experience that this MUST be done *before* pretty-printing occurs.
				'Excluding this object from the Pretty-Print operation avoids disaster should
				'it not be placed appropriately on the form...
				If Me.Controls(index).Name <> "Menu_line" Then

					' Example: a control with Top 200 and Height 23 reaches 223, so the form
					' height becomes 223 + 45 + 10 = 278 before any menu or status bar is added.
					If MaxControlHt < Me.Controls(index).Top + Me.Controls(index).Height Then
						MaxControlHt = Me.Controls(index).Top + Me.Controls(index).Height
					End If

					If MaxControlWid < Me.Controls(index).Left + Me.Controls(index).Width Then
						MaxControlWid = Me.Controls(index).Left + Me.Controls(index).Width
					End If

				End If
			End If
		Next 

		'Determine new height of form... you may want to adjust the spacing at the bottom
		'(just change the value "10").
		Me.Height = MaxControlHt + 45 + 10
		'Code to add Toolbars, Menus, and StatusBars which can't be set at design time!
		If MenuExists Then Me.Height = Me.Height + 12
		' The status bar's own height is added so it does not cover the lowest controls.
		If Not IsNothing(stbStatusBar) Then Me.Height = Me.Height + stbStatusBar.Height

		' Example: a widest right edge of 300 gives a width of 330, or 325 with a FixedSingle
		' border.
		Me.Width = MaxControlWid + 20 + 10

		If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
			'Fine-tuning for border style (the keyed-in values provide room for a sizable border... a fixed single
			'border is smaller on both edges.
			Me.Width = Me.Width - 5
		End If


		'-----Custom Code
		ReDim LineTypeNames(5)
		' The upper bounds fixed here are the loop limits used below. LineTypeNames(0) and
		' WeightNames(0) are blank and are skipped when the lists are filled, so list position p
		' holds array index p + 1 for those lists.
		ReDim ColorNames(56)
		ReDim WeightNames(4)
		ReDim SymbolNames(9)

		LineTypeNames(0) = ""
		LineTypeNames(1) = "Solid"
		LineTypeNames(2) = "Dashed"
		LineTypeNames(3) = "Dotted"
		LineTypeNames(4) = "Dash-Dot"
		LineTypeNames(5) = "Dash-Dot-Dot"

		' Some names, such as DarkBlue, Pink and Plum, occur at more than one index, so a color
		' name shown in a list does not pick out a single index.
		ColorNames(0) = "Default"
		ColorNames(1) = "Black"                'Values correspond to Excel color index values...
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

		Dim n As Integer
		Dim SecondaryYAxisNeeded As Boolean

        ' Plain data sets are listed first, then derived ones with a DerivedDataSet: prefix, so
        ' the two kinds can be told apart in Source.Text.
        Source.Items.Clear() 'Holds possible sources for a plot element

		For n = 0 To tarpSession.tarpDataSets.Count - 1
            Source.Items.Add(tarpSession.tarpDataSets.Item(n).SheetName)
		Next

		For n = 0 To tarpSession.tarpDerivedDataSets.Count - 1
            Source.Items.Add("DerivedDataSet:" & tarpSession.tarpDerivedDataSets(n).SheetName)
		Next

		For index = 1 To LineTypeNames.GetUpperBound(0)
            Line_Style.Items.Add(LineTypeNames(index))
		Next
        ' With OwnerDrawFixed the list paints its items through its DrawItem event instead of
        ' drawing plain text.
        Line_Style.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		For index = 0 To ColorNames.GetUpperBound(0)
            Line_Color.Items.Add(ColorNames(index))
		Next
        Line_Color.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		For index = 1 To WeightNames.GetUpperBound(0)
            Line_Weight.Items.Add(WeightNames(index))
		Next
        Line_Weight.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		For index = 0 To SymbolNames.GetUpperBound(0)
            Marker_Symbol.Items.Add(SymbolNames(index))
		Next
        Marker_Symbol.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        ' Marker color lists start with Default and None and then hold colors 1 to 56, so list
        ' position p of 2 or more holds ColorNames(p - 1).
        Marker_ForeColor.Items.Add("Default")
        Marker_ForeColor.Items.Add("None")
        For index = 1 To ColorNames.GetUpperBound(0)    'Used for Markers only
            Marker_ForeColor.Items.Add(ColorNames(index))
        Next
        Marker_ForeColor.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        Marker_BackColor.Items.Add("Default")
        Marker_BackColor.Items.Add("None")
        For index = 1 To ColorNames.GetUpperBound(0)
            Marker_BackColor.Items.Add(ColorNames(index))
        Next index
        Marker_BackColor.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		' The event line lists are filled the same way as the series line lists above.
		For index = 1 To LineTypeNames.GetUpperBound(0)
            Event_LineStyle.Items.Add(LineTypeNames(index))
		Next
        Event_LineStyle.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		For index = 0 To ColorNames.GetUpperBound(0)
            Event_LineColor.Items.Add(ColorNames(index))
		Next
        Event_LineColor.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		For index = 1 To WeightNames.GetUpperBound(0)
            Event_LineWeight.Items.Add(WeightNames(index))
		Next
        Event_LineWeight.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

		' SeriesData is read from index 1, so index 0 is never listed. Each entry reads sheet:node
		' followed by (Pri) or (Sec), and one secondary-axis series is enough to enable the
		' secondary axis boxes.
		SecondaryYAxisNeeded = False
        Series_List.Items.Clear()
        For index = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
            If Not CurrentPlot.SeriesData(index).PrimaryAxis Then SecondaryYAxisNeeded = True
            Series_List.Items.Add(CurrentPlot.SeriesData(index).SourceSheetName & ":" & CurrentPlot.SeriesData(index).NodeNo & " (" & IIf(CurrentPlot.SeriesData(index).PrimaryAxis, "Pri)", "Sec)").ToString)
        Next index
		If Series_List.Items.Count > 0 Then Series_List.SetSelected(0, True)

		SecYMin.Enabled = SecondaryYAxisNeeded
		SecYMax.Enabled = SecondaryYAxisNeeded
		SecYMajor.Enabled = SecondaryYAxisNeeded
		SecYMinor.Enabled = SecondaryYAxisNeeded
		Label_SecYMin.Enabled = SecondaryYAxisNeeded
		Label_SecYMax.Enabled = SecondaryYAxisNeeded
		Label_SecYMajor.Enabled = SecondaryYAxisNeeded
		Label_SecYMinor.Enabled = SecondaryYAxisNeeded

		' OrElse keeps SeriesData(1) from being read when the upper bound is 0. The frame is also
		' disabled when the first series has an empty NodeNo.
		If CurrentPlot.SeriesData.GetUpperBound(0) = 0 OrElse CurrentPlot.SeriesData(1).NodeNo = "" Then
			Series_Frame.Enabled = False
		Else
			Series_Frame.Enabled = True
		End If

		'Plot values
		With CurrentPlot
			' Tag keeps the last accepted sheet name; validation returns at once while the text
			' still equals it.
			Plot_Sheet.Tag = .SheetName
			Plot_Sheet.Text = .SheetName
			Plot_Title.Text = .Title

			' -100000 and 100000 are the stored values that mean default limits; they are shown as
			' Default Min and Default Max, and SavePlot turns that text back into the same
			' numbers.
			XMin.Text = IIf(.XAxis.Minimum = -100000, "Default Min", .XAxis.Minimum.ToString).ToString
			XMax.Text = IIf(.XAxis.Maximum = 100000, "Default Max", .XAxis.Maximum.ToString).ToString
			XMajor.Text = .XAxis.MajorDivision.ToString
			XMinor.Text = .XAxis.MinorDivision.ToString

			YMin.Text = IIf(.YAxisPrimary.Minimum = -100000, "Default Min", .YAxisPrimary.Minimum.ToString).ToString
			YMax.Text = IIf(.YAxisPrimary.Maximum = 100000, "Default Max", .YAxisPrimary.Maximum.ToString).ToString
			YMajor.Text = .YAxisPrimary.MajorDivision.ToString
			YMinor.Text = .YAxisPrimary.MinorDivision.ToString

			SecYMin.Text = IIf(.YAxisSecondary.Minimum = -100000, "Default Min", .YAxisSecondary.Minimum.ToString).ToString
			SecYMax.Text = IIf(.YAxisSecondary.Maximum = 100000, "Default Max", .YAxisSecondary.Maximum.ToString).ToString
			SecYMajor.Text = .YAxisSecondary.MajorDivision.ToString
			SecYMinor.Text = .YAxisSecondary.MinorDivision.ToString

			' Any nonzero UseDescriptionsAsLabels value shows as checked.
			UseDescAsLabels.CheckState = IIf(.UseDescriptionsAsLabels = 0, System.Windows.Forms.CheckState.Unchecked, System.Windows.Forms.CheckState.Checked)

		End With

		'Events
		If CurrentPlot.EventData.GetUpperBound(0) > 0 Then
			With CurrentPlot
				For index = 1 To CurrentPlot.EventData.GetUpperBound(0)
					With .EventData(index)
						Event_List.Items.Add((.LabelText & ":" & .NodeNo & " (" & .Linetype & "/" & .Color & "/" & .Weight & ")"))
					End With
				Next 
			End With
			Event_List.SelectedIndex = 0
		End If

		Initializing = False
		' Filling the text boxes above raised Axis_Changed, which set PlotChanged, so it is
		' cleared here.
		PlotChanged = False

	End Sub
	
	''' <summary>
	''' Runs validation first so a sheet name still being typed is counted. After OK or Cancel,
	''' PlotChanged is already False and no prompt appears; otherwise No restores OriginalPlot and
	''' Yes saves.
	''' </summary>
	Private Sub tarpPlot_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		
		Plot_Sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs())
		If PlotChanged Then
			If MsgBox("Do you wish to save changes to " & OriginalPlot.SheetName & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				CurrentPlot.CopyFrom(OriginalPlot,True)
			Else
				SavePlot()
			End If
		End If
		
	End Sub
	''' <summary>
	''' Clearing PlotChanged before Close keeps the Closed handler from asking the user a second
	''' time.
	''' </summary>
	Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
		
		'Need to validate that group/parameter name is correct...
		Plot_Sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs())
		SavePlot()
		PlotChanged = False

		Me.Close()
		
	End Sub
	Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
		
		'Discard changes
		CurrentPlot.CopyFrom(OriginalPlot, True)
		' Cleared so the Closed handler does not prompt after the restore.
		PlotChanged = False
		Me.Close()
		
	End Sub
	''' <summary>
	''' Writes the form into CurrentPlot. Series properties go first, then axis text is normalised
	''' so every CSng call below receives numeric text or a Default label, then the axes, title,
	''' sheet name and label flag are written.
	''' </summary>
	Sub SavePlot()
		
		Dim i As Integer
        Dim EntryCount As Integer
        Dim ListItems() As String
		
		' Series_List.Tag holds the selected list positions as comma-separated text. Parsed
		' entries 1 through EntryCount - 1 are used, and 1 is added to each because list positions
		' start at 0 while SeriesData starts at 1; for example, position 2 updates SeriesData(3).
		If SeriesPropertyChanged And Not IsNothing(Series_List.Tag) Then 
            ListItems = ParseString(Series_List.Tag.ToString, ",", EntryCount, True)
			For i = 1 To EntryCount - 1
                UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(ListItems(i)) + 1))
			Next 
		End If
		
		' Any text that is not numeric falls back to the Default labels or to fixed divisions:
		' 1000 and 200 for X, 5 and 1 for both Y axes.
		If Not IsNumericPlus(XMin.Text) Then XMin.Text = "Default Min"
		If Not IsNumericPlus(XMax.Text) Then XMax.Text = "Default Max"
		If Not IsNumericPlus(XMajor.Text) Then XMajor.Text = "1000."
		If Not IsNumericPlus(XMinor.Text) Then XMinor.Text = "200."
		If Not IsNumericPlus(YMin.Text) Then YMin.Text = "Default Min"
		If Not IsNumericPlus(YMax.Text) Then YMax.Text = "Default Max"
		If Not IsNumericPlus(YMajor.Text) Then YMajor.Text = "5."
		If Not IsNumericPlus(YMinor.Text) Then YMinor.Text = "1."
		If Not IsNumericPlus(SecYMin.Text) Then SecYMin.Text = "Default Min"
		If Not IsNumericPlus(SecYMax.Text) Then SecYMax.Text = "Default Max"
		If Not IsNumericPlus(SecYMajor.Text) Then SecYMajor.Text = "5."
		If Not IsNumericPlus(SecYMinor.Text) Then SecYMinor.Text = "1."

		' Example: the text Default Min stores -100000, while the text 12.5 stores 12.5.
		If XMin.Text = "Default Min" Then
			CurrentPlot.XAxis.Minimum = -100000
		Else
			CurrentPlot.XAxis.Minimum = CSng(XMin.Text)
		End If

		If XMax.Text = "Default Max" Then
			CurrentPlot.XAxis.Maximum = 100000
		Else
			CurrentPlot.XAxis.Maximum = CSng(XMax.Text)
		End If

		CurrentPlot.XAxis.MajorDivision = CSng(XMajor.Text)
		CurrentPlot.XAxis.MinorDivision = CSng(XMinor.Text)

		If YMin.Text = "Default Min" Then
			CurrentPlot.YAxisPrimary.Minimum = -100000
		Else
			CurrentPlot.YAxisPrimary.Minimum = CSng(YMin.Text)
		End If

		If YMax.Text = "Default Max" Then
			CurrentPlot.YAxisPrimary.Maximum = 100000
		Else
			CurrentPlot.YAxisPrimary.Maximum = CSng(YMax.Text)
		End If

		CurrentPlot.YAxisPrimary.MajorDivision = CSng(YMajor.Text)
		CurrentPlot.YAxisPrimary.MinorDivision = CSng(YMinor.Text)

		' The secondary axis is written only when at least one series uses it. The values do not
		' depend on which series that is, so the loop stops at the first one.
		For i = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
			If Not CurrentPlot.SeriesData(i).PrimaryAxis Then
				If SecYMin.Text = "Default Min" Then
					CurrentPlot.YAxisSecondary.Minimum = -100000
				Else
					CurrentPlot.YAxisSecondary.Minimum = CSng(SecYMin.Text)
				End If

				If SecYMax.Text = "Default Max" Then
					CurrentPlot.YAxisSecondary.Maximum = 100000
				Else
					CurrentPlot.YAxisSecondary.Maximum = CSng(SecYMax.Text)
				End If

				CurrentPlot.YAxisSecondary.MajorDivision = CSng(SecYMajor.Text)
				CurrentPlot.YAxisSecondary.MinorDivision = CSng(SecYMinor.Text)
				Exit For
			End If
		Next 


		CurrentPlot.Title = Plot_Title.Text
		CurrentPlot.SheetName = Plot_Sheet.Text
        ' The checkbox is stored as the byte 1 when checked and 0 otherwise.
        CurrentPlot.UseDescriptionsAsLabels = CByte(IIf(UseDescAsLabels.CheckState = System.Windows.Forms.CheckState.Checked, 1, 0))

	End Sub
	
	''' <summary>
	''' Leaving the box runs the same checks with new event arguments.
	''' </summary>
	Private Sub Plot_Sheet_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Plot_Sheet.Leave
		
		Plot_Sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs())
		
	End Sub
	
	''' <summary>
	''' Cancel is copied locally and written back at EventExitSub. Checks run in order: unchanged
	''' name, the characters : \ *, clashes with data sets, other plots, tables, graphical tables,
	''' groups and parameters, then empty text, then sheet-name characters. The first failure shows
	''' a message and puts CurrentPlot.SheetName back into the box.
	''' </summary>
	Private Sub plot_sheet_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Plot_Sheet.Validating
		
		Dim Cancel As Boolean = eventArgs.Cancel
		'Cancel value must be set within the sub to be effective
		
		Dim i As Integer
        Dim tmp As String
		
		' Tag must already be set, which the load handler does before any validation can run.
		If Plot_Sheet.Text = Plot_Sheet.Tag.ToString Then Exit Sub
		tmp = Plot_Sheet.Text
		
		If InStr(1, tmp, ":") Then
            MsgBox("Character "":"" is not allowed in Sheet names or Group/Parameter names")
			Plot_Sheet.Text = CurrentPlot.SheetName
			Cancel = True
		ElseIf InStr(1, tmp, "\") Then 
            MsgBox("Character ""\"" is not allowed in Sheet names or Group/Parameter names")
			Plot_Sheet.Text = CurrentPlot.SheetName
			Cancel = True
		ElseIf InStr(1, tmp, "*") Then 
            MsgBox("Character ""*"" is not allowed in Sheet names or Group/Parameter names")
			Plot_Sheet.Text = CurrentPlot.SheetName
			Cancel = True
		Else
			For i = 0 To tarpSession.tarpDataSets.Count - 1
				' Names are compared in upper case, so plot1 clashes with an existing data set
				' named PLOT1.
				If tarpSession.tarpDataSets(i).SheetName.ToUpper = tmp.ToUpper Then
                    MsgBox(tmp & " already exists as a DataSet")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
					GoTo EventExitSub
				End If
			Next i

			For i = 0 To tarpSession.tarpPlots.Count - 1
				' The plot whose name equals CurrentPlot.SheetName is skipped, so a plot is not
				' reported as clashing with itself.
				If tarpSession.tarpPlots(i).SheetName <> CurrentPlot.SheetName AndAlso tarpSession.tarpPlots(i).SheetName.ToUpper = tmp.ToUpper Then
                    MsgBox(tmp & " already exists as a Plot")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
					GoTo EventExitSub
				End If
			Next i

			For i = 0 To tarpSession.tarpTables.Count - 1
				If tarpSession.tarpTables(i).SheetName.ToUpper = tmp.ToUpper Then
                    MsgBox(tmp & " already exists as a Table")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
					GoTo EventExitSub
				End If
			Next i

			For i = 0 To tarpSession.tarpGraphicalTables.Count - 1
				If tarpSession.tarpGraphicalTables(i).SheetName.ToUpper = tmp.ToUpper Then
                    MsgBox(tmp & " already exists as a GraphicalTable")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
					GoTo EventExitSub
				End If
			Next i

			For i = 0 To tarpSession.tarpGroups.Count - 1
				If tarpSession.tarpGroups(i).GroupName.ToUpper = tmp.ToUpper Then
                    MsgBox(tmp & " already exists as a Group")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
					GoTo EventExitSub
				End If
			Next i

			For i = 0 To tarpSession.tarpParameters.Count - 1
				If tarpSession.tarpParameters(i).ParameterName.ToUpper = tmp.ToUpper Then
                    MsgBox(tmp & " already exists as a Parameter")
					Plot_Sheet.Text = CurrentPlot.SheetName
					Cancel = True
					GoTo EventExitSub
				End If
			Next i
			' Empty text is tested only after the clash loops have run.
			If tmp = "" Then
				MsgBox("Sheet names cannot be empty")
				Plot_Sheet.Text = CurrentPlot.SheetName
				Cancel = True
				GoTo EventExitSub
			End If
			
			If tmp.IndexOf("/") <> -1 Or tmp.IndexOf("\") <> -1 Or tmp.IndexOf("*") <> -1 Or tmp.IndexOf("?") <> -1 Or tmp.IndexOf("[") <> -1 Or tmp.IndexOf("]") <> -1 Then
				MsgBox("The following characters are not allowed in Excel sheet names: / \ ? * [ and ]")
				Plot_Sheet.Text = CurrentPlot.SheetName
				Cancel = True
				GoTo EventExitSub
			End If

			' Updating Tag makes the next validation return at the first check; the new name is
			' stored and marks the plot changed.
			Plot_Sheet.Tag = Plot_Sheet.Text
            CurrentPlot.SheetName = tmp
			PlotChanged = True

		End If

EventExitSub:
		eventArgs.Cancel = Cancel
	End Sub

	''' <summary>
	''' Copies this plot's axis settings to every other plot. Plots are matched by SheetName, so
	''' only the plot with the current name is skipped.
	''' </summary>
	Private Sub Apply_Axes_to_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Apply_axes_to_All.Click
		Dim i As Integer

        ' Saving first makes the copied axes match what the form shows, not older stored values.
        SavePlot 'Update current CurrentPlot with screen information.

		For i = 0 To tarpSession.tarpPlots.Count - 1
			If CurrentPlot.SheetName <> tarpSession.tarpPlots(i).SheetName Then
				With tarpSession.tarpPlots(i)
					' Each other plot receives a Clone of each of the three axes rather than the
					' axis objects of the current plot.
					.XAxis = CurrentPlot.XAxis.Clone()
					.YAxisPrimary = CurrentPlot.YAxisPrimary.Clone()
					.YAxisSecondary = CurrentPlot.YAxisSecondary.Clone()
				End With
			End If
		Next i

	End Sub

	''' <summary>
	''' Min and Max boxes raise this on a selection change or typed text; the division boxes and
	''' the title raise it on any text change.
	''' </summary>
	Private Sub Axis_Changed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles XMin.SelectedIndexChanged, XMax.SelectedIndexChanged, XMin.TextChanged, XMax.TextChanged, XMajor.TextChanged, XMinor.TextChanged, YMin.SelectedIndexChanged, YMax.SelectedIndexChanged, YMin.TextChanged, YMax.TextChanged, YMajor.TextChanged, YMinor.TextChanged, SecYMin.SelectedIndexChanged, SecYMax.SelectedIndexChanged, SecYMin.TextChanged, SecYMax.TextChanged, SecYMajor.TextChanged, SecYMinor.TextChanged, Plot_Title.TextChanged
		' Does not check Initializing; the load handler clears PlotChanged when it finishes
		' instead.
		PlotChanged = True
	End Sub
	
	''' <summary>
	''' Copies the series controls into one series, one property for each value of i from 0 to 12.
	''' SavePlot calls it for each selected series.
	''' </summary>
	Private Function UpdateSeriesFromForm(ByRef SeriesData As tarpSession.tarpPlotCollection.tarpPlotSeries) As Object
        Dim i As Integer
        Dim ChangeState As Boolean
		ChangeState = PlotChanged 'Toggling the state of the "SeriesData" changes this flag... but
		'this random change should not be considered an indication that the plot was modified by the user.
		For i = 0 To 12
			Select Case i
				Case 0
					SeriesData.Linetype = Line_Style.Text
				Case 1
					SeriesData.Color = Line_Color.Text
				Case 2
					SeriesData.Weight = Line_Weight.Text
				Case 3
					SeriesData.MarkerType = Marker_Symbol.Text
				Case 4
					SeriesData.MarkerForeColor = Marker_ForeColor.Text
				Case 5
					SeriesData.MarkerBackColor = Marker_BackColor.Text
				Case 6
					' Example: 254.7 passes the range test and CByte gives 255, while 255.5 or
					' text that is not numeric gives a size of 3.
					If IsNumericPlus(Marker_Size.Text) AndAlso CDbl(Marker_Size.Text) >= -0.5 AndAlso CDbl(Marker_Size.Text) < 255.5 Then
						' CByte throws OverflowException outside 0-255 and rounds fractions.
						' Values that are not numeric or out of range fall back to a size of 3.
						SeriesData.MarkerSize = CByte(Marker_Size.Text)
					Else
						SeriesData.MarkerSize = 3
					End If
				Case 7
					' Checked means shadow on; any other checkbox state means off.
					SeriesData.MarkerShadow = IIf(Shadow.CheckState = System.Windows.Forms.CheckState.Checked, True, False)
				Case 8
					If IsNumericPlus(Marker_Freq.Text) AndAlso CDbl(Marker_Freq.Text) >= -0.5 AndAlso CDbl(Marker_Freq.Text) < 255.5 Then
						' Same byte range as the marker size. Values that are not numeric or out
						' of range fall back to 1.
						SeriesData.MarkerFrequency = CByte(Marker_Freq.Text)
					Else
						SeriesData.MarkerFrequency = 1
					End If
				Case 9
					' The source is stored as the displayed text, including the DerivedDataSet:
					' prefix for derived sources.
					SeriesData.SourceSheetName = Source.Text
				Case 10
					' Inverted: a checked Secondary_Axis box stores False.
					SeriesData.PrimaryAxis = IIf(Secondary_Axis.CheckState = System.Windows.Forms.CheckState.Checked, False, True)
				Case 11
					SeriesData.LabelText = LabelText.Text
				Case 12
					' Inverted: a checked ShowInLegend box gives 0, so DontShowInLegend becomes
					' False.
					SeriesData.DontShowInLegend = CBool(IIf(ShowInLegend.CheckState = System.Windows.Forms.CheckState.Checked, 0, 1))
			End Select
		Next i

        ' Puts back the flag saved on entry, so a series update on its own never changes
        ' PlotChanged.
        PlotChanged = ChangeState
    End Function
End Class
End Namespace
