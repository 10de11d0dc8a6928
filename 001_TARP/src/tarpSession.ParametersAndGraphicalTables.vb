' Keeps two named collections inside the session, one of parameters and one of graphical tables,
' and writes their members to a plain-text session file as sections of "key=value" lines closed by
' a blank line. Adding or removing an entry also changes the session tree view, so the list and
' the tree are kept in step: a name is found by linear scan, the matching tree node is found by
' its text and removed, and then the list entry goes. Parameters can be made in bulk as one Max
' and one Min entry per group, and a parameter reads its own fields back from a session stream
' until it meets a line without "=". Array fields in both item types are used from index 1, with
' slot 0 left empty.
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.Compatibility
Imports System.IO

Namespace TARP
Partial Public Class tarpSession
    Inherits Control

#Region " tarpParameters "
    Partial Public Class tarpParameterCollection
        Inherits CollectionBase

        ''' <summary>
        ''' Finds the index by linear scan. When no name matches, the loop ends with WhichParameter
        ''' equal to Count, which is how the not-found case is detected below. Only the first match
        ''' is removed.
        ''' </summary>
        Public Sub Remove(ParameterName As String)
            Dim WhichParameter As Integer
            For WhichParameter = 0 To Count - 1
                If Item(WhichParameter).ParameterName = ParameterName Then
                    Exit For
                End If
            Next

            If WhichParameter = Count Then
                MsgBox(ParameterName & " Is Not defined As a Parameter")
            Else
                ' Rebuilds the tree node's text from the name plus a short type tag. For example,
                ' "Flow" of type MaxGroup gives "Flow (MaxGrp)". A type outside the five listed
                ' leaves the text as "Flow (", with no closing tag.
                Dim sNode As String
                sNode = ParameterName
                sNode = sNode & " ("
                If tarpSession.tarpParameters(ParameterName).ParameterType = tarpSession.ParameterTypes.Difference Then
                    sNode = sNode & "Dif)"
                ElseIf tarpSession.tarpParameters(ParameterName).ParameterType = tarpSession.ParameterTypes.MaxGroup Then
                    sNode = sNode & "MaxGrp)"
                ElseIf tarpSession.tarpParameters(ParameterName).ParameterType = tarpSession.ParameterTypes.MinGroup Then
                    sNode = sNode & "MinGrp)"
                ElseIf tarpSession.tarpParameters(ParameterName).ParameterType = tarpSession.ParameterTypes.MaxNodes Then
                    sNode = sNode & "MaxNds)"
                ElseIf tarpSession.tarpParameters(ParameterName).ParameterType = tarpSession.ParameterTypes.MinNodes Then
                    sNode = sNode & "MinNds)"
                End If
                If WhichParameter > (Count - 1) Or WhichParameter < 0 Then
                    MessageBox.Show("Invalid Index")
                Else
                    ' The tree node, when the tree has a Parameters node, is removed before the
                    ' list entry.
                    If tarpSession.NameExists("Parameters") Then
                        tarpSession.TreeViewControl.Nodes.Remove(tarpSession.GetNodeFromName(sNode))
                    End If
                    List.RemoveAt(WhichParameter)
                End If
            End If
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpParameter
            Get
                Return DirectCast(List(index), tarpParameter)
            End Get
        End Property

        ''' <summary>
        ''' Returns the first parameter whose name matches. When none matches, it shows a message
        ''' and returns a new, empty tarpParameter that isn't in the list, so changes made to that
        ''' object are not kept.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal ParameterName As String) As tarpParameter
            Get
                Dim i As Integer
                For i = 0 To (Count - 1)
                    If DirectCast(List(i), tarpParameter).ParameterName = ParameterName Then
                        Return DirectCast(List(i), tarpParameter)
                    End If
                Next
                MsgBox("Parameter " & ParameterName & " Not found..")
                Return New tarpParameter
            End Get
        End Property

        ''' <summary>
        ''' Builds a Max and a Min parameter for each group, using the session's tarpGroups when no
        ''' collection is passed. If any MaxGroup or MinGroup parameter already exists, the user is
        ''' asked once whether to delete them all first. On No they stay, and Add is still called
        ''' for every group.
        ''' </summary>
        Public Sub MakeMaxMinParameters(Optional Groups As tarpGroupCollection = Nothing, Optional DoNotAddToTree As Boolean = False)
            If IsNothing(Groups) Then Groups = tarpGroups

            If (Me.Count <> 0) Then
                Dim i As Integer
                ' Scans from the end and exits after the first MaxGroup/MinGroup match, so the
                ' question is asked at most once, whatever the answer.
                For i = Me.Count - 1 To 0 Step -1
                    If Me(i).ParameterType = tarpSession.ParameterTypes.MaxGroup Or Me(i).ParameterType = tarpSession.ParameterTypes.MinGroup Then
                        If MsgBox("Do you wish To delete all existing MaxGroup/MinGroup Parameters first?", MsgBoxStyle.YesNo, "Delete Parameters?") = MsgBoxResult.Yes Then
                            Dim j As Integer
                            ' Deleting from the highest index down keeps the indices still to
                            ' visit valid after each removal shifts the later items.
                            For j = Me.Count - 1 To 0 Step -1
                                If Me(j).ParameterType = tarpSession.ParameterTypes.MaxGroup Or Me(j).ParameterType = tarpSession.ParameterTypes.MinGroup Then
                                    Me.Remove(Me(j).ParameterName)
                                End If
                            Next
                        End If
                        Exit For
                    End If
                Next
            End If

            Dim x As Integer
            ' All Max entries are added before any Min entry. For a group named "G1" this gives
            ' "MaxG1" with NodesInParameter = {Nothing, "G1"}. The group name sits at index 1
            ' because WriteToSession and ReadFromSession use slots from 1 upward.
            For x = 0 To Groups.Count - 1
                Me.Add("Max" & Groups(x).GroupName, ParameterTypes.MaxGroup, DoNotAddToTree)
                Me("Max" & Groups(x).GroupName).NodesInParameter = New String(1) {}
                Me("Max" & Groups(x).GroupName).NodesInParameter(1) = Groups(x).GroupName
            Next

            For x = 0 To Groups.Count - 1
                Me.Add("Min" & Groups(x).GroupName, ParameterTypes.MinGroup, DoNotAddToTree)
                Me("Min" & Groups(x).GroupName).NodesInParameter = New String(1) {}
                Me("Min" & Groups(x).GroupName).NodesInParameter(1) = Groups(x).GroupName
            Next

        End Sub

        Public Class tarpParameter
            Public ParameterName As String
            Public ParameterType As tarpSession.ParameterTypes
            Public NodesInParameter As String()
            ''' <summary>
            ''' Starting with a single empty slot makes UBound 0, which the write and read code
            ''' treat as an empty name list.
            ''' </summary>
            Sub New()
                ReDim NodesInParameter(0)
            End Sub

            ''' <summary>
            ''' Writes a "[Parameter]" section with the name, the type and the names joined by
            ''' commas, followed by a blank line that ReadFromSession takes as the end of the
            ''' fields. A type outside the five listed writes no ParameterType line.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                SessionTextStream.WriteLine("[Parameter]")
                SessionTextStream.WriteLine("  ParameterName=" & Me.ParameterName)

                If Me.ParameterType = tarpSession.ParameterTypes.Difference Then
                    SessionTextStream.WriteLine("  ParameterType=Difference")
                ElseIf Me.ParameterType = tarpSession.ParameterTypes.MaxGroup Then
                    SessionTextStream.WriteLine("  ParameterType=MaxGroup")
                ElseIf Me.ParameterType = tarpSession.ParameterTypes.MaxNodes Then
                    SessionTextStream.WriteLine("  ParameterType=MaxNodes")
                ElseIf Me.ParameterType = tarpSession.ParameterTypes.MinGroup Then
                    SessionTextStream.WriteLine("  ParameterType=MinGroup")
                ElseIf Me.ParameterType = tarpSession.ParameterTypes.MinNodes Then
                    SessionTextStream.WriteLine("  ParameterType=MinNodes")
                End If

                ' Slots 1 to UBound are joined and the trailing comma is dropped. For example,
                ' {Nothing, "A", "B"} gives "  Nodes=A,B". With only slot 0 the line is "
                ' Nodes=", which doesn't end in a comma and is left as is.
                Dim s = "  Nodes="
                Dim i As Integer
                For i = 1 To UBound(NodesInParameter)
                    s = s & NodesInParameter(i) & ","
                Next
                If s Like "*," Then
                    s = Mid(s, 1, Len(s) - 1)
                End If
                SessionTextStream.WriteLine(s)

                SessionTextStream.WriteLine("")

            End Sub

            ''' <summary>
            ''' Reads "field=value" lines into this object until the end of the stream or a line
            ''' with no "=", such as the blank line WriteToSession ends with. Any runtime error
            ''' jumps to L6, which reports the last line read and ends the read.
            ''' </summary>
            Public Sub ReadFromSession(ByRef SessionTextStream As tarpSession.StreamReaderPlus)

                On Error GoTo L6
                Dim ln As String

