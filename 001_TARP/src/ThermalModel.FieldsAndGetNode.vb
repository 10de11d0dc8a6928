' Holds a thermal math model's node and conductor lists, its filters and constants, and turns one
' node record of a model text file into one or more entries in tmmNodes. GetNode takes the line
' already read and the open StreamReaderPlus, and reads past lines it treats as comments. It
' splits off a trailing "$" comment, normalises the line and splits it on commas. A numeric first
' field gives one plain node; otherwise the first three letters pick a generation form that adds a
' single node or a run of numbered nodes. Each node's ID carries the submodel prefix, and its type
' letter comes from the signs of the node number and of a capacitance field.
Imports System.IO
Imports OpenTDv63.Node
Namespace TARP
Partial Public Class ThermalModel

#Region "Collections"
    ''' <summary>
    ''' GetNode appends to this list; entries are reached by position or by NodeID through the
    ''' collection's two default properties.
    ''' </summary>
    Public tmmNodes As New tmmNodesCollection 'Array of nodes in the thermal mathematical model
    Public tmmConductors As New tmmConductorsCollection 'Array of conductors in the thermal mathematical model
#End Region

#Region "Strings"
    Public FileName As String = "" 'Fully qualified path name of the thermal math model file that was read into ThermalModel
    Public FileType As String = "" 'Type of file that was read into ThermalModel.  Could be a radk output DBA file or a TMG Summary File (*.tsum) or Results file
    Public SubmodelsNotBuilt As String = ""
    Public SubmodelsBuilt As String = ""
    Public ConductorTextFilter As String = "" 'Global filter for Conductor Text used whether to display conductor records or not
    Public MinRadkFilter As Single = 0.0 'Minimum radiation coupling for inclusion in the model
    Public MinRadkHFFilter As Single = 0.0 'Minimum Size (m**2) of faces to be included in the model

    Public RadkFileName As String = ""
