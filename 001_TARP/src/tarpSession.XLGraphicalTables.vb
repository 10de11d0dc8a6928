' Builds a worksheet named GraphicalTableData and, for each entry of tarpGraphicalTables, a
' stacked-bar chart sheet that shows each node's temperature span against its limit bands. Each
' table gets its own block of rows on the shared sheet. The block starts at StartRow and advances
' by the table's node count. Node names, NodeInfo limit lookups, MIN/MAX formulas over the data
' sheets and banding formulas are written in the block's first row and then filled down. The chart
' reads columns N:AC of the block as sixteen series, takes its axis bounds from two temporary
' cells, and can gain user-point scatter series. TempStr holds the last checkpoint text, which the
' error handler reports.
Option Strict Off
Option Explicit On
Imports visual_tarp_20.Common
Imports TARP.MathStuff
Imports System.Drawing.Printing
Imports IWshRuntimeLibrary

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    ''' <summary>
    ''' Fills XLBook with the data sheet, one chart sheet per graphical table, and the
    ''' description-mode selector in A1. When FormOutput is True, Status and Progress are used
    ''' without a null check, so both must be supplied. LeftColumnCount is the count of leading
    ''' columns on each data sheet. The node-name column read by the SUMIF formulas is
    ''' LeftColumnCount+1, and time-step columns begin at LeftColumnCount+2. A failure is reported
    ''' in a message box and the log and sets ErrorEncountered instead of raising to the caller.
    ''' </summary>
    Public Sub CreateXLGraphicalTables(ByRef XLBook As Microsoft.Office.Interop.Excel.Workbook, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)
        ' Each step below first stores a checkpoint message in TempStr and logs it, so that when
        ' any call fails the handler can say which step was running and on which table.
        On Error GoTo ErrHandler
        Dim XLNewSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim XLChart As Microsoft.Office.Interop.Excel.Chart
        ' Temp is reused as the group-search index and as the BinarySearch result. Count holds a
        ' data-sheet column number, with -1 meaning a user point has no time step. Row is the last
        ' row of the data-sheet ranges used in SUMIF, and its value carries from one step to the
        ' next.
        Dim I, J, Row, Temp, Count As Integer
        Dim TempLng As Long
        Dim TempStr, TempStr2 As String
        Dim RowLimitStr As String
        Dim FormulaStr As String
        Dim StartRow As Integer
        Dim TotalNoNodes As Long
        Dim TempInt As Integer
        Dim offset1, offset2 As Integer
        TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Creating Tables"
        LogStream.WriteLine(TempStr)
        ' With DebugTable on, the checkpoint text is also shown in a modal box, which pauses the
        ' build until the box is dismissed.
        If tarpPreference.DebugTable Then
            TempInt = MsgBox(TempStr)
        End If

        If ColumnNumberHeadersIncluded Then
            offset1 = 1
        Else
            offset1 = 0
        End If
        If tarpWorkBookProperties.IncludeDescription Then
            offset2 = 1
        Else
            offset2 = 0
        End If

        ' When FormOutput is True the progress bar stays visible for the whole build; a Nothing
        ' Progress here raises straight into ErrHandler.
        If FormOutput Then
            Progress.Visible = True
        End If

        'Charts are created by adding charts, setting the default data, location, type etc
        'Then, the legend, axes, and series data are modified from default

        XLNewSheet = XLBook.Sheets.Add

        XLNewSheet.Name = "GraphicalTableData"
        ' Row 1 holds headers, so the first table's block starts at row 2. StartRow is advanced by
        ' each table's node count at the end of the loop, so the blocks sit one after another.
        StartRow = 2
        XLNewSheet.Cells(1, 1).Value2 = "Description"
        XLNewSheet.Cells(1, 2).Value2 = "Node"
        XLNewSheet.Cells(1, 3).Value2 = "LowerOuterLimit"
        XLNewSheet.Cells(1, 4).Value2 = "LowerInnerLimit"
        XLNewSheet.Cells(1, 5).Value2 = "Minimum Temperature"
        XLNewSheet.Cells(1, 6).Value2 = "Maximum Temperature"
        XLNewSheet.Cells(1, 7).Value2 = "UpperInnerLimit"
        XLNewSheet.Cells(1, 8).Value2 = "UpperOuterLimit"
        XLNewSheet.Cells(1, 10).Value2 = "LimSet"
        XLNewSheet.Cells(1, 11).Value2 = "Case"
        XLNewSheet.Cells(1, 12).Value2 = "Mid"
        XLNewSheet.Cells(1, 13).Value2 = "Range"
        XLNewSheet.Cells(1, 14).Value2 = "R"
        XLNewSheet.Cells(1, 15).Value2 = "Y"
        XLNewSheet.Cells(1, 16).Value2 = "W"
        XLNewSheet.Cells(1, 17).Value2 = "Y"
        XLNewSheet.Cells(1, 18).Value2 = "R"
        XLNewSheet.Cells(1, 19).Value2 = "Slice"
        XLNewSheet.Cells(1, 20).Value2 = "Slice2"
        XLNewSheet.Cells(1, 21).Value2 = "R"
        XLNewSheet.Cells(1, 22).Value2 = "Y"
        XLNewSheet.Cells(1, 23).Value2 = "Y"
        XLNewSheet.Cells(1, 24).Value2 = "W"
        XLNewSheet.Cells(1, 25).Value2 = "W"
        XLNewSheet.Cells(1, 26).Value2 = "Y"
        XLNewSheet.Cells(1, 27).Value2 = "Y"
        XLNewSheet.Cells(1, 28).Value2 = "R"
        XLNewSheet.Cells(1, 29).Value2 = "R"
        XLNewSheet.Cells(1, 31).Value2 = "UserPointY"
        XLNewSheet.Cells(1, 32).Value2 = "USerPoint1"
        XLNewSheet.Cells(1, 33).Value2 = "UserPoint2"
        XLNewSheet.Cells(1, 34).Value2 = "USerPoint3"
        XLNewSheet.Cells(1, 35).Value2 = "UserPoint4"
        XLNewSheet.Cells(1, 36).Value2 = "USerPoint5"
        XLNewSheet.Cells(1, 37).Value2 = "UserPoint6"

        For I = 0 To tarpGraphicalTables.Count - 1
            If FormOutput Then
                Status.Panels(0).Text = "Creating Tables (" + tarpGraphicalTables.Item(I).SheetName + ")"
                ' Progress is taken at the midpoint of each table's share. For example, table 0 of
                ' 4 gives (0.5/4)*100 = 12.5, which is stored as a whole number in the Integer
                ' Value property.
                Progress.Value = ((I + 0.5) / tarpGraphicalTables.Count) * 100
                Status.Panels(2).Text = Progress.Value.ToString + "%"
                ' DoEvents lets the form process a cancel request, which shows up as IsRunning
                ' being False. A cancel jumps to WrapUp, which keeps the sheets built so far and
                ' skips the A1 validation.
                Application.DoEvents()
                If Not IsRunning Then
                    If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                    GoTo WrapUp
                End If
            End If
            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Creating Table " + tarpGraphicalTables.Item(I).SheetName
            LogStream.WriteLine(TempStr)


            '*******************************************************************************************************
            'This section moved from left to allow nodes to be written when tables added for performance improvement
            '*******************************************************************************************************

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Nodes to GraphicalTableData"
            LogStream.WriteLine(TempStr)
            ' NodeNos is read from index 1 to its upper bound, so the node count equals the upper
            ' bound. TotalNoNodes is therefore the offset from the block's first row to its last.
            ' For an upper bound of 5, nodes go to rows StartRow to StartRow+4 and TotalNoNodes is
            ' 4.
            TotalNoNodes = tarpGraphicalTables.Item(I).NodeNos.GetUpperBound(0) - 1
            For J = 1 To tarpGraphicalTables.Item(I).NodeNos.GetUpperBound(0)
                ' Each node is compared with every trimmed group name. A group at level n (1 to 5)
                ' is written with 2*(n-1) spaces on both sides, so level 3 gives four spaces each
                ' side. The SUMIF criteria later remove the trailing spaces again by testing how
                ' many leading spaces the cell has.
                For Temp = 0 To tarpGroups.Count - 1
                    If tarpGraphicalTables.Item(I).NodeNos(J) = (tarpGroups.Item(Temp).GroupName).Trim Then
                        If tarpGroups.Item(Temp).GroupLevel = 1 Then
                            XLNewSheet.Cells(StartRow + J - 1, 2).value2 = tarpGraphicalTables.Item(I).NodeNos(J)
                            Exit For
                        ElseIf tarpGroups.Item(Temp).GroupLevel = 2 Then
                            XLNewSheet.Cells(StartRow + J - 1, 2).value2 = "  " + tarpGraphicalTables.Item(I).NodeNos(J) + "  "
                            Exit For
                        ElseIf tarpGroups.Item(Temp).GroupLevel = 3 Then
                            XLNewSheet.Cells(StartRow + J - 1, 2).value2 = "    " + tarpGraphicalTables.Item(I).NodeNos(J) + "    "
                            Exit For
                        ElseIf tarpGroups.Item(Temp).GroupLevel = 4 Then
                            XLNewSheet.Cells(StartRow + J - 1, 2).value2 = "      " + tarpGraphicalTables.Item(I).NodeNos(J) + "      "
                            Exit For
                        ElseIf tarpGroups.Item(Temp).GroupLevel = 5 Then
                            XLNewSheet.Cells(StartRow + J - 1, 2).value2 = "        " + tarpGraphicalTables.Item(I).NodeNos(J) + "        "
                            Exit For
                        End If
                    End If
                Next Temp
                ' The For loop leaves Temp equal to tarpGroups.Count only when no Exit For ran. So
                ' a node is written without padding when it matches no group, when it matches only
                ' groups whose level is outside 1 to 5, or when the group list is empty.
                If Temp = tarpGroups.Count Then
                    XLNewSheet.Cells(StartRow + J - 1, 2).value2 = tarpGraphicalTables.Item(I).NodeNos(J)
                End If
            Next J



            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Descriptions to Table"
            LogStream.WriteLine(TempStr)

            ' The description formula looks up the trimmed node in NodeInfo column C. If it is
            ' found, the formula prefixes text from column B or, when that is blank, from column
            ' A. It always appends the node in brackets. When A1 reads "Description with Values",
            ' the row's minimum and maximum from E and F are added with one decimal. E2 and F2 are
            ' relative, so filling down shifts them to each row.
            TempStr2 = "=IF(ISERROR(MATCH(TRIM(B" + StartRow.ToString + "),'NodeInfo'!$C:$C,0)),"""",IF(INDEX('NodeInfo'!$B:$B,MATCH(TRIM(B" + StartRow.ToString + "),'NodeInfo'!$C:$C,0))<>"""",INDEX('NodeInfo'!$B:$B,MATCH(TRIM(B" + StartRow.ToString + "),'NodeInfo'!$C:$C,0)) & "" "",IF(INDEX('NodeInfo'!$A:$A,MATCH(TRIM(B" + StartRow.ToString + "),'NodeInfo'!$C:$C,0))<>"""",INDEX('NodeInfo'!$A:$A,MATCH(TRIM(B" + StartRow.ToString + "),'NodeInfo'!$C:$C,0) & "" ""),""""))) & ""("" & TRIM(B" + CStr(StartRow) + ") & "")"" & IF($A$1=""Description with Values"","" ["" & TEXT(E2,""0.0"") & "","" & TEXT(F2,""0.0"") & ""]"","""")"
            XLNewSheet.Cells(StartRow, 1).formula = TempStr2
            ' A FillDown over a single row copies from the row above, which would put the header
            ' or the previous table's last row in place of the formula, so a one-node table skips
            ' this fill.
            If TotalNoNodes > 0 Then
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 1).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 1).address).FillDown()
            End If


            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Lower Outer Limit"
            LogStream.WriteLine(TempStr)
            ' Application.Version text is parsed to a number, and version 12 or later selects the
            ' larger bound. RowLimitStr becomes the last row of the NodeInfo column C lookups and
            ' of the minimum-temperature SUMIF ranges.
            If CSng(XLNewSheet.Application.Version) >= 12 Then RowLimitStr = "431072" Else RowLimitStr = "65536"
            ' The lower outer limit is read with INDIRECT in R1C1 form (the FALSE argument). The
            ' row is the match of the trimmed node in NodeInfo column C. The column is the match
            ' of the limit's name in NodeInfo row 1 (A to IV). A missing node or a blank cell
            ' yields "" instead of 0. RowChar and ColChar are the letters placed before the row
            ' and column numbers.
            XLNewSheet.Cells(StartRow, 3).Formula = "=IF(ISERROR(MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0)),"""",IF(ISBLANK(INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).LowerOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)),"""",INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).LowerOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)))"

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Lower Inner Limit"
            LogStream.WriteLine(TempStr)
            ' With no lower inner limit, column D repeats the lower outer limit. The band between
            ' C and D then has zero width, and the band formulas treat D as equal to C.
            If tarpGraphicalTables.Item(I).LowerInnerLimit = "-None-" Then
                XLNewSheet.Cells(StartRow, 4).Formula = "=IF(ISERROR(MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0)),"""",IF(ISBLANK(INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).LowerOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)),"""",INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).LowerOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)))"
            Else
                XLNewSheet.Cells(StartRow, 4).Formula = "=IF(ISERROR(MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0)),"""",IF(ISBLANK(INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).LowerInnerLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)),"""",INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).LowerInnerLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)))"
            End If

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Minimum Temperature"
            LogStream.WriteLine(TempStr)
            ' TempStr2 collects one ",SUMIF(...)" term per sheet in MinSheets, read from index 1.
            ' The leading comma is dropped by Substring(1) when the MIN is written. An empty
            ' MinSheets leaves TempStr2 empty, and Substring(1) then raises, sending control to
            ' ErrHandler.
            TempStr2 = ""
            For TempLng = 1 To tarpGraphicalTables.Item(I).MinSheets.GetUpperBound(0)
                Row = 4 + tarpDataSets.Item(tarpGraphicalTables.Item(I).MinSheets(TempLng)).OutputNodeList.GetUpperBound(0) + tarpDataSets.Item(tarpGraphicalTables.Item(I).MinSheets(TempLng)).LocalGroupList.GetUpperBound(0) + tarpDataSets.Item(tarpGraphicalTables.Item(I).MinSheets(TempLng)).LocalParameterList.GetUpperBound(0)
                ' Row takes the same version-dependent bound as RowLimitStr, so each range runs
                ' from row 3 of the data sheet to that row.
                Row = CInt(RowLimitStr)
                ' The summed column sits right after the time-step columns, one further on when
                ' the sheet includes a Min column. With LeftColumnCount 3, 10 output time steps
                ' and IncludeMin, Count is 3+1+10+1 = 15, since the time steps occupy columns 5 to
                ' 14.
                Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).MinSheets(TempLng)).NoOutputTimeSteps
                If tarpDataSets.Item(tarpGraphicalTables.Item(I).MinSheets(TempLng)).IncludeMin Then Count = Count + 1
                ' Each SUMIF matches column LeftColumnCount+1 of the data sheet against one of two
                ' criteria. If COUNTIF finds "Min" plus the trimmed node in columns 4 to
                ' LeftColumnCount+1, that label is used. Otherwise the column B text is used with
                ' its trailing padding removed. RC2 is column B of the formula's own row, so the
                ' term stays right when filled down. For a level-3 node, the tests on 4 and 2
                ' leading spaces each subtract 2, which removes the four trailing spaces.
                TempStr2 = TempStr2 + ",SUMIF('" + tarpGraphicalTables.Item(I).MinSheets(TempLng) + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).MinSheets(TempLng) + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-IF(MID(RC2,1,8)=""        "",2,0)-IF(MID(RC2,1,6)=""      "",2,0)-IF(MID(RC2,1,4)=""    "",2,0)-IF(MID(RC2,1,2)=""  "",2,0)),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).MinSheets(TempLng) + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
            Next TempLng
            XLNewSheet.Select()
            XLNewSheet.Cells(StartRow, 5).select()
            ' The cell becomes the lowest of the per-sheet values, one SUMIF for each sheet listed
            ' in MinSheets.
            XLNewSheet.Cells(StartRow, 5).FormulaR1C1 = "=MIN(" + TempStr2.Substring(1) + ")"

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Maximum Temperature"
            LogStream.WriteLine(TempStr)
            TempStr2 = ""
            ' Built the same way as the minimum, but with "Max" labels. Row here takes its own
            ' version-dependent bound. Count moves one column further for each of the Min, Avg and
            ' Max columns the sheet includes: with LeftColumnCount 3, 10 time steps and all three
            ' included, Count is 3+1+10+3 = 17.
            For TempLng = 1 To tarpGraphicalTables.Item(I).MaxSheets.GetUpperBound(0)
                Row = 4 + tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).OutputNodeList.GetUpperBound(0) + tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).LocalGroupList.GetUpperBound(0) + tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).LocalParameterList.GetUpperBound(0)
                If CSng(XLNewSheet.Application.Version) >= 12 Then Row = 213072 Else Row = 65536
                Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).NoOutputTimeSteps
                If tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).IncludeMin Then Count = Count + 1
                If tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).IncludeAvg Then Count = Count + 1
                If tarpDataSets.Item(tarpGraphicalTables.Item(I).MaxSheets(TempLng)).IncludeMax Then Count = Count + 1
                TempStr2 = TempStr2 + ",SUMIF('" + tarpGraphicalTables.Item(I).MaxSheets(TempLng) + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).MaxSheets(TempLng) + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",""Max"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-IF(MID(RC2,1,8)=""        "",2,0)-IF(MID(RC2,1,6)=""      "",2,0)-IF(MID(RC2,1,4)=""    "",2,0)-IF(MID(RC2,1,2)=""  "",2,0)),""Max"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).MaxSheets(TempLng) + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
            Next TempLng
            XLNewSheet.Select()
            XLNewSheet.Cells(StartRow, 6).select()
            ' The cell becomes the highest of the per-sheet values. Together with E, it drives the
            ' midpoint L and the half-range M below.
            XLNewSheet.Cells(StartRow, 6).FormulaR1C1 = "=MAX(" + TempStr2.Substring(1) + ")"

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Secondary Minimum Temperature"
            LogStream.WriteLine(TempStr)
            TempStr2 = ""
            XLNewSheet.Select()
            If TempStr2 <> "" Then
            End If

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Upper Inner Limit"
            LogStream.WriteLine(TempStr)
            ' With no upper inner limit, column G repeats the upper outer limit, the same way D
            ' repeats C on the lower side.
            If tarpGraphicalTables.Item(I).UpperInnerLimit = "-None-" Then
                XLNewSheet.Cells(StartRow, 7).Formula = "=IF(ISERROR(MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0)),"""",IF(ISBLANK(INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).UpperOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)),"""",INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).UpperOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)))"
            Else
                XLNewSheet.Cells(StartRow, 7).Formula = "=IF(ISERROR(MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0)),"""",IF(ISBLANK(INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).UpperInnerLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)),"""",INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).UpperInnerLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)))"
            End If

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Upper Outer Limit"
            LogStream.WriteLine(TempStr)
            XLNewSheet.Cells(StartRow, 8).Formula = "=IF(ISERROR(MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0)),"""",IF(ISBLANK(INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).UpperOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)),"""",INDIRECT(""'NodeInfo'!" + tarpPreference.RowChar + """ & MATCH(TRIM(B" + CStr(StartRow) + "),'NodeInfo'!$C$1:$C$" + RowLimitStr + ",0) & """ + tarpPreference.ColChar + """ & MATCH(""" + tarpGraphicalTables.Item(I).UpperOuterLimit + """,'NodeInfo'!$A$1:$IV$1,0),FALSE)))"

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Formulas for Graphical Table (Independent of NoNodes)"
            LogStream.WriteLine(TempStr)
            ' LimSet in J records which limits are negative: 0 when all four are blank, 1 when all
            ' four are negative, 2 when C, D and G are, 3 when C and D are, 4 when only C is, and
            ' 5 otherwise. The worked example used below is C=-10, D=-5, G=20, H=30, E=20 and
            ' F=30, which gives J=3. These first-row formulas use row-2 references and rely on
            ' fill-down to adjust them.
            XLNewSheet.Cells(StartRow, 10).Formula = "=IF(AND(C2="""",D2="""",G2="""",H2=""""),0,IF(AND(C2<0,D2<0,G2<0,H2<0),1,IF(AND(C2<0,D2<0,G2<0),2,IF(AND(C2<0,D2<0),3,IF(C2<0,4,5)))))"
            ' Case in K places the midpoint L among the limits. The inner result runs from 1,
            ' above the highest limit, to 6, below the lowest for most limit sets. The formula
            ' then adds 6*(J-1), so for J from 1 to 5, K spans 1 to 30. In the example, L=25 is
            ' above G=20 but not above H=30, so the inner result is 2 and K = 2+6*2 = 14.
            XLNewSheet.Cells(StartRow, 11).Formula = "=IF(OR(AND(J2=1,L2>0),AND(J2<>1,L2>H2)),1,IF(OR(AND(J2=1,L2>H2),AND(J2=2,L2>0),AND(J2>2,L2>G2)),2,IF(OR(AND(J2<3,L2>G2),AND(J2=3,L2>0),AND(J2>3,L2>D2)),3,IF(OR(AND(J2=5,L2<0),AND(J2<>5,L2<C2)),6,IF(OR(AND(J2=4,L2<0),AND(J2=5,L2<C2),AND(J2<4,L2<D2)),5,4)))))+6*(J2-1)"
            ' In the example, L = (20+30)/2 = 25 and M = |30-20|/2 = 5. M later sets both
            ' error-bar lengths around L.
            XLNewSheet.Cells(StartRow, 12).Formula = "=AVERAGE(E2:F2)"
            XLNewSheet.Cells(StartRow, 13).Formula = "=ABS(F2-E2)/2"
            ' Columns N to AC are signed segment lengths that Excel stacks, positives on one side
            ' of zero and negatives on the other, so the bar's colour changes at each limit and at
            ' L. For the example K=14, N=0, O=0, P=G=20, Q=L-G=5 and R=0, so the positive stack
            ' reaches 25 before the slices.
            XLNewSheet.Cells(StartRow, 14).Formula = "=IF(K2=0,0,IF(OR(K2<3,K2>28),L2,IF(AND(K2>2,K2<7),H2,IF(AND(K2>24,K2<29),C2,0))))"
            XLNewSheet.Cells(StartRow, 15).Formula = "=IF(OR(AND(K2>2,K2<13),AND(K2>18,K2<29)),IF(OR(K2=3,K2=8,K2=9,K2=22,K2=23,K2=28),L2,IF(OR(K2=4,K2=5,K2=6,K2=10,K2=11,K2=12),G2,IF(K2=7,H2,IF(K2=24,C2,D2)))),0)-IF(AND(K2>2,K2<7),H2,IF(AND(K2>24,K2<29),C2,0))"
            XLNewSheet.Cells(StartRow, 16).Formula = "=IF(OR(K2=4,K2=10,K2=15,K2=16,K2=21,K2=27),L2,IF(OR(K2=5,K2=6,K2=11,K2=12,K2=17,K2=18),D2,IF(OR(K2=13,K2=14,K2=19,K2=20,K2=25,K2=26),G2,IF(K2=0,L2,0))))-IF(OR(AND(K2>3,K2<7),AND(K2>9,K2<13)),G2,IF(OR(AND(K2>18,K2<22),AND(K2>24,K2<28)),D2,0))"
            XLNewSheet.Cells(StartRow, 17).Formula = "=IF(OR(K2=5,K2=11,K2=14,K2=17,K2=20,K2=26),L2,IF(OR(K2=6,K2=12,K2=18),C2,IF(OR(K2=13,K2=19,K2=25),H2,0)))-IF(OR(K2=5,K2=6,K2=11,K2=12,K2=17,K2=18),D2,IF(OR(K2=13,K2=14,K2=19,K2=20,K2=25,K2=26),G2,0))"
            XLNewSheet.Cells(StartRow, 18).Formula = "=IF(OR(K2=6,K2=7,K2=12,K2=13,K2=18,K2=19,K2=24,K2=25),L2,0)-IF(OR(K2=6,K2=12,K2=18,K2=24),C2,IF(OR(K2=7,K2=13,K2=19,K2=25),H2,0))"
            ' S and T are near-zero segments whose sign follows K. They mark the stack position
            ' where the error bars are drawn without adding visible width. In the example, S lands
            ' at 0+0+20+5+0 = 25, which is L.
            XLNewSheet.Cells(StartRow, 19).Formula = "=IF(OR(AND(K2=0,L2>0),K2=1,K2=7,K2=8,AND(K2>12,K2<16),AND(K2>18,K2<23),AND(K2>24,K2<30)),0.000000000000001,-0.000000000000001)"
            XLNewSheet.Cells(StartRow, 20).Formula = "=IF(OR(AND(K2=0,L2>0),K2=1,K2=7,K2=8,AND(K2>12,K2<16),AND(K2>18,K2<23),AND(K2>24,K2<30)),0.000000000000001,-0.000000000000001)"
            XLNewSheet.Cells(StartRow, 21).Formula = "=IF(K2=1,H2,IF(K2=2,H2-L2,IF(K2=29,C2-L2,IF(K2=30,C2,0))))"
            ' V closes the gap from L up to H. In the example with K=14 it is H-L = 30-25 = 5,
            ' stacked after the slices, so the G to H band is split at L into Q and V, both with
            ' colour index 6.
            XLNewSheet.Cells(StartRow, 22).Formula = "=IF(AND(K2>0,K2<4),G2,IF(OR(AND(K2>7,K2<13),K2=14),H2,IF(OR(AND(K2>21,K2<25),AND(K2>27,K2<31)),D2,0)))-IF(OR(K2=1,K2=2),H2,IF(OR(K2=29,K2=30),C2,IF(OR(K2=3,K2=8,K2=14,K2=22,K2=28),L2,0)))"
            XLNewSheet.Cells(StartRow, 23).Formula = "=IF(AND(K2>6,K2<10),G2,IF(AND(K2>18,K2<24),C2,0))-IF(OR(K2=9,K2=23),L2,0)"
            ' In the example, Z = C-D = -10-(-5) = -5. It stacks below X's -5, so the band from -5
            ' to -10, which is D down to C, gets colour index 6. AA is nonzero only for K from 15
            ' to 18, where it spans H-G.
            XLNewSheet.Cells(StartRow, 26).Formula = "=IF(OR(AND(K2>0,K2<6),AND(K2>6,K2<12),AND(K2>12,K2<18)),C2,IF(OR(AND(K2>19,K2<25),AND(K2>25,K2<31)),H2,0))-IF(OR(AND(K2>0,K2<5),AND(K2>6,K2<11),AND(K2>12,K2<17)),D2,IF(OR(AND(K2>20,K2<25),AND(K2>26,K2<31)),G2,IF(OR(K2=5,K2=11,K2=17,K2=20,K2=26),L2,0)))"
            XLNewSheet.Cells(StartRow, 27).Formula = "=IF(AND(K2>14,K2<19),H2-G2,0)"

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Formulas for Graphical Table (Dependent on NoNodes)"
            LogStream.WriteLine(TempStr)
            ' X, Y, AB and AC depend on the whole block. Their MIN and MAX run over $C:$H from
            ' StartRow to the block's last row, written as absolute text for this table, so they
            ' are filled down from StartRow for every table. When K is 0, X and Y take the block
            ' minimum rounded down and the maximum rounded up to tens. For the example K=14, X = D
            ' = -5 and Y = 0.
            XLNewSheet.Cells(StartRow, 24).Formula = "=IF(K" + StartRow.ToString + "=0,IF(MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")>0,0,IF(MOD(MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + "),10)=0,MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")-10,INT(MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")/10)*10)),0) - IF(AND(K" + StartRow.ToString + "=0,P" + StartRow.ToString + "<0),P" + StartRow.ToString + ",0)+IF(OR(AND(K" + StartRow.ToString + ">0,K" + StartRow.ToString + "<5),AND(K" + StartRow.ToString + ">6,K" + StartRow.ToString + "<11),AND(K" + StartRow.ToString + ">12,K" + StartRow.ToString + "<17)),D" + StartRow.ToString + ",IF(OR(AND(K" + StartRow.ToString + ">20,K" + StartRow.ToString + "<25),AND(K" + StartRow.ToString + ">26,K" + StartRow.ToString + "<31)),G" + StartRow.ToString + ",0))-IF(OR(AND(K" + StartRow.ToString + ">0,K" + StartRow.ToString + "<4),AND(K" + StartRow.ToString + ">6,K" + StartRow.ToString + "<10)),G" + StartRow.ToString + ",IF(OR(K" + StartRow.ToString + "=4,K" + StartRow.ToString + "=10,K" + StartRow.ToString + "=16,K" + StartRow.ToString + "=21,K" + StartRow.ToString + "=27),L" + StartRow.ToString + ",IF(OR(AND(K" + StartRow.ToString + ">21,K" + StartRow.ToString + "<25),AND(K" + StartRow.ToString + ">27,K" + StartRow.ToString + "<31)),D" + StartRow.ToString + ",0)))"
            XLNewSheet.Cells(StartRow, 25).Formula = "=IF(K" + StartRow.ToString + "=0,IF(MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")<0,0,IF(MOD(MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + "),10)=0,MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")+10,INT(MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")/10)*10+10)),0) - IF(AND(K" + StartRow.ToString + "=0,P" + StartRow.ToString + ">0),P" + StartRow.ToString + ",0)+IF(AND(K" + StartRow.ToString + ">14,K" + StartRow.ToString + "<19),G" + StartRow.ToString + ",0) -IF(K" + StartRow.ToString + "=15,L" + StartRow.ToString + ",0)"
            ' AB and AC extend the outer bands out to the rounded block minimum and maximum, the
            ' same values used for the axis. In the example, the minimum -10 is already a multiple
            ' of ten, so the bound is -20 and AB = -20-C = -10. The maximum 30 gives 40, so AC =
            ' 40-H = 10. The stacks then cover -20 to 40, matching the axis.
            XLNewSheet.Cells(StartRow, 28).Formula = "=IF(K" + StartRow.ToString + "=0,0,IF(MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")>0,0,IF(MOD(MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + "),10)=0,MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")-10,INT(MIN($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")/10)*10))-IF(OR(K" + StartRow.ToString + "=6,K" + StartRow.ToString + "=12,K" + StartRow.ToString + "=18,K" + StartRow.ToString + "=24,K" + StartRow.ToString + "=30),L" + StartRow.ToString + ",IF(AND(K" + StartRow.ToString + ">24,K" + StartRow.ToString + "<30),0,C" + StartRow.ToString + ")))"
            XLNewSheet.Cells(StartRow, 29).Formula = "=IF(K" + StartRow.ToString + "=0,0,IF(MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")<0,0,IF(MOD(MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + "),10)=0,MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")+10,INT(MAX($C$" + StartRow.ToString + ":$H$" + (StartRow + TotalNoNodes).ToString + ")/10)*10+10))-IF(OR(K" + StartRow.ToString + "=1,K" + StartRow.ToString + "=7,K" + StartRow.ToString + "=13,K" + StartRow.ToString + "=19,K" + StartRow.ToString + "=25),L" + StartRow.ToString + ",IF(AND(K" + StartRow.ToString + ">1,K" + StartRow.ToString + "<7),0,H" + StartRow.ToString + ")))"
            ' AE gives each node's vertical position on the secondary value axis. It is -0.5 in
            ' the first row and one less in each following row, so node n sits at -(n-0.5), the
            ' centre of its band on an axis running from minus the node count to 0.
            XLNewSheet.Cells(StartRow, 31).value2 = -0.5

            XLNewSheet.cells(StartRow + 1, 31).formular1c1 = "=R[-1]C - 1."

            ' For a statistic time step, the column is counted from the end of the time-step
            ' columns. With LeftColumnCount 3, 10 steps and Min, Avg and Max all included, Min
            ' gives 15, Avg 16 and Max 17. An empty time step sets the -1 marker, and no formula
            ' is written for that point.
            Select Case tarpGraphicalTables.Item(I).UserPoint1.TimeStep
                Case "Max", "Min", "Avg"
                    Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint1.SheetName).NoOutputTimeSteps
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint1.SheetName).IncludeMin Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint1.SheetName).IncludeAvg AndAlso tarpGraphicalTables.Item(I).UserPoint1.TimeStep <> "Min" Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint1.SheetName).IncludeMax AndAlso tarpGraphicalTables.Item(I).UserPoint1.TimeStep = "Max" Then Count = Count + 1
                Case Else
                    If tarpGraphicalTables.Item(I).UserPoint1.TimeStep.Trim = "" Then
                        Count = -1
                    Else
                        ' The first three characters and the last one are dropped, and the
                        ' remainder must parse as an integer, otherwise CInt raises and the build
                        ' stops. Example: TS(0), the first output time step, with LeftColumnCount
                        ' 3 gives column 5, the one after Node#.
                        Count = CInt(tarpGraphicalTables.Item(I).UserPoint1.TimeStep.Substring(3, tarpGraphicalTables.Item(I).UserPoint1.TimeStep.Length - 4)) + LeftColumnCount + 2 'Strip out age
                    End If
            End Select
            ' The user-point SUMIF uses Row as left by the MaxSheets loop and tests only column 4
            ' for the "Min" label. It strips 8, 6, 4 or 2 trailing spaces, chosen by the first
            ' leading-space test that matches, so a level-3 node loses four, as in the minimum
            ' formula. The result goes to AF, with RC2 again pointing at the row's own node.
            If Count <> -1 Then
                TempStr2 = "=SUMIF('" + tarpGraphicalTables.Item(I).UserPoint1.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).UserPoint1.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + "4,""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-if(MID(RC2,1,8)=""        "",8,IF(MID(RC2,1,6)=""      "",6,IF(MID(RC2,1,4)=""    "",4,IF(MID(RC2,1,2)=""  "",2,0))))),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).UserPoint1.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
                XLNewSheet.cells(StartRow, 32).formular1c1 = TempStr2
            End If

            ' UserPoint2 uses the same column choice and SUMIF as UserPoint1 and writes to AG
            ' (33). Points 3 to 6 do the same for AH to AK (34 to 37).
            Select Case tarpGraphicalTables.Item(I).UserPoint2.TimeStep
                Case "Max", "Min", "Avg"
                    Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint2.SheetName).NoOutputTimeSteps
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint2.SheetName).IncludeMin Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint2.SheetName).IncludeAvg AndAlso tarpGraphicalTables.Item(I).UserPoint2.TimeStep <> "Min" Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint2.SheetName).IncludeMax AndAlso tarpGraphicalTables.Item(I).UserPoint2.TimeStep = "Max" Then Count = Count + 1
                Case Else
                    If tarpGraphicalTables.Item(I).UserPoint2.TimeStep.Trim = "" Then
                        Count = -1
                    Else
                        Count = CInt(tarpGraphicalTables.Item(I).UserPoint2.TimeStep.Substring(3, tarpGraphicalTables.Item(I).UserPoint2.TimeStep.Length - 4)) + LeftColumnCount + 2 'Strip out age
                    End If
            End Select
            If Count <> -1 Then
                TempStr2 = "=SUMIF('" + tarpGraphicalTables.Item(I).UserPoint2.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).UserPoint2.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + "4,""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-if(MID(RC2,1,8)=""        "",8,IF(MID(RC2,1,6)=""      "",6,IF(MID(RC2,1,4)=""    "",4,IF(MID(RC2,1,2)=""  "",2,0))))),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).UserPoint2.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
                XLNewSheet.cells(StartRow, 33).formular1c1 = TempStr2
            End If

            Select Case tarpGraphicalTables.Item(I).UserPoint3.TimeStep
                Case "Max", "Min", "Avg"
                    Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint3.SheetName).NoOutputTimeSteps
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint3.SheetName).IncludeMin Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint3.SheetName).IncludeAvg AndAlso tarpGraphicalTables.Item(I).UserPoint3.TimeStep <> "Min" Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint3.SheetName).IncludeMax AndAlso tarpGraphicalTables.Item(I).UserPoint3.TimeStep = "Max" Then Count = Count + 1
                Case Else
                    If tarpGraphicalTables.Item(I).UserPoint3.TimeStep.Trim = "" Then
                        Count = -1
                    Else
                        Count = CInt(tarpGraphicalTables.Item(I).UserPoint3.TimeStep.Substring(3, tarpGraphicalTables.Item(I).UserPoint3.TimeStep.Length - 4)) + LeftColumnCount + 2 'Strip out age
                    End If
            End Select
            If Count <> -1 Then
                TempStr2 = "=SUMIF('" + tarpGraphicalTables.Item(I).UserPoint3.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).UserPoint3.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + "4,""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-if(MID(RC2,1,8)=""        "",8,IF(MID(RC2,1,6)=""      "",6,IF(MID(RC2,1,4)=""    "",4,IF(MID(RC2,1,2)=""  "",2,0))))),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).UserPoint3.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
                XLNewSheet.cells(StartRow, 34).formular1c1 = TempStr2
            End If

            Select Case tarpGraphicalTables.Item(I).UserPoint4.TimeStep
                Case "Max", "Min", "Avg"
                    Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint4.SheetName).NoOutputTimeSteps
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint4.SheetName).IncludeMin Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint4.SheetName).IncludeAvg AndAlso tarpGraphicalTables.Item(I).UserPoint4.TimeStep <> "Min" Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint4.SheetName).IncludeMax AndAlso tarpGraphicalTables.Item(I).UserPoint4.TimeStep = "Max" Then Count = Count + 1
                Case Else
                    If tarpGraphicalTables.Item(I).UserPoint4.TimeStep.Trim = "" Then
                        Count = -1
                    Else
                        Count = CInt(tarpGraphicalTables.Item(I).UserPoint4.TimeStep.Substring(3, tarpGraphicalTables.Item(I).UserPoint4.TimeStep.Length - 4)) + LeftColumnCount + 2 'Strip out age
                    End If
            End Select
            If Count <> -1 Then
                TempStr2 = "=SUMIF('" + tarpGraphicalTables.Item(I).UserPoint4.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).UserPoint4.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + "4,""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-if(MID(RC2,1,8)=""        "",8,IF(MID(RC2,1,6)=""      "",6,IF(MID(RC2,1,4)=""    "",4,IF(MID(RC2,1,2)=""  "",2,0))))),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).UserPoint4.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
                XLNewSheet.cells(StartRow, 35).formular1c1 = TempStr2
            End If

            Select Case tarpGraphicalTables.Item(I).UserPoint5.TimeStep
                Case "Max", "Min", "Avg"
                    Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint5.SheetName).NoOutputTimeSteps
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint5.SheetName).IncludeMin Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint5.SheetName).IncludeAvg AndAlso tarpGraphicalTables.Item(I).UserPoint5.TimeStep <> "Min" Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint5.SheetName).IncludeMax AndAlso tarpGraphicalTables.Item(I).UserPoint5.TimeStep = "Max" Then Count = Count + 1
                Case Else
                    If tarpGraphicalTables.Item(I).UserPoint5.TimeStep.Trim = "" Then
                        Count = -1
                    Else
                        Count = CInt(tarpGraphicalTables.Item(I).UserPoint5.TimeStep.Substring(3, tarpGraphicalTables.Item(I).UserPoint5.TimeStep.Length - 4)) + LeftColumnCount + 2 'Strip out age
                    End If
            End Select
            If Count <> -1 Then
                TempStr2 = "=SUMIF('" + tarpGraphicalTables.Item(I).UserPoint5.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).UserPoint5.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + "4,""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-if(MID(RC2,1,8)=""        "",8,IF(MID(RC2,1,6)=""      "",6,IF(MID(RC2,1,4)=""    "",4,IF(MID(RC2,1,2)=""  "",2,0))))),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).UserPoint5.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
                XLNewSheet.cells(StartRow, 36).formular1c1 = TempStr2
            End If

            Select Case tarpGraphicalTables.Item(I).UserPoint6.TimeStep
                Case "Max", "Min", "Avg"
                    Count = LeftColumnCount + 1 + tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint6.SheetName).NoOutputTimeSteps
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint6.SheetName).IncludeMin Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint6.SheetName).IncludeAvg AndAlso tarpGraphicalTables.Item(I).UserPoint6.TimeStep <> "Min" Then Count = Count + 1
                    If tarpDataSets.Item(tarpGraphicalTables.Item(I).UserPoint6.SheetName).IncludeMax AndAlso tarpGraphicalTables.Item(I).UserPoint6.TimeStep = "Max" Then Count = Count + 1
                Case Else
                    If tarpGraphicalTables.Item(I).UserPoint6.TimeStep.Trim = "" Then
                        Count = -1
                    Else
                        Count = CInt(tarpGraphicalTables.Item(I).UserPoint6.TimeStep.Substring(3, tarpGraphicalTables.Item(I).UserPoint6.TimeStep.Length - 4)) + LeftColumnCount + 2 'Strip out age
                    End If
            End Select
            If Count <> -1 Then
                TempStr2 = "=SUMIF('" + tarpGraphicalTables.Item(I).UserPoint6.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(LeftColumnCount + 1) + ",IF(COUNTIF('" + tarpGraphicalTables.Item(I).UserPoint6.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + "4:" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + "4,""Min"" & TRIM(RC2))=0,MID(RC2,1,LEN(RC2)-if(MID(RC2,1,8)=""        "",8,IF(MID(RC2,1,6)=""      "",6,IF(MID(RC2,1,4)=""    "",4,IF(MID(RC2,1,2)=""  "",2,0))))),""Min"" & TRIM(RC2)),'" + tarpGraphicalTables.Item(I).UserPoint6.SheetName + "'!" + tarpPreference.RowChar + "3" + tarpPreference.ColChar + CStr(Count) + ":" + tarpPreference.RowChar + Row.ToString + tarpPreference.ColChar + CStr(Count) + ")"
                XLNewSheet.cells(StartRow, 37).formular1c1 = TempStr2
            End If

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Filling Formulas"
            LogStream.WriteLine(TempStr)
            ' X:Y and AB:AC are filled from StartRow for every table, because their formulas were
            ' written with this block's own absolute range.
            XLNewSheet.Range(XLNewSheet.Cells(StartRow, 28).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 29).address).FillDown()
            XLNewSheet.Range(XLNewSheet.Cells(StartRow, 24).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 25).address).FillDown()
            'fill down the appropriate cells
            If StartRow = 2 Then
                ' The first block fills every column from row 2, the row its relative references
                ' were written for.
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 1).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 1).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 3).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 23).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 26).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 27).address).FillDown()
                ' AE fills from StartRow+1 because the first row holds the constant -0.5 and the
                ' second holds the decrementing formula that must repeat. AF to AK then fill from
                ' the user-point formulas, and a point left without a formula fills blanks.
                XLNewSheet.Range(XLNewSheet.Cells(StartRow + 1, 31).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 31).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 32).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 37).address).FillDown()
            Else
                ' For every table after the first, the columns whose formulas refer to row 2 (A, J
                ' to W, Z and AA) are filled from the previous table's last row, whose formulas
                ' are the same for every table and refer to their own row. The limits, MIN, MAX
                ' and user points belong to this table and are filled from its own first row.
                XLNewSheet.Range(XLNewSheet.Cells(StartRow - 1, 1).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 1).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 3).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 8).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow - 1, 10).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 23).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow - 1, 26).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 27).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow + 1, 31).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 31).address).FillDown()
                XLNewSheet.Range(XLNewSheet.Cells(StartRow, 32).address & ":" & XLNewSheet.Cells(StartRow + TotalNoNodes, 37).address).FillDown()
            End If

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Finding Axis Min/Max"
            LogStream.WriteLine(TempStr)


            XLNewSheet.Cells(StartRow, 9).formula = "=IF(MOD(MIN($C$" + CStr(StartRow) + ":$H$" + (StartRow + TotalNoNodes).ToString + "),10)=0,MIN($C$" + CStr(StartRow) + ":$H$" + (StartRow + TotalNoNodes).ToString + ")-10,INT(MIN($C$" + CStr(StartRow) + ":$H$" + (StartRow + TotalNoNodes).ToString + ")/10)*10)"
            XLNewSheet.Cells(StartRow + 1, 9).formula = "=IF(MOD(MAX($C$" + CStr(StartRow) + ":$H$" + (StartRow + TotalNoNodes).ToString + "),10)=0,MAX($C$" + CStr(StartRow) + ":$H$" + (StartRow + TotalNoNodes).ToString + ")+10,INT(MAX($C$" + CStr(StartRow) + ":$H$" + (StartRow + TotalNoNodes).ToString + ")/10)*10+10)"
            ' The cells and the sheet are calculated explicitly so that the bounds read into the
            ' axis scales are current even when automatic calculation is off.
            XLNewSheet.Cells(StartRow, 9).calculate()
            XLNewSheet.Cells(StartRow + 1, 9).calculate()
            XLNewSheet.Calculate()

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Worksheet " + tarpGraphicalTables.Item(I).SheetName
            LogStream.WriteLine(TempStr)
            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Chart Sheet"
            LogStream.WriteLine(TempStr)
            ' Charts.Add creates a chart, and Location with 1 moves it to a new chart sheet named
            ' after the table.
            XLChart = XLBook.Charts.Add
            With XLChart
                .ChartType = 58 'xlBarStacked
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Setting Source Data"
                LogStream.WriteLine(TempStr)
                ' Plotting by columns (2) turns each of N to AC into one series, sixteen in all,
                ' with one category per node row. The numbered series below follow that column
                ' order: series 1 is N, series 6 is S and series 16 is AC.
                .SetSourceData(XLBook.Worksheets("GraphicalTableData").Range("N" + CStr(StartRow) + ":AC" + (StartRow + TotalNoNodes).ToString), 2)
                .Location(1, tarpGraphicalTables.Item(I).SheetName)
                .HasTitle = True
                .ChartTitle.Characters.Text = tarpGraphicalTables.Item(I).Title
                .HasLegend = False
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Assigning Series Colors"
                LogStream.WriteLine(TempStr)
                ' The colour indices follow the data-sheet headers: 3 for the R columns, 6 for Y,
                ' and 2 for W and for the two Slice columns.
                .SeriesCollection(1).interior.ColorIndex = 3
                .SeriesCollection(2).interior.colorindex = 6
                .SeriesCollection(3).interior.colorindex = 2
                .SeriesCollection(4).interior.colorindex = 6
                .SeriesCollection(5).interior.ColorIndex = 3
                .SeriesCollection(6).interior.colorindex = 2
                .SeriesCollection(7).interior.colorindex = 2
                .SeriesCollection(8).interior.ColorIndex = 3
                .SeriesCollection(9).interior.colorindex = 6
                .SeriesCollection(10).interior.colorindex = 6
                .SeriesCollection(11).interior.colorindex = 2
                .SeriesCollection(12).interior.colorindex = 2
                .SeriesCollection(13).interior.colorindex = 6
                .SeriesCollection(14).interior.colorindex = 6
                .SeriesCollection(15).interior.ColorIndex = 3
                .SeriesCollection(16).interior.ColorIndex = 3
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Assigning Series Borders/Patterns"
                LogStream.WriteLine(TempStr)
                ' Each of the sixteen bar series gets a solid fill and no border line, so adjacent
                ' segments join without outlines.
                For TempLng = 1 To 16 ' Lines,errorbar,w,r,y
                    With .SeriesCollection(TempLng).border
                        .Weight = 2
                        .LineStyle = -4142
                    End With
                    .SeriesCollection(TempLng).interior.Pattern = 1
                Next

                With .PlotArea.Border
                    .ColorIndex = 16 'Gray
                    .Weight = 2
                    .LineStyle = 1
                End With
                .PlotArea.Interior.ColorIndex = -4142
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Defining Overlap"
                LogStream.WriteLine(TempStr)
                ' Full overlap with zero gap makes the bars of neighbouring nodes touch, so the
                ' chart reads as a continuous table of bands.
                With .ChartGroups(1)
                    .Overlap = 100
                    .GapWidth = 0
                    .HasSeriesLines = False
                End With
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Defining Location Axis"
                LogStream.WriteLine(TempStr)
                ' Reversing the category order puts the first node row at the top, matching the AE
                ' positions that count down from -0.5.
                .Axes(1, 1).HasTitle = True 'Category Axis
                .Axes(1, 1).AxisTitle.Characters.Text = "Location"
                .HasAxis(1, 1) = True
                .Axes(1, 1).CategoryType = -4105
                With .Axes(1, 1)
                    .HasMajorGridlines = False
                    .HasMinorGridlines = False
                    .Crosses = 2
                    .TickLabelSpacing = 1
                    .TickMarkSpacing = 1
                    .AxisBetweenCategories = True
                    .ReversePlotOrder = True
                End With
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Defining Value Axis"
                LogStream.WriteLine(TempStr)
                .Axes(2, 1).HasTitle = True 'Value Axis
                .Axes(2, 1).AxisTitle.Characters.Text = "Temperature"
                .HasAxis(2, 1) = True
                With .Axes(2, 1)
                    .HasMajorGridlines = False
                    .HasMinorGridlines = False
                    ' The value axis is fixed to the bounds just calculated in column I, with
                    ' major and minor steps of 10 to match their rounding to tens. The custom
                    ' crossing far below any minimum keeps the category axis at the chart's
                    ' minimum edge.
                    .MinimumScale = XLNewSheet.Cells(StartRow, 9).value2
                    .MaximumScale = XLNewSheet.Cells(StartRow + 1, 9).value2
                    .MinorUnit = 10
                    .MajorUnit = 10
                    .Crosses = -4114
                    .CrossesAt = -1000000
                    .ScaleType = -4132 'xlLinear
                    .DisplayUnit = -4142
                    .ReversePlotOrder = False
                End With
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Error Bars"
                LogStream.WriteLine(TempStr)

                'Y Error Bars  Raw Data
                .SeriesCollection(6).ErrorBar(Direction:=1, Include:=1, Type:=-4114, _
                                            Amount:="=GraphicalTableData!R" + CStr(StartRow) + "C13:R" + (StartRow + TotalNoNodes).ToString + "C13", _
                                            MinusValues:="=GraphicalTableData!R" + CStr(StartRow) + "C13:R" + (StartRow + TotalNoNodes).ToString + "C13")
                ' The custom error bars just added to series 6 (column S) use M for both the plus
                ' and the minus length, so they span E to F around L. In the example, 25 plus or
                ' minus 5 covers 20 to 30.
                With .SeriesCollection(6).ErrorBars
                    With .Border
                        ' Each border property is looked up by name in its table. When
                        ' BinarySearch returns -1, fixed fallbacks apply: colour index 57, weight
                        ' 4 and line style 1.
                        Temp = BinarySearch(tarpGraphicalTables.Item(I).ErrorBar.LineColor, xlColors, CompareOptions.LongThenString, 0, -1)
                        If Temp <> -1 Then
                            .ColorIndex = CInt(xlColors(Temp, 1))
                        Else
                            .colorindex = 57
                        End If
                        Temp = BinarySearch(tarpGraphicalTables.Item(I).ErrorBar.LineWeight, xlWeights, CompareOptions.LongThenString, 0, -1)
                        If Temp <> -1 Then
                            .weight = CInt(xlWeights(Temp, 1))
                        Else
                            .weight = 4
                        End If
                        ' Above version 12, a style ending in "density" is replaced by Solid on
                        ' the table itself. The three density rows of xlLineTypes are rewritten in
                        ' place, and the border colour is set to 255. Both changes persist for
                        ' later tables in the loop, and the lookup below then resolves Solid.
                        If ExcelVer > 12 Then
                            If tarpGraphicalTables.Item(I).ErrorBar.LineStyle.ToLower Like "*density" Then
                                For Temp = 0 To xlLineTypes.GetUpperBound(0)
                                    tarpGraphicalTables.Item(I).ErrorBar.LineStyle = "Solid"
                                    If xlLineTypes(Temp, 0) = "High Density" Then
                                        xlLineTypes(Temp, 1) = "-4126"
                                    ElseIf xlLineTypes(Temp, 0) = "Med Density" Then
                                        xlLineTypes(Temp, 1) = "-4125"
                                    ElseIf xlLineTypes(Temp, 0) = "Low Density" Then
                                        xlLineTypes(Temp, 1) = "-4124"
                                    End If
                                Next
                                .color = 255
                            End If
                        End If
                        Temp = BinarySearch(tarpGraphicalTables.Item(I).ErrorBar.LineStyle, xlLineTypes, CompareOptions.LongThenString, 0, -1)
                        If Temp <> -1 Then
                            .linestyle = CInt(xlLineTypes(Temp, 1))
                        Else
                            .linestyle = 1
                        End If
                    End With
                    .EndStyle = 1 'cap
                End With
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Adding Node Descriptions to Series"
                LogStream.WriteLine(TempStr)
                LogStream.Flush()
                ' The block's A-column range is spliced into series 1's SERIES formula at its
                ' first ",", which fills the empty categories argument. The description cells then
                ' become the bar labels and follow A1's description mode. A formula without ",,"
                ' makes IndexOf return -1, so Substring raises and control goes to ErrHandler.
                TempStr2 = "'GraphicalTableData'!$A$" + CStr(StartRow) + ":$A$" + (StartRow + TotalNoNodes).ToString
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": TempStr =" + TempStr2
                LogStream.WriteLine(TempStr)
                LogStream.Flush()
                FormulaStr = .SeriesCollection(1).formula
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": FormulaStr =" + FormulaStr
                LogStream.WriteLine(TempStr)
                LogStream.Flush()
                FormulaStr = FormulaStr.Substring(0, FormulaStr.IndexOf(",,")) + "," + TempStr2 + "," + FormulaStr.Substring(FormulaStr.IndexOf(",,") + 2)
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": FormulaStr =" + FormulaStr
                LogStream.WriteLine(TempStr)
                LogStream.Flush()
                .SeriesCollection(1).formula = FormulaStr
                FormulaStr = .SeriesCollection(1).formula
                TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Added formula to Series1"
                LogStream.WriteLine(TempStr)
                LogStream.Flush()
                ' The scatter series and secondary axes are set up only when at least one of the
                ' six user points names a sheet.
                If Not (tarpGraphicalTables.Item(I).UserPoint1.SheetName = "" AndAlso tarpGraphicalTables.Item(I).UserPoint2.SheetName = "" AndAlso tarpGraphicalTables.Item(I).UserPoint3.SheetName = "" AndAlso tarpGraphicalTables.Item(I).UserPoint4.SheetName = "" AndAlso tarpGraphicalTables.Item(I).UserPoint5.SheetName = "") OrElse tarpGraphicalTables.Item(I).UserPoint6.SheetName <> "" Then
                    If tarpGraphicalTables.Item(I).UserPoint1.SheetName <> "" Then
                        ' Each user point becomes a new scatter series appended after the sixteen
                        ' bars. Its Y values are the AE row positions and its X values are the
                        ' point's temperature column, AF for point 1, so each marker sits in the
                        ' middle of its node's band. A symbol that is not found falls back to
                        ' -4168, while colours that are not found are left unchanged.
                        .SeriesCollection.newseries()
                        With .SeriesCollection(.SeriesCollection.count())
                            .Name = "=""" + tarpGraphicalTables.Item(I).UserPoint1.Description + """"
                            .charttype = -4169 'xlxyscatter
                            .Values = "=GraphicalTableData!R" + CStr(StartRow) + "C31:R" + CStr(StartRow + TotalNoNodes) + "C31"
                            .XValues = "=GraphicalTableData!R" + CStr(StartRow) + "C32:R" + CStr(StartRow + TotalNoNodes) + "C32"
                            .border.weight = 1 'xlHairline
                            .border.linestyle = -4142 'none
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint1.Symbol, xlSymbols, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerstyle = CInt(xlSymbols(Temp, 1))
                            Else
                                .markerstyle = -4168 'xlMarkerStyleX
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint1.ForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerforegroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint1.BackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerbackgroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            .markersize = tarpGraphicalTables.Item(I).UserPoint1.Size
                            .shadow = tarpGraphicalTables.Item(I).UserPoint1.Shadow
                        End With
                    End If
                    If tarpGraphicalTables.Item(I).UserPoint2.SheetName <> "" Then
                        .SeriesCollection.newseries()
                        With .SeriesCollection(.SeriesCollection.count())
                            .Name = "=""" + tarpGraphicalTables.Item(I).UserPoint2.Description + """"
                            .charttype = -4169 'xlxyscatter
                            .Values = "=GraphicalTableData!R" + CStr(StartRow) + "C31:R" + CStr(StartRow + TotalNoNodes) + "C31"
                            .XValues = "=GraphicalTableData!R" + CStr(StartRow) + "C33:R" + CStr(StartRow + TotalNoNodes) + "C33"
                            .border.weight = 1 'xlHairline
                            .border.linestyle = -4142 'none
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint2.Symbol, xlSymbols, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerstyle = CInt(xlSymbols(Temp, 1))
                            Else
                                .markerstyle = -4168 'xlMarkerStyleX
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint2.ForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerforegroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint2.BackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerbackgroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            .markersize = tarpGraphicalTables.Item(I).UserPoint2.Size
                            .shadow = tarpGraphicalTables.Item(I).UserPoint2.Shadow
                        End With
                    End If
                    If tarpGraphicalTables.Item(I).UserPoint3.SheetName <> "" Then
                        .SeriesCollection.newseries()
                        With .SeriesCollection(.SeriesCollection.count())
                            .Name = "=""" + tarpGraphicalTables.Item(I).UserPoint3.Description + """"
                            .charttype = -4169 'xlxyscatter
                            .Values = "=GraphicalTableData!R" + CStr(StartRow) + "C31:R" + CStr(StartRow + TotalNoNodes) + "C31"
                            .XValues = "=GraphicalTableData!R" + CStr(StartRow) + "C34:R" + CStr(StartRow + TotalNoNodes) + "C34"
                            .border.weight = 1 'xlHairline
                            .border.linestyle = -4142 'none
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint3.Symbol, xlSymbols, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerstyle = CInt(xlSymbols(Temp, 1))
                            Else
                                .markerstyle = -4168 'xlMarkerStyleX
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint3.ForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerforegroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint3.BackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerbackgroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            .markersize = tarpGraphicalTables.Item(I).UserPoint3.Size
                            .shadow = tarpGraphicalTables.Item(I).UserPoint3.Shadow
                        End With
                    End If
                    If tarpGraphicalTables.Item(I).UserPoint4.SheetName <> "" Then
                        .SeriesCollection.newseries()
                        With .SeriesCollection(.SeriesCollection.count())
                            .Name = "=""" + tarpGraphicalTables.Item(I).UserPoint4.Description + """"
                            .charttype = -4169 'xlxyscatter
                            .Values = "=GraphicalTableData!R" + CStr(StartRow) + "C31:R" + CStr(StartRow + TotalNoNodes) + "C31"
                            .XValues = "=GraphicalTableData!R" + CStr(StartRow) + "C35:R" + CStr(StartRow + TotalNoNodes) + "C35"
                            .border.weight = 1 'xlHairline
                            .border.linestyle = -4142 'none
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint4.Symbol, xlSymbols, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerstyle = CInt(xlSymbols(Temp, 1))
                            Else
                                .markerstyle = -4168 'xlMarkerStyleX
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint4.ForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerforegroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint4.BackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerbackgroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            .markersize = tarpGraphicalTables.Item(I).UserPoint4.Size
                            .shadow = tarpGraphicalTables.Item(I).UserPoint4.Shadow
                        End With
                    End If
                    If tarpGraphicalTables.Item(I).UserPoint5.SheetName <> "" Then
                        .SeriesCollection.newseries()
                        With .SeriesCollection(.SeriesCollection.count())
                            .Name = "=""" + tarpGraphicalTables.Item(I).UserPoint5.Description + """"
                            .charttype = -4169 'xlxyscatter
                            .Values = "=GraphicalTableData!R" + CStr(StartRow) + "C31:R" + CStr(StartRow + TotalNoNodes) + "C31"
                            .XValues = "=GraphicalTableData!R" + CStr(StartRow) + "C36:R" + CStr(StartRow + TotalNoNodes) + "C36"
                            .border.weight = 1 'xlHairline
                            .border.linestyle = -4142 'none
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint5.Symbol, xlSymbols, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerstyle = CInt(xlSymbols(Temp, 1))
                            Else
                                .markerstyle = -4168 'xlMarkerStyleX
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint5.ForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerforegroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint5.BackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerbackgroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            .markersize = tarpGraphicalTables.Item(I).UserPoint5.Size
                            .shadow = tarpGraphicalTables.Item(I).UserPoint5.Shadow
                        End With
                    End If
                    If tarpGraphicalTables.Item(I).UserPoint6.SheetName <> "" Then
                        .SeriesCollection.newseries()
                        With .SeriesCollection(.SeriesCollection.count())
                            .Name = "=""" + tarpGraphicalTables.Item(I).UserPoint6.Description + """"
                            .charttype = -4169 'xlxyscatter
                            .Values = "=GraphicalTableData!R" + CStr(StartRow) + "C31:R" + CStr(StartRow + TotalNoNodes) + "C31"
                            .XValues = "=GraphicalTableData!R" + CStr(StartRow) + "C37:R" + CStr(StartRow + TotalNoNodes) + "C37"
                            .border.weight = 1 'xlHairline
                            .border.linestyle = -4142 'none
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint6.Symbol, xlSymbols, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerstyle = CInt(xlSymbols(Temp, 1))
                            Else
                                .markerstyle = -4168 'xlMarkerStyleX
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint6.ForeColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerforegroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            Temp = BinarySearch(tarpGraphicalTables.Item(I).UserPoint6.BackColor, xlColors, CompareOptions.LongThenString, 0, -1)
                            If Temp <> -1 Then
                                .markerbackgroundColorIndex = CInt(xlColors(Temp, 1))
                            End If
                            .markersize = tarpGraphicalTables.Item(I).UserPoint6.Size
                            .shadow = tarpGraphicalTables.Item(I).UserPoint6.Shadow
                        End With
                    End If


                    ' The secondary category axis carries the scatter X values. It gets the same
                    ' bounds and steps of 10 as the temperature axis, so the markers line up with
                    ' the bars. Its ticks and labels are hidden.
                    TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Defining Secondary Axis"
                    LogStream.WriteLine(TempStr)
                    .Axes(1, 2).HasTitle = False
                    .HasAxis(1, 2) = True
                    With .Axes(1, 2)
                        .MinimumScale = XLNewSheet.Cells(StartRow, 9).value2
                        .MaximumScale = XLNewSheet.Cells(StartRow + 1, 9).value2
                        .MinorUnit = 10
                        .MajorUnit = 10
                        .Crosses = -4114
                        .CrossesAt = -1000000
                        .DisplayUnit = -4142
                        .ReversePlotOrder = False
                        With .Border
                            .Weight = 1
                        End With
                        With .border
                            .LineStyle = 1
                        End With
                        .MajorTickMark = -4142
                        .MinorTickMark = -4142
                        .TickLabelPosition = -4142
                    End With
                    ' The secondary value axis runs from minus the node count to 0 in steps of 1.
                    ' With 5 nodes it spans -5 to 0, and the AE positions -0.5 to -4.5 fall at the
                    ' band centres. Its line, ticks and labels are hidden.
                    With .Axes(2, 2)
                        .MinimumScale = -tarpGraphicalTables.Item(I).NodeNos.GetUpperBound(0)
                        .MaximumScale = 0
                        .MinorUnit = 1
                        .MajorUnit = 1
                        .DisplayUnit = -4142
                        With .Border
                            .Weight = 1
                        End With
                        With .border
                            .LineStyle = -4142
                        End With
                        .MajorTickMark = -4142
                        .MinorTickMark = -4142
                        .TickLabelPosition = -4142
                    End With
                    ' Deleting the first legend entry sixteen times removes the sixteen bar
                    ' series, which were added before any scatter series. Only the user-point
                    ' names remain in the legend at the top.
                    .HasLegend = True
                    .Legend.Position = -4160
                    For TempLng = 1 To 16
                        .Legend.LegendEntries(1).delete()
                    Next
                End If
            End With

            TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Removing Max Min Calcs"
            LogStream.WriteLine(TempStr)
            LogStream.Flush()
            XLNewSheet.Cells(StartRow, 9).clear()
            XLNewSheet.Cells(StartRow + 1, 9).clear()
            StartRow = StartRow + tarpGraphicalTables.Item(I).NodeNos.GetUpperBound(0)
        Next I

        ' The two description modes are listed in AM1:AM2 and named GTDesc. The validation below
        ' uses a literal list of the same two values.
        XLNewSheet.Cells(1, 39).Value = "Description"
        XLNewSheet.Cells(2, 39).Value = "Description with Values"
        XLNewSheet.Names.Add("GTDesc", RefersToR1C1:="=GraphicalTableData!R1C39:R2C39")
        XLNewSheet.Select()

        XLNewSheet.Columns("A:A").EntireColumn.AutoFit()

        TempStr = "Adding Validation"
        LogStream.WriteLine(TempStr)
        LogStream.Flush()
        XLNewSheet.Activate()
        XLNewSheet.Range("A1").Select()
        ' Any existing validation on A1 is deleted first, since Validation.Add raises when the
        ' cell already has one.
        XLNewSheet.Range("A1").Validation.Delete()
        ' Only the Add call runs under Resume Next, so its failure is handled here. The user is
        ' told, and the allowed values are left as a cell comment in place of a drop-down.
        On Error Resume Next

        XLNewSheet.Range("A1").Validation.Add(Type:=3, AlertStyle:=1, Operator:=3, Formula1:="Description, Description with Values")
        If Err.Number <> 0 Then
            TempInt = MsgBox("Error adding Validation in Excel.  This has been identified for some client machines, but the root cause is undetermined." + Chr(13) + Chr(10) + "Add Description,Description with Values to Validation for Cell A1 on GraphicalTableData")
            XLNewSheet.Range("A1").ClearComments()
            XLNewSheet.Range("A1").AddComment("TARP Validation:Description,Description with Values")
            Err.Clear()
        End If
        On Error GoTo ErrHandler

        ' A1 is set to "Description", so the description formulas start in the mode without
        ' values.
        XLNewSheet.Range("A1").Value2 = "Description"

        TempStr = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Validation Added"
        LogStream.WriteLine(TempStr)
        LogStream.Flush()

' Normal completion, cancellation and the error handler all finish here, where the progress bar is
' hidden again.
WrapUp:
        If FormOutput Then
            Progress.Visible = False
        End If
        Exit Sub
' The report names the last checkpoint in TempStr and the table at index I. ErrorEncountered is
' set for code outside this method to read.
ErrHandler:
        TempInt = MsgBox("Error in tarpSession.CreateXLGraphicalTables" + Chr(13) + Chr(10) + "Last known checkpoint was " + TempStr + Chr(13) + Chr(10) + " on Table " + tarpGraphicalTables(I).SheetName + Chr(13) + Chr(10) + Err.Description + Chr(13) + Chr(10) + "at line number " + CStr(Err.Erl))
        LogStream.WriteLine("Error in tarpSession.CreateXLGraphicalTables" + Chr(13) + Chr(10) + "Last known checkpoint was " + TempStr + Chr(13) + Chr(10) + " on Table " + tarpGraphicalTables(I).SheetName + Chr(13) + Chr(10) + Err.Description + Chr(13) + Chr(10) + "at line number " + CStr(Err.Erl))
        ErrorEncountered = True
        GoTo WrapUp
    End Sub
End Class
End Namespace
