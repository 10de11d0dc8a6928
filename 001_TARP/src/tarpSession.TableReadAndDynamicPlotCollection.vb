' Reads one table's settings from a session text stream and holds them, and keeps a collection of
' dynamic plots that stays matched to nodes in a tree view. tarpTable.ReadFromSession turns
' key=value lines into fields. One shared count fixes how many list items are copied for the
' Parameter, SourceSheet and Conditional keys, so those arrays line up by column. Its constructor
' sets the defaults and builds a color-name table. tarpDynamicPlotCollection.Add refuses a sheet
' name that any other sheet collection already uses, then adds the plot and its tree node. Option
' Strict Off lets the InStr results below act as Booleans.
Option Strict Off
Option Explicit On


Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control


    Partial Public Class tarpTableCollection
        Inherits System.Collections.CollectionBase



        Partial Public Class tarpTable
            ' members
            Public SheetName As String
            ''' <summary>
            ''' ConditionalsAreBold and the five flags after it are all rewritten by a single
            ''' Options line. The constructor starts the first four of them as True and the last two
            ''' as False.
            ''' </summary>
            Public ConditionalsAreBold As Boolean
            Public FormatBorders As Boolean
            Public SheetsOnTop As Boolean
            Public RepeatHeaders As Boolean
            Public GroupSubHeadingsAtLeft As Boolean
            Public UseNodeSheetRowFormat As Boolean
            ''' <summary>
            ''' Set verbatim from a NumericFormat line; the constructor's default is "0.0".
            ''' </summary>
            Public NumericFormat As String

            ' parameters
            Public NodeNos() As String
            ''' <summary>
            ''' Parameters, SourceSheets and the three Conditional arrays are filled from index 1
            ''' and leave slot 0 unset. N items therefore sit in an array whose upper bound is N.
            ''' </summary>
            Public Parameters() As String
            Public SourceSheets() As String
            ''' <summary>
            ''' The Conditional arrays take their size from SourceSheets rather than from their own
            ''' line, giving one entry per source sheet.
            ''' </summary>
            Public Conditional1() As String
            Public Conditional2() As String
            Public Conditional3() As String
            ''' <summary>
            ''' The eight global conditionals default to empty and are set from keys
            ''' GlobalCondition1 to GlobalCondition8, which are spelled without "al".
            ''' </summary>
            Public GlobalConditional1 As String = ""
            Public GlobalConditional2 As String = ""
            Public GlobalConditional3 As String = ""
            Public GlobalConditional4 As String = ""
            Public GlobalConditional5 As String = ""
            Public GlobalConditional6 As String = ""
            Public GlobalConditional7 As String = ""
            Public GlobalConditional8 As String = ""
            ''' <summary>
            ''' Filled with CByte, so a non-numeric value or one outside 0 to 255 raises an error
            ''' that the read's error handler catches.
            ''' </summary>
            Public IgnoreGlobalConditionalForHeaterControl As Byte = 0
            Public IgnoreGlobalConditionalForRedundant As Byte = 0

            ''' <summary>
            ''' Only gates the timestamped progress messages in ReadFromSession; the constructor
            ''' checks tarpPreference.DebugTable instead.
            ''' </summary>
            Public DebugTable As Boolean = False


            ''' <summary>
            ''' Consumes key=value lines until the stream ends or a line has no "=", which closes
            ''' the table block. Each line is matched by key and stored in the fields above. An
            ''' unknown key only raises a message, and reading goes on.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As tarpSession.StreamReaderPlus)
                ' Any runtime error, such as a failed CByte or an index past the end of a parsed
                ' array, jumps to HandleError and ends the read. Fields already set keep their
                ' values.
                On Error GoTo HandleError

                Dim ParameterName As String
                Dim ParameterValue As String
                Dim TableDataBuf As String
                Dim Parameters() As String
                Dim Index As Integer
                Dim i As Integer
                ' Shared by the Parameter, SourceSheet and Conditional keys. Only the first of
                ' these lines to arrive sets it, and every later one copies that many items.
                Dim NumberOfParameters As Integer
                Dim Dbg As String

                ' Dbg is kept even when no message is shown, so that HandleError can report the
                ' last checkpoint reached.
                Dbg = Date.Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Reading Table from Session"
                If DebugTable Then MsgBox(Dbg)


                ' Starting at zero is what makes the first list-type line take the "initialize"
                ' branch in the cases below.
                NumberOfParameters = 0
                Index = 0


                While True
                    TableDataBuf = SessionTextStream.ReadLine
                    If IsNothing(TableDataBuf) Then Exit While
                    ' The line that ends the block is read here and is not stored in any field.
                    If TableDataBuf.IndexOf("=") = -1 Then Exit While

                    ' The name is everything before the first "=" and the value everything after
                    ' it, so a value may itself contain "=".
                    ParameterName = (TableDataBuf.Substring(0, TableDataBuf.IndexOf("=")).Trim)

                    ' A line with nothing after the first "=" gives an empty value.
                    If TableDataBuf.Substring(TableDataBuf.IndexOf("=") + 1).Trim = "" Then
                        ParameterValue = ""
                    Else
                        ParameterValue = (TableDataBuf.Substring(TableDataBuf.IndexOf("=") + 1).Trim)
                    End If

                    ' fix for un-upgraded sessions. 1/8/2008
                    ParameterValue = ParameterValue.Replace("SINDA85", "C&R_OUT")

                    ' Keys must match exactly, including the space in "Conditional 1".
                    Select Case ParameterName
                        Case "SheetName"
                            SheetName = ParameterValue

                        Case "Nodes"
                            If ParameterValue <> "" Then  ' there are nodes listed on this line
                                ' Adds a leading comma when it is missing, so a Nodes value is
                                ' always parsed in the same shape whether or not the saved line
                                ' began with one.
                                If ParameterValue.Substring(0, 1) <> "," Then
                                    ParameterValue = "," & ParameterValue
                                End If
                                ' Index receives the number of parsed items, and that number sizes
                                ' NodeNos below.
                                Parameters = ParseString(ParameterValue, ",", Index, True)

                                ' NodeNos is zero-based, unlike the other lists. A count of 3
                                ' gives NodeNos(0 To 2), while a count of 0 still leaves one empty
                                ' slot.
                                If Index = 0 Then
                                    ReDim NodeNos(0)
                                Else
                                    ReDim NodeNos(Index - 1)
                                End If

                                For i = 0 To Index - 1
                                    NodeNos(i) = Parameters(i)
                                Next
                            End If

                        Case "Parameter"
                            ' The first list line sets NumberOfParameters through the parse call.
                            ' Later lines are parsed into Index instead, yet are still copied
                            ' using NumberOfParameters.
                            If NumberOfParameters = 0 Then
                                ' initialize
                                Parameters = ParseString(ParameterValue, ",", NumberOfParameters, True)

                            Else
                                ' read from next line
                                Parameters = ParseString(ParameterValue, ",", Index, True)
                            End If


                            ' Kill Empty Parameters
                            If Parameters(0).Trim = "" Then
                                ' A blank first item empties the whole list, even when later items
                                ' hold text.
                                NumberOfParameters = 0
                            End If
                            ' For example, "a,b,c" gives a count of 3, so Me.Parameters(0 To 3)
                            ' holds "a", "b" and "c" in slots 1 to 3.
                            ReDim Me.Parameters(NumberOfParameters)
                            For i = 0 To NumberOfParameters - 1
                                Me.Parameters(i + 1) = Parameters(i)
                            Next

                        Case "SourceSheet"
                            ' split at the / if it exists


                            If ParameterValue.IndexOf("/") = -1 Then
                                If NumberOfParameters = 0 Then
                                    ' initialize
                                    Parameters = ParseString(ParameterValue, ",", NumberOfParameters, True)

                                Else
                                    ' read from next line
                                    Parameters = ParseString(ParameterValue, ",", Index, True)
                                End If
                            Else
                                If NumberOfParameters = 0 Then
                                    ' initialize
                                    Parameters = ParseString(ParameterValue, "/", NumberOfParameters, True)

                                Else
                                    ' read from next line
                                    Parameters = ParseString(ParameterValue, "/", Index, True)
                                End If
                            End If

                            ' Kill Empty Parameters
                            If Parameters(0).Trim = "" Then
                                NumberOfParameters = 0
                            End If
                            ' Rebuilt on every SourceSheet line, so the last such line wins.
                            ReDim SourceSheets(NumberOfParameters)
                            For i = 0 To NumberOfParameters - 1
                                SourceSheets(i + 1) = Parameters(i)
                            Next

                        Case "Conditional 1"
                            If NumberOfParameters = 0 Then
                                ' initialize
                                Parameters = ParseString(ParameterValue, ",", NumberOfParameters, True)

                            Else
                                ' read from next line
                                Parameters = ParseString(ParameterValue, ",", Index, True)
                            End If

                            ' Kill Empty Parameters
                            If Parameters(0).Trim = "" And NumberOfParameters = 1 Then
                                ' Here the list is cleared only when it holds exactly one blank
                                ' item; a blank first item among several is kept.
                                NumberOfParameters = 0
                            End If
                            ' This depends on SourceSheet having been read first. Without it,
                            ' SourceSheets keeps its constructor upper bound of 0, Conditional1
                            ' gets a single slot, and the copy loop does not run.
                            ReDim Conditional1(SourceSheets.GetUpperBound(0))

                            ' Copies one item per source sheet. If the line holds fewer items than
                            ' there are sheets, reading Parameters past its end raises an error.
                            For i = 0 To SourceSheets.GetUpperBound(0) - 1
                                Conditional1(i + 1) = Parameters(i)
                            Next

                        Case "Conditional 2"
                            If NumberOfParameters = 0 Then
                                ' initialize
                                Parameters = ParseString(ParameterValue, ",", NumberOfParameters, True)

                            Else
                                ' read from next line
                                Parameters = ParseString(ParameterValue, ",", Index, True)
                            End If

                            ' Kill Empty Parameters
                            If Parameters(0).Trim = "" And NumberOfParameters = 1 Then
                                NumberOfParameters = 0
                            End If
                            ' Follows the same sizing and copy rules as Conditional 1.
                            ReDim Conditional2(SourceSheets.GetUpperBound(0))

                            For i = 0 To SourceSheets.GetUpperBound(0) - 1
                                Conditional2(i + 1) = Parameters(i)
                            Next

                        Case "Conditional 3"
                            If NumberOfParameters = 0 Then
                                ' initialize
                                Parameters = ParseString(ParameterValue, ",", NumberOfParameters, True)

                            Else
                                ' read from next line
                                Parameters = ParseString(ParameterValue, ",", Index, True)
                            End If

                            ' Kill Empty Parameters
                            If Parameters(0).Trim = "" And NumberOfParameters = 1 Then
                                NumberOfParameters = 0
                            End If
                            ' Follows the same sizing and copy rules as Conditional 1.
                            ReDim Conditional3(SourceSheets.GetUpperBound(0))

                            For i = 0 To SourceSheets.GetUpperBound(0) - 1
                                Conditional3(i + 1) = Parameters(i)
                            Next

                        Case "Options"
                            ' Each option is a plain substring test, so any flag name missing from
                            ' the line turns that flag off rather than leaving its earlier value.
                            If (InStr(1, ParameterValue, "BoldConditionals")) Then
                                ConditionalsAreBold = True
                            Else
                                ConditionalsAreBold = False
                            End If
                            If (InStr(1, ParameterValue, "SheetsOnTop")) Then
                                SheetsOnTop = True
                            Else
                                SheetsOnTop = False
                            End If
                            If (InStr(1, ParameterValue, "FormatBorders")) Then
                                FormatBorders = True
                            Else
                                FormatBorders = False
                            End If
                            If (InStr(1, ParameterValue, "RepeatHeaders")) Then
                                RepeatHeaders = True
                            Else
                                RepeatHeaders = False
                            End If
                            If (InStr(1, ParameterValue, "GroupSubHeadingsAtLeft")) Then
                                GroupSubHeadingsAtLeft = True
                            Else
                                GroupSubHeadingsAtLeft = False
                            End If
                            If (InStr(1, ParameterValue, "UseNodeSheetRowFormat")) Then
                                UseNodeSheetRowFormat = True
                            Else
                                UseNodeSheetRowFormat = False
                            End If

                        Case "NumericFormat"
                            NumericFormat = ParameterValue

                        Case "GlobalCondition1"
                            GlobalConditional1 = ParameterValue

                        Case "GlobalCondition2"
                            GlobalConditional2 = ParameterValue

                        Case "GlobalCondition3"
                            GlobalConditional3 = ParameterValue

                        Case "GlobalCondition4"
                            GlobalConditional4 = ParameterValue

                        Case "GlobalCondition5"
                            GlobalConditional5 = ParameterValue

                        Case "GlobalCondition6"
                            GlobalConditional6 = ParameterValue

                        Case "GlobalCondition7"
                            GlobalConditional7 = ParameterValue

                        Case "GlobalCondition8"
                            GlobalConditional8 = ParameterValue
                        Case "IgnoreGlobalConditionForHeaterControl"
                            ' An empty value also fails CByte and ends the read through
                            ' HandleError.
                            IgnoreGlobalConditionalForHeaterControl = CByte(ParameterValue)
                        Case "IgnoreGlobalConditionForRedundant"
                            IgnoreGlobalConditionalForRedundant = CByte(ParameterValue)

                        Case Else
                            ' Reading continues after this message, so one unknown key does not
                            ' stop the rest of the table from loading.
                            MsgBox("Unknown parameter " & ParameterName & " found.")

                    End Select

                End While

                ' Reached only when the loop exits normally; an error goes straight to
                ' HandleError.
                Dbg = Date.Now.ToString("MM/dd/yyyy HH:mm:ss") + ": Table Read from Session"
                If DebugTable Then MsgBox(Dbg)

                Exit Sub

