' Stand-in for Microsoft Excel's interop library (Microsoft.Office.Interop.Excel): charts, their
' series, axes, titles, legend and areas, and the shapes and pictures on a sheet. Nothing is drawn:
' every setting is a plain property that keeps what is set. A chart sheet is saved as its type,
' title and one line per series (name, X values, values).
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Chart owns its series collection, its axes (made when first asked for), and its legend,
    ''' title, areas and groups. Every series made through NewSeries also adds a legend entry, and
    ''' Series.Delete removes the entry at the same position. Location and Delete move a chart
    ''' between the workbook's sheet list and a worksheet's ChartObjects through the Holder link.
    ''' Adopt also adds a shape for the chart. Pictures are shapes that carry a picture file, so
    ''' Pictures counts and indexes a filtered view of Shapes.
    ''' </summary>
    Public Class Chart
        Inherits SheetBase
        Private ReadOnly _Series As SeriesCollection
        Private ReadOnly _Axes As New Axes
        Private ReadOnly _Legend As Legend
        Private ReadOnly _Title As New ChartTitle
        Private ReadOnly _PlotArea As New ChartArea
        Private ReadOnly _ChartArea As New ChartArea
        Private ReadOnly _Groups As New ChartGroups
        Private _HasTitle As Boolean
        ''' <summary>The chart object holding this chart when it sits on a worksheet.</summary>
        Friend Holder As ChartObject
        Public Property ChartType As Object = XlChartType.xlColumnClustered
        Public Property HasLegend As Boolean = True

        Friend Sub New(ByVal Owner As Workbook, ByVal ChartName As String)
            Book = Owner
            Name = ChartName
            _Series = New SeriesCollection(Me)
            _Legend = New Legend(Me)
            _Axes.Chart = Me
            _Title.Chart = Me
            _Title.OnDelete = Sub() _HasTitle = False
        End Sub

        Public Property HasTitle As Boolean
            Get
                Return _HasTitle
            End Get
            Set(ByVal value As Boolean)
                _HasTitle = value
            End Set
        End Property

        Public ReadOnly Property ChartTitle As ChartTitle
            Get
                Return _Title
            End Get
        End Property

        Public ReadOnly Property SeriesCollection As SeriesCollection
            Get
                Return _Series
            End Get
        End Property

        ''' <summary>The same series; Excel also lists hidden ones here.</summary>
        Public ReadOnly Property FullSeriesCollection As SeriesCollection
            Get
                Return _Series
            End Get
        End Property

        Public ReadOnly Property Axes As Axes
            Get
                Return _Axes
            End Get
        End Property

        ''' <summary>HasAxis(type, group): whether that axis is shown.</summary>
        Public Property HasAxis(Optional ByVal Index1 As Object = Nothing, Optional ByVal Index2 As Object = Nothing) As Object
            Get
                Return _Axes.Item(If(Index1, 1), Index2).Visible
            End Get
            Set(ByVal value As Object)
                _Axes.Item(If(Index1, 1), Index2).Visible = CBool(value)
            End Set
        End Property

        Public ReadOnly Property Legend As Legend
            Get
                Return _Legend
            End Get
        End Property

        Public ReadOnly Property PlotArea As ChartArea
            Get
                Return _PlotArea
            End Get
        End Property

        Public ReadOnly Property ChartArea As ChartArea
            Get
                Return _ChartArea
            End Get
        End Property

        Public ReadOnly Property ChartGroups As ChartGroups
            Get
                Return _Groups
            End Get
        End Property

        ''' <summary>Moves the chart to a new chart sheet named Name, or (xlLocationAsObject) onto the
        ''' worksheet named Name.</summary>
        Public Function Location(ByVal Where As Object, Optional ByVal Name As Object = Nothing) As Chart
            If CInt(Where) = XlChartLocation.xlLocationAsObject Then
                Dim ws As Worksheet = CType(Book.FindSheet(CStr(Name)), Worksheet)
                If Book.Items.Contains(Me) Then Book.RemoveSheet(Me)
                ws.ChartObjects.Adopt(Me)
            Else
                If Holder IsNot Nothing Then
                    Holder.Remove()
                    Holder = Nothing
                    Book.AddSheetObject(Me)
                End If
                If Name IsNot Nothing Then Me.Name = CStr(Name)
            End If
            Return Me
        End Function

        ''' <summary>Makes one series per column (PlotBy 2) or per row (PlotBy 1) of the source range.</summary>
        Public Sub SetSourceData(ByVal Source As Range, Optional ByVal PlotBy As Object = Nothing)
            Do While _Series.Count > 0
                _Series.Item(1).Delete()
            Loop
            ' Each column or row becomes a series of values only, and no header is taken as a
            ' series name or as categories. Excel, unlike this stub, can use a text header row or
            ' column for series names.
            Dim byCols As Boolean = PlotBy Is Nothing OrElse CInt(PlotBy) = 2
            Dim n As Integer = If(byCols, Source.C2 - Source.C1 + 1, Source.R2 - Source.R1 + 1)
            For i As Integer = 0 To n - 1
                Dim part As Range
                If byCols Then
                    part = New Range(Source.Sheet, Source.R1, Source.C1 + i, Source.R2, Source.C1 + i)
                Else
                    part = New Range(Source.Sheet, Source.R1 + i, Source.C1, Source.R1 + i, Source.C2)
                End If
                _Series.NewSeries().Values = "='" & Source.Sheet.Name & "'!" & part.Address()
            Next
        End Sub

        Public Overrides Sub Delete()
            ' An embedded chart only leaves its ChartObjects list here, and the shape Adopt added
            ' stays in Shapes. In Excel the chart object and its shape are one item and go
            ' together.
            If Holder IsNot Nothing Then
                Holder.Remove()
            Else
                MyBase.Delete()
            End If
        End Sub

        Public Sub Refresh()
        End Sub

        Friend Overrides Sub WriteText(ByVal w As TextWriter)
            WriteChartText(w, "[Chart: " & Name & "]")
        End Sub

        Friend Sub WriteChartText(ByVal w As TextWriter, ByVal Header As String)
            w.WriteLine(Header)
            w.WriteLine("Type" & ControlChars.Tab & CStr(CInt(ChartType)))
            If HasTitle Then w.WriteLine("Title" & ControlChars.Tab & CStr(ChartTitle.Text))
            For i As Integer = 1 To _Series.Count
                With _Series.Item(i)
                    w.WriteLine("Series" & ControlChars.Tab & CStr(.Name) & ControlChars.Tab & SeriesText(.XValues) & ControlChars.Tab & SeriesText(.Values))
                End With
            Next
        End Sub

        Private Shared Function SeriesText(ByVal v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Array Then
                Dim parts As New List(Of String)
                For Each x As Object In CType(v, Array)
                    parts.Add(CellText.Format(x, Nothing))
                Next
                Return "={" & String.Join(",", parts) & "}"
            End If
            Return CStr(v)
        End Function
    End Class

    Public Class SeriesCollection
        Private ReadOnly Owner As Chart
        Friend ReadOnly Items As New List(Of Series)

        Friend Sub New(ByVal OwnerChart As Chart)
            Owner = OwnerChart
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Series
            Get
                If TypeOf Index Is String Then
                    Dim s As Series = Items.Find(Function(x) CStr(x.Name) = CStr(Index))
                    If s Is Nothing Then Throw New COMException("Invalid index.", &H8002000B)
                    Return s
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New COMException("Invalid index.", &H8002000B)
                Return Items(i - 1)
            End Get
        End Property

        Public Function Count() As Integer
            Return Items.Count
        End Function

        Public Function NewSeries() As Series
            Dim s As New Series(Owner, Me)
            Items.Add(s)
            s.Name = "Series" & Items.Count
            s.PlotOrder = Items.Count
            Owner.Legend.LegendEntries.Items.Add(New LegendEntry(Owner.Legend.LegendEntries))
            Return s
        End Function
    End Class

    Public Class Series
        Private ReadOnly Owner As Chart
        Private ReadOnly Collection As SeriesCollection
        Private ReadOnly _Border As New Border
        Private ReadOnly _Interior As New Interior
        Private ReadOnly _Format As New ChartFormat
        Private ReadOnly _PointFormats As New Dictionary(Of Integer, Point)
        Private _ErrorBars As ErrorBars
        Public Property Name As Object
        Public Property Values As Object
        Public Property XValues As Object
        Public Property PlotOrder As Object
        Public Property ChartType As Object
        Public Property AxisGroup As Object = XlAxisGroup.xlPrimary
        Public Property MarkerStyle As Object = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property MarkerSize As Object = 5
        Public Property MarkerForegroundColorIndex As Object = Constants.xlAutomatic
        Public Property MarkerBackgroundColorIndex As Object = Constants.xlAutomatic
        Public Property Shadow As Object = False

        Friend Sub New(ByVal OwnerChart As Chart, ByVal OwnerCollection As SeriesCollection)
            Owner = OwnerChart
            Collection = OwnerCollection
        End Sub

        Public ReadOnly Property Border As Border
            Get
                Return _Border
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return _Interior
            End Get
        End Property

        Public ReadOnly Property Format As ChartFormat
            Get
                Return _Format
            End Get
        End Property

        Public ReadOnly Property ErrorBars As ErrorBars
            Get
                Return _ErrorBars
            End Get
        End Property

        ''' <summary>=SERIES(name,xvalues,values,order); setting it sets those four.</summary>
        Public Property Formula As Object
            Get
                Return "=SERIES(" & Ref(Name, True) & "," & Ref(XValues, False) & "," & Ref(Values, False) & "," & CStr(PlotOrder) & ")"
            End Get
            Set(ByVal value As Object)
                Dim s As String = CStr(value).Trim()
                If Not s.StartsWith("=SERIES(", StringComparison.OrdinalIgnoreCase) OrElse Not s.EndsWith(")") Then Throw New COMException("Unable to set the Formula property of the Series class", &H800A03EC)
                Dim args As List(Of String) = SplitArgs(s.Substring(8, s.Length - 9))
                Do While args.Count < 4
                    args.Add("")
                Loop
                Name = If(args(0) = "", Nothing, If(args(0).StartsWith(""""), args(0).Trim(""""c), "=" & args(0)))
                XValues = If(args(1) = "", Nothing, "=" & args(1))
                Values = If(args(2) = "", Nothing, "=" & args(2))
                If args(3) <> "" Then PlotOrder = CInt(args(3))
            End Set
        End Property

        Private Shared Function Ref(ByVal v As Object, ByVal IsName As Boolean) As String
            If v Is Nothing Then Return ""
            Dim s As String = CStr(v)
            If s.StartsWith("=") Then Return s.Substring(1)
            Return If(IsName, """" & s & """", s)
        End Function

        Private Shared Function SplitArgs(ByVal s As String) As List(Of String)
            Dim args As New List(Of String)
            Dim cur As New Text.StringBuilder
            Dim quote As Char = ChrW(0), depth As Integer
            For Each ch As Char In s
                If quote <> ChrW(0) Then
                    If ch = quote Then quote = ChrW(0)
                    cur.Append(ch)
                ElseIf ch = """"c OrElse ch = "'"c Then
                    quote = ch
                    cur.Append(ch)
                ElseIf ch = "("c OrElse ch = "{"c Then
                    depth += 1
                    cur.Append(ch)
                ElseIf ch = ")"c OrElse ch = "}"c Then
                    depth -= 1
                    cur.Append(ch)
                ElseIf ch = ","c AndAlso depth = 0 Then
                    args.Add(cur.ToString())
                    cur.Clear()
                Else
                    cur.Append(ch)
                End If
            Next
            args.Add(cur.ToString())
            Return args
        End Function

        ''' <summary>One point per value: an array's length, a "={a,b}" list's items or the cells of a
        ''' referenced range.</summary>
        Public ReadOnly Property Points As Points
            Get
                Return New Points(Me, PointCount())
            End Get
        End Property

        Friend Function PointAt(ByVal i As Integer) As Point
            If Not _PointFormats.ContainsKey(i) Then _PointFormats(i) = New Point
            Return _PointFormats(i)
        End Function

        Private Function PointCount() As Integer
            If Values Is Nothing Then Return 0
            If TypeOf Values Is Array Then Return CType(Values, Array).Length
            Dim s As String = CStr(Values).Trim().TrimStart("="c)
            If s.StartsWith("{") Then Return s.Split(","c).Length
            s = s.Substring(s.LastIndexOf("!"c) + 1).Replace("$", "")
            Dim m As Match = Regex.Match(s, "^R(\d+)C(\d+)(?::R(\d+)C(\d+))?$", RegexOptions.IgnoreCase)
            If m.Success Then
                If Not m.Groups(3).Success Then Return 1
                Return (Math.Abs(CInt(m.Groups(3).Value) - CInt(m.Groups(1).Value)) + 1) * (Math.Abs(CInt(m.Groups(4).Value) - CInt(m.Groups(2).Value)) + 1)
            End If
            Dim ends() As String = s.Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            If Not Worksheet.ParseRef(ends(0), r1, c1) Then Return 0
            If ends.Length = 1 Then Return 1
            If Not Worksheet.ParseRef(ends(1), r2, c2) Then Return 0
            Return (Math.Abs(r2 - r1) + 1) * (Math.Abs(c2 - c1) + 1)
        End Function

        Public Function ErrorBar(ByVal Direction As Object, ByVal Include As Object, ByVal Type As Object, Optional ByVal Amount As Object = Nothing, Optional ByVal MinusValues As Object = Nothing) As ErrorBars
            _ErrorBars = New ErrorBars With {.Direction = Direction, .Include = Include, .Type = Type, .Amount = Amount, .MinusValues = MinusValues}
            Return _ErrorBars
        End Function

        Public Function [Select](Optional ByVal Replace As Object = Nothing) As Object
            Owner.Application.Selection = Me
            Return True
        End Function

        Public Function Delete() As Object
            Dim i As Integer = Collection.Items.IndexOf(Me)
            Collection.Items.RemoveAt(i)
            If i < Owner.Legend.LegendEntries.Items.Count Then Owner.Legend.LegendEntries.Items.RemoveAt(i)
            Return True
        End Function
    End Class

    Public Class Points
        Private ReadOnly Owner As Series
        Private ReadOnly N As Integer

        Friend Sub New(ByVal OwnerSeries As Series, ByVal Count As Integer)
            Owner = OwnerSeries
            N = Count
        End Sub

        Public Function Count() As Integer
            Return N
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As Point
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > N Then Throw New COMException("Invalid index.", &H8002000B)
                Return Owner.PointAt(i)
            End Get
        End Property
    End Class

    Public Class Point
        Public Property MarkerStyle As Object = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property MarkerSize As Object = 5
        Public Property MarkerForegroundColorIndex As Object = Constants.xlAutomatic
        Public Property MarkerBackgroundColorIndex As Object = Constants.xlAutomatic
        Public Property Shadow As Object = False
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Interior As New Interior
    End Class

    Public Class ErrorBars
        Public Property Direction As Object
        Public Property Include As Object
        Public Property Type As Object
        Public Property Amount As Object
        Public Property MinusValues As Object
        Public Property EndStyle As Object = 1
        Public ReadOnly Property Border As New Border
    End Class

    ''' <summary>Format of a chart element: its line.</summary>
    Public Class ChartFormat
        Public ReadOnly Property Line As New LineFormat
    End Class

    Public Class LineFormat
        Public Property DashStyle As Object = 1
    End Class

    Public Class Axes
        Private ReadOnly Items As New Dictionary(Of String, Axis)
        Friend Chart As Chart

        ''' <summary>Item(type, group): the category (1) or value (2) axis of the primary (1) or secondary (2) group.</summary>
        Default Public ReadOnly Property Item(ByVal Type As Object, Optional ByVal AxisGroup As Object = Nothing) As Axis
            Get
                ' Any type and group pair makes a new axis on first use, so asking for an axis the
                ' chart lacks never fails here. Excel raises an error instead.
                Dim k As String = CInt(Type) & "," & If(AxisGroup Is Nothing, 1, CInt(AxisGroup))
                If Not Items.ContainsKey(k) Then
                    Dim a As New Axis
                    a.AxisTitle.Chart = Chart
                    a.AxisTitle.OnDelete = Sub() a.HasTitle = False
                    Items(k) = a
                End If
                Return Items(k)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property
    End Class

    Public Class Axis
        Public Property Visible As Boolean = True
        Public Property HasTitle As Object = False
        Public Property MinimumScale As Object = 0
        Public Property MaximumScale As Object = 0
        Public Property MinimumScaleIsAuto As Object = True
        Public Property MaximumScaleIsAuto As Object = True
        Public Property MajorUnit As Object = 0
        Public Property MinorUnit As Object = 0
        Public Property MajorUnitIsAuto As Object = True
        Public Property MinorUnitIsAuto As Object = True
        Public Property HasMajorGridlines As Object = False
        Public Property HasMinorGridlines As Object = False
        Public Property MajorTickMark As Object = Constants.xlOutside
        Public Property MinorTickMark As Object = Constants.xlNone
        Public Property TickLabelPosition As Object = Constants.xlNextToAxis
        Public Property TickLabelSpacing As Object = 1
        Public Property TickMarkSpacing As Object = 1
        Public Property CategoryType As Object = Constants.xlAutomatic
        Public Property Crosses As Object = Constants.xlAutomatic
        Public Property CrossesAt As Object = 0
        Public Property AxisBetweenCategories As Object = True
        Public Property ReversePlotOrder As Object = False
        Public Property ScaleType As Object = -4132
        Public Property DisplayUnit As Object = Constants.xlNone
        Public ReadOnly Property AxisTitle As New AxisTitle
        Public ReadOnly Property TickLabels As New TickLabels
        Public ReadOnly Property Border As New Border

        ''' <summary>
        ''' Select changes nothing here. In Excel it makes the axis the selection.
        ''' </summary>
        Public Function [Select]() As Object
            Return True
        End Function
    End Class

    Public Class TickLabels
        Public Property NumberFormat As Object = "General"
        Public Property Orientation As Object = Constants.xlAutomatic
        Public ReadOnly Property Font As New Font
    End Class

    ''' <summary>Text of a title or label; Characters.Text and Text are the same text.</summary>
    Public Class Characters
        Public Property Text As Object = ""
        Public ReadOnly Property Font As New Font
    End Class

    Public Class ChartTitle
        Private ReadOnly _Characters As New Characters
        ''' <summary>The chart holding the title, and what deleting it turns off.</summary>
        Friend Chart As Chart
        Friend OnDelete As Action
        ''' <summary>A link such as "='Sheet'!$H$6" (kept, not followed).</summary>
        Public Property Formula As Object
        Public Property Top As Object = 0
        Public Property Left As Object = 0
        Public Property Orientation As Object = Constants.xlAutomatic
        Public Property HorizontalAlignment As Object = XlHAlign.xlHAlignCenter

        ''' <summary>
        ''' Start and Length are ignored, and the whole title text comes back. In Excel they pick
        ''' out a run of characters.
        ''' </summary>
        Public ReadOnly Property Characters(Optional ByVal Start As Object = Nothing, Optional ByVal Length As Object = Nothing) As Characters
            Get
                Return _Characters
            End Get
        End Property

        Public Property Text As Object
            Get
                Return _Characters.Text
            End Get
            Set(ByVal value As Object)
                _Characters.Text = value
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return _Characters.Font
            End Get
        End Property

        Public Function [Select]() As Object
            If Chart IsNot Nothing Then Chart.Application.Selection = Me
            Return True
        End Function

        Public Function Delete() As Object
            _Characters.Text = ""
            Formula = Nothing
            If OnDelete IsNot Nothing Then OnDelete()
            Return True
        End Function
    End Class

    Public Class AxisTitle
        Inherits ChartTitle
    End Class

    Public Class Legend
        Private ReadOnly Owner As Chart
        Private ReadOnly _Entries As New LegendEntries
        Public Property Position As Object = XlLegendPosition.xlLegendPositionRight
        Public Property Top As Double
        Public Property Left As Double
        Public Property Width As Double
        Public Property Height As Double
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Interior As New Interior

        Friend Sub New(ByVal OwnerChart As Chart)
            Owner = OwnerChart
        End Sub

        ''' <summary>The entries, one per series; LegendEntries(i) gives one.</summary>
        Public ReadOnly Property LegendEntries As LegendEntries
            Get
                Return _Entries
            End Get
        End Property

        Public Function Delete() As Object
            Owner.HasLegend = False
            Return True
        End Function

        ''' <summary>
        ''' Select changes nothing here. In Excel it makes the legend the selection.
        ''' </summary>
        Public Function [Select]() As Object
            Return True
        End Function
    End Class

    Public Class LegendEntries
        Friend ReadOnly Items As New List(Of LegendEntry)

        Default Public ReadOnly Property Item(ByVal Index As Object) As LegendEntry
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New COMException("Invalid index.", &H8002000B)
                Return Items(i - 1)
            End Get
        End Property

        Public Function Count() As Integer
            Return Items.Count
        End Function
    End Class

    Public Class LegendEntry
        Private ReadOnly Owner As LegendEntries
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public ReadOnly Property Font As New Font
        Public ReadOnly Property LegendKey As New LegendKey

        Friend Sub New(ByVal Collection As LegendEntries)
            Owner = Collection
        End Sub

        Public Function Delete() As Object
            Owner.Items.Remove(Me)
            Return True
        End Function
    End Class

    Public Class LegendKey
        Public Property MarkerStyle As Object = XlMarkerStyle.xlMarkerStyleAutomatic
        Public Property MarkerSize As Object = 5
        Public Property MarkerForegroundColorIndex As Object = Constants.xlAutomatic
        Public Property MarkerBackgroundColorIndex As Object = Constants.xlAutomatic
        Public Property Shadow As Object = False
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Interior As New Interior
    End Class

    ''' <summary>Plot area or chart area: position, size, border and fill.</summary>
    Public Class ChartArea
        Public Property Top As Double
        Public Property Left As Double
        Public Property Width As Double
        Public Property Height As Double
        Public ReadOnly Property Border As New Border
        Public ReadOnly Property Interior As New Interior
        Public ReadOnly Property Font As New Font

        ''' <summary>
        ''' Select changes nothing here. In Excel it makes the area the selection.
        ''' </summary>
        Public Function [Select]() As Object
            Return True
        End Function
    End Class

    Public Class ChartGroups
        Private ReadOnly Items As New Dictionary(Of Integer, ChartGroup)

        Default Public ReadOnly Property Item(ByVal Index As Object) As ChartGroup
            Get
                Dim i As Integer = CInt(Index)
                ' Any index makes a group on demand, and Count reports at least 1. In Excel an
                ' index past the chart's groups raises an error.
                If Not Items.ContainsKey(i) Then Items(i) = New ChartGroup
                Return Items(i)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Math.Max(Items.Count, 1)
            End Get
        End Property
    End Class

    Public Class ChartGroup
        Public Property Overlap As Object = 0
        Public Property GapWidth As Object = 150
        Public Property HasSeriesLines As Object = False
    End Class

    ''' <summary>Embedded charts on a worksheet.</summary>
    Public Class ChartObjects
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Items As New List(Of ChartObject)

        Friend Sub New(ByVal Owner As Worksheet)
            Sheet = Owner
        End Sub

        Friend Function Adopt(ByVal c As Chart) As ChartObject
            ' The chart object's name counts chart objects, while the shape's name uses the
            ' sheet's shape counter, so the two can differ. In Excel a chart object and its shape
            ' share one name.
            Dim o As New ChartObject(Me, c) With {.Name = "Chart " & (Items.Count + 1)}
            c.Holder = o
            Items.Add(o)
            ' An embedded chart is also one of the sheet's shapes.
            Sheet.Shapes.AddShape("Chart")
            Return o
        End Function
    End Class

    Public Class ChartObject
        Private ReadOnly Owner As ChartObjects
        Private ReadOnly _Chart As Chart
        Public Property Name As String

        Friend Sub New(ByVal Collection As ChartObjects, ByVal EmbeddedChart As Chart)
            Owner = Collection
            _Chart = EmbeddedChart
        End Sub

        Public ReadOnly Property Chart As Chart
            Get
                Return _Chart
            End Get
        End Property

        Friend Sub Remove()
            Owner.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>Shapes on a worksheet (pictures among them), 1-based.</summary>
    Public Class Shapes
        Private ReadOnly Sheet As Worksheet
        Friend ReadOnly Items As New List(Of Shape)
        Friend Counter As Integer

        Friend Sub New(ByVal Owner As Worksheet)
            Sheet = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                If TypeOf Index Is String Then
                    Dim s As Shape = Items.Find(Function(x) x.Name = CStr(Index))
                    If s Is Nothing Then Throw New COMException("The item with the specified name wasn't found.", &H80070057)
                    Return s
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New COMException("The index into the specified collection is out of bounds.", &H80070057)
                Return Items(i - 1)
            End Get
        End Property

        Friend Function AddShape(ByVal Prefix As String) As Shape
            Counter += 1
            Dim s As New Shape(Me, Prefix & " " & Counter)
            Items.Add(s)
            Return s
        End Function
    End Class

    Public Class Shape
        Private ReadOnly Owner As Shapes
        Private OriginalHeight As Double
        Public Property Name As String
        Public Property Left As Double
        Public Property Top As Double
        Public Property Width As Double
        Public Property Height As Double
        Public Property Visible As Object = -1
        ''' <summary>The picture file a picture shape was made from.</summary>
        Public Property PictureFile As String

        Friend Sub New(ByVal Collection As Shapes, ByVal ShapeName As String)
            Owner = Collection
            Name = ShapeName
        End Sub

        Friend Sub SetSize(ByVal W As Double, ByVal H As Double)
            Width = W : Height = H
            OriginalHeight = H
        End Sub

        ''' <summary>Scales the height, and the width with it (the aspect ratio stays), by Factor, of
        ''' the original size when RelativeToOriginalSize is true.</summary>
        Public Sub ScaleHeight(ByVal Factor As Single, ByVal RelativeToOriginalSize As Object, Optional ByVal Scale As Object = Nothing)
            ' The Scale argument is ignored, so Top and Left never move. In Excel, Scale picks
            ' which edge of the shape stays fixed.
            Dim base As Double = If(CInt(RelativeToOriginalSize) <> 0 AndAlso OriginalHeight > 0, OriginalHeight, Height)
            Dim newH As Double = base * Factor
            If Height > 0 Then Width = Width * newH / Height
            Height = newH
        End Sub

        Public Sub Delete()
            If Owner IsNot Nothing Then Owner.Items.Remove(Me)
        End Sub

        ''' <summary>
        ''' Select has an empty body here. In Excel it makes the shape the selection.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
        End Sub
    End Class

    ''' <summary>Pictures().Insert(file) puts the picture on the sheet as a shape named "Picture n",
    ''' sized from the image (96 pixels to 72 points).</summary>
    Public Class Pictures
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(ByVal Owner As Worksheet)
            Sheet = Owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Sheet.Shapes.Items.FindAll(Function(s) s.PictureFile IsNot Nothing).Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                Return Sheet.Shapes.Items.FindAll(Function(s) s.PictureFile IsNot Nothing)(CInt(Index) - 1)
            End Get
        End Property

        Public Function Insert(ByVal Filename As String, Optional ByVal Converter As Object = Nothing) As Shape
            If Not File.Exists(Filename) Then Throw New COMException("Unable to get the Insert property of the Pictures class", &H800A03EC)
            Dim s As Shape = Sheet.Shapes.AddShape("Picture")
            s.PictureFile = Filename
            Using fs As New FileStream(Filename, FileMode.Open, FileAccess.Read), img As Drawing.Image = Drawing.Image.FromStream(fs)
                s.SetSize(img.Width * 72.0 / 96.0, img.Height * 72.0 / 96.0)
            End Using
            Return s
        End Function
    End Class

End Namespace
