' A Windows Forms dialog for building a list of plot series, each stored as one pipe-delimited
' text line in lstSeries. The user picks an entity kind with a radio button, which rebuilds the
' data type list from the Include flags. Choosing a heat flow type enables the second (J) endpoint
' combos. AddSeries_Click encodes the controls into a line, and lstSeries_SelectedIndexChanged
' decodes the selected line back into the same controls, so both must agree on field order and
' codes. SaveSeries_Click and LoadSeries_Click move those lines to and from a .cpl file unchanged.
Namespace TARP
Public Class coverPlotBuilder

    ''' <summary>
    ''' Each flag decides whether its data type entries go into cmbDataType. They are read only when
    ''' a kind radio button is clicked, so a change takes effect at the next click.
    ''' </summary>
    Public IncludeTemps As Boolean = True
    Public IncludeHeats As Boolean = True
    Public IncludeCaps As Boolean = True
    Public IncludeEnvHeats As Boolean = True
    Public IncludeBLs As Boolean = True
    Public IncludeSinks As Boolean = True
    Public IncludeHeatFlows As Boolean = True

    Private Sub cmbDataType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDataType.SelectedIndexChanged
        ' Only the four heat flow types have a second endpoint, so only they enable the J
        ' controls. These display names must match the names rdoNodeSubmodelGroup_Click adds and
        ' the names AddSeries_Click maps to codes.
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
    ''' One handler serves all three radio buttons and tells them apart by the late-bound
    ''' sender.name. It shows the I/J pair for the chosen kind and rebuilds cmbDataType from
    ''' scratch. With every flag True, the node list has ten entries, the submodel list has ten and
    ''' the group list has twelve.
    ''' </summary>
    Private Sub rdoNodeSubmodelGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdoNode.Click, rdoSubmodel.Click, rdoGroup.Click
        If sender.name = "rdoNode" Then
            cmbNodeI.Visible = True
            cmbNodeJ.Visible = True
            cmbSubmodelI.Visible = False
            cmbSubmodelJ.Visible = False
            cmbGroupI.Visible = False
            cmbGroupJ.Visible = False

            ' The node kind offers no Min or Max Temperature.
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
            ' The submodel kind adds Min and Max Temperature but offers no Backload or Eq Sink.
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
            ' The group kind offers every data type.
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
    ''' The submodel and group combos are moved onto the node combos' position, so the three pairs
    ''' overlap and only the visibility set by the radio handlers decides which pair the user sees.
    ''' </summary>
    Private Sub coverPlotBuilder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    ''' Builds "Kind | Code | I[-&gt;J] | Display | Color | LineType | Axis | Label". For example,
    ''' node kind, Heat Flow, I "10", J "20" and the remaining fields Line, Red, Solid, Left, Tin
    ''' gives "Nod | HF | 10-&gt;20 | Line | Red | Solid | Left | Tin". Add and Modify share this
    ''' encoding.
    ''' </summary>
    Private Sub AddSeries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSeries.Click, ModifySeries.Click
        Dim Series As String
        If rdoNode.Checked = True Then
            Series = "Nod | "
        ElseIf rdoSubmodel.Checked = True Then
            Series = "Sub | "
        Else
            Series = "Grp | "
        End If

        ' A data type not listed here, such as empty text, appends nothing and leaves the code
        ' field empty.
        Select Case cmbDataType.Text
            Case "Temperature"
                Series &= "T"
            Case "Max Temperature"
                Series &= "Tmax"
            Case "Min Temperature"
                Series &= "Tmin"
            Case "Heat Load"
                Series &= "Q"
            Case "Env Heat Load"
                Series &= "Env"
            Case "Capacitance"
                Series &= "C"
            Case "Backload"
                Series &= "BL"
            Case "Eq Sink"
                Series &= "Snk"
            Case "Heat Flow"
                Series &= "HF"
            Case "Lin Heat Flow"
                Series &= "HFL"
            Case "Rad Heat Flow"
                Series &= "HFR"
            Case "Rdk Heat Flow"
                Series &= "HFK"
        End Select
        ' The "->" and J name are appended only for heat flow types. The decoder splits the
        ' endpoint field at the first "->".
        If rdoNode.Checked = True Then
            Series &= " | " & cmbNodeI.Text
            If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then Series &= "->" & cmbNodeJ.Text
        ElseIf rdoSubmodel.Checked = True Then
            Series &= " | " & cmbSubmodelI.Text
            If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then Series &= "->" & cmbSubmodelJ.Text
        ElseIf rdoGroup.Checked = True Then
            Series &= " | " & cmbGroupI.Text
            If cmbDataType.Text = "Heat Flow" Or cmbDataType.Text = "Lin Heat Flow" Or cmbDataType.Text = "Rad Heat Flow" Or cmbDataType.Text = "Rdk Heat Flow" Then Series &= "->" & cmbGroupJ.Text
        End If
        ' The order of these five fields must match Pieces(3) through Pieces(7) in
        ' lstSeries_SelectedIndexChanged.
        Series &= " | " & cmbDisplay.Text
        Series &= " | " & cmbColor.Text
        Series &= " | " & cmbLineType.Text
        Series &= " | " & cmbAxis.Text
        Series &= " | " & txtLabel.Text
        ' The sender name decides between appending and replacing. Modify with no selected entry
        ' does nothing.
        If sender.name = "AddSeries" Then
            lstSeries.Items.Add(Series)
        ElseIf sender.name = "ModifySeries" Then
            If lstSeries.SelectedIndex <> -1 Then
                lstSeries.Items(lstSeries.SelectedIndex) = Series
            End If
        End If

    End Sub

    Private Sub DeleteSeries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteSeries.Click
        ' SelectedIndex is -1 when nothing is selected, and then nothing is removed.
        If lstSeries.SelectedIndex <> -1 Then
            lstSeries.Items.RemoveAt(lstSeries.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Alt+Up or Alt+Down swaps the selected entry with its neighbour, and Delete removes it
    ''' without confirmation.
    ''' </summary>
    Private Sub lstSeries_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstSeries.KeyUp
        Dim temp As String
        If lstSeries.SelectedIndex = -1 Then Exit Sub
        If e.KeyCode = Keys.Up And e.Alt Then
            ' The first-entry check for Up and the last-entry check for Down keep the neighbour
            ' index inside the list.
            If lstSeries.SelectedIndex <> 0 Then
                temp = lstSeries.Items(lstSeries.SelectedIndex - 1)
                lstSeries.Items(lstSeries.SelectedIndex - 1) = lstSeries.Items(lstSeries.SelectedIndex)
                lstSeries.Items(lstSeries.SelectedIndex) = temp
            End If
        ElseIf e.KeyCode = Keys.Down And e.Alt Then
            If lstSeries.SelectedIndex <> lstSeries.Items.Count - 1 Then
                temp = lstSeries.Items(lstSeries.SelectedIndex + 1)
                lstSeries.Items(lstSeries.SelectedIndex + 1) = lstSeries.Items(lstSeries.SelectedIndex)
                lstSeries.Items(lstSeries.SelectedIndex) = temp
            End If
        ElseIf e.KeyCode = Keys.Delete Then
            lstSeries.Items.RemoveAt(lstSeries.SelectedIndex)
        End If
    End Sub

    Private Sub cmbGroupI_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbGroupI.SelectedIndexChanged
        cmbGroupJ.Text = ""
        cmbGroupJ.Items.Clear()
        Dim i As Int32
        For i = 0 To lstGroupList.Items.Count - 1
            If cmbGroupI.Text.Length - cmbGroupI.Text.Trim.Length = lstGroupList.Items.Item(i).ToString.Length - lstGroupList.Items.Item(i).ToString.Trim.Length Then
                ' Both values are compared through late-bound Object comparison.
                If lstGroupList.Items(i) <> cmbGroupI.Text Then
                    cmbGroupJ.Items.Add(lstGroupList.Items(i))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Decodes the selected line back into the controls, the reverse of AddSeries_Click.
    ''' </summary>
    Private Sub lstSeries_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSeries.SelectedIndexChanged
        If lstSeries.SelectedIndex = -1 Then Exit Sub
        Dim SeriesData As String = lstSeries.Items(lstSeries.SelectedIndex)
        ' Collapsing " | " to "|" makes the separator a single character for ParseString. The
        ' pieces are then expected in the order AddSeries_Click writes them.
        SeriesData = SeriesData.Replace(" | ", "|")
        Dim CurrentPos As Int32
        Dim Pieces() As String = ParseString(SeriesData, "|", CurrentPos, False)

        'Node?
        Select Case Pieces(0)
            Case "Nod"
                ' Setting Checked in code does not raise the Click event that
                ' rdoNodeSubmodelGroup_Click handles, so visibility is set here by hand and the
                ' data type list is not rebuilt.
                rdoNode.Checked = True
                cmbNodeI.Visible = True
                cmbNodeJ.Visible = True
                cmbSubmodelI.Visible = False
                cmbSubmodelJ.Visible = False
                cmbGroupI.Visible = False
                cmbGroupJ.Visible = False
            Case "Sub"
                rdoSubmodel.Checked = True
                cmbNodeI.Visible = False
                cmbNodeJ.Visible = False
                cmbSubmodelI.Visible = True
                cmbSubmodelJ.Visible = True
                cmbGroupI.Visible = False
                cmbGroupJ.Visible = False
            Case "Grp"
                rdoGroup.Checked = True
                cmbNodeI.Visible = False
                cmbNodeJ.Visible = False
                cmbSubmodelI.Visible = False
                cmbSubmodelJ.Visible = False
                cmbGroupI.Visible = True
                cmbGroupJ.Visible = True
        End Select

        ' All J combos are disabled first and re-enabled only for the four heat flow codes,
        ' matching what cmbDataType_SelectedIndexChanged does for a user choice.
        cmbNodeJ.Enabled = False
        cmbSubmodelJ.Enabled = False
        cmbGroupJ.Enabled = False
        ' Each code maps back to the display name AddSeries_Click turned into that code.
        Select Case Pieces(1)
            Case "T"
                cmbDataType.Text = "Temperature"
            Case "Tmin"
                cmbDataType.Text = "Min Temperature"
            Case "Tmax"
                cmbDataType.Text = "Max Temperature"
            Case "Q"
                cmbDataType.Text = "Heat Load"
            Case "Env"
                cmbDataType.Text = "Env Heat Load"
            Case "C"
                cmbDataType.Text = "Capacitance"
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

        If Pieces(2).IndexOf("->") = -1 Then
            Select Case Pieces(0)
                Case "Nod"
                    cmbNodeI.Text = Pieces(2)
                Case "Sub"
                    cmbSubmodelI.Text = Pieces(2)
                Case "Grp"
                    cmbGroupI.Text = Pieces(2)
            End Select
        Else
            Dim Temp As String = Pieces(2).Substring(0, Pieces(2).IndexOf("->"))
            Select Case Pieces(0)
                Case "Nod"
                    cmbNodeI.Text = Temp
                Case "Sub"
                    cmbSubmodelI.Text = Temp
                Case "Grp"
                    cmbGroupI.Text = Temp
            End Select

            ' The J name starts two characters after the marker, so Substring(4) = "20".
            Temp = Pieces(2).Substring(Pieces(2).IndexOf("->") + 2)
            Select Case Pieces(0)
                Case "Nod"
                    cmbNodeJ.Text = Temp
                Case "Sub"
                    cmbSubmodelJ.Text = Temp
                Case "Grp"
                    cmbGroupJ.Text = Temp
            End Select
        End If

        ' Pieces 3 to 7 hold display, color, line type, axis and label, in the order
        ' AddSeries_Click appends them.
        cmbDisplay.Text = Pieces(3)
        cmbColor.Text = Pieces(4)
        cmbLineType.Text = Pieces(5)
        cmbAxis.Text = Pieces(6)
        txtLabel.Text = Pieces(7)
    End Sub

    ''' <summary>
    ''' An empty FileName after the dialog means the user cancelled. The empty-list check comes
    ''' after the dialog, so the user picks a file before learning that nothing will be saved.
    ''' </summary>
    Private Sub SaveSeries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveSeries.Click
        With FileSave
            .FileName = ""
            .Filter = "Cover Plot Files (*.cpl)|*.cpl"
            .Title = "Please Select COVeR Plot File"
            .InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
            .FilterIndex = 2
            .ShowDialog()
            If .FileName = "" Then Exit Sub
            If lstSeries.Items.Count = 0 Then
                MsgBox("No series defined...no file saved")
                Exit Sub
            End If
            ' Each list entry is written verbatim as one line, in the same format LoadSeries_Click
            ' reads back.
            Dim File As New StreamWriterPlus(.FileName)
            Dim i As Int32
            For i = 0 To lstSeries.Items.Count - 1
                File.WriteLine(lstSeries.Items(i))
            Next
            File.Close()
        End With
    End Sub

    ''' <summary>
    ''' The current list is cleared only after a file is chosen, so cancelling keeps the existing
    ''' series.
    ''' </summary>
    Private Sub LoadSeries_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadSeries.Click
        With FileOpen
            .FileName = ""
            .Filter = "Cover Plot Files (*.cpl)|*.cpl"
            .Title = "Please Select COVeR Plot File"
            .InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
            .FilterIndex = 2
            .ShowDialog()
            If .FileName = "" Then Exit Sub
            lstSeries.Items.Clear()
            Dim File As New StreamReaderPlus(.FileName)
            ' Lines are added as read, without checking. Each line is decoded only when it is
            ' selected in lstSeries.
            Do Until File.EndOfStream
                lstSeries.Items.Add(File.ReadLine)
            Loop

            File.Close()
        End With
    End Sub
End Class
End Namespace
