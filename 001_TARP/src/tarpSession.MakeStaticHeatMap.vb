' Exports heat-map data to an Excel workbook, adding one worksheet per subnetwork with three
' tables stacked on it. MakeStaticHeatMap first loads the data and derives links, group heat flows
' and local groups once, and the heat values share the temperature values' group list. Each
' subnetwork then gets its own pass: the method picks a consumer group or producer name, refreshes
' the averaged flows and fills HeatFlowData. It then writes one slice of HeatFlowData's columns to
' a pipe-delimited scratch file, imports that file with a query table, and repeats this for the
' next slice. Borders, centring and column widths come only after all three imports, because their
' ranges depend on the row and column counts the exports return.
Option Strict Off
Option Explicit On

Imports Microsoft.Office
Imports System.Math
Imports Microsoft.Office.Interop
Imports TARP.Common

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
#Region " "
    Partial Public Class tarpStaticHeatMapCollection
        Inherits CollectionBase
        Partial Public Class tarpStaticHeatMap
            ''' <summary>
            ''' Walks NodeSubNetwork from index 1 to its upper bound, building one worksheet per
            ''' entry in the workbook passed in. Status and Progress are only handed on to LoadData.
            ''' </summary>
            Public Sub MakeStaticHeatMap(ByRef XLBook As Microsoft.Office.Interop.Excel.Workbook, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing)

                Dim tSubNetwork As Integer
                Dim tSubNetworkLevel As Byte
                Dim tHM As Integer
                Dim tGP As Integer
                Dim tTS As Integer
                Dim tProdGroup As String
                Dim tConsGroup As String
                ' Number of lines written to the first table; the second and third tables are
                ' placed below it using this count.
                Dim tR As Integer
                Dim tSheetName As String
                Dim t As Integer
                Dim tOutString As String
                Dim tSWP As StreamWriterPlus
                ' Field count of one exported line, counted only while writing HeatFlowData row 1
                ' of the first table; every border range uses it as the table width.
                Dim tCols As Integer
                ' Number of lines written to the third table.
                Dim tLit As Integer

                ' Number of lines written to the second table.
                Dim tRow As Integer

                With Me
                    Toffset = HeatMapData.LocalToffset
                    ' The handler jumps back to the label just below. On the first pass Err.Number
                    ' is zero, so the work runs; any later error lands here with a nonzero number,
                    ' shows its description and ends the method.
                    On Error GoTo localerror
