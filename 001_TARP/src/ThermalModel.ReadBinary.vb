Option Strict Off
Option Explicit On

Imports System.Threading

Namespace TARP
Partial Public Class ThermalModel
    Public Function ReadFromBinaryFile(ByVal FileName As String, _
                                       Optional ByVal Location As Long = 1, _
                                       Optional ByVal FormOutput As Boolean = False, _
                                       Optional ByVal Status As StatusBar = Nothing, _
                                       Optional ByVal Progress As ProgressBar = Nothing, _
                                       Optional ByVal OutputToLogStream As Boolean = False, _
                                       Optional ByVal StatusListBox As ListBox = Nothing _
                                       ) As Long

        ' This stays 0 unless the record type is 18, so every other record type takes the branch
        ' that builds the node list from the conductors.
        Dim TotalNodesInFile As Integer = 0
        Dim UniqueNodeCount As Integer

        ' The shared lists are emptied even if the run is stopped at the IsRunning check below,
        ' before the file is opened.
        ReDim tmmNodeList(0)
        Dim cc As Integer
        Dim ci As Integer
        Dim NodeITimer, NodeJTimer As Date
        ' This buffer holds node names not yet merged into tmmNodeList. It is resized to the
        ' chosen buffer size before use.
        Dim CondAndNodeString(4999) As String
        ReDim SubmodelList(0)
        SubmodelList(0) = ""
        Dim PercentComplete As Byte = 0
        Dim Increment As Byte = 5
        Dim pi As Integer
        Dim pl As Byte

        If Not IsNothing(Progress) Then Progress.Visible = True
        If Not IsNothing(Status) Then Status.Visible = True

        Dim Nodei, Nodej As Integer
        Dim NodeIname, NodeJName As String
        Dim subi As Integer
        Dim CondNo As Integer

        If Not IsRunning Then Exit Function
        'Open the file
        Dim fs As New System.IO.FileStream(FileName, IO.FileMode.Open)
        ' The reader and stream are closed in the Finally block, which also runs on every Exit
        ' Function inside the Try.
        Dim btr As New System.IO.BinaryReader(fs)
        Try

        Dim WideSubmodelIndexes As Boolean = False

        Dim sm As String
        Dim recordLen As Short = 8
        Dim recordType As Byte
        Dim capacitorValue As Single
        Dim NumberOfConductors As Integer
        Dim SubmodelCount As Integer

        Dim pos As Long
        Dim Submodel As Integer

        ' This value is replaced once the sign of the conductor count is known.
        recordLen = 256

        ' Location is a byte offset, so the default of 1 starts reading at the second byte.
        fs.Position = Location
        recordType = btr.ReadByte
        SubmodelCount = btr.ReadByte
        ' A zero submodel count means the real count follows as an Int16, and every submodel index
        ' in the node and conductor records is then an Int16 instead of a byte.
        If SubmodelCount = 0 Then
            SubmodelCount = btr.ReadInt16
            WideSubmodelIndexes = True
        End If

        If recordType = 18 Then TotalNodesInFile = btr.ReadInt32
        NumberOfConductors = btr.ReadInt32

        ' The sign of the conductor count is only a flag. A negative count selects 256-character
        ' submodel names, and a positive count selects 8.
        If NumberOfConductors < 0 Then
            recordLen = 256
            NumberOfConductors = -NumberOfConductors
        Else
            recordLen = 8
        End If

        If Not IsRunning Then Exit Function

        ReDim SubmodelList(SubmodelCount - 1)

        ReDim tmmSubmodels(SubmodelCount - 1)
        For subi = 0 To SubmodelCount - 1

            ' BinaryReader.ReadString reads a length-prefixed string. Padding and then trimming
            ' leaves only the truncation to recordLen, so with recordLen 8 the name "OUTERSHELL"
            ' becomes "OUTERSHE".
            sm = btr.ReadString
            If sm.Length > recordLen Then
                sm = sm.Substring(0, recordLen)
            Else
                sm = sm & Space(recordLen - sm.Length)
            End If
            SubmodelList(subi) = sm.Trim
            tmmSubmodels(subi) = sm.Trim
        Next

        PercentComplete = 0
        Increment = 1

        If Not IsRunning Then Exit Function

        ' tmmConductors is not cleared here, so the conductors read below are appended to whatever
        ' it already holds.
        tmmNodes.Clear()
        If FormOutput Then Status.Panels.Item(0).Text = "Reading Nodes from binary file.."
        If OutputToLogStream Then
            If Not IsNothing(CoverLogStream) Then
                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Reading Nodes from Binary TMM")
                CoverLogStream.Flush()

            End If
        End If
        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Reading Nodes from Binary TMM")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If


        ' Each node record is a submodel index, an Int32 node number and a Single capacitance.
        For subi = 1 To TotalNodesInFile
            If WideSubmodelIndexes Then
                Submodel = btr.ReadInt16
            Else
                Submodel = btr.ReadByte
            End If
            Nodei = btr.ReadInt32
            capacitorValue = btr.ReadSingle
            ' The key joins the submodel name and the node number with its minus sign removed and
            ' no separator, for example "WALL" and -12 give "WALL12".
            tmmNodes.Add(SubmodelList(Submodel) & Nodei.ToString.Replace("-", ""))

            tmmNodes(tmmNodes.Count - 1).Submodel = SubmodelList(Submodel).Trim
            tmmNodes(tmmNodes.Count - 1).NodeNo = Math.Abs(Nodei)
            tmmNodes(tmmNodes.Count - 1).CapValue = capacitorValue
            ' NodeID also has no separator, unlike the dotted names put into tmmNodeList below.
            tmmNodes(tmmNodes.Count - 1).NodeID = tmmNodes(tmmNodes.Count - 1).Submodel & tmmNodes(tmmNodes.Count - 1).NodeNo.ToString

        Next
        ReDim tmmNodeList(0)
        UniqueNodeCount = 0
        ' This marks the start of the conductor records. Both the node-assembly pass and the
        ' conductor pass seek back here.
        pos = fs.Position

        If TotalNodesInFile > 0 Then
            If FormOutput Then Status.Panels.Item(0).Text = "Sorting Nodes.."
            If OutputToLogStream Then
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Sorting Nodes from Binary TMM")
                    CoverLogStream.Flush()

                End If
            End If
            If Not IsNothing(StatusListBox) Then
                StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Sorting Nodes from Binary TMM")
                StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                StatusListBox.Refresh()
            End If
            ' The list grows from its single empty slot to one entry per node record.
            ReDim Preserve tmmNodeList(TotalNodesInFile - 1)
            For pi = 0 To TotalNodesInFile - 1
                ' A dot is added only when the submodel name does not already end in one, so
                ' "WALL" with node 12 gives "WALL.12", and "WALL." gives the same.
                tmmNodeList(pi) = tmmNodes(pi).Submodel & IIf(tmmNodes(pi).Submodel Like "*[.]", "", ".") & Math.Abs(tmmNodes(pi).NodeNo).ToString
            Next

            ' Sorting lets the BinarySearch calls below find node names.
            QuickSort(tmmNodeList, 0, tmmNodeList.GetUpperBound(0), True)
        Else
            ' The file has no node records, so unique node names are collected from both ends of
            ' every conductor.
            If FormOutput Then Status.Panels.Item(0).Text = "No Nodes in binary file.  Assembling from Conductors..."
            Dim ccn As Integer = 5000
            Dim TimeTrial As String = ""
            ' The loop runs once, with pl = 5 and a buffer of 5000. The other cases choose other
            ' buffer sizes only if the range is widened.
            For pl = 5 To 5
                Select Case pl
                    Case 0
                        ccn = 100
                    Case 1
                        ccn = 200
                    Case 2
                        ccn = 500
                    Case 3
                        ccn = 1000
                    Case 4
                        ccn = 2000
                    Case 5
                        ccn = 5000
                End Select
                ' Each pass rereads the conductor records from their start.
                fs.Position = pos
                NodeITimer = Now
                ReDim tmmNodeList(0)
                ReDim CondAndNodeString(ccn - 1)
                UniqueNodeCount = 0
                ' Each conductor record is a submodel index and an Int32 conductor number, then a
                ' submodel index and an Int32 node I, then the same for node J, and one more Int32
                ' for record types 16 and 18.
                For subi = 1 To NumberOfConductors
                    If WideSubmodelIndexes Then
                        Submodel = btr.ReadInt16
                    Else
                        Submodel = btr.ReadByte
                    End If
                    CondNo = btr.ReadInt32
                    If WideSubmodelIndexes Then
                        Submodel = btr.ReadInt16
                    Else
                        Submodel = btr.ReadByte
                    End If
                    Nodei = btr.ReadInt32
                    ' All minus signs are removed, so -7 and 7 give the same node name. The
                    ' submodel name and digits are joined with no dot.
                    NodeIname = SubmodelList(Submodel) & Nodei.ToString.Replace("---", "").Replace("-", "")
                    Dim found As Boolean = False
                    ' Before the first flush, tmmNodeList holds only an empty slot and is not
                    ' searched.
                    If UniqueNodeCount > 0 Then
                        If BinarySearch(NodeIname, tmmNodeList, CompareOptions.LongThenString) <> -1 Then found = True
                    End If
                    If Not found Then
                        ' Names still in the buffer are unsorted, so they are checked by a linear
                        ' scan. The counter cc carries over between buffer flushes.
                        For ci = 0 To cc - 1
                            If NodeIname = CondAndNodeString(ci) Then
                                found = True
                                Exit For
                            End If
                        Next
                    End If

                    If Not found Then
                        CondAndNodeString(cc) = NodeIname
                        cc = cc + 1
                        ' When the buffer is full (cc = ccn), its contents are appended to
                        ' tmmNodeList and the list is sorted again.
                        If cc > CondAndNodeString.GetUpperBound(0) Then
                            ' With ccn = 5000, the first flush grows the upper bound from 0 to
                            ' 4999 and fills slots 0-4999. The second grows it from 4999 to 9999,
                            ' adding 1 because UniqueNodeCount is now nonzero, and fills
                            ' 5000-9999.
                            ReDim Preserve tmmNodeList(tmmNodeList.GetUpperBound(0) + ccn - 1 + IIf(UniqueNodeCount, 1, 0))
                            For pi = 1 To ccn
                                tmmNodeList(UniqueNodeCount + pi - 1) = CondAndNodeString(pi - 1)
                            Next
                            UniqueNodeCount = tmmNodeList.GetUpperBound(0) + 1
                            cc = 0
                            ReDim CondAndNodeString(ccn - 1)
                            QuickSort(tmmNodeList, 0, tmmNodeList.GetUpperBound(0), True)
                        End If
                    End If
                    If WideSubmodelIndexes Then
                        Submodel = btr.ReadInt16
                    Else
                        Submodel = btr.ReadByte
                    End If
                    Nodej = btr.ReadInt32
                    NodeJName = SubmodelList(Submodel) & Nodej.ToString.Replace("---", "").Replace("-", "")

                    found = False
                    If UniqueNodeCount > 0 Then
                        If BinarySearch(NodeJName, tmmNodeList, CompareOptions.LongThenString) <> -1 Then found = True
                    End If
                    If Not found Then
                        For ci = 0 To cc - 1
                            If NodeJName = CondAndNodeString(ci) Then
                                found = True
                                Exit For
                            End If
                        Next
                    End If

                    ' Node J goes through the same lookup and buffering as node I.
                    If Not found Then
                        CondAndNodeString(cc) = NodeJName
                        cc = cc + 1
                        If cc > CondAndNodeString.GetUpperBound(0) Then
                            ReDim Preserve tmmNodeList(tmmNodeList.GetUpperBound(0) + ccn - 1 + IIf(UniqueNodeCount, 1, 0))
                            For pi = 1 To ccn
                                tmmNodeList(UniqueNodeCount + pi - 1) = CondAndNodeString(pi - 1)
                            Next
                            UniqueNodeCount = tmmNodeList.GetUpperBound(0) + 1
                            cc = 0
                            ReDim CondAndNodeString(ccn - 1)
                            QuickSort(tmmNodeList, 0, tmmNodeList.GetUpperBound(0), True)
                        End If
                    End If
                    ' The trailing Int32 of record types 16 and 18 is read only to move past it.
                    If recordType = 16 Or recordType = 18 Then
                        CondNo = btr.ReadInt32
                    End If

                    If FormOutput Then
                        ' The percentage is a Double, and PercentComplete moves up by at most
                        ' Increment per conductor. With 200 conductors and Increment 1, it first
                        ' reaches 1% at conductor 5, when 2.5 > 1.
                        If ((subi * 100L) / NumberOfConductors) > PercentComplete + Increment Then
                            PercentComplete = PercentComplete + Increment
                            If Not IsNothing(Progress) Then Progress.Value = PercentComplete : Progress.Refresh()
                            If Not IsNothing(Status) Then
                                tarpGlobals.MainForm.Refresh()
                                Status.Panels.Item(0).Text = "No Nodes in binary file.  Assembling from Conductors..."
                                Status.Panels.Item(2).Text = PercentComplete.ToString & "%"
                                Status.Refresh()
                                If OutputToLogStream Then
                                    If Not IsNothing(CoverLogStream) Then
                                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":No Nodes stored in Binary TMM...assembling from Conductors " & FormatPlus(Progress.Value, "00") & "%")
                                        CoverLogStream.Flush()

                                    End If
                                End If

                                If Not IsNothing(StatusListBox) Then
                                    StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ": No Nodes stored in Binary TMM...assembling from Conductors " & FormatPlus(Progress.Value, "00") & "%")
                                    StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                                    StatusListBox.Refresh()
                                End If

                            End If
                            ' DoEvents lets the form process input, so a cancel can clear
                            ' IsRunning. The check after it then ends the read, and the Finally
                            ' block closes the file.
                            Application.DoEvents()
                            If Not IsRunning Then
                                If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                                Exit Function
                            End If
                        End If
                    End If


                Next
                NodeJTimer = Now
                TimeTrial = TimeTrial & vbCrLf & CStr(ccn) & ": " & DateDiff(DateInterval.Second, NodeJTimer, NodeITimer).ToString
            Next

            ' Names left in a partly filled buffer are merged here. With no earlier flush, the
            ' upper bound becomes cc - 1, so cc = 30 gives slots 0-29.
            If cc > 0 Then
                If FormOutput Then Status.Panels.Item(0).Text = "Sorting Nodes.."
                If OutputToLogStream Then
                    If Not IsNothing(CoverLogStream) Then
                        CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Sorting Nodes from Binary TMM")
                        CoverLogStream.Flush()

                    End If
                End If
                If Not IsNothing(StatusListBox) Then
                    StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Sorting Nodes from Binary TMM")
                    StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                    StatusListBox.Refresh()
                End If
                ReDim Preserve tmmNodeList(tmmNodeList.GetUpperBound(0) + cc - 1 + IIf(UniqueNodeCount, 1, 0))
                For pi = 1 To cc
                    tmmNodeList(UniqueNodeCount + pi - 1) = CondAndNodeString(pi - 1)
                Next

                QuickSort(tmmNodeList, 0, tmmNodeList.GetUpperBound(0), True)
            End If
        End If
        ' The conductor records are read again from their start, since the node passes have
        ' consumed them.
        fs.Position = pos
        PercentComplete = 0
        Increment = 5
        If FormOutput Then
            If Not IsNothing(Progress) Then Progress.Value = PercentComplete : Progress.Refresh()
            If Not IsNothing(Status) Then
                tarpGlobals.MainForm.Refresh()
                Status.Panels.Item(0).Text = "Reading Conductor definitions from binary file.."
                Status.Panels.Item(2).Text = PercentComplete.ToString & "%"
                Status.Refresh()
            End If

        End If

        Dim LastNodei As String = ""
        Dim LastNodeIIndex As Integer = -1

        Dim stpws As New Stopwatch
        stpws.Reset()
        Dim ts As Stopwatch
        ts = System.Diagnostics.Stopwatch.StartNew
        stpws.Start()
        For subi = 1 To NumberOfConductors
            If WideSubmodelIndexes Then
                Submodel = btr.ReadInt16
            Else
                Submodel = btr.ReadByte
            End If
            CondNo = btr.ReadInt32
            ' The key uses the conductor number with its minus sign removed, while CondNo keeps
            ' the sign. A negative number marks the conductor as R.
            tmmConductors.Add(SubmodelList(Submodel) & "." & CondNo.ToString.Replace("-", ""))
            tmmConductors(tmmConductors.Count - 1).SubmodelIndex = Submodel
            tmmConductors(tmmConductors.Count - 1).CondNo = CondNo
            If CondNo < 0 Then
                tmmConductors(tmmConductors.Count - 1).CondType = "R"
            Else
                tmmConductors(tmmConductors.Count - 1).CondType = "L"
            End If

            If WideSubmodelIndexes Then
                Submodel = btr.ReadInt16
            Else
                Submodel = btr.ReadByte
            End If
            Nodei = btr.ReadInt32
            NodeIname = SubmodelList(Submodel) & Nodei.ToString.Replace("---", "").Replace("-", "")
            If LastNodei = NodeIname Then
                tmmConductors(tmmConductors.Count - 1).NodeIIndex = LastNodeIIndex
            Else
                With tmmConductors(tmmConductors.Count - 1)
                    ' The search uses the name format without a dot, the same format used when the
                    ' list is built from conductors.
                    .NodeIIndex = BinarySearch(NodeIname, tmmNodeList, CompareOptions.LongThenString)
                End With
                ' A node I missing from the node list keeps -1, the unknown node, and the read
                ' goes on, as for a missing node J below.
                LastNodei = NodeIname
                LastNodeIIndex = tmmConductors(tmmConductors.Count - 1).NodeIIndex
            End If
            If WideSubmodelIndexes Then
                Submodel = btr.ReadInt16
            Else
                Submodel = btr.ReadByte
            End If
            Nodej = btr.ReadInt32
            NodeJName = SubmodelList(Submodel) & Nodej.ToString.Replace("---", "").Replace("-", "")
            ' Until the node J pass, NodeJIndex holds node J's unsigned number instead of a list
            ' index.
            If Nodej < 0 Then
                tmmConductors(tmmConductors.Count - 1).NodeJIndex = -Nodej
            Else
                tmmConductors(tmmConductors.Count - 1).NodeJIndex = Nodej
            End If

            ' IndexForNodeI temporarily holds node J's submodel index. The node J pass joins it
            ' with NodeJIndex to form the name it searches for.
            tmmConductors(tmmConductors.Count - 1).IndexForNodeI = Submodel

            If CondNo < 0 Then
                ' A negative conductor number with both node numbers negative changes the type
                ' from R to Rk.
                If Nodei < 0 And Nodej < 0 Then tmmConductors(tmmConductors.Count - 1).CondType = "Rk"
            End If

            If recordType = 16 Or recordType = 18 Then
                CondNo = btr.ReadInt32
                ' For record types 16 and 18, the trailing Int32 is kept in IndexForNodeJ.
                tmmConductors(tmmConductors.Count - 1).IndexForNodeJ = CondNo
            End If

            If FormOutput Then
                If ((subi * 100L) / NumberOfConductors) > PercentComplete + Increment Then
                    PercentComplete = PercentComplete + Increment
                    If Not IsNothing(Progress) Then Progress.Value = PercentComplete : Progress.Refresh()
                    If Not IsNothing(Status) Then
                        tarpGlobals.MainForm.Refresh()
                        Status.Panels.Item(0).Text = "Reading Conductor definitions from binary file.."
                        Status.Panels.Item(2).Text = PercentComplete.ToString & "%"
                        Status.Refresh()
                    End If
                    If OutputToLogStream Then
                        If Not IsNothing(CoverLogStream) Then
                            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Reading Conductor Definitions from Binary TMM " & FormatPlus(Progress.Value, "00") & "%")
                            CoverLogStream.Flush()

                        End If
                    End If
                    If Not IsNothing(StatusListBox) Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Reading Conductor Definitions from Binary TMM " & FormatPlus(Progress.Value, "00") & "%")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    Application.DoEvents()
                    If Not IsRunning Then
                        If Not IsNothing(LogStream) Then LogStream.WriteLine("User Cancelled operation")
                        Exit Function
                    End If
                End If
            End If
        Next
        PercentComplete = 0
        Increment = 5

        If FormOutput Then Status.Panels.Item(0).Text = "Assigning NodeJ Indexes..."
        Dim NodeJThread1, NodeJThread2, NodeJThread3, NodeJThread4 As System.Threading.Thread

        ' Four worker threads each resolve one fifth of the conductors, and this thread resolves
        ' the first fifth in the loop below. Each entry is written by one thread only.
        NodeJThread1 = New System.Threading.Thread(AddressOf AssignNodeJIndexBofE)
        NodeJThread2 = New System.Threading.Thread(AddressOf AssignNodeJIndexCofE)
        NodeJThread3 = New System.Threading.Thread(AddressOf AssignNodeJIndexDofE)
        NodeJThread4 = New System.Threading.Thread(AddressOf AssignNodeJIndexEofE)
        NodeJThread1.IsBackground = True
        NodeJThread1.Priority = ThreadPriority.Highest
        NodeJThread1.Start()
        NodeJThread2.IsBackground = True
        NodeJThread2.Priority = ThreadPriority.Highest
        NodeJThread2.Start()
        NodeJThread3.IsBackground = True
        NodeJThread3.Priority = ThreadPriority.Highest
        NodeJThread3.Start()
        NodeJThread4.IsBackground = True
        NodeJThread4.Priority = ThreadPriority.Highest
        NodeJThread4.Start()
        ' The range bounds are CInt((Count - 1) / 5 * k). With Count = 13, the bounds are 2, 5, 7,
        ' 10 and 12, so the ranges are 0-2, 3-5, 6-7, 8-10 and 11-12.
        For subi = CInt((tmmConductors.Count - 1) / 5 * 0) To CInt((tmmConductors.Count - 1) / 5 * 1)
            ' This uses the node J submodel index and node number saved in the conductor pass,
            ' then replaces NodeJIndex with the list index.
            NodeJName = SubmodelList(tmmConductors(subi).IndexForNodeI) & CStr(tmmConductors(subi).NodeJIndex)
            tmmConductors(subi).NodeJIndex = BinarySearch(NodeJName, tmmNodeList, CompareOptions.LongThenString)
            If FormOutput Then
                ' This thread covers only about a fifth of the conductors, so progress is measured
                ' against that share.
                If ((subi * 100L) / (NumberOfConductors / 5)) > PercentComplete + Increment Then
                    PercentComplete = PercentComplete + Increment
                    If Not IsNothing(Progress) Then Progress.Value = PercentComplete : Progress.Refresh()
                    If Not IsNothing(Status) Then
                        tarpGlobals.MainForm.Refresh()
                        Status.Panels.Item(0).Text = "Assigning Node J Indexes..."
                        Status.Panels.Item(2).Text = PercentComplete.ToString & "%"
                        Status.Refresh()
                    End If
                    If OutputToLogStream Then
                        If Not IsNothing(CoverLogStream) Then
                            CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Assigning Node J Indexes from Binary TMM " & FormatPlus(Progress.Value, "00") & "%")
                            CoverLogStream.Flush()
                        End If
                    End If
                    If Not IsNothing(StatusListBox) Then
                        StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Assigning Node J Indexes from Binary TMM " & FormatPlus(Progress.Value, "00") & "%")
                        StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
                        StatusListBox.Refresh()
                    End If
                    ' This keeps the form responsive. No cancel check is made during this pass.
                    Application.DoEvents()
                End If
            End If
        Next
        If OutputToLogStream Then
            If Not IsNothing(CoverLogStream) Then
                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Waiting for Assignment Threads to Join")
                CoverLogStream.Flush()
            End If
        End If
        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Waiting for Assignment Threads to Join")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If
        ' All four threads must finish before the function returns, or some NodeJIndex values
        ' would still hold raw node numbers.
        NodeJThread1.Join()
        NodeJThread2.Join()
        NodeJThread3.Join()
        NodeJThread4.Join()
        If OutputToLogStream Then
            If Not IsNothing(CoverLogStream) Then
                CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Assignment Threads Rejoined")
                CoverLogStream.Flush()
            End If
        End If
        If Not IsNothing(StatusListBox) Then
            StatusListBox.Items.Add(Now.ToString("MM/dd/yyyy HH:mm:ss") & ":Assignment Threads Rejoined")
            StatusListBox.SelectedIndex = StatusListBox.Items.Count - 1
            StatusListBox.Refresh()
        End If

        stpws.Stop()


        Finally
        ' This runs on normal completion and on each early exit inside the Try.
        btr.Close()
        fs.Close()
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' This resolves the second fifth of the conductors, from one past the first bound up to the
    ''' second bound. The resolving is the same as in the main thread's loop.
    ''' </summary>
    Private Sub AssignNodeJIndexBofE()
        Dim i As Integer
        Dim NodeJName As String
        For i = CInt((tmmConductors.Count - 1) / 5 * 1) + 1 To CInt((tmmConductors.Count - 1) / 5 * 2)
            NodeJName = SubmodelList(tmmConductors(i).IndexForNodeI) & CStr(tmmConductors(i).NodeJIndex)
            tmmConductors(i).NodeJIndex = BinarySearch(NodeJName, tmmNodeList, CompareOptions.LongThenString)
        Next

    End Sub
    ''' <summary>
    ''' This resolves the third fifth of the conductors, starting just after the range of the
    ''' second-fifth worker.
    ''' </summary>
    Private Sub AssignNodeJIndexCofE()
        Dim i As Integer
        Dim NodeJName As String
        For i = CInt((tmmConductors.Count - 1) / 5 * 2) + 1 To CInt((tmmConductors.Count - 1) / 5 * 3)
            NodeJName = SubmodelList(tmmConductors(i).IndexForNodeI) & CStr(tmmConductors(i).NodeJIndex)
            tmmConductors(i).NodeJIndex = BinarySearch(NodeJName, tmmNodeList, CompareOptions.LongThenString)
        Next

    End Sub
    ''' <summary>
    ''' This resolves the fourth fifth of the conductors, starting just after the range of the
    ''' third-fifth worker.
    ''' </summary>
    Private Sub AssignNodeJIndexDofE()
        Dim i As Integer
        Dim NodeJName As String
        For i = CInt((tmmConductors.Count - 1) / 5 * 3) + 1 To CInt((tmmConductors.Count - 1) / 5 * 4)
            NodeJName = SubmodelList(tmmConductors(i).IndexForNodeI) & CStr(tmmConductors(i).NodeJIndex)
            tmmConductors(i).NodeJIndex = BinarySearch(NodeJName, tmmNodeList, CompareOptions.LongThenString)
        Next

    End Sub
    ''' <summary>
    ''' The last range ends at Count - 1 itself, so the final conductor is covered however the
    ''' rounding of the bounds falls.
    ''' </summary>
    Private Sub AssignNodeJIndexEofE()
        Dim i As Integer
        Dim NodeJName As String
        For i = CInt((tmmConductors.Count - 1) / 5 * 4) + 1 To tmmConductors.Count - 1
            NodeJName = SubmodelList(tmmConductors(i).IndexForNodeI) & CStr(tmmConductors(i).NodeJIndex)
            tmmConductors(i).NodeJIndex = BinarySearch(NodeJName, tmmNodeList, CompareOptions.LongThenString)
        Next

    End Sub

End Class
End Namespace
