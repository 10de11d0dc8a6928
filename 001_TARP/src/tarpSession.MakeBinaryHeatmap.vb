' Builds a binary heatmap file from a thermal model and its result data, in stages that all write
' to one file. The method optionally reads the model and finds the subnetwork, which yields the
' node lists used to subset the temperature, heat and conductance data. Each of the Temps, Heats
' and Conds data sets then picks its source file, loads its data, drops nodes outside the
' subnetwork and writes itself to FileName, sharing the TimestepsToOutput flags. Last, the model
' is read again, a sorted list of unique submodel names is built, and a block of conductor
' definitions is written at the end of the file. IsRunning is checked between stages so a cancel
' jumps to the common cleanup at Finished.
Option Strict Off
Option Explicit On


Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Microsoft.VisualBasic.Compatibility
Imports TARP
Imports System.IO



Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Region " tarpBinaryHeatMapCollection class"
	
	Partial Public Class tarpBinaryHeatMapCollection
		Inherits System.Collections.CollectionBase

#Region " tarpBinaryHeatMap class"
		
		Partial Public Class tarpBinaryHeatMap

			'Updated 6/24/08 to change string references to nodes to integer references to nodes because memory references to strings don;t change with sorting array
            Public Sub MakeBinaryHeatmap(Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As StatusBar = Nothing, Optional ByRef Progress As ProgressBar = Nothing, Optional ByRef LocalGroups As tarpGroupCollection = Nothing)

                ' Result of Common.BinarySearch on SubModelNames; -1 means the name is not in the
                ' list yet.
                Dim SubModelIndex As Integer

                ' Kept sorted by LongThenString after every insert, because each later lookup is a
                ' binary search and the found index becomes the one-byte submodel code in the
                ' conductor records.
                Dim SubModelNames() As String
                Dim str As String
                Dim i As Integer
                Dim j As Integer

                ' Opened only after all three data sets are written, so on an early exit they can
                ' still be Nothing, which is why the cleanup code tests them first.
                Dim fs As FileStream
                Dim br As BinaryWriter
                Dim MaxSubModelNameLength As Int16
                Dim SubModel As String
                ' Progress is counted in steps of 5; a Byte is enough because the value stays at
                ' or below about 100.
                Dim CurrentProgress As Byte
                Dim ProgressIncrement As Byte
                ' Number of conductors with a nonzero CondNo, which is the number of conductor
                ' records written.
                Dim NoLinks As Integer

                ' An explicit LocalGroups argument wins; otherwise Temps.LocalGroups is used, and
                ' failing that the shared tarpGroups.
                If IsNothing(LocalGroups) And Not IsNothing(Temps.LocalGroups) Then
                    LocalGroups = Temps.LocalGroups
                Else
                    If IsNothing(LocalGroups) And Not IsNothing(TARP.tarpSession.tarpGroups) Then
                        LocalGroups = TARP.tarpSession.tarpGroups
                    End If
                End If


                Dim FSO As New Common.FSO2
                Dim tmm As ThermalModel
                tmm = New ThermalModel
                Dim TempSubNodes() As String
                Dim CondSubNodes() As String
                Dim BoundaryNodeList() As String

                ' Any runtime error jumps to ErrorHandler, which shows the message and closes the
                ' streams; the partly written file is left on disk.
                On Error GoTo ErrorHandler

                'Get all existing model nodes so user can make sure he selects the right nodes
                ReDim BoundaryNodeList(100)
                ReDim SubModelNames(0)

                ' The model is read only when NodeSubNetwork has more than one element; otherwise
                ' FindSubNetwork runs against the newly constructed, unread model.
                If NodeSubNetwork.GetUpperBound(0) > 0 Then
                    tmm.FileName = TMMInputFile
                    tmm.FileType = TMMFormat
                    tmm.SubmodelsNotBuilt = SubmodelsNotBuilt
                    tmm.ReadModel(False, True, False, FormOutput, Status, Progress, False, Nothing)
                End If

                ' TempSubNodes and CondSubNodes from this call decide which nodes are kept in the
                ' data sets below.
                tmm.FindSubNetwork(NodeSubNetwork, SubNetworkLevels, BoundaryNodes, TempSubNodes, CondSubNodes, LocalGroups, False, Nothing, Nothing)

                ' The output file is removed first because every following stage writes into the
                ' same FileName, and the conductor block is placed after whatever is already in
                ' it.
                If FSO.FileExists(FileName) Then
                    Kill(FileName)
                End If


                ' An explicit temperature file is used only when its name and format are both
                ' nonblank and the file exists; in every other case the TMM output file and format
                ' are used. The parameter is "T" on every path.
                If IsNothing(TempFileName) Or IsNothing(TempFormat) Then
                    Temps.SourceFile = TMMOutputFile
                    Temps.SourceFormat = TMMFormat
                    Temps.SourceParameter = "T"
                Else
                    If TempFileName.Trim <> "" AndAlso FSO.FileExists(TempFileName) AndAlso TempFormat.Trim <> "" Then
                        Temps.SourceFile = TempFileName
                        Temps.SourceFormat = TempFormat
                        Temps.SourceParameter = "T"
                    Else
                        Temps.SourceFile = TMMOutputFile
                        Temps.SourceFormat = TMMFormat
                        Temps.SourceParameter = "T"
                    End If
                End If
                Temps.SheetName = "Temp"
                MainForm.Refresh()

                ' Loads the temperature values from the chosen source into Temps.
                Temps.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                MainForm.Refresh()
                ' An upper bound of 0 (a one-element node list) is treated as no subnetwork, so
                ' all nodes are kept.
                If TempSubNodes.GetUpperBound(0) <> 0 Then
                    Temps.MakeNodeSubset(TempSubNodes)
                End If

                ' TimestepsToOutput is 1-based: slot 0 stays False and slot j copies flag j-1.
                ' With 3 timesteps the array has 4 slots and slots 1 to 3 mirror
                ' OutputTimeStepsBool(0) to (2).
                ReDim TimestepsToOutput(Temps.NoTimesteps)
                For j = 1 To Temps.NoTimesteps
                    TimestepsToOutput(j) = Temps.OutputTimeStepsBool(j - 1)
                Next

                ' Temperatures are the first data set written to the file.
                Temps.WriteDataToBINFile(FileName, True, FormOutput, Status, Progress, False, TimestepsToOutput, Nothing)
                MainForm.Refresh()
                ' A cancel that cleared IsRunning during the write skips all remaining stages.
                If IsRunning = False Then
                    GoTo Finished
                End If

                'get the HeatFile spreadsheet data
                If IsNothing(HeatFileName) Or IsNothing(HeatFormat) Then
                    ' Same source rule as for temperatures, with parameter "Q" for heats.
                    Heats.SourceFile = TMMOutputFile
                    Heats.SourceFormat = TMMFormat
                    Heats.SourceParameter = "Q"
                Else
                    If HeatFileName.Trim <> "" AndAlso FSO.FileExists(HeatFileName) AndAlso HeatFormat.Trim <> "" Then
                        Heats.SourceFile = HeatFileName
                        Heats.SourceFormat = HeatFormat
                        Heats.SourceParameter = "Q"
                    Else
                        Heats.SourceFile = TMMOutputFile
                        Heats.SourceFormat = TMMFormat
                        Heats.SourceParameter = "Q"
                    End If
                End If
                Heats.SheetName = "Heat"
                MainForm.Refresh()
                Heats.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                MainForm.Refresh()

                'compress the subnetwork of heats
                If TempSubNodes.GetUpperBound(0) <> 0 Then
                    ' Heats are cut down with the temperature node list, not the conductor list,
                    ' so their nodes match the temperature block.
                    Heats.MakeNodeSubset(TempSubNodes)
                End If

                ' Uses the same timestep flags as temperatures, so both blocks cover the same
                ' periods.
                Heats.WriteDataToBINFile(FileName, True, FormOutput, Status, Progress, False, TimestepsToOutput, Nothing)
                MainForm.Refresh()
                ' Heats are cleared once written; Temps is kept because its OutputTimeStepsBool is
                ' copied into Conds below.
                Heats.Clear()
                If IsRunning = False Then
                    GoTo Finished
                End If

                ' Same source rule again, with parameter "G" for conductances.
                If IsNothing(CondFileName) Or IsNothing(CondFormat) Then
                    Conds.SourceFile = TMMOutputFile
                    Conds.SourceFormat = TMMFormat
                    Conds.SourceParameter = "G"
                Else
                    If CondFileName.Trim <> "" AndAlso FSO.FileExists(CondFileName) AndAlso CondFormat.Trim <> "" Then
                        Conds.SourceFile = CondFileName
                        Conds.SourceFormat = CondFormat
                        Conds.SourceParameter = "G"
                    Else
                        Conds.SourceFile = TMMOutputFile
                        Conds.SourceFormat = TMMFormat
                        Conds.SourceParameter = "G"
                    End If
                End If
                Conds.SheetName = "Cond"
                MainForm.Refresh()
                Conds.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                MainForm.Refresh()
                'compress the subnetwork of conductivities
                If CondSubNodes.GetUpperBound(0) <> 0 Then
                    ' Conductances are cut down with the conductor node list from FindSubNetwork.
                    Conds.MakeNodeSubset(CondSubNodes)
                End If

                'add a time period so that the number of total periods matches the temperature and heat files
                ReDim Conds.OutputTimeStepsBool(Temps.OutputTimeStepsBool.GetUpperBound(0))
                ' Conds takes over the temperature output flags element by element.
                For i = 0 To Conds.OutputTimeStepsBool.GetUpperBound(0)
                    Conds.OutputTimeStepsBool(i) = Temps.OutputTimeStepsBool(i)
                Next

                ' TimestepsToOutput's upper bound equals Temps.NoTimesteps here. If Conds has a
                ' different count, the flags are rebuilt so that only its last timestep is
                ' written: with Conds.NoTimesteps = 4 the array has slots 0 to 4, slots 1 to 3 are
                ' False and slot 4 is True; with 1 timestep only slot 1 is set, to True.
                If Conds.NoTimesteps <> TimestepsToOutput.GetUpperBound(0) Then
                    ReDim TimestepsToOutput(Conds.NoTimesteps)
                    For i = 0 To Conds.NoTimesteps - 1
                        TimestepsToOutput(i + 1) = False
                        If i = Conds.NoTimesteps - 1 Then
                            TimestepsToOutput(i + 1) = True
                        End If
                    Next
                End If

                ' Conductances are the third data set written to the file.
                Conds.WriteDataToBINFile(FileName, True, FormOutput, Status, Progress, False, TimestepsToOutput, Nothing)
                MainForm.Refresh()
                Conds.Clear()
                If IsRunning = False Then
                    GoTo Finished
                End If

                'get the list of TMM conductor definitions so that the driver program can write out the 
                'temperature, heat and conductivity values
                tmm.FileName = TMMInputFile
                ' The conductor and node lists are cleared before the second read so this read
                ' does not add to entries from the first one.
                tmm.FileType = TMMFormat
                tmm.tmmConductors.Clear()
                tmm.tmmNodes.Clear()
                tmm.ReadModel(False, True, False, FormOutput, Status, Progress, False, Nothing)

                ' Starts again with one empty slot that the first conductor fills.
                ReDim SubModelNames(0)
                SubModelNames(0) = ""
                CurrentProgress = 0
                ProgressIncrement = 5
                If Not IsNothing(Progress) Then
                    Progress.Visible = True
                End If

                If IsRunning = False Then
                    GoTo Finished
                End If
                'first get a list of the unique submodel definitions so that they can be put
                'at the beginning of the BinaryHeatmap file
                For i = 0 To tmm.tmmConductors.Count - 1
                    ' The first conductor only fills the empty slot, so no search is needed.
                    If i = 0 Then
                        SubModelNames(0) = tmm.tmmConductors(i).Submodel
                    Else
                        SubModel = tmm.tmmConductors(i).Submodel
                        ' When the name is missing it is appended and the whole array is
                        ' re-sorted, so the next binary search still works on a sorted array.
                        SubModelIndex = Common.BinarySearch(SubModel, SubModelNames, CompareOptions.LongThenString, -1, 0, -1)
                        If SubModelIndex = -1 Then
                            ReDim Preserve SubModelNames(SubModelNames.GetUpperBound(0) + 1)
                            SubModelNames(SubModelNames.GetUpperBound(0)) = tmm.tmmConductors(i).Submodel
                            Common.QuickSort(SubModelNames, 0, SubModelNames.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
                        End If
                    End If

                    ' The same insert is done for the I-side submodel. When the array has just two
                    ' entries, a single compare and swap sorts them instead of QuickSort.
                    SubModel = tmm.tmmConductors(i).SubmodelI
                    SubModelIndex = Common.BinarySearch(SubModel, SubModelNames, CompareOptions.LongThenString, -1, 0, -1)
                    If SubModelIndex = -1 Then
                        ReDim Preserve SubModelNames(SubModelNames.GetUpperBound(0) + 1)
                        SubModelNames(SubModelNames.GetUpperBound(0)) = tmm.tmmConductors(i).SubmodelI
                        If UBound(SubModelNames) = 1 Then
                            If Common.CompareValues(SubModelNames(0), SubModelNames(1), ">", Common.CompareOptions.LongThenString) Then
                                str = SubModelNames(0)
                                SubModelNames(0) = SubModelNames(1)
                                SubModelNames(1) = str
                            End If
                        Else
                            Common.QuickSort(SubModelNames, 0, SubModelNames.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
                        End If
                    End If

                    ' The same insert again for the J-side submodel, so the list covers every
                    ' submodel that any conductor refers to.
                    SubModel = tmm.tmmConductors(i).SubmodelJ
                    SubModelIndex = Common.BinarySearch(SubModel, SubModelNames, CompareOptions.LongThenString, -1, 0, -1)
                    If SubModelIndex = -1 Then
                        ReDim Preserve SubModelNames(SubModelNames.GetUpperBound(0) + 1)
                        SubModelNames(SubModelNames.GetUpperBound(0)) = tmm.tmmConductors(i).SubmodelJ
                        If UBound(SubModelNames) = 1 Then
                            If Common.CompareValues(SubModelNames(0), SubModelNames(1), ">", Common.CompareOptions.LongThenString) Then
                                str = SubModelNames(0)
                                SubModelNames(0) = SubModelNames(1)
                                SubModelNames(1) = str
                            End If
                        Else
                            Common.QuickSort(SubModelNames, 0, SubModelNames.GetUpperBound(0), True, Common.CompareOptions.LongThenString, "Unknown", False)
                        End If
                    End If
                    'the array is sorted when a new element is added
                    If FormOutput Then
                        ' This loop reports 0 to 30 percent: CurrentProgress climbs toward 100 in
                        ' steps of 5 and is scaled by 0.3, so 50 shows as 15. With a single
                        ' conductor the divisor is 0, the floating division gives NaN and the test
                        ' is false, so nothing is reported.
                        If ((i * 100) / (tmm.tmmConductors.Count - 1) > (CurrentProgress + ProgressIncrement)) Then
                            CurrentProgress = CurrentProgress + ProgressIncrement
                            If Not IsNothing(Progress) Then
                                Progress.Value = CurrentProgress * 0.3
                                Progress.Refresh()
                            End If
                            If Not IsNothing(Status) Then
                                Status.Panels(0).Text = "Storing TMM Conductor definitions in binary file.."
                                Status.Panels(2).Text = (CurrentProgress * 0.3).ToString & "%"
                                Status.Refresh()
                            End If
                            ' Lets the form handle pending events, which is how a cancel can clear
                            ' IsRunning during the loop.
                            System.Windows.Forms.Application.DoEvents()
                            If IsRunning = False Then
                                If Not IsNothing(LogStream) Then
                                    LogStream.WriteLine("User Cancelled operation")
                                End If
                                GoTo Finished
                            End If
                        End If
                    End If
                Next

                ' Opened only after the three data sets are written; the position is moved to the
                ' end before writing, so the conductor block follows them.
                fs = New FileStream(FileName, FileMode.OpenOrCreate)
                br = New BinaryWriter(fs)
                MaxSubModelNameLength = 8
                ' Each submodel name is padded or cut to this length before it is written.
                MaxSubModelNameLength = 256
                NoLinks = 0

                'Now compress the subnetwork node definitions list
                tmm.CompressSubNetwork(CondSubNodes)
                For i = 0 To tmm.tmmConductors.Count - 1
                    If tmm.tmmConductors(i).CondNo <> 0 Then
                        NoLinks = NoLinks + 1
                    End If
                Next

                fs.Position = fs.Length
                ' The header is a type byte of 11, the number of submodel names as one byte, and
                ' then -NoLinks as a 4-byte Integer. A count above 255 fails the Byte conversion
                ' and goes to ErrorHandler.
                br.Write(CByte(11)) 'the 11 means these are TMM Conductor definitions
                br.Write(CType(SubModelNames.GetUpperBound(0) + 1, Byte))
                br.Write(-NoLinks)

                'write these list of TMM submodels to the beginning of the
                'BinaryHeatmap file
                If IsRunning = False Then
                    GoTo Finished
                End If
                ' The names are written in sorted order, so a name's position in the file is the
                ' same index that the records below use. BinaryWriter.Write(String) puts a length
                ' prefix before each padded name.
                For i = 0 To SubModelNames.GetUpperBound(0)
                    str = SubModelNames(i)
                    If str.Length <= MaxSubModelNameLength Then
                        str = str & Space(MaxSubModelNameLength - str.Length)
                    Else
                        str = str.Substring(0, MaxSubModelNameLength)
                    End If
                    br.Write(str)
                Next

                CurrentProgress = 0
                ProgressIncrement = 5
                If Not IsRunning Then
                    GoTo Finished
                End If
                ' Each record holds the submodel index byte, CondNo, the I-side submodel byte and
                ' NodeI, and the J-side submodel byte and NodeJ. The numbers are written in their
                ' declared types. Conductors with CondNo 0 are skipped, which keeps the record
                ' count equal to NoLinks.
                For i = 0 To tmm.tmmConductors.Count - 1
                    If tmm.tmmConductors(i).CondNo <> 0 Then 'the condno is equal to 0 for certain conductors that are not actually written to the TMM File
                        br.Write(CType(Common.BinarySearch(tmm.tmmConductors(i).Submodel, SubModelNames, CompareOptions.LongThenString, -1, 0, -1), Byte))
                        br.Write(tmm.tmmConductors(i).CondNo)
                        If tmm.tmmConductors(i).CondNo = 0 Then
                            Stop
                        End If
                        br.Write(CType(Common.BinarySearch(tmm.tmmConductors(i).SubmodelI, SubModelNames, CompareOptions.LongThenString, -1, 0, -1), Byte))
                        br.Write(tmm.tmmConductors(i).NodeI)
                        br.Write(CType(Common.BinarySearch(tmm.tmmConductors(i).SubmodelJ, SubModelNames, CompareOptions.LongThenString, -1, 0, -1), Byte))
                        br.Write(tmm.tmmConductors(i).NodeJ)
                    End If

                    If FormOutput Then
                        ' This loop reports 30 to 100 percent: halfway through the conductors the
                        ' target is 30 + 35 = 65.
                        If ((30 + ((i * 70) / (tmm.tmmConductors.Count - 1)) > (CurrentProgress + ProgressIncrement))) Then
                            CurrentProgress = CurrentProgress + ProgressIncrement
                            If Not IsNothing(Progress) Then
                                Progress.Value = CurrentProgress
                                Progress.Refresh()
                            End If
                            If Not IsNothing(Status) Then
                                MainForm.Refresh()
                                Status.Panels(0).Text = "Storing TMM Conductor definitions in binary file.."
                                Status.Panels(2).Text = CurrentProgress.ToString & "%"
                                Status.Refresh()
                            End If
                            System.Windows.Forms.Application.DoEvents()
                            If IsRunning = False Then
                                If Not IsNothing(LogStream) Then
                                    LogStream.WriteLine("User Cancelled operation")
                                End If
                                ' On cancel the loop stops and control falls through to Finished,
                                ' leaving only the records written so far.
                                Exit For
                            End If
                        End If
                    End If
                Next
' The normal end and every cancel path meet here to hide the progress bar and close the writer and
' stream.
Finished:
                If Not IsNothing(Progress) Then
                    Progress.Visible = False
                End If
                If Not IsNothing(br) Then
                    br.Close()
                End If
                If Not IsNothing(fs) Then
                    fs.Close()
                End If
                Exit Sub
' Same cleanup as Finished, after the error text is shown to the user.
ErrorHandler:
                MsgBox("Error in MakeBinaryHeatmap function:" & vbCrLf & _
                    Err.Description)
                If Not IsNothing(Progress) Then
                    Progress.Visible = False
                End If
                If Not IsNothing(br) Then
                    br.Close()
                End If
                If Not IsNothing(fs) Then
                    fs.Close()
                End If

            End Sub

		End Class

#End Region
		
	End Class

#End Region

End Class
End Namespace