localerror:
                    If Err.Number <> 0 Then
                        ' No worksheet is removed here, so sheets finished before the error stay
                        ' in the workbook.
                        MsgBox("Error in tarpStaticHeatMap.MakeStaticHeatMap: " & Err.Description)
                    Else
                        With HeatMapData
                            ' Loading comes first, and links, group heat flows and local groups
                            ' are then derived from it in this order, once for all subnetworks.
                            .LoadData(True, Status, Progress, Nothing)
                        End With 'HeatMapData
                        HeatMapData.MakeCondLinks(True)
                        HeatMapData.MakeGroupHeatFlows()

                        With HeatMapData.Temps
                            .CalculateLocalGroupsAndParameters(False, Nothing, Nothing)
                        End With
                        ' Heats takes over the group list Temps has just built, so both local
                        ' calculations run over the same groups; this assignment has to follow the
                        ' Temps calculation.
                        HeatMapData.Heats.LocalGroups = HeatMapData.Temps.LocalGroups
                        With HeatMapData.Heats
                            .CalculateLocalGroupsAndParameters(False, Nothing, Nothing)
                        End With


                        ' Index 0 of NodeSubNetwork is skipped, so it never gets a worksheet.
                        For tSubNetwork = 1 To HeatMapData.NodeSubNetwork.GetUpperBound(0)
                            tProdGroup = ""
                            tConsGroup = ""
                            ' Case-insensitive search of the temperature groups. If several match,
                            ' the last match supplies both the consumer group name and its level.
                            For tHM = 0 To HeatMapData.Temps.LocalGroups.Count - 1
                                If (HeatMapData.Temps.LocalGroups(tHM).GroupName.ToUpper = HeatMapData.NodeSubNetwork(tSubNetwork).ToUpper) Then
                                    tConsGroup = HeatMapData.Temps.LocalGroups(tHM).GroupName
                                    tSubNetworkLevel = HeatMapData.Temps.LocalGroups(tHM).GroupLevel
                                End If
                            Next tHM
                            ' Without a matching group, the subnetwork name is used as the
                            ' producer and the consumer stays empty; with a match, the producer
                            ' stays empty instead.
                            If (tConsGroup = "") Then
                                tProdGroup = HeatMapData.NodeSubNetwork(tSubNetwork)
                            End If
                            ' OutputTimeStepsBool grows to NoTimesteps + 1 entries for the two
                            ' averaging calls and shrinks back to NoTimesteps afterwards. Preserve
                            ' keeps the existing flags, and the extra slot starts as False and is
                            ' then dropped. With NoTimesteps = 100, the upper bound goes to 100
                            ' and back to 99.
                            ReDim Preserve HeatMapData.Temps.OutputTimeStepsBool(HeatMapData.Temps.NoTimesteps)
                            HeatMapData.MakeAverageGroupHeatFlows()
                            HeatMapData.MakeAverageSubmodelHeatFlows()
                            ReDim Preserve HeatMapData.Temps.OutputTimeStepsBool(HeatMapData.Temps.NoTimesteps - 1)

                            ' The three tables below take temperature, conductance and heat columns, so all
                            ' three are listed whatever COVeR shows; COVeR's choice is restored after.
                            Dim tShow() As Boolean = {ShowTemperatures, ShowConductances, ShowHeatFlows}
                            ShowTemperatures = True : ShowConductances = True : ShowHeatFlows = True
                            ' The three exports below read HeatFlowData right after this call, for
                            ' the producer or consumer group and level chosen above.
                            HeatMapData.SetHeatFlowData(tProdGroup, "", tConsGroup, tSubNetworkLevel, "Type then Heat", 0.0F, True, 0)
                            ShowTemperatures = tShow(0) : ShowConductances = tShow(1) : ShowHeatFlows = tShow(2)

                            ' Worksheets.Add without arguments inserts the new sheet before the
                            ' active one, so each subnetwork's sheet lands ahead of the one made
                            ' in the previous pass.
                            Dim nsheet As Microsoft.Office.Interop.Excel.Worksheet = CType(XLBook.Worksheets.Add(), Microsoft.Office.Interop.Excel.Worksheet)
                            ' Excel limits sheet names to 31 characters. The prompt repeats until
                            ' the entry fits, and a blank entry falls back to the subnetwork name,
                            ' cut to 31 characters.
                            If Len(SheetName & "_" & HeatMapData.NodeSubNetwork(tSubNetwork)) < 32 Then
                                nsheet.Name = SheetName & "_" & HeatMapData.NodeSubNetwork(tSubNetwork)
                            Else
                                Do
                                    tSheetName = InputBox(SheetName & "_" & HeatMapData.NodeSubNetwork(tSubNetwork) & vbNewLine &
                                                          "is too long for an Excel Worksheet.  Please enter" & vbNewLine &
                                                          "a shorter name or leave this blank to accept" & vbNewLine &
                                                          HeatMapData.NodeSubNetwork(tSubNetwork), "SheetName too long...")
                                Loop While Len(tSheetName) > 31
                                ' A cancelled InputBox returns an empty string, which ends the
                                ' loop above and is handled here like a blank entry.
                                If IsNothing(tSheetName) OrElse tSheetName.Trim = "" Then
                                    tSheetName = Microsoft.VisualBasic.Left(HeatMapData.NodeSubNetwork(tSubNetwork), 31)
                                End If
                                ' Excel rejects a name that is already used in the workbook, and
                                ' that error goes to the handler at the top.
                                nsheet.Name = tSheetName
                            End If


                            Dim foFSO As New FSO2
                            ' The scratch path is built from the log file's base name. If that
                            ' file exists, suffixes 1, 2, 3 and so on are tried (temp_data_1 then
                            ' the base name, and so on) until a free name turns up.
                            Dim tempfile As String = TARPScratchDirectory & "\temp_data" & foFSO.GetBaseName(LogFile) & ".csv_TARP"
                            ' i is a Byte, so if suffixes up to 255 are all taken the next
                            ' increment overflows and the error handler reports it.
                            Dim i As Byte = 0
                            Do While foFSO.FileExists(tempfile)
                                i += 1
                                tempfile = TARPScratchDirectory & "\temp_data_" & i.ToString & foFSO.GetBaseName(LogFile) & ".csv_TARP"
                            Loop

                            ' This one scratch path is opened again for each of the three tables
                            ' in turn.
                            tSWP = New StreamWriterPlus(tempfile)

                            tR = 0
                            tCols = 0
                            ' First table: every HeatFlowData row, taking columns 3 and 4 plus
                            ' every third column from 7. Columns 0 to 2 are never exported. With a
                            ' column upper bound of 13, a line holds columns 3, 4, 7, 10 and 13,
                            ' so tCols ends at 5.
                            For tTS = 0 To HeatMapData.HeatFlowData.GetUpperBound(0)
                                tOutString = ""
                                For tGP = 3 To HeatMapData.HeatFlowData.GetUpperBound(1)
                                    If tGP < 5 Then
                                        tOutString = tOutString & "|" & HeatMapData.HeatFlowData(tTS, tGP)
                                        If tTS = 1 Then
                                            tCols += 1
                                        End If

                                    Else
                                        ' (tGP - 2) Mod 3 splits the columns from 5 upward into
                                        ' triples: remainder 0 picks 5, 8, 11…, remainder 1 picks
                                        ' 6, 9, 12…, and remainder 2 picks 7, 10, 13…. This table
                                        ' takes remainder 2, and the other two tables take the
                                        ' other remainders.
                                        If ((tGP - 2) Mod 3) = 2 Then
                                            tOutString = tOutString & "|" & HeatMapData.HeatFlowData(tTS, tGP)
                                            If tTS = 1 Then
                                                tCols += 1
                                            End If
                                        End If
                                    End If
                                Next
                                If Not tOutString = "" Then
                                    ' A line whose first value starts with a minus sign loses both
                                    ' the leading pipe and that sign: "|-5|3" becomes "-5|3" here,
                                    ' and "5|3" is written.
                                    If tOutString.Substring(0, 2) = "|-" Then
                                        tOutString = tOutString.Substring(1)
                                    End If
                                    ' Substring(1) drops the pipe added before the first value, so
                                    ' the written line has pipes only between fields.
                                    tSWP.WriteLine(tOutString.Substring(1))
                                    tR = tR + 1
                                End If
                            Next tTS
                            tSWP.Close()

                            ' The first table is imported at A1. Lines are split only on the pipe
                            ' character, and text in double quotes stays in one cell.
                            With nsheet.QueryTables.Add("TEXT;" & tempfile, nsheet.Cells(1, 1))
                                .Name = "Data1"
                                .FieldNames = True
                                .RowNumbers = False
                                .FillAdjacentFormulas = False
                                .PreserveFormatting = True
                                .RefreshOnFileOpen = False
                                ' Overwrite mode writes into the cells in place instead of
                                ' shifting existing cells.
                                .RefreshStyle = Microsoft.Office.Interop.Excel.XlCellInsertionMode.xlOverwriteCells
                                .SavePassword = False
                                .SaveData = True
                                .AdjustColumnWidth = False
                                .RefreshPeriod = 0
                                .TextFilePromptOnRefresh = False
                                .TextFilePlatform = 2
                                .TextFileStartRow = 1
                                .TextFileParseType = Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                ' Refresh without a background query waits for the import to
                                ' finish, so the cells are filled before the query table is
                                ' deleted and before the scratch file is reopened for the next
                                ' table.
                                .Refresh(BackgroundQuery:=False)
                            End With
                            ' Deleting the query table leaves the imported values as plain cells.
                            ' The new sheet holds no other query table, so index 1 is the one just
                            ' added and the name Data1 can be given again.
                            nsheet.QueryTables(1).Delete()

                            tSWP = New StreamWriterPlus(tempfile)


                            tRow = 0
                            For tTS = 0 To HeatMapData.HeatFlowData.GetUpperBound(0)
                                tOutString = ""
                                ' Second table: skips HeatFlowData rows 2 to 5 and takes columns
                                ' 3, 4 and 5, 8, 11…. With a row upper bound of 19, it writes 16
                                ' lines against the first table's 20.
                                If ((tTS <= 1) Or (tTS > 5)) Then
                                    For tGP = 3 To HeatMapData.HeatFlowData.GetUpperBound(1)
                                        If tGP < 5 Then
                                            tOutString = tOutString & "|" & HeatMapData.HeatFlowData(tTS, tGP)
                                        Else
                                            If ((tGP - 2) Mod 3 = 0) Then
                                                tOutString = tOutString & "|" & HeatMapData.HeatFlowData(tTS, tGP)
                                            End If
                                        End If
                                    Next
                                    If Not tOutString = "" Then
                                        If tOutString.Substring(0, 2) = "|-" Then
                                            tOutString = tOutString.Substring(1)
                                        End If
                                        tSWP.WriteLine(tOutString.Substring(1))
                                        tRow = tRow + 1
                                    End If
                                End If
                            Next tTS
                            tSWP.Close()
                            ' Placed at row tR + 2, leaving one empty row after the first table.
                            ' With tR = 20 it fills rows 22 to tR + 1 + tRow = 37.
                            With nsheet.QueryTables.Add("TEXT;" & tempfile, nsheet.Cells(tR + 2, 1))
                                .Name = "Data1"
                                .FieldNames = True
                                .RowNumbers = False
                                .FillAdjacentFormulas = False
                                .PreserveFormatting = True
                                .RefreshOnFileOpen = False
                                .RefreshStyle = Microsoft.Office.Interop.Excel.XlCellInsertionMode.xlOverwriteCells
                                .SavePassword = False
                                .SaveData = True
                                .AdjustColumnWidth = False
                                .RefreshPeriod = 0
                                .TextFilePromptOnRefresh = False
                                .TextFilePlatform = 2
                                .TextFileStartRow = 1
                                .TextFileParseType = Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                .Refresh(BackgroundQuery:=False)
                            End With
                            nsheet.QueryTables(1).Delete()


                            tSWP = New StreamWriterPlus(tempfile)
                            tLit = 0
                            For tTS = 0 To HeatMapData.HeatFlowData.GetUpperBound(0)
                                tOutString = ""
                                ' Third table: of the first six rows it keeps only row 0, and it
                                ' takes columns 3, 4 and 6, 9, 12…. With a row upper bound of 19,
                                ' it writes 15 lines.
                                If ((tTS <= 0) Or (tTS > 5)) Then
                                    For tGP = 3 To HeatMapData.HeatFlowData.GetUpperBound(1)
                                        If tGP < 5 Then
                                            tOutString = tOutString & "|" & HeatMapData.HeatFlowData(tTS, tGP)
                                        Else
                                            If ((tGP - 2) Mod 3 = 1) Then
                                                tOutString = tOutString & "|" & HeatMapData.HeatFlowData(tTS, tGP)
                                            End If
                                        End If
                                    Next
                                    If Not tOutString = "" Then
                                        If tOutString.Substring(0, 2) = "|-" Then
                                            tOutString = tOutString.Substring(1)
                                        End If
                                        tSWP.WriteLine(tOutString.Substring(1))
                                        tLit = tLit + 1
                                    End If
                                End If
                            Next tTS
                            tSWP.Close()
                            ' Starts one empty row below the second table, at tR + tRow + 3. With
                            ' the counts above that is 20 + 16 + 3 = 39, and the table ends at row
                            ' 53.
                            With nsheet.QueryTables.Add("TEXT;" & tempfile, nsheet.Cells(tR + 2 + tRow + 1, 1))
                                .Name = "Data1"
                                .FieldNames = True
                                .RowNumbers = False
                                .FillAdjacentFormulas = False
                                .PreserveFormatting = True
                                .RefreshOnFileOpen = False
                                .RefreshStyle = Microsoft.Office.Interop.Excel.XlCellInsertionMode.xlOverwriteCells
                                .SavePassword = False
                                .SaveData = True
                                .AdjustColumnWidth = False
                                .RefreshPeriod = 0
                                .TextFilePromptOnRefresh = False
                                .TextFilePlatform = 2
                                .TextFileStartRow = 1
                                .TextFileParseType = Microsoft.Office.Interop.Excel.XlTextParsingType.xlDelimited
                                .TextFileTextQualifier = Microsoft.Office.Interop.Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                                .TextFileConsecutiveDelimiter = False
                                .TextFileTabDelimiter = False
                                .TextFileSemicolonDelimiter = False
                                .TextFileCommaDelimiter = False
                                .TextFileSpaceDelimiter = False
                                .TextFileOtherDelimiter = "|"
                                .Refresh(BackgroundQuery:=False)
                            End With
                            nsheet.QueryTables(1).Delete()

                            ' First table: thick outline and thin inner grid over rows 1 to tR and
                            ' columns 1 to tCols.
                            Dim nBorders As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(1, 1).address & ":" & nsheet.Cells(tR, tCols).address)
                            nBorders.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nBorders.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nBorders.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nBorders.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nBorders.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nBorders.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nBorders = Nothing

                            ' Its first line, taken from HeatFlowData row 0, gets a thick box.
                            Dim nNameB2D As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(1, 1).address & ":" & nsheet.Cells(1, tCols).address)
                            nNameB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nNameB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nNameB2D = Nothing

                            ' Sheet row 7 holds HeatFlowData row 6, the first row after the rows 2
                            ' to 5 that the other two tables leave out; it also gets a thick box.
                            Dim nNameB8 As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(7, 1).address & ":" & nsheet.Cells(7, tCols).address)
                            nNameB8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameB8 = Nothing

                            ' A thick line right of column 2 sets off the two leading fields,
                            ' HeatFlowData columns 3 and 4, from the rest.
                            Dim nMultD As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(1, 1).address & ":" & nsheet.Cells(tR, 2).address)
                            nMultD.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nMultD = Nothing

                            ' Second table: the same outline and grid over rows tR + 2 to tR + 1 +
                            ' tRow, matching where its import was placed.
                            Dim nMultA6 As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(tR + 2, 1).address & ":" & nsheet.Cells(tR + 1 + tRow, tCols).address)
                            nMultA6.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nMultA6.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nMultA6.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nMultA6.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nMultA6.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nMultA6.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nMultA6 = Nothing

                            ' The second table's first line, from HeatFlowData row 0, is boxed.
                            Dim nNameA8 As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(tR + 2, 1).address & ":" & nsheet.Cells(tR + 2, tCols).address)
                            nNameA8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameA8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameA8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameA8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nNameA8 = Nothing

                            ' Same thick line right of column 2, over the second table's rows
                            ' only.
                            Dim nIndexB2D As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(tR + 2, 1).address & ":" & nsheet.Cells(tR + 1 + tRow, 2).address)
                            nIndexB2D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexB2D = Nothing

                            ' Third table: outline and grid from row tR + 3 + tRow to tR + 2 +
                            ' tRow + tLit, which is rows 39 to 53 in the example above.
                            Dim nIndexE2AH As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(tR + 3 + tRow, 1).address & ":" & nsheet.Cells(tR + 2 + tRow + tLit, tCols).address)
                            nIndexE2AH.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexE2AH.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexE2AH.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexE2AH.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexE2AH.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nIndexE2AH.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            nIndexE2AH = Nothing

                            ' Only the top and bottom of the third table's first line are
                            ' thickened here; its sides already come from the outline above.
                            Dim nIndexB26D As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(tR + 3 + tRow, 1).address & ":" & nsheet.Cells(tR + 3 + tRow, tCols).address)
                            nIndexB26D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexB26D.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nIndexB26D = Nothing

                            ' Thick line right of column 2 over the third table's rows.
                            Dim nName4A8 As Microsoft.Office.Interop.Excel.Range = nsheet.Range(nsheet.Cells(tR + 3 + tRow, 1).address & ":" & nsheet.Cells(tR + 2 + tRow + tLit, 2).address)
                            nName4A8.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThick
                            nName4A8 = Nothing

                            ' Whole columns 1 to tCols are centred and autofitted after all three
                            ' tables are in, so each width fits the widest entry from any of them.
                            ' Columns beyond tCols keep the format the import gave them.
                            For t = 1 To tCols
                                nsheet.Columns(t).Horizontalalignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                                nsheet.Columns(t).Entirecolumn.autofit()
                            Next t
                        Next tSubNetwork
                    End If
                End With 'Me
            End Sub
        End Class
    End Class
#End Region
End Class
End Namespace
