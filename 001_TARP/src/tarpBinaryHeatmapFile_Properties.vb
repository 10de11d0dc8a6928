' A Windows Forms dialog that edits one binary heatmap's settings: the thermal-model input and
' output paths, the output format, the subnetwork depth, the Stefan-Boltzmann constant, the
' temperature offset, the timestep and node filters and the boundary node list. The constructor
' keeps the heatmap in a shared field, and the handlers write control values straight into that
' object rather than into a copy. Load sizes the form to its controls and fills the lists from the
' stored data. Setting the output path detects the file's format from its first lines, reloads the
' data through GetCSVData and rebuilds the lists. Node filter and boundary arrays are 1-based,
' with slot 0 left empty, and are rebuilt from the list contents after each add or remove.
Imports TARP.tarpSession

Namespace TARP
Public Class tarpBinaryHeatmapFile_Properties

	''' <summary>
	''' The heatmap being edited. Because the field is Shared, a second instance of this form would
	''' replace it for every open instance.
	''' </summary>
	Friend Shared CurrentBHF As tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap = Nothing
	''' <summary>
	''' Snapshot of the heatmap, taken once in the constructor before any edits are made.
	''' </summary>
	Friend Shared OriginalBHF As tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
	''' <summary>
	''' Starts True so that the offset, timestep and reduce-network handlers ignore events raised
	''' while the designer and Load fill the controls. Load clears it as its very last step.
	''' </summary>
	Public Initializing As Boolean = True

	Sub New(BHF As tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap)
		MyBase.New()

		'This Sub New is needed by the Windows Form Designer.
		InitializeComponent()

		CurrentBHF = BHF
		OriginalBHF = BHF.Clone
		' ObjectName is assigned explicitly so the snapshot carries the same name as the edited
		' object.
		OriginalBHF.ObjectName = BHF.ObjectName
		' The caption set in the designer picks the heading. With no wildcard characters, Like
		' matches only the whole caption text.
		If Text Like "Static HeatMap" Then
			Text = "Static Heatmap Properties for " & BHF.ObjectName
		Else
			Text = "Binary Heatmap File Properties for " & BHF.ObjectName
		End If
	End Sub

	''' <summary>
	''' Fits the form to its controls, lists the enabled output formats, then shows the stored
	''' paths, numbers, timesteps, nodes, groups and boundaries.
	''' </summary>
	Private Sub tarpBinaryHeatmapFile_Properties_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
		Dim tMain As MainMenu
		Dim tToolBar As ToolBar
		Dim tStatus As StatusBar
		Dim tProgress As ProgressBar
		Dim i As Integer
		Dim ChildHeight As Long = 0
		Dim ChildWidth As Long = 0
		Dim haveProgress As Boolean = False
		Dim haveStatus As Boolean = False
		Dim haveToolBar As Boolean = False
		Dim haveMenu As Boolean = False

		' Bar-type controls are only recorded here. Every other control except Menu_line extends
		' the bounding box of the content area.
		For i = 0 To Controls.Count - 1
			If Controls(i).GetType.Name = "ProgressBar" Or Controls(i).GetType.Name = "ToolBar" Or Controls(i).GetType.Name = "StatusBar" Or Controls(i).GetType.Name = "MainMenu" Then
				If Controls(i).GetType.Name = "ProgressBar" Then
					tProgress = CType(Controls(i), ProgressBar)
					haveProgress = True
				End If
				If Controls(i).GetType.Name = "StatusBar" Then
					tStatus = CType(Controls(i), StatusBar)
					haveStatus = True
				End If
				If Controls(i).GetType.Name = "ToolBar" And Controls(i).Name = "Main_ToolBar" Then
					tToolBar = CType(Controls(i), ToolBar)
					haveToolBar = True
				End If
				' The form's Menu property is only checked while a bar-type control is being
				' visited. With no such control present, the menu allowance below is not added.
				If Not IsNothing(Menu) Then haveMenu = True
			Else
				If Not Controls(i).Name = "Menu_line" Then
					If ChildHeight < Controls(i).Top + Controls(i).Height Then ChildHeight = Controls(i).Top + Controls(i).Height
					If ChildWidth < Controls(i).Left + Controls(i).Width Then ChildWidth = Controls(i).Left + Controls(i).Width
				End If
			End If
		Next

		' Adds fixed margins to the content extent. For example, a lowest control at Top 300 and
		' Height 24 gives 324 + 55 = 379, then 12 more with a menu and the status bar's height if
		' one exists.
		Height = ChildHeight + 45 + 10
		If haveMenu Then Height += 12
		If Not IsNothing(tStatus) Then Height += tStatus.Height
		' A rightmost edge at 500 gives a width of 530, or 520 when the border is FixedSingle.
		Width = ChildWidth + 20 + 10
		If FormBorderStyle = Windows.Forms.FormBorderStyle.FixedSingle Then Width -= 10

		'check which output formats are turned on
		UserFormat.Items.Clear()
		' One preference enables all three C&R entries together.
		If tarpPreference.IncludeSINDA85 Then
			UserFormat.Items.Add("C&R_OUT")
			UserFormat.Items.Add("C&R_SAV")
			UserFormat.Items.Add("C&R_CSR")
		End If
		If tarpPreference.IncludeSindaG Then UserFormat.Items.Add("SINDA/G")
		If tarpPreference.IncludeTAK Then UserFormat.Items.Add("TAK")
		If tarpPreference.IncludeESABLK Then UserFormat.Items.Add("ESABLK")

		' Assigning this text raises InputFile_TextChanged, which stores the path back only if the
		' file exists.
		InputFile.Text = CurrentBHF.TMMInputFile
		' Assigning OutputFile.Text raises OutputFile_TextChanged. If the stored path names an
		' existing file, this reruns format detection and reloads the data before the saved lists
		' below are applied. The stored boundaries and format are put back after that rescan.
		Dim StoredBoundaries() As String = CurrentBHF.BoundaryNodes
		Dim StoredFormat As String = CurrentBHF.TMMFormat
		OutputFile.Text = CurrentBHF.TMMOutputFile
		CurrentBHF.BoundaryNodes = StoredBoundaries
		CurrentBHF.TMMFormat = StoredFormat
		' Shows the restored stored format rather than the detected one. If the text matches an
		' item, the selection handler writes the same value back.
		UserFormat.Text = CurrentBHF.TMMFormat

		SubnetworkLevels.Text = CurrentBHF.SubNetworkLevels
		' Shown in scientific notation with three decimals. StefanBoltzman_TextChanged does not
		' check Initializing, so the stored sigma is replaced by this rounded value.
		StefanBoltzman.Text = Format(CurrentBHF.LocalSigma, "0.000E-00")
		' TempOffset_TextChanged checks Initializing, so this two-decimal text is not written back
		' while the form loads.
		TempOffset.Text = Format(CurrentBHF.LocalToffset, "0.00")
		FilterOnlyForTMM.Checked = CurrentBHF.ReduceNetwork
		If Not IsNothing(CurrentBHF.Temps) Then
			With CurrentBHF.Temps
				' Re-asserted so that the SetSelected calls below do not rewrite
				' OutputTimeStepsBool partway through the fill.
				Initializing = True
				FilterByTimesteps.Items.Clear()
				Dim TimeStepIndex As Integer
				' Each timestep's stored output flag becomes its selection state in the list.
				For TimeStepIndex = 0 To .TimeSteps.GetUpperBound(0)
					If Not IsNothing(.TimeSteps(TimeStepIndex)) Then
						FilterByTimesteps.Items.Add(.TimeSteps(TimeStepIndex))
						FilterByTimesteps.SetSelected(TimeStepIndex, CurrentBHF.Temps.OutputTimeStepsBool(TimeStepIndex))
					End If
				Next
				AvailableNodesAndGroups.Items.Clear()
				Dim GroupIndex As Integer
				Dim i1 As Integer
				Dim i2 As Integer
				Dim i3 As Integer
				Dim i4 As Integer
				' Lists root groups depth-first, with each child placed right after its parent,
				' down to five levels. For example, Root→A→B→C lists A, B, C. Groups deeper than
				' five levels are not shown.
				For GroupIndex = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
					If CurrentBHF.Temps.LocalGroups(GroupIndex).ParentGroup = "Root" Then
						AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(GroupIndex).GroupName)
						For i1 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
							If CurrentBHF.Temps.LocalGroups(i1).ParentGroup = CurrentBHF.Temps.LocalGroups(GroupIndex).GroupName Then
								AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i1).GroupName)
								For i2 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
									If CurrentBHF.Temps.LocalGroups(i2).ParentGroup = CurrentBHF.Temps.LocalGroups(i1).GroupName Then
										AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i2).GroupName)
										For i3 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
											If CurrentBHF.Temps.LocalGroups(i3).ParentGroup = CurrentBHF.Temps.LocalGroups(i2).GroupName Then
												AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i3).GroupName)
												For i4 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
													If CurrentBHF.Temps.LocalGroups(i4).ParentGroup = CurrentBHF.Temps.LocalGroups(i3).GroupName Then
														AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i4).GroupName)
													End If
												Next
											End If
										Next
									End If
								Next
							End If
						Next
					End If
				Next
				'Add Nodes to list
				For NodeIndex = 0 To .NodeList.GetUpperBound(0)
					' A leading "-" marks a boundary node. The dash is removed for display, so
					' boundary and ordinary nodes look the same in the list.
					If Not IsNothing(.NodeList(NodeIndex)) Then
						If .NodeList(NodeIndex).Substring(0, 1) = "-" Then
							AvailableNodesAndGroups.Items.Add(.NodeList(NodeIndex).Substring(1))
						Else
							AvailableNodesAndGroups.Items.Add(.NodeList(NodeIndex))
						End If
					End If
				Next NodeIndex
				' Adds each dash-marked node to Boundaries once. The search loop ends with
				' NewIndex equal to Count only when no match was found.
				For NodeIndex = 0 To .NodeList.GetUpperBound(0)
					If Not IsNothing(.NodeList(NodeIndex)) Then
						If .NodeList(NodeIndex).Substring(0, 1) = "-" Then
							Dim NewIndex As Integer
							For NewIndex = 0 To Boundaries.Items.Count - 1
								If Boundaries.Items.Item(NewIndex) = .NodeList(NodeIndex).Substring(1) Then
									Exit For
								End If
							Next
							If NewIndex = Boundaries.Items.Count Then
								'add it to the boundaries list
								Boundaries.Items.Add(.NodeList(NodeIndex).Substring(1))
							End If
						End If
					End If
				Next NodeIndex
			End With
		End If
		' An upper bound above 0 means slot 1 onward holds stored entries. For example, an upper
		' bound of 3 puts three nodes in the filter list.
		If CurrentBHF.NodeSubNetwork.GetUpperBound(0) > 0 Then
			FilterByNodes.Items.Clear()
			For NodeIndex = 1 To CurrentBHF.NodeSubNetwork.GetUpperBound(0)
				FilterByNodes.Items.Add(CurrentBHF.NodeSubNetwork(NodeIndex))
			Next
			' The stored boundary array replaces the boundaries that the scan above added to the
			' list.
			Boundaries.Items.Clear()
			For BoundaryIndex = 1 To CurrentBHF.BoundaryNodes.GetUpperBound(0)
				Boundaries.Items.Add(CurrentBHF.BoundaryNodes(BoundaryIndex))
			Next
			Dim t As String
			t = ""
			' Joins the non-blank entries as ", A, B". The text stays empty when every entry is
			' blank.
			For BoundaryIndex = 1 To CurrentBHF.BoundaryNodes.GetUpperBound(0)
				If Not CurrentBHF.BoundaryNodes(BoundaryIndex).Trim = "" Then
					t &= ", " & CurrentBHF.BoundaryNodes(BoundaryIndex)
				End If
			Next
			If t = "" Or t.Length < 2 Then
				'Set defaults again
				ReDim CurrentBHF.BoundaryNodes(3)
				CurrentBHF.BoundaryNodes(1) = "SPACE.1"
				CurrentBHF.BoundaryNodes(2) = "SPACE.9999"
				CurrentBHF.BoundaryNodes(3) = "SPACE.99999"
			End If
		End If
		Initializing = False
	End Sub

	''' <summary>
	''' One handler serves both Browse buttons. The late-bound sender.Name decides the dialog
	''' filters and which text box receives the path.
	''' </summary>
	Private Sub InputFileBrowse_Click(sender As System.Object, e As System.EventArgs) Handles OutputFileBrowse.Click, InputFileBrowse.Click
		Dim tFSO As New Common.FSO2

		FileOpen.CheckFileExists = True
		With FileOpen
			If sender.Name = "InputFileBrowse" Then
				.Filter = "All Files (*.*)|*.*"
				.Filter &= "|TMM Input Files (*.inp;*.s85;*.dat;*.sin;*.esa;*.d;*.tak)|*.inp;*.s85;*.sin;*.dat;*.esa;*.d;*.tak" & _
					"|SINDA/FLUINT Input Files (*.inp;*.s85)|*.inp;*.s85|SINDA/G Input Files (*.dat;*.sin)|*.dat;*.sin|ESATAN Input Files (*.esa;*.d)|*.esa;*.d|TAK 2000 Input Files (*.tak)|*.tak"
				.Title = "Please select Thermal Model Input File"
			ElseIf sender.Name = "OutputFileBrowse" Then
				.Filter = "All Files (*.*)|*.*"
				.Filter &= "|Output Files (*.out,*.sot)|*.out;*.sot"
				.Title = "Please select Thermal Model Output File"
			End If
			' Preselects the second filter, which is the model-file filter for input and the
			' output-file filter for output.
			.FilterIndex = 2
			.FileName = ""
			.ShowDialog()
			' A cancelled dialog leaves FileName empty, so nothing changes.
			If .FileName = "" Then Exit Sub
			If sender.Name = "InputFileBrowse" Then
				If tFSO.FileExists(.FileName) Then
					InputFile.Text = .FileName
				End If
			End If
			If sender.Name = "OutputFileBrowse" Then
				If tFSO.FileExists(.FileName) Then
					' Assigning an existing output path triggers a full format scan and data
					' reload in OutputFile_TextChanged.
					OutputFile.Text = .FileName
				End If
			End If
		End With
	End Sub

	Private Sub FileView_Click(sender As System.Object, e As System.EventArgs) Handles OutputFileView.Click, InputFileView.Click
		Dim FileName As String

		' FileName stays empty for any other sender.
		If sender.Name = "InputFileView" Then FileName = InputFile.Text
		If sender.Name = "OutputFileView" Then FileName = OutputFile.Text

		OpenInProgram(FileName, tarpPreference.TextEditorPath, "")
	End Sub

	Private Sub InputFile_TextChanged(sender As System.Object, e As System.EventArgs) Handles InputFile.TextChanged
		Dim FSO As New Common.FSO2
		' Partial paths typed in the box leave the stored input path unchanged.
		If FSO.FileExists(InputFile.Text) Then
			CurrentBHF.TMMInputFile = InputFile.Text
		End If
	End Sub

	''' <summary>
	''' For an existing output file, identifies the format from signature lines, reloads the
	''' temperature data, and rebuilds the timestep, node and boundary lists along with the boundary
	''' array.
	''' </summary>
	Private Sub OutputFile_TextChanged(sender As System.Object, e As System.EventArgs) Handles OutputFile.TextChanged
		Dim FSO As New Common.FSO2
		' Ensures a data set exists so that the With block below always has a target.
		If IsNothing(CurrentBHF.Temps) Then CurrentBHF.Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
		If sender.name = "OutputFile" Then
			If Not OutputFile.Text = "" Then
				If FSO.FileExists(OutputFile.Text) Then
					With CurrentBHF.Temps
						.SourceFormat = ""
						.SourceFile = OutputFile.Text
						.LocalGroups = TarpGroups
						CurrentBHF.TMMOutputFile = OutputFile.Text
						Dim sFile As Common.StreamReaderPlus = Common.OpenStreamReader(.SourceFile, True, True, True)
						Dim lineCounter As Integer
						Dim Instring As String
						Dim FileFormat As String
						' Reads at most 500 lines. The first line that matches a signature sets
						' the format and stops the scan.
						For lineCounter = 1 To 500
							Instring = sFile.ReadLine
							If IsNothing(Instring) Then Exit For
							If Instring Like "*EUROPEAN  SPACE  AGENCY*" And Not FileFormat Like "ESA*" Then
								FileFormat = "ESABLK"
								.SourceParameter = "T"
								Exit For
							ElseIf Trim(Instring) Like "*'85 (SINDA '85)*" And Not FileFormat Like "C&R_OUT*" Then
								FileFormat = "C&R_OUT"
								.SourceParameter = "T"
								Exit For
							ElseIf Trim(Instring) Like "*S I N D A / F L U I N T*" And Not FileFormat Like "C&R_OUT*" Then
								FileFormat = "C&R_OUT"
								.SourceParameter = "T"
								Exit For
							ElseIf Trim(Instring) Like "*Cullimore and Ring Technologies, Inc.*" And Not FileFormat Like "C&R_OUT*" Then
								FileFormat = "C&R_OUT"
								.SourceParameter = "T"
								Exit For
							ElseIf (Instring Like "*J.D.GASKI SINDA/G*" Or Instring Like "*GASKI SINDA/G*") And Not FileFormat Like "SINDA/G*" Then
								FileFormat = "SINDA/G"
								.SourceParameter = "T"
								Exit For
							ElseIf Trim(Instring) Like "-99999*" And Not FileFormat Like "TMG*" Then
								FileFormat = "TMG"
								.SourceParameter = "T"
								Exit For
							ElseIf Trim(Instring) Like "Options for run:*" And Not (FileFormat Like "TMG-G*" Or FileFormat Like "TMG-Q REPF*") Then
								FileFormat = "TMG"
								.SourceParameter = "G"
								Exit For
							ElseIf Trim(Instring) Like "Thermal Analysis Kit*" And Not FileFormat Like "TAK-*" Then
								FileFormat = "TAK"
								.SourceParameter = "T"
								Exit For
							ElseIf Trim(Instring) = "C ***************** HEATRATE ARRAY DATA *****************" And Not FileFormat Like "TSS-*" Then
								FileFormat = "TSS"
								.SourceParameter = "Q"
								Exit For
							ElseIf Trim(Instring) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not FileFormat Like "DESKTOP-*" Then
								FileFormat = "DESKTOP"
								.SourceParameter = "Q"
								Exit For
							End If
						Next
						' Reaches 501 only when all 500 lines were read without a match. A file
						' that ends sooner stops without this message and leaves FileFormat empty.
						If lineCounter = 501 Then
							MsgBox("Format could not be identified")
						End If
						sFile.Close()
						FileWritten = False
						' Counts are reset so that GetCSVData rebuilds the data set from the new
						' source.
						.NoNodes = 0
						.NoTimesteps = 0
						' Whatever the detection chose, the data is loaded as parameter "T".
						.SourceParameter = "T"
						.SourceFile = OutputFile.Text
						.SourceFormat = FileFormat
						' The detected format replaces the stored format. Load restores the stored
						' one afterwards when this runs during startup.
						CurrentBHF.TMMFormat = FileFormat
						.SheetName = "Temperatures"
						' IsRunning is True only for the duration of the GetCSVData call.
						IsRunning = True
						.GetCSVData(, , , , , , Nothing)
						IsRunning = False
						FilterByTimesteps.Items.Clear()
						Dim TimeStepIndex As Integer
						For TimeStepIndex = 0 To .TimeSteps.GetUpperBound(0)
							If Not IsNothing(.TimeSteps(TimeStepIndex)) Then
								FilterByTimesteps.Items.Add(.TimeSteps(TimeStepIndex))
								' After a reload every timestep is selected. Outside Load, each
								' SetSelected raises the timestep handler, which rewrites
								' OutputTimeStepsBool to match.
								FilterByTimesteps.SetSelected(TimeStepIndex, True)
							End If
						Next
						AvailableNodesAndGroups.Items.Clear()
						Dim GroupIndex As Integer
						Dim i1 As Integer
						Dim i2 As Integer
						Dim i3 As Integer
						Dim i4 As Integer
						For GroupIndex = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
							If CurrentBHF.Temps.LocalGroups(GroupIndex).ParentGroup = "Root" Then
								AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(GroupIndex).GroupName)
								For i1 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
									If CurrentBHF.Temps.LocalGroups(i1).ParentGroup = CurrentBHF.Temps.LocalGroups(GroupIndex).GroupName Then
										AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i1).GroupName)
										For i2 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
											If CurrentBHF.Temps.LocalGroups(i2).ParentGroup = CurrentBHF.Temps.LocalGroups(i1).GroupName Then
												AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i2).GroupName)
												For i3 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
													If CurrentBHF.Temps.LocalGroups(i3).ParentGroup = CurrentBHF.Temps.LocalGroups(i2).GroupName Then
														AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i3).GroupName)
														For i4 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
															If CurrentBHF.Temps.LocalGroups(i4).ParentGroup = CurrentBHF.Temps.LocalGroups(i3).GroupName Then
																AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i4).GroupName)
															End If
														Next
													End If
												Next
											End If
										Next
									End If
								Next
							End If
						Next
						'Add Nodes to list
						For NodeIndex = 0 To .NodeList.GetUpperBound(0)
							If Not IsNothing(.NodeList(NodeIndex)) Then
								If .NodeList(NodeIndex).Substring(0, 1) = "-" Then
									AvailableNodesAndGroups.Items.Add(.NodeList(NodeIndex).Substring(1))
								Else
									AvailableNodesAndGroups.Items.Add(.NodeList(NodeIndex))
								End If
							End If
						Next NodeIndex

						'Re-Add Boundaries from scan
						' The boundaries the list already shows are stored first, as the list keeps them.
						ReDim CurrentBHF.BoundaryNodes(Boundaries.Items.Count + 200)
						Dim tIndex As Integer = 1
						For Each Shown As String In Boundaries.Items
							CurrentBHF.BoundaryNodes(tIndex) = Shown
							tIndex += 1
						Next
						For NodeIndex = 0 To .NodeList.GetUpperBound(0)
							If Not IsNothing(.NodeList(NodeIndex)) Then
								If .NodeList(NodeIndex).Substring(0, 1) = "-" Then
									Dim BoundIndex As Integer
									For BoundIndex = 0 To Boundaries.Items.Count - 1
										If Boundaries.Items.Item(BoundIndex) = .NodeList(NodeIndex).Substring(1) Then
											Exit For
										End If
									Next
									' Reached only when the node is not yet in the list. Such a
									' node goes to both the list and the array.
									If BoundIndex = Boundaries.Items.Count Then
										'add it to the boundaries list
										Boundaries.Items.Add(.NodeList(NodeIndex).Substring(1))
										' Grows the array by 50 more slots before the next write
										' would reach its last slot.
										If tIndex > CurrentBHF.BoundaryNodes.GetUpperBound(0) - 1 Then
											ReDim Preserve CurrentBHF.BoundaryNodes(tIndex + 50)
										End If
										CurrentBHF.BoundaryNodes(tIndex) = .NodeList(NodeIndex).Substring(1)
										tIndex += 1
									End If
								End If
							End If
						Next NodeIndex
						' Trims the array to the last filled slot. For example, two shown
						' boundaries plus one new one leave tIndex at 4, giving slots 1 to 3.
						If tIndex > 0 Then
							ReDim Preserve CurrentBHF.BoundaryNodes(tIndex - 1)
						Else
							CurrentBHF.BoundaryNodes = Nothing
						End If


					End With
				End If
			End If
		End If

	End Sub

	Private Sub UserFormat_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles UserFormat.SelectedIndexChanged
		' Writes the selected format straight through, with no check against the list of enabled
		' formats.
		CurrentBHF.TMMFormat = UserFormat.Text
	End Sub

	Private Sub TraceLevels_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SubnetworkLevels.SelectedIndexChanged
		If Not IsNothing(CurrentBHF) Then
			' Non-integer text leaves the stored level unchanged.
			If IsInteger(SubnetworkLevels.Text) Then
				CurrentBHF.SubNetworkLevels = CInt(SubnetworkLevels.Text)
			End If
		End If
	End Sub

	''' <summary>
	''' Copies the selected available items into the node filter, skipping any already present, then
	''' rebuilds NodeSubNetwork from the full list.
	''' </summary>
	Private Sub AddToNodefilter_Click(sender As System.Object, e As System.EventArgs) Handles AddToNodeFilter.Click
		Dim i As Integer
		Dim j As Integer
		For i = 0 To AvailableNodesAndGroups.Items.Count - 1
			If AvailableNodesAndGroups.GetSelected(i) Then
				For j = 0 To FilterByNodes.Items.Count - 1
					If AvailableNodesAndGroups.Items.Item(i) = FilterByNodes.Items.Item(j) Then
						Exit For
					End If
				Next j
				If j = FilterByNodes.Items.Count Then
					'Add it to the FilterByNodes List
					FilterByNodes.Items.Add(AvailableNodesAndGroups.Items.Item(i))
				End If
			End If
		Next i
		' Three filter items give an upper bound of 3, with the items in slots 1 to 3.
		ReDim CurrentBHF.NodeSubNetwork(FilterByNodes.Items.Count)
		For i = 0 To FilterByNodes.Items.Count - 1
			CurrentBHF.NodeSubNetwork(i + 1) = FilterByNodes.Items.Item(i)
		Next

	End Sub

	Private Sub RemoveFromNodeFilter_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles FilterByNodes.KeyUp
		Dim i As Integer
		If e.KeyCode = Windows.Forms.Keys.Delete Then
			' Removes items from the end backwards so that RemoveAt does not shift indexes still
			' to be visited.
			For i = FilterByNodes.Items.Count - 1 To 0 Step -1
				If FilterByNodes.GetSelected(i) Then
					FilterByNodes.Items.RemoveAt(i)
				End If
			Next
		End If
		' The array is rebuilt after any key release, not only after Delete.
		ReDim CurrentBHF.NodeSubNetwork(FilterByNodes.Items.Count)
		For i = 0 To FilterByNodes.Items.Count - 1
			CurrentBHF.NodeSubNetwork(i + 1) = FilterByNodes.Items.Item(i)
		Next
	End Sub

	Private Sub RemoveFromNodeFilter_Click(sender As System.Object, e As System.EventArgs) Handles RemoveFromNodeFilter.Click
		' Reuses the key handler with a synthetic Delete key so that the click and the key remove
		' items the same way.
		RemoveFromNodeFilter_KeyUp(FilterByNodes, New System.Windows.Forms.KeyEventArgs(Keys.Delete))
	End Sub

	''' <summary>
	''' Same add-without-duplicates logic as the node filter, applied to BoundaryNodes.
	''' </summary>
	Private Sub AddToBoundaries_Click(sender As System.Object, e As System.EventArgs) Handles AddToBoundaries.Click
		Dim i As Integer
		Dim j As Integer
		For i = 0 To AvailableNodesAndGroups.Items.Count - 1
			If AvailableNodesAndGroups.GetSelected(i) Then
				For j = 0 To Boundaries.Items.Count - 1
					If AvailableNodesAndGroups.Items.Item(i) = Boundaries.Items.Item(j) Then
						Exit For
					End If
				Next j
				If j = Boundaries.Items.Count Then
					'Add it to the Boundaries List
					Boundaries.Items.Add(AvailableNodesAndGroups.Items.Item(i))
				End If
			End If
		Next i
		ReDim CurrentBHF.BoundaryNodes(Boundaries.Items.Count)
		For i = 0 To Boundaries.Items.Count - 1
			CurrentBHF.BoundaryNodes(i + 1) = Boundaries.Items.Item(i)
		Next
	End Sub

	Private Sub RemoveFromBoundaries_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Boundaries.KeyUp
		Dim i As Integer
		If e.KeyCode = Windows.Forms.Keys.Delete Then
			' Iterating backwards keeps the remaining indexes valid as selected items are removed.
			For i = Boundaries.Items.Count - 1 To 0 Step -1
				If Boundaries.GetSelected(i) Then
					Boundaries.Items.RemoveAt(i)
				End If
			Next
		End If
		ReDim CurrentBHF.BoundaryNodes(Boundaries.Items.Count)
		For i = 0 To Boundaries.Items.Count - 1
			CurrentBHF.BoundaryNodes(i + 1) = Boundaries.Items.Item(i)
		Next
	End Sub

	Private Sub RemoveFromBoundaries_Click(sender As System.Object, e As System.EventArgs) Handles RemoveFromBoundaries.Click
		' Simulates Delete so that the removal and the array rebuild share one path.
		RemoveFromBoundaries_KeyUp(Boundaries, New System.Windows.Forms.KeyEventArgs(Keys.Delete))
	End Sub

	''' <summary>
	''' Pressing Enter applies the typed node range. Groups are always listed, and only nodes are
	''' filtered.
	''' </summary>
	Private Sub Filter_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Filter.KeyUp
		Dim tNodeRange As New Common.NodeRange

		If e.KeyCode = Windows.Forms.Keys.Enter Then
			tNodeRange.StoreRange(Filter.Text.ToUpper, Nothing)
			' An unparsable range leaves both lists as they were.
			If tNodeRange.TextRange = "Error" Then Exit Sub
			AvailableNodesAndGroups.Items.Clear()
			Dim GroupIndex As Integer
			Dim i1 As Integer
			Dim i2 As Integer
			Dim i3 As Integer
			Dim i4 As Integer
			For GroupIndex = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
				If CurrentBHF.Temps.LocalGroups(GroupIndex).ParentGroup = "Root" Then
					AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(GroupIndex).GroupName)
					For i1 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
						If CurrentBHF.Temps.LocalGroups(i1).ParentGroup = CurrentBHF.Temps.LocalGroups(GroupIndex).GroupName Then
							AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i1).GroupName)
							For i2 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
								If CurrentBHF.Temps.LocalGroups(i2).ParentGroup = CurrentBHF.Temps.LocalGroups(i1).GroupName Then
									AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i2).GroupName)
									For i3 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
										If CurrentBHF.Temps.LocalGroups(i3).ParentGroup = CurrentBHF.Temps.LocalGroups(i2).GroupName Then
											AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i3).GroupName)
											For i4 = 0 To CurrentBHF.Temps.LocalGroups.Count - 1
												If CurrentBHF.Temps.LocalGroups(i4).ParentGroup = CurrentBHF.Temps.LocalGroups(i3).GroupName Then
													AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.LocalGroups(i4).GroupName)
												End If
											Next
										End If
									Next
								End If
							Next
						End If
					Next
				End If
			Next
			For NodeIndex = 0 To CurrentBHF.Temps.NodeList.GetUpperBound(0)
				If Not IsNothing(CurrentBHF.Temps.NodeList(NodeIndex)) Then
					If CurrentBHF.Temps.NodeList(NodeIndex).Substring(0, 1) = "-" Then
						' Dash-marked nodes are checked against the range without their leading
						' dash, matching the name as it is displayed.
						If tNodeRange.CheckRange(CurrentBHF.Temps.NodeList(NodeIndex).Substring(1), True) Then
							AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.NodeList(NodeIndex).Substring(1))
						End If
					Else
						If tNodeRange.CheckRange(CurrentBHF.Temps.NodeList(NodeIndex), True) Then
							AvailableNodesAndGroups.Items.Add(CurrentBHF.Temps.NodeList(NodeIndex))
						End If
					End If
				End If
			Next NodeIndex
			' Adds any missing boundary nodes to the list regardless of the range. BoundaryNodes
			' is not rewritten here, so the array catches up only on the next add or remove.
			For NodeIndex = 0 To CurrentBHF.Temps.NodeList.GetUpperBound(0)
				If Not IsNothing(CurrentBHF.Temps.NodeList(NodeIndex)) Then
					If CurrentBHF.Temps.NodeList(NodeIndex).Substring(0, 1) = "-" Then
						Dim iIndex As Integer
						For iIndex = 0 To Boundaries.Items.Count - 1
							If Boundaries.Items.Item(iIndex) = CurrentBHF.Temps.NodeList(NodeIndex).Substring(1) Then
								Exit For
							End If
						Next
						If iIndex = Boundaries.Items.Count Then
							'add it to the boundaries list
							Boundaries.Items.Add(CurrentBHF.Temps.NodeList(NodeIndex).Substring(1))
						End If
					End If
				End If
			Next NodeIndex
		End If
	End Sub

	Private Sub StefanBoltzman_TextChanged(sender As System.Object, e As System.EventArgs) Handles StefanBoltzman.TextChanged
		If Not IsNothing(CurrentBHF) Then
			' There is no Initializing check here, so any numeric text, including the text set by
			' Load, is stored.
			If IsNumeric(StefanBoltzman.Text) Then
				CurrentBHF.LocalSigma = CSng(StefanBoltzman.Text)
			End If
		End If
	End Sub

	Private Sub TempOffset_TextChanged(sender As System.Object, e As System.EventArgs) Handles TempOffset.TextChanged
		If Not Initializing Then
			If IsNumeric(TempOffset.Text) Then
				' Non-numeric text, such as a lone minus sign while typing, leaves the stored
				' offset unchanged.
				CurrentBHF.LocalToffset = CSng(TempOffset.Text)
			End If
		End If
	End Sub

	Private Sub FilterByTimesteps_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles FilterByTimesteps.SelectedIndexChanged
		If Not Initializing Then
			' Rebuilds the flag array with one entry per listed timestep, in list order.
			ReDim CurrentBHF.Temps.OutputTimeStepsBool(FilterByTimesteps.Items.Count - 1)
			Dim tIndex As Integer
			For tIndex = 0 To FilterByTimesteps.Items.Count - 1
				CurrentBHF.Temps.OutputTimeStepsBool(tIndex) = FilterByTimesteps.GetSelected(tIndex)
			Next
		End If
	End Sub

	Private Sub FilterOnlyForTMM_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles FilterOnlyForTMM.CheckedChanged
		If Not Initializing Then
			' Ignored during Load so that setting the checkbox from the stored value does not
			' write back into the heatmap.
			CurrentBHF.ReduceNetwork = FilterOnlyForTMM.Checked
		End If
	End Sub
End Class
End Namespace
