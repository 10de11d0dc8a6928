' Stand-in for Microsoft Excel's interop library (Microsoft.Office.Interop.Excel): the worksheet and
' its cell store. A cell keeps the value or formula the code writes (formulas as A1 text, R1C1 ones
' turned to A1; nothing is computed); number formats, fonts, borders and other formatting are plain
' settings kept per range.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet
        Inherits SheetBase
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxCols As Integer = 16384
        ''' <summary>Cell values and formulas keyed by Key(row, column).</summary>
        Friend ReadOnly Values As New Dictionary(Of Long, Object)
        Friend ReadOnly Formulas As New Dictionary(Of Long, String)
        ''' <summary>Formatting kept per range address, and number formats in the order they were set.</summary>
        Friend ReadOnly Formats As New Dictionary(Of String, RangeFormat)
        Friend ReadOnly NumberFormats As New List(Of KeyValuePair(Of Integer(), String))
        Friend ReadOnly Comments As New Dictionary(Of Long, Comment)
        Private ReadOnly _QueryTables As QueryTables
        Private ReadOnly _Shapes As Shapes
        Private ReadOnly _ChartObjects As ChartObjects
        Private ReadOnly _Names As Names
        Private ReadOnly _PageSetup As New PageSetup

        Friend Sub New(ByVal Owner As Workbook, ByVal SheetName As String)
            Book = Owner
            Name = SheetName
            _QueryTables = New QueryTables(Me)
            _Shapes = New Shapes(Me)
            _ChartObjects = New ChartObjects(Me)
            _Names = New Names(Me)
        End Sub

        Friend Shared Function Key(ByVal Row As Integer, ByVal Col As Integer) As Long
            Return CLng(Row) * 65536L + Col
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:C3"), Range("A:F"), Range("2:2"), Range(cell1, cell2) ...</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = ToRange(Cell1)
                If Cell2 Is Nothing Then Return a
                Dim b As Range = ToRange(Cell2)
                Return New Range(Me, Math.Min(a.R1, b.R1), Math.Min(a.C1, b.C1), Math.Max(a.R2, b.R2), Math.Max(a.C2, b.C2))
            End Get
        End Property

        Private Function ToRange(ByVal Cell As Object) As Range
            If TypeOf Cell Is Range Then Return CType(Cell, Range)
            Return ParseAddress(CStr(Cell))
        End Function

        Public ReadOnly Property QueryTables As QueryTables
            Get
                Return _QueryTables
            End Get
        End Property

        Public ReadOnly Property Shapes As Shapes
            Get
                Return _Shapes
            End Get
        End Property

        Public ReadOnly Property Names As Names
            Get
                Return _Names
            End Get
        End Property

        Public ReadOnly Property PageSetup As PageSetup
            Get
                Return _PageSetup
            End Get
        End Property

        ''' <summary>The pictures on the sheet; Pictures().Insert(file) adds one as a shape.</summary>
        Public ReadOnly Property Pictures As Pictures
            Get
                Return New Pictures(Me)
            End Get
        End Property

        Friend ReadOnly Property ChartObjects As ChartObjects
            Get
                Return _ChartObjects
            End Get
        End Property

        ''' <summary>No formula engine: the stand-in keeps formulas as text, so there is nothing to compute.</summary>
        Public Sub Calculate()
        End Sub

        ''' <summary>Parses an A1-style address on this sheet ("$A$1", "B2:D9", "A:F", "3:3"), with an
        ''' optional sheet prefix, or a defined name.</summary>
        Friend Function ParseAddress(ByVal Address As String) As Range
            Dim a As String = Address.Trim()
            If a.Contains("!") Then
                Dim sh As String = a.Substring(0, a.LastIndexOf("!"c)).Trim("'"c, "="c)
                a = a.Substring(a.LastIndexOf("!"c) + 1)
                Dim other As Worksheet = TryCast(Book.FindSheet(sh), Worksheet)
                ' In this stub, a sheet name before "!" that matches no sheet is dropped and the
                ' rest of the address is read on this sheet, whereas Excel fails on such an
                ' address.
                If other IsNot Nothing AndAlso other IsNot Me Then Return other.ParseAddress(a)
            End If
            Dim parts() As String = a.Replace("$", "").Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            If Not ParseRef(parts(0), r1, c1) Then
                Dim nm As Name = Nothing
                For Each n As Name In Book.Names.Items.Concat(_Names.Items)
                    If String.Equals(n.Name, a, StringComparison.OrdinalIgnoreCase) Then nm = n
                Next
                If nm IsNot Nothing AndAlso TypeOf nm.RefersTo Is String Then Return ParseAddress(CStr(nm.RefersTo))
                Throw New COMException("Method 'Range' of object '_Worksheet' failed", &H800A03EC)
            End If
            If parts.Length = 1 Then
                r2 = r1 : c2 = c1
            ElseIf Not ParseRef(parts(1), r2, c2) Then
                Throw New COMException("Method 'Range' of object '_Worksheet' failed", &H800A03EC)
            End If
            ' A reference with a row of zero, such as "A0", passes ParseRef and is widened here to
            ' the whole of column A, while Excel rejects "A0" as an address.
            If r1 = 0 Then r1 = 1 : r2 = MaxRows
            If c1 = 0 Then c1 = 1 : c2 = MaxCols
            Return New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
        End Function

        ''' <summary>"B7" gives row 7 and column 2; "B" gives column 2 with row 0; "7" row 7 with column 0.</summary>
        Friend Shared Function ParseRef(ByVal s As String, ByRef Row As Integer, ByRef Col As Integer) As Boolean
            Dim m As Match = Regex.Match(s.Trim(), "^([A-Za-z]{0,3})([0-9]{0,7})$")
            If Not m.Success OrElse s.Trim() = "" Then Return False
            Col = 0
            For Each ch As Char In m.Groups(1).Value.ToUpperInvariant()
                Col = Col * 26 + (AscW(ch) - 64)
            Next
            Row = If(m.Groups(2).Value = "", 0, CInt(m.Groups(2).Value))
            Return Col <= MaxCols AndAlso Row <= MaxRows
        End Function

        Friend Shared Function ColumnLetters(ByVal Col As Integer) As String
            Dim s As String = ""
            Do While Col > 0
                s = ChrW(65 + (Col - 1) Mod 26) & s
                Col = (Col - 1) \ 26
            Loop
            Return s
        End Function

        Friend Function GetFormat(ByVal Address As String) As RangeFormat
            Dim f As RangeFormat = Nothing
            If Not Formats.TryGetValue(Address, f) Then
                f = New RangeFormat()
                Formats(Address) = f
            End If
            Return f
        End Function

        ''' <summary>Stores what the code writes into one cell: a text starting with "=" is a formula,
        ''' a text that reads as a number becomes that number, a leading apostrophe keeps text as text.</summary>
        Friend Sub SetCell(ByVal Row As Integer, ByVal Col As Integer, ByVal Value As Object)
            Dim k As Long = Key(Row, Col)
            Formulas.Remove(k)
            If TypeOf Value Is String Then
                Dim s As String = CStr(Value)
                Dim d As Double
                If s.StartsWith("=") AndAlso s.Length > 1 Then
                    Formulas(k) = s
                    Values.Remove(k)
                    Return
                ElseIf s.StartsWith("'") Then
                    Value = s.Substring(1)
                ElseIf CellText.ParseNumber(s, Book.Application.DecimalSeparator, Book.Application.ThousandsSeparator, d) Then
                    Value = d
                End If
            ElseIf TypeOf Value Is Range Then
                Value = CType(Value, Range).Value
            End If
            If Value Is Nothing OrElse (TypeOf Value Is String AndAlso CStr(Value) = "") OrElse IsDBNull(Value) Then
                Values.Remove(k)
            Else
                Values(k) = Value
            End If
        End Sub

        ''' <summary>Reads back one field of a saved workbook (see CellText.Format).</summary>
        Friend Sub SetCellText(ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String)
            Dim d As Double
            If Text.StartsWith("'") Then
                Values(Key(Row, Col)) = Text.Substring(1)
            ElseIf Text.StartsWith("=") Then
                Formulas(Key(Row, Col)) = Text
            ElseIf CellText.ParseNumber(Text, ".", "", d) Then
                Values(Key(Row, Col)) = d
            ElseIf Text = "TRUE" OrElse Text = "FALSE" Then
                Values(Key(Row, Col)) = (Text = "TRUE")
            Else
                Values(Key(Row, Col)) = Text
            End If
        End Sub

        Friend Function GetValue(ByVal Row As Integer, ByVal Col As Integer) As Object
            Dim v As Object = Nothing
            Values.TryGetValue(Key(Row, Col), v)
            Return v
        End Function

        Friend Function GetFormula(ByVal Row As Integer, ByVal Col As Integer) As String
            Dim f As String = Nothing
            Formulas.TryGetValue(Key(Row, Col), f)
            Return f
        End Function

        ''' <summary>Keys of the cells with content inside a rectangle.</summary>
        Friend Function KeysIn(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer) As List(Of Long)
            Dim found As New List(Of Long)
            If CLng(R2 - R1 + 1) * (C2 - C1 + 1) <= Values.Count + Formulas.Count Then
                For r As Integer = R1 To R2
                    For c As Integer = C1 To C2
                        If Values.ContainsKey(Key(r, c)) OrElse Formulas.ContainsKey(Key(r, c)) Then found.Add(Key(r, c))
                    Next
                Next
                Return found
            End If
            For Each k As Long In Values.Keys.Concat(Formulas.Keys).Distinct()
                Dim r As Integer = CInt(k \ 65536L), c As Integer = CInt(k Mod 65536L)
                If r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2 Then found.Add(k)
            Next
            Return found
        End Function

        ''' <summary>Moves every cell inside the rectangle by (dRow, dCol); cells moved off the sheet are lost.</summary>
        Friend Sub ShiftCells(ByVal R1 As Integer, ByVal C1 As Integer, ByVal R2 As Integer, ByVal C2 As Integer, ByVal dRow As Integer, ByVal dCol As Integer)
            Dim keys As List(Of Long) = KeysIn(R1, C1, R2, C2)
            Dim vals As New Dictionary(Of Long, Object), fors As New Dictionary(Of Long, String)
            For Each k As Long In keys
                If Values.ContainsKey(k) Then vals(k) = Values(k) : Values.Remove(k)
                If Formulas.ContainsKey(k) Then fors(k) = Formulas(k) : Formulas.Remove(k)
            Next
            For Each k As Long In keys
                Dim r As Integer = CInt(k \ 65536L) + dRow, c As Integer = CInt(k Mod 65536L) + dCol
                If r < 1 OrElse c < 1 OrElse r > MaxRows OrElse c > MaxCols Then Continue For
                If vals.ContainsKey(k) Then Values(Key(r, c)) = vals(k)
                If fors.ContainsKey(k) Then Formulas(Key(r, c)) = fors(k)
            Next
        End Sub

        ''' <summary>The number format last set on a range holding the cell ("General" if none).</summary>
        Friend Function NumberFormatOf(ByVal Row As Integer, ByVal Col As Integer) As String
            For i As Integer = NumberFormats.Count - 1 To 0 Step -1
                Dim b() As Integer = NumberFormats(i).Key
                If Row >= b(0) AndAlso Row <= b(2) AndAlso Col >= b(1) AndAlso Col <= b(3) Then Return NumberFormats(i).Value
            Next
            Return "General"
        End Function

        ''' <summary>Writes "[name]" and then rows 1 to the last used row, each as its cells from column 1
        ''' to the row's last used cell, separated by tabs.</summary>
        Friend Overrides Sub WriteText(ByVal w As TextWriter)
            w.WriteLine("[" & Name & "]")
            Dim keys As List(Of Long) = Values.Keys.Concat(Formulas.Keys).Distinct().ToList()
            keys.Sort()
            Dim row As Integer = 0, col As Integer = 0
            Dim line As New Text.StringBuilder
            For Each k As Long In keys
                Dim r As Integer = CInt(k \ 65536L), c As Integer = CInt(k Mod 65536L)
                If r <> row Then
                    If row > 0 Then w.WriteLine(line.ToString())
                    For e As Integer = row + 1 To r - 1
                        w.WriteLine()
                    Next
                    line.Clear()
                    row = r
                    col = 1
                End If
                Do While col < c
                    line.Append(ControlChars.Tab)
                    col += 1
                Loop
                Dim f As String = Nothing, v As Object = Nothing
                Formulas.TryGetValue(k, f)
                Values.TryGetValue(k, v)
                line.Append(CellText.Format(v, f))
            Next
            If row > 0 Then w.WriteLine(line.ToString())
            For Each co As ChartObject In _ChartObjects.Items
                co.Chart.WriteChartText(w, "[ChartObject: " & co.Name & " on " & Name & "]")
            Next
        End Sub
    End Class

    ''' <summary>Formatting kept for one range address: plain settings.</summary>
    Friend Class RangeFormat
        Public ReadOnly Font As New Font
        Public ReadOnly Interior As New Interior
        Public ReadOnly Borders As New Borders
        Public HorizontalAlignment As Object = XlHAlign.xlHAlignGeneral
        Public VerticalAlignment As Object = XlVAlign.xlVAlignBottom
        Public WrapText As Object = False
        Public Orientation As Object = 0
        Public ColumnWidth As Object = 8.43
        Public RowHeight As Object = 15.0
        Public Hidden As Object = False
        Public MergeCells As Object = False
        Public Style As Object = "Normal"
        Public Validation As Validation
        Public FormatConditions As FormatConditions
    End Class

    Public Class Font
        Public Property Name As Object = "Calibri"
        Public Property Size As Object = 11
        Public Property Bold As Object = False
        Public Property Italic As Object = False
        Public Property Underline As Object = -4142
        Public Property Color As Object = 0
        Public Property ColorIndex As Object = Constants.xlAutomatic
        Public Property FontStyle As Object = "Regular"
    End Class

    Public Class Interior
        Public Property Color As Object = 16777215
        Public Property ColorIndex As Object = Constants.xlNone
        Public Property Pattern As Object = Constants.xlNone
    End Class

    Public Class Border
        Public Property LineStyle As Object = Constants.xlNone
        Public Property Weight As Object = XlBorderWeight.xlThin
        Public Property Color As Object = 0
        Public Property ColorIndex As Object = Constants.xlAutomatic
    End Class

    ''' <summary>The edges and inside lines of a range; a setting made on the collection applies to
    ''' every edge.</summary>
    Public Class Borders
        Private ReadOnly Items As New Dictionary(Of Integer, Border)

        Default Public ReadOnly Property Item(ByVal Index As Object) As Border
            Get
                Dim i As Integer = CInt(Index)
                If Not Items.ContainsKey(i) Then Items(i) = New Border
                Return Items(i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return 6
            End Get
        End Property

        Private Sub SetAll(ByVal Setter As Action(Of Border))
            For i As Integer = XlBordersIndex.xlEdgeLeft To XlBordersIndex.xlInsideHorizontal
                Setter(Item(i))
            Next
        End Sub

        Public Property LineStyle As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).LineStyle
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(b) b.LineStyle = value)
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).Weight
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(b) b.Weight = value)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).Color
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(b) b.Color = value)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).ColorIndex
            End Get
            Set(ByVal value As Object)
                SetAll(Sub(b) b.ColorIndex = value)
            End Set
        End Property
    End Class

    ''' <summary>A cell comment. The code sets its text late-bound as Comment.Text(Text:=...), a
    ''' method whose parameter has the method's own name, which Visual Basic cannot declare; the
    ''' stand-in answers that call dynamically.</summary>
    Public Class Comment
        Inherits System.Dynamic.DynamicObject
        Private ReadOnly _Shape As New Shape(Nothing, "Comment")
        Private _Text As String = ""
        Public Property Visible As Boolean

        Public ReadOnly Property Shape As Shape
            Get
                Return _Shape
            End Get
        End Property

        ''' <summary>Text([Text], [Start], [Overwrite]): sets the text from Start (replacing the rest,
        ''' or inserting when Overwrite is False) when a text is given, and returns the text.</summary>
        Public Overrides Function TryInvokeMember(ByVal binder As System.Dynamic.InvokeMemberBinder, ByVal args() As Object, ByRef result As Object) As Boolean
            If Not String.Equals(binder.Name, "Text", StringComparison.OrdinalIgnoreCase) Then Return False
            Dim names As New List(Of String)(binder.CallInfo.ArgumentNames)
            Dim pos() As String = {"Text", "Start", "Overwrite"}
            Dim a(2) As Object
            Dim unnamed As Integer = args.Length - names.Count
            For i As Integer = 0 To args.Length - 1
                If i < unnamed Then
                    a(i) = args(i)
                Else
                    a(Array.FindIndex(pos, Function(p) String.Equals(p, names(i - unnamed), StringComparison.OrdinalIgnoreCase))) = args(i)
                End If
            Next
            result = SetText(a(0), a(1), a(2))
            Return True
        End Function

        Friend Function SetText(ByVal Text As Object, ByVal Start As Object, ByVal Overwrite As Object) As String
            If Text IsNot Nothing Then
                Dim s As Integer = If(Start Is Nothing, 1, CInt(Start))
                Dim keep As String = Left(_Text, s - 1)
                If Overwrite Is Nothing OrElse CBool(Overwrite) Then
                    _Text = keep & CStr(Text)
                Else
                    _Text = keep & CStr(Text) & Mid(_Text, s)
                End If
            End If
            Return _Text
        End Function
    End Class

    Public Class Validation
        Public Property Type As Object
        Public Property AlertStyle As Object
        Public Property [Operator] As Object
        Public Property Formula1 As Object
        Public Property Formula2 As Object

        ''' <summary>
        ''' Here Add replaces any rule already kept for the range, while Excel raises an error when
        ''' a range that already has validation gets another Add without a Delete first.
        ''' </summary>
        Public Sub Add(ByVal Type As Object, Optional ByVal AlertStyle As Object = Nothing, Optional ByVal [Operator] As Object = Nothing,
                       Optional ByVal Formula1 As Object = Nothing, Optional ByVal Formula2 As Object = Nothing)
            Me.Type = Type : Me.AlertStyle = AlertStyle : Me.Operator = [Operator] : Me.Formula1 = Formula1 : Me.Formula2 = Formula2
        End Sub

        Public Sub Delete()
            Type = Nothing : AlertStyle = Nothing : [Operator] = Nothing : Formula1 = Nothing : Formula2 = Nothing
        End Sub
    End Class

    Public Class FormatConditions
        Friend ReadOnly Items As New List(Of FormatCondition)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As FormatCondition
            Get
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(ByVal Type As Object, Optional ByVal [Operator] As Object = Nothing, Optional ByVal Formula1 As Object = Nothing, Optional ByVal Formula2 As Object = Nothing) As FormatCondition
            Dim f As New FormatCondition With {.Type = Type, .Operator = [Operator], .Formula1 = Formula1, .Formula2 = Formula2}
            Items.Add(f)
            Return f
        End Function

        Public Sub Delete()
            Items.Clear()
        End Sub
    End Class

    Public Class FormatCondition
        Public Property Type As Object
        Public Property [Operator] As Object
        Public Property Formula1 As Object
        Public Property Formula2 As Object
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Interior As New Interior
        Public ReadOnly Property Borders As New Borders
    End Class

    Public Class PageSetup
        Public Property Orientation As Object = 1
        Public Property PrintTitleRows As Object = ""
        Public Property LeftMargin As Object = 50.4
        Public Property RightMargin As Object = 50.4
        Public Property TopMargin As Object = 54
        Public Property BottomMargin As Object = 54
        Public Property HeaderMargin As Object = 21.6
        Public Property FooterMargin As Object = 21.6
        Public Property CenterHeader As Object = ""
        Public Property CenterHorizontally As Object = False
        Public Property CenterVertically As Object = False
    End Class

End Namespace
