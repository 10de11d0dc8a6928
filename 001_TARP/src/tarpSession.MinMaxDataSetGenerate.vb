#Region "Imports"
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Collections.ObjectModel
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Imports System.ComponentModel
Imports Microsoft.VisualBasic.ApplicationServices
#End Region

Namespace TARP

Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Region "tarpSession.tarpMinMaxDataSetCollection.tarpMinMaxDataSet.GenerateMinMaxData - GENERATES TARP Max-Min Data Sets"
    ''' <summary>
    ''' This class stores a collection of tarpDataSets
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class tarpMinMaxDataSetCollection
        Inherits CollectionBase

        Partial Public Class tarpMinMaxDataSet
            Inherits tarpDataSetCollection.tarpDataSet

#Region "Sub GenerateMinMaxData"
            ''' <summary>
            ''' The tarpMinMaxDataSet.GenerateMinMaxData Routine is used to generate a TARP Minimum-Maximum Data Set
            ''' </summary>
            ''' <param name="FormOutput">A boolean flag indicating whether or not output is actively being processed to the calling form.  If the calling form is no longer available (for example if this routine was invoked from a TARP method), then a value of FALSE should be passed here.  The default is to pass TRUE.</param>
            ''' <param name="Status">The calling form Status Bar or NULL (if the calling form is not being used).</param>
            ''' <param name="Progress">The calling form Progress Bar or NULL (if the calling form is not being used).</param>
            ''' <remarks>Use this routine to generate Min-Max TARP DataSets</remarks>
            Public Sub GenerateMinMaxData(ByVal FormOutput As Boolean, ByVal Status As StatusBar, ByVal Progress As ProgressBar)
                Dim FileCNT As Integer, NodeCNT As Integer, i As Integer, k As Integer

                Dim OriginalFileList As String = ""
                Dim Thread1 As Threading.Thread
                On Error GoTo ErrorHandler

                ' When FormOutput is True, Status and Progress must not be Nothing.
                If FormOutput = True Then
                    Progress.Visible = True
                End If

                'Instantiate data sets and set basic data
                MaxDataSet = New tarpDataSetCollection.tarpDataSet
                ' Both result sets are replaced at the start, so after an error they hold partly
                ' filled data.
                MinDataSet = New tarpDataSetCollection.tarpDataSet
                ' For example, SheetName "Temp" gives "MaxTemp" and "MinTemp".
                MaxDataSet.SheetName = "Max" & SheetName
                MinDataSet.SheetName = "Min" & SheetName
                MinDataSet.SourceParameter = SourceParameter
                MaxDataSet.SourceParameter = SourceParameter

                MinDataSet.SourceFormat = SourceFormat
                MaxDataSet.SourceFormat = SourceFormat

                'Define max-min data set boundaries
                MaxDataSet.NoTimesteps = SourceFiles.GetUpperBound(0) + 1
                ReDim MaxDataSet.TimeSteps(MaxDataSet.NoTimesteps - 1)
                ReDim MaxDataSet.OutputTimeSteps(MaxDataSet.NoTimesteps - 1)
                ReDim MaxDataSet.OutputTimeStepsBool(MaxDataSet.NoTimesteps - 1)
                MinDataSet.NoTimesteps = SourceFiles.GetUpperBound(0) + 1
                ReDim MinDataSet.TimeSteps(MinDataSet.NoTimesteps - 1)
                ReDim MinDataSet.OutputTimeSteps(MaxDataSet.NoTimesteps - 1)
                ReDim MinDataSet.OutputTimeStepsBool(MaxDataSet.NoTimesteps - 1)

                'Process data
                For FileCNT = 0 To SourceFiles.GetUpperBound(0)
                    'Set timestep to the date folder path
                    If FileIO.FileSystem.GetName(SourceFiles(FileCNT)).ToUpper = "SIZES" Then 'If these files are the sizing check files:
                        Dim TmpPath As String = FileIO.FileSystem.GetParentPath(SourceFiles(FileCNT))
                        ' Sizing files take their label from the parent folder, for every file and
                        ' not just the first half. For example, a path ending in \Case1\SIZES
                        ' gives "Case1".
                        TmpPath = Microsoft.VisualBasic.Mid(TmpPath, InStrRev(TmpPath, "\", , CompareMethod.Text) + 1)
                        MaxDataSet.TimeSteps(FileCNT) = TmpPath
                        MinDataSet.TimeSteps(FileCNT) = TmpPath
                        MaxDataSet.OutputTimeSteps(FileCNT) = TmpPath
                        MinDataSet.OutputTimeSteps(FileCNT) = TmpPath
                    Else
                        ' Only the first half of the files is read in this loop, because the test
                        ' is FileCNT < Int(UpperBound / 2) + 1. With 5 files (upper bound 4) that
                        ' covers FileCNT 0 to 2. With 4 files (upper bound 3) Int(1.5) is 1, so it
                        ' covers FileCNT 0 to 1. The remaining files only have their path added to
                        ' OriginalFileList here.
                        If FileCNT < Int(SourceFiles.GetUpperBound(0) / 2) + 1 Then
                            ' Other files use their file name as the label; files in the second
                            ' half get no label in this loop.
                            MaxDataSet.TimeSteps(FileCNT) = FileIO.FileSystem.GetName(SourceFiles(FileCNT))
                            MinDataSet.TimeSteps(FileCNT) = FileIO.FileSystem.GetName(SourceFiles(FileCNT))
                            MaxDataSet.OutputTimeSteps(FileCNT) = FileIO.FileSystem.GetName(SourceFiles(FileCNT))
                            MinDataSet.OutputTimeSteps(FileCNT) = FileIO.FileSystem.GetName(SourceFiles(FileCNT))
                        End If
                    End If

                    ' Every file, in both halves, is marked for output.
                    MaxDataSet.OutputTimeStepsBool(FileCNT) = True
                    MinDataSet.OutputTimeStepsBool(FileCNT) = True

                    If FormOutput = True Then
                        If FileCNT < Int(SourceFiles.GetUpperBound(0) / 2) + 1 Then
                            Status.Panels(0).Text = SheetName & ":Processing MinMax (" & MinDataSet.TimeSteps(FileCNT) & ")..."
                            ' The status shows the share of all files, while the bar doubles it
                            ' because only half the files are read here. Example with 10 files at
                            ' FileCNT 3: status 30%, check value 60, bar Int(3 / 10 * 200) = 60.
                            ' The check keeps values above 100 away from the bar.
                            Status.Panels(2).Text = Int((FileCNT / (SourceFiles.GetUpperBound(0) + 1)) * 100).ToString & "%"
                            If Int((FileCNT / (SourceFiles.GetUpperBound(0) + 1)) * 100 * 2) <= 100 Then
                                Progress.Value = Int((FileCNT / (SourceFiles.GetUpperBound(0) + 1)) * 100 * 2)
                            End If
                        End If
                    End If

                    If FileCNT < Int(SourceFiles.GetUpperBound(0) / 2) + 1 Then
                        Dim TmpDataSet As New tarpDataSetCollection.tarpDataSet

                        'Read data from file and set timestep & source file
                        With TmpDataSet
                            ' Inside this With block, names with a leading dot belong to
                            ' TmpDataSet. Names without one, such as the master filter copied
                            ' below and StartTime, belong to this min-max set itself.
                            .SourceFile = SourceFiles(FileCNT)
                            .SourceFormat = SourceFormat
                            .SourceParameter = SourceParameter
                            'Indicates no filtering is to occur...
                            If ProcessAllTimesteps = True Then
                                .SSIndex = -1
                                .LastCycleStart = -1
                                .LastCycleEnd = -1
                            End If
                            .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, False, Nothing, Nothing, False, "", Nothing)

                            'If file was read correctly, apply filters...
                            If OutputTimeStepsBool.GetUpperBound(0) + 1 = NoTimesteps Then
                                ' The master filter is copied only when its flag array length
                                ' equals NoTimesteps. The copy indexes TmpDataSet by the master's
                                ' count, so each file needs at least that many timesteps;
                                ' otherwise the error handler is reached.
                                TmpDataSet.LastCycleStart = LastCycleStart
                                TmpDataSet.LastCycleEnd = LastCycleEnd
                                TmpDataSet.LastCycleStartFiltered = LastCycleStartFiltered
                                TmpDataSet.LastCycleEndFiltered = LastCycleEndFiltered

                                'Apply filters to all data (as determined by the master data set)
                                For k = NoTimesteps - 1 To 0 Step -1
                                    TmpDataSet.OutputTimeStepsBool(k) = OutputTimeStepsBool(k)
                                Next k
                                TmpDataSet.OutputTimeSteps = OutputTimeSteps
                                TmpDataSet.NoOutputTimeSteps = NoOutputTimeSteps
                            End If

                            'Filter to range (Start/End), if either value is specified:
                            If StartTime.Trim <> "" And IsNumericPlus(StartTime) = True Then
                                ' Rebuilds the file's filter from its numeric timesteps within
                                ' the range; non-numeric ones such as SS are never kept. Example:
                                ' timesteps SS, 0, 10, 20, 30 with StartTime 10 and EndTime 20
                                ' keep indices 2 and 3. That gives OutputTimeSteps {"10", "20"},
                                ' LastCycleEnd 3, LastCycleEndFiltered 1 and NoOutputTimeSteps 2.
                                k = 0
                                ReDim .OutputTimeStepsBool(.NoTimesteps - 1)
                                ReDim .OutputTimeSteps(.NoTimesteps - 1)
                                .LastCycleStart = -1
                                .LastCycleEnd = -1
                                For i = 0 To .NoTimesteps - 1
                                    If IsNumericPlus(.TimeSteps(i)) AndAlso CDbl(.TimeSteps(i)) >= CDbl(StartTime) Then
                                        If EndTime.Trim = "" Then
                                            If .LastCycleStart = -1 Then
                                                .LastCycleStart = i
                                                .LastCycleStartFiltered = k
                                            End If
                                            .LastCycleEnd = i
                                            .LastCycleEndFiltered = k
                                            .OutputTimeStepsBool(i) = True
                                            .OutputTimeSteps(k) = .TimeSteps(i)
                                            k = k + 1
                                        Else
                                            If IsNumericPlus(EndTime) = True AndAlso CDbl(.TimeSteps(i)) <= CDbl(EndTime) Then
                                                If .LastCycleStart = -1 Then
                                                    .LastCycleStart = i
                                                    .LastCycleStartFiltered = k
                                                End If
                                                .LastCycleEnd = i
                                                .LastCycleEndFiltered = k
                                                .OutputTimeStepsBool(i) = True
                                                .OutputTimeSteps(k) = .TimeSteps(i)
                                                k = k + 1
                                            Else
                                                .OutputTimeStepsBool(i) = False
                                            End If
                                        End If
                                    End If
                                Next i
                                .NoOutputTimeSteps = k
                                ' If nothing is in range, k is 0 and this leaves OutputTimeSteps
                                ' as an empty array.
                                ReDim Preserve .OutputTimeSteps(k - 1)

                            Else
                                'Apply CYCLEx filtering
                                If TmpDataSet.OutputTimeStepsBool.GetUpperBound(0) + 1 = TmpDataSet.NoTimesteps Then
                                    'Just use the pre-defined cycle
                                Else
                                    ' Existing filters win: first the file's own full-length
                                    ' filter, then cycle bounds already set on the file's set. The cycle
                                    ' is searched only when neither exists.
                                    If .LastCycleStart <> -1 And .LastCycleEnd <> -1 Then
                                        'Just use the pre-defined cycle
                                    Else
                                        'Set SSIndex to -1 so that no steady state problem exists...
                                        .SSIndex = -1
                                        .SSIndexFiltered = -1

                                        .LastCycleStart = -1
                                        .LastCycleStartFiltered = -1
                                        .LastCycleEnd = -1
                                        .LastCycleEndFiltered = -1

                                        'Default to entire simulation if all filters don't exists....
                                        ReDim .OutputTimeStepsBool(.NoTimesteps - 1)
                                        ReDim .OutputTimeSteps(.NoTimesteps - 1)
                                        For i = .NoTimesteps - 1 To 0 Step -1
                                            .OutputTimeStepsBool(i) = True
                                            .OutputTimeSteps(i) = .TimeSteps(i)
                                        Next i
                                        .NoOutputTimeSteps = .NoTimesteps

                                        'Find Last Cycle Start - End: constant intervals of numeric timesteps
                                        For i = .NoTimesteps - 1 To 0 Step -1
                                            'See if numeric timestep values exists (rather than SS, SSINI or Initial, etc...):
                                            If .LastCycleEnd = -1 Then
                                                ' If the last timestep is not numeric there is no
                                                ' cycle: both bounds stay -1 and SSIndex is set to
                                                ' that step.
                                                If IsNumericPlus(.TimeSteps(i)) = True Then
                                                    .LastCycleEnd = i
                                                    .LastCycleEndFiltered = i
                                                Else
                                                    'No (known) output variation...
                                                    .LastCycleEnd = -1
                                                    .LastCycleStart = -1
                                                    .LastCycleEndFiltered = -1
                                                    .LastCycleStartFiltered = -1

                                                    .SSIndex = i
                                                    .SSIndexFiltered = i
                                                    Exit For

                                                End If
                                            Else
                                                If .LastCycleStart = -1 AndAlso IsNumericPlus(.TimeSteps(i)) Then
                                                    'Loop through values until a steady state value is discovered...
                                                    If i > 0 AndAlso IsNumericPlus(.TimeSteps(i - 1)) Then
                                                        ' The cycle start is the point where the timestep
                                                        ' value drops below the one before it, found by
                                                        ' scanning backwards from the last numeric timestep;
                                                        ' values are compared as Single. Example: timesteps
                                                        ' SS, 0, 5, 10, 0, 5, 10 give LastCycleEnd 6 and
                                                        ' LastCycleStart 4, since 0 at index 4 is below 10
                                                        ' at index 3.
                                                        If CSng(.TimeSteps(i)) < CSng(.TimeSteps(i - 1)) Then
                                                            .LastCycleStart = i
                                                            ' Filtered and raw indices are equal here because
                                                            ' every timestep was just marked for output.
                                                            .LastCycleStartFiltered = i
                                                        End If
                                                    Else
                                                        ' Reaching index 0 with a numeric value makes the
                                                        ' whole run one cycle starting at 0.
                                                        If i = 0 And IsNumericPlus(.TimeSteps(i)) Then
                                                            .LastCycleStart = i
                                                            .LastCycleStartFiltered = i
                                                            .SSIndex = -1
                                                            .SSIndexFiltered = -1
                                                        End If
                                                    End If
                                                ElseIf .TimeSteps(i).ToUpper = "SS" Then
                                                    ' Reaching SS before any drop makes the cycle begin
                                                    ' just after it, at i + 1, and records the SS row in
                                                    ' SSIndex.
                                                    If .LastCycleStart = -1 And .LastCycleEnd <> -1 Then .LastCycleStart = i + 1
                                                    'Loop through filtered output timesteps and store the corresponding filtered index for reference....
                                                    For k = i + 1 To .OutputTimeSteps.GetUpperBound(0)
                                                        If .OutputTimeStepsBool(k) = True Then
                                                            .LastCycleStartFiltered = k
                                                            Exit For
                                                        End If
                                                    Next k
                                                    .SSIndex = i
                                                    .SSIndexFiltered = i
                                                    Exit For
                                                ElseIf .TimeSteps(i).ToUpper = "INITIAL" Then
                                                    ' Reaching INITIAL makes the cycle begin at the
                                                    ' INITIAL row itself, and SSIndex stays -1.
                                                    If .LastCycleStart = -1 And .LastCycleEnd <> -1 Then .LastCycleStart = i
                                                    'Loop through filtered output timesteps and store the corresponding filtered index for reference....
                                                    For k = i + 1 To .OutputTimeSteps.GetUpperBound(0)
                                                        If .OutputTimeStepsBool(k) = True Then
                                                            .LastCycleStartFiltered = k
                                                            Exit For
                                                        End If
                                                    Next k
                                                    Exit For
                                                Else
                                                    'Keep Scanning!
                                                End If
                                            End If
                                        Next i

                                    End If
                                    ' If no end was found, the filtered end falls back to the last
                                    ' output index, NoOutputTimeSteps - 1.
                                    If .LastCycleEndFiltered <= -1 Then .LastCycleEndFiltered = .NoOutputTimeSteps - 1
                                End If
                            End If

                            'Calculate max-min values for the file....
                            .CalculateMaxMinOverLastCycle(False, Nothing, Nothing)

                            'Store max and min data into the max and min DataSet's TmpNodeList/TmpData
                            If FileCNT = 0 Then
                                ' Node lists for both result sets come from file 0 only, and later
                                ' files are matched against this list, so nodes that appear only
                                ' in later files are dropped. VaryingData has one row per node and
                                ' one column per source file, including the files not read in this
                                ' loop.
                                ReDim MaxDataSet.NodeList(TmpDataSet.NoNodes - 1)
                                ReDim MaxDataSet.NodeListSorted(TmpDataSet.NoNodes - 1)
                                ReDim MaxDataSet.OutputNodeList(TmpDataSet.NoNodes - 1)
                                ReDim MaxDataSet.VaryingNodeList(TmpDataSet.NoNodes - 1)
                                ReDim MaxDataSet.VaryingNodeIndexes(TmpDataSet.NoNodes - 1)
                                ReDim MaxDataSet.VaryingData(TmpDataSet.NoNodes - 1, SourceFiles.GetUpperBound(0))
                                ReDim MinDataSet.NodeList(TmpDataSet.NoNodes - 1)
                                ReDim MinDataSet.NodeListSorted(TmpDataSet.NoNodes - 1)
                                ReDim MinDataSet.OutputNodeList(TmpDataSet.NoNodes - 1)
                                ReDim MinDataSet.VaryingNodeList(TmpDataSet.NoNodes - 1)
                                ReDim MinDataSet.VaryingNodeIndexes(TmpDataSet.NoNodes - 1)
                                ReDim MinDataSet.VaryingData(TmpDataSet.NoNodes - 1, SourceFiles.GetUpperBound(0))
                                OriginalFileList = SourceFiles(0)
                                For k = 0 To TmpDataSet.NoNodes - 1
                                    MaxDataSet.NodeList(k) = TmpDataSet.NodeListSorted(k)
                                    MaxDataSet.NodeListSorted(k) = TmpDataSet.NodeListSorted(k)
                                    MaxDataSet.OutputNodeList(k) = TmpDataSet.NodeListSorted(k)
                                    MaxDataSet.VaryingNodeList(k) = TmpDataSet.NodeListSorted(k)
                                    ' VaryingNodeIndexes start as 0, 1, 2, ... and are passed to
                                    ' the sort together with VaryingNodeList.
                                    MaxDataSet.VaryingNodeIndexes(k) = k
                                    MaxDataSet.NoNodes = TmpDataSet.NoNodes
                                    MaxDataSet.NoOutputNodes = TmpDataSet.NoOutputNodes
                                    MaxDataSet.NoOutputTimeSteps = TmpDataSet.NoOutputTimeSteps
                                    MinDataSet.NodeList(k) = TmpDataSet.NodeListSorted(k)
                                    MinDataSet.NodeListSorted(k) = TmpDataSet.NodeListSorted(k)
                                    MinDataSet.OutputNodeList(k) = TmpDataSet.NodeListSorted(k)
                                    MinDataSet.VaryingNodeList(k) = TmpDataSet.NodeListSorted(k)
                                    MinDataSet.VaryingNodeIndexes(k) = k
                                    MinDataSet.NoNodes = TmpDataSet.NoNodes
                                    MinDataSet.NoOutputNodes = TmpDataSet.NoOutputNodes
                                    MinDataSet.NoOutputTimeSteps = TmpDataSet.NoOutputTimeSteps
                                Next k
                                QuickSort(MaxDataSet.NodeListSorted, 0, TmpDataSet.NoNodes - 1, True, Common.CompareOptions.LongThenString, "Unknown", False)
                                QuickSort(MaxDataSet.VaryingNodeList, 0, TmpDataSet.NoNodes - 1, True, Common.CompareOptions.LongThenString, MaxDataSet.VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                                QuickSort(MinDataSet.NodeListSorted, 0, TmpDataSet.NoNodes - 1, True, Common.CompareOptions.LongThenString, "Unknown", False)
                                QuickSort(MinDataSet.VaryingNodeList, 0, TmpDataSet.NoNodes - 1, True, Common.CompareOptions.LongThenString, MaxDataSet.VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "Unknown", False)
                            Else
                                ' OriginalFileList joins paths with "|" in SourceFiles order, for
                                ' example "a.csv|b.csv|c.csv". It becomes SourceFile of both
                                ' result sets once the loop ends.
                                OriginalFileList &= "|" & SourceFiles(FileCNT)
                            End If
                            'Loops through the node list and adds all keys/valid data....
                            For NodeCNT = 0 To MaxDataSet.NoNodes - 1
                                'See if the node exists in the given datafile...
                                If NodeCNT > TmpDataSet.NoNodes - 1 OrElse TmpDataSet.NodeListSorted(NodeCNT) <> MaxDataSet.NodeListSorted(NodeCNT) Then
                                    'See if the node is really missing (not just unsorted.)
                                    If TmpDataSet.GetNodeIndex(MaxDataSet.NodeListSorted(NodeCNT)) = -1 Then
                                        ' The positional comparison is only a shortcut; the name
                                        ' lookup decides whether the node is really missing. A
                                        ' missing node gets 1E36 in the max set and -1E36 in the
                                        ' min set, also past the end of a file with fewer nodes.
                                        MaxDataSet.VaryingData(NodeCNT, FileCNT) = 1 * 10 ^ 36
                                        MinDataSet.VaryingData(NodeCNT, FileCNT) = -1 * 10 ^ 36
                                    Else
                                        MaxDataSet.VaryingData(NodeCNT, FileCNT) = TmpDataSet.MaxOverLastCycle(TmpDataSet.GetNodeIndex(MaxDataSet.NodeListSorted(NodeCNT)))
                                        MinDataSet.VaryingData(NodeCNT, FileCNT) = TmpDataSet.MinOverLastCycle(TmpDataSet.GetNodeIndex(MinDataSet.NodeListSorted(NodeCNT)))
                                    End If
                                Else
                                    MaxDataSet.VaryingData(NodeCNT, FileCNT) = TmpDataSet.MaxOverLastCycle(TmpDataSet.GetNodeIndex(TmpDataSet.NodeListSorted(NodeCNT)))
                                    MinDataSet.VaryingData(NodeCNT, FileCNT) = TmpDataSet.MinOverLastCycle(TmpDataSet.GetNodeIndex(TmpDataSet.NodeListSorted(NodeCNT)))
                                End If
                            Next NodeCNT

                        End With 'TmpDataSet

                    Else
                        OriginalFileList &= "|" & SourceFiles(FileCNT)
                    End If

                    ' The background thread is started once, after file 0 has sized and filled the
                    ' node lists and VaryingData arrays of both result sets. It is only started
                    ' when there is more than one source file.
                    If FileCNT = 0 And SourceFiles.GetUpperBound(0) > 0 Then
                        Thread1 = New Threading.Thread(AddressOf GenerateMinMaxData2)
                        ' As a background thread it does not keep the process running on its own.
                        Thread1.IsBackground = True
                        Thread1.Priority = Threading.ThreadPriority.Highest
                        Thread1.Start()
                    End If

                Next FileCNT


                ' Blocks until the background thread ends, so nothing below runs while it is still
                ' working. On Error in this routine covers only code on this thread, not errors
                ' raised on that one.
                While Thread1 IsNot Nothing AndAlso Thread1.IsAlive
                End While

                'Set additional dataset parameters 
                MaxDataSet.SourceFile = OriginalFileList
                MinDataSet.SourceFile = OriginalFileList

                'Identify all storage groups and parameters for each min and max data set...
                With Me.MinDataSet
                    ' In the result sets each timestep is one file, so the whole range is the
                    ' cycle and there is no steady-state row. For 6 files, LastCycleEnd is 5.
                    .SSIndex = -1
                    .SSIndexFiltered = -1
                    .LastCycleStart = 0
                    .LastCycleStartFiltered = 0
                    .LastCycleEnd = .NoTimesteps - 1
                    .LastCycleEndFiltered = .NoTimesteps - 1

                    'Determine a group parameter for every storage group
                    For FileCNT = 0 To .LocalGroups.Count - 1
                        ' One parameter per storage group, named "Min" plus the group name, so a
                        ' group "Tanks" gives "MinTanks". The parameters are added before
                        ' CalculateLocalGroupsAndParameters runs.
                        .LocalParameters.Add("Min" & .LocalGroups(FileCNT).GroupName, ParameterTypes.MinGroup, True)
                        .LocalParameters(.LocalParameters.Count - 1).NodesInParameter = New String() {.LocalGroups(FileCNT).GroupName}
                    Next FileCNT

                    'Process group and parameter information ...
                    .CalculateLocalGroupsAndParameters(False, Nothing, Nothing)

                End With

                With Me.MaxDataSet
                    .SSIndex = -1
                    .SSIndexFiltered = -1
                    .LastCycleStart = 0
                    .LastCycleStartFiltered = 0
                    .LastCycleEnd = .NoTimesteps - 1
                    .LastCycleEndFiltered = .NoTimesteps - 1
                    'Determine a group parameter for every storage group
                    For FileCNT = 0 To .LocalGroups.Count - 1
                        ' Same as for the min set, with the prefix "Max" and type MaxGroup.
                        .LocalParameters.Add("Max" & .LocalGroups(FileCNT).GroupName, ParameterTypes.MaxGroup, True)
                        .LocalParameters(.LocalParameters.Count - 1).NodesInParameter = New String() {.LocalGroups(FileCNT).GroupName}
                    Next FileCNT

                    'Process group and parameter information ...
                    .CalculateLocalGroupsAndParameters(False, Nothing, Nothing)

                End With

                'Find out if the source DataSet ends with RUN_A - RUN_8 so that we can compare days...
                'Strip out the RUN_A - RUN_8 dates if they exist...
                Dim DateName As String, ValidDates As Boolean
                DateName = Me.SourceFiles(0)
                DateName = DateName.Substring(DateName.LastIndexOf("\") + 1)
                ValidDates = True
                ' Labels are replaced only if every source file has the same file name. A single
                ' file always qualifies.
                For FileCNT = 1 To Me.SourceFiles.GetUpperBound(0)
                    If DateName <> Me.SourceFiles(FileCNT).Substring(Me.SourceFiles(FileCNT).LastIndexOf("\") + 1) Then
                        ValidDates = False
                        Exit For
                    End If
                Next FileCNT
                If ValidDates = True Then
                    For FileCNT = 0 To Me.SourceFiles.GetUpperBound(0)
                        DateName = Me.SourceFiles(FileCNT)
                        ' Example: C:\runs\RUN_A\out.csv loses "\out.csv", leaving RUN_A as the
                        ' folder name, so the label becomes "RUN_A\out.csv". Only TimeSteps change
                        ' here; OutputTimeSteps keep the labels set in the main loop.
                        DateName = DateName.Replace(Me.SourceFiles(FileCNT).Substring(Me.SourceFiles(FileCNT).LastIndexOf("\")), "")
                        If DateName.LastIndexOf("\") <> -1 Then DateName = DateName.Substring(DateName.LastIndexOf("\") + 1)
                        Me.MinDataSet.TimeSteps(FileCNT) = Me.SourceFiles(FileCNT).Substring(Me.SourceFiles(FileCNT).IndexOf(DateName))
                        Me.MaxDataSet.TimeSteps(FileCNT) = Me.SourceFiles(FileCNT).Substring(Me.SourceFiles(FileCNT).IndexOf(DateName))
                    Next FileCNT
                End If

                If FormOutput = True Then
                    Status.Panels(0).Text = ""
                    Status.Panels(2).Text = ""
                    Progress.Value = 0
                    Progress.Visible = False
                End If

                Exit Sub
ErrorHandler:
                ' The status panels and progress bar are reset before the message box, so they are
                ' not left showing a partial run.
                If FormOutput = True Then
                    Status.Panels(0).Text = ""
                    Status.Panels(2).Text = ""
                    Progress.Value = 0
                    Progress.Visible = False
                End If
                MsgBox("Error in MinMaxDataSet.GenerateMinMaxData:" & Err.Description)
            End Sub
#End Region

        End Class

    End Class
#End Region

End Class

End Namespace
