' Builds a derived dataset from one or two source datasets, then saves its settings as a section
' of a session text file. DeriveData copies the A and B source settings onto the member datasets
' DataSetA and DataSetB. For "DataSet (A - B)" it loads both, writes node-by-timestep differences
' to a Derived.csv beside file A, and reloads this object from that CSV. For the other types it
' loads file A into this object and rewrites its values in place. WriteToSession writes the
' settings as key = value lines and encodes the output-timestep flags as All, an (output,skip)
' pattern or a T/F string.
Option Strict Off
Option Explicit On
Imports System.IO
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
    Partial Public Class tarpDerivedDataSetCollection
        Inherits CollectionBase

        ' A class which createse a new DataSet from existing DataSets Usual purpose is to
        ' more easily obtain Delta Time/Temp plots.
        Partial Public Class tarpDerivedDataSet
            Inherits tarpDataSetCollection.tarpDataSet

            ' Data Members

            ' Temporary Data Members



            ' These are the main ones - others are inherited from tarpDataSet

            Public Sub DeriveData(FormOutput As Boolean, Status As StatusBar, Progress As ProgressBar)

                ' Row positions looked up by node name; the checks below treat -1 as "node not
                ' present in that dataset".
                Dim NodeIndexA As Integer
                Dim NodeIndexB As Integer
                Dim i As Integer
                Dim j As Integer
                Dim EqualTimeSteps As Boolean = False

                ' First step is to retrieve the Data for Data Sets A and B
                DataSetA.SourceFile = SourceFileA
                ' The A and B settings are copied onto the two member datasets here so that their
                ' GetCSVData calls further down load the chosen files, formats and parameters.
                DataSetA.SourceFormat = SourceFormatA
                DataSetA.SourceParameter = SourceParameterA
                DataSetB.SourceFile = SourceFileB
                DataSetB.SourceFormat = SourceFormatB
                DataSetB.SourceParameter = SourceParameterB

                '********************************
                '************ DataSet(A - B)
                '********************************
                If DerivedType = "DataSet (A - B)" Then
                    Dim FSO2 As Common.FSO2 = New Common.FSO2

                    ' Out data temporarily goes into a "Derived.csv" file
                    SourceFormat = "CSV"
                    ' The derived CSV path depends only on the folder of file A, with the fixed
                    ' name Derived.csv.
                    SourceFile = FSO2.GetParentFolderName(SourceFileA) & "\Derived.csv"
                    SourceParameter = SourceParameterA
                    ' SourceFile now names the derived CSV, so the GetCSVData call on this object
                    ' after the Try block reads back exactly what is written here.
                    Dim objWriter As StreamWriterPlus = New StreamWriterPlus(SourceFile)
                    If IsNothing(objWriter) Then Stop
                    Try

                    ' Each member dataset gets this set's SheetName with a -A or -B suffix.
                    DataSetA.SheetName = SheetName & "-A"
                    DataSetB.SheetName = SheetName & "-B"
                    ' First, we get the valid data from the DataSets - for now we need all of it
                    DataSetA.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                    DataSetB.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)

                    ' Then we write the header
                    Dim StringData As String
                    ' Header row is "Node" followed by one column per timestep. The count comes
                    ' from this object's NoTimesteps, while the labels come from DataSetA.
                    StringData = "Node"
                    For j = 0 To NoTimesteps - 1
                        StringData = StringData & "," & DataSetA.TimeSteps(j)
                    Next j
                    objWriter.WriteLine(StringData)

                    ' If the Timesteps in DataSetA and DataSetB are equal we don't bother with 
                    ' interpolation of values...

                    EqualTimeSteps = True
                    ' The timesteps count as equal only when both counts match and every label
                    ' matches pair by pair. Only then can B's values be read directly at index j
                    ' without interpolation.
                    If DataSetA.NoTimesteps = DataSetB.NoTimesteps Then
                        For j = 0 To NoTimesteps - 1
                            If DataSetA.TimeSteps(j) <> DataSetB.TimeSteps(j) Then
                                EqualTimeSteps = False
                                Exit For
                            End If
                        Next j
                    Else
                        EqualTimeSteps = False
                    End If

                    If EqualTimeSteps = True Then
                        For i = 0 To NoNodes - 1
                            StringData = DataSetA.NodeList(i)
                            NodeIndexA = DataSetA.GetNodeIndex(NodeList(i))
                            NodeIndexB = DataSetB.GetNodeIndex(NodeList(i))
                            ' When either dataset lacks the node, no values are appended, and the
                            ' row is written with the node name alone.
                            If NodeIndexA <> -1 And NodeIndexB <> -1 Then
                                For j = 0 To NoTimesteps - 1

                                    ' Relative test: |A-B|/A is compared with SmallDifference
                                    ' taken as a percent. For example, with A=200, B=199.5 and
                                    ' SmallDifference=0.5, 0.5/200=0.0025 is below 0.005, so "0.0"
                                    ' is written. With B=198, 0.01 is not below it, so "2" is
                                    ' written.
                                    If Math.Abs((DataSetA.GetDataPoint(NodeIndexA, j) - DataSetB.GetDataPoint(NodeIndexB, j)) / DataSetA.GetDataPoint(NodeIndexA, j)) < SmallDifference / 100.0F Then
                                        StringData = StringData & ",0.0"
                                    Else
                                        StringData = StringData & "," & (DataSetA.GetDataPoint(NodeIndexA, j) - DataSetB.GetDataPoint(NodeIndexB, j)).ToString
                                    End If
                                Next j
                            Else
                            End If
                            objWriter.WriteLine(StringData)
                        Next i
                    Else
                        For i = 0 To NoNodes - 1
                            StringData = DataSetA.NodeList(i)
                            NodeIndexA = DataSetA.GetNodeIndex(NodeList(i))
                            NodeIndexB = DataSetB.GetNodeIndex(NodeList(i))
                            If NodeIndexA <> -1 And NodeIndexB <> -1 Then
                                For j = 0 To NoTimesteps - 1

                                    ' With unequal timesteps, B is interpolated for each of A's
                                    ' columns. An "SS" label passes -99999.0 as the time argument;
                                    ' any other label passes A's timestep label.
                                    If TimeSteps(j) = "SS" Then
                                        If Math.Abs((DataSetA.GetDataPoint(NodeIndexA, j) - DataSetB.InterpolateInArray(NodeIndexB, -99999.0F)) / DataSetA.GetDataPoint(NodeIndexA, j)) < SmallDifference / 100.0F Then
                                            StringData = StringData & ",0.0"
                                        Else
                                            StringData = StringData & "," & (DataSetA.GetDataPoint(NodeIndexA, j) - DataSetB.InterpolateInArray(NodeIndexB, -99999.0F)).ToString
                                        End If
                                    Else
                                        If Math.Abs((DataSetA.GetDataPoint(NodeIndexA, j) - DataSetB.InterpolateInArray(NodeIndexB, DataSetA.TimeSteps(j))) / DataSetA.GetDataPoint(NodeIndexA, j)) < SmallDifference / 100.0F Then
                                            StringData = StringData & ",0.0"
                                        Else
                                            StringData = StringData & "," & (DataSetA.GetDataPoint(NodeIndexA, j) - DataSetB.InterpolateInArray(NodeIndexB, DataSetA.TimeSteps(j))).ToString
                                        End If
                                    End If
                                Next j
                            Else
                            End If
                            objWriter.WriteLine(StringData)
                        Next i
                    End If
                    Finally
                        ' Finally closes the writer even if loading or writing throws, so the file
                        ' is released before this object reads it back.
                        objWriter.Close()
                    End Try

                    ' We Get the CSV Data for the superimposed DataSet
                    GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)

                    '********************************
                    '******** Other Derived DataSet
                    '********************************

                Else
                    ' The remaining types use file A alone. They load it into this object and then
                    ' modify its values in place.
                    SourceFormat = SourceFormatA
                    SourceFile = SourceFileA
                    SourceParameter = SourceParameterA

                    ' First, we get the valid data from the DataSet
                    GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)

                    ' DataSet(t)-DataSet(0)
                    If DerivedType = "T(t) - T(0)" Then
                        For i = 0 To NoNodes - 1
                            NodeIndexA = GetNodeIndex(NodeList(i))
                            ' Runs from the last timestep down, so the value at LastCycleStart is
                            ' overwritten (it becomes zero) only after all later timesteps have
                            ' subtracted its original value. For example, with LastCycleStart=0
                            ' and values 20,25,30, the result is 0,5,10.
                            For j = NoTimesteps - 1 To 0 Step -1
                                SetDataPoint(NodeIndexA, j, GetDataPoint(NodeIndexA, j) - GetDataPoint(NodeIndexA, LastCycleStart))
                            Next j
                        Next i

                        ' DataSet(t)-DataSet(Avg)
                    ElseIf DerivedType = "T(t) - T(Avg)" Then
                        ' CalculateMaxMinOverLastCycle must run first so that AvgOverLastCycle
                        ' holds a value for each node index before it is subtracted.
                        CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)

                        For i = 0 To NoNodes - 1
                            NodeIndexA = GetNodeIndex(NodeList(i))
                            For j = 0 To NoTimesteps - 1
                                SetDataPoint(NodeIndexA, j, GetDataPoint(NodeIndexA, j) - AvgOverLastCycle(NodeIndexA))
                            Next j
                        Next i

                        ' DataSet(t)-DataSet(Min)
                    ElseIf DerivedType = "T(t) - T(Min)" Then
                        ' Same as the average case, using MinOverLastCycle, so every value becomes
                        ' its height above that node's minimum over the last cycle.
                        CalculateMaxMinOverLastCycle(FormOutput, Status, Progress)

                        For i = 0 To NoNodes - 1
                            NodeIndexA = GetNodeIndex(NodeList(i))
                            For j = 0 To NoTimesteps - 1
                                SetDataPoint(NodeIndexA, j, GetDataPoint(NodeIndexA, j) - MinOverLastCycle(NodeIndexA))
                            Next j
                        Next i

                        ' dDataSet/dt
                    ElseIf DerivedType = "dT/dt" Then
                        For i = 0 To NoNodes - 1
                            NodeIndexA = GetNodeIndex(NodeList(i))
                            ' Backward differencing from the last timestep down to index 1 means
                            ' each step still reads the original value at j-1. Going forward would
                            ' subtract already-differenced values. Index 0 is never rewritten and
                            ' keeps its loaded value. Example: times 0 and 10 with values 100 and
                            ' 130 give 3.0 at index 1. An "SS" or non-numeric label on either side
                            ' stores -9999.99 instead.
                            For j = NoTimesteps - 1 To 1 Step -1
                                If TimeSteps(j) <> "SS" And IsNumeric(TimeSteps(j)) And TimeSteps(j - 1) <> "SS" And IsNumeric(TimeSteps(j - 1)) Then
                                    SetDataPoint(NodeIndexA, j, (GetDataPoint(NodeIndexA, j) - GetDataPoint(NodeIndexA, j - 1)) / (TimeSteps(j) - TimeSteps(j - 1)))
                                Else
                                    SetDataPoint(NodeIndexA, j, -9999.99)
                                End If
                            Next j
                        Next i

                    ElseIf DerivedType = "dT/dt * TimeIncr" Then
                        For i = 0 To NoNodes - 1
                            NodeIndexA = GetNodeIndex(NodeList(i))
                            For j = NoTimesteps - 1 To 1 Step -1
                                If TimeSteps(j) <> "SS" And IsNumeric(TimeSteps(j)) And TimeSteps(j - 1) <> "SS" And IsNumeric(TimeSteps(j - 1)) Then
                                    ' Same backward difference, evaluated left to right as (dT/dt)
                                    ' multiplied by TimeIncrement. For example, a slope of 3.0
                                    ' with TimeIncrement 60 stores 180.
                                    SetDataPoint(NodeIndexA, j, (GetDataPoint(NodeIndexA, j) - GetDataPoint(NodeIndexA, j - 1)) / (TimeSteps(j) - TimeSteps(j - 1)) * TimeIncrement)
                                Else
                                    SetDataPoint(NodeIndexA, j, -9999.99)
                                End If
                            Next j
                        Next i
                    End If

                End If
            End Sub

            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                ' A missing stream shows a message and returns before anything is written.
                If IsNothing(SessionTextStream) Then
                    MsgBox("Session Text Stream is not valid.  Exiting")
                    Exit Sub
                End If

                Dim i As Integer
                Dim j As Integer
                Dim TextLine As String

                ' Timestamped progress messages appear only when DebugDataset is set.
                Dim DebugText As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Beginning DataSet output to TextStream"
                If DebugDataset Then MsgBox(DebugText)

                Dim MatchingColumns As Boolean

                Dim OutputInterval As Integer
                Dim SkipInterval As Integer

                With SessionTextStream
                    ' Section header followed by key = value lines, each indented by two spaces.
                    .WriteLine("[DerivedDataSet]")
                    .WriteLine("  Type = " & DerivedType)
                    .WriteLine("  FileA = " & SourceFileA)
                    .WriteLine("  FormatA = " & SourceFormatA)
                    .WriteLine("  ParameterA = " & SourceParameterA)
                    .WriteLine("  FileB = " & SourceFileB)
                    .WriteLine("  FormatB = " & SourceFormatB)
                    .WriteLine("  ParameterB = " & SourceParameterB)
                    ' SmallDifference is written through Common.FormatPlus with the pattern
                    ' "0.0#####".
                    .WriteLine("  SmallDifference = " & Common.FormatPlus(SmallDifference, "0.0#####"))
                    .WriteLine("  TimeIncrement = " & TimeIncrement)

                    .WriteLine("  SheetName = " & SheetName)
                    .WriteLine("  Convert Time From = " & ConvertTimeFrom)
                    .WriteLine("  Convert Time To = " & ConvertTimeTo)
                    .WriteLine("  Convert Param1 From = " & ConvertParam1From)
                    .WriteLine("  Convert Param1 To = " & ConvertParam1To)
                    .WriteLine("  Convert Param2 From = " & ConvertParam2From)
                    .WriteLine("  Convert Param2 To = " & ConvertParam2To)
                    .WriteLine("  Filter = " & FilterOutput)
                    .WriteLine("  FilterCriteria = " & FilterCriteria)
                    .WriteLine("  ReferencedNodes = " & ReferencedNodesOnly)
                    .WriteLine("  IncludeMin = " & IncludeMin)
                    .WriteLine("  IncludeAvg = " & IncludeAvg)
                    .WriteLine("  IncludeMax = " & IncludeMax)
                    .WriteLine("  IncludeTimeMin = " & IncludeTimeMin)
                    .WriteLine("  IncludeTimeMax = " & IncludeTimeMax)
                    .WriteLine("  IncludeDelta = " & IncludeDelta)

                    .WriteLine("  SS Timestep Index = " & SSIndex)
                    ' The index of the steady-state timestep and the start and end indices of the
                    ' last transient cycle are saved alongside the settings.
                    .WriteLine("  TR Timestep Start Index = " & LastCycleStart)
                    .WriteLine("  TR Timestep End Index = " & LastCycleEnd)
                    TextLine = "  Output Timesteps = "
                    ' When the flag array is Nothing or there are no timesteps, the line is
                    ' written with no value after the equals sign.
                    If IsNothing(OutputTimeStepsBool) = False And NoTimesteps > 0 Then
                        ' We first check to see if all timesteps are to be output
                        MatchingColumns = True
                        ' Any false flag rules out "All" and moves on to the pattern or T/F
                        ' encodings.
                        For i = 0 To NoTimesteps - 1
                            If OutputTimeStepsBool(i) = False Then
                                MatchingColumns = False
                                Exit For
                            End If
                        Next i
                        ' Try to describe the flags as a repeating pattern: OutputInterval timesteps
                        ' output, then SkipInterval skipped. Example: TTFFFTTFFF is written as
                        ' (2,3).
                        If MatchingColumns = False Then
                            OutputInterval = 0
                            SkipInterval = 0
                            MatchingColumns = True
                            For i = 0 To NoTimesteps - 1
                                ' A false first flag means the sequence cannot start with an
                                ' output run, so the code falls back to the T/F string.
                                If OutputInterval = 0 And Not OutputTimeStepsBool(i) Then
                                    MatchingColumns = False
                                    Exit For
                                ElseIf OutputTimeStepsBool(i) And OutputInterval = 0 And SkipInterval = 0 Then
                                    If i < NoTimesteps - 1 Then
                                        If Not OutputTimeStepsBool(i + 1) Then
                                            ' OutputInterval is set at the end of the leading run
                                            ' of true flags. For TTFFF it becomes 2 at i=1.
                                            OutputInterval = i + 1
                                        End If
                                    End If
                                ElseIf Not OutputTimeStepsBool(i) And OutputInterval <> 0 And SkipInterval = 0 Then
                                    If i < NoTimesteps - 1 Then
                                        If OutputTimeStepsBool(i + 1) Then
                                            ' SkipInterval is the length of the first run of
                                            ' skipped timesteps. If that run reaches the end, it
                                            ' stays 0, and the check below fails at the next
                                            ' skipped step.
                                            SkipInterval = i + 1 - OutputInterval
                                        End If
                                    End If
                                ElseIf OutputInterval <> 0 And SkipInterval <> 0 Then
                                    ' Once both run lengths are known, the scan stops and the full
                                    ' sequence is checked below.
                                    Exit For
                                End If
                            Next i
                            i = 0
                            ' Walks the flags in alternating blocks of OutputInterval trues and
                            ' SkipInterval falses until the end or a mismatch. For TTFFFTTFFF it
                            ' reaches i=10 with no mismatch and writes "(2,3)". For TTFFFTFFFF,
                            ' the false at index 6 breaks the pattern, so "TTFFFTFFFF" is written.
                            ' If the first flag was false, OutputInterval stays 0 and the loop is
                            ' skipped.
                            While OutputInterval <> 0
                                For j = 1 To OutputInterval
                                    If Not OutputTimeStepsBool(i) Then
                                        MatchingColumns = False
                                        GoTo Finished_Output_TS_Check
                                    End If
                                    i = i + 1
                                    If i = NoTimesteps Then GoTo Finished_Output_TS_Check
                                Next j
                                For j = 1 To SkipInterval
                                    If OutputTimeStepsBool(i) Then
                                        MatchingColumns = False
                                        GoTo Finished_Output_TS_Check
                                    End If
                                    i = i + 1
                                    If i = NoTimesteps Then GoTo Finished_Output_TS_Check
                                Next j
                            End While
Finished_Output_TS_Check:
                            If MatchingColumns Then
                                TextLine = TextLine & "(" & OutputInterval & "," & SkipInterval & ")"
                            Else
                                For i = 0 To NoTimesteps - 1
                                    ' Fallback: one character per timestep, T for output and F for
                                    ' skipped.
                                    TextLine = TextLine & IIf(OutputTimeStepsBool(i), "T", "F")
                                Next i
                            End If
                        Else
                            TextLine = TextLine & "All"
                        End If
                    End If
                    ' The Output Timesteps line ends the section, and a blank line separates it
                    ' from whatever is written next.
                    .WriteLine(TextLine)
                    .WriteLine("")
                End With

                ' The closing debug message also appears only when DebugDataset is set.
                DebugText = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": DerivedDataSet written output to TextStream"
                If DebugDataset Then MsgBox(DebugText)
            End Sub


        End Class

    End Class
End Class
End Namespace
