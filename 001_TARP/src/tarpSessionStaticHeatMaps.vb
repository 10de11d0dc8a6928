' Manages the session's static heat maps, each a named sheet holding one set of heat map settings
' for a fixed node network. Add refuses a sheet name already used by any dataset, plot, table,
' graphical table, RadK compare or static heat map, then stores the new map and shows it in the
' tree view; Remove takes it out of both again. Each map writes itself as a [StaticHeatMap]
' section of key=value lines and reads such a section back. If the TMM output file exists, reading
' then detects that file's format and loads its node and timestep lists into HeatMapData.Temps.
' WriteToSession rebuilds the timestep flags from Temps, so Temps must have been set before
' writing.
Option Strict Off
Option Explicit On

Imports System.IO
Imports OpenTDv63
Imports VB = Microsoft.VisualBasic

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase

        Partial Public Class tarpBinaryHeatMap

        End Class

    End Class

    ''' <summary>
    ''' This routine creates a Static Heat Map in a TARP Session.
    ''' This is a structure with only ONE Variable but Lots of 
    ''' Nodes that does NOT change over time, e.g. Size, Shape, Orientation.
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class tarpStaticHeatMapCollection
        Inherits CollectionBase
        'Actual CollectionBase

        Public Sub Add(ByVal SheetName As String)

            Dim i As Integer 'Counter
            Dim NewStaticHeatMap As tarpStaticHeatMap

            ' The checks run collection by collection and the first clash shows a message and
            ' returns without adding anything. Comparison uses the default binary Option Compare,
            ' so names differing only in case are treated as distinct.
            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets.Item(i).SheetName = SheetName Then
                    VB.MsgBox(SheetName & " is already defined as a DataSet")
                    Exit Sub
                End If
            Next i
            For i = 0 To tarpPlots.Count - 1
                If tarpPlots.Item(i).SheetName = SheetName Then
                    VB.MsgBox(SheetName & " is already defined as a Plot")
                    Exit Sub
                End If
            Next i
            For i = 0 To tarpTables.Count - 1
                If tarpTables.Item(i).SheetName = SheetName Then
                    VB.MsgBox(SheetName & " is already defined as a Table")
                    Exit Sub
                End If
            Next i
            For i = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables.Item(i).SheetName = SheetName Then
                    VB.MsgBox(SheetName & " is already defined as a GraphicalTable")
                    Exit Sub
                End If
            Next i

            For i = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares.Item(i).SheetName = SheetName Then
                    VB.MsgBox(SheetName & " is already defined as a RadkCompare")
                    Exit Sub
                End If
            Next i
            ' Last check is against this collection's own maps, through the integer Item overload.
            For i = 0 To Count - 1
                If Item(i).SheetName = SheetName Then
                    VB.MsgBox(SheetName & " is already defined as a StaticHeatMap")
                    Exit Sub
                End If
            Next i

            ' The constructor fills HeatMapData with empty file names, a one-element node list and
            ' default boundary nodes before the name is set.
            NewStaticHeatMap = New tarpStaticHeatMap
            'Need to set values

            NewStaticHeatMap.SheetName = SheetName
            'Add it to the Collection
            List.Add(NewStaticHeatMap)
            'Add it to the Treeview
            GetNodeFromName("StaticHeatMaps").Nodes.Add(SheetName)
            ' Finds the node just added by its name to expand its parent, so the name must match
            ' no other tree node; the checks above guard this for the listed collections.
            GetNodeFromName(SheetName).Parent.Expand()
        End Sub

        Public Sub Remove(ByVal SheetName As String)

            ' FoundAt starts at 0 and is only meaningful when the loop exits early.
            Dim i, FoundAt As Integer

            For i = 0 To Count - 1
                If Item(i).SheetName = SheetName Then
                    FoundAt = i
                    Exit For
                End If
            Next i
            ' When the loop finishes without Exit For, i ends at Count; for example Count 3 with
            ' no match leaves i = 3. An empty collection never enters the loop, so i = 0 = Count
            ' and the message appears.
            If i = Count Then
                VB.MsgBox(SheetName & " is not defined as a StaticHeatMap")
            Else
                If FoundAt > Count - 1 Or FoundAt < 0 Then System.Windows.Forms.MessageBox.Show("Invalid Index") : Exit Sub
                'Remove it from the Treeview
                TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))

                ' The tree node goes first, then the list entry; both are found by the same sheet
                ' name.
                List.RemoveAt(FoundAt)
            End If

        End Sub

        ''' <summary>
        ''' Zero-based lookup; an index outside 0..Count-1 raises from the underlying list.
        ''' </summary>
        Public ReadOnly Property Item(ByVal index As Integer) As tarpStaticHeatMap
            Get
                'Retrieve the tagged item from the List
                Return CType(List.Item(index), tarpStaticHeatMap)
            End Get
        End Property

        ''' <summary>
        ''' Linear scan returning the first map with an exactly equal name. On a miss the user is
        ''' told and a new default map is returned, which is not in the collection, so changes made
        ''' to it are not kept.
        ''' </summary>
        Public ReadOnly Property Item(ByVal SheetName As String) As tarpStaticHeatMap
            Get
                ' I'm going to use a For Loop here. Performance should be acceptable. It shouldn't happen that often.

                Dim p As Integer

                For p = 0 To Count - 1
                    If CType(List.Item(p), tarpStaticHeatMap).SheetName = SheetName Then Return CType(List.Item(p), tarpStaticHeatMap)
                Next p

                VB.MsgBox("StaticHeatMap " & SheetName & " not found..")
                Return New tarpStaticHeatMap 'VB Wants this in ALL paths NOT just in the not found option.  


            End Get

        End Property


        Partial Public Class tarpStaticHeatMap

            'Properties
            Public SheetName As String          'Friendly Name
            Public HeatMapData As New tarpBinaryHeatMapCollection.tarpBinaryHeatMap

            ''' <summary>
            ''' Output is a header, two-space-indented key=value lines and a closing blank line;
            ''' that blank line is what stops ReadFromSession's loop.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As IO.StreamWriter)

                ' Write Out the data.
                ' [StaticHeatMap]
                ' SheetName=Boundary Heating HeatMap

                SessionTextStream.WriteLine("[StaticHeatMap]")
                'Write the Sheet Name
                SessionTextStream.WriteLine("  SheetName=" & SheetName)


                Dim NodeLine As String = "  NodeSubNetwork="

                ' NodeSubNetwork is used one-based, so element 0 is skipped; an array (x, "A.1",
                ' "A.2") gives "  NodeSubNetwork=A.1,A.2".
                For i As Integer = 1 To VB.UBound(HeatMapData.NodeSubNetwork)
                    NodeLine = NodeLine & HeatMapData.NodeSubNetwork(i) & ","
                Next i

                ' Strips the trailing comma; with no nodes the line stays "  NodeSubNetwork="
                ' because it ends in "=", not ",".
                If NodeLine Like "*," Then NodeLine = VB.Mid(NodeLine, 1, VB.Len(NodeLine) - 1)

                SessionTextStream.WriteLine(NodeLine)

                SessionTextStream.WriteLine("  TMMFormat=" & HeatMapData.TMMFormat)
                SessionTextStream.WriteLine("  TMMInputFileName=" & HeatMapData.TMMInputFile)
                SessionTextStream.WriteLine("  TMMOutputFileName=" & HeatMapData.TMMOutputFile)
                SessionTextStream.WriteLine("  TempFileName=" & HeatMapData.TempFileName)
                SessionTextStream.WriteLine("  TempFormat=" & HeatMapData.TempFormat)
                SessionTextStream.WriteLine("  HeatFileName=" & HeatMapData.HeatFileName)
                SessionTextStream.WriteLine("  HeatFormat=" & HeatMapData.HeatFormat)
                SessionTextStream.WriteLine("  CondFileName=" & HeatMapData.CondFileName)
                SessionTextStream.WriteLine("  CondFormat=" & HeatMapData.CondFormat)
                SessionTextStream.WriteLine("  CondFileName=" & HeatMapData.CondFileName)
                SessionTextStream.WriteLine("  CondFormat=" & HeatMapData.CondFormat)


                Dim TimeLine As String = "  TimeStepsToOutput="
                Dim AllTimesteps As Boolean = True
                ' ReDim without Preserve replaces TimestepsToOutput with an array sized to Temps'
                ' flags before they are copied in.
                ReDim HeatMapData.TimestepsToOutput(HeatMapData.Temps.OutputTimeStepsBool.GetUpperBound(0))

                For i As Integer = 0 To HeatMapData.Temps.OutputTimeStepsBool.GetUpperBound(0)
                    HeatMapData.TimestepsToOutput(i) = HeatMapData.Temps.OutputTimeStepsBool(i)
                Next i

                ' One letter per timestep from index 1; flags (x, True, False, True) give "TFT".
                ' If every flag from 1 on is True, or only index 0 exists, the line is written as
                ' "All".
                For i As Integer = 1 To HeatMapData.TimestepsToOutput.GetUpperBound(0)
                    If HeatMapData.TimestepsToOutput(i) = True Then
                        TimeLine = TimeLine & "T"
                    Else
                        TimeLine = TimeLine & "F"
                        AllTimesteps = False
                    End If
                Next i

                If AllTimesteps Then TimeLine = "  TimeStepsToOutput=All"

                SessionTextStream.WriteLine(TimeLine)

                ' Numbers and the Boolean are written with the current culture's text form, which
                ' CSng and CBool read back on the same culture.
                SessionTextStream.WriteLine("  Sigma=" & HeatMapData.LocalSigma)
                SessionTextStream.WriteLine("  Toffset=" & HeatMapData.LocalToffset)
                SessionTextStream.WriteLine("  OnlyReduceTMMNetwork=" & HeatMapData.ReduceNetwork)

                SessionTextStream.WriteLine("")

            End Sub

            ''' <summary>
            ''' The header line must already have been consumed by the caller, since a line without
            ''' "=" ends the loop at once. Lines are read until end of stream or the first line with
            ''' no "=".
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)

                ' [StaticHeatMap]
                ' SheetName=Boundary Heating HeatMap

                On Error GoTo ErrHandler

                ' NoItems receives the item count from ParseString.
                Dim TextLine As String, ParameterID As String, NodeList() As String, NoItems As Integer
                Dim Temp4File As StreamReaderPlus


                While True

                    TextLine = SessionTextStream.ReadLine

                    If VB.IsNothing(TextLine) Then Exit While
                    ' The blank line written after each section ends reading here.
                    If TextLine.IndexOf("=") = -1 Then Exit While

                    ' The key is the trimmed text before the first "="; the value is everything
                    ' after it, untrimmed, so it may itself contain "=".
                    ParameterID = Trim(TextLine.Substring(0, TextLine.IndexOf("=")))

                    Dim Value As String

                    If TextLine.Substring(TextLine.IndexOf("=") + 1) = "" Then
                        Value = ""
                    Else
                        Value = TextLine.Substring(TextLine.IndexOf("=") + 1)
                    End If

                    ' This replacement runs on every value but the file names, so a sheet name
                    ' containing that text is changed as well.
                    If Not ParameterID Like "*FileName" Then Value = Value.Replace("SINDA85", "C&R_OUT") ' Update from SindaX to TMM.

                    Select Case ParameterID
                        Case "SheetName" : SheetName = Value
                        Case "NodeSubNetwork"
                            'Parse the Nodelist.
                            NodeList = ParseString(Value, ",", NoItems, True)
                            If Value <> "" Then
                                ReDim HeatMapData.NodeSubNetwork(NoItems)
                                For i As Integer = 0 To NoItems - 1
                                    HeatMapData.NodeSubNetwork(i + 1) = NodeList(i)
                                Next i
                            Else
                                ReDim HeatMapData.NodeSubNetwork(0)
                            End If
                        Case "TMMInputFileName" : HeatMapData.TMMInputFile = Value
                        Case "TMMOutputFileName" : HeatMapData.TMMOutputFile = Value
                        Case "TMMFormat" : HeatMapData.TMMFormat = Value
                        Case "TempFileName" : HeatMapData.TempFileName = Value
                        Case "TempFormat" : HeatMapData.TempFormat = Value
                        Case "HeatFileName" : HeatMapData.HeatFileName = Value
                        Case "HeatFormat" : HeatMapData.HeatFormat = Value
                        Case "CondFileName" : HeatMapData.CondFileName = Value
                        Case "CondFormat" : HeatMapData.CondFormat = Value
                        Case "TimeStepsToOutput"
                            ' "All" is stored as a single True at index 0; this shape is what lets
                            ' the dataset load below skip copying flags.
                            If Value = "All" Then
                                'Default to all times being true
                                ReDim HeatMapData.TimestepsToOutput(0)
                                HeatMapData.TimestepsToOutput(0) = True
                            Else
                                'Parse the time toggle line
                                ReDim HeatMapData.TimestepsToOutput(0 + Value.Length)
                                HeatMapData.TimestepsToOutput(0) = False
                                For i As Integer = 1 To Value.Length
                                    If Value.Substring(i - 1, 1) = "T" Then
                                        HeatMapData.TimestepsToOutput(i) = True
                                    Else
                                        HeatMapData.TimestepsToOutput(i) = False
                                    End If
                                Next i
                            End If
                        ' A value that does not convert raises, sending control to ErrHandler; the
                        ' rest of the section is then not read and no dataset is loaded.
                        Case "Sigma" : HeatMapData.LocalSigma = CSng(Value)
                        Case "Toffset" : HeatMapData.LocalToffset = CSng(Value)
                        Case "OnlyReduceTMMNetwork" : HeatMapData.ReduceNetwork = CBool(Value)
                        ' Unknown keys are reported but reading continues with the next line.
                        Case Else
                            VB.MsgBox("Unknown parameter " & ParameterID & " found.")
                    End Select

                End While

                Dim FSO As New FSO2

                ' With no output file on disk, Temps is left as it was, which WriteToSession later
                ' depends on.
                If FSO.FileExists(HeatMapData.TMMOutputFile) Then
                    ' Try and open the Temperature File with a StreamReader. Make sure that the Format is supported.

                    HeatMapData.Temps = New tarpDataSetCollection.tarpDataSet
                    With HeatMapData.Temps

                        If Not VB.IsNothing(HeatMapData.TMMFormat) Then
                            .SourceFormat = HeatMapData.TMMFormat
                        Else
                            .SourceFormat = ""
                        End If
                        .SourceFile = HeatMapData.TMMOutputFile
                        .SourceParameter = "T" 'Fixed constant
                        ' The dataset gets its own copy of the session groups.
                        .LocalGroups = tarpGroups.Clone() ' Assume the ENTIRE dataset is obtained just to make our lives easier.

                        ' TMM Temps Try To Open it.
                        Temp4File = OpenStreamReader(.SourceFile, True, True, True)

                        Dim LocalFormat As String
                        Dim LineNo As Integer
                        ' Looks at up to 500 lines and takes the first signature found; the
                        ' "Options for run:" branch and the two heat rate signatures pick
                        ' parameter "G" or "Q", the rest "T".
                        For LineNo = 1 To 500
                            TextLine = Temp4File.ReadLine()
                            If VB.IsNothing(TextLine) Then Exit For
                            If TextLine Like "*EUROPEAN  SPACE  AGENCY*" And Not LocalFormat Like "ESA*" Then
                                LocalFormat = "ESABLK"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(TextLine) Like "*'85 (SINDA '85)*" And Not LocalFormat Like "C&R_OUT*" Then
                                LocalFormat = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(TextLine) Like "*S I N D A / F L U I N T*" And Not LocalFormat Like "C&R_OUT*" Then
                                LocalFormat = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(TextLine) Like "*Cullimore and Ring Technologies, Inc.*" And Not LocalFormat Like "C&R_OUT*" Then
                                LocalFormat = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf (TextLine Like "*J.D.GASKI SINDA/G*" Or TextLine Like "*GASKI SINDA/G*") And Not LocalFormat Like "SINDA/G*" Then
                                LocalFormat = "SINDA/G"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(TextLine) Like "-99999*" And Not LocalFormat Like "TMG*" Then
                                .SourceParameter = "T"
                                LocalFormat = "TMG"
                                Exit For
                            ElseIf Trim(TextLine) Like "Options for run:*" And Not (LocalFormat Like "TMG-G*" Or LocalFormat Like "TMG-Q REPF*") Then
                                LocalFormat = "TMG"
                                .SourceParameter = "G"
                                Exit For
                            ElseIf Trim(TextLine) Like "Thermal Analysis Kit*" And Not LocalFormat Like "TAK-*" Then
                                LocalFormat = "TAK"
                                .SourceParameter = "T"
                                Exit For
                            ElseIf Trim(TextLine) = "C ***************** HEATRATE ARRAY DATA *****************" And Not LocalFormat Like "TSS-*" Then
                                LocalFormat = "TSS"
                                .SourceParameter = "Q"
                                Exit For
                            ElseIf Trim(TextLine) Like "C SINDA/FLUINT data created with Thermal Desktop*" And Not LocalFormat Like "DESKTOP-*" Then
                                LocalFormat = "DESKTOP"
                                .SourceParameter = "Q"
                                Exit For
                            End If
                        Next
                        ' LineNo reaches 501 only when all 500 lines were read with no signature;
                        ' any Exit For leaves it at the matching line.
                        If LineNo = 501 Then
                            VB.MsgBox("Format could not be identified")
                        End If


                        ' The detection reader is closed here; the load below is driven by
                        ' SourceFile and SourceFormat.
                        Temp4File.Close()


                        ' Load the TMM Data It'll be read in from the TMMOutputFile, which is
                        ' smaller, easier to read, and has all the temps in one place. 

                        FileWritten = False
                        ' Counts are zeroed so the load starts fresh; IsRunning is raised only
                        ' around GetCSVData, and ErrHandler also lowers it if the load fails.
                        .NoNodes = 0
                        .NoTimesteps = 0
                        .SourceFormat = LocalFormat
                        .SheetName = "Temperatures"
                        IsRunning = True
                        ' Asks only for node and timestep lists, not the full data, with the
                        ' detected format set just above.
                        .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, True, "", Nothing)
                        IsRunning = False

                        ' Default - Do all timesteps for the temps. Useful in case we have NO Timesteps defined to write out.
                        If HeatMapData.TimestepsToOutput.GetUpperBound(0) = 0 AndAlso HeatMapData.TimestepsToOutput(0) Then GoTo GoNow
                        ReDim .OutputTimeStepsBool(0 To HeatMapData.TimestepsToOutput.GetUpperBound(0))
                        For i As Integer = 1 To HeatMapData.TimestepsToOutput.GetUpperBound(0)
                            .OutputTimeStepsBool(i) = HeatMapData.TimestepsToOutput(i)
                        Next i
GoNow:
                    End With

                End If

                Exit Sub
ErrHandler:
                ' Reached on any runtime error in this routine; the message includes the last line
                ' read to show where parsing stopped.
                IsRunning = False
                VB.MsgBox("Error occurred in tarpStaticHeatmap.ReadFromSession" & vbCrLf & "Last line read was " & TextLine & vbCrLf & Err.Description & vbCrLf & "Please contact CalteBex at support@mail.example")
            End Sub

            ''' <summary>
            ''' Copies the name and delegates the data copy to HeatMapData's own Clone.
            ''' </summary>
            Public Function Clone(Optional CloneData As Boolean = True) As tarpStaticHeatMap

                Clone = New tarpStaticHeatMap

                With Clone
                    .SheetName = SheetName
                    .HeatMapData = HeatMapData.Clone()
                End With

            End Function

            ''' <summary>
            ''' Sets the defaults that Add relies on, replacing the field initializer's instance
            ''' with a fresh one.
            ''' </summary>
            Public Sub New()

                HeatMapData = New tarpBinaryHeatMapCollection.tarpBinaryHeatMap

                ' Initialize the HeatMapDatastuff for TMM to read in the tempdata and no PF formatting.
                With HeatMapData
                    .TMMInputFile = ""
                    .TMMOutputFile = ""
                    .TMMFormat = ""
                    .SubNetworkLevels = 1
                    ' One element, index 0 only, which is the same shape ReadFromSession gives an
                    ' empty node list.
                    ReDim .NodeSubNetwork(1 - 1)
                    ' Bounds 0..3, with entries filled from index 1 to follow the one-based
                    ' convention used for node arrays.
                    ReDim .BoundaryNodes(4 - 1)
                    .BoundaryNodes(1) = "SPACE.1"
                    .BoundaryNodes(2) = "SPACE.9999"
                    .BoundaryNodes(3) = "SPACE.99999"
                End With
            End Sub

        End Class

    End Class

End Class
'Add specific Types of tarpNData
End Namespace
