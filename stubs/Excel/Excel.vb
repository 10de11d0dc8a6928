' Stand-in for Microsoft Excel's interop library (Microsoft.Office.Interop.Excel): Excel is not on
' this machine. This file holds the application, its workbooks and the sheet collections. Cells keep
' what the code writes; Workbook.SaveAs/Save write every sheet as plain text ("[Sheet name]" then one
' tab-separated line per row; chart sheets as "[Chart: name]" with their settings), and
' Workbooks.Open reads that text back.
Imports System.Globalization
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly _Workbooks As Workbooks
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property UseSystemSeparators As Boolean = True
        Public Property DecimalSeparator As String = "."
        Public Property ThousandsSeparator As String = ","
        Public Property MaxChange As Double = 0.001
        Public Property Calculation As XlCalculation = XlCalculation.xlCalculationAutomatic
        Public Property ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1
        ''' <summary>The object last selected (a range, sheet, series, shape ...).</summary>
        Public Property Selection As Object
        ''' <summary>Range last copied by Range.Copy() without a destination, for PasteSpecial.</summary>
        Friend CopiedRange As Range

        Public Sub New()
            _Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Version As String
            Get
                ' The version is fixed at "16.0" in this stub, while Excel reports the version
                ' that is actually installed.
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _Workbooks
            End Get
        End Property

        Public Property ActiveWorkbook As Workbook

        ''' <summary>No formula engine: formulas are kept as text, so there is nothing to compute.</summary>
        Public Sub Calculate()
        End Sub

        Public Sub Quit()
            Do While _Workbooks.Count > 0
                _Workbooks.Item(1).Close(False)
            Loop
        End Sub
    End Class

    ''' <summary>Assigned with New Excel.ApplicationClass; the same application.</summary>
    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Private ReadOnly App As Application
        Friend ReadOnly Items As New List(Of Workbook)
        Private Counter As Integer

        Friend Sub New(ByVal Owner As Application)
            App = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then
                    For Each b As Workbook In Items
                        If String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return b
                    Next
                    Throw New COMException("Invalid index.", &H8002000B)
                End If
                ' A number outside 1 to Count reaches List indexing here and throws
                ' ArgumentOutOfRangeException in this stub, whereas Excel raises a COMException
                ' for a bad index.
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>A new workbook with one empty sheet.</summary>
        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            ' Template is ignored in this stub, so every new workbook gets exactly one empty
            ' worksheet, whereas Excel builds the workbook from the given template or sheet type.
            Counter += 1
            Dim b As New Workbook(App, "Book" & Counter)
            b.Worksheets.Add()
            Items.Add(b)
            App.ActiveWorkbook = b
            Return b
        End Function

        ''' <summary>Opens a workbook saved by this stand-in (see Workbook.WriteText). Any other text file
        ''' opens as one sheet named after the file, its lines split at tabs.</summary>
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing,
                             Optional ByVal IgnoreReadOnlyRecommended As Object = Nothing, Optional ByVal Origin As Object = Nothing, Optional ByVal Delimiter As Object = Nothing,
                             Optional ByVal Editable As Object = Nothing, Optional ByVal Notify As Object = Nothing, Optional ByVal Converter As Object = Nothing,
                             Optional ByVal AddToMru As Object = Nothing, Optional ByVal Local As Object = Nothing, Optional ByVal CorruptLoad As Object = Nothing) As Workbook
            ' All optional arguments (ReadOnly, Password, Format, Delimiter and the rest) are
            ' ignored in this stub, and only plain text is read; Excel honours these arguments and
            ' opens real workbook file formats.
            If Not File.Exists(Filename) Then Throw New COMException("'" & Filename & "' could not be found.", &H800A03EC)
            Dim b As New Workbook(App, Path.GetFileName(Filename))
            b.SetPath(Path.GetFullPath(Filename))
            b.ReadText(Filename)
            Items.Add(b)
            App.ActiveWorkbook = b
            Return b
        End Function

        Public Sub Close()
            Do While Items.Count > 0
                Items(0).Close(False)
            Loop
        End Sub

        Friend Sub Remove(ByVal b As Workbook)
            Items.Remove(b)
            If App.ActiveWorkbook Is b Then App.ActiveWorkbook = If(Items.Count > 0, Items(Items.Count - 1), Nothing)
        End Sub
    End Class

    Public Class Workbook
        Private ReadOnly App As Application
        ''' <summary>Worksheets and chart sheets in tab order.</summary>
        Friend ReadOnly Items As New List(Of SheetBase)
        Private _Name, _FullName As String
        Private _Sheets As Sheets
        Private _Worksheets As Worksheets
        Private _Charts As Charts
        Private _Names As Names
        Private _Windows As Windows
        Private SheetCounter, ChartCounter As Integer
        Public Property ActiveSheet As Object

        Friend Sub New(ByVal Owner As Application, ByVal BookName As String)
            App = Owner
            _Name = BookName
            _Sheets = New Sheets(Me)
            _Worksheets = New Worksheets(Me)
            _Charts = New Charts(Me)
            _Names = New Names(Me)
            _Windows = New Windows(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Name As String
            Get
                Return _Name
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return If(_FullName, _Name)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                If _FullName Is Nothing Then Return ""
                Return IO.Path.GetDirectoryName(_FullName)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return _Sheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Worksheets
            Get
                Return _Worksheets
            End Get
        End Property

        Public ReadOnly Property Charts As Charts
            Get
                Return _Charts
            End Get
        End Property

        Public ReadOnly Property Names As Names
            Get
                Return _Names
            End Get
        End Property

        Public ReadOnly Property Windows As Windows
            Get
                Return _Windows
            End Get
        End Property

        Public Sub Activate()
            App.ActiveWorkbook = Me
        End Sub

        Friend Sub SetPath(ByVal FullPath As String)
            _FullName = FullPath
            _Name = IO.Path.GetFileName(FullPath)
        End Sub

        ''' <summary>Writes the workbook as plain text to Filename, which becomes its path.</summary>
        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                          Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing,
                          Optional ByVal AccessMode As Object = Nothing, Optional ByVal ConflictResolution As Object = Nothing, Optional ByVal AddToMru As Object = Nothing,
                          Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing, Optional ByVal Local As Object = Nothing)
            ' FileFormat, Password, AccessMode and the other options are ignored in this stub: the
            ' file is always written as plain text whatever its extension, unlike Excel, which
            ' writes the requested format.
            If Filename IsNot Nothing Then SetPath(IO.Path.GetFullPath(CStr(Filename)))
            Save()
        End Sub

        ''' <summary>Writes the workbook to its path (a never saved workbook goes to the current directory).</summary>
        Public Sub Save()
            If _FullName Is Nothing Then SetPath(IO.Path.GetFullPath(_Name & ".xlsx"))
            Using w As New StreamWriter(_FullName, False)
                WriteText(w)
            End Using
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
            ' If SaveChanges is omitted, this stub closes without saving and without asking,
            ' whereas Excel prompts the user when the workbook has unsaved changes and alerts are
            ' on.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) Then
                If Filename IsNot Nothing Then SetPath(IO.Path.GetFullPath(CStr(Filename)))
                Save()
            End If
            App.Workbooks.Remove(Me)
        End Sub

        Friend Sub WriteText(ByVal w As TextWriter)
            For Each s As SheetBase In Items
                s.WriteText(w)
            Next
        End Sub

        Friend Sub ReadText(ByVal Filename As String)
            Dim lines() As String = File.ReadAllLines(Filename)
            Dim ws As Worksheet = Nothing, row As Integer
            Dim headers As Boolean = lines.Length > 0 AndAlso lines(0).StartsWith("[") AndAlso lines(0).EndsWith("]")
            If Not headers Then
                ws = CType(Worksheets.Add(), Worksheet)
                ws.Name = Left(IO.Path.GetFileNameWithoutExtension(Filename), 31)
            End If
            For Each line As String In lines
                If headers AndAlso line.StartsWith("[") AndAlso line.EndsWith("]") Then
                    Dim n As String = line.Substring(1, line.Length - 2)
                    If n.StartsWith("ChartObject: ") Then
                        ws = Nothing
                    ElseIf n.StartsWith("Chart: ") Then
                        Dim c As Chart = CType(Charts.Add(After:=If(Items.Count > 0, Items(Items.Count - 1), Nothing)), Chart)
                        c.Name = n.Substring(7)
                        ws = Nothing
                    Else
                        ws = CType(Worksheets.Add(After:=If(Items.Count > 0, Items(Items.Count - 1), Nothing)), Worksheet)
                        ws.Name = n
                    End If
                    row = 0
                ElseIf ws IsNot Nothing Then
                    row += 1
                    Dim f() As String = line.Split(ControlChars.Tab)
                    For c As Integer = 0 To f.Length - 1
                        If f(c) <> "" Then ws.SetCellText(row, c + 1, f(c))
                    Next
                End If
            Next
            If Items.Count > 0 Then ActiveSheet = Items(0)
        End Sub

        ''' <summary>Adds a worksheet or chart sheet before Before, after After, or else before the
        ''' active sheet; the new sheet becomes the active one.</summary>
        Friend Function AddSheet(ByVal IsChart As Boolean, ByVal Before As Object, ByVal After As Object, ByVal Count As Object) As SheetBase
            Dim n As Integer = If(Count Is Nothing, 1, CInt(Count))
            Dim s As SheetBase = Nothing
            For k As Integer = 1 To n
                Dim nm As String
                If IsChart Then
                    Do
                        ChartCounter += 1
                        nm = "Chart" & ChartCounter
                    Loop While FindSheet(nm) IsNot Nothing
                    s = New Chart(Me, nm)
                Else
                    Do
                        SheetCounter += 1
                        nm = "Sheet" & SheetCounter
                    Loop While FindSheet(nm) IsNot Nothing
                    s = New Worksheet(Me, nm)
                End If
                Dim pos As Integer
                If Before IsNot Nothing Then
                    pos = Items.IndexOf(CType(Before, SheetBase))
                ElseIf After IsNot Nothing Then
                    pos = Items.IndexOf(CType(After, SheetBase)) + 1
                ElseIf ActiveSheet IsNot Nothing AndAlso Items.Contains(CType(ActiveSheet, SheetBase)) Then
                    pos = Items.IndexOf(CType(ActiveSheet, SheetBase))
                Else
                    pos = 0
                End If
                Items.Insert(pos, s)
                ActiveSheet = s
            Next
            Return s
        End Function

        ''' <summary>Puts an existing chart back among the sheets, before the active sheet.</summary>
        Friend Sub AddSheetObject(ByVal s As SheetBase)
            Dim pos As Integer = 0
            If ActiveSheet IsNot Nothing AndAlso Items.Contains(CType(ActiveSheet, SheetBase)) Then pos = Items.IndexOf(CType(ActiveSheet, SheetBase))
            Items.Insert(pos, s)
            ActiveSheet = s
        End Sub

        Friend Function FindSheet(ByVal SheetName As String) As SheetBase
            For Each s As SheetBase In Items
                If String.Equals(s.Name, SheetName, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function

        Friend Sub RemoveSheet(ByVal s As SheetBase)
            Dim i As Integer = Items.IndexOf(s)
            Items.Remove(s)
            If ActiveSheet Is s Then ActiveSheet = If(Items.Count = 0, Nothing, Items(Math.Min(i, Items.Count - 1)))
        End Sub

        ''' <summary>Item lookup shared by the sheet collections: a 1-based position among the sheets
        ''' of that kind, or a name (compared without case).</summary>
        Friend Function SheetItem(ByVal Index As Object, ByVal Kind As Type) As SheetBase
            Dim list As List(Of SheetBase) = Items.FindAll(Function(s) Kind.IsInstanceOfType(s))
            If TypeOf Index Is String Then
                For Each s As SheetBase In list
                    If String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) Then Return s
                Next
            Else
                Dim i As Integer = CInt(Index)
                If i >= 1 AndAlso i <= list.Count Then Return list(i - 1)
            End If
            Throw New COMException("Invalid index.", &H8002000B)
        End Function

        Friend Function SheetCount(ByVal Kind As Type) As Integer
            Return Items.FindAll(Function(s) Kind.IsInstanceOfType(s)).Count
        End Function
    End Class

    ''' <summary>What worksheets and chart sheets share: a name unique in the workbook, a tab position,
    ''' visibility, activation and deletion.</summary>
    Public MustInherit Class SheetBase
        Friend Book As Workbook
        Private _Name As String
        Public Property Visible As XlSheetVisibility = XlSheetVisibility.xlSheetVisible

        Public Property Name As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                If Book IsNot Nothing Then
                    Dim other As SheetBase = Book.FindSheet(value)
                    If value = "" OrElse value.Length > 31 OrElse (other IsNot Nothing AndAlso other IsNot Me) OrElse value.IndexOfAny("[]:*?/\".ToCharArray()) >= 0 Then
                        Throw New COMException("Cannot rename a sheet to '" & value & "'.", &H800A03EC)
                    End If
                End If
                _Name = value
            End Set
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return Book
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Book.Application
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return Book.Items.IndexOf(Me) + 1
            End Get
        End Property

        Public Sub Activate()
            Book.ActiveSheet = Me
            Book.Application.ActiveWorkbook = Book
        End Sub

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            Activate()
            Book.Application.Selection = Me
        End Sub

        ''' <summary>
        ''' This stub removes the sheet without any confirmation and even when it is the workbook's
        ''' last sheet; Excel asks before deleting (with alerts on) and refuses to remove the last
        ''' visible sheet.
        ''' </summary>
        Public Overridable Sub Delete()
            Book.RemoveSheet(Me)
        End Sub

        ''' <summary>
        ''' With neither Before nor After, this stub moves the sheet to the end of the same
        ''' workbook, whereas Excel moves it into a new workbook of its own.
        ''' </summary>
        Public Sub Move(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing)
            Book.Items.Remove(Me)
            If Before IsNot Nothing Then
                Book.Items.Insert(Book.Items.IndexOf(CType(Before, SheetBase)), Me)
            ElseIf After IsNot Nothing Then
                Book.Items.Insert(Book.Items.IndexOf(CType(After, SheetBase)) + 1, Me)
            Else
                Book.Items.Add(Me)
            End If
        End Sub

        Friend MustOverride Sub WriteText(ByVal w As TextWriter)
    End Class

    ''' <summary>All sheets of a workbook, worksheets and chart sheets.</summary>
    Public Class Sheets
        Private ReadOnly Book As Workbook

        Friend Sub New(ByVal Owner As Workbook)
            Book = Owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                Return Book.SheetItem(Index, GetType(SheetBase))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Book.Items.Count
            End Get
        End Property

        ''' <summary>Adds worksheets (Type -4109, xlChart, adds chart sheets).</summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            ' Only xlChart is recognised in this stub, and any other Type value adds worksheets;
            ' Excel also accepts other sheet types and a template file path as Type.
            Return Book.AddSheet(Type IsNot Nothing AndAlso CInt(Type) = -4109, Before, After, Count)
        End Function
    End Class

    Public Class Worksheets
        Private ReadOnly Book As Workbook

        Friend Sub New(ByVal Owner As Workbook)
            Book = Owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                Return CType(Book.SheetItem(Index, GetType(Worksheet)), Worksheet)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Book.SheetCount(GetType(Worksheet))
            End Get
        End Property

        ''' <summary>
        ''' Type is ignored in this stub, so only worksheets are ever added here.
        ''' </summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Return Book.AddSheet(False, Before, After, Count)
        End Function
    End Class

    Public Class Charts
        Private ReadOnly Book As Workbook

        Friend Sub New(ByVal Owner As Workbook)
            Book = Owner
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Chart
            Get
                Return CType(Book.SheetItem(Index, GetType(Chart)), Chart)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Book.SheetCount(GetType(Chart))
            End Get
        End Property

        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing) As Object
            Return Book.AddSheet(True, Before, After, Count)
        End Function
    End Class

    ''' <summary>The workbook's windows: one window, whose settings are kept.</summary>
    Public Class Windows
        Private ReadOnly One As Window

        Friend Sub New(ByVal Owner As Workbook)
            One = New Window(Owner)
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return 1
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Window
            Get
                If CInt(Index) <> 1 Then Throw New COMException("Invalid index.", &H8002000B)
                Return One
            End Get
        End Property
    End Class

    Public Class Window
        Private ReadOnly Book As Workbook
        Public Property Visible As Boolean = True
        Public Property WindowState As XlWindowState = XlWindowState.xlNormal
        Public Property FreezePanes As Boolean

        Friend Sub New(ByVal Owner As Workbook)
            Book = Owner
        End Sub

        Public Sub Activate()
            Book.Activate()
        End Sub
    End Class

    ''' <summary>Defined names of a workbook or sheet: name and what it refers to.</summary>
    Public Class Names
        Private ReadOnly Owner As Object
        Friend ReadOnly Items As New List(Of Name)

        Friend Sub New(ByVal NameOwner As Object)
            Owner = NameOwner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Name
            Get
                If TypeOf Index Is String Then
                    Dim n As Name = Items.Find(Function(x) String.Equals(x.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If n Is Nothing Then Throw New COMException("Invalid index.", &H8002000B)
                    Return n
                End If
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        Public Function Add(Optional ByVal Name As Object = Nothing, Optional ByVal RefersTo As Object = Nothing, Optional ByVal Visible As Object = Nothing,
                            Optional ByVal MacroType As Object = Nothing, Optional ByVal ShortcutKey As Object = Nothing, Optional ByVal Category As Object = Nothing,
                            Optional ByVal NameLocal As Object = Nothing, Optional ByVal RefersToLocal As Object = Nothing, Optional ByVal CategoryLocal As Object = Nothing,
                            Optional ByVal RefersToR1C1 As Object = Nothing, Optional ByVal RefersToR1C1Local As Object = Nothing) As Name
            Items.RemoveAll(Function(x) String.Equals(x.Name, CStr(Name), StringComparison.OrdinalIgnoreCase))
            Dim n As New Name(Me) With {.Name = CStr(Name), .RefersTo = RefersTo, .RefersToR1C1 = RefersToR1C1}
            If Visible IsNot Nothing Then n.Visible = CBool(Visible)
            Items.Add(n)
            Return n
        End Function
    End Class

    Public Class Name
        Private ReadOnly Owner As Names
        Public Property Name As String
        Public Property RefersTo As Object
        Public Property RefersToR1C1 As Object
        Public Property Visible As Boolean = True

        Friend Sub New(ByVal Collection As Names)
            Owner = Collection
        End Sub

        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>How the stand-in writes and reads cell contents as text.</summary>
    Friend Module CellText
        Friend ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>A cell as saved: numbers in invariant form, formulas as written, texts that would
        ''' read back as something else with a leading apostrophe; tabs and line breaks become spaces.</summary>
        Friend Function Format(ByVal Value As Object, ByVal Formula As String) As String
            If Formula IsNot Nothing Then Return Clean(Formula)
            If Value Is Nothing Then Return ""
            If TypeOf Value Is String Then
                Dim s As String = CStr(Value)
                Dim d As Double
                If s.StartsWith("=") OrElse s.StartsWith("'") OrElse s.StartsWith("[") OrElse (s <> "" AndAlso ParseNumber(s, ".", ",", d)) Then s = "'" & s
                Return Clean(s)
            End If
            If TypeOf Value Is Boolean Then Return If(CBool(Value), "TRUE", "FALSE")
            If TypeOf Value Is Double Then Return CDbl(Value).ToString("R", Inv)
            If TypeOf Value Is Single Then Return CSng(Value).ToString("R", Inv)
            If TypeOf Value Is Date Then Return CDate(Value).ToString("yyyy-MM-dd HH:mm:ss", Inv)
            If TypeOf Value Is IFormattable Then Return CType(Value, IFormattable).ToString(Nothing, Inv)
            Return Clean(Value.ToString())
        End Function

        Private Function Clean(ByVal s As String) As String
            Return s.Replace(ControlChars.Tab, " "c).Replace(ControlChars.CrLf, " ").Replace(ControlChars.Cr, " "c).Replace(ControlChars.Lf, " "c)
        End Function

        ''' <summary>Reads a number the way Excel reads typed or imported text: optional sign, digits
        ''' with the given decimal and thousands separators, optional exponent.</summary>
        Friend Function ParseNumber(ByVal s As String, ByVal DecimalSep As String, ByVal ThousandsSep As String, ByRef Result As Double) As Boolean
            Dim t As String = s.Trim()
            If t = "" OrElse Not t.Any(Function(ch) Char.IsDigit(ch)) Then Return False
            For Each ch As Char In t
                If Not (Char.IsDigit(ch) OrElse "+-eE".IndexOf(ch) >= 0 OrElse DecimalSep.IndexOf(ch) >= 0 OrElse (ThousandsSep <> "" AndAlso ThousandsSep.IndexOf(ch) >= 0)) Then Return False
            Next
            If ThousandsSep <> "" AndAlso t.Contains(ThousandsSep) Then
                ' Thousands separators only between groups of three digits: "1,234.5" but not "22,5".
                Dim intPart As String = t.TrimStart("+"c, "-"c)
                If intPart.Contains(DecimalSep) Then intPart = intPart.Substring(0, intPart.IndexOf(DecimalSep))
                Dim groups() As String = intPart.Split(New String() {ThousandsSep}, StringSplitOptions.None)
                If groups(0).Length = 0 OrElse groups(0).Length > 3 OrElse groups.Skip(1).Any(Function(g) g.Length <> 3) Then Return False
            End If
            Dim nfi As New NumberFormatInfo With {.NumberDecimalSeparator = DecimalSep, .NumberGroupSeparator = If(ThousandsSep = "", ChrW(1), ThousandsSep)}
            Return Double.TryParse(t, NumberStyles.Float Or NumberStyles.AllowThousands, nfi, Result)
        End Function
    End Module

End Namespace
