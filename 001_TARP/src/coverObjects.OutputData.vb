' Sends the current plot and heat flow data to a printer, a print preview, an Excel workbook or a
' text file, as chosen in OutputProperties. OutputData can first show a dialog that edits
' OutputProperties in place and then branches on WhereToOutput. The print branch copies the data
' into a CoverPrint document and renders the plot and heat map to bitmap files whose paths it
' hands to that document. The Excel branch writes each data set to a temporary comma-separated
' file, imports it into a new sheet and deletes the file. The group handlers start the
' per-category group calculations, and the nested classes carry the output choices and the print
' payload.
Option Strict Off
Imports Common
Imports System.IO
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class coverObjects


    ''' <summary>
    ''' With Prompt False, the last saved OutputProperties are used unchanged, including
    ''' SheetBaseName.
    ''' </summary>
    Public Sub OutputData(Optional ByVal Prompt As Boolean = False)

        Dim PromptUser As Boolean = False

        If Prompt = True Then

            ' The dialog receives the shared OutputProperties object, so any choices made in it
            ' are what the Select Case below reads.
            Dim ExportOrPrintForm As New coverExportOrPrint(Me.OutputProperties)
            If ExportOrPrintForm.ShowDialog() = DialogResult.Cancel Then Exit Sub

            ' Set only after the dialog is accepted, so Excel sheet names follow the current node
            ' or group, for example "Data_" & CurNodeOrGroup.
            Me.OutputProperties.SheetBaseName = CurNodeOrGroup

        End If

        Select Case Me.OutputProperties.WhereToOutput

            Case coverObjects.OutputDocumentProperties.coverWhereToOutput.OutputToPrinter, _
                 coverObjects.OutputDocumentProperties.coverWhereToOutput.OutputToPreview

                Dim OutputToPreview As Boolean

                If Me.OutputProperties.WhereToOutput = coverObjects.OutputDocumentProperties.coverWhereToOutput.OutputToPreview Then

                    OutputToPreview = True

                Else

                    OutputToPreview = False

                End If

                Dim PrintPreview As New PrintPreviewDialog
                Dim PrintDialog As New PrintDialog

                Dim PD As New CoverPrint

                ' These override the -1 defaults that CoverPrint declares for both fields.
                PD.PlotStartRow = 0
                PD.HeatFlowStartRow = 0

                PD.TextToPrint = "Test of print"

                ' Plot data is checked before heat map data, so with both missing the message
                ' appears once and nothing is copied.
                If IsNothing(Me.PlotData) Then

                    MsgBox("Nothing selected yet to output.")

                    Exit Sub

                End If

                ' The copy has the same upper bounds as the source, so the loops below fill every
                ' cell of it.
                ReDim PD.PlotData(Me.PlotData.GetUpperBound(0),
                                  Me.PlotData.GetUpperBound(1))

                For row As Integer = 0 To Me.PlotData.GetUpperBound(0)

                    For col As Integer = 0 To Me.PlotData.GetUpperBound(1)

                        PD.PlotData(row, col) = Me.PlotData(row, col)

                        ' Each empty cell becomes a single space, so no cell of the copy is
                        ' Nothing.
                        If IsNothing(PD.PlotData(row, col)) = True Then

                            PD.PlotData(row, col) = " "

                        End If

                    Next

                Next


                If IsNothing(Me.HeatMapData) = True Then

                    MsgBox("Nothing selected yet to output.")

                    Exit Sub

                End If

                ReDim PD.HeatFlowData(Me.HeatMapData.GetUpperBound(0),
                  Me.HeatMapData.GetUpperBound(1))

                For row As Integer = 0 To Me.HeatMapData.GetUpperBound(0)

                    For col As Integer = 0 To Me.HeatMapData.GetUpperBound(1)

                        PD.HeatFlowData(row, col) = Me.HeatMapData(row, col)

                        ' Tests the source cell rather than the copy, which gives the same result
                        ' because the copy was just assigned from it.
                        If IsNothing(Me.HeatMapData(row, col)) = True Then

                            PD.HeatFlowData(row, col) = " "

                        End If

                    Next

                Next

                PD.PrinterFont = New Font("Arial", 10)

                ' Landscape is set before the page bounds are read, so both bitmaps take the
                ' landscape page size.
                PD.DefaultPageSettings.Landscape = True


                Dim Bitmap As System.Drawing.Bitmap
                Dim Graphics As System.Drawing.Graphics

                ' The plot is drawn into an in-memory bitmap the size of the page, saved to the
                ' scratch directory, and only its path is passed to the document.
                Bitmap = New System.Drawing.Bitmap(PD.DefaultPageSettings.Bounds.Width, _
                                                   PD.DefaultPageSettings.Bounds.Height)

                Graphics = System.Drawing.Graphics.FromImage(Bitmap)
                CoverData.DrawPlot(Graphics)
                Graphics.Dispose()
                ' Fixed file names mean each call overwrites the images from the previous call.
                Bitmap.Save(IO.Path.Combine(COVeRScratchDirectory, "Temp.bmp"))
                Bitmap.Dispose()
                PD.PlotImage = IO.Path.Combine(COVeRScratchDirectory, "Temp.bmp")

                Bitmap = New System.Drawing.Bitmap(PD.DefaultPageSettings.Bounds.Width, _
                                                   PD.DefaultPageSettings.Bounds.Height)

                Graphics = System.Drawing.Graphics.FromImage(Bitmap)
                ' The heat map bitmap is cleared to white before drawing, while the plot bitmap is
                ' not.
                Graphics.Clear(Color.White)
                CurrentGHM.DrawLayout(Graphics)
                Graphics.Dispose()
                Bitmap.Save(IO.Path.Combine(COVeRScratchDirectory, "Temp2.bmp"))
                Bitmap.Dispose()
                PD.HeatMapImage = IO.Path.Combine(COVeRScratchDirectory, "Temp2.bmp")

                ' Both dialogs share one document, so whichever is shown prints the same data and
                ' images.
                PrintPreview.Document = PD
                PrintDialog.Document = PD

                If OutputToPreview Then

                    PrintPreview.WindowState = FormWindowState.Maximized

                    ' In preview mode nothing is printed here, and any printing is started from
                    ' the preview window itself.
                    If PrintPreview.ShowDialog() = DialogResult.Cancel Then

                        Exit Sub

                    End If

                Else

                    If PrintDialog.ShowDialog() = DialogResult.Cancel Then

                        Exit Sub

                    End If

                    If Debugger.IsAttached Then Debugger.Break()

                    ' The printer chosen in the dialog is copied to the document before Print
                    ' runs.
                    PD.PrinterSettings.PrinterName = PrintDialog.PrinterSettings.PrinterName

                    PD.Print()

                End If

            Case coverObjects.OutputDocumentProperties.coverWhereToOutput.OutputToExcel

                Dim App As Excel.Application
                Dim Wb As Excel.Workbook
                Dim Sheet As Excel.Worksheet

                ' Starts a separate Excel instance, which is quit either at the end of the Try
                ' block or in Finally.
                App = New Excel.ApplicationClass
                Try
                ' With alerts off, Excel does not stop for confirmations such as replacing an
                ' existing file on SaveAs.
                App.DisplayAlerts = False

                Dim FSO As New FSO2

                ' A new workbook is saved under the target name at once, so the later Wb.Save
                ' writes to that file in both cases.
                If Me.OutputProperties.AppendToExisting Then

                    Wb = App.Workbooks.Open(Me.OutputProperties.ExcelFileName)

                Else

                    Wb = App.Workbooks.Add

                    Wb.SaveAs(Me.OutputProperties.ExcelFileName)

                End If

                Dim Plot As Excel.Worksheet
                Dim HeatMap As Excel.Worksheet

                Dim CSVFileName As String


                ' The temporary file sits beside the workbook: for a workbook "Run1.xlsx" in
                ' folder D, it is D\Run1.csv_TARP.
                CSVFileName = FSO.GetParentFolderName(Me.OutputProperties.ExcelFileName) & "\" & FSO.GetBaseName(Me.OutputProperties.ExcelFileName) & ".csv_TARP"


                If Me.OutputProperties.OutputPlotData Then

                    ' Worksheets.Add inserts a new sheet, and the sheet name must not already
                    ' exist in the workbook, or Excel raises an error that skips to Finally.
                    Plot = Wb.Worksheets.Add

                    Plot.Name = "Data_" & Me.OutputProperties.SheetBaseName

                    Dim SW As StreamWriterPlus
                    SW = New StreamWriterPlus(CSVFileName)

                    Dim Line As String

                    ' With no plot data, the temporary file is still created but is empty, and the
                    ' imported sheet stays blank.
                    If IsNothing(Me.PlotData) = False Then
                    For n As Integer = 0 To Me.PlotData.GetUpperBound(0)

                        ' Each array row becomes one comma-joined line, so a row holding "t", "1"
                        ' and "2" is written as "t,1,2".
                        Line = Me.PlotData(n, 0)

                        For m As Integer = 1 To PlotData.GetUpperBound(1)

                            Line = Line & "," & PlotData(n, m)

                        Next

                        SW.WriteLine(Line)

                    Next
                    End If

                    SW.Close()

                    SW = Nothing

                    ' The query table imports the comma-delimited text file into the sheet
                    ' starting at cell A1.
                    With Plot.QueryTables.Add("TEXT;" & CSVFileName, Plot.Cells(1, 1))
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
                        .TextFilePlatform = 2
                        .TextFileStartRow = 1
                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                        .TextFileConsecutiveDelimiter = False
                        .TextFileTabDelimiter = False
                        .TextFileSemicolonDelimiter = False
                        .TextFileCommaDelimiter = True
                        .TextFileSpaceDelimiter = False
                        ' Refreshing in the foreground makes the import finish before the query
                        ' table and the file are removed.
                        .Refresh(BackgroundQuery:=False)
                    End With

                    ' Removing the query table keeps the imported values on the sheet but drops
                    ' its link to the file.
                    Plot.QueryTables.Item(1).Delete()

                    ' The file is deleted here, so the heat flow section can reuse the same file
                    ' name.
                    Kill(CSVFileName)

                End If

                If Me.OutputProperties.OutputHeatFlows Then

                    HeatMap = Wb.Worksheets.Add

                    HeatMap.Name = "HeatMap_" & Me.OutputProperties.SheetBaseName

                    Dim SW As StreamWriterPlus
                    ' Writing to CSVFileName creates the temporary file again after the plot
                    ' section deleted it.
                    SW = New StreamWriterPlus(CSVFileName)

                    Dim Line As String

                    If IsNothing(Me.BHF.HeatFlowData) = False Then

                        For n As Integer = 0 To Me.BHF.HeatFlowData.GetUpperBound(0)

                            ' Only columns 3 onward are written: with an upper bound of 6, columns
                            ' 3, 4, 5 and 6 form each line, and columns 0 to 2 are skipped.
                            Line = Me.BHF.HeatFlowData(n, 3)

                            For m As Integer = 4 To Me.BHF.HeatFlowData.GetUpperBound(1)

                                Line = Line & "," & Me.BHF.HeatFlowData(n, m)

                            Next

                            SW.WriteLine(Line)

                        Next

                    End If

                    SW.Close()

                    SW = Nothing

                    With HeatMap.QueryTables.Add("TEXT;" & CSVFileName, HeatMap.Cells(1, 1))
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
                        .TextFilePlatform = 2
                        .TextFileStartRow = 1
                        .TextFileParseType = Excel.XlTextParsingType.xlDelimited
                        .TextFileTextQualifier = Excel.XlTextQualifier.xlTextQualifierDoubleQuote
                        .TextFileConsecutiveDelimiter = False
                        .TextFileTabDelimiter = False
                        .TextFileSemicolonDelimiter = False
                        .TextFileCommaDelimiter = True
                        .TextFileSpaceDelimiter = False
                        .Refresh(BackgroundQuery:=False)
                    End With

                    HeatMap.QueryTables.Item(1).Delete()

                    Kill(CSVFileName)

                End If

                If Me.OutputProperties.OutputPlot And PromptUser Then

                    Dim Chart As Excel.Chart

                    Chart = Wb.Charts.Add

                    Chart.Name = "Plot_" & Me.OutputProperties.SheetBaseName

                End If

                Plot = Nothing
                HeatMap = Nothing

                ' Wb and App are set to Nothing after a normal close, so the Finally block does
                ' nothing on that path.
                Wb.Save()
                Wb.Close()
                Wb = Nothing

                App.Quit()
                App = Nothing

                Finally
                    ' When an exception escapes the Try block, the workbook is closed without
                    ' saving and Excel is quit, so no Excel process is left running.
                    If IsNothing(Wb) = False Then
                        Wb.Close(False)
                        Wb = Nothing
                    End If
                    If IsNothing(App) = False Then
                        App.Quit()
                        App = Nothing
                    End If
                End Try

            Case coverObjects.OutputDocumentProperties.coverWhereToOutput.OutputToTextFile

                ' The text file gets the same row and column layout as the Excel export, with a
                ' banner line before each section.
                Dim TextFile As StreamWriterPlus = New StreamWriterPlus(Me.OutputProperties.TextFileName)

                Dim Line As String

                If Me.OutputProperties.OutputPlotData Then

                    ' The banner is written even when PlotData is Nothing, leaving the section
                    ' with no rows.
                    TextFile.WriteLine("PLOT DATA -------------------------------------------------------------")

                    If IsNothing(Me.PlotData) = False Then
                    For n As Integer = 0 To Me.PlotData.GetUpperBound(0)

                        Line = Me.PlotData(n, 0)

                        For m As Integer = 1 To PlotData.GetUpperBound(1)

                            Line = Line & "," & PlotData(n, m)

                        Next

                        TextFile.WriteLine(Line)

                    Next
                    End If

                End If

                If Me.OutputProperties.OutputHeatFlows Then


                    TextFile.WriteLine("" & _
                                        "HEAT FLOW DATA --------------------------------------------------------")

                    If IsNothing(Me.BHF.HeatFlowData) = False Then

                        For n As Integer = 0 To Me.BHF.HeatFlowData.GetUpperBound(0)

                            ' Heat flow rows use the same column range, starting at column 3, as
                            ' the Excel export.
                            Line = Me.BHF.HeatFlowData(n, 3)

                            For m As Integer = 4 To Me.BHF.HeatFlowData.GetUpperBound(1)

                                Line = Line & "," & Me.BHF.HeatFlowData(n, m)

                            Next

                            TextFile.WriteLine(Line)

                        Next

                    End If

                End If

                ' Closing the writer finishes the file, and nothing here closes it if a write
                ' throws.
                TextFile.Close()

        End Select

    End Sub


