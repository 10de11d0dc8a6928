' Adds statistic columns, group and weighting columns, group and parameter summary rows, and
' lookup rows to the worksheets of one derived dataset in an open Excel workbook. The dataset's
' rows can span several sheets, and on each one it marks the steady-state and last-cycle time-step
' columns and writes R1C1 statistic formulas that are filled down. It then writes pipe-delimited
' scratch files in TARPScratchDirectory and brings each onto the sheet through a temporary text
' query table, which is refreshed and deleted before its file is removed. LastRow is the shared
' row cursor: it starts just past the node rows, grows as summary rows are imported, and later
' decides where the formulas are extended and where lookup rows land. The dataset's
' LocalGroupList, LocalParameterList, OutputNodeList and OutputNodeIndexes are rewritten along the
' way, and the HasNodes flags of tarpGroups are reset and recomputed.
Imports System.Diagnostics.Debug
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.IO

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Region "Methods: Creating Groups on Derived DataSet Sheets"
    ''' <summary>
    ''' DataSetIndex picks the tarpDerivedDataSets entry to lay out. xlbook must already hold that
    ''' dataset's sheets: the first is named SheetName and later ones SheetName plus their number.
    ''' LeftColumnCount is the Weighting column. Group columns sit to its left, the name column is
    ''' LeftColumnCount + 1, and time-step columns start at LeftColumnCount + 2. With the default of
    ''' 3, MajorGroup and MinorGroup fill columns 1 and 2. When FormOutput is True, Status must have
    ''' at least three panels and Progress must be set, because both are used without a Nothing
    ''' check.
    ''' </summary>
    Sub CreateGroupsOnDerivedDataSetSheets(ByRef xlbook As Excel.Workbook, ByRef DataSetIndex As Integer, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)

        Dim IncludeCount As Integer
        Dim ParamLookup As String
        Dim SetIndex As Integer
        Dim m As Integer
        Dim s As Integer
        Dim SheetIndex As Integer
        Dim NodeRowCount As Integer
        Dim LastColumn As Integer
        Dim SheetRowCount As Integer
        Dim LastRow As Integer
        Dim GroupListCount As Integer
        Dim SheetNumber As Integer
        Dim NoSheets As Integer
        Dim ColStart As Integer
        Dim ColEnd As Integer
        Dim HeaderRow As Integer
        Dim Counter As Byte
        Dim Temp As String
        Dim ProgressStep As Integer
        Dim ProgressValue As Integer
        Dim Level2Index As Integer
        Dim Level3Index As Integer
        Dim Level4Index As Integer
        Dim Level5Index As Integer
        Dim GroupColumnCount As Integer
        Dim t1 As StreamWriterPlus
        Dim Fso As New Common.FSO2

        ' From here on, any runtime error jumps to Er, including one raised inside a called method
        ' or an Excel call. Er reports the text last stored in Temp, so each Temp assignment below
        ' also serves as a checkpoint for the error message.
        On Error GoTo Er

        ' Progress moves in 2 percent steps. The same step size drives both the group loop and the
        ' parameter loop further down.
        ProgressStep = 2
        ' A dataset with no output nodes returns at once, leaving the workbook unchanged and
        ' writing nothing to the log.
        If tarpDerivedDataSets(DataSetIndex).NoOutputNodes = 0 Then Exit Sub
        ProgressValue = 0
        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Beginning Add of Groups to DataSets"
        tarpGlobals.LogStream.WriteLine(Temp)
        ' When DebugDataset is set, each checkpoint also opens a modal message box, and the run
        ' halts until it is dismissed.
        If tarpPreference.DebugDataset Then MsgBox(Temp)

        ' Panel 0 carries the current section text and panel 2 the percentage. Both are cleared,
        ' and the bar is shown at zero before any sheet is touched.
        If FormOutput Then
            Status.Panels(0).Text = ""
            Status.Panels(2).Text = ""
            Progress.Visible = True
            Progress.Value = 0
        End If

        'Get row where the column headers are
        HeaderRow = IIf(ColumnNumberHeadersIncluded = True, 2, 1)

        Dim GroupName As String
        Dim GroupDefinitionFileName As String
        Dim WeightingFileName As String
        Dim GroupNameValuesFileName As String
        Dim ParameterFileName As String
        Dim GroupFileName As String
        Dim Count As Integer
        Dim MajorGroup() As String
        Dim MinorGroup() As String
        Dim SubGroup() As String
        Dim Sub2Group() As String
        Dim Sub3Group() As String
        Dim FallbackColumn As Byte
        Dim MajorRange As String
        Dim MinorRange As String
        Dim SubRange As String
        Dim Sub2Range As String
        Dim Sub3Range As String
        Dim WeightRange As String
        Dim ValueRange As String
        Dim GroupKey As String
        Dim CalcFormula As String
        Dim t2 As StreamWriterPlus
        Dim StartOffset As Integer
        Dim FoundFile As Boolean
        Dim CurrentDataSet As tarpDataSetCollection.tarpDataSet
        Dim NumberOfRowsInsert As Integer
        Dim MaxCol As Integer
        Dim OrigPos As Integer
        Dim HierarchyIndex As Integer
        Dim HierarchyParts() As String
        Dim WeightIndex As Integer
        Dim LineText As String
        Dim RowIndex As Integer
        Dim HierarchyStartRow As Integer
        Dim ParamHierarchyString As String

        ' AdditionalOffset counts the one column, Weighting, that sits between the group columns
        ' and the name column. It is subtracted from LeftColumnCount wherever the number of usable
        ' group columns is needed.
        Dim AdditionalOffset As Byte = 0
        AdditionalOffset = 1
        ' Hierarchy files carry one group column per column left of the weighting column, at
        ' most five.
        GroupColumnCount = Min(5, LeftColumnCount - AdditionalOffset)
        ' CurrentDataSet is the dataset that the With block below reads and changes, and the error
        ' handler reports its SheetName. For the group column count just computed: the default
        ' LeftColumnCount of 3 gives Min(5, 3 - 1) = 2, and a LeftColumnCount of 8 is capped at 5.
        SetIndex = DataSetIndex
        CurrentDataSet = tarpDerivedDataSets(SetIndex)
        With CurrentDataSet
            ' An empty LocalGroupList gets a single Nothing slot so that later GetUpperBound calls
            ' and index-0 reads succeed. The calculated-group test further down treats that lone
            ' Nothing slot as meaning there are no calculated groups.
            If .LocalGroupList.GetUpperBound(0) < 0 Then
                ReDim .LocalGroupList(0)
                .LocalGroupList(0) = Nothing
            End If
            'Don't forget to get rid of the "-" signs
            ReDim .OutputNodeIndexes(.OutputNodeList.GetUpperBound(0))
            For m = 0 To .OutputNodeIndexes.GetUpperBound(0)
                .OutputNodeIndexes(m) = m
            Next m

            ' The leading minus is removed here once, so "-105" becomes "105". NodeList keeps its
            ' signs, which is why the weighting loop also tries each NodeList entry without its
            ' first character.
            For m = 0 To .OutputNodeList.GetUpperBound(0)
                If .OutputNodeList(m).Substring(0, 1) = "-" Then .OutputNodeList(m) = .OutputNodeList(m).Substring(1)
            Next m

            Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Groups to DataSets " & .SheetName
            tarpGlobals.LogStream.WriteLine(Temp)
            If tarpPreference.DebugDataset Then MsgBox(Temp)
            If FormOutput Then
                Status.Panels(0).Text = .SheetName & ":Formatting DataSets"
                Status.Panels(2).Text = ""
            End If

            'check to see if application version = 12.0(Excel 2007) which has more rows
            NodeRowCount = .NodeList.GetUpperBound(0) + 2
            ' NodeRowCount is the node count plus one, so 1,000 nodes give 1,001. The version
            ' string is parsed as a number ("12.0" gives 12). The larger per-sheet row count is
            ' used only when that number is at least 12 and the rows exceed 65534; otherwise each
            ' sheet takes 65534 rows.
            If CSng(xlbook.Application.Version.ToString.Trim) >= 12 And NodeRowCount > 65534 Then
                NumberOfRowsInsert = 655358
            Else
                NumberOfRowsInsert = 65534
            End If

            ' When AdditionalFiles.NoNodes is larger, NodeRowCount becomes that count plus one, so
            ' the sheet count below covers those nodes too.
            If AdditionalFiles.NoNodes > NodeRowCount Then NodeRowCount = AdditionalFiles.NoNodes + 1

            ' LastRow counts rows below the header. With 120 output nodes it is 121, so LastRow +
            ' HeaderRow (122 when HeaderRow is 1) is the first free row after the node rows, which
            ' is where summary rows are imported.
            LastRow = (.NoOutputNodes + 1) Mod NumberOfRowsInsert

            ' GroupListCount is set once here, not once per sheet. Group rows recorded into
            ' LocalGroupList on later sheets are therefore appended after those of earlier sheets.
            GroupListCount = 0
            SheetNumber = 0
            ' This is ceiling division. 100,001 rows with a capacity of 65534 give one full sheet
            ' plus one for the remainder, so NoSheets is 2. An exact multiple adds no extra sheet.
            NoSheets = (NodeRowCount \ NumberOfRowsInsert) + CInt(IIf((NodeRowCount Mod NumberOfRowsInsert) <> 0, 1, 0))

            For SheetIndex = 0 To NoSheets - 1
                SheetNumber = SheetNumber + 1
                ' Sheets after the first carry their number as a suffix, so the second is
                ' SheetName & "2". Selecting the sheet makes it active, and the later
                ' Rows("2:2").select call needs the sheet to be active.
                Dim Sheet As Object = xlbook.Worksheets(.SheetName & IIf(SheetNumber = 1, "", SheetNumber).ToString)
                Sheet.select()
                ' Every sheet but the last holds a full capacity of rows, and the last holds the
                ' remainder. With 70,000 output nodes and a capacity of 65534, sheet 1 gets 65534
                ' rows and sheet 2 gets 4,466.
                SheetRowCount = .NoOutputNodes Mod NumberOfRowsInsert
                If NoSheets > 1 And SheetNumber <> NoSheets Then SheetRowCount = NumberOfRowsInsert

                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Highlighting Steady-State and Last Orbit"
                tarpGlobals.LogStream.WriteLine(Temp)
                If tarpPreference.DebugDataset Then MsgBox(Temp)

                ' LastColumn starts one column left of the first time-step column and moves right
                ' once per displayed step, so afterwards it is the last time-step column. For
                ' example, LeftColumnCount 3 with 10 displayed steps puts the steps in columns 5
                ' to 14, and LastColumn ends at 14.
                LastColumn = LeftColumnCount + 1
                ColStart = -1
                ColEnd = -1

                ' The loop walks every time step, displayed or not, so SSIndex and the last-cycle
                ' bounds are compared against raw step numbers, not column positions.
                For m = 0 To .NoTimesteps - 1
                    'Toggle to see if this time step is displayed
                    If .OutputTimeStepsBool(m) Then LastColumn = LastColumn + 1
                    If m = .SSIndex OrElse (m >= .LastCycleStart AndAlso m <= .LastCycleEnd) Then
                        Sheet.cells(HeaderRow, LastColumn).font.italic = True
                        Sheet.cells(HeaderRow, LastColumn).font.bold = True

                        ' ColStart becomes the first last-cycle column and ColEnd the last
                        ' one, and these bound every statistic formula below. The steady-state
                        ' column is highlighted but kept out of that range.
                        If ColStart = -1 Then If m <> .SSIndex Then ColStart = LastColumn
                        ' Example: LeftColumnCount is 3, all steps are shown, SSIndex is 2 and the
                        ' last cycle runs from step 6 to step 9. Step m sits in column m + 5, so
                        ' column 7 is only highlighted, ColStart becomes 11 and ColEnd becomes 14.
                        If m <> .SSIndex Then ColEnd = LastColumn
                    End If
                Next m

                ' MaxCol is the sheet's column limit: 16384 when the version number is at least
                ' 12, and 256 otherwise.
                If CSng(xlbook.Application.Version.ToString.Trim) >= 12 Then
                    MaxCol = 16384
                Else
                    MaxCol = 256
                End If

                ' If the chosen statistic columns would run past MaxCol, LastColumn is pulled back
                ' so that they end exactly at MaxCol, and ColEnd is clipped to match. Example:
                ' MaxCol is 256, LastColumn is 255, and Min, Avg and Max are on. Since 255 + 3 >
                ' 256, LastColumn becomes 253 and the statistics go into columns 254 to 256.
                If (LastColumn + IIf(.IncludeMin, 1, 0) + IIf(.IncludeAvg, 1, 0) + IIf(.IncludeMax, 1, 0) + IIf(.IncludeTimeMin, 1, 0) + IIf(.IncludeTimeMax, 1, 0) + IIf(.IncludeDelta, 1, 0)) > MaxCol Then
                    LastColumn = MaxCol - (IIf(.IncludeMin, 1, 0) + IIf(.IncludeAvg, 1, 0) + IIf(.IncludeMax, 1, 0) + IIf(.IncludeTimeMin, 1, 0) + IIf(.IncludeTimeMax, 1, 0) + IIf(.IncludeDelta, 1, 0))
                    If ColEnd > LastColumn Then ColEnd = LastColumn
                End If

                ' When no last-cycle column was found, both bounds fall back to LastColumn, so
                ' each statistic then covers only the final displayed time step.
                If (ColStart = -1) And (ColEnd = -1) Then
                    If .SourceParameter <> "G" Then
                        ColStart = LastColumn
                        ColEnd = LastColumn
                    Else
                        ColStart = LastColumn
                        ColEnd = LastColumn
                    End If
                End If

                'Add Mins, Max, Avg Formula
                If FormOutput Then
                    Status.Panels(0).Text = .SheetName & ":Formatting DataSets:Min/Avg/Max"
                    Status.Panels(2).Text = ""
                End If
                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Min, Max, Avg Formulas"
                tarpGlobals.LogStream.WriteLine(Temp)
                If tarpPreference.DebugDataset Then MsgBox(Temp)

                ' FallbackColumn is the cell the statistic formulas return when the first
                ' last-cycle cell is blank. It is GroupColumnCount + 3, or 4 when there are no
                ' group columns. When LeftColumnCount is GroupColumnCount + 1 this is the first
                ' time-step column: the default of 3 gives 2 + 2 + 1 = 5.
                FallbackColumn = GroupColumnCount + 2
                FallbackColumn = FallbackColumn + 1
                If GroupColumnCount = 0 Then FallbackColumn = FallbackColumn + 1

                ' IncludeCount counts the statistic columns written so far, and each one lands at
                ' LastColumn + IncludeCount. The order Min, Avg, Max, TimeMin, TimeMax, Delta is
                ' therefore fixed, and statistics that are not chosen leave no gap.
                If (ColStart <> -1) And (ColEnd <> -1) Then
                    IncludeCount = 0

                    ' Example: with LastColumn 14, Min is the first statistic and lands in column
                    ' 15. With ColStart 11 and ColEnd 14, its formula takes the MIN of columns 11
                    ' to 14 on the same row.
                    If .IncludeMin Then
                        IncludeCount = IncludeCount + 1
                        ' These range checks only write to the log; the header and formula are
                        ' still written whatever they find.
                        If (LastColumn + IncludeCount) > 65536 Then tarpGlobals.LogStream.WriteLine("IncludeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1) > MaxCol Then tarpGlobals.LogStream.WriteLine("IncludeMin Error:: AdditionalOffset+1 > " & MaxCol & " For Non-Transposed Data")

                        ' When column number headers are on, the row above the label gets the
                        ' absolute column number, for example "(15) Min" when LastColumn is 14.
                        If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Min"
                        Sheet.cells(HeaderRow, LastColumn + IncludeCount).value2 = "Min"
                        ' RowChar and ColChar build R1C1 references. A reference that names only a
                        ' column stays on the formula's own row, so filling it down keeps each row
                        ' pointing at its own data. A blank first last-cycle cell makes the
                        ' formula return the FallbackColumn cell instead of MIN.
                        Sheet.cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MIN(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                        tarpGlobals.LogStream.WriteLine("Added Min Data")
                    End If

                    If .IncludeAvg Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount) > 65536 Then tarpGlobals.LogStream.WriteLine("IncludeAvg Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1) > MaxCol Then tarpGlobals.LogStream.WriteLine("IncludeAvg Error:: AdditionalOffset+1 > " & MaxCol & " For Non-Transposed Data")

                        If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Avg"
                        Sheet.cells(HeaderRow, LastColumn + IncludeCount).value2 = "Avg"
                        ' Avg follows the Min pattern, with AVERAGE over the same last-cycle range
                        ' and the same blank fallback.
                        Sheet.cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",AVERAGE(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                        tarpGlobals.LogStream.WriteLine("Added Avg Data")
                    End If

                    If .IncludeMax Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount) > 65536 Then tarpGlobals.LogStream.WriteLine("IncludeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1) > MaxCol Then tarpGlobals.LogStream.WriteLine("IncludeMax Error:: AdditionalOffset+1 > " & MaxCol & " For Non-Transposed Data")

                        If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Max"
                        Sheet.cells(HeaderRow, LastColumn + IncludeCount).value2 = "Max"
                        ' Max follows the same pattern with MAX.
                        Sheet.cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MAX(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                        tarpGlobals.LogStream.WriteLine("Added Max Data")
                    End If

                    If .IncludeTimeMin Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount) > 65536 Then tarpGlobals.LogStream.WriteLine("IncludeTimeMin Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1) > MaxCol Then tarpGlobals.LogStream.WriteLine("IncludeTimeMin Error:: AdditionalOffset+1 > " & MaxCol & " For Non-Transposed Data")

                        If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") TimeMin"
                        Sheet.cells(HeaderRow, LastColumn + IncludeCount).value2 = "TimeMin"
                        ' INDEX and MATCH with match type 0 return the header-row label of the
                        ' first column holding the minimum, so ties resolve to the earliest time
                        ' step. The blank fallback here reads row 2 of column FallbackColumn, not
                        ' the current row.
                        Sheet.cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & "2" & ColChar & FallbackColumn.ToString & ",INDEX(" & RowChar & HeaderRow & ColChar & ColStart & ":" & RowChar & HeaderRow & ColChar & ColEnd & ",MATCH(MIN(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ")," & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ",0)))"
                        tarpGlobals.LogStream.WriteLine("Added TimeMin Data")
                    End If

                    If .IncludeTimeMax Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount) > 65536 Then tarpGlobals.LogStream.WriteLine("IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1) > MaxCol Then tarpGlobals.LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & MaxCol & " For Non-Transposed Data")

                        If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") TimeMax"
                        Sheet.cells(HeaderRow, LastColumn + IncludeCount).value2 = "TimeMax"
                        ' TimeMax mirrors TimeMin with MAX. It returns the header label of the
                        ' first column that holds the largest last-cycle value, and falls back to
                        ' row 2 of FallbackColumn when the first cell is blank.
                        Sheet.cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & "2" & ColChar & FallbackColumn.ToString & ",INDEX(" & RowChar & HeaderRow & ColChar & ColStart & ":" & RowChar & HeaderRow & ColChar & ColEnd & ",MATCH(MAX(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ")," & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ",0)))"
                        tarpGlobals.LogStream.WriteLine("Added TimeMax Data")
                    End If

                    If .IncludeDelta Then
                        IncludeCount = IncludeCount + 1
                        If (LastColumn + IncludeCount) > 65536 Then tarpGlobals.LogStream.WriteLine("IncludeTimeMax Error:: NoTimesteps + IncludeIndex > 65536 For Non-Transposed Data")
                        If (HeaderRow + 1) > MaxCol Then tarpGlobals.LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & MaxCol & " For Non-Transposed Data")

                        If ColumnNumberHeadersIncluded Then Sheet.cells(HeaderRow - 1, LastColumn + IncludeCount).value2 = "(" & LastColumn + IncludeCount & ") Delta"
                        Sheet.cells(HeaderRow, LastColumn + IncludeCount).value2 = "Delta"
                        ' Delta is the MAX expression minus the MIN expression, each with the same
                        ' blank fallback. A row whose first last-cycle cell is blank therefore
                        ' gives the fallback value minus itself, which is 0 when that value is a
                        ' number.
                        Sheet.cells(HeaderRow + 1, LastColumn + IncludeCount).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MAX(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & ")) - IF(ISBLANK(" & RowChar & ColChar & ColStart & ")," & RowChar & ColChar & FallbackColumn.ToString & ",MIN(" & RowChar & ColChar & ColStart & ":" & RowChar & ColChar & ColEnd & "))"
                        tarpGlobals.LogStream.WriteLine("Added Delta Data")
                    End If

                    ' Formulas were written only on the first data row, and FillDown copies them
                    ' down to the last node row, SheetRowCount + HeaderRow. Example: 120 rows with
                    ' HeaderRow 1 fill rows 2 to 121. A sheet with a single row has nothing to
                    ' copy.
                    If (IncludeCount <> 0) And (SheetRowCount <> 1) Then Sheet.range(Sheet.cells(HeaderRow + 1, LastColumn + 1).address & ":" & Sheet.cells(SheetRowCount + HeaderRow, LastColumn + IncludeCount).address).filldown()
                End If

                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Headers"
                tarpGlobals.LogStream.WriteLine(Temp)
                If tarpPreference.DebugDataset Then MsgBox(Temp)

                ' The group header labels follow LeftColumnCount: each column above 2 adds the
                ' next label. Weighting always goes in column LeftColumnCount, so with a
                ' LeftColumnCount of 1 it overwrites MajorGroup in column 1.
                Sheet.Cells(HeaderRow, 1) = "MajorGroup"
                If LeftColumnCount > 2 Then Sheet.Cells(HeaderRow, 2) = "MinorGroup"
                If LeftColumnCount > 3 Then Sheet.Cells(HeaderRow, 3) = "SubGroup"
                If LeftColumnCount > 4 Then Sheet.Cells(HeaderRow, 4) = "Sub2Group"
                If LeftColumnCount > 5 Then Sheet.Cells(HeaderRow, 5) = "Sub3Group"
                Sheet.cells(HeaderRow, LeftColumnCount) = "Weighting"

                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Status Panel"
                tarpGlobals.LogStream.WriteLine(Temp)

                ' The status panel switches to the group lookup section before the scratch-file
                ' work begins.
                If FormOutput Then
                    Status.Panels(0).Text = .SheetName & ":Formatting DataSets:Group Lookups"
                    Status.Panels(2).Text = ""
                End If

                ' Group, parameter and lookup rows are built only for datasets whose
                ' SourceParameter is not "G".
                If (tarpGroups.Count >= 0) And (.SourceParameter <> "G") Then

                    Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated"
                    tarpGlobals.LogStream.WriteLine(Temp)

                    ' OrigPos saves the first row after the node rows, so LastRow can be set back
                    ' to it once the calculated group and parameter rows have been imported.
                    OrigPos = LastRow
                    FoundFile = False

                    ' Calculated groups exist when LocalGroupList has more than one slot or a
                    ' first slot that is not Nothing. The single Nothing slot set up at the start
                    ' counts as none.
                    If Not IsNothing(.LocalGroupList) AndAlso ((.LocalGroupList.GetUpperBound(0) > 0) OrElse Not IsNothing(.LocalGroupList(0))) Then
                        'Calculated group list
                        ReDim MajorGroup(.NodeList.GetUpperBound(0))
                        ReDim MinorGroup(.NodeList.GetUpperBound(0))
                        ReDim SubGroup(.NodeList.GetUpperBound(0))
                        ReDim Sub2Group(.NodeList.GetUpperBound(0))
                        ReDim Sub3Group(.NodeList.GetUpperBound(0))
                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Adding Group Definition File"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        ' The scratch file is named GroupParamData plus the log file's base name.
                        ' If that file exists, GroupParamData_1, _2 and so on are tried in turn.
                        ' Counter is a Byte, so a 256th try overflows and the error goes to Er.
                        ' Each scratch file is removed before the next is named, so the same name
                        ' is usually reused.
                        GroupDefinitionFileName = TARPScratchDirectory & "\GroupParamData" & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Counter = 0
                        Do While Fso.FileExists(GroupDefinitionFileName)
                            Counter = Counter + 1
                            GroupDefinitionFileName = TARPScratchDirectory & "\GroupParamData_" & Counter.ToString & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Loop

                        t1 = OpenStreamWriter(GroupDefinitionFileName, True, True, True)
                        ' A Nothing writer only shows a message. The WriteLine that follows then
                        ' raises an error, which ends in Er.
                        If IsNothing(t1) Then MsgBox("Error opening TextStream for:" & vbCrLf & GroupDefinitionFileName)
                        ' The header names as many levels as GroupColumnCount; with 0 levels no
                        ' header line is written.
                        Select Case GroupColumnCount
                            Case 5
                                t1.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group|Sub3Group")
                            Case 4
                                t1.WriteLine("MajorGroup|MinorGroup|SubGroup|Sub2Group")
                            Case 3
                                t1.WriteLine("MajorGroup|MinorGroup|SubGroup")
                            Case 2
                                t1.WriteLine("MajorGroup|MinorGroup")
                            Case 1
                                t1.WriteLine("MajorGroup")
                        End Select

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping through Group Definitions"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        ' The hierarchy list is built from the groups tarpGroups holds for this call.
                        MakeNodeGroupHierarchyList(False, Nothing, Nothing)
                        ' The loop reads HierarchyNodeList and HierarchyNodeHierarchy and looks
                        ' nodes up by binary search. That search needs HierarchyNodeList ordered
                        ' by the same LongThenString comparison passed here.
                        For m = 0 To .OutputNodeList.GetUpperBound(0)
                            ' Minus signs are removed before the lookup, so a signed node matches
                            ' its unsigned entry.
                            HierarchyIndex = Common.BinarySearch(.OutputNodeList(m).Replace("-", ""), HierarchyNodeList, CompareOptions.LongThenString, -1, 0, -1)
                            'Need to handle node is first element
                            If HierarchyIndex = -1 And .OutputNodeList(m).Replace("-", "") = HierarchyNodeList(0) Then HierarchyIndex = 0
                            If HierarchyIndex <> -1 Then
                                ' When HierarchyNodeList holds duplicates, this walk back lands on
                                ' the first entry of the run, so a node listed twice takes the
                                ' hierarchy of its earliest entry. Example: if a match is found at
                                ' 8, entry 7 is the same and entry 6 differs, the index becomes 7.
                                Do While HierarchyIndex > 0 AndAlso HierarchyNodeList(HierarchyIndex) = HierarchyNodeList(HierarchyIndex - 1)
                                    HierarchyIndex = HierarchyIndex - 1
                                Loop
                                ' Each hierarchy string must carry five "|"-separated parts, Major
                                ' to Sub3. A string with fewer parts raises an index error, which
                                ' goes to Er.
                                HierarchyParts = HierarchyNodeHierarchy(HierarchyIndex).Split("|"c)
                                MajorGroup(m) = HierarchyParts(0)
                                MinorGroup(m) = HierarchyParts(1)
                                SubGroup(m) = HierarchyParts(2)
                                Sub2Group(m) = HierarchyParts(3)
                                Sub3Group(m) = HierarchyParts(4)
                            End If

                            ' The file gets one line per output node, in OutputNodeList order, cut
                            ' to GroupColumnCount fields. A node with no match keeps Nothing in
                            ' all five arrays, which concatenates as empty text, so its line still
                            ' keeps its place and the rows stay aligned with the nodes.
                            Select Case GroupColumnCount
                                Case 5
                                    t1.WriteLine(MajorGroup(m) & "|" & MinorGroup(m) & "|" & SubGroup(m) & "|" & Sub2Group(m) & "|" & Sub3Group(m))
                                Case 4
                                    t1.WriteLine(MajorGroup(m) & "|" & MinorGroup(m) & "|" & SubGroup(m) & "|" & Sub2Group(m))
                                Case 3
                                    t1.WriteLine(MajorGroup(m) & "|" & MinorGroup(m) & "|" & SubGroup(m))
                                Case 2
                                    t1.WriteLine(MajorGroup(m) & "|" & MinorGroup(m))
                                Case 1
                                    t1.WriteLine(MajorGroup(m) & "")
                            End Select

                        Next m

                        ' FoundFile records that the group definition file was written, and it
                        ' gates the #NAME? repair below.
                        t1.Close()
                        FoundFile = True

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Group Definitions Query"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        ' The text import puts the header line on row 2 and node m on row m + 3,
                        ' with "|" as the only delimiter. The overwrite refresh style writes into
                        ' existing cells instead of inserting rows. BackgroundQuery False makes
                        ' Refresh finish before the query is deleted and the file is read again
                        ' and removed.
                        With Sheet.querytables.Add(Connection:="TEXT;" & GroupDefinitionFileName, Destination:=Sheet.cells(2, 1))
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

                        ' Because each query is deleted right after its refresh, QueryTables(1) is
                        ' the one just added, as long as the sheet held none before. Deleting the
                        ' query keeps the imported values on the sheet.
                        Sheet.QueryTables(1).Delete()
                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleted Group Definitions Query"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Replacing Illegal #NAME?s"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        ' The #NAME? repair works on the sheet named SheetName, which is the first
                        ' sheet, whichever sheet this pass is on.
                        With xlbook.Worksheets(.SheetName)
                            If FoundFile Then
                                'Group names that begin with "+" or "-" are read by Excel as formulas,
                                'so they are written back as text with a leading single quote
                                Dim GroupDefinitions As New StreamReaderPlus(GroupDefinitionFileName)
                                ' The first ReadLine skips the header. RowIndex starts at 2 and
                                ' rises before each data line, so data line k lands on row k + 2,
                                ' which matches the import layout above.
                                LineText = GroupDefinitions.ReadLine
                                RowIndex = 2
                                Do While (1 = 1)
                                    LineText = GroupDefinitions.ReadLine
                                    RowIndex = RowIndex + 1
                                    If IsNothing(LineText) Then Exit Do

                                    ' The pattern "*|[+-]*" matches a line where some field after
                                    ' a "|" starts with + or -, for example "PUMPS|-A12". Only
                                    ' those rows have their group columns checked.
                                    If LineText Like "*|[+-]*" Then
                                        For m = 1 To GroupColumnCount
                                            If .Cells(RowIndex, m).text = "#NAME?" Then
                                                ' Example: the text "-A12" was stored as the formula
                                                ' "=-A12". Dropping the "=" and adding a leading
                                                ' single quote writes back the literal text -A12.
                                                .Cells(RowIndex, m).value = "'" & .Cells(RowIndex, m).formula.substring(1)
                                            End If
                                        Next m
                                    End If
                                Loop
                                GroupDefinitions.Close()
                            End If
                        End With
                        ' The definition file is deleted right after the repair pass, which frees
                        ' its name for the weighting file below.
                        Kill(GroupDefinitionFileName)

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Defining Node Weighting File"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        WeightingFileName = TARPScratchDirectory & "\GroupParamData" & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Counter = 0
                        Do While Fso.FileExists(WeightingFileName)
                            Counter = Counter + 1
                            WeightingFileName = TARPScratchDirectory & "\GroupParamData_" & Counter.ToString & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Loop

                        ' The weighting file uses the same naming rule. Its header line goes to
                        ' row 2 of the Weighting column, so the first weight lands on row 3.
                        t1 = OpenStreamWriter(WeightingFileName, True, True, True)
                        If IsNothing(t1) Then MsgBox("Error opening TextStream for:" & vbCrLf & WeightingFileName)

                        t1.WriteLine("Weighting")

                        ' OutputNodeList is sorted with LongThenString, the same comparison the
                        ' BinarySearch calls below use, and OutputNodeIndexes is passed along with
                        ' it. The group definition file above was already written in the list's
                        ' earlier order.
                        Common.QuickSort(.OutputNodeList, 0, .OutputNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, .OutputNodeIndexes, Nothing, Nothing, Nothing, -1, False, "tarpObjects.CreateGroupsOnDataSetSheets", False)

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping through Weightings"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        ' The loop walks NodeList, not OutputNodeList. It writes one weight line
                        ' for each node that is output, matched either as written or without its
                        ' first character, so NodeList "-105" matches output node "105". If the
                        ' first WeightingNodes entry is "*", every such node gets 1.0. Otherwise
                        ' an unlisted node gets 0.0 and a listed node gets its WeightingValues
                        ' entry, so WeightingNodes must be sorted by LongThenString.
                        For m = 0 To .NodeList.GetUpperBound(0)
                            If (Common.BinarySearch(.NodeList(m), .OutputNodeList, CompareOptions.LongThenString, -1, 0, -1) <> -1) Or (Common.BinarySearch(.NodeList(m).Substring(1), .OutputNodeList, CompareOptions.LongThenString, -1, 0, -1) <> -1) Then
                                If AdditionalFiles.WeightingNodes(0) = "*" Then
                                    t1.WriteLine("1.0")
                                Else
                                    WeightIndex = Common.BinarySearch(.NodeList(m).Replace("-", ""), AdditionalFiles.WeightingNodes, CompareOptions.LongThenString, -1, 0, -1)
                                    If WeightIndex = -1 Then 'if we know that we want to output that node but it has no weighting associated with it...
                                        t1.WriteLine("0.0")
                                    Else
                                        t1.WriteLine(AdditionalFiles.WeightingValues(WeightIndex))   'if we want to output this node and it's weighted print the weighting
                                    End If
                                End If
                            End If
                        Next m
                        t1.Close()

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Weighting Query"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        ' The weights are imported into the Weighting column from row 2, with the
                        ' same query settings as the group import.
                        With Sheet.querytables.Add(Connection:="TEXT;" & WeightingFileName, Destination:=Sheet.cells(2, LeftColumnCount))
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

                        Sheet.QueryTables(1).Delete()
                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleting Weighting Query"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        ' The weighting file is removed once its values are on the sheet.
                        Kill(WeightingFileName)

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Defining Group Names/Values File"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        GroupNameValuesFileName = TARPScratchDirectory & "\GroupParamData" & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Counter = 0
                        Do While Fso.FileExists(GroupNameValuesFileName)
                            Counter = Counter + 1
                            GroupNameValuesFileName = TARPScratchDirectory & "\GroupParamData_" & Counter.ToString & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Loop
                        t1 = OpenStreamWriter(GroupNameValuesFileName, True, True, True)

                        If IsNothing(t1) Then MsgBox("Error opening TextStream for:" & vbCrLf & GroupNameValuesFileName)

                        Count = 0
                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping for Group Names/Values File"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        ' Each calculated group becomes one line: a level label, the name indented
                        ' by two spaces per level, then the group's values. Example: level 2 with
                        ' the name PUMPS gives "Sub|    PUMPS|...". A group whose level + 1
                        ' exceeds GroupColumnCount is left out, so with 2 group columns only
                        ' levels 0 and 1 appear.
                        For m = 0 To .LocalGroupList.GetUpperBound(0)
                            GroupName = "" 'Node level (0)
                            If .LocalGroupLevel(m) + 1 <= GroupColumnCount Then
                                Select Case .LocalGroupLevel(m)
                                    Case 0
                                        GroupName = "Major"
                                    Case 1
                                        GroupName = "Minor"
                                    Case 2
                                        GroupName = "Sub"
                                    Case 3
                                        GroupName = "Sub2"
                                    Case 4
                                        GroupName = "Sub3"
                                End Select

                                GroupName = GroupName & "|" & Space(2 * .LocalGroupLevel(m)) & .LocalGroupList(m)
                                ' The loop stops one short of the last index of LocalGroupData's
                                ' second dimension, and only steps flagged in OutputTimeStepsBool
                                ' add a value. The values therefore line up with the displayed
                                ' time-step columns, which start two columns right of the label.
                                For TimeStep As Integer = 0 To .LocalGroupData.GetUpperBound(1) - 1
                                    'OutputTimeStepsBool flags which time step columns to display
                                    If .OutputTimeStepsBool(TimeStep) Then GroupName = GroupName & "|" & .LocalGroupData(m, TimeStep)
                                Next TimeStep
                                t1.WriteLine(GroupName)
                                Count = Count + 1
                            End If
                        Next m

                        t1.Close()

                        ' An empty file is not imported. Otherwise the rows go to LastRow +
                        ' HeaderRow, the first free row, with the label in the Weighting column
                        ' and the name in the column after it, and LastRow then advances by Count.
                        If Count <> 0 Then
                            Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Group Names/Values Query"
                            tarpGlobals.LogStream.WriteLine(Temp)
                            With Sheet.querytables.Add(Connection:="TEXT;" & GroupNameValuesFileName, Destination:=Sheet.cells(LastRow + HeaderRow, LeftColumnCount))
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

                            LastRow = LastRow + Count
                            Sheet.QueryTables(1).Delete()
                            ' AutoFit covers columns A through IV on the sheet named SheetName.
                            xlbook.Worksheets(.SheetName).Columns("A:IV").EntireColumn.Autofit()
                            Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleting Group Names/Values Query"
                            tarpGlobals.LogStream.WriteLine(Temp)
                        End If
                        ' The names/values file is removed whether or not it was imported.
                        Kill(GroupNameValuesFileName)

                    End If

                    ' Runs only when the parameter list has at least one entry and its first
                    ' entry is set.
                    If Not IsNothing(.LocalParameterList) AndAlso .LocalParameterList.GetUpperBound(0) >= 0 AndAlso Not IsNothing(.LocalParameterList(0)) Then

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Defining Parameter Value File"
                        tarpGlobals.LogStream.WriteLine(Temp)

                        ParameterFileName = TARPScratchDirectory & "\GroupParamData" & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Counter = 0
                        Do While Fso.FileExists(ParameterFileName)
                            Counter = Counter + 1
                            ParameterFileName = TARPScratchDirectory & "\GroupParamData_" & Counter.ToString & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Loop

                        ' The parameter rows use the same scratch naming rule and the same
                        ' single-writer pattern.
                        t1 = OpenStreamWriter(ParameterFileName, True, True, True)

                        If IsNothing(t1) Then MsgBox("Error opening TextStream for:" & vbCrLf & ParameterFileName)
                        Count = 0
                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Looping for Parameter Value File"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        ' There are two passes over LocalParameterList: non-Difference parameters
                        ' first, then Difference parameters, so every Difference row comes after
                        ' all the others. Count tracks the lines written across both passes.
                        For m = 0 To .LocalParameterList.GetUpperBound(0)
                            If tarpParameters(.LocalParameterList(m)).ParameterType <> ParameterTypes.Difference Then
                                GroupName = ""
                                Select Case tarpParameters(.LocalParameterList(m)).ParameterType
                                    Case ParameterTypes.Difference
                                        GroupName = "Difference("
                                    Case ParameterTypes.MaxGroup
                                        GroupName = "MaxGroup("
                                    Case ParameterTypes.MaxNodes
                                        GroupName = "MaxNodes("
                                    Case ParameterTypes.MinGroup
                                        GroupName = "MinGroup("
                                    Case ParameterTypes.MinNodes
                                        GroupName = "MinNodes("
                                End Select
                                With tarpParameters(.LocalParameterList(m))
                                    For s = 0 To .NodesInParameter.GetUpperBound(0)
                                        If .NodesInParameter(s) <> "" Then GroupName = GroupName & .NodesInParameter(s) & ","
                                    Next s
                                    ' The trailing comma is overwritten with ")", so nodes 101 and
                                    ' 102 turn "MaxNodes(101,102," into "MaxNodes(101,102)". With
                                    ' no non-empty node, the "(" itself becomes ")", giving
                                    ' "MaxNodes)".
                                    Mid(GroupName, GroupName.Length, 1) = ")"
                                    GroupName = GroupName & "|" & .ParameterName

                                    ' Inside this With the context is the parameter, so the
                                    ' dataset's own members are reached through CurrentDataSet.
                                    For TimeStep As Integer = 0 To CurrentDataSet.LocalParameterData.GetUpperBound(1) - 1
                                        'OutputTimeStepsBool flags which time step columns to display
                                        If CurrentDataSet.OutputTimeStepsBool(TimeStep) Then GroupName = GroupName & "|" & CurrentDataSet.LocalParameterData(m, TimeStep)
                                    Next TimeStep
                                End With
                                t1.WriteLine(GroupName)
                                Count = Count + 1
                            End If 'Not difference
                        Next m

                        ' The second pass uses the same line layout, for Difference parameters
                        ' only.
                        For m = 0 To .LocalParameterList.GetUpperBound(0)
                            If tarpParameters(.LocalParameterList(m)).ParameterType = ParameterTypes.Difference Then
                                GroupName = ""
                                Select Case tarpParameters(.LocalParameterList(m)).ParameterType
                                    Case ParameterTypes.Difference
                                        GroupName = "Difference("
                                    Case ParameterTypes.MaxGroup
                                        GroupName = "MaxGroup("
                                    Case ParameterTypes.MaxNodes
                                        GroupName = "MaxNodes("
                                    Case ParameterTypes.MinGroup
                                        GroupName = "MinGroup("
                                    Case ParameterTypes.MinNodes
                                        GroupName = "MinNodes("
                                End Select
                                With tarpParameters(.LocalParameterList(m))
                                    For s = 0 To .NodesInParameter.GetUpperBound(0)
                                        If .NodesInParameter(s) <> "" Then GroupName = GroupName & .NodesInParameter(s) & ","
                                    Next s
                                    Mid(GroupName, GroupName.Length, 1) = ")"
                                    GroupName = GroupName & "|" & .ParameterName

                                    For TimeStep As Integer = 0 To CurrentDataSet.LocalParameterData.GetUpperBound(1) - 1
                                        'OutputTimeStepsBool flags which time step columns to display
                                        If CurrentDataSet.OutputTimeStepsBool(TimeStep) Then GroupName = GroupName & "|" & CurrentDataSet.LocalParameterData(m, TimeStep)
                                    Next TimeStep
                                End With
                                t1.WriteLine(GroupName)
                                Count = Count + 1
                            End If 'Difference
                        Next m

                        t1.Close()
                        ' The parameter rows are imported at the first free row below the group
                        ' rows, and LastRow then advances by the number of parameter lines.
                        If Count <> 0 Then

                            Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Importing Parameter Value Query"
                            tarpGlobals.LogStream.WriteLine(Temp)

                            With Sheet.querytables.Add(Connection:="TEXT;" & ParameterFileName, Destination:=Sheet.cells(LastRow + HeaderRow, LeftColumnCount))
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

                            Sheet.QueryTables(1).Delete()

                            LastRow = LastRow + Count

                            Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Groups: Normal Output, TARP Calculated: Deleted Parameter Value Query"
                            tarpGlobals.LogStream.WriteLine(Temp)

                        End If
                        ' The parameter file is removed whether or not it was imported.
                        Kill(ParameterFileName)

                    End If

                    ' LastRow goes back to the first row after the nodes. The hierarchy rows
                    ' written next therefore start on the same row as the calculated group rows
                    ' imported above, and where both exist they overwrite those rows' label and
                    ' name cells.
                    LastRow = OrigPos

                    ' Group hierarchy rows are built only when SourceParameter is one of these
                    ' values.
                    If (.SourceParameter = "T") Or (.SourceParameter Like "Q*") Or (.SourceParameter = "C") Or (.SourceParameter = "DT") Or (.SourceParameter = "DT/DT") Or (.SourceParameter Like "DQ") Or (.SourceParameter = "DQ/DT") Then

                        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Calculation Formulas (Not Transposed)"
                        tarpGlobals.LogStream.WriteLine(Temp)
                        If tarpPreference.DebugDataset Then MsgBox(Temp)

                        If ColumnNumberHeadersIncluded Then
                            MajorRange = RowChar & "3" & ColChar & "1:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "1"
                            MinorRange = RowChar & "3" & ColChar & "2:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "2"
                            SubRange = RowChar & "3" & ColChar & "3:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "3"
                            Sub2Range = RowChar & "3" & ColChar & "4:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "4"
                            Sub3Range = RowChar & "3" & ColChar & "5:" & RowChar & (SheetRowCount + HeaderRow) & ColChar & "5"
                            WeightRange = RowChar & "3" & ColChar & LeftColumnCount & ":" & RowChar & (SheetRowCount + HeaderRow) & ColChar & LeftColumnCount
                            ValueRange = RowChar & "3" & ColChar & ":" & RowChar & (SheetRowCount + HeaderRow) & ColChar
                            GroupKey = "TRIM(" & RowChar & ColChar & (LeftColumnCount + 1) & ")"
                            If tarpPreference.ReturnUnweightedForZeroWeightingSum And .SourceParameter = "T" Then
                                CalcFormula = "=IF(SUMIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & WeightRange & ")<>0," & _
                                    "SUMPRODUCTIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & _
                                    "/SUMIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & WeightRange & ")," & _
                                    "SUMIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "," & ValueRange & ")" & _
                                    "/COUNTIF(INDIRECT(SelectCase(" & RowChar & ColChar & LeftColumnCount & ",""Major"",""" & MajorRange & """,""Minor"",""" & MinorRange & """,""Sub"",""" & SubRange & """,""Sub2"",""" & Sub2Range & """,""Sub3"",""" & Sub3Range & """),FALSE)," & GroupKey & "))"
                            Else
                                If .SourceParameter = "T" Then
                                    CalcFormula = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMPRODUCTIF(" & MajorRange & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MajorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMPRODUCTIF(" & MinorRange & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MinorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMPRODUCTIF(" & SubRange & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & SubRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",SUMPRODUCTIF(" & Sub2Range & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub2Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub3"",SUMPRODUCTIF(" & Sub3Range & "," & GroupKey & "," & ValueRange & "," & WeightRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub3Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ","""")))))"
                                Else
                                    CalcFormula = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMIF(" & MajorRange & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MajorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMIF(" & MinorRange & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & MinorRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMIF(" & SubRange & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & SubRange & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",SUMIF(" & Sub2Range & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub2Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ",IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub3"",SUMIF(" & Sub3Range & "," & GroupKey & "," & ValueRange & ")" & IIf(.SourceParameter = "T", "/SUMIF(" & Sub3Range & "," & GroupKey & "," & WeightRange & ")", "").ToString & _
                                        ","""")))))"
                                End If
                            End If
                        End If

                        ProgressValue = 0
                        If FormOutput Then
                            Status.Panels(0).Text = .SheetName & ":Formatting DataSets:Group Calculation"
                            Status.Panels(2).Text = ""
                        End If

                        ' HasNodes is cleared on every group. It is then set on each group whose
                        ' NodesInGroup upper bound is above 0, together with up to four ancestors
                        ' found by ParentGroup name, stopping at "Root". Example: C inside B
                        ' inside A inside Root marks C, B and A.
                        For m = 1 To tarpGroups.Count
                            tarpGroups(m - 1).HasNodes = False
                        Next m
                        For m = 1 To tarpGroups.Count
                            If tarpGroups(m - 1).NodesInGroup.GetUpperBound(0) > 0 Then
                                tarpGroups(m - 1).HasNodes = True
                                If tarpGroups(m - 1).ParentGroup <> "Root" Then
                                    tarpGroups(tarpGroups(m - 1).ParentGroup).HasNodes = True
                                    If tarpGroups(tarpGroups(m - 1).ParentGroup).ParentGroup <> "Root" Then
                                        tarpGroups(tarpGroups(tarpGroups(m - 1).ParentGroup).ParentGroup).HasNodes = True
                                        If tarpGroups(tarpGroups(tarpGroups(m - 1).ParentGroup).ParentGroup).ParentGroup <> "Root" Then
                                            tarpGroups(tarpGroups(tarpGroups(tarpGroups(m - 1).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                            If tarpGroups(tarpGroups(tarpGroups(tarpGroups(m - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup <> "Root" Then
                                                tarpGroups(tarpGroups(tarpGroups(tarpGroups(tarpGroups(m - 1).ParentGroup).ParentGroup).ParentGroup).ParentGroup).HasNodes = True
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next m

                        ' The hierarchy rows go to a GroupInfo scratch file, named with the same
                        ' numbered-suffix rule.
                        GroupFileName = TARPScratchDirectory & "\GroupInfo" & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Counter = 0
                        Do While Fso.FileExists(GroupFileName)
                            Counter = Counter + 1
                            GroupFileName = TARPScratchDirectory & "\GroupInfo_" & Counter.ToString & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                        Loop

                        t2 = New StreamWriterPlus(GroupFileName)

                        ' HierarchyStartRow keeps the row where these rows begin, because LastRow
                        ' advances once for each line written.
                        HierarchyStartRow = LastRow
                        For m = 1 To tarpGroups.Count
                            ' Only level-1 groups with nodes start a branch. Lower levels are
                            ' found by scanning all of tarpGroups again at each depth for children
                            ' whose ParentGroup matches, so each nesting level rescans every
                            ' group.
                            If tarpGroups(m - 1).GroupLevel = 1 And tarpGroups(m - 1).HasNodes = True Then
                                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group " & tarpGroups(m - 1).GroupName.ToUpper
                                If IsNothing(.LocalGroupList) Then
                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                End If

                                ' LocalGroupList grows by 100 slots whenever fewer than 10 spare
                                ' slots remain. The final ReDim after the loop trims it to
                                ' GroupListCount entries.
                                If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                    ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                End If
                                'Major Group
                                Select Case tarpGroups(m - 1).GroupLevel
                                    Case 1
                                        ' Each row written here is mirrored in LocalGroupList with
                                        ' the same indentation of two spaces per level, and it
                                        ' advances LastRow by one.
                                        t2.WriteLine("Major|" & tarpGroups(m - 1).GroupName.Trim.ToUpper)
                                        If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                            ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                        End If
                                        .LocalGroupList(GroupListCount) = tarpGroups(m - 1).GroupName.Trim.ToUpper
                                        GroupListCount = GroupListCount + 1
                                        LastRow = LastRow + 1
                                        ' When NodesInGroup has an entry at index 1, the group is
                                        ' repeated at every deeper label the columns allow. Depth
                                        ' follows LeftColumnCount - AdditionalOffset: above 1
                                        ' allows Minor, above 2 Sub, above 3 Sub2 and above 4
                                        ' Sub3. With the default of 3, only Minor is added.
                                        If tarpGroups(m - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                            If tarpGroups(m - 1).NodesInGroup(1) <> "" Then
                                                If (LeftColumnCount - AdditionalOffset) > 1 Then
                                                    t2.WriteLine("Minor|" & Space(2) & tarpGroups(m - 1).GroupName.Trim.ToUpper)
                                                    LastRow = LastRow + 1
                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    End If
                                                    .LocalGroupList(GroupListCount) = "  " & tarpGroups(m - 1).GroupName.ToUpper
                                                    GroupListCount = GroupListCount + 1
                                                End If
                                                If (LeftColumnCount - AdditionalOffset) > 2 Then
                                                    t2.WriteLine("Sub|" & Space(4) & tarpGroups(m - 1).GroupName.Trim.ToUpper)
                                                    LastRow = LastRow + 1
                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    End If
                                                    .LocalGroupList(GroupListCount) = "    " & tarpGroups(m - 1).GroupName.ToUpper
                                                    GroupListCount = GroupListCount + 1
                                                End If
                                                If (LeftColumnCount - AdditionalOffset) > 3 Then
                                                    t2.WriteLine("Sub2|" & Space(6) & tarpGroups(m - 1).GroupName.Trim.ToUpper)
                                                    LastRow = LastRow + 1
                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    End If
                                                    .LocalGroupList(GroupListCount) = "      " & tarpGroups(m - 1).GroupName.ToUpper
                                                    GroupListCount = GroupListCount + 1
                                                End If
                                                If (LeftColumnCount - AdditionalOffset) > 4 Then
                                                    t2.WriteLine("Sub3|" & Space(8) & tarpGroups(m - 1).GroupName.Trim.ToUpper)
                                                    LastRow = LastRow + 1
                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    End If
                                                    .LocalGroupList(GroupListCount) = "        " & tarpGroups(m - 1).GroupName.ToUpper
                                                    GroupListCount = GroupListCount + 1
                                                End If
                                            End If
                                        End If
                                        ' The level-2 children of this major group are written as
                                        ' Minor rows. Each child with its own index-1 entry is
                                        ' repeated at the deeper labels, and then its own children
                                        ' are visited. Levels 3 to 5 follow the same pattern, one
                                        ' label lower each time.
                                        For Level2Index = 1 To tarpGroups.Count
                                            'Sub Group 1 of Major Group
                                            If tarpGroups(Level2Index - 1).GroupLevel = 2 And tarpGroups(Level2Index - 1).HasNodes And (tarpGroups(Level2Index - 1).ParentGroup = tarpGroups(m - 1).GroupName) Then
                                                If (LeftColumnCount - AdditionalOffset) > 1 Then
                                                    t2.WriteLine("Minor|" & Space(2) & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper)
                                                    LastRow = LastRow + 1
                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                    End If
                                                    .LocalGroupList(GroupListCount) = "  " & tarpGroups(Level2Index - 1).GroupName.ToUpper
                                                    GroupListCount = GroupListCount + 1
                                                End If
                                                If tarpGroups(Level2Index - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                    If tarpGroups(Level2Index - 1).NodesInGroup(1) <> "" Then
                                                        If (LeftColumnCount - AdditionalOffset) > 2 Then
                                                            t2.WriteLine("Sub|" & Space(4) & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper)
                                                            LastRow = LastRow + 1
                                                            If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            End If
                                                            .LocalGroupList(GroupListCount) = "    " & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper
                                                            GroupListCount = GroupListCount + 1
                                                        End If
                                                        If (LeftColumnCount - AdditionalOffset) > 3 Then
                                                            t2.WriteLine("Sub2|" & Space(6) & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper)
                                                            LastRow = LastRow + 1
                                                            If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            End If
                                                            .LocalGroupList(GroupListCount) = "      " & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper
                                                            GroupListCount = GroupListCount + 1
                                                        End If
                                                        If (LeftColumnCount - AdditionalOffset) > 4 Then
                                                            t2.WriteLine("Sub3|" & Space(8) & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper)
                                                            LastRow = LastRow + 1
                                                            If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            End If
                                                            .LocalGroupList(GroupListCount) = "        " & tarpGroups(Level2Index - 1).GroupName.Trim.ToUpper
                                                            GroupListCount = GroupListCount + 1
                                                        End If
                                                    End If 'NodesInGroup <> ""
                                                End If 'NodesInGroup.GetUpperBound <> 0
                                                For Level3Index = 1 To tarpGroups.Count
                                                    If tarpGroups(Level3Index - 1).HasNodes And tarpGroups(Level3Index - 1).GroupLevel = 3 And (tarpGroups(Level3Index - 1).ParentGroup = tarpGroups(Level2Index - 1).GroupName) Then
                                                        If (LeftColumnCount - AdditionalOffset) > 2 Then
                                                            t2.WriteLine("Sub|" & Space(4) & tarpGroups(Level3Index - 1).GroupName.Trim.ToUpper)
                                                            LastRow = LastRow + 1
                                                            If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                            End If
                                                            .LocalGroupList(GroupListCount) = "    " & tarpGroups(Level3Index - 1).GroupName.Trim.ToUpper
                                                            GroupListCount = GroupListCount + 1
                                                        End If
                                                        If tarpGroups(Level3Index - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                            If tarpGroups(Level3Index - 1).NodesInGroup(1) <> "" Then
                                                                If (LeftColumnCount - AdditionalOffset) > 3 Then
                                                                    t2.WriteLine("Sub2|" & Space(6) & tarpGroups(Level3Index - 1).GroupName.Trim.ToUpper)
                                                                    LastRow = LastRow + 1
                                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                    End If
                                                                    .LocalGroupList(GroupListCount) = "      " & tarpGroups(Level3Index - 1).GroupName.Trim.ToUpper
                                                                    GroupListCount = GroupListCount + 1
                                                                End If
                                                                If (LeftColumnCount - AdditionalOffset) > 4 Then
                                                                    t2.WriteLine("Sub3|" & Space(8) & tarpGroups(Level3Index - 1).GroupName.Trim.ToUpper)
                                                                    LastRow = LastRow + 1
                                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                    End If
                                                                    .LocalGroupList(GroupListCount) = "        " & tarpGroups(Level3Index - 1).GroupName.Trim.ToUpper
                                                                    GroupListCount = GroupListCount + 1
                                                                End If
                                                            End If
                                                        End If
                                                        For Level4Index = 1 To tarpGroups.Count
                                                            If tarpGroups(Level4Index - 1).HasNodes And tarpGroups(Level4Index - 1).GroupLevel = 4 And (tarpGroups(Level4Index - 1).ParentGroup = tarpGroups(Level3Index - 1).GroupName) Then
                                                                If (LeftColumnCount - AdditionalOffset) > 3 Then
                                                                    t2.WriteLine("Sub2|" & Space(6) & tarpGroups(Level4Index - 1).GroupName.Trim.ToUpper)
                                                                    LastRow = LastRow + 1
                                                                    If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                        ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                    End If
                                                                    .LocalGroupList(GroupListCount) = "      " & tarpGroups(Level4Index - 1).GroupName.Trim.ToUpper
                                                                    GroupListCount = GroupListCount + 1
                                                                End If
                                                                If tarpGroups(Level4Index - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                                    If tarpGroups(Level4Index - 1).NodesInGroup(1) <> "" Then
                                                                        If (LeftColumnCount - AdditionalOffset) > 4 Then
                                                                            t2.WriteLine("Sub3|" & Space(8) & tarpGroups(Level4Index - 1).GroupName.Trim.ToUpper)
                                                                            LastRow = LastRow + 1
                                                                            If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                            End If
                                                                            .LocalGroupList(GroupListCount) = "        " & tarpGroups(Level4Index - 1).GroupName.Trim.ToUpper
                                                                            GroupListCount = GroupListCount + 1
                                                                        End If
                                                                    End If
                                                                End If
                                                                For Level5Index = 1 To tarpGroups.Count
                                                                    'Index Level 5 Groups
                                                                    If tarpGroups(Level5Index - 1).HasNodes And tarpGroups(Level5Index - 1).GroupLevel = 5 And (tarpGroups(Level5Index - 1).ParentGroup = tarpGroups(Level4Index - 1).GroupName) Then
                                                                        If (LeftColumnCount - AdditionalOffset) > 4 Then
                                                                            t2.WriteLine("Sub3|" & Space(8) & tarpGroups(Level5Index - 1).GroupName.Trim.ToUpper)
                                                                            LastRow = LastRow + 1
                                                                            If (GroupListCount + 10) > .LocalGroupList.GetUpperBound(0) Then
                                                                                ReDim Preserve .LocalGroupList(.LocalGroupList.GetUpperBound(0) + 100)
                                                                            End If
                                                                            .LocalGroupList(GroupListCount) = "        " & tarpGroups(Level5Index - 1).GroupName.Trim.ToUpper
                                                                            GroupListCount = GroupListCount + 1
                                                                        End If
                                                                    End If  'Index Level 5 Groups
                                                                Next Level5Index
                                                            End If   'End Sub Group 3
                                                        Next Level4Index 'Sub Group 3 of Major Group
                                                    End If   'End Sub Group 2
                                                Next Level3Index 'Sub Group 2 of Major Group
                                            End If 'End Sub Group 1
                                        Next Level2Index 'Sub Group 1 of Major Group
                                End Select
                                ' Progress advances by at most one step per major group, so it can
                                ' trail the real share. Example: with 50 groups, m = 9 gives
                                ' Int(10 / 50 * 100) = 20, which is above 0 + 2, so ProgressValue
                                ' moves only to 2.
                                If FormOutput Then
                                    If Int((m + 1) / tarpGroups.Count * 100) > ProgressValue + ProgressStep Then
                                        ProgressValue = ProgressValue + ProgressStep
                                        Status.Panels(2).Text = ProgressValue.ToString & "%"
                                        Status.Refresh()
                                        Progress.Value = ProgressValue
                                    End If
                                End If
                            End If   'Major Group
                        Next m 'All Major Groups
                        t2.Close()
                        ' An empty hierarchy file is removed without an import. Otherwise its rows
                        ' go in from HierarchyStartRow + HeaderRow, in the Weighting column and
                        ' the column after it.
                        If FileLen(t2.Filename) > 0 Then
                            With Sheet.querytables.Add(Connection:="TEXT;" & t2.Filename, Destination:=Sheet.cells(HierarchyStartRow + HeaderRow, LeftColumnCount))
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

                            Sheet.QueryTables(1).Delete()
                            Kill(t2.Filename)
                        Else
                            Kill(t2.Filename)
                        End If

                        ' LocalGroupList is trimmed to exactly GroupListCount entries; when none
                        ' were recorded it becomes an empty array.
                        ReDim Preserve .LocalGroupList(GroupListCount - 1)

                        If FormOutput Then Progress.Value = 0
                        Sheet.Columns("A:D").EntireColumn.AutoFit()

                        ' The parameter list is reduced to one blank slot, and the lookup step
                        ' below refills it when that step runs.
                        ReDim .LocalParameterList(0)

                    End If

                    Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Lookup Formulas"
                    tarpGlobals.LogStream.WriteLine(Temp)
                    If tarpPreference.DebugDataset Then MsgBox(Temp)

                    ' StartOffset fixes the import row before the parameter loop moves LastRow, so
                    ' the lookup rows start right after the group rows.
                    StartOffset = LastRow + HeaderRow
                    GroupFileName = TARPScratchDirectory & "\GroupInfo" & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                    Counter = 0
                    Do While Fso.FileExists(GroupFileName)
                        Counter = Counter + 1
                        GroupFileName = TARPScratchDirectory & "\GroupInfo_" & Counter.ToString & Fso.GetBaseName(tarpGlobals.LogFile) & ".csv_TARP"
                    Loop

                    t2 = New StreamWriterPlus(GroupFileName)
                    'Need to load Parameter List from original dataset
                    If tarpParameters.Count > 0 And .SourceFormat <> "TARP" Then
                        ReDim Preserve .LocalParameterList(tarpParameters.Count - 1)
                        For m = 0 To tarpParameters.Count - 1
                            If m = 0 Then
                                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Making Parameter Node Lookup List"
                                tarpGlobals.LogStream.WriteLine(Temp)
                            End If
                            .LocalParameterList(m) = tarpParameters(m).ParameterName
                            ParamHierarchyString = ""
                            For s = 1 To tarpParameters(m).NodesInParameter.GetUpperBound(0)
                                ParamHierarchyString = ParamHierarchyString & "," & tarpParameters(m).NodesInParameter(s)
                            Next s
                            If ParamHierarchyString <> "" Then ParamHierarchyString = ParamHierarchyString.Substring(1)
                            ' ParamLookup is set only for the five parameter types listed here.
                            Select Case tarpParameters(m).ParameterType
                                Case ParameterTypes.Difference
                                    ParamLookup = "Difference(" & ParamHierarchyString & ")"
                                Case ParameterTypes.MaxGroup
                                    ParamLookup = "MaxGroup(" & ParamHierarchyString & ")"
                                Case ParameterTypes.MaxNodes
                                    ParamLookup = "MaxNodes(" & ParamHierarchyString & ")"
                                Case ParameterTypes.MinGroup
                                    ParamLookup = "MinGroup(" & ParamHierarchyString & ")"
                                Case ParameterTypes.MinNodes
                                    ParamLookup = "MinNodes(" & ParamHierarchyString & ")"
                            End Select
                            t2.WriteLine(ParamLookup & "|" & tarpParameters(m).ParameterName)
                            If m = 0 Then
                                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Parameter Lookup Formulas (Not Transposed)"
                                tarpGlobals.LogStream.WriteLine(Temp)
                            End If
                            ' LastRow advances once per lookup line, so the formula extension
                            ' below also reaches these rows.
                            LastRow = LastRow + 1

                            ' Status and Progress are updated only when FormOutput is set.
                            If FormOutput AndAlso Int((m + 1) / tarpParameters.Count * 100) > ProgressValue + ProgressStep Then
                                ProgressValue = ProgressValue + ProgressStep
                                Status.Panels(2).Text = ProgressValue.ToString & "%"
                                Status.Refresh()
                                Progress.Value = ProgressValue
                            End If
                        Next m
                        If FormOutput Then Progress.Value = 0
                    Else
                        ReDim .LocalParameterList(0)
                    End If
                    t2.Close()

                    ' The lookup rows are imported at StartOffset into the Weighting column and
                    ' the name column. An empty file is simply removed.
                    If FileLen(t2.Filename) > 0 Then
                        With Sheet.querytables.Add(Connection:="TEXT;" & t2.Filename, Destination:=Sheet.cells(StartOffset, LeftColumnCount))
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

                        Sheet.QueryTables(1).Delete()
                        Kill(t2.Filename)

                    Else
                        Kill(t2.Filename)

                    End If
                End If

                ' When the sheet has statistics and there are any groups or parameters, the last
                ' node row's formulas are copied down over the summary rows. Example: 120 nodes,
                ' HeaderRow 1 and 10 extra rows give a LastRow of 131, so rows 121 to 131 are
                ' filled, copying row 121 into rows 122 to 131.
                If ((tarpParameters.Count + tarpGroups.Count) <> 0) And (IncludeCount <> 0) Then

                    Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Extending Min/Avg/Max Formulas for Groups/Parameters"
                    tarpGlobals.LogStream.WriteLine(Temp)

                    If SheetRowCount <> LastRow - 1 Then Sheet.range(Sheet.cells(SheetRowCount + HeaderRow, LastColumn + 1).address & ":" & Sheet.cells(LastRow - 1 + HeaderRow, LastColumn + IncludeCount).address).filldown()
                End If

                'hide time column and row
                Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Hiding Time Row/Column"
                tarpGlobals.LogStream.WriteLine(Temp)
                If tarpPreference.DebugDataset Then MsgBox(Temp)

                ' Row 1 holds the column numbers, so it is hidden and row 2, which holds the
                ' labels, is selected.
                If ColumnNumberHeadersIncluded Then
                    Sheet.rows("2:2").select()
                    Sheet.Rows("1:1").EntireRow.Hidden = True
                End If

                ' Deletes the node rows, starting at the row below the header, and shifts the group
                ' and parameter rows up, leaving only the aggregated rows.
                If .DoNotOutputNodalData Then
                    With xlbook.Worksheets(.SheetName)
                        ' Example: with HeaderRow 2 and 120 output nodes, rows 3 to 122 are
                        ' deleted. This acts on the sheet named SheetName, which is the first
                        ' sheet.
                        .Range(.Rows(HeaderRow + 1), .Rows(HeaderRow + 1 + CurrentDataSet.NoOutputNodes - 1)).Delete(Excel.XlDeleteShiftDirection.xlShiftUp)
                    End With
                End If

                ' The sheet reference is dropped and the form processes pending events between
                ' sheets. When IsRunning is False, the remaining sheets are skipped, and the
                ' completion line below is still logged.
                Sheet = Nothing
                System.Windows.Forms.Application.DoEvents()
                If Not IsRunning Then Exit For
            Next SheetIndex
        End With

        Temp = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Sheets Updated for Groups and Formulas"
        tarpGlobals.LogStream.WriteLine(Temp)
        If tarpPreference.DebugDataset Then MsgBox(Temp)

        Exit Sub

' On the error path, both the message box and the log line carry Temp, the last checkpoint text,
' and the sheet name when a dataset had been selected.
Er:
        MsgBox("Error occurred in tarpSession.CreateGroupsOnDerivedDataSheets" & vbCrLf & "Last known checkpoint was " & Temp & vbCrLf & " on sheet " & If(CurrentDataSet Is Nothing, "", CurrentDataSet.SheetName) & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        tarpGlobals.LogStream.WriteLine("Error occurred in tarpSession.CreateGroupsOnDerivedDataSheets" & vbCrLf & "Last known checkpoint was " & Temp & vbCrLf & " on sheet " & If(CurrentDataSet Is Nothing, "", CurrentDataSet.SheetName) & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        ' Any writer still assigned is closed, and ErrorEncountered is set to True.
        If Not IsNothing(t1) Then t1.Close()
        If Not IsNothing(t2) Then t2.Close()
        ErrorEncountered = True
    End Sub   'CreateGroupsOnDerivedDataSetSheets
#End Region

End Class
End Namespace
