' Saves and restores a dynamic plot's settings as a block of key=value lines in a session text
' file, and manages the collection of plot sheets together with their tree view nodes.
' WriteToSession writes the title, the sheet name, the label flag and three axis lines. It then
' writes a Series line for each series, followed by that series' Line and Marker lines.
' ReadFromSession reads the same keys back until it meets a line without "=", rebuilding
' SeriesData in the same order. Series are stored from index 1 upward and slot 0 is left empty;
' the constructor, reader, writer, Clone and CopyFrom all keep this layout. The collection's Add
' and Remove keep the list and the tree nodes under "Plots" in step, and Add refuses any sheet
' name already used by another kind of sheet.
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpDynamicPlotCollection
        Inherits CollectionBase

        Partial Public Class tarpDynamicPlot
            Inherits tarpSession.tarpPlotCollection.tarpPlot


            ''' <summary>
            ''' Writes one block: a "[DynamicPlot]" header, then the scalar settings. Each axis line
            ''' holds Minimum,Maximum,Major,Minor,Units, and each series gets a Series line plus
            ''' indented Line and Marker lines. The block ends with a blank line, which matters
            ''' because ReadFromSession stops at the first line that has no "=".
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionFile As System.IO.StreamWriter)
                Dim DebugWrite As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Writing DynamicPlot to Session"
                If DebugPlot Then MsgBox(DebugWrite)

                Dim i As Integer
                With SessionFile
                    .WriteLine("[DynamicPlot]")
                    .WriteLine("  Title=" & Me.Title)
                    .WriteLine("  SheetName=" & Me.SheetName)
                    ' The Byte flag is written as True or False, and the key spelling used here is
                    ' one of the two spellings ReadFromSession accepts.
                    .WriteLine("  UseDescriptionsAsLables=" & (Me.UseDescriptionsAsLabels <> 0).ToString)
                    .WriteLine("  X Axis=" & Me.XAxis.Minimum.ToString & "," & Me.XAxis.Maximum.ToString & "," & _
                                             Me.XAxis.MajorDivision.ToString & "," & Me.XAxis.MinorDivision.ToString & "," & Me.XAxis.Units)
                    .WriteLine("  Y Axis Pri=" & Me.YAxisPrimary.Minimum.ToString & "," & Me.YAxisPrimary.Maximum.ToString & "," & _
                                             Me.YAxisPrimary.MajorDivision.ToString & "," & Me.YAxisPrimary.MinorDivision.ToString & "," & Me.YAxisPrimary.Units)
                    .WriteLine("  Y Axis Sec=" & Me.YAxisSecondary.Minimum.ToString & "," & Me.YAxisSecondary.Maximum.ToString & "," & _
                                             Me.YAxisSecondary.MajorDivision.ToString & "," & Me.YAxisSecondary.MinorDivision.ToString & "," & Me.YAxisSecondary.Units)
                    ' Starts at 1 because slot 0 of SeriesData is kept empty. When only slot 0
                    ' exists, UBound is 0 and no Series lines are written.
                    For i = 1 To UBound(SeriesData, 1)
                        With SeriesData(i)
                            ' Fields are joined with "/". For example, a series on sheet "S1",
                            ' node "12", secondary axis, label "T1", hidden in the legend, becomes
                            ' "Series=S1/12/Sec/T1/Hide". The trailing Show/Hide field lets the
                            ' reader count fields from the end even when the node contains "/".
                            SessionFile.WriteLine("  Series=" & .SourceSheetName & "/" & .NodeNo & "/" & _
                                                  IIf(.PrimaryAxis, "Pri", "Sec") & "/" & .LabelText & "/" & IIf(.DontShowInLegend = 0, "Show", "Hide"))
                            SessionFile.WriteLine("    Line=" & .Color & "," & .Linetype & "," & .Weight)
                            ' The shadow flag is written as Shadow or NoShadow; the reader treats
                            ' any text other than "Shadow" as False.
                            SessionFile.WriteLine("    Marker=" & .MarkerType & "," & .MarkerForeColor & "," & .MarkerBackColor & "," & .MarkerSize.ToString & "," & .MarkerFrequency.ToString & "," & _
                                                                         IIf(.MarkerShadow, "Shadow", "NoShadow"))

                        End With
                    Next
                    SessionFile.WriteLine("")
                End With

                DebugWrite = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Plot written to Session"
                If DebugPlot Then MsgBox(DebugWrite)
            End Sub
            ''' <summary>
            ''' Reads key=value lines until the stream ends or a line without "=" appears, so it
            ''' relies on the blank separator that WriteToSession writes. Any runtime error jumps to
            ''' ERR, which reports the error and returns, leaving in place whatever fields were
            ''' already set.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionFile As tarpSession.StreamReaderPlus)
                On Error GoTo ERR

                Dim DebugRead As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Reading Plot from Session"
                If DebugPlot Then MsgBox(DebugRead)

                Dim src As String, ln As String, prm As String

                'valid plot block. Now read it
                Dim Loc As Integer = 0
                ' Resets the series to the single empty slot 0. Each Series line then grows the
                ' array by one, so the series land at 1..n, as the writer expects.
                ReDim SeriesData(Loc)
                Dim m As Integer, n As Integer
                While True
                    ln = SessionFile.ReadLine
                    If IsNothing(ln) Then Exit While
                    If ln.IndexOf("=") = -1 Then Exit While

                    ' The key is the text before the first "=" and the value is everything after
                    ' it, both trimmed. Any further "=" stays inside the value.
                    prm = ln.Substring(0, ln.IndexOf("=")).Trim
                    If ln.Substring(ln.IndexOf("=") + 1).Trim = "" Then
                        src = ""
                    Else
                        src = ln.Substring(ln.IndexOf("=") + 1).Trim
                    End If
                    ' The substitution applies to every value, not only to sheet names, before the
                    ' value is interpreted.
                    src = src.Replace("SINDA85", "C&R_OUT")

                    Select Case prm
                        Case "Title"
                            Me.Title = src
                        Case "SheetName"
                            Me.SheetName = src
                        Case "UseDescriptionsAsLables", "UseDescriptionsAsLabels" 'note this is misspelled, need to read OK, but write correctly
                            ' Only the exact text "True" sets 1; anything else, including "1",
                            ' gives 0.
                            Me.UseDescriptionsAsLabels = IIf(src = "True", 1, 0)
                        Case "X Axis"
                            ' m receives the number of parsed fields. Fields missing from the end
                            ' leave the axis's current values, so "0,10" sets only Minimum and
                            ' Maximum and keeps the constructor's divisions.
                            Dim vals() As String = Common.ParseString(src, ",", m, True)
                            With Me.XAxis
                                If m > 0 Then .Minimum = CSng(vals(0))
                                If m > 1 Then .Maximum = CSng(vals(1))
                                If m > 2 Then .MajorDivision = CSng(vals(2))
                                If m > 3 Then .MinorDivision = CSng(vals(3))
                                If m > 4 Then .Units = vals(4)
                            End With
                        Case "Y Axis Pri"
                            Dim vals() As String = Common.ParseString(src, ",", m, True)
                            With Me.YAxisPrimary
                                If m > 0 Then .Minimum = CSng(vals(0))
                                If m > 1 Then .Maximum = CSng(vals(1))
                                If m > 2 Then .MajorDivision = CSng(vals(2))
                                If m > 3 Then .MinorDivision = CSng(vals(3))
                                If m > 4 Then .Units = vals(4)
                            End With
                        Case "Y Axis Sec"
                            Dim vals() As String = Common.ParseString(src, ",", m, True)
                            With Me.YAxisSecondary
                                If m > 0 Then .Minimum = CSng(vals(0))
                                If m > 1 Then .Maximum = CSng(vals(1))
                                If m > 2 Then .MajorDivision = CSng(vals(2))
                                If m > 3 Then .MinorDivision = CSng(vals(3))
                                If m > 4 Then .Units = vals(4)
                            End With
                        Case "Series"
                            ' Each Series line starts a new entry. The Line and Marker lines that
                            ' follow apply to this entry through Loc, so they must come after a
                            ' Series line. Before any Series line, Loc is 0, slot 0 is Nothing,
                            ' and the With block fails into ERR.
                            Loc += 1
                            ReDim Preserve Me.SeriesData(Loc)
                            Me.SeriesData(Loc) = New tarpSession.tarpPlotCollection.tarpPlotSeries

                            'If I hid a series by unticking the checkbox, the series line will have an extra field on it listing
                            'how I identified the node in the legend when I hid it (either by node number or by descrition).
                            'read both cases: an extra field for a shown series line, and an extra field for a hidden series line.
                            'Note that this problem will occur for ANY separator characters used to parse the line,
                            'so "/" may be the best one to avoid this issue. If a new separator is added to this line, similar
                            'code will need to be added to correct for any extra fields
                            Dim vals() As String
                            ' A value containing no "/" is read as comma-separated fields.
                            If src.IndexOf("/") = -1 Then
                                vals = Common.ParseString(src, ",", m, True)
                            Else
                                vals = Common.ParseString(src, "/", m, True)
                            End If
                            With SeriesData(Loc)
                                If m > 0 Then .SourceSheetName = vals(0)
                                If m > 1 Then .NodeNo = vals(1)
                                ' Any text other than "Sec", including "Pri", puts the series on
                                ' the primary axis.
                                If m > 2 Then .PrimaryAxis = IIf(vals(2) = "Sec", False, True)
                                If m > 3 Then .LabelText = vals(3)

                                ' With more than four fields, the trailing fields are read from
                                ' the end, and everything between the sheet and the axis field is
                                ' rejoined with "/" to form NodeNo. For example,
                                ' "S1/12/3/Pri/T1/Show" gives m=6, legend shown, label "T1",
                                ' primary axis and node "12/3". "S1/12/3/Sec/T1" has no Show/Hide,
                                ' so it takes the Else branch with m=5: label "T1", secondary
                                ' axis, node "12/3".
                                If m > 4 Then
                                    If src Like "*/Show" Or src Like "*/Hide" Then
                                        .SourceSheetName = vals(0)
                                        .DontShowInLegend = IIf(vals(m - 1) = "Show", 0, 1)
                                        .LabelText = vals(m - 2)
                                        .PrimaryAxis = IIf(vals(m - 3) = "Sec", False, True)
                                        .NodeNo = vals(1)
                                        ' For the standard five-field line "S1/12/Pri/T1/Show", m
                                        ' is 5 and the range 2 To 1 is empty, so NodeNo stays
                                        ' vals(1).
                                        For n = 2 To (m - 4)
                                            .NodeNo = .NodeNo & "/" & vals(n)
                                        Next
                                    Else
                                        .SourceSheetName = vals(0)
                                        .LabelText = vals(m - 1)
                                        .PrimaryAxis = IIf(vals(m - 2) = "Sec", False, True)
                                        .NodeNo = vals(1)
                                        For n = 2 To (m - 3)
                                            .NodeNo = .NodeNo & "/" & vals(n)
                                        Next
                                    End If
                                End If
                                'Note that this legacy code checks if the series properties has m>4 or not and, if not, 
                                'keeps the default values for DontShowInLegend (displayed), and LabelText ("").
                                'This code assumes that this object was initialized with these defaults, which is in the
                                'tarpPlotCollection.tarpPlotSeries class initalization code below
                            End With

                        Case "Line"
                            With Me.SeriesData(Loc)
                                Dim vals() As String = Common.ParseString(src, ",", m, True)
                                ' Color, Linetype and Weight are kept as text names, exactly as
                                ' written.
                                If m > 0 Then .Color = vals(0)
                                If m > 1 Then .Linetype = vals(1)
                                If m > 2 Then .Weight = vals(2)
                                ' Any line type ending in "Density" is replaced with "Solid" after
                                ' the field is read.
                                If .Linetype Like "*Density" Then .Linetype = "Solid"
                                'in 7.0, hatching patterns were added for filled series, however, only the default color is supported
                                'this would allow you to plot two series filled to the axis and colored "Default" and they'd appear
                                'identical. Therefore, I will change them to "Solid" for backward compatibility
                            End With

                        Case "Marker"
                            With Me.SeriesData(Loc)
                                Dim vals() As String = Common.ParseString(src, ",", m, True)
                                If m > 0 Then .MarkerType = vals(0)
                                If m > 1 Then .MarkerForeColor = vals(1)
                                If m > 2 Then .MarkerBackColor = vals(2)
                                ' CByte throws for non-numeric text or values outside 0..255,
                                ' which sends control to ERR.
                                If m > 3 Then .MarkerSize = CByte(vals(3))
                                If m > 4 Then .MarkerFrequency = CByte(vals(4))
                                If m > 5 Then .MarkerShadow = IIf(vals(5) = "Shadow", True, False)
                            End With

                        Case Else
                            ' An unknown key only produces a message; reading continues with the
                            ' next line.
                            MsgBox("Unknown parameter " & prm & " found.")
                    End Select
                End While

                DebugRead = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Plot Read from Session"
                If DebugPlot Then MsgBox(DebugRead)

                Exit Sub