#End Region


    ''' <summary>
    ''' 5.67 * 10 ^ -8 is computed as a Double and narrowed to Single when the field is set, so the
    ''' constant has single precision.
    ''' </summary>
    Public Sigma As Single = 5.67 * 10 ^ -8   'Stephan Boltzmann constant W/m^2/K^4
    Public TOffset As Single = 273.15 'Offset to convert Kelvin into Celsius


    ''' <summary>
    ''' Parses one node record and appends the node or nodes it defines to tmmNodes. InputStr is the
    ''' line already read; TextStream is read further only to get past comment lines.
    ''' CurrentSubmodel prefixes every NodeID and is stored in Submodel. CurrentComment, trimmed,
    ''' becomes each new node's PreceedingComment. Nothing is returned, and failures are shown in a
    ''' message box.
    ''' </summary>
    Public Sub GetNode(InputStr As String, TextStream As tarpSession.StreamReaderPlus, Optional CurrentSubmodel As String = "", Optional CurrentComment As String = "")
        Dim Ln As String 'TrailingComment
        Dim I As Integer 'Dummy variable used in loops
        Dim ParseArray As String(), NoEntries As Integer
        ' Any runtime error below jumps to Err_Handler, such as a line too short for Substring, a
        ' record with too few fields for the ParseArray index used, or a field CInt cannot
        ' convert. Nodes already added by a generation loop stay in tmmNodes.
        On Error GoTo Err_Handler
        ' The dot is appended once here, so IDs read "SUB.12" and Submodel holds "SUB."; with no
        ' submodel the ID is just the number.
        If CurrentSubmodel <> "" Then
            CurrentSubmodel &= "."
        End If
        ' Comment lines are read past, so the record parsed is the first line that fails this
        ' test.
        While InputStr.Substring(0).ToUpper = "C" Or InputStr.StartsWith("       REM")
            ' If the stream ends while skipping, the sub returns without adding a node.
            InputStr = TextStream.ReadLine
            If IsNothing(InputStr) = True Then Exit Sub
            InputStr = InputStr.Trim
        End While
        ' Text after the first "$" becomes the trailing comment in Ln; without a "$", Ln stays
        ' Nothing and so does each node's TrailingComment.
        If InputStr.IndexOf("$") <> -1 Then
            Ln = InputStr.Substring(InputStr.IndexOf("$") + 1).Trim
            InputStr = InputStr.Substring(0, InputStr.IndexOf("$")).Trim
        End If


        InputStr = ReplaceString(InputStr, " ", "").ToUpper
        'change Strings like NOD 1,10,... to NOD1,10,...

        If InputStr.Substring(3, 1) = "," And IsNumericPlus(InputStr.Substring(0, 3)) = False Then
            InputStr = InputStr.Substring(0, 3) & InputStr.Substring(4)
        End If
        ' ParseArray(0) ends up as either a node number or a three-letter keyword with its start
        ' number.
        ParseArray = ParseString(InputStr, ",", NoEntries)

        ' A plain record is number, temperature and capacitance. The minus sign is dropped from
        ' the ID but kept in NodeNo, so "-12,20.,5." in submodel SUB gives NodeID "SUB.12" and
        ' NodeNo -12.
        If IsNumericPlus(ParseArray(0)) Then 'Line is a normal node statement
            tmmNodes.Add(CurrentSubmodel & IIf(ParseArray(0).Substring(0, 1) = "-", ParseArray(0).Substring(1), ParseArray(0)).ToString)
            With tmmNodes(tmmNodes.Count - 1)
                .NodeNo = CInt(ParseArray(0))
                .Submodel = CurrentSubmodel
                .TempExpression = ParseArray(1)
                .CapExpression = ParseArray(2)
                ' Three spaces mark a plain node, keeping this field the same width as the
                ' three-letter generation codes set below.
                .NodeGenerationType = "   "
                ' The type letter comes from two signs. A capacitance starting with "-" gives "H"
                ' for a negative node and "A" otherwise; any other capacitance gives "B" for a
                ' negative node and "D" otherwise. For example "-12,20.,-1." gives "H" and
                ' "12,20.,5." gives "D". Each case below repeats this rule with the sign field
                ' named there.
                If .CapExpression Like "-*" Then
                    If .NodeNo < 0 Then
                        .NodeType = "H"
                    Else
                        .NodeType = "A"
                    End If
                Else
                    If .NodeNo < 0 Then
                        .NodeType = "B"
                    Else
                        .NodeType = "D"
                    End If
                End If
                .TrailingComment = Ln
                .PreceedingComment = CurrentComment.Trim
            End With

        Else 'Node Generation record
            ' Everything after the three-letter keyword is the start node number, e.g. "GEN5"
            ' gives "5" and "CAL-7" gives "-7".
            Dim NdStr As String = ParseArray(0).Substring(3).Trim
            ' A non-numeric number stops the record with a message, and no node is added.
            If IsNumericPlus(NdStr) = False Then
                MsgBox("Illegal value found for Node number.  Must be numeric.  Last line processed was" & Chr(13) & Chr(10) & InputStr)
                Exit Sub
            End If
            ' A keyword matched by no case adds nothing and raises no message.
            Select Case ParseArray(0).Substring(0, 3)
                Case "CAL"
                    ' Unlike a plain record, the ID here keeps the sign of NdStr, so CAL-7 in SUB
                    ' gives "SUB.-7".
                    tmmNodes.Add(CurrentSubmodel & NdStr)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NdStr
                        .Submodel = CurrentSubmodel
                        .TempExpression = ParseArray(1)
                        .CapExpression = ParseArray(2)
                        .NodeGenerationType = "CAL"
                        If .CapExpression Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .TrailingComment = Ln
                        .PreceedingComment = CurrentComment.Trim
                    End With

                Case "GEN"
                    ' The fields are start, count, increment, temperature and capacitance. A
                    ' positive increment is negated for a negative start so the run moves away
                    ' from zero: GEN-10,3,5 gives -10, -15, -20, and GEN10,3,5 gives 10, 15, 20.
                    If CInt(NdStr) < 0 AndAlso CInt(ParseArray(2)) > 0 Then ParseArray(2) = "-" & ParseArray(2)
                    ' A count of zero or less adds no nodes.
                    For I = 1 To CInt(ParseArray(1))
                        'If AbsNo >>> handled automatically
                        If CInt(NdStr) < 0 Then
                            ' Substring(1) cuts the leading minus, so node -15 gets ID "SUB.15"
                            ' while NodeNo stays -15.
                            tmmNodes.Add(CurrentSubmodel & (CInt(NdStr) + (I - 1) * CInt(ParseArray(2))).ToString.Substring(1))
                        Else
                            tmmNodes.Add(CurrentSubmodel & (CInt(NdStr) + (I - 1) * CInt(ParseArray(2))).ToString)
                        End If

                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NdStr) + (I - 1) * CInt(ParseArray(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = ParseArray(3)
                            .CapExpression = ParseArray(4)
                            .NodeGenerationType = "GEN"
                            If .CapExpression Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = Ln
                            .PreceedingComment = CurrentComment.Trim
                            If I = 1 Then
                                .TrailingComment = Ln
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                Case "SIV", "SPV"
                    ' As with CAL, the ID keeps the sign of NdStr.
                    tmmNodes.Add(CurrentSubmodel & NdStr)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NdStr
                        .Submodel = CurrentSubmodel
                        .TempExpression = ParseArray(1)
                        ' Capacitance is written as the product of fields 2 and 3, e.g. "A5" and
                        ' "0.3" give "A5*0.3".
                        .CapExpression = ParseArray(2) & "*" & ParseArray(3)
                        ' A product starting with A and a digit, or A( and a digit, gets the
                        ' submodel prefix, so "A5*0.3" in SUB becomes "SUB.A5*0.3". Any other
                        ' expression is left as written.
                        If .CapExpression Like "A#*" Or .CapExpression Like "A(#*)" Then .CapExpression = CurrentSubmodel & .CapExpression
                        ' Here the type follows the sign of field 3 alone, not of the whole
                        ' product.
                        If ParseArray(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        ' Stores the keyword actually read, so SIV and SPV records stay
                        ' distinguishable.
                        .NodeGenerationType = ParseArray(0).Substring(0, 3)
                        .TrailingComment = Ln
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' Field layout: start node, count, increment, temperature, then two capacitance
                ' factors in fields 4 and 5. As with GEN, the ID drops the minus sign of a
                ' negative number.
                Case "SIM", "SPM"
                    ' This uses the same increment rule as GEN; Math.Abs below drops the sign from
                    ' each ID just as GEN's Substring(1) does.
                    If CInt(NdStr) < 0 AndAlso CInt(ParseArray(2)) > 0 Then ParseArray(2) = "-" & ParseArray(2)
                    For I = 1 To CInt(ParseArray(1))
                        'If AbsNo >>> handled automatically
                        tmmNodes.Add(CurrentSubmodel & Math.Abs(CInt(NdStr) + (I - 1) * CInt(ParseArray(2))).ToString)
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NdStr) + (I - 1) * CInt(ParseArray(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = ParseArray(3)
                            ' Capacitance is field 4 times field 5, and the sign of field 5
                            ' decides the type.
                            .CapExpression = ParseArray(4) & "*" & ParseArray(5)
                            If .CapExpression Like "A#*" Or .CapExpression Like "A(#*)" Then .CapExpression = CurrentSubmodel & .CapExpression
                            If ParseArray(5) Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = Ln
                            .PreceedingComment = CurrentComment.Trim
                            If I = 1 Then
                                .TrailingComment = Ln
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next
                Case "DIV", "DPV"
                    tmmNodes.Add(CurrentSubmodel & NdStr)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NdStr
                        .Submodel = CurrentSubmodel
                        .TempExpression = ParseArray(1)
                        ' Two products, fields 2*3 and 4*5, are each prefixed as in SIV and then
                        ' combined as the reciprocal of the sum of their reciprocals.
                        Dim TStr As String = ParseArray(2) & "*" & ParseArray(3)
                        If TStr Like "A#*" Or TStr Like "A(#*)" Then TStr = CurrentSubmodel & TStr
                        ' For "A1*2" and "A2*3" in SUB the result is
                        ' "1./(1./(SUB.A1*2)+1./(SUB.A2*3))".
                        .CapExpression = "1./(1./(" & TStr & ")+1./("
                        TStr = ParseArray(4) & "*" & ParseArray(5)
                        If TStr Like "A#*" Or TStr Like "A(#*)" Then TStr = CurrentSubmodel & TStr
                        .CapExpression = .CapExpression & TStr & "))"
                        ' Only field 3 decides the type; the sign of field 5 is not checked.
                        If ParseArray(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = ParseArray(0).Substring(0, 3)
                        .TrailingComment = Ln
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "DIM", "DPM"
                    ' This is the generated form of DIV: start, count, increment and temperature,
                    ' then two products from fields 4*5 and 6*7. Field 5 sets the type.
                    If CInt(NdStr) < 0 AndAlso CInt(ParseArray(2)) > 0 Then ParseArray(2) = "-" & ParseArray(2)
                    For I = 1 To CInt(ParseArray(1))
                        'If AbsNo >>> handled automatically
                        tmmNodes.Add(CurrentSubmodel & Math.Abs(CInt(NdStr) + (I - 1) * CInt(ParseArray(2))).ToString)
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NdStr) + (I - 1) * CInt(ParseArray(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = ParseArray(3)
                            Dim TStr As String = ParseArray(4) & "*" & ParseArray(5)
                            If TStr Like "A#*" Or TStr Like "A(#*)" Then TStr = CurrentSubmodel & TStr
                            .CapExpression = "1./(1./(" & TStr & ")+1./("
                            TStr = ParseArray(6) & "*" & ParseArray(7)
                            If TStr Like "A#*" Or TStr Like "A(#*)" Then TStr = CurrentSubmodel & TStr
                            .CapExpression = .CapExpression & TStr & "))"
                            If ParseArray(5) Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = Ln
                            .PreceedingComment = CurrentComment.Trim
                            If I = 1 Then
                                .TrailingComment = Ln
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next

                ' Only the temperature is stored; CapExpression keeps its default, and field 3 is
                ' read just for its sign.
                Case "BIV"
                    tmmNodes.Add(CurrentSubmodel & NdStr)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NdStr
                        .Submodel = CurrentSubmodel
                        .TempExpression = ParseArray(1)
                        If ParseArray(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = ParseArray(0).Substring(0, 3)
                        .TrailingComment = Ln
                        .PreceedingComment = CurrentComment.Trim
                    End With
                Case "BIM"
                    ' This has the same layout and combined capacitance as DIM, tagged "BIM".
                    If CInt(NdStr) < 0 AndAlso CInt(ParseArray(2)) > 0 Then ParseArray(2) = "-" & ParseArray(2)
                    For I = 1 To CInt(ParseArray(1))
                        'If AbsNo >>> handled automatically
                        tmmNodes.Add(CurrentSubmodel & Math.Abs(CInt(NdStr) + (I - 1) * CInt(ParseArray(2))).ToString)
                        With tmmNodes(tmmNodes.Count - 1)
                            .NodeNo = CInt(NdStr) + (I - 1) * CInt(ParseArray(2))
                            .Submodel = CurrentSubmodel
                            .TempExpression = ParseArray(3)
                            Dim TStr As String = ParseArray(4) & "*" & ParseArray(5)
                            If TStr Like "A#*" Or TStr Like "A(#*)" Then TStr = CurrentSubmodel & TStr
                            .CapExpression = "1./(1./(" & TStr & ")+1./("
                            TStr = ParseArray(6) & "*" & ParseArray(7)
                            If TStr Like "A#*" Or TStr Like "A(#*)" Then TStr = CurrentSubmodel & TStr
                            .CapExpression = .CapExpression & TStr & "))"
                            If ParseArray(5) Like "-*" Then
                                If .NodeNo < 0 Then
                                    .NodeType = "H"
                                Else
                                    .NodeType = "A"
                                End If
                            Else
                                If .NodeNo < 0 Then
                                    .NodeType = "B"
                                Else
                                    .NodeType = "D"
                                End If
                            End If
                            .TrailingComment = Ln
                            .PreceedingComment = CurrentComment.Trim
                            If I = 1 Then
                                .TrailingComment = Ln
                                .PreceedingComment = CurrentComment.Trim
                            End If
                        End With
                    Next

                ' Like BIV, only the temperature and a type from field 3 are set, with no
                ' capacitance.
                Case "SIT"
                    tmmNodes.Add(CurrentSubmodel & NdStr)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NdStr
                        .Submodel = CurrentSubmodel
                        .TempExpression = ParseArray(1)
                        If ParseArray(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = ParseArray(0).Substring(0, 3)
                        .TrailingComment = Ln
                        .PreceedingComment = CurrentComment.Trim
                    End With
                ' This is handled the same way as SIT and tagged "CYC".
                Case "CYC"

                    tmmNodes.Add(CurrentSubmodel & NdStr)
                    With tmmNodes(tmmNodes.Count - 1)
                        .NodeNo = NdStr
                        .Submodel = CurrentSubmodel
                        .TempExpression = ParseArray(1)
                        If ParseArray(3) Like "-*" Then
                            If .NodeNo < 0 Then
                                .NodeType = "H"
                            Else
                                .NodeType = "A"
                            End If
                        Else
                            If .NodeNo < 0 Then
                                .NodeType = "B"
                            Else
                                .NodeType = "D"
                            End If
                        End If
                        .NodeGenerationType = ParseArray(0).Substring(0, 3)
                        .TrailingComment = Ln
                        .PreceedingComment = CurrentComment.Trim
                    End With

            End Select
        End If ' line is a node generation record


        Exit Sub
' Reports the error together with the line being parsed, writes the same text to LogStream when
' one is open, and sets ErrorEncountered. The sub then returns normally instead of throwing.
Err_Handler:
        MsgBox("Error in ThermalModel.GetNode.  Last line read was " & Chr(13) & Chr(10) &
               InputStr & Chr(13) & Chr(10) & Err.Description & Chr(13) & Chr(10) & "at line number " & Err.Erl)
        If IsNothing(LogStream) = False Then LogStream.WriteLine(("Error in ThermalModel.GetNode.  Last line read was " & Chr(13) & Chr(10) &
               InputStr & Chr(13) & Chr(10) & Err.Description & Chr(13) & Chr(10) & "at line number " & Err.Erl))
        ErrorEncountered = True


    End Sub


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Presizes the capacity of both lists for the expected counts; it adds no entries.
    ''' </summary>
    Public Sub New(NodeSize As Long, CondSize As Long)
        tmmNodes.Capacity = NodeSize
        tmmConductors.Capacity = CondSize
    End Sub


End Class

End Namespace