NextLine:
                ln = SessionTextStream.ReadLine
                If IsNothing(ln) Then
                    Exit Sub
                End If
                If ln.IndexOf("=") = -1 Then
                    Exit Sub
                End If

                Dim field As String
                Dim value As String
                ' The field is trimmed of its indent. The value is everything after the first "="
                ' and isn't trimmed, so "  ParameterName=Flow=2" yields the field "ParameterName"
                ' and the value "Flow=2".
                field = Trim(ln.Substring(0, ln.IndexOf("=")))
                If (ln.Substring(ln.IndexOf("=") + 1) = "") Then
                    value = ""
                Else
                    value = ln.Substring(ln.IndexOf("=") + 1)
                End If
                ' The replacement applies to the value of every field, names and node lists
                ' included.
                value = value.Replace("SINDA85", "C&R_OUT")

                If field = "ParameterName" Then
                    Me.ParameterName = value

                ElseIf field = "ParameterType" Then
                    ' A type string outside the five listed leaves ParameterType unchanged.
                    If value = "Difference" Then
                        Me.ParameterType = ParameterTypes.Difference
                    End If
                    If value = "MaxGroup" Then
                        Me.ParameterType = ParameterTypes.MaxGroup
                    End If
                    If value = "MaxNodes" Then
                        Me.ParameterType = ParameterTypes.MaxNodes
                    End If
                    If value = "MinGroup" Then
                        Me.ParameterType = ParameterTypes.MinGroup
                    End If
                    If value = "MinNodes" Then
                        Me.ParameterType = ParameterTypes.MinNodes
                    End If

                ElseIf field = "Nodes" Then
                    Dim Nodes() As String
                    Dim nos As Integer
                    ' nos is the count returned by Common.ParseString. The names go to slots 1 to
                    ' nos in upper case, so with nos = 2 the array gets bounds 0..2 and slot 0
                    ' stays empty. An empty value resets the array to the single empty slot.
                    Nodes = Common.ParseString(value, ",", nos, True)
                    If value <> "" Then
                        ReDim Me.NodesInParameter(nos)
                        Dim i As Integer
                        For i = 0 To nos - 1
                            Me.NodesInParameter(i + 1) = Nodes(i).ToUpper
                        Next
                    Else
                        ReDim Me.NodesInParameter(0)
                    End If

                Else
                    ' An unknown field is reported, but reading goes on with the next line.
                    MsgBox("Unknown parameter " & field & " found.")
                End If

                GoTo NextLine

