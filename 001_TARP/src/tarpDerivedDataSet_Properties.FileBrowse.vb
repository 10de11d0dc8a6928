' Handles both source-file browse buttons on the derived data set properties form. It sets up the
' shared FileOpen dialog, picks a filter from that side's source format and parameter, and opens
' it in the remembered output folder. Without a valid license, the dialog repeats until a sample
' file of an expected size is chosen or the user cancels. An accepted path is stored as source
' file A or B on CurrentDerivedDataSet, the time-step arrays are reset, the label shows the file,
' and the file's folder is saved as the startup preference.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.IO

Namespace TARP
Partial Class tarpDerivedDataSet_Properties
    Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
#End Region

	Private Sub UserFileBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UserFileBrowseB.Click, UserFileBrowseA.Click
		
		Dim fso As New Common.FSO2
		
		' Any runtime error jumps to ErrHandler, which may show a message and then always leaves
		' through ExitProcedure.
		On Error GoTo ErrHandler
		
		With FileOpen
			
			' Clearing the name means a cancelled dialog leaves an empty string, which then fails
			' the existence check after ShowDialog.
			.FileName = ""
			
			.Title = "Select Thermal Model Output File"
			' FilterIndex is 1-based in the order entries are appended here: 1 all files, 2
			' output, 3 TEMPF, 4 QNODEF/REPF, 5 REPF, 6 heatrate, 7 radk. Adding or reordering
			' entries shifts the indices chosen below.
			.Filter = "All Files (*.*)|*.*"
            .Filter = .Filter & "|Output Files (*.out,*.sot)|*.out;*.sot"
            .Filter = .Filter & "|TMG Output Files (TEMPF,*.tempf)|TEMPF;*.tempf"
            .Filter = .Filter & "|TMG Output Files (QNODEF,*.qnodef,REPF,*.repf)|QNODEF;*.qnodef;REPF;*.repf"
            .Filter = .Filter & "|TMG Output Files (REPF,*.repf)|REPF;*.repf"
            .Filter = .Filter & "|Heatrate Output Files (*.h,*.hr,*.hrt,*.hra,*.uv,*.ir,*.flx)|*.h;*.hr;*.hrt;*.hra;*.uv;*.ir;*.flx"
            .Filter = .Filter & "|Radk Output Files (*.k,*.rk,*.rad,*.rdk,*.rks)|*.k;*.rk;*.rad;*.rdk;*.rks"
			
			' One handler serves both buttons; the sender's name selects side A, and any other
			' sender is treated as side B.
			If eventSender.name = "UserFileBrowseA" Then
				
				Select Case CurrentDerivedDataSet.SourceFormatA
					
					Case "C&R_OUT", "SINDA/G", "ESABLK", "ESATBL"
						
						.FilterIndex = 2
						
					Case "TMG"
						
						' For example, format "TMG" with parameter "Q" selects index 4, the
						' QNODEF/REPF filter. A parameter not listed leaves FilterIndex at
						' whatever value the dialog already held.
						Select Case CurrentDerivedDataSet.SourceParameterA
							
							Case "T"
								.FilterIndex = 3
							Case "Q"
								.FilterIndex = 4
							Case "G"
								.FilterIndex = 5
						End Select
						
					Case "DESKTOP", "TSS"
						
						Select Case CurrentDerivedDataSet.SourceParameterA
							
							Case "Q"
								.FilterIndex = 6
							Case "Q"""
								.FilterIndex = 6
							Case "G"
								.FilterIndex = 7
						End Select
						
					Case Else
						
						.FilterIndex = 1
				End Select
				
			Else
				
				' Side B repeats the side A mapping, using the B format and parameter fields.
				Select Case CurrentDerivedDataSet.SourceFormatB
					
					Case "C&R_OUT", "SINDA/G", "ESABLK", "ESATBL"
						
						.FilterIndex = 2
						
					Case "TMG"
						
						Select Case CurrentDerivedDataSet.SourceParameterB
							
							Case "T"
								.FilterIndex = 3
							Case "Q"
								.FilterIndex = 4
							Case "G"
								.FilterIndex = 5
						End Select
						
					Case "DESKTOP", "TSS"
						
						Select Case CurrentDerivedDataSet.SourceParameterB
							
							Case "Q"
								.FilterIndex = 6
							Case "Q"""
								.FilterIndex = 6
							Case "G"
								.FilterIndex = 7
						End Select
						
					Case Else
						
						.FilterIndex = 1
				End Select
			End If
			
			' Falls back to the drive root when no folder is remembered or the remembered folder
			' no longer exists.
			If tarpSession.tarpPreference.StartupFolderOut = "" Then
				.InitialDirectory = "c:\"
			Else
				If fso.FolderExists(tarpSession.tarpPreference.StartupFolderOut) Then
					.InitialDirectory = tarpSession.tarpPreference.StartupFolderOut
				Else
					.InitialDirectory = "c:\"
				End If
			End If
			
			.ShowDialog()
			
			If IsNothing(.FileName) Then GoTo ExitProcedure
			If Not fso.FileExists(.FileName) Then GoTo ExitProcedure
			
			' Without a valid license, the loop keeps the user in the dialog until the chosen path
			' passes one of the sample checks.
			If (tarpGlobals.ValidLicense = False) Then
				Dim getOut As Boolean = ((False))
				Do While ((getOut = False))
					
					' Paths are compared upper-cased, so case differences do not matter. A sample
					' path passes only when the file exists and its size equals the byte count in
					' that branch.
					Select Case .FileName.ToUpper
						Case ""
							GoTo ExitProcedure
						Case (tarpGlobals.AppPath & "\Samples\sample_heatmap.out").ToUpper
							If ((fso.FileExists((tarpGlobals.AppPath & "\Samples\sample_heatmap.out"))) AndAlso (CInt(fso.GetFile((tarpGlobals.AppPath & "\Samples\sample_heatmap.out")).Size) = 4419676)) Then
								
								getOut = True
							End If
						Case (tarpGlobals.AppPath & "\Samples\sample_heatmap.out").ToUpper
							If ((fso.FileExists((tarpGlobals.AppPath & "\Samples\sample_heatmap.out"))) AndAlso (CInt(fso.GetFile((tarpGlobals.AppPath & "\Samples\sample_heatmap.out")).Size) = 5073349)) Then
								
								getOut = True
							End If
						Case (tarpGlobals.AppPath & "\Samples\sample_heatmap.inp").ToUpper
							' The .inp sample is accepted at either of two sizes.
							If ((fso.FileExists((tarpGlobals.AppPath & "\Samples\sample_heatmap.inp"))) AndAlso (CInt(fso.GetFile((tarpGlobals.AppPath & "\Samples\sample_heatmap.inp")).Size) = 55771)) Then
								
								getOut = True
							End If
							If ((fso.FileExists((tarpGlobals.AppPath & "\Samples\sample_heatmap.inp"))) AndAlso (CInt(fso.GetFile((tarpGlobals.AppPath & "\Samples\sample_heatmap.inp")).Size) = 55789)) Then
								
								getOut = True
							End If
						Case Else
							
					End Select
					
					If getOut Then Exit Do
					' Reopens the dialog in the Samples folder. Cancelling it yields an empty
					' name, which matches Case "" and leaves the handler.
					MsgBox("Only sample files may be opened in Demo Mode..Please select a TARP sample file")
					.FileName = ""
					.RestoreDirectory = False
					.InitialDirectory = tarpGlobals.AppPath & "\Samples"
					.ShowDialog()
				Loop 
			End If
			
			If Not .FileName = "" Then
				
				If eventSender.name = "UserFileBrowseA" Then
					
					CurrentDerivedDataSet.SourceFileA = .FileName
					
					' Both arrays are shrunk to one element, dropping time steps recorded for the
					' previously selected file.
					ReDim CurrentDerivedDataSet.OutputTimeStepsBool(0)
					ReDim CurrentDerivedDataSet.OutputTimeSteps(0)
					
					If tarpSession.tarpPreference.ShowFullPath Then
						UserFilenameA.Text = .FileName
						' Tag always keeps the full path, while Text shows either the full path or
						' only the file name, depending on ShowFullPath.
						UserFilenameA.Tag = .FileName
					Else
						UserFilenameA.Text = fso.GetFileName(.FileName)
						UserFilenameA.Tag = .FileName
					End If
					
				Else
					
					CurrentDerivedDataSet.SourceFileB = .FileName
					
					ReDim CurrentDerivedDataSet.OutputTimeStepsBool(0)
					ReDim CurrentDerivedDataSet.OutputTimeSteps(0)
					
					If tarpSession.tarpPreference.ShowFullPath Then
						UserFilenameB.Text = .FileName
						UserFilenameB.Tag = .FileName
					Else
						UserFilenameB.Text = fso.GetFileName(.FileName)
						UserFilenameB.Tag = .FileName
					End If
					
				End If
				
				' The saved folder becomes the initial directory for the next browse from either
				' button.
				tarpSession.tarpPreference.StartupFolderOut = fso.GetParentFolderName(.FileName)
				CurrentPreferences.SavePreferences()
				
			End If
			
		End With
		
ExitProcedure: 
		Exit Sub
ErrHandler: 
		' Error number 0 and 32755 exit silently; any other error shows its description before
		' exiting.
		If Not VB.Err.Number = 32755 And Not VB.Err.Number = 0 Then MsgBox("Error in DataSetProperties.UserFileBrowse.Click" & vbCrLf & VB.Err.Description & vbCrLf & "Please contact Northwind Analytics at support@northwind-analytics.example")
		GoTo ExitProcedure
	End Sub
	
End Class
End Namespace
