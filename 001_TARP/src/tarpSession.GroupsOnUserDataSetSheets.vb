' Adds per-node statistic formulas to every worksheet of one user dataset and highlights the
' headers of the steady-state and last-cycle timesteps. The dataset's arrays are prepared first:
' an empty group list is filled in, the output node indexes are rebuilt, and a leading "-" is
' stripped from node names. Next the number of sheets the node rows span is worked out. For each
' sheet the timestep flags are walked to find the last-cycle column range, one header and one R1C1
' formula are written per enabled statistic, and the formulas are filled down the node rows.
' Progress goes to the log stream, to message boxes in debug mode, and to the status bar when
' FormOutput is set; any error goes to one handler that logs the last checkpoint held in Msg.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Namespace TARP
Partial Public Class tarpSession
	Inherits System.Windows.Forms.Control
	
	''' <summary>
	''' Formats the sheets of one user dataset, which are laid out transposed. Cells(row, col) is
	''' called with HeaderRow as the row and LastColumn as the column, so timesteps run across
	''' columns and nodes run down rows. Statistic columns go to the right of the last timestep
	''' column and are then filled down.
	''' </summary>
	Public Sub CreateGroupsOnUserDataSetSheets(ByRef xlbook As Microsoft.Office.Interop.Excel.Workbook, ByRef DataSetIndex As Integer, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing, Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)
		Dim NodeIndex, TimestepIndex As Integer
		Dim HeaderRow, SheetIndex, SheetLoopIndex, SheetMod, NumColsToAdd As Integer
		Dim NodeRowCount, NoSheets As Integer
		Dim Msg As String
		Dim SheetCount, IncludeCount, SheetRowCount As Integer
		Dim LastColumn, ColStart, ColEnd As Integer
		Dim FSO As New Common.FSO2
		Dim SheetMaxExtent, LayoutType As Integer
		
		' Any runtime error below, including an Excel interop failure, jumps to errh. Msg is reset
		' before each phase so that the handler can report how far the work got.
		On Error GoTo errh
		
		NoSheets = 2
		' A dataset with no output nodes returns here, before any logging or status-bar change.
		If tarpUserDataSets(DataSetIndex).NoOutputNodes = 0 Then Exit Sub
		SheetCount = 0
		Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Beginning Add of Groups to DataSets"
        tarpGlobals.LogStream.WriteLine(Msg)
        If tarpPreference.DebugDataset Then MsgBox(Msg)
		
		' When FormOutput is True, Status and Progress must both be supplied and Status needs at
		' least three panels, because panels 0 and 2 are written here and again later.
		If FormOutput Then
			Status.Panels(0).Text = ""
			Status.Panels(2).Text = ""
			Progress.Visible = True
			Progress.Value = 0
		End If
		
		' With column-number headers, row 1 holds the "(n) Name" labels and row 2 the names, so
		' the header row becomes 2 and the first node row becomes 3.
		HeaderRow = CInt(IIf(ColumnNumberHeadersIncluded, 2, 1))
		
		LayoutType = 1
		NumColsToAdd = 5
		' i is the same index as DataSetIndex; the error handler uses it to name the sheet.
		Dim i As Integer = DataSetIndex
		
		' An upper bound of -1 means an empty array. It is replaced with a single vbNullString
		' element, so the list never ends up with zero elements.
		If tarpUserDataSets(i).LocalGroupList.GetUpperBound(0) < 0 Then
			tarpUserDataSets(i).LocalGroupList = New String(0) {}
			tarpUserDataSets(i).LocalGroupList(0) = vbNullString
		End If
		
		' ReDim without Preserve drops the previous contents. The loop below then sets an identity
		' mapping (0, 1, 2, ...) with one entry per output node name.
		ReDim tarpUserDataSets(i).OutputNodeIndexes(tarpUserDataSets(i).OutputNodeList.GetUpperBound(0))
		
		For NodeIndex = 0 To tarpUserDataSets(i).OutputNodeIndexes.GetUpperBound(0)
			tarpUserDataSets(DataSetIndex).OutputNodeIndexes(NodeIndex) = NodeIndex
		Next 
		
		' Removes one leading "-" from each output node name, so "-N12" becomes "N12". An empty
		' name makes Substring raise an error, which sends control to errh.
		For NodeIndex = 0 To tarpUserDataSets(DataSetIndex).OutputNodeList.GetUpperBound(0)
			If tarpUserDataSets(DataSetIndex).OutputNodeList(NodeIndex).Substring(0, 1) = "-" Then _
				tarpUserDataSets(DataSetIndex).OutputNodeList(NodeIndex) = tarpUserDataSets(DataSetIndex).OutputNodeList(NodeIndex).Substring(1)
		Next 
        Msg = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Groups to DataSets " & tarpUserDataSets(DataSetIndex).SheetName
        tarpGlobals.LogStream.WriteLine(Msg)
        If tarpPreference.DebugDataset Then MsgBox(Msg)
        If FormOutput Then
            Status.Panels.Item(0).Text = tarpUserDataSets(DataSetIndex).SheetName & ":Formatting DataSets"
            Status.Panels.Item(2).Text = ""
        End If

        ' Node count plus one header row: an upper bound of 99 means 100 nodes, so NodeRowCount is
        ' 101.
        NodeRowCount = tarpUserDataSets(DataSetIndex).NodeList.GetUpperBound(0) + 2

        ' The Excel version string is trimmed and converted with CSng, so "12.0" gives 12. The
        ' larger row limit is used only on version 12 or later and only when the node rows exceed
        ' 65534.
        If CSng(xlbook.Application.Version.ToString.Trim) >= 12 And NodeRowCount > 65534 Then
            SheetMaxExtent = 655358
        Else
            SheetMaxExtent = 65534
        End If

        ' If AdditionalFiles reports more nodes than this dataset has, the row count is raised to
        ' that node count plus one header row.
        If AdditionalFiles.NoNodes > NodeRowCount Then NodeRowCount = AdditionalFiles.NoNodes + 1

        SheetMod = ((tarpUserDataSets(DataSetIndex).NoOutputNodes + 1) Mod SheetMaxExtent)
        SheetLoopIndex = 0

        SheetIndex = 0
        ' Ceiling division gives the number of sheets. For example, NodeRowCount 70000 with a limit
        ' of 65534 gives 1 + 1 = 2 sheets.
        NoSheets = NodeRowCount \ SheetMaxExtent + CInt(IIf(NodeRowCount Mod SheetMaxExtent <> 0, 1, 0))


        ' Each pass formats one sheet. The loop can end early if the global running flag is
        ' cleared.
        For SheetLoopIndex = 0 To NoSheets - 1
            SheetIndex = SheetIndex + 1
            ' The first sheet uses SheetName unchanged and later sheets add their 1-based number,
            ' so the names run "Data", "Data2", "Data3".
            With xlbook.Worksheets(tarpUserDataSets(DataSetIndex).SheetName & IIf(SheetIndex = 1, "", SheetIndex).ToString)
                .select()
                ' A last or only sheet takes the remainder of NoOutputNodes divided by the limit,
                ' and any earlier sheet takes the full limit. For example, 70000 nodes with a
                ' limit of 65534 gives 65534 rows, then 4466.
                SheetRowCount = (tarpUserDataSets(DataSetIndex).NoOutputNodes Mod SheetMaxExtent)

                If NoSheets > 1 And SheetIndex <> NoSheets Then
                    SheetRowCount = SheetMaxExtent
                End If

                Msg = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Highlighting Steady-State and Last Orbit"
                tarpGlobals.LogStream.WriteLine(Msg)
                If tarpPreference.DebugDataset Then MsgBox(Msg)
                ' LastColumn advances before each output timestep is written, so with
                ' LeftColumnCount 3 the first output timestep is column 5.
                LastColumn = LeftColumnCount + 1
                ' -1 marks a bound that has not been found yet. The check after the timestep loop
                ' depends on this value.
                ColStart = -1
                ColEnd = -1
                For TimestepIndex = 0 To tarpUserDataSets(DataSetIndex).NoTimesteps - 1
                    ' Only timesteps flagged for output have a column. For an unflagged step
                    ' LastColumn stays where it is, so any highlight or bound for that step falls
                    ' on the current LastColumn.
                    If tarpUserDataSets(DataSetIndex).OutputTimeStepsBool(TimestepIndex) Then LastColumn = LastColumn + 1
                    ' The steady-state step is bolded but kept out of ColStart and ColEnd. Those
                    ' two bound only the last cycle, and all statistics use that range.
                    If TimestepIndex = tarpUserDataSets(DataSetIndex).SSIndex OrElse (TimestepIndex >= tarpUserDataSets(DataSetIndex).LastCycleStart AndAlso TimestepIndex <= tarpUserDataSets(DataSetIndex).LastCycleEnd) Then
                        .cells(HeaderRow, LastColumn).font.italic = True
                        .cells(HeaderRow, LastColumn).font.bold = True
                        If ColStart = -1 Then
                            If TimestepIndex <> tarpUserDataSets(DataSetIndex).SSIndex Then ColStart = LastColumn
                        End If
                        ' ColStart is set once, at the first qualifying non-steady-state column,
                        ' while ColEnd moves on to each later one. Last-cycle columns 40 through
                        ' 52 give ColStart 40 and ColEnd 52.
                        If TimestepIndex <> tarpUserDataSets(DataSetIndex).SSIndex Then ColEnd = LastColumn
                    End If
                Next

                ' SheetMod is now reused as the worksheet column limit: 16384 columns for version
                ' 12 and later, 256 before that.
                If CSng(xlbook.Application.Version.ToString.Trim) >= 12 Then SheetMod = 16384 Else SheetMod = 256
				' If the enabled statistic columns would pass the column limit, the data end is
				' pulled back so they fit. For example, with a limit of 256, LastColumn 254 and six
				' statistics, 260 > 256, so LastColumn becomes 250 and ColEnd is clamped to it.
				If LastColumn + IIf(tarpUserDataSets(DataSetIndex).IncludeMin, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeAvg, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeMax, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeTimeMin, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeTimeMax, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeDelta, 1, 0) > SheetMod Then
                    LastColumn = SheetMod - (IIf(tarpUserDataSets(DataSetIndex).IncludeMin, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeAvg, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeMax, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeTimeMin, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeTimeMax, 1, 0) + IIf(tarpUserDataSets(DataSetIndex).IncludeDelta, 1, 0))
                    If ColEnd > LastColumn Then ColEnd = LastColumn
                End If

                ' When no last-cycle column is found, both bounds fall back to the final data
                ' column, so every statistic covers that single column.
                If ColStart = -1 And ColEnd = -1 Then
                    If tarpUserDataSets(DataSetIndex).SourceParameter <> "G" Then
                        ColStart = LastColumn
                        ColEnd = LastColumn
                    Else
                        ColStart = LastColumn
                        ColEnd = LastColumn
                    End If
                End If

                If FormOutput Then
                    Status.Panels.Item(0).Text = tarpUserDataSets(DataSetIndex).SheetName & ":Formatting DataSets:Min/Avg/Max"
                    Status.Panels.Item(2).Text = ""
                End If
                Msg = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Min, Max, Avg Formulas"
                tarpGlobals.LogStream.WriteLine(Msg)
                If tarpPreference.DebugDataset Then MsgBox(Msg)
                ' Byte holds only 0 to 255, and CByte raises an overflow error past that, which
                ' would jump to errh.
                Dim FallbackColumn As Byte
                ' With NumColsToAdd at 5, FallbackColumn is 8. It is the column the fallback reference
                ' reads when the first last-cycle cell is blank.
                FallbackColumn = CByte(NumColsToAdd + 2)
                FallbackColumn = CByte(FallbackColumn + 1)
                If NumColsToAdd = 0 Then FallbackColumn = CByte(FallbackColumn + 1)
                ' Statistics are written only when both bounds are set. Each one is written as a
                ' single formula in the first node row.
                If Not (ColEnd = -1 Or ColStart = -1) Then
                    ' IncludeCount counts the statistic columns written so far. Each enabled
                    ' statistic takes the next column after LastColumn, in the fixed order Min, Avg,
                    ' Max, TimeMin, TimeMax, Delta.
                    IncludeCount = 0

                    If tarpUserDataSets(DataSetIndex).IncludeMin Then
                        IncludeCount = IncludeCount + 1
                        ' These limit checks only write a log line. The header and formula below
                        ' are written whether or not a check fails.
                        If (LastColumn + IncludeCount > 65536) Then tarpGlobals.LogStream.WriteLine("IncludeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1 > SheetMod) Then tarpGlobals.LogStream.WriteLine("IncludeMin Error:: AdditionalOffset+1 > " & SheetMod & " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then .cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Min"
                        .cells(HeaderRow, LastColumn + IncludeCount).value2 = "Min"
                        ' No row number follows RowChar, so in R1C1 each reference stays on the
                        ' formula's own row, and after fill-down each node row reads only its own
                        ' values. If the first last-cycle cell is blank, the fallback column's
                        ' value is returned in place of the minimum.
                        .cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & FallbackColumn.ToString & ",MIN(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & "))"
                        tarpGlobals.LogStream.WriteLine("Added Min Data")
                    End If
                    If tarpUserDataSets(DataSetIndex).IncludeAvg Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount > 65536) Then tarpGlobals.LogStream.WriteLine("IncludeAvg Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1 > SheetMod) Then tarpGlobals.LogStream.WriteLine("IncludeAvg Error:: AdditionalOffset+1 > " & SheetMod & " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then .cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Avg"
                        .cells(HeaderRow, LastColumn + IncludeCount).value2 = "Avg"
                        ' Like MIN and MAX, AVERAGE skips blank cells inside the range. Only a
                        ' blank first cell switches to the fallback column.
                        .cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & FallbackColumn.ToString & ",AVERAGE(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & "))"
                        tarpGlobals.LogStream.WriteLine("Added Avg Data")
                    End If
                    If tarpUserDataSets(DataSetIndex).IncludeMax Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount > 65536) Then tarpGlobals.LogStream.WriteLine("IncludeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1 > SheetMod) Then tarpGlobals.LogStream.WriteLine("IncludeMax Error:: AdditionalOffset+1 > " & SheetMod & " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then .cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Max"
                        .cells(HeaderRow, LastColumn + IncludeCount).value2 = "Max"
                        .cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & FallbackColumn.ToString & ",MAX(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & "))"
                        tarpGlobals.LogStream.WriteLine("Added Max Data")
                    End If
                    If tarpUserDataSets(DataSetIndex).IncludeTimeMin Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount > 65536) Then tarpGlobals.LogStream.WriteLine("IncludeTimeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1 > SheetMod) Then tarpGlobals.LogStream.WriteLine("IncludeTimeMin Error:: AdditionalOffset+1 > " & SheetMod & " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then .cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") TimeMin"
                        .cells(HeaderRow, LastColumn + IncludeCount).value2 = "TimeMin"
                        ' MATCH with match type 0 finds the exact position of the row minimum
                        ' within ColStart to ColEnd. INDEX then returns the header-row label at
                        ' that position, which is the timestep's name. On a tie the earliest
                        ' column wins. The blank case reads row 2 of the fallback column, a fixed
                        ' row and not the formula's own row.
                        .cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & "2" & tarpGlobals.ColChar & FallbackColumn.ToString & ",INDEX(" & tarpGlobals.RowChar & CStr(HeaderRow) & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & CStr(HeaderRow) & tarpGlobals.ColChar & CStr(ColEnd) & ",MATCH(MIN(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & ",0)))"
                        tarpGlobals.LogStream.WriteLine("Added TimeMin Data")
                    End If
                    If tarpUserDataSets(DataSetIndex).IncludeTimeMax Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount > 65536) Then tarpGlobals.LogStream.WriteLine("IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1 > SheetMod) Then tarpGlobals.LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & SheetMod & " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then .cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") TimeMax"
                        .cells(HeaderRow, LastColumn + IncludeCount).value2 = "TimeMax"
                        ' Same lookup as TimeMin, but on the row maximum. If values 5, 9, 9 sit
                        ' under headers T1, T2, T3, the result is T2.
                        .cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & "2" & tarpGlobals.ColChar & FallbackColumn.ToString & ",INDEX(" & tarpGlobals.RowChar & CStr(HeaderRow) & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & CStr(HeaderRow) & tarpGlobals.ColChar & CStr(ColEnd) & ",MATCH(MAX(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & ",0)))"
                        tarpGlobals.LogStream.WriteLine("Added TimeMax Data")
                    End If
                    If tarpUserDataSets(DataSetIndex).IncludeDelta Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount > 65536) Then tarpGlobals.LogStream.WriteLine("IncludeDelta Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1 > SheetMod) Then tarpGlobals.LogStream.WriteLine("IncludeDelta Error:: AdditionalOffset+1 > " & SheetMod & " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then .cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Delta"
                        .cells(HeaderRow, LastColumn + IncludeCount).value2 = "Delta"
                        ' Two IF terms are subtracted, each with the same blank-cell fallback. A
                        ' row with min 3 and max 10 gives 7. A blank first cell gives the fallback
                        ' value minus itself.
                        .cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & FallbackColumn.ToString & ",MAX(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & ")) - IF(ISBLANK(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ")," & tarpGlobals.RowChar & tarpGlobals.ColChar & FallbackColumn.ToString & ",MIN(" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColStart) & ":" & tarpGlobals.RowChar & tarpGlobals.ColChar & CStr(ColEnd) & "))"
                        tarpGlobals.LogStream.WriteLine("Added Delta Data")
                    End If
                    ' Assign Total Max/Min Formulas Here
                    If IncludeCount <> 0 Then
                        If SheetRowCount <> 1 Then
                            ' Copies the formulas written in row HeaderRow + 1 down across all
                            ' statistic columns through row SheetRowCount + HeaderRow. It is skipped
                            ' when the sheet has a single node row.
                            .range(.cells(HeaderRow + 1, LastColumn + 1).address & ":" & .cells(SheetRowCount + HeaderRow, LastColumn + IncludeCount).address).filldown()
                        End If
                    End If
                End If

                Msg = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Hiding Time Row/Column"
                tarpGlobals.LogStream.WriteLine(Msg)
                If tarpPreference.DebugDataset Then MsgBox(Msg)
                ' Row 2 is selected, then row 1, which holds the column-number labels, is hidden.
                ' Only the name headers stay visible.
                If ColumnNumberHeadersIncluded Then
                    .rows("2:2").select()
                    .Rows("1:1").EntireRow.Hidden = True
                End If
            End With
            ' DoEvents lets queued UI events run between sheets. IsRunning is checked only after a
            ' sheet is finished, so a stop leaves the sheets already done fully formatted.
            Application.DoEvents()
            If Not tarpGlobals.IsRunning Then Exit For
        Next

        Msg = DateAndTime.Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Sheets Updated for Groups and Formulas"
        tarpGlobals.LogStream.WriteLine(Msg)
        If tarpPreference.DebugDataset Then MsgBox(Msg)
		
		' Exit Sub keeps the normal path from running into the error handler below.
		Exit Sub
		
errh: 
		' The handler always shows a message box, whatever DebugDataset is set to, and writes the
		' same text to the log. It sets the global ErrorEncountered flag and returns without
		' raising the error again.
		MsgBox("Error occurred in tarpSession.CreateGroupsOnUserDataSheets" & vbCrLf & "Last known checkpoint was " & Msg & vbCrLf & " on sheet " & tarpUserDataSets(i).SheetName & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        tarpGlobals.LogStream.WriteLine("Error occurred in tarpSession.CreateGroupsOnUserDataSheets" & vbCrLf & "Last known checkpoint was " & Msg & vbCrLf & " on sheet " & tarpUserDataSets(i).SheetName & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        tarpGlobals.ErrorEncountered = True
	End Sub
	
End Class
End Namespace
