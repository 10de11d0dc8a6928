' Formats one BL or Sink data-set worksheet in an Excel workbook whose node rows and timestep
' columns are already filled. It highlights the steady-state and last-cycle timestep headers,
' appends statistic columns, fills group lookup columns from the NodeInfo sheet, appends one row
' per group level with aggregate formulas, and appends parameter rows. All of this runs in one
' method. Its steps share the row pointer PLastArray, which starts just below the node rows and
' advances as each group or parameter row is written, so later fills depend on earlier steps
' having finished. Groups, parameters, preferences, the log stream and
' LocalGroupList/LocalParameterList belong to the enclosing session and data-set classes and are
' read or rewritten here, and any runtime error jumps to a single handler that sets
' ErrorEncountered.
Imports Microsoft.Office.Interop
Imports OpenTDv63.COMMON


Namespace TARP
Partial Public Class tarpSession
    Inherits Control

    Partial Public Class tarpDataSetCollection
        Inherits CollectionBase


        Partial Public Class tarpDataSet
            ''' <summary>
            ''' Writes to the sheet named by SheetName in xlbook; DataSetIndex is only copied into
            ''' Inc and never picks a sheet. ColumnNumberHeadersIncluded moves the header row from 1
            ''' to 2 (RNum), so the first node row moves from 2 to 3. When FormOutput is True,
            ''' Status must have at least three panels and Progress must be set, because both are
            ''' used without checks and a Nothing there ends in bl_err. LeftColumnCount is the
            ''' number of label columns to the left of the node-name column, and the last of them
            ''' becomes the Weighting column.
            ''' </summary>
            Public Sub CreateGroupsOnBLSinkDataSetSheetsBL(ByRef xlbook As Microsoft.Office.Interop.Excel.Workbook, ByRef DataSetIndex As Integer, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)
                'Purpose     : Creates Groups on BL/Sink Data Set Sheets
                'Created     : TARP Ver 1.08 5/5/09
                'Inputs      : xlbook = current workbook
                '              DataSetIndex = Array Index of Current BL DataSet.
                '              ColumnNumberHeadersIncluded = Boolean, default=false. Is True if NodeNames not the  First row of Data
                '              FormOutput = Boolean, default = false.  If true, progress bar on calling form is incremented.
                'Outputs     : Data on Sheets
                'Called By   : RefreshDatasetOutputs (under Ribbon/Output) 
                'Date        Reason
                '5/5/09      TARP 1.08 Change BA09-02:  Sort groups and parameters alphabetically
                '8/13/09     TARP 1.09 Change BA09-10:  Nested Parameters

                Dim xlsheet As Object
                Dim Inc As Integer, DSInc As Integer
                Dim BackloadInfo As tarpBackloadCollection.tarpBackload
                Dim NoIterations As Integer
                Dim RNum As Integer
                Dim NodeLookupList As String
                Dim lw As Integer
                Dim cw As Integer
                Dim b As Integer, a As Integer, c As Integer
                Dim NoOutputIterations As Integer
                Dim tp As String, tq As String, tr As String, ts As String, tt As String, ty As String, tv As String, tx As String
                Dim tw As String
                Dim xo As Integer, xi As Integer, bb As Integer, tu As Integer
                Dim ErrorMsg1 As String
                ' Progress is shown in steps of PRInc percentage points. PrevPRCnt holds the value
                ' currently shown and is reset before each loop that reports progress.
                Dim PrevPRCnt As Integer, PRInc As Integer
                Dim x As Integer, y As Integer
                Dim LastGroupNo As Integer
                Dim TypRange As Integer
                ' PLastArray is the running offset of the next row to write below the node block,
                ' so the sheet row is always PLastArray + RNum. GroupCount counts the entries
                ' stored in LocalGroupList.
                Dim PLastArray As Integer, GroupCount As Integer
                Dim MinInc As Integer
                Dim t4start As Integer, t4finish As Integer, t4curr As Integer
                Dim t4offset As Integer
                Dim FileSys As New Common.FSO2

                ' From here on, any error, including a COM error raised by Excel, jumps to bl_err.
                ' Nothing is rolled back, so the sheet keeps whatever steps had completed.
                On Error GoTo bl_err

                PRInc = 2
                PrevPRCnt = 0

                ' Each stage writes a timestamped line to LogStream and keeps the same text in
                ' ErrorMsg1, so the handler can name the last stage reached. With DebugDataset on,
                ' the text is also shown in a message box that blocks until it is dismissed.
                ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Beginning Add of Groups to DataSets"
                LogStream.WriteLine(ErrorMsg1)
                If tarpPreference.DebugDataset Then
                    Call MsgBox(ErrorMsg1)
                End If
                ' Panel 0 carries the stage text and panel 2 the percentage; the bar is shown and
                ' reset to 0.
                If FormOutput Then
                    Status.Panels(0).Text = ""
                    Status.Panels(2).Text = ""
                    Progress.Visible = True
                    Progress.Value = 0
                End If

                ' RNum is the header row that holds the timestep labels, and node rows start at
                ' RNum + 1. When the extra number row is present, row 1 is hidden at the end of
                ' the pass.
                RNum = IIf(ColumnNumberHeadersIncluded, 2, 1)
                ' A MinColInc of 1 keeps the Weighting column out of the group levels, so the
                ' number of levels written is LeftColumnCount - 1. cw of 5 later gives column 8
                ' (cw + 3), which the statistic formulas use as their blank fallback.
                Dim MinColInc As Byte = 0
                MinColInc = 1
                cw = 5

                Inc = DataSetIndex
                ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Groups to DataSets " & SheetName
                LogStream.WriteLine(ErrorMsg1)
                If tarpPreference.DebugDataset Then Call MsgBox(ErrorMsg1)
                If FormOutput Then
                    Status.Panels(0).Text = SheetName & ":Formatting BL/Sink DataSet"
                    Status.Panels(2).Text = ""
                End If
                ' lw is the last NodeInfo row searched by the lookup formulas, which always start
                ' at NodeInfo row 2. It is the NodeList upper bound plus 2, or
                ' AdditionalFiles.NoNodes + 1 when that is larger. A NodeList with upper bound 98
                ' gives lw = 100, so lookups cover NodeInfo rows 2 to 100.
                lw = NodeList.GetUpperBound(0) + 2
                If AdditionalFiles.NoNodes > lw Then
                    lw = AdditionalFiles.NoNodes + 1
                End If

                'NoOutputNodes+1 to avoid rewriting columns 1, 2, and 3 for each set of 65533
                PLastArray = (NoOutputNodes + 1) Mod 65534

                ' PLastArray has just been set to NoOutputNodes + 1 (modulo 65534), so the first
                ' row written below the nodes is PLastArray + RNum. With 50 output nodes and RNum
                ' 2, node rows are 3 to 52 and the first group row is 53. NoIterations is fixed at
                ' 1, so the loop runs once and DSInc becomes 1, which selects the sheet named
                ' exactly SheetName.
                GroupCount = 0
                DSInc = 0
                NoIterations = 1
                For NoOutputIterations = 0 To NoIterations - 1
                    DSInc += 1
                    ' The backload entry is keyed by the sheet name up to its last underscore. For
                    ' "RUN1_Snk", InStrRev returns 5 and Substring(0, 4) gives "RUN1". A sheet
                    ' name with no underscore makes Substring raise, and the method ends in
                    ' bl_err.
                    BackloadInfo = tarpSession.tarpBackloads(SheetName.Substring(0, InStrRev(SheetName, "_") - 1)).Clone
                    xlsheet = xlbook.Worksheets(SheetName & IIf(DSInc = 1, "", DSInc).ToString)
                    ' TypRange is the number of node rows, so the last node row is TypRange +
                    ' RNum. The override to 65534 applies only when more than one pass is made,
                    ' and a NoIterations of 1 never does that.
                    TypRange = NoOutputNodes Mod 65534
                    If NoIterations > 1 And DSInc <> NoIterations Then
                        TypRange = 65534
                    End If

                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Highlighting Steady-State and Last Orbit"
                    LogStream.WriteLine(ErrorMsg1)
                    If tarpPreference.DebugDataset Then Call MsgBox(ErrorMsg1)
                    '8/14/09 Changed to highlight last NoOutputTimesteps rather than flagged timesteps if did not meet criteria below.
                    tu = LeftColumnCount + 1
                    'Timestep counter for 1-step
                    xo = -1
                    'Timestep counter for Last Orbit
                    bb = -1
                    ' tu walks the columns of the output timesteps. It starts at the node-name
                    ' column LeftColumnCount + 1, advances once for each timestep flagged in
                    ' OutputTimeStepsBool, and ends on the last timestep column. Steady-state and
                    ' last-cycle headers are made bold italic, and xo and bb keep the first and
                    ' last last-cycle columns, leaving out the steady-state step. With
                    ' LeftColumnCount 3, five output steps, SSIndex 0 and a last cycle of steps 2
                    ' to 4, the timestep columns are 5 to 9, xo = 7, bb = 9 and tu ends at 9.
                    For xi = 0 To NoTimesteps - 1
                        If OutputTimeStepsBool(xi) Then
                            tu += 1
                        End If
                        If xi = SSIndex OrElse (xi >= LastCycleStart AndAlso xi <= LastCycleEnd) Then
                            xlsheet.cells(RNum, tu).font.italic = True
                            xlsheet.cells(RNum, tu).font.bold = True
                            If xo = -1 AndAlso xi <> SSIndex Then
                                xo = tu
                            End If
                            If xi <> SSIndex Then bb = tu
                        End If
                    Next
                    ' When no last-cycle column was found, both branches do the same thing: xo and
                    ' bb point to the last output column alone, so the statistics cover that one
                    ' column. After this block xo and bb are never -1, so the statistic block
                    ' below always runs.
                    If xo = -1 And bb = -1 Then
                        If SourceParameter <> "G" Then
                            'In this case, no orbital results were found.
                            xo = tu 'Changed to highlight all tiemsteps in this case
                            bb = tu
                        Else
                            'In this case, no steady state or orbital timestep was guessed.
                            'This is typically an issue at the BL execute step on recursion
                            'iterations 2+.  Since SS is not looked for on these iterations,
                            'there is no guess as it is in the BL:repeat cycle.
                            xo = tu
                            bb = tu 'Changed to highlight all tiemsteps in this case
                        End If
                    End If

                    If FormOutput Then
                        Status.Panels(0).Text = SheetName & ":Formatting BL/Sink DataSet:Min/Avg/Max"
                        Status.Panels(2).Text = ""
                    End If
                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Min, Max, Avg Formulas"
                    LogStream.WriteLine(ErrorMsg1)
                    If tarpPreference.DebugDataset Then Call MsgBox(ErrorMsg1)
                    ' fmla ends as 8 (cw 5 + 2 + 1). Each statistic formula returns column 8 of
                    ' its own row when the first last-cycle cell is blank, and otherwise the
                    ' statistic over columns xo to bb, so a skipped step is not counted as zero.
                    Dim fmla As Byte
                    ' Changes added so that the min/max/avg formulae ignore blank values which represent steps that were skipped. See MS12-08 Fix for blank steps contributing value of 0 to BL/Snk runs.
                    'Extend Min/Avg/Max formulas over any New timesteps
                    fmla = cw + 2 ' COUNTA Row
                    fmla = fmla + 1 ' Go to formula row for Min Formula
                    ' Statistic columns go right after the last timestep column tu, one for each
                    ' enabled option, in the order Min, Avg, Max, TimeMin, TimeMax. MinInc counts
                    ' them, so each lands at tu + MinInc; with tu = 9 and only Min and Max
                    ' enabled, Min takes column 10 and Max column 11. Each column gets a numbered
                    ' label one row above the header, a plain label in the header row and a
                    ' formula in the first node row.
                    If xo <> -1 And bb <> -1 Then
                        MinInc = 0
                        If IncludeMin Then
                            MinInc = MinInc + 1
                            ' 16384 and 256 are the worksheet column limits for Excel version 12
                            ' onward and for earlier versions. The test compares RNum + 1 with
                            ' that limit and only writes a log line; the formula is written either
                            ' way.
                            If RNum + 1 > IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) Then
                                LogStream.WriteLine("IncludeMin Error:: AdditionalOffset+1 > " & IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) & " For Non-Transposed Data")
                            End If
                            xlsheet.cells(RNum - 1, tu + MinInc).value2 = "(" & tu + MinInc & ") Min"
                            xlsheet.cells(RNum, tu + MinInc).value2 = "Min"
                            ' RowChar and ColChar followed by a bare column number build an R1C1
                            ' reference to that column on the formula's own row. When the formula
                            ' is filled down, each row therefore reads its own node's values
                            ' across xo to bb.
                            xlsheet.cells(RNum + 1, tu + MinInc).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & xo & ")," & RowChar & ColChar & fmla.ToString & ",MIN(" & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & "))"
                            LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Added Min Data")
                        End If
                        ' MinInc keeps counting across all five options, so a disabled option
                        ' moves the columns after it one place to the left.
                        If IncludeAvg Then
                            MinInc = MinInc + 1
                            'Note: if reading Backload files, the T4 average switch is used rather than the new preference.
                            If RNum + 1 > IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) Then
                                LogStream.WriteLine("IncludeAvg Error:: AdditionalOffset+1 > " & IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) & " For Non-Transposed Data")
                            End If
                            xlsheet.cells(RNum - 1, tu + MinInc).value2 = "(" & tu + MinInc & ") Avg"
                            xlsheet.cells(RNum, tu + MinInc).value2 = "Avg"
                            ' AVERAGET4, given BackloadInfo.TempOffset as its second argument, is
                            ' used only on sheets whose name ends in _Snk and whose backload entry
                            ' has UseT4Average set; every other sheet gets AVERAGE. Like is a
                            ' pattern match, so "*_Snk" needs the underscore, while the later
                            ' "*Snk" test does not.
                            If BackloadInfo.UseT4Average And xlsheet.Name Like "*_Snk" Then
                                xlsheet.cells(RNum + 1, tu + MinInc).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & xo & ")," & RowChar & ColChar & fmla.ToString & ",AVERAGET4(" & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & "," & BackloadInfo.TempOffset.ToString & "))"
                            Else
                                xlsheet.cells(RNum + 1, tu + MinInc).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & xo & ")," & RowChar & ColChar & fmla.ToString & ",AVERAGE(" & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & "))"
                            End If
                            LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Added Avg Data")
                        End If
                        If IncludeMax Then
                            MinInc = MinInc + 1
                            If RNum + 1 > IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) Then
                                LogStream.WriteLine("IncludeMax Error:: AdditionalOffset+1 > " & IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) & " For Non-Transposed Data")
                            End If
                            xlsheet.cells(RNum - 1, tu + MinInc).value2 = "(" & tu + MinInc & ") Max"
                            xlsheet.cells(RNum, tu + MinInc).value2 = "Max"
                            xlsheet.cells(RNum + 1, tu + MinInc).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & xo & ")," & RowChar & ColChar & fmla.ToString & ",MAX(" & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & "))"
                            LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Added Max Data")
                        End If
                        '****************************************************************************************
                        'DS20090325
                        'Added ProbtimeMin/Max to Backload Files (not Tarp File)
                        'An index match formula is inserted into the row above the steady state row and column
                        '(Note tarpPreference.TransposeOffset no longer exists)
                        'Sheet is NOT transposed
                        'DS20090408
                        'Use INDEX & MATCH to follow T1 bug fix using ProbaMin/ProbaMax row
                        If IncludeTimeMin Then
                            ' TimeMin returns the header label, taken from row RNum, of the column
                            ' where the last-cycle minimum first occurs. MATCH with 0 finds the
                            ' exact position of the MIN within xo to bb, and INDEX reads the same
                            ' position from the header row. With values 4, 2, 2 in columns 7 to 9,
                            ' MATCH returns 2 and the result is the label over column 8. Its blank
                            ' fallback reads column 8 of absolute row 2, not the formula's own
                            ' row.
                            MinInc = MinInc + 1
                            If RNum + 1 > IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) Then
                                LogStream.WriteLine("IncludeTimeMin Error:: AdditionalOffset+1 > " & IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) & " For Non-Transposed Data")
                            End If
                            xlsheet.cells(RNum - 1, tu + MinInc).value2 = "(" & tu + MinInc & ") TimeMin"
                            xlsheet.cells(RNum, tu + MinInc).value2 = "TimeMin"
                            xlsheet.cells(RNum + 1, tu + MinInc).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & xo & ")," & RowChar & "2" & ColChar & fmla.ToString & ",INDEX(" & RowChar & RNum & ColChar & xo & ":" & RowChar & RNum & ColChar & bb & ",MATCH(MIN(" & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & ")," & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & ",0)))"
                            LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Added TimeMin Data")
                        End If
                        ' TimeMax mirrors TimeMin with MAX, and ties again resolve to the earliest
                        ' column.
                        If IncludeTimeMax Then
                            MinInc = MinInc + 1
                            If RNum + 1 > IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) Then
                                LogStream.WriteLine("IncludeTimeMax Error:: AdditionalOffset+1 > " & IIf(CInt(xlbook.Application.Version) >= 12, 16384, 256) & " For Non-Transposed Data")
                            End If
                            xlsheet.cells(RNum - 1, tu + MinInc).value2 = "(" & tu + MinInc & ") TimeMax"
                            xlsheet.cells(RNum, tu + MinInc).value2 = "TimeMax"
                            xlsheet.cells(RNum + 1, tu + MinInc).formular1c1 = "=IF(ISBLANK(" & RowChar & ColChar & xo & ")," & RowChar & "2" & ColChar & fmla.ToString & ",INDEX(" & RowChar & RNum & ColChar & xo & ":" & RowChar & RNum & ColChar & bb & ",MATCH(MAX(" & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & ")," & RowChar & ColChar & xo & ":" & RowChar & ColChar & bb & ",0)))"
                            LogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Added TimeMax Data")
                        End If
                        ' Until this fill, the statistic formulas exist only in the first node
                        ' row; the fill copies them to every node row from RNum + 1 through
                        ' TypRange + RNum. A sheet with one node row (TypRange 1) already has all
                        ' it needs. Group and parameter rows added later get these formulas from
                        ' the fill near the end of the pass.
                        If MinInc <> 0 Then
                            If TypRange <> 1 Then
                                xlsheet.range(xlsheet.cells(RNum + 1, tu + 1).address & ":" & xlsheet.cells(TypRange + RNum, tu + MinInc).address).filldown()
                            End If
                        End If
                    End If

                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Headers"
                    LogStream.WriteLine(ErrorMsg1)
                    If tarpPreference.DebugDataset Then Call MsgBox(ErrorMsg1)
                    'Note: In a backload file, all nodes will be appended to the end of the dataset and will not be arranged
                    'in order of a tarp matrix.  Therefore, the grouping sums assume that the node list is a match to the
                    'entire node list in NodeInfo.  If not, there is an error in CollectNodes (i.e., in CollectNodes,
                    'Subsequent  backloaded nodes were not added correctly to the datasets.
                    xlsheet.Cells(RNum, 1) = "MajorGroup"
                    ' The header row labels the left columns with one group level each, up to the
                    ' column before Weighting. LeftColumnCount 3 gives MajorGroup, MinorGroup,
                    ' Weighting, and LeftColumnCount 4 gives MajorGroup, MinorGroup, SubGroup,
                    ' Weighting.
                    If LeftColumnCount > 2 Then
                        xlsheet.Cells(RNum, 2) = "MinorGroup"
                    End If
                    If LeftColumnCount > 3 Then
                        xlsheet.Cells(RNum, 3) = "SubGroup"
                    End If
                    If LeftColumnCount > 4 Then
                        xlsheet.Cells(RNum, 4) = "Sub2Group"
                    End If
                    If LeftColumnCount > 5 Then
                        xlsheet.Cells(RNum, 5) = "Sub3Group"
                    End If

                    ' Weighting always goes into column LeftColumnCount and replaces any group
                    ' header written there. With LeftColumnCount 2 the row reads MajorGroup,
                    ' Weighting.
                    xlsheet.cells(RNum, LeftColumnCount) = "Weighting"

                    If FormOutput Then
                        Status.Panels(0).Text = SheetName & ":Formatting DataSets:Group Lookups"
                        Status.Panels(2).Text = ""
                    End If
                    '12/8/09
                    'We can be totally guided by the grouping in the Backload file already. 

                    If tarpGroups.Count >= 0 And SourceParameter <> "G" Then
                        ' Lookups, group rows and parameter rows are all written only when
                        ' SourceParameter is not "G". A "G" sheet keeps only its headers,
                        ' highlighting and statistics. The lookup formulas go into the first node
                        ' row, which is row 3 or row 2 depending on the extra header row.
                        If ColumnNumberHeadersIncluded Then
                            ' Each left column k matches the node name in column LeftColumnCount +
                            ' 1 against NodeInfo column 3, rows 2 to lw, and returns NodeInfo
                            ' column k + 3. Column 1 therefore reads NodeInfo column 4 and column
                            ' 5 reads column 8. A node missing from NodeInfo, or a blank group
                            ' cell there, gives an empty string rather than an error or a zero.
                            xlsheet.Cells(3, 1).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                             "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & lw & ColChar & "4,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                             "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & lw & ColChar & "4,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            If LeftColumnCount > 1 Then
                                xlsheet.Cells(3, 2).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                 "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & lw & ColChar & "5,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                 "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & lw & ColChar & "5,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            If LeftColumnCount > 2 Then
                                xlsheet.Cells(3, 3).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & lw & ColChar & "6,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & lw & ColChar & "6,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            If LeftColumnCount > 3 Then
                                xlsheet.Cells(3, 4).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & lw & ColChar & "7,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & lw & ColChar & "7,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            ' Column LeftColumnCount has just received a lookup formula, and right
                            ' after this block it is overwritten by a SUMIF. That SUMIF totals
                            ' NodeInfo column LeftColumnCount + 4 over every NodeInfo row whose
                            ' column 3 equals the node name, so with LeftColumnCount 3 it sums
                            ' NodeInfo column 7. A node with no NodeInfo row gets 0 from SUMIF,
                            ' not a blank.
                            If LeftColumnCount > 4 Then
                                xlsheet.Cells(3, 5).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                 "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & lw & ColChar & "8,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                 "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & lw & ColChar & "8,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            'Note:  The Weighting Sum column is If(node Then has NodeInfo, node's weight, "")
                            xlsheet.Cells(3, LeftColumnCount).formular1c1 = "=SUMIF('NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3," & RowChar & ColChar & LeftColumnCount + 1 & "," & _
                                                                    "'NodeInfo'!" & RowChar & "2" & ColChar & LeftColumnCount + 4 & ":" & RowChar & lw & ColChar & LeftColumnCount + 4 & ")"

                            'ON OUTPUT ROW:
                            'Note:  The Weighting Sum column is If(node Then has NodeInfo, provide sum of node weights, "")
                            If OutputNodeList.GetUpperBound(0) > 0 Then
                                ' The row-3 formulas are copied down across all left columns to
                                ' row OutputNodeList upper bound + 3; an upper bound of 50 fills
                                ' rows 3 to 53. The fill needs at least one group and an upper
                                ' bound above 0. Otherwise only the first node row has lookups.
                                If tarpGroups.Count > 0 Then
                                    xlsheet.Range(xlsheet.Cells(3, 1).Address & ":" & xlsheet.Cells(OutputNodeList.GetUpperBound(0) + 3, LeftColumnCount).Address).filldown
                                End If
                            End If
                            'Snks
                            ' needed to hack this as they get mixed up in FORMULA Conditional sum indexing
                            If xlsheet.Name Like "*Snk" Then
                                ' Sink sheets then replace Weighting formulas with constants from
                                ' BackloadInfo.CondSums. Only positive entries are used, written
                                ' one per row from row 3 in array order; zero or negative entries
                                ' are skipped without leaving a gap. CondSums of 0, 2.5, 0, 1.2
                                ' put 2.5 in row 3 and 1.2 in row 4, and rows past the last
                                ' positive entry keep their SUMIF.
                                Dim CsmIdx As Integer = 0
                                For csmx As Integer = 0 To BackloadInfo.CondSums.GetUpperBound(0)
                                    If BackloadInfo.CondSums(csmx) > 0 Then
                                        xlsheet.cells((3 + CsmIdx), LeftColumnCount).value2 = BackloadInfo.CondSums(csmx)
                                        CsmIdx += 1
                                    End If
                                Next csmx
                            End If
                        Else
                            ' Without the extra header row, the same lookups go into row 2 and no
                            ' Weighting SUMIF is written. Column LeftColumnCount therefore keeps
                            ' its lookup of NodeInfo column LeftColumnCount + 3, and the CondSums
                            ' overwrite does not apply.
                            xlsheet.Cells(2, 1).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                             "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & lw & ColChar & "4,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                             "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "4:" & RowChar & lw & ColChar & "4,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            If LeftColumnCount > 1 Then
                                xlsheet.Cells(2, 2).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                 "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & lw & ColChar & "5,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                 "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "5:" & RowChar & lw & ColChar & "5,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            If LeftColumnCount > 2 Then
                                xlsheet.Cells(2, 3).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & lw & ColChar & "6,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "6:" & RowChar & lw & ColChar & "6,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            If LeftColumnCount > 3 Then
                                xlsheet.Cells(2, 4).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & lw & ColChar & "7,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "7:" & RowChar & lw & ColChar & "7,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            If LeftColumnCount > 4 Then
                                xlsheet.Cells(2, 5).Formular1c1 = "=IF(ISERROR(MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0)),""""," & _
                                "IF(ISBLANK(INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & lw & ColChar & "8,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))),""""," & _
                                "INDEX('NodeInfo'!" & RowChar & "2" & ColChar & "8:" & RowChar & lw & ColChar & "8,MATCH(" & RowChar & ColChar & LeftColumnCount + 1 & ",'NodeInfo'!" & RowChar & "2" & ColChar & "3:" & RowChar & lw & ColChar & "3,0))))"
                            End If
                            'ON OUTPUT ROW:
                            'Note:  The Weighting Sum column is If(node Then has NodeInfo, provide sum of node weights, "")
                            If OutputNodeList.GetUpperBound(0) > 0 Then
                                If tarpGroups.Count > 0 Then
                                    ' Copies row 2 down to the OutputNodeList upper bound + 2,
                                    ' under the same two conditions as the other branch.
                                    xlsheet.Range(xlsheet.Cells(2, 1).Address & ":" & xlsheet.Cells(OutputNodeList.GetUpperBound(0) + 2, LeftColumnCount).Address).filldown
                                End If
                            End If
                        End If

                        'NoOutputTimeSteps=1 for sink and BL solutions.

                        If SourceParameter = "Sink" Or SourceParameter Like "BL" Then
                            'Need to have a condition for when group found in tarp file does not exist in next tarp file.
                            ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Calculation Formulas (Not Transposed)"
                            ' Group aggregate formulas are built only for SourceParameter "Sink"
                            ' or "BL"; a Like pattern with no wildcard characters acts as a
                            ' whole-string match. A single formula is written into the first
                            ' timestep column of the first group row, then copied down and right
                            ' later.
                            LogStream.WriteLine(ErrorMsg1)
                            If tarpPreference.DebugDataset Then
                                Call MsgBox(ErrorMsg1)
                            End If
                            If ColumnNumberHeadersIncluded Then
                                ' tp to tt are R1C1 range texts for left columns 1 to 5 over the
                                ' node rows, 3 through TypRange + RNum; with TypRange 50, tp
                                ' covers rows 3 to 52 of column 1. ty spans the same rows in the
                                ' Weighting column. tv has no column number, so it spans the
                                ' formula's own column, and each filled copy sums its own
                                ' timestep.
                                tp = RowChar & "3" & ColChar & "1:" & RowChar & TypRange + RNum & ColChar & "1"
                                tq = RowChar & "3" & ColChar & "2:" & RowChar & TypRange + RNum & ColChar & "2"
                                tr = RowChar & "3" & ColChar & "3:" & RowChar & TypRange + RNum & ColChar & "3"
                                ts = RowChar & "3" & ColChar & "4:" & RowChar & TypRange + RNum & ColChar & "4"
                                tt = RowChar & "3" & ColChar & "5:" & RowChar & TypRange + RNum & ColChar & "5"
                                ty = RowChar & "3" & ColChar & LeftColumnCount & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount
                                tv = RowChar & "3" & ColChar & ":" & RowChar & TypRange + RNum & ColChar
                                ' tx trims the row's name because group names are written with
                                ' leading spaces. Every branch picks its range from the label in
                                ' column LeftColumnCount: Major uses column 1, Minor 2, Sub 3,
                                ' Sub2 4, and anything else column 5; INDIRECT reads the chosen
                                ' text with FALSE, meaning R1C1 style. In the first branch, for
                                ' Sink sheets with T4 averaging and the zero-weight preference on,
                                ' a nonzero weight total gives SUMPRODUCTT4IF divided by that
                                ' total, raised to 0.25, minus TempOffset. A zero total falls back
                                ' to the plain mean, SUMIF over COUNTIF.
                                tx = "TRIM(" & RowChar & ColChar & LeftColumnCount + 1 & ")"
                                'Part of P1782 Fix
                                If (tarpPreference.ReturnUnweightedForZeroWeightingSum And SourceParameter = "Sink" _
                                                                         And BackloadInfo.UseT4Average) Then

                                    'BackloadInfo.TempOffset is applied only when t4 is used for BL runs (based on T13C)
                                    tw = "=IF(SUMIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & tp & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & _
                                                                ts & """,""" & tt & """)))),FALSE)," & tx & "," & ty & ")<>0,(SUMPRODUCTT4IF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & tp & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & _
                                                                ts & """,""" & tt & """)))),FALSE)," & tx & "," & ty & "," & tv & _
                                                                ",FALSE," & BackloadInfo.TempOffset.ToString & ")/SUMIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & tp & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                               "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & ts & """,""" & tt & """)))),FALSE)," & tx & "," & ty & "))^0.25 - " & _
                                                                BackloadInfo.TempOffset.ToString & ",SUMIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & _
                                                                tp & """," & "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & ts & """,""" & tt & """)))),FALSE)," & _
                                                                tx & "," & tv & ")/COUNTIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & _
                                                                tp & """,IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & ts & """,""" & tt & """)))),FALSE)," & tx & "))"

                                ElseIf (tarpPreference.ReturnUnweightedForZeroWeightingSum And SourceParameter = "Sink" _
                                                                         And Not BackloadInfo.UseT4Average) Then
                                    ' Same structure without the T4 step. A nonzero weight total
                                    ' gives SUMPRODUCTIF over the group divided by that total, and
                                    ' a zero total gives the unweighted mean. Two member nodes at
                                    ' 10 and 20 with both weights 0 give 30 / 2 = 15.
                                    tw = "=IF(SUMIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & tp & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & _
                                                                ts & """,""" & tt & """)))),FALSE)," & tx & "," & ty & ")<>0,(SUMPRODUCTIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & tp & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                         "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & _
                                                                ts & """,""" & tt & """)))),FALSE)," & tx & "," & ty & "," & tv & _
                                                          ")/SUMIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & tp & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                               "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & ts & """,""" & tt & """)))),FALSE)," & tx & "," & ty & ")),SUMIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & _
                                                                tp & """," & "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & ts & """,""" & tt & """)))),FALSE)," & _
                                                                tx & "," & tv & ")/COUNTIF(INDIRECT(IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",""" & _
                                                                tp & """,IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",""" & tq & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",""" & tr & """," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",""" & ts & """,""" & tt & """)))),FALSE)," & tx & "))"
                                ElseIf SourceParameter = "BL" Then
                                    'For Critical Use
                                    tw = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMIF(" & tp & "," & tx & "," & tv & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & tp & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMIF(" & tq & "," & tx & "," & tv & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & tq & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMIF(" & tr & "," & tx & "," & tv & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & tr & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",SUMIF(" & ts & "," & tx & "," & tv & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & ts & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub3"",SUMIF(" & tt & "," & tx & "," & tv & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & tt & "," & tx & "," & ty & ")", "").ToString & ","""")))))"
                                Else
                                    ' The last branch covers Sink sheets without the zero-weight
                                    ' preference: each label picks its range directly and divides
                                    ' SUMPRODUCTIF by the group's weight total, with no fallback
                                    ' when that total is 0. The BL branch before it is built the
                                    ' same way with SUMIF. Since SourceParameter is "BL" inside
                                    ' that branch, every IIf adds nothing, so BL group rows hold
                                    ' plain sums over their member nodes. Labels other than the
                                    ' five give an empty string.
                                    tw = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMPRODUCTIF(" & tp & "," & tx & "," & tv & "," & ty & ")" & IIf(SourceParameter = "Sink", "/SUMIF(" & tp & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMPRODUCTIF(" & tq & "," & tx & "," & tv & "," & ty & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & tq & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMPRODUCTIF(" & tr & "," & tx & "," & tv & "," & ty & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & tr & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub2"",SUMPRODUCTIF(" & ts & "," & tx & "," & tv & "," & ty & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & ts & "," & tx & "," & ty & ")", "").ToString & "," & _
                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub3"",SUMPRODUCTIF(" & tt & "," & tx & "," & tv & "," & ty & ")" & _
                                                                IIf(SourceParameter = "Sink", "/SUMIF(" & tt & "," & tx & "," & ty & ")", "").ToString & ","""")))))"
                                End If
                                ' The formula goes into column LeftColumnCount + 2, the first
                                ' timestep column, on the first group row PLastArray + RNum. For
                                ' node counts below 65533 that row is TypRange + RNum + 1.
                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 2).Formular1c1 = tw
                            Else
                                'Insert Formula below indexing through steps.
                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 2).Formular1c1 = "=IF(" & RowChar & ColChar & LeftColumnCount & "=""Major"",SUMIF(" & _
                                                                       RowChar & "2" & ColChar & "1:" & RowChar & TypRange + RNum & ColChar & "1,TRIM(" & RowChar & ColChar & LeftColumnCount + 1 & ")," & _
                                                                       RowChar & "2" & ColChar & ":" & RowChar & TypRange + RNum & ColChar & ")" & _
                                                                                IIf(SourceParameter = "Sink", "/COUNTIF(" & RowChar & "2" & ColChar & "1:" & RowChar & TypRange + RNum & ColChar & "1,TRIM(" & RowChar & ColChar & LeftColumnCount + 1 & "))", "").ToString & _
                                                                                "," & _
                                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Minor"",SUMIF(" & RowChar & "2" & ColChar & "2:" & RowChar & TypRange + 2 & ColChar & "2,TRIM(" & RowChar & ColChar & LeftColumnCount + 1 & ")," & _
                                                                                RowChar & "2" & ColChar & ":" & RowChar & TypRange + 2 & ColChar & ")" & _
                                                                                IIf(SourceParameter = "Sink", "/COUNTIF(" & RowChar & "2" & ColChar & "2:" & RowChar & TypRange + 2 & ColChar & "2,TRIM(" & _
                                                                                RowChar & ColChar & LeftColumnCount + 1 & "))", "").ToString & "," & _
                                                                                "IF(" & RowChar & ColChar & LeftColumnCount & "=""Sub"",SUMIF(" & RowChar & "2" & ColChar & "3:" & RowChar & TypRange + 2 & ColChar & "3,TRIM(" & _
                                                                                RowChar & ColChar & LeftColumnCount + 1 & ")," & RowChar & "2" & ColChar & ":" & RowChar & TypRange + 2 & ColChar & ")" & _
                                                                                 IIf(SourceParameter = "Sink", "/COUNTIF(" & RowChar & "2" & ColChar & "3:" & RowChar & TypRange + 2 & ColChar & "3,TRIM(" & RowChar & ColChar & _
                                                                                LeftColumnCount + 1 & "))", "").ToString & ","""")))"
                            End If
                            ' Without the extra header row, the formula just written is a simpler
                            ' SUMIF form starting at row 2 that handles only the Major, Minor and
                            ' Sub labels. On Sink sheets it divides by COUNTIF, giving an
                            ' unweighted mean. PrevPRCnt then restarts the percentage for the
                            ' group loop.
                            PrevPRCnt = 0
                            If FormOutput Then
                                Status.Panels(0).Text = SheetName & ":Formatting BL/Sink DataSet:Group Calculation"
                                Status.Panels(2).Text = ""
                            End If
                            ' Only level-1 groups start an entry. Deeper groups are reached
                            ' through the nested scans below by ParentGroup, so a group whose
                            ' parent chain never reaches a level-1 group is not written. Each scan
                            ' walks the whole tarpGroups collection, so children appear in
                            ' collection order. Parents are matched against GroupName exactly as
                            ' stored, before the trimming and upper-casing used for display.
                            For c = 1 To tarpGroups.Count
                                If tarpGroups(c - 1).GroupLevel = 1 Then
                                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group " & tarpGroups(c - 1).GroupName.ToUpper
                                    ' LocalGroupList starts with 101 slots and grows by 100
                                    ' whenever fewer than 10 slots remain beyond GroupCount. The
                                    ' same check is repeated before every store, so one group can
                                    ' add several entries without running past the array.
                                    If IsNothing(LocalGroupList) Then ReDim LocalGroupList(100)
                                    If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)

                                    Select Case tarpGroups(c - 1).GroupLevel
                                        Case 1
                                            'Add Group
                                            xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Major"     '"Top Level Group"
                                            ' Names are trimmed and upper-cased for display. The
                                            ' first row of each top-level group carries the label
                                            ' Major in the Weighting column, and the formula reads
                                            ' that label.
                                            xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = tarpGroups(c - 1).GroupName.Trim.ToUpper
                                            If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                            LocalGroupList(GroupCount) = tarpGroups(c - 1).GroupName.Trim.ToUpper
                                            GroupCount += 1
                                            PLastArray += 1
                                            ' A group counts as having nodes when the NodesInGroup
                                            ' upper bound is not 0 and element 1 is non-empty;
                                            ' element 0 is never examined. Such a group is
                                            ' repeated at each lower level the sheet has columns
                                            ' for, indented 2, 4, 6 and 8 spaces. A level exists
                                            ' while LeftColumnCount - MinColInc exceeds its index,
                                            ' so LeftColumnCount 3 allows Major and Minor only,
                                            ' and 6 allows all five.
                                            If tarpGroups(c - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                If tarpGroups(c - 1).NodesInGroup(1) <> "" Then
                                                    If LeftColumnCount - MinColInc > 1 Then
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Minor"   '"2nd Level Group"
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(2) & tarpGroups(c - 1).GroupName.Trim.ToUpper
                                                        PLastArray += 1
                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(GroupCount) = "  " & tarpGroups(c - 1).GroupName.ToUpper
                                                        GroupCount += 1
                                                    End If
                                                    If LeftColumnCount - MinColInc > 2 Then
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub"     '"3rd Level Group"
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(4) & tarpGroups(c - 1).GroupName.Trim.ToUpper
                                                        PLastArray += 1
                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(GroupCount) = "    " & tarpGroups(c - 1).GroupName.ToUpper
                                                        GroupCount += 1
                                                    End If
                                                    If LeftColumnCount - MinColInc > 3 Then
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub2"   ' "4th Level Group"
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(6) & tarpGroups(c - 1).GroupName.Trim.ToUpper
                                                        PLastArray += 1
                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(GroupCount) = "      " & tarpGroups(c - 1).GroupName.ToUpper
                                                        GroupCount += 1
                                                    End If
                                                    If LeftColumnCount - MinColInc > 4 Then
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub3"     '"5th Level Group"
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(8) & tarpGroups(c - 1).GroupName.Trim.ToUpper
                                                        PLastArray += 1
                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(GroupCount) = "        " & tarpGroups(c - 1).GroupName.ToUpper
                                                        GroupCount += 1
                                                    End If
                                                End If
                                            End If
                                            ' The walk is depth-first. Each level-2 child gets a
                                            ' Minor row, then its own lower-level copies if it has
                                            ' nodes, then its level-3 children, and so on down to
                                            ' level 5. With LeftColumnCount 3, group A with nodes
                                            ' and its child B with nodes give rows Major A, Minor
                                            ' "  A", Minor "  B". B's Sub copy and any level-3
                                            ' children are dropped for lack of columns.
                                            For a = 1 To tarpGroups.Count
                                                If tarpGroups(a - 1).GroupLevel = 2 And tarpGroups(a - 1).ParentGroup = tarpGroups(c - 1).GroupName Then
                                                    'Get 2nd Level Groups that belong to selected Top Level Group
                                                    'Add Group
                                                    If LeftColumnCount - MinColInc > 1 Then
                                                        ' A Minor row for a child needs two label columns
                                                        ' before Weighting. Without them the child gets no
                                                        ' row, but its own children are still scanned.
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Minor" '"2nd Level Group"
                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(2) & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                        PLastArray += 1
                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                        LocalGroupList(GroupCount) = "  " & tarpGroups(a - 1).GroupName.ToUpper
                                                        GroupCount += 1
                                                    End If

                                                    If tarpGroups(a - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                        If tarpGroups(a - 1).NodesInGroup(1) <> "" Then
                                                            If LeftColumnCount - MinColInc > 2 Then
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub"    '"3rd Level Group"
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(4) & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                                PLastArray += 1
                                                                If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(GroupCount) = "    " & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                                GroupCount += 1
                                                            End If
                                                            If LeftColumnCount - MinColInc > 3 Then
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub2"  '"4th Level Group"
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(6) & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                                PLastArray += 1
                                                                If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(GroupCount) = "      " & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                                GroupCount += 1
                                                            End If
                                                            If LeftColumnCount - MinColInc > 4 Then
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub3"     '"5th Level Group"
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(8) & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                                PLastArray += 1
                                                                If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(GroupCount) = "        " & tarpGroups(a - 1).GroupName.Trim.ToUpper
                                                                GroupCount += 1
                                                            End If
                                                        End If
                                                    End If
                                                    'Now check for groups three levels deep
                                                    For b = 1 To tarpGroups.Count
                                                        If tarpGroups(b - 1).GroupLevel = 3 And tarpGroups(b - 1).ParentGroup = tarpGroups(a - 1).GroupName Then
                                                            'Check for 3rd level 
                                                            'Add Group
                                                            If LeftColumnCount - MinColInc > 2 Then
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(4) & tarpGroups(b - 1).GroupName.Trim.ToUpper
                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub"     '"3rd Level Group"
                                                                PLastArray += 1
                                                                If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                LocalGroupList(GroupCount) = "    " & tarpGroups(b - 1).GroupName.Trim.ToUpper
                                                                GroupCount += 1
                                                            End If

                                                            If tarpGroups(b - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                                If tarpGroups(b - 1).NodesInGroup(1) <> "" Then
                                                                    If LeftColumnCount - MinColInc > 3 Then
                                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(6) & tarpGroups(b - 1).GroupName.Trim.ToUpper
                                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub2" '"4th Level Group"
                                                                        PLastArray += 1
                                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                        LocalGroupList(GroupCount) = "      " & tarpGroups(b - 1).GroupName.Trim.ToUpper
                                                                        GroupCount += 1
                                                                    End If
                                                                    If LeftColumnCount - MinColInc > 4 Then
                                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(8) & tarpGroups(b - 1).GroupName.Trim.ToUpper
                                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub3"
                                                                        PLastArray += 1
                                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                        LocalGroupList(GroupCount) = "        " & tarpGroups(b - 1).GroupName.Trim.ToUpper
                                                                        GroupCount += 1
                                                                    End If
                                                                End If
                                                            End If
                                                            'Now check for groups four levels deep
                                                            For x = 1 To tarpGroups.Count
                                                                If tarpGroups(x - 1).GroupLevel = 4 And tarpGroups(x - 1).ParentGroup = tarpGroups(b - 1).GroupName Then
                                                                    'Check for 4th level 
                                                                    'Add Group
                                                                    If LeftColumnCount - MinColInc > 3 Then
                                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(6) & tarpGroups(x - 1).GroupName.Trim.ToUpper
                                                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub2"
                                                                        PLastArray += 1
                                                                        If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                        LocalGroupList(GroupCount) = "      " & tarpGroups(x - 1).GroupName.Trim.ToUpper
                                                                        GroupCount += 1
                                                                    End If
                                                                    If tarpGroups(x - 1).NodesInGroup.GetUpperBound(0) <> 0 Then
                                                                        If tarpGroups(x - 1).NodesInGroup(1) <> "" Then
                                                                            If LeftColumnCount - MinColInc > 4 Then
                                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(8) & tarpGroups(x - 1).GroupName.Trim.ToUpper
                                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub3"
                                                                                PLastArray += 1
                                                                                If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                                LocalGroupList(GroupCount) = "        " & tarpGroups(x - 1).GroupName.Trim.ToUpper
                                                                                GroupCount += 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    For y = 1 To tarpGroups.Count
                                                                        If tarpGroups(y - 1).GroupLevel = 5 And tarpGroups(y - 1).ParentGroup = tarpGroups(x - 1).GroupName Then
                                                                            'Check for 5th level 
                                                                            'Add Group
                                                                            If LeftColumnCount - MinColInc > 4 Then
                                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1) = Space(8) & tarpGroups(y - 1).GroupName.Trim.ToUpper
                                                                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount) = "Sub3"
                                                                                PLastArray += 1
                                                                                If GroupCount + 10 > LocalGroupList.GetUpperBound(0) Then ReDim Preserve LocalGroupList(LocalGroupList.GetUpperBound(0) + 100)
                                                                                LocalGroupList(GroupCount) = "        " & tarpGroups(y - 1).GroupName.Trim.ToUpper
                                                                                GroupCount += 1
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
                                        ' Whenever the computed percentage exceeds the shown value
                                        ' by more than PRInc, the shown value rises by PRInc
                                        ' alone. With 10 groups, the first pass (c = 1) computes
                                        ' Int(20) = 20, which is above 0 + 2, so 2% is shown.
                                        If Int((c + 1) / tarpGroups.Count * 100) > PrevPRCnt + PRInc Then
                                            PrevPRCnt = PrevPRCnt + PRInc
                                            Status.Panels(2).Text = PrevPRCnt.ToString & "%"
                                            Status.Refresh()
                                            Progress.Value = PrevPRCnt
                                        End If
                                    End If
                                End If
                            Next
                            ' LocalGroupList is trimmed to exactly GroupCount entries, holding the
                            ' indented labels in sheet order. When no group rows were written it
                            ' becomes an empty array.
                            ReDim Preserve LocalGroupList(GroupCount - 1)
                            If FormOutput Then Progress.Value = 0
                            ' Columns A to D are autofitted whatever the value of LeftColumnCount.
                            xlsheet.Columns("A:D").EntireColumn.AutoFit()
                            ' The one formula on the first group row is copied down through the
                            ' last group row, PLastArray + RNum - 1, in the first timestep column.
                            ' It is then copied right across the output timestep columns up to
                            ' NoOutputTimeSteps + LeftColumnCount + 1, which is columns 5 to 9 for
                            ' LeftColumnCount 3 and 5 output steps. Each copy reads its own row's
                            ' label and name and its own column's node values.
                            If tarpGroups.Count > 0 Then

                                'for large matrices, the difference between 65k timesteps and 2 timesteps
                                'can be 15min vs 4seconds. This change has been added as BA11-03
                                If RNum + 1 < PLastArray + RNum - 1 Then
                                    ' assume SS and oscilating steps are consecutive for now!
                                    t4start = TypRange + RNum + 1
                                    t4finish = PLastArray + RNum - 1
                                    t4curr = t4start
                                    t4offset = Int((t4finish - t4start) / 10) + 1

                                    For StepCt As Integer = 1 To -1
                                        Dim t4stp As Integer = t4curr + t4offset
                                        If t4stp > t4finish Then
                                            t4stp = t4finish
                                        End If
                                        If t4curr <> t4stp Then
                                            xlsheet.Range(xlsheet.Cells(t4curr, LeftColumnCount + 2).Address & ":" & xlsheet.Cells(t4stp, LeftColumnCount + 2).Address).FillDown()
                                        End If

                                        t4curr = t4stp
                                        If t4stp = t4finish Then Exit For
                                    Next StepCt

                                    ' After the group loop, PLastArray equals TypRange + 1 plus
                                    ' the number of group rows. It is TypRange + 2 only when a
                                    ' single group row was written, and that row already holds the
                                    ' formula.
                                    If PLastArray <> TypRange + 2 Then
                                        xlsheet.Range(xlsheet.Cells(TypRange + RNum + 1, LeftColumnCount + 2).Address & ":" & xlsheet.Cells(PLastArray + RNum - 1, LeftColumnCount + 2).Address).FillDown()
                                    End If
                                End If
                                ' A data set with one timestep has only the one timestep column,
                                ' so nothing needs to be filled right.
                                If NoTimesteps <> 1 Then
                                    xlsheet.Range(xlsheet.Cells(TypRange + RNum + 1, LeftColumnCount + 2).Address & ":" & xlsheet.Cells(PLastArray + RNum - 1, NoOutputTimeSteps + LeftColumnCount + 1).Address).FillRight()
                                End If
                            Else
                                If tarpGroups.Count > 0 Then
                                    ' assume SS and oscilating steps are consecutive for now!
                                    xlsheet.Range(xlsheet.Cells(TypRange + RNum + 1, LeftColumnCount + 2).Address & ":" & xlsheet.Cells(TypRange + RNum - 1, NoOutputTimeSteps + LeftColumnCount + 1).Address).FillRight()
                                End If
                            End If
                            ' LocalParameterList is reset to a single slot before any parameter
                            ' rows are added.
                            ReDim LocalParameterList(0)
                        End If

                        ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Group Lookup Formulas"
                        LogStream.WriteLine(ErrorMsg1)
                        If tarpPreference.DebugDataset Then
                            Call MsgBox(ErrorMsg1)
                        End If
                        'Note: LastGroupNo gives the first row after the groups on this sheet
                        LastGroupNo = PLastArray + RNum

                        ' LastGroupNo, set just above, marks the first parameter row and must be
                        ' taken before the loop advances PLastArray. Parameter rows are added for
                        ' any non-G sheet whose SourceFormat is not TARP, even when no group rows
                        ' were written; in that case they start right after the node rows.
                        If tarpParameters.Count > 0 And SourceFormat <> "TARP" Then
                            ' Add Parameters to nodes section
                            ReDim Preserve LocalParameterList(tarpParameters.Count)
                            ' LocalParameterList gets one slot more than there are parameters, and
                            ' slots 0 to Count - 1 take the names in order.
                            For c = 0 To tarpParameters.Count - 1
                                If c = 0 Then
                                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Making Parameter Node Lookup List"
                                    LogStream.WriteLine(ErrorMsg1)
                                End If
                                LocalParameterList(c) = tarpParameters(c).ParameterName
                                NodeLookupList = ""
                                ' The node list joins NodesInParameter entries 1 to the upper
                                ' bound with commas, skips entry 0, and then drops the leading
                                ' comma. Entries "", "N1", "N2" give "N1,N2", and an array with
                                ' upper bound 0 gives an empty list.
                                For b = 1 To tarpParameters(c).NodesInParameter.GetUpperBound(0)
                                    NodeLookupList = NodeLookupList & "," & tarpParameters(c).NodesInParameter(b)
                                Next
                                If NodeLookupList <> "" Then NodeLookupList = NodeLookupList.Substring(1)
                                LogStream.WriteLine(ErrorMsg1)
                                ' Each parameter row holds the name in the node-name column and a
                                ' type label, such as MaxNodes(N1,N2), in the Weighting column,
                                ' which the formula reads. A ParameterType outside the five cases
                                ' leaves the label cell empty.
                                xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 1).value2 = tarpParameters(c).ParameterName
                                Select Case tarpParameters(c).ParameterType
                                    Case ParameterTypes.Difference
                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount).value2 = "Difference(" & NodeLookupList & ")"
                                    Case ParameterTypes.MaxGroup
                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount).value2 = "MaxGroup(" & NodeLookupList & ")"
                                    Case ParameterTypes.MaxNodes
                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount).value2 = "MaxNodes(" & NodeLookupList & ")"
                                    Case ParameterTypes.MinGroup
                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount).value2 = "MinGroup(" & NodeLookupList & ")"
                                    Case ParameterTypes.MinNodes
                                        xlsheet.Cells(PLastArray + RNum, LeftColumnCount).value2 = "MinNodes(" & NodeLookupList & ")"
                                End Select
                                ' Only the first parameter row gets a formula; the fill down after
                                ' the loop copies it to the others. For a label starting with
                                ' Difference, the formula cuts the first and second names from the
                                ' label and subtracts the second node's value from the first, each
                                ' value taken by SUMIF over the node rows. For Difference(A,B) the
                                ' comma is at position 13. MID from 12 for 13 - 12 = 1 character
                                ' gives A, and MID from 14 for 15 - 1 - 13 = 1 character gives B.
                                If c = 0 Then
                                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Parameter Lookup Formulas (Not Transposed)"
                                    ' Before each name, nested COUNTIF tests over the node-name
                                    ' column pick an indentation prefix of none, 2, 4, 6 or 8
                                    ' spaces, the same widths used for the group labels.
                                    LogStream.WriteLine(ErrorMsg1)
                                    'Find in the LocalParameters.  Find if it is Difference(.  IF it is to a countif of the name and node list with the NODE list countif in the third column.
                                    'If count in <>0 then find the nodeinfow weight. If count =0 Then nothing (see Transposition checks for Parameters.
                                    xlsheet.cells(PLastArray + RNum, LeftColumnCount + 2).formular1c1 = "=IF(MID(" & RowChar & ColChar & LeftColumnCount & ",1,10)=""Difference""," & _
                                            "SUMIF(" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",IF(COUNTIF(" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",12,FIND("",""," & RowChar & ColChar & LeftColumnCount & ")-12))<>0,"""",IF(COUNTIF(""  """ & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",12,FIND("",""," & RowChar & ColChar & LeftColumnCount & ")-12))<>0,""  "",IF(COUNTIF(""    """ & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",12,FIND("",""," & RowChar & ColChar & LeftColumnCount & ")-12))<>0,""    "",IF(COUNTIF(""      """ & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",12,FIND("",""," & RowChar & ColChar & LeftColumnCount & ")-12))<>0,""      "",""        "")))) MID(" & _
                                            RowChar & ColChar & LeftColumnCount & ",12,FIND("",""," & RowChar & ColChar & LeftColumnCount & ")-12)," & _
                                            RowChar & "3" & ColChar & ":" & RowChar & TypRange + RNum & ColChar & ") - SUMIF(" & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",IF(COUNTIF(" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",FIND("",""," & RowChar & ColChar & LeftColumnCount & ")+1,LEN(" & RowChar & ColChar & LeftColumnCount & _
                                            ")-1-FIND("",""," & RowChar & ColChar & LeftColumnCount & ")))<>0,"""",IF(COUNTIF(""  """ & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",FIND("",""," & RowChar & ColChar & LeftColumnCount & ")+1,LEN(" & RowChar & ColChar & LeftColumnCount & _
                                            ")-1-FIND("",""," & RowChar & ColChar & LeftColumnCount & ")))<>0,""  "",IF(COUNTIF(""    """ & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",FIND("",""," & RowChar & ColChar & LeftColumnCount & ")+1,LEN(" & RowChar & ColChar & LeftColumnCount & _
                                            ")-1-FIND("",""," & RowChar & ColChar & LeftColumnCount & ")))<>0,""    "",IF(COUNTIF(""      """ & _
                                            RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & TypRange + RNum & ColChar & LeftColumnCount + 1 & _
                                            ",MID(" & RowChar & ColChar & LeftColumnCount & ",FIND("",""," & RowChar & ColChar & LeftColumnCount & ")+1,LEN(" & RowChar & ColChar & LeftColumnCount & _
                                            ")-1-FIND("",""," & RowChar & ColChar & LeftColumnCount & ")))<>0,""      "",""        "")))) MID(" & _
                                            RowChar & ColChar & LeftColumnCount & ",FIND("",""," & RowChar & ColChar & LeftColumnCount & ")+1,LEN(" & RowChar & ColChar & LeftColumnCount & _
                                            ")-1-FIND("",""," & RowChar & ColChar & LeftColumnCount & "))," & _
                                            RowChar & "3" & ColChar & ":" & RowChar & TypRange + RNum & ColChar & "),tarpParameter(" & RowChar & ColChar & LeftColumnCount & "," & RowChar & "3" & _
                                            ColChar & ":" & RowChar & TypRange + RNum & ColChar & "))"

                                    ' Labels other than Difference go, together with the column's
                                    ' node values, to the tarpParameter worksheet function. When
                                    ' there is more than one timestep, the first parameter formula
                                    ' is then copied right across all timestep columns.
                                    If NoTimesteps <> 1 Then
                                        xlsheet.Range(xlsheet.Cells(PLastArray + RNum, LeftColumnCount + 2).Address & ":" & xlsheet.Cells(PLastArray + RNum, NoOutputTimeSteps + LeftColumnCount + 1).Address).Fillright()
                                    End If
                                End If

                                ' PLastArray advances once per parameter, so parameter rows follow
                                ' one another with no gaps.
                                PLastArray += 1
                                If FormOutput Then
                                    If Int((c + 1) / tarpParameters.Count * 100) > PrevPRCnt + PRInc Then
                                        PrevPRCnt = PrevPRCnt + PRInc
                                        Status.Panels(2).Text = PrevPRCnt.ToString & "%"
                                        Status.Refresh()
                                        Progress.Value = PrevPRCnt
                                    End If
                                End If
                            Next
                            ' The first parameter row's formulas are copied down through the last
                            ' parameter row across every timestep column. With one parameter,
                            ' LastGroupNo equals the last row and nothing is filled.
                            If LastGroupNo <> (PLastArray - 1 + RNum) Then
                                xlsheet.range(xlsheet.cells(LastGroupNo, LeftColumnCount + 2).address & ":" & xlsheet.cells(PLastArray - 1 + RNum, NoOutputTimeSteps + LeftColumnCount + 1).address).filldown()
                            End If
                            If FormOutput Then Progress.Value = 0
                        Else
                            ' With no parameters, or with a TARP-format source, LocalParameterList
                            ' keeps a single slot.
                            ReDim LocalParameterList(0)
                        End If
                    End If

                    'Extend Min/Avg/Max formulas over any New groups
                    If tarpParameters.Count + tarpGroups.Count <> 0 And MinInc <> 0 Then
                        ' Statistic columns are filled from the last node row down to the last
                        ' group or parameter row, so every added row gets formulas over its own
                        ' timestep values. When no rows were added, as on a G sheet, PLastArray -
                        ' 1 still equals TypRange and the fill is skipped.
                        ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Extending Min/Avg/Max Formulas for Groups/Parameters"
                        LogStream.WriteLine(ErrorMsg1)
                        If TypRange <> PLastArray - 1 Then
                            xlsheet.range(xlsheet.cells(TypRange + RNum, tu + 1).address & ":" & xlsheet.cells(PLastArray - 1 + RNum, tu + MinInc).address).filldown()
                        End If
                    End If

                    ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Hiding Time Row/Column"
                    LogStream.WriteLine(ErrorMsg1)
                    If tarpPreference.DebugDataset Then Call MsgBox(ErrorMsg1)
                    ' The extra number row is hidden only after every formula is in place; its
                    ' values stay in row 1.
                    If ColumnNumberHeadersIncluded Then xlsheet.Rows("1:1").EntireRow.Hidden = True
                    xlsheet = Nothing
                    ' Pending UI messages are processed so the status changes show. If IsRunning
                    ' is now False, the pass loop stops.
                    Application.DoEvents()

                    If Not IsRunning Then
                        Exit For
                    End If

                Next 'NoOutputIterations

                ErrorMsg1 = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Sheets Updated for Groups and Formulas"
                LogStream.WriteLine(ErrorMsg1)
                If tarpPreference.DebugDataset Then Call MsgBox(ErrorMsg1)


                ' Exit Sub ends the normal path, so completed runs never fall through into the
                ' handler.
                Exit Sub
bl_err:
                ' bl_err reports the last stage message held in ErrorMsg1, the sheet name,
                ' Err.Description and Err.Erl, first in a message box and then in the log. It does
                ' not rethrow, so the caller learns of the failure only from ErrorEncountered
                ' being set to True.
                Call MsgBox("Error occurred in tarpSession.CreateGroupsOnBLSinkDataSetSheetsBL" & vbCrLf & _
                                    "Last known checkpoint was " & ErrorMsg1 & vbCrLf & _
                                    " on sheet " & SheetName & vbCrLf & _
                                    Err.Description & vbCrLf & _
                                    "at line number " & CStr(Err.Erl))
                LogStream.WriteLine("Error occurred in tarpSession.CreateGroupsBLSinkOnDataSetSheets" & vbCrLf & _
                                    "Last known checkpoint was " & ErrorMsg1 & vbCrLf & _
                                    " on sheet " & SheetName & vbCrLf & _
                                    Err.Description & vbCrLf & _
                                    "at line number " & CStr(Err.Erl))
                ErrorEncountered = True
            End Sub
        End Class
    End Class

End Class
End Namespace
