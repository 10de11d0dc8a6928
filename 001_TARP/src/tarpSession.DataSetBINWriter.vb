' Serializes one data set's constant and time-varying node values to a binary file through a
' BinaryWriter. The file gets a header of type codes and counts, a table of padded submodel names,
' one ID record per constant node and then per varying node, and then, for each selected timestep,
' the timestep value, the constant values in the first block only, and the varying values. When
' SortData is set, the node lists are sorted in place together with their index arrays, and
' ConstantData is first realigned to list order, so the call changes the data set's own arrays.
' Every value is looked up through an index array, which keeps each value paired with its ID after
' sorting. With FormOutput set, the optional StatusBar, ProgressBar and ListBox report progress,
' Application.DoEvents runs before writing and after each timestep, and a False IsRunning at those
' points ends the write early with the file closed.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.Compatibility
Imports System.Math
Imports Microsoft.Office.Interop

Namespace TARP
    Partial Public Class tarpSession
        Inherits System.Windows.Forms.Control
        Partial Public Class tarpDataSetCollection
            Inherits CollectionBase

            Partial Public Class tarpDataSet

                ''' <summary>
                ''' Writes time varying and contstant data to a binary file
                ''' </summary>
                ''' <param name="Filename"></param>
                ''' <param name="Append">True to append to the end of the file, false to erase the contents of the file</param>
                ''' <param name="FormOutput">True to send info to form</param>
                ''' <param name="Status"></param>
                ''' <param name="Progress"></param>
                ''' <param name="SortData">Sort and save data in CBIOSEDE order for efficiency</param>
                ''' <remarks></remarks>
                Public Sub WriteDataToBINFile(Optional ByRef Filename As String = "", Optional ByVal Append As Boolean = False, Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As System.Windows.Forms.StatusBar = Nothing, Optional ByRef Progress As System.Windows.Forms.ProgressBar = Nothing, Optional ByRef SortData As Boolean = False, Optional ByVal BoolTimestepsToOutput() As Boolean = Nothing, Optional ByVal StatusListBox As ListBox = Nothing)
                    Dim x As Long
                    Dim Log As String
                    Dim BGH2 As Boolean = False
                    Dim ConstantSubmodel() As String
                    Dim ConstantSubmodelIndex() As Integer

                    ' Filename is ByRef, so when it arrives empty the caller's variable is also
                    ' left holding this fixed default path.
                    If Filename = "" Then Filename = "c:\data.bin"
                    ' OpenOrCreate keeps any existing bytes. Whether they are kept or discarded is
                    ' settled later by the Append branch, so a cancel before that point leaves an
                    ' existing file unchanged and a newly created one empty.
                    Dim dsNodes As New IO.FileStream(Filename, IO.FileMode.OpenOrCreate)
                    ' A BinaryWriter built without an encoding argument writes strings as UTF-8
                    ' with a length prefix and numbers little-endian. Closing it at Complete also
                    ' closes dsNodes.
                    Dim bwNodes As New IO.BinaryWriter(dsNodes)
                    Dim y As Long
                    Dim TempString As String
                    Dim SubmodelIDSize As Short = 8
                    Dim CharData() As Byte
                    Dim NoConstantNodes As Integer
                    Dim OutputDataType As Byte = 0
                    Dim ParameterDataType As Byte
                    Dim LastDoEvents As Long
                    Dim DoEventsInterval As Long
                    Dim ConstantFirstHalfNodeList() As String
                    Dim ConstantFirstHalfNodeIndexes() As Integer
                    Dim ConstantSecondHalfNodeList() As String
                    Dim ConstantSecondHalfNodeIndexes() As Integer
                    Dim VaryingFirstHalfNodeList() As String
                    Dim VaryingFirstHalfNodeIndexes() As Integer
                    Dim VaryingSecondHalfNodeList() As String
                    Dim VaryingSecondHalfNodeIndexes() As Integer

                    'WHEN GRABBING LEAKAGE...DOESN"T NEED TO BE SORTED BECAUSE PHISICAL LEAKAGE VALUES ARE STORED WITH FROM AND TO NODES...
                    'CAN'T ASSUME GENERIC BOUNDARY NODES BECAUSE OF THIS
                    On Error GoTo ErrorExit

                    If SourceParameter = "G" Then
                        SourceParameter = SourceParameter
                    End If
                    Dim CompResult As Integer

                    Dim s2sr As StreamReaderPlus
                    Dim Components() As String
                    Dim Responses() As String

                    Dim SinkIndex As Integer
                    If SourceParameter = "Sink" Then

                        Dim Folderizedfilename As String
                        Dim ParsedString() As String
                        Dim substr As String
                        Folderizedfilename = SourceFile
                        SinkIndex = 0
                        s2sr = New StreamReaderPlus(Folderizedfilename)
                        substr = s2sr.ReadLine

                        Dim NextComponent As Boolean = False
                        Dim InSinkBlock As Boolean = False

                        While Not IsNothing(substr)
                            If substr = "M     IF(NSOL.LE.1) THEN    $ Steady State Equivalent Sinks" Then
                                InSinkBlock = False
                                NextComponent = False
                            End If
                            If substr Like "C Eq Sink Nodes" Then
                                NextComponent = True
                            ElseIf substr Like "C Eq Sink Conductor Sums from Radk File:*" Then
                                InSinkBlock = True
                                NextComponent = False
                                ReDim Components(SinkIndex)
                                ReDim Responses(SinkIndex)
                                SinkIndex = 0
                            ElseIf substr Like "C Eq Sink Arrays from Radk File:*" Then
                                InSinkBlock = False
                                NextComponent = False
                            ElseIf substr Like "C*" Then
                                'do nothing
                            Else
                                If NextComponent Then
                                    SinkIndex += 1
                                Else
                                    If InSinkBlock Then
                                        ParsedString = Common.ParseString(substr, ",", CompResult, True)
                                        Components(SinkIndex) = ParsedString(2)
                                        'Conservative assumption in cbiosed
                                        If ParsedString(3).IndexOf("$") <> -1 Then
                                            ' A trailing "$" remark is dropped, and the rest is
                                            ' trimmed.
                                            Responses(SinkIndex) = ParsedString(3).Substring(0, ParsedString(3).IndexOf("$")).Trim
                                        Else
                                            Responses(SinkIndex) = ParsedString(3)
                                        End If
                                        SinkIndex += 1
                                    End If
                                End If
                            End If
                            substr = s2sr.ReadLine
                        End While
                        s2sr.Close()
                        s2sr = Nothing
                        Common.QuickSort(Components, 0, Components.GetUpperBound(0), True, CompareOptions.LongThenString, Responses, Nothing, Nothing, Nothing, -1, False, "tarpDataSet.WriteDataToBinFile", False)
                    End If
                    ' Number of timesteps held by the data set, used as the header count when no
                    ' selector is passed. TimeSteps is 0-based, so an upper bound of 2 gives 3.
                    Dim NewNoOutputTimesteps As Integer = TimeSteps.GetUpperBound(0) + 1

                    ' A caller-supplied selector is read 1-based: index 0 is ignored, and the
                    ' header count becomes the number of True entries from index 1 up. Example:
                    ' {False, True, False, True} gives 2.
                    If Not IsNothing(BoolTimestepsToOutput) Then
                        NewNoOutputTimesteps = 0
                        For y = 1 To BoolTimestepsToOutput.GetUpperBound(0)
                            If BoolTimestepsToOutput(y) Then
                                NewNoOutputTimesteps += 1
                            End If
                        Next y

                    Else
                        ' Without a selector, one is built with NewNoOutputTimesteps + 1 slots so
                        ' that indexes 1 to the count exist; slot 0 stays False and every timestep
                        ' is selected. Example: 3 timesteps give a 4-slot array with slots 1 to 3
                        ' True.
                        ReDim BoolTimestepsToOutput(NewNoOutputTimesteps)
                        For y = 1 To BoolTimestepsToOutput.GetUpperBound(0)
                            BoolTimestepsToOutput(y) = True
                        Next
                    End If

                    SubmodelIDSize = 8
                    ' The final width of 256 characters is what sets OutputDataType to 4 further
                    ' down, which in turn makes submodel counts and indexes Shorts and values
                    ' Singles.
                    SubmodelIDSize = 256


                    ' Working copy of the submodel names plus each name's original position. The
                    ' copy gets sorted so names can be binary searched, while SubmodelList keeps
                    ' the order in which the names are written to the file.
                    ReDim ConstantSubmodel(SubmodelList.GetUpperBound(0))
                    ReDim ConstantSubmodelIndex(SubmodelList.GetUpperBound(0))

                    For y = 0 To SubmodelList.GetUpperBound(0)
                        ConstantSubmodel(y) = SubmodelList(y)
                        ConstantSubmodelIndex(y) = y
                    Next y

                    ' QuickSort carries ConstantSubmodelIndex along with the names, so after
                    ' sorting ConstantSubmodelIndex(k) is the SubmodelList position of
                    ' ConstantSubmodel(k). Example: if SubmodelList {"B","A"} is sorted to
                    ' {"A","B"}, the indexes become {1,0}, so finding "B" at 1 maps back to
                    ' position 0.
                    Common.QuickSort(ConstantSubmodel, 0, SubmodelList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, ConstantSubmodelIndex, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False) 'Sort the submodel names alphabetically



                    ' Status text goes to Panels(0) and a percentage to Panels(2), so any
                    ' StatusBar passed in needs at least three panels.
                    If FormOutput Then
                        If Not IsNothing(Progress) Then
                            Progress.Visible = True
                            Progress.Value() = 0
                            Progress.Refresh()
                        End If
                        If Not IsNothing(Status) Then
                            Status.Panels(0).Text = SheetName & ":" & "Storing " & SourceParameter & " data in binary file.."
                            Status.Panels(2).Text = "0%"
                            Status.Refresh()
                        End If

                        ' Lets queued window messages run before the long write, so the bar and
                        ' status repaint and any handler that clears IsRunning has run before the
                        ' check below.
                        System.Windows.Forms.Application.DoEvents()

                        If IsRunning = False Then
                            If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                            ' Jumps past all writing to Complete, which closes the writer and
                            ' stream. Nothing has been written or truncated yet at this point.
                            GoTo Complete
                        End If

                    End If


                    OutputDataType = 0
                    ' The type code picks the field widths used everywhere below. Codes 0, 2 and 4
                    ' write values and timesteps as Single, and 1, 3 and 5 write them as Double.
                    ' Only 4 and 5 write submodel counts and indexes as Short rather than Byte.
                    If SubmodelIDSize = 256 Then OutputDataType = 4


                    ' Appending starts the new block after any existing bytes, leaving earlier
                    ' content in front of it. Otherwise the file is cut to zero length, so no
                    ' bytes from a longer earlier file remain past the new end.
                    If Append Then
                        dsNodes.Position = dsNodes.Length
                    Else
                        dsNodes.SetLength(0)
                    End If
                    Log = "Start:" & dsNodes.Position

                    NoConstantNodes = 0
                    ReDim CharData(NodeNosI.GetUpperBound(0))

                    If ConstantData.GetUpperBound(0) > 1 Then
                        NoConstantNodes = ConstantNodeList.GetUpperBound(0) + 1
                    End If

                    If SourceFormat = "TMG" Then
                        If ConstantDataD.GetUpperBound(0) > 1 Then
                            NoConstantNodes = ConstantNodeList.GetUpperBound(0) + 1
                        End If

                    End If

                    'SORT THE CONDUCTOR DATA IN CBIOSEDE FORMAT USING PRE-SORTED NODE INDEXES (for data retrieval)

                    If SortData Then
                        ' Realigns ConstantData to list order: each slot y takes the value its
                        ' index pointed at, and the index becomes y. Example: indexes {2,0,1} over
                        ' data {a,b,c} give data {c,a,b} and indexes {0,1,2}. The sorts below then
                        ' carry these identity indexes with the names, keeping every value paired
                        ' with its ID. ConstantNodeIndexes and ConstantData must each have a slot
                        ' for every entry of ConstantNodeList.
                        Dim tempData(ConstantNodeList.GetUpperBound(0)) As Single
                        For y = 0 To ConstantNodeList.GetUpperBound(0)
                            tempData(y) = ConstantData(ConstantNodeIndexes(y))
                            ConstantNodeIndexes(y) = y
                        Next y

                        For y = 0 To ConstantNodeList.GetUpperBound(0)
                            ConstantData(y) = tempData(y)
                        Next y

                        ' Trims or pads both arrays to exactly one entry per constant node, and
                        ' Preserve keeps the realigned values. Example: 10 data slots and a list
                        ' upper bound of 7 leave 8 slots.
                        ReDim Preserve ConstantNodeIndexes(ConstantNodeList.GetUpperBound(0))
                        ReDim Preserve ConstantData(ConstantNodeList.GetUpperBound(0))
                    End If

                    'CHECK IF MODES ARE ALREADY SORTED
                    If SortData Then
                        ' The check object is given the same ascending direction and
                        ' LongThenString option that the QuickSort calls below use, so a list it
                        ' already finds in order is not sorted again.
                        Dim SortCheck As New Common.CheckIfSorted
                        SortCheck.SortAscending = True
                        SortCheck.CompareOption = Common.CompareOptions.LongThenString

                        If Not BGH2 Then
                            SortCheck.StringArray = ConstantNodeList
                            If FormOutput Then
                                If Not IsNothing(Status) Then
                                    Status.Panels(0).Text = SheetName & ":" & "Checking if Constant Data is Already Sorted..."
                                    Status.Panels(2).Text = ""
                                    Status.Refresh()
                                End If
                            End If

                            ' With conductance data and the CheckForLargeSortedBlockForConds
                            ' preference on, the sort is called with its final argument True; in
                            ' every other case the same call gets False. Either way, only a
                            ' non-empty list that fails the check is sorted.
                            If (SourceParameter = "G") And tarpSession.tarpPreference.CheckForLargeSortedBlockForConds Then
                                If ConstantNodeList.Length > 0 And Not SortCheck.IsSorted Then
                                    If FormOutput Then
                                        If Not IsNothing(Status) Then
                                            Status.Panels(0).Text = SheetName & ":" & "Sorting Constant Data..."
                                            Status.Refresh()
                                        End If
                                    End If

                                    'Limit parameters to large power of ten to increase chances of finding large sorted chunk

                                    Common.QuickSort(ConstantNodeList, 0, ConstantNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, ConstantNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", True)
                                End If
                            Else
                                If ConstantNodeList.Length > 0 And Not SortCheck.IsSorted Then
                                    If FormOutput Then
                                        If Not IsNothing(Status) Then
                                            Status.Panels(0).Text = SheetName & ":" & "Sorting Constant Data..."
                                            Status.Refresh()
                                        End If
                                    End If

                                    ' Sorting carries ConstantNodeIndexes with the names, so
                                    ' ConstantNodeIndexes(x) still names the ConstantData slot of
                                    ' ConstantNodeList(x). The constant value loop in the timestep
                                    ' blocks relies on this pairing.
                                    Common.QuickSort(ConstantNodeList, 0, ConstantNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, ConstantNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                                End If
                            End If

                            ' VaryingData itself is not reordered here. Only VaryingNodeIndexes
                            ' moves with the names, and the varying value loop reads VaryingData
                            ' through it.
                            SortCheck.StringArray = VaryingNodeList
                            If FormOutput Then
                                If Not IsNothing(Status) Then
                                    Status.Panels(0).Text = SheetName & ":" & "Checking if Varying Data is Already Sorted..."
                                    Status.Panels(2).Text = ""
                                    Status.Refresh()
                                End If
                            End If
                            If (SourceParameter = "G") And tarpSession.tarpPreference.CheckForLargeSortedBlockForConds Then
                                If VaryingNodeList.Length > 0 And Not SortCheck.IsSorted Then
                                    If FormOutput Then
                                        If Not IsNothing(Status) Then
                                            Status.Panels(0).Text = SheetName & ":" & "Sorting Varying Data..."
                                            Status.Refresh()
                                        End If
                                    End If

                                    'Limit parameters to large power of ten to increase chances of finding large sorted chunk
                                    Common.QuickSort(VaryingNodeList, 0, VaryingNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", True)

                                End If
                            Else
                                If VaryingNodeList.Length > 0 And Not SortCheck.IsSorted Then
                                    If FormOutput Then
                                        If Not IsNothing(Status) Then
                                            Status.Panels(0).Text = SheetName & ":" & "Sorting Varying Data..."
                                            Status.Refresh()
                                        End If
                                    End If

                                    Common.QuickSort(VaryingNodeList, 0, VaryingNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)

                                End If
                            End If

                        Else
                            'SORT BY CHUNKS!  THIS IS THE BINARY SORT FUNCTIONALITY AND ALSO THE DO NOT SORT ALREADY SORTED DATA IMPLEMENTATIONS
                            'split conductor list into two chunks
                            '-----------------------------------------------------------------------------------------------------------------
                            'CHECK IF CONSTANT DATA IS SORTED
                            If ConstantNodeList.GetUpperBound(0) = 0 Then
                                ReDim ConstantFirstHalfNodeList(Int(ConstantNodeList.GetUpperBound(0)))
                                ReDim ConstantFirstHalfNodeIndexes(Int(ConstantNodeList.GetUpperBound(0)))
                                ReDim ConstantSecondHalfNodeList(0)
                                ReDim ConstantSecondHalfNodeIndexes(0)
                                For x = 0 To Int(ConstantNodeList.GetUpperBound(0))
                                    ConstantFirstHalfNodeList(x) = ConstantNodeList(x)
                                    ConstantFirstHalfNodeIndexes(x) = ConstantNodeIndexes(x)
                                Next x
                            Else
                                ReDim ConstantFirstHalfNodeList(Int(ConstantNodeList.GetUpperBound(0) / 2))
                                ReDim ConstantFirstHalfNodeIndexes(Int(ConstantNodeList.GetUpperBound(0) / 2))
                                ReDim ConstantSecondHalfNodeList(ConstantNodeList.GetUpperBound(0) - Int(ConstantNodeList.GetUpperBound(0) / 2))
                                ReDim ConstantSecondHalfNodeIndexes(ConstantNodeList.GetUpperBound(0) - Int(ConstantNodeList.GetUpperBound(0) / 2))
                                For x = 0 To Int(ConstantNodeList.GetUpperBound(0) / 2)
                                    ConstantFirstHalfNodeList(x) = ConstantNodeList(x)
                                    ConstantFirstHalfNodeIndexes(x) = ConstantNodeIndexes(x)
                                Next x
                                For x = Int(ConstantNodeList.GetUpperBound(0) / 2) + 1 To ConstantNodeList.GetUpperBound(0)
                                    ConstantSecondHalfNodeList(x - Int(ConstantNodeList.GetUpperBound(0) / 2) - 1) = ConstantNodeList(x)
                                    ConstantSecondHalfNodeIndexes(x - Int(ConstantNodeList.GetUpperBound(0) / 2) - 1) = ConstantNodeIndexes(x)
                                Next x
                                If IsNothing(ConstantSecondHalfNodeList(ConstantSecondHalfNodeList.GetUpperBound(0))) Then
                                    ReDim Preserve ConstantSecondHalfNodeList(ConstantSecondHalfNodeList.GetUpperBound(0) - 1)
                                    ReDim Preserve ConstantSecondHalfNodeIndexes(ConstantSecondHalfNodeIndexes.GetUpperBound(0) - 1)
                                End If

                                Common.QuickSort(ConstantFirstHalfNodeList, 0, ConstantFirstHalfNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, ConstantFirstHalfNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                                Common.QuickSort(ConstantSecondHalfNodeList, 0, ConstantSecondHalfNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, ConstantSecondHalfNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                            End If

                            'CHECK IF VARYING DATA IS SORTED
                            If VaryingNodeList.GetUpperBound(0) = 0 Then
                                ReDim VaryingFirstHalfNodeList(Int(VaryingNodeList.GetUpperBound(0)))
                                ReDim VaryingFirstHalfNodeIndexes(Int(VaryingNodeList.GetUpperBound(0)))
                                ReDim VaryingSecondHalfNodeList(0)
                                ReDim VaryingSecondHalfNodeIndexes(0)
                                For x = 0 To Int(VaryingNodeList.GetUpperBound(0))
                                    VaryingFirstHalfNodeList(x) = VaryingNodeList(x)
                                    VaryingFirstHalfNodeIndexes(x) = VaryingNodeIndexes(x)
                                Next x
                            Else
                                ReDim VaryingFirstHalfNodeList(Int(VaryingNodeList.GetUpperBound(0) / 2))
                                ReDim VaryingFirstHalfNodeIndexes(Int(VaryingNodeList.GetUpperBound(0) / 2))
                                ReDim VaryingSecondHalfNodeList(VaryingNodeList.GetUpperBound(0) - Int(VaryingNodeList.GetUpperBound(0) / 2))
                                ReDim VaryingSecondHalfNodeIndexes(VaryingNodeList.GetUpperBound(0) - Int(VaryingNodeList.GetUpperBound(0) / 2))
                                For x = 0 To Int(VaryingNodeList.GetUpperBound(0) / 2)
                                    VaryingFirstHalfNodeList(x) = VaryingNodeList(x)
                                    VaryingFirstHalfNodeIndexes(x) = VaryingNodeIndexes(x)
                                Next x
                                For x = Int(VaryingNodeList.GetUpperBound(0) / 2) + 1 To VaryingNodeList.GetUpperBound(0)
                                    VaryingSecondHalfNodeList(x - Int(VaryingNodeList.GetUpperBound(0) / 2) - 1) = VaryingNodeList(x)
                                    VaryingSecondHalfNodeIndexes(x - Int(VaryingNodeList.GetUpperBound(0) / 2) - 1) = VaryingNodeIndexes(x)
                                Next x
                                If IsNothing(VaryingSecondHalfNodeList(VaryingSecondHalfNodeList.GetUpperBound(0))) Then
                                    ReDim Preserve VaryingSecondHalfNodeList(VaryingSecondHalfNodeList.GetUpperBound(0) - 1)
                                    ReDim Preserve VaryingSecondHalfNodeIndexes(VaryingSecondHalfNodeIndexes.GetUpperBound(0) - 1)
                                End If

                                Common.QuickSort(VaryingFirstHalfNodeList, 0, VaryingFirstHalfNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, VaryingFirstHalfNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                                Common.QuickSort(VaryingSecondHalfNodeList, 0, VaryingSecondHalfNodeList.GetUpperBound(0), True, Common.CompareOptions.LongThenString, VaryingSecondHalfNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                            End If

                        End If

                    End If

                    ' Maps the parameter text to the type byte at the head of the file. Later
                    ' tests overwrite earlier ones, so "Q" from a DESKTOP or TSS source becomes 13
                    ' instead of 1. Text matching none of them, or "BL" and "Sink" from another
                    ' format, leaves the Byte at its default of 0.
                    If SourceParameter = "T" Then ParameterDataType = 0
                    If SourceParameter = "Q" Then ParameterDataType = 1
                    If SourceParameter = "G" Then ParameterDataType = 2
                    If SourceParameter = "QS" Then ParameterDataType = 3
                    If SourceParameter = "QA" Then ParameterDataType = 4
                    If SourceParameter = "QE" Then ParameterDataType = 5
                    If SourceParameter = "QR" Then ParameterDataType = 6
                    If SourceParameter = "QI" Then ParameterDataType = 7
                    If SourceParameter = "GL" Then ParameterDataType = 8
                    If SourceParameter = "GR" Then ParameterDataType = 9
                    If SourceParameter = "Q""" Then ParameterDataType = 10
                    If SourceParameter = "C" Then ParameterDataType = 12
                    If SourceParameter = "Q" And (SourceFormat.ToUpper = "DESKTOP" Or SourceFormat.ToUpper = "TSS") Then ParameterDataType = 13
                    If SourceParameter = "BL" And SourceFormat.ToUpper = "TARP" Then ParameterDataType = 14
                    If SourceParameter = "Sink" And SourceFormat.ToUpper = "TARP" Then ParameterDataType = 15

                    ' The header's constant count is rebuilt here from the list itself. It is the
                    ' list length, or 0 when the list has no elements or its first entry is
                    ' Nothing, so a single unset placeholder counts as no constant nodes.
                    NoConstantNodes = ConstantNodeList.GetUpperBound(0) + 1
                    If IsNothing(ConstantNodeList) Then
                        NoConstantNodes = 0
                    ElseIf ConstantNodeList.GetUpperBound(0) = -1 Then
                        NoConstantNodes = 0
                    ElseIf IsNothing(ConstantNodeList(0)) Then
                        NoConstantNodes = 0
                    End If

                    ' The header is a type byte, a width byte, the submodel count, the constant
                    ' count as Int32, the varying count as Int32 and the timestep count as Int16.
                    ' With OutputDataType 4 that is 1 + 1 + 2 + 4 + 4 + 2 = 14 bytes.
                    bwNodes.Write(ParameterDataType)

                    bwNodes.Write(OutputDataType)
                    If OutputDataType = 4 Or OutputDataType = 5 Then
                        ' CShort raises an overflow error past 32767 submodels and CByte past 255,
                        ' which lands in ErrorExit with a partly written header.
                        bwNodes.Write(CShort(SubmodelList.GetUpperBound(0) + 1))
                    Else
                        bwNodes.Write(CByte(SubmodelList.GetUpperBound(0) + 1))
                    End If
                    bwNodes.Write(NoConstantNodes)

                    ' An empty varying list writes a count of 0, an Integer literal and so four
                    ' bytes like a real count. The data set's list is then replaced by one empty
                    ' entry, so the later VaryingNodeList(0) tests have an element to read and
                    ' treat the list as having nothing to write.
                    If VaryingNodeList.GetUpperBound(0) = -1 Then
                        bwNodes.Write(0)
                        ReDim VaryingNodeList(0)
                        VaryingNodeList(0) = ""
                    Else
                        ' A list holding only one empty string is the same placeholder, so it also
                        ' counts as zero varying nodes.
                        If VaryingNodeList(0) = "" And VaryingNodeList.GetUpperBound(0) = 0 Then
                            bwNodes.Write(0)
                        Else
                            bwNodes.Write(VaryingNodeList.GetUpperBound(0) + 1)
                        End If
                    End If

                    ' Count of timestep blocks. One block follows for each y from 1 to NoTimesteps
                    ' whose selector entry is True, and CShort fails above 32767.
                    bwNodes.Write(CShort(NewNoOutputTimesteps))

                    Log = Log & vbCrLf & "After Header:" & dsNodes.Position

                    For y = 0 To SubmodelList.GetUpperBound(0)
                        TempString = SubmodelList(y)
                        ' Every name is forced to exactly SubmodelIDSize characters, cut or padded
                        ' with spaces, so all name entries have the same length. Example: "ABC"
                        ' becomes "ABC" plus 253 spaces, and a 300-character name keeps its first
                        ' 256.
                        If TempString.Length > SubmodelIDSize Then
                            TempString = TempString.Substring(0, SubmodelIDSize)
                        Else
                            TempString = TempString & Space(SubmodelIDSize - TempString.Length)
                        End If
                        ' BinaryWriter puts a 7-bit encoded length prefix before the UTF-8 bytes,
                        ' and 256 ASCII characters take a 2-byte prefix, so each entry is 258
                        ' bytes. The names go out in SubmodelList order, which is what the
                        ' submodel index fields below refer to.
                        bwNodes.Write(TempString)
                    Next

                    Log = Log & vbCrLf & "After SubmodelList:" & dsNodes.Position

                    'WRITE DATA OUT
                    If FormOutput Then
                        If Not IsNothing(Progress) Then
                            Progress.Value() = 0
                            Progress.Refresh()
                        End If
                        If Not IsNothing(Status) Then
                            Status.Panels(0).Text = SheetName & ":" & "Storing " & SourceParameter & " Constant IDs in binary file.."
                            Status.Panels(2).Text = "0%"
                            Status.Refresh()
                            LastDoEvents = 0
                            DoEventsInterval = 1
                        End If

                    End If

                    ' The ID section follows the names. Each constant node gets a submodel index
                    ' (Short for types 4 and 5, else Byte) and an Int32 node number, plus a Single
                    ' weight when the type byte is 15. Varying node IDs follow in the same layout.
                    If NoConstantNodes > 0 Then

                        For x = 0 To ConstantNodeList.GetUpperBound(0)
                            ' The text before the first dot, with hyphens removed, names the
                            ' submodel, and the text after it is the node number. Example:
                            ' "MAIN.42" gives "MAIN" and 42, and "A-B.7" gives "AB" and 7. An ID
                            ' without a dot makes Substring fail and ends the write in ErrorExit.
                            Dim SubmodelName As String = ConstantNodeList(x).Substring(0, ConstantNodeList(x).IndexOf(".")).Replace("-", "")
                            ' Binary search over the sorted copy of the names.
                            ' ConstantSubmodelIndex then converts the sorted position back to the
                            ' SubmodelList position, which is the order the names were written.
                            Dim i As Integer = Common.BinarySearch(SubmodelName, ConstantSubmodel, CompareOptions.LongThenString, -1, 0, -1)
                            If i = -1 Then Stop
                            i = ConstantSubmodelIndex(i)


                            If OutputDataType = 4 Or OutputDataType = 5 Then
                                ' With OutputDataType 4 each record here is 2 bytes of submodel
                                ' index and 4 bytes of node number, 6 in all, or 10 with a type 15
                                ' weight.
                                bwNodes.Write(CShort(i))
                            Else
                                bwNodes.Write(CByte(i))

                            End If

                            ' CInt converts the text after the first dot. Text that is not a
                            ' number, such as the "B.3" left from "A.B.3", raises a conversion
                            ' error that ErrorExit handles.
                            bwNodes.Write(CInt(ConstantNodeList(x).Substring(ConstantNodeList(x).IndexOf(".") + 1)))
                            If ParameterDataType = 15 Then
                                ' Weights are read from NodeWeighting by the node's position x in
                                ' ConstantNodeList as it stands now, and a non-numeric weight is
                                ' written as 0.
                                Dim Weight As String = NodeWeighting(x)
                                If Not IsNumeric(Weight) Then
                                    Weight = "0.0"
                                End If
                                bwNodes.Write(CSng(Weight))
                            End If

                            ' Skipped for a one-entry list, whose upper bound of 0 would be the
                            ' divisor. The percent is x divided by the upper bound, and the shown
                            ' value steps up one interval each time the percent passes it by more
                            ' than DoEventsInterval. Example: with upper bound 200 and interval 1,
                            ' x = 4 gives 2%, which is above 0 + 1, so the display moves to 1.
                            If FormOutput And ConstantNodeList.GetUpperBound(0) > 0 Then
                                If (CLng((x / ConstantNodeList.GetUpperBound(0)) * 100) > LastDoEvents + DoEventsInterval) Then
                                    LastDoEvents = LastDoEvents + DoEventsInterval


                                    ' For conductance data a time-stamped line is added at every
                                    ' fifth point, and selecting the last item scrolls the list to
                                    ' it.
                                    If SourceParameter = "G" And Not IsNothing(StatusListBox) And LastDoEvents Mod 5 = 0 Then StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Constant Conductor IDs from Output (" & LastDoEvents & "%)") : StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1 : StatusListBox.Refresh()
                                    ' ProgressBar.Value throws when set above Maximum, so the
                                    ' value is held at 100, the bar's default Maximum.
                                    If LastDoEvents > 100 Then LastDoEvents = 100
                                    If Not IsNothing(Progress) Then
                                        Progress.Value() = LastDoEvents
                                        Progress.Refresh()
                                    End If
                                    If Not IsNothing(Status) Then
                                        Status.Panels(2).Text = LastDoEvents.ToString & "%"
                                        Status.Refresh()
                                    End If
                                End If
                            End If
                        Next x
                    End If

                    If FormOutput Then
                        If Not IsNothing(Progress) Then
                            Progress.Value() = 0
                            Progress.Refresh()
                        End If
                        If Not IsNothing(Status) Then
                            Status.Panels(0).Text = SheetName & ":" & "Storing " & SourceParameter & " Varying IDs in binary file.."
                            Status.Panels(2).Text = "0%"
                            Status.Refresh()
                            LastDoEvents = 0
                            DoEventsInterval = 1
                        End If
                    End If


                    ' Varying IDs follow immediately in the same record layout. The test on entry
                    ' 0 skips the whole list when it is the empty placeholder set up by the header
                    ' code.
                    For x = 0 To VaryingNodeList.GetUpperBound(0)
                        If VaryingNodeList(0) <> "" Then
                            Dim SubmodelName As String = VaryingNodeList(x).Substring(0, VaryingNodeList(x).IndexOf(".")).Replace("-", "")
                            Dim i As Integer = Common.BinarySearch(SubmodelName, ConstantSubmodel, CompareOptions.LongThenString, -1, 0, -1)
                            If i = -1 Then Stop
                            i = ConstantSubmodelIndex(i)


                            If OutputDataType = 4 Or OutputDataType = 5 Then
                                bwNodes.Write(CShort(i))
                            Else
                                bwNodes.Write(CByte(i))
                            End If
                            bwNodes.Write(CInt(VaryingNodeList(x).Substring(VaryingNodeList(x).IndexOf(".") + 1)))
                            If ParameterDataType = 15 Then
                                ' NodeWeighting holds the constant weights first, so varying
                                ' weights start after them. Example: with 3 constant nodes (upper
                                ' bound 2), varying x = 0 reads NodeWeighting(3).
                                Dim Weight As String = NodeWeighting(x + ConstantNodeList.GetUpperBound(0) + 1)
                                If Not IsNumeric(Weight) Then
                                    Weight = "0.0"
                                End If
                                bwNodes.Write(CSng(Weight))
                            End If
                        End If
                        If FormOutput And VaryingNodeList.GetUpperBound(0) > 0 Then
                            If (CLng((x / VaryingNodeList.GetUpperBound(0)) * 100) > LastDoEvents + DoEventsInterval) Then
                                LastDoEvents = LastDoEvents + DoEventsInterval
                                If LastDoEvents > 100 Then LastDoEvents = 100
                                If Not IsNothing(Progress) Then
                                    Progress.Value() = LastDoEvents
                                    Progress.Refresh()
                                End If

                                If SourceParameter = "G" And Not IsNothing(StatusListBox) And LastDoEvents Mod 5 = 0 Then StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Varying Conductor IDs from Output (" & LastDoEvents & "%)") : StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1 : StatusListBox.Refresh()
                                If Not IsNothing(Status) Then
                                    Status.Panels(2).Text = LastDoEvents.ToString & "%"
                                    Status.Refresh()
                                End If
                            End If
                        End If
                    Next x

                    Log = Log & vbCrLf & "After Nodes:" & dsNodes.Position
                    ' Becomes True once the first selected timestep has been written, and from
                    ' then on constant values are no longer written.
                    Dim Firsttimestep As Boolean = False
                    ' Each selected timestep gets one block: the timestep value, then one value
                    ' per constant node in the first block only, then one value per varying node.
                    ' With type 4 values are 4 bytes, so 2 constant and 3 varying nodes over 2
                    ' selected timesteps give blocks of 4 + 8 + 12 = 24 and 4 + 12 = 16 bytes.
                    ' BoolTimestepsToOutput must reach index NoTimesteps.
                    For y = 1 To NoTimesteps

                        If BoolTimestepsToOutput(y) Then

                            ' Timesteps are 1-based in the selector and 0-based in TimeSteps and
                            ' in the second dimension of VaryingData, hence y - 1.
                            If Common.IsNumericPlus(TimeSteps(y - 1)) Then
                                If OutputDataType = 0 Then bwNodes.Write(CSng(TimeSteps(y - 1)))
                                If OutputDataType = 1 Then bwNodes.Write(CDbl(TimeSteps(y - 1)))
                                If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(TimeSteps(y - 1)))
                                If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(TimeSteps(y - 1)))
                            Else
                                ' A timestep that is not numeric is written as -99999 in the same
                                ' width, so every block keeps its size and position.
                                If OutputDataType = 0 Then bwNodes.Write(CSng(-99999))
                                If OutputDataType = 1 Then bwNodes.Write(CDbl(-99999))
                                If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(-99999))
                                If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(-99999))
                            End If


                            If BGH2 And Not Firsttimestep Then
                                'NOTE...MUST SORT CONSTANT INDEXES WITH BGH2
                                Dim x2 As Integer
                                Dim Y2 As Integer
                                If Not IsNothing(ConstantFirstHalfNodeList(0)) Then
                                    x2 = 0
                                Else
                                    x2 = 1
                                End If
                                If Not IsNothing(ConstantSecondHalfNodeList(0)) Then
                                    Y2 = 0
                                Else
                                    Y2 = 1
                                End If
                                Do While x2 <= ConstantFirstHalfNodeList.GetUpperBound(0) Or Y2 <= ConstantSecondHalfNodeList.GetUpperBound(0)

                                    If x2 > ConstantFirstHalfNodeList.GetUpperBound(0) Then
                                        If Not Firsttimestep Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                        End If
                                        Y2 = Y2 + 1

                                    ElseIf Y2 > ConstantSecondHalfNodeList.GetUpperBound(0) Then
                                        If Not Firsttimestep Then

                                            If OutputDataType = 0 Then bwNodes.Write(CSng(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                        End If
                                        x2 = x2 + 1

                                    ElseIf Common.CompareValues(ConstantFirstHalfNodeList(x2), ConstantSecondHalfNodeList(Y2), ">", Common.CompareOptions.LongThenString) Then
                                        If Not Firsttimestep Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(ConstantData(ConstantSecondHalfNodeIndexes(Y2))))
                                        End If
                                        Y2 = Y2 + 1

                                    Else
                                        If Not Firsttimestep Then

                                            If OutputDataType = 0 Then bwNodes.Write(CSng(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(ConstantData(ConstantFirstHalfNodeIndexes(x2))))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(ConstantData(ConstantFirstHalfNodeIndexes(x2))))

                                        End If
                                        x2 = x2 + 1

                                    End If
                                Loop

                            Else
                                ' Constant values are written only when the data set has constant
                                ' nodes. They are read through ConstantNodeIndexes, so they come
                                ' out in the order their IDs were written.
                                If NoConstantNodes > 0 Then
                                    ' Progress for this section only shows on timestep 1. If that
                                    ' timestep is not selected, the constants are still written in
                                    ' the first selected block, just without progress.
                                    If FormOutput And y = 1 Then 'ONLY WRITE CONSTANT DATA A FEW TIMES
                                        If Not IsNothing(Progress) Then
                                            Progress.Value() = 0
                                            Progress.Refresh()
                                        End If
                                        If Not IsNothing(Status) Then
                                            Status.Panels(0).Text = SheetName & ":" & "Storing " & SourceParameter & " Constant Data in binary file.."
                                            Status.Panels(2).Text = "0%"
                                            Status.Refresh()
                                            LastDoEvents = 0
                                            DoEventsInterval = 1
                                        End If
                                    End If
                                    For x = 0 To ConstantNodeList.GetUpperBound(0)
                                        ' On later timesteps the loop still runs but writes
                                        ' nothing, since Firsttimestep is already True.
                                        If Not Firsttimestep Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(ConstantData(ConstantNodeIndexes(x))))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(ConstantData(ConstantNodeIndexes(x))))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(ConstantData(ConstantNodeIndexes(x))))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(ConstantData(ConstantNodeIndexes(x))))
                                        End If
                                        If FormOutput And ConstantNodeList.GetUpperBound(0) > 0 And y = 1 Then
                                            If (CLng((x / ConstantNodeList.GetUpperBound(0)) * 100) > LastDoEvents + DoEventsInterval) Then
                                                LastDoEvents = LastDoEvents + DoEventsInterval
                                                If LastDoEvents > 100 Then LastDoEvents = 100
                                                If Not IsNothing(Progress) Then
                                                    Progress.Value() = LastDoEvents
                                                End If
                                                If SourceParameter = "G" And Not IsNothing(StatusListBox) And LastDoEvents Mod 5 = 0 Then StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Constant Data from Output (" & LastDoEvents & "%)") : StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1 : StatusListBox.Refresh()
                                                If Not IsNothing(Status) Then
                                                    Status.Panels(2).Text = LastDoEvents.ToString & "%"
                                                End If
                                            End If
                                        End If

                                    Next x

                                End If
                            End If

                            ' Runs for each selected timestep, resetting the bar before that
                            ' block's varying values.
                            If FormOutput Then
                                If Not IsNothing(Progress) Then
                                    Progress.Value() = 0
                                End If
                                If Not IsNothing(Status) Then
                                    Status.Panels(0).Text = SheetName & ":" & "Storing " & SourceParameter & " Varying Data in binary file.."
                                    Status.Panels(2).Text = "0%"
                                    LastDoEvents = 0
                                    DoEventsInterval = 1
                                End If
                            End If


                            ' Varying values are skipped when the list is the empty placeholder or
                            ' its first entry is unset.
                            If Not IsNothing(VaryingNodeList(0)) And VaryingNodeList(0) <> "" Then

                                If BGH2 Then
                                    Dim x3 As Integer = 0
                                    Dim y3 As Integer = 0
                                    Do While x3 <= VaryingFirstHalfNodeList.GetUpperBound(0) Or y3 <= VaryingSecondHalfNodeList.GetUpperBound(0)

                                        If x3 > VaryingFirstHalfNodeList.GetUpperBound(0) Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            y3 = y3 + 1

                                        ElseIf y3 > VaryingSecondHalfNodeList.GetUpperBound(0) Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            x3 = x3 + 1

                                        ElseIf Common.CompareValues(VaryingFirstHalfNodeList(x3), VaryingSecondHalfNodeList(y3), ">", Common.CompareOptions.LongThenString) Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(VaryingData(VaryingSecondHalfNodeIndexes(y3), y - 1)))
                                            y3 = y3 + 1

                                        Else
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(VaryingData(VaryingFirstHalfNodeIndexes(x3), y - 1)))
                                            x3 = x3 + 1

                                        End If
                                    Loop
                                Else
                                    ' VaryingData is indexed by data row and timestep.
                                    ' VaryingNodeIndexes(x) picks the row for the x-th ID written,
                                    ' so values follow the ID order.
                                    For x = 0 To VaryingNodeList.GetUpperBound(0)
                                        If VaryingNodeList(0) <> "" Then
                                            If OutputDataType = 0 Then bwNodes.Write(CSng(VaryingData(VaryingNodeIndexes(x), y - 1)))
                                            If OutputDataType = 1 Then bwNodes.Write(CDbl(VaryingData(VaryingNodeIndexes(x), y - 1)))
                                            If OutputDataType = 2 Or OutputDataType = 4 Then bwNodes.Write(CSng(VaryingData(VaryingNodeIndexes(x), y - 1)))
                                            If OutputDataType = 3 Or OutputDataType = 5 Then bwNodes.Write(CDbl(VaryingData(VaryingNodeIndexes(x), y - 1)))
                                        End If
                                    Next x

                                End If
                            End If
                            ' Set after any selected timestep, so constant values appear only in
                            ' the first block.
                            Firsttimestep = True
                        End If

                        ' Progress, DoEvents and the cancel check run for every timestep, selected
                        ' or not.
                        If FormOutput Then
                            If Not IsNothing(Progress) Then
                                ' This is the percent of the loop, not of written blocks, and the
                                ' Double result is converted for the Integer property. Example: y
                                ' = 1 of 3 gives 33.33, shown as 33.
                                Progress.Value() = (y / NoTimesteps) * 100
                                If SourceParameter = "G" And Not IsNothing(StatusListBox) Then StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Time Varying Data (" & Progress.Value & "%)") : StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1 : StatusListBox.Refresh()
                                Progress.Refresh()
                            End If
                            If Not IsNothing(Status) Then
                                Status.Panels(2).Text = Common.FormatPlus((y / NoTimesteps) * 100, "0") & "%"
                                Status.Refresh()
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            ' The only cancel point once writing has begun. A False IsRunning
                            ' jumps to Complete after whole timestep blocks, while the header
                            ' still holds the full counts.
                            If IsRunning = False Then
                                If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                                GoTo Complete
                            End If

                        End If
                        Log = Log & vbCrLf & "After Timestep " & y.ToString & ":" & dsNodes.Position
                    Next y

                    ' A normal finish clears the bar and the status text.
                    If FormOutput Then
                        If Not IsNothing(Progress) Then
                            Progress.Value() = 0
                            Progress.Refresh()
                            Progress.Visible = False
                        End If
                        If Not IsNothing(Status) Then
                            Status.Panels(0).Text = ""
                            Status.Panels(2).Text = ""
                            Status.Refresh()
                            LastDoEvents = 0
                            DoEventsInterval = 1
                        End If
                    End If

Complete:
                    ' Complete is reached on a normal finish and on a cancel. Closing the writer
                    ' also closes the stream, and closing the stream again has no further effect.
                    If Not IsNothing(bwNodes) Then bwNodes.Close()
                    If Not IsNothing(dsNodes) Then dsNodes.Close()
                    If Not IsNothing(Progress) Then Progress.Visible = False
                    Exit Sub
ErrorExit:
                    ' ErrorExit handles any runtime error raised after On Error was set, which
                    ' comes before the Sink parsing, while errors in opening the file happen
                    ' earlier and reach the caller. The Sink reader is set to Nothing after its
                    ' normal close, so it is only closed here when the error hit while reading.
                    ' The error is not raised again: the caller sees only the message box, and the
                    ' file keeps whatever was written before the failure.
                    If Not IsNothing(s2sr) Then s2sr.Close()
                    If Not IsNothing(bwNodes) Then bwNodes.Close()
                    If Not IsNothing(dsNodes) Then dsNodes.Close()
                    If Not IsNothing(Progress) Then Progress.Visible = False
                    MsgBox("Error in WriteDataToBINFile Method of DataSet object:" & vbCrLf & Err.Description)

                End Sub

            End Class

        End Class

    End Class
End Namespace
