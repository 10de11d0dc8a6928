Option Strict Off
Option Explicit On

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


    ''' <summary>
    ''' Adds one worksheet per entry in tarpTables to XLBook, in table order. Parameters,
    ''' SourceSheets, NodeNos and the Conditional arrays are read from index 1, so slot 0 of each is
    ''' never used. When FormOutput is True, Status and Progress are used directly and must not be
    ''' Nothing. LeftColumnCount is the number of leading columns on each source sheet: the lookup
    ''' key sits in column LeftColumnCount+1 and value column n sits at n+2+LeftColumnCount.
    ''' </summary>
    Public Sub CreateXLTables(ByRef XLBook As Microsoft.Office.Interop.Excel.Workbook, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As System.Windows.Forms.StatusBar = Nothing, Optional ByVal Progress As System.Windows.Forms.ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)
        ' i, j, k, c and v are reused by many unrelated loops. After the node loop, the value left
        ' in i is read to get rows per pass. Near the end, k is reused as the first column of a
        ' run of equal headers.
        Dim i As Integer, j As Integer, k As Integer
        Dim d As String
        Dim l As Microsoft.Office.Interop.Excel.Worksheet
        ' The operator is not reset between conditions or columns. A format string that starts
        ' with none of ">=", "<=", ">" or "<" keeps the operator chosen for the previous
        ' condition.
        Dim ConditionalOperator As Microsoft.Office.Interop.Excel.XlFormatConditionOperator
        Dim ConditionalFormat As String
        Dim ConditionalFormatting As String
        Dim ConditionalSignDefinition As Integer
        ' Byte is enough here, because the local conditions use 1 to 3 and the global ones use 1
        ' to 8.
        Dim ConditionalNumber As Byte

        Dim TempString As String, TempString2 As String
        Dim SheetString As String, ParamString As String
        Dim SheetCount As Byte
        ' r counts the node rows written for the current table. It is reset to 0 for each table
        ' and later becomes rows per pass in Sheet+Row layout.
        Dim r As Long, c As Integer, v As Integer
        Dim SheetIdx As Integer, fEnd As Integer
        Dim SheetArray() As String, [ParamArray]() As String
        Dim CheckValue As Byte, NodeSheetRowOutput As Byte
        Dim DynamicFilter As Boolean
        Dim SheetType As Byte
        Dim NewSheet As Boolean, NewSheetOffset As Byte, NodesheetrowOffset As Integer

        ' These strings are used only by the Sheet+Row check. The first holds the sheet of the
        ' current run, the second holds that run's parameters, and the third holds the first
        ' completed run's parameters.
        Dim NodeSheetRowArray As String, NodeSheetRowDelimitColumnNums As String, NodeSheetRowDelimitSecondPos As String
        Dim NodeSheetRow As Boolean
        ' These flags are set per node from the " (~Htr)" and " (~Red)" markers, and decide
        ' whether a marker is appended again to a matched group name.
        Dim Htr As Boolean, Redundant As Boolean

        Dim ConditionalText As String
        Dim ConditionalBackColor As String, ConditionalTextColor As String
        Dim ConditionalEqualsText As String

        Dim ArrayString() As String, ColumnNumber As String, StartRow As String
        ' FuzzyMatch2 does not hold a formula. It keeps the negative time code while ParamString
        ' is reused for the limit column.
        Dim CompareString As String, SearchForLimit As String, fuzzymatch As String, FuzzyMatch2 As String

        Dim ts As StreamReaderPlus
        Dim LimitArray() As String, LimitString As String
        Dim fso As New Common.FSO2

        Dim FuncText As String
        ' CheckSheet becomes True when any local condition is defined for the column. Global
        ' conditions apply only when HaveHeater is True and CheckSheet is False.
        Dim HaveHeater As Boolean, CheckSheet As Boolean

        Dim SheetArray2() As String
        Dim SheetObj() As Byte

        ' These three values are used only for the group labels placed in an inserted left column.
        Dim FirstRow As Integer, LastRow As Integer, GroupName As String
        Dim errHandled As Boolean = False

        ' From here on, any runtime error jumps to errCreateXL and the rest of the tables are
        ' skipped. Sheets already added stay in the workbook. The only exception is the Resume
        ' Next window around PageSetup near the end.
        On Error GoTo errCreateXL

        ' d always holds the last checkpoint text. The error handler prints it, so each risky step
        ' sets d first.
        d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Creating Tables"
        ' LogStream is written without a Nothing check at every checkpoint, so it must be open
        ' before this call. Only the cancel path tests it.
        LogStream.WriteLine(d)
        ' With DebugTable on, every checkpoint shows a modal message box, and the build pauses
        ' until it is dismissed.
        If tarpPreference.DebugTable Then MsgBox(d)

        fso.CheckAlternateDirectories = True
        ' The session file's folder is given as the alternate directory for the limit file check
        ' below. With no session file, no alternate directory is set.
        If SessionFilename <> "" Then fso.AlternateDirectories = {fso.GetParentFolderName(SessionFilename)}
        ' One empty slot gives an upper bound of 0, so the limit-matching loops that start at 1 do
        ' nothing when no limit file is configured.
        ReDim LimitArray(0)
        If ColumnNumberHeadersIncluded Then NodeSheetRowOutput = 1 Else NodeSheetRowOutput = 0
        ' CheckValue doubles as a column shift. When it is 1, descriptions go in column A and node
        ' names in B. Otherwise node names are in A. Many formulas below choose "A"/"B" or RC1/RC2
        ' from it.
        If tarpWorkBookProperties.IncludeDescription Then
            CheckValue = 1
        Else
            CheckValue = 0
        End If

        ' Builds the comma-joined list of every source sheet name. Min/Max sets appear with a
        ' "Min"/"Max" prefix and backloads with "_BL"/"_Snk" suffixes, the same forms that the
        ' SheetType detection later matches.
        SheetString = ""
        For i = 0 To tarpDataSets.Count - 1
            SheetString &= "," & tarpDataSets(i).SheetName
        Next
        For i = 0 To tarpDerivedDataSets.Count - 1
            SheetString &= "," & tarpDerivedDataSets(i).SheetName
        Next
        For i = 0 To tarpUserDataSets.Count - 1
            SheetString &= "," & tarpUserDataSets(i).SheetName
        Next
        For i = 0 To tarpMinMaxDataSets.Count - 1
            SheetString &= ",Min" & tarpMinMaxDataSets(i).SheetName
            SheetString &= ",Max" & tarpMinMaxDataSets(i).SheetName
        Next
        For i = 0 To tarpBackloads.Count - 1
            SheetString &= "," & tarpBackloads(i).SheetName & "_BL"
            SheetString &= "," & tarpBackloads(i).SheetName & "_Snk"
        Next
        ' Drops the leading comma. If every collection is empty the string is "", Substring(1)
        ' raises, and the error handler runs.
        SheetString = SheetString.Substring(1)

        ' Progress is dereferenced without a Nothing check whenever FormOutput is set.
        If FormOutput Then Progress.Visible = True
        ' Each pass builds one worksheet. The Sheet+Row flag, the limit header and the row count r
        ' are set up again for every table, so one table's settings do not carry into the next.
        For SheetIdx = 0 To tarpTables.Count - 1
            'initialize row/node row information
            NodeSheetRow = tarpTables(SheetIdx).UseNodeSheetRowFormat
            If NodeSheetRow Then
                NodeSheetRowDelimitColumnNums = "" : NodeSheetRowArray = "" : NodeSheetRowDelimitSecondPos = ""
                ' Each entry from index 1 is checked against the Sheet+Row rules. Limit columns
                ' may appear only before the first data column. The data columns must form runs of
                ' one sheet each, and every run must carry the same parameters in the same order.
                ' For example, sheets A,A,B,B with parameters P,Q,P,Q keep the layout. Sheets
                ' A,A,B with P,Q,P revert it, because the final run "P," differs from the stored
                ' "P,Q,".
                For fEnd = 1 To tarpTables(SheetIdx).SourceSheets.GetUpperBound(0)
                    If tarpTables(SheetIdx).SourceSheets(fEnd) = "NodeInfo" And NodeSheetRowDelimitColumnNums = "" Then
                        'do nothing:  should be leftmost on table--ignore for now
                    ElseIf tarpTables(SheetIdx).SourceSheets(fEnd) = "NodeInfo" Then
                        MsgBox("Sheet+Row Table Format currently only allows Limits to be located ot the left of the data...reverting to normal layout")
                        NodeSheetRow = False
                        Exit For
                    ElseIf NodeSheetRowDelimitColumnNums = "" Then
                        ' First data run seen: remember its sheet and start collecting its
                        ' parameters.
                        NodeSheetRowDelimitColumnNums = tarpTables(SheetIdx).SourceSheets(fEnd)
                        ' Each run's parameter list is kept as comma-terminated text, such as
                        ' "P,Q,", so that two runs can be compared as whole strings.
                        NodeSheetRowArray = tarpTables(SheetIdx).Parameters(fEnd) & ","
                    ElseIf NodeSheetRowDelimitColumnNums <> "" And NodeSheetRowDelimitColumnNums = tarpTables(SheetIdx).SourceSheets(fEnd) Then
                        NodeSheetRowArray = NodeSheetRowArray & tarpTables(SheetIdx).Parameters(fEnd) & ","
                    ElseIf NodeSheetRowDelimitColumnNums <> "" And NodeSheetRowDelimitColumnNums <> tarpTables(SheetIdx).SourceSheets(fEnd) Then
                        ' A new sheet starts a new run. The first completed run is kept in
                        ' NodeSheetRowDelimitSecondPos so that every later run can be compared
                        ' against it.
                        NodeSheetRowDelimitColumnNums = tarpTables(SheetIdx).SourceSheets(fEnd)
                        If NodeSheetRowDelimitSecondPos = "" Then
                            NodeSheetRowDelimitSecondPos = NodeSheetRowArray
                            NodeSheetRowArray = tarpTables(SheetIdx).Parameters(fEnd) & ","
                        ElseIf NodeSheetRowDelimitSecondPos <> NodeSheetRowArray Then
                            MsgBox("Sheet+Row Table Format currently only allows repeating parameters to be output...reverting to normal layout")
                            NodeSheetRow = False : Exit For
                        Else
                            ' This run matched the stored first run, so it is dropped and
                            ' collection restarts with the new sheet's first parameter.
                            NodeSheetRowArray = tarpTables(SheetIdx).Parameters(fEnd) & ","
                        End If
                    End If
                Next
                ' Compares the final run, which the loop never checks. With only one data sheet
                ' the first run is never stored, so this test also reverts the layout.
                If NodeSheetRowDelimitSecondPos <> NodeSheetRowArray And NodeSheetRow Then
                    MsgBox("Sheet+Row Table Format currently only allows repeating parameters to be output...reverting to normal layout")
                    NodeSheetRow = False
                End If
            End If

            'get number of nodes per node/sheet+row
            If NodeSheetRow Then
                ReDim SheetArray2(tarpTables(SheetIdx).Parameters.GetUpperBound(0))
                ReDim SheetObj(tarpTables(SheetIdx).Parameters.GetUpperBound(0))
                ' SheetArray collects the distinct non-NodeInfo source sheets in first-seen order.
                ReDim SheetArray(tarpTables(SheetIdx).Parameters.GetUpperBound(0))
                For fEnd = 0 To tarpTables(SheetIdx).Parameters.GetUpperBound(0)
                    For c = 0 To tarpTables(SheetIdx).Parameters.GetUpperBound(0)
                        If SheetArray2(c) = Nothing Then
                            SheetObj(c) = 1
                            SheetArray2(c) = tarpTables(SheetIdx).Parameters(fEnd)
                            Exit For
                        ElseIf tarpTables(SheetIdx).Parameters(fEnd) = SheetArray2(c) Then
                            SheetObj(c) += 1
                            Exit For
                        End If
                    Next
                Next

                SheetCount = 0
                For fEnd = 0 To tarpTables(SheetIdx).SourceSheets.GetUpperBound(0)
                    If tarpTables(SheetIdx).SourceSheets(fEnd) <> "NodeInfo" Then
                        ' c ends equal to SheetCount only when no earlier entry matched, because
                        ' Exit For leaves c at the matching index. The test below uses this to
                        ' detect a sheet not seen before.
                        For c = 0 To SheetCount - 1
                            If tarpTables(SheetIdx).SourceSheets(fEnd) = SheetArray(c) Then Exit For
                        Next
                        ' Only a new sheet is stored. The order of first appearance fixes the
                        ' order of the passes in the node loop.
                        If SheetCount = c Then
                            SheetArray(SheetCount) = tarpTables(SheetIdx).SourceSheets(fEnd)
                            SheetCount += 1
                        End If
                    End If
                Next
                ' Slot 0, unused and empty, is collected first, so after this SheetArray(1) to
                ' SheetArray(SheetCount) are the data sheets. For example, sheets A,A,B,B give
                ' SheetArray(1)=A, SheetArray(2)=B and SheetCount 2.
                SheetCount += -1
            End If

            ' The checkpoint now names the table, so an error message points to the table being
            ' built.
            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Creating Table " & tarpTables(SheetIdx).SheetName
            LogStream.WriteLine(d)
            If tarpPreference.DebugTable Then MsgBox(d)
            If FormOutput Then
                ' Panels 0 and 2 are written directly, so Status needs at least three panels when
                ' FormOutput is set.
                Status.Panels(0).Text = "Creating Tables (" & tarpTables(SheetIdx).SheetName & ")"
                ' Reports the midpoint of the current table. For example, 4 tables with SheetIdx 1
                ' give (1.5/4)*100 = 37.5, which CInt rounds to 38.
                Progress.Value = CInt((SheetIdx + 0.5) / tarpTables.Count * 100)
                Status.Panels(2).Text = Progress.Value.ToString & "%"
                ' DoEvents lets a cancel click run and clear IsRunning. Cancelling stops before
                ' the next sheet is added, and sheets already created remain.
                System.Windows.Forms.Application.DoEvents()
                ' IsRunning is shared session state, cleared from outside this method. Exit For
                ' still runs the closing code, so the progress bar is hidden and "All Tables
                ' Created" is logged.
                If IsRunning = False Then
                    If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                    Exit For
                End If
            End If
            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Worksheet " & tarpTables(SheetIdx).SheetName
            LogStream.WriteLine(d)
            If tarpPreference.DebugTable Then MsgBox(d)
            ' Sheets.Add inserts before the active sheet. A duplicate or invalid name makes the
            ' Name assignment raise, which goes to the error handler.
            l = XLBook.Sheets.Add
            l.Name = tarpTables(SheetIdx).SheetName

            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Worksheet " & tarpTables(SheetIdx).SheetName & " added"
            LogStream.WriteLine(d)
            If tarpPreference.DebugTable Then MsgBox(d)

            ' Inside this block, a leading dot refers to the new sheet l. In the nested With
            ' blocks over ranges or format conditions, the dot refers to that inner object
            ' instead.
            With l
                ' Neither value changes anywhere in this method. Rows therefore stay fixed: rows
                ' 1–2 hold sheet/parameter labels, row 3 holds units or "Node/Group", and data
                ' starts at row 4.
                NewSheet = False
                NewSheetOffset = 0

                ' Loads the limit file header once per table. The file is reopened for every
                ' table. Its first line, split on commas, becomes LimitArray. A limit name at
                ' index c maps to NodeInfo column 4+LeftColumnCount+c.
                For k = 1 To tarpTables(SheetIdx).Parameters.GetUpperBound(0)
                    If tarpTables(SheetIdx).SourceSheets(k) = "NodeInfo" Or True Then
                        If AdditionalFiles.LimitFile <> "" Then

                            'If there is a limit file, add it
                            If fso.FileExists(AdditionalFiles.LimitFile) Then
                                ts = OpenStreamReader(AdditionalFiles.LimitFile, True, True, True)
                                LimitString = ts.ReadLine
                                ' An empty limit file leaves LimitArray with only slot 0, so no
                                ' limit column can match later.
                                If IsNothing(LimitString) Then
                                    MsgBox("No Valid Limit Header Found")
                                    ReDim LimitArray(0)
                                Else
                                    ' The lookups for limit columns search LimitArray from index
                                    ' 1. The first field of the header line is therefore never
                                    ' matched as a limit name.
                                    LimitArray = Common.ParseString(LimitString, ",", ConditionalSignDefinition, True)
                                End If
                            Else
                                MsgBox("Limit file " & AdditionalFiles.LimitFile & " not found")
                                ReDim LimitArray(0)
                            End If
                        End If
                        Exit For
                    End If
                Next
                d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Nodes to Table"
                LogStream.WriteLine(d)
                If tarpPreference.DebugTable Then MsgBox(d)
                ' r counts node rows only. Group headings are skipped, so row 3+r is the sheet row
                ' of the node just written.
                r = 0

                ' In Sheet+Row layout the whole node list is written once per pass, with the sheet
                ' name beside each node. In normal layout it runs exactly once.
                For i = 1 To IIf(NodeSheetRow, SheetCount, 1)

                    ' NodeNos is read from index 1. Headings and nodes share one sequence, and the
                    ' later heading insertion depends on that order.
                    For j = 1 To tarpTables(SheetIdx).NodeNos.GetUpperBound(0)
                        ' Lines of the form "--- name ---" are group headings. They take no data
                        ' row here and are inserted as rows or side labels after the formulas are
                        ' filled.
                        If tarpTables(SheetIdx).NodeNos(j) Like "[-][-][-] * [-][-][-]" Then
                        Else
                            r += 1
                            ' The " (~Htr)" and " (~Red)" markers are removed before matching
                            ' against group names. This writes back into the table's own NodeNos,
                            ' so a plain node keeps its marker stripped after this call. Only
                            ' group names get the markers re-appended.
                            If tarpTables(SheetIdx).NodeNos(j) Like "* (~Htr)" Then
                                Htr = True
                                tarpTables(SheetIdx).NodeNos(j) = tarpTables(SheetIdx).NodeNos(j).Replace(" (~Htr)", "")
                            Else
                                Htr = False
                            End If
                            If tarpTables(SheetIdx).NodeNos(j) Like "* (~Red)" Then
                                Redundant = True
                                tarpTables(SheetIdx).NodeNos(j) = tarpTables(SheetIdx).NodeNos(j).Replace(" (~Red)", "")
                            Else
                                Redundant = False
                            End If
                            ' The match ignores case and trims the group's name, but the node
                            ' entry is compared as it stands after its markers are removed.
                            For k = 0 To tarpGroups.Count - 1
                                If tarpTables(SheetIdx).NodeNos(j).ToUpper = tarpGroups(k).GroupName.Trim.ToUpper Then
                                    If Htr = True Then tarpTables(SheetIdx).NodeNos(j) = tarpTables(SheetIdx).NodeNos(j) & " (~Htr)"
                                    If Redundant Then tarpTables(SheetIdx).NodeNos(j) = tarpTables(SheetIdx).NodeNos(j) & " (~Red)"
                                    ' Deeper group levels get two more spaces on both sides per
                                    ' level, and the padding is symmetric. For example, level 2
                                    ' "G1" becomes "  G1  ". The lookup formulas strip the padding
                                    ' by halving LEN-LEN(TRIM).
                                    If tarpGroups(k).GroupLevel = 1 Then
                                        ' Level 1 groups are written without padding, so the
                                        ' formula's half-padding arithmetic strips nothing from
                                        ' them.
                                        .Cells(3 + NewSheetOffset + r, CheckValue + 1).value = tarpTables(SheetIdx).NodeNos(j)
                                        Exit For
                                    ElseIf tarpGroups(k).GroupLevel = 2 Then
                                        .Cells(3 + NewSheetOffset + r, CheckValue + 1).value = "  " & tarpTables(SheetIdx).NodeNos(j) & "  "
                                        Exit For
                                    ElseIf tarpGroups(k).GroupLevel = 3 Then
                                        .Cells(3 + NewSheetOffset + r, CheckValue + 1).value = "    " & tarpTables(SheetIdx).NodeNos(j) & "    "
                                        Exit For
                                    ElseIf tarpGroups(k).GroupLevel = 4 Then
                                        .Cells(3 + NewSheetOffset + r, CheckValue + 1).value = "      " & tarpTables(SheetIdx).NodeNos(j) & "      "
                                        Exit For
                                    ElseIf tarpGroups(k).GroupLevel = 5 Then
                                        .Cells(3 + NewSheetOffset + r, CheckValue + 1).value = "        " & tarpTables(SheetIdx).NodeNos(j) & "        "
                                        Exit For
                                    End If
                                End If
                            Next
                            ' k reaches tarpGroups.Count only when no group matched with level
                            ' 1–5. Such a name is written as is.
                            If k = tarpGroups.Count Then .Cells(3 + NewSheetOffset + r, CheckValue + 1).value = tarpTables(SheetIdx).NodeNos(j)
                            ' Each node cell is centered one at a time, so only rows that hold a
                            ' node are aligned here.
                            .Cells(3 + NewSheetOffset + r, CheckValue + 1).horizontalalignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                            ' In Sheet+Row layout the pass number i selects the sheet, and that
                            ' sheet's name goes in the column just right of the node. For example,
                            ' pass 2 with CheckValue 1 writes SheetArray(2) into column C.
                            If NodeSheetRow Then .Cells(3 + NewSheetOffset + r, CheckValue + 1 + 1).value = SheetArray(i)
                        End If
                    Next
                Next

                ' After the loop, i is one past the last pass, so i-1 is the number of passes and
                ' r becomes rows per pass. For example, 20 rows over 2 passes give 10.
                If NodeSheetRow Then r = r / (i - 1)

                ' The description formula looks up the trimmed node name from column B in NodeInfo
                ' column C. It returns NodeInfo column B if that is not blank, else column A, else
                ' "". Version 12 and later use whole-column references. Earlier versions guard the
                ' MATCH with C1:C65536.
                If CheckValue Then 'Add Descriptions
                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Descriptions to Table"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    ' The Excel version string is converted to a number. Version 12 or later
                    ' chooses whole-column references.
                    If CSng(l.Application.Version.ToString.Trim) >= 12 Then
                        FuncText = "=IF(ISERROR(MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0)),""""," &
                    "IF(INDEX('" & "NodeInfo'!$" & "B:$" & "B,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0))<>"""",INDEX('" & "NodeInfo'!$" & "B:$" & "B,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0))," &
                    "IF(INDEX('" & "NodeInfo'!$" & "A:$" & "A,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0))<>"""",INDEX('" & "NodeInfo'!$" & "A:$" & "A,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0)),"""")))"
                    Else
                        FuncText = "=IF(ISERROR(MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C$1:$" & "C$65536,0)),""""," &
                    "IF(INDEX('" & "NodeInfo'!$" & "B:$" & "B,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0))<>"""",INDEX('" & "NodeInfo'!$" & "B:$" & "B,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0))," &
                    "IF(INDEX('" & "NodeInfo'!$" & "A:$" & "A,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0))<>"""",INDEX('" & "NodeInfo'!$" & "A:$" & "A,MATCH(TRIM(B" & (4 + NewSheetOffset).ToString & "),'" & "NodeInfo'!$" & "C:$" & "C,0)),"""")))"
                    End If
                    ' CheckValue is 1 in this branch, so the description formula goes into column
                    ' A, row 4. That is the first data row, next to the node in column B.
                    .Cells(3 + NewSheetOffset + 1, CheckValue).formula = FuncText
                    ' The formula uses the relative reference B4, so FillDown makes each row read
                    ' its own node. With a single row there is nothing to fill.
                    If r > 1 Then .Range(.Cells(3 + NewSheetOffset + 1, CheckValue).address & ":" & .Cells(3 + NewSheetOffset + r, CheckValue).address).FillDown()
                End If
                ' Only the node column is autofitted here. The data columns are sized later by the
                ' layout-specific code.
                l.Columns(IIf(CheckValue = 0, "A:A", "B:B")).EntireColumn.AutoFit()
                ' In Sheet+Row layout the sheet-name column sits right of the node. Every data
                ' column index therefore gets one extra column through NodesheetrowOffset.
                If NodeSheetRow Then NodesheetrowOffset = 1 Else NodesheetrowOffset = 0

                ' Each loop may overwrite SheetType, so a later collection wins on a name clash. A
                ' sheet found in no collection, such as NodeInfo, a Min(...) list or an "A - B"
                ' difference, takes 0: lists and differences name regular data sets only.
                For j = 1 To tarpTables(SheetIdx).Parameters.GetUpperBound(0)
                    SheetType = 0
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpTables(SheetIdx).SourceSheets(j) = tarpDataSets(k).SheetName Then SheetType = 0 : Exit For
                    Next
                    For k = 0 To tarpDerivedDataSets.Count - 1
                        If tarpTables(SheetIdx).SourceSheets(j) = tarpDerivedDataSets(k).SheetName Then SheetType = 1 : Exit For
                    Next
                    For k = 0 To tarpMinMaxDataSets.Count - 1
                        If tarpTables(SheetIdx).SourceSheets(j) = "Min" & tarpMinMaxDataSets(k).SheetName Then SheetType = 2 : Exit For
                    Next
                    For k = 0 To tarpMinMaxDataSets.Count - 1
                        If tarpTables(SheetIdx).SourceSheets(j) = "Max" & tarpMinMaxDataSets(k).SheetName Then SheetType = 3 : Exit For
                    Next
                    For k = 0 To tarpBackloads.Count - 1
                        If tarpTables(SheetIdx).SourceSheets(j) = tarpBackloads(k).SheetName & "_BL" Then SheetType = 4 : Exit For
                    Next
                    For k = 0 To tarpBackloads.Count - 1
                        If tarpTables(SheetIdx).SourceSheets(j) = tarpBackloads(k).SheetName & "_Snk" Then SheetType = 5 : Exit For
                    Next
                    DynamicFilter = True
                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Checking if Column " & j & " can be dyanmic"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    If tarpTables(SheetIdx).Parameters(j).IndexOf("-") <> -1 Then
                        DynamicFilter = False
                    ElseIf tarpTables(SheetIdx).SourceSheets(j) Like "Min(*" Then
                        DynamicFilter = False
                    ElseIf tarpTables(SheetIdx).SourceSheets(j) Like "Max(*" Then
                        DynamicFilter = False
                    ElseIf tarpTables(SheetIdx).SourceSheets(j) = "NodeInfo" Then
                        DynamicFilter = False
                    Else
                        For k = 0 To tarpDataSets.Count - 1
                            If tarpTables(SheetIdx).SourceSheets(j) = tarpDataSets(k).SheetName Then

                            End If
                        Next
                    End If
                    ' A row-1 address such as "$D$1" splits on "$" into "", "D", "1". Element 1 is
                    ' the column letters used for whole-column ranges.
                    ArrayString = .Cells(1, CheckValue + j + 1 + NodesheetrowOffset).address.ToString.Split("$")
                    ColumnNumber = ArrayString(1)
                    CompareString = "MID($" & IIf(CheckValue = 0, "A", "B") & "7,1,LEN($" & IIf(CheckValue = 0, "A", "B") & "7)-(LEN($" & IIf(CheckValue = 0, "A", "B") & "7)-LEN(TRIM($" & IIf(CheckValue = 0, "A", "B") & "7)))/2)"
                    If tarpTables(SheetIdx).SheetsOnTop Then
                        StartRow = IIf(CheckValue = 0, "A", "B")
                        If CSng(l.Application.Version.ToString.Trim) >= 12 Then
                            SearchForLimit = "IF(AND(OR(C$4=""Min"",C$4=""MinCase""),COUNTIF('NodeInfo'!$" & "D$2:$" & "H$431072,TRIM(" & StartRow & "7))<>0,COUNTIF(INDIRECT(""'"" & C$1 & ""'!$" & "D$2:$" & "D$431072"",TRUE),""Min"" & TRIM(" & StartRow & "7))<>0),""Min"" & TRIM(" & StartRow & "7),IF(AND(OR(C$4=""Max"",C$4=""MaxCase""),COUNTIF('NodeInfo'!$" & "D$2:$" & "H$431072,TRIM(" & StartRow & "7))<>0,COUNTIF(INDIRECT(""'"" & C$1 & ""'!$" & "D$2:$" & "D$431072"",TRUE),""Max"" & TRIM(" & StartRow & "7))<>0),""Max"" & TRIM(" & StartRow & "7),MID($" & IIf(CheckValue = 0, "A", "B") & "7,1,LEN($" & StartRow & "7)-(LEN($" & StartRow & "7)-LEN(TRIM($" & StartRow & "7)))/2)))"
                        Else
                            SearchForLimit = "IF(AND(OR(C$4=""Min"",C$4=""MinCase""),COUNTIF('NodeInfo'!$" & "D$2:$" & "H$65536,TRIM(" & StartRow & "7))<>0,COUNTIF(INDIRECT(""'"" & C$1 & ""'!$" & "D$2:$" & "D$65536"",TRUE),""Min"" & TRIM(" & StartRow & "7))<>0),""Min"" & TRIM(" & StartRow & "7),IF(AND(OR(C$4=""Max"",C$4=""MaxCase""),COUNTIF('NodeInfo'!$" & "D$2:$" & "H$65536,TRIM(" & StartRow & "7))<>0,COUNTIF(INDIRECT(""'"" & C$1 & ""'!$" & "D$2:$" & "D$65536"",TRUE),""Max"" & TRIM(" & StartRow & "7))<>0),""Max"" & TRIM(" & StartRow & "7),MID($" & IIf(CheckValue = 0, "A", "B") & "7,1,LEN($" & StartRow & "7)-(LEN($" & StartRow & "7)-LEN(TRIM($" & StartRow & "7)))/2)))"
                        End If
                    Else

                    End If
                    fuzzymatch = "MID($" & IIf(CheckValue = 0, "A", "B") & "7,1+(LEN($" & IIf(CheckValue = 0, "A", "B") & "7)-LEN(TRIM($" & IIf(CheckValue = 0, "A", "B") & "7)))/2,LEN(TRIM($" & IIf(CheckValue = 0, "A", "B") & ")))"
                    ' From here on, lookups are built in R1C1 form relative to the formula cell.
                    ' RC1/RC2 is the node cell in the same row, and R2C is header row 2 of the
                    ' same column.
                    CompareString = "MID(RC" & IIf(CheckValue = 0, "1", "2") & ",1,LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-(LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-LEN(TRIM(RC" & IIf(CheckValue = 0, "1", "2") & ")))/2)"
                    If CSng(l.Application.Version.ToString.Trim) >= 12 Then
                        ' If the header in row 2 is Min/MinCase (or Max/MaxCase), the node appears
                        ' in NodeInfo columns D–I, and the source key column holds "Min"+node (or
                        ' "Max"+node), then the key becomes that prefixed name. Otherwise the key is
                        ' the node cell with its trailing half of padding removed. For example, "
                        ' G1  " (LEN 6, TRIM 2) gives MID(x,1,6-2) = "  G1". Ranges end at row
                        ' 65536 below version 12 and at 431072 otherwise.
                        SearchForLimit = "IF(AND(OR(R2C=""Min"",R2C=""MinCase""),COUNTIF('NodeInfo'!R2C4:R431072C9,TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0,COUNTIF('" & tarpTables(SheetIdx).SourceSheets(j) & "'!R2C" & LeftColumnCount + 1 & ":R431072C" & LeftColumnCount + 1 & ",""Min"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0),""Min"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "),IF(AND(OR(R2C=""Max"",R2C=""MaxCase""),COUNTIF('NodeInfo'!R2C4:R431072C9,TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0,COUNTIF('" & tarpTables(SheetIdx).SourceSheets(j) & "'!R2C" & LeftColumnCount + 1 & ":R431072C" & LeftColumnCount + 1 & ",""Max"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0),""Max"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "),MID(RC" & IIf(CheckValue = 0, "1", "2") & ",1,LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-(LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-LEN(TRIM(RC" & IIf(CheckValue = 0, "1", "2") & ")))/2)))"
                    Else
                        SearchForLimit = "IF(AND(OR(R2C=""Min"",R2C=""MinCase""),COUNTIF('NodeInfo'!R2C4:R65536C9,TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0,COUNTIF('" & tarpTables(SheetIdx).SourceSheets(j) & "'!R2C" & LeftColumnCount + 1 & ":R65536C" & LeftColumnCount + 1 & ",""Min"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0),""Min"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "),IF(AND(OR(R2C=""Max"",R2C=""MaxCase""),COUNTIF('NodeInfo'!R2C4:R65536C9,TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0,COUNTIF('" & tarpTables(SheetIdx).SourceSheets(j) & "'!R2C" & LeftColumnCount + 1 & ":R65536C" & LeftColumnCount + 1 & ",""Max"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "))<>0),""Max"" & TRIM(RC" & IIf(CheckValue = 0, "1", "2") & "),MID(RC" & IIf(CheckValue = 0, "1", "2") & ",1,LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-(LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-LEN(TRIM(RC" & IIf(CheckValue = 0, "1", "2") & ")))/2)))"
                    End If
                    ' Markers remain in the cell text of group names, so they are removed from the
                    ' key before it is matched against source sheets.
                    SearchForLimit = "SUBSTITUTE(SUBSTITUTE(" & SearchForLimit & ","" (~Htr)"",""""),"" (~Red)"","""")"
                    ' fuzzymatch is the fully unpadded name. For "  G1  " the start is 1+(6-2)/2 =
                    ' 3 and the length is LEN(TRIM) = 2, giving "G1".
                    fuzzymatch = "MID(RC" & IIf(CheckValue = 0, "1", "2") & ",1+(LEN(RC" & IIf(CheckValue = 0, "1", "2") & ")-LEN(TRIM(RC" & IIf(CheckValue = 0, "1", "2") & ")))/2,LEN(TRIM(RC" & IIf(CheckValue = 0, "1", "2") & ")))"
                    fuzzymatch = "SUBSTITUTE(SUBSTITUTE(" & fuzzymatch & ","" (~Htr)"",""""),"" (~Red)"","""")"
                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Column " & j & " is not dynamic"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    ' Centering the whole column also covers the rows that FillDown fills later,
                    ' as well as the header and units rows.
                    .Columns(ColumnNumber & ":" & ColumnNumber).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter

                    ' SheetsOnTop decides whether row 1 or row 2 holds the sheet name. Row 2 holds
                    ' the parameter here and the sheet name otherwise. R2C in SearchForLimit and
                    ' the header-row MATCH in the conditional formats follow this order.
                    If tarpTables(SheetIdx).SheetsOnTop Then
                        .Cells(1 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).value2 = tarpTables(SheetIdx).SourceSheets(j)
                        .Cells(2 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).value2 = tarpTables(SheetIdx).Parameters(j)
                    Else
                        .Cells(1 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).value2 = tarpTables(SheetIdx).Parameters(j)
                        .Cells(2 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).value2 = tarpTables(SheetIdx).SourceSheets(j)
                    End If

                    ' Three column shapes are handled. "Min(S1;S2)"/"Max(...)" is a list of sheets
                    ' sharing one parameter, wrapped in =MIN(/=MAX(. A parameter containing "-" is
                    ' a difference whose sheets and parameters pair up by index. Anything else is
                    ' a single lookup.
                    If (tarpTables(SheetIdx).SourceSheets(j).Length > 3 AndAlso tarpTables(SheetIdx).SourceSheets(j).Substring(0, 4) = "Min(") OrElse (tarpTables(SheetIdx).SourceSheets(j).Length > 3 AndAlso tarpTables(SheetIdx).SourceSheets(j).Substring(0, 4) = "Max(") Then
                        d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Min/Max Sheets"
                        LogStream.WriteLine(d)
                        If tarpPreference.DebugTable Then MsgBox(d)
                        ' Substring(4, Length-5) drops "Min(" or "Max(" and the closing
                        ' parenthesis. For example, "Min(S1;S2)" gives "S1;S2".
                        TempString = tarpTables(SheetIdx).SourceSheets(j).Substring(4, tarpTables(SheetIdx).SourceSheets(j).Length - 5)
                        ' Each sheet named inside the parentheses gets the column's single
                        ' parameter. A Min/Max list therefore compares one statistic across
                        ' several sheets.
                        SheetArray = Common.ParseString(TempString, ";", v, True)
                        ReDim [ParamArray](SheetArray.GetUpperBound(0))
                        For v = 0 To SheetArray.GetUpperBound(0)
                            [ParamArray](v) = tarpTables(SheetIdx).Parameters(j)
                        Next
                        ' Each list term ends with ",", which separates the MIN/MAX arguments. The
                        ' last "," is replaced by ")" after the terms are built.
                        FuncText = IIf(tarpTables(SheetIdx).SourceSheets(j).Substring(0, 4) = "Min(", "=MIN(", "=MAX(")
                    ElseIf tarpTables(SheetIdx).Parameters(j).IndexOf("-") <> -1 Then
                        d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Difference or Transposed Data"
                        LogStream.WriteLine(d)
                        If tarpPreference.DebugTable Then MsgBox(d)
                        If tarpTables(SheetIdx).Parameters(j).IndexOf("-") <> -1 Then
                            ' Sheets and parameters are split on "-" and paired by position. For
                            ' example, source "A-B" with parameter "Max-Min" gives the terms A:Max
                            ' and B:Min.
                            SheetArray = Common.ParseString(tarpTables(SheetIdx).SourceSheets(j), "-", v, True)
                            [ParamArray] = Common.ParseString(tarpTables(SheetIdx).Parameters(j), "-", v, True)
                            FuncText = "=("
                        Else
                            ReDim SheetArray(0) : SheetArray(0) = tarpTables(SheetIdx).SourceSheets(j)
                            ReDim [ParamArray](0) : [ParamArray](0) = tarpTables(SheetIdx).Parameters(j)
                            FuncText = "=("
                        End If
                    Else
                        d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Simple Value"
                        LogStream.WriteLine(d)
                        If tarpPreference.DebugTable Then MsgBox(d)
                        ' A plain column has one term. It is wrapped as "=(term)" once the
                        ' trailing separator becomes ")".
                        ReDim SheetArray(0) : SheetArray(0) = tarpTables(SheetIdx).SourceSheets(j)
                        ReDim [ParamArray](0) : [ParamArray](0) = tarpTables(SheetIdx).Parameters(j)
                        FuncText = "=("
                    End If

                    ' Each pass adds one term to FuncText, and every term ends with a separator.
                    ' The separator stays "," inside MIN/MAX, becomes "-" for differences, and the
                    ' final one is overwritten by ")" after the loop. For example, a difference
                    ' becomes "=(term1-term2)".
                    For v = 0 To SheetArray.GetUpperBound(0)
                        ' SheetString and ParamString hold only the current term. ParamString is
                        ' then rewritten into a numeric column offset or a negative code that
                        ' selects the formula shape below.
                        SheetString = SheetArray(v)
                        ParamString = [ParamArray](v)
                        ' A NodeInfo source always means a limit lookup, whatever the parameter
                        ' says.
                        If SheetString = "NodeInfo" Then ParamString = "Limit"
                        ' Named statistics become value-column offsets. The statistic columns
                        ' follow the time steps in the order Min, Avg, Max, MinCase, MaxCase, and
                        ' each exists only if its Include flag is set. For example, 100 time steps
                        ' with Min and Avg included give Min=100, Avg=101, Max=102. With
                        ' LeftColumnCount 3, Max is read from column 102+2+3 = 107.
                        Select Case ParamString
                            Case "Min"
                                ' SheetType comes from the column's whole source name. Types 2 and
                                ' 3 drop the three-character "Min"/"Max" prefix to find the set,
                                ' type 4 drops "_BL" (3 characters) and type 5 drops "_Snk" (4
                                ' characters). For example, "Pump_Snk" looks up "Pump".
                                Select Case SheetType
                                    Case 0 : ParamString = tarpDataSets(SheetString).NoOutputTimeSteps.ToString
                                    Case 1 : ParamString = tarpDerivedDataSets(SheetString).NoOutputTimeSteps.ToString
                                    Case 2 : ParamString = tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.NoOutputTimeSteps.ToString
                                    Case 3 : MsgBox("Outputting Max Column for Min sheet for MinMaxDataSet") : ParamString = tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.NoOutputTimeSteps.ToString
                                    Case 4 : ParamString = tarpBackloads(SheetString.Substring(0, SheetString.Length - 3)).TempDataSet.NoOutputTimeSteps.ToString
                                    Case 5 : ParamString = tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.NoOutputTimeSteps.ToString
                                End Select
                                If SheetArray.GetUpperBound(0) > 0 Then
                                    If v = 0 Then SearchForLimit = SearchForLimit.Replace("R2C=", "MID(R2C,1,FIND(" & Chr(34) & " - " & Chr(34) & ",R2C)-1)=") Else SearchForLimit = SearchForLimit.Replace("R2C=", "SUBSTITUTE(R2C,MID(R2C,1,FIND(" & Chr(34) & " - " & Chr(34) & ",R2C)+2),"""")=")
                                End If
                            Case "Avg"
                                Select Case SheetType
                                    Case 0 : ParamString = (tarpDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDataSets(SheetString).IncludeMin, 1, 0)).ToString
                                    Case 1 : ParamString = (tarpDerivedDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDerivedDataSets(SheetString).IncludeMin, 1, 0)).ToString
                                    Case 2 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeMin, 1, 0)).ToString
                                    Case 3 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeMin, 1, 0)).ToString
                                    Case 4 : ParamString = (tarpBackloads(SheetString.Substring(0, SheetString.Length - 3)).TempDataSet.NoOutputTimeSteps + IIf(tarpBackloads(SheetString.Substring(0, SheetString.Length - 3)).TempDataSet.IncludeMin, 1, 0)).ToString
                                    Case 5 : ParamString = (tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.NoOutputTimeSteps + IIf(tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.IncludeMin, 1, 0)).ToString
                                End Select
                            Case "Max"
                                Select Case SheetType
                                    Case 0 : ParamString = (tarpDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDataSets(SheetString).IncludeMin, 1, 0) + IIf(tarpDataSets(SheetString).IncludeAvg, 1, 0)).ToString
                                    Case 1 : ParamString = (tarpDerivedDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDerivedDataSets(SheetString).IncludeMin, 1, 0) + IIf(tarpDerivedDataSets(SheetString).IncludeAvg, 1, 0)).ToString
                                    Case 2 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeMin, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeAvg, 1, 0)).ToString
                                    Case 3 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeMin, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeAvg, 1, 0)).ToString
                                    Case 4 : ParamString = (tarpBackloads(SheetString.Substring(0, SheetString.Length - 3)).TempDataSet.NoOutputTimeSteps + IIf(tarpBackloads(SheetString.Substring(0, SheetString.Length - 3)).TempDataSet.IncludeMin, 1, 0) + IIf(tarpBackloads(SheetString.Substring(0, SheetString.Length - 3)).TempDataSet.IncludeAvg, 1, 0)).ToString
                                    Case 5 : ParamString = (tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.NoOutputTimeSteps + IIf(tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.IncludeMin, 1, 0) + IIf(tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.IncludeAvg, 1, 0)).ToString
                                End Select
                                If SheetArray.GetUpperBound(0) > 0 Then
                                    If v = 0 Then SearchForLimit = SearchForLimit.Replace("R2C=", "MID(R2C,1,FIND(" & Chr(34) & " - " & Chr(34) & ",R2C)-1)=") Else SearchForLimit = SearchForLimit.Replace("R2C=", "SUBSTITUTE(R2C,MID(R2C,1,FIND(" & Chr(34) & " - " & Chr(34) & ",R2C)+2),"""")=")
                                End If
                            ' MinCase counts the Min, Avg and Max flags, and MaxCase also adds
                            ' IncludeTimeMin. For example, 100 time steps with all four flags set
                            ' give MinCase 103 and MaxCase 104.
                            Case "MinCase"
                                Select Case SheetType
                                    Case 0 : ParamString = (tarpDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDataSets(SheetString).IncludeMin, 1, 0) + IIf(tarpDataSets(SheetString).IncludeAvg, 1, 0) + IIf(tarpDataSets(SheetString).IncludeMax, 1, 0)).ToString
                                    Case 1 : ParamString = (tarpDerivedDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDerivedDataSets(SheetString).IncludeMin, 1, 0) + IIf(tarpDerivedDataSets(SheetString).IncludeAvg, 1, 0) + IIf(tarpDerivedDataSets(SheetString).IncludeMax, 1, 0)).ToString
                                    Case 2 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeMin, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeAvg, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeMax, 1, 0)).ToString
                                    Case 3 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeMin, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeAvg, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeMax, 1, 0)).ToString
                                End Select
                            Case "MaxCase"
                                Select Case SheetType
                                    Case 0 : ParamString = (tarpDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDataSets(SheetString).IncludeMin, 1, 0) + IIf(tarpDataSets(SheetString).IncludeAvg, 1, 0) + IIf(tarpDataSets(SheetString).IncludeMax, 1, 0) + IIf(tarpDataSets(SheetString).IncludeTimeMin, 1, 0)).ToString
                                    Case 1 : ParamString = (tarpDerivedDataSets(SheetString).NoOutputTimeSteps + IIf(tarpDerivedDataSets(SheetString).IncludeMin, 1, 0) + IIf(tarpDerivedDataSets(SheetString).IncludeAvg, 1, 0) + IIf(tarpDerivedDataSets(SheetString).IncludeMax, 1, 0) + IIf(tarpDerivedDataSets(SheetString).IncludeTimeMin, 1, 0)).ToString
                                    Case 2 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeMin, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeAvg, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeMax, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.IncludeTimeMin, 1, 0)).ToString
                                    Case 3 : ParamString = (tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.NoOutputTimeSteps + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeMin, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeAvg, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeMax, 1, 0) + IIf(tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.IncludeTimeMin, 1, 0)).ToString
                                End Select
                            ' SS uses the set's filtered index as the offset. A "_BL" source uses
                            ' offset 0, the first value column, which is column 2+LeftColumnCount.
                            Case "SS"
                                Select Case SheetType
                                    Case 0 : ParamString = tarpDataSets(SheetString).SSIndexFiltered.ToString
                                    Case 1 : ParamString = tarpDerivedDataSets(SheetString).SSIndexFiltered.ToString
                                    Case 2 : ParamString = tarpMinMaxDataSets(SheetString.Substring(3)).MinDataSet.SSIndexFiltered.ToString
                                    Case 3 : ParamString = tarpMinMaxDataSets(SheetString.Substring(3)).MaxDataSet.SSIndexFiltered.ToString
                                    Case 4 : ParamString = "0"
                                    Case 5 : ParamString = tarpBackloads(SheetString.Substring(0, SheetString.Length - 4)).TempDataSet.SSIndexFiltered.ToString
                                End Select
                            ' Negative codes mark columns that are not a plain offset: -1 is a
                            ' limit from NodeInfo, and -2 to -6 are the time-to-limit functions.
                            Case "Limit" : ParamString = "-1"
                            Case Else
                                If ParamString.ToUpper Like "MAX(*" Or ParamString.ToUpper Like "MIN(*" Then
                                    ParamString = [ParamArray](v)
                                    ParamString = Int(ParamString.Substring(3, ParamString.Length - 4)).ToString
                                ElseIf ParamString.ToUpper Like "TIMETOHI*" Then
                                    ParamString = "-3"    '-3= TimeToHigh
                                ElseIf ParamString.ToUpper Like "TIMETOLO*" Then
                                    ParamString = "-4"    '-4=TimeToLow
                                ElseIf ParamString.ToUpper Like "TIMETO*" Then
                                    ParamString = "-2"    '-2=time to col criteria
                                ElseIf ParamString.ToUpper Like "TIME>HI*" Then
                                    ParamString = "-5"    '-5=time dt > high limit
                                ElseIf ParamString.ToUpper Like "TIME<LO*" Then
                                    ParamString = "-6"    '-6=time dt< low limit
                                Else
                                    ' "TS(12)" becomes "12": a time step index is used directly as
                                    ' the offset.
                                    ParamString = ParamString.Replace("TS(", "").Replace(")", "")
                                End If
                        End Select
                        ' Any code other than -1 to -6 is a column offset, so a plain lookup into
                        ' the source sheet is built.
                        If ParamString <> "-1" And ParamString <> "-2" And ParamString <> "-3" And ParamString <> "-4" And ParamString <> "-5" And ParamString <> "-6" Then
                            ' MinCase/MaxCase return the value of the first row whose key matches.
                            ' Other values use SUMIF over all matching rows: with unique keys this
                            ' is the value itself, and a missing key gives 0 rather than an error.
                            ' Source data starts at row 3, the key is in column LeftColumnCount+1,
                            ' and the value is in column offset+2+LeftColumnCount.
                            If [ParamArray](v) = "MinCase" Or [ParamArray](v) = "MaxCase" Then
                                If CInt(XLBook.Application.Version) >= 12 Then
                                    ' INDEX with an exact MATCH returns the first row with the
                                    ' key. Unlike the SUMIF form, a key missing from the source
                                    ' sheet leaves Excel's #N/A in the cell instead of 0.
                                    FuncText = FuncText & "INDEX('" & SheetString & "'!" & RowChar & "3" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount & ":" & RowChar & "431072" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount &
                                        ",MATCH(" & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "431072" & ColChar & LeftColumnCount + 1 & ",0)),"
                                Else
                                    FuncText = FuncText & "INDEX('" & SheetString & "'!" & RowChar & "3" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount & ":" & RowChar & "65536" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount &
                                        ",MATCH(" & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "65536" & ColChar & LeftColumnCount + 1 & ",0)),"
                                End If
                            Else
                                If CInt(XLBook.Application.Version) >= 12 Then
                                    FuncText = FuncText & "SUMIF('" & SheetString & "'!" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "431072" & ColChar & LeftColumnCount + 1 &
                                        "," & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "3" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount & ":" & RowChar & "431072" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount & "),"
                                Else
                                    FuncText = FuncText & "SUMIF('" & SheetString & "'!" & RowChar & "3" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "65536" & ColChar & LeftColumnCount + 1 &
                                        "," & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "3" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount & ":" & RowChar & "65536" & ColChar & CDbl(ParamString) + 2 + LeftColumnCount & "),"
                                End If
                            End If
                            FuncText = FuncText.Replace(tarpTables(SheetIdx).SourceSheets(j), SheetArray(v))
                            ' A difference needs "-" between terms, so the trailing "," of this
                            ' term is overwritten.
                            If tarpTables(SheetIdx).Parameters(j).IndexOf("-") <> -1 Then Mid(FuncText, FuncText.Length, 1) = "-"
                        ElseIf ParamString = "-1" Then
                            ' The parameter name is looked up in the limit header from index 1. A
                            ' match at c sets NodeInfo column 4+LeftColumnCount+c. For example,
                            ' c=2 with LeftColumnCount 3 gives column 9.
                            For c = 1 To UBound(LimitArray)
                                If [ParamArray](v) = LimitArray(c) Then
                                    ParamString = (4 + LeftColumnCount + c).ToString : Exit For
                                End If
                            Next
                            ' With no matching limit header, FuncText is emptied.
                            If ParamString = "-1" Then
                                FuncText = ""
                            Else
                                If CInt(XLBook.Application.Version) >= 12 Then
                                    ' The node is matched in NodeInfo column 3 from row 2. The
                                    ' limit cell is returned, with "" for an unknown node or a
                                    ' blank limit.
                                    FuncText = FuncText & "IF(ISERROR(MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)),""""," &
                                        "IF(ISBLANK(INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0))),""""," &
                                        "INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)))),"
                                Else
                                    FuncText = FuncText & "IF(ISERROR(MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "65536" & ColChar & "3,0)),""""," &
                                        "IF(ISBLANK(INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "65536" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "65536" & ColChar & "3,0))),""""," &
                                        "INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "65536" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "65536" & ColChar & "3,0)))),"
                                End If
                                ' A limit term inside a difference column is joined to the next
                                ' term with "-", just like a value term.
                                If tarpTables(SheetIdx).Parameters(j).IndexOf("-") <> -1 Then Mid(FuncText, FuncText.Length, 1) = "-"
                            End If
                        ElseIf ParamString = "-2" Then
                            ' The value is the node's row over the last-cycle columns, paired with
                            ' the same columns of header row 2. Both are read through INDIRECT in
                            ' R1C1 style. The MATCH range starts at row 1, so the position found
                            ' equals the sheet row number. Cycle bounds come from tarpDataSets, so
                            ' this column type needs its sheet in that collection.
                            FuncText = "=FINDTIMETOHIGHORLOWLIMIT(INDIRECT(""'" & SheetString & "'!R"" & MATCH(" & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "1" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "431072" & ColChar & LeftColumnCount + 1 & ",0) & ""C" & tarpDataSets(SheetString).LastCycleStartFiltered + LeftColumnCount + 2 &
                                ":R"" & MATCH(" & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "1" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "431072" & ColChar & LeftColumnCount + 1 & ",0) & ""C" & tarpDataSets(SheetString).LastCycleEndFiltered + LeftColumnCount + 2 &
                                """, FALSE),INDIRECT(""'" & SheetString & "'!R2C" & tarpDataSets(SheetString).LastCycleStartFiltered + LeftColumnCount + 2 & ":R2C" & tarpDataSets(SheetString).LastCycleEndFiltered + LeftColumnCount + 2 & """,FALSE),"
                            ' The parameter carries two limit names: the text after the first
                            ' space up to "|", and the text after "|". For example, "TimeTo
                            ' Hot|Cold" gives TempString2 "Hot" and TempString "Cold".
                            TempString = [ParamArray](v)
                            TempString = TempString.Substring(TempString.IndexOf("|") + 1).Trim
                            TempString2 = [ParamArray](v)
                            TempString2 = TempString2.Substring(TempString2.IndexOf(" ") + 1).Trim
                            TempString2 = TempString2.Substring(0, TempString2.IndexOf("|"))
                            SheetString = "NodeInfo"
                            ' The first limit name picks the NodeInfo column that becomes the
                            ' function's third argument.
                            For c = 1 To UBound(LimitArray)
                                If TempString2 = LimitArray(c) Then
                                    ParamString = (4 + LeftColumnCount + c).ToString : Exit For
                                End If
                            Next
                            ' ParamString still holding "-2" means no header field matched the
                            ' first name. The formula is then dropped and the column stays blank.
                            If ParamString = "-2" Then
                                FuncText = ""
                            Else
                                If CInt(XLBook.Application.Version) >= 12 Then
                                    FuncText = FuncText & "IF(ISERROR(MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)),""""," &
                                        "IF(ISBLANK(INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0))),""""," &
                                        "INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)))),"
                                Else
                                    SheetString = SheetString
                                End If
                            End If
                            ' "-2" is restored as a sentinel before the second search, so a failed
                            ' second match can be told apart from the column found by the first.
                            ParamString = "-2"
                            For c = 1 To UBound(LimitArray)
                                If TempString = LimitArray(c) Then
                                    ParamString = (4 + LeftColumnCount + c).ToString : Exit For
                                End If
                            Next
                            ' Both limits are required. If either name is missing from the limit
                            ' header, the whole time formula is dropped.
                            If ParamString = "-2" Or FuncText = "" Then
                                FuncText = ""
                            Else
                                If CInt(XLBook.Application.Version) >= 12 Then
                                    ' The second limit term ends with one more ")" to close the
                                    ' function call. The ")" written after the loop then replaces
                                    ' that same character and leaves it unchanged.
                                    FuncText = FuncText & "IF(ISERROR(MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)),""""," &
                                        "IF(ISBLANK(INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0))),""""," &
                                        "INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)))))"
                                Else
                                    SheetString = SheetString
                                End If
                            End If
                        ElseIf ParamString = "-3" Or ParamString = "-4" Or ParamString = "-5" Or ParamString = "-6" Then
                            ' All four time codes start from FINDTIMETOHIGHLIMIT. The name is
                            ' swapped by code after the limit term is added. As with -2, cycle
                            ' bounds are read from tarpDataSets.
                            FuncText = "=FINDTIMETOHIGHLIMIT(INDIRECT(""'" & SheetString & "'!R"" & MATCH(" & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "1" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "431072" & ColChar & LeftColumnCount + 1 & ",0) & ""C" & tarpDataSets(SheetString).LastCycleStartFiltered + LeftColumnCount + 2 &
                                ":R"" & MATCH(" & SearchForLimit & ",'" & SheetString & "'!" & RowChar & "1" & ColChar & LeftColumnCount + 1 & ":" & RowChar & "431072" & ColChar & LeftColumnCount + 1 & ",0) & ""C" & tarpDataSets(SheetString).LastCycleEndFiltered + LeftColumnCount + 2 &
                                """, FALSE),INDIRECT(""'" & SheetString & "'!R2C" & tarpDataSets(SheetString).LastCycleStartFiltered + LeftColumnCount + 2 & ":R2C" & tarpDataSets(SheetString).LastCycleEndFiltered + LeftColumnCount + 2 & """,FALSE),"
                            ' The limit name is everything after the first space, trimmed. For
                            ' example, "TimeToHigh Hot" gives "Hot".
                            TempString = [ParamArray](v)
                            TempString = TempString.Substring(TempString.IndexOf(" ") + 1).Trim
                            SheetString = "NodeInfo"
                            ' The code is saved here because ParamString is overwritten with the
                            ' limit column in the loop below.
                            FuzzyMatch2 = ParamString
                            For c = 0 To UBound(LimitArray)
                                If TempString = LimitArray(c) Then
                                    ParamString = (4 + LeftColumnCount + c).ToString : Exit For
                                End If
                            Next
                            ' ParamString still equal to the saved code means no limit column
                            ' matched, so the formula is emptied and the column stays blank.
                            If ParamString = FuzzyMatch2 Then
                                FuncText = ""
                            Else
                                If CInt(XLBook.Application.Version) >= 12 Then
                                    FuncText = FuncText & "IF(ISERROR(MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)),""""," &
                                        "IF(ISBLANK(INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0))),""""," &
                                        "INDEX('" & SheetString & "'!" & RowChar & "2" & ColChar & ParamString & ":" & RowChar & "431072" & ColChar & ParamString & ",MATCH(" & fuzzymatch & ",'" & SheetString & "'!" & RowChar & "2" & ColChar & "3:" & RowChar & "431072" & ColChar & "3,0)))),"
                                Else
                                    SheetString = SheetString
                                End If
                            End If
                            ' Unlike the -2 case, the single limit term ends with ",". The ")"
                            ' written after the loop turns that into the closing parenthesis of
                            ' the function call.
                            Select Case FuzzyMatch2
                                Case "-3"
                                Case "-4" : FuncText = FuncText.Replace("FINDTIMETOHIGHLIMIT", "FINDTIMETOLOWLIMIT")
                                Case "-5" : FuncText = FuncText.Replace("FINDTIMETOHIGHLIMIT", "FINDTIMEABOVELIMIT")
                                Case "-6" : FuncText = FuncText.Replace("FINDTIMETOHIGHLIMIT", "FINDTIMEBELOWLIMIT")
                            End Select
                        End If
                    Next
                    ' Replaces the last separator with ")" to close =MIN(, =MAX( or =(. A formula
                    ' emptied for a missing limit leaves the column blank.
                    If FuncText <> "" Then Mid(FuncText, FuncText.Length, 1) = ")"
                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Simple Lookup Formula"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    ' FormulaR1C1 keeps RC1/RC2 and R2C relative, so the FillDown at the end of
                    ' this column gives each row its own node.
                    .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormulaR1C1 = FuncText
                    ' The number format is set on row 4 only. The FillDown at the end of the
                    ' column copies it to the other node rows.
                    .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).numberformat = tarpTables(SheetIdx).NumericFormat
                    ' HaveHeater is reset for each column, so the global conditions depend only on
                    ' this column's own data set.
                    HaveHeater = False

                    ' Units go in row 3 only for plain datasets that are not NodeInfo or "X - Y"
                    ' columns. They are taken from SheetArray(0), which for a Min(...) list is the
                    ' first sheet named. Only "T" sets HaveHeater, which is what allows the global
                    ' conditional formats.
                    If SheetType = 0 AndAlso tarpTables(SheetIdx).SourceSheets(j) <> "NodeInfo" And (Not (tarpTables(SheetIdx).SourceSheets(j) Like "* - *")) Then
                        'add units at bottom
                        Dim oTempDataSet As tarpDataSetCollection.tarpDataSet
                        Dim strUnits As String

                        oTempDataSet = tarpDataSets(SheetArray(0))
                        ' The first argument of ConversionUnits differs by group: 1 for T and DT,
                        ' 2 for the Q family, 4 and 3 for G, and 5 for C. Rate units add the time
                        ' unit (0) after a "/".
                        Select Case tarpDataSets(SheetArray(0)).SourceParameter
                            Case "T", "DT"
                                strUnits = oTempDataSet.ConversionUnits(1, oTempDataSet.ConvertParam1To)
                                If tarpDataSets(SheetArray(0)).SourceParameter = "T" Then HaveHeater = True
                            Case "DT/DT" : strUnits = oTempDataSet.ConversionUnits(1, oTempDataSet.ConvertParam1To) & "/" & oTempDataSet.ConversionUnits(0, oTempDataSet.ConvertTimeTo)
                            Case "Q", "QS", "QA", "QE", "QI", "QR", "DQ"
                                strUnits = oTempDataSet.ConversionUnits(2, oTempDataSet.ConvertParam1To)
                            Case "DQ/DT"
                                strUnits = oTempDataSet.ConversionUnits(2, oTempDataSet.ConvertParam1To) & "/" & oTempDataSet.ConversionUnits(0, oTempDataSet.ConvertTimeTo)
                            ' The doubled quote in the literal makes this case match a
                            ' two-character parameter: Q followed by a double-quote mark.
                            Case "Q""" : strUnits = oTempDataSet.ConversionUnits(2, oTempDataSet.ConvertParam1To) & "/" & oTempDataSet.ConversionUnits(3, oTempDataSet.ConvertParam2To)
                            Case "G" : strUnits = oTempDataSet.ConversionUnits(4, oTempDataSet.ConvertParam1To) & " or " & oTempDataSet.ConversionUnits(3, oTempDataSet.ConvertParam2To) 'Show both units on fluid nodes
                            Case "C" : strUnits = oTempDataSet.ConversionUnits(5, oTempDataSet.ConvertParam1To)
                        End Select
                        oTempDataSet = Nothing
                        ' Time parameters show time units, whatever the quantity.
                        If tarpTables(SheetIdx).Parameters(j) Like "Time*" Then strUnits = tarpDataSets(SheetArray(0)).ConversionUnits(0, tarpDataSets(SheetArray(0)).ConvertTimeTo)
                        ' The units go in row 3 in brackets, in small italics, under the sheet and
                        ' parameter labels of rows 1–2.
                        .Cells(3 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset) = "[" & strUnits & "]"
                        .Cells(3 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).font.italic = True
                        .Cells(3 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).font.size = 8
                    End If


                    ' Clearing first means the conditions added below are numbered from 1. Each
                    ' is formatted as the last one added, so a blank condition between two set
                    ' ones is skipped.
                    .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Delete()

                    CheckSheet = False
                    ' A column has up to three local conditions, read from index j of Conditional1
                    ' to Conditional3. The three arrays are aligned with Parameters.
                    For ConditionalNumber = 1 To 3
                        Select Case ConditionalNumber
                            Case 1 : ConditionalFormat = tarpTables(SheetIdx).Conditional1(j)
                            Case 2 : ConditionalFormat = tarpTables(SheetIdx).Conditional2(j)
                            Case 3 : ConditionalFormat = tarpTables(SheetIdx).Conditional3(j)
                        End Select
                        ' An empty entry adds no condition, so the conditions that are set still
                        ' get consecutive numbers.
                        If ConditionalFormat = "" Then
                            'skip
                        Else
                            CheckSheet = True
                            ' The full original text is kept because its first character later
                            ' picks the ±999999 fallback. ">" and ">=" both start with ">", so
                            ' both use 999999.
                            ConditionalText = ConditionalFormat
                            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Conditional Formatting " & ConditionalNumber & " for Column " & j
                            LogStream.WriteLine(d)
                            If tarpPreference.DebugTable Then MsgBox(d)
                            ' Conditional format syntax:
                            ' [>=|<=|>|<]Name+Tolerance=TextColor;BackColor, parsed right to left.
                            ' For example, ">=Tmax+2=3;6" gives operator >=, back color 6, text
                            ' color 3, tolerance 2 and header "Tmax". The ';', '=' and '+' must
                            ' all be present, or Substring(0, -1) raises.
                            If ConditionalFormat.Substring(0, 2) = ">=" Then
                                ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreaterEqual
                                ConditionalFormat = ConditionalFormat.Substring(2)
                            ElseIf ConditionalFormat.Substring(0, 2) = "<=" Then
                                ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLessEqual
                                ConditionalFormat = ConditionalFormat.Substring(2)
                            ElseIf ConditionalFormat.Substring(0, 1) = ">" Then
                                ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreater
                                ConditionalFormat = ConditionalFormat.Substring(1)
                            ElseIf ConditionalFormat.Substring(0, 1) = "<" Then
                                ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLess
                                ConditionalFormat = ConditionalFormat.Substring(1)
                            End If
                            ConditionalBackColor = ConditionalFormat.Substring(ConditionalFormat.IndexOf(";") + 1)
                            ConditionalFormat = ConditionalFormat.Substring(0, ConditionalFormat.IndexOf(";"))
                            ConditionalTextColor = ConditionalFormat.Substring(ConditionalFormat.IndexOf("=") + 1)
                            ConditionalFormat = ConditionalFormat.Substring(0, ConditionalFormat.IndexOf("="))
                            ConditionalEqualsText = ConditionalFormat.Substring(ConditionalFormat.IndexOf("+") + 1)
                            ConditionalFormat = ConditionalFormat.Substring(0, ConditionalFormat.IndexOf("+"))
                            ' A non-numeric tolerance counts as 0 and keeps the operator. A
                            ' non-zero tolerance turns the rule into Between value-tolerance and
                            ' value+tolerance.
                            If Not Common.IsNumericPlus(ConditionalEqualsText) Then
                                ConditionalEqualsText = "0"
                            ElseIf CSng(ConditionalEqualsText) <> 0 Then
                                ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlBetween
                            End If
                            ' The threshold formula finds the column whose header (row 2 with
                            ' SheetsOnTop, else row 1) equals Name, and reads that column's cell
                            ' in the same row through INDIRECT. A missing column or a blank cell
                            ' gives ±999999 instead.
                            ConditionalFormatting = "=IF(ISERROR(MATCH(""" & ConditionalFormat & """,$"
                            If tarpTables(SheetIdx).SheetsOnTop Then
                                ' $2:$2 is the whole header row, so MATCH returns the sheet column
                                ' number of the named header. That number is appended to RowChar &
                                ' ColChar and read by INDIRECT with FALSE, which means R1C1 style.
                                ConditionalFormatting = ConditionalFormatting & (2 + NewSheetOffset).ToString & ":$" & (2 + NewSheetOffset).ToString & ",0)),"
                            Else
                                ConditionalFormatting = ConditionalFormatting & (1 + NewSheetOffset).ToString & ":$" & (1 + NewSheetOffset).ToString & ",0)),"
                            End If

                            ConditionalFormatting = ConditionalFormatting & IIf(ConditionalText.Substring(0, 1) = ">", "999999,", "-999999,")

                            ConditionalFormatting = ConditionalFormatting & "IF(INDIRECT(""" & RowChar & ColChar & """ & MATCH(""" & ConditionalFormat & """,$"
                            If tarpTables(SheetIdx).SheetsOnTop Then
                                ConditionalFormatting = ConditionalFormatting & (2 + NewSheetOffset).ToString & ":$" & (2 + NewSheetOffset).ToString & ",0),FALSE)="""","
                            Else
                                ConditionalFormatting = ConditionalFormatting & (1 + NewSheetOffset).ToString & ":$" & (1 + NewSheetOffset).ToString & ",0),FALSE)="""","
                            End If
                            ConditionalFormatting = ConditionalFormatting & IIf(ConditionalText.Substring(0, 1) = ">", "999999,", "-999999,")
                            ConditionalFormatting = ConditionalFormatting & "INDIRECT(""" & RowChar & ColChar & """ & MATCH(""" & ConditionalFormat & """,$"
                            If tarpTables(SheetIdx).SheetsOnTop Then
                                ConditionalFormatting = ConditionalFormatting & (2 + NewSheetOffset).ToString & ":$" & (2 + NewSheetOffset).ToString & ",0),FALSE)))"
                            Else
                                ConditionalFormatting = ConditionalFormatting & (1 + NewSheetOffset).ToString & ":$" & (1 + NewSheetOffset).ToString & ",0),FALSE)))"
                            End If

                            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Assigning Conditional Formatting Formulas"
                            LogStream.WriteLine(d)
                            If tarpPreference.DebugTable Then MsgBox(d)
                            ' A Between rule needs two bounds: the threshold minus the tolerance
                            ' and the threshold plus the tolerance. For example, a threshold of
                            ' 100 with tolerance 2 highlights values from 98 to 102.
                            If ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlBetween Then
                                .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlCellValue, ConditionalOperator, ConditionalFormatting & "-" & ConditionalEqualsText, ConditionalFormatting & "+" & ConditionalEqualsText)
                            Else
                                .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlCellValue, ConditionalOperator, ConditionalFormatting)
                            End If
                            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Assigning Conditional Formatting Formats"
                            LogStream.WriteLine(d)
                            If tarpPreference.DebugTable Then MsgBox(d)
                            With .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions(.Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Count)
                                ' Colors are Excel palette indexes, read from the format text
                                ' through Int.
                                .interior.colorindex = Int(ConditionalBackColor)
                                .font.bold = tarpTables(SheetIdx).ConditionalsAreBold
                                .font.colorindex = Int(ConditionalTextColor)
                            End With
                        End If
                    Next

#Region "Global Conditional Formats:  Only in the case that there are no local conditional formats is the global used"
                    'global Conditional Formats:  only used if there are no conditional formats defined!
                    If HaveHeater And Not CheckSheet Then
                        ' The eight global conditions belong to the table, not to a column. Every
                        ' column that qualifies gets the same set.
                        For ConditionalNumber = 1 To 8
                            Select Case ConditionalNumber
                                Case 1 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional1
                                Case 2 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional2
                                Case 3 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional3
                                Case 4 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional4
                                Case 5 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional5
                                Case 6 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional6
                                Case 7 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional7
                                Case 8 : ConditionalFormat = tarpTables(SheetIdx).GlobalConditional8
                            End Select
                            If ConditionalFormat = "" Then
                                'skip
                            Else
                                d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Global Conditional Formatting " & ConditionalNumber & " for Column " & j
                                LogStream.WriteLine(d)
                                If tarpPreference.DebugTable Then MsgBox(d)
                                ' Global rules set ConditionalText to the operator alone. Only its
                                ' first character is read when the fallback sign is chosen.
                                If ConditionalFormat.Substring(0, 2) = ">=" Then
                                    ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreaterEqual
                                    ConditionalFormat = ConditionalFormat.Substring(2)
                                    ConditionalText = ">="
                                ElseIf ConditionalFormat.Substring(0, 2) = "<=" Then
                                    ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLessEqual
                                    ConditionalFormat = ConditionalFormat.Substring(2)
                                    ConditionalText = "<="
                                ElseIf ConditionalFormat.Substring(0, 1) = ">" Then
                                    ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreater
                                    ConditionalFormat = ConditionalFormat.Substring(1)
                                    ConditionalText = ">"
                                ElseIf ConditionalFormat.Substring(0, 1) = "<" Then
                                    ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLess
                                    ConditionalFormat = ConditionalFormat.Substring(1)
                                    ConditionalText = "<"
                                End If
                                ConditionalBackColor = ConditionalFormat.Substring(ConditionalFormat.IndexOf(";") + 1)
                                ConditionalFormat = ConditionalFormat.Substring(0, ConditionalFormat.IndexOf(";"))
                                ConditionalTextColor = ConditionalFormat.Substring(ConditionalFormat.IndexOf("=") + 1)
                                ConditionalFormat = ConditionalFormat.Substring(0, ConditionalFormat.IndexOf("="))
                                ConditionalEqualsText = ConditionalFormat.Substring(ConditionalFormat.IndexOf("+") + 1)
                                ConditionalFormat = ConditionalFormat.Substring(0, ConditionalFormat.IndexOf("+"))
                                If Not Common.IsNumericPlus(ConditionalEqualsText) Then
                                    ConditionalEqualsText = "0"
                                ElseIf CSng(ConditionalEqualsText) <> 0 Then
                                    ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlBetween
                                End If
                                ConditionalFormatting = "=IF(ISERROR(MATCH(""" & ConditionalFormat & """,$"
                                If tarpTables(SheetIdx).SheetsOnTop Then
                                    ConditionalFormatting = ConditionalFormatting & (2 + NewSheetOffset).ToString & ":$" & (2 + NewSheetOffset).ToString & ",0)),"
                                Else
                                    ConditionalFormatting = ConditionalFormatting & (1 + NewSheetOffset).ToString & ":$" & (1 + NewSheetOffset).ToString & ",0)),"
                                End If
                                ' For ">" rules the fallback 999999 cannot be exceeded, and for
                                ' "<" rules -999999 cannot be undercut, so a missing limit never
                                ' highlights.
                                ConditionalFormatting = ConditionalFormatting & IIf(ConditionalText.Substring(0, 1) = ">", "999999,", "-999999,")
                                ConditionalFormatting = ConditionalFormatting & "IF(INDIRECT(""" & RowChar & ColChar & """ & MATCH(""" & ConditionalFormat & """,$"
                                If tarpTables(SheetIdx).SheetsOnTop Then
                                    ConditionalFormatting = ConditionalFormatting & (2 + NewSheetOffset).ToString & ":$" & (2 + NewSheetOffset).ToString & ",0),FALSE)="""","
                                Else
                                    ConditionalFormatting = ConditionalFormatting & (1 + NewSheetOffset).ToString & ":$" & (1 + NewSheetOffset).ToString & ",0),FALSE)="""","
                                End If
                                ConditionalFormatting = ConditionalFormatting & IIf(ConditionalText.Substring(0, 1) = ">", "999999,", "-999999,")
                                ConditionalFormatting = ConditionalFormatting & "INDIRECT(""" & RowChar & ColChar & """ & MATCH(""" & ConditionalFormat & """,$"
                                If tarpTables(SheetIdx).SheetsOnTop Then
                                    ConditionalFormatting = ConditionalFormatting & (2 + NewSheetOffset).ToString & ":$" & (2 + NewSheetOffset).ToString & ",0),FALSE)))"
                                Else
                                    ConditionalFormatting = ConditionalFormatting & (1 + NewSheetOffset).ToString & ":$" & (1 + NewSheetOffset).ToString & ",0),FALSE)))"
                                End If

                                d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Assigning Conditional Formatting Formulas"
                                LogStream.WriteLine(d)
                                If tarpPreference.DebugTable Then MsgBox(d)
                                If ConditionalOperator = Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlBetween Then
                                    ' IgnoreGlobalConditionalForHeaterControl names one condition
                                    ' number. IgnoreGlobalConditionalForRedundant is a bit mask
                                    ' where bit n-1 selects condition n. For example, 5 selects
                                    ' conditions 1 and 3. Both look for their marker in column 1
                                    ' of the same row.
                                    If ConditionalNumber = tarpTables(SheetIdx).IgnoreGlobalConditionalForHeaterControl Then ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Htr)"",INDIRECT(""RC1"",FALSE))),0,10000)"
                                    If tarpTables(SheetIdx).IgnoreGlobalConditionalForRedundant > 0 AndAlso (tarpTables(SheetIdx).IgnoreGlobalConditionalForRedundant And Math.Pow(2, ConditionalNumber - 1)) = Math.Pow(2, ConditionalNumber - 1) Then ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Red)"",INDIRECT(""RC1"",FALSE))),0,10000)"
                                    .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlCellValue, ConditionalOperator, ConditionalFormatting & "-" & ConditionalEqualsText, ConditionalFormatting & "+" & ConditionalEqualsText)
                                Else
                                    ' For a single-bound rule the marker term moves the threshold
                                    ' away from the data: +10000 for ">" and ">=", and -10000 for
                                    ' "<" and "<=". For example, with ">" and a threshold of 100,
                                    ' a marked row is highlighted only above 10100.
                                    If ConditionalNumber = tarpTables(SheetIdx).IgnoreGlobalConditionalForHeaterControl Then
                                        'intentionally add 10000 to correct for need for equation to sort high to low
                                        Select Case ConditionalOperator
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreaterEqual : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Htr)"",INDIRECT(""RC1"",FALSE))),0,10000)"
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreater : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Htr)"",INDIRECT(""RC1"",FALSE))),0,10000)"
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLessEqual : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Htr)"",INDIRECT(""RC1"",FALSE))),0,-10000)"
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLess : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Htr)"",INDIRECT(""RC1"",FALSE))),0,-10000)"
                                        End Select
                                        ConditionalFormatting = ConditionalFormatting & "+" & ConditionalEqualsText

                                    End If
                                    If tarpTables(SheetIdx).IgnoreGlobalConditionalForRedundant > 0 AndAlso (tarpTables(SheetIdx).IgnoreGlobalConditionalForRedundant And Math.Pow(2, ConditionalNumber - 1)) = Math.Pow(2, ConditionalNumber - 1) Then
                                        'intentionally add 10000 to correct for need for equation to sort high to low
                                        Select Case ConditionalOperator
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreaterEqual : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Red)"",INDIRECT(""RC1"",FALSE))),0,10000)"
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlGreater : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Red)"",INDIRECT(""RC1"",FALSE))),0,10000)"
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLessEqual : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Red)"",INDIRECT(""RC1"",FALSE))),0,-10000)"
                                            Case Microsoft.Office.Interop.Excel.XlFormatConditionOperator.xlLess : ConditionalEqualsText = ConditionalEqualsText & "+IF(ISERROR(FIND(""(~Red)"",INDIRECT(""RC1"",FALSE))),0,-10000)"
                                        End Select

                                        ConditionalFormatting = ConditionalFormatting & "+" & ConditionalEqualsText
                                    End If
                                    .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Add(Microsoft.Office.Interop.Excel.XlFormatConditionType.xlCellValue, ConditionalOperator, ConditionalFormatting)
                                End If
                                d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Assigning Conditional Formatting Formats"
                                LogStream.WriteLine(d)
                                If tarpPreference.DebugTable Then MsgBox(d)
                                With .Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions(.Cells(4 + NewSheetOffset, CheckValue + j + 1 + NodesheetrowOffset).FormatConditions.Count)
                                    .interior.colorindex = Int(ConditionalBackColor)
                                    .font.bold = tarpTables(SheetIdx).ConditionalsAreBold
                                    .font.colorindex = Int(ConditionalTextColor)
                                End With
                            End If
                        Next
                    End If
#End Region

                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Filling Formulas.."
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    ' Copies row 4's formula, number format and conditional formats down to the
                    ' last node row. It runs after every format is added so that they are all
                    ' copied.
                    If r > 1 Then .Range(ColumnNumber & (4 + NewSheetOffset) & ":" & ColumnNumber & (3 + NewSheetOffset + r)).FillDown()

                Next

                ' Sheet+Row reshape. Each later run of columns, as wide as the first data run, is
                ' copied below the first block, r rows further down per copy. For example, with
                ' sheets A,A,B,B the width is 2, and j=3 gives (3-1) Mod 2 = 0, so B's block goes
                ' to the rows below A's. Data column j sits at j+CheckValue+2 because of the node
                ' and sheet columns.
                If NodeSheetRow Then
                    ' SheetCopyCount counts the blocks pasted below the first. Every later range
                    ' spans r*(SheetCopyCount+1) rows, from row 4 to the last stacked row.
                    Dim SheetCopyCount As Byte = 0
                    Dim FirstDataColumn As Integer, LastDataColumn As Integer
                    Dim FirstLimitColumn As Integer, LastLimitColumn As Integer
                    FirstDataColumn = -1 : LastDataColumn = 0
                    ' FirstDataColumn is the first non-NodeInfo column. LastDataColumn grows while
                    ' the sheet matches that column's sheet, which fixes the width of one block.
                    For j = 1 To tarpTables(SheetIdx).SourceSheets.GetUpperBound(0)
                        If tarpTables(SheetIdx).SourceSheets(j) <> "NodeInfo" And FirstDataColumn = -1 Then FirstDataColumn = j
                        If FirstDataColumn <> -1 AndAlso tarpTables(SheetIdx).SourceSheets(j) = tarpTables(SheetIdx).SourceSheets(FirstDataColumn) Then
                            LastDataColumn = j
                        ElseIf FirstDataColumn <> -1 AndAlso LastDataColumn <> 0 Then
                            If (j - FirstDataColumn) Mod (LastDataColumn - FirstDataColumn + 1) = 0 Then
                                ' Rows 4 to 3+r of this run are copied and pasted below the first
                                ' block. For example, with r=10 the first copy lands at row 14 and
                                ' the second at row 24.
                                .Range(.Cells(4, j + CheckValue + 2).address & ":" & .Cells(3 + r, j + (LastDataColumn - FirstDataColumn) + CheckValue + 2).address).Copy()
                                .Cells(4 + r * (SheetCopyCount + 1), FirstDataColumn + CheckValue + 2).pastespecial(Microsoft.Office.Interop.Excel.XlPasteType.xlPasteAll)
                                SheetCopyCount += 1
                            End If
                        End If
                    Next
                    ' Columns are deleted right to left so that the index of each column still to
                    ' be deleted does not shift.
                    For j = tarpTables(SheetIdx).SourceSheets.GetUpperBound(0) To LastDataColumn + 1 Step -1
                        ' Only the first block's columns remain, and it now holds every sheet's
                        ' rows stacked below each other.
                        .Columns(j + CheckValue + 2).delete()
                    Next
                    ' Limit columns are refilled over all the stacked blocks so every copy has its
                    ' limits.
                    For j = 1 To tarpTables(SheetIdx).SourceSheets.GetUpperBound(0)
                        If tarpTables(SheetIdx).SourceSheets(j) = "NodeInfo" Then
                            .Range(.Cells(4, j + CheckValue + 2).address & ":" & .Cells(3 + r * (SheetCopyCount + 1), j + CheckValue + 2).address).FillDown()
                        End If
                    Next


                    .Cells(1 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Sheet: "
                    .Cells(2 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Parameter: "
                    .Cells(2 + NewSheetOffset, CheckValue + 1).value2 = "Node/Group"
                    .Cells(2 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Sheet"
                    ' The node column is boxed over every stacked block, with thin lines between
                    ' rows and medium outer edges.
                    With .Range(.Cells(4, CheckValue + 1).address & ":" & .Cells(3 + r * (SheetCopyCount + 1), CheckValue + 1).address)
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With
                    ' Rows 2 and 3 of the node column are merged into one header cell. The sheet
                    ' column gets the same treatment below.
                    With .Range(.Cells(2, CheckValue + 1).address & ":" & .Cells(3, CheckValue + 1).address)
                        .MergeCells = True
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With
                    With .Range(.Cells(4, CheckValue + 1 + NodesheetrowOffset).address & ":" & .Cells(3 + r * (SheetCopyCount + 1), CheckValue + 1 + NodesheetrowOffset).address)
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With
                    With .Range(.Cells(2, CheckValue + 1 + NodesheetrowOffset).address & ":" & .Cells(3, CheckValue + 1 + NodesheetrowOffset).address)
                        .MergeCells = True
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With

                    ' After the deletion the data columns sit at CheckValue+2+j, so
                    ' FirstDataColumn..LastDataColumn address the one remaining block.
                    With .Range(.Cells(2, CheckValue + 1 + NodesheetrowOffset + FirstDataColumn).address & ":" & .Cells(2, CheckValue + 1 + NodesheetrowOffset + LastDataColumn).address)
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With
                    With .Range(.Cells(3, CheckValue + 1 + NodesheetrowOffset + FirstDataColumn).address & ":" & .Cells(3, CheckValue + 1 + NodesheetrowOffset + LastDataColumn).address)
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With
                    With .Range(.Cells(4, CheckValue + 1 + NodesheetrowOffset + FirstDataColumn).address & ":" & .Cells(3 + r * (SheetCopyCount + 1), CheckValue + 1 + NodesheetrowOffset + LastDataColumn).address)
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                    End With


                    ' Only the first run of NodeInfo columns is boxed, and only once a different
                    ' column follows it. Exit For stops after that run.
                    FirstLimitColumn = -1 : LastLimitColumn = 0
                    For j = 1 To tarpTables(SheetIdx).SourceSheets.GetUpperBound(0)
                        If tarpTables(SheetIdx).SourceSheets(j) = "NodeInfo" And FirstLimitColumn = -1 Then FirstLimitColumn = j
                        If FirstLimitColumn <> -1 AndAlso tarpTables(SheetIdx).SourceSheets(j) = tarpTables(SheetIdx).SourceSheets(FirstLimitColumn) Then
                            LastLimitColumn = j
                        ElseIf FirstLimitColumn <> -1 And LastLimitColumn <> 0 Then
                            With .Range(.Cells(4, FirstLimitColumn + CheckValue + 2).address & ":" & .Cells(3 + r * (SheetCopyCount + 1), LastLimitColumn + CheckValue + 2).address)
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            End With
                            With .Range(.Cells(2, FirstLimitColumn + CheckValue + 2).address & ":" & .Cells(2, LastLimitColumn + CheckValue + 2).address)
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            End With
                            With .Range(.Cells(3, FirstLimitColumn + CheckValue + 2).address & ":" & .Cells(3, LastLimitColumn + CheckValue + 2).address)
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            End With
                            Exit For
                        End If
                    Next
                    ' The sheet is selected before AutoFilter is applied to it. The filter starts
                    ' at header row 2.
                    XLBook.Worksheets(tarpTables(SheetIdx).SheetName).select()
                    ' The filter spans row 2 from column A to the last remaining data column,
                    ' CheckValue+1+NodesheetrowOffset+LastDataColumn.
                    XLBook.Worksheets(tarpTables(SheetIdx).SheetName).Range("a2:" & .Cells(2, CheckValue + 1 + NodesheetrowOffset + LastDataColumn).address).autofilter()
                    ' Deleting row 1 moves everything above up by one, including the filter and
                    ' borders set before it.
                    .Rows(1).delete()
                    ' In this layout the first two columns are centered and autofitted directly,
                    ' and the data columns are autofitted one at a time below.
                    .Columns(1).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .Columns(2).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    .Columns(1).AutoFit()
                    .Columns(2).AutoFit()
                    For j = 1 To tarpTables(SheetIdx).SourceSheets.GetUpperBound(0)
                        .Columns(j + 2).AutoFit()
                    Next
                    ' Selecting A1 leaves the new sheet showing its top-left corner.
                    .Cells(1, 1).select()
                Else
                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Table Headers"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    ' The label order follows the header rows written for each column, so the
                    ' labels sit beside the values they describe.
                    If tarpTables(SheetIdx).SheetsOnTop Then
                        .Cells(1 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Sheet: "
                        .Cells(2 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Parameter: "
                    Else
                        .Cells(1 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Parameter: "
                        .Cells(2 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Sheet: "
                    End If

                    .Cells(1 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).font.italic = True
                    .Cells(1 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    .Cells(2 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).font.italic = True
                    .Cells(2 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    ' Row 3 of the node column gets the "Node/Group" label. In data columns this
                    ' row holds the units.
                    .Cells(3 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).value2 = "Node/Group"
                    .Cells(3 + NewSheetOffset, CheckValue + 1 + NodesheetrowOffset).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    If CheckValue = 1 Then
                        ' Column CheckValue is A when descriptions are on, so the "Description"
                        ' label sits above the description formulas.
                        .Cells(3 + NewSheetOffset, CheckValue + NodesheetrowOffset).value2 = "Description"
                        .Cells(3 + NewSheetOffset, CheckValue + NodesheetrowOffset).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                    End If
                    If NewSheet Then  '"sheet+row" sheet naming not perfect but works.
                        .Cells(1, CheckValue + 1 + NodesheetrowOffset).value2 = "DynamicSheet"
                        .Cells(2, CheckValue + 1 + NodesheetrowOffset).value2 = "DynamicParameter"
                        .Cells(1, CheckValue + 1 + NodesheetrowOffset).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                        .Cells(2, CheckValue + 1 + NodesheetrowOffset).HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignRight
                    End If

                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Merging Header Cells"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    ' k marks the first column of the current run of equal row-1 headers. When
                    ' column j matches column k, j's text is cleared and k..j is merged. Otherwise
                    ' a new run starts at j. The comparison uses the displayed text of each cell.
                    k = 2 + CheckValue
                    For j = 1 To tarpTables(SheetIdx).Parameters.GetUpperBound(0)
                        ' Borders are drawn per column over the current run k..j. A wider run is
                        ' redrawn on each step, so the last step leaves one box around the whole
                        ' run.
                        If tarpTables(SheetIdx).FormatBorders Then
                            d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Formatting Borders Col:" & j
                            LogStream.WriteLine(d)
                            If tarpPreference.DebugTable Then MsgBox(d)
                            ' Borders span k..j, so a merged run gets one outer box rather than
                            ' one per column.
                            With .Range(.Cells(1 + NewSheetOffset, k + NodesheetrowOffset).address & ":" & .Cells(1 + NewSheetOffset, 1 + CheckValue + j + NodesheetrowOffset).address)
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            End With
                            ' This box runs from row 2 down to the last node row, 3+r, so it
                            ' covers labels, units and data together.
                            With .Range(.Cells(2 + NewSheetOffset, k + NodesheetrowOffset).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue + j + NodesheetrowOffset).address)
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            End With 'fill in white space
                            .Range(.Cells(2 + NewSheetOffset, k + NodesheetrowOffset).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue + j + NodesheetrowOffset).address).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            ' Only a run wider than one column gets inside vertical lines.
                            If k = 1 + CheckValue + j Then
                            Else
                                .Range(.Cells(2 + NewSheetOffset, k + NodesheetrowOffset).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue + j + NodesheetrowOffset).address).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                            End If
                            If NewSheetOffset = 3 And .Cells(1, 1 + CheckValue + j + NodesheetrowOffset).text <> "" Then
                                With .Range(.Cells(1 + NewSheetOffset, 1 + CheckValue + j + NodesheetrowOffset).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue + j + NodesheetrowOffset).address)
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                End With
                            End If
                        End If
                        'add sheets on top
                        If NewSheetOffset = 3 AndAlso .Cells(1, 1 + CheckValue + j + NodesheetrowOffset).text = "" AndAlso .Cells(4, k + NodesheetrowOffset).text = .Cells(4, 2 + j + NodesheetrowOffset).text Then
                            'remove top border
                            If k <> 1 + CheckValue + j Then
                                .Range(.Cells(4, 1 + CheckValue + j + NodesheetrowOffset).address).ClearContents()
                            End If
                            .Range(.Cells(4, k).address & ":" & .Cells(4, 1 + CheckValue + j).address).MergeCells = True
                        ElseIf NewSheetOffset = 0 AndAlso .Cells(1, k + NodesheetrowOffset).text = .Cells(1, 1 + CheckValue + j + NodesheetrowOffset).text Then
                            If k <> 1 + CheckValue + j Then
                                .Range(.Cells(1, 1 + CheckValue + j + NodesheetrowOffset).address).ClearContents()
                            End If
                            .Range(.Cells(1, k + NodesheetrowOffset).address & ":" & .Cells(1, 1 + CheckValue + j + NodesheetrowOffset).address).MergeCells = True
                        ElseIf NewSheetOffset = 3 AndAlso .Cells(1, 1 + CheckValue + j).text <> "" Then
                            'nothing...do nothing if reset for multiple nodes
                            k = 2 + CheckValue + j
                        Else
                            ' A header that differs starts a new run at this column. The next
                            ' column is compared against it.
                            k = 1 + CheckValue + j
                        End If
                    Next

                    'draw final box
                    If tarpTables(SheetIdx).FormatBorders Then
                        With .Range(.Cells(3 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset, 1 + CheckValue).address)
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        End With
                        With .Range(.Cells(3 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset, 1 + CheckValue).address)
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        End With
                        If CheckValue = 1 Then
                            .Range(.Cells(3 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset, 1 + CheckValue).address).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        End If
                        With .Range(.Cells(4 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue).address)
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        End With
                        .Range(.Cells(4 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue).address).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                        If CheckValue = 1 Then
                            .Range(.Cells(4 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset + r, 1 + CheckValue).address).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        End If
                        ' Row 3 is boxed across the full table width: the node and description
                        ' columns plus one column per parameter.
                        With .Range(.Cells(3 + NewSheetOffset, 1).address & ":" & .Cells(3 + NewSheetOffset, 1 + CheckValue + tarpTables(SheetIdx).Parameters.GetUpperBound(0)).address)
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                        End With
                    End If
                    ' Group headings become a new column A. It is inserted once, at the first
                    ' heading, and holds one merged, rotated label per group. LastRow advances
                    ' only on node rows, so headings use no rows. For example, a heading followed
                    ' by 3 nodes from row 4 labels A4:A6. Nodes before the first heading get no
                    ' label.
                    If tarpTables(SheetIdx).GroupSubHeadingsAtLeft And Not NodeSheetRow Then
                        FirstRow = 3 + NewSheetOffset + 1 : LastRow = FirstRow
                        GroupName = ""
                        For j = 1 To tarpTables(SheetIdx).NodeNos.GetUpperBound(0)
                            If tarpTables(SheetIdx).NodeNos(j) Like "[-][-][-] * [-][-][-]" Then
                                If GroupName = "" Then
                                    ' The first heading inserts the new column A. The table shifts
                                    ' one column right, and Excel adjusts the relative formula
                                    ' references.
                                    .Columns("A:A").insert(Shift:=Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftToRight)
                                Else
                                    With .Range("A" & FirstRow & ":A" & LastRow - 1)
                                        .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                                        .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                                        .WrapText = False
                                        .Orientation = 90
                                        .MergeCells = True
                                        With .Font
                                            .Name = "Arial"
                                            .FontStyle = "Regular"
                                            .Size = 10
                                            .Bold = True
                                        End With
                                        If tarpTables(SheetIdx).FormatBorders Then
                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                            .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                            ' A medium line is drawn under the group's last row
                                            ' across the full table width. For example, with
                                            ' descriptions and 5 parameters it runs from A to
                                            ' column 2+1+5 = 8 (H).
                                            l.Range("A" & LastRow - 1 & ":" & l.Cells(LastRow - 1, 2 + CheckValue + tarpTables(SheetIdx).Parameters.GetUpperBound(0) + NodesheetrowOffset).address).Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                        End If
                                        ' Substring(4, Length-8) drops "--- " and " ---". For
                                        ' example, "--- Pumps ---" (length 13) gives "Pumps".
                                        .Value2 = GroupName.Substring(4, GroupName.Length - 8).Trim()
                                    End With
                                End If
                                ' The heading starts a new group at the row where the next node
                                ' will go. The previous group's label has just been written.
                                GroupName = tarpTables(SheetIdx).NodeNos(j) : FirstRow = LastRow
                            Else
                                ' Only node entries advance LastRow, so each group spans exactly
                                ' the rows of its own nodes.
                                LastRow = LastRow + 1
                            End If
                        Next
                        ' The last group has no heading after it, so it is written here. With no
                        ' headings at all, no column is inserted.
                        If GroupName <> "" Then
                            With .Range("A" & FirstRow & ":A" & LastRow - 1)
                                .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                                .VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
                                .WrapText = False
                                .Orientation = 90
                                .MergeCells = True
                                With .Font
                                    .Name = "Arial"
                                    .FontStyle = "Regular"
                                    .Size = 10
                                    .Bold = True
                                End With
                                If tarpTables(SheetIdx).FormatBorders Then
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                End If
                                .Value2 = GroupName.Substring(4, GroupName.Length - 8).Trim()
                            End With
                            ' The column is autofitted once, after every label is written. Rotated
                            ' text then sets its width.
                            .Columns("A:A").autofit()
                        End If
                    Else
                        ' Each heading gets a full-width row inserted at 3+j. Going top-down with
                        ' j counting headings too, each insert lands at the heading's place in
                        ' NodeNos order. For example, headings at NodeNos(1) and (4) go to rows 4
                        ' and 7. Rows shifted by the insert keep their relative formulas.
                        For j = 1 To tarpTables(SheetIdx).NodeNos.GetUpperBound(0)
                            If tarpTables(SheetIdx).NodeNos(j) Like "[-][-][-] * [-][-][-]" Then
                                ' Inserting at 3+j shifts the following nodes down by one.
                                ' Headings later in NodeNos still land next to their nodes,
                                ' because j counts the earlier headings as well.
                                .Rows(3 + NewSheetOffset + j & ":" & 3 + NewSheetOffset + j).insert(Microsoft.Office.Interop.Excel.XlInsertShiftDirection.xlShiftDown)
                                .Range(.Cells(3 + NewSheetOffset + j, 1).address & ":" & .Cells(3 + NewSheetOffset + j, 1 + CheckValue + tarpTables(SheetIdx).Parameters.GetUpperBound(0) + NodesheetrowOffset).address).MergeCells = True
                                ' The heading row is merged across the table width and shows the
                                ' name without its dashes, in bold.
                                .Cells(3 + NewSheetOffset + j, 1).value2 = tarpTables(SheetIdx).NodeNos(j).Substring(4, tarpTables(SheetIdx).NodeNos(j).Length - 8).Trim()
                                .Cells(3 + NewSheetOffset + j, 1).font.bold = True
                                With .Range(.Cells(3 + NewSheetOffset + j, 1).address & ":" & .Cells(3 + NewSheetOffset + j, 1 + CheckValue + tarpTables(SheetIdx).Parameters.GetUpperBound(0) + NodesheetrowOffset).address)
                                    If tarpTables(SheetIdx).FormatBorders Then
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                        .Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight).Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlMedium
                                    End If
                                    .HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
                                End With

                            End If
                        Next
                    End If
                    ' Errors while setting up the page are ignored, so the table still completes.
                    ' Margins are in points (72 per inch, so 18 = 0.25 inch).
                    On Error Resume Next
                    'Print Properties
                    d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Setting Print Properties"
                    LogStream.WriteLine(d)
                    If tarpPreference.DebugTable Then MsgBox(d)
                    With l.PageSetup
                        .LeftMargin = 18
                        .RightMargin = 18
                        .TopMargin = 36
                        .BottomMargin = 18
                        .HeaderMargin = 18
                        .FooterMargin = 36
                        .CenterHorizontally = False
                        .CenterVertically = False
                        ' When RepeatHeaders is set, rows 4 to 5 are given as the print title rows
                        ' repeated on every page.
                        If tarpTables(SheetIdx).RepeatHeaders Then .PrintTitleRows = "$" & "4:$" & "5"
                        .CenterHeader = tarpTables(SheetIdx).SheetName
                    End With
                    ' The normal handler is back on, so a failure in the column autofit below goes
                    ' to errCreateXL.
                    On Error GoTo errCreateXL
                    ' A:IV covers the first 256 columns.
                    l.Columns("A:IV").EntireColumn.AutoFit()
                End If
            End With
        Next

        If errHandled Then MsgBox("Error adding Validation in Excel.  This has been identified for some client machines, but the root cause is undetermined.")

        d = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All Tables Created"
        LogStream.WriteLine(d)
        If tarpPreference.DebugTable Then MsgBox(d)
        ' Reached after all tables or after a cancel. The progress bar shown before the loop is
        ' hidden again.
        If FormOutput Then
            Progress.Visible = False
        End If

        ' Exit Sub keeps a successful run from falling through into the error handler.
        Exit Sub
' Reports the last checkpoint and the current table, then sets ErrorEncountered. Tables after the
' failing one are not created.
errCreateXL:
        ' The message combines the last checkpoint text, the table name at SheetIdx and the error
        ' description. The log line below repeats the same text.
        MsgBox("Error in tarpSession.CreateXLTables" & vbCrLf & "Last known checkpoint was " & d & vbCrLf & " on Table " & tarpTables(SheetIdx).SheetName & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        LogStream.WriteLine("Error in tarpSession.CreateXLTables" & vbCrLf & "Last known checkpoint was " & d & vbCrLf & " on Table " & tarpTables(SheetIdx).SheetName & vbCrLf & Err.Description & vbCrLf & "at line number " & Err.Erl)
        ' ErrorEncountered is session state set only here, on failure. It tells code outside this
        ' method that table creation stopped early.
        ErrorEncountered = True
        If FormOutput Then Progress.Visible = False

    End Sub

End Class
End Namespace
