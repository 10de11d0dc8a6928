' Lets the user edit a dynamic plot's title, sheet name and per-series line and marker styles,
' then keep or roll back those edits. The constructor keeps a cloned snapshot of the plot. The
' Load handler fills the combo boxes and the series list. Selecting in that list drives
' UpdateFormFromSeries, which shows the first selected series, and UpdateSeriesFromForm, which
' pushes edits back into every selected series. Change handlers raise two dirty flags:
' SeriesPropertyChanged decides whether the controls must be flushed into series data, and
' PlotChanged decides whether closing asks to save. Series_List.Tag carries the selected row
' indices between these steps, and OK, Cancel and Closed each end in SavePlot or a restore from
' the snapshot.
Option Strict Off
Option Explicit On

Imports TARP.tarpSession
Namespace TARP
Friend Class tarpDynamicPlot_Properties
    Inherits System.Windows.Forms.Form
#Region "Form Variables"
    ''' <summary>
    ''' Set for the duration of the Load handler while the combos and the series list are filled; it
    ''' is Shared, so code outside this instance can see it.
    ''' </summary>
    Public Shared Initializing As Boolean
    ''' <summary>
    ''' The plot being edited, changed in place as the user works; it is Shared, so a form
    ''' constructed later replaces it for every instance.
    ''' </summary>
    Friend Shared CurrentPlot As tarpSession.tarpDynamicPlotCollection.tarpDynamicPlot
    ''' <summary>
    ''' Snapshot cloned in the constructor; Cancel and a "No" answer on closing copy it back into
    ''' CurrentPlot to discard edits.
    ''' </summary>
    Friend Shared OriginalPlot As tarpSession.tarpDynamicPlotCollection.tarpDynamicPlot
    ''' <summary>
    ''' SeriesPropertyChanged means the style controls hold edits not yet written into the selected
    ''' series; PlotChanged means the plot may differ from the snapshot and drives the save prompt
    ''' on closing.
    ''' </summary>
    Private SeriesPropertyChanged, PlotChanged As Boolean
    Private ActiveSeries As Short
    ''' <summary>
    ''' Re-entrancy guard for Series_List_SelectedIndexChanged, set while handlers rewrite list item
    ''' text, so that handler does not flush pending edits or reload the controls in the middle of
    ''' an update.
    ''' </summary>
    Public Shared InSeriesListSelection As Boolean
    ''' <summary>
    ''' Display names for the style combos, filled in the Load handler; each combo's item order must
    ''' match its image list, because ImageCombo_DrawItem draws image e.Index beside item e.Index.
    ''' </summary>
    Private ColorNames() As String
    Private SymbolNames() As String
    Private LineTypeNames() As String
    Private WeightNames() As String
    Friend Shared CurrentPreferences As tarpSession.tarpPreference
    Public Shared ImageComboChanged As Boolean
#End Region

