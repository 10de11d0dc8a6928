' Reads a derived data set's settings from a session text stream of "key = value" lines, copies a
' derived data set field by field, and manages a list of min/max data sets keyed by sheet name.
' Adding a min/max data set first checks the name against the other sheet-owning collections. It
' then stores the new data set in the list and adds a matching node under "MinMaxDataSets" in the
' tree view. Removing drops both the tree node and the list entry. Lookup by name reports a miss
' and returns a new data set that is not in the list.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


    Partial Public Class tarpDerivedDataSetCollection
        Inherits System.Collections.CollectionBase


        Partial Public Shadows Class tarpDerivedDataSet
            Inherits tarpSession.tarpDataSetCollection.tarpDataSet

            ''' <summary>
            ''' Fills this data set's properties from successive stream lines until the stream ends
            ''' or a line has no "=". That terminating line is consumed, so the stream is left just
            ''' past it for the caller. Values go through CSng, CInt or CBool, so a value those
            ''' cannot convert throws and leaves earlier fields already set. An unknown key is
            ''' reported but does not stop reading.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)

                ' With no stream, the user is told and no property is touched.
                If IsNothing(SessionTextStream) Then
                    MsgBox("Session Text Stream is not valid.  Exiting")
                    Exit Sub
                End If

                ' The status text is only shown when DebugDataset is set.
                Dim LoadStatus As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Beginning DataSet input from TextStream"
                If DebugDataset Then MsgBox(LoadStatus)

                Dim i As Integer
                Dim TStr0 As String
                Dim TStr1 As String
                Dim TStr2 As String

                ' Stays unallocated unless an "Output Timesteps" mask is read. ReDim Preserve on
                ' an unallocated array simply allocates it.
                Dim TBool() As Boolean

                Do
                    TStr0 = SessionTextStream.ReadLine

                    ' ReadLine gives Nothing at end of stream, and that ends the loop the same way
                    ' a line without "=" does.
                    If IsNothing(TStr0) Then Exit Do
                    If TStr0.IndexOf("=") = -1 Then Exit Do


                    ' For example, "TimeIncrement = 0.5" gives the key "TimeIncrement" and the
                    ' value "0.5", both trimmed.
                    TStr1 = TStr0.Substring(0, TStr0.IndexOf("=")).Trim
                    ' The key runs up to the first "=". A line with nothing after it has no
                    ' value.
                    If TStr0.Substring(TStr0.IndexOf("=") + 1).Trim = "" Then
                        TStr2 = ""
                    Else
                        TStr2 = TStr0.Substring(TStr0.IndexOf("=") + 1).Trim
                    End If

                    ' This runs on every value but the file names, filter text included.
                    If Not TStr1 Like "File?" Then TStr2 = TStr2.Replace("SINDA85", "C&R_OUT")

                    ' An empty value leaves the property at its earlier value. It also keeps an
                    ' empty "Output Timesteps" from reaching Substring(0, 1) below.
                    If TStr2 = "" Then Continue Do

                    Select Case TStr1

                        Case "Type"
                            DerivedType = TStr2
                        Case "FileA"
                            SourceFileA = TStr2
                        Case "FormatA"
                            SourceFormatA = TStr2
                        Case "ParameterA"
                            SourceParameterA = TStr2
                        Case "FileB"
                            SourceFileB = TStr2
                        Case "FormatB"
                            SourceFormatB = TStr2
                        Case "ParameterB"
                            SourceParameterB = TStr2
                        Case "SmallDifference"
                            ' CSng and CInt parse using the current culture's number format.
                            SmallDifference = CSng(TStr2)
                        Case "TimeIncrement"
                            TimeIncrement = CSng(TStr2)


                        Case "SheetName"
                            SheetName = TStr2
                        Case "Convert Time From"
                            ConvertTimeFrom = CInt(TStr2)
                        Case "Convert Param1 From"
                            ConvertParam1From = CInt(TStr2)
                        Case "Convert Param2 From"
                            ConvertParam2From = CInt(TStr2)
                        Case "Convert Time To"
                            ConvertTimeTo = CInt(TStr2)
                        Case "Convert Param1 To"
                            ConvertParam1To = CInt(TStr2)
                        Case "Convert Param2 To"
                            ConvertParam2To = CInt(TStr2)
                        Case "Filter"
                            ' CBool accepts "True", "False" or a numeric string, where zero means
                            ' False.
                            FilterOutput = CBool(TStr2)
                        Case "FilterCriteria"
                            FilterCriteria = TStr2
                        Case "ReferencedNodes"
                            ReferencedNodesOnly = CBool(TStr2)
                        Case "IncludeMin"
                            IncludeMin = CBool(TStr2)
                        Case "IncludeAvg"
                            IncludeAvg = CBool(TStr2)
                        Case "IncludeMax"
                            IncludeMax = CBool(TStr2)
                        Case "IncludeTimeMin"
                            IncludeTimeMin = CBool(TStr2)
                        Case "IncludeTimeMax"
                            IncludeTimeMax = CBool(TStr2)
                        Case "IncludeDelta"
                            IncludeDelta = CBool(TStr2)

                        Case "SS Timestep Index"
                            SSIndex = CInt(TStr2)
                        Case "TR Timestep Start Index"
                            LastCycleStart = CInt(TStr2)
                        Case "TR Timestep End Index"
                            LastCycleEnd = CInt(TStr2)

                        ' Three forms are accepted: "All", an "(output,skip)" pair, or a mask with
                        ' one character per timestep.
                        Case "Output Timesteps"

                            ' "All" outputs every timestep and skips none.
                            If TStr2 = "All" Then


                                TimestepOutputInterval = 1
                                TimestepSkipInterval = 0

                            ElseIf TStr2.Substring(0, 1) = "(" Then
                                ' Assumes the value ends with ")". For "(3,2)" the comma is at 2,
                                ' so the output interval is Substring(1, 1) = "3". The skip
                                ' interval is Substring(3, 5 - 2 - 2) = "2".
                                TimestepOutputInterval = CInt(TStr2.Substring(1, TStr2.IndexOf(",") - 1))
                                TimestepSkipInterval = CInt(TStr2.Substring(TStr2.IndexOf(",") + 1, TStr2.Length - TStr2.IndexOf(",") - 2))

                            Else
                                ' The mask sets the array length, e.g. "TFT" gives {True, False,
                                ' True}. Any character other than "T" counts as False.
                                ReDim Preserve TBool(Len(TStr2) - 1)
                                For i = 0 To Len(TStr2) - 1
                                    TBool(i) = CBool(IIf(TStr2.Substring(i, 1) = "T", True, False))
                                Next
                                OutputTimeStepsBool = TBool
                            End If

                        Case Else
                            ' Reading carries on with the next line after the message.
                            MsgBox("Unknown parameter " & TStr1 & " found.")
                    End Select

                Loop While True

                LoadStatus = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "DataSet created from TextStream"
                If DebugDataset Then MsgBox(LoadStatus)

            End Sub


            ''' <summary>
            ''' Returns a new derived data set carrying this one's settings, A/B sources and derived
            ''' type. The two arrays get fresh storage, so resizing or writing the clone's arrays
            ''' leaves the source's arrays alone. TimeSteps elements are copied by assignment.
            ''' </summary>
            Public Function Clone() As tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet
                Dim TDataSet As New tarpSession.tarpDerivedDataSetCollection.tarpDerivedDataSet
                Dim i As Long
                With TDataSet
                    .SourceFile = Me.SourceFile
                    .SourceFormat = Me.SourceFormat
                    .SourceParameter = Me.SourceParameter
                    .SheetName = Me.SheetName
                    .SmallDifference = Me.SmallDifference
                    .TimeIncrement = Me.TimeIncrement

                    .UseFormulaForConversion = Me.UseFormulaForConversion

                    .ConvertTimeFrom = Me.ConvertTimeFrom
                    .ConvertParam1From = Me.ConvertParam1From
                    .ConvertParam2From = Me.ConvertParam2From
                    .ConvertTimeTo = Me.ConvertTimeTo
                    .ConvertParam1To = Me.ConvertParam1To
                    .ConvertParam2To = Me.ConvertParam2To

                    .ReferencedNodesOnly = Me.ReferencedNodesOnly
                    .FilterOutput = Me.FilterOutput
                    .FilterCriteria = Me.FilterCriteria

                    .IncludeMin = Me.IncludeMin
                    .IncludeMax = Me.IncludeMax
                    .IncludeAvg = Me.IncludeAvg
                    .IncludeTimeMin = Me.IncludeTimeMin
                    .IncludeTimeMax = Me.IncludeTimeMax
                    .IncludeDelta = Me.IncludeDelta

                    .SSIndex = Me.SSIndex
                    .LastCycleStart = Me.LastCycleStart
                    .LastCycleEnd = Me.LastCycleEnd
                    .TimestepOutputInterval = Me.TimestepOutputInterval
                    .TimestepSkipInterval = Me.TimestepSkipInterval

                    ' Both arrays must already be allocated on the source. TimeSteps entries
                    ' past the mask's bound are copied after the loop.
                    ReDim .OutputTimeStepsBool(Me.OutputTimeStepsBool.GetUpperBound(0))
                    ReDim .TimeSteps(Me.TimeSteps.GetUpperBound(0))
                    ' The first loop walks the mask's range and copies TimeSteps entries in step
                    ' while they exist. For a mask bound of 2 and a TimeSteps bound of 4, entries
                    ' 0 to 2 of both arrays are copied here.
                    For i = 0 To Me.OutputTimeStepsBool.GetUpperBound(0)
                        .OutputTimeStepsBool(i) = Me.OutputTimeStepsBool(i)
                        If i <= Me.TimeSteps.GetUpperBound(0) Then .TimeSteps(i) = Me.TimeSteps(i)
                    Next
                    ' Continuing that example, this copies TimeSteps entries 3 and 4. When the
                    ' mask is the longer array, this loop does not run.
                    For i = Me.OutputTimeStepsBool.GetUpperBound(0) + 1 To Me.TimeSteps.GetUpperBound(0)
                        .TimeSteps(i) = Me.TimeSteps(i)
                    Next

                    .SourceFileA = Me.SourceFileA
                    .SourceFileB = Me.SourceFileB
                    .SourceFormatA = Me.SourceFormatA
                    .SourceFormatB = Me.SourceFormatB
                    .SourceParameterA = Me.SourceParameterA
                    .SourceParameterB = Me.SourceParameterB
                    .DerivedType = Me.DerivedType

                End With
                Return TDataSet
            End Function

        End Class

    End Class

    Partial Public Class tarpMinMaxDataSetCollection
        Inherits System.Collections.CollectionBase


        ''' <summary>
        ''' A sheet name already used by a data set, derived data set, min/max data set, plot,
        ''' table, graphical table or radk compare is reported, and nothing is added. Otherwise a
        ''' new min/max data set with that name joins the list and the tree.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)

            Dim i As Integer

            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
                    Exit Sub
                End If
            Next i

            For i = 0 To tarpDerivedDataSets.Count - 1
                If tarpDerivedDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DerivedDataSet")
                    Exit Sub
                End If
            Next i

            For i = 0 To tarpMinMaxDataSets.Count - 1
                If tarpMinMaxDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a MinMaxdDataSet")
                    Exit Sub
                End If
            Next

            For i = 0 To tarpPlots.Count - 1
                If tarpPlots(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Plot")
                    Exit Sub
                End If
            Next i

            For i = 0 To tarpTables.Count - 1
                If tarpTables(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Table")
                    Exit Sub
                End If
            Next i

            For i = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a GraphicalTable")
                    Exit Sub
                End If
            Next i

            For i = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a RadkCompare")
                    Exit Sub
                End If
            Next i

            Dim TMinMaxDataSet As New tarpMinMaxDataSet
            TMinMaxDataSet.SheetName = SheetName
            Me.List.Add(TMinMaxDataSet)

            ' The tree node's text is the sheet name. The following GetNodeFromName call finds
            ' this node by that name, and expanding its parent makes the new entry visible.
            GetNodeFromName("MinMaxDataSets").Nodes.Add(SheetName)
            GetNodeFromName(SheetName).Parent.Expand()

        End Sub

        ''' <summary>
        ''' Finds the first entry with the given sheet name and removes both its tree node and its
        ''' list entry.
        ''' </summary>
        Public Sub Remove(ByVal SheetName As String)

            Dim Index As Integer
            For Index = 0 To Me.Count - 1
                If Me.Item(Index).SheetName = SheetName Then Exit For
            Next

            ' When no entry matches, the For loop runs to completion and leaves Index equal to
            ' Count.
            If Index = Me.Count Then
                MsgBox(SheetName & " is not defined as a MinMaxDataSet")
                Exit Sub
            End If

            If Index > Me.Count - 1 Or Index < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                ' The tree node is found by sheet name, so it is removed before the list entry it
                ' mirrors.
                TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
                Me.List.RemoveAt(Index)
            End If

        End Sub


        ''' <summary>
        ''' Returns the entry at a zero-based position. A position outside the list throws from the
        ''' underlying list.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpMinMaxDataSet
            Get
                Item = Me.List.Item(index)
            End Get
        End Property

        ''' <summary>
        ''' Returns the first entry whose sheet name matches.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpMinMaxDataSet
            Get

                Dim index As Integer
                For index = 0 To Me.Count - 1
                    If CType(Me.List.Item(index), tarpMinMaxDataSet).SheetName = SheetName Then
                        Item = Me.List.Item(index)
                        Exit Property
                    End If
                Next

                MsgBox("MinMaxDataSet " & SheetName & " not found..")
                ' The returned data set is not added to the list, so changes made to it are not
                ' kept in the collection.
                Item = New tarpMinMaxDataSet
            End Get
        End Property


        Partial Public Shadows Class tarpMinMaxDataSet
            Inherits tarpSession.tarpDataSetCollection.tarpDataSet

            ''' <summary>
            ''' Extra settings specific to a min/max data set. StartTime and EndTime start as empty
            ''' strings rather than Nothing.
            ''' </summary>
            Public SourceFiles() As String
            Public ProcessAllTimesteps As Boolean
            Public StartTime As String = ""
            Public EndTime As String = ""
            Public MaxDataSet As tarpSession.tarpDataSetCollection.tarpDataSet
            Public MinDataSet As tarpSession.tarpDataSetCollection.tarpDataSet

            ''' <summary>
            ''' The base constructor runs first, so the format "C&amp;R_OUT" and parameter "T" set
            ''' here replace whatever defaults it assigns.
            ''' </summary>
            Public Sub New()
                MyBase.New()
                MyBase.SourceFormat = "C&R_OUT"
                MyBase.SourceParameter = "T"
            End Sub

        End Class

    End Class

End Class
End Namespace
