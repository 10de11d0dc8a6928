' Adds summary formulas, group columns and group and parameter rows to the worksheets of one
' min/max dataset pair. The Min dataset is handled first and then the Max dataset, in the same
' way, sheet by sheet. On each sheet it marks the steady-state and last-cycle time columns and
' writes Min, Avg, Max, TimeMin, TimeMax and Delta formulas, which it fills down. It then writes
' pipe-delimited scratch files and imports each through a temporary query table, deleting the
' table and the file after each import. RowEnd carries the next free row below the node rows
' through these imports, LocalGroupList and LocalParameterList are rebuilt on the dataset as side
' effects, and Msg holds the checkpoint that ErrHandler reports. OutputNodeList is sorted by
' QuickSort before it is binary-searched, and MakeNodeGroupHierarchyList runs before the hierarchy
' lookups.
Imports System.IO
Imports Microsoft.Office.Interop
Imports TARP.Common
Imports TARP.CollectionExtensions

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    ''' <summary>
    ''' ColumnNumberHeadersIncluded adds a label row above the header row, which moves HeaderRow
    ''' from 1 to 2. FormOutput needs Status with at least three panels and a Progress bar, because
    ''' both are used without a Nothing check. LeftColumnCount is the column that receives the
    ''' group-type labels and the Weighting header, and data columns start to its right.
    ''' </summary>
    Public Sub CreateGroupsOnMinMaxDataSetSheets(ByRef xlbook As Excel.Workbook, ByRef DataSetIndex As Integer,
                                                    Optional ByVal ColumnNumberHeadersIncluded As Boolean = False,
                                                    Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing,
                                                    Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)

        ' q only counts sheets. k is reused as the node count, the time-step index and an inner
        ' group loop counter, so its value does not carry from one stage to the next.
        Dim q As Integer
        Dim i As Integer, j As Integer, k As Integer, l As Integer, HeaderRow As Integer, m As Integer, r As Integer
        Dim m1 As Integer, m2 As Integer
        Dim FallbackColumn As Byte
        Dim Msg As String
        Dim ColumnCount As Integer
        ' RowEnd counts rows from just below the header, so adding HeaderRow gives the sheet row
        ' of the next free row. Example: 100 nodes under header row 1 give RowEnd 101 and a first
        ' free row of 102.
        Dim RowEnd As Integer
        Dim FSO As New FSO2
        Dim TextStream As StreamWriterPlus
        Dim PercentComplete As Integer
        Dim NoSheets As Integer, SheetNumber As Integer
        Dim MaxColumn As Integer
        ' RowLimit is the number of node rows one sheet may hold, and it decides how many numbered
        ' sheets a dataset spans.
        Dim RowLimit As Integer

        Dim Check As Boolean
        Dim Sheet As Object
        Dim LimitCount As Integer
        ' ColStart and ColEnd bound the last-cycle columns that the summary formulas read, and -1
        ' means the bound has not been found yet.
        Dim ColStart As Integer
        ' DataCol ends as the column of the last output time step, and the summary columns are
        ' placed directly after it.
        Dim DataCol As Integer

        Dim ParameterStartRow As Integer
        Dim SheetRowCount As Integer

        ' intGroups is the next free slot in LocalGroupList while hierarchy rows are written.
        Dim intGroups As Integer

        Dim strFNKey As String
        Dim strLineOut As String
        Dim strFileName As String
        Dim sbyFN As Byte

        Dim cRow As Integer
        Dim qt As Object
        ' Aoff holds RowEnd from before the group value and parameter value imports, so it can be
        ' restored afterwards.
        Dim Aoff As Integer

        Dim MajorRange As String, MinorRange As String, SubRange As String, Sub2Range As String, Sub3Range As String
        Dim WeightRange As String, ValueRange As String, GroupKey As String, GroupFormula As String

        Dim CurrentDataSet As tarpDataSetCollection.tarpDataSet
        Dim MinMaxIndex As Byte
        Dim v As Integer

        ' From here on, any runtime error jumps to ErrHandler, which reports and flags the error
        ' and then leaves the method without retrying.
        On Error GoTo ErrHandler

        ' PercentComplete is the size of one progress step, not a running total; LimitCount
        ' accumulates the total.
        PercentComplete = 2
        ' Only the Min dataset's output node count is checked; when it is 0, neither the Min nor
        ' the Max dataset is touched.
        If tarpMinMaxDataSets(DataSetIndex).MinDataSet.NoOutputNodes = 0 Then Exit Sub

        LimitCount = 0

        ' Msg is the last checkpoint that ErrHandler reports, so it is updated
        ' before each stage.
        Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Beginning Add of Groups to DataSets"
        LogStream.WriteLine(Msg)

        ' With DebugDataset on, each checkpoint also waits in a message box until it is dismissed,
        ' here and at every later checkpoint.
        If tarpPreference.DebugDataset Then MsgBox(Msg)

        If FormOutput Then
            ' Status and Progress default to Nothing, so calling with FormOutput True but without
            ' them raises an error that goes to ErrHandler.
            Status.Panels(0).Text = ""
            Status.Panels(2).Text = ""
            Progress.Visible = True
            Progress.Value = 0
        End If

        ' With column-number labels, the labels take row 1 and the names take row 2; otherwise the
        ' names sit in row 1. Node rows start at HeaderRow + 1.
        HeaderRow = CInt(IIf(ColumnNumberHeadersIncluded, 2, 1))

        ' LeftColumnCount - iLowerGroupLeft decides how many levels the hierarchy rows get. With
        ' the default 3, the difference is 2, which admits Major and Minor rows; each extra left
        ' column adds Sub, then Sub2, then Sub3.
        Dim iLowerGroupLeft As Byte = 1
        ' ColumnCount stays 5 throughout the method, so every Select Case on it takes Case 5 and
        ' the group files carry all five levels.
        ColumnCount = 5
        ' l indexes tarpMinMaxDataSets, and both the Min and Max datasets of that entry are
        ' processed.
        l = DataSetIndex

        ' Index 0 selects the Min dataset and 1 the Max dataset, and everything below runs once
        ' for each, so a change here affects both sets of sheets.
        For MinMaxIndex = 0 To 1
            If MinMaxIndex = 0 Then
                CurrentDataSet = tarpMinMaxDataSets(l).MinDataSet
            Else
                CurrentDataSet = tarpMinMaxDataSets(l).MaxDataSet
            End If
            With CurrentDataSet     'Current DataSet Being Processed
                ' An empty LocalGroupList is replaced by one entry holding Nothing, so the bound
                ' checks and indexing below work. The check below treats that single Nothing
                ' entry as empty. LocalGroupList must already be an array; a Nothing reference
                ' raises an error here.
                If .LocalGroupList.GetUpperBound(0) < 0 Then
                    'Force the array to be Allocated
                    .LocalGroupList = New String(0) {}
                    .LocalGroupList(0) = Nothing
                End If
                ' Resets OutputNodeIndexes to 0, 1, 2 and so on, so the QuickSort below can carry
                ' each node's original position along while it reorders OutputNodeList.
                ReDim .OutputNodeIndexes(.OutputNodeList.GetUpperBound(0))

                For j = 0 To .OutputNodeIndexes.GetUpperBound(0)
                    .OutputNodeIndexes(j) = j
                Next

                For j = 0 To .OutputNodeList.GetUpperBound(0)
                    ' A leading minus sign is stripped so later lookups work on bare names; the
                    ' weighting pass tries each NodeList entry both whole and without its first
                    ' character against this list. An empty entry makes Substring raise an error,
                    ' which goes to ErrHandler.
                    If .OutputNodeList(j).Substring(0, 1) = "-" Then .OutputNodeList(j) = .OutputNodeList(j).Substring(1)
                Next

                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Groups to DataSets " & .SheetName
                LogStream.WriteLine(Msg)

                If tarpPreference.DebugDataset Then MsgBox(Msg)

                If FormOutput Then
                    Status.Panels(0).Text = .SheetName & ":Formatting DataSets"
                    Status.Panels(2).Text = ""
                End If

                ' k is the node count plus one header row, the figure the sheet split is based on.
                ' Example: NodeList with 100 entries gives k 101.
                k = .NodeList.GetUpperBound(0) + 2
                ' Version is read as text and converted with CSng. The larger limit is chosen only
                ' when Excel is version 12 or later and the rows do not fit in 65534.
                If CSng(xlbook.Application.Version.ToString.Trim) >= 12 And k > 65534 Then
                    'Excel 2007 output format
                    RowLimit = 655358
                Else
                    RowLimit = 65534
                End If

                ' When AdditionalFiles holds more nodes, k grows to that count plus one so the
                ' sheet count covers them as well.
                If AdditionalFiles.NoNodes > k Then
                    'GMS Join
                    k = AdditionalFiles.NoNodes + 1
                End If
                ' RowEnd is the row count of nodes plus the header, within one sheet. Example: 100
                ' output nodes give 101; 70000 output nodes with RowLimit 65534 give 4467. It is
                ' computed once per dataset, not per sheet.
                RowEnd = (.NoOutputNodes + 1) Mod (RowLimit)

                ' Both counters reset once per dataset. intGroups is not reset per sheet, so a
                ' later sheet's hierarchy pass continues filling LocalGroupList from where the
                ' previous sheet stopped.
                intGroups = 0
                SheetNumber = 0

                ' Ceiling division for the number of sheets this dataset spans. Example: k 70000
                ' with RowLimit 65534 gives 2, and k 101 gives 1. The loop bound is taken here,
                ' before k is reused below as the time-step counter.
                NoSheets = (k \ RowLimit) + CInt(IIf(k Mod RowLimit <> 0, 1, 0))
                For q = 0 To NoSheets - 1
                    SheetNumber += 1

                    ' The first sheet carries the bare SheetName and later sheets append their
                    ' number, so the second sheet is SheetName followed by 2. A name missing from
                    ' the workbook raises an error that goes to ErrHandler.
                    Sheet = xlbook.Worksheets(.SheetName & IIf(SheetNumber = 1, "", SheetNumber).ToString)
                    Sheet.select()

                    ' Node rows on this sheet: the last sheet holds the remainder and earlier ones
                    ' hold a full RowLimit. Example: 70000 nodes give 65534 on the first sheet and
                    ' 4466 on the second.
                    SheetRowCount = .NoOutputNodes Mod RowLimit
                    ' Sheets before the last one are full, so their node rows reach RowLimit.
                    If NoSheets > 1 And SheetNumber <> NoSheets Then SheetRowCount = RowLimit

                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Highlighting Steady-State and Last Orbit"
                    LogStream.WriteLine(Msg)

                    If tarpPreference.DebugDataset Then MsgBox(Msg)

                    ' DataCol starts one past LeftColumnCount and is bumped before each output
                    ' step is used. With LeftColumnCount 3, the first output step therefore lands
                    ' in column 5 and column 4 stays free for the group name that GroupKey reads.
                    ' Steps whose OutputTimeStepsBool is False add no column.
                    DataCol = LeftColumnCount + 1
                    ColStart = -1
                    Dim ColEnd As Integer = -1

                    For k = 0 To .NoTimesteps - 1
                        If .OutputTimeStepsBool(k) Then DataCol += 1

                        ' The steady-state step and every step from LastCycleStart to LastCycleEnd
                        ' inclusive get a bold italic header. The steady-state step is styled but
                        ' kept out of the ColStart to ColEnd range, so the summaries cover only
                        ' the last cycle. Example: LeftColumnCount 3, all steps output, SSIndex 10
                        ' and a last cycle of 20 to 29 give a styled column 15 and a range of 25
                        ' to 34.
                        If k = .SSIndex Or (k >= .LastCycleStart And k <= .LastCycleEnd) Then

                            Sheet.cells(HeaderRow, DataCol).Font.Italic = True
                            Sheet.cells(HeaderRow, DataCol).Font.Bold = True
                            If ColStart = -1 AndAlso k <> .SSIndex Then ColStart = DataCol
                            If k <> .SSIndex Then ColEnd = DataCol
                        End If
                    Next

                    ' 16384 and 256 are the column limits of Excel 2007 and later and of earlier
                    ' versions, and the summary columns have to end at or before this column.
                    If CSng(xlbook.Application.Version.ToString.Trim) >= 12 Then
                        'Excel 2007 output format
                        MaxColumn = 16384
                    Else
                        MaxColumn = 256

                    End If

                    ' When the enabled summary columns would run past MaxColumn, DataCol moves
                    ' left so they end exactly at MaxColumn, and ColEnd is clamped to the new
                    ' DataCol. Example: MaxColumn 256, DataCol 255 and Min, Avg and Max on give
                    ' 258, so DataCol becomes 253 and the summaries take columns 254 to 256, over
                    ' the last data columns.
                    If DataCol + IIf(.IncludeMin, 1, 0) + IIf(.IncludeAvg, 1, 0) +
                        IIf(.IncludeMax, 1, 0) + IIf(.IncludeTimeMin, 1, 0) +
                        IIf(.IncludeTimeMax, 1, 0) + IIf(.IncludeDelta, 1, 0) >
                        MaxColumn Then
                        DataCol = (MaxColumn) - (IIf(.IncludeMin, 1, 0) + IIf(.IncludeAvg, 1, 0) +
                        IIf(.IncludeMax, 1, 0) + IIf(.IncludeTimeMin, 1, 0) +
                        IIf(.IncludeTimeMax, 1, 0) + IIf(.IncludeDelta, 1, 0))
                        If ColEnd > DataCol Then ColEnd = DataCol
                    End If

                    ' When no last-cycle column was found, both branches set the range to the
                    ' single column DataCol, so each summary reduces to the last output column.
                    If ColStart = -1 And ColEnd = -1 Then
                        If .SourceParameter <> "G" Then
                            ColStart = DataCol
                            ColEnd = DataCol
                        Else
                            ColStart = DataCol
                            ColEnd = DataCol
                        End If

                    End If

                    If FormOutput Then
                        Status.Panels(0).Text = .SheetName & ":Formatting DataSets:Min/Avg/Max"
                        Status.Panels(2).Text = ""
                    End If

                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Min, Max, Avg Formulas"
                    LogStream.WriteLine(Msg)

                    If tarpPreference.DebugDataset Then MsgBox(Msg)

                    ' With ColumnCount at 5, FallbackColumn becomes 8. It is the column part of the
                    ' fallback reference that the summary formulas use when the first range cell
                    ' is blank. ColumnCount + 2 must fit in a Byte.
                    FallbackColumn = CByte(ColumnCount + 2)

                    FallbackColumn += 1

                    ' ColumnCount is 5 here, so this adjustment does not run and FallbackColumn
                    ' stays at 8.
                    If ColumnCount = 0 Then
                        FallbackColumn += 1
                    End If

                    If ColStart <> -1 And ColEnd <> -1 Then
                        ' m counts the summary columns written on this sheet; each one goes to
                        ' column DataCol + m. Both fill-downs use m as the width of the summary
                        ' block.
                        m = 0
                        If .IncludeMin Then
                            m += 1
                            ' These bound checks only write to the log and do not stop the header
                            ' and formula writes that follow.
                            If DataCol + m > 65536 Then
                                LogStream.WriteLine("IncludeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                            End If

                            If HeaderRow + 1 > MaxColumn Then
                                LogStream.WriteLine("IncludeMin Error:: AdditionalOffset+1 > " & MaxColumn & " For Non-Transposed Data")
                            End If

                            ' Row HeaderRow - 1 gets the column number label, e.g. "(251)
                            ' Min", because the addition is done before the concatenation. Row
                            ' HeaderRow gets the plain name, and the formula goes into the
                            ' first node row only.
                            If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, DataCol + m).value2 = "(" & DataCol + m & ") Min"
                            Sheet.cells(HeaderRow, DataCol + m).value2 = "Min"
                            ' The formula goes into the first node row only. RowChar is followed
                            ' by no row number, so in R1C1 text each reference points at the
                            ' formula's own row, and the fill-down gives each row its own range.
                            ' Example: ColStart 25, ColEnd 34 and FallbackColumn 8 return column 8
                            ' of the row when column 25 is blank, and the minimum of columns 25 to
                            ' 34 otherwise.
                            Sheet.cells(HeaderRow + 1, DataCol + m).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MIN(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                            LogStream.WriteLine("Added Min Data")
                        End If

                        If .IncludeAvg Then
                            m += 1
                            If DataCol + m > 65536 Then
                                LogStream.WriteLine("IncludeAvg Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                            End If
                            If HeaderRow + 1 > MaxColumn Then
                                LogStream.WriteLine("IncludeAvg Error:: AdditionalOffset+1 > " & MaxColumn & " For Non-Transposed Data")
                            End If

                            If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, DataCol + m).value2 = "(" & DataCol + m & ") Avg"
                            Sheet.cells(HeaderRow, DataCol + m).value2 = "Avg"
                            ' Follows the Min pattern with AVERAGE, which leaves empty cells out
                            ' of the mean; only a blank first cell switches to the fallback value.
                            Sheet.cells(HeaderRow + 1, DataCol + m).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",AVERAGE(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                            LogStream.WriteLine("Added Avg Data")
                        End If

                        If .IncludeMax Then
                            m += 1
                            If DataCol + m > 65536 Then
                                LogStream.WriteLine("IncludeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                            End If
                            If HeaderRow + 1 > MaxColumn Then
                                LogStream.WriteLine("IncludeMax Error:: AdditionalOffset+1 > " & MaxColumn & " For Non-Transposed Data")
                            End If

                            If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, DataCol + m).value2 = "(" & DataCol + m & ") Max"
                            Sheet.cells(HeaderRow, DataCol + m).value2 = "Max"
                            ' Follows the Min pattern with MAX, so when the first last-cycle cell
                            ' is blank, Min, Avg and Max all show the same fallback value.
                            Sheet.cells(HeaderRow + 1, DataCol + m).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MAX(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                            LogStream.WriteLine("Added Max Data")
                        End If

                        If .IncludeTimeMin Then
                            m += 1
                            If DataCol + m > 65536 Then
                                LogStream.WriteLine("IncludeTimeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                            End If
                            If HeaderRow + 1 > MaxColumn Then
                                LogStream.WriteLine("IncludeTimeMin Error:: AdditionalOffset+1 > " & MaxColumn & " For Non-Transposed Data")
                            End If

                            If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, DataCol + m).value2 = "(" & DataCol + m & ") TimeMin"
                            Sheet.cells(HeaderRow, DataCol + m).value2 = "TimeMin"
                            ' INDEX reads HeaderRow, which holds the time of
                            ' each column. MATCH with 0 returns the first exact match, so a tied
                            ' minimum reports the earliest column. Its blank fallback carries a
                            ' row part of 2, unlike the Min, Avg and Max fallbacks.
                            Sheet.cells(HeaderRow + 1, DataCol + m).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & "2" & ColChar & FallbackColumn.ToString & ",INDEX(" & RowChar & HeaderRow & ColChar & ColStart & ":" & RowChar & HeaderRow & ColChar & ColEnd & ",MATCH(MIN(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ")," & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ",0)))"
                            LogStream.WriteLine("Added TimeMin Data")
                        End If

                        If .IncludeTimeMax Then
                            m += 1
                            If DataCol + m > 65536 Then
                                LogStream.WriteLine("IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                            End If
                            If HeaderRow + 1 > MaxColumn Then
                                LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & MaxColumn & " For Non-Transposed Data")
                            End If

                            If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, DataCol + m).value2 = "(" & DataCol + m & ") TimeMax"
                            Sheet.cells(HeaderRow, DataCol + m).value2 = "TimeMax"
                            ' Mirrors TimeMin with MAX, so a tied maximum also reports the time of
                            ' the earliest matching column in HeaderRow.
                            Sheet.cells(HeaderRow + 1, DataCol + m).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & "2" & ColChar & FallbackColumn.ToString & ",INDEX(" & RowChar & HeaderRow & ColChar & ColStart & ":" & RowChar & HeaderRow & ColChar & ColEnd & ",MATCH(MAX(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ")," & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ",0)))"
                            LogStream.WriteLine("Added TimeMax Data")
                        End If

                        If .IncludeDelta Then
                            m += 1
                            If DataCol + m > 65536 Then
                                LogStream.WriteLine("IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                            End If

                            If HeaderRow + 1 > MaxColumn Then
                                LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & MaxColumn & " For Non-Transposed Data")
                            End If

                            If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, DataCol + m).value2 = "(" & DataCol + m & ") Delta"
                            Sheet.cells(HeaderRow, DataCol + m).value2 = "Delta"
                            ' Delta is the Max expression minus the Min expression, each with its
                            ' own blank fallback, so a blank first cell gives the fallback value
                            ' minus itself. Example: last-cycle values from 3 to 9 give 6.
                            Sheet.cells(HeaderRow + 1, DataCol + m).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MAX(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ")) - IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MIN(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                            LogStream.WriteLine("Added Delta Data")
                        End If

                        ' Copies the first-row formulas down to the last node row on this sheet.
                        ' Example: 100 nodes with HeaderRow 1 fill rows 2 to 101. A single
                        ' node row already holds its formulas.
                        If m <> 0 And SheetRowCount <> 1 Then
                            Sheet.range(Sheet.cells(HeaderRow + 1, DataCol + 1).address & ":" & Sheet.cells(SheetRowCount + HeaderRow, DataCol + m).address).filldown()
                        End If

                    End If

                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Headers"
                    LogStream.WriteLine(Msg)

                    If tarpPreference.DebugDataset Then MsgBox(Msg)

                    'Add headers, then add formulas
                    Sheet.Cells(HeaderRow, 1) = "MajorGroup"

                    If LeftColumnCount > 2 Then
                        Sheet.Cells(HeaderRow, 2) = "MinorGroup"
                    End If

                    If LeftColumnCount > 3 Then
                        Sheet.Cells(HeaderRow, 3) = "SubGroup"
                    End If

                    If LeftColumnCount > 4 Then
                        Sheet.Cells(HeaderRow, 4) = "Sub2Group"
                    End If
                    If LeftColumnCount > 5 Then
                        Sheet.Cells(HeaderRow, 5) = "Sub3Group"
                    End If

                    Sheet.cells(HeaderRow, LeftColumnCount) = "Weighting"

                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Status Panel"
                    LogStream.WriteLine(Msg)

                    If FormOutput Then
                        Status.Panels(0).Text = .SheetName & ":Formatting DataSets:Group Lookups"
                        Status.Panels(2).Text = ""
                    End If

                    'HACKAROUND
                    'The next few lines devise a method by which group names are output
                    'Does run, issue was because of attempting to output stuff in rows of 65536 while having a group count higher than this
                    'Just be sensitive to this with weighting
                    If tarpGroups.Count >= 0 And .SourceParameter <> "G" Then 'Check of Group Navigation Pane
                        ' This branch runs only for SourceParameter other than G. It covers the
                        ' node group, weighting, group value, parameter value and hierarchy
                        ' imports. For G, the sheet goes straight to the summary extension and row
                        ' hiding steps.
                        Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated"
                        LogStream.WriteLine(Msg)

                        ' RowEnd is saved so the group value and parameter value imports can
                        ' advance it, and it is restored before the hierarchy rows are built.
                        Aoff = RowEnd
                        ' Check is not set to True anywhere in this method, so the #NAME? repair
                        ' pass below is skipped by its GoTo.
                        Check = False 'Use propercase version for VBA run

                        ' The sentinel fails this test, so a dataset without local groups gets no
                        ' node group, weighting or group value import. Its parameter values may
                        ' still be imported below.
                        If Not IsNothing(.LocalGroupList) Then
                            If .LocalGroupList.GetUpperBound(0) > 0 OrElse
                                Not IsNothing(.LocalGroupList(0)) Then

                                'Node By Node Group References
                                Dim Majors(.NodeList.GetUpperBound(0)) As String
                                ' These arrays are sized from NodeList but indexed by
                                ' OutputNodeList position, so OutputNodeList must not be longer
                                ' than NodeList. A node with no hierarchy match keeps Nothing in
                                ' all five and writes empty fields.
                                Dim Minors(.NodeList.GetUpperBound(0)) As String
                                Dim Subs(.NodeList.GetUpperBound(0)) As String
                                Dim Sub2s(.NodeList.GetUpperBound(0)) As String
                                Dim Sub3s(.NodeList.GetUpperBound(0)) As String

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Adding Group Definition File"
                                LogStream.WriteLine(Msg)

                                ' The bare scratch name is tried first, then names with _1, _2 and
                                ' so on before the log file's base name. sbyFN is a Byte, so once
                                ' 255 numbered names are taken the next increment overflows and
                                ' goes to ErrHandler.
                                strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData" & FSO.GetBaseName(LogFile) & ".csv_TARP"
                                sbyFN = 0

                                While FSO.FileExists(strFileName)
                                    'Iterate Filename
                                    sbyFN += 1
                                    strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData_" & sbyFN.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                                End While
                                ' When the writer comes back Nothing, the message box appears and
                                ' the next WriteLine on the missing stream raises an error that
                                ' ErrHandler reports.
                                TextStream = OpenStreamWriter(strFileName, True, True, True)
                                If IsNothing(TextStream) Then MsgBox("Error opening TextStream for:" & vbCrLf & strFileName)

                                ' The query table treats this header line as its field row.
                                ' Imported at row 2, it lands on the header row when HeaderRow is
                                ' 2, and each node line goes to the row below in OutputNodeList
                                ' order.
                                Select Case ColumnCount
                                    Case 5
                                        TextStream.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group|Sub3Group")
                                    Case 4
                                        TextStream.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group")
                                    Case 3
                                        TextStream.WriteLine("MajorGroup|MinorGroup|SubGroup")
                                    Case 2
                                        TextStream.WriteLine("MajorGroup|MinorGroup")
                                    Case 1
                                        TextStream.WriteLine("MajorGroup")
                                End Select

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping through Group Definitions"
                                LogStream.WriteLine(Msg)

                                ' The hierarchy list is built from the groups tarpGroups holds for this call.
                                MakeNodeGroupHierarchyList(False, Nothing, Nothing)
                                ' Runs over OutputNodeList in its current order, before the
                                ' QuickSort below reorders it. The key drops every minus sign, not
                                ' only a leading one.
                                For i = 0 To .OutputNodeList.GetUpperBound(0)
                                    strFNKey = .OutputNodeList(i).Replace("-", "")

                                    ' BinarySearch needs HierarchyNodeList sorted and returns -1
                                    ' when the key is not found. The check that follows also
                                    ' accepts a key equal to element 0 that the search reported
                                    ' missing.
                                    j = BinarySearch(strFNKey, HierarchyNodeList)
                                    If j = -1 And .OutputNodeList(i).Replace("-", "") = HierarchyNodeList(0) Then j = 0
                                    If j <> -1 Then
                                        ' Duplicate node names sit next to each other in the
                                        ' sorted list, so this steps back to the first of them,
                                        ' and a duplicated node takes the earliest entry's groups.
                                        While j > 0 AndAlso HierarchyNodeList(j) = HierarchyNodeList(j - 1)
                                            j -= 1
                                        End While
                                        Dim strSplit() As String

                                        ' Each hierarchy entry is pipe-joined text of five levels.
                                        ' An entry with fewer than five fields raises an index
                                        ' error, which goes to ErrHandler.
                                        strSplit = HierarchyNodeHierarchy(j).Split("|"c)
                                        Majors(i) = strSplit(0)
                                        Minors(i) = strSplit(1)
                                        Subs(i) = strSplit(2)
                                        Sub2s(i) = strSplit(3)
                                        Sub3s(i) = strSplit(4)
                                    End If

                                    Select Case ColumnCount
                                        Case 5
                                            TextStream.WriteLine(Majors(i) & "|" & Minors(i) & "|" & Subs(i) & "|" & Sub2s(i) & "|" & Sub3s(i))
                                        Case 4
                                            TextStream.WriteLine(Majors(i) & "|" & Minors(i) & "|" & Subs(i) & "|" & Sub2s(i))
                                        Case 3
                                            TextStream.WriteLine(Majors(i) & "|" & Minors(i) & "|" & Subs(i))
                                        Case 2
                                            TextStream.WriteLine(Majors(i) & "|" & Minors(i))
                                        Case 1
                                            ' Appending an empty string turns a Nothing entry into
                                            ' an empty output line.
                                            TextStream.WriteLine(Majors(i) & "")
                                    End Select

                                Next

                                'These properly formats the TABLE
                                TextStream.Close()

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Group Definitions Query"
                                LogStream.WriteLine(Msg)

                                ' Only the pipe separates fields, and single quotes act as the
                                ' text qualifier. xlOverwriteCells writes over existing cells
                                ' instead of inserting rows. Refresh with BackgroundQuery False
                                ' finishes the import before the next statement runs, which the
                                ' delete and the Kill rely on. QueryTables(1) is the table just
                                ' added only because every import's table is deleted before the
                                ' next one is added.
                                qt = Sheet.querytables.Add(Connection:="TEXT;" & strFileName, Destination:=Sheet.cells(2, 1))

                                With qt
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

                                'This line deletes the querytable from the active worksheet
                                Sheet.QueryTables(1).Delete()

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleted Group Definitions Query"
                                LogStream.WriteLine(Msg)

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Replacing Illegal #NAME?s"
                                LogStream.WriteLine(Msg)

                                With xlbook.Worksheets(.SheetName)
                                    ' The With block is entered, but the jump leaves before the
                                    ' scratch file is read back.
                                    If Not Check Then GoTo Nextstep
                                    Dim TextStream2 As New StreamReaderPlus(strFileName)
                                    Dim LineIn As String
                                    LineIn = TextStream2.ReadLine()

                                    ' When this pass runs, the header line is read first and the
                                    ' first group line maps to row 3. A line holding a pipe
                                    ' followed by + or - has any cell showing #NAME? rewritten as
                                    ' apostrophe-prefixed text, so Excel stops treating it as a
                                    ' formula.
                                    cRow = 2
                                    While True
                                        LineIn = TextStream2.ReadLine()
                                        cRow += 1
                                        If IsNothing(LineIn) Then Exit While
                                        If LineIn Like "*|[+-]*" Then
                                            For j = 1 To ColumnCount
                                                If .cells(cRow, j).text = "#NAME?" Then .cells(cRow, j).value = "'" & .cells(cRow, j).formula.substring(1)
                                            Next
                                        End If
                                    End While
                                    TextStream2.Close()
Nextstep:
                                End With

                                ' The scratch file is deleted once its contents are on the sheet,
                                ' which frees the bare name for the next scratch file.
                                Kill(strFileName)

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Defining Node Weighting File"
                                LogStream.WriteLine(Msg)

                                strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData" & FSO.GetBaseName(LogFile) & ".csv_TARP"
                                sbyFN = 0
                                While FSO.FileExists(strFileName)
                                    'Iterate Filename
                                    sbyFN += 1
                                    strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData_" & sbyFN.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                                End While
                                TextStream = OpenStreamWriter(strFileName, True, True, True)
                                If IsNothing(TextStream) Then MsgBox("Error opening TextStream for:" & vbCrLf & strFileName)
                                ' Weighting becomes the field row, and the lines below it follow
                                ' at column ColumnCount + 1, column 6, from row 2.
                                TextStream.WriteLine("Weighting")

                                'sort ouput nodes to select the proper weighting
                                QuickSort(.OutputNodeList, 0, .OutputNodeList.GetUpperBound(0), True, CompareOptions.LongThenString, .OutputNodeIndexes, Nothing, Nothing, Nothing, -1, False, "tarpObjects.CreateGroupsOnDataSetSheets", False)

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping through Weightings"
                                LogStream.WriteLine(Msg)

                                ' The loop walks NodeList, not OutputNodeList, so weights are
                                ' written in NodeList order, one line for each node found in the
                                ' output list.
                                For i = 0 To .NodeList.GetUpperBound(0)

                                    ' A node matches either as written or without its first
                                    ' character, which covers a leading minus since those were
                                    ' stripped from OutputNodeList. Or evaluates both searches
                                    ' every time.
                                    If BinarySearch(.NodeList(i), .OutputNodeList) <> -1 Or BinarySearch(.NodeList(i).Substring(1), .OutputNodeList) <> -1 Then
                                        ' A first weighting entry of * gives every output node
                                        ' weight 1.0. Otherwise each node's dash-free name is
                                        ' looked up in WeightingNodes, which BinarySearch needs
                                        ' sorted, and a node that is not listed gets 0.0.
                                        If AdditionalFiles.WeightingNodes(0) = "*" Then
                                            TextStream.WriteLine("1.0")
                                        Else
                                            strFNKey = .NodeList(i).Replace("-", "")
                                            j = BinarySearch(strFNKey, AdditionalFiles.WeightingNodes)

                                            If j = -1 Then
                                                TextStream.WriteLine("0.0") 'THIS HAPPENS IF A NODE IS SUMMED, BUT NO WEIGHTING IS GIVEN
                                            Else
                                                TextStream.WriteLine(AdditionalFiles.WeightingValues(j))
                                            End If
                                        End If
                                    End If

                                Next
                                TextStream.Close()

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Weighting Query"
                                LogStream.WriteLine(Msg)

                                'Below here no longer pertains to GMS Interop

                                qt = Sheet.querytables.Add(Connection:="TEXT;" & strFileName, Destination:=Sheet.cells(2, ColumnCount + 1))

                                ' Uses the same import settings as the group definition import;
                                ' only the source file and the destination column differ.
                                With qt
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

                                'This line deletes the querytable from the active worksheet
                                Sheet.QueryTables(1).Delete()

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleting Weighting Query"
                                LogStream.WriteLine(Msg)

                                Kill(strFileName)

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Defining Group Names/Values File"
                                LogStream.WriteLine(Msg)

                                ' The group value file has no header line, so the query table's
                                ' field row is the first group line itself, placed at the
                                ' destination row.
                                strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData" & FSO.GetBaseName(LogFile) & ".csv_TARP"
                                sbyFN = 0
                                While FSO.FileExists(strFileName)
                                    'Iterate Filename
                                    sbyFN += 1
                                    strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData_" & sbyFN.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                                End While

                                TextStream = OpenStreamWriter(strFileName, True, True, True)
                                If IsNothing(TextStream) Then MsgBox("Error opening TextStream for:" & vbCrLf & strFileName)
                                ' v counts the lines written. It decides whether an import is
                                ' needed and how far RowEnd moves afterwards.
                                v = 0

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping for Group Names/Values File"
                                LogStream.WriteLine(Msg)

                                For j = 0 To .LocalGroupList.GetUpperBound(0)
                                    strLineOut = ""
                                    ' Levels are 0-based, so a group is kept only when its level
                                    ' plus one fits in ColumnCount. With ColumnCount 5, levels 0
                                    ' to 4 are kept and deeper ones are skipped.
                                    If .LocalGroupLevel(j) + 1 > ColumnCount Then GoTo Nextgrp
                                    Select Case .LocalGroupLevel(j)
                                        Case 0
                                            strLineOut = "Major"
                                        Case 1
                                            strLineOut = "Minor"
                                        Case 2
                                            strLineOut = "Sub"
                                        Case 3
                                            strLineOut = "Sub2"
                                        Case 4
                                            strLineOut = "Sub3"
                                    End Select
                                    ' Each line holds the type label, then the name indented two
                                    ' spaces per level, then one value per output time step.
                                    ' Example: a level 1 group gives Minor, then the name after
                                    ' two spaces, then its values.
                                    strLineOut += "|" & Space(2 * .LocalGroupLevel(j)) & .LocalGroupList(j)

                                    ' OutputTimeStepsBool filters the steps here, the same way it
                                    ' filters the data columns, and the index stops one short of
                                    ' LocalGroupData's second upper bound.
                                    For k = 0 To .LocalGroupData.GetUpperBound(1) - 1
                                        If .OutputTimeStepsBool(k) Then strLineOut += "|" & .LocalGroupData(j, k)
                                    Next

                                    TextStream.WriteLine(strLineOut)
                                    v += 1
Nextgrp:

                                Next

                                'These properly formats the TABLE
                                TextStream.Close()

                                ' If v treats any nonzero count as True, so an empty file is not
                                ' imported but is still deleted below.
                                If v Then

                                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Group Names/Values Query"
                                    LogStream.WriteLine(Msg)

                                    ' Group value rows start at the first free row below the
                                    ' nodes, with the type label in column LeftColumnCount and the
                                    ' name in the next column. Example: RowEnd 101 and HeaderRow 1
                                    ' start them at row 102.
                                    qt = Sheet.querytables.Add(Connection:="TEXT;" & strFileName, Destination:=Sheet.cells(RowEnd + HeaderRow, LeftColumnCount))

                                    With qt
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

                                    ' RowEnd advances past the imported lines so parameter rows
                                    ' start below them. Example: 12 group lines move RowEnd from
                                    ' 101 to 113.
                                    RowEnd += v

                                    'This line deletes the querytable from the active worksheet
                                    Sheet.QueryTables(1).Delete()
                                    ' This addresses the sheet by the bare SheetName, which is the
                                    ' dataset's first sheet even when Sheet is a later numbered
                                    ' one. A:IV covers the 256 columns of the older format.
                                    xlbook.Worksheets(.SheetName).Columns("A:IV").EntireColumn.Autofit()

                                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleting Group Names/Values Query"
                                    LogStream.WriteLine(Msg)
                                End If
                                Kill(strFileName)

                            End If
                        End If

                        ' Needs at least one entry and a non-Nothing first entry. The sentinel
                        ' set below, a single Nothing entry, skips the parameter
                        ' import.
                        If Not IsNothing(.LocalParameterList) AndAlso .LocalParameterList.GetUpperBound(0) >= 0 AndAlso
                            Not IsNothing(.LocalParameterList(0)) Then

                            'Parameters
                            Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Defining Parameter Value File"
                            LogStream.WriteLine(Msg)

                            strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData" & FSO.GetBaseName(LogFile) & ".csv_TARP"
                            sbyFN = 0

                            While FSO.FileExists(strFileName)
                                'Iterate Filename
                                sbyFN += 1
                                strFileName = tarpGlobals.TARPScratchDirectory & "\GroupParamData_" & sbyFN.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                            End While

                            TextStream = OpenStreamWriter(strFileName, True, True, True)
                            If IsNothing(TextStream) Then MsgBox("Error opening TextStream for:" & vbCrLf & strFileName)
                            v = 0

                            Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping for Parameter Value File"
                            LogStream.WriteLine(Msg)

                            Dim x As Integer

                            'Output parameters in non diff format
                            For j = 0 To .LocalParameterList.GetUpperBound(0)
                                'for parameters, make it so that their node list is separated by comma
                                If tarpParameters(.LocalParameterList(j)).ParameterType <> ParameterTypes.Difference Then
                                    ' Parameters other than Difference are written in this first
                                    ' pass and Difference parameters in the second pass, so
                                    ' Difference rows always follow the others on the sheet.
                                    strLineOut = ""
                                    ' The Difference case cannot match in this pass because the
                                    ' test above excludes that type.
                                    Select Case tarpParameters(.LocalParameterList(j)).ParameterType
                                        Case ParameterTypes.Difference
                                            strLineOut = "Difference("
                                        Case ParameterTypes.MaxGroup
                                            strLineOut = "MaxGroup("
                                        Case ParameterTypes.MaxNodes
                                            strLineOut = "MaxNodes("
                                        Case ParameterTypes.MinGroup
                                            strLineOut = "MinGroup("
                                        Case ParameterTypes.MinNodes
                                            strLineOut = "MinNodes("
                                    End Select
                                    With tarpParameters(.LocalParameterList(j))
                                        For k = 0 To .NodesInParameter.GetUpperBound(0)
                                            If .NodesInParameter(k) <> "" Then strLineOut += .NodesInParameter(k) & ","
                                        Next
                                        ' The node list is built with a trailing comma, which this
                                        ' Mid assignment overwrites with the closing parenthesis.
                                        ' Example: nodes A and B give MaxNodes(A,B, and then
                                        ' MaxNodes(A,B). With no non-empty nodes, the character
                                        ' replaced is the opening parenthesis itself.
                                        Mid(strLineOut, strLineOut.Length, 1) = ")"
                                        ' Each line then carries the parameter name and one value
                                        ' per output step, in the form type with nodes, pipe,
                                        ' name, pipe, values.
                                        strLineOut += "|" & .ParameterName

                                        ' CurrentDataSet is named in full because inside this With
                                        ' block the leading dot refers to the parameter. Only
                                        ' steps whose OutputTimeStepsBool is True get a value, so
                                        ' the columns line up with the data columns.
                                        For x = 0 To CurrentDataSet.LocalParameterData.GetUpperBound(1) - 1
                                            If CurrentDataSet.OutputTimeStepsBool(x) Then strLineOut += "|" & CurrentDataSet.LocalParameterData(j, x)
                                        Next
                                    End With

                                    TextStream.WriteLine(strLineOut)
                                    v += 1
                                End If

                            Next
                            'Output parameters in diff format
                            For j = 0 To .LocalParameterList.GetUpperBound(0)
                                'for parameters, make it so that their node list is separated by comma
                                If tarpParameters(.LocalParameterList(j)).ParameterType = ParameterTypes.Difference Then
                                    ' The second pass takes only Difference parameters, in
                                    ' LocalParameterList order, and the other Select cases cannot
                                    ' match here.
                                    strLineOut = ""

                                    Select Case tarpParameters(.LocalParameterList(j)).ParameterType
                                        Case ParameterTypes.Difference
                                            strLineOut = "Difference("
                                        Case ParameterTypes.MaxGroup
                                            strLineOut = "MaxGroup("
                                        Case ParameterTypes.MaxNodes
                                            strLineOut = "MaxNodes("
                                        Case ParameterTypes.MinGroup
                                            strLineOut = "MinGroup("
                                        Case ParameterTypes.MinNodes
                                            strLineOut = "MinNodes("
                                    End Select

                                    With tarpParameters(.LocalParameterList(j))
                                        For k = 0 To .NodesInParameter.GetUpperBound(0)
                                            If .NodesInParameter(k) <> "" Then strLineOut += .NodesInParameter(k) & ","
                                        Next
                                        Mid(strLineOut, strLineOut.Length, 1) = ")"
                                        strLineOut += "|" & .ParameterName
                                        For x = 0 To CurrentDataSet.LocalParameterData.GetUpperBound(1) - 1
                                            If CurrentDataSet.OutputTimeStepsBool(x) Then strLineOut += "|" & CurrentDataSet.LocalParameterData(j, x)
                                        Next
                                    End With

                                    TextStream.WriteLine(strLineOut)
                                    v += 1
                                End If

                            Next

                            'These properly formats the TABLE
                            TextStream.Close()

                            ' Parameter value rows start right below the group value rows because
                            ' RowEnd already counts those, and RowEnd then moves past the
                            ' parameter rows as well.
                            If v Then

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Parameter Value Query"
                                LogStream.WriteLine(Msg)

                                qt = Sheet.querytables.Add(Connection:="TEXT;" & strFileName, Destination:=Sheet.cells(RowEnd + HeaderRow, LeftColumnCount))

                                With qt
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

                                'Delete Parameter Queries and Connections
                                Sheet.QueryTables(1).Delete()

                                RowEnd += v

                                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleted Parameter Value Query"
                                LogStream.WriteLine(Msg)

                            End If
                            Kill(strFileName)
                        End If

                        ' RowEnd goes back to the row just below the nodes, so the hierarchy rows
                        ' built next are imported starting at that same row and the later
                        ' fill-down is measured from there.
                        RowEnd = Aoff
                        'Calculations

                        If .SourceParameter = "T" Or .SourceParameter Like "Q*" Or .SourceParameter = "C" Then

                            ' This calculation branch runs for SourceParameter T, C, or any value
                            ' starting with Q.
                            Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Calculation Formulas (Not Transposed)"
                            LogStream.WriteLine(Msg)

                            If tarpPreference.DebugDataset Then MsgBox(Msg)

                            If ColumnNumberHeadersIncluded Then
                                ' The ranges are built only when column-number headers are
                                ' included. They start at row 3, the first node row when HeaderRow
                                ' is 2, and end at the last node row of this sheet, with columns 1
                                ' to 5 holding the imported group names per level.
                                MajorRange = RowChar & "3" & ColChar & "1:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "1"
                                MinorRange = RowChar & "3" & ColChar & "2:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "2"
                                SubRange = RowChar & "3" & ColChar & "3:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "3"
                                Sub2Range = RowChar & "3" & ColChar & "4:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "4"
                                Sub3Range = RowChar & "3" & ColChar & "5:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "5"
                                ' WeightRange is the column LeftColumnCount over the node rows.
                                ' ValueRange leaves ColChar without a number, so in R1C1 text it
                                ' takes the formula's own column across the node rows.
                                WeightRange = RowChar & "3" & ColChar & LeftColumnCount & ":" & RowChar & (SheetRowCount + HeaderRow) & ColChar & LeftColumnCount
                                ValueRange = RowChar & "3" & ColChar & ":" & RowChar & (SheetRowCount + HeaderRow) & ColChar

                                'This formula includes checks to make sure only nodes that are YES are added
                                GroupKey = "TRIM(" & RowChar & ColChar & LeftColumnCount + 1 & ")"

                                ' For a T dataset with this preference, INDIRECT with FALSE reads
                                ' the chosen range text as R1C1, and the range is picked by the
                                ' label in column LeftColumnCount. When the group's weight sum is
                                ' nonzero, the weighted total is divided by it; when the sum is
                                ' zero, the plain sum is divided by the count of matching nodes.
                                If tarpPreference.ReturnUnweightedForZeroWeightingSum And .SourceParameter = "T" Then
                                    GroupFormula = "=IF(SUMIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & WeightRange & ")<>0,SUMPRODUCTIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & ValueRange & "," & WeightRange & ")/SUMIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & WeightRange & "),SUMIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & ValueRange & ")/COUNTIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "))"
                                Else
                                    'Major sums by weighting its subgroups
                                    'Minor sums by weighting its subgroups
                                    If .SourceParameter = "T" Then
                                        ' Nested IFs choose the level range by the label in column
                                        ' LeftColumnCount. Each weighted total is divided by the
                                        ' group's weight sum, because the IIf conditions here are
                                        ' all True. A label outside the five levels yields an
                                        ' empty string.
                                        GroupFormula = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMPRODUCTIF(" & MajorRange & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MajorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMPRODUCTIF(" & MinorRange & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MinorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMPRODUCTIF(" & SubRange & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & SubRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",SUMPRODUCTIF(" & Sub2Range & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub2Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub3"",SUMPRODUCTIF(" & Sub3Range & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub3Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & ","""")))))"
                                    Else
                                        ' For Q and C datasets the IIf conditions are False, so no
                                        ' divisor is appended and each level returns the plain sum
                                        ' of matching values.
                                        GroupFormula = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMIF(" & MajorRange & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MajorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMIF(" & MinorRange & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MinorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMIF(" & SubRange & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & SubRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",SUMIF(" & Sub2Range & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub2Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub3"",SUMIF(" & Sub3Range & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub3Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & ","""")))))"
                                    End If
                                End If

                            End If

                            ' Progress restarts for the group pass, and LimitCount grows in steps
                            ' of PercentComplete.
                            LimitCount = 0

                            If FormOutput Then
                                Status.Panels(0).Text = .SheetName & ":Formatting DataSets:Group Calculation"
                                Status.Panels(2).Text = ""
                            End If

                            'Post Import Adds
                            For i = 1 To tarpGroups.Count
                                ' HasNodes is cleared on every group and recomputed below, so
                                ' flags left from an earlier sheet or dataset do not carry over.
                                tarpGroups(i - 1).HasNodes = False
                            Next

                            'PROCESS GROUPS
                            For i = 1 To tarpGroups.Count
                                ' A group counts as having nodes when NodesInGroup's upper bound
                                ' is above 0; the checks below read index 1 as its first node. Its
                                ' ancestors are flagged too, up to four levels, enough for five
                                ' levels, stopping at the first Root parent.
                                If tarpGroups(i - 1).NodesInGroup.GetUpperBound(0) > 0 Then
                                    tarpGroups(i - 1).HasNodes = True
                                    If tarpGroups(i - 1).ParentGroup <> "Root" Then
                                        tarpGroups(tarpGroups(i - 1).ParentGroup).HasNodes = True
                                        If tarpGroups(tarpGroups(i - 1).ParentGroup).ParentGroup <> "Root" Then
                                            tarpGroups(tarpGroups(tarpGroups(i - 1).ParentGroup).ParentGroup).HasNodes = True
                                            If tarpGroups(tarpGroups(tarpGroups(i - 1).ParentGroup).ParentGroup).ParentGroup <> "Root" Then
                                                tarpGroups(tarpGroups(tarpGroups(tarpGroups(i - 1).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                                If tarpGroups(tarpGroups(tarpGroups(tarpGroups(i - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup <> "Root" Then
                                                    tarpGroups(tarpGroups(tarpGroups(tarpGroups(tarpGroups(i - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next

                            strFileName = tarpGlobals.TARPScratchDirectory & "\GroupInfo" & FSO.GetBaseName(LogFile) & ".csv_TARP"
                            sbyFN = 0
                            While FSO.FileExists(strFileName)
                                'Iterate Filename
                                sbyFN += 1
                                strFileName = tarpGlobals.TARPScratchDirectory & "\GroupInfo_" & sbyFN.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                            End While
                            TextStream = New StreamWriterPlus(strFileName)
                            ' r keeps the start row for this file's import, because RowEnd
                            ' advances with every hierarchy line written below.
                            r = RowEnd
                            'Track a list of those Groups which are actually output

                            For i = 1 To tarpGroups.Count
                                ' Only Major groups that have nodes start a walk. The nested loops
                                ' visit their Minor, Sub, Sub2 and Sub3 descendants depth-first,
                                ' each filtered on HasNodes, so the file lists each Major followed
                                ' by its whole subtree.
                                If tarpGroups(i - 1).GroupLevel = 1 And tarpGroups(i - 1).HasNodes Then
                                    ' Msg is set but not logged here; it only marks the group in
                                    ' progress for ErrHandler if this pass fails.
                                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group " & tarpGroups(i - 1).GroupName.ToUpper
                                    If IsNothing(.LocalGroupList) Then
                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                    End If
                                    ' LocalGroupList is overwritten from slot intGroups as the
                                    ' hierarchy is written. Keeping at least 10 spare slots and
                                    ' growing by 100 avoids a resize for each entry.
                                    If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                    End If

                                    ' The guard above admits only level 1, so Case 1 is the branch
                                    ' taken.
                                    Select Case tarpGroups(i - 1).GroupLevel
                                        Case 1
                                            TextStream.WriteLine("Major|" & tarpGroups(i - 1).GroupName.Trim.ToUpper)
                                            If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                            End If
                                            ' LocalGroupList gets the hierarchy names in file
                                            ' order, indented two spaces per level below Major, so
                                            ' its order matches the rows placed on the sheet.
                                            .LocalGroupList(intGroups) = tarpGroups(i - 1).GroupName.Trim.ToUpper
                                            intGroups += 1
                                            RowEnd += 1
                                            ' A nonzero upper bound counts as True. A group whose
                                            ' NodesInGroup(1) is not empty has its own nodes and
                                            ' is repeated at each lower level the left columns
                                            ' allow. Example: with LeftColumnCount 3, a Major A
                                            ' with its own nodes gives Major A and then Minor A
                                            ' before its Minor children.
                                            If tarpGroups(i - 1).NodesInGroup.GetUpperBound(0) Then
                                                If tarpGroups(i - 1).NodesInGroup(1) <> "" Then
                                                    If LeftColumnCount - iLowerGroupLeft > 1 Then
                                                        TextStream.WriteLine("Minor|" & Space(2) & tarpGroups(i - 1).GroupName.Trim.ToUpper)
                                                        RowEnd += 1
                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                        End If
                                                        .LocalGroupList(intGroups) = "  " & tarpGroups(i - 1).GroupName.ToUpper
                                                        intGroups += 1
                                                    End If
                                                    If LeftColumnCount - iLowerGroupLeft > 2 Then
                                                        TextStream.WriteLine("Sub|" & Space(4) & tarpGroups(i - 1).GroupName.Trim.ToUpper)
                                                        RowEnd += 1
                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                        End If
                                                        .LocalGroupList(intGroups) = "    " & tarpGroups(i - 1).GroupName.ToUpper
                                                        intGroups += 1
                                                    End If
                                                    If LeftColumnCount - iLowerGroupLeft > 3 Then
                                                        TextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(i - 1).GroupName.Trim.ToUpper)
                                                        RowEnd += 1
                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                        End If
                                                        .LocalGroupList(intGroups) = "      " & tarpGroups(i - 1).GroupName.ToUpper
                                                        intGroups += 1
                                                    End If
                                                    If LeftColumnCount - iLowerGroupLeft > 4 Then
                                                        TextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(i - 1).GroupName.Trim.ToUpper)
                                                        RowEnd += 1
                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                        End If
                                                        .LocalGroupList(intGroups) = "        " & tarpGroups(i - 1).GroupName.ToUpper
                                                        intGroups += 1
                                                    End If
                                                End If
                                            End If

                                            'Check for Minors
                                            For j = 1 To tarpGroups.Count
                                                ' Children are matched by ParentGroup equal to the
                                                ' parent's GroupName as stored, before any trimming
                                                ' or upper-casing.
                                                If tarpGroups(j - 1).GroupLevel = 2 And tarpGroups(j - 1).HasNodes And tarpGroups(j - 1).ParentGroup = tarpGroups(i - 1).GroupName Then

                                                    If LeftColumnCount - iLowerGroupLeft > 1 Then
                                                        TextStream.WriteLine("Minor|" & Space(2) & tarpGroups(j - 1).GroupName.Trim.ToUpper)
                                                        RowEnd += 1
                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                        End If
                                                        .LocalGroupList(intGroups) = "  " & tarpGroups(j - 1).GroupName.ToUpper
                                                        intGroups += 1
                                                    End If
                                                    If tarpGroups(j - 1).NodesInGroup.GetUpperBound(0) Then
                                                        If tarpGroups(j - 1).NodesInGroup(1) <> "" Then
                                                            If LeftColumnCount - iLowerGroupLeft > 2 Then
                                                                TextStream.WriteLine("Sub|" & Space(4) & tarpGroups(j - 1).GroupName.Trim.ToUpper)
                                                                RowEnd += 1
                                                                If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                End If
                                                                .LocalGroupList(intGroups) = "    " & tarpGroups(j - 1).GroupName.Trim.ToUpper
                                                                intGroups += 1
                                                            End If
                                                            If LeftColumnCount - iLowerGroupLeft > 3 Then
                                                                TextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(j - 1).GroupName.Trim.ToUpper)
                                                                RowEnd += 1
                                                                If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                End If
                                                                .LocalGroupList(intGroups) = "      " & tarpGroups(j - 1).GroupName.Trim.ToUpper
                                                                intGroups += 1
                                                            End If
                                                            If LeftColumnCount - iLowerGroupLeft > 4 Then
                                                                TextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(j - 1).GroupName.Trim.ToUpper)
                                                                RowEnd += 1
                                                                If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                End If
                                                                .LocalGroupList(intGroups) = "        " & tarpGroups(j - 1).GroupName.Trim.ToUpper
                                                                intGroups += 1
                                                            End If
                                                        End If
                                                    End If

                                                    'Check for Subs
                                                    For k = 1 To tarpGroups.Count
                                                        ' Sub groups follow the same rules one level down:
                                                        ' listed only when Sub rows are allowed, and
                                                        ' repeated at Sub2 and Sub3 when they hold nodes of
                                                        ' their own.
                                                        If tarpGroups(k - 1).HasNodes And tarpGroups(k - 1).GroupLevel = 3 And tarpGroups(k - 1).ParentGroup = tarpGroups(j - 1).GroupName Then
                                                            If LeftColumnCount - iLowerGroupLeft > 2 Then
                                                                TextStream.WriteLine("Sub|" & Space(4) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                                RowEnd += 1
                                                                If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                End If
                                                                .LocalGroupList(intGroups) = "    " & tarpGroups(k - 1).GroupName.Trim.ToUpper
                                                                intGroups += 1
                                                            End If

                                                            If tarpGroups(k - 1).NodesInGroup.GetUpperBound(0) Then
                                                                If tarpGroups(k - 1).NodesInGroup(1) <> "" Then
                                                                    If LeftColumnCount - iLowerGroupLeft > 3 Then
                                                                        TextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                                        RowEnd += 1
                                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                        End If
                                                                        .LocalGroupList(intGroups) = "      " & tarpGroups(k - 1).GroupName.Trim.ToUpper
                                                                        intGroups += 1
                                                                    End If
                                                                    If LeftColumnCount - iLowerGroupLeft > 4 Then
                                                                        TextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(k - 1).GroupName.Trim.ToUpper)
                                                                        RowEnd += 1
                                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                        End If
                                                                        .LocalGroupList(intGroups) = "        " & tarpGroups(k - 1).GroupName.Trim.ToUpper
                                                                        intGroups += 1
                                                                    End If
                                                                End If
                                                            End If

                                                            'Check for Sub2(s)
                                                            For m1 = 1 To tarpGroups.Count
                                                                ' Sub2 groups follow the same rules again, and their
                                                                ' own nodes are repeated at Sub3 when
                                                                ' LeftColumnCount allows it.
                                                                If tarpGroups(m1 - 1).HasNodes And tarpGroups(m1 - 1).GroupLevel = 4 And tarpGroups(m1 - 1).ParentGroup = tarpGroups(k - 1).GroupName Then
                                                                    If LeftColumnCount - iLowerGroupLeft > 3 Then
                                                                        TextStream.WriteLine("Sub2|" & Space(6) & tarpGroups(m1 - 1).GroupName.Trim.ToUpper)
                                                                        RowEnd += 1
                                                                        If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                        End If
                                                                        .LocalGroupList(intGroups) = "      " & tarpGroups(m1 - 1).GroupName.Trim.ToUpper
                                                                        intGroups += 1
                                                                    End If

                                                                    If tarpGroups(m1 - 1).NodesInGroup.GetUpperBound(0) Then
                                                                        If tarpGroups(m1 - 1).NodesInGroup(1) <> "" Then
                                                                            If LeftColumnCount - iLowerGroupLeft > 4 Then
                                                                                TextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(m1 - 1).GroupName.Trim.ToUpper)
                                                                                RowEnd += 1
                                                                                If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                                End If
                                                                                .LocalGroupList(intGroups) = "        " & tarpGroups(m1 - 1).GroupName.Trim.ToUpper
                                                                                intGroups += 1
                                                                            End If
                                                                        End If
                                                                    End If

                                                                    'Check for Sub3(s)
                                                                    For m2 = 1 To tarpGroups.Count
                                                                        ' Sub3 is the deepest level written; a group deeper
                                                                        ' than level 5 is never reached by these loops.
                                                                        If tarpGroups(m2 - 1).HasNodes And tarpGroups(m2 - 1).GroupLevel = 5 And tarpGroups(m2 - 1).ParentGroup = tarpGroups(m1 - 1).GroupName Then
                                                                            If LeftColumnCount - iLowerGroupLeft > 4 Then
                                                                                TextStream.WriteLine("Sub3|" & Space(8) & tarpGroups(m2 - 1).GroupName.Trim.ToUpper)
                                                                                RowEnd += 1
                                                                                If intGroups + 10 > .LocalGroupList.GetUpperBound(0) Then
                                                                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                                End If
                                                                                .LocalGroupList(intGroups) = "        " & tarpGroups(m2 - 1).GroupName.Trim.ToUpper
                                                                                intGroups += 1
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
                                        ' Example: with 50 groups, i = 1 gives 4, which is above 0
                                        ' + 2, so LimitCount becomes 2. Each pass adds at most one
                                        ' step of PercentComplete, however far the real percentage
                                        ' has moved.
                                        If Int((i + 1) / tarpGroups.Count * 100) > LimitCount + PercentComplete Then
                                            LimitCount += PercentComplete
                                            'Return percent complete
                                            Status.Panels(2).Text = LimitCount.ToString & "%"
                                            Status.Refresh()
                                            Progress.Value = LimitCount
                                        End If
                                    End If
                                End If

                            Next
                            TextStream.Close()

                            ' The hierarchy file is imported only when something was written. It
                            ' starts at row r + HeaderRow, the first free row below the nodes,
                            ' with labels in column LeftColumnCount and names in the next column.
                            If FileLen(TextStream.Filename) > 0 Then

                                qt = Sheet.querytables.Add(Connection:="TEXT;" & TextStream.Filename, Destination:=Sheet.cells(r + HeaderRow, LeftColumnCount))

                                With qt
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

                                'This line deletes the querytable from the active worksheet
                                Sheet.QueryTables(1).Delete()
                                Kill(TextStream.Filename)
                            Else
                                'Kill File if Zero Length
                                Kill(TextStream.Filename)
                            End If

                            ' Trims LocalGroupList to the entries written. With none written,
                            ' intGroups - 1 is -1 and the array becomes empty.
                            ReDim Preserve .LocalGroupList(intGroups - 1)

                            If FormOutput Then Progress.Value = 0
                            ' Fits only columns A to D, the left group columns for the default
                            ' layout, not the data columns.
                            Sheet.Columns("A:D").EntireColumn.AutoFit()

                            ' LocalParameterList goes back to the single-Nothing sentinel; the
                            ' lookup step below may refill it with parameter names.
                            .LocalParameterList = New String(0) {}

                        End If

                        Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Lookup Formulas"
                        LogStream.WriteLine(Msg)

                        If tarpPreference.DebugDataset Then MsgBox(Msg)

                        ' ParameterStartRow is the first row after the group hierarchy rows, where
                        ' the parameter lookup rows start. It is fixed here because RowEnd advances
                        ' per parameter.
                        ParameterStartRow = RowEnd + HeaderRow

                        strFileName = tarpGlobals.TARPScratchDirectory & "\GroupInfo" & FSO.GetBaseName(LogFile) & ".csv_TARP"
                        sbyFN = 0
                        While FSO.FileExists(strFileName)
                            'Iterate Filename
                            sbyFN += 1
                            strFileName = tarpGlobals.TARPScratchDirectory & "\GroupInfo_" & sbyFN.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                        End While
                        ' A fresh GroupInfo scratch name is chosen, because the previous file was
                        ' deleted after its import.
                        TextStream = New StreamWriterPlus(strFileName)

                        ' Lookup rows are built only when parameters exist and SourceFormat is not
                        ' "TARP"; otherwise the list is reset below and the empty scratch file
                        ' is deleted.
                        If tarpParameters.Count > 0 And .SourceFormat <> "TARP" Then
                            ' The list is sized to one name per parameter. ReDim Preserve keeps
                            ' any entries in range, and the loop overwrites all of them.
                            ReDim Preserve .LocalParameterList(tarpParameters.Count - 1)

                            For i = 0 To tarpParameters.Count - 1
                                If i = 0 Then
                                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Making Parameter Node Lookup List"
                                    LogStream.WriteLine(Msg)

                                End If
                                ' Only names are kept in LocalParameterList, because
                                ' tarpParameters is looked up by name above.
                                .LocalParameterList(i) = tarpParameters(i).ParameterName
                                Dim strNL As String = ""

                                ' Node entries start at index 1 and are joined with a leading
                                ' comma that the following step strips. Example: nodes A and B
                                ' give A,B and the line MaxNodes(A,B)|Name.
                                For k = 1 To tarpParameters(i).NodesInParameter.GetUpperBound(0)
                                    strNL += "," & tarpParameters(i).NodesInParameter(k)
                                Next

                                If strNL <> "" Then strNL = strNL.Substring(1)

                                Select Case tarpParameters(i).ParameterType
                                    Case ParameterTypes.Difference
                                        strLineOut = "Difference(" & strNL & ")"
                                    Case ParameterTypes.MaxGroup
                                        strLineOut = "MaxGroup(" & strNL & ")"
                                    Case ParameterTypes.MaxNodes
                                        strLineOut = "MaxNodes(" & strNL & ")"
                                    Case ParameterTypes.MinGroup
                                        strLineOut = "MinGroup(" & strNL & ")"
                                    Case ParameterTypes.MinNodes
                                        strLineOut = "MinNodes(" & strNL & ")"
                                End Select

                                TextStream.WriteLine(strLineOut & "|" & tarpParameters(i).ParameterName)

                                If i = 0 Then
                                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Parameter Lookup Formulas (Not Transposed)"
                                    LogStream.WriteLine(Msg)

                                End If
                                ' One row per parameter, so RowEnd ends one past the last lookup
                                ' row and the fill-down below covers them.
                                RowEnd += 1

                                If FormOutput Then
                                    If Int((i + 1) / tarpParameters.Count * 100) > LimitCount + PercentComplete Then
                                        LimitCount += PercentComplete
                                        'Return percent complete
                                        Status.Panels(2).Text = LimitCount.ToString & "%"
                                        Status.Refresh()
                                        Progress.Value = LimitCount
                                    End If
                                End If

                            Next
                            If FormOutput Then Progress.Value = 0

                        Else
                            .LocalParameterList = New String(0) {}
                        End If

                        TextStream.Close()

                        ' Lookup rows start at ParameterStartRow in column LeftColumnCount, with
                        ' the type text first and the name second; an empty file is only deleted.
                        If FileLen(TextStream.Filename) > 0 Then
                            qt = Sheet.querytables.Add(Connection:="TEXT;" & TextStream.Filename, Destination:=Sheet.cells(ParameterStartRow, LeftColumnCount))

                            With qt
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

                            'This line deletes the querytable from the active worksheet
                            Sheet.QueryTables(1).Delete()
                            Kill(TextStream.Filename)
                        Else
                            'Kill File if Zero Length
                            Kill(TextStream.Filename)
                        End If

                    End If

                    ' The extension runs only when groups or parameters exist and summary columns
                    ' were written on this sheet.
                    If tarpParameters.Count + tarpGroups.Count <> 0 And m <> 0 Then
                        Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Extending Min/Avg/Max Formulas for Groups/Parameters"
                        LogStream.WriteLine(Msg)

                        ' Extends the summary formulas from the last node row, which already holds
                        ' them, down over the group and parameter rows. Example: 100 nodes,
                        ' HeaderRow 1 and 12 added rows give RowEnd 113, so rows 101 to 113
                        ' are filled. When no rows were added, SheetRowCount equals RowEnd - 1 and
                        ' nothing is filled.
                        If SheetRowCount <> RowEnd - 1 Then
                            Sheet.range(Sheet.cells(SheetRowCount + HeaderRow, DataCol + 1).address & ":" & Sheet.cells(RowEnd - 1 + HeaderRow, DataCol + m).address).filldown()
                        End If
                    End If

                    Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Hiding Time Row/Column"
                    LogStream.WriteLine(Msg)

                    If tarpPreference.DebugDataset Then MsgBox(Msg)

                    If ColumnNumberHeadersIncluded Then

                        ' Row 2 is selected and row 1 is hidden, which removes the column-number
                        ' labels from view and leaves the names row visible.
                        Sheet.rows("2:2").select()
                        Sheet.Rows("1:1").EntireRow.Hidden = True
                    End If
                    'Hide Nodal Rows
                    If .DoNotOutputNodalData Then
                        ' Deletes NoOutputNodes rows starting below the header row and shifts the
                        ' group and parameter rows up. Example: 100 nodes under header row 2
                        ' remove rows 3 to 102.
                        With xlbook.Worksheets(.SheetName)
                            .Range(.Rows(HeaderRow + 1), .Rows(HeaderRow + 1 + CurrentDataSet.NoOutputNodes - 1)).Delete(Excel.XlDeleteShiftDirection.xlShiftUp)
                        End With
                    End If

                    ' Releases the sheet reference and lets the UI process events. A stop request
                    ' seen through tarpGlobals.IsRunning jumps out of both loops, skipping the
                    ' remaining sheets and any pending Max dataset, but the completion message is
                    ' still logged.
                    Sheet = Nothing
                    Application.DoEvents()
                    If Not tarpGlobals.IsRunning Then GoTo FinishedProcessTimeSteps
                Next
            End With
        Next MinMaxIndex
FinishedProcessTimeSteps:

        Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Sheets Updated for Groups and Formulas"
        LogStream.WriteLine(Msg)

        If tarpPreference.DebugDataset Then MsgBox(Msg)

        ' Exit Sub keeps the normal path from falling into ErrHandler.
        Exit Sub

ErrHandler:
        ' Reports the last checkpoint in Msg, the sheet of the dataset in progress and the error
        ' text, both in a message box and in the log. CurrentDataSet is Nothing only when the
        ' failure happened before the first dataset was picked.
        MsgBox("Error occurred in tarpSession.CreateGroupsOnMinMaxDataSheets" & vbCrLf & "Last known checkpoint was " & Msg & vbCrLf & " on sheet " & If(CurrentDataSet Is Nothing, "", CurrentDataSet.SheetName) & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        LogStream.WriteLine("Error occurred in tarpSession.CreateGroupsOnMinMaxDataSheets" & vbCrLf & "Last known checkpoint was " & Msg & vbCrLf & " on sheet " & If(CurrentDataSet Is Nothing, "", CurrentDataSet.SheetName) & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        ' ErrorEncountered lets callers see the failure, because the method returns normally after
        ' the handler and does not rethrow.
        ErrorEncountered = True

    End Sub

End Class
End Namespace
