' Stand-in for Microsoft Excel's interop library (Microsoft.Office.Interop.Excel): Range, a rectangle
' of cells on a worksheet. Values and formulas go to the sheet's cell store; fill, copy, insert and
' delete move cell contents (A1 formulas have their relative references shifted, as Excel does);
' formatting is kept per range address.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Kind As RangeKind

        Friend Sub New(ByVal Owner As Worksheet, ByVal Row1 As Integer, ByVal Col1 As Integer, ByVal Row2 As Integer, ByVal Col2 As Integer, Optional ByVal RangeKind As RangeKind = RangeKind.Cells)
            Sheet = Owner
            R1 = Row1 : C1 = Col1 : R2 = Row2 : C2 = Col2
            Kind = RangeKind
        End Sub

        Private ReadOnly Property Fmt As RangeFormat
            Get
                Return Sheet.GetFormat(Address())
            End Get
        End Property

        Private ReadOnly Property IsSingle As Boolean
            Get
                Return R1 = R2 AndAlso C1 = C2
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Sheet.Application
            End Get
        End Property

        ''' <summary>Number of cells, or of rows/columns for a Rows/Columns range.</summary>
        Public ReadOnly Property Count As Integer
            Get
                Select Case Kind
                    Case RangeKind.Rows : Return R2 - R1 + 1
                    Case RangeKind.Columns : Return C2 - C1 + 1
                    ' Capped at Integer.MaxValue, so a whole sheet still gives a number, whereas
                    ' Excel's Count raises an overflow error there and CountLarge is needed.
                    Case Else : Return CInt(Math.Min(CLng(R2 - R1 + 1) * (C2 - C1 + 1), Integer.MaxValue))
                End Select
            End Get
        End Property

        ''' <summary>Item(row, column) is the cell at that position counted from the range's top left;
        ''' Item(i) is the i-th cell (row by row), row or column; Item("A:F") an address on the sheet.
        ''' Assigning to an item sets that cell's value.</summary>
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Return ItemRange(RowIndex, ColumnIndex)
            End Get
            Set(ByVal value As Object)
                ItemRange(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function ItemRange(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
            If TypeOf RowIndex Is String AndAlso ColumnIndex Is Nothing Then
                Dim s As String = CStr(RowIndex)
                If Kind = RangeKind.Columns AndAlso Not s.Contains(":") AndAlso Not Char.IsDigit(s(s.Length - 1)) Then s = s & ":" & s
                Dim a As Range = Sheet.ParseAddress(s)
                Return New Range(Sheet, a.R1, a.C1, a.R2, a.C2, Kind)
            End If
            If ColumnIndex IsNot Nothing Then
                Dim c As Integer
                If TypeOf ColumnIndex Is String Then
                    Dim r0 As Integer
                    Worksheet.ParseRef(CStr(ColumnIndex), r0, c)
                Else
                    c = CInt(ColumnIndex)
                End If
                Dim r As Integer = R1 + CInt(RowIndex) - 1
                c = C1 + c - 1
                Return New Range(Sheet, r, c, r, c)
            End If
            Dim i As Integer = CInt(RowIndex)
            Select Case Kind
                Case RangeKind.Rows
                    Return New Range(Sheet, R1 + i - 1, C1, R1 + i - 1, C2, RangeKind.Rows)
                Case RangeKind.Columns
                    Return New Range(Sheet, R1, C1 + i - 1, R2, C1 + i - 1, RangeKind.Columns)
                Case Else
                    Dim w As Integer = C2 - C1 + 1
                    Dim rr As Integer = R1 + (i - 1) \ w, cc As Integer = C1 + (i - 1) Mod w
                    Return New Range(Sheet, rr, cc, rr, cc)
            End Select
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, R1, 1, R2, Worksheet.MaxCols, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, Worksheet.MaxRows, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = Sheet.Range(Cell1, Cell2)
                Return New Range(Sheet, R1 + a.R1 - 1, C1 + a.C1 - 1, R1 + a.R2 - 1, C1 + a.C2 - 1)
            End Get
        End Property

        ''' <summary>"$A$1" or "$A$1:$C$4" (whole rows "$2:$2", whole columns "$A:$F").</summary>
        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = Nothing, Optional ByVal ColumnAbsolute As Object = Nothing,
                                         Optional ByVal ReferenceStyle As Object = Nothing, Optional ByVal External As Object = Nothing,
                                         Optional ByVal RelativeTo As Object = Nothing) As String
            Get
                Dim ra As String = If(RowAbsolute Is Nothing OrElse CBool(RowAbsolute), "$", "")
                Dim ca As String = If(ColumnAbsolute Is Nothing OrElse CBool(ColumnAbsolute), "$", "")
                Dim s As String
                If ReferenceStyle IsNot Nothing AndAlso CInt(ReferenceStyle) = XlReferenceStyle.xlR1C1 Then
                    ' R1C1 addresses come out absolute whatever RowAbsolute, ColumnAbsolute and
                    ' RelativeTo say, whereas Excel writes the relative parts as offsets in
                    ' brackets.
                    s = "R" & R1 & "C" & C1 & If(IsSingle, "", ":R" & R2 & "C" & C2)
                ElseIf C1 = 1 AndAlso C2 = Worksheet.MaxCols Then
                    s = ra & R1 & ":" & ra & R2
                ElseIf R1 = 1 AndAlso R2 = Worksheet.MaxRows Then
                    s = ca & Worksheet.ColumnLetters(C1) & ":" & ca & Worksheet.ColumnLetters(C2)
                Else
                    s = ca & Worksheet.ColumnLetters(C1) & ra & R1
                    If Not IsSingle Then s &= ":" & ca & Worksheet.ColumnLetters(C2) & ra & R2
                End If
                ' The book and sheet part is never quoted, whereas Excel puts it in single quotes
                ' when the sheet name holds spaces.
                If External IsNot Nothing AndAlso CBool(External) Then s = "[" & Sheet.Book.Name & "]" & Sheet.Name & "!" & s
                Return s
            End Get
        End Property

        ''' <summary>One cell: its value (Nothing when empty or when it holds a formula, which the
        ''' stand-in does not compute). Several cells: a 1-based 2-D array. Setting a 2-D (or 1-D, along
        ''' the first row) array fills the cells from the top left; any other value goes to every cell.</summary>
        Public Property Value(Optional ByVal RangeValueDataType As Object = Nothing) As Object
            Get
                If IsSingle Then Return Sheet.GetValue(R1, C1)
                ' Whole rows or columns are cut back to the last filled row or column, whereas
                ' Excel returns an array of the full size.
                Dim nr As Integer = If(R2 = Worksheet.MaxRows, LastRow() - R1 + 1, R2 - R1 + 1)
                Dim nc As Integer = If(C2 = Worksheet.MaxCols, LastCol() - C1 + 1, C2 - C1 + 1)
                Dim a As Array = Array.CreateInstance(GetType(Object), New Integer() {nr, nc}, New Integer() {1, 1})
                For r As Integer = 1 To nr
                    For c As Integer = 1 To nc
                        a.SetValue(Sheet.GetValue(R1 + r - 1, C1 + c - 1), r, c)
                    Next
                Next
                Return a
            End Get
            Set(ByVal value As Object)
                If TypeOf value Is Array AndAlso CType(value, Array).Rank = 2 Then
                    Dim a As Array = CType(value, Array)
                    Dim lr As Integer = a.GetLowerBound(0), lc As Integer = a.GetLowerBound(1)
                    ' Cells beyond the array's size keep their contents, whereas Excel fills them
                    ' with #N/A.
                    For r As Integer = 0 To Math.Min(R2 - R1, a.GetLength(0) - 1)
                        For c As Integer = 0 To Math.Min(C2 - C1, a.GetLength(1) - 1)
                            Sheet.SetCell(R1 + r, C1 + c, a.GetValue(lr + r, lc + c))
                        Next
                    Next
                ElseIf TypeOf value Is Array AndAlso Not TypeOf value Is String Then
                    Dim a As Array = CType(value, Array)
                    ' Only the first row receives a 1-D array, whereas Excel repeats it in every
                    ' row of the range.
                    For c As Integer = 0 To Math.Min(C2 - C1, a.Length - 1)
                        Sheet.SetCell(R1, C1 + c, a.GetValue(a.GetLowerBound(0) + c))
                    Next
                Else
                    ForEachCell(Sub(r, c) Sheet.SetCell(r, c, value))
                End If
            End Set
        End Property

        Public Property Value2 As Object
            Get
                ' Value2 gives exactly what Value gives, whereas in Excel it returns dates and
                ' currency values as plain Double numbers.
                Return Value()
            End Get
            Set(ByVal v As Object)
                Value() = v
            End Set
        End Property

        ''' <summary>The formula of the top left cell in A1 form (or its value as text). Setting a
        ''' formula on several cells writes it to each, relative references moved along.</summary>
        Public Property Formula As Object
            Get
                ' Only the top left cell is read even when the range has several cells, whereas
                ' Excel returns a 2-D array of formulas then.
                Dim f As String = Sheet.GetFormula(R1, C1)
                If f IsNot Nothing Then Return f
                Return CellText.Format(Sheet.GetValue(R1, C1), Nothing).TrimStart("'"c)
            End Get
            Set(ByVal value As Object)
                WriteFormula(value, False)
            End Set
        End Property

        Public Property FormulaR1C1 As Object
            Get
                ' The formula comes back in A1 form, the form the cells keep, whereas Excel
                ' returns it in R1C1 form.
                Return Formula
            End Get
            Set(ByVal value As Object)
                WriteFormula(value, True)
            End Set
        End Property

        Private Sub WriteFormula(ByVal value As Object, ByVal R1C1 As Boolean)
            If TypeOf value Is Array Then
                Me.Value = value
                Return
            End If
            ForEachCell(Sub(r, c)
                            Dim v As Object = value
                            If TypeOf v Is String AndAlso CStr(v).StartsWith("=") Then
                                v = If(R1C1, R1C1ToA1(CStr(v), r, c), ShiftA1(CStr(v), r - R1, c - C1))
                            End If
                            Sheet.SetCell(r, c, v)
                        End Sub)
        End Sub

        ''' <summary>The cell as displayed: numbers in the number format set on it ("General": up to
        ''' ten significant digits), texts as they are, formulas (not computed) and empty cells as "".</summary>
        Public ReadOnly Property Text As Object
            Get
                Dim v As Object = Sheet.GetValue(R1, C1)
                If v Is Nothing Then Return ""
                If TypeOf v Is String Then Return v
                If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
                Dim nf As String = Sheet.NumberFormatOf(R1, C1)
                If IsNumeric(v) Then
                    If nf = "General" OrElse nf = "@" Then Return CDbl(v).ToString("G10", CellText.Inv)
                    Return Microsoft.VisualBasic.Format(CDbl(v), nf)
                End If
                Return v.ToString()
            End Get
        End Property

        Public Property NumberFormat As Object
            Get
                ' Several cells give the top left cell's format, whereas Excel returns Null when
                ' their formats differ.
                Return Sheet.NumberFormatOf(R1, C1)
            End Get
            Set(ByVal value As Object)
                Sheet.NumberFormats.Add(New KeyValuePair(Of Integer(), String)(New Integer() {R1, C1, R2, C2}, CStr(value)))
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return Fmt.Font
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return Fmt.Interior
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return Fmt.Borders
            End Get
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return Fmt.HorizontalAlignment
            End Get
            Set(ByVal value As Object)
                Fmt.HorizontalAlignment = value
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return Fmt.VerticalAlignment
            End Get
            Set(ByVal value As Object)
                Fmt.VerticalAlignment = value
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return Fmt.WrapText
            End Get
            Set(ByVal value As Object)
                Fmt.WrapText = value
            End Set
        End Property

        Public Property Orientation As Object
            Get
                Return Fmt.Orientation
            End Get
            Set(ByVal value As Object)
                Fmt.Orientation = value
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                Return Fmt.ColumnWidth
            End Get
            Set(ByVal value As Object)
                Fmt.ColumnWidth = value
            End Set
        End Property

        Public Property RowHeight As Object
            Get
                Return Fmt.RowHeight
            End Get
            Set(ByVal value As Object)
                Fmt.RowHeight = value
            End Set
        End Property

        Public Property Hidden As Object
            Get
                Return Fmt.Hidden
            End Get
            Set(ByVal value As Object)
                Fmt.Hidden = value
            End Set
        End Property

        Public Property MergeCells As Object
            Get
                Return Fmt.MergeCells
            End Get
            Set(ByVal value As Object)
                Fmt.MergeCells = value
            End Set
        End Property

        Public Property Style As Object
            Get
                Return Fmt.Style
            End Get
            Set(ByVal value As Object)
                Fmt.Style = value
            End Set
        End Property

        Public ReadOnly Property Validation As Validation
            Get
                If Fmt.Validation Is Nothing Then Fmt.Validation = New Validation
                Return Fmt.Validation
            End Get
        End Property

        Public ReadOnly Property FormatConditions As FormatConditions
            Get
                If Fmt.FormatConditions Is Nothing Then Fmt.FormatConditions = New FormatConditions
                Return Fmt.FormatConditions
            End Get
        End Property

        ''' <summary>Setting a name defines it in the workbook, referring to this range.</summary>
        Public Property Name As Object
            Get
                For Each n As Name In Sheet.Book.Names.Items
                    If TypeOf n.RefersTo Is String AndAlso CStr(n.RefersTo) = "=" & Sheet.Name & "!" & Address() Then Return n
                Next
                Return Nothing
            End Get
            Set(ByVal value As Object)
                Sheet.Book.Names.Add(CStr(value), "=" & Sheet.Name & "!" & Address())
            End Set
        End Property

        Public ReadOnly Property Comment As Comment
            Get
                Dim c As Comment = Nothing
                Sheet.Comments.TryGetValue(Worksheet.Key(R1, C1), c)
                Return c
            End Get
        End Property

        ''' <summary>Adds a comment to the top left cell; as in Excel, a cell that already has one fails.</summary>
        Public Function AddComment(Optional ByVal Text As Object = Nothing) As Comment
            If Sheet.Comments.ContainsKey(Worksheet.Key(R1, C1)) Then Throw New COMException("Application-defined or object-defined error", &H800A03EC)
            Dim c As New Comment
            If Text IsNot Nothing Then c.SetText(Text, Nothing, Nothing)
            Sheet.Comments(Worksheet.Key(R1, C1)) = c
            Return c
        End Function

        Public Sub ClearComments()
            For Each k As Long In Sheet.Comments.Keys.ToList()
                Dim r As Integer = CInt(k \ 65536L), c As Integer = CInt(k Mod 65536L)
                If r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2 Then Sheet.Comments.Remove(k)
            Next
        End Sub

        Public Function ClearContents() As Object
            For Each k As Long In Sheet.KeysIn(R1, C1, R2, C2)
                Sheet.Values.Remove(k)
                Sheet.Formulas.Remove(k)
            Next
            Return True
        End Function

        Private Sub ClearFormats()
            Sheet.Formats.Remove(Address())
        End Sub

        Public Function Clear() As Object
            ClearContents()
            ClearFormats()
            ClearComments()
            Return True
        End Function

        ''' <summary>Copies the top row into the rows below it (A1 formulas move with the row).</summary>
        Public Function FillDown() As Object
            For c As Integer = C1 To C2
                For r As Integer = R1 + 1 To R2
                    ' Only the value or formula moves, whereas Excel's FillDown also copies the
                    ' source cell's formatting.
                    CopyCell(R1, c, r, c)
                Next
            Next
            Return True
        End Function

        Public Function FillRight() As Object
            For r As Integer = R1 To R2
                For c As Integer = C1 + 1 To C2
                    CopyCell(r, C1, r, c)
                Next
            Next
            Return True
        End Function

        Private Sub CopyCell(ByVal FromRow As Integer, ByVal FromCol As Integer, ByVal ToRow As Integer, ByVal ToCol As Integer, Optional ByVal FromSheet As Worksheet = Nothing)
            Dim src As Worksheet = If(FromSheet, Sheet)
            Dim f As String = src.GetFormula(FromRow, FromCol)
            If f IsNot Nothing Then
                Sheet.SetCell(ToRow, ToCol, ShiftA1(f, ToRow - FromRow, ToCol - FromCol))
            Else
                Sheet.SetCell(ToRow, ToCol, src.GetValue(FromRow, FromCol))
            End If
        End Sub

        ''' <summary>Moves the relative A1 references of a formula by (dRow, dCol), leaving texts in
        ''' quotes, function names and $-fixed parts alone.</summary>
        Friend Shared Function ShiftA1(ByVal Formula As String, ByVal dRow As Integer, ByVal dCol As Integer) As String
            If dRow = 0 AndAlso dCol = 0 Then Return Formula
            Dim parts() As String = Formula.Split(""""c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = Regex.Replace(parts(i), "(?<![A-Za-z0-9_.$])(\$?)([A-Za-z]{1,3})(\$?)([0-9]{1,7})(?![A-Za-z0-9_(])",
                    Function(m)
                        Dim r, c As Integer
                        If Not Worksheet.ParseRef(m.Groups(2).Value & m.Groups(4).Value, r, c) Then Return m.Value
                        If m.Groups(1).Value = "" Then c += dCol
                        If m.Groups(3).Value = "" Then r += dRow
                        If r < 1 OrElse c < 1 Then Return "#REF!"
                        Return m.Groups(1).Value & Worksheet.ColumnLetters(c) & m.Groups(3).Value & r
                    End Function)
            Next
            Return String.Join("""", parts)
        End Function

        ''' <summary>An R1C1 formula written into cell (Row, Col) in A1 form, which is how the stand-in
        ''' keeps formulas: "R[1]C" and "RC[-2]" are relative, "R2C8" absolute ("$H$2").</summary>
        Friend Shared Function R1C1ToA1(ByVal Formula As String, ByVal Row As Integer, ByVal Col As Integer) As String
            Dim parts() As String = Formula.Split(""""c)
            For i As Integer = 0 To parts.Length - 1 Step 2
                parts(i) = Regex.Replace(parts(i), "(?<![A-Za-z0-9_.$])[Rr](\[-?[0-9]+\]|[0-9]+)?[Cc](\[-?[0-9]+\]|[0-9]+)?(?![A-Za-z0-9_(])",
                    Function(m)
                        Dim rAbs As Boolean = m.Groups(1).Success AndAlso Not m.Groups(1).Value.StartsWith("[")
                        Dim cAbs As Boolean = m.Groups(2).Success AndAlso Not m.Groups(2).Value.StartsWith("[")
                        Dim r As Integer = If(Not m.Groups(1).Success, Row, If(rAbs, CInt(m.Groups(1).Value), Row + CInt(m.Groups(1).Value.Trim("["c, "]"c))))
                        Dim c As Integer = If(Not m.Groups(2).Success, Col, If(cAbs, CInt(m.Groups(2).Value), Col + CInt(m.Groups(2).Value.Trim("["c, "]"c))))
                        If r < 1 OrElse c < 1 Then Return "#REF!"
                        Return If(cAbs, "$", "") & Worksheet.ColumnLetters(c) & If(rAbs, "$", "") & r
                    End Function)
            Next
            Return String.Join("""", parts)
        End Function

        ''' <summary>Copy(Destination) copies the cells there; Copy() keeps the range for PasteSpecial.</summary>
        Public Function Copy(Optional ByVal Destination As Object = Nothing) As Object
            If Destination Is Nothing Then
                Sheet.Application.CopiedRange = Me
            Else
                ' Only values and formulas reach the destination, whereas Excel also copies
                ' formatting and comments.
                CType(Destination, Range).PasteFrom(Me)
            End If
            Return True
        End Function

        Public Function PasteSpecial(Optional ByVal Paste As Object = Nothing, Optional ByVal Operation As Object = Nothing,
                                     Optional ByVal SkipBlanks As Object = Nothing, Optional ByVal Transpose As Object = Nothing) As Object
            Dim src As Range = Sheet.Application.CopiedRange
            If src Is Nothing Then Throw New COMException("PasteSpecial method of Range class failed", &H800A03EC)
            Dim p As Integer = If(Paste Is Nothing, XlPasteType.xlPasteAll, CInt(Paste))
            ' No formats are copied for any Paste type, and Operation, SkipBlanks and Transpose
            ' are ignored, whereas Excel applies all of them.
            If p <> XlPasteType.xlPasteFormats Then PasteFrom(src, p = XlPasteType.xlPasteValues)
            Return True
        End Function

        Private Sub PasteFrom(ByVal Src As Range, Optional ByVal ValuesOnly As Boolean = False)
            Dim nr As Integer = Math.Min(Src.R2, Src.LastRow()) - Src.R1, nc As Integer = Math.Min(Src.C2, Src.LastCol()) - Src.C1
            Dim cells As New List(Of Object())
            For r As Integer = 0 To nr
                For c As Integer = 0 To nc
                    cells.Add(New Object() {r, c, Src.Sheet.GetValue(Src.R1 + r, Src.C1 + c), Src.Sheet.GetFormula(Src.R1 + r, Src.C1 + c)})
                Next
            Next
            For Each x As Object() In cells
                Dim r As Integer = R1 + CInt(x(0)), c As Integer = C1 + CInt(x(1))
                If x(3) IsNot Nothing AndAlso Not ValuesOnly Then
                    Sheet.SetCell(r, c, ShiftA1(CStr(x(3)), r - Src.R1 - CInt(x(0)), c - Src.C1 - CInt(x(1))))
                Else
                    Sheet.SetCell(r, c, x(2))
                End If
            Next
        End Sub

        ''' <summary>Inserts cells here, moving the cells at and after the range down (whole rows, or
        ''' Shift xlShiftDown) or to the right (whole columns, or xlShiftToRight).</summary>
        Public Function Insert(Optional ByVal Shift As Object = Nothing, Optional ByVal CopyOrigin As Object = Nothing) As Object
            If DownOrUp(Shift, XlInsertShiftDirection.xlShiftDown) Then
                Sheet.ShiftCells(R1, C1, Worksheet.MaxRows, C2, R2 - R1 + 1, 0)
            Else
                Sheet.ShiftCells(R1, C1, R2, Worksheet.MaxCols, 0, C2 - C1 + 1)
            End If
            Return True
        End Function

        ''' <summary>Deletes the cells, moving the cells below up (whole rows, or xlShiftUp) or the
        ''' cells to the right leftwards (whole columns, or any other Shift).</summary>
        Public Function Delete(Optional ByVal Shift As Object = Nothing) As Object
            ClearContents()
            If DownOrUp(Shift, XlDeleteShiftDirection.xlShiftUp) Then
                Sheet.ShiftCells(R2 + 1, C1, Worksheet.MaxRows, C2, -(R2 - R1 + 1), 0)
            Else
                Sheet.ShiftCells(R1, C2 + 1, R2, Worksheet.MaxCols, 0, -(C2 - C1 + 1))
            End If
            Return True
        End Function

        Private Function DownOrUp(ByVal Shift As Object, ByVal Vertical As Integer) As Boolean
            If C1 = 1 AndAlso C2 = Worksheet.MaxCols Then Return True
            If R1 = 1 AndAlso R2 = Worksheet.MaxRows Then Return False
            If Shift IsNot Nothing Then Return CInt(Shift) = Vertical
            Return C2 - C1 >= R2 - R1
        End Function

        Public Function [Select]() As Object
            ' The sheet is activated first, whereas Excel fails to select a range on a sheet that
            ' is not active.
            Sheet.Activate()
            Sheet.Application.Selection = Me
            Return True
        End Function

        Public Function Activate() As Object
            ' Activate replaces the selection, whereas in Excel activating a cell inside the
            ' current selection only moves the active cell.
            Return [Select]()
        End Function

        Public Function Merge(Optional ByVal Across As Object = Nothing) As Object
            Fmt.MergeCells = True
            Return True
        End Function

        Public Function AutoFit() As Object
            ' Column widths and row heights stay as they are, whereas Excel resizes them to fit
            ' the contents.
            Return True
        End Function

        Public Function AutoFilter(Optional ByVal Field As Object = Nothing, Optional ByVal Criteria1 As Object = Nothing, Optional ByVal [Operator] As Object = Nothing,
                                   Optional ByVal Criteria2 As Object = Nothing, Optional ByVal VisibleDropDown As Object = Nothing) As Object
            ' Nothing is filtered, whereas Excel adds filter drop-downs and hides the rows that
            ' fail the criteria.
            Return True
        End Function

        Public Function Calculate() As Object
            ' Formulas are never computed here, unlike Excel.
            Return True
        End Function

        Private Sub ForEachCell(ByVal Action As Action(Of Integer, Integer))
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    Action(r, c)
                Next
            Next
        End Sub

        Private Function LastRow() As Integer
            Dim m As Integer = R1
            For Each k As Long In Sheet.KeysIn(R1, C1, R2, C2)
                m = Math.Max(m, CInt(k \ 65536L))
            Next
            Return m
        End Function

        Private Function LastCol() As Integer
            Dim m As Integer = C1
            For Each k As Long In Sheet.KeysIn(R1, C1, R2, C2)
                m = Math.Max(m, CInt(k Mod 65536L))
            Next
            Return m
        End Function
    End Class

End Namespace
