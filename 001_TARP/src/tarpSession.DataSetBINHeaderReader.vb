Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


#Region "Classes"

    Partial Public Class tarpDataSetCollection
        Inherits System.Collections.CollectionBase

        Partial Public Class tarpDataSet
            Public NodeListSorted() As String
            Public OutputTimeSteps() As String
            Public OutputNodeList() As String


            Public SubmodelList() As String
            Public Function ReadHeaderFromBINFile(ByVal FileName As String, Optional ByVal Location As Integer = 0, Optional ByVal GetSizeOnly As Boolean = False) As Integer
                ' Returns 0 and leaves every field as it was.
                If IsNothing(FileName) = True Then Exit Function
                Dim SourceParameterTypeId As Byte
                Dim InputTypeId As Integer
                Dim NoSubmodels As Integer
                Dim NoNodesA As Integer
                Dim NoNodesB As Integer
                Dim NoTimesteps As Short
                Dim IDNumberA(), IDNumberB() As Integer
                Dim SubmodelNumberA(), SubmodelNumberB() As Integer
                Dim Discard As Single
                Dim BINfileToRead As IO.FileStream
                BINfileToRead = New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
                Dim BinReader As New System.IO.BinaryReader(BINfileToRead)
                ' The FileStream is opened above this line, so a missing or locked file raises to
                ' the caller instead of reaching L0. After this line, any error shows the message
                ' box. The result is then 0 if the error comes before HeaderSize is assigned, and
                ' HeaderSize after that.
                On Error GoTo L0
                BinReader.BaseStream.Position = Location

                SourceParameterTypeId = BinReader.ReadByte
                InputTypeId = BinReader.ReadByte
                ' Types 4 and 5 store the submodel count as Int16. Other types store it as one
                ' byte.
                If InputTypeId = 4 Or InputTypeId = 5 Then 'Support for 32767 Submodels
                    NoSubmodels = BinReader.ReadInt16
                Else
                    NoSubmodels = BinReader.ReadByte
                End If
                NoNodesA = BinReader.ReadInt32
                NoNodesB = BinReader.ReadInt32
                NoTimesteps = BinReader.ReadInt16
                Dim PositionOfFirstTimeSeries As Long
                Dim HeaderSize As Long
                If InputTypeId = 4 Or InputTypeId = 5 Then
                    PositionOfFirstTimeSeries = BinReader.BaseStream.Position - 1 - 2 - 4 - 4 - 2 'This is where the first timeseries starts
                    ' 14 = 1 byte parameter type + 1 byte input type + 2 byte submodel count + 4 +
                    ' 4 byte node counts + 2 byte time step count.
                    HeaderSize = 14 'This is the size of the block at the beginning of the file
                Else
                    PositionOfFirstTimeSeries = BinReader.BaseStream.Position - 1 - 1 - 4 - 4 - 2 'This is where the first timeseries starts
                    ' 13 bytes, because the submodel count is a single byte here.
                    HeaderSize = 13 'This is the size of the block at the beginning of the file
                End If

                Dim m, i, j As Integer

                If InputTypeId < 2 Then 'STarting Tuflow
                    ' Type ids 0 and 1 take 9 bytes per submodel name and ids 2 to 5 take 258. Ids
                    ' of 6 and above add nothing for names.
                    HeaderSize = HeaderSize + NoSubmodels * 9
                ElseIf InputTypeId < 6 Then 'Starting ESTRY 2013
                    HeaderSize = HeaderSize + NoSubmodels * 258
                End If

                If InputTypeId = 4 Or InputTypeId = 5 Then 'Support for 32767 Submodels
                    HeaderSize = HeaderSize + (NoNodesA + NoNodesB) * 6
                    ' The first time block holds a time value plus one value per node, hence the
                    ' +1. Odd type ids use 8 bytes per value, even ones 4. For example, type 1
                    ' with 2 A and 3 B nodes gives (2+3+1)*8 = 48 bytes.
                    HeaderSize = HeaderSize + (NoNodesA + NoNodesB + 1) * (4 * (1 + (InputTypeId Mod 2))) 'channel ID for 1D, ID1, ID2 (32 bit int - 4byte) OR ID1, ID2 (8bit int - 1 byte)
                Else
                    ' 5 bytes per node: a one byte submodel number plus a four byte ID, matching
                    ' the reads below.
                    HeaderSize = HeaderSize + (NoNodesA + NoNodesB) * 5
                    HeaderSize = HeaderSize + (NoNodesA + NoNodesB + 1) * (4 * (1 + (InputTypeId Mod 2))) 'channel ID for 1D, ID1, ID2 (32 bit int - 4byte) OR ID1, ID2 (8bit int - 1 byte)
                End If

                ' Only B nodes repeat after the first time step. Each later step adds (NoNodesB+1)
                ' values of the same width, so A nodes appear in the first block only.
                For m = 1 To NoTimesteps - 1 'The first timeseries has already been calculated (within num nodes)
                    HeaderSize = HeaderSize + (NoNodesB + 1) * (4 * (1 + (InputTypeId Mod 2))) 'channel ID for 1D, ID1, ID2 (32 bit int - 4byte) OR ID1, ID2 (8bit int - 1 byte)
                Next
                If SourceParameterTypeId = BFDataId.BF_Sinks Then 'Create Sinks Parameter
                    ' Sink files carry one extra Single per node, which the node loops read into
                    ' Discard.
                    HeaderSize += (NoNodesA + NoNodesB) * 4
                End If

                ' Returns before any field of the data set is changed.
                If GetSizeOnly = True Then
                    ReadHeaderFromBINFile = HeaderSize
                    BinReader.Close()
                    BINfileToRead.Close()
                    Exit Function
                End If

                Select Case SourceParameterTypeId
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
                        SourceParameter = "Q" & Chr(34)
                    Case 11
                    Case 12
                        SourceParameter = "C"
                    Case 13
                        SourceParameter = "Q" 'Temperature
                    Case 14
                        SourceParameter = "BL" 'Bed Level
                    Case 15
                        SourceParameter = "Sink"
                    Case 16
                End Select

                ' Submodel and node arrays are filled from index 1 and slot 0 is left unused.
                ' TimeSteps is filled from index 0. The times are stored as strings.
                ReDim TimeSteps(NoTimesteps)
                ReDim SubmodelList(NoSubmodels)
                ReDim IDNumberA(NoNodesA), SubmodelNumberA(NoNodesA), IDNumberB(NoNodesB), SubmodelNumberB(NoNodesB)

                'READ SUBMODELS
                For j = 1 To NoSubmodels
                    SubmodelList(j) = BinReader.ReadString()
                Next
                ReadHeaderFromBINFile = HeaderSize

                'READ NODEIDs and SUBMODELNUMBERS
                For j = 1 To NoNodesA
                    If InputTypeId = 4 Or InputTypeId = 5 Then 'Support for 32767 Submodels
                        SubmodelNumberA(j) = BinReader.ReadInt16
                    Else
                        SubmodelNumberA(j) = BinReader.ReadByte
                    End If
                    IDNumberA(j) = BinReader.ReadInt32
                    ' This relies on the Select Case above mapping type 15 to "Sink".
                    If SourceParameter = "Sink" Then
                        Discard = BinReader.ReadSingle
                    End If
                Next
                For j = 1 To NoNodesB
                    If InputTypeId = 4 Or InputTypeId = 5 Then 'Support for 32767 Submodels
                        SubmodelNumberB(j) = BinReader.ReadInt16
                    Else
                        SubmodelNumberB(j) = BinReader.ReadByte
                    End If
                    IDNumberB(j) = BinReader.ReadInt32
                    If SourceParameter = "Sink" Then
                        Discard = BinReader.ReadSingle
                    End If
                Next

                Dim ValueSize As Integer = 4 * (1 + (InputTypeId Mod 2))
                If ValueSize = 8 Then TimeSteps(0) = BinReader.ReadDouble Else TimeSteps(0) = BinReader.ReadSingle

                ' Skip the first step's values for every A and B node, ValueSize bytes each. Later steps
                ' skip only the B nodes.
                BinReader.BaseStream.Position = BinReader.BaseStream.Position + (NoNodesA + NoNodesB) * ValueSize
                For i = 1 To NoTimesteps - 1
                    If ValueSize = 8 Then TimeSteps(i) = BinReader.ReadDouble() Else TimeSteps(i) = BinReader.ReadSingle()
                    BinReader.BaseStream.Position = BinReader.BaseStream.Position + (NoNodesB) * ValueSize
                Next

                BinReader.BaseStream.Position = PositionOfFirstTimeSeries
                BinReader.BaseStream.Close()
                BinReader.Close()
                BINfileToRead.Close()

                ReDim NodeList(NoNodesB + NoNodesA - 1), NodeListSorted(NoNodesB + NoNodesA - 1)

                For j = 1 To NoNodesB + NoNodesA
                    If j <= NoNodesA Then
                        ' Submodel numbers are 0-based positions in the name list, which fills
                        ' SubmodelList from slot 1, as ReadDataFromBINFile reads them.
                        NodeList(j - 1) = SubmodelList(SubmodelNumberA(j) + 1).Trim & "." & IDNumberA(j).ToString 'Combine Submodels with nodes ex: MB_1.206
                        NodeListSorted(j - 1) = SubmodelList(SubmodelNumberA(j) + 1).Trim & "." & IDNumberA(j).ToString
                    Else
                        NodeList(j - 1) = SubmodelList(SubmodelNumberB(j - NoNodesA) + 1).Trim & "." & IDNumberB(j - NoNodesA).ToString
                        NodeListSorted(j - 1) = SubmodelList(SubmodelNumberB(j - NoNodesA) + 1).Trim & "." & IDNumberB(j - NoNodesA).ToString
                    End If
                Next

                'Sort the list
                'Q and T parameters of the bin file will be SORTED as each time step needed to be read individually
                'Others don't need as much and check if the sort routine should be run
                If SourceParameter = "G" _
                            And tarpSession.tarpPreference.CheckForLargeSortedBlockForConds Then
                    ' Only the last argument differs. NodeList keeps the file order, while
                    ' NodeListSorted is the copy that gets sorted.
                    QuickSort(NodeListSorted, 0, NodeListSorted.GetUpperBound(0), True, CompareOptions.LongThenString, "ReadHeaderFromBINFile", True)
                Else
                    QuickSort(NodeListSorted, 0, NodeListSorted.GetUpperBound(0), True, CompareOptions.LongThenString, "ReadHeaderFromBINFile", False)
                End If

                NoNodes = NoNodesA + NoNodesB
                ' Me is needed because the local Short NoTimesteps hides the field.
                Me.NoTimesteps = NoTimesteps

                Dim ii As Integer
                i = 0
                m = 0
                ii = 0
                ReDim OutputTimeStepsBool(Me.NoTimesteps)
                ReDim OutputTimeSteps(Me.NoTimesteps)
                ' Every time step starts marked for output.
                For j = 0 To Me.NoTimesteps
                    OutputTimeStepsBool(j) = True
                    OutputTimeSteps(j) = TimeSteps(j)
                Next j

                ReDim OutputNodeList(Me.NoNodes - 1)
                For j = 0 To Me.NoNodes - 1
                    OutputNodeList(j) = NodeList(j)
                Next
                Exit Function
L0:
                MsgBox("Error in tarpDataSet.ReadHeaderFromBINFile")
                BinReader.Close()
                BINfileToRead.Close()

            End Function

        End Class
    End Class
#End Region

End Class
End Namespace
