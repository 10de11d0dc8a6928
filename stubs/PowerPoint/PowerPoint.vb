' Stand-in for Microsoft PowerPoint's interop library (Microsoft.Office.Interop.PowerPoint):
' PowerPoint is not on this machine. A presentation keeps its slides, their text boxes, pictures and
' notes; SaveAs writes them as plain text ("[Slide n]" then one line per shape: "Text<TAB>..." or
' "Picture<TAB>file", and "Notes<TAB>..." lines).
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Core

Namespace Microsoft.Office.Interop.PowerPoint

    Public Enum PpSlideLayout
        ppLayoutBlank = 12
    End Enum

    Public Enum PpSaveAsFileType
        ppSaveAsDefault = 11
    End Enum

    <ProgId("PowerPoint.Application")>
    Public Class Application
        Private ReadOnly _Presentations As New Presentations
        Public Property Visible As MsoTriState = MsoTriState.msoFalse

        Public ReadOnly Property Presentations As Presentations
            Get
                Return _Presentations
            End Get
        End Property

        Public Sub Quit()
            _Presentations.Items.Clear()
        End Sub
    End Class

    Public Class Presentations
        Friend ReadOnly Items As New List(Of Presentation)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Presentation
            Get
                ' Only a numeric index works here, and there is no range check, so a bad index
                ' gives a .NET exception; PowerPoint also takes a presentation's name and raises a
                ' COM error.
                Return Items(CInt(Index) - 1)
            End Get
        End Property

        ''' <summary>
        ''' WithWindow is ignored here; PowerPoint opens the presentation in a window or without
        ''' one, as asked.
        ''' </summary>
        Public Function Add(Optional ByVal WithWindow As MsoTriState = MsoTriState.msoTrue) As Presentation
            Dim p As New Presentation(Me)
            Items.Add(p)
            Return p
        End Function
    End Class

    Public Class Presentation
        Private ReadOnly Owner As Presentations
        Private ReadOnly _Slides As New Slides
        Public Property FullName As String = ""

        Friend Sub New(ByVal Collection As Presentations)
            Owner = Collection
        End Sub

        Public ReadOnly Property Slides As Slides
            Get
                Return _Slides
            End Get
        End Property

        ''' <summary>Writes the slides as plain text to FileName.</summary>
        Public Sub SaveAs(ByVal FileName As String, Optional ByVal FileFormat As PpSaveAsFileType = PpSaveAsFileType.ppSaveAsDefault, Optional ByVal EmbedTrueTypeFonts As MsoTriState = MsoTriState.msoTriStateMixed)
            ' FileFormat and EmbedTrueTypeFonts are ignored, and the file is always plain text;
            ' PowerPoint writes a presentation in the chosen format.
            FullName = Path.GetFullPath(FileName)
            Using w As New StreamWriter(FullName, False)
                For i As Integer = 1 To _Slides.Count
                    w.WriteLine("[Slide " & i & "]")
                    For Each s As Shape In _Slides.Item(i).Shapes.Items
                        s.WriteText(w, "")
                    Next
                    For Each s As Shape In _Slides.Item(i).NotesPage.Shapes.Items
                        s.WriteText(w, "Notes")
                    Next
                Next
            End Using
        End Sub

        Public Sub Close()
            Owner.Items.Remove(Me)
        End Sub
    End Class

    Public Class Slides
        Friend ReadOnly Items As New List(Of Slide)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Slide
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New COMException("Slides (unknown member) : Integer out of range.", &H80048240)
                Return Items(i - 1)
            End Get
        End Property

        ''' <summary>Inserts a slide at position Index (1-based); the blank layout has no shapes.</summary>
        Public Function Add(ByVal Index As Integer, ByVal Layout As PpSlideLayout) As Slide
            If Index < 1 OrElse Index > Items.Count + 1 Then Throw New COMException("Slides.Add : Index out of range.", &H80048240)
            ' Layout is ignored, so every slide starts with no shapes; in PowerPoint only the
            ' blank layout does, and other layouts bring placeholders.
            Dim s As New Slide(Me, Layout)
            Items.Insert(Index - 1, s)
            Return s
        End Function
    End Class

    ''' <summary>A set of slide shapes; the notes page of a slide is one too.</summary>
    Public Class SlideRange
        Protected ReadOnly _Shapes As New Shapes

        Public ReadOnly Property Shapes As Shapes
            Get
                Return _Shapes
            End Get
        End Property
    End Class

    Public Class Slide
        Inherits SlideRange
        Private ReadOnly Owner As Slides
        ''' <summary>
        ''' Here the notes page starts empty; in PowerPoint it holds a slide image and a body
        ''' placeholder for the notes text.
        ''' </summary>
        Private ReadOnly _Notes As New SlideRange
        Private ReadOnly _Custom As New CustomLayout

        Friend Sub New(ByVal Collection As Slides, ByVal SlideLayout As PpSlideLayout)
            Owner = Collection
        End Sub

        Public ReadOnly Property CustomLayout As CustomLayout
            Get
                Return _Custom
            End Get
        End Property

        Public ReadOnly Property NotesPage As SlideRange
            Get
                Return _Notes
            End Get
        End Property

        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>Slide size of the default (16:9) layout, in points.</summary>
    Public Class CustomLayout
        Public Property Width As Single = 960
        Public Property Height As Single = 540
    End Class

    Public Class Shapes
        Friend ReadOnly Items As New List(Of Shape)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > Items.Count Then Throw New COMException("The index into the specified collection is out of bounds.", &H80070057)
                Return Items(i - 1)
            End Get
        End Property

        Private Function Add(ByVal s As Shape) As Shape
            s.Owner = Me
            s.Name = s.Kind & " " & (Items.Count + 1)
            Items.Add(s)
            Return s
        End Function

        Public Function AddTextbox(ByVal Orientation As MsoTextOrientation, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            ' Orientation is ignored in this stub.
            Return Add(New Shape("TextBox", Left, Top, Width, Height))
        End Function

        Public Function AddShape(ByVal Type As MsoAutoShapeType, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
            ' Type is ignored, so every autoshape is a rectangle here; PowerPoint draws the
            ' requested shape.
            Return Add(New Shape("Rectangle", Left, Top, Width, Height))
        End Function

        ''' <summary>Adds the picture in FileName; a width or height of -1 takes the image's own size
        ''' (96 pixels to 72 points).</summary>
        Public Function AddPicture(ByVal FileName As String, ByVal LinkToFile As MsoTriState, ByVal SaveWithDocument As MsoTriState, ByVal Left As Single, ByVal Top As Single,
                                   Optional ByVal Width As Single = -1, Optional ByVal Height As Single = -1) As Shape
            ' LinkToFile and SaveWithDocument are ignored here; PowerPoint fails when both are
            ' false.
            If Not File.Exists(FileName) Then Throw New FileNotFoundException("The specified file wasn't found.", FileName)
            If Width = -1 OrElse Height = -1 Then
                Using fs As New FileStream(FileName, FileMode.Open, FileAccess.Read), img As Drawing.Image = Drawing.Image.FromStream(fs)
                    If Width = -1 Then Width = CSng(img.Width * 72.0 / 96.0)
                    If Height = -1 Then Height = CSng(img.Height * 72.0 / 96.0)
                End Using
            End If
            Dim s As Shape = Add(New Shape("Picture", Left, Top, Width, Height))
            s.PictureFile = FileName
            Return s
        End Function
    End Class

    Public Class Shape
        Friend Owner As Shapes
        Friend ReadOnly Kind As String
        Private ReadOnly _TextFrame As TextFrame
        Public Property Name As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        ''' <summary>For a picture, the file it was made from.</summary>
        Public Property PictureFile As String

        Friend Sub New(ByVal ShapeKind As String, ByVal L As Single, ByVal T As Single, ByVal W As Single, ByVal H As Single)
            Kind = ShapeKind
            Left = L : Top = T : Width = W : Height = H
            If ShapeKind <> "Picture" Then _TextFrame = New TextFrame
        End Sub

        ''' <summary>Text boxes and autoshapes have one; a picture has none (as in PowerPoint, asking a
        ''' picture for its text frame fails).</summary>
        Public ReadOnly Property TextFrame As TextFrame
            Get
                If _TextFrame Is Nothing Then Throw New COMException("This type of object does not have a text frame associated with it.", &H80048240)
                Return _TextFrame
            End Get
        End Property

        Public Sub Delete()
            Owner.Items.Remove(Me)
        End Sub

        Friend Sub WriteText(ByVal w As TextWriter, ByVal Prefix As String)
            Dim t As String
            If PictureFile IsNot Nothing Then
                t = "Picture" & ControlChars.Tab & PictureFile
            Else
                t = "Text" & ControlChars.Tab & _TextFrame.TextRange.Text.Replace(ControlChars.CrLf, " | ").Replace(ControlChars.Lf, " | ").Replace(ControlChars.Cr, " | ")
            End If
            w.WriteLine(If(Prefix = "", t, Prefix & ControlChars.Tab & t))
        End Sub
    End Class

    Public Class TextFrame
        Public ReadOnly Property TextRange As New TextRange
    End Class

    Public Class TextRange
        Public Property Text As String = ""
    End Class

End Namespace
