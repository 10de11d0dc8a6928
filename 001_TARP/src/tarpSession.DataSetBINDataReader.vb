' Reads one binary block of node results from a file at a given byte offset into a tarpDataSet,
' then rebuilds the dataset's node, timestep, constant and varying arrays from it. The block
' header chooses the SourceParameter label and whether values are stored as Single or Double. The
' body holds a table of names, one index pair per node, the first timestep with a value for every
' node, and then later timesteps with values for the varying nodes only. After the stream is
' closed, node labels are built, constants and varyings are copied into 0-based arrays, each group
' is sorted when the check asks for it, and the two groups are merged into NodeListSorted.
' GetDataPoint reads from those arrays, so it gives meaningful values only after a successful
' ReadDataFromBINFile.
Namespace TARP
Partial Public Class tarpSession
	Inherits System.Windows.Forms.Control

    Partial Public Class tarpDataSetCollection
        Inherits System.Collections.CollectionBase


        Partial Public Class tarpDataSet

            ''' <summary>
            ''' One weight per node, constants first and then varyings at offset noConstants. It is
            ''' resized on every read but is filled from the file only when SourceParameter is
            ''' "Sink", so for other sources it holds zeros.
            ''' </summary>
            Public NodeWeighting() As Single

            ''' <summary>
            ''' Location is the byte offset of the block start; left at its default it becomes 0.
            ''' When FormOutput is True, Status and Progress are dereferenced without a null check,
            ''' so both must be supplied. Bad counts, a short stream or a name index outside the
            ''' name table jump to ErrorLabel. The file is opened before On Error is set, so a
            ''' failure to open reaches the caller as an exception rather than the message box.
            ''' </summary>
            Public Sub ReadDataFromBINFile(ByVal FileName As String, Optional ByVal Location As Long = Nothing, Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As StatusBar = Nothing, Optional ByRef Progress As ProgressBar = Nothing, Optional ByRef OutputToLogStream As Boolean = Nothing, Optional ByVal StatusListBox As System.Windows.Forms.ListBox = Nothing)
                ' Reads all timestep data from a .BIN file, the numbers are in binary code

                ' Return immediately if we dont have a file
                If IsNothing(FileName) Then Exit Sub

                Dim ItemCount As Long
                Dim FileTypeCode As Integer
                Dim noSpaces As Integer
                Dim noConstants As Integer
                Dim noVaryings As Integer
                ' Read as Int16 from the header, so a block holds at most 32767 timesteps.
                Dim noTimeStepsInFile As Short
                Dim SourceCode As Byte
                Dim NodeNames() As String
                Dim ConstantNodeNameIndexes() As Integer
                Dim ConstantNodeSubIndexes() As Integer
                Dim VaryingNodeNameIndexes() As Integer
                Dim VaryingNodeSubIndexes() As Integer
                Dim i As Integer
                Dim j As Integer
                Dim Marker As Byte
                Dim BytesRead As Long
                Dim TimeStepsSingle() As Single
                Dim TimeStepsDouble() As Double
                Dim ConstantDataSingle() As Single
                Dim ConstantDataDouble() As Double
                Dim VaryingDataSingle(,) As Single
                Dim VaryingDataDouble(,) As Double
                Dim CurrentNode As String
                Dim BinFileStream As IO.FileStream
                Dim BinReader As IO.BinaryReader

                ' FileShare.Read lets other readers open the file while this block is read.
                BinFileStream = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                BinReader = New IO.BinaryReader(BinFileStream)

                ' From here on, any runtime error, including a read past the end of the stream,
                ' goes to ErrorLabel instead of propagating.
                On Error GoTo ErrorLabel
                ' The block need not start at byte 0; all later reads are sequential from this
                ' position.
                BinReader.BaseStream.Position = Location

                ' Header layout: source code byte, file type byte, name count (Int16 for types 4
                ' and 5, otherwise a byte), Int32 constant count, Int32 varying count, Int16
                ' timestep count. That gives 1+1+1+4+4+2 = 13 bytes, or 14 with the wider name
                ' count, which matches the starting value of ItemCount.
                SourceCode = BinReader.ReadByte()

                ' Even type codes 0, 2 and 4 store values as Single and odd codes 1, 3 and 5 as
                ' Double. Codes 4 and 5 also widen the name count and the per-node name index to
                ' Int16.
                FileTypeCode = BinReader.ReadByte()

                If (FileTypeCode = 4) Or (FileTypeCode = 5) Then
                    noSpaces = BinReader.ReadInt16()
                Else
                    noSpaces = BinReader.ReadByte()
                End If

                noConstants = BinReader.ReadInt32()
                noVaryings = BinReader.ReadInt32()
                noTimeStepsInFile = BinReader.ReadInt16()

                ' noSpaces comes from a byte or an Int16 and can only be negative in the Int16
                ' case. The Int32 counts can be negative in a corrupt header, and any negative
                ' count is rejected before arrays are sized from it.
                If noSpaces < 0 Or noConstants < 0 Or noVaryings < 0 Or noTimeStepsInFile < 0 Then GoTo ErrorLabel

                ' Lower bound on the bytes the block needs, using the smallest field sizes: one
                ' byte per name, 9 per node (5-byte index pair plus a 4-byte value), 4 for the
                ' first time value, and 4 per varying for each later timestep. Example: 2 names, 3
                ' constants, 4 varyings and 5 timesteps give 2 + 63 + 4 + 64 = 133 bytes. This
                ' stops huge header counts from allocating arrays the stream cannot fill.
                Dim MinimumBytes As Long = CLng(noSpaces) + (CLng(noConstants) + CLng(noVaryings)) * 9 + 4 + CLng(noVaryings) * CLng(Math.Max(noTimeStepsInFile - 1, 0)) * 4
                If MinimumBytes > BinReader.BaseStream.Length - BinReader.BaseStream.Position Then GoTo ErrorLabel

                ' ReDim takes an upper bound, so each array gets count+1 slots. The index arrays
                ' are used from 1, leaving slot 0 unused. NodeNames is filled from 0 and trimmed
                ' to its exact size after the name loop.
                ReDim NodeNames(noSpaces)
                ReDim ConstantNodeNameIndexes(noConstants)
                ReDim ConstantNodeSubIndexes(noConstants)
                ReDim VaryingNodeNameIndexes(noVaryings)
                ReDim VaryingNodeSubIndexes(noVaryings)

                ' Maps the source code byte to the SourceParameter label. Codes 1 and 13 both give
                ' "Q", and code 10 gives Q followed by a double-quote character. Code 11 and any
                ' value above 15 leave SourceParameter as it was. The "Sink" label later switches
                ' on reading the per-node weights.
                Select Case SourceCode
                    Case 0
                        SourceParameter = "T"
                    Case 1
                        SourceParameter = "Q"
                    Case 2
                        SourceParameter = "G"
                    Case 3
                        SourceParameter = "QS"
                    Case 4
                        SourceParameter = "QA"
                    Case 5
                        SourceParameter = "QE"
                    Case 6
                        SourceParameter = "QR"
                    Case 7
                        SourceParameter = "QI"
                    Case 8
                        SourceParameter = "GL"
                    Case 9
                        SourceParameter = "GR"
                    Case 10
                        SourceParameter = "Q"""
                    Case 11
                    Case 12
                        SourceParameter = "C"
                    Case 13
                        SourceParameter = "Q"
                    Case 14
                        SourceParameter = "BL"
                    Case 15
                        SourceParameter = "Sink"
                End Select

                ' Only one set of arrays is allocated, chosen by precision. Constant slots run
                ' 1..noConstants, varying rows 1..noVaryings and timestep columns from 0.
                If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                    ReDim TimeStepsSingle(noTimeStepsInFile)
                    ReDim ConstantDataSingle(noConstants)
                    ReDim VaryingDataSingle(noVaryings, noTimeStepsInFile)
                Else
                    ReDim TimeStepsDouble(noTimeStepsInFile)
                    ReDim ConstantDataDouble(noConstants)
                    ReDim VaryingDataDouble(noVaryings, noTimeStepsInFile)
                End If

                ' Progress moves in fixed steps of this many percent; it drops to 5 for the "G"
                ' source in the later assembly phases.
                Dim percent As Byte = 10

                If FormOutput Then
                    Status.Visible = True
                    Status.Panels(0).Text = SheetName + ":Loading Bin File " + SourceParameter + "'s"
                    Progress.Visible = True
                    Progress.Maximum = 100
                    Progress.Minimum = 0
                    Progress.Value = 0
                End If

                ' ItemCount estimates the block size in bytes, used only as the 100% mark for
                ' progress. BytesRead counts toward it from the header size.
                If (FileTypeCode = 4) Or (FileTypeCode = 5) Then
                    ' Header size in bytes as described at the header read, so BytesRead starts
                    ' already past the header.
                    ItemCount = 14
                Else
                    ItemCount = 13
                End If

                BytesRead = ItemCount
                If FileTypeCode < 2 Then
                    ' Name sizes are estimated at 9 or 258 bytes each. ReadString consumes a
                    ' length prefix plus the actual characters, so the real count can differ and
                    ' the bar may stop short of 100 or overshoot the estimate.
                    ItemCount = ItemCount + noSpaces * 9
                ElseIf FileTypeCode < 6 Then
                    ItemCount = ItemCount + noSpaces * 258
                End If
                If (FileTypeCode = 4) Or (FileTypeCode = 5) Then
                    ItemCount = ItemCount + (noVaryings + noConstants) * 6
                    ItemCount = ItemCount + (noVaryings + noConstants + 1) * (4 * (1 + (FileTypeCode Mod 2)))
                Else
                    ItemCount = ItemCount + (noVaryings + noConstants) * 5
                    ItemCount = ItemCount + (noVaryings + noConstants + 1) * (4 * (1 + (FileTypeCode Mod 2)))
                End If
                ' Each later timestep adds one time value plus one value per varying, each 4 bytes
                ' wide, or 8 when FileTypeCode Mod 2 is 1. Example: type 3 with 4 varyings adds
                ' (4+1)*8 = 40 bytes per timestep.
                For i = 1 To noTimeStepsInFile - 1
                    ItemCount = ItemCount + (noVaryings + 1) * (4 * (1 + (FileTypeCode Mod 2)))
                Next i

                ' Adds 4 bytes per node for sink weights. The read loops decide on SourceParameter
                ' = "Sink", not on this comparison.
                If SourceCode = BFDataId.BF_Sinks Then
                    'sink Data p
                    ItemCount = ItemCount + (noVaryings + noConstants) * 4
                End If

                For i = 1 To noSpaces
                    ' BinaryReader.ReadString reads a 7-bit-encoded length prefix followed by that
                    ' many encoded bytes. Names are stored 0-based, and a node's name index points
                    ' directly into this table.
                    NodeNames(i - 1) = BinReader.ReadString()

                    If FileTypeCode < 2 Then
                        BytesRead = BytesRead + 9
                    ElseIf FileTypeCode < 6 Then 'Files 2, 3, 4, 5
                        BytesRead = BytesRead + 258
                    End If

                    If FormOutput Then
                        ' Floating-point percentage of the estimate. Example: 230 of 1000 bytes is
                        ' 23, which beats Marker 0 + 10, so Marker becomes 10. The next crossing
                        ' comes only above 20, and Marker moves at most one step per item.
                        If ((BytesRead * 100) / ItemCount) > Marker + percent Then
                            Marker = Marker + percent
                            Progress.Value = Marker
                            Progress.Refresh()
                            Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                        End If
                    End If
                Next i

                ' Drops the spare upper slot so NodeNames has exactly noSpaces entries, which is
                ' the range checked against each name index during assembly.
                ReDim Preserve NodeNames(noSpaces - 1)

                If FormOutput Then
                    Progress.Value = 0
                End If

                ' Sized for every node, with constants first, matching the order in which weights
                ' are stored below.
                ReDim NodeWeighting(noConstants + noVaryings - 1)

                ' Each constant entry is a name index, then an Int32 sub-index, then, for sinks
                ' only, a Single weight, for 6 or 5 bytes plus 4.
                For i = 1 To noConstants
                    If (FileTypeCode = 4) Or (FileTypeCode = 5) Then
                        'Version 1st array index is an int16 while everything else is an int32 (extra 2 tmg bytes and Flags are in varying array now)
                        ConstantNodeNameIndexes(i) = BinReader.ReadInt16()
                        ConstantNodeSubIndexes(i) = BinReader.ReadInt32()
                        BytesRead = BytesRead + 6
                    Else
                        'All other versions array 1st index is byte and the rest are int32
                        ConstantNodeNameIndexes(i) = BinReader.ReadByte()
                        ConstantNodeSubIndexes(i) = BinReader.ReadInt32()
                        BytesRead = BytesRead + 5
                    End If

                    ' The weight follows its own index pair in the stream, so it must be read here
                    ' to keep the next entry aligned.
                    If SourceParameter = "Sink" Then
                        NodeWeighting(i - 1) = BinReader.ReadSingle()
                        BytesRead = BytesRead + 4
                    End If

                    If FormOutput Then
                        If ((BytesRead * 100) / ItemCount) > Marker + percent Then
                            Marker = Marker + percent
                            Progress.Value = Marker
                            Progress.Refresh()
                            Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                            ' A log line is written only when logging is requested and the shared
                            ' log stream exists; it is flushed at once so partial progress
                            ' survives a later failure.
                            If OutputToLogStream Then
                                If Not IsNothing(coverGlobals.CoverLogStream) Then
                                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Reading Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                    coverGlobals.CoverLogStream.Flush()
                                End If
                            End If
                            If Not IsNothing(StatusListBox) Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Reading Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                ' Selecting the newest item scrolls the list so the latest
                                ' progress line stays visible.
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                    End If
                Next i

                ' Same entry layout as the constants. Varying weights go after the constant
                ' weights, so varying i lands at NodeWeighting(noConstants + i - 1).
                For i = 1 To noVaryings
                    If (FileTypeCode = 4) Or (FileTypeCode = 5) Then
                        'Version 1st array index is an int16 while everything else is an int32 (extra 2 tmg bytes and Flags are in varying array now)
                        VaryingNodeNameIndexes(i) = BinReader.ReadInt16()
                        VaryingNodeSubIndexes(i) = BinReader.ReadInt32()
                        BytesRead = BytesRead + 6
                    Else
                        'All other versions array 1st index is byte and the rest are int32
                        VaryingNodeNameIndexes(i) = BinReader.ReadByte()
                        VaryingNodeSubIndexes(i) = BinReader.ReadInt32()
                        BytesRead = BytesRead + 5
                    End If

                    If SourceParameter = "Sink" Then
                        NodeWeighting(i - 1 + noConstants) = BinReader.ReadSingle()
                        BytesRead = BytesRead + 4
                    End If

                    If FormOutput Then
                        If ((BytesRead * 100) / ItemCount) > Marker + percent Then
                            Marker = Marker + percent
                            Progress.Value = Marker

                            Progress.Refresh()
                            Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                            If OutputToLogStream Then
                                If Not IsNothing(coverGlobals.CoverLogStream) Then
                                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Reading Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                    coverGlobals.CoverLogStream.Flush()
                                End If
                            End If
                            If Not IsNothing(StatusListBox) Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Reading Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                    End If
                Next i

                ' The first timestep is stored in full: its time value, then a value for every
                ' node. For a type code outside 0–5, nothing is read here or in the value loops.
                If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                    TimeStepsSingle(0) = BinReader.ReadSingle()
                    BytesRead = BytesRead + 4
                Else
                    If (FileTypeCode = 1) Or (FileTypeCode = 3) Or (FileTypeCode = 5) Then
                        TimeStepsDouble(0) = BinReader.ReadDouble()
                        BytesRead = BytesRead + 8
                    End If
                End If

                ' One loop walks the combined node order, constants first. While i is at most
                ' noConstants the value goes to constant slot i, otherwise to varying row i -
                ' noConstants at column 0. Example: with 3 constants, i = 5 fills varying row 2.
                For i = 1 To noConstants + noVaryings
                    If ((FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4)) And i <= noConstants Then
                        ConstantDataSingle(i) = BinReader.ReadSingle()
                        BytesRead = BytesRead + 4
                    ElseIf ((FileTypeCode = 1) Or (FileTypeCode = 3) Or (FileTypeCode = 5)) And i <= noConstants Then
                        ConstantDataDouble(i) = BinReader.ReadDouble()
                        BytesRead = BytesRead + 8
                    ElseIf ((FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4)) And i > noConstants Then
                        VaryingDataSingle(i - noConstants, 0) = BinReader.ReadSingle()
                        BytesRead = BytesRead + 4
                    ElseIf ((FileTypeCode = 1) Or (FileTypeCode = 3) Or (FileTypeCode = 5)) And i > noConstants Then
                        VaryingDataDouble(i - noConstants, 0) = BinReader.ReadDouble()
                        BytesRead = BytesRead + 8
                    End If

                    If FormOutput Then
                        If ((BytesRead * 100) / ItemCount) > Marker + percent Then
                            Marker = Marker + percent
                            Progress.Value = Marker
                            Progress.Refresh()
                            Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                            If OutputToLogStream Then
                                If Not IsNothing(coverGlobals.CoverLogStream) Then
                                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Reading Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                End If
                            End If
                            If Not IsNothing(StatusListBox) Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Reading Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                    End If
                Next i

                ' Later timesteps carry a time value and one value per varying only; constants are
                ' stored once, in the first timestep.
                For i = 1 To noTimeStepsInFile - 1
                    If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                        TimeStepsSingle(i) = BinReader.ReadSingle()
                        BytesRead = BytesRead + 4
                    ElseIf (FileTypeCode = 1) Or (FileTypeCode = 3) Or (FileTypeCode = 5) Then
                        TimeStepsDouble(i) = BinReader.ReadDouble()
                        BytesRead = BytesRead + 8
                    End If

                    For j = 1 To noVaryings
                        If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                            VaryingDataSingle(j, i) = BinReader.ReadSingle()
                            BytesRead = BytesRead + 4
                        ElseIf (FileTypeCode = 1) Or (FileTypeCode = 3) Or (FileTypeCode = 5) Then
                            VaryingDataDouble(j, i) = BinReader.ReadDouble()
                            BytesRead = BytesRead + 8
                        End If

                        If FormOutput Then
                            If ((BytesRead * 100) / ItemCount) > Marker + percent Then
                                Marker = Marker + percent
                                Progress.Value = Marker
                                Progress.Refresh()
                                Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                            End If
                        End If
                    Next j
                Next i

                ' The file is fully consumed at this point; everything after this works on the
                ' in-memory arrays.
                BinReader.Close()
                BinFileStream.Close()

                If FormOutput Then
                    Status.Panels(0).Text = SheetName + ":Assembling " + SourceParameter + " Node List..."
                    Progress.Value = 0
                End If

                Marker = 0
                If SourceParameter = "G" Then
                    percent = 5
                End If

                ' Builds NodeList in file order, constants then varyings, with each entry formed
                ' as trimmed name, a dot, then the sub-index. Example: name " PIPE " with
                ' sub-index 12 gives "PIPE.12". A name index outside 0..noSpaces-1 jumps to
                ' ErrorLabel before it can index the name table.
                ReDim NodeList(noVaryings + noConstants - 1)
                For i = 1 To noConstants + noVaryings
                    If i <= noConstants Then
                        If ConstantNodeNameIndexes(i) < 0 Or ConstantNodeNameIndexes(i) >= noSpaces Then GoTo ErrorLabel
                        NodeList(i - 1) = NodeNames(ConstantNodeNameIndexes(i)).Trim() + "." + ConstantNodeSubIndexes(i).ToString
                    Else
                        If VaryingNodeNameIndexes(i - noConstants) < 0 Or VaryingNodeNameIndexes(i - noConstants) >= noSpaces Then GoTo ErrorLabel
                        NodeList(i - 1) = NodeNames(VaryingNodeNameIndexes(i - noConstants)).Trim() + "." + VaryingNodeSubIndexes(i - noConstants).ToString
                    End If

                    If FormOutput Then
                        ' Progress here counts nodes rather than bytes. Example: node 30 of 200 is
                        ' 15 percent.
                        If CLng((i / (noConstants + noVaryings)) * 100) > Marker + percent Then
                            Marker = Marker + percent
                            Progress.Value = Marker
                            Progress.Refresh()
                            Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                            If OutputToLogStream Then
                                If Not IsNothing(coverGlobals.CoverLogStream) Then
                                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Assembling Node List for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                End If
                            End If
                            If Not IsNothing(StatusListBox) Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Assembling Node List for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                    End If
                Next i

                NoNodes = noConstants + noVaryings

                If FormOutput Then
                    Progress.Value = 0
                End If

                ' Time values are turned into strings with CStr, so their text follows the current
                ' culture's number format.
                ReDim TimeSteps(noTimeStepsInFile)
                NoTimesteps = noTimeStepsInFile

                For i = 0 To noTimeStepsInFile
                    If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                        TimeSteps(i) = CStr(TimeStepsSingle(i))
                    ElseIf (FileTypeCode = 1) Or (FileTypeCode = 3) Or (FileTypeCode = 5) Then
                        TimeSteps(i) = CStr(TimeStepsDouble(i))
                    End If
                Next i

                'Now break up the original data array into a constant and variable array

                'Fill in the constant array
                ReDim ConstantNodeList(noConstants - 1)
                ' Target arrays are 0-based and exactly sized; the 1-based read arrays are shifted
                ' down by one while copying. VaryingData is indexed by varying row then timestep
                ' column, and all values end up as Single, with Double data narrowed by CSng.
                ReDim ConstantNodeIndexes(noConstants - 1)
                ReDim ConstantData(noConstants - 1)

                'Fill in the varing array
                ReDim VaryingNodeList(noVaryings - 1)
                ReDim VaryingNodeIndexes(noVaryings - 1)
                ReDim VaryingData(noVaryings - 1, NoTimesteps - 1)
                ' NotSorted holds the result of the constant check first and is reset before the
                ' varying check reuses it.
                Dim NotSorted As Boolean = False

                If FormOutput Then
                    Status.Panels(0).Text = SheetName + ":Checking " + SourceParameter + " Constant Data..."
                    Progress.Value = 0
                End If

                ' The sortedness check runs once, at i = 0, over the whole NodeList, and the
                ' constants are sorted below when the value it returns is True. The loop then
                ' copies names and values, and ConstantNodeIndexes starts as 0, 1, 2 and so on.
                For i = 0 To noConstants - 1
                    'Check for constant values going from low to high
                    Dim IsNotSorted = New Common.CheckIfSorted
                    If i = 0 Then
                        IsNotSorted.SortAscending = True
                        IsNotSorted.StringArray = NodeList
                        NotSorted = IsNotSorted.IsSorted
                    End If
                    ConstantNodeList(i) = NodeList(i)
                    ConstantNodeIndexes(i) = i
                    If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                        ConstantData(i) = ConstantDataSingle(i + 1)
                    Else
                        ConstantData(i) = CSng(ConstantDataDouble(i + 1))
                    End If
                Next i

                'Sort the Constants
                If (noConstants > 0) And NotSorted = True Then
                    If FormOutput Then
                        Status.Panels(0).Text = SheetName + ":Sorting " + SourceParameter + " Constant Data..."
                        Progress.Value = 0
                        If OutputToLogStream Then
                            If Not IsNothing(coverGlobals.CoverLogStream) Then
                                coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorting Constant Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                            End If
                        End If
                        If Not IsNothing(StatusListBox) Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorting Constant Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                    End If
                    ' ConstantData is passed together with the names, and the last argument
                    ' depends on whether the source is "G" and on the preference flag. With no
                    ' constants the whole sort step is skipped.
                    If ((SourceParameter = "G") And tarpPreference.CheckForLargeSortedBlockForConds) <> 0 Then
                        Common.QuickSort(ConstantNodeList, 0, noConstants - 1, True, Common.CompareOptions.LongThenString, ConstantData, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", True)
                    Else
                        Common.QuickSort(ConstantNodeList, 0, noConstants - 1, True, Common.CompareOptions.LongThenString, ConstantData, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                    End If
                End If

                ' Reset so the constant result cannot force a sort of the varyings.
                NotSorted = False

                If FormOutput Then
                    Status.Panels(0).Text = SheetName + ":Checking Varying Data..."
                    Progress.Value = 0
                End If

                ' Walks the varyings in file order and sets NotSorted at the first neighbour that
                ' is not strictly greater under LongThenString. After that the comparisons stop
                ' but the copying continues. Example: "A.1", "A.2", "A.2" sets it at the third
                ' entry, because equal neighbours count as out of order.
                For i = 0 To noVaryings - 1
                    'Check for varying values going from low to high
                    If i = 0 Then
                        CurrentNode = NodeList(i + noConstants)
                    Else
                        If NotSorted = False Then
                            If Common.CompareValues(CurrentNode, NodeList(i + noConstants), "<", Common.CompareOptions.LongThenString) Then
                                CurrentNode = NodeList(i + noConstants)
                            Else
                                NotSorted = True
                            End If
                        End If
                    End If
                    VaryingNodeList(i) = NodeList(i + noConstants)
                    VaryingNodeIndexes(i) = i
                    ' Copies every timestep column of the varying row, narrowing Double values to
                    ' Single.
                    For j = 0 To NoTimesteps - 1
                        If (FileTypeCode = 0) Or (FileTypeCode = 2) Or (FileTypeCode = 4) Then
                            VaryingData(i, j) = VaryingDataSingle(i + 1, j)
                        Else
                            VaryingData(i, j) = CSng(VaryingDataDouble(i + 1, j))
                        End If

                    Next j
                Next i

                ' Sort the varying array
                If (noVaryings > 0) And NotSorted = True Then
                    If FormOutput Then
                        Status.Panels(0).Text = SheetName + ":Sorting " + SourceParameter + " Varying Data..."
                        Progress.Value = 0
                        If OutputToLogStream Then
                            If Not IsNothing(coverGlobals.CoverLogStream) Then
                                coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorting Varying Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                            End If
                        End If
                        If Not IsNothing(StatusListBox) Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Sorting Varying Data for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                    End If
                    If ((SourceParameter = "G") And tarpPreference.CheckForLargeSortedBlockForConds) <> 0 Then
                        ' VaryingNodeIndexes is passed with the names, while VaryingData is not
                        ' passed, so its rows keep file order.
                        Common.QuickSort(VaryingNodeList, 0, noVaryings - 1, True, Common.CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", True)
                    Else
                        Common.QuickSort(VaryingNodeList, 0, noVaryings - 1, True, Common.CompareOptions.LongThenString, VaryingNodeIndexes, Nothing, Nothing, Nothing, -1, False, "WriteDataToBINFile", False)
                    End If
                End If

                Dim ConstantNodeIndex As Integer = 0
                Dim VaryingNodeIndex As Integer = 0
                Dim NodeListArrayIndex As Integer = 0

                ' NodeListSorted has one slot per node, the same as NodeList, which the merge
                ' below fills exactly.
                ReDim NodeListSorted(NodeList.GetUpperBound(0))

                Marker = 0
                If SourceParameter = "G" Then
                    percent = 5
                End If

                ' For these three source codes, finds the first neighbour pair out of ascending
                ' order and prefixes "-" to every entry up to and including the left one, then
                ' stops. Example: "1.1", "2.1", "1.5" becomes "-1.1", "-2.1", "1.5". Lists with
                ' fewer than two entries skip the loop, and only the first drop is marked.
                If SourceCode = BFDataId.BF_Temper Or SourceCode = BFDataId.BF_Heat Or SourceCode = BFDataId.BF_Caps Then
                    For i = 0 To ConstantNodeList.GetUpperBound(0) - 1
                        If Common.CompareValues(ConstantNodeList(i), ConstantNodeList(i + 1), ">", Common.CompareOptions.LongThenString) Then

                            For j = 0 To i
                                ConstantNodeList(j) = "-" & ConstantNodeList(j)
                            Next

                            Exit For
                        End If
                    Next i
                End If

                ' Same marking for the varying list; only the copies in ConstantNodeList and
                ' VaryingNodeList change, while NodeList keeps the plain labels.
                If SourceCode = BFDataId.BF_Temper Or SourceCode = BFDataId.BF_Heat Or SourceCode = BFDataId.BF_Caps Then
                    For i = 0 To VaryingNodeList.GetUpperBound(0) - 1
                        If Common.CompareValues(VaryingNodeList(i), VaryingNodeList(i + 1), ">", Common.CompareOptions.LongThenString) Then
                            For j = 0 To i
                                VaryingNodeList(j) = "-" & VaryingNodeList(j)
                            Next
                            Exit For
                        End If

                    Next i
                End If

                If FormOutput Then
                    Status.Panels(0).Text = SheetName + ":Assembling " + SourceParameter + " Sorted Node List..."
                    Progress.Value = 0
                End If

                VaryingNodeIndex = 0
                ConstantNodeIndex = 0
                NodeListArrayIndex = 0

                ' Two-pointer merge of the constant and varying lists into NodeListSorted, ending
                ' when both are used up, so exactly NoNodes entries are written. A constant is
                ' taken only when it is strictly smaller, so on equal labels the varying entry
                ' goes first. Example: constants "1.1", "3.1" and varyings "2.1", "3.1" give
                ' "1.1", "2.1", "3.1" (varying), "3.1" (constant).
                Do Until (VaryingNodeIndex > noVaryings - 1) And (ConstantNodeIndex > noConstants - 1)
                    If VaryingNodeIndex > noVaryings - 1 Then
                        NodeListSorted(NodeListArrayIndex) = ConstantNodeList(ConstantNodeIndex)
                        ConstantNodeIndex += 1
                        NodeListArrayIndex += 1
                    ElseIf ConstantNodeIndex > noConstants - 1 Then
                        NodeListSorted(NodeListArrayIndex) = VaryingNodeList(VaryingNodeIndex)
                        VaryingNodeIndex += 1
                        NodeListArrayIndex += 1
                    ElseIf Common.CompareValues(ConstantNodeList(ConstantNodeIndex), VaryingNodeList(VaryingNodeIndex), "<", Common.CompareOptions.LongThenString) Then
                        NodeListSorted(NodeListArrayIndex) = ConstantNodeList(ConstantNodeIndex)
                        ConstantNodeIndex += 1
                        NodeListArrayIndex += 1
                    Else
                        NodeListSorted(NodeListArrayIndex) = VaryingNodeList(VaryingNodeIndex)
                        VaryingNodeIndex += 1
                        NodeListArrayIndex += 1
                    End If

                    If FormOutput Then
                        ' Progress is based on merged entries out of the total node count.
                        If CLng((NodeListArrayIndex / (NodeList.GetUpperBound(0) + 1)) * 100) > Marker + percent Then
                            Marker = Marker + percent
                            Progress.Value = Marker
                            Progress.Refresh()
                            Status.Panels(2).Text = Common.FormatPlus(Progress.Value, "00") + "%"
                            If OutputToLogStream Then
                                If Not IsNothing(coverGlobals.CoverLogStream) Then
                                    coverGlobals.CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Assembling Sorted Node List for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                End If
                            End If
                            If Not IsNothing(StatusListBox) Then
                                StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":Assembling Sorted Node List for " & SourceParameter & ": " & Common.FormatPlus(Progress.Value, "00") & "%")
                                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                StatusListBox.Refresh()
                            End If
                        End If
                    End If

                Loop

                ' Every timestep starts selected for output, and OutputTimeSteps copies the
                ' TimeSteps strings index for index.
                ReDim OutputTimeStepsBool(NoTimesteps)
                ReDim OutputTimeSteps(NoTimesteps)
                For i = 0 To NoTimesteps
                    OutputTimeStepsBool(i) = True
                    OutputTimeSteps(i) = TimeSteps(i)
                Next i

                ' OutputNodeList copies NodeList in file order, not the sorted or "-"-prefixed
                ' labels.
                ReDim OutputNodeList(NoNodes - 1)
                For i = 0 To NoNodes - 1
                    OutputNodeList(i) = NodeList(i)
                Next i

                ' Hides the bars and resets them so the next load starts from a clean display.
                If FormOutput Then
                    Status.Visible = False
                    Status.Panels(0).Text = ""
                    Progress.Visible = False
                    Progress.Maximum = 100
                    Progress.Minimum = 0
                    Progress.Value = 0
                End If

                ' Keeps the success path from falling through into the error handler below.
                Exit Sub

' Shows a message box and closes the reader and stream, then returns normally. The caller gets no
' other signal, and dataset fields may be partly overwritten by the failed read.
ErrorLabel:
                MsgBox("Error in tarpDataSet.ReadDataFromBinFile")
                BinReader.Close()
                BinFileStream.Close()

            End Sub

            ''' <summary>
            ''' NodeIndex runs over the combined node order with constants first. For the "TMG"
            ''' source format the value comes from GetDataPointD and is converted to Single. A
            ''' constant returns the same value for any TimeStepIndex.
            ''' </summary>
            Public Function GetDataPoint(ByVal NodeIndex As Integer, ByVal TimeStepIndex As Integer) As Single
                If SourceFormat = "TMG" Then
                    Return CSng(GetDataPointD(NodeIndex, TimeStepIndex))
                ElseIf IsNothing(ConstantNodeList) OrElse ConstantNodeList.GetUpperBound(0) = -1 OrElse IsNothing(ConstantNodeList(0)) Then
                    Return VaryingData(NodeIndex, TimeStepIndex)
                ElseIf NodeIndex > ConstantData.GetUpperBound(0) Then
                    ' Shifts past the constants. Example: 3 constants (upper bound 2) and
                    ' NodeIndex 5 read VaryingData row 2.
                    Return VaryingData((NodeIndex - ConstantData.GetUpperBound(0) - 1), TimeStepIndex)
                Else
                    Return ConstantData(NodeIndex)
                End If
            End Function
        End Class
    End Class
End Class
End Namespace
