' Drives the series and event tabs of a plot-properties form. UpdateFormFromSeries loads one
' stored series into the format controls. Series_List_SelectedIndexChanged first writes pending
' edits back through UpdateSeriesFromForm for the series recorded in Series_List.Tag, then loads
' the first newly selected series. The change handlers share three flags: SeriesPropertyChanged
' marks unsaved series edits, PlotChanged marks the plot as modified, and InSeriesListSelection
' stops the list handler from running while list items are being rewritten. Events are kept twice,
' as Event_List text "name:time (style/color/weight)" and in CurrentPlot.EventData, with list
' position i matching array element i + 1. The apply-to-all buttons call SavePlot and then copy
' formats into every other plot in tarpPlots.
Option Strict Off
Option Explicit On
Imports TARP.tarpSession
Namespace TARP
Partial Friend Class tarpPlot_Properties
	Inherits System.Windows.Forms.Form
    'This routine reads in data from a plot and updates the controls on the form
    ' accordingly.  Note that the form is updated using the formats stored internally
    ' as opposed to the display preferences associated with the series within
    ' tarpPrefereces.LegendTags
    Private Sub UpdateFormFromSeries(ByRef SeriesData As tarpSession.tarpPlotCollection.tarpPlotSeries)
        Dim cc As Integer, i As Integer
        Dim PropertyValue As String
        Dim UpdateControl As System.Windows.Forms.ComboBox

        ' Loading values below fires the change handlers, and each of them sets PlotChanged to
        ' True. Saving the flag here and restoring it at the end keeps a plain load from marking
        ' the plot as modified. SeriesPropertyChanged is left set by those handlers, and the
        ' caller clears it.
        Dim CurrentChangedValue As Boolean
        'the following code updates all properties of a plot from the file

        CurrentChangedValue = PlotChanged 'this determines whether or not the PlotChanged is altered when
        'the comboboxes get reset with updated values

        For i = 0 To 12
            If i = 0 Then UpdateControl = Line_Style
            If i = 1 Then UpdateControl = Line_Color
            If i = 2 Then UpdateControl = Line_Weight
            If i = 3 Then UpdateControl = Marker_Symbol
            If i = 4 Then UpdateControl = Marker_ForeColor
            If i = 5 Then UpdateControl = Marker_BackColor
            ' Writing the text raises marker_size_TextChanged, which replaces a non-numeric value
            ' or one below 1 with "3".
            If i = 6 Then Marker_Size.Text = CStr(SeriesData.MarkerSize)
            If i = 7 Then If SeriesData.MarkerShadow Then Shadow.CheckState = CheckState.Checked Else Shadow.CheckState = CheckState.Unchecked
            If i = 8 Then Marker_Freq.Text = CStr(SeriesData.MarkerFrequency)
            If i = 9 Then
                For cc = 0 To Source.Items.Count - 1
                    ' The source sheet is matched by exact item text. If no item matches, Source
                    ' keeps the selection it already had.
                    If Source.Items(cc).ToString = SeriesData.SourceSheetName Then
                        Source.SelectedIndex = cc
                        Exit For
                    End If
                Next cc
            End If
            ' The check box is the inverse of PrimaryAxis, so a series on the primary axis shows
            ' it unchecked.
            If i = 10 Then If SeriesData.PrimaryAxis Then Secondary_Axis.CheckState = CheckState.Unchecked Else Secondary_Axis.CheckState = CheckState.Checked
            If i = 11 Then LabelText.Text = SeriesData.LabelText
            ' The check box is also inverted here: ShowInLegend is checked unless DontShowInLegend
            ' is set.
            If i = 12 Then If SeriesData.DontShowInLegend Then ShowInLegend.CheckState = CheckState.Unchecked Else ShowInLegend.CheckState = CheckState.Checked
            If i < 6 Then
                If i = 0 Then PropertyValue = SeriesData.Linetype
                If i = 1 Then PropertyValue = SeriesData.Color
                If i = 2 Then PropertyValue = SeriesData.Weight
                If i = 3 Then PropertyValue = SeriesData.MarkerType
                If i = 4 Then PropertyValue = SeriesData.MarkerForeColor
                If i = 5 Then PropertyValue = SeriesData.MarkerBackColor
                ' Selecting the new symbol in the search loop below also fires
                ' ImageCombo_SelectedIndexChanged, which sets these same enabled states from the
                ' symbol text.
                If i = 3 And UpdateControl.Text = "None" Then
                    Marker_ForeColor.Enabled = False : Marker_BackColor.Enabled = False
                    Label_back_color.Enabled = False : Label_fore_color.Enabled = False
                ElseIf i = 3 Then
                    Marker_ForeColor.Enabled = True : Marker_BackColor.Enabled = True
                    Label_back_color.Enabled = True : Label_fore_color.Enabled = True
                End If
                ' This is a linear search by item text. For example, if PropertyValue is "Red" and
                ' "Red" is item 2, then SelectedIndex becomes 2. A stored value that matches no
                ' item leaves the previous selection showing.
                For cc = 0 To UpdateControl.Items.Count - 1
                    If UpdateControl.Items(cc).ToString = PropertyValue Then
                        UpdateControl.SelectedIndex = cc
                        Exit For
                    End If
                Next cc
            End If
        Next i
        PlotChanged = CurrentChangedValue
    End Sub
    Private Sub Series_List_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Series_List.SelectedIndexChanged
        ' Rewriting list items or selections from inside the form can raise this event again. The
        ' flag makes those nested calls return at once.
        If InSeriesListSelection Then Exit Sub
        InSeriesListSelection = True
        Dim i As Integer
        Dim Changed As Boolean
        Dim IDs() As String
        Dim IDCount As Integer
        ' Tag holds the indices selected before this change, built below as comma-led text such as
        ' ",0,2". The form's current values are written back to each of those series, list
        ' position i being SeriesData(i + 1). A multi-selection edit therefore lands on every
        ' selected series.
        If SeriesPropertyChanged Then
            If Not IsNothing(Series_List.Tag) Then
                IDs = Common.ParseString(Series_List.Tag.ToString, ",", IDCount, True)
                For i = 1 To IDCount - 1
                    UpdateSeriesFromForm(CurrentPlot.SeriesData(CInt(IDs(i)) + 1))
                Next i
            End If
        End If
        ' Tag is cleared here and rebuilt below from the new selection.
        Series_List.Tag = ""
        Changed = False
        ' Only the first selected series fills the form, and the others only join Tag. For
        ' example, selecting items 1 and 3 loads SeriesData(2) and leaves Tag as ",1,3".
        For i = 0 To Series_List.Items.Count - 1
            If Series_List.GetSelected(i) Then
                If Not Changed Then
                    Changed = True
                    UpdateFormFromSeries(CurrentPlot.SeriesData(i + 1))
                End If
                Series_List.Tag = Series_List.Tag.ToString & "," & i
            End If
        Next i
        ' Loading the form through UpdateFormFromSeries set this flag, so it is cleared to show
        ' that nothing has been edited yet.
        SeriesPropertyChanged = False
        InSeriesListSelection = False
    End Sub
    'UPGRADE_WARNING: Event Source.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Source_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Source.SelectedIndexChanged
		Dim i As Integer
		
		SeriesPropertyChanged = True
		PlotChanged = True
		
		' Replacing list items can raise Series_List_SelectedIndexChanged, and setting the guard
		' makes that handler skip its write-back and reload.
		InSeriesListSelection = True
		For i = 0 To Series_List.Items.Count - 1
			If Series_List.GetSelected(i) Then
				' Each selected item is relabelled as sheet:node plus an axis tag, using the newly
				' chosen Source text. For example, source "Run2", node "105" on the primary axis
				' gives "Run2:105 (Pri)".
				Series_List.Items(i) = Source.Text & ":" & CurrentPlot.SeriesData(i + 1).NodeNo & IIf(CurrentPlot.SeriesData(i + 1).PrimaryAxis, " (Pri)", " (Sec)").ToString
			End If
		Next i
		InSeriesListSelection = False
	End Sub
    'UPGRADE_WARNING: Event Secondary_Axis.CheckStateChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Secondary_Axis_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Secondary_Axis.CheckStateChanged
		Dim i As Integer
		Dim SecondaryAxisIsSelected As Boolean
		
		SeriesPropertyChanged = True
		PlotChanged = True
		' The secondary-axis limit controls start enabled when the box is checked. The loop below
		' can also turn them on.
		SecondaryAxisIsSelected = IIf(Secondary_Axis.CheckState = CheckState.Unchecked, False, True)
		
		InSeriesListSelection = True
		' Selected series take their axis from the check box and are relabelled with it. A series
		' that is not selected but already sits on the secondary axis also enables the limits. For
		' example, with the box unchecked and unselected series 2 having PrimaryAxis False, the
		' controls stay enabled.
		For i = 0 To Series_List.Items.Count - 1
			If Series_List.GetSelected(i) Then
				Series_List.Items(i) = CurrentPlot.SeriesData(i + 1).SourceSheetName & ":" & CurrentPlot.SeriesData(i + 1).NodeNo & IIf(Secondary_Axis.CheckState = CheckState.Unchecked, " (Pri)", " (Sec)").ToString
            ElseIf CurrentPlot.SeriesData(i + 1).PrimaryAxis = False Then
                SecondaryAxisIsSelected = True
            End If
        Next i
        SecYMin.Enabled = SecondaryAxisIsSelected
        SecYMax.Enabled = SecondaryAxisIsSelected
        SecYMajor.Enabled = SecondaryAxisIsSelected
        SecYMinor.Enabled = SecondaryAxisIsSelected
        Label_SecYMin.Enabled = SecondaryAxisIsSelected
        Label_SecYMax.Enabled = SecondaryAxisIsSelected
        Label_SecYMajor.Enabled = SecondaryAxisIsSelected
        Label_SecYMinor.Enabled = SecondaryAxisIsSelected
        InSeriesListSelection = False
    End Sub
    'UPGRADE_WARNING: Event ShowInLegend.CheckedChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub ShowInLegend_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowInLegend.CheckedChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
    'UPGRADE_WARNING: Event Marker_Freq.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub marker_freq_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marker_Freq.TextChanged
		SeriesPropertyChanged = True
		PlotChanged = True
		
	End Sub
    'UPGRADE_WARNING: Event Marker_Size.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub marker_size_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marker_Size.TextChanged
		Dim NewValue As Integer
		
		' Text rejected by Common.IsNumericPlus, or a value below 1, is replaced by "3". That
		' assignment raises this event once more and then passes the check.
		If Not Common.IsNumericPlus(Marker_Size.Text) Then
			Marker_Size.Text = "3"
        ElseIf CInt(Marker_Size.Text) < 1 Then
            Marker_Size.Text = "3"
        Else
            NewValue = CInt(Marker_Size.Text)
        End If
		SeriesPropertyChanged = True
		PlotChanged = True
	End Sub
    'UPGRADE_WARNING: Event Shadow.CheckedChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Shadow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Shadow.CheckedChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
    'UPGRADE_WARNING: Event LabelText.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub LabelText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelText.TextChanged
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
    'UPGRADE_WARNING: Event Apply_Series_To_All.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Apply_series_To_All_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Apply_Series_To_All.Click
        Dim NodeNumber As String
        Dim p As Integer, i As Integer, Source As String, Primary As Boolean

        ' SavePlot is called before any values are copied out of CurrentPlot.
        SavePlot()
        For p = 0 To tarpPlots.Count - 1
            ' The current plot is recognised by its sheet name and skipped.
            If CurrentPlot.SheetName <> tarpPlots(p).SheetName Then
                For i = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
                    ' Only positions that exist in both plots are copied. For example, if the
                    ' current plot has 5 series and the other has 3, only series 1 to 3 change and
                    ' the other plot keeps its length.
                    If i <= tarpPlots(p).SeriesData.GetUpperBound(0) Then
                        ' The target's source sheet, node and axis are saved before the clone
                        ' overwrites the element, then put back. Only the formatting comes from
                        ' the current plot.
                        Source = tarpPlots(p).SeriesData(i).SourceSheetName
                        NodeNumber = tarpPlots(p).SeriesData(i).NodeNo
                        Primary = tarpPlots(p).SeriesData(i).PrimaryAxis
                        tarpPlots(p).SeriesData(i) = CurrentPlot.SeriesData(i).Clone(True)
                        tarpPlots(p).SeriesData(i).SourceSheetName = Source
                        tarpPlots(p).SeriesData(i).NodeNo = NodeNumber
                        tarpPlots(p).SeriesData(i).PrimaryAxis = Primary
                    End If
                Next i
            End If
        Next p
    End Sub

    'UPGRADE_WARNING: Event ImageCombo.DrawItem may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub ImageCombo_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles Line_Style.DrawItem, Line_Color.DrawItem, Line_Weight.DrawItem, Marker_Symbol.DrawItem, Marker_ForeColor.DrawItem, Marker_BackColor.DrawItem, Event_LineStyle.DrawItem, Event_LineColor.DrawItem, Event_LineWeight.DrawItem
        Dim ItemImage As Image
        Dim tcolor As Color
        Dim tfont As Font
        Dim ComboImages As System.Windows.Forms.ImageList
        Dim ComboList As System.Windows.Forms.ComboBox
        ' The handler picks the image list and the combo by the sender's name, which is late-bound
        ' under Option Strict Off. Marker fore and back colours share one image list.
        If sender.Name = "Line_Style" Then
            ComboImages = Me.LineTypeImages
            ComboList = Me.Line_Style
        ElseIf sender.Name = "Line_Color" Then
            ComboImages = Me.LineColorImages
            ComboList = Me.Line_Color
        ElseIf sender.Name = "Line_Weight" Then
            ComboImages = Me.WeightImages
            ComboList = Me.Line_Weight
        ElseIf sender.Name = "Marker_Symbol" Then
            ComboImages = Me.SymbolImages
            ComboList = Me.Marker_Symbol
        ElseIf sender.Name = "Marker_ForeColor" Then
            ComboImages = Me.MarkerColorImages
            ComboList = Me.Marker_ForeColor
        ElseIf sender.Name = "Marker_BackColor" Then
            ComboImages = Me.MarkerColorImages
            ComboList = Me.Marker_BackColor
        ElseIf sender.Name = "Event_LineStyle" Then
            ComboImages = Me.LineTypeImages
            ComboList = Me.Line_Style
        ElseIf sender.Name = "Event_LineColor" Then
            ComboImages = Me.LineColorImages
            ComboList = Me.Line_Color
        ElseIf sender.Name = "Event_LineWeight" Then
            ComboImages = Me.WeightImages
            ComboList = Me.Line_Weight
        End If
        tcolor = Color.FromKnownColor(System.Drawing.KnownColor.Black)
        ' Text is drawn white on a highlighted item and black otherwise.
        If (e.State And System.Windows.Forms.DrawItemState.Selected) = System.Windows.Forms.DrawItemState.Selected Then tcolor = Color.FromKnownColor(System.Drawing.KnownColor.White)
        tfont = e.Font

        ' DrawItem can arrive with index -1, when there is no item to paint. The handler returns
        ' before indexing the image list.
        If e.Index < 0 Then Exit Sub

        ItemImage = ComboImages.Images.Item(e.Index)

        e.DrawBackground()
        e.DrawFocusRectangle()
        ' Item e.Index uses image e.Index, so each image list must be in the same order as its
        ' combo items. The text starts 4 pixels past the image width.
        ComboImages.Draw(e.Graphics, e.Bounds.Left + 2, e.Bounds.Top + 2, e.Index)
        Using tbrush As New SolidBrush(tcolor)
            e.Graphics.DrawString(ComboList.Items.Item(e.Index).ToString, tfont, tbrush, e.Bounds.Left + 4 + ComboImages.ImageSize.Width, e.Bounds.Top + 2)
        End Using
    End Sub
    'UPGRADE_WARNING: Event ImageCombo.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub ImageCombo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Line_Style.SelectedIndexChanged, Line_Color.SelectedIndexChanged, Line_Weight.SelectedIndexChanged, Marker_Symbol.SelectedIndexChanged, Marker_ForeColor.SelectedIndexChanged, Marker_BackColor.SelectedIndexChanged

        ' Changes propagate between the linked colour combos. Setting a combo's Text raises this
        ' handler again for that combo. The chain stops when a value is "None" or when an
        ' assignment leaves a selection unchanged.
        If sender.Name = "Marker_Symbol" Then


            ' A "None" symbol has no marker, so the marker colour controls and their labels are
            ' disabled.
            If Marker_Symbol.Text = "None" Then
                Marker_ForeColor.Enabled = False : Marker_BackColor.Enabled = False
                Label_back_color.Enabled = False : Label_fore_color.Enabled = False
            Else
                Marker_ForeColor.Enabled = True : Marker_BackColor.Enabled = True
                Label_back_color.Enabled = True : Label_fore_color.Enabled = True
                ' When the option is checked, the outline-only symbols X, Dash, Minus, Plus and
                ' Star get back colour "None".
                If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked Then
                    If (Marker_Symbol.Text = "X") Or (Marker_Symbol.Text = "Dash") _
                    Or (Marker_Symbol.Text = "Minus") Or (Marker_Symbol.Text = "Plus") _
                    Or (Marker_Symbol.Text = "Star") Then
                        Marker_BackColor.Text = "None"
                    End If
                End If
            End If
        ElseIf sender.Name = "Line_Color" Then
            ' A new line colour is copied to the marker foreground when the two are linked. The
            ' back colour then becomes "None" for outline-only symbols, or else follows the line
            ' colour if back is linked to fore.
            If Marker_Color_Same_As_Line.CheckState = CheckState.Checked Then
                Marker_ForeColor.Text = Line_Color.Text
            End If
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso _
            ((Marker_Symbol.Text = "X") Or (Marker_Symbol.Text = "Dash") _
            Or (Marker_Symbol.Text = "Minus") Or (Marker_Symbol.Text = "Plus") _
            Or (Marker_Symbol.Text = "Star")) Then
                Marker_BackColor.Text = "None"
            ElseIf Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                Marker_BackColor.Text = Line_Color.Text
            End If
        ElseIf sender.Name = "Marker_ForeColor" And Marker_ForeColor.Text <> "None" Then
            If Marker_Color_Same_As_Line.CheckState = CheckState.Checked Then
                Line_Color.Text = Marker_ForeColor.Text
            End If
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso _
            ((Marker_Symbol.Text = "X") Or (Marker_Symbol.Text = "Dash") _
            Or (Marker_Symbol.Text = "Minus") Or (Marker_Symbol.Text = "Plus") _
            Or (Marker_Symbol.Text = "Star")) Then
                Marker_BackColor.Text = "None"
            ElseIf Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                Marker_BackColor.Text = Marker_ForeColor.Text
            End If
        ElseIf sender.Name = "Marker_BackColor" And Marker_BackColor.Text <> "None" Then
            ' For an outline-only symbol with the option checked, the back colour is forced back
            ' to "None", and the nested call then skips this branch. Otherwise the back colour
            ' drives the foreground, and also the line when both links are on.
            If Set_Back_to_None_for_NonFillable.CheckState = CheckState.Checked AndAlso _
            ((Marker_Symbol.Text = "X") Or (Marker_Symbol.Text = "Dash") _
            Or (Marker_Symbol.Text = "Minus") Or (Marker_Symbol.Text = "Plus") _
            Or (Marker_Symbol.Text = "Star")) Then
                Marker_BackColor.Text = "None"
            Else
                If Marker_Color_Same_As_Line.CheckState = CheckState.Checked AndAlso Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                    Line_Color.Text = Marker_BackColor.Text
                End If
                If Marker_Back_Same_As_Fore.CheckState = CheckState.Checked Then
                    Marker_ForeColor.Text = Marker_BackColor.Text
                End If
            End If
        End If
        ' Any combo change, including one made by the linking above, counts as a series edit.
        SeriesPropertyChanged = True
        PlotChanged = True
    End Sub
    'UPGRADE_WARNING: Event MakeDefaults.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub MakeDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakeDefaults.Click
        Dim i As Integer
        ' ReDim without Preserve replaces all earlier defaults. The array is sized to the current
        ' plot's series count, and element 0 is left empty.
        ReDim tarpPreference.DefaultSeriesCharacteristics(CurrentPlot.SeriesData.GetUpperBound(0))
        For i = 1 To CurrentPlot.SeriesData.GetUpperBound(0)
            ' Only formatting fields are kept as defaults. Source sheet, node, axis and legend
            ' settings are not copied.
            tarpPreference.DefaultSeriesCharacteristics(i) = New tarpSession.tarpPlotCollection.tarpPlotSeries
            With tarpPreference.DefaultSeriesCharacteristics(i)
                .Linetype = CurrentPlot.SeriesData(i).Linetype
                .Color = CurrentPlot.SeriesData(i).Color
                .Weight = CurrentPlot.SeriesData(i).Weight
                .MarkerType = CurrentPlot.SeriesData(i).MarkerType
                .MarkerForeColor = CurrentPlot.SeriesData(i).MarkerForeColor
                .MarkerBackColor = CurrentPlot.SeriesData(i).MarkerBackColor
                .MarkerSize = CurrentPlot.SeriesData(i).MarkerSize
                .MarkerShadow = CurrentPlot.SeriesData(i).MarkerShadow
                .MarkerFrequency = CurrentPlot.SeriesData(i).MarkerFrequency
                .LabelText = CurrentPlot.SeriesData(i).LabelText
            End With
        Next i
        tarpSession.tarpPreferences.SavePreferences()
    End Sub
    'UPGRADE_WARNING: Event UseDescAsLabels.CheckedChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub UseDescAsLabels_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UseDescAsLabels.CheckedChanged
        ' This is a plot-level option, so only PlotChanged is set.
        PlotChanged = True
    End Sub
    'UPGRADE_WARNING: Event Add_Event.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Add_Event_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Add_Event.Click
        Dim i As Integer, NeweventCount As Integer
        NeweventCount = 0
        ' Items containing "New Event" are counted to make the new name unique. For example, a
        ' list holding "New Event" and "New Event1" gives a count of 2, so the new item is "New
        ' Event2".
        For i = 0 To Event_List.Items.Count - 1
            If Event_List.Items(i).Contains("New Event") Then
                NeweventCount += 1
            End If
        Next i
        If NeweventCount = 0 Then
            ' The item text uses the same "name:time (style/color/weight)" form that
            ' Event_List_SelectedIndexChanged splits apart.
            Event_List.Items.Add("New Event" & ":" & "0" & " (Dashed/Black/Medium)")

            ' The array grows by one, so the new element sits at list position + 1, matching the
            ' item just added.
            ReDim Preserve CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0) + 1)
            CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0)) = New tarpSession.tarpPlotCollection.tarpPlotSeries
            With CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0))
                .Color = "Black"
                .Weight = "Medium"
                .Linetype = "Dashed"
                .LabelText = "New Event"
                .NodeNo = "0.0"
            End With
            ' Selecting the new item raises Event_List_SelectedIndexChanged, which fills the event
            ' edit boxes from its text.
            Event_List.SelectedIndex = Event_List.Items.Count - 1
        Else
            Event_List.Items.Add("New Event" & CStr(NeweventCount) & ":" & "0" & " (Dashed/Black/Medium)")

            ReDim Preserve CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0) + 1)
            CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0)) = New tarpSession.tarpPlotCollection.tarpPlotSeries
            With CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0))
                .Color = "Black"
                .Weight = "Medium"
                .Linetype = "Dashed"
                .LabelText = "New Event" & CStr(NeweventCount)
                .NodeNo = "0.0"
            End With
            Event_List.SelectedIndex = Event_List.Items.Count - 1
        End If
    End Sub
    'UPGRADE_WARNING: Event Delete_Event.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Delete_Event_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Delete_Event.Click
        Dim i As Integer
        Dim NewEventCount As Integer, LastEventIndex As Integer
        ' Nothing happens when no event is selected.
        If Event_List.SelectedIndex < 0 Then Exit Sub
        NewEventCount = 0
        LastEventIndex = Event_List.SelectedIndex
        If Event_List.Items.Count = 1 Then
            ' When the only event is deleted, the array shrinks back to just the unused element 0.
            ReDim CurrentPlot.EventData(0)
            Event_List.Items.RemoveAt(Event_List.SelectedIndex)
        ElseIf Event_List.Items.Count - 1 = Event_List.SelectedIndex Then
            ReDim Preserve CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0) - 1)
            Event_List.Items.RemoveAt(Event_List.SelectedIndex)
        Else
            ' Elements after the deleted one move down a slot, and then the tail is dropped. For
            ' example, with 4 events and position 1 deleted, EventData(2) takes element 3 and
            ' EventData(3) takes element 4. That leaves three events.
            For i = Event_List.SelectedIndex + 2 To Event_List.Items.Count
                CurrentPlot.EventData(i - 1) = CurrentPlot.EventData(i)
            Next
            ReDim Preserve CurrentPlot.EventData(CurrentPlot.EventData.GetUpperBound(0) - 1)
            Event_List.Items.RemoveAt(Event_List.SelectedIndex)
        End If
        ' The same position stays selected when it still exists, otherwise the last one. An
        ' emptied list gets index -1, which means no selection.
        If LastEventIndex <= Event_List.Items.Count - 1 Then Event_List.SelectedIndex = LastEventIndex Else Event_List.SelectedIndex = Event_List.Items.Count - 1
    End Sub
    'UPGRADE_WARNING: Event Apply_Events_To_All.Click may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Apply_Events_To_All_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Apply_Events_To_All.Click
        Dim i As Integer, t As Integer
        Dim NodeNumber As String, Source As String, Primary As Boolean

        SavePlot()
        For t = 0 To tarpPlots.Count - 1
            If CurrentPlot.SheetName <> tarpPlots(t).SheetName Then
                ' Each other plot's whole event array is replaced. Fresh series objects are filled
                ' field by field, so the plots do not share event objects.
                ReDim tarpPlots(t).EventData(CurrentPlot.EventData.GetUpperBound(0))
                For i = 1 To CurrentPlot.EventData.GetUpperBound(0)
                    tarpPlots(t).EventData(i) = New tarpSession.tarpPlotCollection.tarpPlotSeries
                    With tarpPlots(t).EventData(i)
                        .LabelText = CurrentPlot.EventData(i).LabelText
                        .NodeNo = CurrentPlot.EventData(i).NodeNo
                        .Linetype = CurrentPlot.EventData(i).Linetype
                        .Color = CurrentPlot.EventData(i).Color
                        .Weight = CurrentPlot.EventData(i).Weight
                    End With
                Next
            End If
        Next t

    End Sub
    'UPGRADE_WARNING: Event Event_List.SelectedIndexChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Event_List_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Event_List.SelectedIndexChanged
        Dim temp As String
        Dim temparray() As String
        temp = Event_List.SelectedItem
        ' With no item selected there is nothing to parse, and the handler returns.
        If IsNothing(Event_List.SelectedItem) Then Exit Sub
        ' ":" and " (" become "/" and ")" is dropped, and the text is then split on "/". For
        ' example, "New Event:0 (Dashed/Black/Medium)" gives New Event, 0, Dashed, Black and
        ' Medium. A name or time holding any of these separators shifts the fields.
        temparray = temp.Replace(":", "/").Replace(" (", "/").Replace(")", "").Split(CChar("/"))
        ' Setting the name and time boxes raises Event_Name_TextChanged, which rewrites the
        ' selected item from the boxes as they stand at that moment.
        Event_Name.Text = temparray(0)
        Event_Time.Text = temparray(1)
        Event_LineStyle.Text = temparray(2)
        Event_LineColor.Text = temparray(3)
        Event_LineWeight.Text = temparray(4)
    End Sub
    'UPGRADE_WARNING: Event Event_Name.TextChanged may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
    Private Sub Event_Name_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Event_Name.TextChanged, Event_Time.TextChanged
        ' The item is rewritten only when the selected text still has the "a:b (c/d/e)" form. A
        ' missing selection also fails the pattern and exits.
        If Not Event_List.SelectedItem Like "*[:]* [(]*[/]*[/]*[)]" Then
            Exit Sub
        End If
        ' The item text is rebuilt in the same form that Event_List_SelectedIndexChanged parses.
        ' The matching EventData element, at list position + 1, is then updated to agree with it.
        Event_List.Items(Event_List.SelectedIndex) = Event_Name.Text & ":" & Event_Time.Text & " (" & Event_LineStyle.Text & "/" & Event_LineColor.Text & "/" & Event_LineWeight.Text & ")"
        With CurrentPlot.EventData(Event_List.SelectedIndex + 1)
            .LabelText = Event_Name.Text
            .NodeNo = Event_Time.Text
            .Linetype = Event_LineStyle.Text
            .Color = Event_LineColor.Text
            .Weight = Event_LineWeight.Text
        End With
    End Sub
End Class
End Namespace
