' Writes one data set to comma-separated text: a header row of timestep labels, then one row per
' node, optionally filtered by a node range and split across numbered files once a row limit is
' reached. Values come from GetDataPoint, or from GetDataPointD when SourceFormat is "TMG". Each
' value is written as a plain number, as an '='-prefixed converted result, or as formula text that
' multiplies by factors from ConversionArray. The method also rewrites data-set state
' (OutputTimeStepsBool, the filtered cycle indexes, NoOutputTimeSteps, NoOutputNodes,
' OutputNodeList, OutputNodeIndexes), so later readers see what was actually written.
Imports System.IO
Imports System.Runtime.InteropServices
Imports My
Imports TARP.Common
Imports TARP.FortranTools
Imports TARP.MathTools

Namespace TARP
Partial Public Class tarpSession
    Inherits Control
    Partial Public Class tarpDataSetCollection
        Inherits CollectionBase
        Partial Public Class tarpDataSet

            ''' <summary>
            ''' Filename is ByRef: when it arrives empty it is replaced with a generated path, so
            ''' the caller gets back the name that was used. BaseMaxCols is the column budget for a
            ''' row, and BaseMaxRows is the row budget for a file. When FormOutput is True, Status
            ''' and Progress are used directly, so both must be supplied in that case.
            ''' </summary>
            Public Sub WriteDataToCSVFile(Optional ByRef Filename As String = "", Optional ByRef UseMatrixData As Boolean = False, _
                                          Optional ByRef TruncateTimesteps As Boolean = True, _
                                          Optional ByVal BaseMaxCols As Integer = 256, _
                                          Optional ByVal BaseMaxRows As Integer = 65536, _
                                          Optional ByVal FormOutput As Boolean = False, _
                                          Optional ByVal Status As Windows.Forms.StatusBar = Nothing, _
                                          Optional ByVal Progress As Windows.Forms.ProgressBar = Nothing)
                ' These columns are reserved ahead of the timestep columns. They are subtracted
                ' from BaseMaxCols when working out how many timestep columns fit.
                Const BaseTimeCols As Byte = 5
                Dim ts As StreamWriter
                Dim NodeIndex As Integer
                Dim cmdtext As String
                Dim i As Integer, j As Integer
                Dim startcol As Integer
                ' Path helper used for existence checks, base names, parent folders and extensions
                ' when default and split file names are built.
                Dim FSO As New FSO2
                Dim logmessage As String
                ' Set to True when a timestep cell is entered. It gates the step that appends
                ' formula text after the '=value' prefix.
                Dim CreatedExcel As Boolean = False
                Dim FStr As String
                ' Suffix counter used only while searching for an unused default file name.
                Dim k As Byte
                ' Stays True only while every timestep is selected. The value pass uses it to
                ' choose between plain numbers and '='-prefixed entries.
                Dim FirstCheck As Boolean
                Dim baserow As Integer
                Dim datatranspose As Boolean

                ' Any runtime error from here on jumps to L0, which reports it, closes the open
                ' writer and resets the progress controls.
                On Error GoTo L0

                ' Status panel 2 and the progress bar are cleared before work starts. The node
                ' loop below advances them.
                If FormOutput Then
                    Status.Panels(2).Text = ""
                    Progress.Visible = True
                    Progress.Value = 0
                End If

                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Defining file to write data"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)

                ' Sized for the worst case, in which every node is kept. The array is trimmed to
                ' NoOutputNodes after the node loop.
                ReDim OutputNodeList(0 To NoNodes - 1)

                ' With no name given, a default is built in the scratch folder from SheetName plus
                ' the log file's base name. If that file exists, _1, _2 and so on are inserted
                ' after the sheet name until a free name is found. Example: S1run.csv_TARP, then
                ' S1_1run.csv_TARP.
                If Filename = "" Then
                    MsgBox("Filename " & Filename & " not specified..defaulting to directory for source file.")
                    Filename = TARPScratchDirectory & "\" & SheetName & FSO.GetBaseName(LogFile) & ".csv_TARP"
                    k = 0
                    Do While FSO.FileExists(Filename)
                        k += 1
                        Filename = TARPScratchDirectory & "\" & SheetName & "_" & k.ToString & FSO.GetBaseName(LogFile) & ".csv_TARP"
                    Loop
                End If

                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Calling WriteDataToCSVFile"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)


                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Storing Data Filtering Criteria"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)

                ' The filter range is parsed once here and tested for each node with CheckRange in
                ' the node loop. An empty criterion sets FilterOutput itself to False, so
                ' filtering also stays off for any later call.
                Dim nr As New NodeRange
                If FilterOutput Then
                    If FilterCriteria.Trim = "" Then
                        MsgBox("No Filter Criteria specified for filtered output.  Resetting FilterOutput to False")
                        FilterOutput = False
                    Else
                        nr.StoreRange(FilterCriteria, Nothing)
                    End If
                End If

                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Opening TextStream"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)

                ' A Nothing result means the file could not be opened. The method then shows a
                ' message and returns before anything is written.
                ts = Common.OpenStreamWriter(Filename, True, True, True)

                If IsNothing(ts) Then
                    MsgBox("Filename " & Filename & " could not be accessed.  Please make sure it is not in use")
                    Exit Sub
                End If

                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": TextStream Opened"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)

                FirstCheck = True

                ' startcol becomes the number of timestep columns allowed per row: BaseMaxCols
                ' minus the reserved columns minus 2, less one for each enabled summary column.
                ' Example: 256 - 5 - 2 = 249, and with Min, Avg and Max enabled it drops to 246.
                ' baserow is the number of node rows per file, 65536 - 2 = 65534 by default.
                startcol = BaseTimeCols
                startcol = BaseMaxCols - startcol - 2
                baserow = BaseMaxRows - 2

                If IncludeMin Then startcol -= 1
                If IncludeAvg Then startcol -= 1
                If IncludeMax Then startcol -= 1
                If IncludeTimeMin Then startcol -= 1
                If IncludeTimeMax Then startcol -= 1
                If IncludeDelta Then startcol -= 1

                ' The first header cell reads Cond# when SourceParameter starts with "G", and
                ' Node# otherwise.
                If SourceParameter.Substring(0, 1) <> "G" Then
                    FStr = "Node#"
                Else
                    FStr = "Cond#"
                End If

                ' Header pass: counts the selected timesteps and appends one label for each. Once
                ' the count reaches startcol, every later timestep is deselected, so the value
                ' pass writes exactly the columns the header names.
                NoOutputTimeSteps = 0
                For j = 0 To NoTimesteps - 1
                    If OutputTimeStepsBool(j) Then
                        ' Reaching the limit warns once and clamps the filtered cycle and
                        ' steady-state indexes to startcol - 1, the last column that fits. It then
                        ' clears OutputTimeStepsBool from j onward, which also makes FirstCheck
                        ' False below.
                        If NoOutputTimeSteps = startcol Then
                            MsgBox("More Timesteps were found (" & NoTimesteps & ") than can be output (" & startcol & ") for " & SheetName & vbNewLine & "The data will be truncated in the ouptut" & vbNewLine & vbNewLine & _
                                   "Solution Options:" & vbNewLine & _
                                   "  1. Transpose the output" & vbNewLine & _
                                   "  2. Only output selected Timesteps" & vbNewLine & _
                                   "  3. Do not output Min, Avg, Max, etc if only a few more columns are needed" & vbNewLine & _
                                   "  4. Adjust the number of Group related columns output under Tools-Preferences Groups Tab")
                            If LastCycleStartFiltered > startcol Then LastCycleStartFiltered = startcol - 1
                            If LastCycleEndFiltered > startcol Then LastCycleEndFiltered = startcol - 1
                            If SSIndexFiltered > startcol Then SSIndexFiltered = startcol - 1
                            For tsIndex As Long = j To NoTimesteps - 1
                                OutputTimeStepsBool(tsIndex) = False
                            Next tsIndex
                            If Not LastCycleStartFiltered < startcol Then LastCycleStartFiltered = startcol - 1
                            If Not LastCycleEndFiltered < startcol Then LastCycleEndFiltered = startcol - 1
                            If Not SSIndexFiltered < startcol Then SSIndexFiltered = startcol - 1
                            Exit For
                        Else
                            ' A label is copied as it stands when no time conversion is set or the
                            ' label is not numeric. Otherwise the cell becomes a formula
                            ' multiplying the label by the time factor; for example, a label of 10
                            ' with a factor of 60 gives =10 * 60.
                            If ConvertTimeFrom = ConvertTimeTo Or Not IsNumericPlus(TimeSteps(j)) Then
                                FStr &= "," & TimeSteps(j)
                            Else
                                FStr &= ",=" & TimeSteps(j) & " * " & ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                            End If
                            NoOutputTimeSteps += 1
                        End If
                    End If
                Next j

                ' An end index of -1 is treated as unset and pointed at the last column that fits.
                If LastCycleEndFiltered = -1 Then LastCycleEndFiltered = startcol - 1

                ' FirstCheck stays True only when no timestep is deselected, whether by the user's
                ' selection or by the truncation above.
                For j = 0 To NoTimesteps - 1
                    If Not OutputTimeStepsBool(j) Then
                        FirstCheck = False
                        Exit For
                    End If
                Next j
                ' Only the untransposed layout is produced: timesteps run across the columns and
                ' nodes run down the rows.
                datatranspose = False

                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Output is not transposed"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)

                ' Numbers the output files. The first file keeps the given name, and later ones
                ' get 2, 3 and so on appended to the base name.
                Dim OutputRow As Byte = 1

                ts.WriteLine(FStr)

                logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Outputting Data"
                If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)

                Dim outputnode As Boolean
                NoOutputNodes = 0
                Dim Tailrow As Integer
                Dim StatusPercent As Integer
                ' Tailrow is the progress step in percent. The bar moves only when the node
                ' fraction passes the shown value plus 2. Example: with 1000 nodes it first shows
                ' 2% at i = 30 and 4% at i = 50.
                Tailrow = 2
                StatusPercent = 0

                For i = 0 To NoNodes - 1
                    If FormOutput And NoNodes > 0 Then
                        If Int((100 * i) / NoNodes) > StatusPercent + Tailrow Then
                            StatusPercent = StatusPercent + Tailrow
                            Status.Panels(2).Text = StatusPercent.ToString & "%"
                            Progress.Value = StatusPercent
                        End If
                    End If

                    ' For node-type sources, a leading '-' is stripped so that lookup and
                    ' filtering use the bare name. The marker is remembered in outputnode, kept on
                    ' the OutputNodeList entry, and restored on NodeList after the row.
                    If SourceParameter.Substring(0, 1) <> "G" Then
                        outputnode = False
                        If NodeList(i).Substring(0, 1) = "-" Then
                            outputnode = True
                            NodeList(i) = NodeList(i).Substring(1)
                        End If
                    End If
                    ' A node passes when filtering is off, or when the parsed filter range
                    ' contains its bare name.
                    If FilterOutput = False OrElse (FilterOutput = True AndAlso nr.CheckRange(NodeList(i), True)) Then
                        OutputNodeList(NoOutputNodes) = NodeList(i)
                        If outputnode Then OutputNodeList(NoOutputNodes) = "-" & NodeList(i)
                        NoOutputNodes += 1
                        cmdtext = NodeList(i)
                        ' Reused as the per-row column counter and reset for each node, so every
                        ' row stops at the same startcol limit as the header.
                        NoOutputTimeSteps = 0
                        ' GetNodeIndex gives -1 for a name it cannot find. Execution pauses here
                        ' only when a debugger is attached.
                        NodeIndex = GetNodeIndex(NodeList(i))
                        If NodeIndex = -1 AndAlso System.Diagnostics.Debugger.IsAttached Then System.Diagnostics.Debugger.Break()
                        ' Value pass: one cell per selected timestep, written in the same order as
                        ' the header labels.
                        For j = 0 To NoTimesteps - 1
                            If OutputTimeStepsBool(j) Then
                                CreatedExcel = True
                                ' The converted branch runs whenever some timestep was dropped,
                                ' either unit pair differs, or a rate's time unit differs. Only
                                ' when every timestep is kept and no unit changes does a row get
                                ' plain numbers without '='. The expression groups as (Not
                                ' FirstCheck OrElse Not A) Or Not B, which gives the same result
                                ' here.
                                If Not FirstCheck OrElse Not ConvertParam1From = ConvertParam1To Or Not ConvertParam2From = ConvertParam2To Or Not ConvertTimeFrom = ConvertTimeTo And SourceParameter.EndsWith("/DT") Then

                                    ' When the preference is anything other than Unchecked, the
                                    ' converted number is computed here and written after '='.
                                    ' Values below -9000 are written unconverted. Temperature
                                    ' ("T") gets a scale and an offset; for example, 100 with
                                    ' factors 2 and 5 becomes =205. Differences use only the
                                    ' scale, rates ending in /DT also divide by the time factor,
                                    ' and "Q""" divides by table 3.
                                    If tarpPreference.OutputResultForUnitConversionInsteadOfFormula <> CheckState.Unchecked Then
                                        ' Non-"TMG" sources read through GetDataPoint. The "TMG"
                                        ' branch below repeats the same cases using GetDataPointD.
                                        If SourceFormat <> "TMG" Then
                                            If SourceParameter = "T" Then
                                                If GetDataPoint(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)).Trim
                                                End If

                                            ElseIf SourceParameter = "DT" Then
                                                If GetDataPoint(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "DT/DT" Then
                                                If GetDataPoint(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "Q" Or SourceParameter = "DQ" Then
                                                If GetDataPoint(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "DQ/DT" Then
                                                If GetDataPoint(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "Q""" Then
                                                If GetDataPoint(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "G" Then

                                                ' Conductor rows use table 4 with the first unit
                                                ' pair for type "L", and table 3 with the second
                                                ' unit pair for type "R". Any other type adds no
                                                ' cell for this timestep.
                                                If NodeTypeList(i) = "L" Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)).Trim

                                                ElseIf NodeTypeList(i) = "R" Then
                                                    cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "C" Then
                                                ' "C" values are scaled by table 5 with no sentinel
                                                ' check.
                                                cmdtext &= ",=" & CStr(GetDataPoint(NodeIndex, j) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)).Trim

                                            End If
                                        Else
                                            ' Same per-parameter cases as above, with values read
                                            ' through GetDataPointD.
                                            If SourceParameter = "T" Then
                                                If GetDataPointD(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) + ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)).Trim
                                                End If
                                            ElseIf SourceParameter = "DT" Then
                                                If GetDataPointD(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)).Trim
                                                End If
                                            ElseIf SourceParameter = "DT/DT" Then
                                                If GetDataPointD(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)).Trim
                                                End If
                                            ElseIf SourceParameter = "Q" Or SourceParameter = "DQ" Then
                                                If GetDataPointD(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)).Trim
                                                End If
                                            ElseIf SourceParameter = "DQ/DT" Then
                                                If GetDataPointD(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "Q""" Then
                                                If GetDataPointD(NodeIndex, j) < -9000 Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j)).Trim
                                                Else
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) / ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "G" Then

                                                If NodeTypeList(i) = "L" Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)).Trim

                                                ElseIf NodeTypeList(i) = "R" Then
                                                    cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)).Trim
                                                End If

                                            ElseIf SourceParameter = "C" Then
                                                cmdtext &= ",=" & CStr(GetDataPointD(NodeIndex, j) * ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)).Trim

                                            End If
                                        End If

                                    Else
                                        ' With the preference Unchecked, only '=' and the raw
                                        ' value are written here. The conversion is appended as
                                        ' formula text in the next step, so a cell reads like
                                        ' =12.5 * 2 + 5.
                                        If SourceFormat <> "TMG" Then
                                            cmdtext &= ",=" & GetDataPoint(NodeIndex, j)
                                        Else
                                            cmdtext &= ",=" & GetDataPointD(NodeIndex, j)
                                        End If

                                    End If
                                    ' CreatedExcel is always True here because it is set when the
                                    ' timestep is entered. Under the Unchecked preference, factors
                                    ' are appended to the '=value' text. Sentinels below -9000,
                                    ' and the first timestep (j = 0) for "DT", "DT/DT" and
                                    ' "DQ/DT", get "* 0" so that the cell evaluates to 0.
                                    If CreatedExcel Then
                                        If tarpPreference.OutputResultForUnitConversionInsteadOfFormula <> CheckState.Unchecked Then
                                            ' Do nothing
                                        Else
                                            If SourceFormat <> "TMG" Then
                                                If SourceParameter = "T" Then
                                                    If GetDataPoint(NodeIndex, j) < -9000 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                                                        cmdtext &= " + " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                                                    End If

                                                ElseIf SourceParameter = "DT" Then
                                                    If GetDataPoint(NodeIndex, j) < -9000 Or j = 0 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                                                    End If

                                                ElseIf SourceParameter = "DT/DT" Then
                                                    ' Example: a value of 4 with a scale of 2 and a time
                                                    ' factor of 60 ends up as =4 * 2 / 60.
                                                    If GetDataPoint(NodeIndex, j) < -9000 Or j = 0 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) & " / " & ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                                                    End If

                                                ElseIf SourceParameter = "Q" Or SourceParameter = "DQ" Then
                                                    If GetDataPoint(NodeIndex, j) < -9000 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                                                    End If

                                                ElseIf SourceParameter = "DQ/DT" Then
                                                    If GetDataPoint(NodeIndex, j) < -9000 Or j = 0 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) & " / " & ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                                                    End If

                                                ElseIf SourceParameter = "Q""" Then
                                                    If GetDataPoint(NodeIndex, j) < -9000 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                                                        cmdtext &= " / " & ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                                                    End If

                                                ElseIf SourceParameter = "G" Then

                                                    ' Table choice by node type matches the computed
                                                    ' branch: table 4 for "L" and table 3 with the
                                                    ' second unit pair for "R".
                                                    If NodeTypeList(i) = "L" Then
                                                        cmdtext &= " * " & ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)

                                                    ElseIf NodeTypeList(i) = "R" Then
                                                        cmdtext &= " * " & ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                                                    End If

                                                ElseIf SourceParameter = "C" Then
                                                    cmdtext &= " * " & ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)

                                                End If
                                            ElseIf SourceFormat = "TMG" Then
                                                ' Same formula suffixes as the non-"TMG" branch,
                                                ' with the sentinel test reading GetDataPointD.
                                                If SourceParameter = "T" Then
                                                    If GetDataPointD(NodeIndex, j) < -9000 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                                                        cmdtext &= " + " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 1)
                                                    End If

                                                ElseIf SourceParameter = "DT" Then
                                                    If GetDataPointD(NodeIndex, j) < -9000 Or j = 0 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 0)
                                                    End If

                                                ElseIf SourceParameter = "DT/DT" Then
                                                    If GetDataPointD(NodeIndex, j) < -9000 Or j = 0 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(1, ConvertParam1From, ConvertParam1To, 0) & " / " & ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                                                    End If

                                                ElseIf SourceParameter = "Q" Or SourceParameter = "DQ" Then
                                                    If GetDataPointD(NodeIndex, j) < -9000 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                                                    End If

                                                ElseIf SourceParameter = "DQ/DT" Then
                                                    If GetDataPointD(NodeIndex, j) < -9000 Or j = 0 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(2, ConvertParam1From, ConvertParam1To, 0) & " / " & ConversionArray(0, ConvertTimeFrom, ConvertTimeTo, 0)
                                                    End If

                                                ElseIf SourceParameter = "Q""" Then
                                                    If GetDataPointD(NodeIndex, j) < -9000 Then
                                                        cmdtext &= "* 0"
                                                    Else
                                                        cmdtext &= " * " & ConversionArray(2, ConvertParam1From, ConvertParam1To, 0)
                                                        cmdtext &= " / " & ConversionArray(3, ConvertParam1From, ConvertParam1To, 0)
                                                    End If

                                                ElseIf SourceParameter = "G" Then

                                                    If NodeTypeList(i) = "L" Then
                                                        cmdtext &= " * " & ConversionArray(4, ConvertParam1From, ConvertParam1To, 0)

                                                    ElseIf NodeTypeList(i) = "R" Then
                                                        cmdtext &= " * " & ConversionArray(3, ConvertParam2From, ConvertParam2To, 0)
                                                    End If

                                                ElseIf SourceParameter = "C" Then
                                                    cmdtext &= " * " & ConversionArray(5, ConvertParam1From, ConvertParam1To, 0)

                                                End If
                                            End If
                                        End If
                                    End If
                                Else
                                    ' Plain path: every timestep is kept and no unit changes, so
                                    ' the raw value is written without '='. An unknown node (index
                                    ' -1) adds no cell here, leaving a row that holds only its
                                    ' name.
                                    If NodeIndex <> -1 Then
                                        If SourceFormat = "TMG" Then
                                            If NoOutputTimeSteps = 0 Then
                                                cmdtext &= "," & GetDataPointD(NodeIndex, j)
                                            Else
                                                cmdtext &= "," & GetDataPointD(NodeIndex, j)
                                            End If
                                        Else
                                            If NoOutputTimeSteps = 0 Then
                                                cmdtext &= "," & GetDataPoint(NodeIndex, j)
                                            Else
                                                cmdtext &= "," & GetDataPoint(NodeIndex, j)
                                            End If
                                        End If
                                    End If
                                End If
                                ' Counts every selected timestep even when no cell was added. The
                                ' row stops at startcol, the same limit the header used.
                                NoOutputTimeSteps += 1

                                If NoOutputTimeSteps = startcol Then
                                    Exit For
                                End If
                            End If
                        Next j

                        ' Raw values of 1E+36 or -1E+36 become empty cells because the number
                        ' after the comma is dropped. Converted cells start with ",=" and do not
                        ' match these patterns.
                        If cmdtext.IndexOf("E+36") <> -1 Then
                            cmdtext = cmdtext.Replace(",-1E+36", ",")
                            cmdtext = cmdtext.Replace(",1E+36", ",")
                        End If

                        ts.WriteLine(cmdtext)

                        ' After every baserow kept nodes, the current file is closed and the next
                        ' numbered file is opened with the same header. Example: with baserow
                        ' 65534, the 65534th kept node closes data.csv and opens data2.csv.
                        If NoOutputNodes Mod baserow = 0 Then
                            logmessage = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Splitting data over multiple sheets"
                            If DebugDataset And Not IsNothing(LogStream) Then LogStream.Write(logmessage)
                            ts.Close()
                            ts = Nothing
                            OutputRow += 1
                            ts = Common.OpenStreamWriter(FSO.GetParentFolderName(Filename) & "\" & FSO.GetBaseName(Filename) & OutputRow & "." & FSO.GetExtensionName(Filename), True, True, True)
                            ts.WriteLine(FStr)
                        End If
                    End If
                    If outputnode Then
                        NodeList(i) = "-" & NodeList(i)
                    End If
                Next i

                ' OutputNodeList is trimmed to the kept nodes. OutputNodeIndexes is filled with 0
                ' to NoOutputNodes - 1, which are positions in written order, not indexes into
                ' NodeList.
                ReDim Preserve OutputNodeList(0 To NoOutputNodes - 1)
                ReDim Preserve OutputNodeIndexes(0 To NoOutputNodes - 1)
                For i = 0 To NoOutputNodes - 1
                    OutputNodeIndexes(i) = i
                Next i

                ' Closes the last open file, which is the newest split file when the output was
                ' split.
                If Not IsNothing(ts) Then ts.Close()

                ' Clears the status text and resets the progress value once all rows are written.
                If FormOutput Then
                    Status.Panels(2).Text = ""
                    Progress.Visible = True
                    Progress.Value = 0
                End If
                Exit Sub
' Error handler: shows the error text, closes the writer if one is open, and resets the progress
' controls. By this point Filename may already hold the generated default, and the shared data-set
' state may be partly updated.
L0:
                MsgBox("Error in WriteDataToCSVFile:" & Err.Description)
                If Not IsNothing(ts) Then ts.Close()
                If FormOutput Then
                    Status.Panels(2).Text = ""
                    Progress.Visible = True
                    Progress.Value = 0
                End If
                Exit Sub
                Resume

            End Sub

        End Class
    End Class
End Class
End Namespace
