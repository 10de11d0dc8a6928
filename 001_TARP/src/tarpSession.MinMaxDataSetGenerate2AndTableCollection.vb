' Builds per-file maximum and minimum columns for a min/max data set, and manages the session's
' named tables. GenerateMinMaxData2 walks the upper half of SourceFiles and loads each file into a
' fresh data set. It settles which time steps of that file form the last cycle, then writes the
' file's per-node extremes into column X of MaxDataSet and MinDataSet. The table collection keeps
' sheet names unique across the session's collections and mirrors each add or remove in the tree
' view. A tarpTable can be cloned, copied from another table and written as a "[Table]" section of
' a session text file.
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpMinMaxDataSetCollection
        Inherits System.Collections.CollectionBase

        Partial Public Class tarpMinMaxDataSet
            Inherits tarpSession.tarpDataSetCollection.tarpDataSet

            ''' <summary>
            ''' Fills column X of MaxDataSet and MinDataSet for each file in the upper half of
            ''' SourceFiles and leaves lower columns untouched. Their time step labels, selection
            ''' flags and VaryingData rows must already cover every X and every row up to
            ''' MaxDataSet.NoNodes, because they are written by index here. Any runtime error jumps
            ''' to errhandler. Processing then stops at the failing file, and the columns of earlier
            ''' files stay filled.
            ''' </summary>
            Public Sub GenerateMinMaxData2()

                Dim X, Y, I, Z As Integer
                ' Replaced by a new instance for every file, so no cycle indices or data carry
                ' over from one file to the next.
                Dim MinMaxDataSet As New tarpDataSetCollection.tarpDataSet
                Dim ParentPath As String
                On Error GoTo errhandler

                ' Int floors the halved upper bound. An upper bound of 9 runs X from 5 to 9, and
                ' an upper bound of 10 runs it from 6 to 10.
                For X = Int(SourceFiles.GetUpperBound(0) / 2) + 1 To SourceFiles.GetUpperBound(0)

                    ' A file named SIZES is labelled by its containing folder instead of its own
                    ' name, which keeps several such files apart.
                    If FileIO.FileSystem.GetName(SourceFiles(X)).ToUpper = "SIZES" Then
                        ParentPath = FileIO.FileSystem.GetParentPath(SourceFiles(X))
                        ' Mid starts at the last backslash and keeps it, so a parent path of
                        ' "C:\runs\case1" yields the label "\case1".
                        ParentPath = Mid(ParentPath, InStrRev(ParentPath, "\"))
                        Me.MaxDataSet.TimeSteps(X) = ParentPath
                        MinDataSet.TimeSteps(X) = ParentPath
                        MaxDataSet.OutputTimeSteps(X) = ParentPath
                        MinDataSet.OutputTimeSteps(X) = ParentPath
                    Else
                        Me.MaxDataSet.TimeSteps(X) = FileIO.FileSystem.GetName(SourceFiles(X))
                        MinDataSet.TimeSteps(X) = FileIO.FileSystem.GetName(SourceFiles(X))
                        MaxDataSet.OutputTimeSteps(X) = FileIO.FileSystem.GetName(SourceFiles(X))
                        MinDataSet.OutputTimeSteps(X) = FileIO.FileSystem.GetName(SourceFiles(X))
                    End If

                    MaxDataSet.OutputTimeStepsBool(X) = True
                    MinDataSet.OutputTimeStepsBool(X) = True

                    MinMaxDataSet = New tarpDataSetCollection.tarpDataSet
                    With MinMaxDataSet
                        .SourceFile = SourceFiles(X)
                        .SourceFormat = Me.SourceFormat
                        .SourceParameter = Me.SourceParameter
                        ' Clearing these indices before the load leaves the cycle search below to
                        ' choose them from the file's own time steps.
                        If ProcessAllTimesteps Then
                            .SSIndex = -1
                            .LastCycleStart = -1
                            .LastCycleEnd = -1
                        End If
                        ' The steps that follow read NoTimesteps, TimeSteps and NodeListSorted of
                        ' the loaded file.
                        .GetCSVData(tarpDataSetCollection.tarpDataSet.ValidData.AllData, False, Nothing, Nothing, False, "", Nothing)
                        ' Inside this With block, unqualified names refer to this min/max data
                        ' set, not to the loaded file. When this data set's selection array
                        ' matches its own step count, its selection and cycle bounds are carried
                        ' onto the file.
                        If UBound(OutputTimeStepsBool) + 1 = NoTimesteps Then   ''TRAX-49b: Instead of entire Table, User only selected some timesteps.

                            'Output Time Step Values
                            MinMaxDataSet.LastCycleStart = Me.LastCycleStart
                            MinMaxDataSet.LastCycleEnd = Me.LastCycleEnd
                            MinMaxDataSet.LastCycleStartFiltered = Me.LastCycleStartFiltered
                            MinMaxDataSet.LastCycleEndFiltered = Me.LastCycleEndFiltered
                            For I = NoTimesteps - 1 To 0 Step -1
                                MinMaxDataSet.OutputTimeStepsBool(I) = OutputTimeStepsBool(I)
                            Next I
                            MinMaxDataSet.OutputTimeSteps = OutputTimeSteps
                            MinMaxDataSet.NoOutputTimeSteps = Me.NoOutputTimeSteps

                        End If

                        ' A numeric StartTime overrides any carried selection. Steps are rebuilt
                        ' from the file's numeric time values, keeping those at or after StartTime
                        ' and, when EndTime is given, at or before it. Non-numeric labels are
                        ' never kept.
                        If StartTime.Trim <> "" And IsNumericPlus(StartTime) Then
                            Z = 0
                            .OutputTimeStepsBool = New Boolean(.NoTimesteps - 1) {}
                            .OutputTimeSteps = New String(.NoTimesteps - 1) {}
                            .LastCycleStart = -1
                            .LastCycleEnd = -1

                            ' Example: with time steps "0","10","20","30", StartTime 10 and
                            ' EndTime 20, steps 1 and 2 are kept. This gives LastCycleStart 1,
                            ' LastCycleStartFiltered 0, LastCycleEnd 2, LastCycleEndFiltered 1 and
                            ' output labels "10","20".
                            For I = 0 To .NoTimesteps - 1
                                If IsNumericPlus(.TimeSteps(I)) Then
                                    If CDbl(.TimeSteps(I)) >= CDbl(StartTime) Then
                                        If EndTime.Trim = "" Then
                                            If .LastCycleStart = -1 Then
                                                .LastCycleStart = I
                                                .LastCycleStartFiltered = Z

                                            End If
                                            .LastCycleEnd = I
                                            .LastCycleEndFiltered = Z

                                            .OutputTimeStepsBool(I) = True
                                            .OutputTimeSteps(Z) = .TimeSteps(I)
                                            Z = Z + 1


                                        Else
                                            ' A non-blank EndTime that is not numeric fails this
                                            ' test for every step, so nothing is kept.
                                            If IsNumericPlus(EndTime) AndAlso CDbl(.TimeSteps(I)) <= CDbl(EndTime) Then
                                                If .LastCycleStart = -1 Then
                                                    .LastCycleStart = I
                                                    .LastCycleStartFiltered = Z
                                                End If
                                                .LastCycleEnd = I
                                                .LastCycleEndFiltered = Z
                                                .OutputTimeStepsBool(I) = True
                                                .OutputTimeSteps(Z) = .TimeSteps(I)
                                                Z = Z + 1
                                            Else
                                                .OutputTimeStepsBool(I) = False

                                            End If


                                        End If

                                    End If


                                End If
                            Next I
                            .NoOutputTimeSteps = Z

                            ' Trims the labels to the kept count. With no step in range, Z is 0,
                            ' the array becomes empty and both raw bounds stay -1.
                            ReDim Preserve .OutputTimeSteps(Z - 1)
                        Else

                            ' Without a time filter, the loaded file's own cycle search runs only
                            ' when its selection length differs from this data set's step count.
                            ' Otherwise this data set's output labels are assigned to it.
                            If UBound(.OutputTimeStepsBool) + 1 <> NoTimesteps Then

                                ' Bounds already present on the loaded data set are kept.
                                If .LastCycleStart <> -1 And .LastCycleEnd <> -1 Then
                                    'Time start and time end for last cycle is already set so get out 
                                Else

                                    .SSIndex = -1
                                    .SSIndexFiltered = -1
                                    .LastCycleStart = -1
                                    .LastCycleStartFiltered = -1
                                    .LastCycleEnd = -1
                                    .LastCycleEndFiltered = -1

                                    ' Every step is selected, so raw and filtered indices coincide
                                    ' for the rest of this search.
                                    ReDim .OutputTimeStepsBool(.NoTimesteps - 1)
                                    ReDim .OutputTimeSteps(.NoTimesteps - 1)
                                    For I = .NoTimesteps - 1 To 0 Step -1
                                        .OutputTimeStepsBool(I) = True
                                        .OutputTimeSteps(I) = .TimeSteps(I)
                                    Next I
                                    .NoOutputTimeSteps = .NoTimesteps


                                    ' Scans backwards. The final numeric step ends the cycle, and
                                    ' the start is the first step whose time drops below its
                                    ' predecessor, step 0, or a position set by an "SS" or
                                    ' "INITIAL" label. Trace with "SS","0","5","10": I = 3 sets
                                    ' LastCycleEnd 3, and 5 is not below 0. At I = 1 the
                                    ' predecessor is not numeric, so nothing is set. At I = 0 the
                                    ' "SS" branch sets LastCycleStart 1, LastCycleStartFiltered 1
                                    ' and SSIndex 0.
                                    For I = .NoTimesteps - 1 To 0 Step -1

                                        If .LastCycleEnd = -1 Then
                                            ' Only the final step reaches this test. If it is not
                                            ' numeric, SSIndex points at it, the cycle bounds stay
                                            ' -1 and the scan ends.
                                            If IsNumericPlus(.TimeSteps(I)) Then
                                                .LastCycleEnd = I
                                                .LastCycleEndFiltered = I    'Since converted to NoOutputTimeSteps, Index filtered & Index of .Timesteps match
                                            Else
                                                .LastCycleEnd = -1
                                                .LastCycleStart = -1
                                                .LastCycleEndFiltered = -1
                                                .LastCycleStartFiltered = -1
                                                .SSIndex = I
                                                .SSIndexFiltered = I    'Since converted to NoOutputTimeSteps, Index filtered & Index of .Timesteps match
                                                Exit For
                                            End If
                                        Else
                                            If .LastCycleStart = -1 AndAlso IsNumericPlus(.TimeSteps(I)) Then
                                                If I > 0 AndAlso IsNumericPlus(.TimeSteps(I - 1)) Then
                                                    ' A drop in time marks the cycle start. For
                                                    ' "0","5","10","0","5","10", the 0 at I = 3 follows
                                                    ' 10, so LastCycleStart becomes 3.
                                                    If CSng(.TimeSteps(I)) < CSng(.TimeSteps(I - 1)) Then
                                                        .LastCycleStart = I
                                                        .LastCycleStartFiltered = I
                                                    End If
                                                Else
                                                    ''TRAX-59: For first STEP and pulse input
                                                    If I = 0 And IsNumericPlus(.TimeSteps(I)) Then
                                                        ' Step 0 with no earlier step starts the cycle and
                                                        ' clears any SSIndex.
                                                        .LastCycleStart = I
                                                        .LastCycleStartFiltered = I
                                                        .SSIndex = -1
                                                        .SSIndexFiltered = -1
                                                    End If
                                                End If
                                            Else

                                                ' Labels reach this test once a start is set or when
                                                ' they are not numeric. "SS" ends the scan, records
                                                ' SSIndex and points LastCycleStartFiltered at the
                                                ' first selected step after it, which is I + 1 since
                                                ' every step is selected.
                                                If .TimeSteps(I).ToUpper = "SS" Then
                                                    If .LastCycleStart = -1 And .LastCycleEnd <> -1 Then .LastCycleStart = I + 1
                                                    For Z = I + 1 To .OutputTimeSteps.GetUpperBound(0)
                                                        If .OutputTimeStepsBool(Z) Then
                                                            .LastCycleStartFiltered = Z
                                                            Exit For
                                                        End If
                                                    Next Z
                                                    .SSIndex = I
                                                    .SSIndexFiltered = I
                                                    Exit For
                                                ' "INITIAL" ends the scan like "SS" but leaves
                                                ' SSIndex alone. When the start is still unset, it
                                                ' uses the label's own index as LastCycleStart.
                                                ElseIf .TimeSteps(I).ToUpper = "INITIAL" Then
                                                    If .LastCycleStart = -1 And .LastCycleEnd <> -1 Then .LastCycleStart = I
                                                    For Z = I + 1 To .OutputTimeSteps.GetUpperBound(0)
                                                        If .OutputTimeStepsBool(Z) Then
                                                            .LastCycleStartFiltered = Z
                                                            Exit For
                                                        End If
                                                    Next Z
                                                    Exit For


                                                End If
                                            End If
                                        End If

                                    Next I

                                End If
                                ' When no numeric final step set the filtered end, it defaults to
                                ' the last output step.
                                If Not .LastCycleEndFiltered > -1 Then .LastCycleEndFiltered = .NoOutputTimeSteps - 1
                            Else
                                MinMaxDataSet.OutputTimeSteps = OutputTimeSteps
                            End If

                        End If

                        ' Runs once all index settings above are final; the loop below then reads
                        ' MaxOverLastCycle and MinOverLastCycle.
                        .CalculateMaxMinOverLastCycle(False, Nothing, Nothing)

                        ' Rows of MaxDataSet and MinDataSet follow MaxDataSet.NodeListSorted;
                        ' past the end of this file's node list the name lookup decides.
                        For Y = 0 To MaxDataSet.NoNodes - 1

                            ' OrElse stops before NodeListSorted(Y) is indexed past this file's
                            ' node count.
                            If Y > .NoNodes - 1 OrElse .NodeListSorted(Y) <> MaxDataSet.NodeListSorted(Y) Then

                                ' A node of MaxDataSet that this file lacks gets 1.0E+36 in the
                                ' max column and -1.0E+36 in the min column instead of a value
                                ' from the file.
                                If .GetNodeIndex(MaxDataSet.NodeListSorted(Y)) = -1 Then
                                    MaxDataSet.VaryingData(Y, X) = 1.0E+36F
                                    MinDataSet.VaryingData(Y, X) = -1.0E+36F
                                Else
                                    ' Results are indexed by GetNodeIndex of the name, not by row
                                    ' Y. The min lookup uses MinDataSet's sorted list, so both
                                    ' lists need the same names in the same order for one row to
                                    ' describe one node.
                                    MaxDataSet.VaryingData(Y, X) = .MaxOverLastCycle(.GetNodeIndex(MaxDataSet.NodeListSorted(Y)))
                                    MinDataSet.VaryingData(Y, X) = .MinOverLastCycle(.GetNodeIndex(MinDataSet.NodeListSorted(Y)))
                                End If

                            Else

                                MaxDataSet.VaryingData(Y, X) = .MaxOverLastCycle(.GetNodeIndex(.NodeListSorted(Y)))
                                MinDataSet.VaryingData(Y, X) = .MinOverLastCycle(.GetNodeIndex(.NodeListSorted(Y)))

                            End If
                        Next Y
                    End With

                Next X

                Exit Sub
errhandler:
                ' Shows the error and ends the sub; the remaining files are not processed and the
                ' caller receives no error.
                MsgBox("Error in MinMaxDataSet.GenerateMinMaxData2:" & Err.Description)

            End Sub

        End Class

    End Class

    Partial Public Class tarpTableCollection
        Inherits System.Collections.CollectionBase

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Refuses a sheet name already used by any data set, plot, table, graphical table or
        ''' RadkCompare, reports the first clash and adds nothing. On success, the table enters the
        ''' list before its tree node is added under "Tables" and expanded.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)

            Dim I As Integer
            Dim NewTable As tarpTableCollection.tarpTable

            ' The collections are reached through the tarpSession type itself, so the check covers
            ' the session's shared collections rather than this instance.
            For I = 0 To tarpSession.tarpDataSets.Count - 1
                If tarpSession.tarpDataSets(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpSession.tarpPlots.Count - 1
                If tarpSession.tarpPlots(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Plot")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpSession.tarpTables.Count - 1
                If tarpSession.tarpTables(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Table")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpSession.tarpGraphicalTables.Count - 1
                If tarpSession.tarpGraphicalTables(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a GraphicalTable")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpSession.tarpRadkCompares.Count - 1
                If tarpSession.tarpRadkCompares(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a RadkCompare")
                    Exit Sub
                End If
            Next I

            NewTable = New tarpTableCollection.tarpTable
            NewTable.SheetName = SheetName
            List.Add(NewTable)
            ' GetNodeFromName must find a "Tables" node, and afterwards the new sheet node, whose
            ' parent is expanded.
            tarpSession.GetNodeFromName("Tables").Nodes.Add(SheetName)
            tarpSession.GetNodeFromName(SheetName).Parent.Expand()

        End Sub

        Public Sub Remove(ByVal SheetName As String)

            Dim I As Integer
            Dim Index As Integer

            For I = 0 To Count - 1
                If Me(I).SheetName = SheetName Then
                    Index = I
                    Exit For
                End If
            Next I

            If I = Count Then
                MsgBox(SheetName & " is not defined as a Table")
            ElseIf Index > Count - 1 Or Index < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                ' The tree node is found by sheet name, so that name must still be in the tree at
                ' this point.
                tarpSession.TreeViewControl.Nodes.Remove(tarpSession.GetNodeFromName(SheetName))
                List.RemoveAt(Index)
            End If

        End Sub

        ''' <summary>
        ''' Casts the stored entry back to tarpTable. An index outside 0 to Count - 1 raises the
        ''' list's range error.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpTableCollection.tarpTable
            Get
                Return CType(List(index), tarpTableCollection.tarpTable)
            End Get
        End Property

        ''' <summary>
        ''' Linear search that returns the first table with the name. When none matches, it shows a
        ''' message and returns a new blank table outside the collection, so changes made to that
        ''' table are not kept.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpTableCollection.tarpTable
            Get
                Dim I As Integer
                For I = 0 To Count - 1
                    If CType(List(I), tarpTableCollection.tarpTable).SheetName = SheetName Then
                        Return CType(List(I), tarpTableCollection.tarpTable)
                    End If
                Next I
                MsgBox("Table " & SheetName & " not found..")
                Return New tarpTableCollection.tarpTable
            End Get
        End Property

        Partial Public Class tarpTable

            ''' <summary>
            ''' Returns a table with the same settings and new arrays of the same bounds, so
            ''' assigning elements in the clone leaves the original's arrays unchanged. Each of the
            ''' six arrays must be allocated, because GetUpperBound is called on each one.
            ''' </summary>
            Public Function Clone() As tarpTableCollection.tarpTable
                Dim NewTable As New tarpTableCollection.tarpTable
                Dim I As Integer

                With NewTable
                    .SheetName = SheetName
                    .ConditionalsAreBold = ConditionalsAreBold
                    .FormatBorders = FormatBorders
                    .SheetsOnTop = SheetsOnTop
                    .RepeatHeaders = RepeatHeaders
                    .NumericFormat = NumericFormat
                    .GroupSubHeadingsAtLeft = GroupSubHeadingsAtLeft
                    .UseNodeSheetRowFormat = UseNodeSheetRowFormat

                    ReDim .NodeNos(NodeNos.GetUpperBound(0))
                    For I = 0 To NodeNos.GetUpperBound(0)
                        .NodeNos(I) = NodeNos(I)
                    Next I

                    ReDim .Parameters(Parameters.GetUpperBound(0))
                    For I = 0 To Parameters.GetUpperBound(0)
                        .Parameters(I) = Parameters(I)
                    Next I

                    ReDim .SourceSheets(SourceSheets.GetUpperBound(0))
                    For I = 0 To SourceSheets.GetUpperBound(0)
                        .SourceSheets(I) = SourceSheets(I)
                    Next I

                    ReDim .Conditional1(Conditional1.GetUpperBound(0))
                    For I = 0 To Conditional1.GetUpperBound(0)
                        .Conditional1(I) = Conditional1(I)
                    Next I

                    ReDim .Conditional2(Conditional2.GetUpperBound(0))
                    For I = 0 To Conditional2.GetUpperBound(0)
                        .Conditional2(I) = Conditional2(I)
                    Next I

                    ReDim .Conditional3(Conditional3.GetUpperBound(0))
                    For I = 0 To Conditional3.GetUpperBound(0)
                        .Conditional3(I) = Conditional3(I)
                    Next I

                End With

                Return NewTable

            End Function
            ''' <summary>
            ''' Overwrites this table with Base's settings, including its sheet name, and with new
            ''' copies of Base's arrays. With CopyData False, this table keeps its own NodeNos,
            ''' while parameters, source sheets and conditionals still come from Base.
            ''' </summary>
            Public Sub CopyFrom(ByVal Base As tarpTableCollection.tarpTable, Optional ByVal CopyData As Boolean = True)

                Dim I As Integer

                With Base
                    Me.SheetName = .SheetName
                    Me.ConditionalsAreBold = .ConditionalsAreBold
                    Me.FormatBorders = .FormatBorders
                    Me.SheetsOnTop = .SheetsOnTop
                    Me.RepeatHeaders = .RepeatHeaders
                    Me.NumericFormat = .NumericFormat
                    Me.GroupSubHeadingsAtLeft = .GroupSubHeadingsAtLeft
                    Me.UseNodeSheetRowFormat = .UseNodeSheetRowFormat

                    If CopyData Then
                        ReDim Me.NodeNos(.NodeNos.GetUpperBound(0))
                        For I = 0 To .NodeNos.GetUpperBound(0)
                            Me.NodeNos(I) = .NodeNos(I)
                        Next I
                    End If
                    ReDim Me.Parameters(.Parameters.GetUpperBound(0))
                    For I = 0 To .Parameters.GetUpperBound(0)
                        Me.Parameters(I) = .Parameters(I)
                    Next I

                    ReDim Me.SourceSheets(.SourceSheets.GetUpperBound(0))
                    For I = 0 To .SourceSheets.GetUpperBound(0)
                        Me.SourceSheets(I) = .SourceSheets(I)
                    Next I

                    ReDim Me.Conditional1(.Conditional1.GetUpperBound(0))
                    For I = 0 To .Conditional1.GetUpperBound(0)
                        Me.Conditional1(I) = .Conditional1(I)
                    Next I

                    ReDim Me.Conditional2(.Conditional2.GetUpperBound(0))
                    For I = 0 To .Conditional2.GetUpperBound(0)
                        Me.Conditional2(I) = .Conditional2(I)
                    Next I

                    ReDim Me.Conditional3(.Conditional3.GetUpperBound(0))
                    For I = 0 To .Conditional3.GetUpperBound(0)
                        Me.Conditional3(I) = .Conditional3(I)
                    Next I

                End With

            End Sub

            ''' <summary>
            ''' Writes one "[Table]" section of "key= value" lines ending with a blank line. The
            ''' node and per-sheet lists start at index 1, so element 0 of each array is never
            ''' written.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As System.IO.StreamWriter)

                Dim I As Integer
                Dim CurrentLine As String
                Dim SourceSheetLine As String
                Dim ParameterLine As String
                Dim Condtional1Line As String
                Dim Condtional2Line As String
                Dim Condtional3Line As String
                Dim DebugText As String

                DebugText = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Writing Table to Session"
                ' The progress text appears in a message box only when DebugTable is set.
                If DebugTable Then
                    MsgBox(DebugText)
                End If

                SessionTextStream.WriteLine("[Table]")
                SessionTextStream.WriteLine("  SheetName= " & Me.SheetName)

                CurrentLine = "  Nodes= "
                ' Example: NodeNos holding 10, 20 and 30 at indexes 1 to 3 gives "  Nodes=
                ' 10,20,30". With an upper bound of 0, the line holds only the key.
                For I = 1 To UBound(NodeNos)
                    If I = 1 Then
                        CurrentLine &= NodeNos(I)
                    Else
                        CurrentLine = CurrentLine & "," & NodeNos(I)
                    End If
                Next I
                SessionTextStream.WriteLine(CurrentLine)


                SourceSheetLine = "  SourceSheet= "
                ParameterLine = "  Parameter= "
                Condtional1Line = "  Conditional 1= "
                Condtional2Line = "  Conditional 2= "
                Condtional3Line = "  Conditional 3= "
                ' SourceSheets sets the count for all five lists, so Parameters and the three
                ' conditional arrays need at least as many entries. Sheets are joined with "/" and
                ' the others with ",".
                For I = 1 To UBound(SourceSheets)
                    If I = 1 Then
                        SourceSheetLine = SourceSheetLine & SourceSheets(I)
                        ParameterLine = ParameterLine & Parameters(I)
                        Condtional1Line = Condtional1Line & Conditional1(I)
                        Condtional2Line = Condtional2Line & Conditional2(I)
                        Condtional3Line = Condtional3Line & Conditional3(I)
                    Else
                        SourceSheetLine = SourceSheetLine & "/" & SourceSheets(I)
                        ParameterLine = ParameterLine & "," & Parameters(I)
                        Condtional1Line = Condtional1Line & "," & Conditional1(I)
                        Condtional2Line = Condtional2Line & "," & Conditional2(I)
                        Condtional3Line = Condtional3Line & "," & Conditional3(I)
                    End If
                Next I
                SessionTextStream.WriteLine(SourceSheetLine)
                SessionTextStream.WriteLine(ParameterLine)
                SessionTextStream.WriteLine(Condtional1Line)
                SessionTextStream.WriteLine(Condtional2Line)
                SessionTextStream.WriteLine(Condtional3Line)

                SessionTextStream.WriteLine("  GlobalCondition1=" & GlobalConditional1)
                SessionTextStream.WriteLine("  GlobalCondition2=" & GlobalConditional2)
                SessionTextStream.WriteLine("  GlobalCondition3=" & GlobalConditional3)
                SessionTextStream.WriteLine("  GlobalCondition4=" & GlobalConditional4)
                SessionTextStream.WriteLine("  GlobalCondition5=" & GlobalConditional5)
                SessionTextStream.WriteLine("  GlobalCondition6=" & GlobalConditional6)
                SessionTextStream.WriteLine("  GlobalCondition7=" & GlobalConditional7)
                SessionTextStream.WriteLine("  GlobalCondition8=" & GlobalConditional8)
                SessionTextStream.WriteLine("  IgnoreGlobalConditionForHeaterControl=" & IgnoreGlobalConditionalForHeaterControl.ToString())
                SessionTextStream.WriteLine("  IgnoreGlobalConditionForRedundant=" & IgnoreGlobalConditionalForRedundant.ToString())

                CurrentLine = "  Options= "


                ' Each set option adds its keyword and a comma, in this fixed order.
                CurrentLine &= IIf(ConditionalsAreBold, "BoldConditionals,", "")
                CurrentLine &= IIf(SheetsOnTop, "SheetsOnTop,", "")
                CurrentLine &= IIf(FormatBorders, "FormatBorders,", "")
                CurrentLine &= IIf(RepeatHeaders, "RepeatHeaders,", "")
                CurrentLine &= IIf(GroupSubHeadingsAtLeft, "GroupSubHeadingsAtLeft,", "")
                CurrentLine &= IIf(UseNodeSheetRowFormat, "UseNodeSheetRowFormat,", "")

                ' Drops the trailing comma. With bold conditionals and repeat headers set, the
                ' line becomes "  Options= BoldConditionals,RepeatHeaders"; with no option set, it
                ' stays "  Options= ".
                If CurrentLine Like "*," Then
                    CurrentLine = Mid(CurrentLine, 1, Len(CurrentLine) - 1)
                End If

                SessionTextStream.WriteLine(CurrentLine)

                SessionTextStream.WriteLine("  NumericFormat=" & NumericFormat)

                SessionTextStream.WriteLine("")
                DebugText = Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Table written to Session"
                If DebugTable Then
                    MsgBox(DebugText)
                End If
            End Sub

        End Class

    End Class

End Class
End Namespace
