Imports System.IO
Imports Microsoft.Office.Interop
Imports System.Math
Imports OpenTD
Imports VB = Microsoft.VisualBasic

Namespace TARP
Partial Public Class ThermalModel
    ''' <summary>
    ''' Writes the header, then the submodel names, then every node, then every conductor.
    ''' ReadRadksHeaderFromBinaryFile sizes the section from this exact layout, so any added or
    ''' reordered field must be matched there.
    ''' </summary>
    Public Function WriteRadksToBinaryFile(ByVal FileName As String, Optional ByVal Location As Long = 1, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing) As Long
        '****************************
        'This writes the radk data to a binary file for later retrieval
        'Arguments:
        'Location - optional argument giving the starting byte to write to in the binary file.

        On Error GoTo ErrorHandler
        Dim SubmodelNamesArray() As String = {""}
        Dim I, J, K As Integer
        Dim SortedNodeJ(), SortedIPtr() As String
        Dim IPtr(), JPtr() As Integer
        Dim Fs As FileStream
        Dim Brad As BinaryWriter
        Dim temp As String
        Dim NumChars As Short
        Dim MaxRadiatorNameLength As Integer
        Dim ProgressCount As Byte
        Dim ProgressMaxStep As Byte

        ProgressCount = 0
        ProgressMaxStep = 5
        If Not IsNothing(Progress) Then
            Progress.Visible = True
        End If

        If Not IsRunning Then
            GoTo Quit
        End If

        'Create array for all submodels that have terminals defined for conductors or nodes
        ReDim SubmodelNamesArray(tmmRadkSubmodels.GetUpperBound(0))
        ' Works on a copy so the sort below does not reorder tmmRadkSubmodels itself.
        For I = 0 To tmmRadkSubmodels.GetUpperBound(0)
            SubmodelNamesArray(I) = tmmRadkSubmodels(I)
        Next I
        ' BinarySearch needs a sorted list. The Int16 submodel references written for nodes and
        ' conductors are positions in this sorted order, which is also the order the names are
        ' written.
        QuickSort(SubmodelNamesArray, 0, SubmodelNamesArray.GetUpperBound(0))

        'Add any other submodels in the conductor list that don't contain a contact definition
        For I = 0 To -1
            If I = 0 Then SubmodelNamesArray(0) = tmmNodes(I).Submodel

            'Check Submodel to see if it has a previously been defined
            J = BinarySearch(tmmConductors(I).Submodel, SubmodelNamesArray)
            'J will be -1 if the conductors submodel was not found in our list.  
            'Add it to the end of the list
            If J = -1 Then
                'Expand the list one element to make over room
                ReDim Preserve SubmodelNamesArray(UBound(SubmodelNamesArray) + 1)

                SubmodelNamesArray(UBound(SubmodelNamesArray)) = tmmConductors(I).SubmodelI

                'Sort the array if needed
                If UBound(SubmodelNamesArray) = 1 Then
                    If CompareValues(SubmodelNamesArray(0), SubmodelNamesArray(1), ">", CompareOptions.LongThenString) Then
                        temp = SubmodelNamesArray(0)
                        SubmodelNamesArray(0) = SubmodelNamesArray(1)
                        SubmodelNamesArray(1) = temp
                    End If
                Else
                    QuickSort(SubmodelNamesArray, 0, SubmodelNamesArray.GetUpperBound(0))
                End If
            End If

            'Check SubmodelI to see if it has a previously been defined
            J = BinarySearch(tmmConductors(I).SubmodelI, SubmodelNamesArray)
            'J will be -1 if the conductors submodel was not found in our list.  
            'Add it to the end of the list
            If J = -1 Then
                'Expand the list one element to make over room
                ReDim Preserve SubmodelNamesArray(UBound(SubmodelNamesArray) + 1)

                SubmodelNamesArray(UBound(SubmodelNamesArray)) = tmmConductors(I).SubmodelI

                'Sort the array if needed
                If UBound(SubmodelNamesArray) = 1 Then
                    If CompareValues(SubmodelNamesArray(0), SubmodelNamesArray(1), ">", CompareOptions.LongThenString) Then
                        temp = SubmodelNamesArray(0)
                        SubmodelNamesArray(0) = SubmodelNamesArray(1)
                        SubmodelNamesArray(1) = temp
                    End If
                Else
                    QuickSort(SubmodelNamesArray, 0, SubmodelNamesArray.GetUpperBound(0))
                End If
            End If

            'Check SubmodelJ to see if it has a previously been defined
            J = BinarySearch(tmmConductors(I).SubmodelJ, SubmodelNamesArray)
            'J will be -1 if the conductors submodel was not found in our list.  
            'Add it to the end of the list
            If J = -1 Then
                'Expand the list one element to make over room
                ReDim Preserve SubmodelNamesArray(UBound(SubmodelNamesArray) + 1)

                SubmodelNamesArray(UBound(SubmodelNamesArray)) = tmmConductors(I).SubmodelJ

                'Sort the array if needed
                If UBound(SubmodelNamesArray) = 1 Then
                    If CompareValues(SubmodelNamesArray(0), SubmodelNamesArray(1), ">", CompareOptions.LongThenString) Then
                        temp = SubmodelNamesArray(0)
                        SubmodelNamesArray(0) = SubmodelNamesArray(1)
                        SubmodelNamesArray(1) = temp
                    End If
                Else
                    QuickSort(SubmodelNamesArray, 0, SubmodelNamesArray.GetUpperBound(0))
                End If
            End If

            'Allow the system to process any other events while this routine is running.
            If FormOutput Then
                If I * 100 / (tmmConductors.Count - 1) > ProgressCount + ProgressMaxStep Then
                    ProgressCount = ProgressCount + ProgressMaxStep
                    If Not IsNothing(Progress) Then
                        Progress.Value = (ProgressCount * 0.3)
                        Progress.Refresh()
                    End If
                    If Not IsNothing(Status) Then
                        Status.Panels(0).Text = "Storing Radk definitions in binary file.."
                        Status.Panels(2).Text = (ProgressCount * 0.3).ToString & "%"
                        Status.Refresh()
                    End If
                    Application.DoEvents()
                    If Not IsRunning Then
                        If Not IsNothing(LogStream) Then
                            LogStream.WriteLine("User Cancelled operation")
                        End If
                        GoTo Quit
                    End If
                End If
            End If

        Next I

        ReDim SortedNodeJ(tmmConductors.Count - 1)
        ReDim SortedIPtr(tmmConductors.Count - 1)

        ReDim IPtr(tmmConductors.Count - 1)
        ReDim JPtr(tmmConductors.Count - 1)

        ' IPtr starts as the identity and is carried through the sort. Afterwards IPtr(k) is the
        ' collection index of the k-th conductor by SubmodelI & NodeI.
        For I = 0 To tmmConductors.Count - 1
            SortedNodeJ(I) = tmmConductors(I).SubmodelI & tmmConductors(I).NodeI
            IPtr(I) = I
        Next I

        QuickSort(SortedNodeJ, 0, tmmConductors.Count - 1, True, CompareOptions.LongThenString, IPtr)

        If FormOutput Then
            ProgressCount = 50
            If Not IsNothing(Progress) Then
                Progress.Value = ProgressCount
                Progress.Refresh()
            End If
            If Not IsNothing(Status) Then
                MainForm.Refresh()
                Status.Panels(0).Text = "Storing Radk definitions in binary file.."
                Status.Panels(2).Text = ProgressCount.ToString & "%"
                Status.Refresh()
            End If
            Application.DoEvents()
            If Not IsRunning Then
                If Not IsNothing(LogStream) Then
                    LogStream.WriteLine("User Cancelled operation")
                End If
                GoTo Quit
            End If
        End If

        ' Builds the J keys in the I-sorted order. JPtr still holds collection indices, so
        ' IndexForNodeJ below refers to the collection, not to file order.
        For I = 0 To tmmConductors.Count - 1
            SortedIPtr(I) = tmmConductors(IPtr(I)).SubmodelJ & tmmConductors(IPtr(I)).NodeJ
            JPtr(I) = IPtr(I)
        Next

        QuickSort(SortedIPtr, 0, tmmConductors.Count - 1, True, CompareOptions.LongThenString, JPtr)

        For I = 0 To tmmConductors.Count - 1
            tmmConductors(I).IndexForNodeJ = JPtr(I)
        Next

        If FormOutput Then
            ProgressCount = 70
            If Not IsNothing(Progress) Then
                Progress.Value = ProgressCount
                Progress.Refresh()
            End If
            If Not IsNothing(Status) Then
                MainForm.Refresh()
                Status.Panels(0).Text = "Storing Radk definitions in binary file.."
                Status.Panels(2).Text = ProgressCount.ToString & "%"
                Status.Refresh()
            End If
            Application.DoEvents()
            If Not IsRunning Then
                If Not IsNothing(LogStream) Then
                    LogStream.WriteLine("User Cancelled operation")
                End If
                GoTo Quit
            End If
        End If

        'Open the binary file to be written to
        Fs = New FileStream(FileName, FileMode.OpenOrCreate)
        Brad = New BinaryWriter(Fs)

        'Seek to the starting location in the stream
        NumChars = 8
        MaxRadiatorNameLength = 0
        ' Names are always padded or cut to 256 characters. The reader expects that width when the
        ' conductor count is negative and 8 otherwise.
        NumChars = 256
        ' This is a zero-based byte position. With the default of 1, byte 0 is left as it was.
        ' OpenOrCreate does not truncate, so bytes after this section in an existing file are
        ' kept.
        Fs.Position = Location

        'Write out the header file with the number of radks and the maximum lengths
        Brad.Write(CByte(17))  'Write binary radk report type
        ' The reader treats a zero here as a marker that an Int16 name count follows, and takes
        ' that as the newer layout with a 12-byte header.
        Brad.Write(CByte(0))        'This byte being zero indicates that an Int16 follows
        ' The count is stored as Int16. More than 32767 names overflows CShort and goes to
        ' ErrorHandler.
        Brad.Write(CShort(SubmodelNamesArray.GetUpperBound(0) + 1))
        Brad.Write(tmmNodes.Count)
        ' The reader negates this back and uses the sign to choose a 256-character name width.
        Brad.Write(-tmmConductors.Count)  'We write radks as negative terminals so we can determine that it is the 2009+ version when reading the binary

        If Not IsRunning Then
            GoTo Quit
        End If

        'Write out the list of radiator names - fixed length - NumChars
        For I = 0 To SubmodelNamesArray.GetUpperBound(0)
            temp = SubmodelNamesArray(I)
            ' A Nothing entry writes no bytes. Every other name is forced to exactly 256
            ' characters. BinaryWriter prefixes each string with its length, which takes two bytes
            ' for 256, so a single-byte-character name occupies 258 bytes.
            If Not IsNothing(temp) Then
                If temp.Length <= NumChars Then
                    temp = temp & Space(NumChars - temp.Length)
                Else
                    temp = temp.Substring(0, NumChars)
                End If
                Brad.Write(temp)
            End If
        Next I
        ProgressCount = 70
        ProgressMaxStep = 5
        If Not IsRunning Then
            GoTo Quit
        End If

        'write all nodes
        For I = 0 To tmmNodes.Count - 1
            ' If the submodel is not found, the lookup is retried with the dots removed. The index
            ' from whichever search runs is written as-is.
            If BinarySearch(tmmNodes(I).Submodel, SubmodelNamesArray) = -1 Then
                Brad.Write(CShort(BinarySearch(tmmNodes(I).Submodel.Replace(".", ""), SubmodelNamesArray)))
            Else
                Brad.Write(CShort(BinarySearch(tmmNodes(I).Submodel, SubmodelNamesArray)))
            End If
            Brad.Write(tmmNodes(I).NodeNo)
            Brad.Write(tmmNodes(I).CapValue)
        Next I

        'write all conductors
        For K = 0 To tmmConductors.Count - 1
            ' Records go out in IPtr order, which is sorted by SubmodelI & NodeI, not in
            ' collection order.
            I = IPtr(K)

            ' SubmodelIndex is only filled when it is still unset (-1) and both ends of the
            ' conductor lie in the same submodel.
            If tmmConductors(I).SubmodelIndex = -1 And tmmConductors(I).SubmodelI = tmmConductors(I).SubmodelJ Then
                tmmConductors(I).SubmodelIndex = BinarySearch(tmmConductors(I).SubmodelI, SubmodelNamesArray)
            End If

            'Write out the radiator submodel references
            If BinarySearch(tmmConductors(I).Submodel, SubmodelNamesArray) = -1 Then
                Brad.Write(CShort(BinarySearch(tmmConductors(I).Submodel.Replace(".", ""), SubmodelNamesArray)))
            Else
                Brad.Write(CShort(BinarySearch(tmmConductors(I).Submodel, SubmodelNamesArray)))
            End If

            Brad.Write(tmmConductors(I).CondNo)
            'Write out the node references
            If BinarySearch(tmmConductors(I).SubmodelI, SubmodelNamesArray) = -1 Then
                Brad.Write(CShort(BinarySearch(tmmConductors(I).SubmodelI.Replace(".", ""), SubmodelNamesArray)))
            Else
                Brad.Write(CShort(BinarySearch(tmmConductors(I).SubmodelI, SubmodelNamesArray)))
            End If
            Brad.Write(tmmConductors(I).NodeI)
            If BinarySearch(tmmConductors(I).SubmodelJ, SubmodelNamesArray) = -1 Then
                Brad.Write(CShort(BinarySearch(tmmConductors(I).SubmodelJ.Replace(".", ""), SubmodelNamesArray)))
            Else
                Brad.Write(CShort(BinarySearch(tmmConductors(I).SubmodelJ, SubmodelNamesArray)))
            End If
            Brad.Write(tmmConductors(I).NodeJ)

            Brad.Write(tmmConductors(I).CondValue)

            Brad.Write(tmmConductors(I).IndexForNodeJ)

            'Allow the system to process any other events while this routine is running.
            If FormOutput Then
                If 70 + (K * 30 / (tmmConductors.Count - 1)) > ProgressCount + ProgressMaxStep Then
                    ProgressCount = ProgressCount + ProgressMaxStep
                    If Not IsNothing(Progress) Then
                        Progress.Value = ProgressCount
                        Progress.Refresh()
                    End If
                    If Not IsNothing(Status) Then
                        MainForm.Refresh()
                        Status.Panels(0).Text = "Storing Radk definitions in binary file.."
                        Status.Panels(2).Text = ProgressCount.ToString & "%"
                        Status.Refresh()
                    End If
                    Application.DoEvents()
                    If Not IsRunning Then
                        If Not IsNothing(LogStream) Then
                            LogStream.WriteLine("User Cancelled operation")
                        End If
                        ' Cancelling here leaves the records already written in the file, and the
                        ' stream is still closed at Quit.
                        Exit For
                    End If
                End If
            End If
        Next K
Quit:
        ' Closing the writer flushes its buffer into the stream before the stream itself is
        ' closed.
        If Not IsNothing(Brad) Then Brad.Close()
        If Not IsNothing(Fs) Then Fs.Close()
        If Not IsNothing(Progress) Then
            Progress.Visible = False
        End If
        Exit Function
ErrorHandler:
        MsgBox("Error in WriteRadksToBinaryFile: " & Err.Description)
        Resume Quit
    End Function

    ''' <summary>
    ''' Returns the byte length of a section written by WriteRadksToBinaryFile starting at Location,
    ''' so a caller can find what follows it. Location must be the same offset used for writing. If
    ''' the record type is not 17, the result stays 0.
    ''' </summary>
    Public Function ReadRadksHeaderFromBinaryFile(ByVal FileName As String, Optional ByVal Location As Long = 1, Optional ByVal FormOutput As Boolean = False, Optional ByVal Status As StatusBar = Nothing, Optional ByVal Progress As ProgressBar = Nothing) As Long
        '****************************
        'This returns the length of the radk section
        'Arguments:
        'Location - optional argument giving the starting byte to read from in the binary file.

        Dim RecordType As Byte
        Dim NumSubmodelNames As Integer
        Dim NumRadks, NumNodes, NumConductors As Integer

        ' FileMode.Open throws if the file does not exist, and there is no handler here, so the
        ' exception reaches the caller.
        Dim Fs As New FileStream(FileName, FileMode.Open)
        Dim Brad As New BinaryReader(Fs)
        Try
        Dim NumChars As Short = 8
        Dim NewFormat As Boolean = False
        NumChars = 256
        Fs.Position = Location

        'Read the header with the record type and the number of submodel names, nodes and conductors
        RecordType = Brad.ReadByte

        ' A nonzero byte is itself the name count, which is the older layout with a 10-byte
        ' header. Zero means the real count follows as an Int16.
        NumSubmodelNames = Brad.ReadByte
        If NumSubmodelNames = 0 Then
            NumSubmodelNames = Brad.ReadInt16
            NewFormat = True
        End If


        NumNodes = Brad.ReadInt32
        NumConductors = Brad.ReadInt32

        ' A negative count marks 256-character names. A positive count means 8-character names
        ' with a one-byte length prefix.
        If NumConductors < 0 Then
            NumChars = 256
            NumConductors = -NumConductors
        Else
            NumChars = 8
        End If

        If RecordType = 17 Then
            ' Older layout: the header is 10 bytes, each name takes 9 bytes, each node 9 and each
            ' conductor 22.
            ReadRadksHeaderFromBinaryFile = (10 + (NumChars + CInt(IIf(NumChars = 256, 2, 1))) * NumSubmodelNames + NumNodes * 9 + NumConductors * 22)
            ' Newer layout: a 12-byte header, 258 bytes per name, 10 per node and 26 per
            ' conductor. For example, 3 names, 100 nodes and 50 conductors give 12 + 774 + 1000 +
            ' 1300 = 3086 bytes.
            If NewFormat Then ReadRadksHeaderFromBinaryFile = (12 + (NumChars + CInt(IIf(NumChars = 256, 2, 1))) * NumSubmodelNames + NumNodes * 10 + NumConductors * 26)
        End If
        Finally
        Brad.Close()
        Fs.Close()
        End Try

        Exit Function
    End Function


End Class
End Namespace
