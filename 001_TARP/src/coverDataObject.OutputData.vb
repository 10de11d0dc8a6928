' Exports the current plot and heat-flow data of coverDataObject to a print preview, a printer, an
' Excel workbook or a plain text file, as chosen by OutputProperties.WhereToOutput. OutputData can
' first let coverExportOrPrint edit OutputProperties. Every target uses the same plot table: six
' header rows (Source, Show, Color, LineType, Axis, Label) above one row per X point, with an
' index column, an X column and one column per series. For printing, that table, a copy of
' BHF.HeatFlowData and two bitmaps saved in COVeRScratchDirectory are loaded into a CoverPrint,
' which inherits PrintDocument. For Excel, each table goes through a temporary comma-delimited
' file that is imported into its own sheet and then deleted.
Imports System.IO
Imports System.Drawing.Printing
Imports Microsoft.Office.Interop.Excel

Namespace TARP

Partial Public Class coverDataObject

  Public PrintDocument As CoverPrint
  Public OutputProperties As OutputDocumentProperties

  ''' <summary>
  ''' When Prompt is True, the options dialog is shown first. When it is False, whatever
  ''' OutputProperties already holds is used, so OutputProperties must be set before calling without
  ''' a prompt.
  ''' </summary>
  Public Sub OutputData(Optional ByVal Prompt As Boolean = False)

    If Prompt Then
      Dim _OutputDialog As New coverExportOrPrint(OutputProperties)
      _OutputDialog.ShowDialog()
      ' This runs after the dialog closes, whatever its result. When prompting, the sheet base
      ' name therefore always follows CurNodeOrGroup, and the Excel sheets are named Data_ and
      ' HeatMap_ followed by that value.
      OutputProperties.SheetBaseName = CurNodeOrGroup
    End If

    ' OutputToWordDoc has no branch here, so choosing it makes the call return with no output.
    Select Case OutputProperties.WhereToOutput
      Case OutputDocumentProperties.coverWhereToOutput.OutputToPreview, OutputDocumentProperties.coverWhereToOutput.OutputToPrinter
        'Adding preview document
        Dim preview As Boolean
        Dim x, y As Integer

        If OutputProperties.WhereToOutput = OutputDocumentProperties.coverWhereToOutput.OutputToPreview Then
          preview = True
        Else
          preview = False
        End If

        ' Both dialogs are created for either target, but only one is shown, depending on preview.
        Dim PPD As New PrintPreviewDialog
        Dim PD As New PrintDialog


        'Create new print object
        Dim CP As New CoverPrint()

        CP.PlotStartRow = 0 'This should have been Zero all along
        CP.HeatFlowStartRow = 0
        CP.TextToPrint = "Test of print"


        'Setup plot data
        ReDim CP.PlotData(6 + CoverPlot.Series(0).XData.GetUpperBound(0), 2 + CoverPlot.Series.GetUpperBound(0))
        ' PlotData was sized to one row per X point plus six, and one column per series plus two.
        ' x starts at -2, so x+2 is the column: column 0 holds the point index, column 1 holds the
        ' header names and X values, and each later column holds one series. y+6 is the row, and
        ' rows 0 to 5 are headers. Example: two series and ten X points (XData upper bound 9) give
        ' a 16 by 4 array, and YData(3) of series 1 lands at (9, 3).
        For x = -2 To CoverPlot.Series.GetUpperBound(0)
          For y = -6 To CoverPlot.Series(0).XData.GetUpperBound(0)
            If x = -2 Then
              If y < 0 Then CP.PlotData(y + 6, x + 2) = ""
              If y > -1 Then CP.PlotData(y + 6, x + 2) = CStr(y)
            ElseIf x = -1 Then
              If y = -6 Then CP.PlotData(y + 6, x + 2) = "Source"
              If y = -5 Then CP.PlotData(y + 6, x + 2) = "Show"
              If y = -4 Then CP.PlotData(y + 6, x + 2) = "Color"
              If y = -3 Then CP.PlotData(y + 6, x + 2) = "LineType"
              If y = -2 Then CP.PlotData(y + 6, x + 2) = "Axis"
              If y = -1 Then CP.PlotData(y + 6, x + 2) = "Label"
              ' Every series is laid against the X values of series 0, so each series' YData needs
              ' at least as many points as Series(0).XData.
              If y > -1 Then CP.PlotData(y + 6, x + 2) = CoverPlot.Series(0).XData(y)
            Else
              If y = -6 Then CP.PlotData(y + 6, x + 2) = CoverPlot.Series(x).Source
              If y = -5 Then CP.PlotData(y + 6, x + 2) = If(CoverPlot.Series(x).Visible, "Yes", "No")
              If y = -4 Then CP.PlotData(y + 6, x + 2) = CoverPlot.Series(x).LineColor
              If y = -3 Then CP.PlotData(y + 6, x + 2) = CoverPlot.Series(x).LineType
              If y = -2 Then CP.PlotData(y + 6, x + 2) = If(CoverPlot.Series(x).PlotOnSecAxis, "Sec", "Pri")
              If y = -1 Then CP.PlotData(y + 6, x + 2) = CoverPlot.Series(x).Label
              If y > -1 Then CP.PlotData(y + 6, x + 2) = CoverPlot.Series(x).YData(y)
            End If
          Next
        Next


        'Setup heat flow data

        If IsNothing(BHF.HeatFlowData) Then GoTo EndPrint
        ' This is reached only when BHF.HeatFlowData exists. The jump before it skips both images
        ' and both dialogs, so missing heat-flow data means nothing is previewed or printed. The
        ' copy keeps BHF's bounds.
        ReDim CP.HeatFlowData(BHF.HeatFlowData.GetUpperBound(0), BHF.HeatFlowData.GetUpperBound(1))
        For x = 0 To BHF.HeatFlowData.GetUpperBound(0)
          For y = 0 To BHF.HeatFlowData.GetUpperBound(1)
            CP.HeatFlowData(x, y) = BHF.HeatFlowData(x, y)
            ' Nothing cells are replaced after the copy, so this table in the print document holds
            ' a space instead of a null string.
            If IsNothing(BHF.HeatFlowData(x, y)) Then CP.HeatFlowData(x, y) = " "
          Next
        Next


        'set output font

        CP.PrinterFont = New System.Drawing.Font("Arial", 10)
        ' Landscape is set before the bitmaps are created, because their size is read from
        ' DefaultPageSettings.Bounds, which then reports the landscape width and height.
        CP.DefaultPageSettings.Landscape = True

        Dim Bitmap As New System.Drawing.Bitmap(CP.DefaultPageSettings.Bounds.Width, CP.DefaultPageSettings.Bounds.Height)
        Dim Graphic As Graphics = Graphics.FromImage(Bitmap)


        'Use current file to produce image by replotting
        CoverData.DrawPlot(Graphic)
        ' CoverPrint receives only the file path, so the bitmap can be released right after
        ' saving. The scratch file stays on disk and is overwritten by the next print or preview.
        Graphic.Dispose()

        Bitmap.Save(IO.Path.Combine(COVeRScratchDirectory, "Temp.bmp"))
        Bitmap.Dispose()
        CP.PlotImage = IO.Path.Combine(COVeRScratchDirectory, "Temp.bmp")


        'Produce Heat Map Image

        Bitmap = New System.Drawing.Bitmap(CP.DefaultPageSettings.Bounds.Width, CP.DefaultPageSettings.Bounds.Height)
        Graphic = Graphics.FromImage(Bitmap)

        ' A new bitmap starts fully transparent, so it is cleared to white before DrawLayout to
        ' give the heat-map image a solid background.
        Graphic.Clear(Color.White)


        CurrentGHM.DrawLayout(Graphic)
        Graphic.Dispose()

        Bitmap.Save(IO.Path.Combine(COVeRScratchDirectory, "Temp2.bmp"))
        Bitmap.Dispose()
        CP.HeatMapImage = IO.Path.Combine(COVeRScratchDirectory, "Temp2.bmp")

        'set data for printing
        PPD.Document = CP
        ' Both dialogs get the same document; the preview flag decides which one is shown.
        PD.Document = CP

        If preview Then
          PPD.WindowState = FormWindowState.Maximized
          If PPD.ShowDialog() = DialogResult.Cancel Then GoTo EndPrint
        Else
          If PD.ShowDialog() = DialogResult.Cancel Then GoTo EndPrint
          ' The printer chosen in the dialog is copied onto the document before Print, so the
          ' output goes to that printer.
          CP.PrinterSettings.PrinterName = PD.PrinterSettings.PrinterName
          CP.Print()
        End If


' This is the common exit of the print and preview branch: jumping here ends the Select.
EndPrint:
      Case OutputDocumentProperties.coverWhereToOutput.OutputToExcel
        Dim XLA As New Microsoft.Office.Interop.Excel.Application
        Dim XLB As Microsoft.Office.Interop.Excel.Workbook
        Dim XLS As Microsoft.Office.Interop.Excel.Worksheet
        Dim XLS2 As Microsoft.Office.Interop.Excel.Worksheet
        Dim TXTF As Common.StreamWriterPlus
        Dim FSO As New Common.FSO2
        Dim PlotDataTextFile As String
        Dim x, y As Integer

        ' Try/Finally makes Excel quit whether the export finishes or throws. An exception still
        ' reaches the caller after Quit.
        Try
        ' Alerts are off for the whole export, including the SaveAs below.
        XLA.DisplayAlerts = False

        ' Appending opens the existing workbook. Otherwise a new workbook is saved at once under
        ' ExcelFileName, replacing any file of that name without asking.
        If OutputProperties.AppendToExisting Then
          XLB = XLA.Workbooks.Open(OutputProperties.ExcelFileName)
        Else
          XLB = XLA.Workbooks.Add
          XLB.SaveAs(OutputProperties.ExcelFileName)
        End If

        ' The temporary CSV sits beside the workbook and takes the workbook's base name, so
        ' run.xlsx gives run.csv_TARP in the same folder. Both sheets reuse this one path in turn.
        PlotDataTextFile = FSO.GetParentFolderName(OutputProperties.ExcelFileName) & "\" & _
          FSO.GetBaseName(OutputProperties.ExcelFileName) & ".csv_TARP"

        If OutputProperties.OutputPlotData Then
          XLS = XLB.Worksheets.Add()
          ' Excel rejects a sheet name that is already in the workbook or that breaks its naming
          ' rules. The assignment then throws, and Finally quits Excel.
          XLS.Name = "Data_" & OutputProperties.SheetBaseName

          'Write comma delimited file
          TXTF = New Common.StreamWriterPlus(PlotDataTextFile, False)
          Dim lin As String
          ' This builds the same table as PlotData, one line per row. Each field is added with a
          ' leading comma, and Substring(1) drops the first one, so the index field stays empty on
          ' header rows. Example: the Source row builds ,,Source,srcA,srcB and writes
          ' ,Source,srcA,srcB.
          For y = -6 To CoverPlot.Series(0).XData.GetUpperBound(0)
            lin = ""
            For x = -2 To CoverPlot.Series.GetUpperBound(0)
              If x = -2 Then
                If y < 0 Then lin = lin & ","
                If y > -1 Then lin = lin & "," & y
              ElseIf x = -1 Then
                If y = -6 Then lin = lin & ",Source"
                If y = -5 Then lin = lin & ",Show"
                If y = -4 Then lin = lin & ",Color"
                If y = -3 Then lin = lin & ",LineType"
                If y = -2 Then lin = lin & ",Axis"
                If y = -1 Then lin = lin & ",Label"
                If y > -1 Then lin = lin & "," & CoverPlot.Series(0).XData(y)
              Else
                If y = -6 Then lin = lin & "," & CoverPlot.Series(x).Source
                If y = -5 Then lin = lin & "," & If(CoverPlot.Series(x).Visible, "Yes", "No")
                If y = -4 Then lin = lin & "," & CoverPlot.Series(x).LineColor
                If y = -3 Then lin = lin & "," & CoverPlot.Series(x).LineType
                If y = -2 Then lin = lin & "," & If(CoverPlot.Series(x).PlotOnSecAxis, "Sec", "Pri")
                If y = -1 Then lin = lin & "," & CoverPlot.Series(x).Label
                If y > -1 Then lin = lin & "," & CoverPlot.Series(x).YData(y)
              End If
            Next
            TXTF.WriteLine(lin.Substring(1))
          Next
          TXTF.Close()
          TXTF = Nothing

          ' The CSV is imported as a comma-delimited query table at A1. The refresh runs in the
          ' foreground, so the cells are filled before the next line runs.
          With XLS.QueryTables.Add("TEXT;" & PlotDataTextFile, XLS.Cells(1, 1))
            .Name = "Data1"
            .FieldNames = True
            .RowNumbers = False
            .FillAdjacentFormulas = False
            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .RefreshStyle = XlCellInsertionMode.xlOverwriteCells
            .SavePassword = False
            .SaveData = True
            .AdjustColumnWidth = False
            .RefreshPeriod = 0
            .TextFilePromptOnRefresh = False
            .TextFilePlatform = XlPlatform.xlWindows
            .TextFileStartRow = 1
            .TextFileParseType = XlTextParsingType.xlDelimited
            .TextFileTextQualifier = XlTextQualifier.xlTextQualifierDoubleQuote
            .TextFileConsecutiveDelimiter = False
            .TextFileTabDelimiter = False
            .TextFileSemicolonDelimiter = False
            .TextFileCommaDelimiter = True
            .TextFileSpaceDelimiter = False
            .Refresh(BackgroundQuery:=False)
          End With
          ' Deleting the query table leaves the imported values as plain cells, so the file can
          ' then be removed without emptying the sheet.
          XLS.QueryTables.Item(1).Delete()
          Kill(PlotDataTextFile)
        End If

        'Output the heat flow data
        If OutputProperties.OutputHeatFlows Then

          XLS2 = XLB.Worksheets.Add()
          XLS2.Name = "HeatMap_" & OutputProperties.SheetBaseName

          ' The same temporary path is rewritten from scratch, because append is False.
          TXTF = New Common.StreamWriterPlus(PlotDataTextFile, False)

          ' Without heat-flow data the file stays empty but is still imported, which gives a blank
          ' HeatMap_ sheet.
          If Not IsNothing(BHF.HeatFlowData) Then

            Dim lin As String
            For x = 0 To BHF.HeatFlowData.GetUpperBound(0)
              ' Columns 0 to 2 of each heat-flow row are left out and each line starts at column
              ' 3, so HeatFlowData needs at least four columns.
              lin = BHF.HeatFlowData(x, 3)
              For y = 4 To BHF.HeatFlowData.GetUpperBound(1)
                lin = lin & "," & BHF.HeatFlowData(x, y)
              Next
              TXTF.WriteLine(lin)
            Next
          End If

          TXTF.Close()
          TXTF = Nothing

          With XLS2.QueryTables.Add("TEXT;" & PlotDataTextFile, XLS2.Cells(1, 1))
            .Name = "Data1"
            .FieldNames = True
            .RowNumbers = False
            .FillAdjacentFormulas = False
            .PreserveFormatting = True
            .RefreshOnFileOpen = False
            .RefreshStyle = XlCellInsertionMode.xlOverwriteCells
            .SavePassword = False
            .SaveData = True
            .AdjustColumnWidth = False
            .RefreshPeriod = 0
            .TextFilePromptOnRefresh = False
            .TextFilePlatform = XlPlatform.xlWindows
            .TextFileStartRow = 1
            .TextFileParseType = XlTextParsingType.xlDelimited
            .TextFileTextQualifier = XlTextQualifier.xlTextQualifierDoubleQuote
            .TextFileConsecutiveDelimiter = False
            .TextFileTabDelimiter = False
            .TextFileSemicolonDelimiter = False
            .TextFileCommaDelimiter = True
            .TextFileSpaceDelimiter = False
            .Refresh(BackgroundQuery:=False)
          End With
          XLS2.QueryTables.Item(1).Delete()
          Kill(PlotDataTextFile)
        End If

        XLS = Nothing
        XLS2 = Nothing

        ' Save writes back to the workbook that was opened or created above, under ExcelFileName.
        XLB.Save()
        XLB.Close()
        XLB = Nothing

        Finally
        XLA.Quit()
        XLA = Nothing
        End Try


        '**************************************************************************************************************
      Case OutputDocumentProperties.coverWhereToOutput.OutputToTextFile

        'These data are just for the current surface and current time

        Dim TXTF As New Common.StreamWriterPlus(OutputProperties.TextFileName, False)
        Dim x, y As Integer
        Dim lin As String

        ' The writer was opened with append False, so the file is truncated or created even when
        ' neither section below is selected.
        If OutputProperties.OutputPlotData Then
          TXTF.WriteLine("PLOT DATA -------------------------------------------------------------")
          ' These lines match the Excel CSV, placed under the PLOT DATA marker line.
          For y = -6 To CoverPlot.Series(0).XData.GetUpperBound(0)
            lin = ""
            For x = -2 To CoverPlot.Series.GetUpperBound(0)
              If x = -2 Then
                If y < 0 Then lin = lin & ","
                If y > -1 Then lin = lin & "," & y
              ElseIf x = -1 Then
                If y = -6 Then lin = lin & ",Source"
                If y = -5 Then lin = lin & ",Show"
                If y = -4 Then lin = lin & ",Color"
                If y = -3 Then lin = lin & ",LineType"
                If y = -2 Then lin = lin & ",Axis"
                If y = -1 Then lin = lin & ",Label"
                If y > -1 Then lin = lin & "," & CoverPlot.Series(0).XData(y)
              Else
                If y = -6 Then lin = lin & "," & CoverPlot.Series(x).Source
                If y = -5 Then lin = lin & "," & If(CoverPlot.Series(x).Visible, "Yes", "No")
                If y = -4 Then lin = lin & "," & CoverPlot.Series(x).LineColor
                If y = -3 Then lin = lin & "," & CoverPlot.Series(x).LineType
                If y = -2 Then lin = lin & "," & If(CoverPlot.Series(x).PlotOnSecAxis, "Sec", "Pri")
                If y = -1 Then lin = lin & "," & CoverPlot.Series(x).Label
                If y > -1 Then lin = lin & "," & CoverPlot.Series(x).YData(y)
              End If
            Next
            TXTF.WriteLine(lin.Substring(1))
          Next
        End If

        If OutputProperties.OutputHeatFlows Then
          TXTF.WriteLine("HEAT FLOW DATA --------------------------------------------------------")
          If Not IsNothing(BHF.HeatFlowData) Then
            For x = 0 To BHF.HeatFlowData.GetUpperBound(0)
              ' As in the Excel export, each line starts at column 3 of the heat-flow table.
              lin = BHF.HeatFlowData(x, 3)
              For y = 4 To BHF.HeatFlowData.GetUpperBound(1)
                lin = lin & "," & BHF.HeatFlowData(x, y)
              Next
              TXTF.WriteLine(lin)
            Next
          End If
        End If

        TXTF.Close()
    End Select
  End Sub

  ''' <summary>
  ''' Holds the options set by coverExportOrPrint or by the caller. OutputData reads only
  ''' WhereToOutput, OutputPlotData, OutputHeatFlows, ExcelFileName, TextFileName, AppendToExisting
  ''' and SheetBaseName.
  ''' </summary>
  Public Class OutputDocumentProperties
    Enum coverWhereToOutput
      OutputToExcel
      OutputToPrinter
      OutputToPreview
      OutputToTextFile
      OutputToWordDoc
    End Enum

    Public WhereToOutput As coverWhereToOutput
    Public OutputPlot As Boolean
    Public OutputPlotData As Boolean
    Public OutputHeatMap As Boolean
    Public OutputHeatFlows As Boolean
    Public ExcelFileName As String
    Public TextFileName As String
    Public AppendToExisting As Boolean
    Public SheetBaseName As String
    Public Canceled As Boolean
    Public OutputTimesteps() As Integer

  End Class

  Partial Public Class CoverPrint
    Inherits System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' These are paths to bitmap files in COVeRScratchDirectory, not images. The files must still
    ''' exist when the document is previewed or printed.
    ''' </summary>
    Public PlotImage As String
    Public HeatMapImage As String
    ''' <summary>
    ''' PlotData holds the six header rows above the point rows. HeatFlowData is a copy of BHF's
    ''' table, with a space in each empty cell.
    ''' </summary>
    Public PlotData(,) As String
    Public HeatFlowData(,) As String
    Public Header As String


    Private _text As String
    'property to write the text to the page
    Public Property TextToPrint() As String
      Get
        Return _text
      End Get
      Set(ByVal value As String)
        _text = value
      End Set
    End Property


    Private _font As System.Drawing.Font
    ''' <summary>
    ''' CurPage starts at 0 and is private, so only members of CoverPrint can change it.
    ''' </summary>
    Private CurPage As Integer = 0 'current page
    Public Property PrinterFont() As System.Drawing.Font
      Get
        Return _font
      End Get
      Set(ByVal value As System.Drawing.Font)
        _font = value
      End Set
    End Property


    Public PlotStartRow As Integer = -1 'the first row to print plotData
    Private PlotStartCol As Integer = 0
    Public PlotHeaderRows As Integer = 4
    Public PlotHeaderCols As Integer = 1
    Public HeatFlowStartRow As Integer = -1 'First row to print heat flow data
  Private HeatFlowStartCol As Integer = -1
  ''' <summary>
  ''' These are the default header extents: plot header rows 0 to 4 and column 0; heat-flow header
  ''' rows 0 to 6 and columns 3 to 4.
  ''' </summary>
  Public PlotStartHeaderRow As Integer = 0
  Public PlotEndHeaderRow As Integer = 4
    Public PlotStartHeaderCol As Integer = 0
    Public PlotEndHeaderCol As Integer = 0
  Public HeatFlowStartHeaderRow As Integer = 0
  Public HeatFlowEndHeaderRow As Integer = 6
  Public HeatFlowStartHeaderCol As Integer = 3
  Public HeatFlowEndHeaderCol As Integer = 4


    ''' <summary>
    ''' Maps 0 to 1 and returns any other value unchanged; for example, 0 gives 1, 5 gives 5 and -2
    ''' gives -2.
    ''' </summary>
    Public Function RemoveZeros(ByVal value As Integer) As Integer
      Select Case value
        Case 0
          Return (1)
        Case Else
          Return (value)
      End Select
    End Function

  End Class
End Class

End Namespace
