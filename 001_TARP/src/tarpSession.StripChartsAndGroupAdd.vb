' Keeps a session's strip charts and groups in memory, saves and loads strip charts as text
' sections, and mirrors additions and removals in the session tree view. A strip chart holds a
' shared time axis, a chart count and an array of plot series, each assigned to a chart location
' from 1 to 6. The collection's Add rejects a name already used by any other session item, then
' creates the chart and a tree node under "StripCharts". WriteToSession and ReadFromSession are
' paired: the reader expects the key names and value layouts the writer emits, and stops at the
' blank line the writer ends each section with. The group collection's Add builds colon-joined
' full names from the parent chain and limits nesting to five levels.
Option Strict Off
Option Explicit On

Imports TARP
Imports TARP.TARPCommon
Imports System.Math
Imports System.Drawing
Imports System.IO

Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control
#Region "Classes"
    ''' <summary>
    ''' Collection of strip charts keyed in practice by SheetName; Add and Remove keep the list and
    ''' the tree view in step.
    ''' </summary>
    Public Class tarpStripChartCollection
        Inherits CollectionBase
        ''' <summary>
        ''' One strip chart: axis settings, chart count and a 1-based array of series, where slot 0
        ''' is left unused by the constructor and the reader.
        ''' </summary>
        Public Class tarpStripChart
            Inherits Object
            Public Title As String
            Public SheetName As String
            ''' <summary>
            ''' Number of stacked charts; the constructor starts it at 2 and GetNextAvailablePlot
            ''' raises it as series are placed in higher locations.
            ''' </summary>
            Public NoCharts As Byte
            Public XAxis As New tarpPlotCollection.tarpAxis
            ''' <summary>
            ''' Series entries start at index 1; WriteToSession and GetNextAvailablePlot both begin
            ''' their loops at 1.
            ''' </summary>
            Public SeriesData() As tarpPlotCollection.tarpPlotSeries
            Public ShowTimeAxisOnEachChart As Boolean
            ''' <summary>
            ''' Holds 1 for true and 0 for false; WriteToSession turns 1 into "True" and anything
            ''' else into "False".
            ''' </summary>
            Public UseDescriptionsAsLabels As Byte
            Public DebugPlot As Boolean = False
            ''' <summary>
            ''' Returns a new chart with copied title, axis, chart count and series; SheetName,
            ''' UseDescriptionsAsLabels and DebugPlot stay at the new object's defaults. CloneData
            ''' is passed inverted to each series' own Clone.
            ''' </summary>
            Public Function Clone(Optional ByVal CloneData As Boolean = True) As tarpStripChart
                Clone = New tarpStripChart
                Dim I As Integer
                With Clone
                    .Title = Title
                    .XAxis = XAxis.Clone
                    .NoCharts = NoCharts
                    .ShowTimeAxisOnEachChart = ShowTimeAxisOnEachChart
                    ' The clone's array matches the source's upper bound, so Nothing slots such as
                    ' slot 0 stay Nothing at the same indexes.
                    ReDim .SeriesData(SeriesData.GetUpperBound(0))
                    For I = 0 To SeriesData.GetUpperBound(0)
                        If Not IsNothing(SeriesData(I)) Then .SeriesData(I) = SeriesData(I).Clone(Not CloneData)
                    Next I
                End With
            End Function
            ''' <summary>
            ''' Copies layout and styling from Base into this chart, building fresh series objects
            ''' rather than sharing Base's. Data bindings (node, primary axis, source sheet) are
            ''' copied only when CopyData is true; SheetName and series LabelText are never copied.
            ''' </summary>
            Public Sub CopyFrom(ByVal Base As tarpStripChart, Optional ByVal CopyData As Boolean = False)
                Dim I As Integer
                With Base
                    Title = .Title
                    ' Axis fields are assigned one by one into the existing XAxis object, so Units
                    ' and any other axis fields keep this chart's values.
                    XAxis.MajorDivision = .XAxis.MajorDivision
                    XAxis.MinorDivision = .XAxis.MinorDivision
                    XAxis.Maximum = .XAxis.Maximum
                    XAxis.Minimum = .XAxis.Minimum

                    NoCharts = .NoCharts
                    ShowTimeAxisOnEachChart = .ShowTimeAxisOnEachChart

                    ' Any series this chart held before is discarded; the array is resized to
                    ' Base's upper bound.
                    ReDim SeriesData(.SeriesData.GetUpperBound(0))
                    For I = 0 To .SeriesData.GetUpperBound(0)
                        If Not IsNothing(.SeriesData(I)) Then
                            SeriesData(I) = New tarpPlotCollection.tarpPlotSeries
                            SeriesData(I).Color = .SeriesData(I).Color

                            SeriesData(I).Linetype = .SeriesData(I).Linetype
                            SeriesData(I).MarkerBackColor = .SeriesData(I).MarkerBackColor
                            SeriesData(I).MarkerForeColor = .SeriesData(I).MarkerForeColor
                            SeriesData(I).MarkerFrequency = .SeriesData(I).MarkerFrequency
                            SeriesData(I).MarkerShadow = .SeriesData(I).MarkerShadow
                            SeriesData(I).MarkerSize = .SeriesData(I).MarkerSize
                            SeriesData(I).MarkerType = .SeriesData(I).MarkerType

                            ' Without CopyData the new series keeps its constructor defaults for
                            ' these three fields, giving a styled but unbound series.
                            If CopyData Then SeriesData(I).NodeNo = .SeriesData(I).NodeNo
                            If CopyData Then SeriesData(I).PrimaryAxis = .SeriesData(I).PrimaryAxis
                            If CopyData Then SeriesData(I).SourceSheetName = .SeriesData(I).SourceSheetName
                            SeriesData(I).Weight = .SeriesData(I).Weight
                            SeriesData(I).ChartLocation = .SeriesData(I).ChartLocation
                        End If
                    Next I
                End With
            End Sub
            ''' <summary>
            ''' Writes one "[StripChart]" section of indented Name=Value lines, one
            ''' Series/Line/Marker trio per series, then a blank line that ReadFromSession relies on
            ''' to stop.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionFile As System.IO.StreamWriter)

                Dim I As Integer
                Dim Msg As String
                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Writing Plot to Session"
                If DebugPlot Then MsgBox(Msg)
                With SessionFile
                    .WriteLine("[StripChart]")
                    .WriteLine("  Title=" & Title)
                    .WriteLine("  SheetName=" & SheetName)
                    .WriteLine("  NoCharts=" & NoCharts)
                    .WriteLine("  UseDescriptionsAsLabels=" & IIf(UseDescriptionsAsLabels = 1, "True", "False"))
                    ' Axis values are written comma-separated in the order min, max, major, minor,
                    ' units, matching the indexes the reader uses.
                    .WriteLine("  X Axis=" & XAxis.Minimum.ToString & "," & XAxis.Maximum.ToString & "," & XAxis.MajorDivision.ToString & "," & XAxis.MinorDivision.ToString & "," & XAxis.Units)
                    ' Starts at 1 so the unused slot 0 is skipped; every slot from 1 up must hold
                    ' a series or the With block fails on Nothing.
                    For I = 1 To UBound(SeriesData)
                        With SeriesData(I)
                            ' Series fields are slash-separated so a source sheet name containing
                            ' commas survives; the reader still accepts commas when no slash is
                            ' present.
                            SessionFile.WriteLine("  Series=" & .SourceSheetName & "/" & .NodeNo & "/" & .ChartLocation.ToString & "/" & .LabelText)
                            SessionFile.WriteLine("    Line=" & .Color & "," & .Linetype & "," & .Weight)
                            SessionFile.WriteLine("    Marker=" & .MarkerType & "," & .MarkerForeColor & "," & .MarkerBackColor & "," & .MarkerSize.ToString & "," & .MarkerFrequency.ToString & "," & IIf(.MarkerShadow, "Shadow", "NoShadow"))
                        End With
                    Next I
                    ' The blank line has no "=", which ends the reader's loop.
                    .WriteLine("")
                End With
                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Plot written to Session"
                If DebugPlot Then MsgBox(Msg)

            End Sub
            ''' <summary>
            ''' Reads Name=Value lines after a "[StripChart]" header until the stream ends or a line
            ''' without "=" appears; that terminating line is consumed. Line and Marker entries
            ''' apply to the most recent Series entry, so the order Series, Line, Marker must be
            ''' kept.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionFile As StreamReaderPlus)
                Dim Msg As String
                Dim Line As String
                Dim Temp() As String
                Dim Value As String
                Dim Name As String
                Dim Count As Integer
                Dim NoItems As Integer
                ' Any runtime error, such as a bad number conversion, jumps to ErrHandler, which
                ' reports and leaves the chart partly filled with whatever was read so far.
                On Error GoTo ErrHandler
                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": Reading Plot from Session"
                If DebugPlot Then MsgBox(Msg)
                Count = 0
                ' Resets the series array to just the empty slot 0, so series already on this
                ' chart are dropped before reading.
                ReDim SeriesData(Count)
                Do
                    Line = SessionFile.ReadLine()
                    If IsNothing(Line) Then Exit Do
                    ' A blank separator line or the next section header ends this section.
                    If Line.IndexOf("=") = -1 Then Exit Do
                    Name = Line.Substring(0, Line.IndexOf("=")).Trim
                    If Line.Substring(Line.IndexOf("=") + 1).Trim = "" Then
                        Value = ""
                    Else
                        Value = Line.Substring(Line.IndexOf("=") + 1).Trim
                    End If
                    ' The literal text "SINDA85" anywhere in a value is rewritten to "C&R_OUT"
                    ' before the value is used.
                    Value = Value.Replace("SINDA85", "C&R_OUT")
                    Select Case Name
                        Case "Title"
                            Title = Value
                        Case "SheetName"
                            SheetName = Value
                        Case "NoCharts"
                            ' With Option Strict Off the text converts implicitly to Byte; text
                            ' that is not a number from 0 to 255 raises an error caught by
                            ' ErrHandler.
                            NoCharts = Value
                        Case "UseDescriptionsAsLabels"
                            ' Value is "True" or "False" as written by WriteToSession and converts
                            ' to Boolean implicitly, giving 1 or 0.
                            UseDescriptionsAsLabels = IIf(Value, 1, 0)
                        Case "X Axis"
                            Dim Items() As String
                            With XAxis
                                ' Only as many fields as are present are applied; for "0,500" only
                                ' Minimum and Maximum change and the rest keep their current
                                ' values.
                                Items = ParseString(Value, ",", NoItems, True)
                                If NoItems > 0 Then .Minimum = Items(0)
                                If NoItems > 1 Then .Maximum = Items(1)
                                If NoItems > 2 Then .MajorDivision = Items(2)
                                If NoItems > 3 Then .MinorDivision = Items(3)
                                If NoItems > 4 Then .Units = Items(4)
                            End With
                        ' Each Series line grows the array by one, so the first series lands at
                        ' index 1, matching the writer's 1-based loop.
                        Case "Series"
                            Count += 1
                            ReDim Preserve SeriesData(Count)
                            SeriesData(Count) = New tarpPlotCollection.tarpPlotSeries
                            With SeriesData(Count)
                                Dim Items() As String
                                ' Chooses slash or comma as the separator: "Sheet1/12/2/Temp"
                                ' splits on slashes, while "Sheet1,12,2" with no slash splits on
                                ' commas.
                                If Value.IndexOf("/") = -1 Then
                                    Items = ParseString(Value, ",", NoItems, True)
                                Else
                                    Items = ParseString(Value, "/", NoItems, True)
                                End If
                                If NoItems > 0 Then .SourceSheetName = Items(0)
                                If NoItems > 1 Then .NodeNo = Items(1)
                                If NoItems > 2 Then .ChartLocation = Items(2)
                                If NoItems > 3 Then .LabelText = Items(3)
                            End With
                        ' If a Line or Marker entry comes before any Series entry, Count is 0 and
                        ' SeriesData(0) is Nothing, so the access errors into ErrHandler.
                        Case "Line"
                            With SeriesData(Count)
                                Temp = ParseString(Value, ",", NoItems, True)
                                If NoItems > 0 Then .Color = Temp(0)
                                If NoItems > 1 Then .Linetype = Temp(1)
                                If NoItems > 2 Then .Weight = Temp(2)
                            End With
                        Case "Marker"
                            With SeriesData(Count)
                                Temp = ParseString(Value, ",", NoItems, True)
                                If NoItems > 0 Then .MarkerType = Temp(0)
                                If NoItems > 1 Then .MarkerForeColor = Temp(1)
                                If NoItems > 2 Then .MarkerBackColor = Temp(2)
                                If NoItems > 3 Then .MarkerSize = Temp(3)
                                If NoItems > 4 Then .MarkerFrequency = Temp(4)
                                If NoItems > 5 Then .MarkerShadow = IIf(Temp(5) = "Shadow", True, False)
                            End With
                        ' Unrecognised names are reported but do not stop reading; the loop goes
                        ' on with the next line.
                        Case Else
                            MsgBox("Unknown parameter " & Name & " found.")
                    End Select
                Loop
                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": StripChart Read from Session"
                If DebugPlot Then MsgBox(Msg)
                Exit Sub
' Shows the last progress message, the line being processed and the error text, then leaves the
' sub without reading the rest of the section.
ErrHandler:
                MsgBox("Error occurred in tarpPlot.ReadFromSession" &
                        vbCrLf & "Last known checkpoint was " & Msg &
                        vbCrLf & "Last line read was " & Line &
                        vbCrLf & Err.Description &
                        vbCrLf & "Please contact Northwind Analysis Support at support@northwind.example")

            End Sub
            ''' <summary>
            ''' Sets defaults: empty series array with only slot 0, a time axis from -100000 to
            ''' 100000 with divisions 1000 and 200, and two charts.
            ''' </summary>
            Public Sub New()
                'Called everytime a new StripChart Class is created

                If tarpPreference.DebugPlot Then MsgBox("Creating TARP StripChart")
                ReDim SeriesData(0)

                XAxis.Minimum = -100000
                XAxis.Maximum = 100000
                XAxis.MajorDivision = 1000
                XAxis.MinorDivision = 200
                NoCharts = 2
                ShowTimeAxisOnEachChart = False
                If tarpPreference.DebugPlot Then MsgBox("TARP StripChart Created")
            End Sub

            ''' <summary>
            ''' Picks a chart location (1 to 6) for a new series. Each location has three occupancy
            ''' slots: its primary slot (1 to 6) and two overflow slots (7 to 18). The search
            ''' prefers any location with no series, then the lowest location with one series, then
            ''' one with two. NoCharts may be raised to show the chosen location.
            ''' </summary>
            Public Function GetNextAvailablePlot() As Byte
                'Returns the next available chart location

                Dim I As Byte
                Dim NextLocation As Byte
                Dim Positions(6) As Byte
                Dim Selection(18) As Byte

                ' Stops at the first empty slot, so series after a gap are not counted.
                For I = 1 To SeriesData.GetUpperBound(0)
                    If IsNothing(SeriesData(I)) Then Exit For

                    ' Location n marks slot n first, then slot 5+2n, then slot 6+2n; a third or
                    ' later series at the same location marks 6+2n again. Locations outside 1 to 6
                    ' mark nothing.
                    Select Case SeriesData(I).ChartLocation

                        ' Example: series at locations 1, 1 and 2 mark slots 1, 7 and 2.
                        Case 1
                            If Selection(1) = 0 Then
                                Selection(1) = 1
                            ElseIf Selection(7) = 0 Then
                                Selection(7) = 1
                            Else
                                Selection(8) = 1
                            End If
                        Case 2
                            If Selection(2) = 0 Then
                                Selection(2) = 1
                            ElseIf Selection(9) = 0 Then
                                Selection(9) = 1
                            Else
                                Selection(10) = 1
                            End If
                        Case 3
                            If Selection(3) = 0 Then
                                Selection(3) = 1
                            ElseIf Selection(11) = 0 Then
                                Selection(11) = 1
                            Else
                                Selection(12) = 1
                            End If
                        Case 4
                            If Selection(4) = 0 Then
                                Selection(4) = 1
                            ElseIf Selection(13) = 0 Then
                                Selection(13) = 1
                            Else
                                Selection(14) = 1
                            End If
                        Case 5
                            If Selection(5) = 0 Then
                                Selection(5) = 1
                            ElseIf Selection(15) = 0 Then
                                Selection(15) = 1
                            Else
                                Selection(16) = 1
                            End If
                        Case 6
                            If Selection(6) = 0 Then
                                Selection(6) = 1
                            ElseIf Selection(17) = 0 Then
                                Selection(17) = 1
                            Else
                                Selection(18) = 1
                            End If
                        Case Else
                    End Select
                Next I

                ' Scans slots in order, so all primary slots 1 to 6 are checked before any
                ' overflow slot. With slots 1, 7 and 2 marked, slot 3 is the first free one and 3
                ' is returned.
                For I = 1 To 18
                    If Selection(I) = 0 Then
                        Select Case I
                            Case 1, 7, 8
                                GetNextAvailablePlot = 1
                            Case 2, 9, 10
                                GetNextAvailablePlot = 2
                            Case 3, 11, 12
                                ' NoCharts grows by at most one per call; with NoCharts 2 and
                                ' location 3 chosen, it becomes 3.
                                If NoCharts < 3 Then NoCharts += 1
                                GetNextAvailablePlot = 3
                            Case 4, 13, 14
                                If NoCharts < 4 Then NoCharts += 1
                                GetNextAvailablePlot = 4
                            Case 5, 15, 16
                                If NoCharts < 5 Then NoCharts += 1
                                GetNextAvailablePlot = 5
                            Case 6, 17, 18
                                If NoCharts < 6 Then NoCharts += 1
                                GetNextAvailablePlot = 6
                        End Select
                        Exit Function
                    End If
                Next I

                If I = 19 Then

                ElseIf NoCharts = 6 Then
                    For I = 1 To 6
                        If Positions(I) = 1 Then
                            'Single plot in this chart proceed
                        ElseIf Positions(I) = 3 Then
                            'Triple plot skip
                        Else
                            GetNextAvailablePlot = I
                            Exit Function
                        End If
                    Next I
                    If I = 7 Then GetNextAvailablePlot = 1
                Else
                    NoCharts += 1
                    GetNextAvailablePlot = NoCharts
                End If
            End Function
        End Class
        ''' <summary>
        ''' Adds a StripChart to a Session Entry
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)

            ' The new chart gets its defaults from the tarpStripChart constructor; only SheetName
            ' is set here.
            Dim NewStripChart As tarpSession.tarpStripChartCollection.tarpStripChart
            Dim I As Integer


            ' A name already used by a dataset, plot, table, graphical table, RadkCompare or
            ' strip chart is rejected with a message, and nothing is added.
            For I = 0 To tarpDataSets.Count - 1
                ' Name comparisons use "=" on strings, so they follow the file's Option Compare
                ' setting, which is Binary (case-sensitive) when none is given.
                If tarpDataSets.Item(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpPlots.Count - 1
                If tarpPlots.Item(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Plot")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpTables.Count - 1
                If tarpTables.Item(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a Table")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables.Item(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a GraphicalTable")
                    Exit Sub
                End If
            Next I

            For I = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares.Item(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a RadkCompare")
                    Exit Sub
                End If
            Next I

            For I = 0 To Count - 1
                If Item(I).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a StripChart")
                    Exit Sub
                End If
            Next I

            'Add a new tarpStripChart to the collection
            NewStripChart = New tarpSession.tarpStripChartCollection.tarpStripChart
            ' SheetName must be set before adding, because the name-based Item lookup and Remove
            ' both match on it.
            NewStripChart.SheetName = SheetName
            List.Add(NewStripChart)

            'Add a node to the tree
            GetNodeFromName("StripCharts").Nodes.Add(SheetName)
            ' Looks up the node just created by name to expand its parent, so the "StripCharts"
            ' branch opens to show it.
            GetNodeFromName(SheetName).Parent.Expand()

        End Sub

        ''' <summary>
        ''' Removes a StripChart from a Session Entry
        ''' </summary>
        Public Sub Remove(ByVal SheetName As String)
            Dim I As Integer
            Dim Index As Integer

            'Make sure we have a name
            For I = 0 To Count - 1
                ' Only the first chart with a matching name is removed.
                If Item(I).SheetName = SheetName Then
                    Index = I
                    Exit For
                End If
            Next I
            'Do we have a match?
            If I = Count Then
                MsgBox(SheetName & " is not defined as a RadkCompare")
            ElseIf Index > Count - 1 Or Index < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                'Remove the node from the tree first
                TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))

                'Remove the item from the collection
                List.RemoveAt(Index)
            End If

        End Sub

        ''' <summary>
        ''' Returns the chart at a zero-based position; an out-of-range index raises the list's own
        ''' exception.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpStripChart
            Get
                Item = List.Item(index)
            End Get
        End Property
        ''' <summary>
        ''' Linear search by SheetName returning the first match.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpStripChart
            Get
                Dim I As Integer

                For I = 0 To Count - 1
                    If CType(List.Item(I), tarpStripChart).SheetName = SheetName Then
                        Item = List.Item(I)
                        Exit Property
                    End If
                Next I
                'Name does not exist
                MsgBox("StripChart " & SheetName & " not found..")
                ' A missing name yields a new chart that is not in the collection, so changes made
                ' to it are not kept by the session.
                Item = New tarpStripChart
            End Get
        End Property
    End Class
    Partial Public Class tarpGroupCollection
        Inherits CollectionBase
        Public NodesResolved As Boolean

        ''' <summary>
        ''' Adds a group named NewName under ParentGroupName and returns True once it is in the
        ''' list. Level is the parent's level plus one, with "Root" meaning level 1. FullGroupName
        ''' joins the ancestor names with colons from the top down. A parent at level 5 or deeper is
        ''' rejected with a message and False.
        ''' </summary>
        Public Function Add(ByVal NewName As String, Optional ByVal ParentGroupName As String = "Root", Optional ByVal DoNotAddToTree As Boolean = False) As Boolean
            Dim NewGroup As tarpGroupCollection.tarpGroup
            Dim I As Integer

            'Default to false
            Add = False

            'Get the maxim level allowed
            I = 5

            ' The group is built fully before List.Add, so a rejected level leaves the collection
            ' unchanged.
            NewGroup = New tarpGroupCollection.tarpGroup
            NewGroup.GroupName = NewName
            NewGroup.ParentGroup = ParentGroupName
            ' "Root" is matched by name only; it is never looked up with Item, so no group called
            ' "Root" needs to exist.
            If ParentGroupName = "Root" Then
                NewGroup.GroupLevel = 1
                NewGroup.FullGroupName = NewName
            ElseIf Item(ParentGroupName).GroupLevel = 1 Then
                If I <= 1 And I > 0 Then
                    MsgBox("Groups may not be added below the first level.  Change the maximum" & vbCrLf & _
                            "allowable group level under Preferences to greater than one or Auto" & vbCrLf & _
                            "to allow groups to be added below this level")
                    Exit Function
                ElseIf I < 0 And I >= -1 Then
                    I = -2
                End If
                NewGroup.GroupLevel = 2
                NewGroup.FullGroupName = ParentGroupName & ":" & NewName
            ElseIf Item(ParentGroupName).GroupLevel = 2 Then
                If I <= 2 And I > 0 Then
                    MsgBox("Groups may not be added below the second level.  Change the maximum" & vbCrLf & _
                            "allowable group level under Preferences to greater than two or Auto" & vbCrLf & _
                            "to allow groups to be added below this level")
                    Exit Function
                ElseIf I < 0 And I >= -2 Then
                    I = -3
                End If
                NewGroup.GroupLevel = 3
                ' Example: parent "B" at level 2 whose ParentGroup is "A", adding "C", gives level
                ' 3 and FullGroupName "A:B:C".
                NewGroup.FullGroupName = Item(ParentGroupName).ParentGroup & ":" & ParentGroupName & ":" & NewName
            ElseIf Item(ParentGroupName).GroupLevel = 3 Then
                If I <= 3 And I > 0 Then
                    MsgBox("Groups may not be added below the third level.  Change the maximum" & vbCrLf & _
                            "allowable group level under Preferences to greater than three or Auto" & vbCrLf & _
                            "to allow groups to be added below this level")
                    Exit Function
                ElseIf I < 0 And I >= -3 Then
                    I = -4
                End If
                NewGroup.GroupLevel = 4
                ' Walks two ParentGroup links up from the parent to reach the level-1 ancestor;
                ' for A > B > C adding "D" it gives "A:B:C:D".
                NewGroup.FullGroupName = Item(Item(ParentGroupName).ParentGroup).ParentGroup & ":" & Item(ParentGroupName).ParentGroup & ":" & ParentGroupName & ":" & NewName
            ElseIf Item(ParentGroupName).GroupLevel = 4 Then
                If I <= 4 And I > 0 Then
                    MsgBox("Groups may not be added below the fourth level.  Change the maximum" & vbCrLf & _
                            "allowable group level under Preferences to greater than four or Auto" & vbCrLf & _
                            "to allow groups to be added below this level")
                    Exit Function
                ElseIf I < 0 And I >= -4 Then
                    I = -5
                End If
                NewGroup.GroupLevel = 5
                NewGroup.FullGroupName = Item(Item(Item(ParentGroupName).ParentGroup).ParentGroup).ParentGroup & ":" & Item(Item(ParentGroupName).ParentGroup).ParentGroup & ":" & Item(ParentGroupName).ParentGroup & ":" & ParentGroupName & ":" & NewName
            Else
                ' Also covers a parent whose GroupLevel is 0 or anything above 4.
                MsgBox("Groups may not be added below the fifth level.")
                Exit Function
            End If
            ' The group is added to the list before the tree is touched, so Add returns True even
            ' when no tree node is made.
            List.Add(NewGroup)
            Add = True

            'Add to the tree also
            If Not DoNotAddToTree And Not IsNothing(TreeViewControl) Then
                ' Level-1 groups go under the "Groups" tree node; deeper ones go under the node
                ' named after their parent, so the node is found by the short parent name, not the
                ' full name.
                GetNodeFromName(IIf(NewGroup.GroupLevel = 1, "Groups", ParentGroupName)).Nodes.Add(NewName)
                GetNodeFromName(NewName).Parent.Expand()
            End If

        End Function

    End Class
#End Region
End Class
End Namespace
