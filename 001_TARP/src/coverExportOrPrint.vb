Namespace TARP
''' <summary>
''' Asks where to output (Excel, printer, print preview or a text file), what (plot, plot data,
''' heat map, heat flows) and for which time steps, and writes the answers into the
''' OutputDocumentProperties it was given; Cancel sets its Canceled flag.
''' </summary>
Public Class coverExportOrPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set once in the constructor; OK_Click writes the answers into it and the FormClosing handler
    ''' sets Canceled on it, so the caller reads the results from the object it passed in.
    ''' </summary>
    Private OutputProperties As coverDataObject.OutputDocumentProperties
    ''' <summary>
    ''' Multi-row selection; OK_Click stores the positions of the selected rows, not their text, as
    ''' the time steps.
    ''' </summary>
    Friend WithEvents TimestepList As System.Windows.Forms.ListBox
    Friend WithEvents ToExcel As System.Windows.Forms.RadioButton
    Friend WithEvents ToPrinter As System.Windows.Forms.RadioButton
    Friend WithEvents ToPreview As System.Windows.Forms.RadioButton
    Friend WithEvents ToTextFile As System.Windows.Forms.RadioButton
    Friend WithEvents chkPlot As System.Windows.Forms.CheckBox
    Friend WithEvents chkPlotData As System.Windows.Forms.CheckBox
    Friend WithEvents chkHeatMap As System.Windows.Forms.CheckBox
    Friend WithEvents chkHeatFlows As System.Windows.Forms.CheckBox
    Friend WithEvents chkAppend As System.Windows.Forms.CheckBox
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents BrowseFile As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    Public Sub New(ByVal Properties As coverDataObject.OutputDocumentProperties)
        MyBase.New()
        InitializeComponent()
        OutputProperties = Properties
        With OutputProperties
            ' Any WhereToOutput value other than printer, preview or text file falls to Case Else
            ' and checks the Excel button.
            Select Case .WhereToOutput
                Case coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToPrinter : ToPrinter.Checked = True
                Case coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToPreview : ToPreview.Checked = True
                Case coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToTextFile : ToTextFile.Checked = True
                Case Else : ToExcel.Checked = True
            End Select
            chkPlot.Checked = .OutputPlot
            chkPlotData.Checked = .OutputPlotData
            chkHeatMap.Checked = .OutputHeatMap
            chkHeatFlows.Checked = .OutputHeatFlows
            chkAppend.Checked = .AppendToExisting
            ' The one text box serves both file names: it starts with TextFileName only when the
            ' text-file button ended up checked, and with ExcelFileName for Excel, printer and
            ' preview.
            txtFileName.Text = IIf(ToTextFile.Checked, .TextFileName, .ExcelFileName)
        End With
    End Sub

    Private Sub InitializeComponent()
        Dim lblFile As New System.Windows.Forms.Label, lblSteps As New System.Windows.Forms.Label
        Me.ToExcel = New System.Windows.Forms.RadioButton()
        Me.ToPrinter = New System.Windows.Forms.RadioButton()
        Me.ToPreview = New System.Windows.Forms.RadioButton()
        Me.ToTextFile = New System.Windows.Forms.RadioButton()
        Me.chkPlot = New System.Windows.Forms.CheckBox()
        Me.chkPlotData = New System.Windows.Forms.CheckBox()
        Me.chkHeatMap = New System.Windows.Forms.CheckBox()
        Me.chkHeatFlows = New System.Windows.Forms.CheckBox()
        Me.chkAppend = New System.Windows.Forms.CheckBox()
        Me.txtFileName = New System.Windows.Forms.TextBox()
        Me.BrowseFile = New System.Windows.Forms.Button()
        Me.TimestepList = New System.Windows.Forms.ListBox()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.ToExcel.Text = "Excel"
        Me.ToExcel.Location = New System.Drawing.Point(8, 8)
        Me.ToPrinter.Text = "Printer"
        Me.ToPrinter.Location = New System.Drawing.Point(8, 30)
        Me.ToPreview.Text = "Print preview"
        Me.ToPreview.Location = New System.Drawing.Point(8, 52)
        Me.ToTextFile.Text = "Text file"
        Me.ToTextFile.Location = New System.Drawing.Point(8, 74)
        Me.chkPlot.Text = "Plot"
        Me.chkPlot.Location = New System.Drawing.Point(140, 8)
        Me.chkPlotData.Text = "Plot data"
        Me.chkPlotData.Location = New System.Drawing.Point(140, 30)
        Me.chkHeatMap.Text = "Heat map"
        Me.chkHeatMap.Location = New System.Drawing.Point(140, 52)
        Me.chkHeatFlows.Text = "Heat flows"
        Me.chkHeatFlows.Location = New System.Drawing.Point(140, 74)
        Me.chkAppend.Text = "Append to existing workbook"
        Me.chkAppend.Location = New System.Drawing.Point(8, 100)
        Me.chkAppend.Size = New System.Drawing.Size(250, 20)
        lblFile.Text = "File:"
        lblFile.Location = New System.Drawing.Point(8, 129)
        lblFile.Size = New System.Drawing.Size(40, 20)
        Me.txtFileName.Location = New System.Drawing.Point(50, 126)
        Me.txtFileName.Name = "txtFileName"
        Me.txtFileName.Size = New System.Drawing.Size(200, 20)
        Me.BrowseFile.Location = New System.Drawing.Point(256, 124)
        Me.BrowseFile.Name = "BrowseFile"
        Me.BrowseFile.Size = New System.Drawing.Size(30, 23)
        Me.BrowseFile.Text = "..."
        lblSteps.Text = "Time steps:"
        lblSteps.Location = New System.Drawing.Point(8, 156)
        lblSteps.Size = New System.Drawing.Size(100, 20)
        Me.TimestepList.Location = New System.Drawing.Point(8, 176)
        Me.TimestepList.Name = "TimestepList"
        Me.TimestepList.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.TimestepList.Size = New System.Drawing.Size(278, 121)
        Me.OK.Location = New System.Drawing.Point(130, 306)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.Text = "OK"
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(211, 306)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Text = "Cancel"
        '
        'coverExportOrPrint
        '
        Me.AcceptButton = Me.OK
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(294, 337)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ToExcel, Me.ToPrinter, Me.ToPreview, Me.ToTextFile, Me.chkPlot, Me.chkPlotData, Me.chkHeatMap, Me.chkHeatFlows, Me.chkAppend, lblFile, Me.txtFileName, Me.BrowseFile, lblSteps, Me.TimestepList, Me.OK, Me.Cancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "coverExportOrPrint"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Export or Print"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub BrowseFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseFile.Click
        Dim Dialog As New SaveFileDialog
        ' The filter follows the text-file button as it is at the moment of the click, so the user
        ' should choose the output kind before browsing.
        Dialog.Filter = IIf(ToTextFile.Checked, "Text Files (*.txt;*.csv)|*.txt;*.csv|All Files (*.*)|*.*", "Excel Files (*.xls;*.xlsx)|*.xls;*.xlsx|All Files (*.*)|*.*")
        ' When appending, the dialog does not warn that the chosen file exists, because appending
        ' expects an existing workbook.
        Dialog.OverwritePrompt = Not chkAppend.Checked
        If Dialog.ShowDialog() = System.Windows.Forms.DialogResult.OK Then txtFileName.Text = Dialog.FileName
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Dim i As Integer
        ' Only Excel and text-file output need a file; a blank or whitespace-only name shows the
        ' message and returns with nothing written and the dialog still open.
        If (ToExcel.Checked Or ToTextFile.Checked) And txtFileName.Text.Trim = "" Then
            MsgBox("Please enter the file to write.")
            Exit Sub
        End If
        With OutputProperties
            If ToPrinter.Checked Then
                .WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToPrinter
            ElseIf ToPreview.Checked Then
                .WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToPreview
            ElseIf ToTextFile.Checked Then
                .WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToTextFile
                ' Only the name for the chosen output is stored; the other name keeps its old
                ' value, and printer or preview leave both unchanged.
                .TextFileName = txtFileName.Text.Trim
            Else
                .WhereToOutput = coverDataObject.OutputDocumentProperties.coverWhereToOutput.OutputToExcel
                .ExcelFileName = txtFileName.Text.Trim
            End If
            .OutputPlot = chkPlot.Checked
            .OutputPlotData = chkPlotData.Checked
            .OutputHeatMap = chkHeatMap.Checked
            .OutputHeatFlows = chkHeatFlows.Checked
            .AppendToExisting = chkAppend.Checked
            ' The array is sized to the selection count; with no rows selected this is ReDim to
            ' -1, an empty array. For example, rows 0, 2 and 5 selected give {0, 2, 5}.
            ReDim .OutputTimesteps(TimestepList.SelectedIndices.Count - 1)
            For i = 0 To TimestepList.SelectedIndices.Count - 1
                .OutputTimesteps(i) = TimestepList.SelectedIndices(i)
            Next i
            ' Canceled is cleared only on this path, after every answer has been written.
            .Canceled = False
        End With
        ' DialogResult is set before Close so the FormClosing handler sees OK and does not mark
        ' the properties canceled.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any close but OK (Cancel, Escape, the window's close box) counts as a cancel.
    ''' </summary>
    Private Sub coverExportOrPrint_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> System.Windows.Forms.DialogResult.OK Then OutputProperties.Canceled = True
    End Sub

End Class
End Namespace
