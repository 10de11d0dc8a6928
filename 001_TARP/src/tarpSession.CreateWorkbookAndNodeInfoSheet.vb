' Builds one Excel workbook from a session's definitions. The data sets are read and written to
' sheets. Then come group formulas, plots, strip charts, tables, RADK compares and manipulations,
' heat map files and group albums, and a hidden sheet that receives the run's log. CreateWorkbook
' drives the run in a fixed order and shares the Excel application and workbook with the sheet
' writers through the shared fields, while the shared constructor fills the name-to-constant
' tables first. CreateNodeInfoSheet must run after every data set is read, since it gathers their
' node lists, and before the plots, which select its sheet by name. tarpGlobals.IsRunning doubles
' as a stop request: calling CreateWorkbook during a run clears it, and the run checks it after
' each Application.DoEvents.
Imports OpenTDv63
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports System.Threading
Imports System.IO.Compression

#Region "tarpSession Class"
Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    ''' <summary>
    ''' The Excel instance, workbook and sheet a workbook run drives, and the version number read
    ''' from xlApp.Version. NoOpen keeps the finished workbook from being opened afterwards.
    ''' </summary>
    Public Shared xlApp As Excel.Application, xlAppFirst As Excel.Application
    Public Shared xlBook As Excel.Workbook, xlSheet As Excel.Worksheet
    Public Shared ExcelVer As Single
    Public Shared NoOpen As Boolean

    ''' <summary>
    ''' Name to Excel constant lookups for the sheet writers: column 0 holds the name shown in the
    ''' dialogs, column 1 the constant as text. Each is sorted on column 0 for BinarySearch.
    ''' </summary>
    Public Shared xlColors(,) As String, xlLineTypes(,) As String, xlSymbols(,) As String, xlWeights(,) As String

    ''' <summary>
    ''' Column a radk compare sorts its differing conductors by (tarpRadkCompare.SortBy).
    ''' </summary>
    Public Enum RadkCompareSortColumn
        Delta = 0
        PercentDelta = 1
        DeltaTimesPercent = 2
    End Enum

    ''' <summary>
    ''' Fills the four lookups once, before the session is first used.
    ''' </summary>
    Shared Sub New()
        Dim Names() As String, Codes() As String, i As Integer
        ' The two lists are split into parallel arrays, so the name at position n pairs with the
        ' code at position n. A new color has to go into both lists at the same place, or every
        ' later name takes the wrong code. Codes must have at least as many entries as Names,
        ' since the loop reads Codes(i) for every name index.
        Names = Split("Black,White,Red,Bright Green,Blue,Yellow,Pink,Turquoise,Dark Red,Green,Dark Blue,Dark Yellow,Violet,Teal,Gray 25,Gray 50,Sky Blue,Light Turquoise,Light Green,Light Yellow,Pale Blue,Rose,Lavender,Tan,Light Blue,Aqua,Lime,Gold,Light Orange,Orange,Blue Gray,Dark Teal,Sea Green,Dark Green,Olive Green,Brown,Plum,Indigo,None,Default", ",")
        Codes = Split("1,2,3,4,5,6,7,8,9,10,11,12,13,14,15,16,33,34,35,36,37,38,39,40,41,42,43,44,45,46,47,49,50,51,52,53,54,55,-4142,-4105", ",")
        ' The table gets one row per name, for example 40 names give rows 0 to 39, with column 0
        ' for the name and column 1 for the code.
        ReDim xlColors(Names.GetUpperBound(0), 1)
        For i = 0 To Names.GetUpperBound(0)
            xlColors(i, 0) = Names(i) : xlColors(i, 1) = Codes(i)
        Next i
        ' Sorting happens only once the table is full, so the order of the literal lists is free.
        ' Code that looks a name up must search the sorted table and cannot rely on the positions
        ' used while filling. The whole two-column array is handed to QuickSort, which is how each
        ' code travels with its name.
        QuickSort(xlColors, 0, xlColors.GetUpperBound(0), True, Common.CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

        ' Five line styles store the integer value of an XlLineStyle member as text. The three
        ' density styles carry the literal codes 6, 7 and 8 instead of an enum member.
        ReDim xlLineTypes(7, 1)
        xlLineTypes(0, 0) = "Solid" : xlLineTypes(0, 1) = CInt(Excel.XlLineStyle.xlContinuous).ToString
        xlLineTypes(1, 0) = "Dashed" : xlLineTypes(1, 1) = CInt(Excel.XlLineStyle.xlDash).ToString
        xlLineTypes(2, 0) = "Dotted" : xlLineTypes(2, 1) = CInt(Excel.XlLineStyle.xlDot).ToString
        xlLineTypes(3, 0) = "Dash-Dot" : xlLineTypes(3, 1) = CInt(Excel.XlLineStyle.xlDashDot).ToString
        xlLineTypes(4, 0) = "Dash-Dot-Dot" : xlLineTypes(4, 1) = CInt(Excel.XlLineStyle.xlDashDotDot).ToString
        xlLineTypes(5, 0) = "Med Density" : xlLineTypes(5, 1) = "6"
        xlLineTypes(6, 0) = "High Density" : xlLineTypes(6, 1) = "7"
        xlLineTypes(7, 0) = "Low Density" : xlLineTypes(7, 1) = "8"
        QuickSort(xlLineTypes, 0, 7, True, Common.CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

        ' Most symbols store XlMarkerStyle values, but Dash and None take their values from
        ' XlLineStyle. The code column therefore mixes two enums, and a reader must not assume
        ' every code is a marker style.
        ReDim xlSymbols(10, 1)
        xlSymbols(0, 0) = "Square" : xlSymbols(0, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleSquare).ToString
        xlSymbols(1, 0) = "Diamond" : xlSymbols(1, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleDiamond).ToString
        xlSymbols(2, 0) = "Triangle" : xlSymbols(2, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleTriangle).ToString
        xlSymbols(3, 0) = "X" : xlSymbols(3, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleX).ToString
        xlSymbols(4, 0) = "Star" : xlSymbols(4, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleStar).ToString
        xlSymbols(5, 0) = "Dot" : xlSymbols(5, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleDot).ToString
        xlSymbols(6, 0) = "Dash" : xlSymbols(6, 1) = CInt(Excel.XlLineStyle.xlDash).ToString
        xlSymbols(7, 0) = "Circle" : xlSymbols(7, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleCircle).ToString
        xlSymbols(8, 0) = "Plus" : xlSymbols(8, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStylePlus).ToString
        xlSymbols(9, 0) = "None" : xlSymbols(9, 1) = CInt(Excel.XlLineStyle.xlLineStyleNone).ToString
        xlSymbols(10, 0) = "Default" : xlSymbols(10, 1) = CInt(Excel.XlMarkerStyle.xlMarkerStyleAutomatic).ToString
        QuickSort(xlSymbols, 0, 10, True, Common.CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

        ' Weights are plain numbers 1 to 4 in ascending order of thickness, stored as text like
        ' the other tables rather than as Excel enum members.
        ReDim xlWeights(3, 1)
        xlWeights(0, 0) = "Hairline" : xlWeights(0, 1) = "1"
        xlWeights(1, 0) = "Thin" : xlWeights(1, 1) = "2"
        xlWeights(2, 0) = "Medium" : xlWeights(2, 1) = "3"
        xlWeights(3, 0) = "Thick" : xlWeights(3, 1) = "4"
        QuickSort(xlWeights, 0, 3, True, Common.CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")
    End Sub

    ''' <summary>
    ''' Runs a complete workbook job on the session's collections. It picks a log file and writes
    ''' the session, preferences and diagnostics into it, then checks the definitions. It decides
    ''' whether any Excel output is wanted and, if so, starts Excel and opens a template or a blank
    ''' book, saved straight to the output path. It then reads every kind of data set, writes their
    ''' sheets, and builds NodeInfo, backloads, group formulas and the chart and table sheets. Last
    ''' it embeds the log and saves. Errors fall into one outer Catch, and every route ends by
    ''' restoring tarpGroups and the form's controls.
    ''' </summary>
    Public Sub CreateWorkbook()
        ' Nothing in the method sets this to False, so the closing save loop is ended only by its
        ' own Exit While statements or by HasExcelOutput being False.
        Dim AddExcelSheetSuccess As Boolean = True
        ' SteadyState collects model node descriptions for NodeInfo. pXL2 is read only for a
        ' compare heat map, as the second model. Both are set to Nothing before the heat map files
        ' are made.
        Dim SteadyState As New ThermalModel, pXL2 As New ThermalModel
        Dim FSO As New Common.FSO2, HasExcelOutput As Boolean = True
        Dim TimeA As Date, TempCol As Integer = 3
        Dim MsgThread As Common.MsgBoxThread
        Dim SReader2 As StreamReaderPlus
        Dim LastErr As String, SReaderLine As String
        ' FileNum is a Byte, so each loop that numbers log or scratch file names can count only to
        ' 255. One more increment overflows, and the exception reaches the outer Catch.
        Dim i As Integer, j As Integer, k As Integer, count As Integer, GroupsCopy As tarpGroupCollection, FileNum As Byte
        Dim NewSReader As StreamReaderPlus, NewSReader2 As StreamReaderPlus, SReaderNewLine As String
        Dim SWriteLine As String, TemplateFilename As String, Filename As String
        Dim Sheets() As String
        Dim tmpSeparator As Boolean, tmpDel As String, tmpThousand As String
        Dim Ans As MsgBoxResult, AnsBool As Boolean
        Dim NodeListString As String, NewNodeStr As String
        Dim NodeListCount As Integer, NodeListLast As Integer
        Dim tmpString() As String, FilterCount As Integer, ParseCount As Integer
        Dim LineCount As Integer, ValueCount As Integer
        Dim RefCount As Integer, TempColA As Integer

        ' This test runs before IsRunning or any other state is touched, so a missing output name
        ' leaves the form exactly as it was.
        If AdditionalFiles.ExcelOutputFile.ToString.Trim = "" Then
            MsgBox("Excel Output Workbook not specified...Please specify and try again.")
            Exit Sub
        End If
        ' Every sheet writer below receives TempCol + 1, that is column 6, as its column argument.
        TempCol = 5
        ' The same button starts and stops a run. If a run is already going, this call only clears
        ' IsRunning and resets the button; the running call notices at its next
        ' Application.DoEvents check and jumps to CleanUp. Otherwise the button switches to its
        ' cancel state and the flag is raised.
        If tarpGlobals.IsRunning Then
            _SetToMakeXL()
            tarpGlobals.IsRunning = False
            Exit Sub
        Else
            _SetToCancel()
            tarpGlobals.IsRunning = True
        End If
        ' For heat map work the input model files come from the binary heat map definitions. The
        ' first definition supplies input A and its format. A second definition, when there are
        ' exactly two, supplies input B for a compare.
        If tarpWorkBookProperties.HeatMap Or tarpWorkBookProperties.CompareHeatMap Then
            If tarpBinaryHeatmaps.Count > 0 Then
                If Trim(AdditionalFiles.ExcelOutputFile) = "" Then
                    AdditionalFiles.ExcelOutputFile = FSO.GetParentFolderName(tarpBinaryHeatmaps(0).TMMOutputFile) & IIf(FSO.GetParentFolderName(tarpBinaryHeatmaps(0).TMMOutputFile) Like "*\", "", "\").ToString & FSO.GetBaseName(tarpBinaryHeatmaps(0).TMMOutputFile) & ".xlsx"
                Else

                End If
                AdditionalFiles.InputFileA = tarpBinaryHeatmaps(0).TMMInputFile
                AdditionalFiles.InputFileFormatA = tarpBinaryHeatmaps(0).TMMFormat
            End If
            If tarpBinaryHeatmaps.Count = 2 Then
                AdditionalFiles.InputFileB = tarpBinaryHeatmaps(1).TMMInputFile
                AdditionalFiles.InputFileFormatB = tarpBinaryHeatmaps(1).TMMFormat
            End If
        End If
        Try
            ' A session used only for RADK manipulations, backloads or binary heat maps may still
            ' hold a single data set with no source file. When no plots, tables, graphical tables,
            ' groups or parameters need data, that placeholder is removed by sheet name so the
            ' data set loop does not try to read it.
            If (tarpRadkManipulations.Count > 0 OrElse tarpBackloads.Count > 0 OrElse tarpBinaryHeatmaps.Count > 0) AndAlso tarpDataSets.Count = 1 AndAlso tarpDataSets(0).SourceFile = "" Then
                If tarpPlots.Count + tarpTables.Count + tarpGraphicalTables.Count + tarpGroups.Count + tarpParameters.Count = 0 Then
                    tarpDataSets.Remove(tarpDataSets(0).SheetName)
                End If
            End If
            ' Cleared per run, so the closing message and the log deletion test react only to
            ' errors of this run.
            tarpGlobals.ErrorEncountered = False
            ' ----------- START WRITING LOG FILE -------------
            If SessionFilename <> "" And SessionFilename <> "Unnamed.trp" Then
                ' we have a session file....use that folder for log
                tarpGlobals.LogFile = FSO.GetParentFolderName(SessionFilename) & IIf(FSO.GetParentFolderName(SessionFilename) Like "*\", "", "\").ToString & FSO.GetBaseName(SessionFilename) & ".log"
            ElseIf tarpDataSets.Count > 0 AndAlso FSO.FileExists(tarpDataSets(0).SourceFile) Then
                ' no existing session file....use TAR file folder
                tarpGlobals.LogFile = FSO.GetParentFolderName(tarpDataSets(0).SourceFile) & IIf(FSO.GetParentFolderName(tarpDataSets(0).SourceFile) Like "*\", "", "\").ToString & "TARP.log"
                ' Without a session file the log goes beside the first data set's file. Names are
                ' tried in turn until one is free: TARP.log, then TARP1.log, TARP2.log and so on.
                ' A session-file log, by contrast, is reused under the session's base name, for
                ' example Case.trp gives Case.log.
                FileNum = 0
                While FSO.FileExists(tarpGlobals.LogFile)
                    ' log file is open in another instance of TARP or name is already taken....modify name
                    FileNum += 1
                    tarpGlobals.LogFile = FSO.GetParentFolderName(tarpDataSets(0).SourceFile) & IIf(FSO.GetParentFolderName(tarpDataSets(0).SourceFile) Like "*\", "", "\").ToString & "TARP" & FileNum.ToString & ".log"
                End While
            Else
                ' use APPDATA\BRIRENEX
                tarpGlobals.LogFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                ' With neither a session file nor an existing data set file, the log goes to a
                ' fixed subfolder of the roaming application data folder, numbered in the same way
                ' when a name is taken.
                tarpGlobals.LogFile = IO.Path.Combine(tarpGlobals.LogFile, "BRIRENEX")
                tarpGlobals.LogFile = IO.Path.Combine(tarpGlobals.LogFile, "TARP.log")
                ' log file is open in another instance of TARP or name is already taken....modify name
                While FSO.FileExists(tarpGlobals.LogFile)
                    FileNum += 1
                    tarpGlobals.LogFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                    tarpGlobals.LogFile = IO.Path.Combine(tarpGlobals.LogFile, "BRIRENEX")
                    tarpGlobals.LogFile = IO.Path.Combine(tarpGlobals.LogFile, "TARP" & FileNum.ToString & ".log")
                End While
                ' Only in this fallback branch is the chosen log opened as a test. If it cannot be
                ' opened, or the open returns Nothing, the run stops here with IsRunning cleared
                ' and the button reset, before Excel is started.
                Try
                    tarpGlobals.LogStream = OpenStreamWriter(tarpGlobals.LogFile, True, True, True)
                Catch ex As Exception
                    MsgBox("Could not save TARP.log to " & tarpGlobals.LogFile)
                    tarpGlobals.IsRunning = False
                    _SetToMakeXL()
                    Exit Sub
                End Try
                If IsNothing(tarpGlobals.LogStream) Then
                    MsgBox("Error Opening TextStream for TARP.log file")
                    tarpGlobals.IsRunning = False
                    _SetToMakeXL()
                    Exit Sub
                End If
                ' The test stream is closed straight away so that SaveSession below can write the
                ' session into the same file.
                tarpGlobals.LogStream.Close()
                tarpGlobals.LogStream = Nothing
            End If
            ' SAVE THE SESSION JUST IN CASE OF ERROR LATER
            Dim origsessionfile As String = SessionFilename
            ' The session is written into the log file first, so the log starts with the full set
            ' of definitions the run used. SessionFilename is copied before the call and put back
            ' after it. Later steps that test or save the session therefore still see the user's
            ' session name, whatever the call left in it.
            SaveSession(tarpGlobals.LogFile)
            SessionFilename = origsessionfile
            ' SAVE LOG FILE
            tarpGlobals.LogStream = New StreamWriterPlus(tarpGlobals.LogFile, True)
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": End of Session Information..")
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Start of Preferences..")

            ' write preference file
            SReader2 = OpenStreamReader(tarpPreferences.PreferenceFile, True, True, True)
            ' The preference file is copied into the log line by line, unchanged, until ReadLine
            ' returns Nothing at its end.
            While True
                SReaderLine = SReader2.ReadLine
                If IsNothing(SReaderLine) Then Exit While
                tarpGlobals.LogStream.WriteLine(SReaderLine)
            End While
            SReader2.Close()

            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": End of Preferences..")
            tarpGlobals.LogStream.WriteLine("")
            If tarpGlobals.TARPGOVT Then
                tarpGlobals.LogStream.WriteLine("** Government User **")
            End If

            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Start of Run-Time Diagnostics..")
            tarpGlobals.LogStream.WriteLine("")
            ' A result starting with "FATAL:" ends the run before Excel is started. The log is
            ' closed here by hand because this exit skips the CleanUp label that would otherwise
            ' close it.
            LastErr = CheckDefinitions(False)
            If LastErr Like "FATAL:*" Then
                tarpGlobals.IsRunning = False
                tarpGlobals.LogStream.Close()
                tarpGlobals.LogStream = Nothing
                _SetToMakeXL()
                Exit Sub
            End If
            ' The same check runs again with the same argument and the same handling of a fatal
            ' result.
            LastErr = CheckDefinitions(False)
            If LastErr Like "FATAL:*" Then
                tarpGlobals.IsRunning = False
                tarpGlobals.LogStream.Close()
                tarpGlobals.LogStream = Nothing
                _SetToMakeXL()
                Exit Sub
            End If
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": DATA CHECK OK...PROCEED")
            tarpGlobals.LogStream.WriteLine("")

            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Prompting for Session Save")
            Dim SaveDialog As New SaveFileDialog ' reset prior to save to avoid selected file being automatically set
            ' The save prompt appears only when the session changed. A file dialog is shown only
            ' if there is no session name or its file does not exist. When a main form is set, the
            ' dialog is owned by it, so it opens in front of it.
            If tarpGlobals.SessionChanged Then
                Ans = MsgBox("Do you wish to save this session?", MsgBoxStyle.YesNo)
                If Ans = MsgBoxResult.Yes Then
                    If IsNothing(SessionFilename) OrElse Not FSO.FileExists(SessionFilename) Then
                        With SaveDialog
                            .FileName = ""
                            .Filter = "All Files (*.*)|*.*|TARP Session Files (*.trp)|*.trp"
                            .Title = "Please Select TARP Session File to Save Current Configuration"
                            .FilterIndex = 2
                            If Not IsNothing(tarpGlobals.MainForm) Then
                                SaveDialog.ShowDialog(tarpGlobals.MainForm)
                            Else
                                SaveDialog.ShowDialog()
                            End If
                            SessionFilename = .FileName
                        End With
                    End If
                    ' After a cancelled dialog FileName is empty, so neither branch saves. A name
                    ' chosen for a file not yet on disk takes the second branch. Either way
                    ' SessionChanged ends False.
                    If FSO.FileExists(SessionFilename) Then
                        tarpGlobals.CurSession.SaveSession(SessionFilename)
                        tarpGlobals.SessionChanged = True
                    ElseIf Not IsNothing(SessionFilename) AndAlso SessionFilename <> "" Then ' no file selected, so automatically save as unnamed.trp
                        tarpGlobals.CurSession.SaveSession(SessionFilename)
                    End If
                End If
                tarpGlobals.SessionChanged = False
            End If

            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Deleting Excel Output file if it exists")
            ' Status and the progress bar are touched only when FormOutput is True, as in most
            ' steps below.
            If FormOutput = True Then
                Status.Panels(0).Text = "Opening Excel"
                Status.Panels(2).Text = ""
            End If
            ' HasExcelOutput decides whether Excel is started at all. It is False only when nothing
            ' would be written to a workbook. Heat maps, RADK ListToExcel actions, and backloads
            ' that send sinks or backload data to Excel turn it back on.
            If (tarpDataSets.Count + tarpPlots.Count + tarpTables.Count + tarpGraphicalTables.Count + tarpRadkCompares.Count + tarpStaticHeatmaps.Count + tarpDerivedDataSets.Count + tarpMinMaxDataSets.Count + tarpUserDataSets.Count) = 0 Then
                HasExcelOutput = False
            End If
            ' Heat map work always needs the template workbook, so it switches Excel output on
            ' even when every collection counted above is empty.
            If tarpWorkBookProperties.HeatMap Or tarpWorkBookProperties.CompareHeatMap Or tarpBinaryHeatmaps.Count > 0 Then
                HasExcelOutput = True
            End If
            If Not HasExcelOutput Then
                ' The scan stops at the first ListToExcel action in any manipulation. The backload
                ' scan stops at the first backload that sends sinks or backload data to Excel.
                ' Either one is enough to start Excel.
                For i = 0 To tarpRadkManipulations.Count - 1
                    For j = 0 To tarpRadkManipulations(i).Action.GetUpperBound(0)
                        If tarpRadkManipulations(i).Action(j) = tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToExcel Then
                            HasExcelOutput = True
                            Exit For
                        End If
                    Next j
                    If HasExcelOutput Then Exit For
                Next i
                For i = 0 To tarpBackloads.Count - 1
                    If tarpBackloads(i).OutputSinksToExcel Or tarpBackloads(i).OutputBackloadToExcel Then
                        HasExcelOutput = True
                        Exit For
                    End If
                Next i
            End If

            If HasExcelOutput Then
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Creating XL Object")
                tarpGlobals.ColChar = tarpPreference.ColChar
                tarpGlobals.RowChar = tarpPreference.RowChar
                ' With OpenMultipleExcelInstances a first, minimized Excel instance is started
                ' before the working one, so the run's workbook lives in a second instance. At
                ' cleanup the first instance is quit only if it holds no workbooks; otherwise it
                ' is made visible and left running.
                If tarpPreference.OpenMultipleExcelInstances Then
                    xlAppFirst = New Excel.Application
                    xlAppFirst.Visible = True
                    xlAppFirst.ScreenUpdating = True
                    xlAppFirst.WindowState = Excel.XlWindowState.xlMinimized
                End If
                xlApp = New Excel.Application
                xlApp.WindowState = Excel.XlWindowState.xlMinimized
                ' Visibility follows the HideExcelWorkbook preference now and is set once more
                ' after the workbook is open.
                xlApp.Visible = Not CBool(tarpPreference.HideExcelWorkbook)
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": XL Version: " & xlApp.Version & IIf(xlApp.Version.ToString.Trim = "9.0", " (2000)", IIf(xlApp.Version.ToString.Trim = "11.0", " (2003)", IIf(xlApp.Version.ToString.Trim = "12.0", " (2007)", IIf(xlApp.Version.ToString.Trim = "14.0", " (2010)", IIf(xlApp.Version.ToString.Trim = "15.0", " (2015)", " (Unknown)"))))).ToString)
                ' The version text, for example "14.0", is converted to a Single for the shared
                ' ExcelVer field. The log line above shows the same text with a label.
                ExcelVer = xlApp.Version
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening XL WorkBook")
                ' The macro template is needed when a backload sends sinks to Excel with T4
                ' averaging, or when a table has a parameter whose name starts with "Time". Each
                ' table's Parameters are checked from index 0 up to one below the upper bound.
                Dim NeedHelperMacro As Boolean = False
                If tarpBackloads.Count <> 0 Then
                    For i = 0 To tarpBackloads.Count - 1
                        If tarpBackloads(i).OutputSinksToExcel And tarpBackloads(i).UseT4Average Then
                            NeedHelperMacro = True
                            Exit For
                        End If
                    Next i
                End If
                If tarpTables.Count <> 0 Then
                    For i = 0 To tarpTables.Count - 1
                        For j = 0 To tarpTables(i).Parameters.GetUpperBound(0) - 1
                            If tarpTables(i).Parameters(j) Like "Time*" Then
                                NeedHelperMacro = True
                                Exit For
                            End If
                        Next j
                        If NeedHelperMacro Then Exit For
                    Next i
                End If
                ' TemplateFilename stays empty for a blank workbook, and the output name's
                ' extension is chosen from it below. A name ending in .xlsm keeps or gains .xlsm;
                ' anything else gets .xlsx.
                TemplateFilename = ""
                ' load template workbook
                If tarpWorkBookProperties.HeatMap Or tarpWorkBookProperties.CompareHeatMap Or tarpBinaryHeatmaps.Count <> 0 Then
                    ' The template is never opened in place. It is copied to the scratch directory
                    ' under the first free name, HeatMap.xlsm, then HeatMap1.xlsm and so on, and
                    ' the copy is opened. The copy, held in Filename, is deleted once the workbook
                    ' has been saved elsewhere. CopyFile does not overwrite, because the loop has
                    ' already found a free name.
                    ReDim Sheets(0)
                    Try
                        TemplateFilename = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        TemplateFilename = IO.Path.Combine(TemplateFilename, "BRIRENEX")
                        TemplateFilename = TemplateFilename & "\HeatMap.xlsm"
                        Filename = tarpGlobals.TARPScratchDirectory & "\HeatMap.xlsm"
                        FileNum = 0
                        While FSO.FileExists(Filename)
                            FileNum += 1
                            Filename = tarpGlobals.TARPScratchDirectory & "\HeatMap" & FileNum & ".xlsm"
                        End While
                        FSO.CopyFile(TemplateFilename, Filename, False)
                        xlBook = xlApp.Workbooks.Open(Filename)
                    Catch ex As Exception
                        ' When Excel reports version 9.0, a failure here ends the whole program
                        ' with End, not just the run.
                        If xlApp.Version.ToString.Trim = "9.0" Then
                            MsgBox("Problems exist opening the HeatMap template in Excel 2000." & vbCrLf & "Please contact Northwind Thermal Support at support@northwind.example")
                            End
                        End If
                        MsgBox(ex.Message)
                        MsgBox("Error opening HeatMap.xlsm template.  Please make sure file is in application directory")
                        ' Any other failure to open the template skips every output step and goes
                        ' straight to the cleanup that closes Excel.
                        GoTo CleanUPErrorHandler
                    End Try
                ElseIf tarpGroups.Count <> 0 Or tarpParameters.Count <> 0 Or NeedHelperMacro Then
                    ReDim Sheets(0)
                    Try ' Need the template to add macros
                        TemplateFilename = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        TemplateFilename = IO.Path.Combine(TemplateFilename, "BRIRENEX")
                        TemplateFilename = TemplateFilename & "\TARP.xlsm"
                        Filename = tarpGlobals.TARPScratchDirectory & "\TARP.xlsm"
                        FileNum = 0
                        While FSO.FileExists(Filename)
                            FileNum += 1
                            Filename = tarpGlobals.TARPScratchDirectory & "\TARP" & FileNum & ".xlsm"
                        End While
                        FSO.CopyFile(TemplateFilename, Filename, False)
                        xlBook = xlApp.Workbooks.Open(Filename)
                    Catch ex As Exception
                        TemplateFilename = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData)
                        TemplateFilename = IO.Path.Combine(TemplateFilename, "BRIRENEX")
                        MsgBox("Error opening TARP.xlsm template.  Please make sure file is in the " & TemplateFilename & " directory")
                        GoTo CleanUPErrorHandler
                    End Try
                Else ' Simplified Excel file for no groups/calculations
                    ' A blank workbook comes with default sheets. Their names are stored from
                    ' index 1 so they can be deleted at the end, once the run's own sheets exist.
                    ' In the template branches Sheets has only index 0, so nothing is deleted
                    ' later.
                    xlBook = xlApp.Workbooks.Add
                    ReDim Sheets(xlBook.Sheets.Count)
                    For i = 1 To xlBook.Sheets.Count
                        Sheets(i) = xlBook.Sheets.Item(i).name
                    Next i
                End If
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Workbook Properties")
                ' Set reset on exit should execution be aborted
                Try ' Problems with non-english language version of Excel
                    ' The user's separator settings are kept first so they can be put back at save
                    ' and at cleanup. Forcing "." and "," makes numbers the writers enter as text
                    ' read the same under any locale. If this block fails, Excel's own settings
                    ' stay, and whatever was captured before the failure is what gets restored.
                    tmpSeparator = xlApp.UseSystemSeparators
                    tmpDel = xlApp.DecimalSeparator
                    tmpThousand = xlApp.ThousandsSeparator
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Separators")
                    xlApp.UseSystemSeparators = False
                    xlApp.DecimalSeparator = "."
                    xlApp.ThousandsSeparator = ","
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Calculation")
                    ' Automatic calculation with a MaxChange of 0.001 is the run's default. The
                    ' group, sink and table steps switch to manual calculation around their work
                    ' and back to automatic afterwards.
                    xlApp.MaxChange = 0.001
                    xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Set Separators and Calculation")
                Catch ex As Exception
                    ' do nothing....use defaults set by Excel
                End Try
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Display Alerts")
                ' Alerts are switched off so SaveAs over an existing name and sheet deletions do
                ' not stop for confirmation. The save loop and cleanup turn them back on.
                xlApp.DisplayAlerts = False
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Ref Style")
                xlApp.ReferenceStyle = Excel.XlReferenceStyle.xlA1
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Visible")
                ' Problem with setting to false, so force it after using template
                xlApp.Visible = Not CBool(tarpPreference.HideExcelWorkbook)
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Screen Updating")
                ' Screen updating stays off for the rest of the run while cells and sheets are
                ' written.
                xlApp.ScreenUpdating = False

                ' The current directory becomes the session's folder, or the log's folder when the
                ' session folder is gone, so a bare output file name resolves beside the session.
                If SessionFilename <> "" Then
                    If FSO.FolderExists(FSO.GetParentFolderName(SessionFilename)) Then ' changed to filesystemobject functions instead of dir()
                        ChDir(FSO.GetParentFolderName(SessionFilename))
                    Else
                        ChDir(FSO.GetParentFolderName(tarpGlobals.LogFile))
                    End If
                End If
                ' Examples: "Run7" with a macro template becomes "Run7.xlsm", and without one
                ' "Run7.xlsx". "Run7.xlsx" with a macro template becomes "Run7.xlsm", since a
                ' workbook carrying macros is saved as .xlsm. Replace acts on every ".xlsx" in the
                ' text, not only on the ending.
                If Not AdditionalFiles.ExcelOutputFile.ToString Like "*.xls*" Then
                    If TemplateFilename Like "*.xlsm" Then
                        AdditionalFiles.ExcelOutputFile = AdditionalFiles.ExcelOutputFile.ToString & ".xlsm"
                    Else
                        AdditionalFiles.ExcelOutputFile = AdditionalFiles.ExcelOutputFile.ToString & ".xlsx"
                    End If

                Else
                    If TemplateFilename Like "*.xlsm" Then
                        AdditionalFiles.ExcelOutputFile = AdditionalFiles.ExcelOutputFile.ToString.Replace(".xlsx", ".xlsm")
                    End If
                End If
                ' Any name containing a folder separator (\ or /) is used as given. A bare name is
                ' placed in the current directory. Example: "Run7.xlsx" with current directory
                ' C:\Runs becomes C:\Runs\Run7.xlsx.
                If AdditionalFiles.ExcelOutputFile.ToString Like "*[\/]*.xls*" Then
                    ' Already has a fully qualified folder name
                    SWriteLine = AdditionalFiles.ExcelOutputFile.ToString
                Else
                    SWriteLine = IIf(CurDir() Like "*\", CurDir(), CurDir() & "\") & AdditionalFiles.ExcelOutputFile.ToString
                End If
                ' An existing output is deleted only after the user agrees. Kill is retried as
                ' long as the user answers Yes to the retry prompt, and a No at either prompt ends
                ' the run at CleanUp.
                If FSO.FileExists(AdditionalFiles.ExcelOutputFile) Then
                    Ans = MsgBox(AdditionalFiles.ExcelOutputFile & " already exists." & vbCrLf & "Do you wish to overwrite this file?", MsgBoxStyle.YesNo)
                    If Ans = MsgBoxResult.No Then GoTo CleanUp
                    Do
                        Try
                            Kill(AdditionalFiles.ExcelOutputFile)
                            Exit Do
                        Catch
                            Ans = MsgBox(AdditionalFiles.ExcelOutputFile & " cannot be deleted." & vbCrLf & "Please make sure the file is not currently open.  Do you wish to try again?", MsgBoxStyle.YesNo)
                            If Ans = MsgBoxResult.No Then
                                GoTo CleanUp
                            End If
                        End Try
                    Loop
                End If
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Saving Filename:" & SWriteLine)
                If Not IsNothing(xlBook) Then
                    ' SaveAs runs straight after opening so the workbook is bound to the output
                    ' path. Every later xlBook.Save, including the intermediate saves, then writes
                    ' there rather than to the scratch copy or a default book name.
                    xlBook.SaveAs(SWriteLine)
                End If
            End If
LASTCOLUMN:
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CLEANING UP GROUPS...")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CLEANING UP GROUPS...Compiling complets list of all nodes in DataSets")
            If FormOutput = True Then
                Status.Panels(0).Text = "Compiling comprehensive NodeList"
                Status.Panels(2).Text = ""
            End If
            ' tarpGroups is copied before any step changes it. The group clean-up below and the
            ' per-dataset steps replace or modify it, and CleanUp restores this copy so the
            ' session keeps its groups as defined.
            GroupsCopy = tarpGroups.Clone()
            Dim AllDataSetNodes(0) As String
            Dim AllDataSetNodes2(0) As String
            Dim NodeCount As Integer = 0
            ' Builds a list of every node in the data sets. The first data set with more than one
            ' node fills AllDataSetNodes, with one leading "-" removed from each name, and sorts
            ' it. Each later data set appends to AllDataSetNodes2 only the names BinarySearch does
            ' not find in that first list; those later names are not checked against each other.
            ' Example: a first set {"-3","1","2"} gives {"1","2","3"}, and a second set {"2","4"}
            ' adds "4".
            For i = 0 To tarpDataSets.Count - 1
                If AllDataSetNodes.GetUpperBound(0) = 0 Then
                    If tarpDataSets(i).NodeList.GetUpperBound(0) > 0 Then
                        ReDim AllDataSetNodes(tarpDataSets(i).NodeList.GetUpperBound(0))
                        For j = 0 To tarpDataSets(i).NodeList.GetUpperBound(0)
                            AllDataSetNodes(j) = tarpDataSets(i).NodeList(j)
                            ' The sign is removed only when the first character is "-". An empty
                            ' NodeList entry makes Substring(0, 1) throw into the outer Catch.
                            If tarpDataSets(i).NodeList(j).Substring(0, 1) = "-" Then AllDataSetNodes(j) = tarpDataSets(i).NodeList(j).Substring(1)
                        Next j
                        Common.QuickSort(AllDataSetNodes, 0, AllDataSetNodes.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "CreateWorkbook:CleanUpGroups", False)
                    End If
                Else
                    If tarpDataSets(i).NodeList.GetUpperBound(0) > 0 Then
                        ' AllDataSetNodes2 grows by the node count of each later data set, enough
                        ' room for all of them. NodeCount records how many slots are actually
                        ' filled.
                        ReDim Preserve AllDataSetNodes2(AllDataSetNodes2.GetUpperBound(0) + tarpDataSets(i).NodeList.GetUpperBound(0) + 1)
                        For j = 0 To tarpDataSets(i).NodeList.GetUpperBound(0)
                            If Common.BinarySearch(tarpDataSets(i).NodeList(j), AllDataSetNodes, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                AllDataSetNodes2(NodeCount) = tarpDataSets(i).NodeList(j)
                                If tarpDataSets(i).NodeList(j).Substring(0, 1) = "-" Then AllDataSetNodes2(NodeCount) = tarpDataSets(i).NodeList(j).Substring(1)
                                NodeCount += 1
                            End If
                        Next j
                    End If
                End If
            Next i

            ' Len is the count of the first list. Example: with 3 nodes there (indexes 0 to 2) and
            ' NodeCount 1, the array grows to upper bound 3 and AllDataSetNodes(3) takes the extra
            ' node. The whole list is then sorted again for the group clean-up.
            Dim Len As Integer = AllDataSetNodes.GetUpperBound(0) + 1
            ReDim Preserve AllDataSetNodes(AllDataSetNodes.GetUpperBound(0) + NodeCount)
            For i = 0 To NodeCount - 1
                AllDataSetNodes(Len + i) = AllDataSetNodes2(i)
            Next i

            Common.QuickSort(AllDataSetNodes, 0, AllDataSetNodes.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "CleanUpGroups", False)

            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CLEANING UP GROUPS...Removing nodes from groups that were not found in DataSets")
            If FormOutput = True Then
                Status.Panels(0).Text = "Removing Group Nodes not found in DataSets"
                Status.Panels(2).Text = ""
            End If
            ' Groups lose nodes that no data set contains. With no data sets there is no node
            ' list, and the groups are left untouched.
            If tarpDataSets.Count Then tarpGroups.CleanUpGroups(AllDataSetNodes)
            ' With this preference on, a node that appears in several groups is removed from the
            ' later groups.
            If tarpPreference.RemoveDuplicateNodesFromSubsequentGroups Then
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CLEANING UP GROUPS...Checking for any groups with Duplicate nodes and removing duplicates")
                If FormOutput = True Then
                    Status.Panels(0).Text = "Removing Duplicate Nodes in Groups"
                    Status.Panels(2).Text = ""
                End If
                tarpGroups.RemoveDuplicateNodesInGroups(FormOutput, Status, Progress)
                If FormOutput = True Then
                    Status.Panels(0).Text = ""
                    Status.Panels(2).Text = ""
                End If
            End If
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CLEANING UP GROUPS...Nodes not found in current DataSets have been removed from all groups")

            AnsBool = True
            If HasExcelOutput Then
                SteadyState = New ThermalModel
                ' This branch applies when descriptions are requested and the first data set is in
                ' the ESABLK or ESATBL format. The same file is then read again as an ESATBL data
                ' set of parameter "L", and each of its nodes is added to SteadyState, whose nodes
                ' later supply NodeInfo's model descriptions. InputFileA is pointed at that file.
                If tarpDataSets.Count > 0 AndAlso tarpWorkBookProperties.IncludeDescription AndAlso (tarpDataSets(0).SourceFormat = "ESABLK" OrElse tarpDataSets(0).SourceFormat = "ESATBL") Then
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading ESATAN Descriptions/Node Pairings")
                    Dim ESADat As New tarpDataSetCollection.tarpDataSet
                    With ESADat
                        .SourceFormat = "ESATBL"
                        .SourceParameter = "L"
                        .SourceFile = tarpDataSets(0).SourceFile
                        If FormOutput = True Then
                            Status.Panels(0).Text = tarpDataSets(0).SheetName & ":" & "Getting Node Descriptions"
                        End If
                        .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, True, Nothing, Progress, False, "", Nothing)
                        If FormOutput = True Then
                            Status.Panels(0).Text = ""
                        End If
                        For i = 0 To .NoNodes - 1
                            SteadyState.tmmNodes.Add(.NodeList(i))
                        Next i
                        AdditionalFiles.InputFileA = .SourceFile
                    End With
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": ESATAN Descriptions/Node Pairings read")
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                Else
                    ' For heat maps, the model is read from InputFileA. If its file type is
                    ' unknown, it falls back to the first dataset's format, then to the first
                    ' binary heatmap's format. A compare heat map also reads InputFileB into pXL2,
                    ' whose type falls back to the second binary heatmap's format or, when there
                    ' is one, to that of dataset 3, the first of the second T, Q, G triple.
                    If tarpWorkBookProperties.HeatMap Or tarpWorkBookProperties.CompareHeatMap Then
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading SINDA/TAK Descriptions/Node Pairings")
                        SteadyState.FileName = AdditionalFiles.InputFileA
                        If SteadyState.FileType = "" Then
                            If tarpDataSets.Count > 0 Then
                                SteadyState.FileType = tarpDataSets(0).SourceFormat
                            ElseIf tarpBinaryHeatmaps.Count > 0 Then
                                SteadyState.FileType = tarpBinaryHeatmaps(0).TMMFormat
                            End If
                        End If
                        If tarpBinaryHeatmaps.Count > 0 Then
                            SteadyState.ReadModel(True, False, False, FormOutput, Status, Progress, False, Nothing)
                        Else
                            SteadyState.ReadModel(True, True, False, FormOutput, Status, Progress, False, Nothing) ' THIS HAS BEEN CHANGED FROM (A&B) AS USER SEEMS CONFUSED
                        End If
                        ' The second model is read only for a compare heat map, after the first
                        ' has been read.
                        If tarpWorkBookProperties.CompareHeatMap Then
                            pXL2 = New ThermalModel
                            pXL2.FileName = AdditionalFiles.InputFileB
                            If pXL2.FileType = "" Then
                                If tarpBinaryHeatmaps.Count > 0 Then
                                    pXL2.FileType = tarpBinaryHeatmaps(1).TMMFormat
                                ElseIf tarpDataSets.Count > 3 Then
                                    pXL2.FileType = tarpDataSets(3).SourceFormat
                                End If
                            End If
                            If tarpBinaryHeatmaps.Count > 0 Then
                                pXL2.ReadModel(True, False, False, FormOutput, Status, Progress, False, Nothing)
                            Else
                                pXL2.ReadModel(True, True, False, FormOutput, Status, Progress, False, Nothing)
                            End If
                        End If
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": SINDA/TAK Descriptions/Node Pairings read")
                    ElseIf tarpWorkBookProperties.IncludeDescription Then ' (NOT HEATMAP) go get steadystate
                        ' Outside heat maps, an existing description file makes the model read
                        ' unnecessary, since NodeInfo takes its text from that file. Otherwise the
                        ' model is read from InputFileA with the same file type fallback as above.
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading SINDA/TAK Descriptions/Node Pairings")
                        If AdditionalFiles.DescriptionFile <> "" AndAlso IO.File.Exists(AdditionalFiles.DescriptionFile) Then
                            'nop
                        Else
                            SteadyState.FileName = AdditionalFiles.InputFileA
                            If SteadyState.FileType = "" Then
                                If tarpDataSets.Count > 0 Then
                                    SteadyState.FileType = tarpDataSets(0).SourceFormat
                                ElseIf tarpBinaryHeatmaps.Count > 0 Then
                                    SteadyState.FileType = tarpBinaryHeatmaps(0).TMMFormat
                                End If
                            End If
                            SteadyState.ReadModel(True, False, False, FormOutput, Status, Progress, False, Nothing)
                            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": SINDA/TAK Descriptions/Node Pairings read")
                        End If
                    End If
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                End If
            End If
            ' Application.DoEvents lets a click on the run button be handled during the run. That
            ' click clears IsRunning, and this check turns it into a jump to CleanUp. The same
            ' pair follows most long steps below.
            Application.DoEvents()
            If Not tarpGlobals.IsRunning Then
                GoTo CleanUp
            End If

            ' We possibly only want to output referenced nodes.
            ' Build list of nodes found in groups, plots, tables.
            Dim DetermineReferencedNodes As Boolean = False
            ' Referenced-node filtering is set up once, for all data sets, if any one of them asks
            ' for it.
            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets(i).ReferencedNodesOnly Then
                    DetermineReferencedNodes = True
                    Exit For
                End If
            Next i
            ' NodeList starts with 10001 slots and grows by 1000 whenever it fills.
            ' NodeListNumbers has a fixed 201 slots and is filled from index 1, so it holds at
            ' most 200 distinct name prefixes.
            Dim NodeList(10000) As String
            Dim NodeListNumbers(200) As String
            If DetermineReferencedNodes Then
                ' Add contents of groups to list
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Making list of referenced Nodes")
                If FormOutput = True Then
                    Status.Panels(0).Text = "Making list of Referenced Nodes"
                    Status.Panels(2).Text = ""
                End If
                Dim AddNode As Boolean
                ' Group members are taken from index 1 on, trimmed, with no duplicate check. Index
                ' 0 of NodesInGroup is never read as a node, in CreateNodeInfoSheet as well.
                For i = 0 To tarpGroups.Count - 1
                    For j = 1 To tarpGroups(i).NodesInGroup.GetUpperBound(0)
                        NodeList(NodeListCount) = tarpGroups(i).NodesInGroup(j).Trim
                        NodeListCount = NodeListCount + 1
                        If NodeListCount > NodeList.GetUpperBound(0) Then
                            ReDim Preserve NodeList(NodeListCount + 1000)
                        End If
                    Next j
                Next i
                ' A parameter member is listed only if it is not itself a group name or a
                ' parameter name, both compared trimmed, and is not already in NodeList, compared
                ' exactly. Each check scans linearly, so the cost grows with the square of the
                ' node count.
                For i = 0 To tarpParameters.Count - 1
                    For j = 1 To tarpParameters(i).NodesInParameter.GetUpperBound(0)
                        AddNode = True
                        Dim ParameterNode As String = tarpParameters(i).NodesInParameter(j).ToString
                        ' Check that ParameterNode is not a Group
                        For k = 0 To tarpGroups.Count - 1
                            If ParameterNode.Trim = tarpGroups(k).GroupName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode is not a Parameter
                        For k = 0 To tarpParameters.Count - 1
                            If ParameterNode.Trim = tarpParameters(k).ParameterName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode has not already been added
                        For k = 0 To NodeListCount - 1
                            If ParameterNode = NodeList(k) Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        If AddNode Then
                            NodeList(NodeListCount) = ParameterNode
                            NodeListCount = NodeListCount + 1
                            If NodeListCount > NodeList.GetUpperBound(0) Then
                                ReDim Preserve NodeList(NodeListCount + 1000)
                            End If
                        End If
                    Next j
                Next i
                ' Add contents of plots to list
                For i = 0 To tarpPlots.Count - 1
                    ' Each plot series node goes through the same three checks as parameter
                    ' members.
                    For j = 1 To tarpPlots(i).SeriesData.GetUpperBound(0)
                        AddNode = True
                        Dim ParameterNode As String = tarpPlots(i).SeriesData(j).NodeNo.ToString
                        ' Check that ParameterNode is not a Group
                        For k = 0 To tarpGroups.Count - 1
                            If ParameterNode.Trim = tarpGroups(k).GroupName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode is not a Parameter
                        For k = 0 To tarpParameters.Count - 1
                            If ParameterNode.Trim = tarpParameters(k).ParameterName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode has not already been added
                        For k = 0 To NodeListCount - 1
                            If ParameterNode = NodeList(k) Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        If AddNode Then
                            NodeList(NodeListCount) = ParameterNode
                            NodeListCount = NodeListCount + 1
                            If NodeListCount > NodeList.GetUpperBound(0) Then
                                ReDim Preserve NodeList(NodeListCount + 1000)
                            End If
                        End If
                    Next j
                Next i
                ' Add contents of stripcharts to list
                For i = 0 To tarpStripCharts.Count - 1
                    ' Strip chart series nodes get the same three checks, from index 1.
                    For j = 1 To tarpStripCharts(i).SeriesData.GetUpperBound(0)
                        AddNode = True
                        Dim ParameterNode As String = tarpStripCharts(i).SeriesData(j).NodeNo.ToString
                        ' Check that ParameterNode is not a Group
                        For k = 0 To tarpGroups.Count - 1
                            If ParameterNode.Trim = tarpGroups(k).GroupName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode is not a Parameter
                        For k = 0 To tarpParameters.Count - 1
                            If ParameterNode.Trim = tarpParameters(k).ParameterName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode has not already been added
                        For k = 0 To NodeListCount - 1
                            If ParameterNode = NodeList(k) Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        If AddNode Then
                            NodeList(NodeListCount) = ParameterNode
                            NodeListCount = NodeListCount + 1
                            If NodeListCount > NodeList.GetUpperBound(0) Then
                                ReDim Preserve NodeList(NodeListCount + 1000)
                            End If
                        End If
                    Next j
                Next i
                ' Add contents of tables to list
                For i = 0 To tarpTables.Count - 1
                    ' Table nodes from index 1 get the same three checks.
                    For j = 1 To tarpTables(i).NodeNos.GetUpperBound(0)
                        AddNode = True
                        Dim ParameterNode As String = tarpTables(i).NodeNos(j).ToString
                        ' Check that ParameterNode is not a Group
                        For k = 0 To tarpGroups.Count - 1
                            If ParameterNode.Trim = tarpGroups(k).GroupName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode is not a Parameter
                        For k = 0 To tarpParameters.Count - 1
                            If ParameterNode.Trim = tarpParameters(k).ParameterName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode has not already been added
                        For k = 0 To NodeListCount - 1
                            If ParameterNode = NodeList(k) Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        If AddNode Then
                            NodeList(NodeListCount) = ParameterNode
                            NodeListCount = NodeListCount + 1
                            If NodeListCount > NodeList.GetUpperBound(0) Then
                                ReDim Preserve NodeList(NodeListCount + 1000)
                            End If
                        End If
                    Next j
                Next i
                ' Add contents of graphicaltables to list
                For i = 0 To tarpGraphicalTables.Count - 1
                    ' Graphical table nodes get the same three checks.
                    For j = 1 To tarpGraphicalTables(i).NodeNos.GetUpperBound(0)
                        AddNode = True
                        Dim ParameterNode As String = tarpGraphicalTables(i).NodeNos(j).ToString
                        ' Check that ParameterNode is not a Group
                        For k = 0 To tarpGroups.Count - 1
                            If ParameterNode.Trim = tarpGroups(k).GroupName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode is not a Parameter
                        For k = 0 To tarpParameters.Count - 1
                            If ParameterNode.Trim = tarpParameters(k).ParameterName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode has not already been added
                        For k = 0 To NodeListCount - 1
                            If ParameterNode = NodeList(k) Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        If AddNode Then
                            NodeList(NodeListCount) = ParameterNode
                            NodeListCount = NodeListCount + 1
                            If NodeListCount > NodeList.GetUpperBound(0) Then
                                ReDim Preserve NodeList(NodeListCount + 1000)
                            End If
                        End If
                    Next j
                Next i
                ' Add contents of backloads to list
                For i = 0 To tarpBackloads.Count - 1
                    ' Backload nodes get the same three checks, which completes the list of
                    ' referenced nodes.
                    For j = 1 To tarpBackloads(i).BLNodes.GetUpperBound(0)
                        AddNode = True
                        Dim ParameterNode As String = tarpBackloads(i).BLNodes(j).ToString
                        ' Check that ParameterNode is not a Group
                        For k = 0 To tarpGroups.Count - 1
                            If ParameterNode.Trim = tarpGroups(k).GroupName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode is not a Parameter
                        For k = 0 To tarpParameters.Count - 1
                            If ParameterNode.Trim = tarpParameters(k).ParameterName.Trim Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        ' Check that ParameterNode has not already been added
                        For k = 0 To NodeListCount - 1
                            If ParameterNode = NodeList(k) Then
                                AddNode = False
                                Exit For
                            End If
                        Next k
                        If AddNode Then
                            NodeList(NodeListCount) = ParameterNode
                            NodeListCount = NodeListCount + 1
                            If NodeListCount > NodeList.GetUpperBound(0) Then
                                ReDim Preserve NodeList(NodeListCount + 1000)
                            End If
                        End If
                    Next j
                Next i
                NodeListString = ""
                NewNodeStr = ""

                ' NodeListString joins every referenced node with commas and becomes the filter
                ' for writing sheets. For example {"MAIN.1","MAIN.2","SUB.5"} gives
                ' "MAIN.1,MAIN.2,SUB.5". Alongside, the text before the first period of each name,
                ' "MAIN" and "SUB" here, is recorded once in NodeListNumbers. Names without a
                ' period add no prefix.
                For i = 0 To NodeListCount - 1
                    If i = 0 Then
                        NodeListString = NodeList(0)
                    Else
                        NodeListString = NodeListString & "," & NodeList(i)
                    End If
                    ' Only the text before the first period counts, so "A.B.3" gives "A".
                    If NodeList(i).IndexOf(".") <> -1 Then
                        NewNodeStr = NodeList(i).Substring(0, NodeList(i).IndexOf("."))
                        For j = 0 To NodeListLast
                            If NewNodeStr = NodeListNumbers(j) Then Exit For
                        Next j
                        If j = NodeListLast + 1 Then
                            NodeListNumbers(j) = NewNodeStr
                            NodeListLast += 1
                        End If
                    End If
                Next i

                ' The recorded prefixes are joined into NewNodeStr, the narrower filter passed to
                ' GetCSVData when data sets are read.
                For i = 0 To NodeListLast
                    If i = 0 Then
                        NewNodeStr = NodeListNumbers(0)
                    Else
                        NewNodeStr = NewNodeStr & "," & NodeListNumbers(i)
                    End If
                Next i
                ' Scan filter criteria
                For i = 0 To tarpDataSets.Count - 1
                    ' Prefixes from each data set's own FilterCriteria are added too, so nodes the
                    ' user filters on are still read. An item without a period empties NewNodeStr
                    ' and stops the scan of that data set's criteria. Prefixes from a later data
                    ' set can still be appended after that.
                    If IsNothing(tarpDataSets(i).FilterCriteria) Then
                        Continue For
                    End If
                    If tarpDataSets(i).FilterCriteria <> "" Then
                        tmpString = Common.ParseString(tarpDataSets(i).FilterCriteria, ",", FilterCount, True)
                        For j = 0 To FilterCount - 1
                            If tmpString(j).IndexOf(".") <> -1 Then
                                Dim NewNodeStr2 As String = tmpString(j).Substring(0, tmpString(j).IndexOf("."))
                                For k = 0 To NodeListLast
                                    If NewNodeStr2 = NodeListNumbers(k) Then Exit For
                                Next k
                                ' A prefix not yet listed is added, as for the node names above.
                                If k = NodeListLast + 1 Then
                                    If NodeListLast = 0 Then
                                        NewNodeStr = NewNodeStr2
                                    Else
                                        NewNodeStr = NewNodeStr & "," & NewNodeStr2
                                    End If
                                    NodeListNumbers(k) = NewNodeStr2
                                    NodeListLast += 1
                                End If
                            Else
                                NewNodeStr = ""
                                Exit For
                            End If
                        Next j
                    End If
                Next i
            End If
            ' The weighting tables start with 10001 empty slots.
            ReDim AdditionalFiles.WeightingNodes(10000)
            ReDim AdditionalFiles.WeightingValues(10000)
            ' A weighting file has a header, the first line that contains a comma, then one node
            ' per line: field 0 is the node and field 1 its weight. A negative or non-numeric
            ' weight becomes 0, so "101,-2" gives 0 and "102,0.5" gives 0.5. Lines without a comma
            ' are skipped, and both arrays grow by 500 when full.
            If Trim(AdditionalFiles.WeightingFile) <> "" And FSO.FileExists(AdditionalFiles.WeightingFile) Then
                If FSO.FileExists(AdditionalFiles.WeightingFile) Then
                    SReaderNewLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening TextStream (Weighting)"
                    tarpGlobals.LogStream.WriteLine(SReaderNewLine)
                    If tarpPreference.DebugExcel Then
                        MsgBox(SReaderNewLine)
                    End If
                    NewSReader2 = OpenStreamReader(AdditionalFiles.WeightingFile, True, True, True)
                    SReaderNewLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": TextStream Opened (Weighting)"
                    tarpGlobals.LogStream.WriteLine(SReaderNewLine)
                    If tarpPreference.DebugExcel Then
                        MsgBox(SReaderNewLine)
                    End If
                Else
                    NewSReader2 = Nothing
                End If
                SReaderLine = NewSReader2.ReadLine
                SReaderNewLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Entering Main Weighting Loop"
                tarpGlobals.LogStream.WriteLine(SReaderNewLine)
                If tarpPreference.DebugExcel Then
                    MsgBox(SReaderNewLine)
                End If
                While True
                    If Not IsNothing(SReaderLine) Then
                        If SReaderLine.IndexOf(",") <> -1 Then
                            tmpString = Common.ParseString(SReaderLine, ",", ParseCount, True)
                            Exit While
                        End If
                        SReaderLine = NewSReader2.ReadLine
                    Else
                        Exit While
                    End If
                End While
                ' A file with no comma anywhere is reported and leaves the tables with their empty
                ' slots.
                If IsNothing(SReaderLine) Then
                    MsgBox("Weighting File " & AdditionalFiles.WeightingFile & " does not contain any valid headers or data")
                Else
                    LineCount = 0
                    ValueCount = 0
                    SReaderLine = NewSReader2.ReadLine
                    While Not IsNothing(SReaderLine)
                        If SReaderLine.IndexOf(",") <> -1 Then
                            tmpString = Common.ParseString(SReaderLine, ",", ParseCount, True)
                            AdditionalFiles.WeightingNodes(ValueCount) = tmpString(0)
                            If IsNumeric(tmpString(1)) Then
                                If CSng(tmpString(1)) < 0 Then
                                    AdditionalFiles.WeightingValues(ValueCount) = 0
                                Else
                                    AdditionalFiles.WeightingValues(ValueCount) = CSng(tmpString(1))
                                End If
                            Else
                                AdditionalFiles.WeightingValues(ValueCount) = 0
                            End If
                            ValueCount += 1
                            If ValueCount > AdditionalFiles.WeightingNodes.GetUpperBound(0) Then
                                ReDim Preserve AdditionalFiles.WeightingNodes(ValueCount + 500)
                                ReDim Preserve AdditionalFiles.WeightingValues(ValueCount + 500)
                            End If
                        End If
                        SReaderLine = NewSReader2.ReadLine
                        Application.DoEvents()
                        If Not tarpGlobals.IsRunning Then
                            GoTo CleanUp
                        End If
                    End While
                End If
                NewSReader2.Close()
                ' The values array is passed with the nodes so each weight keeps the index of its
                ' node, which CreateNodeInfoSheet relies on when it looks a node up with
                ' BinarySearch. The unused trailing slots are part of the sort.
                Common.QuickSort(AdditionalFiles.WeightingNodes, 0, AdditionalFiles.WeightingNodes.GetUpperBound(0), True, CompareOptions.LongThenString, AdditionalFiles.WeightingValues, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
            Else
                ' Without a weighting file the single entry "*" with weight 1 stands for every
                ' node. CreateNodeInfoSheet writes 1 for all nodes when it sees it.
                ReDim Preserve AdditionalFiles.WeightingNodes(0)
                ReDim Preserve AdditionalFiles.WeightingValues(0)
                AdditionalFiles.WeightingNodes(0) = "*"
                AdditionalFiles.WeightingValues(0) = 1
            End If

            ReDim AdditionalFiles.DescriptionNodes(10000)
            ReDim AdditionalFiles.DescriptionValues(10000)
            ' The description file is read like the weighting file, but each line is split at its
            ' first comma only. The text before the comma is the node. The rest, from the comma on
            ' and trimmed, is kept only if IsNumeric accepts it and it is not negative; otherwise
            ' an empty string is stored.
            If Trim(AdditionalFiles.DescriptionFile) <> "" And FSO.FileExists(AdditionalFiles.DescriptionFile) Then
                If FSO.FileExists(AdditionalFiles.DescriptionFile) Then
                    SReaderNewLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening TextStream (Description)"
                    tarpGlobals.LogStream.WriteLine(SReaderNewLine)
                    If tarpPreference.DebugExcel Then
                        MsgBox(SReaderNewLine)
                    End If
                    NewSReader = OpenStreamReader(AdditionalFiles.DescriptionFile, True, True, True)
                    SReaderNewLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": TextStream Opened (Description)"
                    tarpGlobals.LogStream.WriteLine(SReaderNewLine)
                    If tarpPreference.DebugExcel Then
                        MsgBox(SReaderNewLine)
                    End If
                Else
                    NewSReader = Nothing
                End If
                SReaderLine = NewSReader.ReadLine
                SReaderNewLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Entering Main Description Loop"
                tarpGlobals.LogStream.WriteLine(SReaderNewLine)
                If tarpPreference.DebugExcel Then
                    MsgBox(SReaderNewLine)
                End If
                While True
                    If Not IsNothing(SReaderLine) Then
                        If SReaderLine.IndexOf(",") <> -1 Then
                            tmpString = Common.ParseString(SReaderLine, ",", ParseCount, True)
                            Exit While
                        End If
                        SReaderLine = NewSReader.ReadLine
                    Else
                        Exit While
                    End If
                End While
                If IsNothing(SReaderLine) Then
                    MsgBox("Description File " & AdditionalFiles.DescriptionFile & " does not contain any valid headers or data")
                Else
                    LineCount = 0
                    ValueCount = 0
                    SReaderLine = NewSReader.ReadLine
                    While Not IsNothing(SReaderLine)
                        If SReaderLine.IndexOf(",") <> -1 Then
                            ReDim tmpString(1)
                            tmpString(0) = SReaderLine.Substring(0, SReaderLine.IndexOf(","))
                            tmpString(1) = SReaderLine.Substring(SReaderLine.IndexOf(",")).Trim
                            AdditionalFiles.DescriptionNodes(ValueCount) = tmpString(0)
                            If IsNumeric(tmpString(1)) Then
                                If CSng(tmpString(1)) < 0 Then
                                    AdditionalFiles.DescriptionValues(ValueCount) = ""
                                Else
                                    AdditionalFiles.DescriptionValues(ValueCount) = CStr(CSng(tmpString(1)))
                                End If
                            Else
                                AdditionalFiles.DescriptionValues(ValueCount) = ""
                            End If
                            ValueCount += 1
                            If ValueCount > AdditionalFiles.DescriptionNodes.GetUpperBound(0) Then
                                ReDim Preserve AdditionalFiles.DescriptionNodes(ValueCount + 500)
                                ReDim Preserve AdditionalFiles.DescriptionValues(ValueCount + 500)
                            End If
                        End If
                        SReaderLine = NewSReader.ReadLine
                        Application.DoEvents()
                        If Not tarpGlobals.IsRunning Then
                            GoTo CleanUp
                        End If
                    End While
                End If
                NewSReader.Close()
                Common.QuickSort(AdditionalFiles.DescriptionNodes, 0, AdditionalFiles.DescriptionNodes.GetUpperBound(0), True, CompareOptions.LongThenString, AdditionalFiles.DescriptionValues, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
            Else
                ' Without a description file the "*" entry tells CreateNodeInfoSheet to leave
                ' column B empty.
                ReDim Preserve AdditionalFiles.DescriptionNodes(0)
                ReDim Preserve AdditionalFiles.DescriptionValues(0)
                AdditionalFiles.DescriptionNodes(0) = "*"
                AdditionalFiles.DescriptionValues(0) = ""
            End If
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": PROCESSING ALL DATASETS...")
            ' The warning flag is cleared again at the start of each later data set stage. The
            ' closing warning therefore reflects only what is raised after the last of these
            ' resets.
            tarpGlobals.WarningsEncountered = False
            TimeA = Now
            tarpGlobals.LogStream.WriteLine(TimeA.ToString("MM/dd/yyyy HH:mm:ss"))
            ' Data sets with SourceFormat "TARP" are not read or written here, yet the workbook is
            ' still saved on each pass. Each loop over a data set collection runs only when that
            ' collection is non-empty, which already made HasExcelOutput True, so xlBook exists
            ' when these saves run.
            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets(i).SourceFormat <> "TARP" Then
                    TimeA = Now
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": **DATASET " & i & ", FILE:" & tarpDataSets(i).SourceFile)
                    tarpDataSets(i).DebugDataset = CBool(tarpPreference.DebugDataset)
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading Data from DataSet")
                    ' A filtered or referenced-only data set reads only nodes with the prefixes in
                    ' NewNodeStr. When NewNodeStr is empty, this call matches the unfiltered one
                    ' below.
                    If tarpDataSets(i).FilterOutput Or tarpDataSets(i).ReferencedNodesOnly Then
                        tarpDataSets(i).GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, NewNodeStr, Nothing)
                    Else
                        tarpDataSets(i).GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                    End If
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Data read successfully from DataSet")
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Determining LastCycleStart/End Indexes for DataSet")
                    ' Step indexes are mapped onto the output steps only. Example: six steps with
                    ' OutputTimeStepsBool {T,F,T,T,F,T}, SSIndex 0, LastCycleStart 2 and
                    ' LastCycleEnd 4 give SSIndexFiltered 0 and LastCycleStartFiltered 1. Step 4
                    ' is not output, so no end is recorded.
                    With tarpDataSets(i)
                        count = 0
                        For j = 0 To .NoTimesteps - 1
                            If .OutputTimeStepsBool(j) = True Then
                                If j = .SSIndex Then .SSIndexFiltered = count
                                If j = .LastCycleStart Then .LastCycleStartFiltered = count
                                If j = .LastCycleEnd Then .LastCycleEndFiltered = count
                                count += 1
                            End If
                        Next j
                        ' When no end was recorded but a start was, the end becomes the last
                        ' output step, count - 1. In the example count is 4, so
                        ' LastCycleEndFiltered becomes 3.
                        If .LastCycleEndFiltered = -1 And Not .LastCycleStartFiltered = -1 Then
                            For j = .NoTimesteps - 1 To 0 Step -1
                                If .OutputTimeStepsBool(j) = True Then
                                    .LastCycleEndFiltered = count - 1
                                    Exit For
                                End If
                            Next j
                        End If
                    End With
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Compressing Non-Varying Conductor Data for DataSet")
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Time to load DataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                    If HasExcelOutput Then
                        TimeA = Now
                        If tarpDataSets.Count > 0 Then
                            ' Apply filter criteria if FilterCriteria true
                            If tarpDataSets(i).ReferencedNodesOnly Then
                                ' For referenced-only output, the full NodeListString is set as
                                ' the filter just while this sheet is written. Afterwards
                                ' FilterOutput and FilterCriteria are set to False and empty, not
                                ' back to what they held before.
                                tarpDataSets(i).FilterOutput = True
                                tarpDataSets(i).FilterCriteria = NodeListString
                            End If
                            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":WRITING DATA TO WORKSHEET FOR DataSet " & i & "," & tarpDataSets(i).SourceFile)
                            tarpDataSets(i).WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Time to output DataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                            ' Ensure filter criteria not applied to other sheets
                            If tarpDataSets(i).ReferencedNodesOnly Then
                                tarpDataSets(i).FilterOutput = False
                                tarpDataSets(i).FilterCriteria = ""
                            End If
                        End If
                    End If
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Calculating Groups and Parameters for DataSet " & i & "," & tarpDataSets(i).SourceFile)
                    ' Each data set works on its own clone of the groups, while LocalParameters is
                    ' assigned tarpParameters without a Clone. Max/min over the last cycle is
                    ' calculated only for parameters starting with T, Q or C, and an empty
                    ' SourceParameter makes Substring throw into the outer Catch. The set's groups
                    ' then replace tarpGroups, so what one data set changed in its groups carries
                    ' into the next.
                    tarpDataSets(i).LocalGroups = tarpGroups.Clone
                    tarpDataSets(i).LocalParameters = tarpParameters
                    If tarpDataSets(i).SourceParameter.Substring(0, 1) = "T" Or tarpDataSets(i).SourceParameter.Substring(0, 1) = "Q" Or tarpDataSets(i).SourceParameter.Substring(0, 1) = "C" Then
                        tarpDataSets(i).CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)
                    End If
                    tarpGroups = tarpDataSets(i).LocalGroups.Clone
                    GC.Collect()
                End If
                Status.Panels(0).Text = "Intermediate Save"
                Status.Panels(2).Text = ""
                Progress.Value = 0
                ' The workbook is saved after every data set, so the sheets already written
                ' survive a later failure.
                xlBook.Save()
            Next i
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": PROCESSING ALL DERIVEDDATASETS...")
            tarpGlobals.WarningsEncountered = False
            TimeA = Now
            tarpGlobals.LogStream.WriteLine(TimeA.ToString("MM/dd/yyyy HH:mm:ss"))
            For i = 0 To tarpDerivedDataSets.Count - 1
                TimeA = Now
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": **DERIVEDDATASET " & i & ", FILE:" & tarpDerivedDataSets(i).SourceFileA)
                tarpDerivedDataSets(i).DebugDataset = CBool(tarpPreference.DebugDataset)
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading Data from DerivedDataSet")
                ' DeriveData builds the set from its sources. The log lines and index mapping that
                ' follow mirror the data set loop above.
                tarpDerivedDataSets(i).DeriveData(FormOutput, Status, Progress)
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Data read successfully from DerivedDataSet")
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Determining LastCycleStart/End Indexes for DataSet")
                With tarpDerivedDataSets(i)
                    count = 0
                    For j = 0 To .NoTimesteps - 1
                        If .OutputTimeStepsBool(j) = True Then
                            If j = .SSIndex Then .SSIndexFiltered = count
                            If j = .LastCycleStart Then .LastCycleStartFiltered = count
                            If j = .LastCycleEnd Then .LastCycleEndFiltered = count
                            count += 1
                        End If
                    Next j
                    If .LastCycleEndFiltered = -1 And Not .LastCycleStartFiltered = -1 Then
                        For j = .NoTimesteps - 1 To 0 Step -1
                            If .OutputTimeStepsBool(j) = True Then
                                .LastCycleEndFiltered = count - 1
                                Exit For
                            End If
                        Next j
                    End If
                End With
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Time to load DerivedDataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
                ' The source parameter is renamed from the two inputs. Two "T" inputs give "DT",
                ' or "DT/DT" for a dT/dt set. Two inputs starting with Q, such as "QI" and "QS",
                ' give "DQ", or "DQ/DT" for a dT/dt set. Any other pairing keeps the existing
                ' SourceParameter. Only an exact "T" matches the first test, while any Q-prefixed
                ' name matches the second.
                If tarpDerivedDataSets(i).DerivedType <> "dT/dt" Then
                    If CStr(tarpDerivedDataSets(i).SourceParameterA) Like "T" And CStr(tarpDerivedDataSets(i).SourceParameterB) Like "T" Then
                        tarpDerivedDataSets(i).SourceParameter = "DT"
                    ElseIf CStr(tarpDerivedDataSets(i).SourceParameterA) Like "Q*" And CStr(tarpDerivedDataSets(i).SourceParameterB) Like "Q*" Then
                        tarpDerivedDataSets(i).SourceParameter = "DQ"
                    End If
                Else
                    If CStr(tarpDerivedDataSets(i).SourceParameterA) Like "T" And CStr(tarpDerivedDataSets(i).SourceParameterB) Like "T" Then
                        tarpDerivedDataSets(i).SourceParameter = "DT/DT"
                    ElseIf CStr(tarpDerivedDataSets(i).SourceParameterA) Like "Q*" And CStr(tarpDerivedDataSets(i).SourceParameterB) Like "Q*" Then
                        tarpDerivedDataSets(i).SourceParameter = "DQ/DT"
                    End If
                End If
                If HasExcelOutput Then
                    TimeA = Now

                    If tarpDerivedDataSets.Count > 0 Then
                        ' Apply filter criteria if FilterCriteria true
                        If tarpDerivedDataSets(i).ReferencedNodesOnly Then
                            tarpDerivedDataSets(i).FilterOutput = True
                            tarpDerivedDataSets(i).FilterCriteria = NodeListString
                        End If
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":WRITING DATA TO WORKSHEET FOR DerivedDataSet " & i & "," & tarpDerivedDataSets(i).SourceFileA)
                        tarpDerivedDataSets(i).WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Time to output DerivedDataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                        ' Ensure filter criteria not applied to other sheets
                        If tarpDerivedDataSets(i).ReferencedNodesOnly Then
                            tarpDerivedDataSets(i).FilterOutput = False
                            tarpDerivedDataSets(i).FilterCriteria = ""
                        End If
                    End If
                End If
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Calculating Groups and Parameters for DerivedDataSet " & i & "," & tarpDerivedDataSets(i).SourceFileA)
                tarpDerivedDataSets(i).LocalGroups = tarpGroups.Clone
                tarpDerivedDataSets(i).LocalParameters = tarpParameters
                ' The derived names are listed one by one because "DT" and "DQ" do not start with
                ' T, Q or C. Unlike the data set loop, tarpGroups is not replaced from this set's
                ' LocalGroups afterwards.
                If tarpDerivedDataSets(i).SourceParameter.Substring(0, 1) = "T" Or tarpDerivedDataSets(i).SourceParameter = "DT" Or tarpDerivedDataSets(i).SourceParameter = "DT/DT" Or tarpDerivedDataSets(i).SourceParameter.Substring(0, 1) = "Q" Or tarpDerivedDataSets(i).SourceParameter = "DQ" Or tarpDerivedDataSets(i).SourceParameter = "DQ/DT" Or tarpDerivedDataSets(i).SourceParameter.Substring(0, 1) = "C" Then
                    tarpDerivedDataSets(i).CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)
                End If
                GC.Collect()
                xlBook.Save()
            Next i

            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": PROCESSING ALL MINMAXDATASETS...")
            tarpGlobals.WarningsEncountered = False
            TimeA = Now
            tarpGlobals.LogStream.WriteLine(TimeA.ToString("MM/dd/yyyy HH:mm:ss"))
            For i = 0 To tarpMinMaxDataSets.Count - 1
                TimeA = Now
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": **MINMAXDATASET " & i & ", FILE:" & tarpMinMaxDataSets(i).SourceFiles(0))
                ' Each min/max set produces a MinDataSet and a MaxDataSet. Both get group clones
                ' before writing and fresh clones again afterwards, before max/min over the last
                ' cycle is calculated on each.
                tarpMinMaxDataSets(i).GenerateMinMaxData(True, Status, Progress)
                tarpMinMaxDataSets(i).MaxDataSet.LocalGroups = tarpGroups.Clone
                tarpMinMaxDataSets(i).MinDataSet.LocalGroups = tarpGroups.Clone
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Time to load DerivedDataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
                If HasExcelOutput Then
                    TimeA = Now
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":WRITING DATA TO WORKSHEET FOR MinMaxDataSet " & i & "," & tarpMinMaxDataSets(i).MinDataSet.SheetName)
                    ' The MinDataSet sheet is written before the MaxDataSet sheet.
                    tarpMinMaxDataSets(i).MinDataSet.WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":WRITING DATA TO WORKSHEET FOR MinMaxDataSet " & i & "," & tarpMinMaxDataSets(i).MaxDataSet.SheetName)
                    tarpMinMaxDataSets(i).MaxDataSet.WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Time to output MinMaxDataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                    tarpMinMaxDataSets(i).MinDataSet.LocalGroups = tarpGroups.Clone
                    tarpMinMaxDataSets(i).MinDataSet.LocalParameters = tarpParameters
                    tarpMinMaxDataSets(i).MaxDataSet.LocalGroups = tarpGroups.Clone
                    tarpMinMaxDataSets(i).MaxDataSet.LocalParameters = tarpParameters
                    tarpMinMaxDataSets(i).MinDataSet.CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)
                    tarpMinMaxDataSets(i).MaxDataSet.CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)
                End If
                xlBook.Save()
            Next i

            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": PROCESSING ALL USERDATASETS...")
            tarpGlobals.WarningsEncountered = False
            TimeA = Now
            tarpGlobals.LogStream.WriteLine(TimeA.ToString("MM/dd/yyyy HH:mm:ss"))
            For i = 0 To tarpUserDataSets.Count - 1
                If tarpUserDataSets(i).SourceFormat <> "TARP" Then
                    TimeA = Now
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": **USER DATASET " & i & ", FILE:" & tarpUserDataSets(i).SourceFile)


                    ' User data sets query groups through a saved session file, so the session is
                    ' saved now. With a session name, that file is used. Without one, a
                    ' temp_group_session.trp is written in the data set's folder, and if that
                    ' folder does not exist, no group file is set.
                    If SessionFilename IsNot Nothing AndAlso SessionFilename <> "" Then ' new save session for any querying needed
                        tarpGlobals.CurSession.SaveSession(SessionFilename)
                        tarpUserDataSets(i).HeatFlowData.GroupFilename = SessionFilename
                        tarpUserDataSets(i).HeatFlowData.GroupFile = SessionFilename
                    Else
                        If FSO.FolderExists(FSO.GetParentFolderName(tarpUserDataSets(i).SourceFile)) Then ' no session so save temp_group_session in dataset folder
                            tarpUserDataSets(i).HeatFlowData.GroupFilename = CollapseDoubledSeparators(FSO.GetParentFolderName(tarpUserDataSets(i).SourceFile) & "\temp_group_session.trp")
                            tarpUserDataSets(i).HeatFlowData.GroupFile = tarpUserDataSets(i).HeatFlowData.GroupFilename
                            tarpGlobals.CurSession.SaveSession(tarpUserDataSets(i).HeatFlowData.GroupFile)
                        End If
                    End If
                    tarpUserDataSets(i).Calculate()
                    ' IsRunning is forced back to True whatever Calculate left in it, so the run
                    ' continues here even if a stop was requested during Calculate.
                    tarpGlobals.IsRunning = True

                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Determining LastCycleStart/End Indexes for UserDataSet")
                    With tarpUserDataSets(i)
                        count = 0
                        For j = 0 To .NoTimesteps - 1
                            If .OutputTimeStepsBool(j) = True Then
                                If j = .SSIndex Then .SSIndexFiltered = count
                                If j = .LastCycleStart Then .LastCycleStartFiltered = count
                                If j = .LastCycleEnd Then .LastCycleEndFiltered = count
                                count += 1
                            End If
                        Next j
                        If .LastCycleEndFiltered = -1 And Not .LastCycleStartFiltered = -1 Then
                            For j = .NoTimesteps - 1 To 0 Step -1
                                If .OutputTimeStepsBool(j) = True Then
                                    .LastCycleEndFiltered = count - 1
                                    Exit For
                                End If
                            Next j
                        End If
                    End With
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Compressing Non-Varying Conductor Data for UserDataSet")
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Time to load DataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                    If HasExcelOutput Then
                        TimeA = Now
                        ' Apply filter criteria if FilterCriteria true
                        If tarpUserDataSets.Count > 0 Then
                            If tarpUserDataSets(i).ReferencedNodesOnly Then
                                tarpUserDataSets(i).FilterOutput = True
                                tarpUserDataSets(i).FilterCriteria = NodeListString
                            End If
                            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":WRITING DATA TO WORKSHEET FOR UserDataSet " & i & "," & tarpUserDataSets(i).SourceFile)
                            tarpUserDataSets(i).WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                            ' Columns A to F of a user data set sheet are hidden after it is
                            ' written.
                            xlBook.Worksheets(tarpUserDataSets(i).SheetName).columns("A:F").EntireColumn.Hidden = True
                            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Time to output UserDataSet " & i & ": " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                            ' Ensure filter criteria not applied to other sheets
                            If tarpUserDataSets(i).ReferencedNodesOnly Then
                                tarpUserDataSets(i).FilterOutput = False
                                tarpUserDataSets(i).FilterCriteria = ""
                            End If
                        End If
                    End If
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Calculating Groups and Parameters for UserDataSet " & i & "," & tarpUserDataSets(i).SourceFile)
                    tarpUserDataSets(i).LocalGroups = tarpGroups.Clone
                    tarpUserDataSets(i).LocalParameters = tarpParameters
                    If tarpUserDataSets(i).SourceParameter.Substring(0, 1) = "T" Or tarpUserDataSets(i).SourceParameter.Substring(0, 1) = "Q" Or tarpUserDataSets(i).SourceParameter.Substring(0, 1) = "C" Then
                        tarpUserDataSets(i).CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)
                    End If
                    tarpGroups = tarpUserDataSets(i).LocalGroups.Clone
                    ' NodeListSorted receives NodeList from index 0 up to one below its upper
                    ' bound and is then sorted, leaving NodeList in its original order. A NodeList
                    ' with upper bound 0 gives an empty copy.
                    ReDim tarpUserDataSets(i).NodeListSorted(tarpUserDataSets(i).NodeList.GetUpperBound(0) - 1)
                    For j = 0 To tarpUserDataSets(i).NodeList.GetUpperBound(0) - 1
                        tarpUserDataSets(i).NodeListSorted(j) = tarpUserDataSets(i).NodeList(j)
                    Next j
                    Common.QuickSort(tarpUserDataSets(i).NodeListSorted, 0, tarpUserDataSets(i).NodeList.GetUpperBound(0) - 1, True, Common.CompareOptions.LongThenString, "Unknown", False)
                    GC.Collect()
                End If
                xlBook.Save()
            Next i
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING NODE INFO SHEET")
            If Not IsNothing(xlBook) Then
                TimeA = Now
                ' NodeInfo is created only now, after all four data set stages, because its node
                ' list is gathered from every set read above. The plot stage below selects this
                ' sheet by name.
                CreateNodeInfoSheet(xlBook, SteadyState, FormOutput, Status, Progress)
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Time to create NodeInfo sheet: " & DateDiff(DateInterval.Second, TimeA, Now).ToString & " seconds")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": NodeInfo Sheet Created")
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
            End If
            If tarpBackloads.Count > 0 Then
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL BACKLOADS...")
                TempColA = tarpDataSets.Count
                If tarpBackloads.Count > 0 Then
                    For i = 0 To tarpBackloads.Count - 1
                        With tarpBackloads(i)
                            ' Each backload is calculated, then OutputBackload and OutputEqSinks
                            ' write its results. The workbook is saved after each only when one
                            ' exists, since backloads can run without Excel output.
                            .Calculate(FormOutput, Status, Progress)
                            .OutputBackload()
                            .OutputEqSinks()
                        End With
                        If Not IsNothing(xlBook) Then xlBook.Save()
                    Next i
                End If
            End If
            ' Backload results are read back as temporary data sets. Each is created through the
            ' tree view with _AddDataset and taken as the last item of tarpDataSets;
            ' Control.Invoke waits for the delegate, so the new set is already last when it is
            ' read. TempBackLoadCount records the count before any are added, for the removal
            ' below.
            If HasExcelOutput And (tarpDataSets.Count + tarpBackloads.Count + tarpDerivedDataSets.Count + tarpMinMaxDataSets.Count + tarpUserDataSets.Count) > 0 Then
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": OUTPUTTING BACKLOADS TO XL SHEETS")
                Dim TempBackLoadCount As Integer = tarpDataSets.Count ' Number of datasets before backload datasets are added
                Dim bogus As IAsyncResult ' Result of TreeViewControl.Invoke when adding a dataset
                Dim bogus2 As IAsyncResult ' Result of TreeViewControl.Invoke when removing a dataset
                If tarpBackloads.Count > 0 Then
                    For i = 0 To tarpBackloads.Count - 1
                        With tarpBackloads(i)
                            Dim Snk_NewDataSet As New tarpDataSetCollection.tarpDataSet
                            Dim Snk_TempParentCode As Object
                            Dim Snk_TempDataset As tarpDataSetCollection.tarpDataSet
                            If .OutputSinksToExcel Then
                                ' Load up tempdataset for backload sink .csv file, write out to excel
                                Snk_TempParentCode = TreeViewControl.Invoke(_AddDataset, tarpBackloads(i).SheetName & "_" & "Snk")
                                Snk_TempDataset = tarpDataSets.Item(tarpDataSets.Count - 1)
                                ' The sink file sits beside the backload output with the extension
                                ' .snk, for example C:\Runs\orbit.txt gives C:\Runs\orbit.snk.
                                Snk_TempDataset.SourceFile = FSO.GetParentFolderName(tarpBackloads(i).OutputFilename) & "\" & FSO.GetBaseName(tarpBackloads(i).OutputFilename) & ".snk"
                                Snk_TempDataset.SourceParameter = "Sink"
                                Snk_TempDataset.SourceFormat = "TARP"
                                Snk_TempDataset.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, False, Nothing, Nothing, True, "", Nothing)
                                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Determining LastCycleStart/End Indexes for DataSet")
                                count = 0
                                With Snk_TempDataset
                                    For j = 0 To .NoTimesteps - 1
                                        If .OutputTimeStepsBool(j) = True Then
                                            If j = .SSIndex Then .SSIndexFiltered = count
                                            If j = .LastCycleStart Then .LastCycleStartFiltered = count
                                            If j = .LastCycleEnd Then .LastCycleEndFiltered = count
                                            count += 1
                                        End If
                                    Next j
                                End With

                                ' Without a workbook, the sink data goes to a .csv_TARP file in
                                ' the scratch directory instead.
                                If Not IsNothing(xlBook) Then
                                    Snk_TempDataset.WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                                Else
                                    Snk_TempDataset.WriteDataToCSVFile(tarpGlobals.TARPScratchDirectory & "\" & tarpBackloads(i).SheetName & "_" & "Snk.csv_TARP", False, True, 256, 65536, FormOutput, Status, Progress)
                                End If
                                Snk_TempDataset.LocalGroups = tarpGroups.Clone
                                ' Calculation is manual while group formulas go onto the sheet, so
                                ' Excel does not recalculate after every formula, and it is
                                ' automatic again afterwards.
                                xlApp.Calculation = Excel.XlCalculation.xlCalculationManual
                                Snk_TempDataset.CreateGroupsOnBLSinkDataSetSheetsSinks(xlBook, tarpDataSets.Count - 1, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                                xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                                Application.DoEvents()
                                If Not tarpGlobals.IsRunning Then
                                    GoTo CleanUp
                                End If
                                Snk_TempDataset = Nothing

                            End If
                            If .OutputBackloadToExcel Then
                                ' Load up tempdataset for backload file
                                bogus = TreeViewControl.Invoke(_AddDataset, tarpBackloads(i).SheetName & "_" & "BL")
                                Dim BL_TempDataset As tarpDataSetCollection.tarpDataSet = tarpDataSets.Item(tarpDataSets.Count - 1)
                                ' The backload file uses the extension .bl beside the same output.
                                ' Unlike the sink set, every time step of this set is marked for
                                ' output before the indexes are mapped. Neither set applies the
                                ' fallback end index.
                                BL_TempDataset.SourceFile = FSO.GetParentFolderName(tarpBackloads(i).OutputFilename) & "\" & FSO.GetBaseName(tarpBackloads(i).OutputFilename) & ".bl"
                                BL_TempDataset.SourceParameter = "BL"
                                BL_TempDataset.SourceFormat = "TARP"
                                BL_TempDataset.SheetName = tarpBackloads(i).SheetName & "_" & "BL"
                                BL_TempDataset.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, False, Nothing, Nothing, True, "", Nothing)
                                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Determining LastCycleStart/End Indexes for DataSet")
                                With tarpDataSets.Item(tarpDataSets.Count - 1)

                                    count = 0
                                    For j = 0 To .NoTimesteps - 1
                                        .OutputTimeStepsBool(j) = True
                                        If .OutputTimeStepsBool(j) = True Then
                                            If j = .SSIndex Then .SSIndexFiltered = count
                                            If j = .LastCycleStart Then .LastCycleStartFiltered = count
                                            If j = .LastCycleEnd Then .LastCycleEndFiltered = count
                                            count += 1
                                        End If
                                    Next j
                                End With

                                If Not IsNothing(xlBook) Then
                                    BL_TempDataset.WriteDataToExcel(xlBook, 0, TempCol + 1, True, AnsBool, FormOutput, Status, Progress)
                                Else
                                    BL_TempDataset.WriteDataToCSVFile(tarpGlobals.TARPScratchDirectory & "\" & tarpBackloads(i).SheetName & "_" & "BL.csv_TARP", False, True, 256, 65536, FormOutput, Status, Progress)
                                End If
                                BL_TempDataset.LocalGroups = tarpGroups.Clone
                                xlApp.Calculation = Excel.XlCalculation.xlCalculationManual
                                BL_TempDataset.CreateGroupsOnBLSinkDataSetSheetsBL(xlBook, tarpDataSets.Count - 1, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                                xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                                BL_TempDataset = Nothing

                            End If
                        End With
                        xlBook.Save()
                    Next i

                End If
                'Remove the backload datasets
                If TempBackLoadCount <> tarpDataSets.Count Then
                    ' The temporary sets are removed from the end through _RemoveDataset until the
                    ' count is back to TempBackLoadCount. The loop relies on each call removing
                    ' one set.
                    While TempBackLoadCount <> tarpDataSets.Count
                        bogus2 = TreeViewControl.Invoke(_RemoveDataset, tarpDataSets(tarpDataSets.Count - 1).SheetName)
                    End While
                End If
                Application.DoEvents()
                ' Calculation stays manual across all four group passes and is restored before the
                ' plots.
                xlApp.Calculation = Excel.XlCalculation.xlCalculationManual
                For i = 0 To tarpDataSets.Count - 1
                    tarpGlobals.LogStream.WriteLine("")
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": ADDING GROUPS TO DataSet: " & tarpDataSets(i).SheetName)
                    ' Before each data set's groups are written, tarpGroups is replaced by that
                    ' set's own groups, since the writer receives only the set's index. A min/max
                    ' set's sheets use the MinDataSet's groups.
                    tarpGroups = tarpDataSets(i).LocalGroups.Clone
                    CreateGroupsOnDataSetSheets(xlBook, i, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()
                Next i
                For i = 0 To tarpDerivedDataSets.Count - 1
                    tarpGlobals.LogStream.WriteLine("")
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": ADDING GROUPS TO DerivedDataSet: " & tarpDerivedDataSets(i).SheetName)
                    CreateGroupsOnDerivedDataSetSheets(xlBook, i, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()
                Next i
                For i = 0 To tarpMinMaxDataSets.Count - 1
                    tarpGlobals.LogStream.WriteLine("")
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": ADDING GROUPS TO MinMaxDataSet: " & tarpMinMaxDataSets(i).SheetName)
                    tarpGroups = tarpMinMaxDataSets(i).MinDataSet.LocalGroups.Clone
                    CreateGroupsOnMinMaxDataSetSheets(xlBook, i, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()
                Next i
                For i = 0 To tarpUserDataSets.Count - 1
                    tarpGlobals.LogStream.WriteLine("")
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": ADDING FORMATTING TO UserDataSet: " & tarpUserDataSets(i).SheetName)
                    CreateGroupsOnUserDataSetSheets(xlBook, i, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()
                Next i


                xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If

                '***********************************************************************************
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL PLOTS...")

                ' NodeInfo is activated with C2:C3 selected before plots and dynamic plots are
                ' created. The lookup by name fails if the sheet does not exist.
                xlBook.Worksheets("NodeInfo").select()
                xlBook.Worksheets("NodeInfo").RANGE("C2:C3").select()

                If tarpPlots.Count > 0 Then
                    ' The plot and dynamic plot stages save the workbook even when their
                    ' collection is empty.
                    CreateXLPlots(xlBook, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                End If
                Status.Panels(0).Text = "Intermediate Save"
                xlBook.Save()
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If

                '***********************************************************************************
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL DYNAMIC PLOTS...")

                xlBook.Worksheets("NodeInfo").select()
                xlBook.Worksheets("NodeInfo").RANGE("C2:C3").select()

                If tarpDynamicPlots.Count > 0 Then
                    CreateXLDynamicPlots(xlBook, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                End If
                Status.Panels(0).Text = "Intermediate Save"
                xlBook.Save()
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
                '***********************************************************************************
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL STRIPCHARTS...")
                If tarpStripCharts.Count > 0 Then
                    CreateXLStripCharts(xlBook, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()

                End If
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
                '***********************************************************************************
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL GRAPHICALTABLES...")
                If tarpGraphicalTables.Count > 0 Then
                    CreateXLGraphicalTables(xlBook, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()

                End If
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If

                '***********************************************************************************
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL TABLES...")

                If tarpTables.Count > 0 Then
                    ' Tables are built under manual calculation, like the group formulas.
                    xlApp.Calculation = Excel.XlCalculation.xlCalculationManual

                    CreateXLTables(xlBook, AnsBool, FormOutput, Status, Progress, TempCol + 1)
                    xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()

                End If
                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
                ' Remove the sheets the new workbook started with
                For i = 1 To Sheets.GetUpperBound(0)
                    For j = 1 To xlBook.Sheets.Count
                        If xlBook.Sheets.Item(j).name = Sheets(i) Then
                            xlBook.Sheets(j).delete()
                            Exit For
                        End If
                    Next j
                Next i
            End If
LASTTable:
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL RADKCOMPARES...")
            ' RADK compares count toward HasExcelOutput, so they are written into the workbook,
            ' which is saved after each.
            If tarpRadkCompares.Count > 0 Then
                For i = 0 To tarpRadkCompares.Count - 1
                    tarpRadkCompares(i).OutputRadkCompare(xlBook, FormOutput, Status, Progress)
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()

                Next i

                Application.DoEvents()
                If Not tarpGlobals.IsRunning Then
                    GoTo CleanUp
                End If
            End If
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL RADKMANIPULATIONS...")
            ' RADK manipulations may run with no workbook at all, hence the Nothing test before
            ' saving.
            If tarpRadkManipulations.Count > 0 Then
                CreateXLRadkManipulations(xlBook, FormOutput, Status, Progress)
                Status.Panels(0).Text = "Intermediate Save"
                If Not IsNothing(xlBook) Then xlBook.Save()

                Application.DoEvents()
            End If

            If Not tarpGlobals.IsRunning Then
                GoTo CleanUp
            End If

            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL BINARY HEATMAP FILES...")
            ' The models are released before the heat map files are made, as nothing later reads
            ' them.
            SteadyState = Nothing
            pXL2 = Nothing
            If tarpBinaryHeatmaps.Count > 0 Then
                ' Binary heat map files for the workbook's own heat maps are named after the Excel
                ' output. With output C:\Runs\case.xlsx, a heat map writes C:\Runs\case.bhf, and a
                ' compare writes caseA.bhf and caseB.bhf. The HeatMap test comes first, so with
                ' both flags set the first file is case.bhf and the second caseB.bhf. Any other
                ' definition is named after its own TMM output file.
                For i = 0 To tarpBinaryHeatmaps.Count - 1
                    ' Take output parentfolder from output file
                    If tarpWorkBookProperties.HeatMap And i = 0 Then
                        tarpBinaryHeatmaps(i).FileName = FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) & IIf(FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) Like "*\", "", "\").ToString & FSO.GetBaseName(AdditionalFiles.ExcelOutputFile) & ".bhf"
                    ElseIf tarpWorkBookProperties.CompareHeatMap And i = 0 Then
                        tarpBinaryHeatmaps(i).FileName = FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) & IIf(FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) Like "*\", "", "\").ToString & FSO.GetBaseName(AdditionalFiles.ExcelOutputFile) & "A.bhf"
                    ElseIf tarpWorkBookProperties.CompareHeatMap And i = 1 Then
                        tarpBinaryHeatmaps(i).FileName = FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) & IIf(FSO.GetParentFolderName(AdditionalFiles.ExcelOutputFile) Like "*\", "", "\").ToString & FSO.GetBaseName(AdditionalFiles.ExcelOutputFile) & "B.bhf"
                    Else
                        tarpBinaryHeatmaps(i).FileName = FSO.GetParentFolderName(tarpBinaryHeatmaps(i).TMMOutputFile) & IIf(FSO.GetParentFolderName(tarpBinaryHeatmaps(i).TMMOutputFile) Like "*\", "", "\").ToString & FSO.GetBaseName(tarpBinaryHeatmaps(i).TMMOutputFile) & ".bhf"
                    End If
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                    tarpBinaryHeatmaps(i).MakeBinaryHeatmap(FormOutput, Status, Progress, Nothing)
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                    Status.Panels(0).Text = "Intermediate Save"
                    xlBook.Save()
                Next i
                ' Cell A1 of Map1 and Map2 is cleared after the files are made. Both sheets must
                ' exist, or the lookup throws into the outer Catch.
                xlBook.Worksheets("Map1").cells(1, 1).value = ""
                xlBook.Worksheets("Map2").cells(1, 1).value = ""
            End If
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL STATIC HEATMAP FILES...")
            SteadyState = Nothing
            pXL2 = Nothing


            If tarpStaticHeatmaps.Count > 0 Then
                For i = 0 To tarpStaticHeatmaps.Count - 1
                    Application.DoEvents()

                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                    ' Static heat maps write into the workbook, which is saved after each one.
                    tarpStaticHeatmaps(i).MakeStaticHeatMap(xlBook, FormOutput, Status, Progress)
                    Application.DoEvents()

                    If Not tarpGlobals.IsRunning Then
                        GoTo CleanUp
                    End If
                    xlBook.Save()
                Next i
            End If
            tarpGlobals.LogStream.WriteLine("")
            tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": CREATING ALL GROUPALBUMS...")
            If tarpGroupAlbums.Count > 0 Then
                For i = 0 To tarpGroupAlbums.Count - 1
                    ' Group albums go to the folder of the Excel output file and use the running
                    ' Excel instance.
                    tarpGroupAlbums(i).MakeAlbum(System.IO.Directory.GetParent(AdditionalFiles.ExcelOutputFile).FullName, xlApp)
                Next i
            End If
            ' The final save repeats only while the user asks to retry after a failure. Success,
            ' the interop error case or a No ends it.
            While AddExcelSheetSuccess And HasExcelOutput
                tarpGlobals.LogStream.WriteLine("")
                tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Saving Excel Workbook")
                If FormOutput = True Then
                    Status.Panels(0).Text = "Saving Excel File"
                End If
                If FSO.FileExists(SWriteLine) And Not NoOpen Then 'fso returns true if file exists
                    tarpGlobals.LogStream.WriteLine("Opening TARP Generated Workbook")
                End If
                If Not IsNothing(xlApp) Then
                    ' Alerts, the user's separators and automatic calculation are restored before
                    ' the final save, so the user's Excel keeps its own settings.
                    xlApp.DisplayAlerts = True
                    Try ' Session errors caused by invalid settings
                        xlApp.UseSystemSeparators = tmpSeparator
                        xlApp.DecimalSeparator = tmpDel
                        xlApp.ThousandsSeparator = tmpThousand
                        xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                    Catch ex As Exception
                        ' do nothing
                    End Try
                End If
                Try
                    If SessionFilename <> "" Then
                        If FSO.FolderExists(FSO.GetParentFolderName(SessionFilename)) Then ' changed to filesystemobject functions instead of dir()
                            ChDir(FSO.GetParentFolderName(SessionFilename))
                        Else
                            ChDir(FSO.GetParentFolderName(tarpGlobals.LogFile))
                        End If
                    End If
                    ' The output path is worked out again with the same rules as at the start,
                    ' except that a name without an Excel extension always gains .xlsx here.
                    If Not AdditionalFiles.ExcelOutputFile.ToString Like "*.xls*" Then
                        AdditionalFiles.ExcelOutputFile = AdditionalFiles.ExcelOutputFile.ToString & ".xlsx"
                    End If
                    If AdditionalFiles.ExcelOutputFile.ToString Like "*[\/]*.xls*" Then
                        SWriteLine = AdditionalFiles.ExcelOutputFile.ToString
                    Else
                        SWriteLine = IIf(CurDir() Like "*\", CurDir(), CurDir() & "\") & AdditionalFiles.ExcelOutputFile.ToString
                    End If
                    tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Excel Workbook Saved")
                    If FSO.FileExists(SWriteLine) And Not NoOpen Then 'fso returns true if file exists
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening TARP Generated Workbook")
                    End If
                    tarpGlobals.LogStream.WriteLine("DONE")
                    ' The log is closed before Excel reads it, so every buffered line is in the
                    ' file when the query table imports it.
                    tarpGlobals.LogStream.Close()
                    tarpGlobals.LogStream = Nothing
                    '###############################################################################################################################################

                    ' Add log file as a hidden sheet in the Excel book at the end for info

                    Dim tmpsheet As Microsoft.Office.Interop.Excel.Worksheet = xlBook.Worksheets.Add
                    tmpsheet.Name = "TARP_LOG"
                    ' add log file
                    Dim qt As Microsoft.Office.Interop.Excel.QueryTable = tmpsheet.QueryTables.Add("TEXT;" & tarpGlobals.LogFile, tmpsheet.Cells(1, 1))
                    qt.Name = "Data1"
                    qt.FieldNames = True
                    qt.RowNumbers = False
                    qt.FillAdjacentFormulas = False
                    qt.PreserveFormatting = True
                    qt.RefreshOnFileOpen = False
                    qt.RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                    qt.SavePassword = False
                    qt.SaveData = True
                    qt.AdjustColumnWidth = False
                    qt.RefreshPeriod = 0
                    qt.TextFilePromptOnRefresh = False
                    qt.TextFilePlatform = 2
                    qt.TextFileStartRow = 1
                    qt.TextFileParseType = Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited
                    qt.TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierNone
                    qt.TextFileConsecutiveDelimiter = False
                    qt.TextFileTabDelimiter = False
                    qt.TextFileSemicolonDelimiter = False
                    qt.TextFileCommaDelimiter = False
                    qt.TextFileSpaceDelimiter = False
                    qt.TextFileOtherDelimiter = "~"
                    qt.Refresh(False)
                    qt = Nothing
                    tmpsheet.QueryTables(1).delete()
                    tmpsheet.Visible = Excel.XlSheetVisibility.xlSheetHidden
                    'delete log if no errors or warnings occurred
                    If tarpPreference.DeleteLogFile And Not (tarpGlobals.ErrorEncountered Or tarpGlobals.WarningsEncountered) Then
                        Kill(tarpGlobals.LogFile)
                    End If

                    xlBook.Save()
                    xlBook.Close(False)
                    xlBook = Nothing
                    ' Filename is the scratch copy of a template. It is removed once the workbook
                    ' is closed, since the real output now lives at SWriteLine.
                    If Not IsNothing(Filename) And FSO.FileExists(Filename) Then
                        Kill(Filename)
                    End If
                    Exit While
                Catch ex As Exception
                    ' A null-reference error from the interop library is reported as an
                    ' incompatible Excel version and ends the loop without retrying. Any other
                    ' error offers a retry.
                    If ex.Message = "Object reference not set to an instance of an object." And ex.Source = "Interop.Excel" Then
                        MsgBox("Incompatible SaveAs function with this version of Microsoft.Office.Interop.Excel." & vbCrLf & "Excel Version " & IIf(xlApp.Version.ToString.Trim = "9.0", "2003", "2000") & " expected, but Excel Version " & IIf(xlApp.Version.ToString.Trim = "11.0", "2003", "2000") & " detected." & vbCrLf & "Excel file may still be saved, but may not open automatically.")
                        Exit While
                    Else
                        Ans = MsgBox("Error saving Excel file.  Please make sure the file is not open." & vbCrLf & "Do you wish to try and save again?", MsgBoxStyle.YesNo, "Error Saving..")
                        If Ans = MsgBoxResult.No Then
                            Exit While
                        End If
                    End If
                End Try
            End While
        Catch ex As Exception

            If Err.Number <> 0 Then
                ' A thread abort is treated as a stop by the user. Excel's settings are restored,
                ' the workbook is closed without saving, Excel is quit and released, and the
                ' method returns at once, bypassing the message thread and both cleanup labels
                ' below.
                If ex.Message = "Thread was being aborted." Then
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": User Aborted.")
                    End If
                    Err.Clear()
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Cleaning up Interface and Closing Excel")
                    End If

                    If Not IsNothing(xlApp) Then
                        xlApp.DisplayAlerts = True
                        Try
                            xlApp.UseSystemSeparators = tmpSeparator
                            xlApp.DecimalSeparator = tmpDel
                            xlApp.ThousandsSeparator = tmpThousand
                            xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
                        Catch ex1 As Exception
                            ' do nothing
                        End Try
                    End If
                    If Not IsNothing(xlBook) Then
                        xlBook.Close(False)
                        xlBook = Nothing
                    End If
                    If Not IsNothing(xlApp) Then
                        xlApp.Quit()
                        Try
                            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(xlApp)
                        Catch ex2 As Exception
                            ' do nothing
                        End Try
                        xlApp = Nothing
                    End If
                    ' The first instance is quit only if it has no workbooks open; otherwise it is
                    ' shown and left running.
                    If tarpPreference.OpenMultipleExcelInstances Then
                        If xlAppFirst.Workbooks.Count = 0 Then
                            xlAppFirst.Quit()
                            Try
                                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(xlAppFirst)
                            Catch EX3 As Exception
                                ' nothing
                            End Try
                            xlAppFirst = Nothing
                        Else
                            xlAppFirst.Visible = True
                            xlAppFirst.ScreenUpdating = True
                            xlAppFirst = Nothing
                        End If
                    End If
                    GC.Collect()
                    tarpGlobals.IsRunning = False
                    _SetToMakeXL()
                    Exit Sub
                ElseIf ex.Message Like "Excel cannot find the text file to refresh this external data range.*" Then
                    MsgBox("Error in MakeXL: " & ex.Message & vbCrLf & vbCrLf & "It is likely that you do not have write permissions to a necessary directory.")
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine("Error in MakeXL: " & ex.Message & vbCrLf & vbCrLf & "It is likely that you do not have write permissions to a necessary directory.")
                    End If
                    tarpGlobals.ErrorEncountered = True
                Else
                    ' Any other error is shown, and logged if the log is still open. The run then
                    ' continues into the cleanup below.
                    MsgBox("Error in MakeXL: " & ex.Message)
                    If Not IsNothing(tarpGlobals.LogStream) Then
                        tarpGlobals.LogStream.WriteLine("Error in MakeXL: " & ex.Message)
                    End If
                    tarpGlobals.ErrorEncountered = True
                End If
            End If
        End Try
CleanUpErrorHandler:
        ' send warning if any occurred. After a normal run the log is already closed, so the log
        ' file, not the stream, shows there is a log to point to.
        MsgThread = New Common.MsgBoxThread("")
        ' The message runs on a background thread so the form is not blocked and the thread does
        ' not keep the program alive. When both flags are set the error text is used, since it is
        ' assigned last. With neither flag set, Msg stays empty and the thread is never started.
        If (tarpGlobals.WarningsEncountered Or tarpGlobals.ErrorEncountered) And FSO.FileExists(tarpGlobals.LogFile) Then
            If tarpGlobals.WarningsEncountered Then
                MsgThread = New Common.MsgBoxThread("Warnings encountered in output files during processing." & vbCrLf & "Please check log file: " & tarpGlobals.LogFile)
            End If
            If tarpGlobals.ErrorEncountered Then
                MsgThread = New Common.MsgBoxThread("Error encountered during processing." & vbCrLf & "Please check log file: " & tarpGlobals.LogFile)
            End If
            Dim th As New System.Threading.Thread(AddressOf MsgThread.Display)
            th.IsBackground = True
            If MsgThread.Msg <> "" Then
                th.Start()
            End If
        End If
        Application.DoEvents()

        If Not IsNothing(tarpGlobals.LogStream) Then
            tarpGlobals.LogStream.WriteLine("Cleaning up Interface and Closing Excel")
        End If
        ' clean up Excel objects
        If Not IsNothing(xlApp) Then
            ' Excel's settings are restored here too, because this label is also reached after
            ' errors and template failures that skipped the save loop. The window is maximized for
            ' the user.
            xlApp.DisplayAlerts = True
            xlApp.WindowState = Excel.XlWindowState.xlMaximized
            Try
                xlApp.UseSystemSeparators = tmpSeparator
                xlApp.DecimalSeparator = tmpDel
                xlApp.ThousandsSeparator = tmpThousand
                xlApp.Calculation = Excel.XlCalculation.xlCalculationAutomatic
            Catch Ex As Exception

            End Try
        End If
        ' A template failure can leave the scratch copy behind, so it is removed here. A Filename
        ' never assigned compares equal to "" in Visual Basic, so the test is then false.
        If Filename <> "" And FSO.FileExists(Filename) Then
            Kill(Filename)
        End If

        If Not IsNothing(xlBook) Then
            xlBook.Close(False)
            xlBook = Nothing
        End If

        ' Excel is quit and its wrapper released so the process can end. xlApp is then cleared, so
        ' a later run starts a fresh instance.
        If Not IsNothing(xlApp) Then
            xlApp.Quit()
            Try
                Do
                    RefCount = System.Runtime.InteropServices.Marshal.FinalReleaseComObject(xlApp)
                Loop While RefCount > 0
            Catch ex2 As Exception

            End Try
            xlApp = Nothing

        End If
        ' As in the abort path, the first instance survives when it holds workbooks and is made
        ' visible for the user.
        If tarpPreference.OpenMultipleExcelInstances And Not IsNothing(xlAppFirst) Then
            If xlAppFirst.Workbooks.Count = 0 Then
                xlAppFirst.Quit()
                Try
                    Do
                        RefCount = System.Runtime.InteropServices.Marshal.FinalReleaseComObject(xlAppFirst)
                    Loop While RefCount > 0
                Catch ex2 As Exception
                End Try
                xlAppFirst = Nothing
            Else
                xlAppFirst.Visible = True
                xlAppFirst.ScreenUpdating = True
                xlAppFirst = Nothing
            End If
        End If

        GC.Collect()

        ' Open workbook if it exists
        If FSO.FileExists(SWriteLine) And Not NoOpen Then
            ' The finished workbook is opened with the configured Excel path, unless NoOpen is set
            ' or no file was saved.
            Common.OpenInProgram(SWriteLine, tarpPreference.ExcelPath, "")
        End If
CleanUp:
        ' A run that ends before the workbook is saved still closes its log, so the next run
        ' can write the session into it.
        If Not IsNothing(tarpGlobals.LogStream) Then
            tarpGlobals.LogStream.Close()
            tarpGlobals.LogStream = Nothing
        End If
        tarpGlobals.IsRunning = False
        _SetToMakeXL()
        ' tarpGroups is restored from the copy taken before the clean-up, so nodes removed for
        ' this run stay in the session's groups.
        If Not IsNothing(GroupsCopy) Then
            tarpGroups = GroupsCopy.Clone()
        End If
        ' The status panels and progress bar are reset for the next run.
        If FormOutput Then
            Status.Panels(0).Text = ""
            Status.Panels(1).Text = ""
            Status.Panels(2).Text = ""
            Progress.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Adds the NodeInfo sheet that the sheet writers look nodes up in. Row 1 holds the
    ''' headings and each node of the data sets follows from row 2: the model's description of
    ''' it (column A), the description file's text (B), the node (C), its groups by level (D to
    ''' H), its weighting (column 10, LeftColumnCount + 4 for the six left columns of a run) and
    ''' the limit file's values from column 11 on. AdditionalFiles.NoNodes becomes the node
    ''' count.
    ''' </summary>
    Public Sub CreateNodeInfoSheet(ByRef XLBook As Excel.Workbook, ByVal SteadyState As ThermalModel, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing)
        ' Columns 1 to 8 hold the fixed headings and column 9 stays empty. Column 10 holds the
        ' weighting, and the limit columns follow from 11.
        Const WeightColumn As Integer = 10
        ' A SortedSet removes duplicate node names across data sets. Its default string order puts
        ' "10" before "9", so the array is sorted again below with LongThenString, the order the
        ' other node lists use.
        Dim Nodes As New SortedSet(Of String), NodeArray() As String, Sheet As Object
        Dim Descriptions As New Dictionary(Of String, String), Limits As New Dictionary(Of String, String())
        Dim LimitNames() As String = Nothing, Fields() As String, FieldCount As Integer, GroupNames() As String
        Dim Reader As Common.StreamReaderPlus, LineIn As String, Group As tarpGroupCollection.tarpGroup
        Dim i As Integer, j As Integer, k As Integer, Row As Integer, Index As Integer, Name As String
        Dim Sets As New List(Of tarpDataSetCollection.tarpDataSet)

        If FormOutput Then Status.Panels(0).Text = "Creating NodeInfo Sheet"
        ' Every kind of data set contributes nodes, but a min/max set contributes only its
        ' MaxDataSet.
        For i = 0 To tarpDataSets.Count - 1 : Sets.Add(tarpDataSets(i)) : Next i
        For i = 0 To tarpDerivedDataSets.Count - 1 : Sets.Add(tarpDerivedDataSets(i)) : Next i
        For i = 0 To tarpMinMaxDataSets.Count - 1 : Sets.Add(tarpMinMaxDataSets(i).MaxDataSet) : Next i
        For i = 0 To tarpUserDataSets.Count - 1 : Sets.Add(tarpUserDataSets(i)) : Next i
        For Each DataSet As tarpDataSetCollection.tarpDataSet In Sets
            If IsNothing(DataSet) OrElse IsNothing(DataSet.NodeList) Then Continue For
            ' Only the first NoNodes names are taken, bounded by the array length. Every leading
            ' "-" is removed, so "-101" and "101" share one row.
            For i = 0 To Math.Min(DataSet.NoNodes, DataSet.NodeList.Length) - 1
                If Not IsNothing(DataSet.NodeList(i)) Then Nodes.Add(DataSet.NodeList(i).TrimStart("-"c))
            Next i
        Next
        NodeArray = Nodes.ToArray
        QuickSort(NodeArray, 0, NodeArray.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "CreateNodeInfoSheet", False)

        If Not IsNothing(SteadyState) Then
            For i = 0 To SteadyState.tmmNodes.Count - 1
                With SteadyState.tmmNodes(i)
                    ' The model's trailing comment is preferred, with its preceding comment as the
                    ' fallback. A node listed twice in the model keeps the later description.
                    Descriptions(.NodeID) = IIf(Trim(.TrailingComment) <> "", Trim(.TrailingComment), Trim(.PreceedingComment))
                End With
            Next i
        End If
        ' The limit file's first line names the limits after the node column.
        If Not IsNothing(AdditionalFiles.LimitFile) AndAlso AdditionalFiles.LimitFile.Trim <> "" AndAlso IO.File.Exists(AdditionalFiles.LimitFile) Then
            Reader = OpenStreamReader(AdditionalFiles.LimitFile, True, True, True)
            LineIn = Reader.ReadLine
            ' The header gives the limit names. Each later line with more than one field is stored
            ' under its first field, the node, and a repeated node keeps its last line.
            If Not IsNothing(LineIn) Then LimitNames = Common.ParseString(LineIn, ",", FieldCount, True)
            Do While Not IsNothing(LineIn)
                LineIn = Reader.ReadLine
                If IsNothing(LineIn) Then Exit Do
                Fields = Common.ParseString(LineIn, ",", FieldCount, True)
                If FieldCount > 1 Then Limits(Fields(0)) = Fields
            Loop
            Reader.Close()
        End If

        ' The new sheet is renamed NodeInfo. Renaming fails if the workbook already has a sheet of
        ' that name, so this runs once per workbook.
        Sheet = XLBook.Worksheets.Add
        Sheet.Name = "NodeInfo"
        Fields = New String() {"Model Description", "Description", "Node", "MajorGroup", "MinorGroup", "SubGroup", "Sub2Group", "Sub3Group"}
        For j = 0 To Fields.GetUpperBound(0)
            Sheet.Cells(1, j + 1).Value2 = Fields(j)
        Next j
        Sheet.Cells(1, WeightColumn).Value2 = "Weighting"
        If Not IsNothing(LimitNames) Then
            ' The header's first field names the node column and is not written; field j goes to
            ' column 10 + j. Example: "Node,Min,Max" puts Min in column 11 and Max in column 12.
            For j = 1 To LimitNames.GetUpperBound(0)
                Sheet.Cells(1, WeightColumn + j).Value2 = LimitNames(j)
            Next j
        End If

        For i = 0 To NodeArray.GetUpperBound(0)
            Name = NodeArray(i)
            Row = i + 2
            If Descriptions.ContainsKey(Name) Then Sheet.Cells(Row, 1).Value2 = Descriptions(Name)
            ' Column B is filled only when a description file was loaded, which the "*"
            ' placeholder in the first slot rules out. A node not found in the file leaves it
            ' empty.
            If Not IsNothing(AdditionalFiles.DescriptionNodes) AndAlso AdditionalFiles.DescriptionNodes(0) <> "*" Then
                Index = Common.BinarySearch(Name, AdditionalFiles.DescriptionNodes, CompareOptions.LongThenString, -1, 0, -1)
                If Index <> -1 Then Sheet.Cells(Row, 2).Value2 = AdditionalFiles.DescriptionValues(Index)
            End If
            Sheet.Cells(Row, 3).Value2 = Name
            ' A node takes the first group at each level that holds it, and the parents of that
            ' group fill the levels above.
            ReDim GroupNames(5)
            For k = 0 To tarpGroups.Count - 1
                Group = tarpGroups(k)
                ' Membership is an exact match searched from index 1, since slot 0 of NodesInGroup
                ' is not a node.
                If Array.IndexOf(Group.NodesInGroup, Name, 1) = -1 Then Continue For
                ' Levels 1 to 5 map to columns D to H. Example: a node in "Panel" at level 3,
                ' whose parent "Wing" is level 2 with parent "Vehicle" at level 1, gets D
                ' "Vehicle", E "Wing" and F "Panel". A level outside 1 to 5 stops the walk, and a
                ' level already filled by an earlier group is kept.
                Do While Group.GroupLevel >= 1 AndAlso Group.GroupLevel <= 5
                    If GroupNames(Group.GroupLevel) = "" Then GroupNames(Group.GroupLevel) = Group.GroupName
                    ' The two-argument form of the tarpGroups indexer is used here as a yes/no
                    ' test for the parent, before the one-argument form fetches it.
                    If Group.GroupLevel = 1 OrElse Not tarpGroups(Group.ParentGroup, True) Then Exit Do
                    Group = tarpGroups(Group.ParentGroup)
                Loop
            Next k
            For k = 1 To 5
                If GroupNames(k) <> "" Then Sheet.Cells(Row, 3 + k).Value2 = GroupNames(k)
            Next k
            ' Without a weighting file every node weighs 1; with one, a node missing from it
            ' weighs 0. IIf evaluates both branches, so Math.Max keeps the index at 0 or above
            ' when BinarySearch returns -1.
            If IsNothing(AdditionalFiles.WeightingNodes) OrElse AdditionalFiles.WeightingNodes(0) = "*" Then
                Sheet.Cells(Row, WeightColumn).Value2 = 1
            Else
                Index = Common.BinarySearch(Name, AdditionalFiles.WeightingNodes, CompareOptions.LongThenString, -1, 0, -1)
                Sheet.Cells(Row, WeightColumn).Value2 = IIf(Index = -1, 0, AdditionalFiles.WeightingValues(Math.Max(Index, 0)))
            End If
            If Limits.ContainsKey(Name) Then
                For j = 1 To Limits(Name).GetUpperBound(0)
                    ' Only values IsNumericPlus accepts are written, as numbers. Example: the row
                    ' "101,-40,85" under the header above writes -40 in column 11 and 85 in column
                    ' 12.
                    If IsNumericPlus(Limits(Name)(j)) Then Sheet.Cells(Row, WeightColumn + j).Value2 = CDbl(Limits(Name)(j))
                Next j
            End If
        Next i
        ' With no nodes, the array's upper bound is -1 and NoNodes becomes 0.
        AdditionalFiles.NoNodes = NodeArray.GetUpperBound(0) + 1
        If FormOutput Then Status.Panels(0).Text = ""
    End Sub

End Class
End Namespace
#End Region
