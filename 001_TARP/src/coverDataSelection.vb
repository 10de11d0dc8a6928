Namespace TARP
''' <summary>
''' Lets the user pick the solver output, model input, environment heat, radk and group files and
''' builds the .cvr file from them (coverDataObject.CreateFile), or pick an existing .cvr file, and
''' loads it (coverDataObject.LoadFile) into CoverData under CoverFilename. Cancel leaves
''' CoverFilename Nothing.
''' </summary>
Public Class coverDataSelection
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' LoadCoverFile hands these three controls to each new data object, so file reading and
    ''' creation report their progress inside this dialog.
    ''' </summary>
    Friend WithEvents Status As System.Windows.Forms.StatusBar
    Friend WithEvents Progress As System.Windows.Forms.ProgressBar
    Friend WithEvents StatusListBox As System.Windows.Forms.ListBox
    ''' <summary>
    ''' OK_Click reads the six boxes trimmed, and LoadCoverFile treats an empty box as a file that
    ''' is not used.
    ''' </summary>
    Friend WithEvents txtOutputFile As System.Windows.Forms.TextBox
    Friend WithEvents txtInputFile As System.Windows.Forms.TextBox
    Friend WithEvents txtEnvHeatFile As System.Windows.Forms.TextBox
    Friend WithEvents txtRadkFile As System.Windows.Forms.TextBox
    Friend WithEvents txtGroupFile As System.Windows.Forms.TextBox
    Friend WithEvents txtCoverFile As System.Windows.Forms.TextBox
    Friend WithEvents BrowseOutput As System.Windows.Forms.Button
    Friend WithEvents BrowseInput As System.Windows.Forms.Button
    Friend WithEvents BrowseEnvHeat As System.Windows.Forms.Button
    Friend WithEvents BrowseRadk As System.Windows.Forms.Button
    Friend WithEvents BrowseGroup As System.Windows.Forms.Button
    Friend WithEvents BrowseCover As System.Windows.Forms.Button
    Friend WithEvents OK As System.Windows.Forms.Button
    Friend WithEvents Cancel As System.Windows.Forms.Button

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Private Sub InitializeComponent()
        Dim Boxes() As System.Windows.Forms.TextBox, Buttons() As System.Windows.Forms.Button
        Dim Captions() As String = {"Output file:", "Model input file:", "Env. heat file:", "Radk file:", "Group file:", "COVeR file (.cvr):"}
        Dim lbl As System.Windows.Forms.Label
        Dim i As Integer

        Me.txtOutputFile = New System.Windows.Forms.TextBox()
        Me.txtInputFile = New System.Windows.Forms.TextBox()
        Me.txtEnvHeatFile = New System.Windows.Forms.TextBox()
        Me.txtRadkFile = New System.Windows.Forms.TextBox()
        Me.txtGroupFile = New System.Windows.Forms.TextBox()
        Me.txtCoverFile = New System.Windows.Forms.TextBox()
        Me.BrowseOutput = New System.Windows.Forms.Button()
        Me.BrowseInput = New System.Windows.Forms.Button()
        Me.BrowseEnvHeat = New System.Windows.Forms.Button()
        Me.BrowseRadk = New System.Windows.Forms.Button()
        Me.BrowseGroup = New System.Windows.Forms.Button()
        Me.BrowseCover = New System.Windows.Forms.Button()
        Me.OK = New System.Windows.Forms.Button()
        Me.Cancel = New System.Windows.Forms.Button()
        Me.StatusListBox = New System.Windows.Forms.ListBox()
        Me.Progress = New System.Windows.Forms.ProgressBar()
        Me.Status = New System.Windows.Forms.StatusBar()
        Me.SuspendLayout()
        Boxes = New System.Windows.Forms.TextBox() {Me.txtOutputFile, Me.txtInputFile, Me.txtEnvHeatFile, Me.txtRadkFile, Me.txtGroupFile, Me.txtCoverFile}
        Buttons = New System.Windows.Forms.Button() {Me.BrowseOutput, Me.BrowseInput, Me.BrowseEnvHeat, Me.BrowseRadk, Me.BrowseGroup, Me.BrowseCover}
        For i = 0 To 5
            lbl = New System.Windows.Forms.Label()
            lbl.Text = Captions(i)
            lbl.Location = New System.Drawing.Point(8, 15 + i * 28)
            lbl.Size = New System.Drawing.Size(110, 20)
            Me.Controls.Add(lbl)
            Boxes(i).Location = New System.Drawing.Point(120, 12 + i * 28)
            Boxes(i).Size = New System.Drawing.Size(400, 20)
            Boxes(i).TabIndex = i * 2
            Me.Controls.Add(Boxes(i))
            Buttons(i).Location = New System.Drawing.Point(526, 10 + i * 28)
            Buttons(i).Size = New System.Drawing.Size(30, 23)
            Buttons(i).Text = "..."
            Buttons(i).TabIndex = i * 2 + 1
            Me.Controls.Add(Buttons(i))
        Next i
        '
        'StatusListBox
        '
        Me.StatusListBox.Location = New System.Drawing.Point(8, 184)
        Me.StatusListBox.Name = "StatusListBox"
        Me.StatusListBox.Size = New System.Drawing.Size(548, 108)
        '
        'Progress
        '
        Me.Progress.Location = New System.Drawing.Point(8, 298)
        Me.Progress.Name = "Progress"
        Me.Progress.Size = New System.Drawing.Size(380, 23)
        '
        'OK
        '
        Me.OK.Location = New System.Drawing.Point(400, 298)
        Me.OK.Name = "OK"
        Me.OK.Size = New System.Drawing.Size(75, 23)
        Me.OK.Text = "Load"
        '
        'Cancel
        '
        Me.Cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel.Location = New System.Drawing.Point(481, 298)
        Me.Cancel.Name = "Cancel"
        Me.Cancel.Size = New System.Drawing.Size(75, 23)
        Me.Cancel.Text = "Cancel"
        '
        'Status
        '
        Me.Status.Location = New System.Drawing.Point(0, 330)
        Me.Status.Name = "Status"
        Me.Status.Size = New System.Drawing.Size(564, 22)
        ' The readers write their progress into panels 0 to 2.
        Me.Status.Panels.Add("").AutoSize = StatusBarPanelAutoSize.Spring
        Me.Status.Panels.Add("")
        Me.Status.Panels.Add("")
        Me.Status.ShowPanels = True
        '
        'coverDataSelection
        '
        Me.AcceptButton = Me.OK
        Me.CancelButton = Me.Cancel
        Me.ClientSize = New System.Drawing.Size(564, 352)
        Me.Controls.Add(Me.StatusListBox)
        Me.Controls.Add(Me.Progress)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.Cancel)
        Me.Controls.Add(Me.Status)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "coverDataSelection"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "COVeR: Select Data Files"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    ''' <summary>
    ''' Each browse button fills the text box on its row.
    ''' </summary>
    Private Sub Browse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BrowseOutput.Click, BrowseInput.Click, BrowseEnvHeat.Click, BrowseRadk.Click, BrowseGroup.Click, BrowseCover.Click
        Dim Target As System.Windows.Forms.TextBox
        ' A new dialog is made on each click.
        Dim Dialog As New OpenFileDialog
        Select Case sender.name
            Case "BrowseOutput" : Target = txtOutputFile
            Case "BrowseInput" : Target = txtInputFile
            Case "BrowseEnvHeat" : Target = txtEnvHeatFile
            Case "BrowseRadk" : Target = txtRadkFile
            Case "BrowseGroup" : Target = txtGroupFile
            Case Else : Target = txtCoverFile
        End Select
        Dialog.Filter = "All Files (*.*)|*.*|COVeR Files (*.cvr)|*.cvr"
        ' Both statements after Then apply only to the .cvr row, which opens on the COVeR filter
        ' and accepts a name that does not exist yet, because LoadCoverFile can create that file.
        If Target Is txtCoverFile Then Dialog.FilterIndex = 2 : Dialog.CheckFileExists = False
        Dialog.InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
        ' Cancelling leaves the text box as it was.
        If Dialog.ShowDialog() <> System.Windows.Forms.DialogResult.OK Then Exit Sub
        Target.Text = Dialog.FileName
        ' The folder of the chosen file goes back into the session preferences, so the next browse
        ' on any row starts there.
        tarpSession.tarpPreference.StartupFolderOut = IO.Path.GetDirectoryName(Dialog.FileName)
    End Sub

    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        Me.Cursor = Cursors.WaitCursor
        ' The button stays disabled while loading, so a second press cannot start another load.
        OK.Enabled = False
        If LoadCoverFile(txtOutputFile.Text.Trim, txtInputFile.Text.Trim, txtEnvHeatFile.Text.Trim, txtRadkFile.Text.Trim, txtGroupFile.Text.Trim, txtCoverFile.Text.Trim) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
        ' After a successful load the form has already closed. After a failed load, these lines
        ' let the user change the boxes and try again.
        OK.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' With an output file the .cvr file is built from the files given (CoverFile names it; empty
    ''' puts it beside the output file), otherwise CoverFile is the .cvr file to open. The data are
    ''' then loaded into a new CoverData, which the plot reads from; the heat flows of nodes,
    ''' submodels and groups are calculated when the file holds a network, and the dialog waits
    ''' for these calculations. Returns True when a file was loaded.
    ''' </summary>
    Public Function LoadCoverFile(ByVal OutputFile As String, ByVal InputFile As String, ByVal EnvHeatFile As String, ByVal RadkFile As String, ByVal GroupFile As String, ByVal CoverFile As String) As Boolean
        Dim FSO As New Common.FSO2
        Dim NewData As coverDataObject

        On Error GoTo ErrHandler

        ' Either an output file or an existing .cvr file is needed. For example, an empty output
        ' box with a .cvr name that does not exist gives the message and False. With an output
        ' file, the .cvr name may be new or empty.
        If OutputFile = "" And Not FSO.FileExists(CoverFile) Then
            MsgBox("Please select an output file, or an existing COVeR (.cvr) file.")
            Return False
        End If

        ' KillThreads is called on the previous data object before it is replaced.
        If Not IsNothing(CoverData) Then CoverData.KillThreads()
        NewData = New coverDataObject
        With NewData
            .Status = Status
            .Progress = Progress
            .StatusListBox = StatusListBox
            .FormOutput = True
            .CoverFilename = CoverFile
            If OutputFile <> "" Then
                .OutputFile = OutputFile
                .InputFile = InputFile
                .EnvHeatFile = EnvHeatFile
                .RadkFile = RadkFile
                .GroupFile = GroupFile
                .txtSigma = tarpSession.tarpPreference.StefanBoltzman
                .ProcessTemps = True
                .ProcessHeats = True
                .ProcessCaps = True
                ' Temperatures, heats and capacitances come from the output file alone.
                ' Conductances and heat flows also need the model input file, and environment
                ' heats and radks each need their own file.
                .ProcessConds = (InputFile <> "")
                .ProcessHeatFlows = (InputFile <> "")
                .ProcessEnvHeats = (EnvHeatFile <> "")
                .ProcessRadks = (RadkFile <> "")
                .CreateFile(Nothing)
                ' CreateFile clears the name when the user keeps an existing file.
                If .CoverFilename = "" Then Return False
            End If
            ' Both paths set the group file, whether the .cvr file was built or opened.
            .GroupFilename = GroupFile
            ' From here on, CoverData holds the new object, even when a later step raises an error
            ' and False is returned.
            CoverData = NewData
            .LoadFile(.CoverFilename, False)
            ' Heat flows need the network; the post-load calculations start their threads.
            HFCalculateNodes = (.BHF.TMMNetwork.tmmConductors.Count > 0)
            HFCalculateSubmodels = HFCalculateNodes
            HFCalculateGroups = HFCalculateNodes
            .LaunchPostLoadCalculations()
            ' The loop checks every 50 ms and returns only when QueryThreads reaches 0. DoEvents
            ' keeps the dialog's status and progress controls painting in the meantime.
            Do While .QueryThreads <> 0
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            Loop
        End With
        ' The first load creates the Plotting object. Later loads keep that object and only point
        ' it at the new data.
        If IsNothing(CoverPlot) Then CoverPlot = New Plotting(CoverData) Else CoverPlot.CoverData = CoverData
        ' The name is read back from NewData, not taken from the argument, because CreateFile can
        ' set or clear it.
        CoverFilename = NewData.CoverFilename
        Return True

' Any runtime error after On Error ends here. Returning False keeps the dialog open, because
' OK_Click closes it only on True.
ErrHandler:
        MsgBox("Error in coverDataSelection.LoadCoverFile Method:" & vbCrLf & Err.Description)
        Return False
    End Function

End Class
End Namespace
