' Builds, for each entry in tarpDynamicPlots, an Excel chart sheet and a companion
' "<SheetName>_Data" worksheet whose formulas pull time and value rows out of a source sheet the
' user names. The data sheet has an editable input grid in rows 1–6, where each of nine series
' names a source sheet, a node and a label. It also has a computed output area in rows 8–20000,
' where INDIRECT formulas find the node's row and read it across the source sheet's columns. The
' chart's series, title and axis titles are all linked to cells on that data sheet, so editing the
' input grid in Excel redraws the plot without running this code again. Progress, cancellation and
' checkpoints pass through the shared LogStream, IsRunning and the optional status controls. Any
' runtime error ends the whole run through one handler, which sets ErrorEncountered.
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports VB = Microsoft.VisualBasic

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
#Region "DynamicPlot Object"

    ''' <summary>
    ''' Handles the plots in collection order, and each plot goes through four steps: create the
    ''' chart sheet, create and fill the data sheet, then wire the chart to that sheet's cells. The
    ''' series and title formulas name the data sheet, so it has to be built before they are
    ''' assigned. The plot definitions are changed in place (a default title, SeriesData padded to
    ''' ten slots, and possibly Linetype), and callers see those changes afterwards.
    ''' </summary>
    Public Sub CreateXLDynamicPlots(ByRef XLBook As Excel.Workbook, Optional ByVal ColumnNumberHeadersIncluded As Boolean = False, Optional ByVal FormOutput As Boolean = False, _
        Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal LeftColumnCount As Integer = 3)

        ' Any runtime error, including a failing Excel COM call, jumps to ErrorHandler. There is
        ' no Resume, so the first error abandons the current plot and every plot after it.
        On Error GoTo ErrorHandler

        Dim sDebugMsg As String
        Dim tPlot As Excel.Chart
        Dim groupsperpage As Object
        Dim m, n, s As Integer
        Dim PlotCnt As Integer
        Dim charttitle As Boolean
        Dim index As Integer
        Dim OldUpperBound As Byte
        Dim xstart, xstop, ystart, ystop, t1start, t1stop As Single
        Dim scolumn, ecolumn As String
        Dim qint As Integer

        ' sDebugMsg always holds the latest checkpoint text, which ErrorHandler reports as the
        ' last point reached. LogStream has to be open before the call because every checkpoint
        ' writes to it. The DebugPlot preference also shows each checkpoint in a message box,
        ' which pauses the run until it is dismissed.
        sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Creating DynamicPlots"
        LogStream.WriteLine(sDebugMsg)
        If tarpPreference.DebugPlot Then
            MsgBox(sDebugMsg)
        End If

        '************ Only when called from Main Form ***************
        If FormOutput = True Then
            ' Status and Progress default to Nothing, so a caller that passes FormOutput = True
            ' must also pass both controls.
            Progress.Visible = True
        End If

        ' If tarpDynamicPlots is empty, the loop body never runs and only the completion
        ' checkpoint is logged.
        For PlotCnt = 0 To tarpDynamicPlots.Count - 1

            If FormOutput = True Then
                Status.Panels(0).Text = "Creating DynamicPlots (" & tarpDynamicPlots(PlotCnt).SheetName & ")"
                ' The bar shows the midpoint of the current plot's share of the work. With 4 plots
                ' and PlotCnt = 1, (1.5 / 4) * 100 = 37.5, which the Integer Value property rounds
                ' to 38, and status panel 2 then reads "38%".
                Progress.Value = ((PlotCnt + 0.5) / tarpDynamicPlots.Count) * 100
                Status.Panels(2).Text = Progress.Value.ToString & "%"
                System.Windows.Forms.Application.DoEvents()
                ' DoEvents lets the form repaint and process a cancel request, which shows up in
                ' IsRunning right after it. Exit For still runs the code after the loop, which
                ' hides the bar and logs completion; plots already built stay in the workbook.
                If Not IsRunning Then
                    If Not IsNothing(LogStream) Then
                        LogStream.WriteLine("User Cancelled operation")
                    End If
                    Exit For
                End If
            End If

            sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Sheet " & tarpDynamicPlots.Item(PlotCnt).SheetName
            LogStream.WriteLine(sDebugMsg)
            If tarpPreference.DebugPlot Then
                MsgBox(sDebugMsg)
            End If

            ' Each plot gets a new chart sheet named by SheetName. If that name is already used in
            ' XLBook, the assignment fails and control goes to ErrorHandler.
            tPlot = XLBook.Charts.Add()
            tPlot.Name = tarpDynamicPlots.Item(PlotCnt).SheetName

            sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Sheet " & tarpDynamicPlots.Item(PlotCnt).SheetName & " added"
            LogStream.WriteLine(sDebugMsg)
            If tarpPreference.DebugPlot Then
                MsgBox(sDebugMsg)
            End If

            ' charttitle is reset for every plot and is not changed anywhere else in this method;
            ' the plot-area width further down depends on it.
            charttitle = False

            xstop = -10 ^ 10
            xstart = 10 ^ 10
            ystop = -10 ^ 10
            ystart = 10 ^ 10
            t1stop = -10 ^ 10
            t1start = 10 ^ 10

            '***** Add Data Worksheet ****
            xlSheet = XLBook.Worksheets.Add()
            ' xlSheet is a class-level field, not a local, so after the call it still refers to
            ' the last data sheet created. Every series, axis-title and chart-title formula below
            ' reaches this sheet through the "_Data" suffix, so the suffix and those formulas must
            ' change together.
            xlSheet.Name = tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data"

            ' Add Chart Title
            If tarpDynamicPlots.Item(PlotCnt).Title = "" Then
                ' A blank title is replaced on the stored plot itself, so the default stays in
                ' tarpDynamicPlots. The title is then written to B6, and the chart title is later
                ' linked to that cell.
                tarpDynamicPlots.Item(PlotCnt).Title = "Dynamic Plot: " & tarpDynamicPlots.Item(PlotCnt).SheetName
            End If

            'Ensure 10 series currently if less than 10 are active
            If tarpDynamicPlots.Item(PlotCnt).SeriesData.GetUpperBound(0) < 9 Then
                ' Slots 1 to 9 are the series, and slot 0 is not read in this method. Only slots
                ' above OldUpperBound, the previous upper bound, get defaults, and existing slots
                ' keep their settings.
                OldUpperBound = tarpDynamicPlots.Item(PlotCnt).SeriesData.GetUpperBound(0)
                ' ReDim Preserve keeps the elements that already exist. When the array already has
                ' ten or more slots this branch is skipped, and the later loops run up to that
                ' larger bound.
                ReDim Preserve tarpDynamicPlots.Item(PlotCnt).SeriesData(9)
                For n = OldUpperBound + 1 To 9
                    ' Each new slot gets a fresh series object, so properties not set in this loop
                    ' keep whatever defaults that type gives them.
                    tarpDynamicPlots.Item(PlotCnt).SeriesData(n) = New tarpPlotCollection.tarpPlotSeries
                    Select Case n
                        ' Colors are stored as names, not Excel codes, and are resolved later by a
                        ' lookup in xlColors; a name missing from that table leaves Excel's own
                        ' color on the series. For example, if the old upper bound is 6, only
                        ' slots 7 to 9 are created here, and they get LightOrange, DarkPurple and
                        ' Gray40.
                        Case 1 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Black"
                        Case 2 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Red"
                        Case 3 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Blue"
                        Case 4 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Green"
                        Case 5 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Turquoise"
                        Case 6 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Pink"
                        Case 7 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "LightOrange"
                        Case 8 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "DarkPurple"
                        Case 9 : tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color = "Gray40"
                    End Select
                    ' A padded slot has an empty source and node. Unless its LabelText holds text,
                    ' its legend cell in row 13 falls back to a lone ":".
                    tarpDynamicPlots.Item(PlotCnt).SeriesData(n).SourceSheetName = ""
                    tarpDynamicPlots.Item(PlotCnt).SeriesData(n).NodeNo = ""
                Next n
            End If

            '**** Input ****
            With xlSheet.Range("A1:R1")
                .Merge()
                .Value2 = "User Input"
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .Font.Size = 14
                .Font.Italic = True
                .Font.Bold = True
                .Font.Underline = True
            End With
            ' The input grid puts the nine series in three side-by-side blocks of six columns:
            ' series 1–3 in A–F, 4–6 in G–L and 7–9 in M–R, with one series per row from 3 to 5.
            ' Each row holds the series number, the source sheet name, the node (two merged
            ' columns) and the label (two merged columns).
            xlSheet.Range("A2").Value2 = "Series"
            xlSheet.Range("B2").Value2 = "Source"
            xlSheet.Range("C2:D2").Value2 = "Node/Groups"
            xlSheet.Range("C2:D2").Merge()
            xlSheet.Range("E2:F2").Value2 = "Label"
            xlSheet.Range("E2:F2").Merge()
            xlSheet.Range("G2").Value2 = "Series"
            xlSheet.Range("H2").Value2 = "Source"
            xlSheet.Range("I2:J2").Value2 = "Node/Groups"
            xlSheet.Range("I2:J2").Merge()
            xlSheet.Range("K2:L2").Value2 = "Label"
            xlSheet.Range("K2:L2").Merge()
            xlSheet.Range("M2").Value2 = "Series"
            xlSheet.Range("N2").Value2 = "Source"
            xlSheet.Range("O2:P2").Value2 = "Node/Groups"
            xlSheet.Range("O2:P2").Merge()
            xlSheet.Range("Q2:R2").Value2 = "Label"
            xlSheet.Range("Q2:R2").Merge()

            ' LoadSheet
            xlSheet.Range("A3").Value2 = "1"
            ' Series 1 fills row 3 of the first block. The row-10 formulas read its source from B3
            ' and its node from C3, so the chart follows any later edit of these two cells.
            xlSheet.Range("B3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(1).SourceSheetName
            xlSheet.Range("C3:D3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(1).NodeNo
            xlSheet.Range("C3:D3").Merge()
            xlSheet.Range("E3:F3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(1).LabelText
            xlSheet.Range("E3:F3").Merge()
            xlSheet.Range("A4").Value2 = "2"
            xlSheet.Range("B4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(2).SourceSheetName
            xlSheet.Range("C4:D4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(2).NodeNo
            xlSheet.Range("C4:D4").Merge()
            xlSheet.Range("E4:F4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(2).LabelText
            xlSheet.Range("E4:F4").Merge()
            xlSheet.Range("A5").Value2 = "3"
            xlSheet.Range("B5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(3).SourceSheetName
            xlSheet.Range("C5:D5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(3).NodeNo
            xlSheet.Range("C5:D5").Merge()
            xlSheet.Range("E5:F5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(3).LabelText
            xlSheet.Range("E5:F5").Merge()
            xlSheet.Range("G3").Value2 = "4"
            xlSheet.Range("H3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(4).SourceSheetName
            xlSheet.Range("I3:J3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(4).NodeNo
            xlSheet.Range("I3:J3").Merge()
            xlSheet.Range("K3:L3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(4).LabelText
            xlSheet.Range("K3:L3").Merge()
            xlSheet.Range("G4").Value2 = "5"
            xlSheet.Range("H4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(5).SourceSheetName
            xlSheet.Range("I4:J4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(5).NodeNo
            xlSheet.Range("I4:J4").Merge()
            xlSheet.Range("K4:L4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(5).LabelText
            xlSheet.Range("K4:L4").Merge()
            xlSheet.Range("G5").Value2 = "6"
            xlSheet.Range("H5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(6).SourceSheetName
            xlSheet.Range("I5:J5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(6).NodeNo
            xlSheet.Range("I5:J5").Merge()
            xlSheet.Range("K5:L5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(6).LabelText
            xlSheet.Range("K5:L5").Merge()
            xlSheet.Range("M3").Value2 = "7"
            xlSheet.Range("N3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(7).SourceSheetName
            xlSheet.Range("O3:P3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(7).NodeNo
            xlSheet.Range("O3:P3").Merge()
            xlSheet.Range("Q3:R3").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(7).LabelText
            xlSheet.Range("Q3:R3").Merge()
            xlSheet.Range("M4").Value2 = "8"
            xlSheet.Range("N4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(8).SourceSheetName
            xlSheet.Range("O4:P4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(8).NodeNo
            xlSheet.Range("O4:P4").Merge()
            xlSheet.Range("Q4:R4").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(8).LabelText
            xlSheet.Range("Q4:R4").Merge()
            xlSheet.Range("M5").Value2 = "9"
            xlSheet.Range("N5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(9).SourceSheetName
            xlSheet.Range("O5:P5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(9).NodeNo
            xlSheet.Range("O5:P5").Merge()
            xlSheet.Range("Q5:R5").Value2 = tarpDynamicPlots.Item(PlotCnt).SeriesData(9).LabelText
            xlSheet.Range("Q5:R5").Merge()

            xlSheet.Range("A2:R2").Font.Bold = True
            xlSheet.Range("A2:R2").Font.Italic = True

            ' Row 6 holds the three texts the chart links to: B6 for the chart title, H6 for the X
            ' axis title and N6 for the Y axis title. The axis captions start as "Time" and
            ' "Temperature" and can be edited on the sheet.
            xlSheet.Range("A6").Value2 = "Plot Title"
            xlSheet.Range("A6").Font.Bold = True
            xlSheet.Range("A6").Font.Italic = True

            xlSheet.Range("B6:F6").Value2 = tarpDynamicPlots.Item(PlotCnt).Title
            xlSheet.Range("B6:F6").Merge()

            xlSheet.Range("G6").Value2 = "X Axis"
            xlSheet.Range("G6").Font.Bold = True
            xlSheet.Range("G6").Font.Italic = True

            xlSheet.Range("H6:L6").Value2 = "Time"
            xlSheet.Range("H6:L6").Merge()

            xlSheet.Range("M6").Value2 = "Y Axis"
            xlSheet.Range("M6").Font.Bold = True
            xlSheet.Range("M6").Font.Italic = True

            xlSheet.Range("N6:R6").Value2 = "Temperature"
            xlSheet.Range("N6:R6").Merge()

            ' Medium outer frames go around the heading row, around the whole series grid, and
            ' around each six-column block together with its row-6 caption. Thin inside lines
            ' apply only to rows 2 to 5.
            With xlSheet.Range("A1:R1")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With
            With xlSheet.Range("A2:R5")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
                .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
            End With
            With xlSheet.Range("A2:A6")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With
            With xlSheet.Range("A2:F6")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With
            With xlSheet.Range("G2:G6")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With
            With xlSheet.Range("G2:L6")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With
            With xlSheet.Range("M2:M6")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With
            With xlSheet.Range("M2:R6")
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With

            '****** Output ********
            With xlSheet.Range("A8:R8")
                ' Everything from row 8 down is formulas that this method rewrites, and it is
                ' rebuilt from the input grid each time.
                .Merge()
                .Value2 = "DATA FILL-IN BELOW - DO NOT MODIFY"
                .HorizontalAlignment = XlHAlign.xlHAlignCenter
                .Font.Size = 14
                .Font.Italic = True
                .Font.Bold = True
                .Font.Underline = True
                .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
            End With

            ' In the output area, series s uses columns 2s−1 and 2s, so series 1 is in A:B and
            ' series 9 in Q:R. This layout differs from the input grid, and the row-10 formulas
            ' translate between the two.
            With xlSheet.Range("A9:B9")
                .Value2 = "Series 1"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("C9:D9")
                .Value2 = "Series 2"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("E9:F9")
                .Value2 = "Series 3"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("G9:H9")
                .Value2 = "Series 4"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("I9:J9")
                .Value2 = "Series 5"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("K9:L9")
                .Value2 = "Series 6"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("M9:N9")
                .Value2 = "Series 7"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("O9:P9")
                .Value2 = "Series 8"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With
            With xlSheet.Range("Q9:R9")
                .Value2 = "Series 9"
                .Font.Italic = True
                .Font.Bold = True
                .Merge()
            End With

            ' New 09-13-00
            xlSheet.Range("A10").Formula = "=B3"
            ' Row 10 copies each series' source and node into its output pair: the odd column gets
            ' the sheet name and the even column the node. For series 4 the inputs are in H3 and
            ' I3, so G10 = H3 and H10 = I3.
            xlSheet.Range("B10").Formula = "=C3"
            xlSheet.Range("C10").Formula = "=B4"
            xlSheet.Range("D10").Formula = "=C4"
            xlSheet.Range("E10").Formula = "=B5"
            xlSheet.Range("F10").Formula = "=C5"
            xlSheet.Range("G10").Formula = "=H3"
            xlSheet.Range("H10").Formula = "=I3"
            xlSheet.Range("I10").Formula = "=H4"
            xlSheet.Range("J10").Formula = "=I4"
            xlSheet.Range("K10").Formula = "=H5"
            xlSheet.Range("L10").Formula = "=I5"
            xlSheet.Range("M10").Formula = "=N3"
            xlSheet.Range("N10").Formula = "=O3"
            xlSheet.Range("O10").Formula = "=N4"
            xlSheet.Range("P10").Formula = "=O4"
            xlSheet.Range("Q10").Formula = "=N5"
            xlSheet.Range("R10").Formula = "=O5"

            ' NEW CODE 01-18-2003
            xlSheet.Range("A13").Formula = "=IF(E3<>""""" & ",E3,B3 & "":"" & C3)"
            ' Row 13 holds the series name shown in the legend. It is the label when one is
            ' entered, otherwise the source and node joined by a colon; with no label, source
            ' "Run1" and node "12", A13 shows "Run1:12".
            xlSheet.Range("C13").Formula = "=IF(E4<>""""" & ",E4,B4 & "":"" & C4)"
            xlSheet.Range("E13").Formula = "=IF(E5<>""""" & ",E5,B5 & "":"" & C5)"
            xlSheet.Range("G13").Formula = "=IF(K3<>""""" & ",K3,H3 & "":"" & I3)"
            xlSheet.Range("I13").Formula = "=IF(K4<>""""" & ",K4,H4 & "":"" & I4)"
            xlSheet.Range("K13").Formula = "=IF(K5<>""""" & ",K5,H5 & "":"" & I5)"
            xlSheet.Range("M13").Formula = "=IF(Q3<>""""" & ",Q3,N3 & "":"" & O3)"
            xlSheet.Range("O13").Formula = "=IF(Q4<>""""" & ",Q4,N4 & "":"" & O4)"
            xlSheet.Range("Q13").Formula = "=IF(Q5<>""""" & ",Q5,N5 & "":"" & O5)"

            xlSheet.Range("A13:B13").Merge()
            xlSheet.Range("C13:D13").Merge()
            xlSheet.Range("E13:F13").Merge()
            xlSheet.Range("G13:H13").Merge()
            xlSheet.Range("I13:J13").Merge()
            xlSheet.Range("K13:L13").Merge()
            xlSheet.Range("M13:N13").Merge()
            xlSheet.Range("O13:P13").Merge()
            xlSheet.Range("Q13:R13").Merge()

            ' Series slots are numbered from 1, so slot 0 never gets columns. For each pair, row
            ' 11 holds two counts taken from the source's header row, row 12 holds the Node#
            ' column and the node's row, and rows 15 to 20000 hold the time and value columns. The
            ' formulas are written only when s = 1, and later series copy them, so series 1 must
            ' be processed first.
            For s = 1 To tarpDynamicPlots.Item(PlotCnt).SeriesData.GetUpperBound(0)

                ' From row 15 down, row r of the Time column reads row 2 of the source at column
                ' A11 + r − 16. With A11 = 6, row 15 reads column 5 and row 22 reads column 12. A
                ' cell that is not a number there, such as a header text, becomes #N/A, which an
                ' XY scatter chart leaves unplotted.
                xlSheet.Cells(14, 2 * s - 1).value2 = "Time"
                ' The Data cell in the same row reads the source at row B12 and the same column as
                ' its Time cell. It gives #N/A where the Time cell is an error. If B12 is
                ' "NotFound", the reference it builds is not valid, and the cell shows #REF!.
                xlSheet.Cells(14, 2 * s).value2 = "Data"

                ' A11 counts the identifier headers in row 2 of the source sheet named in A10,
                ' adding the hits for each of the eight listed header texts. INDIRECT with TRUE
                ' reads "'Sheet'!2:2" as an A1 reference. B11 takes the non-blank headers (16384
                ' columns minus the blank ones) and subtracts A11 and the Min, Avg, Max, TimeMin,
                ' TimeMax and Delta headers: 120 filled headers, 6 identifiers and 6 statistics
                ' give 108. A12 is the exact-match position of "Node#" in that row, or #N/A if it
                ' is absent.
                If s = 1 Then

                    ' Count the number of major groups being used
                    xlSheet.Cells(11, 2 * s - 1).formula = "=COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""MajorGroup"")+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2""" & _
                        ",TRUE),""MinorGroup"")+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""SubGroup"")" & _
                        "+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Sub2Group"")" & _
                        "+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Sub3Group"")" & _
                        "+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Weighting"")" & _
                        "+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Node#"")" & _
                        "+COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""SS"")"

                    ' calculate the starting colum for the data
                    xlSheet.Cells(11, 2 * s).formula = "=16384 - COUNTBLANK(INDIRECT(""'"" & A$10 & " & _
                        """'!2:2"",TRUE)) - A11 -COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Min"")" & _
                        "-COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Avg"")" & _
                        "-COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Max"")" & _
                        "-COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""TimeMin"")" & _
                        "-COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""TimeMax"")" & _
                        "-COUNTIF(INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),""Delta"")"

                    ' Find Node
                    xlSheet.Cells(12, 2 * s - 1).formula = "=MATCH(""Node#"",INDIRECT(""'"" & A$10 & ""'!2:2"",TRUE),0)"

                    'Find row with the address
                    xlSheet.Cells(12, 2 * s).formula = "=IF(NOT(ISERROR(MATCH(B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0))), MATCH(B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" &A$12 ,FALSE),0),IF(Not(ISERROR(MATCH(""  "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" &A$12 & "":R500000C"" & A$12,FALSE),0))),MATCH(""  "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0),IF(Not(ISERROR(MATCH(""    "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" &A$12,FALSE),0))),MATCH(""    "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0),IF(Not(ISERROR(MATCH(""      "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0))),MATCH(""      "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0),IF(Not(ISERROR(MATCH(""        "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0))),MATCH(""        "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0),IF(Not(ISERROR(MATCH(""          "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0))),MATCH(""          "" & B10,INDIRECT(""'"" & A$10 & " & _
                        """'!R1C"" & A$12 & "":R500000C"" & A$12,FALSE),0),""NotFound""))))))"

                    ' Time Series
                    xlSheet.Cells(15, 2 * s - 1).formula = "=IF(ISERROR(A$14),NA(),IF(ISNUMBER(INDIRECT(""'"" & A$10 & " & _
                        """'!R2C"" & A$11+ROW(B14)-15,FALSE)),INDIRECT(""'"" & A$10 & ""'!R2C"" & A$11+ROW(B14)-15,FALSE),NA()))"

                    ' Data
                    xlSheet.Cells(15, 2 * s).formula = "=IF(ISERROR(A15),NA(),INDIRECT(""'"" & A$10 & ""'!R"" & " & _
                        " B$12 & ""C"" & A$11+ROW(B14)-15,FALSE))"

                    ' B12 searches the Node# column of the source, rows 1 to 500000, for the node
                    ' in B10, using an R1C1 reference because INDIRECT is given FALSE. It tries
                    ' the bare node first, then the node preceded by 2, 4, 6, 8 and finally 10
                    ' spaces, and returns the first row found or "NotFound"; a node "12" stored as
                    ' "    12" is found on the third try. Filling rows 15 to 20000 down shifts
                    ' ROW(B14) by one per row, so the number of source columns read is limited to
                    ' 19986.
                    xlSheet.Range(xlSheet.Cells(15, 2 * s - 1).address & ":" & xlSheet.Cells(20000, 2 * s).address).fillDown()

                Else

                    ' Copy formula's across columns
                    xlSheet.Range(xlSheet.Cells(11, 1).address & ":" & xlSheet.Cells(12, 2).address).Copy()
                    ' Pasting A11:B12 and A15:B20000 into the pair for series s shifts every
                    ' relative column reference by 2(s−1) columns. As a result A$10, B10, A$11,
                    ' A$12, B$12 and A15 become that series' own cells, and the $ keeps them on
                    ' their rows. For s = 2 the pasted formulas read C10 and D10.
                    xlSheet.Cells(11, 2 * s - 1).pastespecial(XlPasteType.xlPasteAll)
                    xlSheet.Range(xlSheet.Cells(15, 1).address & ":" & xlSheet.Cells(20000, 2).address).Copy()
                    xlSheet.Cells(15, 2 * s - 1).pastespecial(XlPasteType.xlPasteAll)

                End If

                ' The column letters are used only for the borders below, and for s from 1 to 9
                ' they name the same columns 2s−1 and 2s.
                Select Case s
                    Case 1 : scolumn = "A" : ecolumn = "B"
                    Case 2 : scolumn = "C" : ecolumn = "D"
                    Case 3 : scolumn = "E" : ecolumn = "F"
                    Case 4 : scolumn = "G" : ecolumn = "H"
                    Case 5 : scolumn = "I" : ecolumn = "J"
                    Case 6 : scolumn = "K" : ecolumn = "L"
                    Case 7 : scolumn = "M" : ecolumn = "N"
                    Case 8 : scolumn = "O" : ecolumn = "P"
                    Case 9 : scolumn = "Q" : ecolumn = "R"
                End Select

                ' Each pair gets a medium frame from row 9 to 20000 with thin inside lines. Rows
                ' 9, 13 and 14 of the pair then get their own medium frames so the headers stand
                ' apart.
                With xlSheet.Range(scolumn & "9:" & ecolumn & "20000")
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlInsideVertical).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlInsideVertical).Weight = XlBorderWeight.xlThin
                    .Borders(XlBordersIndex.xlInsideHorizontal).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlInsideHorizontal).Weight = XlBorderWeight.xlThin
                End With

                With xlSheet.Range(scolumn & "9:" & ecolumn & "9")
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                End With

                With xlSheet.Range(scolumn & "13:" & ecolumn & "13")
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                End With

                With xlSheet.Range(scolumn & "14:" & ecolumn & "14")
                    .Borders(XlBordersIndex.xlEdgeLeft).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeLeft).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeTop).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeTop).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeRight).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeRight).Weight = XlBorderWeight.xlMedium
                    .Borders(XlBordersIndex.xlEdgeBottom).LineStyle = XlLineStyle.xlContinuous
                    .Borders(XlBordersIndex.xlEdgeBottom).Weight = XlBorderWeight.xlMedium
                End With
            Next s

            ' Autofit runs after all formulas are in place, so the column widths follow the
            ' computed labels and values.
            xlSheet.Columns("A:R").HorizontalAlignment = XlHAlign.xlHAlignCenter
            xlSheet.Columns("A:R").EntireColumn.AutoFit()

            ' Rows 10 to 12 hold only helper values, so they are hidden, but every output formula
            ' refers to them, so they cannot be removed or moved.
            xlSheet.Rows("10:12").entirerow.hidden = True

            With tPlot
                ' An XY scatter places each point at its numeric time value rather than at evenly
                ' spaced categories. The per-series marker settings further down can still add
                ' markers.
                .ChartType = Microsoft.Office.Interop.Excel.XlChartType.xlXYScatterLinesNoMarkers

                ' Don't change worksheet name for single worksheet plots
                If tPlot.Name.ToUpper <> tarpDynamicPlots.Item(PlotCnt).SheetName.ToUpper Then
                    .Location(XlChartLocation.xlLocationAsNewSheet, tarpDynamicPlots.Item(PlotCnt).SheetName)
                End If

                ' The deletion loop removes index 1 as many times as the starting count. Each
                ' delete shifts the remaining series down, so deleting by n would skip series and
                ' then run past the end. This clears any series Excel may have put on the new
                ' chart from the current selection.
                sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Deleting Existing Series"
                LogStream.WriteLine(sDebugMsg)
                If tarpPreference.DebugPlot Then
                    MsgBox(sDebugMsg)
                End If

                '------------- First delete all series -----------
                For n = 1 To .SeriesCollection.count
                    '------- Delete series ------------
                    .SeriesCollection(1).delete()
                Next n

                ' m advances together with n, so it always equals n. It selects both the chart
                ' series index and the output column pair, which means chart series m,
                ' SeriesData(m) and data columns 2m−1 and 2m all describe the same series.
                m = 0
                ' loop by Plot Sheet name
                For n = 1 To tarpDynamicPlots.Item(PlotCnt).SeriesData.GetUpperBound(0)

                    ' Series are added in slot order, so the new series is always the last one and
                    ' its index is m.
                    m = m + 1

                    sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Adding Series " & n
                    LogStream.WriteLine(sDebugMsg)
                    If tarpPreference.DebugPlot Then
                        MsgBox(sDebugMsg)
                    End If
                    '------------- Add new series -----------
                    .SeriesCollection.NewSeries()

                    sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Series " & n & " added"
                    LogStream.WriteLine(sDebugMsg)
                    If tarpPreference.DebugPlot Then
                        MsgBox(sDebugMsg)
                    End If

                    Select Case m
                        Case 1 : scolumn = "A" : ecolumn = "B"
                        Case 2 : scolumn = "C" : ecolumn = "D"
                        Case 3 : scolumn = "E" : ecolumn = "F"
                        Case 4 : scolumn = "G" : ecolumn = "H"
                        Case 5 : scolumn = "I" : ecolumn = "J"
                        Case 6 : scolumn = "K" : ecolumn = "L"
                        Case 7 : scolumn = "M" : ecolumn = "N"
                        Case 8 : scolumn = "O" : ecolumn = "P"
                        Case 9 : scolumn = "Q" : ecolumn = "R"
                    End Select

                    ' Inside this block, members with a leading dot such as .name and .Border act
                    ' on chart series m, while the tPlot calls below reach the same series through
                    ' FullSeriesCollection(n).
                    With .seriesCollection(m)

                        sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Series " & n & " X and Y Values defined"
                        LogStream.WriteLine(sDebugMsg)
                        If tarpPreference.DebugPlot Then
                            MsgBox(sDebugMsg)
                        End If

                        '----------- Define series X and Y values (CATEGORIES and VALUES for Bar and Column) ----------
                        .name = "='" & tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data" & "'!" & scolumn & "13"
                        ' For series 5 on a plot named P1, the name is ='P1_Data'!I13, X is
                        ' I15:I20000 and Y is J15:J20000. The sheet name is wrapped in single
                        ' quotes so names containing spaces still resolve.
                        .xvalues = "='" & tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data" & "'!" & scolumn & "15:" & scolumn & "20000"
                        .values = "='" & tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data" & "'!" & ecolumn & "15:" & ecolumn & "20000"

                        sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & n & " line properties"
                        LogStream.WriteLine(sDebugMsg)
                        If tarpPreference.DebugPlot Then
                            MsgBox(sDebugMsg)
                        End If

                        ' For Excel versions above 12, a line type ending in "density" in any case
                        ' is replaced by Solid on the stored series. The three density entries in
                        ' the shared xlLineTypes table also get new codes. That table is not reset
                        ' in this method, so the change stays for every later series and plot.
                        If ExcelVer > 12 AndAlso tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Linetype.ToLower Like "*density" Then
                            tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Linetype = "Solid"
                            For qint = 0 To xlLineTypes.GetUpperBound(0)
                                If xlLineTypes(qint, 0) = "High Density" Then
                                    xlLineTypes(qint, 1) = "-4126"
                                ElseIf xlLineTypes(qint, 0) = "Med Density" Then
                                    xlLineTypes(qint, 1) = "-4125"
                                ElseIf xlLineTypes(qint, 0) = "Low Density" Then
                                    xlLineTypes(qint, 1) = "-4124"
                                End If
                            Next qint
                            .border.Color = 255
                        End If

                        index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Linetype, xlLineTypes, CompareOptions.LongThenString, 0)
                        index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Color, xlColors, CompareOptions.LongThenString, 0)

                        ' xlColors, xlWeights and xlSymbols are two-column tables: column 0 holds
                        ' the name searched for and column 1 holds the Excel code as text, which
                        ' CInt converts. BinarySearch gives −1 for a missing name, and the
                        ' property is then left as it is. Because the search is binary, each table
                        ' has to stay ordered the way BinarySearch compares.
                        If index <> -1 Then .Border.ColorIndex = CInt(xlColors(index, 1))

                        index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Weight, xlWeights, CompareOptions.LongThenString, 0)
                        If index <> -1 Then .Border.Weight = CInt(xlWeights(index, 1))

                        ' The chart sheet is activated first because the Solid and Dashed cases
                        ' select the series and then change it through xlApp.Selection. The other
                        ' three cases set the dash style directly on the series object.
                        tPlot.Select()

                        ' Linetype has to match one of the five names exactly; any other value
                        ' leaves the dash style as Excel set it.
                        Select Case tarpDynamicPlots.Item(PlotCnt).SeriesData(n).Linetype
                            Case Is = "Solid"
                                tPlot.FullSeriesCollection(n).select()
                                xlApp.Selection.format.line.dashstyle = 1 ' SOLID LINE
                            Case Is = "Dashed"
                                tPlot.FullSeriesCollection(n).select()
                                xlApp.Selection.Format.Line.DashStyle = 4 ' Dashed
                            Case Is = "Dotted"
                                tPlot.FullSeriesCollection(n).format.line.dashstyle = 10 ' SHORT DOT
                            Case Is = "Dash-Dot"
                                tPlot.FullSeriesCollection(n).format.line.dashstyle = 8 ' SHORT DASH DOT
                            Case Is = "Dash-Dot-Dot"
                                tPlot.FullSeriesCollection(n).format.line.dashstyle = 9 ' SHORT DASH DOT DOT
                        End Select

                        ' Defines marker properties for XY Scatter charts
                        If tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerFrequency = 1 Or 1 Then

                            ' Marker style, colors, size and shadow are applied only when
                            ' MarkerType names an entry in xlSymbols; otherwise all of them stay
                            ' as Excel set them.
                            sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining Series " & n & " marker properties (1)"
                            LogStream.WriteLine(sDebugMsg)
                            If tarpPreference.DebugPlot Then
                                MsgBox(sDebugMsg)
                            End If

                            index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerType, xlSymbols, CompareOptions.LongThenString, 0)

                            If index <> -1 Then

                                ' Only available when series is tied to spreadsheet
                                .MarkerStyle = CInt(xlSymbols(index, 1))
                                ' The foreground and background colors are looked up separately,
                                ' so one can be applied while the other is skipped because its
                                ' name is missing from xlColors.
                                index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerForeColor, xlColors, CompareOptions.LongThenString, 0)
                                If index <> -1 Then .MarkerForegroundColorIndex = CInt(xlColors(index, 1))
                                index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerBackColor, xlColors, CompareOptions.LongThenString, 0)
                                If index <> -1 Then .MarkerBackgroundColorIndex = CInt(xlColors(index, 1))
                                ' MarkerSize and MarkerShadow are assigned without a lookup. Excel
                                ' accepts marker sizes from 2 to 72, and any other value raises an
                                ' error that ends the whole run.
                                .MarkerSize = tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerSize
                                .Shadow = tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerShadow
                                index = BinarySearch(tarpDynamicPlots.Item(PlotCnt).SeriesData(n).MarkerType, xlSymbols, CompareOptions.LongThenString, 0)

                                ' Only available when series is tied to spreadsheet
                                .MarkerStyle = CInt(xlSymbols(index, 1))

                            End If

                        End If

                    End With   ' PLOT.SERIES.Object

                Next n ' Series Loop

                ' Each axis title is first given plain text, then selected so that its formula can
                ' be linked to a cell on the data sheet (H6 for this axis). From then on the title
                ' shows whatever that cell holds, and xlApp.Calculate refreshes the linked text.
                With .Axes(XlAxisType.xlCategory, XlAxisGroup.xlPrimary)

                    .HasTitle = True
                    .axistitle.Characters.Text = "Time"
                    .AxisTitle.select()
                    xlApp.Selection.formula = "='" & tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data'!$H$6"
                    xlApp.Calculate()

                    .axistitle.characters.font.size = 14
                    .ticklabels.font.size = 14

                End With

                ' The value axis title is linked to N6 on the data sheet in the same way.
                With .Axes(XlAxisType.xlValue, XlAxisGroup.xlPrimary)
                    .hastitle = True
                    .axistitle.Characters.Text = "Temperature"
                    .AxisTitle.select()
                    xlApp.Selection.formula = "='" & tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data'!$N$6"
                    xlApp.Calculate()

                    .axistitle.characters.font.size = 14
                    .ticklabels.font.size = 14
                    .CrossesAt = -10000
                End With

                ' The chart title is created with the stored title and then linked to B6, which
                ' holds that same text. Top = 1 puts it at the top edge, above the legend.
                .HasTitle = True
                .ChartTitle.Characters.Text = tarpDynamicPlots.Item(PlotCnt).Title
                .ChartTitle.Characters.Font.Size = 18
                .ChartTitle.Top = 1

                .ChartTitle.Select()
                xlApp.Selection.formula = "='" & tarpDynamicPlots.Item(PlotCnt).SheetName & "_Data'!$B$6"
                xlApp.Calculate()

                sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Formatting Legend"
                LogStream.WriteLine(sDebugMsg)
                If tarpPreference.DebugPlot Then
                    MsgBox(sDebugMsg)
                End If

                '--------- Format Legend ---------
                groupsperpage = 1

                .HasLegend = True
                With .Legend
                    .Position = XlLegendPosition.xlLegendPositionTop
                    .Font.Size = 10
                    .Left = 30
                    .Width = 631

                    ' groupsperpage counts how many legend entries fit on the first row. Starting
                    ' from 1, it grows until an entry has the same Left as the first entry, which
                    ' marks the start of a second row. If all entries fit on one row, the loop
                    ' ends with the count of entries.
                    For n = 2 To .LegendEntries.Count
                        If .LegendEntries(n).Left = .LegendEntries(1).Left Then Exit For
                        groupsperpage = groupsperpage + 1
                    Next n

                    'put enough room to fit required number of titles
                    .Height = 14 * (Fix(UBound(tarpDynamicPlots.Item(PlotCnt).SeriesData) / groupsperpage) + IIf((UBound(tarpDynamicPlots.Item(PlotCnt).SeriesData) Mod groupsperpage = 0), 0, 1))

                    ' The Height set just above allows 14 points for each row, with rows =
                    ' ceiling(upper bound / groupsperpage). For 9 series and 4 per row, Fix(2.25)
                    ' = 2 plus 1 for the remainder gives 3 rows, or 42 points. The legend starts
                    ' at 22 to leave room for a non-blank title, and at 1 otherwise. After the
                    ' default title is filled in, only an all-space title gives 1.
                    .Top = IIf(Trim(tarpDynamicPlots.Item(PlotCnt).Title) <> "", 22, 1)

                End With

                '--------- Format Plot Area ---------
                sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Formatting PlotArea"
                LogStream.WriteLine(sDebugMsg)
                If tarpPreference.DebugPlot Then
                    MsgBox(sDebugMsg)
                End If
                With .PlotArea
                    .Border.Weight = XlBorderWeight.xlThin
                    .Border.LineStyle = Excel.Constants.xlAutomatic
                    .Interior.ColorIndex = Excel.Constants.xlAutomatic
                    ' The plot area starts right under the legend and ends at 442 points, so a
                    ' taller legend shrinks it: a legend Top of 22 and Height of 42 give a Top of
                    ' 64 and a Height of 378.
                    .Top = CInt(tPlot.Legend.Top + tPlot.Legend.Height)
                    .Height = 442 - .Top
                    ' charttitle is False for every plot in this method, so the width comes out as
                    ' 656.
                    .Width = IIf(charttitle, 633, 656)
                End With
            End With

            sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": DynPlot " & tarpDynamicPlots.Item(PlotCnt).SheetName & " Created"
            LogStream.WriteLine(sDebugMsg)
            If tarpPreference.DebugPlot Then
                MsgBox(sDebugMsg)
            End If

        Next PlotCnt

        ' This runs both after the last plot and after a cancel.
        If FormOutput = True Then
            Progress.Visible = False
        End If

        sDebugMsg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": All DynPlots Created"
        LogStream.WriteLine(sDebugMsg)
        If tarpPreference.DebugPlot Then
            MsgBox(sDebugMsg)
        End If

        Exit Sub  '----- This statement added 08/03/2005 to prevent accidental error condition

ErrorHandler:

        ' The message box blocks until it is dismissed, even when FormOutput is False, and the
        ' same report goes to the log.
        MsgBox("Error in tarpSession.CreateXLDynamicPlots" & vbCrLf & _
               "Last known checkpoint was " & sDebugMsg & vbCrLf & _
               " on plot " & tarpDynamicPlots.Item(PlotCnt).SheetName & vbCrLf & _
               Err.Description & vbCrLf & _
               "at line number " & Err.Erl)
        LogStream.WriteLine("Error in tarpSession.CreateXLDynamicPlots" & vbCrLf & _
               "Last known checkpoint was " & sDebugMsg & vbCrLf & _
               " on plot " & tarpDynamicPlots.Item(PlotCnt).SheetName & vbCrLf & _
               Err.Description & vbCrLf & _
               "at line number " & Err.Erl)

        ' Progress is hidden only when the form passed it in, the same condition used at the start
        ' of the method.
        If FormOutput = True Then
            Progress.Visible = False
        End If
        ' No exception reaches the caller, so this flag is how the caller learns that the run
        ' stopped early. Sheets created before the error stay in XLBook.
        ErrorEncountered = True

    End Sub
#End Region

End Class
End Namespace