#Region " Shared Handlers for group calculations "

    ''' <summary>
    ''' Prepares the group inputs for backloads and equivalent sinks before their group calculations
    ''' run.
    ''' </summary>
    Private Sub ReadCalculateGroupData()

        If IsNothing(Backloads) = False Then

            ' Backloads gets the Submodels reference itself, whereas EqSinks below gets the result
            ' of Submodels.Clone.
            Backloads.LocalSubmodelGroups = Submodels

        End If

        If IsNothing(EqSinks) = False Then

            EqSinks.LocalSubmodelGroups = Submodels.Clone
            ' A fresh parameter collection replaces any earlier one before the max/min parameters
            ' are built into it.
            EqSinks.LocalSubmodelParameters = New tarpSession.tarpParameterCollection

            ' Timestamped entries before and after the build, each flushed at once, show in the
            ' log how long MakeMaxMinParameters took.
            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Making EqSink MaxMin Params")

            CoverLogStream.Flush()

            EqSinks.LocalSubmodelParameters.MakeMaxMinParameters(EqSinks.LocalSubmodelGroups, False)

            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Made EqSink MaxMin Params")

            CoverLogStream.Flush()

        End If

    End Sub


    Private Sub TempsCalculateGroupData()


        ' Each handler below starts its group calculation only when the data collection it tests
        ' is set.
        If IsNothing(Temps) = False Then

            StartCalculateGroupTemps()

        End If

    End Sub

    Private Sub HeatsCalculateGroupData()


        If IsNothing(Heats) = False Then

            StartCalculateGroupHeats()

        End If

    End Sub

    Private Sub CapsCalculateGroupData()

        If IsNothing(Caps) = False Then

            StartCalculateGroupCaps()

        End If

    End Sub

    Private Sub EnvHeatsCalculateGroupData()


        ' This handler, the backloads handler and the equivalent sinks handler all test Heats, not
        ' their own collections.
        If IsNothing(Heats) = False Then

            StartCalculateGroupEnvHeats()

        End If

    End Sub

    Private Sub BackloadsCalculateGroupData()

        If IsNothing(Heats) = False Then

            StartCalculateGroupBackloads()

        End If

    End Sub

    Private Sub EqSinksCalculateGroupData()

        If IsNothing(Heats) = False Then

            StartCalculateGroupEqSinks()

        End If

    End Sub

    Private Sub HeatFlowsCalculateGroupData()

        ' Unlike the other handlers, this one starts the heat flow build without testing any
        ' collection first.
        StartMakeGroupHeatFlows()

    End Sub

