' Saves and loads user data sets in the session text file, and manages the collection of derived
' data sets. A user data set writes itself as a "[UserDataSet]" block of "key = value" lines
' ending in a blank line. It reads that form back one line at a time until it meets a line with no
' "=", so the blank line written last marks where a read stops. The output-timestep flags are
' written as "All", as a repeating "(on,off)" pair of run lengths, or as one T/F letter per
' timestep, and the reader turns each form back into interval fields or a flag array. The derived
' data set collection refuses a sheet name already used by any data set, derived data set, plot,
' table, graphical table or RadkCompare, and it adds or removes a matching tree view node with
' each entry.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Imports OpenTDv63
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.IO
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

#Enable Warning BC42105 ' Function doesn't return a value on all code paths


    Partial Public Class tarpUserDataSetCollection
        Inherits CollectionBase

        Partial Public Class tarpUserDataSet
            Inherits tarpDataSetCollection.tarpDataSet

            ''' <summary>
            ''' Builds a new user data set that carries over only the input, RadkFile and
            ''' environment heat file names, the steady-state and transient timestep indices, the
            ''' two timestep intervals and the user rows. Every other field keeps the value a newly
            ''' constructed tarpUserDataSet has.
            ''' </summary>
            Public Function Clone() As tarpUserDataSet
                Dim myClone As New tarpUserDataSet
                myClone.InputFile = InputFile
                myClone.RadkFile = RadkFile
                myClone.EnvHeatFile = EnvHeatFile
                myClone.SSIndex = SSIndex
                myClone.LastCycleStart = LastCycleStart
                myClone.LastCycleEnd = LastCycleEnd
                myClone.TimestepOutputInterval = TimestepOutputInterval
                myClone.TimestepSkipInterval = TimestepSkipInterval
                If IsNothing(UserRows) Then
                    myClone.UserRows = Nothing
                Else
                    ' The clone gets its own array with the same upper bound, so resizing the rows
                    ' on one object does not resize them on the other. Slot 0 is copied as well,
                    ' though the session format leaves it empty.
                    ReDim myClone.UserRows(UserRows.GetUpperBound(0))
                    Dim i As Integer
                    For i = 0 To UserRows.GetUpperBound(0)
                        myClone.UserRows(i) = UserRows(i)
                    Next
                End If
                Return myClone
            End Function
            ''' <summary>
            ''' Writes one [UserDataSet] block. The text left of each "=" must match a Case label in
            ''' ReadFromSession exactly. Keys that are read but not written here (Parameter, the
            ''' conversion codes, Filter, FilterCriteria, ReferencedNodes) keep whatever values the
            ''' object already holds when the block is loaded again.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)
                Dim i As Integer
                Dim DebugString As String
                Dim bAllChecked As Boolean
                Dim bAllFound As Boolean
                Dim iStart As Integer
                Dim iCheck As Integer
                Dim sChecks As String

                ' With no stream the user gets a message and nothing is written, so the session
                ' file holds no block for this data set.
                If IsNothing(SessionTextStream) Then
                    MsgBox("Session Text Stream is not valid.  Exiting")
                    Exit Sub
                End If

                DebugString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Beginning DataSet output to TextStream"
                If DebugDataset = True Then MsgBox(DebugString)

                With SessionTextStream
                    .WriteLine("[UserDataSet]")

                    .WriteLine("  OutputFile = " & SourceFile)
                    .WriteLine("  InputFile = " & InputFile)
                    .WriteLine("  EnvHeatFile = " & EnvHeatFile)
                    .WriteLine("  RadkFile = " & RadkFile)
                    .WriteLine("  Format = " & SourceFormat)
                    .WriteLine("  SheetName = " & SheetName)
                    .WriteLine("  Sigma = " & Sigma)
                    .WriteLine("  Toffset = " & Toffset)
                    .WriteLine("  IncludeMin = " & IncludeMin)
                    .WriteLine("  IncludeAvg = " & IncludeAvg)
                    .WriteLine("  IncludeMax = " & IncludeMax)
                    .WriteLine("  IncludeTimeMin = " & IncludeTimeMin)
                    .WriteLine("  IncludeTimeMax = " & IncludeTimeMax)
                    .WriteLine("  IncludeDelta = " & IncludeDelta)
                    .WriteLine("  SS Timestep Index = " & SSIndex)
                    .WriteLine("  TR Timestep Start Index = " & LastCycleStart)
                    .WriteLine("  TR Timestep End Index = " & LastCycleEnd)
                    ' If the flag array is missing or NoTimesteps is 0, this line goes out with an
                    ' empty value. ReadFromSession skips empty values, so the interval fields keep
                    ' their values on reload.
                    sChecks = "  Output Timesteps = "
                    If Not IsNothing(OutputTimeStepsBool) And NoTimesteps > 0 Then
                        bAllChecked = True
                        For i = 0 To NoTimesteps - 1
                            If OutputTimeStepsBool(i) = False Then
                                bAllChecked = False
                                Exit For
                            End If
                        Next
                        ' Not every timestep is flagged, so the code tries to describe the flags
                        ' as a repeat, starting at step 0, of iStart flagged steps followed by
                        ' iCheck unflagged ones.
                        If Not bAllChecked Then
                            iStart = 0
                            iCheck = 0
                            bAllFound = True
                            ' The first pass measures the pattern. iStart becomes the length of
                            ' the leading run of True, set where a True is followed by a False.
                            ' iCheck becomes the length of the next run of False, set where that
                            ' run is followed by a True. A False at step 0 rules out any pattern.
                            ' For TTFTTF: step 1 is True before a False, so iStart = 2. Step 2 is
                            ' False before a True, so iCheck = 3 - 2 = 1. Step 3 exits the loop.
                            For i = 0 To NoTimesteps - 1
                                If iStart = 0 And OutputTimeStepsBool(i) = False Then
                                    bAllFound = False
                                    Exit For
                                ElseIf OutputTimeStepsBool(i) = True And iStart = 0 And iCheck = 0 Then
                                    If i < NoTimesteps - 1 Then
                                        If Not OutputTimeStepsBool(i + 1) Then iStart = i + 1
                                    End If
                                ElseIf OutputTimeStepsBool(i) = False And iStart <> 0 And iCheck = 0 Then
                                    If i < NoTimesteps - 1 Then
                                        If OutputTimeStepsBool(i + 1) Then iCheck = i + 1 - iStart
                                    End If
                                ElseIf iStart <> 0 And iCheck <> 0 Then
                                    Exit For
                                End If
                            Next
                            ' The second pass checks the whole array against the pattern,
                            ' alternating iStart expected True steps with iCheck expected False
                            ' steps until the last step. A partial final cycle is accepted, so
                            ' TTFTT also gives (2,1). If no True follows the first False run,
                            ' iCheck stays 0 and the next cycle expects True where a False sits,
                            ' so the check fails, as with TTFF.
                            i = 0
                            Do While iStart <> 0
                                For x = 1 To iStart
                                    If OutputTimeStepsBool(i) = False Then
                                        bAllFound = False
                                        GoTo CheckDone
                                    End If
                                    i += 1
                                    If i = NoTimesteps Then GoTo CheckDone
                                Next
                                For x = 1 To iCheck
                                    If OutputTimeStepsBool(i) = True Then
                                        bAllFound = False
                                        GoTo CheckDone
                                    End If
                                    i += 1
                                    If i = NoTimesteps Then GoTo CheckDone

                                Next
                            Loop
CheckDone:
                            ' A matching pattern is written as (iStart,iCheck), for example (2,1).
                            ' Otherwise each timestep is spelled out, so TFTTF, which breaks its
                            ' (1,1) pattern at step 3, is written as TFTTF.
                            If bAllFound Then
                                sChecks = sChecks & "(" & iStart & "," & iCheck & ")"
                            Else
                                For i = 0 To NoTimesteps - 1
                                    sChecks = sChecks & IIf(OutputTimeStepsBool(i), "T", "F")
                                Next i
                            End If
                        Else
                            ' Every flag is True, so the single word All stands for the whole
                            ' array.
                            sChecks = sChecks & "All"
                        End If
                    End If
                    .WriteLine(sChecks)

                    ' Rows start at index 1 because ReadFromSession puts the first row there and
                    ' leaves index 0 empty.
                    If Not IsNothing(UserRows) Then
                        For i = 1 To UserRows.GetUpperBound(0)
                            .WriteLine("  UserRow = " & UserRows(i))
                        Next
                    End If
                    ' This blank line has no "=", which is what ends the block for
                    ' ReadFromSession.
                    .WriteLine("")
                    DebugString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "UserDataSet written output to TextStream"
                    If DebugDataset = True Then MsgBox(DebugString)

                End With

            End Sub
            ''' <summary>
            ''' Reads key = value lines from the current stream position into this object until the
            ''' stream ends or a line has no "=". That stopping line is consumed as well; normally
            ''' it is the blank line WriteToSession writes. Each line is split at its first "=" and
            ''' both sides are trimmed, so a value may itself contain "=". An empty value is skipped
            ''' and the field keeps its prior value. An unknown key only shows a message, and
            ''' reading continues.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)
                Dim i As Integer
                Dim RightString As String
                Dim LeftString As String
                Dim RowString As String
                Dim bChecks() As Boolean
                Dim DebugString As String

                If IsNothing(SessionTextStream) Then
                    MsgBox("Session Text Stream is not valid.  Exiting")
                    Exit Sub
                End If

                DebugString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Beginning DataSet input from TextStream"
                If DebugDataset = True Then MsgBox(DebugString)
                While True
                    RowString = SessionTextStream.ReadLine
                    If IsNothing(RowString) Then Exit While
                    If RowString.IndexOf("=") = -1 Then Exit While

                    LeftString = RowString.Substring(0, RowString.IndexOf("=")).Trim()
                    If RowString.Substring(RowString.IndexOf("=") + 1).Trim = "" Then
                        RightString = ""
                    Else
                        RightString = RowString.Substring(RowString.IndexOf("=") + 1).Trim()
                    End If
                    ' Any value but a file name is read with C&R_OUT in place of SINDA85.
                    If Not LeftString Like "*File" Then RightString = RightString.Replace("SINDA85", "C&R_OUT")

                    If RightString = "" Then
                        Continue While
                    End If

                    Select Case LeftString

                        Case "OutputFile"
                            SourceFile = RightString
                        Case "InputFile"
                            InputFile = RightString
                        Case "EnvHeatFile"
                            EnvHeatFile = RightString
                        Case "RadkFile"
                            RadkFile = RightString
                        Case "Sigma"
                            Sigma = RightString
                        Case "Toffset"
                            Toffset = RightString
                        Case "Format"
                            SourceFormat = RightString
                        Case "Parameter"
                            SourceParameter = RightString
                        Case "SheetName"
                            SheetName = RightString
                        Case "Convert Time From"
                            ' CInt and the Boolean conversions raise an exception on text they
                            ' cannot convert, which ends the read with the earlier fields already
                            ' set.
                            ConvertTimeFrom = CInt(RightString)
                        Case "Convert Param1 From"
                            ConvertParam1From = CInt(RightString)
                        Case "Convert Param2 From"
                            ConvertParam2From = CInt(RightString)
                        Case "Convert Time To"
                            ConvertTimeTo = CInt(RightString)
                        Case "Convert Param1 To"
                            ConvertParam1To = CInt(RightString)
                        Case "Convert Param2 To"
                            ConvertParam2To = CInt(RightString)
                        Case "Filter"
                            FilterOutput = CType(RightString, Boolean)
                        Case "FilterCriteria"
                            FilterCriteria = RightString
                        Case "ReferencedNodes"
                            ReferencedNodesOnly = CType(RightString, Boolean)
                        Case "IncludeMin"
                            IncludeMin = CType(RightString, Boolean)
                        Case "IncludeAvg"
                            IncludeAvg = CType(RightString, Boolean)
                        Case "IncludeMax"
                            IncludeMax = CType(RightString, Boolean)
                        Case "IncludeTimeMin"
                            IncludeTimeMin = CType(RightString, Boolean)
                        Case "IncludeTimeMax"
                            IncludeTimeMax = CType(RightString, Boolean)
                        Case "IncludeDelta"
                            IncludeDelta = CType(RightString, Boolean)
                        Case "SS Timestep Index"
                            SSIndex = CInt(RightString)
                        Case "TR Timestep Start Index"
                            LastCycleStart = CInt(RightString)
                        Case "TR Timestep End Index"
                            LastCycleEnd = CInt(RightString)
                        Case "Output Timesteps"
                            ' All maps to writing every timestep and skipping none.
                            If RightString = "All" Then
                                TimestepOutputInterval = 1
                                TimestepSkipInterval = 0
                            ElseIf RightString.Substring(0, 1) = "(" Then
                                TimestepOutputInterval = CInt(RightString.Substring(1, RightString.IndexOf(",") - 1))
                                TimestepSkipInterval = CInt(RightString.Substring(RightString.IndexOf(",") + 1, RightString.Length - RightString.IndexOf(",") - 2))
                            Else
                                ' Any other text is read as one letter per timestep, and only "T"
                                ' counts as True. The array length comes from the text itself, not
                                ' from NoTimesteps.
                                ReDim Preserve bChecks(Len(RightString) - 1)
                                For i = 0 To Len(RightString) - 1
                                    bChecks(i) = IIf(RightString.Substring(i, 1) = "T", True, False)
                                Next
                                OutputTimeStepsBool = bChecks
                            End If
                        Case "UserRow"
                            ' The first UserRow creates slots 0 and 1 and fills slot 1. Each later
                            ' row grows the array by one and fills the new last slot, so slot 0
                            ' stays empty, as WriteToSession expects.
                            If IsNothing(UserRows) Then ReDim UserRows(1) Else ReDim Preserve UserRows(UserRows.GetUpperBound(0) + 1)
                            UserRows(UserRows.GetUpperBound(0)) = RightString
                        Case Else
                            MsgBox("Unknown parameter " & LeftString & " found.")
                    End Select
                End While
                ' After a read, SourceParameter is always "T", whatever a Parameter line held.
                SourceParameter = "T"
                DebugString = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "UserDataSet created from TextStream"
                If DebugDataset = True Then MsgBox(DebugString)
            End Sub
        End Class
    End Class
    Partial Public Class tarpDerivedDataSetCollection
        Inherits CollectionBase

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates a derived data set under a sheet name that no data set, derived data set, plot,
        ''' table, graphical table or RadkCompare already uses. On a clash it names the kind that
        ''' holds the name and adds nothing.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)
            Dim i As Integer
            Dim NewDerivedDataSet As tarpDerivedDataSet

            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
                    Exit Sub
                End If
            Next

            For i = 0 To tarpDerivedDataSets.Count - 1
                If tarpDerivedDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DerivedDataSet")
                    Exit Sub
                End If
            Next

            For i = 0 To tarpPlots.Count - 1
                If tarpPlots(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Plot")
                    Exit Sub
                End If
            Next

            For i = 0 To tarpTables.Count - 1
                If tarpTables(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Table")
                    Exit Sub
                End If
            Next

            For i = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a GraphicalTable")
                    Exit Sub
                End If
            Next

            For i = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a RadkCompare")
                    Exit Sub
                End If
            Next

            NewDerivedDataSet = New tarpDerivedDataSet
            NewDerivedDataSet.SheetName = SheetName
            Me.List.Add(NewDerivedDataSet)

            ' The node is added under the DerivedDataSets node before GetNodeFromName looks it up
            ' by name. Its parent can then be expanded so the new entry shows in the tree.
            tarpSession.GetNodeFromName("DerivedDataSets").Nodes.Add(SheetName)
            tarpSession.GetNodeFromName(SheetName).Parent.Expand()

        End Sub

        ''' <summary>
        ''' Finds the first entry with the given sheet name and removes both its tree view node and
        ''' its list entry.
        ''' </summary>
        Public Sub Remove(ByVal SheetName As String)
            Dim i As Integer
            Dim index As Integer

            For i = 0 To Me.Count - 1
                If Me.Item(i).SheetName = SheetName Then
                    index = i
                    Exit For
                End If
            Next

            ' If the search finishes without a match, the loop variable ends equal to Count. An
            ' empty collection also takes this branch.
            If i = Me.Count Then
                MsgBox(SheetName & " is not defined as a DerivedDataSet")
            ElseIf index > Me.Count - 1 Or index < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                ' The node is looked up by name before the list entry goes, while the name still
                ' identifies it.
                TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
                Me.List.RemoveAt(index)
            End If
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpDerivedDataSet
            Get
                Return CType(Me.List.Item(index), tarpDerivedDataSet)
            End Get
        End Property
        ''' <summary>
        ''' Searches by sheet name in list order and returns the first match. On a miss it shows a
        ''' message and returns a new tarpDerivedDataSet that is not in the list, so changes made to
        ''' it are not kept in the collection.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpDerivedDataSet
            Get
                Dim i As Integer
                For i = 0 To Count - 1
                    If CType(List.Item(i), tarpDerivedDataSet).SheetName = SheetName Then
                        Return (CType(List.Item(i), tarpDerivedDataSet))
                    End If
                Next
                MsgBox("DerivedDataSet " & SheetName & " not found..")
                Return New tarpDerivedDataSet
            End Get
        End Property

        Partial Public Class tarpDerivedDataSet
            Inherits tarpDataSetCollection.tarpDataSet

            ''' <summary>
            ''' A new derived data set starts with both sources in C&amp;R_OUT format, with
            ''' parameter T and no file.
            ''' </summary>
            Public DerivedType As String = "DataSet (A - B)"
            Public SourceFormatA As String = "C&R_OUT"
            Public SourceFormatB As String = "C&R_OUT"
            Public SourceFileA As String = ""
            Public SourceFileB As String = ""
            Public SourceParameterA As String = "T"
            Public SourceParameterB As String = "T"
            Public SmallDifference As Single = 0.01
            Public TimeIncrement As Single = 120


            ''' <summary>
            ''' Each derived data set holds two data set objects of its own, created along with it
            ''' and private to this class.
            ''' </summary>
            Private DataSetA As New tarpDataSetCollection.tarpDataSet
            Private DataSetB As New tarpDataSetCollection.tarpDataSet

        End Class

    End Class

End Class
End Namespace
