Namespace TARP
Partial Public Class ThermalModel
    'object used to contain the nodes and conductors of the thermal model.

    'model file name, used for labeling results.

    'sort the elements of the array and also update the indexes for each element in the nodes/conductors collection
    Public Sub SortOnNodeIJ(Optional ByVal SortOutput As Boolean = True, Optional ByVal SortOnCondJ As Boolean = True)
        ' Counting sort. Each conductor gets a slot grouped by node index. For example, counts 2,
        ' 0, 3 give starts 0, 2, 2.
        Dim indexi(), indexj(), countI(), countJ(), startI(), startJ() As Integer

        'sort on node i
        If tmmConductors.Count > 0 Then

            'reserve six arrays for the conductor numbers
            ' the index arrays count the conductors already placed for each node, the count arrays hold
            ' the number of conductors/node and the start arrays hold the start location for each node in the array
            ReDim indexi(tmmNodeList.GetUpperBound(0)), countI(tmmNodeList.GetUpperBound(0)), startI(tmmNodeList.GetUpperBound(0))
            ReDim indexj(tmmNodeList.GetUpperBound(0)), countJ(tmmNodeList.GetUpperBound(0)), startJ(tmmNodeList.GetUpperBound(0))

            'find the number of conductors connected to each node
            For entry As Integer = 0 To tmmConductors.Count - 1
                ' Node indexes are taken as absolute values and must lie within 0 to the upper
                ' bound of tmmNodeList.
                countI(Math.Abs(tmmConductors.Item(entry).NodeIIndex)) += 1
                countJ(Math.Abs(tmmConductors.Item(entry).NodeJIndex)) += 1
            Next entry

            'find the start location for each of the nodes
            For entry As Integer = 1 To tmmNodeList.GetUpperBound(0)
                ' Each start is the previous start plus the previous count, and node 0 starts at
                ' 0.
                startI(entry) = countI(entry - 1) + startI(entry - 1)
                startJ(entry) = countJ(entry - 1) + startJ(entry - 1)
            Next entry

            'update the indexes
            For entry As Integer = 0 To tmmConductors.Count - 1
                If tmmConductors.Item(entry).NodeIIndex = -1 Then Stop
                If tmmConductors.Item(entry).NodeJIndex = -1 Then Stop

                'set the conductors index to set the conductor number of the node
                tmmConductors.Item(entry).IndexForNodeI = startI(Math.Abs(tmmConductors.Item(entry).NodeIIndex)) + indexi(Math.Abs(tmmConductors.Item(entry).NodeIIndex))
                ' Counting up per node keeps conductors of the same node in their input order.
                indexi(Math.Abs(tmmConductors.Item(entry).NodeIIndex)) += 1

                'modify the conductors indexes to match the same node (but for the j nodes)
                tmmConductors.Item(entry).IndexForNodeJ = startJ(Math.Abs(tmmConductors.Item(entry).NodeJIndex)) + indexj(Math.Abs(tmmConductors.Item(entry).NodeJIndex))
                indexj(Math.Abs(tmmConductors.Item(entry).NodeJIndex)) += 1
            Next entry
        Else
        End If

    End Sub

    ''' <summary>
    ''' Writes the data contained in the model (input data) back to a binary file
    ''' </summary>
    ''' <param name="FileName">output filename</param>
    ''' <param name="Location">Location in the file to begin writing the data</param>
    ''' <param name="NodesToOutput">Nodes (numbers) used together with CondsToOutput to select a subset of the conductors</param>
    ''' <param name="CondsToOutput">Conductors (numbers) to be output to this file</param>
    ''' <param name="FormOutput">Boolean flag if a form is used for output (true/false)</param>
    ''' <param name="Status">Status bar to be updated with the current status (if applicable)</param>
    ''' <param name="Progress">Progress bar to be updated with the current status (if applicable)</param>
    ''' <param name="SortOutput">Boolean flag to generate a sorted file</param>
    ''' <param name="SortOnCondJ">Boolean flag to sort output on J-side of conductor as well</param>
    ''' <param name="StatusListBox">List box to be updated with the current status (if applicable)</param>
    ''' <returns>Always zero.</returns>
    ''' <remarks>For conductors written to this file, the index of the conductor in the other list is stored when sorting the output files.  This is done so that when the conductor data is read by the calculation routines, the entity number of any connected nodes does not have 
    ''' to be searched for.  Furthermore, all connected conductors exist in a contiguous space (same index)</remarks>
    Public Function WriteToBinaryFile(ByVal FileName As String, Optional ByVal Location As Long = 1, Optional ByVal NodesToOutput() As String = Nothing, Optional ByVal CondsToOutput() As String = Nothing, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing, Optional ByVal SortOutput As Boolean = False, Optional ByVal SortOnCondJ As Boolean = False, Optional ByVal StatusListBox As ListBox = Nothing) As Long

        Dim bw As IO.BinaryWriter, bf As IO.FileStream, tempStr As String
        Dim tempShort As Short 'used as a temporary variable of type short

        'variables for submodel name handling
        Dim Smdl() As String, tempInt As Integer

        On Error GoTo ErrHandler

        ReDim Smdl(0) 'in case no submodels are available, set the length of the submodels to zero.
        Smdl(0) = "" 'add the trailing zero value

        ' Resizing discards the empty placeholder once submodels exist. Each slot is then filled
        ' by the copy loop.
        ReDim Preserve Smdl(tmmSubmodels.GetUpperBound(0))

        'copy the control array to the submodels list
        For tempInt = 0 To tmmSubmodels.GetUpperBound(0)
            If IsNothing(tmmSubmodels(tempInt)) Then
                ' A Nothing at position 0 leaves Smdl empty, with upper bound -1. The conductor
                ' and node passes then build the list on their own.
                ReDim Preserve Smdl(tempInt - 1)
                Exit For
            End If
            'add the submodel to the list with a single trailing period
            Smdl(tempInt) = (tmmSubmodels(tempInt) & ".").Replace("..", ".")
        Next tempInt

        'sort the submodels array
        QuickSort(Smdl, 0, Smdl.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)

        Dim PercentageVal As Byte, RptFactor As Byte
        PercentageVal = 0 'start reporting the progress at zero percent
        RptFactor = 1 'report the progress in steps of one percent

        'if its easy to show progress, then do so
        If Not IsNothing(Progress) Then Progress.Visible = True ' display progress bar

        If IsRunning = False Then GoTo Cleanup 'stopped by user

        'sort the submodel ordering - used to speed up sorting on output with lots of submodels
        'when sorting, we know that the next comparison values are based on the previous case, so back up the reference values
        Dim tmpstr As String, tmpstrI As String, tmpstrJ As String, fnd As Integer
        ' Consecutive conductors often share a submodel, so a search is skipped when the string
        ' equals the previous one.
        tmpstr = "" : tmpstrI = "" : tmpstrJ = ""

        ' Every submodel string used by conductors and nodes must be in Smdl before the name table
        ' is written. The records store indexes into that table, so it cannot change afterwards.
        For entry As Integer = 0 To tmmConductors.Count - 1
            'see if the current case is different
            If entry = 0 OrElse tmpstr <> tmmConductors.Item(entry).Submodel Then
                'check to see if are in the list
                fnd = BinarySearch(tmmConductors.Item(entry).Submodel, Smdl)
                'set the comparison value equal to the current one.
                tmpstr = tmmConductors.Item(entry).Submodel
                'if the submodel is not in the submodels list, add it to the end
                If fnd = -1 Then
                    'add the element to the end of the list
                    ReDim Preserve Smdl(Smdl.GetUpperBound(0) + 1)
                    'set the end value equal to the current element
                    Smdl(Smdl.GetUpperBound(0)) = tmmConductors.Item(entry).Submodel
                    'sort the submodels and update
                    QuickSort(Smdl, 0, Smdl.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                End If
            End If

            'see if the current case is different
            If entry = 0 OrElse tmmConductors.Item(entry).SubmodelI <> tmpstrI Then
                tmpstrI = tmmConductors.Item(entry).SubmodelI
                'check to see if are in the list
                fnd = BinarySearch(tmmConductors.Item(entry).SubmodelI, Smdl)
                'if the submodel is not in the submodels list, add it to the end
                If fnd = -1 Then
                    'add the element to the end of the list
                    ReDim Preserve Smdl(Smdl.GetUpperBound(0) + 1)
                    'set the end value equal to the current element
                    Smdl(Smdl.GetUpperBound(0)) = tmmConductors.Item(entry).SubmodelI
                    ' With only two entries a single compare-and-swap restores the order that
                    ' BinarySearch needs.
                    If UBound(Smdl) = 1 Then
                        If CompareValues(Smdl(0), Smdl(1), ">", CompareOptions.LongThenString) Then
                            Dim dumstr As String = Smdl(0)
                            Smdl(0) = Smdl(1)
                            Smdl(1) = dumstr
                        End If
                    Else
                        'sort the submodels and update
                        QuickSort(Smdl, 0, Smdl.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                    End If
                End If
            End If

            'see if the current case is different
            If entry = 0 OrElse tmmConductors.Item(entry).SubmodelJ <> tmpstrJ Then
                tmpstrJ = tmmConductors.Item(entry).SubmodelJ
                'check to see if are in the list
                fnd = BinarySearch(tmmConductors.Item(entry).SubmodelJ, Smdl)
                'if the submodel is not in the submodels list, add it to the end
                If fnd = -1 Then
                    'add the element to the end of the list
                    ReDim Preserve Smdl(Smdl.GetUpperBound(0) + 1)
                    'set the end value equal to the current element
                    Smdl(Smdl.GetUpperBound(0)) = tmmConductors.Item(entry).SubmodelJ
                    If UBound(Smdl) = 1 Then
                        If CompareValues(Smdl(0), Smdl(1), ">", CompareOptions.LongThenString) Then
                            Dim dumstr As String = Smdl(0)
                            Smdl(0) = Smdl(1)
                            Smdl(1) = dumstr
                        End If
                    Else
                        'sort the submodels and update
                        QuickSort(Smdl, 0, Smdl.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
                    End If
                End If
            End If

            'display the progress to the user if desired
            If FormOutput AndAlso CLng(entry / Math.Max(1, tmmConductors.Count - 1) * 100) > PercentageVal + RptFactor Then
                PercentageVal += RptFactor
                'Call up the Form and track the progress.
                If Not IsNothing(Progress) Then
                    ' The first pass moves the bar through its first tenth only.
                    Progress.Value = CInt(PercentageVal * 0.1)
                    Progress.Refresh()
                End If
                If Not IsNothing(Status) Then
                    Status.Panels(0).Text = "Storing Conductor definitions in binary file.."
                    Status.Panels(2).Text = CInt(PercentageVal * 0.1).ToString & "%"
                    Status.Refresh()
                End If
                ' DoEvents lets the form handle a cancel click, which clears IsRunning before it
                ' is checked.
                Application.DoEvents()
                If IsRunning = False Then ' check to see if function should be cancelled
                    If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation") ' write log information
                    GoTo Cleanup
                End If
            End If

        Next entry

        'do the same for the nodes
        For tempInt = 0 To tmmNodes.Count - 1
            ' The period is appended only when missing, so the search key and the stored name are
            ' identical.
            tempStr = tmmNodes.Item(tempInt).Submodel & IIf(tmmNodes.Item(tempInt).Submodel Like "*[.]", "", ".")
            'check to see if the submodels and characteristics are in the list
            fnd = BinarySearch(tempStr, Smdl)
            'if the submodel is not in the submodels list, add it to the end
            If fnd = -1 Then
                'add the element to the end of the list
                ReDim Preserve Smdl(Smdl.GetUpperBound(0) + 1)
                'set the end value equal to the current element
                Smdl(Smdl.GetUpperBound(0)) = tmmNodes.Item(tempInt).Submodel & IIf(tmmNodes.Item(tempInt).Submodel Like "*[.]", "", ".")
                'sort the submodels and update
                QuickSort(Smdl, 0, Smdl.GetUpperBound(0), True, CompareOptions.LongThenString, "Unknown", False)
            End If
        Next tempInt

        'Create new file System object and open the file to start writing.
        bf = New IO.FileStream(FileName, IO.FileMode.OpenOrCreate)
        bw = New IO.BinaryWriter(bf)

        Dim cnt As Integer 'used to count the number of conductors

        'used to determine the length of the node names when writing the data to disk (set to previous TMM version for identical output) 
        tempShort = 8
        cnt = 0
        tempShort = 256 'set the string length to 256

        ' An upper bound of 0 means no subset. Filtering applies only when both lists hold more
        ' than one entry.
        If IsNothing(NodesToOutput) Then ReDim NodesToOutput(0)
        If IsNothing(CondsToOutput) Then ReDim CondsToOutput(0)
        'assign the same node number as its current number
        For tempInt = 0 To tmmConductors.Count - 1
            Dim OutputConductor As Boolean

            'check to see if we are sending a subset of the conductors to the binary data file or not.
            If NodesToOutput.GetUpperBound(0) <> 0 And CondsToOutput.GetUpperBound(0) <> 0 Then
                'check to see if the cond is to be sent to the output file
                If tmmConductors.Item(tempInt).Submodel.Trim = "" Then
                    ' The signed number is tried first, then its absolute value, so a negative
                    ' conductor is also selected by its positive number.
                    fnd = BinarySearch(CStr(tmmConductors.Item(tempInt).CondNo), CondsToOutput)
                    If fnd <> -1 Then
                        OutputConductor = True
                    Else
                        fnd = BinarySearch(CStr(Math.Abs(tmmConductors.Item(tempInt).CondNo)), CondsToOutput)
                        If fnd <> -1 Then
                            OutputConductor = True
                        Else
                            OutputConductor = False
                        End If
                    End If
                Else
                    fnd = BinarySearch(tmmConductors.Item(tempInt).Submodel & CStr(tmmConductors.Item(tempInt).CondNo), CondsToOutput)
                    If fnd <> -1 Then
                        OutputConductor = True
                    Else
                        'check to see if the negative conductor was selected
                        fnd = BinarySearch(tmmConductors.Item(tempInt).Submodel & CStr(Math.Abs(tmmConductors.Item(tempInt).CondNo)), CondsToOutput)
                        If fnd <> -1 Then
                            OutputConductor = True
                        Else
                            OutputConductor = False
                        End If
                    End If
                End If
            Else
                OutputConductor = True
            End If

            'if the conductor is not to be output, then set the conductor number (and increment counter)
            If OutputConductor = False Then
                'conductor is not to be sent to the file
                tmmConductors.Item(tempInt).CondNo = 0
            Else
                'conductor is to be sent the file
                cnt += 1
            End If
        Next tempInt

        'Write the data to the file.
        'write the start of a line of data
        'set the chars require to write the conductor as well as the string value for the 
        'first arguement in writing the file
        bf.Position = Location

        ' More than one node selects type 18, which carries node records. Otherwise type 16 or 11
        ' is chosen by whether J indexes are written.
        If tmmNodes.Count > 1 Then
            bw.Write(CByte(18)) ' define the start of the model type information (nodes and conductors)
            bw.Write(CByte(0)) 'writes a zero byte to the binary file
            ' CShort limits the name table to 32767 entries. Submodel indexes in the records are
            ' Shorts as well.
            bw.Write(CShort(Smdl.GetUpperBound(0) + 1)) 'reserve as a short for the total number of submodel/node assignments
            bw.Write(tmmNodes.Count) 'write the number of nodes
            ' With no conductors selected the value written is 0, which the header reader takes as
            ' the 8-character name form.
            bw.Write(-cnt) 'write the (negative) number of conductors
        Else
            If SortOnCondJ Then
                bw.Write(CByte(16)) 'define the start of the model type information
            Else
                bw.Write(CByte(11)) 'define the start of the model type information
            End If
            bw.Write(CByte(0)) 'writes a zero byte to the binary file
            bw.Write(CShort(Smdl.GetUpperBound(0) + 1)) 'reserve as a short for the total number of submodel/node assignments
            bw.Write(-cnt) 'write the (negative) number of conductors
        End If

        ' A cancel here leaves the header in the file without the rest of the data.
        If IsRunning = False Then GoTo Cleanup 'stopped by user

        'create the start of the part used to identify the submodel location in the binary file.
        For tempInt = 0 To Smdl.GetUpperBound(0)
            tempStr = Smdl(tempInt)
            ' Every name is forced to exactly 256 characters so each table entry has a fixed size
            ' and the reader can compute offsets from the counts alone.
            If tempStr.Length > tempShort Then
                tempStr = tempStr.Substring(0, tempShort)
            Else
                tempStr &= Space(tempShort - tempStr.Length)
            End If

            ' BinaryWriter writes a length prefix before the characters. For a 256-character name
            ' that prefix is 2 bytes, which the header reader counts on.
            bw.Write(tempStr) 'write the padded submodel name to the binary file
        Next tempInt

        PercentageVal = 10 'start reporting the progress at ten percent, where the first pass ended
        RptFactor = 1 'report the progress in steps of one percent

        If IsRunning = False Then GoTo Cleanup 'stopped by user

        Dim IsContiguous As Boolean = True 'checks if the conductors are contiguous

        'sort on node i
        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Sorting on Cond-Node i from Input")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        Dim inxList() As Integer
        If SortOutput Then
            Dim keys() As String

            ReDim keys(tmmConductors.Count - 1)
            ReDim inxList(tmmConductors.Count - 1)

            'create the arrays
            For entry As Integer = 0 To tmmConductors.Count - 1
                keys(entry) = tmmConductors.Item(entry).SubmodelI & tmmConductors.Item(entry).NodeI
                inxList(entry) = entry
            Next entry

            ' inxList is reordered with the keys, so afterwards position n holds the original
            ' index of the n-th conductor in I-side order.
            QuickSort(keys, 0, tmmConductors.Count - 1, True, CompareOptions.LongThenString, inxList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

            'update the indexes
            For entry As Integer = 0 To tmmConductors.Count - 1
                tmmConductors.Item(inxList(entry)).IndexForNodeI = entry
            Next entry
        Else
            ' Without sorting, IndexForNodeI must already be a permutation of 0 to Count-1, for
            ' example as set by SortOnNodeIJ. Otherwise this inversion fails or leaves gaps.
            ReDim inxList(tmmConductors.Count - 1)
            For entry As Integer = 0 To tmmConductors.Count - 1
                inxList(tmmConductors.Item(entry).IndexForNodeI) = entry
            Next entry
        End If

        'sort on node j
        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Sorting on Cond-Node j from Input")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        Dim JinxList() As Integer
        If SortOnCondJ Then

            Dim keys() As String

            'reserve memory
            ReDim keys(tmmConductors.Count - 1)
            ReDim JinxList(tmmConductors.Count - 1)

            'create the arrays
            For entry As Integer = 0 To tmmConductors.Count - 1
                keys(entry) = tmmConductors.Item(entry).SubmodelJ & tmmConductors.Item(entry).NodeJ
                JinxList(entry) = entry
            Next entry

            'sort the output arrays
            QuickSort(keys, 0, tmmConductors.Count - 1, True, CompareOptions.LongThenString, JinxList, Nothing, Nothing, Nothing, -1, False, "Unknown", False)

            'update the indexes
            For entry As Integer = 0 To tmmConductors.Count - 1
                tmmConductors.Item(JinxList(entry)).IndexForNodeJ = entry
            Next entry
        End If

        'write the node definitions to the binary file
        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Nodes to Binary File from Input")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        If tmmNodes.Count > 1 Then
            For entry As Integer = 0 To tmmNodes.Count - 1
                ' The trailing period is added here in the same way as in the node pass, so the
                ' search key matches the stored name.
                bw.Write(CShort(BinarySearch(tmmNodes.Item(entry).Submodel & IIf(tmmNodes.Item(entry).Submodel Like "*[.]", "", "."), Smdl))) 'write the submodel index to the binary file
                bw.Write(tmmNodes.Item(entry).NodeNo)
                bw.Write(tmmNodes.Item(entry).CapValue)
            Next entry 'node
        End If
        'write the conductor definitions to the binary file

        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Conds to Binary File from Input")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        For entry As Integer = 0 To tmmConductors.Count - 1
            Dim val As Integer

            If SortOutput Or IsContiguous Then
                ' Writing in inxList order puts all conductors of the same I-side node next to
                ' each other in the file.
                val = inxList(entry)
            Else
                val = entry
            End If

            'check to see if the conductor number is set to 0 ....if it is skip this one.
            If tmmConductors.Item(val).CondNo <> 0 Then
                ' The submodel string is searched exactly as stored on the conductor. The first
                ' pass added each of these strings to Smdl, so the index found here matches the
                ' table already written.
                bw.Write(CShort(BinarySearch(tmmConductors.Item(val).Submodel, Smdl))) 'write the submodel index to the binary file
                bw.Write(tmmConductors.Item(val).CondNo) 'conductor number
                If tmmConductors.Item(val).CondNo = 0 Then Stop

                'output the Node I
                bw.Write(CShort(BinarySearch(tmmConductors.Item(val).SubmodelI, Smdl))) 'write the submodel index to the binary file
                ' The sign of the node number marks a rake conductor. Math.Abs keeps an already
                ' negative number negative.
                If tmmConductors.Item(val).CondType <> "Rk" Then
                    bw.Write(tmmConductors.Item(val).NodeI) 'node number--in i direction
                Else
                    'update the output value such that the node is set as a RakeNode
                    bw.Write(-Math.Abs(tmmConductors.Item(val).NodeI)) 'node number--in i direction
                End If
                'output the Node J
                bw.Write(CShort(BinarySearch(tmmConductors.Item(val).SubmodelJ, Smdl))) 'write the submodel index to the binary file
                If tmmConductors.Item(val).CondType <> "Rk" Then
                    bw.Write(tmmConductors.Item(val).NodeJ) 'node number--in j direction
                Else
                    'update the output value such that the node is set as a RakeNode
                    bw.Write(-Math.Abs(tmmConductors.Item(val).NodeJ)) 'node number--in j direction
                End If

                ' Only types 16 and 18 carry this index. The header reader adds 4 bytes per
                ' conductor for it.
                If SortOnCondJ Or tmmNodes.Count > 1 Then bw.Write(tmmConductors.Item(val).IndexForNodeJ)
            End If

            If FormOutput Then
                ' The first pass used 0 to 10, and this pass fills 10 to 100. For example, with
                ' 201 conductors entry 100 gives 10 + 45 = 55.
                If 10 + CLng(entry / Math.Max(1, tmmConductors.Count - 1) * 90) > PercentageVal + RptFactor Then
                    'Call up the Form and track the progress.
                    PercentageVal += RptFactor
                    If Not IsNothing(Progress) Then
                        Progress.Value = PercentageVal 'progress bar to be percent of output file
                        Progress.Refresh()
                    End If
                    If Not IsNothing(Status) Then
                        MainForm.Refresh()
                        Status.Panels(0).Text = "Storing Conductor definitions in binary file.."
                        Status.Panels(2).Text = PercentageVal.ToString & "%"
                        ' A line is added to the status list every 5 percent.
                        If PercentageVal Mod 5 = 0 And Not IsNothing(StatusListBox) Then
                            StatusListBox.Items.Add(Now.ToString("MM/dd/yy HH:mm:ss") & ": Writing Conds to Binary File from Input " & CStr(PercentageVal) & "%")
                            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                            StatusListBox.Refresh()
                        End If
                        Status.Refresh()
                    End If
                    Application.DoEvents()
                    If IsRunning = False Then ' check to see if function should be cancelled
                        If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation") ' write log information
                        ' The header count is already on disk, so a cancelled file holds fewer
                        ' records than the header states.
                        Exit For
                    End If
                End If
            End If 'formoutput
        Next entry 'cond

' bw and bf are still Nothing when a cancel comes before the file is opened, hence the checks.
Cleanup:
        'Cleanup the binary file.
        If Not IsNothing(bw) Then bw.Close()
        If Not IsNothing(bf) Then bf.Close()

        If Not IsNothing(Progress) Then Progress.Visible = False

        'End of subroutine.
        Exit Function
ErrHandler:
        Dim writeError As Exception = Err.GetException()
        If Not IsNothing(bw) Then bw.Close()
        If Not IsNothing(bf) Then bf.Close()
        If Not IsNothing(Progress) Then Progress.Visible = False
        Throw writeError
    End Function

    ''' <summary>
    ''' Loads the header (only) of the data from the binary file into RAM
    ''' </summary>
    ''' <param name="FileName">name of the binary file.</param>
    ''' <param name="Location">Location in the binary file where the data resides (Should probably be one)</param>
    ''' <param name="FormOutput">Boolean indicator of if progress should be shown (not currently used)</param>
    ''' <param name="Status">A Status bar (not currently used)</param>
    ''' <param name="Progress">Progress indicator (not currently used)</param>
    ''' <returns>Final location of the binary data file (one more than the last location)</returns>
    ''' <remarks>This should only be called internally. Handles the reading of the data in both the updated
    ''' and previous model formats.</remarks>
    Public Function ReadHeaderFromBinaryFile(ByVal FileName As String, Optional ByVal Location As Long = 1, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing) As Long
        'Read data from a binary file.

        Dim br As IO.BinaryReader, bf As IO.FileStream

        Dim newNameLength As Short 'updated node name length
        Dim cnt As Integer 'used to count the number of conductors
        Dim pos As Long 'position in the data file.

        bf = New IO.FileStream(FileName, IO.FileMode.Open)
        br = New IO.BinaryReader(bf)
        Try

        Dim positivecc As Boolean = False 'used to fix bad files

        'used to determine the length of the node names when reading the data from disk (set to previous TMM version for identical output) 
        newNameLength = 8
        newNameLength = 256 'reserve 256 characters for each node name

        'Start reading the data

        bf.Position = Location 'position to read the data
        'read the start of a line of data
        Dim entity1 As Byte = br.ReadByte
        ' A zero second byte means a 2-byte submodel count follows. The writer below always
        ' produces this form. A nonzero byte is itself the count.
        Dim shortdata1 As Integer = br.ReadByte

        If shortdata1 = 0 Then
            shortdata1 = br.ReadInt16
            positivecc = True
        End If

        Dim shortdata2 As Integer

        ' Only type 18 carries a node count, and it sits before the conductor count, as the writer
        ' puts it.
        If entity1 = 18 Then shortdata2 = br.ReadInt32 'binary location

        cnt = br.ReadInt32 'read in the conductor counter pointing to the location in the output file

        ' A negative conductor count marks 256-character names. A count of zero is not negative,
        ' so it is read as the 8-character form.
        If cnt < 0 Then newNameLength = 256 : cnt = -cnt Else newNameLength = 8

        ' Any type byte other than 11, 16 or 18 leaves pos at zero, and zero is returned.
        If entity1 = 11 Then
            ' The size assumes 256-character names each take 258 bytes, a 2-byte length prefix
            ' plus one byte per character, and 8-character names 9 bytes. This holds only when
            ' every character of a name encodes to a single byte.
            pos = 6 + (newNameLength + CInt(IIf(newNameLength = 256, 2, 1))) * shortdata1 + 3 * cnt * 5
            If positivecc Then pos = 8 + (newNameLength + CInt(IIf(newNameLength = 256, 2, 1))) * shortdata1 + 3 * cnt * 6
        ElseIf entity1 = 16 Then
            'position in the data file (should always be one right now)
            pos = 6 + (newNameLength + CInt(IIf(newNameLength = 256, 2, 1))) * shortdata1 + 3 * cnt * 5 + cnt * 4
            If positivecc Then pos = 8 + (newNameLength + CInt(IIf(newNameLength = 256, 2, 1))) * shortdata1 + 3 * cnt * 6 + cnt * 4
        ElseIf entity1 = 18 Then
            pos = 6 + (newNameLength + CInt(IIf(newNameLength = 256, 2, 1))) * shortdata1 + 3 * cnt * 5 + cnt * 4 + shortdata2 * 9 + 4
            ' For example, with 3 submodel names, 100 conductors and 50 nodes this gives 8 + 258*3
            ' + 18*100 + 4*100 + 10*50 + 4 = 3486 bytes.
            If positivecc Then pos = 8 + (newNameLength + CInt(IIf(newNameLength = 256, 2, 1))) * shortdata1 + 3 * cnt * 6 + cnt * 4 + shortdata2 * 10 + 4
        End If
        Finally
            'Cleanup the binary file.
            br.Close()
            bf.Close()
        End Try

        'End of subroutine.
        Return pos
    End Function

End Class
End Namespace