#End Region


#Region " Data Classes "

    ''' <summary>
    ''' Holds the output choices that the dialog edits and that OutputData reads when it runs.
    ''' </summary>
    Public Class OutputDocumentProperties

        ''' <summary>
        ''' The numbers are set explicitly, so each member keeps the same integer value if members
        ''' are reordered.
        ''' </summary>
        Enum coverWhereToOutput
            OutputToExcel = 0
            OutputToPrinter = 1
            OutputToPreview = 2
            OutputToTextFile = 3
            OutputToWordDoc = 4
        End Enum

        ''' <summary>
        ''' OutputData branches on this value, and OutputPlotData and OutputHeatFlows choose which
        ''' sections the Excel and text outputs contain.
        ''' </summary>
        Public WhereToOutput As coverWhereToOutput
        Public OutputPlot As Boolean
        Public OutputPlotData As Boolean
        Public OutputHeatMap As Boolean
        Public OutputHeatFlows As Boolean

        ''' <summary>
        ''' ExcelFileName is used for the Excel target, and TextFileName only for the text target.
        ''' </summary>
        Public ExcelFileName As String
        Public TextFileName As String
        Public AppendToExisting As Boolean
        Public SheetBaseName As String

        Public Canceled As Boolean

        Public OutputTimesteps() As Integer
    End Class

    Partial Public Class CoverPrint
        Inherits System.Drawing.Printing.PrintDocument

        'This class defines a print document, which is a class that has properties for printing text
        'to a page.
        'To print, define a CoverPrint object, set the text to be printed, then set the document
        'as a PrintDialog.Document or PrintPreviewDialog.Document.