#Region "Form Handlers"
    ''' <summary>
    ''' Registers this instance as the default one when DefInstance is building it or when this form
    ''' is the start-up type, then keeps the caller's plot as CurrentPlot and a clone of it as
    ''' OriginalPlot.
    ''' </summary>
    Public Sub New(ByRef Plot As tarpSession.tarpDynamicPlotCollection.tarpDynamicPlot)
        MyBase.New()
        If m_vb6FormDefInstance Is Nothing Then
            If m_InitializingDefInstance Then
                m_vb6FormDefInstance = Me
            Else
                ' EntryPoint is Nothing for an assembly without an entry point, so the lookup is
                ' wrapped and any failure simply leaves no default instance registered.
                Try
                    'For the start-up form, the first instance created is the default instance.
                    If System.Reflection.Assembly.GetExecutingAssembly.EntryPoint.DeclaringType Is Me.GetType Then
                        m_vb6FormDefInstance = Me
                    End If
                Catch
                End Try
            End If
        End If
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        CurrentPlot = Plot
        OriginalPlot = Plot.Clone(True)
        ' The sheet name is set on the snapshot explicitly, so the closing prompt names the plot
        ' as it was when the form opened, even after validation renames CurrentPlot.
        OriginalPlot.SheetName = CurrentPlot.SheetName
        Me.Text = "Plot Properties for " & CurrentPlot.SheetName
    End Sub

    ''' <summary>
    ''' Sizes the form to fit its controls, fills the style combos and the data-source list, and
    ''' loads the series list, which selects row 0 and so shows that series. PlotChanged is cleared
    ''' last because filling the controls fires change handlers that set it.
    ''' </summary>
    Private Sub tarpPlot_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Initializing = True
        Dim I As Integer
        Dim MaxWidth, MaxHeight As Long
        Dim HasProgress As Boolean = False
        Dim ProgressBar As System.Windows.Forms.ProgressBar = Nothing
        Dim HasStatus As Boolean = False
        Dim StatusBar As System.Windows.Forms.StatusBar = Nothing
        Dim HasToolBar As Boolean = False
        Dim toolBar As System.Windows.Forms.ToolBar = Nothing
        Dim HasMenu As Boolean = False
        Dim MainMenu As System.Windows.Forms.MainMenu = Nothing

        MaxWidth = 0
        MaxHeight = 0
        ' Progress, tool and status bars, menus and the control named Menu_line are left out of
        ' the measurement, so the size covers only the content controls.
        For I = 0 To Controls.Count - 1
            If Controls.Item(I).GetType.Name = "ProgressBar" Or Controls.Item(I).GetType.Name = "ToolBar" Or Controls.Item(I).GetType.Name = "StatusBar" Or Controls.Item(I).GetType.Name = "MainMenu" Then
                If Controls.Item(I).GetType.Name = "ProgressBar" Then
                    ProgressBar = CType(Controls.Item(I), System.Windows.Forms.ProgressBar)
                    HasProgress = True
                End If
                If Controls.Item(I).GetType.Name = "StatusBar" Then
                    StatusBar = CType(Controls.Item(I), System.Windows.Forms.StatusBar)
                    HasStatus = True
                End If
                If Controls.Item(I).GetType.Name = "ToolBar" And Controls.Item(I).Name = "Main_ToolBar" Then
                    toolBar = CType(Controls.Item(I), System.Windows.Forms.ToolBar)
                    HasToolBar = True
                End If
                If IsNothing(Menu) = False Then
                    HasMenu = True
                End If
            ElseIf Controls.Item(I).Name <> "Menu_line" Then
                If MaxHeight < Controls.Item(I).Top + Controls.Item(I).Height Then MaxHeight = Controls.Item(I).Top + Controls.Item(I).Height
                If MaxWidth < Controls.Item(I).Left + Controls.Item(I).Width Then MaxWidth = Controls.Item(I).Left + Controls.Item(I).Width
            End If
        Next I
        ' Fixed margins are added: 55 in height and 30 in width. For example, a lowest bottom edge
        ' of 300 and a rightmost edge of 400 give 355 by 430, and the width becomes 420 with a
        ' FixedSingle border. A menu adds 12 to the height and a status bar adds its own height.
        Height = CInt(MaxHeight + 45 + 10)
        If HasMenu Then Height = Height + 12
        If IsNothing(StatusBar) = False Then Height = Height + StatusBar.Height
        Width = CInt(MaxWidth + 20 + 10)
        If FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then
            Width = Width - 10
        End If
        ' ReDim takes upper bounds, so these arrays hold 6, 57, 5 and 10 names.
        ReDim LineTypeNames(5)
        ReDim ColorNames(56)
        ReDim WeightNames(4)
        ReDim SymbolNames(9)
        'Set the names for the items in the listboxes
        LineTypeNames(0) = ""
        LineTypeNames(1) = "Solid"
        LineTypeNames(2) = "Dashed"
        LineTypeNames(3) = "Dotted"
        LineTypeNames(4) = "Dash-Dot"
        LineTypeNames(5) = "Dash-Dot-Dot"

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

        ' The data-source choices are the sheet names of every data set, in collection order.
        Source.Items.Clear()
        For I = 0 To tarpDataSets.Count - 1
            Source.Items.Add(tarpDataSets(I).SheetName)
        Next I
        ' The line style and weight lists start at 1 and skip the empty name at index 0, so combo
        ' index k shows name k+1; the colour and symbol lists start at 0.
        For I = 1 To LineTypeNames.GetUpperBound(0)
            Line_Style.Items.Add(LineTypeNames(I))
        Next I
        ' Owner drawing hands the painting of each item to ImageCombo_DrawItem, so a picture can
        ' appear beside the text.
        Line_Style.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        For I = 0 To ColorNames.GetUpperBound(0)
            Line_Color.Items.Add(ColorNames(I))
        Next I
        Line_Color.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        For I = 1 To WeightNames.GetUpperBound(0)
            Line_Weight.Items.Add(WeightNames(I))
        Next I
        Line_Weight.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        For I = 0 To SymbolNames.GetUpperBound(0)
            Marker_Symbol.Items.Add(SymbolNames(I))
        Next I
        Marker_Symbol.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        ' The marker colour combos put "None" after "Default" and then add colours 1 to 56, so
        ' they hold 58 items and each colour sits one place later than it does in Line_Color.
        Marker_ForeColor.Items.Add("Default")
        Marker_ForeColor.Items.Add("None")
        For I = 1 To ColorNames.GetUpperBound(0)
            Marker_ForeColor.Items.Add(ColorNames(I))
        Next
        Marker_ForeColor.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        Marker_BackColor.Items.Add("Default")
        Marker_BackColor.Items.Add("None")
        For I = 1 To ColorNames.GetUpperBound(0)
            Marker_BackColor.Items.Add(ColorNames(I))
        Next
        Marker_BackColor.DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

        Dim HasSecondary As Boolean = False
        'Fill the series list from the plot being changed
        Series_List.Items.Clear()
        ' SeriesData is read from index 1, so list row r shows series r+1, and every later handler
        ' relies on this offset. Each row reads "Sheet:Node (Pri)" or "Sheet:Node (Sec)".
        For I = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
            If CurrentPlot.SeriesData(I).PrimaryAxis = False Then HasSecondary = True
            Series_List.Items.Add(CurrentPlot.SeriesData(I).SourceSheetName & ":" & CurrentPlot.SeriesData(I).NodeNo & " (" & IIf(CurrentPlot.SeriesData(I).PrimaryAxis, "Pri)", "Sec)").ToString)
        Next I
        ' Selecting row 0 fires Series_List_SelectedIndexChanged, which loads that series into the
        ' style controls.
        If Series_List.Items.Count > 0 Then
            Series_List.SetSelected(0, True)
        End If
        ' The series controls stay disabled when the plot has no series or when its first series
        ' has an empty node.
        If CurrentPlot.SeriesData.GetUpperBound(0) = 0 OrElse CurrentPlot.SeriesData(1).NodeNo = "" Then
            Series_Frame.Enabled = False
        Else
            Series_Frame.Enabled = True
        End If

        With CurrentPlot
            ' Tag holds the last accepted sheet name: plot_sheet_Validating compares the typed
            ' text against it, and SavePlot writes it back into the plot.
            Plot_Sheet.Tag = .SheetName
            Plot_Sheet.Text = .SheetName
            Plot_Title.Text = .Title
        End With

        Initializing = False
        PlotChanged = False

    End Sub

    'Everything we need to do when the form is unloaded goes here
    Private Sub tarpPlot_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
        Dim Cancel As Boolean

        ' Validation runs once more because the sheet box may still hold an unvalidated edit. The
        ' save question appears only while PlotChanged is set; OK and Cancel clear it first, so it
        ' is asked only when the form is closed some other way.
        plot_sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs(Cancel))
        If PlotChanged Then
            If MsgBox("Do you wish to save changes to " & OriginalPlot.SheetName & "?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                ' Answering No rolls CurrentPlot back to the snapshot taken in the constructor.
                CurrentPlot.CopyFrom(OriginalPlot, True)
            Else
                SavePlot()
            End If
        End If
    End Sub
#End Region

#Region "SaveChanges"
    Private Sub OK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim Cancel As Boolean

        ' Validating before saving lets a typed sheet name reach the Tag that SavePlot writes; a
        ' refused name leaves the previous name in the Tag. PlotChanged is cleared afterwards so
        ' the Closed handler does not ask again.
        plot_sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs(Cancel))
        SavePlot()
        PlotChanged = False
        Me.Close()
    End Sub

    Private Sub Cancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel.Click
        ' The snapshot is restored and PlotChanged cleared, so closing does not prompt.
        CurrentPlot.CopyFrom(OriginalPlot, True)
        PlotChanged = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' Flushes pending style edits into every series listed in Series_List.Tag, then writes the
    ''' title and sheet name; both apply-to-all handlers call it first so other plots receive the
    ''' latest values.
    ''' </summary>
    Public Sub SavePlot()
        Dim I As Integer
        If SeriesPropertyChanged And Not IsNothing(Series_List.Tag) Then
            Dim M() As String
            Dim C As Integer
            ' The tag holds a comma before each selected row index, for example ",0,2" for rows 0
            ' and 2; the loop starts at 1 to go with that leading comma, and row r maps to
            ' SeriesData(r + 1).
            M = ParseString(Series_List.Tag.ToString, ",", C, True)
            For I = 1 To C - 1
                UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(M(I)) + 1))
            Next
        End If

        ' Title and the last accepted sheet name are always written, whether or not they changed.
        CurrentPlot.Title = Plot_Title.Text
        CurrentPlot.SheetName = Plot_Sheet.Tag.ToString
    End Sub

    ''' <summary>
    ''' Leaving the box validates at once. The Cancel result is not used here, so a refused name
    ''' only shows its message and, for most checks, puts the text back.
    ''' </summary>
    Private Sub Plot_Sheet_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Plot_Sheet.Leave
        Dim Cancel As Boolean
        plot_sheet_Validating(Plot_Sheet, New System.ComponentModel.CancelEventArgs(Cancel))
    End Sub

    ''' <summary>
    ''' Accepts a new name only when it has no forbidden character, is not empty, and matches no
    ''' data set, plot, table, graphical table, group or parameter name, ignoring case. On success
    ''' it updates the Tag, CurrentPlot.SheetName and PlotChanged. On failure it sets Cancel, which
    ''' in the WinForms Validating event keeps focus in the box.
    ''' </summary>
    Private Sub plot_sheet_Validating(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Plot_Sheet.Validating
        Dim Cancel As Boolean = eventArgs.Cancel

        Dim I As Integer
        'Check for a valid sheet name


        If (Plot_Sheet.Text = Plot_Sheet.Tag.ToString) Then Exit Sub

        Dim TempSheet As String = Plot_Sheet.Text
        ' These three checks leave the rejected text in the box, whereas the checks further down
        ' put the plot's current name back.
        If InStr(1, TempSheet, ":") <> 0 Then
            MsgBox("Character "":"" is not allowed in Sheet names or Group/Parameter names")
            Cancel = True
            GoTo EventExitSub
        End If
        If InStr(1, TempSheet, "\") <> 0 Then
            MsgBox("Character ""\"" is not allowed in Sheet names or Group/Parameter names")
            Cancel = True
            GoTo EventExitSub
        End If
        If InStr(1, TempSheet, "*") <> 0 Then
            MsgBox("Character ""*"" is not allowed in Sheet names or Group/Parameter names")
            Cancel = True
            GoTo EventExitSub
        Else

            'check DataSets for same name
            For I = 0 To tarpDataSets.Count - 1
                ' The comparison ignores case, so "data1" collides with a data set named "Data1".
                If tarpDataSets(I).SheetName.ToUpper = TempSheet.ToUpper Then
                    MsgBox(TempSheet & " already exists as a DataSet")
                    Plot_Sheet.Text = CurrentPlot.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next I

            'check Plot sheets for same name
            For I = 0 To tarpPlots.Count - 1
                If tarpPlots(I).SheetName.ToUpper = TempSheet.ToUpper Then
                    MsgBox(TempSheet & " already exists as a Plot")
                    Plot_Sheet.Text = CurrentPlot.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next I

            'check Table sheets for same name
            For I = 0 To tarpTables.Count - 1
                If tarpTables(I).SheetName.ToUpper = TempSheet.ToUpper Then
                    MsgBox(TempSheet & " already exists as a Table")
                    Plot_Sheet.Text = CurrentPlot.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next I

            'check Gtable sheets for same name
            For I = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(I).SheetName.ToUpper = TempSheet.ToUpper Then
                    MsgBox(TempSheet & " already exists as a GraphicalTable")
                    Plot_Sheet.Text = CurrentPlot.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next I

            'check Group Names for same name
            For I = 0 To tarpGroups.Count - 1
                If tarpGroups(I).GroupName.ToUpper = TempSheet.ToUpper Then
                    MsgBox(TempSheet & " already exists as a Group")
                    Plot_Sheet.Text = CurrentPlot.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next I

            'check Parameter Names for same name
            For I = 0 To tarpParameters.Count - 1
                If tarpParameters(I).ParameterName.ToUpper = TempSheet.ToUpper Then
                    MsgBox(TempSheet & " already exists as a Parameter")
                    Plot_Sheet.Text = CurrentPlot.SheetName
                    Cancel = True
                    GoTo EventExitSub
                End If
            Next I
            ' The empty-name test comes only after all the duplicate scans.
            If TempSheet = "" Then
                MsgBox("Sheet names cannot be empty")
                Plot_Sheet.Text = CurrentPlot.SheetName
                Cancel = True
                GoTo EventExitSub
            End If
            ' This second character check follows Excel's sheet-name rules; "\" and "*" were
            ' already refused above, so only "/", "?", "[" and "]" can reach the Else branch.
            If TempSheet.IndexOf("/") = -1 And _
                   TempSheet.IndexOf("\") = -1 And _
                   TempSheet.IndexOf("*") = -1 And _
                   TempSheet.IndexOf("?") = -1 And _
                   TempSheet.IndexOf("[") = -1 And _
                   TempSheet.IndexOf("]") = -1 Then
                'phew...OK!
            Else
                MsgBox("The following characters are not allowed in Excel sheet names: / \ ? * [ and ]")
                Plot_Sheet.Text = CurrentPlot.SheetName
                Cancel = True
                GoTo EventExitSub
            End If
            ' The success path exits without touching eventArgs.Cancel, so Cancel keeps whatever
            ' value the caller passed in.
            Plot_Sheet.Tag = Plot_Sheet.Text
            CurrentPlot.SheetName = TempSheet
            PlotChanged = True
            Exit Sub
        End If
EventExitSub:
        eventArgs.Cancel = Cancel
    End Sub

    ''' <summary>
    ''' Saves first, then gives every other plot, matched by sheet name, the Clone of this plot's X,
    ''' primary Y and secondary Y axes.
    ''' </summary>
    Private Sub Apply_Axes_to_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        SavePlot()
        Dim I As Integer
        For I = 0 To tarpPlots.Count - 1
            If CurrentPlot.SheetName <> tarpPlots(I).SheetName Then
                tarpPlots(I).XAxis = CurrentPlot.XAxis.Clone
                tarpPlots(I).YAxisPrimary = CurrentPlot.YAxisPrimary.Clone
                tarpPlots(I).YAxisSecondary = CurrentPlot.YAxisSecondary.Clone
            End If
        Next
    End Sub

    ''' <summary>
    ''' Any edit to the title marks the plot dirty; the title is read from the box only in SavePlot.
    ''' </summary>
    Private Sub Axis_Changed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Plot_Title.TextChanged
        PlotChanged = True
    End Sub

    ''' <summary>
    ''' Writes all thirteen form fields into one series, so each selected series receives the whole
    ''' set shown, not only the field the user touched. PlotChanged is saved and restored around the
    ''' writes, and the function returns nothing.
    ''' </summary>
    Private Function UpdateSeriesFromForm(ByRef SeriesData As tarpSession.tarpPlotCollection.tarpPlotSeries) As Object
        Dim I As Integer
        Dim SavePlotChanged As Boolean = PlotChanged

        For I = 0 To 12
            Select Case I
                Case 0 : SeriesData.Linetype = Line_Style.Text
                Case 1 : SeriesData.Color = Line_Color.Text
                Case 2 : SeriesData.Weight = Line_Weight.Text
                Case 3 : SeriesData.MarkerType = Marker_Symbol.Text
                Case 4 : SeriesData.MarkerForeColor = Marker_ForeColor.Text
                Case 5 : SeriesData.MarkerBackColor = Marker_BackColor.Text
                Case 6
                    ' Typed text can lie outside the boxes' range until they validate it, and
                    ' CByte throws outside 0-255. A non-numeric or out-of-range entry falls back
                    ' to size 3 or frequency 1.
                    If IsNumericPlus(Marker_Size.Text) AndAlso CDbl(Marker_Size.Text) >= -0.5 AndAlso CDbl(Marker_Size.Text) < 255.5 Then
                        SeriesData.MarkerSize = CByte(Marker_Size.Text)
                    Else
                        SeriesData.MarkerSize = 3
                    End If
                Case 7 : SeriesData.MarkerShadow = CBool(IIf(Shadow.CheckState = CheckState.Checked, True, False))
                Case 8
                    If IsNumericPlus(Marker_Freq.Text) AndAlso CDbl(Marker_Freq.Text) >= -0.5 AndAlso CDbl(Marker_Freq.Text) < 255.5 Then
                        SeriesData.MarkerFrequency = CByte(Marker_Freq.Text)
                    Else
                        SeriesData.MarkerFrequency = 1
                    End If
                Case 9 : SeriesData.SourceSheetName = Source.Text
                ' The checkbox means secondary, so the stored PrimaryAxis is its inverse;
                ' likewise, in case 12, DontShowInLegend is non-zero when ShowInLegend is
                ' unchecked and zero when it is checked.
                Case 10 : SeriesData.PrimaryAxis = CBool(IIf(Secondary_Axis.CheckState = CheckState.Checked, False, True))
                Case 11 : SeriesData.LabelText = LabelText.Text
                Case 12 : SeriesData.DontShowInLegend = CByte(CBool(IIf(ShowInLegend.CheckState = CheckState.Checked, 0, 1)))
            End Select
        Next I

        PlotChanged = SavePlotChanged
    End Function

    ''' <summary>
    ''' Loads one series into the controls. Setting them fires the change handlers, which raise
    ''' SeriesPropertyChanged and PlotChanged; PlotChanged is restored here, and the caller clears
    ''' SeriesPropertyChanged afterwards.
    ''' </summary>
    Private Sub UpdateFormFromSeries(ByRef SeriesData As tarpSession.tarpPlotCollection.tarpPlotSeries)
        Dim J, I As Integer
        Dim S As String
        Dim CurrentList As System.Windows.Forms.ComboBox
        Dim SavePlotChanged As Boolean = PlotChanged

        ' Cases 0 to 5 only choose the combo box; the second Select below fetches the stored text
        ' and selects the item with that text.
        For I = 0 To 12
            Select Case I
                Case 0 : CurrentList = Line_Style
                Case 1 : CurrentList = Line_Color
                Case 2 : CurrentList = Line_Weight
                Case 3 : CurrentList = Marker_Symbol
                Case 4 : CurrentList = Marker_ForeColor
                Case 5 : CurrentList = Marker_BackColor
                Case 6 : Marker_Size.Text = SeriesData.MarkerSize.ToString
                Case 7
                    If SeriesData.MarkerShadow Then
                        Shadow.CheckState = System.Windows.Forms.CheckState.Checked
                    Else
                        Shadow.CheckState = System.Windows.Forms.CheckState.Unchecked
                    End If
                Case 8 : Marker_Freq.Text = SeriesData.MarkerFrequency.ToString
                Case 9
                    ' A source sheet that is not in the list leaves the previous selection in
                    ' place.
                    For J = 0 To Source.Items.Count - 1
                        If Source.Items(J).ToString = SeriesData.SourceSheetName Then
                            Source.SelectedIndex = J
                            Exit For
                        End If
                    Next J
                Case 10
                    If SeriesData.PrimaryAxis Then
                        Secondary_Axis.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Else
                        Secondary_Axis.CheckState = System.Windows.Forms.CheckState.Checked
                    End If
                Case 11 : LabelText.Text = SeriesData.LabelText
                Case 12
                    If SeriesData.DontShowInLegend <> 0 Then
                        ShowInLegend.CheckState = System.Windows.Forms.CheckState.Unchecked
                    Else
                        ShowInLegend.CheckState = System.Windows.Forms.CheckState.Checked
                    End If
            End Select
            If I < 6 Then
                Select Case I
                    Case 0 : S = SeriesData.Linetype
                    Case 1 : S = SeriesData.Color
                    Case 2 : S = SeriesData.Weight
                    Case 3 : S = SeriesData.MarkerType
                    Case 4 : S = SeriesData.MarkerForeColor
                    Case 5 : S = SeriesData.MarkerBackColor
                End Select

                ' The marker colour controls are enabled only for a symbol other than "None";
                ' ImageCombo_SelectedIndexChanged applies the same rule when the symbol selection
                ' changes.
                If I = 3 And CurrentList.Text = "None" Then
                    'Series has no markers.  Disable marker colors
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

                ' Matching is exact and case-sensitive; when no item matches, the combo keeps its
                ' previous selection.
                For J = 0 To CurrentList.Items.Count - 1
                    If CurrentList.Items(J).ToString = S Then
                        CurrentList.SelectedIndex = J
                        Exit For
                    End If
                Next J
            End If
        Next I
        PlotChanged = SavePlotChanged
    End Sub

    ''' <summary>
    ''' Flushes edits made for the previous selection into those series before loading the new
    ''' selection, then rebuilds the Tag. For example, selecting rows 0 and 2 gives the Tag ",0,2"
    ''' and shows series 1 in the controls.
    ''' </summary>
    Private Sub Series_List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Series_List.SelectedIndexChanged
        If InSeriesListSelection Then Exit Sub
        InSeriesListSelection = True
        Dim I As Integer
        Dim S() As String
        Dim C As Integer
        Dim FirstShown As Boolean = False
        If SeriesPropertyChanged Then
            'Save changes to any selected series
            If Not IsNothing(Series_List.Tag) Then
                S = ParseString(Series_List.Tag.ToString, ",", C, True)
                For I = 1 To C - 1
                    UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(S(I)) + 1))
                Next
            End If
        End If
        Series_List.Tag = ""
        FirstShown = False
        For I = 0 To Series_List.Items.Count - 1
            If Series_List.GetSelected(I) = True Then
                If FirstShown = False Then
                    'Update the form based on the first selected series
                    FirstShown = True
                    UpdateFormFromSeries(CurrentPlot.SeriesData(I + 1))
                End If
                Series_List.Tag = Series_List.Tag.ToString & "," & I
            End If
        Next
        ' Cleared after loading because the control updates inside UpdateFormFromSeries set it;
        ' otherwise the next selection change would write unedited values back into the series.
        SeriesPropertyChanged = False
        InSeriesListSelection = False
    End Sub

    ''' <summary>
    ''' Relabels every selected row with the new source sheet while keeping its node and stored
    ''' axis; the guard flag stops the item rewrite from running the selection handler. The series
    ''' data itself changes only when the form is flushed.
    ''' </summary>
    Private Sub Source_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Source.SelectedIndexChanged
        SeriesPropertyChanged = True
        PlotChanged = True
        InSeriesListSelection = True
        Dim I As Integer
        For I = 0 To Series_List.Items.Count - 1
            If Series_List.GetSelected(I) = True Then
                Series_List.Items(I) = Source.Text & ":" & CurrentPlot.SeriesData(I + 1).NodeNo & IIf(CurrentPlot.SeriesData(I + 1).PrimaryAxis, " (Pri)", " (Sec)").ToString
            End If
        Next
        InSeriesListSelection = False
    End Sub

    ''' <summary>
    ''' Relabels the selected rows with Pri or Sec taken from the checkbox rather than from the
    ''' stored series, because the new axis is written only on the next flush.
    ''' </summary>
    Private Sub Secondary_Axis_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Secondary_Axis.CheckStateChanged
        SeriesPropertyChanged = True
        PlotChanged = True
        Dim I As Integer
        Dim SecondaryAxisIsSelected As Boolean = CBool(IIf(Secondary_Axis.CheckState = System.Windows.Forms.CheckState.Unchecked, False, True))
        InSeriesListSelection = True
        For I = 0 To Series_List.Items.Count - 1
            If Series_List.GetSelected(I) = True Then
                Series_List.Items(I) = CurrentPlot.SeriesData(I + 1).SourceSheetName & ":" & CurrentPlot.SeriesData(I + 1).NodeNo & IIf(Secondary_Axis.CheckState = System.Windows.Forms.CheckState.Unchecked, " (Pri)", " (Sec)").ToString
            ElseIf CurrentPlot.SeriesData(I + 1).PrimaryAxis = False Then
                SecondaryAxisIsSelected = True
            End If
        Next
        InSeriesListSelection = False
    End Sub

    Private Sub ShowInLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowInLegend.CheckedChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
    
    ''' <summary>
    ''' Frequency text is not range-checked here; UpdateSeriesFromForm substitutes 1 for non-numeric
    ''' text or anything outside 0 to 255.
    ''' </summary>
    Private Sub marker_freq_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marker_Freq.TextChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

    ''' <summary>
    ''' Replaces non-numeric text, or a size below 1, with "3"; CInt rounds, so "0.4" becomes 0 and
    ''' is replaced. Setting Text raises this handler again, which then finds "3" valid and stops.
    ''' </summary>
    Private Sub marker_size_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marker_Size.TextChanged
        Dim MarkerSize As Integer
        If IsNumericPlus(Marker_Size.Text) = False Then
            Marker_Size.Text = "3"
        Else
            MarkerSize = CInt(Marker_Size.Text)
            If MarkerSize < 1 Then
                Marker_Size.Text = "3"
            Else
                'Marker size is right!
            End If
        End If
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

    Private Sub Shadow_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Shadow.CheckedChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

    Private Sub LabelText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelText.TextChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

    Private Sub Disable_NonFillable_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Set_Back_to_None_for_NonFillable.CheckStateChanged

    End Sub

    ''' <summary>
    ''' Copies each series style into the series with the same number in every other plot, keeping
    ''' that target's source sheet, node and axis. Series past the end of the shorter plot are left
    ''' alone: with 3 series here and 2 in a target, only target series 1 and 2 change.
    ''' </summary>
    Private Sub Apply_series_To_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Apply_Series_To_All.Click
        SavePlot()
        Dim I, S As Integer
        Dim SheetName, NodeNo As String
        Dim PrimaryAxis As Boolean

        For I = 0 To tarpPlots.Count - 1
            If CurrentPlot.SheetName <> tarpPlots(I).SheetName Then
                For S = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
                    If S <= tarpPlots(I).SeriesData.GetUpperBound(0) Then
                        SheetName = tarpPlots(I).SeriesData(S).SourceSheetName
                        NodeNo = tarpPlots(I).SeriesData(S).NodeNo
                        PrimaryAxis = tarpPlots(I).SeriesData(S).PrimaryAxis
                        tarpPlots(I).SeriesData(S) = CurrentPlot.SeriesData(S).Clone(True)
                        tarpPlots(I).SeriesData(S).SourceSheetName = SheetName
                        tarpPlots(I).SeriesData(S).NodeNo = NodeNo
                        tarpPlots(I).SeriesData(S).PrimaryAxis = PrimaryAxis
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Paints one owner-drawn combo item: the background and focus rectangle, then the image at
    ''' e.Index from that combo's image list, then the item text just right of the image, in white
    ''' when selected and black otherwise. An index of -1, used when there is no item to draw,
    ''' paints nothing.
    ''' </summary>
    Private Sub ImageCombo_DrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Line_Style.DrawItem, Line_Color.DrawItem, Line_Weight.DrawItem, Marker_Symbol.DrawItem, Marker_ForeColor.DrawItem, Marker_BackColor.DrawItem
        Dim Imagelist As System.Windows.Forms.ImageList
        Dim Listbox As System.Windows.Forms.ComboBox
        Dim NewColor As System.Drawing.Color
        Dim NewFont As System.Drawing.Font
        ' sender is typed Object, so .Name is resolved at run time, which Option Strict Off
        ' allows.
        If sender.Name = "Line_Style" Then
            Imagelist = LineTypeImages
            Listbox = Line_Style
        ElseIf sender.Name = "Line_Color" Then
            Imagelist = LineColorImages
            Listbox = Line_Color
        ElseIf sender.Name = "Line_Weight" Then
            Imagelist = WeightImages
            Listbox = Line_Weight
        ElseIf sender.Name = "Marker_Symbol" Then
            Imagelist = SymbolImages
            Listbox = Marker_Symbol
        ElseIf sender.Name = "Marker_ForeColor" Then
            Imagelist = MarkerColorImages
            Listbox = Marker_ForeColor
        ElseIf sender.Name = "Marker_BackColor" Then
            Imagelist = MarkerColorImages
            Listbox = Marker_BackColor
        End If
        NewColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.Black)
        If (e.State And System.Windows.Forms.DrawItemState.Selected) = System.Windows.Forms.DrawItemState.Selected Then
            NewColor = Drawing.Color.FromKnownColor(Drawing.KnownColor.White)
        End If
        NewFont = e.Font
        If e.Index >= 0 Then
            e.DrawBackground()
            e.DrawFocusRectangle()
            ' The image is drawn 2 pixels in from the item's corner, and the text starts 4 pixels
            ' past the image width.
            Imagelist.Draw(e.Graphics, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Index)
            Using NewBrush As New System.Drawing.SolidBrush(NewColor)
                e.Graphics.DrawString(Listbox.Items(e.Index).ToString, NewFont, NewBrush, e.Bounds.Left + 4 + Imagelist.ImageSize.Width, e.Bounds.Top + 2)
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Keeps colours linked according to the checkboxes. The line colour and marker fore colour
    ''' follow each other when Marker_Color_Same_As_Line is checked, and the back colour follows the
    ''' fore colour when Marker_Back_Same_As_Fore is checked. The symbols X, Dash, Minus, Plus and
    ''' Star get back colour "None" when Set_Back_to_None_for_NonFillable is checked. Setting Text
    ''' on another combo can raise this handler again for that combo.
    ''' </summary>
    Private Sub ImageCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Line_Style.SelectedIndexChanged, Line_Color.SelectedIndexChanged, Line_Weight.SelectedIndexChanged, Marker_Symbol.SelectedIndexChanged, Marker_ForeColor.SelectedIndexChanged, Marker_BackColor.SelectedIndexChanged
        If sender.Name = "Marker_Symbol" Then
            If Marker_Symbol.Text = "None" Then
                'Series has no markers.  Disable marker colors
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
                    If Marker_Symbol.Text = "X" Or _
                       Marker_Symbol.Text = "Dash" Or _
                       Marker_Symbol.Text = "Minus" Or _
                       Marker_Symbol.Text = "Plus" Or _
                       Marker_Symbol.Text = "Star" Then
                        'These markers can't have a fill color
                        Marker_BackColor.Text = "None"
                    End If
                End If
            End If
        ElseIf sender.Name = "Line_Color" Then
            If Marker_Color_Same_As_Line.CheckState = CheckState.Checked Then
                Marker_ForeColor.Text = Line_Color.Text
            End If
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso _
                  (Marker_Symbol.Text = "X" Or _
                   Marker_Symbol.Text = "Dash" Or _
                   Marker_Symbol.Text = "Minus" Or _
                   Marker_Symbol.Text = "Plus" Or _
                   Marker_Symbol.Text = "Star") Then
                'These markers can't have a fill color
                Marker_BackColor.Text = "None"
            ElseIf Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                Marker_BackColor.Text = Line_Color.Text
            End If
        ElseIf sender.Name = "Marker_ForeColor" And Marker_ForeColor.Text <> "None" Then
            If Marker_Color_Same_As_Line.CheckState = CheckState.Checked Then
                Line_Color.Text = Marker_ForeColor.Text
            End If
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso _
                  (Marker_Symbol.Text = "X" Or _
                   Marker_Symbol.Text = "Dash" Or _
                   Marker_Symbol.Text = "Minus" Or _
                   Marker_Symbol.Text = "Plus" Or _
                   Marker_Symbol.Text = "Star") Then
                'These markers can't have a fill color
                Marker_BackColor.Text = "None"
            ElseIf Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                Marker_BackColor.Text = Marker_ForeColor.Text
            End If
        ElseIf sender.Name = "Marker_BackColor" And Marker_BackColor.Text <> "None" Then
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso _
                  (Marker_Symbol.Text = "X" Or _
                   Marker_Symbol.Text = "Dash" Or _
                   Marker_Symbol.Text = "Minus" Or _
                   Marker_Symbol.Text = "Plus" Or _
                   Marker_Symbol.Text = "Star") Then
                'These markers can't have a fill color
                Marker_BackColor.Text = "None"
            Else
                ' The line colour follows the back colour only when both links are on, since the
                ' line is linked to the fore colour, which in turn follows the back colour.
                If Marker_Color_Same_As_Line.CheckState = CheckState.Checked AndAlso Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                    Line_Color.Text = Marker_BackColor.Text
                End If
                If Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                    Marker_ForeColor.Text = Marker_BackColor.Text
                End If
            End If
        End If
        ' Any choice in these combos marks the series edits as pending and the plot as dirty.
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub

    ''' <summary>
    ''' Replaces the saved default series styles with copies of ten style fields from this plot's
    ''' series, one entry per series at indices 1 to N, leaving index 0 unset, and then saves the
    ''' preferences. Source sheet, node, axis and legend flag are not copied.
    ''' </summary>
    Private Sub MakeDefaults_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ReDim tarpPreference.DefaultSeriesCharacteristics(CurrentPlot.SeriesData.GetUpperBound(0))
        Dim J As Integer
        For J = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
            tarpPreference.DefaultSeriesCharacteristics(J) = New tarpSession.tarpPlotCollection.tarpPlotSeries
            With tarpPreference.DefaultSeriesCharacteristics(J)
                .Linetype = CurrentPlot.SeriesData(J).Linetype
                .Color = CurrentPlot.SeriesData(J).Color
                .Weight = CurrentPlot.SeriesData(J).Weight
                .MarkerType = CurrentPlot.SeriesData(J).MarkerType
                .MarkerForeColor = CurrentPlot.SeriesData(J).MarkerForeColor
                .MarkerBackColor = CurrentPlot.SeriesData(J).MarkerBackColor
                .MarkerSize = CurrentPlot.SeriesData(J).MarkerSize
                .MarkerShadow = CurrentPlot.SeriesData(J).MarkerShadow
                .MarkerFrequency = CurrentPlot.SeriesData(J).MarkerFrequency
                .LabelText = CurrentPlot.SeriesData(J).LabelText
            End With
        Next
        tarpPreferences.SavePreferences()
    End Sub

    Private Sub UseDescAsLabels_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        PlotChanged = True
    End Sub

#End Region

#Region "vb6FormFactory"
    ''' <summary>
    ''' Default instance for VB6-style access; DefInstance builds a new one, tied to a fresh empty
    ''' plot, whenever none exists or the previous one was disposed.
    ''' </summary>
    Private Shared m_vb6FormDefInstance As tarpDynamicPlot_Properties
    Private Shared m_InitializingDefInstance As Boolean
    Public Shared Property DefInstance() As tarpDynamicPlot_Properties
        Get
            If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
                ' This flag tells the constructor to register the instance being built as the
                ' default.
                m_InitializingDefInstance = True
                m_vb6FormDefInstance = New tarpDynamicPlot_Properties(New tarpSession.tarpDynamicPlotCollection.tarpDynamicPlot)
                m_InitializingDefInstance = False
            End If
            DefInstance = m_vb6FormDefInstance
        End Get
        Set(ByVal value As tarpDynamicPlot_Properties)
            m_vb6FormDefInstance = value
        End Set
    End Property
#End Region

End Class
End Namespace