L6:
                MsgBox("Error occurred In tarpParameter.ReadFromSession" & vbCrLf &
                       "Last line read was " & ln & vbCrLf & Err.Description & vbCrLf &
                       "Please contact Contoso Engineering Support at support@contoso.example")
            End Sub
        End Class

    End Class

#End Region

#Region " tarpGraphicalTables "
    Partial Public Class tarpGraphicalTableCollection
        Inherits CollectionBase

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Adds a graphical table only if its sheet name isn't already used by a data set, plot,
        ''' table, graphical table or RadkCompare. The first clash found reports which kind it is
        ''' and returns without adding anything.
        ''' </summary>
        Public Sub Add(SheetName As String)
            Dim i As Integer
            For i = 0 To tarpDataSets.Count - 1
                If tarpDataSets(i).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a DataSet")
                    Exit Sub
                End If
            Next
            For i = 0 To tarpPlots.Count - 1
                If tarpPlots(i).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a Plot")
                    Exit Sub
                End If
            Next
            For i = 0 To tarpTables.Count - 1
                If tarpTables(i).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a Table")
                    Exit Sub
                End If
            Next
            For i = 0 To tarpGraphicalTables.Count - 1
                If tarpGraphicalTables(i).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a GraphicalTable")
                    Exit Sub
                End If
            Next
            For i = 0 To tarpRadkCompares.Count - 1
                If tarpRadkCompares(i).SheetName = SheetName Then
                    MsgBox(SheetName & " Is already defined As a RadkCompare")
                    Exit Sub
                End If
            Next
            Dim GraphicalTable As New tarpGraphicalTableCollection.tarpGraphicalTable
            GraphicalTable.SheetName = SheetName
            ' The table goes into the list and a node with the sheet name goes under the
            ' "GraphicalTables" tree node. That parent is then expanded so the new node shows; the
            ' child must be added before GetNodeFromName(SheetName) can find it.
            Me.List.Add(GraphicalTable)
            tarpSession.GetNodeFromName("GraphicalTables").Nodes.Add(SheetName)
            tarpSession.GetNodeFromName(SheetName).Parent.Expand()
        End Sub

        Public Sub Remove(SheetName As String)
            Dim WhichTable As Integer
            ' As in the parameter Remove, a scan that finds nothing ends with WhichTable = Count.
            ' On a match, the tree node is removed before the list entry.
            For WhichTable = 0 To Count - 1
                If Item(WhichTable).SheetName = SheetName Then
                    Exit For
                End If
            Next

            If WhichTable = Count Then
                MsgBox(SheetName & " Is Not defined As a Table")
            ElseIf WhichTable > (Count - 1) Or WhichTable < 0 Then
                MessageBox.Show("Invalid Index")
            Else
                TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
                List.RemoveAt(WhichTable)
            End If
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As tarpGraphicalTable
            Get
                Return DirectCast(List(index), tarpGraphicalTable)
            End Get
        End Property

        ''' <summary>
        ''' Like the parameter lookup, a missing sheet name gives a message and a new, unlisted
        ''' instance, so edits made to it are lost.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpGraphicalTable
            Get
                Dim i As Integer
                For i = 0 To (Count - 1)
                    If DirectCast(List(i), tarpGraphicalTable).SheetName = SheetName Then
                        Return DirectCast(List(i), tarpGraphicalTable)
                    End If
                Next
                MsgBox("Table " & SheetName & " Not found..")
                Return New tarpGraphicalTable
            End Get
        End Property

        Partial Public Class tarpGraphicalTable
            Public SheetName As String
            ''' <summary>
            ''' NodeNos, MinSheets and MaxSheets are used from index 1 like NodesInParameter. The
            ''' four limits are kept as strings and written out unchanged.
            ''' </summary>
            Public NodeNos() As String
            Public LowerOuterLimit As String
            Public LowerInnerLimit As String
            Public MinSheets() As String
            Public MaxSheets() As String
            Public UserPoint1, UserPoint2, UserPoint3, UserPoint4, UserPoint5, UserPoint6 As tarpGTUserPoint
            Public ErrorBar As tarpGTErrorBar
            Public UpperInnerLimit As String
            Public UpperOuterLimit As String
            Public Title As String
            Public DebugTable As Boolean = False

            ''' <summary>
            ''' Each array starts with only slot 0, meaning empty. All six user points and the error
            ''' bar are created here, so WriteToSession can read their fields without a null check.
            ''' The error bar starts black, thick and solid.
            ''' </summary>
            Public Sub New()
                ReDim NodeNos(0)
                ReDim MinSheets(0)
                ReDim MaxSheets(0)
                UserPoint1 = New tarpGTUserPoint
                UserPoint2 = New tarpGTUserPoint
                UserPoint3 = New tarpGTUserPoint
                UserPoint4 = New tarpGTUserPoint
                UserPoint5 = New tarpGTUserPoint
                UserPoint6 = New tarpGTUserPoint

                ErrorBar = New tarpGTErrorBar
                ErrorBar.LineColor = "Black"
                ErrorBar.LineWeight = "Thick"
                ErrorBar.LineStyle = "Solid"
            End Sub

            ''' <summary>
            ''' Writes a "[GraphicalTable]" section in a fixed order: title, sheet name, node
            ''' numbers, lower limits, min and max sheets, upper limits, error bar, then the six
            ''' user points, ending with a blank line. DebugTable isn't written.
            ''' </summary>
            Public Sub WriteToSession(ByRef SessionTextStream As StreamWriter)

                SessionTextStream.WriteLine("[GraphicalTable]")
                SessionTextStream.WriteLine("  Title=" & Me.Title)
                SessionTextStream.WriteLine("  SheetName=" & Me.SheetName)
                ' The array is joined from index 1 and the trailing comma is trimmed. For example,
                ' NodeNos = {Nothing, "10", "20"} gives "  NodeNos=10,20"; the same pattern is
                ' used for MinSheets and MaxSheets.
                Dim s = "  NodeNos="
                Dim i As Integer
                For i = 1 To UBound(NodeNos)
                    s = s & NodeNos(i) & ","
                Next
                If s Like "*," Then
                    s = Mid(s, 1, Len(s) - 1)
                End If
                SessionTextStream.WriteLine(s)


                SessionTextStream.WriteLine("  LowerOuterLimit=" & Me.LowerOuterLimit)
                SessionTextStream.WriteLine("  LowerInnerLimit=" & Me.LowerInnerLimit)

                s = "  MinSheet(s)="
                For i = 1 To UBound(MinSheets)
                    s = s & MinSheets(i) & ","
                Next
                If s Like "*," Then
                    s = Mid(s, 1, Len(s) - 1)
                End If
                SessionTextStream.WriteLine(s)

                s = "  MaxSheet(s)="
                For i = 1 To UBound(MaxSheets)
                    s = s & MaxSheets(i) & ","
                Next
                If s Like "*," Then
                    s = Mid(s, 1, Len(s) - 1)
                End If
                SessionTextStream.WriteLine(s)

                SessionTextStream.WriteLine("  UpperInnerLimit=" & Me.UpperInnerLimit)
                SessionTextStream.WriteLine("  UpperOuterLimit=" & Me.UpperOuterLimit)

                ' The order on this line is color, style, weight, which differs from the order the
                ' constructor assigns them.
                SessionTextStream.WriteLine("  ErrorBar=" & Me.ErrorBar.LineColor & "," & Me.ErrorBar.LineStyle & "," &
                                            Me.ErrorBar.LineWeight)

                ' Each user point takes two lines: "SheetName/TimeStep/Description", then an
                ' indented Marker line holding the symbol, fore color, back color, size, and
                ' "Shadow" or "NoShadow".
                With Me.UserPoint1
                    SessionTextStream.WriteLine("  UserPoint1=" & .SheetName & "/" & .TimeStep & "/" & .Description)
                    SessionTextStream.WriteLine("    Marker=" & .Symbol & "," & .ForeColor & "," & .BackColor &
                                                "," & .Size.ToString & "," & IIf(.Shadow, "Shadow", "NoShadow"))
                End With

                With Me.UserPoint2
                    SessionTextStream.WriteLine("  UserPoint2=" & .SheetName & "/" & .TimeStep & "/" & .Description)
                    SessionTextStream.WriteLine("    Marker=" & .Symbol & "," & .ForeColor & "," & .BackColor &
                                               "," & .Size.ToString & "," & IIf(.Shadow, "Shadow", "NoShadow"))
                End With

                With Me.UserPoint3
                    SessionTextStream.WriteLine("  UserPoint3=" & .SheetName & "/" & .TimeStep & "/" & .Description)
                    SessionTextStream.WriteLine("    Marker=" & .Symbol & "," & .ForeColor & "," & .BackColor &
                                               "," & .Size.ToString & "," & IIf(.Shadow, "Shadow", "NoShadow"))
                End With

                With Me.UserPoint4
                    SessionTextStream.WriteLine("  UserPoint4=" & .SheetName & "/" & .TimeStep & "/" & .Description)
                    SessionTextStream.WriteLine("    Marker=" & .Symbol & "," & .ForeColor & "," & .BackColor &
                                               "," & .Size.ToString & "," & IIf(.Shadow, "Shadow", "NoShadow"))
                End With

                With Me.UserPoint5
                    SessionTextStream.WriteLine("  UserPoint5=" & .SheetName & "/" & .TimeStep & "/" & .Description)
                    SessionTextStream.WriteLine("    Marker=" & .Symbol & "," & .ForeColor & "," & .BackColor &
                                               "," & .Size.ToString & "," & IIf(.Shadow, "Shadow", "NoShadow"))
                End With

                With Me.UserPoint6
                    SessionTextStream.WriteLine("  UserPoint6=" & .SheetName & "/" & .TimeStep & "/" & .Description)
                    SessionTextStream.WriteLine("    Marker=" & .Symbol & "," & .ForeColor & "," & .BackColor &
                                               "," & .Size.ToString & "," & IIf(.Shadow, "Shadow", "NoShadow"))
                End With

                SessionTextStream.WriteLine("")

            End Sub
        End Class
    End Class

#End Region
End Class
End Namespace
