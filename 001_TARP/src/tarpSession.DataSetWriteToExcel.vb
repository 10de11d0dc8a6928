' Exports the dataset into an Excel workbook. WriteDataToCSVFile first writes the data to
' comma-separated scratch files named from SheetName and the base name of LogFile. A worksheet
' named after SheetName is found or created, with extra numbered sheets when the nodes exceed the
' per-sheet row limit. Each scratch file is imported through a temporary text QueryTable, which is
' then deleted so only static cell values remain. The last sheet's anchor cell gets a hidden
' comment listing sources, units and filtering. Columns are autofitted and panes optionally
' frozen, with Excel shown briefly if it was hidden.
Imports TARP.Common
Imports System
Imports System.Collections
Imports System.Math
Imports System.Environment
Imports System.IO
Imports System.IO.Compression
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Windows.Forms.VisualStyles
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Reflection.Missing

Namespace TARP

Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpDataSetCollection
        Inherits System.Collections.CollectionBase

        Partial Public Class tarpDataSet

            ''' <summary>
            ''' RowOffset and ColumnOffset shift the cell where imported data lands.
            ''' IncludeColumnNumberHeaders reserves one extra row above the data for numbered column
            ''' labels. RemoveIntermediateFiles deletes each scratch file after import. When
            ''' FormOutput is True, Status is written to directly, so it must then be a status bar
            ''' with at least three panels.
            ''' </summary>
            Public Sub WriteDataToExcel(ByRef xlbook As Excel.Workbook, Optional ByRef RowOffset As Int32 = 0, Optional ByRef ColumnOffset As Int32 = 0, Optional ByRef RemoveIntermediateFiles As Boolean = True, Optional ByRef IncludeColumnNumberHeaders As Boolean = False, Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As StatusBar = Nothing, Optional ByRef Progress As ProgressBar = Nothing)

                ' Both offsets are set inside the sheet loop and still used after it, to place the
                ' traceability comment and to pick the freeze cell.
                Dim DataColumnOffset As Integer
                Dim HeaderRowOffset As Integer
                Dim SheetExists As Boolean
                Dim xlsheet As Excel.Worksheet
                Dim AlreadyVisible As Boolean
                Dim i As Integer
                Dim j As Integer
                Dim TempString As String

                ' Supplies the base name of LogFile for every scratch file path, and the name,
                ' folder, date and size of each source file for the comment.
                Dim fso As New Common.FSO2

                ' Debug messages use a fixed timestamp format and appear as message boxes only
                ' while DebugDataset is True.
                Dim DebugMessage As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Writing Data to Excel"
                If DebugDataset Then MsgBox(DebugMessage)

                ' Only panels 0 and 2 are touched; panel 1 is left unchanged.
                If FormOutput = True Then
                    Status.Panels(0).Text = SheetName & ":Writing " & SheetName & " Temp File"
                    Status.Panels(2).Text = ""
                End If

                DebugMessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Calling WriteDataToCSVFile"
                If DebugDataset Then MsgBox(DebugMessage)

                Dim MaxSheetRows As Integer
                Dim internalString As String
                Dim CharToWrite As String
                Dim HeaderOnly As Boolean
                Dim WriteHeaderRow As Boolean

                ' The version string is parsed as a number, and only version 12 or later
                ' continues; older versions get a message and return before any file or sheet is
                ' touched.
                If CSng(xlbook.Application.Version.ToString.Trim) >= 12 Then 'Excel 2007
                    ' This limit caps the rows per scratch file and per sheet, and also sets how
                    ' many sheets the loop below creates.
                    MaxSheetRows = 655360
                    ' The first sheet's file has no number after SheetName; the import loop looks
                    ' for later files at the same path with the sheet number (2, 3, ...) inserted
                    ' after SheetName.
                    CharToWrite = TARPScratchDirectory & "\" & SheetName & fso.GetBaseName(LogFile) & ".csv_TARP"
                    HeaderOnly = False
                    WriteHeaderRow = True
                    Call WriteDataToCSVFile(CharToWrite, HeaderOnly, WriteHeaderRow, 16384, MaxSheetRows, FormOutput, Status, Progress)
                Else
                    MsgBox("This version of Excel is too old to be supported")
                    Exit Sub
                End If

                DebugMessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Worksheet to Excel Book"
                If DebugDataset Then MsgBox(DebugMessage)

                Dim NoSheets As Integer
                Dim SheetDivisor As Integer
                ' Existing sheets are matched case-insensitively, so a sheet named "temps" is
                ' reused for SheetName "TEMPS" instead of adding a duplicate.
                NoSheets = xlbook.Worksheets.Count
                For i = 1 To NoSheets
                    If UCase(xlbook.Worksheets(i).Name) = SheetName.ToUpper Then
                        SheetExists = True
                        xlsheet = xlbook.Worksheets(i)
                        Exit For
                    End If
                Next i
                If SheetExists = False Then
                    xlsheet = xlbook.Worksheets.Add
                    xlsheet.Name = SheetName
                End If

                Dim QTable As Excel.QueryTable

                ' By this point the scratch file has already been written and the sheet created,
                ' so both remain in place after this early exit.
                If NoOutputNodes = 0 Then
                    MsgBox("No Output Nodes found for DataSet " & SheetName & vbNewLine & vbNewLine & "Attempting to continue, but errors may occur" & vbNewLine & "if this is referenced by other objects...")
                    Exit Sub
                End If
                ' SheetDivisor is the zero-based index of the last sheet. For example, 655360
                ' nodes gives 1 - 1 = 0, one sheet; 655361 gives 1 + 0 = 1, two sheets; 1,000,000
                ' gives Int(1.53) = 1, two sheets.
                SheetDivisor = Int(NoOutputNodes / MaxSheetRows) + IIf(NoOutputNodes Mod MaxSheetRows = 0, -1, 0)
                For i = 0 To SheetDivisor
                    If i <> 0 Then
                        'WE NEED TO ADD ANOTHER SHEET HERE...
                        DebugMessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Additional Worksheets to Excel Book"
                        If DebugDataset Then MsgBox(DebugMessage)
                        ' Clearing the reference lets the Nothing test below tell whether a sheet
                        ' such as SheetName2 already exists; otherwise the previous sheet would be
                        ' written over.
                        xlsheet = Nothing
                        For j = 1 To xlbook.Worksheets.Count
                            If UCase(xlbook.Worksheets(j).Name) = (SheetName & (i + 1).ToString).ToUpper Then
                                xlsheet = xlbook.Worksheets(j)
                                Exit For
                            End If
                        Next j
                        If xlsheet Is Nothing Then
                            xlsheet = xlbook.Worksheets.Add
                            xlsheet.Name = SheetName & (i + 1).ToString
                        End If
                    End If
                    'STEP ONE--POPULATE TIMES AND NODE NUMBERS ON EACH SHEET.
                    HeaderRowOffset = 1 + IIf(IncludeColumnNumberHeaders = True, 1, 0)
                    ' The anchor cell is row RowOffset+1, or RowOffset+2 when column number
                    ' headers are wanted, in column ColumnOffset+1. For example, offsets of 0 with
                    ' headers give cell A2.
                    DataColumnOffset = 1

                    If FormOutput = True Then
                        Status.Panels(0).Text = SheetName & ":Importing into Excel"
                        Status.Panels(2).Text = ""
                    End If

                    DebugMessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Importing Data to Excel"
                    If DebugDataset Then MsgBox(DebugMessage)

                    'ADDED V6.3
                    If DoNotOutputNodalData = True Then
                        'COPY HEADER DATA ONLY
                        CharToWrite = TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP"
                        ' When nodal data is suppressed, the scratch file is cut down to its first
                        ' line only. That line is copied to a .csv_TARP2 file, the original is
                        ' deleted, and the copy is placed back under the original name so the
                        ' import below still finds it. The .csv_TARP2 file is left on disk.
                        Dim oStreamReader As New StreamReaderPlus(CharToWrite)

                        'Create StreamWriter.
                        CharToWrite = TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP2"
                        Dim oStreamWriter As New StreamWriterPlus(CharToWrite)
                        Dim sLineOfText As String
                        sLineOfText = oStreamReader.ReadLine
                        oStreamWriter.WriteLine(sLineOfText)
                        oStreamReader.Close()
                        oStreamWriter.Close()
                        File.Delete(TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP")
                        File.Copy(TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP2", TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP")
                    End If

                    ' The "TEXT;" prefix tells Excel the connection is a text file, imported
                    ' starting at the anchor cell.
                    QTable = xlsheet.QueryTables.Add("TEXT;" & TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP", xlsheet.Cells(RowOffset + HeaderRowOffset, ColumnOffset + DataColumnOffset))
                    With QTable
                        .Name = "Data1"
                        ' The first line of the file is treated as column headings.
                        .FieldNames = True
                        .RowNumbers = False
                        .FillAdjacentFormulas = False
                        .PreserveFormatting = True
                        .RefreshOnFileOpen = False
                        ' Existing cells are overwritten rather than shifted, so re-exporting to a
                        ' reused sheet replaces its old values in place.
                        .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                        .SavePassword = False
                        .SaveData = True
                        .AdjustColumnWidth = False
                        .RefreshPeriod = 0
                        .TextFilePromptOnRefresh = False
                        .TextFilePlatform = Excel.XlPlatform.xlWindows
                        .TextFileStartRow = 1
                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                        .TextFileConsecutiveDelimiter = False
                        .TextFileTabDelimiter = False
                        .TextFileSemicolonDelimiter = False
                        ' Only commas split fields, and double quotes group text containing
                        ' commas.
                        .TextFileCommaDelimiter = True
                        .TextFileSpaceDelimiter = False
                        ' A foreground refresh finishes the import before returning, which the
                        ' later header reads and file deletion depend on.
                        .Refresh(BackgroundQuery:=False)

                    End With
                    QTable = Nothing

                    ' Removes the first query table on the sheet, which on a sheet with no other
                    ' query tables is the one just added, leaving the imported values as plain
                    ' cells.
                    xlsheet.QueryTables(1).Delete()

                    If IncludeColumnNumberHeaders = True Then
                        ' Each label row cell gets the sheet column number in parentheses followed
                        ' by the heading text just below it. For example, with ColumnOffset 0 and
                        ' j = 1, cell B1 becomes "(2) " plus the text of B2.
                        For j = 1 To NoOutputTimeSteps

                            'KEPT THIS CODE FOR V7.0
                            xlsheet.Cells(RowOffset + 1, j + 1 + ColumnOffset).Value2 = "(" & j + 1 + ColumnOffset & ") " & xlsheet.Cells(RowOffset + 2, j + 1 + ColumnOffset).text

                        Next j
                    End If

                    If RemoveIntermediateFiles = True Then
                        ' Kill deletes the imported scratch file. When files are kept, they stay
                        ' in TARPScratchDirectory.
                        Kill(TARPScratchDirectory & "\" & SheetName & IIf(i = 0, "", (i + 1).ToString) & fso.GetBaseName(LogFile) & ".csv_TARP")
                    End If

                Next i

                DebugMessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Traceability Comments"
                If DebugDataset Then MsgBox(DebugMessage)

                '/*******************************************/
                '/* ADD TRACEABILITY COMMENTS HERE.         */
                '/*******************************************/
                With xlsheet.Cells(RowOffset + HeaderRowOffset, ColumnOffset + DataColumnOffset)
                    ' Only the last sheet from the loop gets the comment, because xlsheet still
                    ' points at it. Any prior comment is cleared first, because Excel's AddComment
                    ' fails on a cell that already has one.
                    .ClearComments()
                    .AddComment()
                    .Comment.Visible = False
                    ' A SourceFile with no "|" is a single path and gets labelled lines. Otherwise
                    ' it is split into several paths, each becoming one "name | folder | date |
                    ' size" row under a heading row.
                    If SourceFile.IndexOf("|") = -1 Then
                        internalString = "File: " & fso.GetFileName(SourceFile) & Chr(10) & _
                        "Path: " & fso.GetParentFolderName(SourceFile) & Chr(10) & _
                        "Date: " & fso.GetFile(SourceFile).DateLastModified & Chr(10) & _
                        "Size: " & fso.GetFile(SourceFile).Size & Chr(10) & _
                        "Format: " & SourceFormat & Chr(10) & _
                        "Parameter: " & SourceParameter & Chr(10) & _
                        "Time Units: " & ConversionUnits(0, ConvertTimeFrom) & " converted to " & ConversionUnits(0, ConvertTimeTo) & Chr(10)
                    Else
                        Dim SourceArray As String() = SourceFile.Split("|")
                        internalString = "File|Path|Date|Size" & Chr(10)
                        For i = 0 To SourceArray.GetUpperBound(0)
                            internalString = internalString & fso.GetFileName(SourceArray(i)) & " | " & _
                            fso.GetParentFolderName(SourceArray(i)) & " | " & _
                            fso.GetFile(SourceArray(i)).DateLastModified & " | " & _
                            fso.GetFile(SourceArray(i)).Size & Chr(10)
                        Next i
                        internalString = internalString & _
                        "Format: " & SourceFormat & Chr(10) & _
                        "Parameter: " & SourceParameter & Chr(10) & _
                        "Time Units: " & ConversionUnits(0, ConvertTimeFrom) & " converted to " & ConversionUnits(0, ConvertTimeTo) & Chr(10)
                    End If

                    ' The first index of ConversionUnits picks the unit family printed: 0 for
                    ' time, 1 for temperature, 2 for heat, 3 for per-area and radiation lines, 4
                    ' for linear conductance and 5 for capacitance. Rate-of-change parameters join
                    ' the value unit and the time unit with a backslash. Any parameter not listed
                    ' adds no units line.
                    Select Case SourceParameter
                        Case "T", "DT"
                            internalString = internalString & "Temperature Units: " & ConversionUnits(1, ConvertParam1From) & " converted to " & ConversionUnits(1, ConvertParam1To) & Chr(10)
                        Case "DT/DT"
                            internalString = internalString & "Temperature Rate of Change Units: " & ConversionUnits(1, ConvertParam1From) & "\" & ConversionUnits(0, ConvertTimeFrom) & " converted to " & ConversionUnits(1, ConvertParam1To) & "\" & ConversionUnits(0, ConvertTimeTo) & Chr(10)
                        Case "Q", "DQ"
                            internalString = internalString & "Heat Units: " & ConversionUnits(2, ConvertParam1From) & " converted to " & ConversionUnits(2, ConvertParam1To) & Chr(10)
                            If SourceFormat = "TSS" Then
                                ' For TSS heat data, a -1 in either per-area conversion index
                                ' prints "Unknown" instead of indexing ConversionUnits.
                                If ConvertParam2From = -1 Or ConvertParam2To = -1 Then
                                    internalString = internalString & "Per Area Units: " & "Unknown" & " converted to " & "Unknown" & Chr(10)
                                Else
                                    internalString = internalString & "Per Area Units: " & ConversionUnits(3, ConvertParam2From) & " converted to " & ConversionUnits(3, ConvertParam2To) & Chr(10)
                                End If
                            End If
                        Case "DQ/DT"
                            internalString = internalString & "Heat Rate of Change Units: " & ConversionUnits(2, ConvertParam1From) & "\" & ConversionUnits(0, ConvertTimeFrom) & " converted to " & ConversionUnits(2, ConvertParam1To) & "\" & ConversionUnits(0, ConvertTimeTo) & Chr(10)
                        Case "G"
                            internalString = internalString & "Lin. Cond: " & ConversionUnits(4, ConvertParam1From) & " converted to " & ConversionUnits(4, ConvertParam1To) & Chr(10)
                            internalString = internalString & "Rad. Cond: " & ConversionUnits(3, ConvertParam2From) & " converted to " & ConversionUnits(3, ConvertParam2To) & Chr(10)
                        Case "C"
                            internalString = internalString & "Capacitance: " & ConversionUnits(5, ConvertParam1From) & " converted to " & ConversionUnits(5, ConvertParam1To) & Chr(10)
                    End Select

                    'HERE WE INCLUDE THE FILTERING TEXT
                    If FilterOutput = True Then
                        ' Criteria filtering and referenced-only filtering are checked separately,
                        ' so both lines can appear together.
                        internalString = internalString & "Node Filtering: " & Me.FilterCriteria.ToUpper & Chr(10)
                    End If
                    If ReferencedNodesOnly = True Then
                        internalString = internalString & "Node Filtering: Referenced Nodes Only" & Chr(10)
                    End If
                    ' The timestep line is always the last line and has no trailing line break.
                    If NoOutputTimeSteps = NoTimesteps Then
                        internalString = internalString & "Timestep Filtering: All Timesteps Included"
                    Else
                        internalString = internalString & "Timestep Filtering: Selected Timesteps Included"
                    End If

                    ' The text is set after all lines are built, and the comment box is given a
                    ' fixed size in points to fit them.
                    .Comment.text(Text:=internalString)
                    .Comment.Shape.Width = 400
                    .Comment.Shape.Height = 105
                End With

                DebugMessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Sizing Columns"
                If DebugDataset Then MsgBox(DebugMessage)

                ' Autofits the column four to the right of ColumnOffset.
                xlsheet.Columns(4 + ColumnOffset).EntireColumn.AutoFit()

                ' FreezePanes acts on the active window's selection, so the workbook, its first
                ' window and the sheet are activated first. AlreadyVisible records whether Excel
                ' was showing on entry, so a hidden instance can be shown and then hidden again.
                If tarpPreference.FreezePanes Then
                    If xlbook.Application.Visible = True Then
                        'WHY WOULD WE ALWAYS WANT THIS TO BE FALSE?
                        AlreadyVisible = True
                    End If

                    Try
                        xlbook.Activate()
                        If xlbook.Windows.Count > 0 Then
                            xlbook.Windows(1).Activate()
                            xlsheet.Activate()

                            If xlbook.Application.Visible = False Then
                                xlbook.Application.ScreenUpdating = True
                                xlbook.Application.Visible = True
                                xlbook.Windows(1).Activate()
                                xlbook.Windows(1).Visible = True
                                xlbook.Windows(1).WindowState = Excel.XlWindowState.xlNormal
                            End If

                            xlsheet.Columns(4 + ColumnOffset).EntireColumn.AutoFit()
                            If IncludeColumnNumberHeaders = True Then
                                xlsheet.Range(xlsheet.Cells(2, 1 + ColumnOffset).address).Select()
                            Else
                                xlsheet.Range(xlsheet.Cells(1, 1 + ColumnOffset).address).Select()
                            End If
                            If IncludeColumnNumberHeaders = True Then
                                ' The second selection sets the freeze point: one row below the
                                ' headings and one column right of the first data column. For
                                ' example, with headers and ColumnOffset 0, B3 freezes rows 1 to 2
                                ' and column A. These row numbers count from the top of the sheet,
                                ' not from RowOffset.
                                xlsheet.Range(xlsheet.Cells(3, 2 + ColumnOffset).address).Select()
                            Else
                                xlsheet.Range(xlsheet.Cells(2, 2 + ColumnOffset).address).Select()
                            End If
                            xlbook.Windows(1).FreezePanes = True
                            ' Only an instance that was hidden on entry is minimized and hidden
                            ' again, so a user's visible Excel stays as it was.
                            If AlreadyVisible = False Then
                                xlbook.Windows(1).WindowState = Excel.XlWindowState.xlMinimized
                                xlbook.Application.ScreenUpdating = False
                                xlbook.Application.Visible = False
                            End If
                        End If
                    Catch ex As Exception
                        ' If the full sequence fails, panes are frozen at whatever cell is
                        ' currently selected; a failure here too is ignored.
                        Try
                            xlbook.Activate()
                            If xlbook.Windows.Count > 0 Then
                                xlbook.Windows(1).Activate()
                                xlbook.Windows(1).FreezePanes = True
                            End If
                        Catch ex1 As Exception
                            'WHO CARES
                        End Try
                    End Try
                End If
                ' Leaves the last sheet active with A1 selected.
                xlsheet.Activate()
                xlsheet.Range("A1").Select()

                ' Drops the references to the sheet and the file helper.
                xlsheet = Nothing
                fso = Nothing

            End Sub

        End Class 'tarpDataSet

    End Class 'tarpDataSetCollection


End Class

End Namespace
