' A dialog that edits a Plotting object's title, its X, primary Y and secondary Y axes, and its
' list of data series, then writes the result back to that plot when Apply is pressed. The
' constructors record the plot being edited, keep references to its live axes plus separate
' snapshot copies, and in the Plot overload work out which data types exist in
' coverGlobals.CoverData. Load sizes the form, fills the axis boxes and turns each series into one
' pipe-delimited text line in lstSeries. Those lines are the working form of the series: the add,
' modify, delete and reorder controls edit them, the .cpl save and load handlers write and read
' them verbatim, and Apply parses them back into PlotSeries objects before regenerating the plot
' data. Cancel closes without touching the plot.
Namespace TARP
Public Class coverPlot_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Snapshots of the axes as they were when the form opened, filled by the constructors as
    ''' objects separate from the live axes below.
    ''' </summary>
    Public LocalXOrig As Plotting.PlotAxis
    Public LocalYOrig As Plotting.PlotAxis
    Public LocalY2Orig As Plotting.PlotAxis
    ''' <summary>
    ''' The axes being edited. These hold the caller's own objects, so Apply's assignments change
    ''' them in place before clones of them are stored on OldPlot.
    ''' </summary>
    Public LocalX As Plotting.PlotAxis
    Public LocalY As Plotting.PlotAxis
    Public LocalY2 As Plotting.PlotAxis
    ''' <summary>
    ''' Flags for which data types the loaded model has; they decide which entries cmbDataType
    ''' offers. They stay True under the axes-only constructor and are recomputed by the Plot
    ''' constructor.
    ''' </summary>
    Public IncludeTemps As Boolean = True
    Public IncludeHeats As Boolean = True
    Public IncludeCaps As Boolean = True
    Public IncludeEnvHeats As Boolean = True
    Public IncludeBLs As Boolean = True
    Public IncludeSinks As Boolean = True
    Public IncludeHeatFlows As Boolean = True
    ''' <summary>
    ''' OldPlot is the plot Apply rewrites; NewPlot is a clone whose series are only used to fill
    ''' lstSeries in Load.
    ''' </summary>
    Public OldPlot As Plotting
    Public NewPlot As Plotting = New Plotting

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Axes-only constructor. Each field of the caller's axes is copied into the Orig snapshots,
    ''' while the Local axes keep the caller's references. The title and series are COVeR's plot's.
    ''' </summary>
    Public Sub New(ByRef XAxis As Plotting.PlotAxis, ByRef YAxis As Plotting.PlotAxis, ByRef Y2Axis As Plotting.PlotAxis)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.LocalXOrig = New Plotting.PlotAxis
        Me.LocalYOrig = New Plotting.PlotAxis
        Me.LocalY2Orig = New Plotting.PlotAxis
        ' Apply will therefore replace the global plot's axes with clones of the axes passed to
        ' this overload.
        Me.OldPlot = coverGlobals.CoverPlot
        Me.NewPlot = coverGlobals.CoverPlot.Clone
        Me.LocalX = XAxis
        Me.LocalY = YAxis
        Me.LocalY2 = Y2Axis
        Me.LocalXOrig.EndValue = XAxis.EndValue
        Me.LocalXOrig.StartValue = XAxis.StartValue
        Me.LocalXOrig.MajorDivision = XAxis.MajorDivision
        Me.LocalXOrig.MinorDivision = XAxis.MinorDivision
        Me.LocalXOrig.Title = XAxis.Title
        Me.LocalXOrig.Visible = XAxis.Visible
        Me.LocalXOrig.Type = XAxis.Type
        Me.LocalYOrig.EndValue = YAxis.EndValue
        Me.LocalYOrig.StartValue = YAxis.StartValue
        Me.LocalYOrig.MajorDivision = YAxis.MajorDivision
        Me.LocalYOrig.MinorDivision = YAxis.MinorDivision
        Me.LocalYOrig.Title = YAxis.Title
        Me.LocalYOrig.Visible = YAxis.Visible
        Me.LocalYOrig.Type = YAxis.Type
        Me.LocalY2Orig.EndValue = Y2Axis.EndValue
        Me.LocalY2Orig.StartValue = Y2Axis.StartValue
        Me.LocalY2Orig.MajorDivision = Y2Axis.MajorDivision
        Me.LocalY2Orig.MinorDivision = Y2Axis.MinorDivision
        Me.LocalY2Orig.Title = Y2Axis.Title
        Me.LocalY2Orig.Visible = Y2Axis.Visible
        Me.LocalY2Orig.Type = Y2Axis.Type

    End Sub
    ''' <summary>
    ''' Editing constructor for a given plot. The edit copy gets its own clone of every series, so
    ''' list edits never reach Plot's series until Apply rebuilds them. Plot.Series must be an
    ''' allocated array; an empty one (upper bound -1) gives an empty copy and the loop does not
    ''' run.
    ''' </summary>
    Public Sub New(ByRef Plot As Plotting)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.LocalXOrig = New Plotting.PlotAxis
        Me.LocalYOrig = New Plotting.PlotAxis
        Me.LocalY2Orig = New Plotting.PlotAxis
        Me.OldPlot = Plot
        Me.NewPlot = Plot.Clone
        ' The Orig snapshots are clones of the plot's axes, while the Local fields below point at
        ' the plot's own axis objects.
        Me.LocalXOrig = Plot.XAxis.Clone
        Me.LocalYOrig = Plot.YAxis.Clone
        Me.LocalY2Orig = Plot.YSecAxis.Clone
        Me.LocalX = Plot.XAxis
        Me.LocalY = Plot.YAxis
        Me.LocalY2 = Plot.YSecAxis
        ' ReDim replaces whatever series array the clone carried, so each slot is then filled by a
        ' fresh Clone in the loop below.
        ReDim Me.NewPlot.Series(Plot.Series.GetUpperBound(0))
        Dim I As Int32
        For I = 0 To Plot.Series.GetUpperBound(0)
            Me.NewPlot.Series(I) = Plot.Series(I).Clone()
        Next

        ' A data type counts as present when the first entry of its node list is set. Only index 0
        ' is checked, so each list needs at least one slot.
        If Not IsNothing(coverGlobals.CoverData.Temps.NodeList(0)) Then
            IncludeTemps = True
        Else
            IncludeTemps = False
        End If

        If Not IsNothing(coverGlobals.CoverData.Heats.NodeList(0)) Then
            IncludeHeats = True
        Else
            IncludeHeats = False
        End If

        If Not IsNothing(coverGlobals.CoverData.Caps.NodeList(0)) Then
            IncludeCaps = True
        Else
            IncludeCaps = False
        End If

        If Not IsNothing(coverGlobals.CoverData.EnvHeats.NodeList(0)) Then
            IncludeEnvHeats = True
        Else
            IncludeEnvHeats = False
        End If

        If Not IsNothing(coverGlobals.CoverData.Backloads.NodeList(0)) Then
            IncludeBLs = True
        Else
            IncludeBLs = False
        End If

        If Not IsNothing(coverGlobals.CoverData.EqSinks.NodeList(0)) Then
            IncludeSinks = True
        Else
            IncludeSinks = False
        End If


        ' Heat flows are judged by the BHF object itself rather than by a node list.
        If Not IsNothing(coverGlobals.CoverData.BHF) Then
            IncludeHeatFlows = True
        Else
            IncludeHeatFlows = False
        End If

        ' Group is the starting mode, so this list matches the Group branch of
        ' rdoNodeSubmodelGroup_Click.
        rdoGroup.Checked = True
        With cmbDataType
            .Items.Clear()
            If IncludeTemps Then .Items.Add("Temperature")
            If IncludeTemps Then .Items.Add("Min Temperature")
            If IncludeTemps Then .Items.Add("Max Temperature")
            If IncludeHeats Then .Items.Add("Heat Load")
            If IncludeEnvHeats Then .Items.Add("Env Heat Load")
            If IncludeCaps Then .Items.Add("Capacitance")
            If IncludeBLs Then .Items.Add("Backload")
            If IncludeSinks Then .Items.Add("Eq Sink")
            If IncludeHeatFlows Then .Items.Add("Heat Flow")
            If IncludeHeatFlows Then .Items.Add("Lin Heat Flow")
            If IncludeHeatFlows Then .Items.Add("Rad Heat Flow")
            If IncludeHeatFlows Then .Items.Add("Rdk Heat Flow")
        End With
        cmbGroupI.Items.Clear()
        cmbGroupJ.Items.Clear()
        ' Each group name is indented by two spaces per nesting level, so level 2 gives four
        ' leading spaces. The same strings go into both selectors and into lstGroupList, which
        ' cmbGroupI_SelectedIndexChanged later uses as the master list to rebuild cmbGroupJ.
        ' Entries that are Nothing are skipped.
        For I = 0 To coverGlobals.CoverData.Temps.LocalGroupList.GetUpperBound(0)
            If Not IsNothing(coverGlobals.CoverData.Temps.LocalGroupList(I)) Then
                Me.cmbGroupI.Items.Add((Space(2 * coverGlobals.CoverData.Temps.LocalGroupLevel(I))) & coverGlobals.CoverData.Temps.LocalGroupList(I))
                Me.cmbGroupJ.Items.Add((Space(2 * coverGlobals.CoverData.Temps.LocalGroupLevel(I))) & coverGlobals.CoverData.Temps.LocalGroupList(I))
                Me.lstGroupList.Items.Add((Space(2 * coverGlobals.CoverData.Temps.LocalGroupLevel(I))) & coverGlobals.CoverData.Temps.LocalGroupList(I))
            End If
        Next

    End Sub

#End Region

    ''' <summary>
    ''' Sizes the form to its content, then copies the live axis values and OldPlot's title into the
    ''' boxes and lists NewPlot's series.
    ''' </summary>
    Private Sub coverPlot_Properties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Integer
        Dim MaxY, MaxX As Long
        Dim StatBarExists As Boolean = False
        Dim StatBar As StatusBar = Nothing
        Dim ProgBarExists As Boolean = False
        Dim ProgBar As ProgressBar = Nothing
        Dim ToolBarExists As Boolean = False
        Dim ToolBar As ToolBar = Nothing
        Dim MenusExist As Boolean = False
        Dim Menu As System.Windows.Forms.MainMenu = Nothing
        MaxY = 0
        MaxX = 0
        ' Status bars, progress bars, tool bars and main menus are left out of the extent, as is
        ' the control named Menu_line; every other control pushes MaxX and MaxY out to its right
        ' and bottom edge.
        For I = 0 To Me.Controls.Count - 1
            If Me.Controls(I).GetType().Name = "ProgressBar" Or Me.Controls(I).GetType().Name = "ToolBar" Or Me.Controls(I).GetType().Name = "StatusBar" Or Me.Controls(I).GetType().Name = "MainMenu" Then
                If Me.Controls(I).GetType().Name = "ProgressBar" Then
                    ProgBar = CType(Me.Controls(I), ProgressBar)
                    ProgBarExists = True
                End If
                If Me.Controls(I).GetType().Name = "StatusBar" Then
                    StatBar = CType(Me.Controls(I), StatusBar)
                    StatBarExists = True
                End If
                If Me.Controls(I).GetType().Name = "ToolBar" And Me.Controls(I).Name = "Main_ToolBar" Then
                    ToolBar = CType(Me.Controls(I), ToolBar)
                    ToolBarExists = True
                End If
                ' MenusExist follows the form's Menu property, but it is only looked at while one
                ' of the bar-type controls is being visited.
                If Not IsNothing(Me.Menu) Then
                    MenusExist = True
                End If
            Else
                If Me.Controls(I).Name <> "Menu_line" Then
                    If (MaxY < (Me.Controls(I).Top + Me.Controls(I).Height)) Then
                        MaxY = Me.Controls(I).Top + Me.Controls(I).Height
                    End If
                    If (MaxX < (Me.Controls(I).Left + Me.Controls(I).Width)) Then
                        MaxX = Me.Controls(I).Left + Me.Controls(I).Width
                    End If
                End If
            End If
        Next
        ' The margins are fixed. With the lowest control ending at 400 and the rightmost at 500,
        ' the form becomes 445 high and 530 wide, plus 12 in height when a menu was found, plus
        ' the status bar's height, and 10 less in width for a FixedSingle border.
        Me.Height = CInt(MaxY + 45)
        If MenusExist = True Then Me.Height = Me.Height + 12
        If Not IsNothing(StatBar) Then
            Me.Height = Me.Height + StatBar.Height
        End If
        Me.Width = CInt(MaxX + 20 + 10)
        If Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10

#Region "Axis Definition"
        XMin.Text = LocalX.StartValue
        XMax.Text = LocalX.EndValue
        YMin.Text = LocalY.StartValue
        YMax.Text = LocalY.EndValue
        XMajor.Text = LocalX.MajorDivision
        YMajor.Text = LocalY.MajorDivision
        SecYMin.Text = LocalY2.StartValue
        SecYMax.Text = LocalY2.EndValue
        SecYMajor.Text = LocalY2.MajorDivision
        PlotTitle.Text = OldPlot.PlotTitle
        Dim YMinValue, YMaxValue, SecYMinValue, SecYMaxValue, YMajorValue As Single
        Dim plabel As String
        ' These parses read back the numbers just copied from the axes into the boxes.
        YMinValue = CSng(YMin.Text)
        YMaxValue = CSng(YMax.Text)
        SecYMinValue = CSng(SecYMin.Text)
        SecYMaxValue = CSng(SecYMax.Text)
        YMajorValue = CSng(YMajor.Text)
        ' The secondary division is derived so its ticks line up with the primary ones. For
        ' example, Y 0..100 by 20 gives 5 divisions, so SecY 0..500 gets a division of 500/5 =
        ' 100. SecYMajor is disabled in the designer, so it is only ever set here and in
        ' YMajor_Validated.
        If YMajorValue <> 0 And YMaxValue <> YMinValue Then SecYMajor.Text = Format((SecYMaxValue - SecYMinValue) / ((YMaxValue - YMinValue) / YMajorValue), "0.0####")

        ' Load the plot series list box
        lstSeries.Items.Clear()
        ' Each series becomes one line of eight ' | '-separated fields: kind, data type code,
        ' source, Yes/No, color, line type, Pri/Sec, label. AddSeries_Click builds the same
        ' layout, lstSeries_SelectedIndexChanged reads it into the controls, and Apply_Click
        ' splits it back, so changing the field order means changing all of them and any saved
        ' .cpl files.
        With NewPlot
            For I = 0 To .Series.GetUpperBound(0)
                plabel = .Series(I).NodeSubGroup                                    ' Node/Group
                plabel = plabel & " | " & .Series(I).DataType                       ' Data Type
                plabel = plabel & " | " & .Series(I).Source                         ' Radio Button
                plabel = plabel & " | " & IIf(.Series(I).Visible, "Yes", "No")      ' Displayed?
                plabel = plabel & " | " & .Series(I).LineColor                      ' Color
                plabel = plabel & " | " & .Series(I).LineType                       ' Line Type
                plabel = plabel & " | " & IIf(.Series(I).PlotOnSecAxis, "Sec", "Pri")  ' Axis
                plabel = plabel & " | " & .Series(I).Label                          ' Label
                lstSeries.Items.Add(plabel)
            Next
        End With
#End Region

    End Sub

    ''' <summary>
    ''' Commits the dialog: reads the axis boxes into the live axes, copies them and the series list
    ''' into OldPlot, regenerates the plot data and closes.
    ''' </summary>
    Private Sub Apply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Apply.Click

        ' Get the Axis Dimensions from the form
        If Not IsNumeric(XMin.Text) Then
            ' Non-numeric bounds take a fallback of -99999 for a start and 99999 for an end; a
            ' non-numeric division leaves the axis's current division unchanged.
            LocalX.StartValue = -99999
        Else
            LocalX.StartValue = CSng(XMin.Text)
        End If
        If Not IsNumeric(XMax.Text) Then
            LocalX.EndValue = 99999
        Else
            LocalX.EndValue = CSng(XMax.Text)
        End If
        If Not IsNumeric(YMin.Text) Then
            LocalY.StartValue = -99999
        Else
            LocalY.StartValue = CSng(YMin.Text)
        End If
        If Not IsNumeric(YMax.Text) Then
            LocalY.EndValue = 99999
        Else
            LocalY.EndValue = CSng(YMax.Text)
        End If
        If IsNumeric(XMajor.Text) Then LocalX.MajorDivision = CSng(XMajor.Text)
        If IsNumeric(YMajor.Text) Then LocalY.MajorDivision = CSng(YMajor.Text)
        If Not IsNumeric(SecYMin.Text) Then
            LocalY2.StartValue = 99999
        Else
            LocalY2.StartValue = CSng(SecYMin.Text)
        End If
        If Not IsNumeric(SecYMax.Text) Then
            LocalY2.EndValue = 99999
        Else
            LocalY2.EndValue = CSng(SecYMax.Text)
        End If

        If IsNumeric(SecYMajor.Text) Then LocalY2.MajorDivision = CSng(SecYMajor.Text)
        ' This block runs after the fallbacks, so when autoscale is ticked or either bound fails
        ' Common.IsNumericPlus, start, end and division are all set to zero and any fallback or
        ' typed value is discarded.
        If AutoScaleX.Checked = True Or Not Common.IsNumericPlus(XMin.Text) Or Not Common.IsNumericPlus(XMax.Text) Then
            LocalX.StartValue = 0
            LocalX.EndValue = 0
            LocalX.MajorDivision = 0
        End If
        If AutoScaleY.Checked = True Or Not Common.IsNumericPlus(YMin.Text) Or Not Common.IsNumericPlus(YMax.Text) Then
            LocalY.StartValue = 0
            LocalY.EndValue = 0
            LocalY.MajorDivision = 0
        End If
        If AutoScaleSecY.Checked = True Or Not Common.IsNumericPlus(SecYMin.Text) Or Not Common.IsNumericPlus(SecYMax.Text) Then
            LocalY2.StartValue = 0
            LocalY2.EndValue = 0
            LocalY2.MajorDivision = 0
        End If
        ' Save the changes in the Plot Object
        OldPlot.XAxis = LocalX.Clone()
        ' Clones are stored, so OldPlot does not share axis objects with this form's Local fields.
        OldPlot.YAxis = LocalY.Clone()
        OldPlot.YSecAxis = LocalY2.Clone()
        ' The series array is rebuilt from scratch to match the list; an empty list gives ReDim
        ' with -1, an empty array.
        ReDim OldPlot.Series(lstSeries.Items.Count - 1)
        Dim I As Int32
        Dim Parts() As String
        For I = 0 To lstSeries.Items.Count - 1
            OldPlot.Series(I) = New Plotting.PlotSeries
            ' Splitting on the bar leaves the spaces of ' | ' around each part, hence the Trim
            ' calls. Source drops only the one leading space with Substring(1) and then trailing
            ' spaces, so ' 10->20 ' becomes '10->20'. Visible is True only for exactly 'Yes', and
            ' any axis text other than 'Pri' plots on the secondary axis.
            Parts = lstSeries.Items(I).ToString.Split("|"c)
            OldPlot.Series(I).NodeSubGroup = Parts(0).Trim
            OldPlot.Series(I).DataType = Parts(1).Trim
            OldPlot.Series(I).Source = RTrim(Parts(2).Substring(1))
            OldPlot.Series(I).Visible = CBool(IIf(Parts(3).Trim = "Yes", True, False))
            OldPlot.Series(I).LineColor = Parts(4).Trim
            OldPlot.Series(I).LineType = Parts(5).Trim
            OldPlot.Series(I).PlotOnSecAxis = CBool(IIf(Parts(6).Trim = "Pri", False, True))
            OldPlot.Series(I).Label = Parts(7).Trim
        Next
        OldPlot.PlotTitle = PlotTitle.Text

        ' Generate the plot data
        OldPlot.GeneratePlotData(0.001!, "Type then Heat")

        ' Update the x1 and x2 fields on the coverForm
        coverGlobals.CoverForm.PlotX1 = LocalX.StartValue
        ' The main form's X range mirrors the committed X bounds, and both become zero when X is
        ' autoscaled. DefinePlotAxes likewise receives zeros for any autoscaled axis.
        coverGlobals.CoverForm.PlotX2 = LocalX.EndValue
        OldPlot.DefinePlotAxes(LocalX.StartValue, LocalX.EndValue, LocalY.StartValue, LocalY.EndValue, LocalY2.StartValue, LocalY2.EndValue, LocalX.MajorDivision, LocalY.MajorDivision)
        Close()

    End Sub

    ''' <summary>
    ''' Closes without writing anything; until Apply, changes exist only in the text boxes and
    ''' lstSeries.
    ''' </summary>
    Private Sub Cancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs when YMajor is validated and recomputes the secondary division with
    ''' the same formula as Load. Non-numeric fields take ±99999, and the recompute is skipped when
    ''' any bound is at its fallback.
    ''' </summary>
    Private Sub YMajor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles YMajor.Validated
        Dim YMinValue, YMaxValue, SecYMinValue, SecYMaxValue, YMajorValue As Single
        If IsNumeric(YMin.Text) Then
            YMinValue = CSng(YMin.Text)
        Else
            YMinValue = CSng(-99999)
        End If
        If IsNumeric(YMax.Text) Then
            YMaxValue = CSng(YMax.Text)
        Else
            YMaxValue = 99999
        End If
        If IsNumeric(SecYMin.Text) Then
            SecYMinValue = CSng(SecYMin.Text)
        Else
            SecYMinValue = CSng(-99999)
        End If
        If IsNumeric(SecYMax.Text) Then
            SecYMaxValue = CSng(SecYMax.Text)
        Else
            SecYMaxValue = 99999
        End If
        ' A bound typed as exactly 99999 or -99999 cannot be told from the fallback, so it also
        ' skips the recompute. For example, Y 0..50 by 10 with SecY 0..200 gives 200/(50/10),
        ' shown as 40.0.
        If YMaxValue <> 99999 And YMinValue <> -99999 And SecYMaxValue <> 99999 And SecYMinValue <> -99999 And IsNumeric(YMajor.Text) Then

            YMajorValue = CSng(YMajor.Text)
            SecYMajor.Text = Format((SecYMaxValue - SecYMinValue) / ((YMaxValue - YMinValue) / YMajorValue), "0.0####")

        End If

    End Sub

    ''' <summary>
    ''' The four heat-flow types are measured between two entities, so only they enable the second
    ''' (J) selectors and their label.
    ''' </summary>
    Private Sub cmbDataType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbDataType.SelectedIndexChanged

        If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then
            lblNodeGroupJ.Enabled = True
            cmbNodeJ.Enabled = True
            cmbSubmodelJ.Enabled = True
            cmbGroupJ.Enabled = True
        Else
            lblNodeGroupJ.Enabled = False
            cmbNodeJ.Enabled = False
            cmbSubmodelJ.Enabled = False
            cmbGroupJ.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' One handler serves the three mode buttons, telling them apart by the sender's Name through
    ''' late binding. It shows the I/J selector pair for the chosen mode and refills cmbDataType.
    ''' Node mode offers no Min or Max Temperature, submodel mode offers no Backload or Eq Sink, and
    ''' group mode offers every type whose flag is set.
    ''' </summary>
    Private Sub rdoNodeSubmodelGroup_Click(sender As Object, e As EventArgs) Handles rdoNode.Click, rdoSubmodel.Click, rdoGroup.Click

        If sender.name = "rdoNode" Then
            cmbNodeI.Visible = True
            cmbNodeJ.Visible = True
            cmbSubmodelI.Visible = False
            cmbSubmodelJ.Visible = False
            cmbGroupI.Visible = False
            cmbGroupJ.Visible = False
            With cmbDataType
                .Items.Clear()
                If IncludeTemps Then .Items.Add("Temperature")
                If IncludeHeats Then .Items.Add("Heat Load")
                If IncludeEnvHeats Then .Items.Add("Env Heat Load")
                If IncludeCaps Then .Items.Add("Capacitance")
                If IncludeBLs Then .Items.Add("Backload")
                If IncludeSinks Then .Items.Add("Eq Sink")
                If IncludeHeatFlows Then
                    .Items.Add("Heat Flow")
                    .Items.Add("Lin Heat Flow")
                    .Items.Add("Rad Heat Flow")
                    .Items.Add("Rdk Heat Flow")
                End If
            End With
        ElseIf sender.name = "rdoSubmodel" Then
            cmbNodeI.Visible = False
            cmbNodeJ.Visible = False
            cmbSubmodelI.Visible = True
            cmbSubmodelJ.Visible = True
            cmbGroupI.Visible = False
            cmbGroupJ.Visible = False
            With cmbDataType
                .Items.Clear()
                If IncludeTemps Then .Items.Add("Temperature")
                If IncludeTemps Then .Items.Add("Min Temperature")
                If IncludeTemps Then .Items.Add("Max Temperature")
                If IncludeHeats Then .Items.Add("Heat Load")
                If IncludeEnvHeats Then .Items.Add("Env Heat Load")
                If IncludeCaps Then .Items.Add("Capacitance")
                If IncludeHeatFlows Then
                    .Items.Add("Heat Flow")
                    .Items.Add("Lin Heat Flow")
                    .Items.Add("Rad Heat Flow")
                    .Items.Add("Rdk Heat Flow")
                End If
            End With
        ElseIf sender.name = "rdoGroup" Then
            cmbNodeI.Visible = False
            cmbNodeJ.Visible = False
            cmbSubmodelI.Visible = False
            cmbSubmodelJ.Visible = False
            cmbGroupI.Visible = True
            cmbGroupJ.Visible = True
            With cmbDataType
                .Items.Clear()
                If IncludeTemps Then .Items.Add("Temperature")
                If IncludeTemps Then .Items.Add("Min Temperature")
                If IncludeTemps Then .Items.Add("Max Temperature")
                If IncludeHeats Then .Items.Add("Heat Load")
                If IncludeEnvHeats Then .Items.Add("Env Heat Load")
                If IncludeCaps Then .Items.Add("Capacitance")
                If IncludeBLs Then .Items.Add("Backload")
                If IncludeSinks Then .Items.Add("Eq Sink")
                If IncludeHeatFlows Then
                    .Items.Add("Heat Flow")
                    .Items.Add("Lin Heat Flow")
                    .Items.Add("Rad Heat Flow")
                    .Items.Add("Rdk Heat Flow")
                End If
            End With
        End If

    End Sub
    ''' <summary>
    ''' Stacks the submodel and group selectors exactly on top of the node selectors, so whichever
    ''' pair the mode makes visible appears in the same place.
    ''' </summary>
    Private Sub coverPlotBuilder_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        cmbSubmodelI.Left = cmbNodeI.Left
        cmbSubmodelJ.Left = cmbNodeJ.Left
        cmbGroupI.Left = cmbNodeI.Left
        cmbGroupJ.Left = cmbNodeJ.Left
        cmbSubmodelI.Top = cmbNodeI.Top
        cmbSubmodelJ.Top = cmbNodeJ.Top
        cmbGroupI.Top = cmbNodeI.Top
        cmbGroupJ.Top = cmbNodeJ.Top


    End Sub

    ''' <summary>
    ''' Serves both Add and Modify. It builds one series line from the controls in the layout Load
    ''' uses, then either appends it or, for Modify, replaces the selected line; Modify does nothing
    ''' when no line is selected.
    ''' </summary>
    Private Sub AddSeries_Click(sender As Object, e As EventArgs) Handles AddSeries.Click, ModifySeries.Click
        Dim Def As String
        If rdoNode.Checked Then
            Def = "Nod | "
        ElseIf rdoSubmodel.Checked Then
            Def = "Sub | "
        Else
            Def = "Grp | "
        End If

        ' Display names map to the short codes stored in the line, and
        ' lstSeries_SelectedIndexChanged maps them back.
        Select Case cmbDataType.Text
            Case "Temperature"
                Def = Def & "Temp"
            Case "Max Temperature"
                Def = Def & "Tmax"
            Case "Min Temperature"
                Def = Def & "Tmin"
            Case "Heat Load"
                Def = Def & "Heat"
            Case "Env Heat Load"
                Def = Def & "Env"
            Case "Capacitance"
                Def = Def & "Cap"
            Case "Backload"
                Def = Def & "BL"
            Case "Eq Sink"
                Def = Def & "Snk"
            Case "Heat Flow"
                Def = Def & "HF"
            Case "Lin Heat Flow"
                Def = Def & "HFL"
            Case "Rad Heat Flow"
                Def = Def & "HFR"
            Case "Rdk Heat Flow"
                Def = Def & "HFK"
        End Select
        ' For heat flows the source is written as I->J. For example, node mode with Heat Flow, I
        ' '10' and J '20' gives 'Nod | HF | 10->20 | ...'.
        If rdoNode.Checked Then
            Def = Def & " | " & cmbNodeI.Text
            If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then
                Def = Def & "->" & cmbNodeJ.Text
            End If
        ElseIf rdoSubmodel.Checked Then
            Def = Def & " | " & cmbSubmodelI.Text
            If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then
                Def = Def & "->" & cmbSubmodelJ.Text
            End If
        ElseIf rdoGroup.Checked Then
            Def = Def & " | " & cmbGroupI.Text
            If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then
                Def = Def & "->" & cmbGroupJ.Text
            End If
        End If


        ' The remaining fields are copied as typed. Apply later reads field 3 as Yes/No and field
        ' 6 as Pri/Sec.
        Def = Def & " | " & cmbDisplay.Text

        Def = Def & " | " & cmbColor.Text
        Def = Def & " | " & cmbLineType.Text
        Def = Def & " | " & cmbAxis.Text
        Def = Def & " | " & txtLabel.Text
        If CType(sender, Control).Name = "AddSeries" Then
            lstSeries.Items.Add(Def)
        ElseIf CType(sender, Control).Name = "ModifySeries" Then
            If lstSeries.SelectedIndex <> -1 Then lstSeries.Items(lstSeries.SelectedIndex) = Def
        End If

    End Sub

    Private Sub DeleteSeries_Click(sender As Object, e As EventArgs) Handles DeleteSeries.Click

        ' With no selection, nothing is removed.
        If lstSeries.SelectedIndex <> -1 Then lstSeries.Items.RemoveAt(lstSeries.SelectedIndex)

    End Sub

    ''' <summary>
    ''' Alt+Up and Alt+Down swap the selected line with its neighbour, which changes the order in
    ''' which Apply creates the series. The first line cannot move up and the last cannot move down.
    ''' Delete removes the selected line.
    ''' </summary>
    Private Sub lstSeries_KeyUp(sender As Object, e As KeyEventArgs) Handles lstSeries.KeyUp

        Dim TempVal As String
        If e.KeyCode = Keys.Up And e.Alt Then
            If lstSeries.SelectedIndex > 0 Then
                TempVal = lstSeries.Items(lstSeries.SelectedIndex - 1)
                lstSeries.Items(lstSeries.SelectedIndex - 1) = lstSeries.Items(lstSeries.SelectedIndex)
                lstSeries.Items(lstSeries.SelectedIndex) = TempVal
            End If
        ElseIf e.KeyCode = Keys.Down And e.Alt Then
            If lstSeries.SelectedIndex <> -1 And lstSeries.SelectedIndex <> lstSeries.Items.Count - 1 Then
                TempVal = lstSeries.Items(lstSeries.SelectedIndex + 1)
                lstSeries.Items(lstSeries.SelectedIndex + 1) = lstSeries.Items(lstSeries.SelectedIndex)
                lstSeries.Items(lstSeries.SelectedIndex) = TempVal
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            If lstSeries.SelectedIndex <> -1 Then lstSeries.Items.RemoveAt(lstSeries.SelectedIndex)
        End If

    End Sub

    Private Sub cmbGroupI_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbGroupI.SelectedIndexChanged

        cmbGroupJ.Text = ""
        cmbGroupJ.Items.Clear()
        Dim I As Int32
        For I = 0 To lstGroupList.Items.Count - 1
            If cmbGroupI.Text.Length - cmbGroupI.Text.Trim.Length = CType(lstGroupList.Items(I), String).Length - CType(lstGroupList.Items(I), String).Trim.Length Then
                If lstGroupList.Items(I) <> cmbGroupI.Text Then
                    cmbGroupJ.Items.Add(lstGroupList.Items(I))
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Loads the selected line back into the controls so it can be edited and written back with
    ''' Modify.
    ''' </summary>
    Private Sub lstSeries_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSeries.SelectedIndexChanged
        If lstSeries.SelectedIndex = -1 Then Exit Sub
        Dim Ndx As Int32
        Dim Parts() As String
        Dim tstring As String = lstSeries.Items(lstSeries.SelectedIndex)
        ' Collapsing ' | ' to '|' removes the padding before the line is split, so the parts need
        ' no trimming.
        tstring = tstring.Replace(" | ", "|")
        Parts = Common.ParseString(tstring, "|", Ndx, False)

        ' Setting Checked does not raise Click, so the selector visibility from
        ' rdoNodeSubmodelGroup_Click is repeated here. cmbDataType's item list is left as it is.
        Select Case Parts(0)
            Case "Nod"
                Me.rdoNode.Checked = True
                cmbNodeI.Visible = True
                cmbNodeJ.Visible = True
                cmbSubmodelI.Visible = False
                cmbSubmodelJ.Visible = False
                cmbGroupI.Visible = False
                cmbGroupJ.Visible = False
            Case "Sub"
                Me.rdoSubmodel.Checked = True
                cmbNodeI.Visible = False
                cmbNodeJ.Visible = False
                cmbSubmodelI.Visible = True
                cmbSubmodelJ.Visible = True
                cmbGroupI.Visible = False
                cmbGroupJ.Visible = False
            Case "Grp"
                Me.rdoGroup.Checked = True
                cmbNodeI.Visible = False
                cmbNodeJ.Visible = False
                cmbSubmodelI.Visible = False
                cmbSubmodelJ.Visible = False
                cmbGroupI.Visible = True
                cmbGroupJ.Visible = True
        End Select

        ' The J selectors start disabled, and only the heat-flow codes turn them back on. The
        ' one-letter codes T, Q and C are accepted alongside the codes AddSeries_Click writes.
        cmbNodeJ.Enabled = False
        cmbSubmodelJ.Enabled = False
        cmbGroupJ.Enabled = False
        Select Case Parts(1)
            Case "T", "Temp"
                cmbDataType.Text = "Temperature"
            Case "Tmin"
                cmbDataType.Text = "Min Temperature"
            Case "Tmax"
                cmbDataType.Text = "Max Temperature"
            Case "Q", "Heat"
                cmbDataType.Text = "Heat Load"
            Case "C", "Cap"
                cmbDataType.Text = "Capacitance"
            Case "Env"
                cmbDataType.Text = "Env Heat Load"
            Case "BL"
                cmbDataType.Text = "Backload"
            Case "Snk"
                cmbDataType.Text = "Eq Sink"
            Case "HF"
                cmbDataType.Text = "Heat Flow"
                cmbNodeJ.Enabled = True
                cmbSubmodelJ.Enabled = True
                cmbGroupJ.Enabled = True
            Case "HFL"
                cmbDataType.Text = "Lin Heat Flow"
                cmbNodeJ.Enabled = True
                cmbSubmodelJ.Enabled = True
                cmbGroupJ.Enabled = True
            Case "HFR"
                cmbDataType.Text = "Rad Heat Flow"
                cmbNodeJ.Enabled = True
                cmbSubmodelJ.Enabled = True
                cmbGroupJ.Enabled = True
            Case "HFK"
                cmbDataType.Text = "Rdk Heat Flow"
                cmbNodeJ.Enabled = True
                cmbSubmodelJ.Enabled = True
                cmbGroupJ.Enabled = True
        End Select

        If Parts(2).IndexOf("->") = -1 Then
            Select Case Parts(0)
                Case "Nod"
                    cmbNodeI.Text = Parts(2)
                Case "Sub"
                    cmbSubmodelI.Text = Parts(2)
                Case "Grp"
                    cmbGroupI.Text = Parts(2)
            End Select
        Else
            tstring = Parts(2).Substring(0, Parts(2).IndexOf("->"))
            Select Case Parts(0)
                Case "Nod"
                    cmbNodeI.Text = tstring
                Case "Sub"
                    cmbSubmodelI.Text = tstring
                Case "Grp"
                    cmbGroupI.Text = tstring

            End Select
            tstring = Parts(2).Substring(Parts(2).IndexOf("->") + 2)
            Select Case Parts(0)
                Case "Nod"
                    cmbNodeJ.Text = tstring
                Case "Sub"
                    cmbSubmodelJ.Text = tstring
                Case "Grp"
                    cmbGroupJ.Text = tstring
            End Select

        End If

        cmbDisplay.Text = Parts(3)
        cmbColor.Text = Parts(4)
        cmbLineType.Text = Parts(5)
        cmbAxis.Text = Parts(6)
        txtLabel.Text = Parts(7)


    End Sub

    ''' <summary>
    ''' Writes the plot file: the title, then one 'min,max,major' line each for X, primary Y and
    ''' secondary Y, taken from the boxes as typed, then every series line verbatim. A cancelled
    ''' dialog leaves FileName empty and nothing is written. An empty series list is refused only
    ''' after a file has been chosen.
    ''' </summary>
    Private Sub SaveSeries_Click(sender As Object, e As EventArgs) Handles SaveSeries.Click
        Dim I As Int32
        With FileSave
            .FileName = ""
            .Filter = "Cover Plot Files (*.cpl)|*.cpl"
            .Title = "Please Select COVeR Plot File"
            ' Both file dialogs start in the session's preferred output folder.
            .InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
            .FilterIndex = 2
            .ShowDialog()
            If .FileName = "" Then Exit Sub
            If lstSeries.Items.Count = 0 Then
                MsgBox("No series defined...no file saved")
                Exit Sub
            End If
            Dim SW As Common.StreamWriterPlus
            SW = New Common.StreamWriterPlus(.FileName, False)
            SW.WriteLine(PlotTitle.Text)
            SW.WriteLine(XMin.Text & "," & XMax.Text & "," & XMajor.Text)
            SW.WriteLine(YMin.Text & "," & YMax.Text & "," & YMajor.Text)
            SW.WriteLine(SecYMin.Text & "," & SecYMax.Text & "," & SecYMajor.Text)
            For I = 0 To lstSeries.Items.Count - 1
                SW.WriteLine(lstSeries.Items(I))
            Next
            SW.Close()

        End With

    End Sub

    ''' <summary>
    ''' Reads back the layout SaveSeries_Click writes. The series list is cleared before any line is
    ''' read, and the Finally closes the reader even if a step throws.
    ''' </summary>
    Private Sub LoadSeries_Click(sender As Object, e As EventArgs) Handles LoadSeries.Click

        Dim I As Int32
        Dim TempVals() As String

        With FileOpen
            .FileName = ""
            .Filter = "Cover Plot Files (*.cpl)|*.cpl"
            .Title = "Please Select COVeR Plot File"
            .InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
            .FilterIndex = 2
            .ShowDialog()
            If .FileName = "" Then Exit Sub
            ' A chosen name that does not exist ends the load before the list is cleared.
            If Not FileIO.FileSystem.FileExists(.FileName) Then Exit Sub

            lstSeries.Items.Clear()
            Dim SR As Common.StreamReaderPlus
            SR = New Common.StreamReaderPlus(.FileName)
            Try
            If Not SR.EndOfStream Then
                PlotTitle.Text = SR.ReadLine.Trim
            End If

            If Not SR.EndOfStream Then
                TempVals = SR.ReadLine.Trim.Split(","c)
            End If
            ' A wrong value count only shows a message. The three fields are assigned from
            ' whatever was split when at least three values are present.
            If IsNothing(TempVals) OrElse Not TempVals.GetUpperBound(0) = 2 Then
                MsgBox("Error reading axis for Cover Plot: 3 values not found")
            End If
            If Not IsNothing(TempVals) AndAlso TempVals.GetUpperBound(0) >= 2 Then
                XMin.Text = TempVals(0)
                XMax.Text = TempVals(1)
                XMajor.Text = TempVals(2)
            End If
            ' If the file ends before an axis line, TempVals keeps the previous line's values. A
            ' file with only a title and an X line therefore fills Y and secondary Y with the X
            ' values as well.
            If Not SR.EndOfStream Then
                TempVals = SR.ReadLine.Trim.Split(","c)
            End If
            If IsNothing(TempVals) OrElse Not TempVals.GetUpperBound(0) = 2 Then
                MsgBox("Error reading axis for Cover Plot: 3 values not found")
            End If
            If Not IsNothing(TempVals) AndAlso TempVals.GetUpperBound(0) >= 2 Then
                YMin.Text = TempVals(0)
                YMax.Text = TempVals(1)
                YMajor.Text = TempVals(2)
            End If
            If Not SR.EndOfStream Then
                TempVals = SR.ReadLine.Trim.Split(","c)
            End If
            If IsNothing(TempVals) OrElse Not TempVals.GetUpperBound(0) = 2 Then
                MsgBox("Error reading axis for Cover Plot: 3 values not found")
            End If
            If Not IsNothing(TempVals) AndAlso TempVals.GetUpperBound(0) >= 2 Then
                SecYMin.Text = TempVals(0)
                SecYMax.Text = TempVals(1)
                SecYMajor.Text = TempVals(2)
            End If

            ' Every remaining line becomes a series line without checks, blank ones included; they
            ' are only parsed later, on selection or by Apply.
            Do While Not SR.EndOfStream
                lstSeries.Items.Add(SR.ReadLine)
            Loop
            Finally
                SR.Close()
            End Try
        End With

    End Sub
End Class
End Namespace
