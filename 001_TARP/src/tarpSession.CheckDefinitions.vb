' Validates a session's model definitions (data sets, plots, tables, graphical tables, parameters,
' RADK manipulations and compares, backloads, and binary and static heat maps) and builds a report
' with one vbCrLf-terminated line per problem. Each line starts either with "FATAL:" or with the
' object type and its sheet or object name. Cross-references are resolved by exact name against
' the session collections, and every file test goes through one shared Common.FSO2 instance. In
' interactive mode the report is shown and the user may remove the named objects; with AutoDelete,
' bad references are marked "~DELETE~" during the checks and then compacted out of their arrays.
' Finally the parameter list is reordered so that Difference parameters come after all others.
#Region "Namespace TARP public class tarpSession, inherits Control, partial"
Namespace TARP
Partial Public Class tarpSession
    Inherits Windows.Forms.Control

#Region "METHODS"

#Region "CheckDefinitions - Checks model definitions for errors"
    ''' <summary>
    ''' The result is the report ("" when nothing was found). The user declining deletion gives
    ''' "FATAL:" followed by the report, and an error reaching the handler gives "FATAL". With
    ''' AutoDelete True, no prompt is shown and references are edited in place instead.
    ''' </summary>
    Public Function CheckDefinitions(Optional ByVal AutoDelete As Boolean = False) As String
        ' msgArray and numMsgs are used only by the interactive branch after the checks.
        Dim msgArray As String()
        Dim numMsgs As Integer
        'CheckDefinitions checks the model definitions returning a string of error/warning messages
        '   If AutoDelete is True, the function will attempt to correct certain types of errors and
        '   return a "fixed" model definitions string.  This is especially useful when a model session
        '   has been migrated from one machine to another and filespecs have changed.
        Dim msg As String = ""
        ' A single FSO2 instance serves every existence check below, so its alternate-directory
        ' setup applies to all of them.
        Dim FSO As New Common.FSO2
        ' Any runtime error jumps to ErrHandler, which shows a generic message and returns
        ' "FATAL". This includes calling Trim on a Nothing string field or a Substring with a
        ' negative length.
        On Error GoTo ErrHandler

        ' When a session file is known, FSO gets that file's parent folder as its single alternate
        ' directory before any FileExists call. Without a session file, no alternate directory is
        ' set.
        If SessionFilename <> "" Then
            FSO.CheckAlternateDirectories = True
            ReDim FSO.AlternateDirectories(0)
            FSO.AlternateDirectories(0) = FSO.GetParentFolderName(SessionFilename)
        End If

        Dim i, j, k, m As Integer
        ' The flag is cleared when none of the sheet-producing collections has entries, then
        ' forced True by either workbook heat map option or by any binary heat map. It is
        ' consulted only by the ExcelOutputFile check further down.
        Dim hasExcelOutput As Boolean = True
        If tarpDataSets.Count + tarpPlots.Count + tarpTables.Count + tarpGraphicalTables.Count + tarpRadkCompares.Count + tarpStaticHeatmaps.Count = 0 Then
            hasExcelOutput = False
        End If
        If tarpWorkBookProperties.HeatMap Or tarpWorkBookProperties.CompareHeatMap Or tarpBinaryHeatmaps.Count > 0 Then
            hasExcelOutput = True
        End If

        ' RADK manipulations and backloads are searched only when nothing earlier already requires
        ' a workbook. A ListToExcel action or either backload Excel option sets the flag.
        If hasExcelOutput = False Then
            For i = 0 To tarpRadkManipulations.Count - 1
                For j = 0 To tarpRadkManipulations(i).Action.GetUpperBound(0)
                    If tarpRadkManipulations(i).Action(j) = tarpRadkManipulationCollection.tarpRadkManipulation.RadkManipulationActions.ListToExcel Then
                        hasExcelOutput = True
                        Exit For
                    End If
                Next
                ' Exit For in the inner loop leaves only the Action loop, so this second test is
                ' what stops the outer manipulation loop once a match is found.
                If hasExcelOutput Then Exit For
            Next
            For i = 0 To tarpBackloads.Count - 1
                If tarpBackloads(i).OutputSinksToExcel Or tarpBackloads(i).OutputBackloadToExcel Then
                    hasExcelOutput = True
                    Exit For
                End If
            Next
        End If

        ' Defining any binary heat map skips the legacy HeatMap and CompareHeatMap data set rules
        ' entirely. Otherwise the first three data sets are assigned SourceParameter T, Q and G in
        ' that order. This runs before the per-dataset parameter check, so those values always
        ' pass it.
        If tarpWorkBookProperties.HeatMap = True And tarpBinaryHeatmaps.Count = 0 Then
            ' The count mismatch is only shown in a message box; no report line is added for it,
            ' and checking continues.
            If tarpDataSets.Count <> 3 Then MsgBox("Only 3 DataSets are allowed for HeatMaps")
            For i = 0 To 2
                ' The empty Case lists the formats accepted for heat maps. The format is compared
                ' as written, without the ToUpper used in the general data set format check, and
                ' any other value adds a FATAL line.
                Select Case tarpDataSets(i).SourceFormat
                    Case "C&R_OUT", "C&R_SAV", "C&R_CSR", "SINDA/G", "TAK", "ESABLK"
                    Case Else
                        msg &= "FATAL: " & tarpDataSets(i).SourceFormat & " is not supported for HeatMaps" & vbCrLf
                End Select
                If i = 0 Then tarpDataSets(i).SourceParameter = "T"
                If i = 1 Then tarpDataSets(i).SourceParameter = "Q"
                If i = 2 Then tarpDataSets(i).SourceParameter = "G"
            Next
        ElseIf tarpWorkBookProperties.CompareHeatMap = True And tarpBinaryHeatmaps.Count = 0 Then
            ' Compare mode uses two T/Q/G triples: data sets 0 to 2 and data sets 3 to 5 receive
            ' the same parameter sequence.
            If tarpDataSets.Count <> 6 Then MsgBox("Only 6 DataSets are allowed for CompareHeatMaps")
            For i = 0 To 5
                Select Case tarpDataSets(i).SourceFormat
                    Case "C&R_OUT", "C&R_SAV", "C&R_CSR", "SINDA/G", "TAK", "ESABLK"
                    Case Else
                        msg &= "FATAL: " & tarpDataSets(i).SourceFormat & " is not supported for HeatMaps" & vbCrLf
                End Select
                If i = 0 Then tarpDataSets(i).SourceParameter = "T"
                If i = 1 Then tarpDataSets(i).SourceParameter = "Q"
                If i = 2 Then tarpDataSets(i).SourceParameter = "G"
                If i = 3 Then tarpDataSets(i).SourceParameter = "T"
                If i = 4 Then tarpDataSets(i).SourceParameter = "Q"
                If i = 5 Then tarpDataSets(i).SourceParameter = "G"
            Next
        End If


        ' When the first data set's format matches ESA*, no description or input file is required.
        ' Otherwise at least one of the two must be named. The description file is tested first,
        ' and the input file only when the description is blank or exists, so this block adds at
        ' most one not-found line.
        If tarpWorkBookProperties.IncludeDescription = True Then
            If tarpDataSets.Count > 0 AndAlso tarpDataSets(0).SourceFormat Like "ESA*" Then
            ElseIf AdditionalFiles.InputFileA = "" And AdditionalFiles.DescriptionFile = "" Then
                msg &= "FATAL: Input File or Description file not specified" & vbCrLf
            Else
                If AdditionalFiles.DescriptionFile <> "" AndAlso Not FSO.FileExists(AdditionalFiles.DescriptionFile) Then
                    msg &= "FATAL: Description file " & AdditionalFiles.DescriptionFile & " not found" & vbCrLf
                ElseIf AdditionalFiles.InputFileA <> "" AndAlso Not FSO.FileExists(AdditionalFiles.InputFileA) Then
                    msg &= "FATAL: Input File " & AdditionalFiles.InputFileA & " not found" & vbCrLf
                End If
            End If
        End If

        ' Normalising Nothing to "" lets the .Trim calls below run. Trim on a Nothing string would
        ' raise an error and send control to ErrHandler.
        If IsNothing(AdditionalFiles.LimitFile) Then AdditionalFiles.LimitFile = ""
        If IsNothing(AdditionalFiles.DescriptionFile) Then AdditionalFiles.DescriptionFile = ""
        If IsNothing(AdditionalFiles.WeightingFile) Then AdditionalFiles.WeightingFile = ""
        If IsNothing(AdditionalFiles.GroupLinkFile) Then AdditionalFiles.GroupLinkFile = ""
        If IsNothing(AdditionalFiles.ExcelOutputFile) Then AdditionalFiles.ExcelOutputFile = ""

        ' Each optional auxiliary file is tested only when its name is non-blank. A missing named
        ' file is FATAL, which blocks the interactive deletion offer.
        If AdditionalFiles.LimitFile.Trim <> "" Then
            If Not FSO.FileExists(AdditionalFiles.LimitFile) Then
                msg &= "FATAL: LimitFile specified but not found" & vbCrLf
            End If
        End If

        If AdditionalFiles.DescriptionFile.Trim <> "" Then
            If Not FSO.FileExists(AdditionalFiles.DescriptionFile) Then
                msg &= "FATAL: DescriptionFile specified but not found" & vbCrLf
            End If
        End If

        If AdditionalFiles.WeightingFile.Trim <> "" Then
            If Not FSO.FileExists(AdditionalFiles.WeightingFile) Then
                msg &= "FATAL: WeightingFile specified but not found" & vbCrLf
            End If
        End If

        If AdditionalFiles.GroupLinkFile.Trim <> "" Then
            If Not FSO.FileExists(AdditionalFiles.GroupLinkFile) Then
                msg &= "FATAL: GroupLinkFile specified but not found" & vbCrLf
            End If
        End If

        ' A workbook path is required only when hasExcelOutput says some object writes to Excel. A
        ' blank path with no such object passes.
        If hasExcelOutput And AdditionalFiles.ExcelOutputFile.Trim = "" Then
            msg &= "FATAL: Excel Output File not specified" & vbCrLf
        End If

        ' Data set problems are prefixed "DATASET <sheet>" rather than FATAL, so in interactive
        ' mode the user can remove the data set. A blank source file and a missing source file
        ' give different lines.
        For i = 0 To tarpDataSets.Count - 1
            If tarpDataSets(i).SourceFile.Trim = "" Then
                msg &= "DATASET " & tarpDataSets(i).SheetName & ": Source File not specified" & vbCrLf
            Else
                If Not FSO.FileExists(tarpDataSets(i).SourceFile) Then
                    msg &= "DATASET " & tarpDataSets(i).SheetName & ": Source File " & tarpDataSets(i).SourceFile & " not found" & vbCrLf
                End If
            End If

            ' The format is uppercased before matching, so "csv" is accepted as CSV. The empty
            ' Case branches together form the allow-list; only the Else branch reports.
            Select Case tarpDataSets(i).SourceFormat.ToUpper
                Case "C&R_OUT", "C&R_SAV", "C&R_CSR", "SINDA/G", "ESATBL", "ESABLK", "TAK", "TMG", "TSS", "DESKTOP"
                Case "TARP"
                Case "CSV", "SPACE", "TAB"
                Case "CSV_TR", "SPACE_TR", "TAB_TR"
                Case "FLUINT"
                Case "COVER"
                Case Else
                    msg &= "DATASET " & tarpDataSets(i).SheetName & ": Source Format " & tarpDataSets(i).SourceFormat & " not recognized" & vbCrLf
            End Select

            ' SourceParameter is compared case-sensitively. In VB source, "Q""" is the
            ' three-character string Q" and "QS""" is QS", so those parameters carry a literal
            ' double quote.
            Select Case tarpDataSets(i).SourceParameter
                Case "T", "Q", "G", "C"
                Case "QS", "QA", "QE", "QI", "QR", "Q""", "QS""", "QA""", "QE""", "GL", "GR"
                Case "Sink", "BL"
                Case "TL", "PL", "XL", "VL", "DL", "HL", "QL", "ML", "FR", "REY", "FRC", "DP"
                Case Else
                    msg &= "DATASET " & tarpDataSets(i).SheetName & ": Source Parameter " & tarpDataSets(i).SourceParameter & " not recognized" & vbCrLf
            End Select
        Next

        ' Series arrays are used from index 1, and slot 0 is never checked. An upper bound of 0
        ' therefore means the plot has no series.
        For i = 0 To tarpPlots.Count - 1
            If tarpPlots(i).SeriesData.GetUpperBound(0) = 0 Then
                msg &= "PLOT " & tarpPlots(i).SheetName & ": No series defined" & vbCrLf
            End If
            ' References starting with "DerivedDataSet:" are matched against derived data sets as
            ' the exact text "DerivedDataSet:" followed by SheetName. All other references are
            ' matched against ordinary data set sheet names.
            For j = 1 To tarpPlots(i).SeriesData.GetUpperBound(0)
                If tarpPlots(i).SeriesData(j).SourceSheetName.Contains("DerivedDataSet:") Then
                    For k = 0 To tarpDerivedDataSets.Count - 1
                        If tarpPlots(i).SeriesData(j).SourceSheetName = "DerivedDataSet:" & tarpDerivedDataSets(k).SheetName Then Exit For
                    Next
                    ' When a For loop finishes without Exit For, its variable ends one past the
                    ' upper bound, so k = Count means no match. This also holds for an empty
                    ' collection, where k stays 0. The same idiom is used throughout this method.
                    If k = tarpDerivedDataSets.Count Then
                        msg &= "PLOT " & tarpPlots(i).SheetName & ": Series " & j & " references DerivedDataSet " & tarpPlots(i).SeriesData(j).SourceSheetName & " which could not be found" & vbCrLf
                        ' The marker removes nothing here. The AutoDelete branch after the checks
                        ' drops marked series and shrinks the array, so the index j in the message
                        ' refers to the layout before removal.
                        If AutoDelete Then tarpPlots(i).SeriesData(j).SourceSheetName = "~DELETE~"
                    End If
                Else
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpPlots(i).SeriesData(j).SourceSheetName = tarpDataSets(k).SheetName Then Exit For
                    Next
                    If k = tarpDataSets.Count Then
                        msg &= "PLOT " & tarpPlots(i).SheetName & ": Series " & j & " references DataSet " & tarpPlots(i).SeriesData(j).SourceSheetName & " which could not be found" & vbCrLf
                        If AutoDelete Then tarpPlots(i).SeriesData(j).SourceSheetName = "~DELETE~"
                    End If
                End If
            Next
        Next

        For i = 0 To tarpTables.Count - 1
            ' NodeNos and SourceSheets are used from index 1, like the plot series, so an upper
            ' bound of 0 means no nodes or no columns.
            If tarpTables(i).NodeNos.GetUpperBound(0) = 0 Then
                msg &= "TABLE " & tarpTables(i).SheetName & ": No nodes defined" & vbCrLf
            End If
            If tarpTables(i).SourceSheets.GetUpperBound(0) = 0 Then
                msg &= "TABLE " & tarpTables(i).SheetName & ": No columns defined" & vbCrLf
            End If
            For j = 1 To tarpTables(i).SourceSheets.GetUpperBound(0)
                ' An "A - B" column names two data sets, split at the first " - ". For example, in
                ' "Run1 - Run2" IndexOf returns 4, so the left side is Substring(0, 4) = "Run1"
                ' and the right side is Substring(7) = "Run2". Each side is checked separately.
                If tarpTables(i).SourceSheets(j) Like "* - *" Then
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpTables(i).SourceSheets(j).Substring(0, tarpTables(i).SourceSheets(j).IndexOf(" - ")) = tarpDataSets(k).SheetName Then Exit For
                    Next
                    ' NodeInfo is not a data set but is accepted. Setting k to 0 makes the
                    ' not-found test below fail for it.
                    If tarpTables(i).SourceSheets(j).Substring(0, tarpTables(i).SourceSheets(j).IndexOf(" - ")) = "NodeInfo" Then
                        k = 0
                    End If

                    If k = tarpDataSets.Count Then
                        msg &= "TABLE " & tarpTables(i).SheetName & ": Column " & j & " references DataSet " & tarpTables(i).SourceSheets(j).Substring(0, tarpTables(i).SourceSheets(j).IndexOf(" - ")) & " which could not be found" & vbCrLf
                        If AutoDelete Then tarpTables(i).SourceSheets(j) = "~DELETE~"
                    End If

                    ' The right side is recomputed from the possibly updated entry. If the left
                    ' side was already replaced by "~DELETE~", IndexOf returns -1 and Substring(2)
                    ' yields "DELETE~", which is why the test below also checks for the marker.
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpTables(i).SourceSheets(j).Substring(tarpTables(i).SourceSheets(j).IndexOf(" - ") + 3) = tarpDataSets(k).SheetName Then Exit For
                    Next
                    If tarpTables(i).SourceSheets(j).Substring(tarpTables(i).SourceSheets(j).IndexOf(" - ") + 3) = "NodeInfo" Then
                        k = 0
                    End If
                    ' The extra marker test stops a second line for a column whose left side was
                    ' already reported and marked, which can only happen with AutoDelete.
                    If k = tarpDataSets.Count And tarpTables(i).SourceSheets(j) <> "~DELETE~" Then
                        msg &= "TABLE " & tarpTables(i).SheetName & ": Column " & j & " references DataSet " & tarpTables(i).SourceSheets(j).Substring(tarpTables(i).SourceSheets(j).IndexOf(" - ") + 3) & " which could not be found" & vbCrLf
                        If AutoDelete Then tarpTables(i).SourceSheets(j) = "~DELETE~"
                    End If
                ElseIf tarpTables(i).SourceSheets(j) Like "Min(*)" Or tarpTables(i).SourceSheets(j) Like "Max(*)" Then
                    Dim mmDataSets As String() = tarpTables(i).SourceSheets(j).Replace("Max(", "").Replace("Min(", "").Replace(")", "").Split(";"c)
                    For k = 0 To mmDataSets.GetUpperBound(0)
                        For m = 0 To tarpDataSets.Count - 1
                            If mmDataSets(k) = tarpDataSets(m).SheetName Then Exit For
                        Next
                        If m = tarpDataSets.Count Then
                            msg &= "TABLE " & tarpTables(i).SheetName & ": Column " & j & " references DataSet " & mmDataSets(k) & " which could not be found" & vbCrLf
                            If AutoDelete Then tarpTables(i).SourceSheets(j) = "~DELETE~"
                        End If
                    Next
                Else
                    ' A plain column name is looked for, in order, among data sets, derived data
                    ' sets, min/max sets with a "Min" or "Max" prefix, backloads with a "_BL" or
                    ' "_Snk" suffix, and finally NodeInfo. For example, a min/max set "Env" is
                    ' referenced as "MinEnv", and a backload "BL1" as "BL1_Snk".
                    Dim found As Boolean = False
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpTables(i).SourceSheets(j) = tarpDataSets(k).SheetName Then
                            found = True
                            Exit For
                        End If
                    Next
                    If Not found Then
                        For k = 0 To tarpDerivedDataSets.Count - 1
                            If tarpTables(i).SourceSheets(j) = tarpDerivedDataSets(k).SheetName Then
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not found Then
                        For k = 0 To tarpMinMaxDataSets.Count - 1
                            If tarpTables(i).SourceSheets(j) = "Min" & tarpMinMaxDataSets(k).SheetName Then
                                found = True
                                Exit For
                            ElseIf tarpTables(i).SourceSheets(j) = "Max" & tarpMinMaxDataSets(k).SheetName Then
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                    If Not found Then
                        For k = 0 To tarpBackloads.Count - 1
                            If tarpTables(i).SourceSheets(j) = tarpBackloads(k).SheetName & "_BL" Then
                                found = True
                                Exit For
                            ElseIf tarpTables(i).SourceSheets(j) = tarpBackloads(k).SheetName & "_Snk" Then
                                found = True
                                Exit For
                            End If
                        Next
                    End If
                    If tarpTables(i).SourceSheets(j) = "NodeInfo" Then
                        found = True
                    End If
                    If Not found Then
                        msg &= "TABLE " & tarpTables(i).SheetName & ": Column " & j & " references DataSet " & tarpTables(i).SourceSheets(j) & " which could not be found" & vbCrLf
                        If AutoDelete Then tarpTables(i).SourceSheets(j) = "~DELETE~"
                    End If
                End If
            Next
            ' Parameters and the three Conditional arrays are parallel to SourceSheets. The
            ' compaction in the AutoDelete branch moves index j of all five together, so their
            ' upper bounds must match.
            If tarpTables(i).SourceSheets.GetUpperBound(0) <> tarpTables(i).Parameters.GetUpperBound(0) Then
                msg &= "TABLE " & tarpTables(i).SheetName & ": Number of Parameters does not match number of SourceSheets" & vbCrLf
            End If
            If tarpTables(i).SourceSheets.GetUpperBound(0) <> tarpTables(i).Conditional1.GetUpperBound(0) Then
                msg &= "TABLE " & tarpTables(i).SheetName & ": Number of 1st Conditions does not match number of SourceSheets" & vbCrLf
            End If
            If tarpTables(i).SourceSheets.GetUpperBound(0) <> tarpTables(i).Conditional2.GetUpperBound(0) Then
                msg &= "TABLE " & tarpTables(i).SheetName & ": Number of 2nd Conditions does not match number of SourceSheets" & vbCrLf
            End If
            If tarpTables(i).SourceSheets.GetUpperBound(0) <> tarpTables(i).Conditional3.GetUpperBound(0) Then
                msg &= "TABLE " & tarpTables(i).SheetName & ": Number of 3rd Conditions does not match number of SourceSheets" & vbCrLf
            End If
        Next

        ' Graphical table problems are prefixed "GRAPHICALTABLE <sheet>", which the interactive
        ' branch maps back to tarpGraphicalTables.
        For i = 0 To tarpGraphicalTables.Count - 1
            If tarpGraphicalTables(i).NodeNos.GetUpperBound(0) = 0 Then
                msg &= "GRAPHICALTABLE " & tarpGraphicalTables(i).SheetName & ": No nodes defined" & vbCrLf
            End If
            ' Entries are examined only when MinSheets has upper bound 0, so only index 0 is
            ' tested. A Nothing or blank entry is reported as "not specified"; any other unmatched
            ' name is reported as not found and marked under AutoDelete.
            If tarpGraphicalTables(i).MinSheets.GetUpperBound(0) = 0 Then
                For j = 0 To tarpGraphicalTables(i).MinSheets.GetUpperBound(0)
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpGraphicalTables(i).MinSheets(j) = tarpDataSets(k).SheetName Then Exit For
                    Next
                    If tarpGraphicalTables(i).MinSheets(j) = "NodeInfo" Then
                        k = 0
                    End If
                    If k = tarpDataSets.Count Then
                        If IsNothing(tarpGraphicalTables(i).MinSheets(j)) OrElse tarpGraphicalTables(i).MinSheets(j).Trim = "" Then
                            msg &= "GRAPHICALTABLE " & tarpGraphicalTables(i).SheetName & ": Min DataSet not specified" & vbCrLf
                        Else
                            msg &= "GRAPHICALTABLE " & tarpGraphicalTables(i).SheetName & ": References DataSet " & tarpGraphicalTables(i).MinSheets(j) & " which could not be found" & vbCrLf
                            If AutoDelete Then tarpGraphicalTables(i).MinSheets(j) = "~DELETE~"
                        End If
                    End If
                Next
            End If
            ' Max entries follow exactly the same rules as the Min entries above, with their own
            ' messages.
            If tarpGraphicalTables(i).MaxSheets.GetUpperBound(0) = 0 Then
                For j = 0 To tarpGraphicalTables(i).MaxSheets.GetUpperBound(0)
                    For k = 0 To tarpDataSets.Count - 1
                        If tarpGraphicalTables(i).MaxSheets(j) = tarpDataSets(k).SheetName Then Exit For
                    Next
                    If tarpGraphicalTables(i).MaxSheets(j) = "NodeInfo" Then
                        k = 0
                    End If
                    If k = tarpDataSets.Count Then
                        If IsNothing(tarpGraphicalTables(i).MaxSheets(j)) OrElse tarpGraphicalTables(i).MaxSheets(j).Trim = "" Then
                            msg &= "GRAPHICALTABLE " & tarpGraphicalTables(i).SheetName & ": Max DataSet not specified" & vbCrLf
                        Else
                            msg &= "GRAPHICALTABLE " & tarpGraphicalTables(i).SheetName & ": References DataSet " & tarpGraphicalTables(i).MaxSheets(j) & " which could not be found" & vbCrLf
                            If AutoDelete Then tarpGraphicalTables(i).MaxSheets(j) = "~DELETE~"
                        End If
                    End If
                Next
            End If
        Next

        ' A parameter whose NodesInParameter has upper bound 0 is reported as having no nodes.
        For i = 0 To tarpParameters.Count - 1
            If tarpParameters(i).NodesInParameter.GetUpperBound(0) = 0 Then
                msg &= "PARAMETER " & tarpParameters(i).ParameterName & ": No nodes defined" & vbCrLf
            End If
        Next

        ' The input RADK file must be named and exist. The output file only has to be named, since
        ' it is written rather than read.
        For i = 0 To tarpRadkManipulations.Count - 1
            If tarpRadkManipulations(i).InputRadkFile.Trim = "" Then
                msg &= "RADKMANIPULATION " & tarpRadkManipulations(i).SheetName & ": InputRadkFile not specified" & vbCrLf
            Else
                If Not FSO.FileExists(tarpRadkManipulations(i).InputRadkFile) Then
                    msg &= "RADKMANIPULATION " & tarpRadkManipulations(i).SheetName & ": InputRadkFile " & tarpRadkManipulations(i).InputRadkFile & " not found" & vbCrLf
                End If
            End If
            If tarpRadkManipulations(i).OutputRadkFile.Trim = "" Then
                msg &= "RADKMANIPULATION " & tarpRadkManipulations(i).SheetName & ": OutputRadkFile not specified" & vbCrLf
            End If
        Next

        ' A RADK file that is not found at its given path, and whose name contains no backslash,
        ' is retried in the session file's folder. For example, "a.radk" is tested as "<session
        ' folder>\a.radk", and finding it there adds no line.
        For i = 0 To tarpRadkCompares.Count - 1
            If tarpRadkCompares(i).RadkFilenameA.Trim = "" Then
                msg &= "RADKCOMPARE " & tarpRadkCompares(i).SheetName & ": RadkFileA not specified" & vbCrLf
            Else
                If Not FSO.FileExists(tarpRadkCompares(i).RadkFilenameA) Then
                    ' Like binds tighter than Not, so this reads Not (name Like "*\*"). And
                    ' evaluates both sides without short-circuiting.
                    If Not tarpRadkCompares(i).RadkFilenameA Like "*\*" And SessionFilename <> "" Then
                        If FSO.FileExists(FSO.GetParentFolderName(SessionFilename) & "\" & tarpRadkCompares(i).RadkFilenameA) Then
                            'just means output directory hasn't been created yet
                        Else
                            msg &= "RADKCOMPARE " & tarpRadkCompares(i).SheetName & ": RadkFileA " & tarpRadkCompares(i).RadkFilenameA & " not found" & vbCrLf
                        End If
                    Else
                        msg &= "RADKCOMPARE " & tarpRadkCompares(i).SheetName & ": RadkFileA " & tarpRadkCompares(i).RadkFilenameA & " not found" & vbCrLf
                    End If
                End If
            End If
            If tarpRadkCompares(i).RadkFilenameB.Trim = "" Then
                msg &= "RADKCOMPARE " & tarpRadkCompares(i).SheetName & ": RadkFileB not specified" & vbCrLf
            Else
                If Not FSO.FileExists(tarpRadkCompares(i).RadkFilenameB) Then
                    If Not tarpRadkCompares(i).RadkFilenameB Like "*\*" And SessionFilename <> "" Then
                        If FSO.FileExists(FSO.GetParentFolderName(SessionFilename) & "\" & tarpRadkCompares(i).RadkFilenameB) Then
                            'just means output directory hasn't been created yet
                        Else
                            msg &= "RADKCOMPARE " & tarpRadkCompares(i).SheetName & ": RadkFileB " & tarpRadkCompares(i).RadkFilenameB & " not found" & vbCrLf
                        End If
                    Else
                        msg &= "RADKCOMPARE " & tarpRadkCompares(i).SheetName & ": RadkFileB " & tarpRadkCompares(i).RadkFilenameB & " not found" & vbCrLf
                    End If
                End If
            End If
        Next

        ' For backloads, the RADK and temperature files must be named and exist. The two heat rate
        ' files are optional but must exist if named. The output file only has to be named.
        For i = 0 To tarpBackloads.Count - 1
            If tarpBackloads(i).BLNodes.GetUpperBound(0) = 0 Then
                msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": No nodes defined" & vbCrLf
            End If
            If tarpBackloads(i).RadkFilename.Trim = "" Then
                msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": RadkFile not specified" & vbCrLf
            Else
                If Not FSO.FileExists(tarpBackloads(i).RadkFilename) Then
                    msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": RadkFile " & tarpBackloads(i).RadkFilename & " not found" & vbCrLf
                End If
            End If
            If tarpBackloads(i).TempFilename.Trim = "" Then
                msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": TempFile not specified" & vbCrLf
            Else
                If Not FSO.FileExists(tarpBackloads(i).TempFilename) Then
                    msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": TempFile " & tarpBackloads(i).TempFilename & " not found" & vbCrLf
                End If
            End If
            If tarpBackloads(i).HeatRateFilename1.Trim <> "" And Not FSO.FileExists(tarpBackloads(i).HeatRateFilename1) Then
                msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": Heat1File " & tarpBackloads(i).HeatRateFilename1 & " specified but not found" & vbCrLf
            End If
            If tarpBackloads(i).HeatRateFilename2.Trim <> "" And Not FSO.FileExists(tarpBackloads(i).HeatRateFilename2) Then
                msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": Heat2File " & tarpBackloads(i).HeatRateFilename2 & " specified but not found" & vbCrLf
            End If
            If tarpBackloads(i).OutputFilename.Trim = "" Then
                msg &= "BACKLOAD " & tarpBackloads(i).SheetName & ": OutputFile not specified" & vbCrLf
            End If
        Next

        'tarp 5.36
        For i = 0 To tarpBinaryHeatmaps.Count - 1
            If tarpBinaryHeatmaps(i).TMMInputFile.Trim = "" Then
                msg &= "BINARYHEATMAP " & tarpBinaryHeatmaps(i).ObjectName & ": InputFile not specified" & vbCrLf
            Else
                If FSO.FileExists(tarpBinaryHeatmaps(i).TMMInputFile) = 0 Then
                    msg &= "BINARYHEATMAP " & tarpBinaryHeatmaps(i).ObjectName & ": InputFile " & tarpBinaryHeatmaps(i).TMMInputFile & " not found" & vbCrLf
                End If
            End If
            If tarpBinaryHeatmaps(i).TMMOutputFile.Trim = "" Then
                msg &= "BINARYHEATMAP " & tarpBinaryHeatmaps(i).ObjectName & ": OutputFile not specified" & vbCrLf
            Else
                If FSO.FileExists(tarpBinaryHeatmaps(i).TMMOutputFile) = 0 Then
                    msg &= "BINARYHEATMAP " & tarpBinaryHeatmaps(i).ObjectName & ": OutputFile " & tarpBinaryHeatmaps(i).TMMOutputFile & " not found" & vbCrLf
                End If
            End If

            Select Case tarpBinaryHeatmaps(i).TMMFormat
                Case "C&R_OUT", "C&R_SAV", "C&R_CSR", "SINDA/G", "TAK", "ESABLK"
                Case Else
                    msg &= "BINARYHEATMAP " & tarpBinaryHeatmaps(i).ObjectName & ": " & tarpBinaryHeatmaps(i).TMMFormat & " is not supported for Binary HeatMaps" & vbCrLf
            End Select


        Next


        ' Static heat map settings live under HeatMapData. Lines are keyed by SheetName, and the
        ' same file and format rules as for binary heat maps apply.
        For i = 0 To tarpStaticHeatmaps.Count - 1
            If tarpStaticHeatmaps(i).HeatMapData.TMMInputFile.Trim = "" Then
                msg &= "STATICHEATMAP " & tarpStaticHeatmaps(i).SheetName & ": InputFile not specified" & vbCrLf
            Else
                If FSO.FileExists(tarpStaticHeatmaps(i).HeatMapData.TMMInputFile) = 0 Then
                    msg &= "STATICHEATMAP " & tarpStaticHeatmaps(i).SheetName & ": InputFile " & tarpStaticHeatmaps(i).HeatMapData.TMMInputFile & " not found" & vbCrLf
                End If
            End If
            If tarpStaticHeatmaps(i).HeatMapData.TMMOutputFile.Trim = "" Then
                msg &= "STATICHEATMAP " & tarpStaticHeatmaps(i).SheetName & ": OutputFile not specified" & vbCrLf
            Else
                If FSO.FileExists(tarpStaticHeatmaps(i).HeatMapData.TMMOutputFile) = 0 Then
                    msg &= "STATICHEATMAP " & tarpStaticHeatmaps(i).SheetName & ": OutputFile " & tarpStaticHeatmaps(i).HeatMapData.TMMOutputFile & " not found" & vbCrLf
                End If
            End If

            Select Case tarpStaticHeatmaps(i).HeatMapData.TMMFormat
                Case "C&R_OUT", "C&R_SAV", "C&R_CSR", "SINDA/G", "TAK", "ESABLK"
                Case Else
                    msg &= "STATICHEATMAP " & tarpStaticHeatmaps(i).SheetName & ": " & tarpStaticHeatmaps(i).HeatMapData.TMMFormat & " is not supported for Static HeatMaps" & vbCrLf
            End Select
        Next

        ' Assigning to the function name sets the default result. Every path that ends at Exit
        ' Function returns this report unless a later Return replaces it.
        CheckDefinitions = msg

        'ok now process the output string a make it automatic or not
        If CheckDefinitions.Trim <> "" And AutoDelete = False Then

            ' msgArray receives the report's lines and numMsgs a count, which the loop below and
            ' the msgVals size rely on.
            msgArray = Common.ParseString(CheckDefinitions, vbCrLf, numMsgs, True)
            ' msgVals collects distinct "TYPE name" prefixes. Its size of numMsgs + 1 leaves room
            ' for every line.
            Dim msgVals(numMsgs) As String
            Dim numVals As Integer = 0
            For i = 0 To numMsgs - 1
                ' A blank line stops the scan; later lines are not examined.
                If msgArray(i).Trim = "" Then Exit For
                ' objType is the first word and objName is everything before the first colon. For
                ' example, "TABLE Temps: Column 2 references ..." gives objType "TABLE" and
                ' objName "TABLE Temps". Every line built above contains both a space and a colon.
                Dim objType As String = msgArray(i).Substring(0, msgArray(i).IndexOf(" ")).Trim
                Dim objName As String = msgArray(i).Substring(0, msgArray(i).IndexOf(":"))
                ' The first prefix is stored only if it is not FATAL. Later prefixes are compared
                ' with those already stored, so an object with several problems is listed once.
                If numVals = 0 Then
                    If objType <> "FATAL:" Then
                        msgVals(numVals) = objName
                        numVals = numVals + 1
                    End If
                Else
                    Dim ok As Boolean = True
                    For j = 0 To numVals - 1
                        If msgVals(j) = objName Then ok = False
                    Next
                    If ok Then
                        msgVals(numVals) = objName
                        numVals = numVals + 1
                    End If
                End If
            Next

            ' Like "FATAL*" tests only the start of the whole report, so this branch is taken when
            ' the first line is FATAL. Nothing is removed, and execution falls through to the
            ' parameter reordering, returning the report.
            If CheckDefinitions Like "FATAL*" Then
                Call MsgBox(CheckDefinitions & vbCrLf & "Unable to continue")
            ElseIf MsgBox(CheckDefinitions & vbCrLf & "Do you wish to delete the invalid objects and continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                For i = 0 To numVals - 1
                    ' The stored prefix is split at its first space. For example, "TABLE Temps"
                    ' gives type "TABLE" and name "Temps", and a name containing spaces is kept
                    ' whole.
                    Dim objType As String = msgVals(i).Substring(0, msgVals(i).IndexOf(" ")).Trim
                    Dim objName As String = msgVals(i).Substring(msgVals(i).IndexOf(" ") + 1).Trim
                    Select Case objType
                        Case "DATASET"
                            tarpDataSets.Remove(objName)
                        Case "PLOT"
                            tarpPlots.Remove(objName)
                        Case "STRIPCHART"
                            tarpStripCharts.Remove(objName)
                        Case "TABLE"
                            tarpTables.Remove(objName)
                        Case "GRAPHICALTABLE"
                            tarpGraphicalTables.Remove(objName)
                        Case "PARAMETER"
                            tarpParameters.Remove(objName)
                        Case "RADKMANIPULATION"
                            tarpRadkManipulations.Remove(objName)
                        Case "RADKCOMPARE"
                            tarpRadkCompares.Remove(objName)
                        Case "DERIVEDDATASET"
                            tarpDerivedDataSets.Remove(objName)
                        Case "MINMAXDATASET"
                            tarpMinMaxDataSets.Remove(objName)
                        Case "BACKLOAD"
                            tarpBackloads.Remove(objName)
                        Case "BINARYHEATMAP"
                            tarpBinaryHeatmaps.Remove(objName)
                        Case "STATICHEATMAP"
                            tarpStaticHeatmaps.Remove(objName)
                    End Select
                Next
            Else
                ' Declining deletion returns immediately with a "FATAL:" prefix, so the parameter
                ' reordering below does not run on this path.
                Return "FATAL:" & CheckDefinitions
            End If

        ElseIf AutoDelete Then

            'edit the data structures
            For i = 0 To tarpPlots.Count - 1
                ' In AutoDelete mode, no prompts are shown, and this branch removes the "~DELETE~"
                ' markers placed during the checks. Each array is scanned first, so arrays without
                ' markers are left untouched.
                Dim doFix As Boolean = False
                For j = 1 To tarpPlots(i).SeriesData.GetUpperBound(0)
                    If tarpPlots(i).SeriesData(j).SourceSheetName = "~DELETE~" Then doFix = True : Exit For
                Next
                If doFix Then
                    ' Compaction starts at 1 because index 0 is not part of the series. For
                    ' example, with upper bound 3 and index 2 marked, index 1 stays, index 3 moves
                    ' to 2, curIndex ends at 3, and ReDim Preserve trims the array to upper bound
                    ' 2.
                    Dim curIndex As Integer = 1
                    For j = 1 To tarpPlots(i).SeriesData.GetUpperBound(0)
                        If tarpPlots(i).SeriesData(j).SourceSheetName <> "~DELETE~" Then
                            ' Kept series are copied with Clone(False) rather than by assigning
                            ' the same reference to a second slot.
                            If curIndex <> j Then tarpPlots(i).SeriesData(curIndex) = tarpPlots(i).SeriesData(j).Clone(False)
                            curIndex = curIndex + 1
                        End If
                    Next
                    ' ReDim Preserve trims the now-unused tail slots and keeps index 0 and the
                    ' compacted entries.
                    ReDim Preserve tarpPlots(i).SeriesData(curIndex - 1)
                End If
            Next

            ' Strip chart series are compacted by the same scan and shift as plot series.
            For i = 0 To tarpStripCharts.Count - 1
                Dim doFix As Boolean = False
                For j = 1 To tarpStripCharts(i).SeriesData.GetUpperBound(0)
                    If tarpStripCharts(i).SeriesData(j).SourceSheetName = "~DELETE~" Then doFix = True : Exit For
                Next
                If doFix Then
                    Dim curIndex As Integer = 1
                    For j = 1 To tarpStripCharts(i).SeriesData.GetUpperBound(0)
                        If tarpStripCharts(i).SeriesData(j).SourceSheetName <> "~DELETE~" Then
                            If curIndex <> j Then tarpStripCharts(i).SeriesData(curIndex) = tarpStripCharts(i).SeriesData(j).Clone(False)
                            curIndex = curIndex + 1
                        End If
                    Next
                    ReDim Preserve tarpStripCharts(i).SeriesData(curIndex - 1)
                End If
            Next

            ' For tables, SourceSheets and its four parallel arrays shift together, so each
            ' surviving column keeps its own parameter and conditions. A parallel array shorter
            ' than SourceSheets would raise an index error and reach ErrHandler.
            For i = 0 To tarpTables.Count - 1
                Dim doFix As Boolean = False
                For j = 1 To tarpTables(i).SourceSheets.GetUpperBound(0)
                    If tarpTables(i).SourceSheets(j) = "~DELETE~" Then doFix = True : Exit For
                Next
                If doFix Then
                    Dim curIndex As Integer = 1
                    For j = 1 To tarpTables(i).SourceSheets.GetUpperBound(0)
                        If tarpTables(i).SourceSheets(j) <> "~DELETE~" Then
                            If curIndex <> j Then
                                tarpTables(i).SourceSheets(curIndex) = tarpTables(i).SourceSheets(j)
                                tarpTables(i).Parameters(curIndex) = tarpTables(i).Parameters(j)
                                tarpTables(i).Conditional1(curIndex) = tarpTables(i).Conditional1(j)
                                tarpTables(i).Conditional2(curIndex) = tarpTables(i).Conditional2(j)
                                tarpTables(i).Conditional3(curIndex) = tarpTables(i).Conditional3(j)
                            End If
                            curIndex = curIndex + 1
                        End If
                    Next
                    ReDim Preserve tarpTables(i).SourceSheets(curIndex - 1)
                    ReDim Preserve tarpTables(i).Parameters(curIndex - 1)
                    ReDim Preserve tarpTables(i).Conditional1(curIndex - 1)
                    ReDim Preserve tarpTables(i).Conditional2(curIndex - 1)
                    ReDim Preserve tarpTables(i).Conditional3(curIndex - 1)
                End If
            Next

            ' In graphical tables, MinSheets and MaxSheets are compacted independently. doFix is
            ' reset between them, so a marker in one list does not force a rewrite of the other.
            For i = 0 To tarpGraphicalTables.Count - 1
                Dim doFix As Boolean = False
                For j = 1 To tarpGraphicalTables(i).MinSheets.GetUpperBound(0)
                    If tarpGraphicalTables(i).MinSheets(j) = "~DELETE~" Then doFix = True : Exit For
                Next
                If doFix Then
                    Dim curIndex As Integer = 1
                    For j = 1 To tarpGraphicalTables(i).MinSheets.GetUpperBound(0)
                        If tarpGraphicalTables(i).MinSheets(j) <> "~DELETE~" Then
                            If curIndex <> j Then tarpGraphicalTables(i).MinSheets(curIndex) = tarpGraphicalTables(i).MinSheets(j)
                            curIndex = curIndex + 1
                        End If
                    Next
                    ReDim Preserve tarpGraphicalTables(i).MinSheets(curIndex - 1)
                End If
                doFix = False
                For j = 1 To tarpGraphicalTables(i).MaxSheets.GetUpperBound(0)
                    If tarpGraphicalTables(i).MaxSheets(j) = "~DELETE~" Then doFix = True : Exit For
                Next
                If doFix Then
                    Dim curIndex As Integer = 1
                    For j = 1 To tarpGraphicalTables(i).MaxSheets.GetUpperBound(0)
                        If tarpGraphicalTables(i).MaxSheets(j) <> "~DELETE~" Then
                            If curIndex <> j Then tarpGraphicalTables(i).MaxSheets(curIndex) = tarpGraphicalTables(i).MaxSheets(j)
                            curIndex = curIndex + 1
                        End If
                    Next
                    ReDim Preserve tarpGraphicalTables(i).MaxSheets(curIndex - 1)
                End If
            Next
        End If


        ' Reorders tarpParameters so that non-Difference parameters come first in their original
        ' relative order, followed by Difference parameters in theirs. For example, types
        ' Difference A, Normal B, Normal C become B, C, A. This runs on every path except the
        ' declined-deletion return and the error handler.
        Dim numNonDifferenceParams As Integer = 0
        ' newParams is sized to the collection count. With no parameters, the upper bound is -1,
        ' giving an empty array, and all three loops are skipped.
        Dim newParams(tarpParameters.Count - 1) As tarpParameterCollection.tarpParameter
        For i = 0 To tarpParameters.Count - 1
            ' Every slot is created in this first pass. Writes go to index numNonDifferenceParams,
            ' which never exceeds i, so the target slot already exists.
            newParams(i) = New tarpParameterCollection.tarpParameter
            If tarpParameters(i).ParameterType <> ParameterTypes.Difference Then
                newParams(numNonDifferenceParams).ParameterName = tarpParameters(i).ParameterName
                newParams(numNonDifferenceParams).ParameterType = tarpParameters(i).ParameterType
                ' Each node list is copied element by element into a new array with the same upper
                ' bound.
                ReDim newParams(numNonDifferenceParams).NodesInParameter(tarpParameters(i).NodesInParameter.GetUpperBound(0))
                For j = 0 To tarpParameters(i).NodesInParameter.GetUpperBound(0)
                    newParams(numNonDifferenceParams).NodesInParameter(j) = tarpParameters(i).NodesInParameter(j)
                Next
                numNonDifferenceParams = numNonDifferenceParams + 1
            End If
        Next
        'add difference parameters at the end of the list
        For i = 0 To tarpParameters.Count - 1
            ' The second pass continues the same counter, so Difference parameters fill the
            ' remaining slots. After both passes, the counter equals the parameter count.
            If tarpParameters(i).ParameterType = ParameterTypes.Difference Then
                newParams(numNonDifferenceParams).ParameterName = tarpParameters(i).ParameterName
                newParams(numNonDifferenceParams).ParameterType = tarpParameters(i).ParameterType
                ReDim newParams(numNonDifferenceParams).NodesInParameter(tarpParameters(i).NodesInParameter.GetUpperBound(0))
                For j = 0 To tarpParameters(i).NodesInParameter.GetUpperBound(0)
                    newParams(numNonDifferenceParams).NodesInParameter(j) = tarpParameters(i).NodesInParameter(j)
                Next
                numNonDifferenceParams = numNonDifferenceParams + 1
            End If
        Next
        'and return the modified list
        For i = 0 To tarpParameters.Count - 1
            ' The reordered values are written back into the existing collection entries,
            ' replacing name, type and node array, rather than replacing the entries themselves.
            tarpParameters(i).ParameterName = newParams(i).ParameterName
            tarpParameters(i).ParameterType = newParams(i).ParameterType
            tarpParameters(i).NodesInParameter = New String(newParams(i).NodesInParameter.GetUpperBound(0)) {}
            For j = 0 To tarpParameters(i).NodesInParameter.GetUpperBound(0)
                tarpParameters(i).NodesInParameter(j) = newParams(i).NodesInParameter(j)
            Next
        Next

        ' Exit Function keeps normal flow from running into ErrHandler. The caller receives
        ' whatever CheckDefinitions holds at this point.
        Exit Function
ErrHandler:
        ' Changes made before the error, such as removed objects, markers or reassigned
        ' SourceParameter values, remain in place. Only the returned text signals the failure.
        MsgBox("Error in CheckDefinitions Method of tarpSession object")
        Return "FATAL"
    End Function
#End Region


#End Region

#Region "PROPERTIES"

#End Region

End Class
End Namespace
#End Region