HandleError:
                ' Reports the last checkpoint and the raw line being processed, which locates the
                ' bad line in the session file.
                MsgBox("Error in tarpTable.ReadFromSession." & vbCrLf &
                        "Last known checkpoint was " & Dbg & vbCrLf &
                        "Last line read was " & TableDataBuf & vbCrLf &
                        Err.Description & vbCrLf & "at line number " & Err.Erl & vbCrLf &
                        "Please contact Heatflow Support Group at support@heatflow-support.example")

            End Sub

            ''' <summary>
            ''' Starts as a single empty cell and is replaced in full by MakeXLMnemonics during
            ''' construction.
            ''' </summary>
            Private xlColors(,) As String = New String(0, 0) {}

            ''' <summary>
            ''' Builds 41 rows: column 0 holds a color name and column 1 its numeric code as a
            ''' string. All 41 rows are then passed to QuickSort, so lookups should not rely on the
            ''' order written here.
            ''' </summary>
            Private Sub MakeXLMnemonics()
                ReDim xlColors(40, 1)
                xlColors(0, 0) = "Black" : xlColors(0, 1) = "1"
                xlColors(1, 0) = "White" : xlColors(1, 1) = "2"
                xlColors(2, 0) = "Red" : xlColors(2, 1) = "3"
                xlColors(3, 0) = "Bright Green" : xlColors(3, 1) = "4"
                xlColors(4, 0) = "Blue" : xlColors(4, 1) = "5"
                xlColors(5, 0) = "Yellow" : xlColors(5, 1) = "6"
                xlColors(6, 0) = "Pink" : xlColors(6, 1) = "7"
                xlColors(7, 0) = "Turquoise" : xlColors(7, 1) = "8"
                xlColors(8, 0) = "Dark Red" : xlColors(8, 1) = "9"
                xlColors(9, 0) = "Green" : xlColors(9, 1) = "10"
                xlColors(10, 0) = "Dark Blue" : xlColors(10, 1) = "11"
                xlColors(11, 0) = "Dark Yellow" : xlColors(11, 1) = "12"
                xlColors(12, 0) = "Violet" : xlColors(12, 1) = "13"
                xlColors(13, 0) = "Teal" : xlColors(13, 1) = "14"
                xlColors(14, 0) = "Gray 25" : xlColors(14, 1) = "15"
                xlColors(15, 0) = "Gray 50" : xlColors(15, 1) = "16"
                xlColors(16, 0) = "Sky Blue" : xlColors(16, 1) = "33"
                xlColors(17, 0) = "Light Turquoise" : xlColors(17, 1) = "34"
                xlColors(18, 0) = "Light Green" : xlColors(18, 1) = "35"
                xlColors(19, 0) = "Light Yellow" : xlColors(19, 1) = "36"
                xlColors(20, 0) = "Pale Blue" : xlColors(20, 1) = "37"
                xlColors(21, 0) = "Rose" : xlColors(21, 1) = "38"
                xlColors(22, 0) = "Lavender" : xlColors(22, 1) = "39"
                xlColors(23, 0) = "Tan" : xlColors(23, 1) = "40"
                xlColors(24, 0) = "Light Blue" : xlColors(24, 1) = "41"
                xlColors(25, 0) = "Aqua" : xlColors(25, 1) = "42"
                xlColors(26, 0) = "Lime" : xlColors(26, 1) = "43"
                xlColors(27, 0) = "Gold" : xlColors(27, 1) = "44"
                xlColors(28, 0) = "Light Orange" : xlColors(28, 1) = "45"
                xlColors(29, 0) = "Orange" : xlColors(29, 1) = "46"
                xlColors(30, 0) = "Blue Gray" : xlColors(30, 1) = "47"
                xlColors(31, 0) = "Dark Teal" : xlColors(31, 1) = "49"
                xlColors(32, 0) = "Sea Green" : xlColors(32, 1) = "50"
                xlColors(33, 0) = "Dark Green" : xlColors(33, 1) = "51"
                xlColors(34, 0) = "Olive Green" : xlColors(34, 1) = "52"
                xlColors(35, 0) = "Brown" : xlColors(35, 1) = "53"
                xlColors(36, 0) = "Plum" : xlColors(36, 1) = "54"
                xlColors(37, 0) = "Indigo" : xlColors(37, 1) = "55"
                xlColors(38, 0) = "Gray 80" : xlColors(38, 1) = "56"
                xlColors(39, 0) = "None" : xlColors(39, 1) = "-4142"
                xlColors(40, 0) = "Default" : xlColors(40, 1) = "-4105"
                ' The sort range 0 to 40 must match the ReDim above if rows are added or removed.
                QuickSort(xlColors, 0, 40, True, Common.CompareOptions.LongThenString, Nothing, Nothing, Nothing, Nothing, 0, True, "Unknown")

            End Sub

            ''' <summary>
            ''' Sets the table's default state before any ReadFromSession call. Keys missing from
            ''' the session keep these values.
            ''' </summary>
            Public Sub New()
                If tarpPreference.DebugTable <> 0 Then MsgBox("Creating TARP Tables")
                MakeXLMnemonics()
                ' Giving every list array one slot makes GetUpperBound return 0 rather than
                ' failing on Nothing. Loops over an unread list then simply do not run.
                ReDim NodeNos(0), Parameters(0), SourceSheets(0), Conditional1(0), Conditional2(0), Conditional3(0)
                ConditionalsAreBold = True
                FormatBorders = True
                RepeatHeaders = True
                SheetsOnTop = True
                GroupSubHeadingsAtLeft = False
                UseNodeSheetRowFormat = False
                NumericFormat = "0.0"
                If tarpPreference.DebugTable <> 0 Then MsgBox("TARP Table Created")
            End Sub

        End Class

    End Class

    Partial Public Class tarpDynamicPlotCollection
        Inherits System.Collections.CollectionBase


        ''' <summary>
        ''' A sheet name is refused, with a message, if any data set, plot, table, graphical table,
        ''' Radk compare or dynamic plot already uses it. Only then is the plot added.
        ''' </summary>
        Public Sub Add(ByVal SheetName As String)
            Dim Index As Integer

            ' Each collection is checked in turn and the first match returns at once, so its
            ' message names only the first collection holding the name.
            For Index = 0 To tarpDataSets.Count - 1
                If tarpDataSets(Index).SheetName = SheetName Then
                    MsgBox(SheetName + " is already defined as a DataSet")
                    Return
                End If
            Next

            For Index = 0 To tarpPlots.Count - 1
                If tarpPlots(Index).SheetName = SheetName Then
                    MsgBox(SheetName + " is already defined as a Plot")
                    Return
                End If
            Next

            For Index = 0 To tarpTables.Count - 1
                If tarpTables(Index).SheetName = SheetName Then
                    MsgBox(SheetName + " is already defined as a Table")
                    Return
                End If
            Next
            For Index = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(Index).SheetName = SheetName Then
                    MsgBox(SheetName + " is already defined as a GraphicalTable")
                    Return
                End If
            Next

            For Index = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(Index).SheetName = SheetName Then
                    MsgBox(SheetName + " is already defined as a RadkCompare")
                    Return
                End If
            Next

            ' The name is also checked against this collection's own plots, so the same dynamic
            ' plot is never added twice.
            For Index = 0 To Count - 1
                If Item(Index).SheetName = SheetName Then
                    MsgBox(SheetName + " is already defined as a DynamicPlot")
                    Return
                End If
            Next



            ' add the Dynamic Plot to the collection
            Dim NewSS As New tarpDynamicPlot With {.SheetName = SheetName}
            ' The plot goes into the list before its tree node exists, so the two stay in step
            ' only if the node calls below succeed.
            List.Add(NewSS)


            ' add a node for the Dynamic Plot
            GetNodeFromName("DynamicPlots").Nodes.Add(SheetName)
            ' The node added just above must already exist for this lookup to find it. Expanding
            ' its parent brings the new entry into view.
            GetNodeFromName(SheetName).Parent.Expand()

        End Sub

        Public Sub Remove(ByVal SheetName As String)
            Dim Index As Integer
            Dim SheetIndex As Integer

            ' Exit For leaves Index at the match. A loop that runs to completion leaves Index
            ' equal to Count, and that is the not-found test below.
            For Index = 0 To Count - 1
                If Item(Index).SheetName = SheetName Then SheetIndex = Index : Exit For
            Next
            ' An empty collection also lands here, because Index starts and ends at 0, which
            ' equals Count.
            If Index = Count Then
                MsgBox(SheetName + " is not defined as a Plot")
                Return
            End If

            ' Once the search has succeeded, SheetIndex is always within range.
            If SheetIndex > Count - 1 Or SheetIndex < 0 Then
                MessageBox.Show("Invalid Index")
                Return
            End If
            ' The tree node is removed before the list entry, mirroring the order in Add.
            TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))

            ' remove the Dynamic Plot from the Dynamic Plots collection
            List.RemoveAt(SheetIndex)

        End Sub


        ''' <summary>
        ''' Casts the stored object directly, so an out-of-range index raises the underlying list's
        ''' error.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpDynamicPlot
            Get
                Return CType(List.Item(index), tarpDynamicPlot)
            End Get
        End Property

        ''' <summary>
        ''' Runs a linear search by exact sheet name.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpDynamicPlot
            Get
                Dim Index As Integer

                For Index = 0 To Count - 1
                    If CType(List.Item(Index), tarpDynamicPlot).SheetName = SheetName Then
                        Return CType(List.Item(Index), tarpDynamicPlot)
                    End If
                Next
                MsgBox("Plot " + SheetName + " not found..")
                ' When the name is not found, the caller gets a fresh plot that is not placed in
                ' this collection. Changes to it are therefore not kept.
                Return New tarpDynamicPlot
            End Get
        End Property

        Partial Public Class tarpDynamicPlot
            Inherits tarpPlotCollection.tarpPlot


            ''' <summary>
            ''' Builds an independent plot. The axes are copied through their own Clone, and each
            ''' series slot is cloned at the same index.
            ''' </summary>
            Public Function Clone(Optional ByVal CloneData As Boolean = True) As tarpDynamicPlot

                Dim NewDynamicPlot As New tarpDynamicPlot
                Dim Index As Integer

                With NewDynamicPlot
                    .Title = Title
                    .XAxis = XAxis.Clone
                    .YAxisPrimary = YAxisPrimary.Clone
                    .YAxisSecondary = YAxisSecondary.Clone
                    .UseDescriptionsAsLabels = UseDescriptionsAsLabels
                    ' Keeps the source's upper bound, so series indexes still match between the
                    ' source and the copy.
                    ReDim .SeriesData(SeriesData.GetUpperBound(0))
                    For Index = 0 To SeriesData.GetUpperBound(0)
                        If Not IsNothing(SeriesData(Index)) Then
                            ' Passes the opposite of CloneData: the default True calls the series
                            ' Clone with False. Nothing slots stay Nothing in the copy.
                            .SeriesData(Index) = SeriesData(Index).Clone(Not CloneData)


                        End If
                    Next
                End With
                Return NewDynamicPlot

            End Function

            ''' <summary>
            ''' Copies the title, labels, axis limits and series styling into this plot. Node
            ''' number, axis choice and source sheet are copied only when CopyData is True, which is
            ''' not the default.
            ''' </summary>
            Public Sub CopyFrom(Base As tarpDynamicPlot, Optional ByVal CopyData As Boolean = False)

                Dim Index As Integer


                With Base
                    Title = .Title

                    UseDescriptionsAsLabels = .UseDescriptionsAsLabels


                    ' copy the Axis formatting
                    XAxis.MajorDivision = .XAxis.MajorDivision
                    ' Writes into the existing axis objects, so this plot's XAxis, YAxisPrimary
                    ' and YAxisSecondary must already be set. Only divisions and limits are
                    ' copied.
                    XAxis.MinorDivision = .XAxis.MinorDivision
                    XAxis.Maximum = .XAxis.Maximum
                    XAxis.Minimum = .XAxis.Minimum
                    YAxisPrimary.MajorDivision = .YAxisPrimary.MajorDivision
                    YAxisPrimary.MinorDivision = .YAxisPrimary.MinorDivision
                    YAxisPrimary.Maximum = .YAxisPrimary.Maximum
                    YAxisPrimary.Minimum = .YAxisPrimary.Minimum
                    YAxisSecondary.MajorDivision = .YAxisSecondary.MajorDivision
                    YAxisSecondary.MinorDivision = .YAxisSecondary.MinorDivision
                    YAxisSecondary.Maximum = .YAxisSecondary.Maximum
                    YAxisSecondary.Minimum = .YAxisSecondary.Minimum


                    ' copy the series formatting
                    ReDim SeriesData(.SeriesData.GetUpperBound(0))
                    ' The series array is rebuilt to the source's size, so any series of this plot
                    ' beyond that size are dropped.
                    For Index = 0 To .SeriesData.GetUpperBound(0)
                        If Not IsNothing(.SeriesData(Index)) Then
                            ' Each series is a new object, so later style changes do not reach the
                            ' source plot. Empty source slots stay Nothing.
                            SeriesData(Index) = New tarpPlotCollection.tarpPlotSeries
                            SeriesData(Index).Color = .SeriesData(Index).Color
                            SeriesData(Index).Linetype = .SeriesData(Index).Linetype
                            SeriesData(Index).MarkerBackColor = .SeriesData(Index).MarkerBackColor
                            SeriesData(Index).MarkerForeColor = .SeriesData(Index).MarkerForeColor
                            SeriesData(Index).MarkerFrequency = .SeriesData(Index).MarkerFrequency
                            SeriesData(Index).MarkerShadow = .SeriesData(Index).MarkerShadow
                            SeriesData(Index).MarkerSize = .SeriesData(Index).MarkerSize
                            SeriesData(Index).MarkerType = .SeriesData(Index).MarkerType
                            ' Leaving CopyData False lets a plot take another's look while keeping
                            ' its own data bindings empty.
                            If CopyData Then SeriesData(Index).NodeNo = .SeriesData(Index).NodeNo
                            If CopyData Then SeriesData(Index).PrimaryAxis = .SeriesData(Index).PrimaryAxis
                            If CopyData Then SeriesData(Index).SourceSheetName = .SeriesData(Index).SourceSheetName
                            SeriesData(Index).Weight = .SeriesData(Index).Weight
                        End If
                    Next
                End With
            End Sub

        End Class


    End Class


End Class


End Namespace
