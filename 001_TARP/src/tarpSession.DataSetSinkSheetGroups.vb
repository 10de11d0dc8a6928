' Lays out the group and parameter part of one data set's Excel sheet: bold headers for the
' steady-state and last-cycle columns, per-row Min/Avg/Max/TimeMin/TimeMax formulas,
' group-membership and weighting columns, group and parameter rows below the node rows, and the
' formulas that total them. Most blocks are built as a pipe-delimited scratch file, imported
' through a temporary QueryTable, and then deleted. UnattachedGroupLookupOffset carries the next
' free row from block to block, and LocalGroupList and LocalParameterList are rewritten along the
' way. Any runtime error jumps to one handler that reports the last logged checkpoint and sets
' ErrorEncountered.
Imports System.IO
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpDataSetCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpDataSet
            ''' <summary>
            ''' Fills the sheet of this data set in xlbook. DataSetIndex picks the tarpDataSets
            ''' entry whose sheet gets the sign fix-up and autofit. ColumnNumberHeadersIncluded
            ''' moves the label row from 1 to 2. When FormOutput is True, Status needs panels 0 and
            ''' 2 and Progress must be given, because both are used without a Nothing check.
            ''' LeftColumnCount is the column that holds the Weighting label and the group-level
            ''' labels of the lookup rows. Node and group names sit one column to its right, and the
            ''' first timestep column is one further.
            ''' </summary>
            Public Sub CreateGroupsOnBLSinkDataSetSheetsSinks(ByRef xlbook As Excel.Workbook,
            ByRef DataSetIndex As Integer,
           Optional ByVal ColumnNumberHeadersIncluded As Boolean = False,
           Optional ByVal FormOutput As Boolean = False,
           Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing,
           Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing,
           Optional ByVal LeftColumnCount As Integer = 3)
                ' Several unrelated passes reuse the loop indexes i, j, n, jj and jjj, so no pass
                ' may rely on a value left by another. Counter is assigned only inside the
                ' statistics block. When that block is skipped it keeps the Int32 default of 0,
                ' and the final fill-down test depends on that.
                Dim i, j, n, p, l, m, jj, jjj, NoSheetsInDataSet, DatasetOffset, PercentageAddition, PercentComplete, WorkbookIndex, SheetIndex,
                    LeftColumnOffset, NoNodeRowsOnSheet, AdditionalOffset, Counter, LineCount, SSColumn, LastCyclestartColumn, LastCycleEndColumn As Int32
                ' UnattachedGroupLookupOffset is a row index counted from AdditionalOffset. Sheet
                ' row UnattachedGroupLookupOffset + AdditionalOffset is the next free row below
                ' the node rows, and each block that appends rows advances it by the number of
                ' rows written. BeginOffset and CalcFieldAddr freeze its value before further rows
                ' are counted, so an import can still land at the block's first row.
                Dim ParenLoc, NoLines, NodeLineCount, UnattachedGroupLookupOffset, NewLUGroupCount, PureLookupCount, LocGroupSum, BeginOffset, CalcFieldAddr As Int32
                Dim CalcGroupsAndParams As tarpDataSetCollection.tarpDataSet.GroupAndParamCalculationWithArguments
                Dim GroupCodeLine, NodeLookupList, GroupLine, FileLine, SinkFileName, BLSTextName, ParamData As String
                Dim GroupMajor, GroupMinor, GroupSub, GroupSub2, GroupSub3, NodeIndexList, NodeRange, HeaderArray, GroupCalculation As String
                Dim DataSetGroups As tarpGroupCollection
                ' FileCounter is a Byte, so the search for a free scratch name can step through at
                ' most 255 numbered names. One more existing file would overflow it and send
                ' control to LocalError.
                Dim varandor, LeftColumnRow, FileCounter As Byte
                Dim GroupFoTL(), GroupSortList(), GroupLeafList(), tSortedNodesInGroup(), BLSLeafList() As String
                Dim SinkL(), SinkR(), ParsedLine() As String
                Dim AddGroup2BLSinkLU, SaveLine, SaveLine2 As Boolean
                Dim ws As Object
                ' tAFO answers the FileExists and GetBaseName calls that build each scratch file
                ' name in TARPScratchDirectory.
                Dim tAFO As New Common.FSO2
                Dim BLSObj As tarpBackloadCollection.tarpBackload
                Dim BLSTextStream As tarpSession.StreamWriterPlus
                Dim BLSReadStream As tarpSession.StreamReaderPlus
                Dim GroupInfoStream As tarpSession.StreamWriterPlus

                ' Every statement below runs under this handler. A failing COM call, a bad array
                ' index or a failed file open ends the method at LocalError, and no exception
                ' reaches the caller. GroupCodeLine is reassigned before each stage so the handler
                ' can name the stage that failed.
                On Error GoTo LocalError
                ' The group and parameter progress loops move the bar by this step, at most once
                ' per group or parameter, so the bar reads 2, 4, 6 and so on.
                PercentageAddition = 2 '% progress complete when a group is completed
                PercentComplete = 0
                ' Timestamped checkpoint text. Each stage writes one to LogStream, and the same
                ' text is what LocalError reports if that stage fails.
                GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Beginning Add of Groups to DataSets"
                LogStream.WriteLine(GroupCodeLine)

                ' With DebugDataset set, every checkpoint also opens a message box, which pauses
                ' the whole run until it is dismissed.
                If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                ' Clears the status panels and shows a zeroed progress bar. Status and Progress
                ' are dereferenced here without a check, so a caller passing FormOutput = True
                ' must also pass both controls.
                If FormOutput Then
                    Status.Panels(0).Text = ""
                    Status.Panels(2).Text = ""
                    Progress.Visible = True
                    Progress.Value = 0
                End If

                ' AdditionalOffset is the sheet row of the column labels and the base for every
                ' row computed below. With column-number headers it is 2: row 1 holds the numbered
                ' markers, row 2 the labels, and the first node is on row 3. Without them it is 1,
                ' and nodes start on row 2.
                AdditionalOffset = IIf(ColumnNumberHeadersIncluded, 2, 1)

                'Add the groups to the DataSet

                varandor = Byte.MinValue
                ' varandor is subtracted from LeftColumnCount to decide how many group levels get
                ' their own lookup rows further down. With the default LeftColumnCount of 3 the
                ' difference is 2. Major and Minor rows are then written (2 > 1), while Sub, Sub2
                ' and Sub3 rows are not (2 > 2 fails).
                varandor = 1  '1 = add additional variables, 0 = and variables

                DatasetOffset = DataSetIndex
                ' Local groups take priority, and global groups are used only when the data set
                ' has none. With neither, the method shows a message and returns before touching
                ' the workbook, and ErrorEncountered stays unset.
                If Not IsNothing(LocalGroups) Then
                    DataSetGroups = LocalGroups.Clone
                Else
                    'We want to either use local groups or global groups, not both
                    If Not IsNothing(tarpSession.tarpGroups) Then
                        DataSetGroups = tarpSession.tarpGroups.Clone
                    Else
                        MsgBox("No Groups Defined")
                        Exit Sub
                    End If
                End If

                ' LeftColumnOffset fixes the membership table at five group-level columns. It
                ' selects the five-name header and the five-field rows of the membership file,
                ' places the weighting import in column 6, limits the sign fix-up to columns 1
                ' through 5, and drops local groups deeper than level 4 from the group data rows.
                LeftColumnOffset = 5
                ' OutputNodeIndexes is rebuilt as the identity map 0, 1, 2 and so on, with one
                ' slot per OutputNodeList entry.
                ReDim OutputNodeIndexes(OutputNodeList.GetUpperBound(0))
                For i = 0 To OutputNodeIndexes.GetUpperBound(0)
                    OutputNodeIndexes(i) = i
                Next
                ' Strips one leading minus sign from each output node name, so later comparisons
                ' against group node lists use the bare name. For example, "-105" becomes "105".
                ' An empty entry would make Substring(0, 1) throw and end the method at
                ' LocalError.
                For i = 0 To OutputNodeList.GetUpperBound(0)
                    If OutputNodeList(i).Substring(0, 1) = "-" Then
                        OutputNodeList(i) = OutputNodeList(i).Substring(1)
                    End If
                Next
                ' One checkpoint per data set sheet, tagged with SheetName so the log shows which
                ' sheet was in progress.
                GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Groups to DataSets " & Me.SheetName
                LogStream.WriteLine(GroupCodeLine)
                If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)
                If FormOutput Then
                    Status.Panels(0).Text = Me.SheetName & ":Formatting Sink DataSets"
                    Status.Panels(2).Text = ""
                End If

                ' NodeLineCount is the last row of the NodeInfo lookup ranges, which start at row
                ' 2. With 10 nodes, NodeList has upper bound 9, giving rows 2 to 11. If
                ' AdditionalFiles reports more nodes, the range grows to NoNodes + 1 so those rows
                ' are searched too.
                NodeLineCount = NodeList.GetUpperBound(0) + 2
                If AdditionalFiles.NoNodes > NodeLineCount Then
                    NodeLineCount = AdditionalFiles.NoNodes + 1
                End If
                ' First free row after the node rows, counted from AdditionalOffset. With 200
                ' output nodes it is 201, so with AdditionalOffset 2 the first group row is sheet
                ' row 203, right under the last node on row 202. The Mod wraps it at 65534, the
                ' same bound applied to NoNodeRowsOnSheet.
                UnattachedGroupLookupOffset = (NoOutputNodes + 1) Mod 65534

                ' PureLookupCount is the write position in LocalGroupList for the group lookup
                ' rows and starts at 0, so those rows replace the list's earlier contents from the
                ' front.
                PureLookupCount = 0
                WorkbookIndex = 0
                ' NoSheetsInDataSet is fixed at 1, so the loop below makes a single pass with
                ' WorkbookIndex 1.
                NoSheetsInDataSet = 1


                ' Everything from here to Next runs once per sheet of the data set. The row and
                ' column counters are recomputed at the top of each pass.
                For SheetIndex = 0 To NoSheetsInDataSet - 1

                    WorkbookIndex = WorkbookIndex + 1
                    ' The backload is looked up by the sheet name up to its last underscore. For
                    ' "Panel_Snk", InStrRev returns 6, so Substring(0, 5) gives "Panel". A sheet
                    ' name without an underscore makes InStrRev return 0, and Substring(0, -1)
                    ' then throws and ends at LocalError.
                    BLSObj = tarpBackloads(Me.SheetName.Substring(0, InStrRev(Me.SheetName, "_") - 1)).Clone
                    ' The calculator receives this data set and the backload's UseT4Average flag,
                    ' OutputFilename and TempOffset before CalculateLocalGroupsandParameters runs.
                    ' That call happens once per pass, before any cell of the sheet is written.
                    CalcGroupsAndParams = New tarpDataSetCollection.tarpDataSet.GroupAndParamCalculationWithArguments
                    CalcGroupsAndParams.DataSet = Me
                    CalcGroupsAndParams.UseT4Calculation = BLSObj.UseT4Average
                    CalcGroupsAndParams.WeightingFile = BLSObj.OutputFilename
                    CalcGroupsAndParams.Toffset = BLSObj.TempOffset
                    CalcGroupsAndParams.CalculateLocalGroupsandParameters()
                    ' With WorkbookIndex 1 the suffix is empty, so a sheet named exactly SheetName
                    ' must exist. A later pass would look for SheetName followed by its index,
                    ' such as SheetName & "2".
                    ws = xlbook.Worksheets(Me.SheetName & IIf(WorkbookIndex = 1, "", WorkbookIndex).ToString)
                    ws.select()

                    ' Number of node rows on this sheet. The last node row is NoNodeRowsOnSheet +
                    ' AdditionalOffset, which is the bottom of every fill-down and every group
                    ' range below.
                    NoNodeRowsOnSheet = NoOutputNodes Mod 65534
                    ' Only a sheet that is not the last one of a multi-sheet data set is capped at
                    ' 65534 node rows. With NoSheetsInDataSet at 1 this condition is false.
                    If NoSheetsInDataSet > 1 And WorkbookIndex <> NoSheetsInDataSet Then NoNodeRowsOnSheet = 65534

                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Highlighting Steady-State and Last Orbit"
                    LogStream.WriteLine(GroupCodeLine)
                    If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                    ' SSColumn walks the timestep columns. It starts at LeftColumnCount + 1 and
                    ' moves right once per output timestep, so it points at the column of the
                    ' latest output step seen. With LeftColumnCount 3 and four output steps it
                    ' takes the values 5, 6, 7 and 8, and ends on 8. The -1 values mean that no
                    ' last-cycle column has been found yet.
                    SSColumn = LeftColumnCount + 1  'start off to the right of the left column listing
                    LastCyclestartColumn = -1
                    LastCycleEndColumn = -1
                    For i = 0 To (NoTimesteps - 1)
                        If OutputTimeStepsBool(i) Then
                            SSColumn = SSColumn + 1
                        End If
                        ' The label cell of the steady-state step, and of every step from
                        ' LastCycleStart to LastCycleEnd, is made bold italic. The last-cycle
                        ' range records its first and last columns but skips the steady-state
                        ' step. A matched step that is not an output step reuses the column of the
                        ' previous output step.
                        If i = SSIndex OrElse
                        ((i >= LastCycleStart) AndAlso (i <= LastCycleEnd)) Then

                            'We are in the steady state timestep - highlight the column
                            ws.cells(AdditionalOffset, SSColumn).font.italic = True
                            ws.cells(AdditionalOffset, SSColumn).font.bold = True
                            If (LastCyclestartColumn = -1) AndAlso Not i = SSIndex Then LastCyclestartColumn = SSColumn
                            If Not i = SSIndex Then LastCycleEndColumn = SSColumn
                        End If
                    Next
                    ' Keeps the statistic columns inside the sheet: the limit is 16384 columns for
                    ' Excel version 12 or later and 256 before. With a 256 limit, three statistics
                    ' and SSColumn 255, the sum is 258, which exceeds 256, so SSColumn moves to
                    ' 253. The statistics then occupy columns 254 to 256, over the last timestep
                    ' columns, and LastCycleEndColumn is clipped to 253.
                    If (SSColumn + IIf(IncludeMin, 1, 0) + IIf(IncludeAvg, 1, 0) + IIf(IncludeMax, 1, 0) + IIf(IncludeTimeMin, 1, 0) + IIf(IncludeTimeMax, 1, 0) + IIf(IncludeDelta, 1, 0)) > IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) Then
                        SSColumn = IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) - (IIf(IncludeMin, 1, 0) + IIf(IncludeAvg, 1, 0) + IIf(IncludeMax, 1, 0) + IIf(IncludeTimeMin, 1, 0) + IIf(IncludeTimeMax, 1, 0) + IIf(IncludeDelta, 1, 0))
                        If LastCycleEndColumn > SSColumn Then LastCycleEndColumn = SSColumn
                    End If


                    ' When no last-cycle step matched, the statistics fall back to the single
                    ' column SSColumn, so Min, Avg and Max all return that one value. Both
                    ' SourceParameter branches set the same columns.
                    If (LastCyclestartColumn = -1 And LastCycleEndColumn = -1) Then
                        If SourceParameter <> "G" Then
                            LastCyclestartColumn = SSColumn
                            LastCycleEndColumn = SSColumn
                        Else
                            LastCyclestartColumn = SSColumn
                            LastCycleEndColumn = SSColumn
                        End If
                    End If

                    ' Status text names the sheet and stage, so the user sees which part of which
                    ' data set is being written.
                    If FormOutput Then
                        Status.Panels(0).Text = Me.SheetName & ":Formatting Sink DataSets:Min/Avg/Max"
                        Status.Panels(2).Text = ""
                    End If

                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Min, Max, Avg Formulas"
                    LogStream.WriteLine(GroupCodeLine)
                    If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                    ' give ourselves some breathing room for indexing the LeftColumnCells
                    LeftColumnRow = LeftColumnOffset + 2
                    ' LeftColumnRow is the column read when a row's first last-cycle cell is
                    ' blank. With LeftColumnOffset 5 it ends at 5 + 2 + 1 = 8, and the adjustment
                    ' for LeftColumnOffset 0 does not apply.
                    LeftColumnRow = LeftColumnRow + 1

                    If LeftColumnOffset = 0 Then LeftColumnRow = LeftColumnRow + 1

                    ' Counter numbers the statistic columns as they are written, each at SSColumn
                    ' + Counter, in the fixed order Min, Avg, Max, TimeMin, TimeMax. With only
                    ' IncludeMin and IncludeMax set, Min lands in SSColumn + 1 and Max in SSColumn
                    ' + 2, and the later fill-downs span those two columns.
                    If Not LastCyclestartColumn = -1 And Not LastCycleEndColumn = -1 Then
                        Counter = 0 ' used to tell which adjacency calculations we want...
                        If IncludeMin Then
                            Counter = Counter + 1
                            ' The check compares the first node row with the column limit and only
                            ' writes to the log. Execution continues, and the column is written
                            ' either way.
                            If AdditionalOffset + 1 > IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) Then
                                LogStream.WriteLine("IncludeMin Error:: AdditionalOffset+1 > " & IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) & " For Non-Transposed Data")
                            End If

                            ' put in the marker values
                            ws.cells(AdditionalOffset - 1, SSColumn + Counter).value2 = "(" & CStr(SSColumn + Counter) & ") Min"
                            ' The row above the labels gets a numbered marker, such as "(12) Min"
                            ' for column 12, and this row gets the plain name. The formula that
                            ' follows sits on the first node row and is copied down later. It
                            ' reads the row's own cells: if the first last-cycle cell is blank, it
                            ' returns the value in column LeftColumnRow of that row; otherwise it
                            ' returns MIN over that row's last-cycle columns.
                            ws.cells(AdditionalOffset, SSColumn + Counter).value2 = "Min"

                            ' add the min to the datasheet
                            ws.cells(AdditionalOffset + 1, SSColumn + Counter).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ")," & RowChar & ColChar & LeftColumnRow.ToString & ",MIN(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & "))"

                            tarpGlobals.LogStream.WriteLine("Added Min Data")
                        End If


                        ' Avg takes the next column after whatever Min used, so its position
                        ' shifts left by one when IncludeMin is off.
                        If IncludeAvg Then
                            Counter = Counter + 1

                            If AdditionalOffset + 1 > IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) Then
                                LogStream.WriteLine("IncludeAvg Error:: AdditionalOffset+1 > " & IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) & " For Non-Transposed Data")
                            End If
                            ws.cells(AdditionalOffset - 1, SSColumn + Counter).value2 = "(" & CStr(SSColumn + Counter) & ") Avg"
                            ws.cells(AdditionalOffset, SSColumn + Counter).value2 = "Avg"

                            ' AVERAGET4, with the backload's TempOffset as its second argument, is
                            ' used only when the backload sets UseT4Average and the sheet name
                            ' ends in "_Snk". Every other sheet gets a plain AVERAGE over the same
                            ' last-cycle range, with the same blank-cell fallback.
                            If BLSObj.UseT4Average And ws.Name Like "*_Snk" Then
                                ws.cells(AdditionalOffset + 1, SSColumn + Counter).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ")," & RowChar & ColChar & LeftColumnRow.ToString & ",AVERAGET4(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & "," & BLSObj.TempOffset.ToString & "))"
                            Else
                                ws.cells(AdditionalOffset + 1, SSColumn + Counter).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ")," & RowChar & ColChar & LeftColumnRow.ToString & ",AVERAGE(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & "))"
                            End If
                            LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Added Avg Data")
                        End If


                        ' Max follows the Min layout with MAX over the same last-cycle range and
                        ' the same fallback to column LeftColumnRow.
                        If IncludeMax Then
                            Counter = Counter + 1

                            If AdditionalOffset + 1 > IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) Then
                                LogStream.WriteLine("IncludeMax Error:: AdditionalOffset+1 > " & IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) & " For Non-Transposed Data")
                            End If
                            ' put in the marker values
                            ws.cells(AdditionalOffset - 1, SSColumn + Counter).value2 = "(" & CStr(SSColumn + Counter) & ") Max"
                            ws.cells(AdditionalOffset, SSColumn + Counter).value2 = "Max"

                            ' add the max to the datasheet
                            ws.cells(AdditionalOffset + 1, SSColumn + Counter).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ")," & RowChar & ColChar & LeftColumnRow.ToString & ",MAX(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & "))"
                            tarpGlobals.LogStream.WriteLine("Added Max Data")
                        End If

                        If IncludeTimeMin Then
                            Counter = Counter + 1
                            If AdditionalOffset + 1 > IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) Then
                                LogStream.WriteLine("IncludeTimeMin Error:: AdditionalOffset+1 > " & IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) & " For Non-Transposed Data")
                            End If
                            ws.cells(AdditionalOffset - 1, SSColumn + Counter).value2 = "(" & CStr(SSColumn + Counter) & ") TimeMin"
                            ' The TimeMin formula that follows returns a column label rather than
                            ' a value. MATCH with type 0 finds the first last-cycle column that
                            ' holds the row's minimum, and INDEX returns the label-row cell of
                            ' that column. If the minimum first occurs in the third last-cycle
                            ' column, the result is the third label. Its blank fallback reads a
                            ' fixed row 2 in column LeftColumnRow.
                            ws.cells(AdditionalOffset, SSColumn + Counter).value2 = "TimeMin"

                            ' insert the formula for the timemin
                            ws.cells(AdditionalOffset + 1, SSColumn + Counter).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ")," & RowChar & "2" & ColChar & LeftColumnRow.ToString & ",INDEX(" & RowChar & CStr(AdditionalOffset) & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & CStr(AdditionalOffset) & ColChar & CStr(LastCycleEndColumn) & ",MATCH(MIN(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & ")," & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & ",0)))"
                            tarpGlobals.LogStream.WriteLine("Added TimeMin Data")
                        End If

                        If IncludeTimeMax Then
                            Counter = Counter + 1

                            If AdditionalOffset + 1 > IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) Then
                                LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & IIf((CInt(xlbook.Application.Version) >= 12), 16384, 256) & " For Non-Transposed Data")
                            End If

                            ws.cells(AdditionalOffset - 1, SSColumn + Counter).value2 = "(" & CStr(SSColumn + Counter) & ") TimeMax"
                            ' TimeMax repeats the TimeMin lookup with MAX, so when the maximum
                            ' occurs more than once, the earliest last-cycle column's label is
                            ' returned.
                            ws.cells(AdditionalOffset, SSColumn + Counter).value2 = "TimeMax"

                            ' insert the formula for the timemax
                            ws.cells(AdditionalOffset + 1, SSColumn + Counter).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ")," & RowChar & "2" & ColChar & LeftColumnRow.ToString & ",INDEX(" & RowChar & CStr(AdditionalOffset) & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & CStr(AdditionalOffset) & ColChar & CStr(LastCycleEndColumn) & ",MATCH(MAX(" & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & ")," & RowChar & ColChar & CStr(LastCyclestartColumn) & ":" & RowChar & ColChar & CStr(LastCycleEndColumn) & ",0)))"
                            tarpGlobals.LogStream.WriteLine("Added TimeMax Data")
                        End If

                        ' Copies the statistic formulas written on the first node row down to the
                        ' last node row, across all Counter columns. With 200 nodes and
                        ' AdditionalOffset 2, rows 3 to 202 are filled. A single node row already
                        ' holds its formula, so the fill is skipped.
                        If Counter <> 0 Then
                            If Not NoNodeRowsOnSheet = 1 Then
                                ws.range(ws.cells(AdditionalOffset + 1, SSColumn + 1).address & ":" & ws.cells(NoNodeRowsOnSheet + AdditionalOffset, SSColumn + Counter).address).filldown()
                            End If

                        End If

                    End If

                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Headers"
                    LogStream.WriteLine(GroupCodeLine)
                    If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                    ' Labels for the left columns. MajorGroup is always written, and each deeper
                    ' label needs a larger LeftColumnCount. Weighting is then written into column
                    ' LeftColumnCount, replacing any level label there. With the default of 3, the
                    ' result is MajorGroup, MinorGroup and Weighting in columns 1 to 3.
                    ws.Cells(AdditionalOffset, 1) = "MajorGroup"
                    If LeftColumnCount > 2 Then ws.Cells(AdditionalOffset, 2) = "MinorGroup"
                    If LeftColumnCount > 3 Then ws.Cells(AdditionalOffset, 3) = "SubGroup"
                    If LeftColumnCount > 4 Then ws.Cells(AdditionalOffset, 4) = "Sub2Group"
                    If LeftColumnCount > 5 Then ws.Cells(AdditionalOffset, 5) = "Sub3Group"
                    ws.cells(AdditionalOffset, LeftColumnCount) = "Weighting"

                    If FormOutput Then
                        Status.Panels(0).Text = Me.SheetName & ":Formatting Sink DataSets:Group Lookups"
                        Status.Panels(2).Text = ""
                    End If

                    ' The whole group and parameter layout below is skipped for SourceParameter
                    ' "G". The count test holds for any collection, so SourceParameter alone
                    ' decides.
                    If (DataSetGroups.Count >= 0) And SourceParameter <> "G" Then
                        ' Saves the first free row. The offset is restored from this value after
                        ' the local group and parameter rows, so the group lookup rows start from
                        ' the same place.
                        NewLUGroupCount = UnattachedGroupLookupOffset   ' set the new lookup group count to the absolute column of data
                        ' Becomes True when any group name starts with "+" or "-", which triggers
                        ' the text fix-up after the membership import.
                        AddGroup2BLSinkLU = False

                        ' The membership, weighting and local-group-data imports need
                        ' LocalGroupList to exist with at least two entries (upper bound above 0).
                        If Not IsNothing(LocalGroupList) Then
                            If LocalGroupList.GetUpperBound(0) > 0 Then
                                ' Per-node work arrays for the five membership columns. They are
                                ' sized by NodeList but indexed over OutputNodeList, so
                                ' OutputNodeList must not be longer than NodeList.
                                ReDim GroupFoTL(NodeList.GetUpperBound(0)) ' full outputnodelist
                                ReDim GroupSortList(NodeList.GetUpperBound(0))
                                ReDim GroupLeafList(NodeList.GetUpperBound(0))
                                ReDim tSortedNodesInGroup(NodeList.GetUpperBound(0))
                                ReDim BLSLeafList(NodeList.GetUpperBound(0))
                                ' Scratch files are named from the log file's base name.
                                ' GroupParamData<base>.csv_TARP is tried first, then
                                ' GroupParamData_1<base>, GroupParamData_2<base> and so on, until
                                ' a name is free.
                                BLSTextName = TARPScratchDirectory & "\GroupParamData" & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                FileCounter = 0
                                Do While tAFO.FileExists(BLSTextName)
                                    FileCounter = FileCounter + 1
                                    BLSTextName = TARPScratchDirectory & "\GroupParamData_" & FileCounter.ToString & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                Loop
                                ' If the writer cannot be opened, the user sees a message but
                                ' execution continues. The header write below then fails and ends
                                ' the method at LocalError.
                                BLSTextStream = OpenStreamWriter(BLSTextName, True, True, True)
                                If IsNothing(BLSTextStream) Then
                                    MsgBox("Error opening TextStream for:" & ControlChars.NewLine & BLSTextName)
                                End If

                                ' The header line becomes the field-name row of the import. With
                                ' LeftColumnOffset 5 it carries all five level names.
                                Select Case LeftColumnOffset
                                    Case 5
                                        BLSTextStream.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group|Sub3Group")
                                    Case 4
                                        BLSTextStream.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group")
                                    Case 3
                                        BLSTextStream.WriteLine("MajorGroup|MinorGroup|SubGroup")
                                    Case 2
                                        BLSTextStream.WriteLine("MajorGroup|MinorGroup")
                                    Case 1
                                        BLSTextStream.WriteLine("MajorGroup")
                                End Select
                                ' One membership line is written per output node, in
                                ' OutputNodeList order, so line k of the file becomes node row k
                                ' on the sheet.
                                For j = 0 To OutputNodeList.GetUpperBound(0)

                                    ' Clears the slot first, so a node that belongs to no group
                                    ' writes empty fields and leaves blank cells.
                                    GroupFoTL(j) = ""
                                    GroupSortList(j) = ""
                                    GroupLeafList(j) = ""
                                    tSortedNodesInGroup(j) = ""
                                    BLSLeafList(j) = ""
                                    For n = 0 To (DataSetGroups.Count - 1)                                 'For each group...
                                        ' Group names are checked for a leading sign only while
                                        ' handling the first node, so each group is examined once.
                                        ' An empty trimmed name would make Substring(0, 1) throw.
                                        If Not AddGroup2BLSinkLU Then
                                            If j = 0 Then
                                                If DataSetGroups(n).GroupName.Trim.Substring(0, 1) = "+" Or DataSetGroups(n).GroupName.Trim.Substring(0, 1) = "-" Then
                                                    AddGroup2BLSinkLU = True
                                                End If
                                            End If
                                        End If
                                        ' A node belongs to a group when a binary search of the
                                        ' group's SortedNodesInGroup finds its unsigned name, or
                                        ' when that name equals the first sorted entry. The search
                                        ' and the later sorts all use LongThenString order. Every
                                        ' matching group is applied in collection order, so a
                                        ' later match overwrites the columns an earlier one set.
                                        If (Common.BinarySearch(OutputNodeList(j).Replace("-", ""), DataSetGroups(n).SortedNodesInGroup, CompareOptions.LongThenString, -1, 0, -1) <> -1) OrElse (OutputNodeList(j).Replace("-", "") = DataSetGroups(n).SortedNodesInGroup(0)) Then
                                            ' Each column receives an ancestor name found by
                                            ' looking up ParentGroup by name. Deeper columns
                                            ' repeat the group's own name. For a level-4 group D
                                            ' under C, under B, under A, the five columns become
                                            ' A, B, C, D, D. For a level-2 group B under A, they
                                            ' become A, B, B, B, B.
                                            Select Case DataSetGroups(n).GroupLevel
                                                Case 1
                                                    ' Major Group
                                                    GroupFoTL(j) = DataSetGroups(n).GroupName
                                                    GroupSortList(j) = DataSetGroups(n).GroupName
                                                    GroupLeafList(j) = DataSetGroups(n).GroupName
                                                    tSortedNodesInGroup(j) = DataSetGroups(n).GroupName
                                                    BLSLeafList(j) = DataSetGroups(n).GroupName
                                                Case 2
                                                    ' Minor Group
                                                    GroupFoTL(j) = DataSetGroups(n).ParentGroup
                                                    GroupSortList(j) = DataSetGroups(n).GroupName
                                                    GroupLeafList(j) = DataSetGroups(n).GroupName
                                                    tSortedNodesInGroup(j) = DataSetGroups(n).GroupName
                                                    BLSLeafList(j) = DataSetGroups(n).GroupName
                                                Case 3
                                                    GroupFoTL(j) = DataSetGroups(DataSetGroups(n).ParentGroup).ParentGroup
                                                    GroupSortList(j) = DataSetGroups(n).ParentGroup
                                                    GroupLeafList(j) = DataSetGroups(n).GroupName
                                                    tSortedNodesInGroup(j) = DataSetGroups(n).GroupName
                                                    BLSLeafList(j) = DataSetGroups(n).GroupName
                                                Case 4
                                                    ' SubGroup 2
                                                    GroupFoTL(j) = DataSetGroups(DataSetGroups(DataSetGroups(n).ParentGroup).ParentGroup).ParentGroup
                                                    GroupSortList(j) = DataSetGroups(DataSetGroups(n).ParentGroup).ParentGroup
                                                    GroupLeafList(j) = DataSetGroups(n).ParentGroup
                                                    tSortedNodesInGroup(j) = DataSetGroups(n).GroupName
                                                    BLSLeafList(j) = DataSetGroups(n).GroupName
                                                Case 5
                                                    ' SubGroup 3
                                                    GroupFoTL(j) = DataSetGroups(DataSetGroups(DataSetGroups(DataSetGroups(n).ParentGroup).ParentGroup).ParentGroup).ParentGroup
                                                    GroupSortList(j) = DataSetGroups(DataSetGroups(DataSetGroups(n).ParentGroup).ParentGroup).ParentGroup
                                                    GroupLeafList(j) = DataSetGroups(DataSetGroups(n).ParentGroup).ParentGroup
                                                    tSortedNodesInGroup(j) = DataSetGroups(n).ParentGroup
                                                    BLSLeafList(j) = DataSetGroups(n).GroupName
                                            End Select
                                        End If
                                    Next
                                    ' Writes the node's membership line with as many
                                    ' pipe-separated fields as the header, so fields and header
                                    ' columns line up.
                                    Select Case LeftColumnOffset
                                        Case 5
                                            BLSTextStream.WriteLine(GroupFoTL(j) & "|" & GroupSortList(j) & "|" & GroupLeafList(j) & "|" & tSortedNodesInGroup(j) & "|" & BLSLeafList(j))
                                        Case 4
                                            BLSTextStream.WriteLine(GroupFoTL(j) & "|" & GroupSortList(j) & "|" & GroupLeafList(j) & "|" & tSortedNodesInGroup(j))
                                        Case 3
                                            BLSTextStream.WriteLine(GroupFoTL(j) & "|" & GroupSortList(j) & "|" & GroupLeafList(j))
                                        Case 2
                                            BLSTextStream.WriteLine(GroupFoTL(j) & "|" & GroupSortList(j))
                                        Case 1
                                            BLSTextStream.WriteLine(GroupFoTL(j))
                                    End Select
                                Next
                                ' The writer is closed before the import, so the text query reads
                                ' the complete file.
                                BLSTextStream.Close()

                                ' Imports the membership table with its header starting at row 2,
                                ' column 1. RefreshStyle xlOverwriteCells replaces existing cells
                                ' in place and does not insert rows, so the formulas already on
                                ' the node rows keep their positions.
                                With ws.querytables.Add(Connection:="TEXT;" & BLSTextName, Destination:=ws.cells(2, 1))
                                    .Name = "Data1"
                                    .FieldNames = True
                                    .RowNumbers = False
                                    .FillAdjacentFormulas = False
                                    .PreserveFormatting = True
                                    .RefreshOnFileOpen = False
                                    .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                    .SavePassword = False
                                    .SaveData = True
                                    .AdjustColumnWidth = False
                                    .RefreshPeriod = 0
                                    .TextFilePromptOnRefresh = False
                                    .TextFilePlatform = Excel.XlPlatform.xlWindows
                                    .TextFileStartRow = 1
                                    .TextFileParseType = Excel.XlTextParsingType.xlDelimited   '1 = Delimited, 2 = FixedWidths
                                    ' A single quote is the text qualifier, so a field wrapped in
                                    ' single quotes is read without them.
                                    .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                    .TextFileConsecutiveDelimiter = False
                                    .TextFileTabDelimiter = False
                                    .TextFileSemicolonDelimiter = False
                                    .TextFileCommaDelimiter = False
                                    .TextFileSpaceDelimiter = False
                                    ' The pipe is the only delimiter, so commas and spaces inside
                                    ' a group name stay in one cell.
                                    .TextFileOtherDelimiter = "|"
                                    ' A foreground refresh fills the cells before the next
                                    ' statement deletes the query table, which removes the
                                    ' connection and keeps the imported values. The delete targets
                                    ' QueryTables(1), so this must be the only query table on the
                                    ' sheet.
                                    .Refresh(BackgroundQuery:=False)
                                End With
                                'Close out the file that we just read in.

                                ws.QueryTables(1).Delete()

                                ' The sign fix-up works on the sheet named by
                                ' tarpDataSets(DataSetIndex), not through ws. Both must refer to
                                ' the same sheet for the row numbers to match.
                                With xlbook.Worksheets(tarpSession.tarpDataSets(DataSetIndex).SheetName)
                                    'Add in the grouping lookup

                                    If AddGroup2BLSinkLU Then 'Add the groups to the BLS sink file

                                        ' Re-reads the membership file. The first ReadLine skips
                                        ' the header, and j is raised before each test, so the
                                        ' first data line maps to sheet row 3, below the header
                                        ' imported at row 2.
                                        BLSReadStream = New tarpSession.StreamReaderPlus(BLSTextName)
                                        FileLine = BLSReadStream.ReadLine
                                        j = 2
                                        Do
                                            FileLine = BLSReadStream.ReadLine
                                            j = j + 1
                                            If IsNothing(FileLine) Then Exit Do
                                            ' Only lines with a pipe followed by "+" or "-" are
                                            ' inspected, and in those lines each of the five group
                                            ' cells is checked.
                                            If FileLine Like "*|[+-]*" Then

                                                For p = 1 To LeftColumnOffset
                                                    If .cells(j, p).text = "#NAME?" Then
                                                        ' Excel parses a name such as "-PANEL" as the
                                                        ' formula "=-PANEL", which shows "#NAME?".
                                                        ' Substring(1) of the formula gives "-PANEL" back,
                                                        ' and the leading apostrophe makes Excel store it as
                                                        ' text.
                                                        .cells(j, p).value = "'" & .cells(j, p).formula.substring(1)
                                                    End If
                                                Next

                                            End If
                                        Loop
                                        BLSReadStream.Close()
                                    End If
                                End With

                                'Add the primitive node group list and group-sum list
                                SinkFileName = SourceFile
                                ' The source file is scanned with two flags. After "C Eq Sink
                                ' Nodes", each data line only adds to NoLines. After the
                                ' "Conductor Sums" header, the arrays are sized from that count
                                ' and each line adds a node and value pair. The "Arrays" header,
                                ' and the exact line tested first, switch both flags off. Other
                                ' lines starting with "C" are ignored.
                                NoLines = 0

                                BLSReadStream = New tarpSession.StreamReaderPlus(SinkFileName)

                                FileLine = BLSReadStream.ReadLine

                                SaveLine = False
                                SaveLine2 = False
                                Do While Not IsNothing(FileLine)

                                    ' This exact line ends both collecting modes, even when it
                                    ' appears in the middle of a section.
                                    If FileLine = "M     IF(NSOL.LE.1) THEN    $ Steady State Equivalent Sinks" Then
                                        SaveLine2 = False
                                        SaveLine = False
                                    End If

                                    If FileLine Like "C Eq Sink Nodes" Then
                                        SaveLine = True
                                    ElseIf FileLine Like "C Eq Sink Conductor Sums from Radk File:*" Then
                                        SaveLine2 = True
                                        SaveLine = False
                                        ' The arrays get NoLines + 1 slots, one more than the
                                        ' counted node lines. The sum section then refills from
                                        ' index 0, and a sum line beyond the last slot raises an
                                        ' index error that ends at LocalError. If this header
                                        ' never appears, SinkL stays Nothing and the sort below
                                        ' fails.
                                        ReDim SinkL(NoLines), SinkR(NoLines)
                                        NoLines = 0
                                    ElseIf FileLine Like "C Eq Sink Arrays from Radk File:*" Then
                                        SaveLine2 = False
                                        SaveLine = False
                                    ElseIf FileLine Like "C*" Then
                                        ' do nothing
                                    ElseIf SaveLine Then
                                        NoLines = NoLines + 1
                                    ElseIf SaveLine2 Then
                                        ' After the comma split, field 2 is the node name and
                                        ' field 3 its conductor sum. The sum keeps only the text
                                        ' before any "$" comment.
                                        ParsedLine = Common.ParseString(FileLine, ",", ParenLoc, True)
                                        SinkL(NoLines) = ParsedLine(2)
                                        If ParsedLine(3).IndexOf("$") <> -1 Then   'We found a comment on the line
                                            ' The text before "$" is kept and trimmed. For example
                                            ' "  3.7$ note" has "$" at index 5, so Substring(0, 5)
                                            ' gives "  3.7", trimmed to "3.7".
                                            SinkR(NoLines) = ParsedLine(3).Substring(0, ParsedLine(3).IndexOf("$")).Trim
                                        Else
                                            SinkR(NoLines) = ParsedLine(3)
                                        End If
                                        NoLines = NoLines + 1
                                    End If
                                    FileLine = BLSReadStream.ReadLine()
                                Loop

                                BLSReadStream.Close()
                                ' SinkL is sorted with SinkR passed alongside it. The weighting
                                ' lookup reads SinkR at the index found in SinkL, so each pair
                                ' must stay aligned through the sort.
                                Common.QuickSort(SinkL, 0, SinkL.GetUpperBound(0), True, Common.CompareOptions.LongThenString, SinkR, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                                ' The membership file was not deleted, so this search skips its
                                ' name and takes the next numbered one.
                                BLSTextName = TARPScratchDirectory & "\GroupParamData" & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                FileCounter = 0
                                Do While tAFO.FileExists(BLSTextName)
                                    FileCounter = FileCounter + 1
                                    BLSTextName = TARPScratchDirectory & "\GroupParamData_" & FileCounter.ToString & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                Loop

                                BLSTextStream = OpenStreamWriter(BLSTextName, True, True, True)
                                If IsNothing(BLSTextStream) Then
                                    MsgBox("Error opening TextStream for:" & ControlChars.NewLine & BLSTextName)
                                End If
                                ' "Weighting" becomes the field-name row of the second import, at
                                ' row 2 of column 6.
                                BLSTextStream.WriteLine("Weighting")


                                ' OutputNodeList is sorted so the binary searches below can find
                                ' nodes.
                                Common.QuickSort(OutputNodeList, 0, OutputNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)

                                ' Walks the full NodeList and writes one weighting line per node
                                ' found among the output nodes, in NodeList order.
                                For j = 0 To NodeList.GetUpperBound(0)

                                    ' A node counts as an output node either as written or with
                                    ' its first character dropped, so "-105" is found as "105".
                                    If (Common.BinarySearch(NodeList(j), OutputNodeList, CompareOptions.LongThenString, -1, 0, -1) <> -1) Or
                                    (Common.BinarySearch(NodeList(j).Substring(1), OutputNodeList, CompareOptions.LongThenString, -1, 0, -1) <> -1) Then

                                        ' A "*" in the first sorted slot gives every output node a
                                        ' weighting of 1.0.
                                        If SinkL(0) = "*" Then
                                            BLSTextStream.WriteLine("1.0")
                                        Else
                                            ' Otherwise the unsigned node is searched in SinkL. A
                                            ' hit writes its conductor sum, and a miss writes 0.0,
                                            ' so a node with no sum line still gets a value.
                                            LocGroupSum = Common.BinarySearch(NodeList(j).Replace("-", ""), SinkL, CompareOptions.LongThenString, -1, 0, -1)

                                            If LocGroupSum <> -1 Then

                                                BLSTextStream.WriteLine(SinkR(LocGroupSum))

                                            Else
                                                BLSTextStream.WriteLine("0.0")
                                            End If

                                        End If

                                    End If

                                Next

                                BLSTextStream.Close()

                                ' The weightings import with their header at row 2 of column
                                ' LeftColumnOffset + 1, which is column 6, with the same parsing
                                ' settings as the membership table.
                                With ws.querytables.Add(Connection:="TEXT;" & BLSTextName, Destination:=ws.cells(2, LeftColumnOffset + 1))
                                    .Name = "Data1"
                                    .FieldNames = True
                                    .RowNumbers = False
                                    .FillAdjacentFormulas = False
                                    .PreserveFormatting = True
                                    .RefreshOnFileOpen = False
                                    .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                    .SavePassword = False
                                    .SaveData = True
                                    .AdjustColumnWidth = False
                                    .RefreshPeriod = 0
                                    .TextFilePromptOnRefresh = False
                                    .TextFilePlatform = Excel.XlPlatform.xlWindows
                                    .TextFileStartRow = 1
                                    .TextFileParseType = Excel.XlTextParsingType.xlDelimited   '1 = Delimited, 2 = FixedWidths
                                    .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                    .TextFileConsecutiveDelimiter = False
                                    .TextFileTabDelimiter = False
                                    .TextFileSemicolonDelimiter = False
                                    .TextFileCommaDelimiter = False
                                    .TextFileSpaceDelimiter = False
                                    .TextFileOtherDelimiter = "|"
                                    .Refresh(BackgroundQuery:=False)
                                End With
                                'Close out the file that we just read in.

                                ws.QueryTables(1).Delete()
                                ' Deletes the weighting scratch file after its values are on the
                                ' sheet.
                                Kill(BLSTextName)

                                ' Third scratch file, holding one line per local group with its
                                ' computed values.
                                BLSTextName = TARPScratchDirectory & "\GroupParamData" & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                FileCounter = 0
                                Do While tAFO.FileExists(BLSTextName)
                                    FileCounter = FileCounter + 1
                                    BLSTextName = TARPScratchDirectory & "\GroupParamData_" & FileCounter.ToString & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                Loop

                                BLSTextStream = OpenStreamWriter(BLSTextName, True, True, True)
                                If IsNothing(BLSTextStream) Then
                                    MsgBox("Error opening TextStream for:" & ControlChars.NewLine & BLSTextName)
                                End If
                                LineCount = 0

                                ' Each local group at level 0 through 4 becomes a line
                                ' "Label|indented name|value|value…". The label is Major, Minor,
                                ' Sub, Sub2 or Sub3 by level, and the name is indented two spaces
                                ' per level.
                                For n = 0 To LocalGroupList.GetUpperBound(0)

                                    GroupLine = ""
                                    ' With LeftColumnOffset 5, groups of level 5 or deeper are
                                    ' skipped and produce no line.
                                    If LocalGroupLevel(n) + 1 > LeftColumnOffset Then
                                        ' groups are deeper in list than group we are trying to find...skip
                                    Else
                                        Select Case LocalGroupLevel(n)
                                            Case 0
                                                GroupLine = "Major"
                                            Case 1
                                                GroupLine = "Minor"
                                            Case 2
                                                GroupLine = "Sub"
                                            Case 3
                                                GroupLine = "Sub2"
                                            Case 4
                                                GroupLine = "Sub3"
                                        End Select

                                        ' For example, a level-2 group named WING gives "Sub|
                                        ' WING", with four spaces from Space(2 * 2).
                                        GroupLine = GroupLine & "|" & Space(2 * LocalGroupLevel(n)) & LocalGroupList(n)
                                        ' LocalGroupData's second index runs over all timesteps.
                                        ' OutputTimeStepsBool keeps only the output steps, so the
                                        ' values line up with the output columns.
                                        For m = 0 To LocalGroupData.GetUpperBound(1)
                                            If OutputTimeStepsBool(m) Then
                                                GroupLine = GroupLine & "|" & CStr(LocalGroupData(n, m))
                                            End If
                                        Next
                                        BLSTextStream.WriteLine(GroupLine)
                                        LineCount = LineCount + 1
                                    End If


                                Next

                                BLSTextStream.Close()

                                ' With no lines written, there is no import and the offset is
                                ' unchanged. Otherwise the import puts the label in column
                                ' LeftColumnCount, the name in the next column and the values from
                                ' LeftColumnCount + 2, starting at the current free row. The
                                ' offset then advances by LineCount.
                                If LineCount <> 0 Then
                                    'Load the group data into the excel file
                                    With ws.querytables.Add(Connection:="TEXT;" & BLSTextName, Destination:=ws.cells(UnattachedGroupLookupOffset + AdditionalOffset, LeftColumnCount))
                                        .Name = "Data1"
                                        .FieldNames = True
                                        .RowNumbers = False
                                        .FillAdjacentFormulas = False
                                        .PreserveFormatting = True
                                        .RefreshOnFileOpen = False
                                        .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                        .SavePassword = False
                                        .SaveData = True
                                        .AdjustColumnWidth = False
                                        .RefreshPeriod = 0
                                        .TextFilePromptOnRefresh = False
                                        .TextFilePlatform = Excel.XlPlatform.xlWindows
                                        .TextFileStartRow = 1
                                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited   '1 = Delimited, 2 = FixedWidths
                                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                        .TextFileConsecutiveDelimiter = False
                                        .TextFileTabDelimiter = False
                                        .TextFileSemicolonDelimiter = False
                                        .TextFileCommaDelimiter = False
                                        .TextFileSpaceDelimiter = False
                                        .TextFileOtherDelimiter = "|"
                                        .Refresh(BackgroundQuery:=False)
                                    End With
                                    'Close out the file that we just read in.

                                    ' offset the root point by the number of unattached groups that we just added
                                    UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + LineCount
                                    ws.QueryTables(1).Delete()
                                    ' Autofits columns A through IV of the sheet named by
                                    ' tarpDataSets(DataSetIndex).
                                    xlbook.Worksheets(tarpSession.tarpDataSets(DataSetIndex).SheetName).Columns("A:IV").EntireColumn.Autofit()
                                End If
                                ' Deletes the local group scratch file whether or not it was
                                ' imported.
                                Kill(BLSTextName)

                            End If
                        End If


                        ' Parameters are written only when the list has at least one entry and
                        ' its first entry is set.
                        If Not IsNothing(LocalParameterList) Then
                            If (LocalParameterList.GetUpperBound(0) >= 0) Then
                                ' Parameter rows are written only when the list has an upper bound
                                ' of 0 or more and its first entry is set.
                                If (Not IsNothing(LocalParameterList(0))) Then

                                    'this is for putting in the parameters
                                    BLSTextName = TARPScratchDirectory & "\GroupParamData" & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                    FileCounter = 0
                                    Do While tAFO.FileExists(BLSTextName)
                                        FileCounter = FileCounter + 1
                                        BLSTextName = TARPScratchDirectory & "\GroupParamData_" & FileCounter.ToString & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                                    Loop

                                    BLSTextStream = OpenStreamWriter(BLSTextName, True, True, True)
                                    If IsNothing(BLSTextStream) Then
                                        MsgBox("Error opening TextStream for:" & ControlChars.NewLine & BLSTextName)
                                    End If
                                    LineCount = 0
                                    ' One line per listed parameter:
                                    ' "Type(node,node)|name|value|value…", with values taken from
                                    ' LocalParameterData for the output steps only.
                                    For n = 0 To LocalParameterList.GetUpperBound(0)

                                        GroupLine = ""

                                        ' Sets the opening "Type(" text. A type outside these five
                                        ' leaves GroupLine empty.
                                        Select Case tarpParameters(LocalParameterList(n)).ParameterType
                                            Case ParameterTypes.Difference
                                                GroupLine = "Difference("
                                            Case ParameterTypes.MaxGroup
                                                GroupLine = "MaxGroup("
                                            Case ParameterTypes.MaxNodes
                                                GroupLine = "MaxNodes("
                                            Case ParameterTypes.MinGroup
                                                GroupLine = "MinGroup("
                                            Case ParameterTypes.MinNodes
                                                GroupLine = "MinNodes("
                                        End Select

                                        With tarpParameters(LocalParameterList(n))
                                            ' Each non-empty node is appended with a trailing
                                            ' comma, giving for example "MaxNodes(10,11,".
                                            For l = 0 To .NodesInParameter.GetUpperBound(0)
                                                If Not .NodesInParameter(l) = "" Then
                                                    GroupLine = GroupLine & .NodesInParameter(l) & ","
                                                End If
                                            Next
                                            ' The Mid statement overwrites the last character with
                                            ' ")", so "MaxNodes(10,11," becomes "MaxNodes(10,11)".
                                            ' With no nodes, "MaxNodes(" becomes "MaxNodes)". An
                                            ' empty GroupLine has length 0, and the Mid statement
                                            ' then raises an error that ends at LocalError.
                                            Mid(GroupLine, GroupLine.Length, 1) = ")"
                                            GroupLine = GroupLine & "|" & .ParameterName
                                            For m = 0 To LocalParameterData.GetUpperBound(1)
                                                If Me.OutputTimeStepsBool(m) Then
                                                    GroupLine = GroupLine & "|" & CStr(LocalParameterData(n, m))
                                                End If
                                            Next
                                        End With
                                        BLSTextStream.WriteLine(GroupLine)
                                        LineCount = LineCount + 1
                                    Next

                                    BLSTextStream.Close()

                                    ' Parameter rows import right after the local group rows, at
                                    ' the current free row, with labels in column LeftColumnCount,
                                    ' and the offset advances by their count.
                                    If LineCount <> 0 Then
                                        With ws.querytables.Add(Connection:="TEXT;" & BLSTextName, Destination:=ws.cells(UnattachedGroupLookupOffset + AdditionalOffset, LeftColumnCount))
                                            .Name = "Data1"
                                            .FieldNames = True
                                            .RowNumbers = False
                                            .FillAdjacentFormulas = False
                                            .PreserveFormatting = True
                                            .RefreshOnFileOpen = False
                                            .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                            .SavePassword = False
                                            .SaveData = True
                                            .AdjustColumnWidth = False
                                            .RefreshPeriod = 0
                                            .TextFilePromptOnRefresh = False
                                            .TextFilePlatform = Excel.XlPlatform.xlWindows
                                            .TextFileStartRow = 1
                                            .TextFileParseType = Excel.XlTextParsingType.xlDelimited   '1 = Delimited, 2 = FixedWidths
                                            .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                            .TextFileConsecutiveDelimiter = False
                                            .TextFileTabDelimiter = False
                                            .TextFileSemicolonDelimiter = False
                                            .TextFileCommaDelimiter = False
                                            .TextFileSpaceDelimiter = False
                                            .TextFileOtherDelimiter = "|"
                                            .Refresh(BackgroundQuery:=False)
                                        End With
                                        'Close out the file that we just read in.
                                        ws.QueryTables(1).Delete()
                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + LineCount
                                    End If
                                    ' Deletes the parameter scratch file whether or not it was
                                    ' imported.
                                    Kill(BLSTextName)
                                End If
                            End If
                        End If
                        ' Restores the offset saved before the local group and parameter rows. The
                        ' group lookup rows start at the same first free row, and because the
                        ' imports use xlOverwriteCells, they replace cells there.
                        UnattachedGroupLookupOffset = NewLUGroupCount

                        ' Writes, on the first node row, the lookups that fill the group columns
                        ' from the NodeInfo sheet. Each formula matches the row's node name
                        ' (column LeftColumnCount + 1) in NodeInfo column 3, rows 2 to
                        ' NodeLineCount. It returns NodeInfo column 4 through 8 for sheet columns
                        ' 1 through 5, or "" when there is no match or the found cell is blank.
                        ' With headers, column k of this row needs LeftColumnCount > k.
                        If ColumnNumberHeadersIncluded Then
                            ws.Cells(3, 1).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & CStr(NodeLineCount) & ColChar & "4,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & CStr(NodeLineCount) & ColChar & "4,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 2 Then ws.Cells(3, 2).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & CStr(NodeLineCount) & ColChar & "5,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & CStr(NodeLineCount) & ColChar & "5,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 3 Then ws.Cells(3, 3).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & CStr(NodeLineCount) & ColChar & "6,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & CStr(NodeLineCount) & ColChar & "6,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 4 Then ws.Cells(3, 4).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & CStr(NodeLineCount) & ColChar & "7,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & CStr(NodeLineCount) & ColChar & "7,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 5 Then ws.Cells(3, 5).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & CStr(NodeLineCount) & ColChar & "8,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & CStr(NodeLineCount) & ColChar & "8,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                        Else
                            ' Without headers, the same lookups go on row 2, and column k needs
                            ' LeftColumnCount > k - 1. With LeftColumnCount 3, columns 1 to 3 get
                            ' lookups here, while with headers only columns 1 and 2 do.
                            ws.Cells(2, 1).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & CStr(NodeLineCount) & ColChar & "4,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & CStr(NodeLineCount) & ColChar & "4,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 1 Then ws.Cells(2, 2).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & CStr(NodeLineCount) & ColChar & "5,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & CStr(NodeLineCount) & ColChar & "5,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 2 Then ws.Cells(2, 3).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & CStr(NodeLineCount) & ColChar & "6,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & CStr(NodeLineCount) & ColChar & "6,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 3 Then ws.Cells(2, 4).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & CStr(NodeLineCount) & ColChar & "7,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & CStr(NodeLineCount) & ColChar & "7,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                            If LeftColumnCount > 4 Then ws.Cells(2, 5).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0)),"""",IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & CStr(NodeLineCount) & ColChar & "8,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))),"""",INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & CStr(NodeLineCount) & ColChar & "8,MATCH(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NodeLineCount) & ColChar & "3,0))))"
                        End If

                        ' Group total formulas are written only for SourceParameter "T", "Sink" or
                        ' any value starting with "Q".
                        If (SourceParameter = "T" Or SourceParameter = "Sink" Or SourceParameter Like "Q*") Then
                            GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Calculation Formulas (Not Transposed)"
                            LogStream.WriteLine(GroupCodeLine)
                            If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                            If ColumnNumberHeadersIncluded Then
                                ' Absolute ranges of each group-level column from row 3 to the
                                ' last node row. With 200 nodes and AdditionalOffset 2, Major is
                                ' column 1, rows 3 to 202.
                                GroupMajor = RowChar & "3" & ColChar & "1:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "1"
                                GroupMinor = RowChar & "3" & ColChar & "2:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "2"
                                GroupSub = RowChar & "3" & ColChar & "3:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "3"
                                GroupSub2 = RowChar & "3" & ColChar & "4:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "4"
                                GroupSub3 = RowChar & "3" & ColChar & "5:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "5"
                                ' NodeIndexList is column LeftColumnCount over the node rows,
                                ' which serves as the per-node weighting range in the SUMIF
                                ' divisors.
                                NodeIndexList = RowChar & "3" & ColChar & LeftColumnCount & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & LeftColumnCount
                                ' NodeRange has no column number, so in R1C1 it follows the
                                ' formula's own column. One formula then covers whichever timestep
                                ' column it is copied into.
                                NodeRange = RowChar & "3" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar
                                ' HeaderArray trims the name in column LeftColumnCount + 1 of the
                                ' formula's row, so the indented names of the lookup rows still
                                ' match the unindented names in the group columns.
                                HeaderArray = "TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ")"
                                ' basically, sum the product of the levels onto the column group. Since those groups are the groups in which these nodes are
                                '  primitive to/child to, they represent the relationship between the nodes which could be in several groups upwards (overall the group
                                '  from the actual bottom of the group chain...which is represented by the unspecified user variable in the groupminor... variables...
                                '  major groups are id'ed from the minor groups up to their correct correspondants in the group. So, in essence, the "deepest"
                                '  minor group will be id'ed as the major group, and the next "deepest" minor group will be the minor group, etc... as all minor
                                '  groups are ided to the major group, and then the broken down groups beneath will be ided...
                                If (tarpPreference.ReturnUnweightedForZeroWeightingSum And (SourceParameter = "T" Or SourceParameter = "Sink") And BLSObj.UseT4Average) Then    ' do not allow for divide by zero errors, even when weightings = 0...

                                    ' T4 weighted branch, for a backload that uses the T^4
                                    ' average. If the group's weighting sum is nonzero,
                                    ' the SUMPRODUCTT4IF result is divided by that sum, raised to
                                    ' 0.25, and TempOffset is subtracted. If the sum is 0, it
                                    ' falls back to SUMIF/COUNTIF, the plain mean of the group's
                                    ' node values, so an all-zero weighting never divides by zero.
                                    ' INDIRECT picks the group column from the label in column
                                    ' LeftColumnCount: Major, Minor, Sub and Sub2 map to their
                                    ' ranges, and any other label maps to GroupSub3.
                                    GroupCalculation = "=IF(SUMIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeIndexList & ")<>0,(SUMPRODUCTT4IF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeIndexList & "," & NodeRange & ",FALSE," & BLSObj.TempOffset.ToString & ")/SUMIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeIndexList & "))^0.25 - " & BLSObj.TempOffset.ToString & "," & "SUMIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeRange & ")/COUNTIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "))"
                                ElseIf tarpPreference.ReturnUnweightedForZeroWeightingSum And (SourceParameter = "Sink") And (Not BLSObj.UseT4Average) Then
                                    ' Sink without T4 averaging: when the group's weighting sum is
                                    ' nonzero, the SUMPRODUCTIF result is divided by that sum.
                                    ' When the sum is 0, the fallback is SUMIF/COUNTIF, the plain
                                    ' mean. For a group whose node values are 10 and 20, both with
                                    ' weight 0, the result is 15.
                                    GroupCalculation = "=IF(SUMIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeIndexList & ")<>0,(SUMPRODUCTIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeIndexList & "," & NodeRange & ")/SUMIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeIndexList & "))," & "SUMIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "," & NodeRange & ")/COUNTIF(INDIRECT(IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major"",""" & GroupMajor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor"",""" & GroupMinor & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub"",""" & GroupSub & """,IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2"",""" & GroupSub2 & """,""" & GroupSub3 & """)))),FALSE)," & HeaderArray & "))"
                                ElseIf SourceParameter <> "BL" Then
                                    ' For other sources except "BL", the label in column
                                    ' LeftColumnCount picks the level range: "Minor" uses
                                    ' GroupMinor, and so on. An unknown label returns "". The
                                    ' divide by the weighting sum is added only for "Sink", so "T"
                                    ' and "Q" sources without that preference get the bare
                                    ' SUMPRODUCTIF result.
                                    GroupCalculation = "=IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major""," & "SUMPRODUCTIF(" & GroupMajor & "," & HeaderArray & "," & NodeRange & "," & NodeIndexList & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupMajor & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor""," & "SUMPRODUCTIF(" & GroupMinor & "," & HeaderArray & "," & NodeRange & "," & NodeIndexList & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupMinor & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub""," & "SUMPRODUCTIF(" & GroupSub & "," & HeaderArray & "," & NodeRange & "," & NodeIndexList & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupSub & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2""," & "SUMPRODUCTIF(" & GroupSub2 & "," & HeaderArray & "," & NodeRange & "," & NodeIndexList & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupSub2 & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub3""," & "SUMPRODUCTIF(" & GroupSub3 & "," & HeaderArray & "," & NodeRange & "," & NodeIndexList & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupSub3 & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & """""))))" & ")"
                                Else

                                    ' SourceParameter is "BL" in this branch, so the "Sink"
                                    ' divisor is never appended, and each level returns the plain
                                    ' SUMIF total of the group's node values.
                                    GroupCalculation = "=IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major""," & "SUMIF(" & GroupMajor & "," & HeaderArray & "," & NodeRange & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupMajor & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor""," & "SUMIF(" & GroupMinor & "," & HeaderArray & "," & NodeRange & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupMinor & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub""," & "SUMIF(" & GroupSub & "," & HeaderArray & "," & NodeRange & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupSub & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub2""," & "SUMIF(" & GroupSub2 & "," & HeaderArray & "," & NodeRange & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupSub2 & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub3""," & "SUMIF(" & GroupSub3 & "," & HeaderArray & "," & NodeRange & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & GroupSub3 & "," & HeaderArray & "," & NodeIndexList & ")", "").ToString & "," & """""))))" & ")"

                                End If
                                ' The chosen formula is placed once, in the first group row at
                                ' column LeftColumnCount + 2, which is the first timestep column.
                                ws.Cells(UnattachedGroupLookupOffset + AdditionalOffset, LeftColumnCount + 2).Formular1c1 = GroupCalculation

                            Else    ' ColumnNumberHeadersIncluded = False

                                ' Without headers, the ranges start at row 2 and only the Major,
                                ' Minor and Sub labels are handled. Other labels return "". For
                                ' "T" the SUMIF total is divided by COUNTIF, so a group with node
                                ' values 10, 20 and 30 shows 20. Other sources show the total, 60.
                                ws.Cells(UnattachedGroupLookupOffset + AdditionalOffset, LeftColumnCount + 2).Formular1c1 = "=IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Major""," & "SUMIF(" & RowChar & "2" & ColChar & "1:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "1,TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ")," & RowChar & "2" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & ")" & IIf(SourceParameter = "T", "/COUNTIF(" & RowChar & "2" & ColChar & "1:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "1,TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & "))", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Minor""," & "SUMIF(" & RowChar & "2" & ColChar & "2:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "2,TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ")," & RowChar & "2" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & ")" & IIf(SourceParameter = "T", "/COUNTIF(" & RowChar & "2" & ColChar & "2:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "2,TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & "))", "").ToString & "," & "IF(" & RowChar & ColChar & CStr(LeftColumnCount) & "=""Sub""," & "SUMIF(" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "3,TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & ")," & RowChar & "2" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & ")" & IIf(SourceParameter = "T", "/COUNTIF(" & RowChar & "2" & ColChar & "3:" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "3,TRIM(" & RowChar & ColChar & CStr(LeftColumnCount + 1) & "))", "").ToString & "," & """"")))"

                            End If

                            ' PercentComplete restarts, so the group loop below drives the bar
                            ' from 0 again.
                            PercentComplete = 0

                            If FormOutput Then
                                Status.Panels(0).Text = Me.SheetName & ":Formatting Sink DataSets:Group Calculation"
                                Status.Panels(2).Text = ""
                            End If

                            ' see if the group has no nodes contained in it, and if not, assign it an empty cell
                            For n = 1 To DataSetGroups.Count

                                ' All flags are cleared first, so a group counts as having nodes
                                ' only through the marking pass that follows.
                                DataSetGroups(n - 1).HasNodes = False

                            Next

                            ' A group with NodesInGroup upper bound above 0 is marked, together
                            ' with up to four ancestors found by name, stopping at "Root". For a
                            ' level-3 group C under B under A, the groups C, B and A are marked.
                            ' Only marked groups get lookup rows.
                            For n = 1 To DataSetGroups.Count

                                If (DataSetGroups(n - 1).NodesInGroup.GetUpperBound(0) > 0) Then

                                    DataSetGroups(n - 1).HasNodes = True

                                    ' need to go in and see if parents have nodes i the major/minor/sub.sub2,sub3 levels
                                    If (DataSetGroups(n - 1).ParentGroup <> "Root") Then
                                        DataSetGroups(DataSetGroups(n - 1).ParentGroup).HasNodes = True
                                        If (DataSetGroups(DataSetGroups(n - 1).ParentGroup).ParentGroup <> "Root") Then
                                            DataSetGroups(DataSetGroups(DataSetGroups(n - 1).ParentGroup).ParentGroup).HasNodes = True
                                            If (DataSetGroups(DataSetGroups(DataSetGroups(n - 1).ParentGroup).ParentGroup).ParentGroup <> "Root") Then
                                                DataSetGroups(DataSetGroups(DataSetGroups(DataSetGroups(n - 1).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                                If (DataSetGroups(DataSetGroups(DataSetGroups(DataSetGroups(n - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup <> "Root") Then
                                                    DataSetGroups(DataSetGroups(DataSetGroups(DataSetGroups(DataSetGroups(n - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                                End If
                                            End If
                                        End If
                                    End If

                                End If

                            Next


                            ' Scratch file for the group lookup rows, named with the GroupInfo
                            ' prefix by the same free-name search.
                            BLSTextName = TARPScratchDirectory & "\GroupInfo" & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                            FileCounter = 0
                            Do While tAFO.FileExists(BLSTextName)
                                FileCounter = FileCounter + 1
                                BLSTextName = TARPScratchDirectory & "\GroupInfo_" & FileCounter.ToString & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                            Loop
                            GroupInfoStream = New tarpSession.StreamWriterPlus(BLSTextName)
                            ' BeginOffset keeps the first row of this block, because the walk
                            ' below advances the offset for every line it writes and the import
                            ' must start at the block's first row.
                            BeginOffset = UnattachedGroupLookupOffset
                            ' Depth-first walk over the marked groups. Each marked major group is
                            ' followed by its marked minor children, their Sub children, and so
                            ' on. Each line written adds one to the offset and an indented entry
                            ' to LocalGroupList. With LeftColumnCount 3, a major group A holding
                            ' its own nodes, with one minor child B, gives "Major|A", "Minor|  A",
                            ' "Minor|  B".
                            For n = 1 To DataSetGroups.Count

                                If (DataSetGroups(n - 1).GroupLevel = 1) And DataSetGroups(n - 1).HasNodes Then
                                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group " & DataSetGroups(n - 1).GroupName.ToUpper

                                    ' LocalGroupList grows in blocks of 100, keeping at least 10
                                    ' free slots ahead of PureLookupCount, so none of the writes
                                    ' in the walk below can outrun it.
                                    If IsNothing(LocalGroupList) Then ReDim LocalGroupList(100)
                                    If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                    Select Case DataSetGroups(n - 1).GroupLevel
                                        Case 1
                                            ' The major line uses the trimmed upper-case name, and
                                            ' LocalGroupList stores the same text, unindented.
                                            GroupInfoStream.WriteLine("Major" & "|" & DataSetGroups(n - 1).GroupName.Trim.ToUpper)
                                            If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                            LocalGroupList(PureLookupCount) = DataSetGroups(n - 1).GroupName.Trim.ToUpper
                                            PureLookupCount = PureLookupCount + 1

                                            ' this will effectively lookup the beginning of the group
                                            UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                            ' A group whose NodesInGroup has an upper bound other
                                            ' than 0 and a non-empty element 1 holds nodes itself.
                                            ' It is repeated at each deeper level allowed by
                                            ' LeftColumnCount - varandor, indented two more spaces
                                            ' per level, so its own nodes get a row at every shown
                                            ' level.
                                            If DataSetGroups(n - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                ' we have an output node in this major group...that is, a node that is not just a primary node
                                                '   Here, this node necessarily represents the major output node...

                                                If DataSetGroups(n - 1).NodesInGroup(1) <> "" Then
                                                    ' Each deeper level is shown only when
                                                    ' LeftColumnCount - varandor exceeds that level's
                                                    ' rank: Minor needs more than 1, Sub more than 2,
                                                    ' Sub2 more than 3 and Sub3 more than 4.
                                                    If LeftColumnCount - varandor > 1 Then
                                                        GroupInfoStream.WriteLine("Minor" & "|" & Space(2) & DataSetGroups(n - 1).GroupName.Trim.ToUpper)
                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(PureLookupCount) = "  " & DataSetGroups(n - 1).GroupName.ToUpper
                                                        PureLookupCount = PureLookupCount + 1
                                                    End If


                                                    If LeftColumnCount - varandor > 2 Then
                                                        GroupInfoStream.WriteLine("Sub" & "|" & Space(4) & DataSetGroups(n - 1).GroupName.Trim.ToUpper)
                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(PureLookupCount) = "    " & DataSetGroups(n - 1).GroupName.ToUpper
                                                        PureLookupCount = PureLookupCount + 1
                                                    End If

                                                    If LeftColumnCount - varandor > 3 Then
                                                        GroupInfoStream.WriteLine("Sub2" & "|" & Space(6) & DataSetGroups(n - 1).GroupName.Trim.ToUpper)
                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(PureLookupCount) = "      " & DataSetGroups(n - 1).GroupName.ToUpper
                                                        PureLookupCount = PureLookupCount + 1
                                                    End If

                                                    If LeftColumnCount - varandor > 4 Then
                                                        GroupInfoStream.WriteLine("Sub3" & "|" & Space(8) & DataSetGroups(n - 1).GroupName.Trim.ToUpper)
                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(PureLookupCount) = "        " & DataSetGroups(n - 1).GroupName.ToUpper
                                                        PureLookupCount = PureLookupCount + 1
                                                    End If

                                                End If
                                            End If

                                            ' Scans every group for marked level-2 children of
                                            ' this major group, matched by ParentGroup name, and
                                            ' writes them in collection order.
                                            For i = 1 To DataSetGroups.Count

                                                If (DataSetGroups(i - 1).GroupLevel = 2) And DataSetGroups(i - 1).HasNodes And
                                                    (DataSetGroups(i - 1).ParentGroup = DataSetGroups(n - 1).GroupName) Then
                                                    ' if we found an immediate minor grouping...
                                                    If LeftColumnCount - varandor > 1 Then
                                                        GroupInfoStream.WriteLine("Minor" & "|" & Space(2) & DataSetGroups(i - 1).GroupName.Trim.ToUpper)
                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(PureLookupCount) = "  " & DataSetGroups(i - 1).GroupName.ToUpper
                                                        PureLookupCount = PureLookupCount + 1
                                                    End If

                                                    ' A minor group holding its own nodes is repeated at
                                                    ' the Sub, Sub2 and Sub3 levels that are shown, as
                                                    ' the major group was above.
                                                    If DataSetGroups(i - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                        ' we have an output node in this minor group...
                                                        If DataSetGroups(i - 1).NodesInGroup(1) <> "" Then

                                                            If LeftColumnCount - varandor > 2 Then
                                                                GroupInfoStream.WriteLine("Sub" & "|" & Space(4) & DataSetGroups(i - 1).GroupName.Trim.ToUpper)
                                                                UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(PureLookupCount) = "    " & DataSetGroups(i - 1).GroupName.Trim.ToUpper
                                                                PureLookupCount = PureLookupCount + 1
                                                            End If
                                                            If LeftColumnCount - varandor > 3 Then
                                                                GroupInfoStream.WriteLine("Sub2" & "|" & Space(6) & DataSetGroups(i - 1).GroupName.Trim.ToUpper)
                                                                UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(PureLookupCount) = "      " & DataSetGroups(i - 1).GroupName.Trim.ToUpper
                                                                PureLookupCount = PureLookupCount + 1
                                                            End If
                                                            If LeftColumnCount - varandor > 4 Then
                                                                GroupInfoStream.WriteLine("Sub3" & "|" & Space(8) & DataSetGroups(i - 1).GroupName.Trim.ToUpper)
                                                                UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(PureLookupCount) = "        " & DataSetGroups(i - 1).GroupName.Trim.ToUpper
                                                                PureLookupCount = PureLookupCount + 1
                                                            End If

                                                        End If
                                                    End If


                                                    ' Same search one level down: marked level-3 groups
                                                    ' whose parent is this minor group.
                                                    For jj = 1 To DataSetGroups.Count

                                                        If (DataSetGroups(jj - 1).HasNodes) And (DataSetGroups(jj - 1).GroupLevel = 3) And
                                                        (DataSetGroups(jj - 1).ParentGroup = DataSetGroups(i - 1).GroupName) Then
                                                            If LeftColumnCount - varandor > 2 Then
                                                                GroupInfoStream.WriteLine("Sub" & "|" & Space(4) & DataSetGroups(jj - 1).GroupName.Trim.ToUpper)
                                                                UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(PureLookupCount) = "    " & DataSetGroups(jj - 1).GroupName.Trim.ToUpper
                                                                PureLookupCount = PureLookupCount + 1
                                                            End If
                                                            If DataSetGroups(jj - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                                ' we have an output node in this sub group...
                                                                If DataSetGroups(jj - 1).NodesInGroup(1) <> "" Then
                                                                    If LeftColumnCount - varandor > 3 Then
                                                                        GroupInfoStream.WriteLine("Sub2" & "|" & Space(6) & DataSetGroups(jj - 1).GroupName.Trim.ToUpper)
                                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                        LocalGroupList(PureLookupCount) = "      " & DataSetGroups(jj - 1).GroupName.Trim.ToUpper
                                                                        PureLookupCount = PureLookupCount + 1
                                                                    End If
                                                                    If LeftColumnCount - varandor > 4 Then
                                                                        GroupInfoStream.WriteLine("Sub3" & "|" & Space(8) & DataSetGroups(jj - 1).GroupName.Trim.ToUpper)
                                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                        LocalGroupList(PureLookupCount) = "        " & DataSetGroups(jj - 1).GroupName.Trim.ToUpper
                                                                        PureLookupCount = PureLookupCount + 1
                                                                    End If
                                                                End If
                                                            End If

                                                            ' Marked level-4 groups under this level-3 group.
                                                            ' Those without their own nodes still get their Sub2
                                                            ' row, so their level-5 children have a parent row.
                                                            For j = 1 To DataSetGroups.Count

                                                                If DataSetGroups(j - 1).HasNodes And (DataSetGroups(j - 1).GroupLevel = 4) And
                                                                    (DataSetGroups(j - 1).ParentGroup = DataSetGroups(jj - 1).GroupName) Then
                                                                    ' Add in the sub2group to the sheet
                                                                    If LeftColumnCount - varandor > 3 Then
                                                                        GroupInfoStream.WriteLine("Sub2" & "|" & Space(6) & DataSetGroups(j - 1).GroupName.Trim.ToUpper)
                                                                        UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                        If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                        LocalGroupList(PureLookupCount) = "      " & DataSetGroups(j - 1).GroupName.Trim.ToUpper
                                                                        PureLookupCount = PureLookupCount + 1
                                                                    End If
                                                                    If DataSetGroups(j - 1).NodesInGroup.GetUpperBound(0) = 0 Then
                                                                        ' We do not have an output node in this Sub2 group, as it itself
                                                                        '  is not in the global output list, but has something in its child subgroup3
                                                                    ElseIf DataSetGroups(j - 1).NodesInGroup(1) <> "" Then
                                                                        If LeftColumnCount - varandor > 4 Then
                                                                            GroupInfoStream.WriteLine("Sub3" & "|" & Space(8) & DataSetGroups(j - 1).GroupName.Trim.ToUpper)
                                                                            UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                            If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                            LocalGroupList(PureLookupCount) = "        " & DataSetGroups(j - 1).GroupName.Trim.ToUpper
                                                                            PureLookupCount = PureLookupCount + 1
                                                                        End If
                                                                    End If

                                                                    ' Marked level-5 groups under this level-4 group get
                                                                    ' only a Sub3 row, and only when five levels are
                                                                    ' shown.
                                                                    For jjj = 1 To DataSetGroups.Count
                                                                        ' Add in the subgroup3 to the sheet

                                                                        If DataSetGroups(jjj - 1).HasNodes And (DataSetGroups(jjj - 1).GroupLevel = 5) And
                                                                        (DataSetGroups(jjj - 1).ParentGroup = DataSetGroups(j - 1).GroupName) Then
                                                                            If LeftColumnCount - varandor > 4 Then
                                                                                GroupInfoStream.WriteLine("Sub3" & "|" & Space(8) & DataSetGroups(jjj - 1).GroupName.Trim.ToUpper)

                                                                                UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                                                                If PureLookupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                                LocalGroupList(PureLookupCount) = "        " & DataSetGroups(jjj - 1).GroupName.Trim.ToUpper
                                                                                PureLookupCount = PureLookupCount + 1
                                                                            End If
                                                                        End If
                                                                    Next


                                                                End If
                                                            Next
                                                        End If
                                                    Next
                                                End If
                                            Next
                                    End Select

                                    If FormOutput Then
                                        ' The bar advances by PercentageAddition once the group
                                        ' position passes the next step. With 50 groups and n = 1,
                                        ' Int(2 / 50 * 100) is 4, which is more than 0 + 2, so the
                                        ' bar shows 2%.
                                        If Int((n + 1) / DataSetGroups.Count * 100) > (PercentComplete + PercentageAddition) Then
                                            PercentComplete = PercentComplete + PercentageAddition
                                            Status.Panels(2).Text = PercentComplete.ToString & "%"
                                            Status.Refresh()
                                            Progress.Value = PercentComplete
                                        End If
                                    End If
                                End If
                            Next
                            ' The file is closed before FileLen reads its size and the query table
                            ' reads its text.
                            GroupInfoStream.Close()

                            ' An empty file means no major group had nodes, and the import is
                            ' skipped. Otherwise the labels land in column LeftColumnCount from
                            ' row BeginOffset + AdditionalOffset, with names in the next column,
                            ' where the HeaderArray formulas read them.
                            If FileLen(GroupInfoStream.Filename) > 0 Then
                                'Add in the grouping lookup (new group names, at current offset level, unattachedgrouplookup index)

                                With ws.querytables.Add(Connection:="TEXT;" & GroupInfoStream.Filename, Destination:=ws.cells(BeginOffset + AdditionalOffset, LeftColumnCount))
                                    .Name = "Data1"
                                    .FieldNames = True
                                    .RowNumbers = False
                                    .FillAdjacentFormulas = False
                                    .PreserveFormatting = True
                                    .RefreshOnFileOpen = False
                                    .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                    .SavePassword = False
                                    .SaveData = True
                                    .AdjustColumnWidth = False
                                    .RefreshPeriod = 0
                                    .TextFilePromptOnRefresh = False
                                    .TextFilePlatform = Excel.XlPlatform.xlWindows
                                    .TextFileStartRow = 1
                                    .TextFileParseType = Excel.XlTextParsingType.xlDelimited   '1 = Delimited, 2 = FixedWidths
                                    .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                    .TextFileConsecutiveDelimiter = False
                                    .TextFileTabDelimiter = False
                                    .TextFileSemicolonDelimiter = False
                                    .TextFileCommaDelimiter = False
                                    .TextFileSpaceDelimiter = False
                                    .TextFileOtherDelimiter = "|"
                                    .Refresh(BackgroundQuery:=False)
                                End With
                                'Close out the file that we just read in.

                                ws.QueryTables(1).Delete()
                                ' Deletes the group lookup scratch file once its rows are on the
                                ' sheet.
                                Kill(GroupInfoStream.Filename)
                            End If

                            ' Trims LocalGroupList to the PureLookupCount entries written by the
                            ' walk. With none written, ReDim to an upper bound of -1 leaves an
                            ' empty array.
                            ReDim Preserve LocalGroupList(PureLookupCount - 1)

                            If FormOutput Then Progress.Value = 0

                            ' Autofits columns A to D of ws.
                            ws.Columns("A:D").EntireColumn.AutoFit()
                            ' LocalParameterList is left with one slot set to Nothing. Until it is
                            ' refilled, the parameter writer above finds its first entry unset and
                            ' writes no parameter rows.
                            ReDim LocalParameterList(0)

                        End If
                        ' Checkpoint before the parameter lookup rows that follow the group lookup
                        ' rows.
                        GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Lookup Formulas"
                        LogStream.WriteLine(GroupCodeLine)
                        If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                        ' Finally, add in the lookup formula for the parameters and their name formula...

                        CalcFieldAddr = UnattachedGroupLookupOffset + AdditionalOffset
                        ' CalcFieldAddr was fixed just above as the sheet row where the parameter
                        ' rows begin, before the loop advances the offset for each parameter. A
                        ' new GroupInfo scratch name is then found.
                        BLSTextName = TARPScratchDirectory & "\GroupInfo" & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                        FileCounter = 0
                        Do While tAFO.FileExists(BLSTextName)
                            FileCounter = FileCounter + 1
                            BLSTextName = TARPScratchDirectory & "\GroupInfo_" & FileCounter.ToString & tAFO.GetBaseName(LogFile) & ".csv_TARP"
                        Loop
                        GroupInfoStream = New tarpSession.StreamWriterPlus(BLSTextName)

                        ' Parameter lookup rows are built only when parameters exist and
                        ' SourceFormat is not "TARP". LocalParameterList is resized to one name
                        ' per parameter and filled in parameter order.
                        If (tarpParameters.Count > 0) And (SourceFormat <> "TARP") Then
                            ReDim Preserve LocalParameterList(tarpParameters.Count - 1)
                            For i = 0 To (tarpParameters.Count - 1)
                                If i = 0 Then
                                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Making Parameter Node Lookup List"
                                    LogStream.WriteLine(GroupCodeLine)
                                End If
                                LocalParameterList(i) = tarpParameters(i).ParameterName
                                NodeLookupList = ""
                                ' NodesInParameter is joined from index 1, skipping index 0.
                                ' Entries "", "10" and "20" give ",10,20", and dropping the first
                                ' character leaves "10,20".
                                For j = 1 To tarpParameters(i).NodesInParameter.GetUpperBound(0)
                                    NodeLookupList = NodeLookupList & "," & tarpParameters(i).NodesInParameter(j)
                                Next
                                If NodeLookupList <> "" Then NodeLookupList = NodeLookupList.Substring(1)

                                If i = 0 Then
                                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Parameter Lookup Formulas (Not Transposed)"
                                    LogStream.WriteLine(GroupCodeLine)
                                End If

                                ' The label names the parameter type around its node list, for
                                ' example "Difference(10,20)". The sheet formula parses this text,
                                ' so its layout must not change.
                                Select Case tarpParameters(i).ParameterType
                                    Case ParameterTypes.Difference
                                        ParamData = "Difference(" & NodeLookupList & ")"
                                    Case ParameterTypes.MaxGroup
                                        ParamData = "MaxGroup(" & NodeLookupList & ")"
                                    Case ParameterTypes.MaxNodes
                                        ParamData = "MaxNodes(" & NodeLookupList & ")"
                                    Case ParameterTypes.MinGroup
                                        ParamData = "MinGroup(" & NodeLookupList & ")"
                                    Case ParameterTypes.MinNodes
                                        ParamData = "MinNodes(" & NodeLookupList & ")"
                                End Select
                                ' Each line becomes a row at CalcFieldAddr and below: the label in
                                ' column LeftColumnCount and the parameter name in the next
                                ' column.
                                GroupInfoStream.WriteLine(ParamData & "|" & tarpParameters(i).ParameterName)

                                ' Only the first parameter row gets a formula, in column
                                ' LeftColumnCount + 2. For a Difference label such as
                                ' "Difference(10,20)", the comma is at 14 and the length is 17.
                                ' MID(12, 2) gives "10" and MID(15, 17 - 1 - 14) gives "20", and
                                ' the result is the SUMIF of node 10 minus that of node 20 over
                                ' rows 3 to the last node row. Other labels go to tarpParameter
                                ' with the label and the current column.
                                If i = 0 Then
                                    'Place into spreadsheet...
                                    'Here, we must add in some logic to deal with two types of parameters that return with no node values
                                    'Difference(--) and Numeric constants
                                    'Difference must subtract... the others must at least return the constant number...
                                    ws.cells(UnattachedGroupLookupOffset + AdditionalOffset, LeftColumnCount + 2).formular1c1 = "=IF(MID(" & RowChar & ColChar & CStr(LeftColumnCount) & ",1,10)=""Difference""," & "SUMIF(" & RowChar & "3" & ColChar & CStr(LeftColumnCount + 1) & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & CStr(LeftColumnCount + 1) & ",MID(" & RowChar & ColChar & CStr(LeftColumnCount) & ",12,FIND("",""," & RowChar & ColChar & CStr(LeftColumnCount) & ")-12)," & RowChar & "3" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & ")" & " " & "-" & " " & "SUMIF(" & RowChar & "3" & ColChar & CStr(LeftColumnCount + 1) & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & CStr(LeftColumnCount + 1) & ",MID(" & RowChar & ColChar & CStr(LeftColumnCount) & ",FIND("",""," & RowChar & ColChar & CStr(LeftColumnCount) & ")+1,LEN(" & RowChar & ColChar & CStr(LeftColumnCount) & ")-1-FIND("",""," & RowChar & ColChar & CStr(LeftColumnCount) & "))," & RowChar & "3" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "),tarpParameter(" & RowChar & ColChar & CStr(LeftColumnCount) & "," & RowChar & "3" & ColChar & ":" & RowChar & CStr(NoNodeRowsOnSheet + AdditionalOffset) & ColChar & "))"
                                    ' Copies the first parameter formula right across the output
                                    ' timestep columns, from LeftColumnCount + 2 to
                                    ' NoOutputTimeSteps + LeftColumnCount + 1, which is columns 5
                                    ' to 8 for LeftColumnCount 3 and four steps. It is skipped
                                    ' when NoTimesteps is 1.
                                    If NoTimesteps <> 1 Then
                                        ws.Range(ws.Cells(UnattachedGroupLookupOffset + AdditionalOffset, LeftColumnCount + 2).Address & ":" & ws.Cells(UnattachedGroupLookupOffset + AdditionalOffset, NoOutputTimeSteps + LeftColumnCount + 1).Address).Fillright()
                                    End If
                                End If

                                ' Each parameter takes one row, so after the loop the offset
                                ' points just past the last parameter row. The final statistics
                                ' fill-down uses that row.
                                UnattachedGroupLookupOffset = UnattachedGroupLookupOffset + 1
                                If FormOutput Then
                                    If Int((i + 1) / tarpParameters.Count * 100) > (PercentComplete + PercentageAddition) Then
                                        PercentComplete = PercentComplete + PercentageAddition
                                        Status.Panels(2).Text = PercentComplete.ToString & "%"
                                        Status.Refresh()
                                        Progress.Value = PercentComplete
                                    End If
                                End If
                            Next
                            ' Hides the progress state by returning the bar to 0 once all
                            ' parameters are listed.
                            If FormOutput Then Progress.Value = 0
                        Else
                            ' there are no parameters defined, so other datasets do not point to valid parameter ids
                            ReDim LocalParameterList(0)
                        End If

                        GroupInfoStream.Close()

                        ' Same import pattern as the group rows. An empty file (no parameters, or
                        ' SourceFormat "TARP") is not imported.
                        If FileLen(GroupInfoStream.Filename) > 0 Then

                            'Add in the grouping lookup
                            With ws.querytables.Add(Connection:="TEXT;" & GroupInfoStream.Filename, Destination:=ws.cells(CalcFieldAddr, LeftColumnCount))
                                .Name = "Data1"
                                .FieldNames = True
                                .RowNumbers = False
                                .FillAdjacentFormulas = False
                                .PreserveFormatting = True
                                .RefreshOnFileOpen = False
                                .RefreshStyle = Excel.XlCellInsertionMode.xlOverwriteCells
                                .SavePassword = False
                                .SaveData = True
                                .AdjustColumnWidth = False
                                .RefreshPeriod = 0
                                .TextFilePromptOnRefresh = False
                                .TextFilePlatform = Excel.XlPlatform.xlWindows
                                .TextFileStartRow = 1
                                .TextFileParseType = Excel.XlTextParsingType.xlDelimited   '1 = Delimited, 2 = FixedWidths
                                .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                .Refresh(BackgroundQuery:=False)
                            End With

                            ws.QueryTables(1).Delete()
                            ' Deletes the parameter lookup scratch file after the import.
                            Kill(GroupInfoStream.Filename)
                        End If

                    End If
                    ' The statistic formulas on the last node row are copied down over the group
                    ' and parameter rows. With 200 nodes, AdditionalOffset 2 and an offset of 215
                    ' after 14 added rows, rows 202 to 216 are filled.
                    If tarpSession.tarpParameters.Count + DataSetGroups.Count <> 0 And Counter <> 0 Then     ' a small trick to see whether a datasheet has rows for minmaxes
                        GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Extending Min/Avg/Max Formulas for Groups/Parameters"
                        LogStream.WriteLine(GroupCodeLine)

                        ' When no rows were added, the offset still equals NoNodeRowsOnSheet + 1,
                        ' and there is nothing to extend.
                        If Not NoNodeRowsOnSheet = UnattachedGroupLookupOffset - 1 Then
                            ws.range(ws.cells(NoNodeRowsOnSheet + AdditionalOffset, SSColumn + 1).address & ":" & ws.cells(UnattachedGroupLookupOffset - 1 + AdditionalOffset, SSColumn + Counter).address).filldown()
                        End If

                    End If

                    GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Hiding Time Row/Column"
                    LogStream.WriteLine(GroupCodeLine)

                    If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                    ' With column-number headers, row 1 holds the numbered statistic markers and
                    ' is hidden once the sheet is complete.
                    If ColumnNumberHeadersIncluded Then
                        ws.Rows("1:1").EntireRow.Hidden = True
                    End If

                    ' clear the worksheet out
                    ws = Nothing
                    ' DoEvents lets the form process pending events between sheets. A cleared
                    ' IsRunning flag then stops any further sheets.
                    System.Windows.Forms.Application.DoEvents()
                    If Not IsRunning Then Exit For
                Next
                GroupCodeLine = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Sheets Updated for Groups and Formulas"
                LogStream.WriteLine(GroupCodeLine)
                If tarpPreference.DebugDataset Then MsgBox(GroupCodeLine)

                ' Leaves before the handler, so LocalError runs only when an error is raised.
                Exit Sub

' Reached only through On Error. The procedure ends after reporting, and the sheet keeps whatever
' was written before the failure.
LocalError:
                ' Shows, and then logs, the last checkpoint text, the sheet name and the error
                ' description, so the failing stage can be found from either.
                MsgBox("Error occurred in tarpSession.CreateGroupsOnDataSheets" & ControlChars.NewLine & "Last known checkpoint was " & GroupCodeLine & ControlChars.NewLine & " on sheet " & SheetName & ControlChars.NewLine & Err.Description & ControlChars.NewLine & "at line number " & CStr(Err.Erl))
                LogStream.WriteLine("Error occurred in tarpSession.CreateGroupsOnDataSheets" & ControlChars.NewLine & "Last known checkpoint was " & GroupCodeLine & ControlChars.NewLine & " on sheet " & SheetName & ControlChars.NewLine & Err.Description & ControlChars.NewLine & "at line number " & CStr(Err.Erl))
                ' ErrorEncountered tells the caller that this data set was not completed.
                ErrorEncountered = True


            End Sub

        End Class

    End Class

End Class
End Namespace