#Region " WHERE THE META-INFO TO BE PRINTED IS SPECIFIED "
        ''' <summary>
        ''' These hold file paths to the bitmaps that OutputData saves in the scratch directory, not
        ''' the images themselves.
        ''' </summary>
        Public PlotImage As String
        Public HeatMapImage As String
        ''' <summary>
        ''' OutputData fills both arrays with copies in which every empty cell holds a single space.
        ''' </summary>
        Public PlotData(,) As String
        Public HeatFlowData(,) As String
        Public Header As String

#End Region
#Region " WHERE THE FONT AND PAGING INFO IS SPECIFIED "
        Private _text As String
        Private _font As Font

        ''' <summary>
        ''' Page counter, which starts at 0 for each new document.
        ''' </summary>
        Private CurPage As Integer = 0

#End Region

        Public PlotStartRow As Integer = -1
        Private PlotStartCol As Integer = 0

        Public PlotHeaderRows As Integer = 4
        Public PlotHeaderCols As Integer = 1

        Public HeatFlowStartRow As Integer = -1
        Private HeatFlowStartCol As Integer = -1

        Public PlotStartHeaderRow As Integer = 0
        Public PlotEndHeaderRow As Integer = 4
        Public PlotStartHeaderCol As Integer = 0
        Public PlotEndHeaderCol As Integer = 0

        Public HeatFlowStartHeaderRow As Integer = 0
        Public HeatFlowEndHeaderRow As Integer = 6
        Public HeatFlowStartHeaderCol As Integer = 3
        Public HeatFlowEndHeaderCol As Integer = 4


        Public Property TextToPrint() As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
            End Set
        End Property

        Public Property PrinterFont() As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
            End Set
        End Property


        ''' <summary>
        ''' Maps 0 to 1 and returns every other value unchanged, so RemoveZeros(0) is 1,
        ''' RemoveZeros(5) is 5 and RemoveZeros(-2) is -2.
        ''' </summary>
        Public Function RemoveZeros(ByVal value As Integer) _
            As Integer

            Select Case value

                Case 0
                    Return 1

                Case Else
                    Return value

            End Select

        End Function

    End Class

#End Region

End Class
End Namespace
