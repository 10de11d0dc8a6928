' Edits the settings of one Radk comparison in place. The constructor keeps the passed object as
' CurrentRadk and stores a snapshot of it as OriginalRadk. On Load, the form sizes itself to fit
' its content controls and fills its fields from CurrentRadk. On Closing, it writes the fields
' back to CurrentRadk, putting a fixed default in place of any entry that fails IsNumericPlus.
' Each pair of browse and view buttons shares one handler, which picks the A or B text box by the
' sender's Name.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility
Imports System.ComponentModel
Imports System.Windows.Forms
Imports TARP.tarpSession

Namespace TARP
Public Class tarpRadkCompare_Properties
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both fields are Shared, so every instance of this form uses the same pair, and constructing
    ''' a new instance replaces them.
    ''' </summary>
    Friend Shared CurrentRadk As tarpRadkCompareCollection.tarpRadkCompare
    Friend Shared OriginalRadk As tarpRadkCompareCollection.tarpRadkCompare
    Public Sub New(ByVal Radk As tarpRadkCompareCollection.tarpRadkCompare)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        CurrentRadk = Radk
        ' Clone(True) gives a separate object, so edits made through CurrentRadk leave this
        ' snapshot as it was when the dialog opened.
        OriginalRadk = Radk.Clone(True)
        OriginalRadk.SheetName = CurrentRadk.SheetName

        Me.Text = "RadkCompare Properties for " & CurrentRadk.SheetName

    End Sub

    Private Sub tarpRadkCompare_Properties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Ctrl As Integer
        Dim MaxHeight, MaxWidth As Long
        Dim ThereIsAProgressBar As Boolean = False
        Dim TheProgressBar As ProgressBar = Nothing
        Dim ThereIsAStatusBar As Boolean = False
        Dim StatusBar1 As StatusBar = Nothing
        Dim ThereIsAToolBar As Boolean = False
        Dim ThereIsAMenu As Boolean = False
        Dim TheToolBar As ToolBar = Nothing
        Dim TheMainMenu As MainMenu = Nothing

        MaxHeight = 0
        MaxWidth = 0

        ' Only content controls set the size. ProgressBar, ToolBar, StatusBar, MainMenu and the
        ' control named Menu_line are skipped. Each other control can raise MaxHeight to its
        ' bottom edge and MaxWidth to its right edge. For example, a control with Top 200 and
        ' Height 24 gives MaxHeight 224 and a form height of 224 + 55 = 279.
        For Ctrl = 0 To Me.Controls.Count - 1
            If Me.Controls.Item(Ctrl).GetType.Name = "ProgressBar" _
                    Or Me.Controls.Item(Ctrl).GetType.Name = "ToolBar" _
                    Or Me.Controls.Item(Ctrl).GetType.Name = "StatusBar" _
                    Or Me.Controls.Item(Ctrl).GetType.Name = "MainMenu" Then
                If Me.Controls.Item(Ctrl).GetType.Name = "ProgressBar" Then
                    TheProgressBar = Me.Controls.Item(Ctrl)
                    ThereIsAProgressBar = True
                End If
                If Me.Controls.Item(Ctrl).GetType.Name = "StatusBar" Then
                    StatusBar1 = Me.Controls.Item(Ctrl)
                    ThereIsAStatusBar = True
                End If
                If Me.Controls.Item(Ctrl).GetType.Name = "ToolBar" _
                        And Me.Controls.Item(Ctrl).Name = "Main_ToolBar" Then
                    TheToolBar = Me.Controls.Item(Ctrl)
                    ThereIsAToolBar = True
                End If
                ' This tests the form's own Menu property, not the control in hand, so it is only
                ' reached when at least one of the four skipped control types is present.
                If Not IsNothing(Menu) Then ThereIsAMenu = True
            ElseIf Me.Controls.Item(Ctrl).Name <> "Menu_line" Then
                If MaxHeight < (Me.Controls.Item(Ctrl).Top + Me.Controls.Item(Ctrl).Height) Then _
                    MaxHeight = Me.Controls.Item(Ctrl).Top + Me.Controls.Item(Ctrl).Height
                If MaxWidth < (Me.Controls.Item(Ctrl).Left + Me.Controls.Item(Ctrl).Width) Then _
                    MaxWidth = Me.Controls.Item(Ctrl).Left + Me.Controls.Item(Ctrl).Width
            End If
        Next

        ' A lot of this sets the height and width of the container
        ' There doesn't seem to have been a real formula to it
        Me.Height = MaxHeight + 45 + 10
        If ThereIsAMenu Then Me.Height = Me.Height + 12
        If Not IsNothing(StatusBar1) Then Me.Height = Me.Height + StatusBar1.Height
        ' MaxWidth always has to be set to allow for the scroll bar
        ' Other regions of the form may be constrained by controls
        Me.Width = MaxWidth + 20 + 10
        ' A FixedSingle border gets 10 less width than the padding added above.
        If FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then Me.Width = Me.Width - 10


        With CurrentRadk

            RadkFileA.Text = .RadkFilenameA
            RadkFileB.Text = .RadkFilenameB
            ' The minimum is shown in scientific notation with at least one and at most five
            ' decimals.
            MinimumRadk.Text = VB.Format(.MinimumRadk, "0.0####E+00")
            MaxDelta.Text = .AllowableDelta.ToString
            MaxPercentDelta.Text = .AllowablePercentDelta.ToString
            MaxDeltaTimesPercentDelta.Text = .AllowableDeltaTimesPercentDelta.ToString
            ' Any SortBy other than Delta or PercentDelta checks the third option.
            Select Case .SortBy
                Case RadkCompareSortColumn.Delta
                    SortByMaxDelta.Checked = True
                Case RadkCompareSortColumn.PercentDelta
                    SortByMaxPercentDelta.Checked = True
                Case Else
                    SortByMaxDeltaTimesPercentDelta.Checked = True
            End Select

        End With

    End Sub

    ''' <summary>
    ''' Values are written back on every close, with no separate cancel path, so edits always reach
    ''' the shared object.
    ''' </summary>
    Private Sub tarpRadkCompare_Properties_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        With CurrentRadk
            .RadkFilenameA = RadkFileA.Text
            .RadkFilenameB = RadkFileB.Text
            ' Each blank or non-numeric field falls back to a default: 0.00001 for the minimum,
            ' 0.1 for the delta and 0.01 for both percent limits.
            If Not IsNumericPlus(MinimumRadk.Text) Then
                .MinimumRadk = 0.00001
            Else
                ' CSng stores the value as a Single, so long typed values lose precision.
                .MinimumRadk = CSng(MinimumRadk.Text)
            End If
            If Not IsNumericPlus(MaxDelta.Text) Then
                .AllowableDelta = 0.1
            Else
                .AllowableDelta = CSng(MaxDelta.Text)
            End If
            If Not IsNumericPlus(MaxPercentDelta.Text) Then
                .AllowablePercentDelta = 0.01
            Else
                .AllowablePercentDelta = CSng(MaxPercentDelta.Text)
            End If
            If Not IsNumericPlus(MaxDeltaTimesPercentDelta.Text) Then
                .AllowableDeltaTimesPercentDelta = 0.01
            Else
                .AllowableDeltaTimesPercentDelta = CSng(MaxDeltaTimesPercentDelta.Text)
            End If
            ' These checks mirror the mapping in Load, so opening and closing the dialog unchanged
            ' keeps SortBy, except that an unmapped value becomes DeltaTimesPercent.
            If SortByMaxDelta.Checked Then
                .SortBy = RadkCompareSortColumn.Delta
            ElseIf SortByMaxPercentDelta.Checked Then
                .SortBy = RadkCompareSortColumn.PercentDelta
            Else
                .SortBy = RadkCompareSortColumn.DeltaTimesPercent
            End If
        End With

    End Sub

    Private Sub Browse_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BrowseRadkFileA.Click, BrowseRadkFileB.Click

        Dim fso As New FSO2
        FileOpen.CheckFileExists = True
        Dim FO As OpenFileDialog = FileOpen
        FO.Filter = "All Files (*.*)|*.*|Radk Files (*.rdk;*.rad;*.radk;*.rks;*.rk;*.k)|*.rdk;*.rad;*.radk;*.rks;*.rk;*.k"
        FO.FilterIndex = 2
        FO.Title = "Please select Radk File"
        ' The name is cleared first, so an empty name after the dialog means nothing was chosen
        ' and the text boxes stay unchanged.
        FO.FileName = ""
        FO.ShowDialog()
        If FO.FileName = "" Then Exit Sub

        ' sender is late-bound, and its Name chooses which text box receives the path.
        If sender.Name = "BrowseRadkFileA" Then RadkFileA.Text = FO.FileName
        If sender.Name = "BrowseRadkFileB" Then RadkFileB.Text = FO.FileName

    End Sub

    Private Sub FileView_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewRadkFileA.Click, ViewRadkFileB.Click

        Dim filename As String
        If sender.Name = "ViewRadkFileA" Then filename = RadkFileA.Text
        If sender.Name = "ViewRadkFileB" Then filename = RadkFileB.Text
        ' The file named in the matching box is opened with the text editor path from preferences.
        OpenInProgram(filename, tarpPreference.TextEditorPath, "")

    End Sub

End Class
End Namespace
