' Fills the worksheets of one data set with summary formulas and with group, weighting and
' parameter rows. Each block sheet gets bold italic headers for the steady-state and last-cycle
' timesteps, Min/Avg/Max/TimeMin/TimeMax/Delta formulas filled down the node rows, and left-column
' labels. Except for source parameter G, pipe-delimited scratch files are written one at a time:
' node hierarchy, weights, group values, parameter values, group listing and parameter lookups.
' Each is imported by a text QueryTable at a set cell, then deleted. NodeRowOffset is the shared
' cursor that places each imported block below the nodes, and msg is the checkpoint the error
' handler reports.
Option Strict Off
Option Explicit On

Imports Microsoft.Office.Interop
Imports System.Text.RegularExpressions
Imports System.IO
Imports System.IO.Compression

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' Works on tarpDataSets(DataSetIndex) and its sheets in xlbook, and changes that data set's
    ''' OutputNodeList, OutputNodeIndexes, LocalGroupList and LocalParameterList, plus the HasNodes
    ''' flags of tarpGroups. Status and Progress are written outside the FormOutput checks as well,
    ''' so a call that reaches those steps needs both. LeftColumnCount is the column of the level
    ''' labels and of the Weighting header. The row name sits one column to its right and the first
    ''' output timestep two columns to its right. Runtime errors end in ErrorHandler, which sets
    ''' ErrorEncountered and does not rethrow.
    ''' </summary>
    Public Sub CreateGroupsOnDataSetSheets(ByRef xlbook As Excel.Workbook, ByRef DataSetIndex As Integer, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)

        '''<Summary>Subroutine Which iterates through Data Sheet and adds Group Calculation Formulas when Data set Parameters Dictate
        '''<para>it also does Sub/Sub2/Major/Minor lookups for Nodes and Assigns Node Weights.</para>
        '''</Summary>

        '''<Param name="xlbook">Handle to Workbook Object</Param>
        '''<Param name="DataSetIndex">Index of Dataset to Compare.</Param>

        Dim fso2 As New Common.FSO2

        ' From here any runtime error jumps to ErrorHandler. msg is updated before each major step
        ' so the handler can name the last checkpoint reached.
        On Error GoTo ErrorHandler

        ' RowOffset counts the node rows on the current sheet.
        ' NodeRowOffset is the offset from HeaderRow of the next row below the nodes that group
        ' or parameter data fills.
        Dim p, i, j, k, LastColumn, ColCount, RowOffset, NodeRowOffset As Integer
        Dim msg As String
        ' LogInterval and LogCount drive the percentage display: the bar moves when the computed
        ' percentage passes LogCount + LogInterval. BlockCount and BatchCount count the sheets of
        ' the data set, and BatchCount also picks the sheet-name suffix.
        Dim LogInterval, LogCount, BlockCount, BatchCount, BlockListIndex As Integer
        Dim BatchTextStream As StreamWriterPlus
        Dim QueryTextStream As StreamReaderPlus
        ' Per-output-node hierarchy names, one array per level, filled from the split hierarchy
        ' strings and written out as the pipe-delimited lines of the first scratch file.
        Dim MajorListNormalOutput(), MinorListNormalOutput(), SubListNormalOutput(), Sub2ListNormalOutput(), Sub3ListNormalOutput() As String
        Dim GroupingCriteria, ParamLine As String
        Dim HeaderRow As Integer
        Dim BinarySearchResult As Integer
        Dim FallbackColumn As Byte
        Dim MappingArray() As String
        Dim tempString As String
        Dim templateColCount As Integer
        Dim ColumnLimit As Integer
        Dim AdditionalOffset As Integer
        ' Late-bound worksheet. Option Strict Off lets Cells, Range, QueryTables and FillDown be
        ' called on it without the interop types.
        Dim xlsheet As Object
        Dim bufferedGroupCount As Integer
        Dim BufferedLineCount As Integer
        Dim DatasetGroupFileName As String
        Dim DatasetGroupListing As StreamWriterPlus
        ' Byte suffix counter for unique scratch file names. Past 255 the conversion back to Byte
        ' overflows, and the error handler takes over.
        Dim QueryFilenameLoopCount As Byte
        Dim RowLimit, U, V As Integer
        ' LastNodeRow saves NodeRowOffset before the group and parameter value rows are imported.
        ' FirstNodeRow marks where the hierarchy listing starts, and NodeStartRow is the sheet row
        ' of the parameter lookup listing.
        Dim LastNodeRow, FirstNodeRow, NodeStartRow As Integer
        Dim NameRowIndex As Integer
        Dim HACK As Boolean
        Dim Group1ColFull, Group2ColFull, Group3ColFull, Group4ColFull, Group5ColFull As String
        Dim NodeListFull, NodeStartRowTemp, tempTimeInterval, Group1ActiveCondition As String
        ' Loop indices for the nested Major, Minor, Sub, Sub2 and Sub3 walk over tarpGroups. Each
        ' runs from 1 to Count and reads index minus 1.
        Dim MinorIndex, SubIndex, Sub2Index, Sub3Index As Integer
        Dim CurrentDataSet As tarpDataSetCollection.tarpDataSet

        'Specifies the interval length to output to Status Bar
        LogInterval = 2

        ' A data set with no output nodes leaves its sheets untouched and writes no log line.
        If tarpDataSets(DataSetIndex).NoOutputNodes = 0 Then
            Exit Sub
        End If

        LogCount = 0

        ' Timestamped checkpoint. Each step writes msg to LogStream and, when DebugDataset is on,
        ' shows it in a message box that waits for the user before work continues.
        msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ":Beginning Add of Groups to DataSets"
        LogStream.WriteLine(msg)
        If tarpPreference.DebugDataset Then MsgBox(msg)

        'if user wants to view output should feed the Status and Progress variables
        If FormOutput Then
            ' Panels(0) takes the step name and Panels(2) the percentage in every phase below.
            ' Both are cleared here and the bar is reset to 0.
            Status.Panels(0).Text = ""
            Status.Panels(2).Text = ""
            Progress.Visible = True
            Progress.Value = 0
        End If

        'If Include Column Numbers is selected than start on the second row instead of the first
        HeaderRow = IIf(ColumnNumberHeadersIncluded, 2, 1)

        Dim MajorGroupCount As Byte = 0
        ' MajorGroupCount is 1, so LeftColumnCount - MajorGroupCount counts the label columns left
        ' for levels below Major. Example: the default LeftColumnCount 3 gives 2, which passes the
        ' > 1 test for Minor rows but not the > 2 test for Sub rows.
        MajorGroupCount = 1

        ' ColCount is set to 5 and not changed below, so each Select Case on it takes the
        ' five-field form and the weights are imported to column 6.
        ColCount = 5

        i = DataSetIndex
        ' CurrentDataSet holds the data set so the error handler can name its sheet, and so inner
        ' With blocks on other objects can still reach the data set's members.
        CurrentDataSet = tarpDataSets(i)
        With CurrentDataSet

            ' An empty group list (upper bound -1) becomes one Nothing entry. The later test on
            ' LocalGroupList(0) can then run without an index error, and because that entry is not
            ' set, group output is skipped for this data set.
            If .LocalGroupList.GetUpperBound(0) < 0 Then
                ReDim .LocalGroupList(0)
                .LocalGroupList(0) = Nothing
            End If

            ' One slot per output node, filled with 0..n so each node's original position is
            ' recorded before OutputNodeList is sorted for the weighting search.
            ReDim .OutputNodeIndexes(.OutputNodeList.GetUpperBound(0))

            Status.Panels(0).Text = "Storing Original Node Indexes"
            Status.Panels(2).Text = ""
            For k = 0 To .OutputNodeIndexes.GetUpperBound(0)
                .OutputNodeIndexes(k) = k
            Next

            'First remove the leading "-" from the node ids
            Status.Panels(0).Text = "Identifying Node Types"
            Status.Panels(2).Text = ""
            For k = 0 To .OutputNodeList.GetUpperBound(0)
                ' Only one leading dash is removed, e.g. "-1024" becomes "1024" and "--5" becomes
                ' "-5". An empty id makes Substring(0, 1) throw, which ends in ErrorHandler.
                If .OutputNodeList(k).Substring(0, 1) = "-" Then
                    .OutputNodeList(k) = .OutputNodeList(k).Substring(1)
                End If
            Next

            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Groups to DataSets " + .SheetName
            LogStream.WriteLine(msg)
            If tarpPreference.DebugDataset Then
                MsgBox(msg)
            End If

            If FormOutput Then
                Status.Panels(0).Text = (.SheetName + ":Formatting DataSets")
                Status.Panels(2).Text = ""
            End If

            ' One more than the node count: 200 entries in NodeList give 201, the node rows plus
            ' the header. The block count below is derived from this value.
            templateColCount = .NodeList.GetUpperBound(0) + 2
            'For Excel 2007 and above increase Row limit
            If CSng(xlbook.Application.Version.ToString().Trim()) >= 12 And templateColCount > 65534 Then
                RowLimit = 655358
            Else
                RowLimit = 65534
            End If
            ' AdditionalFiles.NoNodes can raise the count so the blocks also cover the nodes
            ' listed there. NoNodes + 1 is taken so the header row is included.
            If AdditionalFiles.NoNodes > templateColCount Then
                templateColCount = AdditionalFiles.NoNodes + 1
            End If

            ' This is the first row below the node rows, as an offset from HeaderRow. Example:
            ' 200 output nodes give 201, so with HeaderRow 2 the first group row is sheet row
            ' 203.
            NodeRowOffset = ((.NoOutputNodes + 1) Mod RowLimit)
            bufferedGroupCount = 0
            BatchCount = 0
            'additional blocks are required if there are more entries than rows on a sheet
            'additional sheets are suffixed by the block number
            BlockCount = CInt(Fix(templateColCount / RowLimit)) + CInt(IIf(templateColCount Mod RowLimit <> 0, 1, 0))
            For BlockListIndex = 0 To BlockCount - 1
                BatchCount += 1
                'the name of the first sheet has no suffix
                'and the names of the subsequent batches are suffixed 2,3,4,5...
                xlsheet = xlbook.Worksheets(.SheetName + IIf(BatchCount = 1, "", BatchCount).ToString())
                ' Selecting activates the block's sheet before its cells, ranges and queries are
                ' written.
                xlsheet.select()

                ' Node rows on this sheet: the remainder for the last block and RowLimit for
                ' earlier ones. Example: 70000 nodes with RowLimit 65534 give 65534 rows on the
                ' first sheet and 4466 on the second.
                RowOffset = (.NoOutputNodes Mod RowLimit)
                'RowLimit is number of rows possible before new tab is created
                If BlockCount > 1 And Not BatchCount = BlockCount Then
                    RowOffset = RowLimit
                End If

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Highlighting Steady-State and Last Orbit"
                LogStream.WriteLine(msg)
                If tarpPreference.DebugDataset Then
                    MsgBox(msg)
                End If

                'Highlight the Steady-State time step as well as the time steps of the last cycle
                LastColumn = LeftColumnCount + 1
                ' U and V become the first and last columns of the last cycle, with the
                ' steady-state column excluded. The steady-state column is only made bold and
                ' italic. LastColumn moves forward only for output timesteps, so after the loop it is
                ' the column of the last output timestep. The first output timestep sits at
                ' LeftColumnCount + 2, and LeftColumnCount + 1 holds the row name.
                ' OutputTimeStepsBool must hold at least NoTimesteps entries.
                U = -1
                V = -1
                ' Worked example: LeftColumnCount 3, five timesteps all output, SSIndex 0, last
                ' cycle 3 to 4. Column 5 is made bold as the steady state, and columns 8 and 9 for
                ' the cycle, so U is 8, V is 9 and LastColumn ends at 9. A non-output step inside
                ' the cycle does not move LastColumn, so the previous output column's cell is
                ' formatted again.
                For k = 0 To .NoTimesteps - 1
                    If .OutputTimeStepsBool(k) Then LastColumn = LastColumn + 1
                    If k = .SSIndex OrElse (k >= .LastCycleStart AndAlso k <= .LastCycleEnd) Then
                        xlsheet.Cells(HeaderRow, LastColumn).Font.Italic = True
                        xlsheet.Cells(HeaderRow, LastColumn).Font.Bold = True
                        If U = -1 Then If Not k = .SSIndex Then U = LastColumn
                        If Not k = .SSIndex Then V = LastColumn
                    End If
                Next

                'End Highlighting Steady State and Last Orbit
                '
                'Begin Formula calculation

                If CSng(xlbook.Application.Version.ToString().Trim()) >= 12 Then
                    ColumnLimit = 16384
                Else
                    ColumnLimit = 256
                End If

                ' The summary block may not run past the column limit: 16384 columns for version
                ' 12 and above, 256 otherwise. When it would, LastColumn is pulled back so the last
                ' summary column lands on the limit, and those summary columns overwrite the
                ' timestep columns beyond LastColumn. Example: six summaries enabled with the 16384
                ' limit give LastColumn 16378 and summaries in 16379 to 16384. V is clamped to the
                ' new LastColumn.
                If ((LastColumn + IIf(.IncludeMin, 1, 0) + IIf(.IncludeAvg, 1, 0) + IIf(.IncludeMax, 1, 0) + IIf(.IncludeTimeMin, 1, 0) + IIf(.IncludeTimeMax, 1, 0) + IIf(.IncludeDelta, 1, 0)) > ColumnLimit) Then
                    LastColumn = ColumnLimit - (IIf(.IncludeMin, 1, 0) + IIf(.IncludeAvg, 1, 0) + IIf(.IncludeMax, 1, 0) + IIf(.IncludeTimeMin, 1, 0) + IIf(.IncludeTimeMax, 1, 0) + IIf(.IncludeDelta, 1, 0))
                    If V > LastColumn Then V = LastColumn
                End If

                ' When no last-cycle column was found, both branches set U and V to LastColumn, so
                ' the summaries cover only the final output column.
                If (U = -1 And V = -1) Then
                    If Not .SourceParameter = "G" Then
                        U = LastColumn
                        V = LastColumn
                    Else
                        U = LastColumn
                        V = LastColumn
                    End If
                End If

                'Sets up initial Group column cells values
                If FormOutput Then
                    Status.Panels(0).Text = (.SheetName + "Formatting DataSets:Min/Avg/Max")
                    Status.Panels(2).Text = ""
                End If

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Min, Max, Avg Formulas"
                LogStream.WriteLine(msg)
                If tarpPreference.DebugDataset Then
                    MsgBox(msg)
                End If

                ' ColCount is fixed at 5, so FallbackColumn is 8 and the zero-ColCount step
                ' never adds to it. When the first cycle cell of a row is blank, the Min, Avg, Max
                ' and Delta formulas return column 8 of the same row instead. As a Byte it cannot
                ' exceed 255.
                FallbackColumn = ColCount + 2
                FallbackColumn = FallbackColumn + 1
                If ColCount = 0 Then FallbackColumn = FallbackColumn + 1
                ' U is set only together with V, and the fallback above fills both when neither
                ' was found, so the summary columns are written here.
                If U <> -1 And V <> -1 Then
                    ' AdditionalOffset counts the summary columns placed right of LastColumn in
                    ' the fixed order Min, Avg, Max, TimeMin, TimeMax, Delta. Disabled summaries
                    ' take no column: Min and Max alone land at LastColumn + 1 and LastColumn + 2.
                    AdditionalOffset = 0

                    'if the options are selected by user then add appropriate columns for minimum, maximum and average as well as
                    'time of min, time of max and delta
                    If .IncludeMin Then
                        AdditionalOffset = AdditionalOffset + 1
                        ' These range checks only log. The header and formula are written whatever
                        ' the result.
                        If LastColumn + AdditionalOffset > 65536 Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If HeaderRow + 1 > ColumnLimit Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeMin Error:: AdditionalOffset+1 > " + CStr(ColumnLimit) + " For Non-Transposed Data")

                        ' The column-number row shows the sheet column of the summary: with
                        ' LastColumn 9 and Min as the first summary it reads "(10) Min".
                        If ColumnNumberHeadersIncluded Then xlsheet.Cells(HeaderRow - 1, LastColumn + AdditionalOffset).value2 = "(" + CStr(LastColumn + AdditionalOffset) + ") Min"

                        With xlsheet.Cells(HeaderRow, LastColumn + AdditionalOffset)
                            .value2 = "Min"
                        End With
                        'when using formular1c1 there should be no "$" symbols in the formula text
                        xlsheet.Cells(HeaderRow + 1, LastColumn + AdditionalOffset).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MIN(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & "))"

                        LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Added Min Data")
                    End If
                    If .IncludeAvg Then
                        AdditionalOffset = AdditionalOffset + 1
                        If LastColumn + AdditionalOffset > 65536 Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeAvg Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If HeaderRow + 1 > ColumnLimit Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeAvg Error:: AdditionalOffset+1 > " + CStr(ColumnLimit) + " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then xlsheet.Cells(HeaderRow - 1, LastColumn + AdditionalOffset).value2 = "(" + CStr(LastColumn + AdditionalOffset) + ") Avg"
                        With xlsheet.Cells(HeaderRow, LastColumn + AdditionalOffset)
                            .value2 = "Avg"
                        End With
                        ' Same structure as Min, with AVERAGE over the cycle columns. Blank cells
                        ' inside the range are ignored by AVERAGE, while a blank first cell
                        ' switches the result to FallbackColumn.
                        xlsheet.Cells(HeaderRow + 1, LastColumn + AdditionalOffset).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & ColChar & FallbackColumn.ToString & ",AVERAGE(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & "))"
                        LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Added Avg Data")
                    End If
                    If .IncludeMax Then
                        AdditionalOffset = AdditionalOffset + 1
                        If LastColumn + AdditionalOffset > 65536 Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If HeaderRow + 1 > ColumnLimit Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeMax Error:: AdditionalOffset+1 > " + CStr(ColumnLimit) + " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then xlsheet.Cells(HeaderRow - 1, LastColumn + AdditionalOffset).value2 = "(" + CStr(LastColumn + AdditionalOffset) + ") Max"
                        With xlsheet.Cells(HeaderRow, LastColumn + AdditionalOffset)
                            .value2 = "Max"
                        End With
                        ' Max mirrors Min with MAX. Each enabled summary moves the next one right
                        ' by one column through AdditionalOffset.
                        xlsheet.Cells(HeaderRow + 1, LastColumn + AdditionalOffset).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MAX(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & "))"
                        LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Added Max Data")
                    End If
                    If .IncludeTimeMin Then
                        AdditionalOffset = AdditionalOffset + 1
                        If LastColumn + AdditionalOffset > 65536 Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeTimeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If HeaderRow + 1 > ColumnLimit Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeTimeMin Error:: AdditionalOffset+1 > " + CStr(ColumnLimit) + " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then xlsheet.Cells(HeaderRow - 1, LastColumn + AdditionalOffset).value2 = "(" + CStr(LastColumn + AdditionalOffset) + ") TimeMin"
                        With xlsheet.Cells(HeaderRow, LastColumn + AdditionalOffset)
                            .value2 = "TimeMin"
                        End With
                        ' A blank first-cycle cell returns row 2, column FallbackColumn.
                        ' Otherwise the formula returns the header-row cell above the first column
                        ' holding the minimum. MATCH with 0 finds the earliest of equal values, so
                        ' ties report the earliest time.
                        xlsheet.Cells(HeaderRow + 1, LastColumn + AdditionalOffset).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & "2" & ColChar & FallbackColumn.ToString & ",INDEX(" & RowChar & CStr(HeaderRow) & ColChar & CStr(U) & ":" & RowChar & CStr(HeaderRow) & ColChar & CStr(V) & ",MATCH(MIN(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & ")," & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & ",0)))"
                        LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Added TimeMin Data")
                    End If
                    If .IncludeTimeMax Then
                        AdditionalOffset = AdditionalOffset + 1
                        If LastColumn + AdditionalOffset > 65536 Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If HeaderRow + 1 > ColumnLimit Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeTimeMax Error:: AdditionalOffset+1 > " + CStr(ColumnLimit) + " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then xlsheet.Cells(HeaderRow - 1, LastColumn + AdditionalOffset).value2 = "(" + CStr(LastColumn + AdditionalOffset) + ") TimeMax"
                        With xlsheet.Cells(HeaderRow, LastColumn + AdditionalOffset)
                            .value2 = "TimeMax"
                        End With
                        ' TimeMax uses MAX inside the MATCH. Like TimeMin, its blank-cell case
                        ' returns row 2 of FallbackColumn, an absolute row, not the current row.
                        xlsheet.Cells(HeaderRow + 1, LastColumn + AdditionalOffset).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & "2" & ColChar & FallbackColumn.ToString & ",INDEX(" & RowChar & CStr(HeaderRow) & ColChar & CStr(U) & ":" & RowChar & CStr(HeaderRow) & ColChar & CStr(V) & ",MATCH(MAX(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & ")," & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & ",0)))"
                        LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Added TimeMax Data")
                    End If
                    If .IncludeDelta Then
                        AdditionalOffset = AdditionalOffset + 1
                        If LastColumn + AdditionalOffset > 65536 Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If HeaderRow + 1 > ColumnLimit Then LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") + ": IncludeTimeMax Error:: AdditionalOffset+1 > " + CStr(ColumnLimit) + " For Non-Transposed Data")
                        If ColumnNumberHeadersIncluded Then xlsheet.Cells(HeaderRow - 1, LastColumn + AdditionalOffset).value2 = "(" + CStr(LastColumn + AdditionalOffset) + ") Delta"
                        With xlsheet.Cells(HeaderRow, LastColumn + AdditionalOffset)
                            .value2 = "Delta"
                        End With
                        ' Delta is MAX minus MIN over the cycle columns. Example: values 3, 7 and
                        ' 5 give 4. When the first cycle cell is blank, both halves return the
                        ' FallbackColumn value, so a numeric fallback gives 0.
                        xlsheet.Cells(HeaderRow + 1, LastColumn + AdditionalOffset).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MAX(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & ")) - IF(ISBLANK(" & RowChar & ColChar & CStr(U) & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MIN(" & RowChar & ColChar & CStr(U) & ":" & RowChar & ColChar & CStr(V) & "))"
                        LogStream.WriteLine("Added Delta Data")
                    End If

                    ' AdditionalOffset 0 means no summary column was enabled, and nothing is
                    ' filled.
                    If AdditionalOffset <> 0 Then
                        If Not RowOffset = 1 Then
                            ' Formulas are written only on the first node row and then filled down
                            ' to the last node row on this sheet. Example: HeaderRow 2 and
                            ' RowOffset 200 give rows 3 to 202. With a single node the formula is
                            ' already on the only row.
                            xlsheet.range(xlsheet.Cells(HeaderRow + 1, LastColumn + 1).address & ":" & xlsheet.Cells(RowOffset + HeaderRow, LastColumn + AdditionalOffset).address).filldown()
                        End If
                    End If
                End If

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Group Headers"
                LogStream.WriteLine(msg)

                If tarpPreference.DebugDataset Then
                    MsgBox(msg)
                End If

                ' The labels depend on LeftColumnCount. With 3, columns 1 and 2 read MajorGroup
                ' and MinorGroup and column 3 is set to Weighting. With 4, SubGroup goes to column
                ' 3 and Weighting to column 4.
                xlsheet.Cells(HeaderRow, 1) = "MajorGroup"
                If LeftColumnCount > 2 Then xlsheet.Cells(HeaderRow, 2) = "MinorGroup"
                If LeftColumnCount > 3 Then xlsheet.Cells(HeaderRow, 3) = "SubGroup"
                If LeftColumnCount > 4 Then xlsheet.Cells(HeaderRow, 4) = "Sub2Group"
                If LeftColumnCount > 5 Then xlsheet.Cells(HeaderRow, 5) = "Sub3Group"
                xlsheet.cells(HeaderRow, LeftColumnCount) = "Weighting"
                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Setting Status Panel"
                LogStream.WriteLine(msg)
                If FormOutput Then
                    Status.Panels(0).Text = (.SheetName + "Formatting DataSets:Group Lookups")
                    Status.Panels(2).Text = ""
                    Progress.Visible = True
                    Progress.Value = 0
                End If

                ' The Count test passes for any count that is not negative, so the deciding test
                ' is the source parameter: data sets with SourceParameter G get no group,
                ' weighting or parameter rows.
                If tarpGroups.Count >= 0 And Not .SourceParameter = "G" Then

                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated"
                    LogStream.WriteLine(msg)

                    ' NodeRowOffset is saved here and restored after the parameter values are
                    ' imported, so the group listing for T, Q and C sources starts at the same
                    ' first row below the nodes.
                    LastNodeRow = NodeRowOffset
                    HACK = False

                    If Not IsNothing(.LocalGroupList) Then
                        ' Group output runs when the list has more than one entry or a set first
                        ' entry. The Nothing placeholder made at the start of the method does not
                        ' pass.
                        If .LocalGroupList.GetUpperBound(0) > 0 OrElse Not IsNothing(.LocalGroupList(0)) Then

                            ' These arrays are sized by NodeList but indexed by OutputNodeList
                            ' position, so the output list must not be longer than NodeList. Nodes
                            ' without a hierarchy match keep Nothing entries.
                            ReDim MajorListNormalOutput(.NodeList.GetUpperBound(0))
                            ReDim MinorListNormalOutput(.NodeList.GetUpperBound(0))
                            ReDim SubListNormalOutput(.NodeList.GetUpperBound(0))
                            ReDim Sub2ListNormalOutput(.NodeList.GetUpperBound(0))
                            ReDim Sub3ListNormalOutput(.NodeList.GetUpperBound(0))

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Adding Group Definition File"
                            LogStream.WriteLine(msg)

                            ' Scratch names are made unique by trying numbered forms. If
                            ' GroupParamData plus the log base name exists, GroupParamData_1, then
                            ' _2 and so on are tried. Each scratch file is deleted after its
                            ' import, so the plain name is normally free again for the next one.
                            DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData" + fso2.GetBaseName(LogFile) + ".csv_TARP"
                            QueryFilenameLoopCount = 0
                            Do While fso2.FileExists(DatasetGroupFileName)
                                QueryFilenameLoopCount = QueryFilenameLoopCount + 1
                                DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData_" + QueryFilenameLoopCount.ToString + fso2.GetBaseName(LogFile) + ".csv_TARP"
                            Loop

                            DatasetGroupListing = OpenStreamWriter(DatasetGroupFileName, True, True, True)

                            ' A failed open only shows a message. The WriteLine that follows then
                            ' raises an error that reaches ErrorHandler.
                            If IsNothing(DatasetGroupListing) Then
                                MsgBox("Error opening TextStream for:" + ControlChars.NewLine + DatasetGroupFileName)
                            End If
                            ' This header line becomes row 2 of the sheet, since the query below
                            ' starts at cell (2, 1). The node lines follow it, so output node k
                            ' lands on sheet row k + 3.
                            Select Case ColCount
                                Case Is = 5
                                    DatasetGroupListing.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group|Sub3Group")
                                Case Is = 4
                                    DatasetGroupListing.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group")
                                Case Is = 3
                                    DatasetGroupListing.WriteLine("MajorGroup|MinorGroup|SubGroup")
                                Case Is = 2
                                    DatasetGroupListing.WriteLine("MajorGroup|MinorGroup")
                                Case Is = 1
                                    DatasetGroupListing.WriteLine("MajorGroup")
                            End Select

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Looping through Group Definitions"
                            LogStream.WriteLine(msg)

                            ' The hierarchy lookup list is built from the groups of this data set, which
                            ' tarpGroups holds for this call.
                            MakeNodeGroupHierarchyList(FormOutput, Status, Progress)

                            If FormOutput Then
                                Progress.Value = 0
                                Status.Panels(2).Text = ""
                            End If

                            'Percentage incrementation detection variables
                            LogInterval = 1
                            LogCount = 0

                            Status.Panels(0).Text = (.SheetName + ":Assigning Groups to DataSet Nodes")

                            For k = 0 To .OutputNodeList.GetUpperBound(0)
                                If FormOutput Then
                                    'Int() occurs before Percentage Calculation
                                    If Int(k / .OutputNodeList.GetUpperBound(0) * 100.0#) > LogCount + LogInterval Then
                                        LogCount = LogCount + LogInterval
                                        Progress.Value = LogCount
                                        Status.Panels(2).Text = LogCount.ToString + "%"
                                    End If
                                End If

                                ' Every dash is removed before the search, not only the leading
                                ' one, so "A-1" is looked up as "A1". A result of -1 marks no
                                ' match.
                                BinarySearchResult = Common.BinarySearch(.OutputNodeList(k).Replace("-", ""), HierarchyNodeList, CompareOptions.LongThenString, -1, 0, -1)
                                ' A -1 result is checked against the first entry and becomes 0 on
                                ' an exact match. Reading HierarchyNodeList(0) needs the list to
                                ' hold at least one entry.
                                If BinarySearchResult = -1 And .OutputNodeList(k).Replace("-", "") = HierarchyNodeList(0) Then
                                    'special case of the first element of the search list
                                    BinarySearchResult = 0
                                End If
                                If Not BinarySearchResult = -1 Then
                                    'exact match may not locate the first of several equal elements in the list
                                    While (BinarySearchResult > 0 AndAlso HierarchyNodeList(BinarySearchResult) = HierarchyNodeList(BinarySearchResult - 1))
                                        BinarySearchResult = BinarySearchResult - 1
                                    End While
                                    ' The hierarchy string needs at least five pipe-separated
                                    ' fields, such as "A|B|C|D|E". Fewer fields raise an index
                                    ' error that ErrorHandler handles.
                                    MappingArray = HierarchyNodeHierarchy(BinarySearchResult).Split("|"c)
                                    MajorListNormalOutput(k) = MappingArray(0)
                                    MinorListNormalOutput(k) = MappingArray(1)
                                    SubListNormalOutput(k) = MappingArray(2)
                                    Sub2ListNormalOutput(k) = MappingArray(3)
                                    Sub3ListNormalOutput(k) = MappingArray(4)
                                End If

                                ' An unmatched node writes "||||", four empty fields, because
                                ' Nothing joined with "|" yields "|". This keeps one line per
                                ' node, so the line count stays aligned with the node rows.
                                Select Case ColCount
                                    Case Is = 5
                                        DatasetGroupListing.WriteLine(MajorListNormalOutput(k) + "|" + MinorListNormalOutput(k) + "|" + SubListNormalOutput(k) + "|" + Sub2ListNormalOutput(k) + "|" + Sub3ListNormalOutput(k))
                                    Case Is = 4
                                        DatasetGroupListing.WriteLine(MajorListNormalOutput(k) + "|" + MinorListNormalOutput(k) + "|" + SubListNormalOutput(k) + "|" + Sub2ListNormalOutput(k))
                                    Case Is = 3
                                        DatasetGroupListing.WriteLine(MajorListNormalOutput(k) + "|" + MinorListNormalOutput(k) + "|" + SubListNormalOutput(k))
                                    Case Is = 2
                                        DatasetGroupListing.WriteLine(MajorListNormalOutput(k) + "|" + MinorListNormalOutput(k))
                                    Case Is = 1
                                        DatasetGroupListing.WriteLine(MajorListNormalOutput(k) & "")
                                End Select
                            Next

                            If FormOutput Then
                                Progress.Value = 0
                                Status.Panels(2).Text = ""
                            End If

                            ' Closed before the import so that Excel reads the complete file.
                            DatasetGroupListing.Close()

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Importing Group Definitions Query"
                            Status.Panels(0).Text = (.SheetName + ":Importing Group Values into Excel")
                            LogStream.WriteLine(msg)

                            ' The text query reads the file into the sheet from (2, 1),
                            ' overwriting existing cells rather than inserting rows. Only the pipe
                            ' is a delimiter and consecutive delimiters are not merged, so empty
                            ' fields stay as empty cells and the columns line up. Refresh with
                            ' BackgroundQuery False waits for the data before the query is
                            ' deleted.
                            With xlsheet.querytables.Add(Connection:="TEXT;" + DatasetGroupFileName, Destination:=xlsheet.cells(2, 1))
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
                                .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                .Refresh(BackgroundQuery:=False)
                            End With
                            ' Deleting QueryTables(1) removes the query definition and keeps the
                            ' imported values. This relies on no other query being on the sheet.
                            xlsheet.QueryTables(1).Delete()
                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Deleted Group Definitions Query"
                            LogStream.WriteLine(msg)

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Replacing Illegal #NAME?s"
                            LogStream.WriteLine(msg)

                            'Remove Illegal #NAME? values that will likely occur in group assignment
                            Status.Panels(0).Text = (.SheetName + ":Cleaning up any illegal #NAME?s")
                            With xlbook.Worksheets(.SheetName)
                                If HACK Then
                                    QueryTextStream = New StreamReaderPlus(DatasetGroupFileName)
                                    tempString = QueryTextStream.ReadLine()
                                    NameRowIndex = 2
                                    Do
                                        tempString = QueryTextStream.ReadLine()
                                        NameRowIndex = NameRowIndex + 1
                                        If IsNothing(tempString) Then Exit Do
                                        If tempString Like "*|[+-]*" Then
                                            For k = 1 To ColCount
                                                If .cells(NameRowIndex, k).text = "#NAME?" Then
                                                    .cells(NameRowIndex, k).value = "'" & .cells(NameRowIndex, k).formula.substring(1)
                                                End If
                                            Next
                                        End If
                                    Loop
                                    QueryTextStream.Close()
                                End If
                            End With

                            ' Kill removes the scratch file so that the name search for the next
                            ' file starts free.
                            Kill(DatasetGroupFileName)

                            Status.Panels(0).Text = (.SheetName + ":Generating Weighting Factors")

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Defining Node Weighting File"
                            LogStream.WriteLine(msg)

                            DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData" + fso2.GetBaseName(LogFile) + ".csv_TARP"
                            QueryFilenameLoopCount = 0
                            Do While fso2.FileExists(DatasetGroupFileName)
                                QueryFilenameLoopCount = QueryFilenameLoopCount + 1
                                DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData_" + QueryFilenameLoopCount.ToString + fso2.GetBaseName(LogFile) + ".csv_TARP"
                            Loop

                            DatasetGroupListing = OpenStreamWriter(DatasetGroupFileName, True, True, True)

                            If IsNothing(DatasetGroupListing) Then
                                MsgBox("Error opening TextStream for:" + ControlChars.NewLine + DatasetGroupFileName)
                            End If
                            ' The header line is the first imported row. The values start on the
                            ' row below it, aligned with the first node row when HeaderRow is
                            ' 2.
                            DatasetGroupListing.WriteLine("Weighting")

                            'sort the output nodes before searching them
                            Common.QuickSort(.OutputNodeList, 0, .OutputNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, .OutputNodeIndexes, Nothing, Nothing, Nothing, -1, False, "tarpObjects.CreateGroupsOnDataSetSheets", False)

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Looping through Weightings"
                            LogStream.WriteLine(msg)

                            LogCount = 0
                            ' Progress and Status are reset here without a FormOutput check.
                            Progress.Value = LogCount
                            Status.Panels(2).Text = LogCount.ToString + "%"

                            ' Walks NodeList, not the output list, so the weight lines come in
                            ' NodeList order. A line is written for each entry found in
                            ' OutputNodeList, either as is or with its first character removed:
                            ' "-1024" is also tried as "1024". Or evaluates both searches, so an
                            ' empty entry makes Substring(1) throw.
                            For k = 0 To .NodeList.GetUpperBound(0)
                                If FormOutput Then
                                    'Int() occurs before Percentage Calculation
                                    If Int(k / .NodeList.GetUpperBound(0) * 100.0#) > LogCount + LogInterval Then
                                        LogCount = LogCount + LogInterval
                                        Progress.Value = LogCount
                                        Status.Panels(2).Text = LogCount.ToString + "%"
                                    End If
                                End If

                                If Not Common.BinarySearch(.NodeList(k), .OutputNodeList, CompareOptions.LongThenString, -1, 0, -1) = -1 Or _
                                    Not Common.BinarySearch(.NodeList(k).Substring(1), .OutputNodeList, CompareOptions.LongThenString, -1, 0, -1) = -1 Then
                                    ' A first weighting entry of "*" gives every written node the
                                    ' weight 1.0.
                                    If AdditionalFiles.WeightingNodes(0) = "*" Then
                                        DatasetGroupListing.WriteLine("1.0")
                                    Else
                                        ' Otherwise the dash-free id is searched in
                                        ' WeightingNodes, which must be in LongThenString order.
                                        ' WeightingValues is read at the same index, so the two
                                        ' arrays are parallel. A node that is not listed gets 0.0.
                                        BinarySearchResult = Common.BinarySearch(.NodeList(k).Replace("-", ""), AdditionalFiles.WeightingNodes, CompareOptions.LongThenString, -1, 0, -1)
                                        If BinarySearchResult = -1 Then
                                            DatasetGroupListing.WriteLine("0.0")
                                        Else
                                            DatasetGroupListing.WriteLine(AdditionalFiles.WeightingValues(BinarySearchResult))
                                        End If
                                    End If
                                End If
                            Next

                            LogCount = 0
                            Progress.Value = LogCount
                            Status.Panels(2).Text = ""
                            DatasetGroupListing.Close()

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Importing Weighting Query"
                            LogStream.WriteLine(msg)

                            Status.Panels(0).Text = (.SheetName + ":Importing Weighting Factors into Excel")

                            ' With ColCount 5, the Weighting header goes to row 2, column 6, and
                            ' the weights go below it.
                            With xlsheet.querytables.Add(Connection:="TEXT;" + DatasetGroupFileName, Destination:=xlsheet.cells(2, ColCount + 1))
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
                                .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                .Refresh(BackgroundQuery:=False)
                            End With
                            xlsheet.QueryTables(1).Delete()
                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Deleting Weighting Query"
                            LogStream.WriteLine(msg)

                            Kill(DatasetGroupFileName)

                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Defining Group Names/Values File"
                            LogStream.WriteLine(msg)

                            DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData" + fso2.GetBaseName(LogFile) + ".csv_TARP"
                            QueryFilenameLoopCount = 0
                            Do While fso2.FileExists(DatasetGroupFileName)
                                QueryFilenameLoopCount = QueryFilenameLoopCount + 1
                                DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData_" + QueryFilenameLoopCount.ToString + fso2.GetBaseName(LogFile) + ".csv_TARP"
                            Loop

                            DatasetGroupListing = OpenStreamWriter(DatasetGroupFileName, True, True, True)

                            If IsNothing(DatasetGroupListing) Then
                                MsgBox("Error opening TextStream for:" + ControlChars.NewLine + DatasetGroupFileName)
                            End If

                            BufferedLineCount = 0
                            msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Looping for Group Names/Values File"
                            LogStream.WriteLine(msg)
                            Status.Panels(0).Text = (.SheetName + ":Generating Nodal Group Assignments")
                            ' Each group becomes one line of the form level, indented name,
                            ' values. Example: a level 2 group "EAST" with three output timesteps
                            ' gives "Sub|    EAST|1.5|2|3", the four spaces being twice the level.
                            ' Groups with level + 1 above ColCount, i.e. level 5 and above, are
                            ' skipped.
                            For k = 0 To .LocalGroupList.GetUpperBound(0)
                                GroupingCriteria = ""
                                Select Case .LocalGroupLevel(k) + 1
                                    Case Is > ColCount
                                    Case Else
                                        Select Case .LocalGroupLevel(k)
                                            Case Is = 0
                                                GroupingCriteria = "Major"
                                            Case Is = 1
                                                GroupingCriteria = "Minor"
                                            Case Is = 2
                                                GroupingCriteria = "Sub"
                                            Case Is = 3
                                                GroupingCriteria = "Sub2"
                                            Case Is = 4
                                                GroupingCriteria = "Sub3"
                                        End Select
                                        GroupingCriteria = GroupingCriteria + "|" + Space(2 * .LocalGroupLevel(k)) + .LocalGroupList(k)
                                        ' Columns 0 through the second-to-last of LocalGroupData
                                        ' are read, and only those marked in OutputTimeStepsBool,
                                        ' so the value count matches the output timestep columns.
                                        For p = 0 To .LocalGroupData.GetUpperBound(1) - 1
                                            If .OutputTimeStepsBool(p) Then
                                                GroupingCriteria = GroupingCriteria + "|" + CStr(.LocalGroupData(k, p))
                                            End If
                                        Next
                                        DatasetGroupListing.WriteLine(GroupingCriteria)
                                        BufferedLineCount = BufferedLineCount + 1
                                End Select
                            Next
                            DatasetGroupListing.Close()

                            ' A nonzero line count converts to True. With no lines written, the
                            ' empty file is not imported.
                            If BufferedLineCount Then
                                Status.Panels(0).Text = (.SheetName + ":Importing Nodal Group Assignments into Excel")
                                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Importing Group Names/Values Query"
                                LogStream.WriteLine(msg)

                                ' The level label lands in column LeftColumnCount, the name one
                                ' column to the right as the row name, and the values from
                                ' LeftColumnCount + 2, the first output timestep column. Example:
                                ' 200 output nodes and HeaderRow 2 put the first group row at
                                ' sheet row 203.
                                With xlsheet.querytables.Add(Connection:="TEXT;" + DatasetGroupFileName, Destination:=xlsheet.cells(NodeRowOffset + HeaderRow, LeftColumnCount))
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
                                    .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                                    .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                    .TextFileConsecutiveDelimiter = False
                                    .TextFileTabDelimiter = False
                                    .TextFileSemicolonDelimiter = False
                                    .TextFileCommaDelimiter = False
                                    .TextFileSpaceDelimiter = False
                                    .TextFileOtherDelimiter = "|"
                                    .Refresh(BackgroundQuery:=False)
                                End With

                                ' Parameter rows go under the group rows: 201 plus 12 group lines
                                ' gives 213.
                                NodeRowOffset = NodeRowOffset + BufferedLineCount
                                xlsheet.QueryTables(1).Delete()
                                ' Autofit covers columns A to IV, the first 256.
                                xlbook.Worksheets(.SheetName).Columns("A:IV").EntireColumn.Autofit()
                                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Deleting Group Names/Values Query"
                                LogStream.WriteLine(msg)
                            End If

                            Kill(DatasetGroupFileName)

                        End If
                    End If

                    ' Parameter values are written only when the list has at least one entry and
                    ' the first is set.
                    If Not IsNothing(.LocalParameterList) Then
                        If .LocalParameterList.GetUpperBound(0) >= 0 Then
                            If Not IsNothing(.LocalParameterList(0)) Then

                                Status.Panels(0).Text = (.SheetName + ":Generating Parameter Values")

                                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Defining Parameter Value File"
                                LogStream.WriteLine(msg)

                                DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData" + fso2.GetBaseName(LogFile) + ".csv_TARP"
                                QueryFilenameLoopCount = 0
                                Do While fso2.FileExists(DatasetGroupFileName)
                                    QueryFilenameLoopCount = QueryFilenameLoopCount + 1
                                    DatasetGroupFileName = TARPScratchDirectory + "\GroupParamData_" + QueryFilenameLoopCount.ToString + fso2.GetBaseName(LogFile) + ".csv_TARP"
                                Loop

                                DatasetGroupListing = OpenStreamWriter(DatasetGroupFileName, True, True, True)

                                If IsNothing(DatasetGroupListing) Then
                                    MsgBox("Error opening TextStream for:" + ControlChars.NewLine + DatasetGroupFileName)
                                End If

                                BufferedLineCount = 0
                                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Looping for Parameter Value File"
                                LogStream.WriteLine(msg)
                                'Difference parameters are written after all other parameters
                                For k = 0 To .LocalParameterList.GetUpperBound(0)
                                    ' Each parameter line has the form
                                    ' Type(node,node)|Name|values, in the same column layout as
                                    ' the group lines.
                                    If Not tarpParameters(.LocalParameterList(k)).ParameterType = ParameterTypes.Difference Then
                                        GroupingCriteria = ""
                                        Select Case tarpParameters(.LocalParameterList(k)).ParameterType
                                            Case ParameterTypes.Difference
                                                GroupingCriteria = "Difference("
                                            Case Is = ParameterTypes.MaxGroup
                                                GroupingCriteria = "MaxGroup("
                                            Case Is = ParameterTypes.MaxNodes
                                                GroupingCriteria = "MaxNodes("
                                            Case Is = ParameterTypes.MinGroup
                                                GroupingCriteria = "MinGroup("
                                            Case Is = ParameterTypes.MinNodes
                                                GroupingCriteria = "MinNodes("
                                        End Select
                                        ' The inner With targets the parameter, so the data set's
                                        ' members are reached through CurrentDataSet explicitly.
                                        With tarpParameters(.LocalParameterList(k))
                                            For j = 0 To .NodesInParameter.GetUpperBound(0)
                                                ' Non-empty ids are appended with a trailing comma:
                                                ' "MaxNodes(" becomes "MaxNodes(10,12,".
                                                If Not .NodesInParameter(j) = "" Then GroupingCriteria = GroupingCriteria + .NodesInParameter(j) & ","
                                            Next
                                            ' Mid overwrites the last character with ")", so
                                            ' "MaxNodes(10,12," becomes "MaxNodes(10,12)". With no
                                            ' non-empty ids the "(" itself is replaced, giving
                                            ' "MaxNodes)".
                                            Mid(GroupingCriteria, GroupingCriteria.Length, 1) = ")"
                                            GroupingCriteria = GroupingCriteria + "|" + .ParameterName
                                            ' Row k of LocalParameterData holds the values of
                                            ' LocalParameterList(k). As for groups, the last
                                            ' column is not read and only output timesteps are
                                            ' written.
                                            For p = 0 To CurrentDataSet.LocalParameterData.GetUpperBound(1) - 1
                                                If CurrentDataSet.OutputTimeStepsBool(p) Then GroupingCriteria = GroupingCriteria + "|" + CStr(CurrentDataSet.LocalParameterData(k, p))
                                            Next
                                        End With
                                        DatasetGroupListing.WriteLine(GroupingCriteria)
                                        BufferedLineCount = BufferedLineCount + 1
                                    End If
                                Next

                                For k = 0 To .LocalParameterList.GetUpperBound(0)
                                    ' This pass writes only the Difference parameters, so the
                                    ' Select Case below takes its first branch for each line.
                                    If tarpParameters(.LocalParameterList(k)).ParameterType = ParameterTypes.Difference Then
                                        GroupingCriteria = ""
                                        Select Case tarpParameters(.LocalParameterList(k)).ParameterType
                                            Case ParameterTypes.Difference
                                                GroupingCriteria = "Difference("
                                            Case Is = ParameterTypes.MaxGroup
                                                GroupingCriteria = "MaxGroup("
                                            Case Is = ParameterTypes.MaxNodes
                                                GroupingCriteria = "MaxNodes("
                                            Case Is = ParameterTypes.MinGroup
                                                GroupingCriteria = "MinGroup("
                                            Case Is = ParameterTypes.MinNodes
                                                GroupingCriteria = "MinNodes("
                                        End Select
                                        With tarpParameters(.LocalParameterList(k))
                                            For j = 0 To .NodesInParameter.GetUpperBound(0)
                                                If Not .NodesInParameter(j) = "" Then GroupingCriteria = GroupingCriteria + .NodesInParameter(j) & ","
                                            Next
                                            Mid(GroupingCriteria, GroupingCriteria.Length, 1) = ")"
                                            GroupingCriteria = GroupingCriteria + "|" + .ParameterName
                                            For p = 0 To CurrentDataSet.LocalParameterData.GetUpperBound(1) - 1
                                                If CurrentDataSet.OutputTimeStepsBool(p) Then GroupingCriteria = GroupingCriteria + "|" + CStr(CurrentDataSet.LocalParameterData(k, p))
                                            Next
                                        End With
                                        DatasetGroupListing.WriteLine(GroupingCriteria)
                                        BufferedLineCount = BufferedLineCount + 1
                                    End If
                                Next
                                DatasetGroupListing.Close()

                                'Do not import if no parameter lines were written
                                If BufferedLineCount Then
                                    Status.Panels(0).Text = (.SheetName + ":Importing Parameter Values into Excel")
                                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Importing Parameter Value Query"

                                    LogStream.WriteLine(msg)

                                    ' Parameter rows start below the group rows: NodeRowOffset 213
                                    ' and HeaderRow 2 give sheet row 215.
                                    With xlsheet.querytables.Add(Connection:="TEXT;" + DatasetGroupFileName, Destination:=xlsheet.cells(NodeRowOffset + HeaderRow, LeftColumnCount))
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
                                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                        .TextFileConsecutiveDelimiter = False
                                        .TextFileTabDelimiter = False
                                        .TextFileSemicolonDelimiter = False
                                        .TextFileCommaDelimiter = False
                                        .TextFileSpaceDelimiter = False
                                        .TextFileOtherDelimiter = "|"
                                        .Refresh(BackgroundQuery:=False)
                                    End With

                                    xlsheet.QueryTables(1).Delete()
                                    NodeRowOffset = NodeRowOffset + BufferedLineCount
                                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Outputting Groups: Normal Output, TARP Calculated: Deleted Parameter Value Query"
                                    LogStream.WriteLine(msg)

                                End If

                                Kill(DatasetGroupFileName)

                                'End Generate Parm Values
                            End If
                        End If
                    End If

                    ' NodeRowOffset goes back to the first row below the nodes, so the group
                    ' listing below starts there.
                    NodeRowOffset = LastNodeRow

                    'Begin Lookup For Groups by Node Number

                    If .SourceParameter = "T" Or .SourceParameter Like "Q*" Or .SourceParameter = "C" Then

                        msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Group Calculation Formulas (Not Transposed)"
                        LogStream.WriteLine(msg)
                        If tarpPreference.DebugDataset Then
                            MsgBox(msg)
                        End If
                        If ColumnNumberHeadersIncluded = True Then
                            Group1ColFull = RowChar + "3" + ColChar + "1:" + RowChar + CStr(RowOffset + HeaderRow) + ColChar + "1"
                            Group2ColFull = RowChar + "3" + ColChar + "2:" + RowChar + CStr(RowOffset + HeaderRow) + ColChar + "2"
                            Group3ColFull = RowChar + "3" + ColChar + "3:" + RowChar + CStr(RowOffset + HeaderRow) + ColChar + "3"
                            Group4ColFull = RowChar + "3" + ColChar + "4:" + RowChar + CStr(RowOffset + HeaderRow) + ColChar + "4"
                            Group5ColFull = RowChar + "3" + ColChar + "5:" + RowChar + CStr(RowOffset + HeaderRow) + ColChar + "5"
                            NodeListFull = RowChar + "3" + ColChar + CStr(LeftColumnCount) + ":" + RowChar + CStr(RowOffset + HeaderRow) + ColChar + CStr(LeftColumnCount)
                            NodeStartRowTemp = RowChar + "3" + ColChar + ":" + RowChar + CStr(RowOffset + HeaderRow) + ColChar

                            tempTimeInterval = "TRIM(" + RowChar + ColChar + CStr(LeftColumnCount + 1) + ")"

                            If (tarpPreference.ReturnUnweightedForZeroWeightingSum And CShort(.SourceParameter = "T")) Then
                                'Weighted sum divided by the sum of weights, or the plain average if the weights sum to zero
                                Group1ActiveCondition = "=IF(SUMIF(INDIRECT(SelectCase(" + RowChar + ColChar + CStr(LeftColumnCount) + ",""Major""," + Chr(34) + Group1ColFull + Chr(34) + ",""Minor""," + Chr(34) + Group2ColFull + Chr(34) + ",""Sub""," + Chr(34) + Group3ColFull + Chr(34) + ",""Sub2""," + Chr(34) + Group4ColFull + Chr(34) + ",""Sub3""," + Chr(34) + Group5ColFull + Chr(34) + "),FALSE)," + tempTimeInterval + "," + NodeListFull + ")<>0,SUMPRODUCTIF(INDIRECT(SelectCase(" + RowChar + ColChar + CStr(LeftColumnCount) + ",""Major""," + Chr(34) + Group1ColFull + Chr(34) + ",""Minor""," + Chr(34) + Group2ColFull + Chr(34) + ",""Sub""," + Chr(34) + Group3ColFull + Chr(34) + ",""Sub2""," + Chr(34) + Group4ColFull + Chr(34) + ",""Sub3""," + Chr(34) + Group5ColFull + Chr(34) + "),FALSE)," + tempTimeInterval + "," + NodeStartRowTemp + "," + NodeListFull + ")/SUMIF(INDIRECT(SelectCase(" + RowChar + ColChar + CStr(LeftColumnCount) + ",""Major""," + Chr(34) + Group1ColFull + Chr(34) + ",""Minor""," + Chr(34) + Group2ColFull + Chr(34) + ",""Sub""," + Chr(34) + Group3ColFull + Chr(34) + ",""Sub2""," + Chr(34) + Group4ColFull + Chr(34) + ",""Sub3""," + Chr(34) + Group5ColFull + Chr(34) + "),FALSE)," + tempTimeInterval + "," + NodeListFull + "),SUMIF(INDIRECT(SelectCase(" + RowChar + ColChar + CStr(LeftColumnCount) + ",""Major""," + Chr(34) + Group1ColFull + Chr(34) + ",""Minor""," + Chr(34) + Group2ColFull + Chr(34) + ",""Sub""," + Chr(34) + Group3ColFull + Chr(34) + ",""Sub2""," + Chr(34) + Group4ColFull + Chr(34) + ",""Sub3""," + Chr(34) + Group5ColFull + Chr(34) + "),FALSE)," + tempTimeInterval + "," + NodeStartRowTemp + ")/COUNTIF(INDIRECT(SelectCase(" + RowChar + ColChar + CStr(LeftColumnCount) + ",""Major""," + Chr(34) + Group1ColFull + Chr(34) + ",""Minor""," + Chr(34) + Group2ColFull + Chr(34) + ",""Sub""," + Chr(34) + Group3ColFull + Chr(34) + ",""Sub2""," + Chr(34) + Group4ColFull + Chr(34) + ",""Sub3""," + Chr(34) + Group5ColFull + Chr(34) + "),FALSE)," + tempTimeInterval + "))"
                            Else
                                If .SourceParameter = "T" Then
                                    'Sum Product as linear combination using node Factors
                                    Group1ActiveCondition = "=IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Major""," + "SUMPRODUCTIF(" + Group1ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + "," + NodeListFull + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group1ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Minor""," + "SUMPRODUCTIF(" + Group2ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + "," + NodeListFull + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group2ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Sub""," + "SUMPRODUCTIF(" + Group3ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + "," + NodeListFull + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group3ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Sub2""," + "SUMPRODUCTIF(" + Group4ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + "," + NodeListFull + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group4ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Sub3""," + "SUMPRODUCTIF(" + Group5ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + "," + NodeListFull + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group5ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ","""")))))"

                                Else
                                    ' SUMIF Function of the VALUES with tempTimeInterval as the criteria
                                    Group1ActiveCondition = "=IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Major""," + "SUMIF(" + Group1ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group1ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Minor""," + "SUMIF(" + Group2ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group2ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Sub""," + "SUMIF(" + Group3ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group3ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Sub2""," + "SUMIF(" + Group4ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group4ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ",IF(" + RowChar + ColChar + CStr(LeftColumnCount) + "=""Sub3""," + "SUMIF(" + Group5ColFull + "," + tempTimeInterval + "," + NodeStartRowTemp + ")" + IIf(.SourceParameter = "T", "/SUMIF(" + Group5ColFull + "," + tempTimeInterval + "," + NodeListFull + ")", "").ToString + _
                                    ","""")))))"
                                End If

                            End If
                        End If

                        LogCount = 0
                        If FormOutput Then
                            Status.Panels(0).Text = (.SheetName + ":Formatting DataSets:Group Calculation")
                            Status.Panels(2).Text = ""
                            Progress.Value = 0
                        End If

                        'An intermediary group without a node of its own must be marked as HasNodes when a descendant has nodes
                        For k = 1 To tarpGroups.Count
                            ' HasNodes is recomputed from scratch on every call, and the flags on
                            ' tarpGroups stay set after this method returns.
                            tarpGroups(k - 1).HasNodes = False
                        Next
                        'Mark all ancestors
                        For k = 1 To tarpGroups.Count
                            ' An upper bound above 0 means the group lists nodes. The entries
                            ' start at index 1, which is why NodesInGroup(1) is tested below. The
                            ' group and each ancestor up to four levels are flagged, found by name
                            ' through ParentGroup until "Root".
                            If tarpGroups(k - 1).NodesInGroup.GetUpperBound(0) > 0 Then
                                tarpGroups(k - 1).HasNodes = True
                                If Not tarpGroups(k - 1).ParentGroup = "Root" Then
                                    tarpGroups(tarpGroups(k - 1).ParentGroup).HasNodes = True
                                    If Not tarpGroups(tarpGroups(k - 1).ParentGroup).ParentGroup = "Root" Then
                                        tarpGroups(tarpGroups(tarpGroups(k - 1).ParentGroup).ParentGroup).HasNodes = True
                                        If Not tarpGroups(tarpGroups(tarpGroups(k - 1).ParentGroup).ParentGroup).ParentGroup = "Root" Then
                                            tarpGroups(tarpGroups(tarpGroups(tarpGroups(k - 1).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                            If Not tarpGroups(tarpGroups(tarpGroups(tarpGroups(k - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup = "Root" Then
                                                tarpGroups(tarpGroups(tarpGroups(tarpGroups(tarpGroups(k - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next

                        ' The hierarchy listing uses a GroupInfo scratch name, found with the same
                        ' numbered-suffix search.
                        DatasetGroupFileName = TARPScratchDirectory + "\GroupInfo" + fso2.GetBaseName(LogFile) + ".csv_TARP"
                        QueryFilenameLoopCount = 0
                        Do While fso2.FileExists(DatasetGroupFileName)
                            QueryFilenameLoopCount = QueryFilenameLoopCount + 1
                            DatasetGroupFileName = TARPScratchDirectory + "\GroupInfo_" + QueryFilenameLoopCount.ToString + fso2.GetBaseName(LogFile) + ".csv_TARP"
                        Loop
                        BatchTextStream = New StreamWriterPlus(DatasetGroupFileName)

                        ' FirstNodeRow fixes the import destination while NodeRowOffset counts the
                        ' listing rows.
                        FirstNodeRow = NodeRowOffset

                        'Write the Major/Minor/Sub/Sub2/Sub3 hierarchy to the GroupInfo file
                        For k = 1 To tarpGroups.Count
                            ' Only Major groups with nodes start a subtree. Their descendants are
                            ' reached by the nested loops, which match ParentGroup against
                            ' GroupName level by level. Rows come out depth first in tarpGroups
                            ' order: a Major, its first Minor, that Minor's Subs, and so on.
                            If tarpGroups(k - 1).GroupLevel = 1 And tarpGroups(k - 1).HasNodes Then
                                msg = (Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Group " + tarpGroups(k - 1).GroupName.ToUpper)
                                If IsNothing(.LocalGroupList) Then
                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                End If

                                ' LocalGroupList grows by 100 when bufferedGroupCount comes within
                                ' 10 of its upper bound. Writing starts at index 0, so the list is
                                ' rebuilt as the indented names of the listing rows, and the final
                                ' ReDim Preserve trims the old tail.
                                If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                Select Case tarpGroups(k - 1).GroupLevel
                                    Case Is = 1
                                        ' Names are trimmed and upper-cased. Each line written
                                        ' also moves NodeRowOffset on by one, so it stays equal to
                                        ' the rows added.
                                        BatchTextStream.WriteLine("Major|" & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                        If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                        .LocalGroupList(bufferedGroupCount) = tarpGroups(k - 1).GroupName.Trim.ToUpper
                                        bufferedGroupCount = bufferedGroupCount + 1
                                        NodeRowOffset = NodeRowOffset + 1

                                        ' A Major group with direct nodes, i.e. with
                                        ' NodesInGroup(1) set, is repeated at each lower level
                                        ' that fits, so its own nodes have a row at every depth.
                                        ' Example: LeftColumnCount 3 adds one "Minor|  NAME" row,
                                        ' and LeftColumnCount 6 adds Minor, Sub, Sub2 and Sub3
                                        ' rows.
                                        If Not tarpGroups(k - 1).NodesInGroup.GetUpperBound(0) = 0 Then
                                            If Not tarpGroups(k - 1).NodesInGroup(1) = "" Then
                                                If LeftColumnCount - MajorGroupCount > 1 Then
                                                    BatchTextStream.WriteLine("Minor|" & Space(2) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                    NodeRowOffset = NodeRowOffset + 1
                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    .LocalGroupList(bufferedGroupCount) = "  " + tarpGroups(k - 1).GroupName.ToUpper
                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                End If
                                                If LeftColumnCount - MajorGroupCount > 2 Then
                                                    BatchTextStream.WriteLine("Sub|" & Space(4) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                    NodeRowOffset = NodeRowOffset + 1
                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    .LocalGroupList(bufferedGroupCount) = "    " + tarpGroups(k - 1).GroupName.ToUpper
                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                End If
                                                If LeftColumnCount - MajorGroupCount > 3 Then
                                                    BatchTextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                    NodeRowOffset = NodeRowOffset + 1
                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    .LocalGroupList(bufferedGroupCount) = "      " + tarpGroups(k - 1).GroupName.ToUpper
                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                End If
                                                If LeftColumnCount - MajorGroupCount > 4 Then
                                                    BatchTextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                    NodeRowOffset = NodeRowOffset + 1
                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    .LocalGroupList(bufferedGroupCount) = "        " + tarpGroups(k - 1).GroupName.ToUpper
                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                End If
                                            End If
                                        End If
                                        'nesting Second Layer of Tabbed Data
                                        For MinorIndex = 1 To tarpGroups.Count
                                            If tarpGroups(MinorIndex - 1).GroupLevel = 2 And tarpGroups(MinorIndex - 1).HasNodes And tarpGroups(MinorIndex - 1).ParentGroup = tarpGroups(k - 1).GroupName Then
                                                If LeftColumnCount - MajorGroupCount > 1 Then
                                                    BatchTextStream.WriteLine("Minor|" & Space(2) & tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper)
                                                    NodeRowOffset = NodeRowOffset + 1
                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    .LocalGroupList(bufferedGroupCount) = "  " + tarpGroups(MinorIndex - 1).GroupName.ToUpper
                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                End If
                                                ' A Minor with its own nodes is likewise repeated at
                                                ' Sub, Sub2 and Sub3 where the columns allow.
                                                If Not tarpGroups(MinorIndex - 1).NodesInGroup.GetUpperBound(0) = 0 Then
                                                    If Not tarpGroups(MinorIndex - 1).NodesInGroup(1) = "" Then
                                                        If LeftColumnCount - MajorGroupCount > 2 Then
                                                            BatchTextStream.WriteLine("Sub|" & Space(4) & tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper)
                                                            NodeRowOffset = NodeRowOffset + 1
                                                            If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            .LocalGroupList(bufferedGroupCount) = "    " + tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper
                                                            bufferedGroupCount = bufferedGroupCount + 1
                                                        End If
                                                        If LeftColumnCount - MajorGroupCount > 3 Then
                                                            BatchTextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper)
                                                            NodeRowOffset = NodeRowOffset + 1
                                                            If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            .LocalGroupList(bufferedGroupCount) = "      " + tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper
                                                            bufferedGroupCount = bufferedGroupCount + 1
                                                        End If
                                                        If LeftColumnCount - MajorGroupCount > 4 Then
                                                            BatchTextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper)
                                                            NodeRowOffset = NodeRowOffset + 1
                                                            If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            .LocalGroupList(bufferedGroupCount) = "        " + tarpGroups(MinorIndex - 1).GroupName.Trim.ToUpper
                                                            bufferedGroupCount = bufferedGroupCount + 1
                                                        End If
                                                    End If
                                                End If
                                                ' Sub children of this Minor need LeftColumnCount
                                                ' above 3 for their own row. Below that they are
                                                ' still walked, but no row is written.
                                                For SubIndex = 1 To tarpGroups.Count
                                                    If tarpGroups(SubIndex - 1).HasNodes And tarpGroups(SubIndex - 1).GroupLevel = 3 And tarpGroups(SubIndex - 1).ParentGroup = tarpGroups(MinorIndex - 1).GroupName Then
                                                        If LeftColumnCount - MajorGroupCount > 2 Then
                                                            BatchTextStream.WriteLine("Sub|" & Space(4) & tarpGroups(SubIndex - 1).GroupName.Trim.ToUpper)
                                                            NodeRowOffset = NodeRowOffset + 1
                                                            If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            .LocalGroupList(bufferedGroupCount) = "    " + tarpGroups(SubIndex - 1).GroupName.Trim.ToUpper
                                                            bufferedGroupCount = bufferedGroupCount + 1
                                                        End If
                                                        If Not tarpGroups(SubIndex - 1).NodesInGroup.GetUpperBound(0) = 0 Then
                                                            If Not tarpGroups(SubIndex - 1).NodesInGroup(1) = "" Then
                                                                If LeftColumnCount - MajorGroupCount > 3 Then
                                                                    BatchTextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(SubIndex - 1).GroupName.Trim.ToUpper)
                                                                    NodeRowOffset = NodeRowOffset + 1
                                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                    .LocalGroupList(bufferedGroupCount) = "      " + tarpGroups(SubIndex - 1).GroupName.Trim.ToUpper
                                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                                End If
                                                                If LeftColumnCount - MajorGroupCount > 4 Then
                                                                    BatchTextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(SubIndex - 1).GroupName.Trim.ToUpper)
                                                                    NodeRowOffset = NodeRowOffset + 1
                                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                    .LocalGroupList(bufferedGroupCount) = "        " + tarpGroups(SubIndex - 1).GroupName.Trim.ToUpper
                                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                                End If
                                                            End If
                                                        End If
                                                        ' Sub2 children need LeftColumnCount above 4, and
                                                        ' Sub3 children further down need it above 5.
                                                        For Sub2Index = 1 To tarpGroups.Count
                                                            If tarpGroups(Sub2Index - 1).HasNodes And tarpGroups(Sub2Index - 1).GroupLevel = 4 And tarpGroups(Sub2Index - 1).ParentGroup = tarpGroups(SubIndex - 1).GroupName Then
                                                                If LeftColumnCount - MajorGroupCount > 3 Then
                                                                    BatchTextStream.WriteLine("Sub2|" + Space(6) + tarpGroups(Sub2Index - 1).GroupName.Trim.ToUpper)
                                                                    NodeRowOffset = NodeRowOffset + 1
                                                                    If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                    .LocalGroupList(bufferedGroupCount) = "      " + tarpGroups(Sub2Index - 1).GroupName.Trim.ToUpper
                                                                    bufferedGroupCount = bufferedGroupCount + 1
                                                                End If
                                                                If Not tarpGroups(Sub2Index - 1).NodesInGroup.GetUpperBound(0) = 0 Then
                                                                    If Not tarpGroups(Sub2Index - 1).NodesInGroup(1) = "" Then
                                                                        If LeftColumnCount - MajorGroupCount > 4 Then
                                                                            BatchTextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(Sub2Index - 1).GroupName.Trim.ToUpper)
                                                                            NodeRowOffset = NodeRowOffset + 1
                                                                            If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                            .LocalGroupList(bufferedGroupCount) = "        " + tarpGroups(Sub2Index - 1).GroupName.Trim.ToUpper
                                                                            bufferedGroupCount = bufferedGroupCount + 1
                                                                        End If
                                                                    End If
                                                                End If
                                                                For Sub3Index = 1 To tarpGroups.Count
                                                                    If tarpGroups(Sub3Index - 1).HasNodes And tarpGroups(Sub3Index - 1).GroupLevel = 5 And tarpGroups(Sub3Index - 1).ParentGroup = tarpGroups(Sub2Index - 1).GroupName Then
                                                                        If LeftColumnCount - MajorGroupCount > 4 Then
                                                                            BatchTextStream.WriteLine("Sub3|" + Space(8) + tarpGroups(Sub3Index - 1).GroupName.Trim.ToUpper)
                                                                            NodeRowOffset = NodeRowOffset + 1
                                                                            If bufferedGroupCount + 10 > .LocalGroupList.GetUpperBound(0) Then ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                            .LocalGroupList(bufferedGroupCount) = "        " + tarpGroups(Sub3Index - 1).GroupName.Trim.ToUpper
                                                                            bufferedGroupCount = bufferedGroupCount + 1
                                                                        End If
                                                                    End If
                                                                Next Sub3Index
                                                            End If
                                                        Next Sub2Index
                                                    End If
                                                Next SubIndex
                                            End If
                                        Next MinorIndex
                                    Case Else
                                        'Current assumption is that no group deeper than Sub3 in the Hierarchy Exists
                                End Select
                                If FormOutput Then
                                    ' Progress here counts the groups scanned: with 4 groups, k =
                                    ' 1 gives 50%. Status.Refresh repaints the panel during the
                                    ' long loop.
                                    If Int((k + 1) / tarpGroups.Count * 100.0#) > LogCount + LogInterval Then
                                        LogCount = LogCount + LogInterval
                                        Status.Panels(2).Text = LogCount.ToString + "%"
                                        Status.Refresh()
                                        Progress.Value = LogCount
                                    End If
                                End If
                            End If
                        Next
                        BatchTextStream.Close()
                        'Makes it possible to fold the Results Sheet rows to display the Major/Minor/Sub list
                        If FileLen(BatchTextStream.Filename) > 0 Then

                            'Query imports the group names into the left columns
                            With xlsheet.querytables.Add(Connection:="TEXT;" + BatchTextStream.Filename, Destination:=xlsheet.cells(FirstNodeRow + HeaderRow, LeftColumnCount))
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
                                .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                .Refresh(BackgroundQuery:=False)
                            End With

                            xlsheet.QueryTables(1).Delete()
                            ' The scratch file is deleted whether or not anything was imported.
                            Kill(BatchTextStream.Filename)
                        Else
                            Kill(BatchTextStream.Filename)
                        End If
                        ' Trimmed to the rows written. With none, the upper bound becomes -1, an
                        ' empty array.
                        ReDim Preserve .LocalGroupList(bufferedGroupCount - 1)

                        Progress.Value = 0

                        xlsheet.Columns("A:D").EntireColumn.AutoFit()
                        ' The parameter list is reset to one empty entry, and the lookup step
                        ' below refills it when parameters exist.
                        ReDim .LocalParameterList(0)

                    End If

                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Group Lookup Formulas"
                    LogStream.WriteLine(msg)

                    If tarpPreference.DebugDataset Then
                        MsgBox(msg)
                    End If

                    ' Parameter lookup rows start after the listing: FirstNodeRow 201 plus 15
                    ' listing rows gives NodeRowOffset 216 and, with HeaderRow 2, sheet row 218.
                    NodeStartRow = (NodeRowOffset + HeaderRow)

                    DatasetGroupFileName = TARPScratchDirectory + "\GroupInfo" + fso2.GetBaseName(LogFile) + ".csv_TARP"
                    QueryFilenameLoopCount = 0
                    Do While fso2.FileExists(DatasetGroupFileName)
                        QueryFilenameLoopCount = QueryFilenameLoopCount + 1
                        DatasetGroupFileName = TARPScratchDirectory + "\GroupInfo_" + QueryFilenameLoopCount.ToString + fso2.GetBaseName(LogFile) + ".csv_TARP"
                    Loop

                    BatchTextStream = New StreamWriterPlus(DatasetGroupFileName)

                    ' Lookup rows are written only when parameters exist and the source format is
                    ' not TARP. Otherwise the list is set to a single empty entry.
                    If (tarpParameters.Count > 0 And (Not .SourceFormat = "TARP")) Then

                        ' LocalParameterList is resized to one name per parameter, in
                        ' tarpParameters order.
                        ReDim Preserve .LocalParameterList(tarpParameters.Count - 1)

                        For k = 0 To tarpParameters.Count - 1
                            If k = 0 Then
                                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Making Parameter Node Lookup List"
                                LogStream.WriteLine(msg)
                            End If
                            .LocalParameterList(k) = tarpParameters(k).ParameterName
                            tempString = ""
                            ' Ids are read from index 1 on. Example: ids "10" and "12" build
                            ' ",10,12", and dropping the first comma gives the line
                            ' "MinNodes(10,12)|NAME".
                            For j = 1 To tarpParameters(k).NodesInParameter.GetUpperBound(0)
                                tempString = tempString + "," + tarpParameters(k).NodesInParameter(j)
                            Next
                            If Not tempString = "" Then tempString = tempString.Substring(1)
                            Select Case tarpParameters(k).ParameterType
                                Case ParameterTypes.Difference
                                    ParamLine = "Difference(" + tempString + ")"
                                Case Is = ParameterTypes.MaxGroup
                                    ParamLine = "MaxGroup(" + tempString + ")"
                                Case Is = ParameterTypes.MaxNodes
                                    ParamLine = "MaxNodes(" + tempString + ")"
                                Case Is = ParameterTypes.MinGroup
                                    ParamLine = "MinGroup(" + tempString + ")"
                                Case Is = ParameterTypes.MinNodes
                                    ParamLine = "MinNodes(" + tempString + ")"
                            End Select

                            BatchTextStream.WriteLine(ParamLine + "|" + tarpParameters(k).ParameterName)

                            If k = 0 Then
                                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Parameter Lookup Formulas (Not Transposed)"
                                LogStream.WriteLine(msg)
                            End If

                            ' Each lookup row advances NodeRowOffset so that the formula fill
                            ' below reaches it.
                            NodeRowOffset = NodeRowOffset + 1

                            ' Progress counts parameters: 4 parameters and k = 1 give 50%.
                            If Int((k + 1) / tarpParameters.Count * 100.0#) > LogCount + LogInterval Then
                                LogCount = LogCount + LogInterval
                                Status.Panels(2).Text = LogCount.ToString + "%"
                                Status.Refresh()
                                Progress.Value = LogCount
                            End If

                        Next

                        Progress.Value = 0

                    Else
                        ReDim .LocalParameterList(0)
                    End If
                    BatchTextStream.Close()
                    If FileLen(BatchTextStream.Filename) > 0 Then

                        ' Imported at NodeStartRow, which was computed before this loop advanced
                        ' NodeRowOffset.
                        With xlsheet.querytables.Add(Connection:="TEXT;" + BatchTextStream.Filename, Destination:=xlsheet.cells(NodeStartRow, LeftColumnCount))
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
                            .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                            .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierSingleQuote
                            .TextFileConsecutiveDelimiter = False
                            .TextFileTabDelimiter = False
                            .TextFileSemicolonDelimiter = False
                            .TextFileCommaDelimiter = False
                            .TextFileSpaceDelimiter = False
                            .TextFileOtherDelimiter = "|"
                            .Refresh(BackgroundQuery:=False)
                        End With
                        xlsheet.QueryTables(1).Delete()
                        Kill(BatchTextStream.Filename)
                    Else
                        Kill(BatchTextStream.Filename)
                    End If
                End If

                ' Extends the summary formulas from the last node row over the group and parameter
                ' rows. Example: HeaderRow 2, RowOffset 200 and NodeRowOffset 221 after the
                ' additions fill rows 202 to 222 across the summary columns. Row 202 already holds
                ' the formulas, so FillDown copies them downward.
                If ((tarpParameters.Count + tarpGroups.Count) <> 0) And (AdditionalOffset <> 0) Then
                    msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Extending Min/Avg/Max Formulas for Groups/Parameters"
                    LogStream.WriteLine(msg)
                    ' When nothing was added below the nodes, NodeRowOffset - 1 equals RowOffset.
                    ' The range would then be the last node row alone, so the fill is skipped.
                    If Not RowOffset = NodeRowOffset - 1 Then
                        'extend the Min/Avg/Max formulas over the group and parameter rows
                        xlsheet.range(xlsheet.Cells(RowOffset + HeaderRow, LastColumn + 1).address & ":" & xlsheet.Cells(NodeRowOffset - 1 + HeaderRow, LastColumn + AdditionalOffset).address).filldown()
                    End If
                End If

                msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Hiding Time Row/Column"
                LogStream.WriteLine(msg)
                If tarpPreference.DebugDataset Then
                    MsgBox(msg)
                End If

                If ColumnNumberHeadersIncluded Then
                    'Hide the column number row
                    xlsheet.rows("2:2").select()
                    ' Row 1 holds the "(n) Name" column numbers. It is hidden rather than deleted,
                    ' so the headers stay in row 2.
                    xlsheet.Rows("1:1").EntireRow.Hidden = True
                End If

                'Delete the nodal data rows if the user does not want them output
                If .DoNotOutputNodalData Then
                    ' The node rows, from the row below the header, are removed. The group and
                    ' parameter rows move up, and Excel adjusts the references in their formulas.
                    With xlbook.Worksheets(.SheetName)
                        ' Example: HeaderRow 2 and 200 output nodes delete rows 3 to 202.
                        .Range(.Rows(HeaderRow + 1), .Rows(HeaderRow + 1 + CurrentDataSet.NoOutputNodes - 1)).Delete(Excel.XlDeleteShiftDirection.xlShiftUp)
                    End With
                End If

                ' The sheet reference is dropped before the next block opens its own sheet.
                xlsheet = Nothing
                Application.DoEvents()
                ' DoEvents lets pending window messages run. If IsRunning is then False, the
                ' remaining blocks are skipped and the completion message is still logged.
                If Not IsRunning Then Exit For
            Next

        End With
        msg = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": All Sheets Updated for Groups and Formulas"
        LogStream.WriteLine(msg)
        If tarpPreference.DebugDataset Then
            MsgBox(msg)
        End If

        ' Exit Sub keeps the normal path from running into ErrorHandler.
        Exit Sub
ErrorHandler:
        ' The message names the last checkpoint held in msg and the sheet. CurrentDataSet is
        ' tested because an error before it is set leaves it Nothing.
        MsgBox("Error occurred in tarpSession.CreateGroupsOnDataSheets" + ControlChars.NewLine + "Last known checkpoint was " + msg + ControlChars.NewLine + " on sheet " + If(CurrentDataSet Is Nothing, "", CurrentDataSet.SheetName) + ControlChars.NewLine + Err.Description + ControlChars.NewLine + "at line number " + CStr(Err.Erl))
        LogStream.WriteLine("Error occurred in tarpSession.CreateGroupsOnDataSheets" + ControlChars.NewLine + "Last known checkpoint was " + msg + ControlChars.NewLine + " on sheet " + If(CurrentDataSet Is Nothing, "", CurrentDataSet.SheetName) + ControlChars.NewLine + Err.Description + ControlChars.NewLine + "at line number " + CStr(Err.Erl))
        ' ErrorEncountered is set for callers to check, since the error itself is not rethrown.
        ErrorEncountered = True
        ' Writers open at the time of the error are closed.
        If Not IsNothing(DatasetGroupListing) Then DatasetGroupListing.Close()
        If Not IsNothing(BatchTextStream) Then BatchTextStream.Close()
    End Sub
End Class
End Namespace
