' Holds one binary heat map entry of a session, read from the key=value lines of a saved session
' text, and loads the thermal results and model that the entry points to. ReadFromSession parses
' lines until the first one without "=" and fills the fields. If the TMM output file exists, it
' then scans that file's opening lines for a banner that identifies the solver format and reads a
' first temperature data set in that format. LoadData later builds the temperature, heat and
' conductance data sets from the same output file, gives heat and conductance the temperature
' timestep selection, and reads the thermal network from the input file last. Temps, Heats, Conds
' and TMMNetwork are object-level state that both methods fill.
Imports Microsoft.Office.Interop
Imports System.Runtime.InteropServices
Imports System.Data.OleDb
Imports OpenTDv63
Imports System.IO.Compression
Imports PELNERIO.ExcelWriter
Imports PELNERIO.FortranReader
Imports TARP.tarpOutput
Imports TARP.tarpArc
Imports System.Windows.Forms.Application

Namespace TARP
Partial Public Class tarpSession
    Inherits Control
    Partial Public Class tarpBinaryHeatMapCollection
        Inherits CollectionBase
        Partial Public Class tarpBinaryHeatMap
            ''' <summary>
            ''' File names are paired with format keywords. TMMOutputFile is the default source for
            ''' all three data sets in LoadData, and TMMInputFile is the file the thermal network is
            ''' read from.
            ''' </summary>
            Public ObjectName, FileName, TMMFormat, TMMInputFile, TMMOutputFile, TempFileName, TempFormat, HeatFileName, HeatFormat, CondFileName, CondFormat As String
            ''' <summary>
            ''' The value is filled from a comma list with the first item at index 1, so slot 0 is
            ''' unused. An empty list leaves a single empty slot.
            ''' </summary>
            Public NodeSubNetwork() As String
            Public SubNetworkLevels As Byte
            Public BoundaryNodes() As String
            Public ReduceNetwork As Boolean
            ''' <summary>
            ''' A single True element means every timestep. Otherwise there is one flag per
            ''' timestep, taken character by character from the session value.
            ''' </summary>
            Public TimestepsToOutput() As Boolean
            ''' <summary>
            ''' ReadFromSession never sets this. It is carried over by Clone and passed to the
            ''' thermal network in LoadData.
            ''' </summary>
            Public SubmodelsNotBuilt As String

            ''' <summary>
            ''' Reads parameters from the stream's current position. The first line with no "=" ends
            ''' the section and is consumed, so the caller's next read starts after it. Any runtime
            ''' error jumps to MsgOnError and shows the last line read.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)
                On Error GoTo MsgOnError
                Dim i As Integer
                Dim CurrInputLine As String
                Dim ListParams() As String
                Dim itemp As Integer
                ' Ends at end of stream or at the first line without "=".
                While True
                    CurrInputLine = SessionTextStream.ReadLine()
                    If IsNothing(CurrInputLine) Then
                        Exit While
                    End If
                    'Вышли за пределы, выходим
                    If CurrInputLine.IndexOf("=") = -1 Then Exit While
                    'формат закончился мы выходим
                    Dim CurrParamName As String = Trim(CurrInputLine.Substring(0, CurrInputLine.IndexOf("=")))
                    Dim CurrParam As String

                    ' A line with nothing after the first "=" gives an empty value. Otherwise
                    ' everything after it is kept, so a value may itself contain "=".
                    If CurrInputLine.Substring(CurrInputLine.IndexOf("=") + 1) = "" Then
                        CurrParam = ""
                    Else
                        CurrParam = CurrInputLine.Substring(CurrInputLine.IndexOf("=") + 1)
                    End If
                    ' Any "SINDA85" text in a format value is renamed to "C&R_OUT", the keyword the
                    ' format detection below assigns to that solver family.
                    If CurrParamName Like "*Format" Then CurrParam = CurrParam.Replace("SINDA85", "C&R_OUT")
                    Select Case CurrParamName
                        Case "ObjectName"
                            ObjectName = CurrParam
                        Case "NodeSubNetwork"
                            ' itemp is used as the item count. For "A,B,C" the array gets upper
                            ' bound 3 and holds A, B and C at indexes 1 to 3.
                            ListParams = Common.ParseString(CurrParam, ",", itemp, True)
                            If CurrParam <> "" Then
                                ReDim NodeSubNetwork(itemp)
                                For i = 0 To itemp - 1
                                    NodeSubNetwork(i + 1) = ListParams(i)
                                Next
                            Else
                                ReDim NodeSubNetwork(0)
                            End If
                        Case "SubNetworkLevels"
                            ' This is an implicit string-to-Byte conversion. A non-numeric or
                            ' out-of-range value raises an error, which goes to the handler and
                            ' ends the read.
                            SubNetworkLevels = CurrParam
                        Case "BoundaryNodes"
                            ListParams = Common.ParseString(CurrParam, ",", itemp, True)
                            If CurrParam <> "" Then
                                ReDim BoundaryNodes(itemp)
                                For i = 0 To itemp - 1
                                    BoundaryNodes(i + 1) = ListParams(i)
                                Next
                            Else
                                ReDim BoundaryNodes(0)
                            End If
                        Case "TMMInputFileName"
                            TMMInputFile = CurrParam
                        Case "TMMOutputFileName"
                            TMMOutputFile = CurrParam
                        Case "TMMFormat"
                            TMMFormat = CurrParam
                        Case "TempFileName"
                            TempFileName = CurrParam
                        Case "TempFormat"
                            TempFormat = CurrParam
                        Case "HeatFileName"
                            HeatFileName = CurrParam
                        Case "HeatFormat"
                            HeatFormat = CurrParam
                        Case "CondFileName"
                            CondFileName = CurrParam
                        Case "CondFormat"
                            CondFormat = CurrParam
                        Case "TimeStepsToOutput"
                            ' "All" becomes one True flag, which the check after GetCSVData treats
                            ' as no selection.
                            If CurrParam = "All" Then
                                ReDim TimestepsToOutput(0)
                                TimestepsToOutput(0) = True
                            Else
                                ' "TFT" gives three flags: True, False, True. Any character other
                                ' than "T" counts as False. An empty value gives an empty array.
                                ReDim TimestepsToOutput(CurrParam.Length - 1)
                                If CurrParam.Length > 0 Then TimestepsToOutput(0) = False
                                For i = 0 To CurrParam.Length - 1
                                    If CurrParam.Substring(i, 1) = "T" Then
                                        TimestepsToOutput(i) = True
                                    Else
                                        TimestepsToOutput(i) = False
                                    End If
                                Next
                            End If

                        Case "Sigma"
                            LocalSigma = CurrParam
                        Case "Toffset"
                            LocalToffset = CurrParam
                        Case "OnlyReduceTMMNetwork"
                            ' This converts the text to Boolean, so it expects a value such as
                            ' "True" or "False".
                            ReduceNetwork = CurrParam
                        Case Else
                            ' An unknown name only triggers a message, and parsing goes on with
                            ' the next line.
                            MsgBox("Unknown parameter " & CurrParamName & " found.", vbOKOnly)
                    End Select
                End While
                Dim KeyWord As String

                ' Format detection and the first data read happen only when the output file is
                ' present. Otherwise Temps is left as it was.
                Dim cfso As New Common.FSO2()
                If cfso.FileExists(TMMOutputFile) Then
                    Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
                    With Temps
                        If Not IsNothing(TMMFormat) Then
                            .SourceFormat = TMMFormat
                        Else
                            .SourceFormat = ""
                        End If
                        .SourceFile = TMMOutputFile
                        .SourceParameter = "T"
                        ' The data set gets its own clone of the session groups, so edits made
                        ' through it do not change tarpGroups.
                        .LocalGroups = tarpGroups.Clone
                        Dim TestStream As StreamReaderPlus
                        TestStream = OpenStreamReader(.SourceFile, True, True, True)
                        Dim Index As Integer = 1
                        ' Each check looks for a banner line that one solver writes. The first
                        ' line that matches any check fixes KeyWord and the parameter letter, and
                        ' within one line the earlier checks take priority. The letters match
                        ' those LoadData uses: T for temperature, Q for heat and G for
                        ' conductance.
                        Do
                            CurrInputLine = TestStream.ReadLine
                            If IsNothing(CurrInputLine) Then Exit Do
                            If CurrInputLine Like "*EUROPEAN  SPACE  AGENCY*" And Not KeyWord Like "ESA*" Then
                                KeyWord = "ESABLK"
                                .SourceParameter = "T"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) Like "*'85 (SINDA '85)*") And Not KeyWord Like "C&R_OUT*" Then
                                KeyWord = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) Like "*S I N D A / F L U I N T*") And Not KeyWord Like "C&R_OUT*" Then
                                KeyWord = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) Like "*Cullimore and Ring Technologies, Inc.*") And Not KeyWord Like "C&R_OUT*" Then
                                KeyWord = "C&R_OUT"
                                .SourceParameter = "T"
                                Exit Do
                            End If
                            If ((CurrInputLine Like "*J.D.GASKI SINDA/G*") Or (CurrInputLine Like "*GASKI SINDA/G*")) And Not _
                             KeyWord Like "SINDA/G*" Then
                                KeyWord = "SINDA/G"
                                .SourceParameter = "T"
                                Exit Do
                            End If
                            ' A line starting with -99999 is taken as the TMG temperature layout.
                            ' The "Options for run:" banner below is also TMG but switches the
                            ' parameter to conductance.
                            If (Trim(CurrInputLine) Like "-99999*") And Not KeyWord Like "TMG*" Then
                                .SourceParameter = "T"
                                KeyWord = "TMG"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) Like "Options for run:*") And Not _
                            ((KeyWord Like "TMG-G*") Or (KeyWord Like "TMG-Q REPF*")) Then
                                KeyWord = "TMG"
                                .SourceParameter = "G"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) Like "Thermal Analysis Kit*") And Not KeyWord Like "TAK-*" Then
                                KeyWord = "TAK"
                                .SourceParameter = "T"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) = "C ***************** HEATRATE ARRAY DATA *****************") And _
                            Not KeyWord Like "TSS-*" Then
                                KeyWord = "TSS"
                                .SourceParameter = "Q"
                                Exit Do
                            End If
                            If (Trim(CurrInputLine) Like "C SINDA/FLUINT data created with Thermal Desktop*") And _
                            Not KeyWord Like "DESKTOP-*" Then
                                KeyWord = "DESKTOP"
                                .SourceParameter = "Q"
                                Exit Do
                            End If

                            Index = Index + 1
                        Loop Until Index > 500
                        ' Index reaches 501 only after 500 lines are read with no match. A shorter
                        ' file without a match ends at end of stream with Index below 501, so no
                        ' message appears and KeyWord stays unset.
                        If Index = 501 Then
                            MsgBox("Format could not be identified")
                        End If
                        TestStream.Close()

                        FileWritten = False
                        .NoNodes = 0
                        .NoTimesteps = 0
                        ' The detected keyword replaces the TMMFormat value set above, so the read
                        ' uses what the file itself shows.
                        .SourceFormat = KeyWord
                        .SheetName = "Temperatures"
                        ' IsRunning is raised only while GetCSVData runs. The error handler lowers
                        ' it as well, so a failure does not leave it set.
                        IsRunning = True
                        ' This uses the NodesAndTimestepsOnly option, unlike the AllData option
                        ' that LoadData passes for the full load.
                        .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.NodesAndTimestepsOnly, False, Nothing, Nothing, True, "", Nothing)
                        IsRunning = False
                        ' With no selection, or with the single all-timesteps flag,
                        ' OutputTimeStepsBool is left as GetCSVData set it.
                        If IsNothing(TimestepsToOutput) Then Exit Sub
                        If TimestepsToOutput.GetUpperBound(0) = 0 AndAlso TimestepsToOutput(0) = True Then Exit Sub
                        ' The selection is copied element by element into the data set, so later
                        ' changes to TimestepsToOutput do not reach it.
                        ReDim .OutputTimeStepsBool(TimestepsToOutput.GetUpperBound(0))
                        For i = 0 To TimestepsToOutput.GetUpperBound(0)
                            .OutputTimeStepsBool(i) = TimestepsToOutput(i)
                        Next
                    End With

                End If
                Exit Sub

MsgOnError:
                IsRunning = False
                MsgBox("Error occurred in tarpBinaryHeatmap.ReadFromSession" & Chr(13) & Chr(10) & "Last line read was " & CurrInputLine & Chr(13) & Chr(10) & Err.Description & Chr(13) & Chr(10) & "Please contact Contoso Analytics at support@contoso.example")
            End Sub


            ''' <summary>
            ''' The two arrays are copied element by element, so the copy does not share them. Both
            ''' must already exist, because GetUpperBound on a Nothing array raises an error.
            ''' TimestepsToOutput is not set on the copy.
            ''' </summary>
            Public Function Clone() As tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
                Dim dummy As New tarpSession.tarpBinaryHeatMapCollection.tarpBinaryHeatMap
                With dummy
                    .TempFileName = TempFileName
                    .TempFormat = TempFormat

                    .HeatFileName = HeatFileName
                    .HeatFormat = HeatFormat
                    .CondFileName = CondFileName
                    .CondFormat = CondFormat

                    .FileName = FileName
                    .TMMFormat = TMMFormat
                    .TMMInputFile = TMMInputFile
                    .TMMOutputFile = TMMOutputFile
                    .SubNetworkLevels = SubNetworkLevels
                    .SubmodelsNotBuilt = SubmodelsNotBuilt
                    .ObjectName = ObjectName
                    .ReduceNetwork = ReduceNetwork
                    ReDim .BoundaryNodes(BoundaryNodes.GetUpperBound(0))
                    Dim i As Integer
                    For i = 0 To .BoundaryNodes.GetUpperBound(0)
                        .BoundaryNodes(i) = BoundaryNodes(i)
                    Next
                    ReDim .NodeSubNetwork(NodeSubNetwork.GetUpperBound(0))
                    For i = 0 To .NodeSubNetwork.GetUpperBound(0)
                        .NodeSubNetwork(i) = NodeSubNetwork(i)
                    Next
                End With
                Return dummy
            End Function

            ''' <summary>
            ''' The three data sets must load in this order. Heat and conductance take their
            ''' timestep flags from Temps, so Temps must be read first and must end with
            ''' OutputTimeStepsBool set.
            ''' </summary>
            Public Sub LoadData(Optional ByRef FormOutput As Boolean = False, Optional ByRef Status As StatusBar = Nothing, Optional ByRef Progress As ProgressBar = Nothing, Optional ByRef LocalGroups As tarpGroupCollection = Nothing)
                Dim cfso As New Common.FSO2
                On Error GoTo MsgOnError
' The first pass reaches this label with Err.Number at zero and goes on. A later error jumps back
' here, shows its description and leaves the method.
MsgOnError:
                If Err.Number <> 0 Then
                    MsgBox("Error in tarpBinaryHeatMap.LoadData: " & Err.Description)
                    Exit Sub
                End If

                ' Progress is logged, with a timestamp, only when the cover log stream is open.
                ' Each line is flushed at once so the log stays current if a later step fails.
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "Loading BHF Data in function")
                    CoverLogStream.Flush()
                End If
                ' An existing data set, such as Temps from ReadFromSession, is reused. Only its
                ' sheet name, format and parameter letter are overwritten, and its source file is
                ' kept unless empty.
                If IsNothing(Temps) Then Temps = New tarpSession.tarpDataSetCollection.tarpDataSet
                Temps.SheetName = "Temp"
                ' Comparing a Nothing string to "" is True in Visual Basic, so the first test
                ' alone already covers an unset file.
                If Temps.SourceFile = "" Or IsNothing(Temps.SourceFile) Then Temps.SourceFile = TMMOutputFile
                Temps.SourceFormat = TMMFormat
                Temps.SourceParameter = "T"
                If IsNothing(Heats) Then Heats = New tarpSession.tarpDataSetCollection.tarpDataSet
                Heats.SheetName = "Heat"
                If Heats.SourceFile = "" Or IsNothing(Heats.SourceFile) Then Heats.SourceFile = TMMOutputFile
                Heats.SourceFormat = TMMFormat
                Heats.SourceParameter = "Q"
                If IsNothing(Conds) Then Conds = New tarpSession.tarpDataSetCollection.tarpDataSet
                Conds.SheetName = "Cond"
                If Conds.SourceFile = "" Or IsNothing(Conds.SourceFile) Then Conds.SourceFile = TMMOutputFile
                Conds.SourceFormat = TMMFormat
                Conds.SourceParameter = "G"
                If IsNothing(TMMNetwork) Then TMMNetwork = New ThermalModel
                ' A new ThermalModel is built on every call, so the network is always reread from
                ' TMMInputFile.
                TMMNetwork = New ThermalModel
                TMMNetwork.FileType = TMMFormat
                TMMNetwork.FileName = TMMInputFile
                TMMNetwork.SubmodelsNotBuilt = SubmodelsNotBuilt
                Temps.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadData: Loaded Temps")
                    CoverLogStream.Flush()
                End If
                Heats.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                ' Heat uses the same timestep flags as temperature. With three temperature flags,
                ' Heats gets upper bound 2 and the same three values.
                ReDim Heats.OutputTimeStepsBool(Temps.OutputTimeStepsBool.GetUpperBound(0))
                Dim i As Integer
                For i = 0 To Heats.OutputTimeStepsBool.GetUpperBound(0)
                    Heats.OutputTimeStepsBool(i) = Temps.OutputTimeStepsBool(i)
                Next

                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadData: Loaded Heats")
                    CoverLogStream.Flush()
                End If
                Conds.GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, FormOutput, Status, Progress, True, "", Nothing)
                ' Conductance receives the same copy of the temperature flags as heat does.
                ReDim Conds.OutputTimeStepsBool(Temps.OutputTimeStepsBool.GetUpperBound(0))
                For i = 0 To Conds.OutputTimeStepsBool.GetUpperBound(0)
                    Conds.OutputTimeStepsBool(i) = Temps.OutputTimeStepsBool(i)
                Next
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadData: Loaded Conds")
                    CoverLogStream.Flush()
                End If
                ' The network is read after all three data sets. It takes the same form output,
                ' status and progress arguments so that progress reporting continues on the same
                ' controls.
                TMMNetwork.ReadModel(True, True, False, FormOutput, Status, Progress, False, Nothing)
                If Not IsNothing(CoverLogStream) Then
                    CoverLogStream.WriteLine(Now.ToString("MM/dd/yyyy hh:mm:ss") & ":" & "LoadData: Loaded Network")
                    CoverLogStream.Flush()
                End If
            End Sub

        End Class
    End Class

End Class
End Namespace
