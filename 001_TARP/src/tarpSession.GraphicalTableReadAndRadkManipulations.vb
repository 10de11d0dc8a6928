' Reads one graphical-table block of a session file into a tarpGraphicalTable, deep-copies tables
' with their user points and error bar, and manages the Radk manipulation collection alongside its
' tree-view nodes. ReadFromSession takes key=value lines from the caller's stream until the stream
' ends or a line has no equals sign, so the caller must place the stream at the first key of the
' block. The list arrays in both nested classes are 1-based with slot 0 left as a placeholder, and
' Clone and WriteToSession start their loops at 1 on that basis. Add and Remove keep the
' collection list and the tree nodes in step by sheet name.
Option Strict Off
Option Explicit On

Imports System.IO
Imports VB = Microsoft.VisualBasic

Namespace TARP
Partial Public Class tarpSession
	Inherits System.Windows.Forms.Control
	
	Partial Public Class tarpGraphicalTableCollection
		Inherits System.Collections.CollectionBase
		
		Partial Public Class tarpGraphicalTable

            ''' <summary>
            ''' Assigns each recognised key to its matching field and ignores nothing silently
            ''' except the two Sec keys. Fields whose keys never appear keep whatever values they
            ''' already had.
            ''' </summary>
            Sub ReadFromSession(ByRef SessionTextStream As tarpSession.StreamReaderPlus)
                'Reads session file

                On Error GoTo ErrorHandler

                Dim strLine As String
                Dim ParameterName As String
                Dim ParameterValue As String

                Dim ParameterArray() As String

                Dim ArraySize As Integer

                Dim UserPointID As Integer
                Dim Cntr As Integer

                ' The loop has no count; only the two Exit Sub tests or a runtime error end it.
                Do While True

                    strLine = SessionTextStream.ReadLine
                    ' End of stream is a normal finish, not an error.
                    If IsNothing(strLine) Then Exit Sub

                    ' A blank line or a bracketed section header has no "=", so either one ends
                    ' this table's block.
                    If strLine.IndexOf("=") = -1 Then Exit Sub
                    ' The name is trimmed but the value is not, so any spaces after "=" stay part
                    ' of the value.
                    ParameterName = Trim(strLine.Substring(0, strLine.IndexOf("=")))
                    If strLine.Substring(strLine.IndexOf("=") + 1) = "" Then
                        ParameterValue = ""
                    Else
                        ParameterValue = strLine.Substring(strLine.IndexOf("=") + 1)
                    End If
                    ' Every value, whatever its key, has this directory token rewritten before it
                    ' is stored, so paths saved under the old directory load pointing at the new
                    ' one.
                    ParameterValue = ParameterValue.Replace("SINDA85", "C&R_OUT") 'transfer css files from SINDA85 directory

                    Select Case ParameterName

                        Case "Title"
                            Title = ParameterValue
                        Case "SheetName"
                            SheetName = ParameterValue
                        Case "LowerOuterLimit"
                            LowerOuterLimit = ParameterValue
                        Case "LowerInnerLimit"
                            LowerInnerLimit = ParameterValue
                        Case "UpperInnerLimit"
                            UpperInnerLimit = ParameterValue
                        Case "UpperOuterLimit"
                            UpperOuterLimit = ParameterValue
                        Case "NodeNos"
                            ' NodeNos is 1-based: if ParseString reports three items for "5,7,9",
                            ' the array gets bounds 0..3 with the items in slots 1..3 and slot 0
                            ' unused.
                            ParameterArray = ParseString(ParameterValue, ",", ArraySize, True)
                            If ParameterValue <> "" Then

                                ReDim NodeNos(ArraySize)
                                For Cntr = 0 To ArraySize - 1
                                    NodeNos(Cntr + 1) = ParameterArray(Cntr)
                                Next Cntr

                            Else
                                ' An empty value still allocates slot 0, which leaves an array
                                ' whose upper bound is 0, so loops from 1 to the upper bound do
                                ' nothing.
                                ReDim NodeNos(0)
                            End If

                        Case "MinSheet(s)"
                            ParameterArray = ParseString(ParameterValue, ",", ArraySize, True)
                            If ParameterValue <> "" Then

                                ReDim MinSheets(ArraySize)
                                For Cntr = 0 To ArraySize - 1
                                    MinSheets(Cntr + 1) = ParameterArray(Cntr)
                                Next Cntr

                            Else
                                ReDim MinSheets(0)
                            End If

                        Case "MaxSheet(s)"
                            ParameterArray = ParseString(ParameterValue, ",", ArraySize, True)
                            If ParameterValue <> "" Then

                                ReDim MaxSheets(ArraySize)
                                For Cntr = 0 To ArraySize - 1
                                    MaxSheets(Cntr + 1) = ParameterArray(Cntr)
                                Next Cntr

                            Else
                                ReDim MaxSheets(0)
                            End If

                        ' These two keys are accepted and discarded so they do not trigger the
                        ' unknown-parameter message.
                        Case "SecMinSheet(s)"

                        Case "SecMaxSheet(s)"

                        Case "ErrorBar"


                            ' Fields are read by position as colour, style, weight; a value with
                            ' fewer than three fields raises an index error and ends reading
                            ' through the error handler.
                            ParameterArray = ParseString(ParameterValue, ",", ArraySize, True)

                            ErrorBar.LineColor = ParameterArray(0)
                            ErrorBar.LineStyle = ParameterArray(1)
                            ErrorBar.LineWeight = ParameterArray(2)

                        ' Each UserPoint key holds sheet/time step/description separated by "/",
                        ' and records which point it set so the Marker line that follows can style
                        ' that same point.
                        Case "UserPoint1"
                            ParameterArray = ParseString(ParameterValue, "/", ArraySize, True)
                            UserPointID = 1
                            ' An empty value clears the point's text fields instead of indexing
                            ' into the parsed array.
                            If ParameterValue <> "" Then

                                UserPoint1.SheetName = ParameterArray(0)
                                UserPoint1.TimeStep = ParameterArray(1)
                                UserPoint1.Description = ParameterArray(2)
                            Else
                                UserPoint1.SheetName = ""
                                UserPoint1.TimeStep = ""
                                UserPoint1.Description = ""
                            End If
                        Case "UserPoint2"
                            ParameterArray = ParseString(ParameterValue, "/", ArraySize, True)
                            UserPointID = 2
                            If ParameterValue <> "" Then
                                UserPoint2.SheetName = ParameterArray(0)
                                UserPoint2.TimeStep = ParameterArray(1)
                                UserPoint2.Description = ParameterArray(2)
                            Else
                                UserPoint2.SheetName = ""
                                UserPoint2.TimeStep = ""
                                UserPoint2.Description = ""
                            End If
                        Case "UserPoint3"


                            ParameterArray = ParseString(ParameterValue, "/", ArraySize, True)
                            UserPointID = 3
                            If ParameterValue <> "" Then

                                UserPoint3.SheetName = ParameterArray(0)
                                UserPoint3.TimeStep = ParameterArray(1)
                                UserPoint3.Description = ParameterArray(2)
                            Else
                                UserPoint3.SheetName = ""
                                UserPoint3.TimeStep = ""
                                UserPoint3.Description = ""
                            End If
                        Case "UserPoint4"


                            ParameterArray = ParseString(ParameterValue, "/", ArraySize, True)
                            UserPointID = 4
                            If ParameterValue <> "" Then
                                UserPoint4.SheetName = ParameterArray(0)
                                UserPoint4.TimeStep = ParameterArray(1)
                                UserPoint4.Description = ParameterArray(2)
                            Else
                                UserPoint4.SheetName = ""
                                UserPoint4.TimeStep = ""
                                UserPoint4.Description = ""
                            End If
                        Case "UserPoint5"


                            ParameterArray = ParseString(ParameterValue, "/", ArraySize, True)
                            UserPointID = 5
                            If ParameterValue <> "" Then
                                UserPoint5.SheetName = ParameterArray(0)
                                UserPoint5.TimeStep = ParameterArray(1)
                                UserPoint5.Description = ParameterArray(2)
                            Else
                                UserPoint5.SheetName = ""
                                UserPoint5.TimeStep = ""
                                UserPoint5.Description = ""
                            End If
                        Case "UserPoint6"


                            ParameterArray = ParseString(ParameterValue, "/", ArraySize, True)
                            UserPointID = 6
                            If ParameterValue <> "" Then
                                UserPoint6.SheetName = ParameterArray(0)
                                UserPoint6.TimeStep = ParameterArray(1)
                                UserPoint6.Description = ParameterArray(2)
                            Else
                                UserPoint6.SheetName = ""
                                UserPoint6.TimeStep = ""
                                UserPoint6.Description = ""
                            End If
                        ' Marker depends on line order: it applies to whichever UserPoint line
                        ' came last. A Marker read before any UserPoint line leaves UserPointID at
                        ' 0, matches no case and is parsed and dropped.
                        Case "Marker"

                            ParameterArray = ParseString(ParameterValue, ",", ArraySize, True)
                            Select UserPointID
                                Case 1
                                    UserPoint1.Symbol = ParameterArray(0)
                                    UserPoint1.ForeColor = ParameterArray(1)
                                    UserPoint1.BackColor = ParameterArray(2)
                                    ' Size is a Byte, so a number outside 0..255 fails the
                                    ' conversion and sends control to the error handler.
                                    UserPoint1.Size = CInt(ParameterArray(3))
                                    ' Only the exact text "Shadow" in the fifth field turns the
                                    ' shadow on; anything else, including other letter case, turns
                                    ' it off.
                                    If ParameterArray(4) = "Shadow" Then
                                        UserPoint1.Shadow = True
                                    Else
                                        UserPoint1.Shadow = False
                                    End If
                                Case 2
                                    UserPoint2.Symbol = ParameterArray(0)
                                    UserPoint2.ForeColor = ParameterArray(1)
                                    UserPoint2.BackColor = ParameterArray(2)
                                    UserPoint2.Size = CInt(ParameterArray(3))
                                    If ParameterArray(4) = "Shadow" Then
                                        UserPoint2.Shadow = True
                                    Else
                                        UserPoint2.Shadow = False
                                    End If
                                Case 3
                                    UserPoint3.Symbol = ParameterArray(0)
                                    UserPoint3.ForeColor = ParameterArray(1)
                                    UserPoint3.BackColor = ParameterArray(2)
                                    UserPoint3.Size = CInt(ParameterArray(3))
                                    If ParameterArray(4) = "Shadow" Then
                                        UserPoint3.Shadow = True
                                    Else
                                        UserPoint3.Shadow = False
                                    End If
                                Case 4
                                    UserPoint4.Symbol = ParameterArray(0)
                                    UserPoint4.ForeColor = ParameterArray(1)
                                    UserPoint4.BackColor = ParameterArray(2)
                                    UserPoint4.Size = CInt(ParameterArray(3))
                                    If ParameterArray(4) = "Shadow" Then
                                        UserPoint4.Shadow = True
                                    Else
                                        UserPoint4.Shadow = False
                                    End If
                                Case 5
                                    UserPoint5.Symbol = ParameterArray(0)
                                    UserPoint5.ForeColor = ParameterArray(1)
                                    UserPoint5.BackColor = ParameterArray(2)
                                    UserPoint5.Size = CInt(ParameterArray(3))
                                    If ParameterArray(4) = "Shadow" Then
                                        UserPoint5.Shadow = True
                                    Else
                                        UserPoint5.Shadow = False
                                    End If
                                Case 6
                                    UserPoint6.Symbol = ParameterArray(0)
                                    UserPoint6.ForeColor = ParameterArray(1)
                                    UserPoint6.BackColor = ParameterArray(2)
                                    UserPoint6.Size = CInt(ParameterArray(3))
                                    If ParameterArray(4) = "Shadow" Then
                                        UserPoint6.Shadow = True
                                    Else
                                        UserPoint6.Shadow = False
                                    End If
                            End Select


                        ' An unknown key shows a message but reading carries on with the next
                        ' line.
                        Case Else
                            VB.MsgBox("Unknown parameter " & ParameterName & " found.")
                    End Select

                Loop

' Reached only through On Error, since the normal exits leave earlier. Fields assigned before the
' failing line keep their new values and the rest of the block is not read.
ErrorHandler: 
                VB.MsgBox("Error occurred In tarpParameter.ReadFromSession" & VB.vbCrLf & "Last line read was " & strLine & VB.vbCrLf & Err.Description & VB.vbCrLf & "Please contact Northwind Analysis Group at help@northwind.example")


            End Sub
            ''' <summary>
            ''' Builds an independent copy: strings are assigned directly, and the user points and
            ''' error bar are copied through their own Clone methods so later edits to the copy do
            ''' not reach this table.
            ''' </summary>
            Function Clone() As tarpGraphicalTable
                Dim NewTable As New tarpGraphicalTable
                With NewTable

                    .LowerOuterLimit = LowerOuterLimit
                    .LowerInnerLimit = LowerInnerLimit
                    .UpperInnerLimit = UpperInnerLimit
                    .UpperOuterLimit = UpperOuterLimit
                    .Title = Title
                    .SheetName = SheetName

                    .UserPoint1 = UserPoint1.Clone
                    .UserPoint2 = UserPoint2.Clone
                    .UserPoint3 = UserPoint3.Clone
                    .UserPoint4 = UserPoint4.Clone
                    .UserPoint5 = UserPoint5.Clone
                    .UserPoint6 = UserPoint6.Clone

                    .ErrorBar = ErrorBar.Clone

                    Dim Cntr As Long
                    ' NodeNos, MinSheets and MaxSheets must already be allocated, because
                    ' GetUpperBound is called on each of them; ReadFromSession allocates an array
                    ' for each of these keys it reads.
                    ReDim .NodeNos(NodeNos.GetUpperBound(0))
                    ' Copying starts at 1, matching the 1-based layout, so slot 0 of each new
                    ' array keeps its default value.
                    For Cntr = 1 To .NodeNos.GetUpperBound(0)
                        .NodeNos(Cntr) = NodeNos(Cntr)
                    Next Cntr

                    ReDim .MinSheets(MinSheets.GetUpperBound(0))
                    For Cntr = 1 To .MinSheets.GetUpperBound(0)
                        .MinSheets(Cntr) = MinSheets(Cntr)
                    Next Cntr

                    ReDim .MaxSheets(MaxSheets.GetUpperBound(0))
                    For Cntr = 1 To .MaxSheets.GetUpperBound(0)
                        .MaxSheets(Cntr) = MaxSheets(Cntr)
                    Next Cntr

                End With

                Return NewTable
            End Function
            ''' <summary>
            ''' Holds one user-marked point on a table with its marker style; all fields are public
            ''' and set directly by ReadFromSession.
            ''' </summary>
            Class tarpGTUserPoint
                Public Description As String
                Public SheetName As String
                Public TimeStep As String
                Public Symbol As String
                Public ForeColor As String
                Public BackColor As String
                Public Shadow As Boolean
                Public Size As Byte

                Sub New()

                    Description = ""
                    SheetName = ""
                    TimeStep = ""
                    Symbol = ""
                    ForeColor = ""
                    BackColor = ""
                    Shadow = False
                    ' A new point starts with a marker size of 5 and no shadow until a Marker line
                    ' replaces them.
                    Size = 5

                End Sub

                ''' <summary>
                ''' Copies all eight fields into a new instance, so the copy shares no object with
                ''' the original.
                ''' </summary>
                Function Clone() As tarpGTUserPoint
                    Dim NewPoint As New tarpGTUserPoint
                    With NewPoint

                        .Description = Description
                        .SheetName = SheetName
                        .TimeStep = TimeStep
                        .Symbol = Symbol
                        .ForeColor = ForeColor
                        .BackColor = BackColor
                        .Size = Size
                        .Shadow = Shadow

                    End With

                    Return NewPoint
                End Function
            End Class

            ''' <summary>
            ''' Line settings for the error bar, kept as text in the order colour, style, weight as
            ''' parsed by ReadFromSession.
            ''' </summary>
            Class tarpGTErrorBar

                Public LineStyle As String
                Public LineColor As String
                Public LineWeight As String

                ''' <summary>
                ''' These defaults stay in place when a block has no ErrorBar key.
                ''' </summary>
                Sub New()
                    LineStyle = "Continuous"
                    LineColor = "Black"
                    LineWeight = "Medium"

                End Sub
                Function Clone() As tarpGTErrorBar
                    Dim NewErrorBar As New tarpGTErrorBar
                    With NewErrorBar

                        .LineColor = LineColor
                        .LineStyle = LineStyle
                        .LineWeight = LineWeight

                    End With

                    Return NewErrorBar
                End Function

            End Class 'tarpGTErrorBar
        End Class 'tarpGraphicalTable
	End Class 'tarpGraphicalTableCollection
	
	Partial Class tarpRadkManipulationCollection
		Inherits System.Collections.CollectionBase
		
		''' <summary>
		''' No check is made for an existing sheet of the same name, so adding a duplicate creates a
		''' second list entry and a second tree node.
		''' </summary>
		Public Sub Add(ByVal SheetName As String)
			Dim NewRadkManipulation As New tarpRadkManipulation
			
			'Update SheetName property...
			NewRadkManipulation.SheetName = SheetName
			
			'Add to the collection and treeview...
			MyBase.List.Add(NewRadkManipulation)
            ' The tree node is added under the "RadkManipulations" node before the next line looks
            ' it up by name, so this order must be kept for that lookup to find it.
            GetNodeFromName("RadkManipulations").Nodes.Add(SheetName)
            GetNodeFromName(SheetName).Parent.Expand()

		End Sub
		
		
		''' <summary>
		''' Removes the first item whose SheetName matches, and its tree node, by a linear search.
		''' </summary>
		Public Sub Remove(ByVal SheetName As String)
			
			Dim ThisIndex As Integer
			Dim Index As Integer
			For ThisIndex = 0 To Me.Count - 1
				If Me.Item(ThisIndex).SheetName = SheetName Then
					Index = ThisIndex
					Exit For
				End If
			Next ThisIndex
			
			' When the loop runs to completion without Exit For, the loop variable finishes equal
			' to Count; this also covers an empty collection, where the loop body never runs and
			' ThisIndex stays 0.
			If ThisIndex = Me.Count Then
				VB.MsgBox(SheetName & " Is Not defined As a RadkManipulation")
			ElseIf Index > Me.Count - 1 Or Index < 0 Then 
				MessageBox.Show("Invalid Index")
			Else
				' The tree node is found by name and removed before the list entry at the matching
				' index.
				TreeViewControl.Nodes.Remove(GetNodeFromName(SheetName))
				Me.List.RemoveAt(Index)
			End If
			
			
		End Sub
		
		
		''' <summary>
		''' Cast access by position; an index outside 0..Count-1 raises the list's own out-of-range
		''' error.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal index As Integer) As tarpRadkManipulation
			Get
				
				'used to return the tarpRadkManipulation associated with this index in the collection
				
				Return CType(MyBase.List.Item(index), tarpRadkManipulation)
				
			End Get
		End Property
		
		
		''' <summary>
		''' Returns the first item whose SheetName matches exactly.
		''' </summary>
		Default Public ReadOnly Property Item(ByVal SheetName As String) As tarpRadkManipulation
			
			Get
				'used to return the set of plot numbers associated with this sheetname
				
				Dim cntr As Integer
				For cntr = 0 To MyBase.Count - 1
					If CType(List.Item(cntr), tarpRadkManipulation).SheetName = SheetName Then
						Return CType(List.Item(cntr), tarpRadkManipulation)
					End If
				Next cntr
				VB.MsgBox("RadkManipulation " & SheetName & " Not found..")
				' When nothing matches, a message is shown and a fresh default item is returned;
				' that item is not in the collection, so changes made to it are not kept.
				Return (New tarpRadkManipulation)
			End Get
		End Property
		
		
		
		Partial Public Class tarpRadkManipulation
			
			''' <summary>
			''' Also serves as the key used by the collection's name lookups and by the tree-view
			''' node text.
			''' </summary>
			Public SheetName As String 'holds the treeviewer node name
			'User entered fields...
			
			Public Action() As RadkManipulationActions
			Public Value() As String
			Public FromRange() As String
			Public ToRange() As String
			
			Public InputRadkFile As String
			Public OutputRadkFile As String
			
			Public CondNoWidth As Long
			Public NodeIWidth As Long
			Public NodeJWidth As Long
			Public CondValWidth As Long
			Public OutputOnlyConductorData As Boolean
			Public CommentNodeHeader As Boolean
			Public CommentCondHeader As Boolean
			
			''' <summary>
			''' Every array starts with only slot 0, which gives zero actions, and each column width
			''' starts at 20.
			''' </summary>
			Sub New()
				ReDim Action(0)
				ReDim FromRange(0)
				ReDim ToRange(0)
				ReDim Value(0)
				OutputOnlyConductorData = True
				CommentNodeHeader = False
				CommentCondHeader = False
				
				CondNoWidth = 20
				NodeIWidth = 20
				NodeJWidth = 20
				CondValWidth = 20
				
				InputRadkFile = ""
				OutputRadkFile = ""
				
			End Sub
			
			
			''' <summary>
			''' Writes a bracketed header, then indented key=value lines, then a closing blank line.
			''' </summary>
			Sub WriteToSession(ByRef SessionTextStream As System.IO.StreamWriter)
				
				SessionTextStream.WriteLine("[RadkManipulation]")
				SessionTextStream.WriteLine("  SheetName=" & SheetName)
				SessionTextStream.WriteLine("  InputRadkFile=" & InputRadkFile)
				SessionTextStream.WriteLine("  OutputRadkFile=" & OutputRadkFile)
				Dim cnstr As String
				Dim Cntr As Integer
				' The loop is driven by the bound of Action, so Value, FromRange and ToRange must
				' reach at least the same upper bound.
				For Cntr = 1 To Action.GetUpperBound(0)
					
					Select Case Action(Cntr)
						
						Case RadkManipulationActions.Comment
							cnstr = "COMMENT OUT "
						Case RadkManipulationActions.Delete
							cnstr = "DELETE "
						' Actions that take a value (list to Excel, list to file, renumber, scale)
						' clear the text when the value is blank, which leaves that step out of
						' the session entirely.
						Case RadkManipulationActions.ListToExcel
							cnstr = "LIST To EXCEL " & Value(Cntr)
							If Value(Cntr).Trim = "" Then cnstr = ""
						Case RadkManipulationActions.ListToFile
							cnstr = "LIST To FILE " & Value(Cntr)
							If Value(Cntr).Trim = "" Then cnstr = ""
						Case RadkManipulationActions.RemoveSubmodel
							cnstr = "REMOVE SUBMODEL "
						Case RadkManipulationActions.Renumber
							cnstr = "RENUMBER STARTING With " & Value(Cntr)
							If Value(Cntr).Trim = "" Then cnstr = ""
						Case RadkManipulationActions.Scale
							cnstr = "SCALE BY " & Value(Cntr)
							If Value(Cntr).Trim = "" Then cnstr = ""
						Case RadkManipulationActions.Sum
							cnstr = "SUM "
						' Unlike the other value-taking actions, this one is written even when its
						' value is blank.
						Case RadkManipulationActions.SubstituteNodeNumber
							cnstr = "SUBSTITUTE NODES BASED On " & Value(Cntr)
					End Select
					
					If cnstr <> "" Then
						' Blank ranges are replaced by "*" in the object's own arrays, not just in
						' the written text, so the item is changed by being saved.
						If FromRange(Cntr).Trim = "" Then FromRange(Cntr) = "*"
						If ToRange(Cntr).Trim = "" Then ToRange(Cntr) = "*"
						
						' For example, Scale with Value "2", FromRange "" and ToRange "100" gives
						' "  Action=SCALE BY 2 For conductors With NodeI/J=* And NodeJ/I=100".
						cnstr = cnstr & " For conductors With NodeI/J=" & FromRange(Cntr)
						cnstr = cnstr & " And NodeJ/I=" & ToRange(Cntr)
						SessionTextStream.WriteLine("  Action=" & cnstr)
					End If
					
				Next Cntr
				SessionTextStream.WriteLine("  CondNoWidth=" & CondNoWidth)
				SessionTextStream.WriteLine("  NodeIWidth=" & NodeIWidth)
				SessionTextStream.WriteLine("  NodeJWidth=" & NodeJWidth)
				SessionTextStream.WriteLine("  CondValWidth=" & CondValWidth)
				' Booleans are written with ToString, so they appear as "True" or "False".
				SessionTextStream.WriteLine("  OutputOnlyConductorData=" & OutputOnlyConductorData.ToString)
				SessionTextStream.WriteLine("  CommentNodeHeader=" & CommentNodeHeader.ToString)
				SessionTextStream.WriteLine("  CommentCondHeader=" & CommentCondHeader.ToString)
				' The blank line closes the block; a line without "=" is the same kind of line
				' that ends ReadFromSession above.
				SessionTextStream.WriteLine("")
			End Sub 'WriteToSession
			
		End Class 'tarpRadkManipulation
		
	End Class
	
End Class
End Namespace
