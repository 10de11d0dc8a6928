' Reads Radk manipulation settings and Radk comparison settings from a session text stream of
' key=value lines, and writes comparison settings back in the same form. Each reader loops line by
' line, splits each line at its first equals sign, maps the key through a Select Case, and stops
' at the first line without an equals sign; the blank line written after a comparison section is
' what ends that section on reading. Each Action line of a manipulation entry is parsed into four
' parallel arrays that grow by one slot per line and share an index. The comparison collection
' refuses a sheet name already used by any data set, plot, table, graphical table or comparison.
' Each add or remove also adds or removes the matching tree node, and the Clone methods copy
' settings into a new object.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports LicenseShield = SKM.V3.SHIELDCLIENT
Imports System.Collections.ObjectModel
Imports System.Runtime.InteropServices
Imports System.Security.Permissions
Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms
Imports System
Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.Office.Interop
Imports IWshRuntimeLibrary
Imports System.IO.Compression
Imports System.Data.DataRowExtensions
Namespace TARP
Partial Public Class tarpSession
    Inherits System.Windows.Forms.Control

    Partial Public Class tarpRadkManipulationCollection
        Inherits System.Collections.CollectionBase
        Partial Public Class tarpRadkManipulation

            ''' <summary>
            ''' Each Action line read from the session is turned into one of these values by
            ''' matching its leading text, and the value is stored in the Action array.
            ''' </summary>
            Enum RadkManipulationActions As Integer
                RemoveSubmodel = 0
                Delete = 1
                Comment = 2
                ListToFile = 3
                ListToExcel = 4
                Sum = 5
                Renumber = 6
                Scale = 7
                SubstituteNodeNumber = 8
            End Enum

            ''' <summary>
            ''' Reads key=value lines until the stream ends or a line has no equals sign; that line
            ''' has then already been consumed. The key is trimmed, but the value keeps everything
            ''' after the first equals sign untrimmed. Any error, such as a malformed Action line,
            ''' jumps to Err_Renamed, which shows the last line read and ends the read; settings
            ''' assigned before the error remain set.
            ''' </summary>
            Sub ReadFromSession(ByRef SessionTextStream As StreamReaderPlus)
                Const CurrentMethod As String = "tarpRadkManipulation.ReadFromSession"
                Dim Line As String = Nothing
                Dim sParam As String, sValue As String
                On Error GoTo Err_Renamed

                Do
                    Line = SessionTextStream.ReadLine
                    If IsNothing(Line) Then Exit Do
                    If Line.IndexOf("=") = -1 Then Exit Sub

                    sParam = Trim(Line.Substring(0, Line.IndexOf("=")))
                    If Line.Substring(Line.IndexOf("=") + 1) = "" Then
                        sValue = ""
                    Else
                        sValue = Line.Substring(Line.IndexOf("=") + 1)
                    End If
                    ' Any "SINDA85" in a value but a file name is read as "C&R_OUT".
                    If Not sParam Like "*RadkFile" Then sValue = sValue.Replace("SINDA85", "C&R_OUT")
                    Select Case sParam
                        Case "SheetName"
                            SheetName = sValue
                        Case "InputRadkFile"
                            InputRadkFile = sValue
                        Case "OutputRadkFile"
                            OutputRadkFile = sValue
                        Case "CondNoWidth"
                            ' A width that IsNumericPlus rejects falls back to 20, and the three
                            ' widths below follow the same rule; CLng rounds any fractional width
                            ' to a whole number, with halves going to the even neighbour.
                            CondNoWidth = If(IsNumericPlus(sValue), CLng(sValue), 20)
                        Case "NodeIWidth"
                            NodeIWidth = If(IsNumericPlus(sValue), CLng(sValue), 20)
                        Case "NodeJWidth"
                            NodeJWidth = If(IsNumericPlus(sValue), CLng(sValue), 20)
                        Case "CondValWidth"
                            CondValWidth = If(IsNumericPlus(sValue), CLng(sValue), 20)
                        Case "Action"
                            ' Each Action line adds one slot to all four arrays, so index k in
                            ' Action, ToRange, FromRange and Value describes the same action.
                            ' GetUpperBound raises an error on Nothing, so all four arrays must
                            ' already exist; an empty array, whose upper bound is -1, grows to one
                            ' element.
                            ReDim Preserve Action(Action.GetUpperBound(0) + 1)
                            ReDim Preserve ToRange(ToRange.GetUpperBound(0) + 1)
                            ReDim Preserve FromRange(FromRange.GetUpperBound(0) + 1)
                            ReDim Preserve Value(Value.GetUpperBound(0) + 1)
                            ' The prefixes are tried in this order with Like, where the trailing *
                            ' matches the rest of the line. A value that matches none of them sets
                            ' no Action entry, but the range parsing below still runs on it.
                            If sValue Like "COMMENT OUT *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.Comment
                            ElseIf sValue Like "DELETE *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.Delete
                            ElseIf sValue Like "LIST To FILE *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.ListToFile
                                ' Substring(12) drops "LIST To FILE" and Trim removes the space
                                ' that follows. Value becomes the text before " For conductors":
                                ' "out.txt For conductors With ..." gives "out.txt". Without "For
                                ' conductors", IndexOf returns -1, the length becomes -2,
                                ' Substring raises an error, and the read ends in Err_Renamed.
                                sValue = sValue.Substring(12).Trim
                                Value(Action.GetUpperBound(0)) = sValue.Substring(0, sValue.IndexOf("For conductors") - 1).Trim
                            ElseIf sValue Like "LIST To EXCEL *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.ListToExcel
                                ' Substring(13) is one short of the prefix "LIST To EXCEL ", so
                                ' Trim removes the leftover space before the target is cut out.
                                sValue = sValue.Substring(13).Trim
                                Value(Action.GetUpperBound(0)) = sValue.Substring(0, sValue.IndexOf("For conductors") - 1).Trim
                            ElseIf sValue Like "REMOVE SUBMODEL *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.RemoveSubmodel
                            ElseIf sValue Like "RENUMBER STARTING With *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.Renumber
                                ' Substring(22) strips "RENUMBER STARTING With" and leaves the
                                ' starting number first, ready to be cut off before "For
                                ' conductors".
                                sValue = sValue.Substring(22).Trim
                                Value(Action.GetUpperBound(0)) = sValue.Substring(0, sValue.IndexOf("For conductors") - 1).Trim
                            ElseIf sValue Like "SCALE BY *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.Scale
                                ' Example: "SCALE BY 2.5 For conductors With NodeI/J=1 And
                                ' NodeJ/I=2" becomes "2.5 For conductors ..." after the cut. "For
                                ' conductors" is then at index 4, so Substring(0, 3) gives "2.5".
                                sValue = sValue.Substring(8).Trim
                                Value(Action.GetUpperBound(0)) = sValue.Substring(0, sValue.IndexOf("For conductors") - 1).Trim
                            ElseIf sValue Like "SUM *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.Sum
                            ElseIf sValue Like "SUBSTITUTE NODES BASED On *" Then
                                Action(Action.GetUpperBound(0)) = RadkManipulationActions.SubstituteNodeNumber
                                ' Substring(25) strips "SUBSTITUTE NODES BASED On", and the
                                ' remaining text up to "For conductors" becomes Value.
                                sValue = sValue.Substring(25).Trim
                                Value(Action.GetUpperBound(0)) = sValue.Substring(0, sValue.IndexOf("For conductors") - 1).Trim
                            End If
                            ' This runs for every action. "With NodeI/J=1, 5 And NodeJ/I=20-30"
                            ' gives FromRange "1, 5", up to " And NodeJ/I=", and ToRange "20-30",
                            ' all text after "J/I=". Comment, Delete, RemoveSubmodel and Sum
                            ' store no Value, so their Value entry stays Nothing.
                            sValue = sValue.Substring(sValue.IndexOf("I/J") + 4).Trim
                            ' Without " And NodeJ/I=", IndexOf returns -1, Substring raises an
                            ' error, and the whole read ends in Err_Renamed.
                            FromRange(Action.GetUpperBound(0)) = sValue.Substring(0, sValue.IndexOf(" And NodeJ/I=")).Trim
                            sValue = sValue.Substring(sValue.IndexOf("J/I") + 4).Trim
                            ToRange(Action.GetUpperBound(0)) = sValue
                        Case "OutputOnlyConductorData"
                            OutputOnlyConductorData = sValue
                        Case "CommentNodeHeader"
                            CommentNodeHeader = sValue
                        Case "CommentCondHeader"
                            CommentCondHeader = sValue
                        Case Else
                            ' An unknown key only shows a message; reading continues with the next
                            ' line.
                            MsgBox("Unknown parameter " & sParam & " found.")
                    End Select
                Loop
                ' Leaving here keeps the normal path out of the error handler below.
                Exit Sub
Err_Renamed:
                MsgBox("Error occurred In tarpRadkManipulation.ReadFromSession" & vbCrLf & _
                         "Last line read was " & Line & vbCrLf & _
                         Err.Description & vbCrLf & _
                         "Please contact Northwind Support at support@northwind.example")
            End Sub

            ''' <summary>
            ''' Copies every setting into a new object. Each array is copied with Array.Clone, so
            ''' the copy gets its own array and a later ReDim Preserve on one leaves the other's
            ''' length unchanged; an array that is Nothing stays Nothing.
            ''' </summary>
            Function Clone() As tarpRadkManipulationCollection.tarpRadkManipulation
                Clone = New tarpRadkManipulationCollection.tarpRadkManipulation
                With Clone
                    .SheetName = SheetName
                    .InputRadkFile = InputRadkFile
                    .OutputRadkFile = OutputRadkFile
                    .Action = If(Action Is Nothing, Nothing, Action.Clone)
                    .ToRange = If(ToRange Is Nothing, Nothing, ToRange.Clone)
                    .FromRange = If(FromRange Is Nothing, Nothing, FromRange.Clone)
                    .Value = If(Value Is Nothing, Nothing, Value.Clone)
                    .CondNoWidth = CondNoWidth
                    .NodeIWidth = NodeIWidth
                    .NodeJWidth = NodeJWidth
                    .CondValWidth = CondValWidth
                    .OutputOnlyConductorData = OutputOnlyConductorData
                    .CommentCondHeader = CommentCondHeader
                    .CommentNodeHeader = CommentNodeHeader
                End With
            End Function

        End Class

    End Class

    Partial Public Class tarpRadkCompareCollection
        Inherits System.Collections.CollectionBase

        'Collection
        Public Sub Add(ByVal SheetName As String)

            ' Sheet names share one namespace across data sets, plots, tables, graphical tables
            ' and comparisons. The first clash found shows which kind already owns the name, and
            ' nothing is added.
            Dim l As Integer

            For l = 0 To tarpDataSets.Count - 1
                If tarpDataSets(l).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a DataSet")
                    Exit Sub
                End If
            Next

            For l = 0 To tarpPlots.Count - 1
                If tarpPlots(l).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a Plot")
                    Exit Sub
                End If
            Next

            For l = 0 To tarpTables.Count - 1
                If tarpTables(l).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a Table")
                    Exit Sub
                End If
            Next

            For l = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(l).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a GraphicalTable")
                    Exit Sub
                End If
            Next

            For l = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(l).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a RadkCompare")
                    Exit Sub
                End If
            Next

            ' The new comparison is created only after every check passes, with just SheetName
            ' set. A child node with the same text goes under the tree node found for
            ' "RadkCompares".
            Dim RadkCompare As New tarpSession.tarpRadkCompareCollection.tarpRadkCompare
            RadkCompare.SheetName = SheetName
            MyBase.List.Add(RadkCompare)

            tarpSession.GetNodeFromName("RadkCompares").Nodes.Add(SheetName)
            ' The new node is looked up by its sheet name and its parent is expanded, so the added
            ' entry shows in the tree.
            tarpSession.GetNodeFromName(SheetName).Parent.Expand()

        End Sub

        ''' <summary>
        ''' Searches linearly for the first matching sheet name. When none matches, the For loop
        ''' leaves l equal to Count, which is 0 for an empty collection; this is how a missing name
        ''' is detected.
        ''' </summary>
        Public Sub Remove(ByVal SheetName As String)
            Dim l, Index As Integer

            For l = 0 To Count - 1
                If Me.Item(l).SheetName = SheetName Then
                    Index = l
                    Exit For
                End If
            Next
            If l = Count Then
                MsgBox(SheetName & " Is Not defined As a RadkCompare")
                Exit Sub
            End If

            If Index > Me.Count - 1 Or Index < 0 Then System.Windows.Forms.MessageBox.Show("Invalid Index") : Exit Sub

            ' The tree node is removed before the list entry, and both are found by the same sheet
            ' name.
            tarpSession.TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
            MyBase.List.RemoveAt(Index)

        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpSession.tarpRadkCompareCollection.tarpRadkCompare
            Get
                ' MyBase.List raises an error for an index outside 0 to Count-1, and CType then
                ' returns the stored comparison.
                Return CType(MyBase.List(index), tarpSession.tarpRadkCompareCollection.tarpRadkCompare)
            End Get
        End Property

        ''' <summary>
        ''' Returns the first comparison whose SheetName matches. A missing name shows a message and
        ''' returns a new blank comparison that is not added to the collection, so this property
        ''' does not return Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpSession.tarpRadkCompareCollection.tarpRadkCompare
            Get
                Dim l As Integer

                For l = 0 To Count - 1
                    If CType(MyBase.List(l), tarpSession.tarpRadkCompareCollection.tarpRadkCompare).SheetName = SheetName Then
                        Return CType(MyBase.List(l), tarpSession.tarpRadkCompareCollection.tarpRadkCompare)
                    End If
                Next

                MsgBox("RadkCompare " & SheetName & " Not found..")
                Return New tarpSession.tarpRadkCompareCollection.tarpRadkCompare
            End Get
        End Property

        Partial Public Class tarpRadkCompare
            Public SheetName As String                      'SheetName
            Public RadkFilenameA As String                  'RadkFilenameA
            Public RadkFilenameB As String                  'RadkFilenameB

            ''' <summary>
            ''' Writes a [RadkCompare] header, one indented key=value line per setting, and a blank
            ''' line. The blank line has no equals sign, so ReadFromSession stops there. The field
            ''' AllowableDeltaTimesPercentDelta is written under the key
            ''' AllowableDeltaTimePercentDelta, and that is the key the reader matches.
            ''' </summary>
            Sub WriteToSession(ByRef SessionFile As System.IO.StreamWriter)
                Const CurrentMethod As String = "tarpRadkCompare.WriteToSession"
                Dim Msg As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Writing RadkCompare to Session"
                With SessionFile
                    .WriteLine("[RadkCompare]")
                    .WriteLine("  SheetName=" & SheetName)
                    .WriteLine("  RadkFilenameA=" & RadkFilenameA)
                    .WriteLine("  RadkFilenameB=" & RadkFilenameB)
                    .WriteLine("  MinimumRadk=" & MinimumRadk.ToString)
                    .WriteLine("  AllowableDelta=" & AllowableDelta.ToString)
                    .WriteLine("  AllowablePercentDelta=" & AllowablePercentDelta.ToString)
                    .WriteLine("  AllowableDeltaTimePercentDelta=" & AllowableDeltaTimesPercentDelta.ToString)
                    .WriteLine("  SortBy=" & SortBy.ToString)
                    SessionFile.WriteLine("")
                End With
                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "RadkCompare written to Session"
            End Sub

            ''' <summary>
            ''' Unlike the manipulation reader, this one trims the value and leaves its loop with
            ''' Exit Do, so Msg is updated before it returns. Msg is what the error handler reports
            ''' as the last checkpoint reached.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionFile As StreamReaderPlus)
                Const CurrentMethod As String = "tarpRadkCompare.ReadFromSession"
                Dim Msg As String = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "Reading RadkCompare from Session"
                Dim Line As String = Nothing
                Dim sParam, sValue As String
                On Error GoTo Err_Renamed
                Do
                    Line = SessionFile.ReadLine
                    If IsNothing(Line) Then Exit Do
                    If Line.IndexOf("=") = -1 Then Exit Do
                    sParam = Line.Substring(0, Line.IndexOf("=")).Trim
                    If Line.Substring(Line.IndexOf("=") + 1).Trim = "" Then
                        sValue = ""
                    Else
                        sValue = Line.Substring(Line.IndexOf("=") + 1).Trim
                    End If
                    ' In Like, ? matches exactly one character, so only keys such as RadkFilenameA
                    ' and RadkFilenameB keep "SINDA85"; every other value has it replaced with
                    ' "C&R_OUT".
                    If Not sParam Like "RadkFilename?" Then sValue = sValue.Replace("SINDA85", "C&R_OUT")
                    Select Case sParam
                        Case "SheetName"
                            SheetName = sValue
                        Case "RadkFilenameA"
                            RadkFilenameA = sValue
                        Case "RadkFilenameB"
                            RadkFilenameB = sValue
                        Case "MinimumRadk"
                            ' Each numeric tolerance falls back to a fixed default when
                            ' IsNumericPlus rejects its text: 0.00001 here, 0.1 for
                            ' AllowableDelta, and 0.01 for both percent settings.
                            If Not IsNumericPlus(sValue) Then
                                MinimumRadk = 0.00001F
                            Else
                                MinimumRadk = CSng(sValue)
                            End If
                        Case "AllowableDelta"
                            If Not IsNumericPlus(sValue) Then
                                AllowableDelta = 0.1F
                            Else
                                AllowableDelta = CSng(sValue)
                            End If
                        Case "AllowablePercentDelta"
                            If Not IsNumericPlus(sValue) Then
                                AllowablePercentDelta = 0.01F
                            Else
                                AllowablePercentDelta = CSng(sValue)
                            End If
                        Case "AllowableDeltaTimePercentDelta"
                            If Not IsNumericPlus(sValue) Then
                                AllowableDeltaTimesPercentDelta = 0.01F
                            Else
                                AllowableDeltaTimesPercentDelta = CSng(sValue)
                            End If
                        Case "SortBy"
                            If Not IsNumericPlus(sValue) Then
                                SortBy = RadkCompareSortColumn.DeltaTimesPercent
                            Else
                                ' Only "0" or "1" are converted with CByte. Any other text,
                                ' numeric or not, sets DeltaTimesPercent, so SortBy=2 is read as
                                ' DeltaTimesPercent.
                                If sValue.Trim = "1" Or sValue.Trim = "0" Then
                                    SortBy = CByte(sValue)
                                Else
                                    SortBy = RadkCompareSortColumn.DeltaTimesPercent
                                End If
                            End If
                        ' As with manipulations, an unknown key only shows a message, and the loop
                        ' keeps reading.
                        Case Else
                            MsgBox("Unknown parameter " & sParam & " found.")
                    End Select
                Loop
                Msg = Now.ToString("MM/dd/yyyy HH:mm:ss") & ": " & "RadkCompare Read from Session"
                Exit Sub
Err_Renamed:
                ' Reports both the last checkpoint in Msg and the last line read. Fields assigned
                ' before the failure keep their values.
                MsgBox("Error occurred in tarpRadkCompare.ReadFromSession" & vbCrLf & _
                         "Last known checkpoint was " & Msg & vbCrLf & _
                         "Last line read was " & Line & vbCrLf & _
                         Err.Description & vbCrLf & _
                         "Please contact Northwind Support at support@northwind.example")
            End Sub

            ''' <summary>
            ''' Copies the sheet name, both file names, the four tolerances and the sort column into
            ''' a new comparison; the CloneData argument does not change what is copied.
            ''' </summary>
            Function Clone(Optional ByVal CloneData As Boolean = True) As tarpRadkCompareCollection.tarpRadkCompare
                Clone = New tarpRadkCompareCollection.tarpRadkCompare
                With Clone
                    .SheetName = SheetName
                    .RadkFilenameA = RadkFilenameA
                    .RadkFilenameB = RadkFilenameB
                    .AllowableDelta = AllowableDelta
                    .AllowablePercentDelta = AllowablePercentDelta
                    .AllowableDeltaTimesPercentDelta = AllowableDeltaTimesPercentDelta
                    .MinimumRadk = MinimumRadk
                    .SortBy = SortBy
                End With
                Return Clone
            End Function

        End Class

    End Class

End Class
End Namespace