' Shows the last checkpoint text and the last line read. Series and axis values set before the
' failure stay on the plot.
ERR:
                MsgBox("Error occurred in tarpPlot.ReadFromSession" & vbCrLf & _
                        "Last known checkpoint was " & DebugRead & vbCrLf & _
                        "Last line read was " & ln & vbCrLf & _
                        Err.Description & vbCrLf & _
                        "Please contact the support team at support@tool-vendor.example")
            End Sub
            ''' <summary>
            ''' Builds a plot whose SeriesData holds only the empty slot 0, with all three axes
            ''' spanning -100000 to 100000. The X axis uses divisions of 1000 and 200, and both Y
            ''' axes use 5 and 1. Units are left unset.
            ''' </summary>
            Public Sub New()
                MakeXLMnemonics()
                ReDim SeriesData(0)
                If tarpPreference.DebugPlot Then MsgBox("Creating TARP Plot")
                Me.XAxis.Minimum = -100000
                Me.XAxis.Maximum = 100000
                Me.XAxis.MajorDivision = 1000
                Me.XAxis.MinorDivision = 200
                Me.YAxisPrimary.Minimum = -100000
                Me.YAxisPrimary.Maximum = 100000
                Me.YAxisPrimary.MajorDivision = 5
                Me.YAxisPrimary.MinorDivision = 1
                Me.YAxisSecondary.Minimum = -100000
                Me.YAxisSecondary.Maximum = 100000
                Me.YAxisSecondary.MajorDivision = 5
                Me.YAxisSecondary.MinorDivision = 1

                Me.UseDescriptionsAsLabels = 0
                If tarpPreference.DebugPlot Then MsgBox("TARP Plot Created")
            End Sub
        End Class
    End Class
    Partial Public Class tarpPlotCollection
        Inherits CollectionBase


        ''' <summary>
        ''' Refuses a name already used by any dataset, plot, table, graphical table or RadkCompare
        ''' sheet, showing a message and returning with nothing changed. Otherwise it appends a new
        ''' plot and adds a node for it under the "Plots" tree node.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)
            Dim i As Integer
            'A plot has to be unique from any other kind of sheet.
            'Make sure it doesn't exist in any other collection
            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " is already defined as a DataSet")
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

            Dim obj As New tarpPlotCollection.tarpPlot
            obj.SheetName = SheetName

            List.Add(obj)
            GetNodeFromName("Plots").Nodes.Add(SheetName)
            ' Looks up the node just added by its name and expands its parent so the new plot is
            ' visible.
            GetNodeFromName(SheetName).Parent.Expand()


        End Sub
        Public Sub Remove(ByVal SheetName As String)
            Dim sheet As Integer
            Dim i As Integer
            ' Finds the first plot with this exact name; sheet stays 0 until a match is found.
            For i = 0 To Count - 1
                If Item(i).SheetName = SheetName Then sheet = i : Exit For
            Next
            ' If the loop finishes without Exit For, i equals Count, meaning no match. This also
            ' covers an empty collection, where the loop never runs.
            If i = Count Then
                MsgBox(SheetName & " is not defined as a Plot")
            ElseIf sheet > (Count - 1) Or sheet < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                'remove from treeview
                TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
                'remove from collection
                List.RemoveAt(sheet)
            End If
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpPlotCollection.tarpPlot
            Get
                Return CType(List.Item(index), tarpPlotCollection.tarpPlot)
            End Get
        End Property
        ''' <summary>
        ''' Returns the first plot whose SheetName matches exactly. On a miss it shows a message and
        ''' returns a fresh plot that is not in the collection, so callers get an object, but edits
        ''' to it are not kept.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpPlotCollection.tarpPlot
            Get
                Dim i As Integer
                For i = 0 To Count - 1
                    If CType(List.Item(i), tarpPlotCollection.tarpPlot).SheetName = SheetName Then
                        Return CType(List.Item(i), tarpPlotCollection.tarpPlot)
                    End If
                Next
                'if it's not found, throw a msgbox
                MsgBox("Plot " & SheetName & " not found..")
                Return New tarpPlot
            End Get
        End Property

        Public Class tarpAxis
            Public Minimum As Single
            Public Maximum As Single
            Public MajorDivision As Single
            Public MinorDivision As Single
            Public Units As String

            ''' <summary>
            ''' Returns a separate axis carrying the same five values, so later edits to the copy do
            ''' not reach the original.
            ''' </summary>
            Public Function Clone() As tarpPlotCollection.tarpAxis
                Dim tmp As New tarpPlotCollection.tarpAxis
                With tmp
                    .MajorDivision = Me.MajorDivision
                    .MinorDivision = Me.MinorDivision
                    .Minimum = Me.Minimum
                    .Maximum = Me.Maximum
                    .Units = Me.Units
                End With
                Return tmp
            End Function
        End Class
        ''' <summary>
        ''' One plotted series: its source sheet and node, axis choice, legend label and visibility,
        ''' and line and marker appearance. The field defaults are what ReadFromSession keeps when a
        ''' line omits trailing fields.
        ''' </summary>
        Public Class tarpPlotSeries
            Public SourceSheetName As String
            Public NodeNo As String
            Public PrimaryAxis As Boolean
            Public LabelText As String
            Public Color As String = "Default"
            Public Linetype As String = "Solid"
            Public Weight As String = "Thin"
            Public MarkerType As String = "None"
            Public MarkerForeColor As String = "Default"
            Public MarkerBackColor As String = "Default"
            Public MarkerShadow As Boolean = False
            Public MarkerSize As Byte = 3
            Public MarkerFrequency As Byte = 1
            Public ChartLocation As Byte
            ''' <summary>
            ''' 0 means the series is shown in the legend and 1 means it is hidden, matching the
            ''' Show/Hide field in the session file.
            ''' </summary>
            Public DontShowInLegend As Byte = 0
            ''' <summary>
            ''' With the default True, copies the appearance, label, legend flag and ChartLocation,
            ''' but leaves source sheet, node and axis choice at their defaults. False copies those
            ''' three as well.
            ''' </summary>
            Public Function Clone(Optional ByVal CloneOnlyLineAndMarkerProperties As Boolean = True) As tarpPlotCollection.tarpPlotSeries
                Dim tmp As New tarpPlotCollection.tarpPlotSeries
                With tmp
                    If Not CloneOnlyLineAndMarkerProperties Then
                        .SourceSheetName = Me.SourceSheetName
                        .NodeNo = Me.NodeNo
                        .PrimaryAxis = Me.PrimaryAxis
                    End If
                    .Color = Me.Color
                    .Linetype = Me.Linetype
                    .Weight = Me.Weight
                    .MarkerType = Me.MarkerType
                    .MarkerForeColor = Me.MarkerForeColor
                    .MarkerBackColor = Me.MarkerBackColor
                    .MarkerShadow = Me.MarkerShadow
                    .MarkerSize = Me.MarkerSize
                    .MarkerFrequency = Me.MarkerFrequency
                    .ChartLocation = Me.ChartLocation
                    .LabelText = Me.LabelText
                    .DontShowInLegend = Me.DontShowInLegend
                End With
                Return tmp
            End Function
            Public Sub New()
                ' Ensures that series read from Series lines with four or fewer fields get an
                ' empty label rather than Nothing.
                LabelText = ""
            End Sub
        End Class
        Partial Public Class tarpPlot
            Public Title As String
            Public SheetName As String
            Public SeriesData() As tarpPlotCollection.tarpPlotSeries
            Public EventData() As tarpPlotCollection.tarpPlotSeries
            Public UseDescriptionsAsLabels As Byte

            Private xlLineTypes(,) As String
            Private xlColors(,) As String
            Private xlWeights(,) As String
            Private xlSymbols(,) As String


            ''' <summary>
            ''' Copies the title, the axes through tarpAxis.Clone and the label flag, and builds a
            ''' series array of the same size. CloneData is passed inverted to the series Clone, so
            ''' True gives full series copies and False copies only appearance, label and legend
            ''' settings. SheetName and EventData are not copied, and empty slots such as 0 stay
            ''' Nothing.
            ''' </summary>
            Public Function Clone(Optional ByVal CloneData As Boolean = True) As tarpPlot
                Dim tmp As New tarpPlot
                With tmp
                    .Title = Me.Title
                    .XAxis = Me.XAxis.Clone
                    .YAxisPrimary = Me.YAxisPrimary.Clone
                    .YAxisSecondary = Me.YAxisSecondary.Clone
                    .UseDescriptionsAsLabels = Me.UseDescriptionsAsLabels
                    ' Sizing from the source's upper bound keeps each series at the same index,
                    ' including the unused slot 0.
                    ReDim .SeriesData(Me.SeriesData.GetUpperBound(0))
                    Dim i As Integer
                    For i = 0 To Me.SeriesData.GetUpperBound(0)
                        If Not IsNothing(Me.SeriesData(i)) Then
                            .SeriesData(i) = Me.SeriesData(i).Clone(Not CloneData)
                        End If
                    Next
                End With
                Return tmp

            End Function

            ''' <summary>
            ''' Copies the title, label flag, and axis ranges and divisions onto the existing axes,
            ''' whose Units stay as they were. Each series is rebuilt as a new object carrying
            ''' Base's line and marker settings. Source sheet, node and axis choice are copied only
            ''' when CopyData is True. Label, legend flag and ChartLocation come from the new
            ''' series' defaults.
            ''' </summary>
            Public Sub CopyFrom(ByVal Base As tarpPlot, Optional ByVal CopyData As Boolean = False)
                Dim i As Integer
                With Base
                    Me.Title = .Title
                    Me.UseDescriptionsAsLabels = .UseDescriptionsAsLabels
                    Me.XAxis.MajorDivision = .XAxis.MajorDivision
                    Me.XAxis.MinorDivision = .XAxis.MinorDivision
                    Me.XAxis.Maximum = .XAxis.Maximum
                    Me.XAxis.Minimum = .XAxis.Minimum
                    Me.YAxisPrimary.MajorDivision = .YAxisPrimary.MajorDivision
                    Me.YAxisPrimary.MinorDivision = .YAxisPrimary.MinorDivision
                    Me.YAxisPrimary.Maximum = .YAxisPrimary.Maximum
                    Me.YAxisPrimary.Minimum = .YAxisPrimary.Minimum
                    Me.YAxisSecondary.MajorDivision = .YAxisSecondary.MajorDivision
                    Me.YAxisSecondary.MinorDivision = .YAxisSecondary.MinorDivision
                    Me.YAxisSecondary.Maximum = .YAxisSecondary.Maximum
                    Me.YAxisSecondary.Minimum = .YAxisSecondary.Minimum
                    ' Me's series are replaced wholesale by an array the same size as Base's. A
                    ' slot that is Nothing in Base, such as slot 0, stays Nothing here.
                    ReDim Me.SeriesData(.SeriesData.GetUpperBound(0))
                    For i = 0 To .SeriesData.GetUpperBound(0)
                        If Not IsNothing(.SeriesData(i)) Then
                            Me.SeriesData(i) = New tarpPlotSeries
                            Me.SeriesData(i).Color = .SeriesData(i).Color
                            Me.SeriesData(i).Linetype = .SeriesData(i).Linetype
                            Me.SeriesData(i).MarkerBackColor = .SeriesData(i).MarkerBackColor
                            Me.SeriesData(i).MarkerForeColor = .SeriesData(i).MarkerForeColor
                            Me.SeriesData(i).MarkerFrequency = .SeriesData(i).MarkerFrequency
                            Me.SeriesData(i).MarkerShadow = .SeriesData(i).MarkerShadow
                            Me.SeriesData(i).MarkerSize = .SeriesData(i).MarkerSize
                            Me.SeriesData(i).MarkerType = .SeriesData(i).MarkerType
                            If CopyData Then Me.SeriesData(i).NodeNo = .SeriesData(i).NodeNo
                            If CopyData Then Me.SeriesData(i).PrimaryAxis = .SeriesData(i).PrimaryAxis
                            If CopyData Then Me.SeriesData(i).SourceSheetName = .SeriesData(i).SourceSheetName
                            Me.SeriesData(i).Weight = .SeriesData(i).Weight

                        End If
                    Next

                End With
            End Sub


        End Class
    End Class
End Class
End Namespace
