' Lets the user edit one min/max dataset's sheet name, source format and list of source files, and
' writes the edits back when the form closes. The constructor stores the dataset and preferences
' in shared fields and fills the format and sheet boxes. The Load handler then sizes the form to
' its controls, turns on the preference flag for the dataset's format, rebuilds the format list
' and loads the current file list. The browse, pattern and add handlers fill FilesToProcess from a
' recursive folder search or a file dialog. The Closed handler copies the boxes back into
' CurrentDataSet and asks the main form to repopulate its working node list.
Namespace TARP
Partial Class tarpMinMaxDataSet_Properties
	''' <summary>
	''' Shared, so every instance of this form reads and writes the same dataset; the Closed handler
	''' writes the user's edits into whatever object is held here.
	''' </summary>
	Friend Shared CurrentDataSet As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet
	Friend Shared OriginalDataSet As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet
	Friend Shared CurrentPreferences As tarpSession.tarpPreference
	''' <summary>
	''' Holds the sheet name as it was when the form was built, before the user can edit
	''' UserSheetName.
	''' </summary>
	Public CurrentSheetName As String

    ''' <summary>
    ''' True while the constructor or the Load handler fills the controls from code rather than from
    ''' user input.
    ''' </summary>
    Public Initializing As Boolean

    Public Pattern As Boolean = False

	''' <summary>
	''' Dataset must not be Nothing, because its members are read straight away. The shared fields
	''' are set here, so a second form opened later replaces them for any form still open.
	''' </summary>
	Public Sub New(ByRef Dataset As tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet, ByRef Preferences As tarpSession.tarpPreference)
		MyBase.New()
        'Lets build up a temporary Dataset.

        Initializing = True

		'This call is required by the Windows Form Designer.
		InitializeComponent()

        CurrentDataSet = Dataset
        ' Keeps the result of Clone taken before any edits, next to the live reference in
        ' CurrentDataSet.
        OriginalDataSet = Dataset.Clone
        CurrentPreferences = Preferences

        With CurrentDataSet

            ' The combo text joins format and parameter with "-", the same form the Closed handler
            ' splits apart again, e.g. "ESABLK" and "QS" give "ESABLK-QS".
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserSheetName.Text = .SheetName
            CurrentSheetName = .SheetName

        End With

        Text = "DataSet Properties for " & CurrentDataSet.SheetName
        Initializing = False


	End Sub

#Region "Upgrade Support "
	Private Shared m_vb6FormDefInstance As tarpDataSet_Properties
	Private Shared m_InitializingDefInstance As Boolean
	''' <summary>
	''' The getter returns whatever was last assigned through the setter, or Nothing if nothing was
	''' assigned.
	''' </summary>
	Public Shared Property DefInstance() As tarpDataSet_Properties
		Get
			If m_vb6FormDefInstance Is Nothing OrElse m_vb6FormDefInstance.IsDisposed Then
				m_InitializingDefInstance = True
				m_InitializingDefInstance = False
			End If
			DefInstance = m_vb6FormDefInstance
		End Get
		Set(ByVal Value As tarpDataSet_Properties)
			m_vb6FormDefInstance = Value
		End Set
	End Property
#End Region

	''' <summary>
	''' Searches the folder of any file the user picks for the wildcard patterns in PatternStr and
	''' lists the matches relative to that folder.
	''' </summary>
	Private Sub UserFileBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UserFileBrowse.Click
        Dim Filename, Dir As String

        With FileOpen
            .Title = "Please Select Any File in Folder to Search..."
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then Filename = .FileName
        End With

        ' Filename stays Nothing when the dialog is cancelled, so the search is skipped and the
        ' lists are left untouched.
        If IsNothing(Filename) Then Exit Sub

        'We want the path, not the filename

        Dir = FileIO.FileSystem.GetParentPath(Filename)


        ' Spaces are removed before splitting on commas, so "*.out, *.sav" becomes two patterns,
        ' "*.out" and "*.sav". Subfolders are searched too. Files is late-bound, so count and Item
        ' below are resolved at run time on the collection GetFiles returns.
        Dim Files As Object = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(Dir, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, PatternStr.Text.Replace(" ", "").Split(","))

        ' The trailing backslash matters: AddSelected rebuilds full paths by joining
        ' DirectoryStr.Text with the relative names listed below.
        Me.DirectoryStr.Text = Dir & "\"
        AvailableFile_List.Items.Clear()

        For i As Integer = 0 To Files.count - 1
            ' Stripping the folder plus "\" turns "D:\data\a\x.out" into "a\x.out" when Dir is
            ' "D:\data".
            AvailableFile_List.Items.Add(Files.Item(i).replace(Dir & "\", ""))
        Next i

	End Sub
    ''' <summary>
    ''' Pressing Enter reruns the same recursive search with the edited patterns, using the folder
    ''' already shown in DirectoryStr.
    ''' </summary>
    Private Sub PatternStr_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PatternStr.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            Dim directory As String = Me.DirectoryStr.Text
            If directory = "" Then Exit Sub
            Dim Files As Object = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(directory, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, PatternStr.Text.Replace(" ", "").Split(","))
            AvailableFile_List.Items.Clear()
            For i As Integer = 0 To Files.count - 1
                ' DirectoryStr.Text already ends in "\" when it was set by the browse button, so
                ' this strip gives the same relative names as the browse search.
                AvailableFile_List.Items.Add(Files.Item(i).replace(directory, ""))
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Reruns the search when the pattern box loses focus, so the list follows edited patterns even
    ''' without pressing Enter.
    ''' </summary>
    Private Sub PatternStr_lostfocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles PatternStr.LostFocus

        Dim directory As String = Me.DirectoryStr.Text
        If directory = "" Then Exit Sub
        Dim Files As Object = Microsoft.VisualBasic.FileIO.FileSystem.GetFiles(directory, Microsoft.VisualBasic.FileIO.SearchOption.SearchAllSubDirectories, PatternStr.Text.Replace(" ", "").Split(","))
        AvailableFile_List.Items.Clear()
        For i As Integer = 0 To Files.count - 1
            AvailableFile_List.Items.Add(Files.Item(i).replace(directory, ""))
        Next i
    End Sub
    ''' <summary>
    ''' Runs after the constructor, so CurrentDataSet is already set when this handler reads it.
    ''' </summary>
    Private Sub tarpMinMaxDataSet_Properties_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim FSO As New Common.FSO2


        Initializing = True

        ' The sheet name cannot be edited while either heat-map flag is set on the workbook
        ' properties.
        If (tarpSession.tarpWorkBookProperties.HeatMap Or tarpSession.tarpWorkBookProperties.CompareHeatMap) Then UserSheetName.Enabled = False

        Dim ProgressBar As System.Windows.Forms.ProgressBar = Nothing
        Dim StatusBar As System.Windows.Forms.StatusBar = Nothing
        Dim ToolBar As System.Windows.Forms.ToolBar = Nothing
        Dim MainMenu As System.Windows.Forms.MainMenu = Nothing

        Dim ProgressBarVisible, StatusBarVisible, ToolBarVisible As Boolean
        Dim MainMenuVisible As Boolean
        Dim MaxY, MaxX As Long
        MaxY = 0 : MaxX = 0

        ' Controls are matched by type name only. Bar-type controls are picked out, and every
        ' other control except Menu_line adds to the bounding box used to size the form.
        For i As Integer = 0 To Me.Controls.Count - 1
            If Me.Controls(i).GetType.Name = "ProgressBar" _
             Or Me.Controls(i).GetType.Name = "ToolBar" _
             Or Me.Controls(i).GetType.Name = "StatusBar" _
             Or Me.Controls(i).GetType.Name = "MainMenu" Then


                If Me.Controls(i).GetType.Name = "ProgressBar" Then
                    ProgressBar = Me.Controls.Item(i)
                    ProgressBarVisible = True
                End If

                If Me.Controls(i).GetType.Name = "StatusBar" Then
                    StatusBar = Me.Controls.Item(i)
                    StatusBarVisible = True
                End If

                ' A ToolBar counts only when its Name is Main_ToolBar.
                If Me.Controls(i).GetType.Name = "ToolBar" And Me.Controls.Item(i).Name = "Main_ToolBar" Then
                    ToolBar = Me.Controls.Item(i)
                    ToolBarVisible = True
                End If

                ' MainMenuVisible is set only inside this branch, so the extra menu height is
                ' added only when one of the bar-type controls exists and the form has a menu.
                If Not IsNothing(Me.Menu) Then
                    MainMenuVisible = True
                End If

            Else

                If Not (Me.Controls(i).Name = "Menu_line") Then
                    If MaxY < Me.Controls(i).Top + Me.Controls(i).Height Then MaxY = Me.Controls(i).Top + Me.Controls(i).Height
                    If MaxX < Me.Controls(i).Left + Me.Controls(i).Width Then MaxX = Me.Controls(i).Left + Me.Controls(i).Width
                End If


            End If
        Next i

        ' Height is the lowest control bottom plus 55 pixels. For example, a bottom of 300 gives
        ' 355, then 367 with a menu, then more for a status bar.
        Me.Height = MaxY + 45 + 10
        If MainMenuVisible Then Me.Height = Me.Height + 12
        If Not IsNothing(StatusBar) Then
            Me.Height = Me.Height + StatusBar.Height

        End If
        ' Width is the rightmost control edge plus 30, less 10 for a FixedSingle border; for
        ' example, an edge of 400 gives 430, or 420.
        Me.Width = MaxX + 20 + 10
        If Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle Then
            Me.Width = Me.Width - 10
        End If


        ' Makes sure the dataset's own format will appear in the list built below by switching on
        ' its preference flag and telling the user.
        Select Case CurrentDataSet.SourceFormat
            Case "C&R_OUT"

                If tarpSession.tarpPreference.IncludeSINDA85 <> 1 Then
                    MsgBox("C&R_OUT format detected, but C&R_OUT formats not currently displayed.  Enabling C&R_OUT formats")
                    tarpSession.tarpPreference.IncludeSINDA85 = 1
                End If
            Case "SINDA/G"

                If tarpSession.tarpPreference.IncludeSindaG <> 1 Then
                    MsgBox("SINDA/G format detected, but SINDA/G formats not currently displayed.  Enabling SINDA/G formats")
                    tarpSession.tarpPreference.IncludeSindaG = 1
                End If

            Case "ESATBL"

                If tarpSession.tarpPreference.IncludeESATBL <> 1 Then
                    MsgBox("ESATBL format detected, but ESATBL formats not currently displayed.  Enabling ESATBL formats")
                    tarpSession.tarpPreference.IncludeESATBL = 1
                End If

            Case "ESABLK"

                If tarpSession.tarpPreference.IncludeESABLK <> 1 Then
                    MsgBox("ESABLK format detected, but ESABLK formats not currently displayed.  Enabling ESABLK formats")
                    tarpSession.tarpPreference.IncludeESABLK = 1
                End If
            Case "TAK"

                If tarpSession.tarpPreference.IncludeTAK <> 1 Then
                    MsgBox("TAK format detected, but TAK formats not currently displayed.  Enabling TAK formats")
                    tarpSession.tarpPreference.IncludeTAK = 1
                End If
            Case "TMG"

                If tarpSession.tarpPreference.IncludeTMG <> 1 Then
                    MsgBox("TMG format detected, but TMG formats not currently displayed.  Enabling TMG formats")
                    tarpSession.tarpPreference.IncludeTMG = 1
                End If
            Case "TSS"

                If tarpSession.tarpPreference.IncludeTSS <> 1 Then
                    MsgBox("TSS format detected, but TSS formats not currently displayed.  Enabling TSS formats")
                    tarpSession.tarpPreference.IncludeTSS = 1
                End If

            ' Both RadCad and DESKTOP use the IncludeDesktop flag.
            Case "RadCad", "DESKTOP"

                If tarpSession.tarpPreference.IncludeDesktop <> 1 Then
                    MsgBox("RadCad format detected, but RadCad formats not currently displayed.  Enabling RadCad formats")
                    tarpSession.tarpPreference.IncludeDesktop = 1
                End If
            ' Any other format, including FLUINT and COVeR which have no case of their own, turns
            ' on the miscellaneous flag.
            Case Else
                If tarpSession.tarpPreference.IncludeMisc <> 1 Then
                    MsgBox("Miscellaneous format detected, but Miscellaneous formats not currently displayed.  Enabling Miscellaneous formats")
                    tarpSession.tarpPreference.IncludeMisc = 1
                End If

        End Select

        ' Preferences are saved on every load, whether or not a flag was changed above.
        tarpSession.tarpPreferences.SavePreferences()


        ' Each group is added when its flag is non-zero, not only when it equals 1. Every entry is
        ' a format and a parameter joined by "-".
        If tarpSession.tarpPreference.IncludeSINDA85 <> 0 Then
            UserFormat.Items.Add("C&R_OUT-T")
            UserFormat.Items.Add("C&R_OUT-Q")
            UserFormat.Items.Add("C&R_OUT-G")
            UserFormat.Items.Add("C&R_OUT-C")

            UserFormat.Items.Add("C&R_SAV-T")
            UserFormat.Items.Add("C&R_SAV-Q")
            UserFormat.Items.Add("C&R_SAV-G")
            UserFormat.Items.Add("C&R_SAV-C")

            UserFormat.Items.Add("C&R_CSR-T")
            UserFormat.Items.Add("C&R_CSR-Q")
            UserFormat.Items.Add("C&R_CSR-G")
            UserFormat.Items.Add("C&R_CSR-C")

        End If

        If tarpSession.tarpPreference.IncludeFluint <> 0 Then


            UserFormat.Items.Add("FLUINT-LT")
            UserFormat.Items.Add("FLUINT-LP")
            UserFormat.Items.Add("FLUINT-LX")
            UserFormat.Items.Add("FLUINT-LV")
            UserFormat.Items.Add("FLUINT-LD")
            UserFormat.Items.Add("FLUINT-LH")
            UserFormat.Items.Add("FLUINT-LQ")
            UserFormat.Items.Add("FLUINT-LM")
        End If

        If tarpSession.tarpPreference.IncludeSindaG <> 0 Then


            UserFormat.Items.Add("SINDA/G-T")
            UserFormat.Items.Add("SINDA/G-Q")
            UserFormat.Items.Add("SINDA/G-G")
            UserFormat.Items.Add("SINDA/G-C")
            UserFormat.Items.Add("SINDA/G-F")
        End If

        If tarpSession.tarpPreference.IncludeCOVeR <> 0 Then

            UserFormat.Items.Add("COVeR-T")
            UserFormat.Items.Add("COVeR-Q")
            UserFormat.Items.Add("COVeR-G")
            UserFormat.Items.Add("COVeR-C")
        End If

        If tarpSession.tarpPreference.IncludeTAK <> 0 Then

            UserFormat.Items.Add("TAK-T")
            UserFormat.Items.Add("TAK-Q")
            UserFormat.Items.Add("TAK-G")
            UserFormat.Items.Add("TAK-C")
        End If


        If tarpSession.tarpPreference.IncludeESABLK <> 0 Then

            UserFormat.Items.Add("ESABLK-T")
            UserFormat.Items.Add("ESABLK-QS")
            UserFormat.Items.Add("ESABLK-QA")
            UserFormat.Items.Add("ESABLK-QE")
            UserFormat.Items.Add("ESABLK-QI")
            UserFormat.Items.Add("ESABLK-QR")
            UserFormat.Items.Add("ESABLK-Q")
            UserFormat.Items.Add("ESABLK-GL")
            UserFormat.Items.Add("ESABLK-GR")
            UserFormat.Items.Add("ESABLK-G")
            UserFormat.Items.Add("ESABLK-C")
        End If

        If tarpSession.tarpPreference.IncludeESATBL <> 0 Then

            UserFormat.Items.Add("ESATBL-T")
            UserFormat.Items.Add("ESATBL-QS")
            UserFormat.Items.Add("ESATBL-QA")
            UserFormat.Items.Add("ESATBL-QE")
            UserFormat.Items.Add("ESATBL-QI")
            UserFormat.Items.Add("ESATBL-QR")
            UserFormat.Items.Add("ESATBL-Q")
            UserFormat.Items.Add("ESATBL-C")
        End If

        If tarpSession.tarpPreference.IncludeTMG <> 0 Then

            UserFormat.Items.Add("TMG-T")
            UserFormat.Items.Add("TMG-Q")

        End If

        If tarpSession.tarpPreference.IncludeTSS <> 0 Then

            UserFormat.Items.Add("TSS-Q")
            ' The doubled quote puts a literal quote in the item, so this entry reads TSS-Q" and
            ' its parameter after the split is Q".
            UserFormat.Items.Add("TSS-Q""")

        End If

        If tarpSession.tarpPreference.IncludeDesktop <> 0 Then

            UserFormat.Items.Add("DESKTOP-Q")
            UserFormat.Items.Add("DESKTOP-Q""")
            UserFormat.Items.Add("DESKTOP-QS")
            UserFormat.Items.Add("DESKTOP-QS""")
            UserFormat.Items.Add("DESKTOP-QA")
            UserFormat.Items.Add("DESKTOP-QA""")
            UserFormat.Items.Add("DESKTOP-QE")
            UserFormat.Items.Add("DESKTOP-QE""")
        End If

        If tarpSession.tarpPreference.IncludeMisc <> 0 Then

            UserFormat.Items.Add("CSV-T")
            UserFormat.Items.Add("CSV-Q")
            UserFormat.Items.Add("CSV-G")
            UserFormat.Items.Add("CSV-C")
            UserFormat.Items.Add("SPACE-T")
            UserFormat.Items.Add("SPACE-Q")
            UserFormat.Items.Add("SPACE-G")
            UserFormat.Items.Add("SPACE-C")
            UserFormat.Items.Add("TAB-T")
            UserFormat.Items.Add("TAB-Q")
            UserFormat.Items.Add("TAB-G")
            UserFormat.Items.Add("TAB-C")

            UserFormat.Items.Add("CSV_TR-T")
            UserFormat.Items.Add("CSV_TR-Q")
            UserFormat.Items.Add("CSV_TR-G")
            UserFormat.Items.Add("CSV_TR-C")
            UserFormat.Items.Add("SPACE_TR-T")
            UserFormat.Items.Add("SPACE_TR-Q")
            UserFormat.Items.Add("SPACE_TR-G")
            UserFormat.Items.Add("SPACE_TR-C")
            UserFormat.Items.Add("TAB_TR-T")
            UserFormat.Items.Add("TAB_TR-Q")
            UserFormat.Items.Add("TAB_TR-G")
            UserFormat.Items.Add("TAB_TR-C")

        End If

        ' Clears the file list before it is refilled from the dataset, so entries are not
        ' duplicated.
        FilesToProcess.Items.Clear()

        With CurrentDataSet


            ' Reapplied after the format list is built, so the box shows the dataset's current
            ' format and parameter.
            UserFormat.Text = .SourceFormat & "-" & .SourceParameter
            UserFormat.Refresh()

            UserSheetName.Text = .SheetName

            If Not IsNothing(.SourceFiles) Then

                ' GetUpperBound(0) is -1 for an empty array, so no files are added; a Nothing
                ' array is skipped by the check above.
                For i As Integer = 0 To .SourceFiles.GetUpperBound(0)

                    FilesToProcess.Items.Add(.SourceFiles(i))

                Next

            End If

        End With


        Initializing = False

    End Sub

	''' <summary>
	''' Writes the form's contents back into the shared dataset on every close; the handler has no
	''' separate cancel path.
	''' </summary>
	Private Sub tarpDataSet_Properties_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Closed
		Dim Found As Boolean = False

		Dim i As Integer

		With CurrentDataSet
			.SheetName = UserSheetName.Text
			' Without a "-" in the format box the format and parameter are left as they were.
			If UserFormat.Text.IndexOf("-") >= 0 Then
				.SourceFormat = UserFormat.Text.Substring(0, UserFormat.Text.IndexOf("-"))
				' The split happens at the first "-", so "C&R_OUT-T" gives format "C&R_OUT" and
				' parameter "T", and "SINDA/G-F" gives "SINDA/G" and "F".
				.SourceParameter = UserFormat.Text.Substring(UserFormat.Text.IndexOf("-") + 1)
			End If
			' With no files listed, ReDim to -1 leaves SourceFiles as an empty array rather than
			' Nothing.
			ReDim .SourceFiles(FilesToProcess.Items.Count - 1)

			For i = 0 To FilesToProcess.Items.Count - 1
				.SourceFiles(i) = FilesToProcess.Items.Item(i)
			Next i
            ' Runs after the dataset is updated, so the main form's rebuilt node list reflects the
            ' new sheet name, format and files.
            tarpGlobals.MainForm.Working_Node_List.Items.Clear()
            tarpGlobals.MainForm.PopulateWorkingNodeList(tarpGlobals.MainForm.Get_Nodes, New System.EventArgs)
		End With

	End Sub

    ''' <summary>
    ''' Each selected relative name is joined to DirectoryStr.Text to rebuild a full path. The same
    ''' file can be added more than once, because duplicates are not checked.
    ''' </summary>
    Private Sub AddSelected_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSelected.Click
        Dim i As Integer
        For i = 0 To AvailableFile_List.SelectedItems.Count - 1
            FilesToProcess.Items.Add(DirectoryStr.Text & AvailableFile_List.SelectedItems(i))
        Next

    End Sub

    ''' <summary>
    ''' Adds the single full path picked in the dialog; nothing is added if the dialog is cancelled.
    ''' </summary>
    Private Sub AddUser_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddUser.Click
        With FileOpen
            .Title = "Please Select Output File"
            If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                If Not IsNothing(.FileName) Then FilesToProcess.Items.Add(.FileName)
            End If
        End With

    End Sub
End Class
End Namespace
