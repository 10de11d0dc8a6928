' Stand-in for Thermal Desktop's OpenTD API (OpenTDv63): the CAD host is not on this machine. Its
' model (nodes, RadCAD surfaces, FD solids, FE elements, notes, selection, view) lives in memory and
' answers from what was put into it. The drawing it connects to or saves is a plain text file:
'   a first line "OpenTD drawing";
'   "View<TAB>Target=x,y,z<TAB>ViewDir=x,y,z<TAB>ViewTwist=a<TAB>ViewSize=s";
'   "Note<TAB>title<TAB>text"; "Selection<TAB>handle,handle,...";
'   one line per entity: its raw type, then Name=Value fields for its properties (lists joined by
'   commas, lists of lists by "|"), e.g.
'   "RcNode<TAB>Handle=1A<TAB>Submodel=MAIN<TAB>Id=5<TAB>UserDefined=False"
'   "RcRectangle<TAB>Handle=2B<TAB>TopNodeNames=MAIN.5,MAIN.6<TAB>BotNodeNames=MAIN.7".
' SendCommand understands the few commands the code sends (view variables TARGET, VIEWDIR, VIEWTWIST
' and VIEWSIZE, DVIEW, visibility commands and the RCTOGGLE...VIS switches, _rcCaptureScreen) and
' records each in the command history; other commands are only recorded. A screen capture is a
' blank picture: nothing is rendered.
Imports System.Globalization
Imports System.Reflection

Namespace OpenTDv63

    Public Enum DomainType
        Geom
        RCData
    End Enum

    Public Class ConnectConfig
        Public Property DwgPathname As String
    End Class

    Public Class Submodel
        Public Property Name As String

        Public Sub New(ByVal SubmodelName As String)
            Name = SubmodelName
        End Sub

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class Connection
        Public Property Handle As String
    End Class

    ''' <summary>What a handle refers to: its raw type (e.g. "RcRectangle") and its connection.</summary>
    Public Class EntityDescriptor
        Public Property RawType As String
        Public Property Connection As New Connection
    End Class

    Public Class DbObject
        Public Property Handle As String
        Public Property TypeName As String
    End Class

    Public Interface IDbIterator
        ReadOnly Property Done As Boolean
        ReadOnly Property DbObject As DbObject
        Sub [Step]()
    End Interface

    Public Class SelectionOptions
        Public Property Prompt As String = ""
        Public Property EnableModelBrowserSelection As Boolean = True
        Public Property EnableFilterDialog As Boolean = True
        Public Property EnableGroupSelection As Boolean = True
        Public Property EnableDomains As Boolean
        Public Property AllowedDomainTypes As New List(Of DomainType)
    End Class

    Public Class GraphicsVisibility
        Public Property showNodes As Boolean = True
        Public Property showSurfaces As Boolean = True
        Public Property showUserNodes As Boolean = True
        Public Property showSolidFiniteElements As Boolean = True
        Public Property showAssemblies As Boolean = True
        Public Property showConductors As Boolean = True
        Public Property showContactors As Boolean = True
        Public Property showHeatLoads As Boolean = True
        Public Property showMeshDisplayers As Boolean = True
        Public Property showMeshManagers As Boolean = True
        Public Property showOrienters As Boolean = True
        Public Property showTrackers As Boolean = True
    End Class

    Public Class UserPreferences
        Public Property GraphicsVisibility As New GraphicsVisibility
    End Class

    ''' <summary>The drawing's notes: titles and texts at the same positions. Update writes them back
    ''' to the drawing.</summary>
    Public Class Notes
        Private ReadOnly Model As ThermalDesktop
        Public Property Titles As List(Of String)
        Public Property Texts As List(Of String)

        Friend Sub New(ByVal Owner As ThermalDesktop)
            Model = Owner
            Titles = New List(Of String)(Owner.NoteTitles)
            Texts = New List(Of String)(Owner.NoteTexts)
        End Sub

        Public Sub Update()
            Model.NoteTitles.Clear() : Model.NoteTitles.AddRange(Titles)
            Model.NoteTexts.Clear() : Model.NoteTexts.AddRange(Texts)
        End Sub
    End Class

    ''' <summary>Anything the drawing holds: a handle, a raw type and whether it is shown.</summary>
    Public MustInherit Class DrawingEntity
        Friend Model As ThermalDesktop
        Friend Visible As Boolean = True
        Friend ReadOnly RawType As String
        Public Property Handle As String

        Protected Sub New(ByVal EntityRawType As String)
            RawType = EntityRawType
        End Sub
    End Class

    Public Class Node
        Inherits DrawingEntity
        Public Property Submodel As New Submodel("")
        Public Property Id As Integer
        Public Property UserDefined As Boolean

        Public Sub New()
            MyBase.New("RcNode")
        End Sub

        ''' <summary>The node's submodel name.</summary>
        Public ReadOnly Property [Set] As String
            Get
                Return Submodel.Name
            End Get
        End Property

        ''' <summary>Handles of the RadCAD surfaces whose top or bottom nodes include this node.</summary>
        Public ReadOnly Property AttachedConicsHandles As List(Of String)
            Get
                Return Model.AttachedTo(Me, True)
            End Get
        End Property

        ''' <summary>Handles of the FE elements and FD solids this node belongs to.</summary>
        Public ReadOnly Property AttachedObjectHandles As List(Of String)
            Get
                Return Model.AttachedTo(Me, False)
            End Get
        End Property

        ''' <summary>"SUBMODEL.ID", e.g. "MAIN.5".</summary>
        Public Overrides Function ToString() As String
            Return Submodel.Name & "." & Id
        End Function
    End Class

    Public Class Breakdown
        Public Property Boundaries As New List(Of Double)
    End Class

    Public Class ThermalDesktop
        Private ReadOnly Entities As New List(Of DrawingEntity)
        Private ReadOnly Selected As New List(Of String)
        Private ReadOnly IsolateHidden As New List(Of DrawingEntity)
        Private ReadOnly History As New List(Of String)
        Friend ReadOnly NoteTitles As New List(Of String)
        Friend ReadOnly NoteTexts As New List(Of String)
        Private Target() As Double = {0, 0, 0}
        Private ViewDir() As Double = {0, 0, 1}
        Private ViewTwist As Double = 0
        Private ViewSize As Double = 1
        Private Captures As Integer
        Private _IsConnected As Boolean
        Public Property ConnectConfig As New ConnectConfig
        Public Property UserPreferences As New UserPreferences

        Public ReadOnly Property IsConnected As Boolean
            Get
                Return _IsConnected
            End Get
        End Property

        ''' <summary>Opens the drawing named in ConnectConfig.DwgPathname (a new, empty drawing when
        ''' no such file exists).</summary>
        Public Sub Connect()
            Entities.Clear() : Selected.Clear() : IsolateHidden.Clear() : History.Clear()
            NoteTitles.Clear() : NoteTexts.Clear()
            If Not String.IsNullOrEmpty(ConnectConfig.DwgPathname) AndAlso File.Exists(ConnectConfig.DwgPathname) Then ReadDrawing(ConnectConfig.DwgPathname)
            _IsConnected = True
        End Sub

        Public Sub SaveAs(ByVal Filename As String)
            WriteDrawing(Filename)
            ConnectConfig.DwgPathname = Filename
        End Sub

        Public Function GetCommandHistory() As String
            Return String.Join(vbCrLf, History)
        End Function

        Public Function GetNotes() As Notes
            Return New Notes(Me)
        End Function

        Public Sub SetSelection(ByVal HandleList As List(Of String))
            Selected.Clear()
            For Each h As String In HandleList
                If Find(h) IsNot Nothing AndAlso Not Selected.Contains(h) Then Selected.Add(h)
            Next
        End Sub

        ''' <summary>The entities now selected (there is no one to pick interactively).</summary>
        Public Function GetSelection(Optional ByVal Options As SelectionOptions = Nothing) As List(Of EntityDescriptor)
            ' The Options argument is ignored: no prompt is shown and the allowed domain types
            ' filter nothing. OpenTD instead shows Options.Prompt and waits for the user to pick
            ' entities in the CAD window. Here the result is just the handles last stored by
            ' SetSelection or read from the drawing's Selection line.
            Return GetEntityTypes(Selected)
        End Function

        ''' <summary>One descriptor per handle, in order; an unknown handle gets an empty raw type.</summary>
        Public Function GetEntityTypes(ByVal HandleList As List(Of String)) As List(Of EntityDescriptor)
            Dim result As New List(Of EntityDescriptor)
            For Each h As String In HandleList
                Dim e As DrawingEntity = Find(h)
                Dim d As New EntityDescriptor With {.RawType = If(e Is Nothing, "", e.RawType)}
                d.Connection.Handle = h
                result.Add(d)
            Next
            Return result
        End Function

        ''' <summary>Walks every entity of the drawing in the order it holds them.</summary>
        Public Function CreateDbIterator(Optional ByVal Option1 As Boolean = False, Optional ByVal Option2 As Boolean = False) As IDbIterator
            Return New DbIterator(Entities)
        End Function

        Private Class DbIterator
            Implements IDbIterator
            Private ReadOnly Items As List(Of DrawingEntity)
            Private Position As Integer

            Public Sub New(ByVal All As List(Of DrawingEntity))
                Items = New List(Of DrawingEntity)(All)
            End Sub

            Public ReadOnly Property Done As Boolean Implements IDbIterator.Done
                Get
                    Return Position >= Items.Count
                End Get
            End Property

            Public ReadOnly Property DbObject As DbObject Implements IDbIterator.DbObject
                Get
                    Return New DbObject With {.Handle = Items(Position).Handle, .TypeName = Items(Position).RawType}
                End Get
            End Property

            Public Sub [Step]() Implements IDbIterator.Step
                Position += 1
            End Sub
        End Class

        Public Function GetNodes() As List(Of Node)
            Return All(Of Node)()
        End Function

        Public Function GetNode(ByVal Handle As String) As Node
            Return One(Of Node)(Handle)
        End Function

        Private Function Find(ByVal Handle As String) As DrawingEntity
            Return Entities.Find(Function(e) String.Equals(e.Handle, Handle, StringComparison.OrdinalIgnoreCase))
        End Function

        Private Function All(Of T As DrawingEntity)() As List(Of T)
            Return Entities.OfType(Of T)().ToList()
        End Function

        Private Function One(Of T As DrawingEntity)(ByVal Handle As String) As T
            Dim e As T = TryCast(Find(Handle), T)
            If e Is Nothing Then Throw New ArgumentException("No " & GetType(T).Name & " with handle " & Handle & " in the drawing.")
            Return e
        End Function

        ''' <summary>Handles of the entities that hold node n: RadCAD surfaces (Conics) or else FE
        ''' elements and FD solids.</summary>
        Friend Function AttachedTo(ByVal n As Node, ByVal Conics As Boolean) As List(Of String)
            Dim name As String = n.ToString()
            Dim result As New List(Of String)
            For Each e As DrawingEntity In Entities
                Dim names As IEnumerable(Of String) = Nothing
                Dim isConic As Boolean = False
                If TypeOf e Is RadCAD.RcEntityData Then
                    Dim s As RadCAD.RcEntityData = CType(e, RadCAD.RcEntityData)
                    names = s.TopNodeNames.Concat(s.BotNodeNames)
                    isConic = Not e.GetType().Namespace.EndsWith(".FEM")
                ElseIf TypeOf e Is RadCAD.FdSolid.RcFdSolidData Then
                    names = CType(e, RadCAD.FdSolid.RcFdSolidData).NodeNames
                ElseIf TypeOf e Is RadCAD.FEM.RcSolidElement Then
                    If Not Conics AndAlso CType(e, RadCAD.FEM.RcSolidElement).AttachedNodeHandles.Contains(n.Handle, StringComparer.OrdinalIgnoreCase) Then result.Add(e.Handle)
                    Continue For
                End If
                If names IsNot Nothing AndAlso isConic = Conics AndAlso names.Contains(name, StringComparer.OrdinalIgnoreCase) Then result.Add(e.Handle)
            Next
            Return result
        End Function

        ' The entity lists and look-ups by handle. The Boolean some callers pass is accepted; every
        ' entity of the kind is returned.
        Public Function GetRectangles(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcRectangle)
            Return All(Of RadCAD.RcRectangle)()
        End Function
        Public Function GetDisks(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcDisk)
            Return All(Of RadCAD.RcDisk)()
        End Function
        Public Function GetCylinders(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcCylinder)
            Return All(Of RadCAD.RcCylinder)()
        End Function
        Public Function GetCones(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcCone)
            Return All(Of RadCAD.RcCone)()
        End Function
        Public Function GetSpheres(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcSphere)
            Return All(Of RadCAD.RcSphere)()
        End Function
        Public Function GetParaboloids(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcParaboloid)
            Return All(Of RadCAD.RcParaboloid)()
        End Function
        Public Function GetToruses(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcTorus)
            Return All(Of RadCAD.RcTorus)()
        End Function
        Public Function GetEllipses(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcEllipse)
            Return All(Of RadCAD.RcEllipse)()
        End Function
        Public Function GetEllipsoids(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcEllipsoid)
            Return All(Of RadCAD.RcEllipsoid)()
        End Function
        Public Function GetEllipticCones(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcEllipticCone)
            Return All(Of RadCAD.RcEllipticCone)()
        End Function
        Public Function GetEllipticCylinders(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcEllipticCylinder)
            Return All(Of RadCAD.RcEllipticCylinder)()
        End Function
        Public Function GetOffsetParaboloids(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcOffsetParaboloid)
            Return All(Of RadCAD.RcOffsetParaboloid)()
        End Function
        Public Function GetParabolicTroughs(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcParabolicTrough)
            Return All(Of RadCAD.RcParabolicTrough)()
        End Function
        Public Function GetOgives(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcOgive)
            Return All(Of RadCAD.RcOgive)()
        End Function
        Public Function GetPolygons(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcPolygon)
            Return All(Of RadCAD.RcPolygon)()
        End Function
        Public Function GetScarfedCylinders(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcScarfedCylinder)
            Return All(Of RadCAD.RcScarfedCylinder)()
        End Function
        Public Function GetScarfedCones(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcScarfedCone)
            Return All(Of RadCAD.RcScarfedCone)()
        End Function
        Public Function GetMeshFDs(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.RcMeshFD)
            Return All(Of RadCAD.RcMeshFD)()
        End Function
        Public Function GetLinearTris(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.LinearTri)
            Return All(Of RadCAD.FEM.LinearTri)()
        End Function
        Public Function GetLinearQuads(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.LinearQuad)
            Return All(Of RadCAD.FEM.LinearQuad)()
        End Function
        Public Function GetQuadraticTris(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.QuadraticTri)
            Return All(Of RadCAD.FEM.QuadraticTri)()
        End Function
        Public Function GetQuadraticQuads(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.QuadraticQuad)
            Return All(Of RadCAD.FEM.QuadraticQuad)()
        End Function
        Public Function GetSolidBricks(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FdSolid.SolidBrick)
            Return All(Of RadCAD.FdSolid.SolidBrick)()
        End Function
        Public Function GetSolidCones(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FdSolid.SolidCone)
            Return All(Of RadCAD.FdSolid.SolidCone)()
        End Function
        Public Function GetSolidCylinders(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FdSolid.SolidCylinder)
            Return All(Of RadCAD.FdSolid.SolidCylinder)()
        End Function
        Public Function GetSolidSpheres(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FdSolid.SolidSphere)
            Return All(Of RadCAD.FdSolid.SolidSphere)()
        End Function
        Public Function GetSolidEllipsoids(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FdSolid.SolidEllipsoid)
            Return All(Of RadCAD.FdSolid.SolidEllipsoid)()
        End Function
        Public Function GetLinearBricks(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.LinearBrick)
            Return All(Of RadCAD.FEM.LinearBrick)()
        End Function
        Public Function GetLinearPyramids(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.LinearPyramid)
            Return All(Of RadCAD.FEM.LinearPyramid)()
        End Function
        Public Function GetLinearTets(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.LinearTet)
            Return All(Of RadCAD.FEM.LinearTet)()
        End Function
        Public Function GetLinearWedges(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.LinearWedge)
            Return All(Of RadCAD.FEM.LinearWedge)()
        End Function
        Public Function GetQuadraticBricks(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.QuadraticBrick)
            Return All(Of RadCAD.FEM.QuadraticBrick)()
        End Function
        Public Function GetQuadraticPyramids(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.QuadraticPyramid)
            Return All(Of RadCAD.FEM.QuadraticPyramid)()
        End Function
        Public Function GetQuadraticTets(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.QuadraticTet)
            Return All(Of RadCAD.FEM.QuadraticTet)()
        End Function
        Public Function GetQuadraticWedges(Optional ByVal Flag As Boolean = False) As List(Of RadCAD.FEM.QuadraticWedge)
            Return All(Of RadCAD.FEM.QuadraticWedge)()
        End Function

        Public Function GetRectangle(ByVal Handle As String) As RadCAD.RcRectangle
            Return One(Of RadCAD.RcRectangle)(Handle)
        End Function
        Public Function GetDisk(ByVal Handle As String) As RadCAD.RcDisk
            Return One(Of RadCAD.RcDisk)(Handle)
        End Function
        Public Function GetCylinder(ByVal Handle As String) As RadCAD.RcCylinder
            Return One(Of RadCAD.RcCylinder)(Handle)
        End Function
        Public Function GetCone(ByVal Handle As String) As RadCAD.RcCone
            Return One(Of RadCAD.RcCone)(Handle)
        End Function
        Public Function GetSphere(ByVal Handle As String) As RadCAD.RcSphere
            Return One(Of RadCAD.RcSphere)(Handle)
        End Function
        Public Function GetParaboloid(ByVal Handle As String) As RadCAD.RcParaboloid
            Return One(Of RadCAD.RcParaboloid)(Handle)
        End Function
        Public Function GetTorus(ByVal Handle As String) As RadCAD.RcTorus
            Return One(Of RadCAD.RcTorus)(Handle)
        End Function
        Public Function GetEllipse(ByVal Handle As String) As RadCAD.RcEllipse
            Return One(Of RadCAD.RcEllipse)(Handle)
        End Function
        Public Function GetEllipsoid(ByVal Handle As String) As RadCAD.RcEllipsoid
            Return One(Of RadCAD.RcEllipsoid)(Handle)
        End Function
        Public Function GetEllipticCone(ByVal Handle As String) As RadCAD.RcEllipticCone
            Return One(Of RadCAD.RcEllipticCone)(Handle)
        End Function
        Public Function GetEllipticCylinder(ByVal Handle As String) As RadCAD.RcEllipticCylinder
            Return One(Of RadCAD.RcEllipticCylinder)(Handle)
        End Function
        Public Function GetOffsetParaboloid(ByVal Handle As String) As RadCAD.RcOffsetParaboloid
            Return One(Of RadCAD.RcOffsetParaboloid)(Handle)
        End Function
        Public Function GetParabolicTrough(ByVal Handle As String) As RadCAD.RcParabolicTrough
            Return One(Of RadCAD.RcParabolicTrough)(Handle)
        End Function
        Public Function GetOgive(ByVal Handle As String) As RadCAD.RcOgive
            Return One(Of RadCAD.RcOgive)(Handle)
        End Function
        Public Function GetPolygon(ByVal Handle As String) As RadCAD.RcPolygon
            Return One(Of RadCAD.RcPolygon)(Handle)
        End Function
        Public Function GetScarfedCylinder(ByVal Handle As String) As RadCAD.RcScarfedCylinder
            Return One(Of RadCAD.RcScarfedCylinder)(Handle)
        End Function
        Public Function GetScarfedCone(ByVal Handle As String) As RadCAD.RcScarfedCone
            Return One(Of RadCAD.RcScarfedCone)(Handle)
        End Function
        Public Function GetMeshFD(ByVal Handle As String) As RadCAD.RcMeshFD
            Return One(Of RadCAD.RcMeshFD)(Handle)
        End Function
        Public Function GetLinearTri(ByVal Handle As String) As RadCAD.FEM.LinearTri
            Return One(Of RadCAD.FEM.LinearTri)(Handle)
        End Function
        Public Function GetLinearQuad(ByVal Handle As String) As RadCAD.FEM.LinearQuad
            Return One(Of RadCAD.FEM.LinearQuad)(Handle)
        End Function
        Public Function GetQuadraticTri(ByVal Handle As String) As RadCAD.FEM.QuadraticTri
            Return One(Of RadCAD.FEM.QuadraticTri)(Handle)
        End Function
        Public Function GetQuadraticQuad(ByVal Handle As String) As RadCAD.FEM.QuadraticQuad
            Return One(Of RadCAD.FEM.QuadraticQuad)(Handle)
        End Function
        Public Function GetSolidBrick(ByVal Handle As String) As RadCAD.FdSolid.SolidBrick
            Return One(Of RadCAD.FdSolid.SolidBrick)(Handle)
        End Function
        Public Function GetSolidCone(ByVal Handle As String) As RadCAD.FdSolid.SolidCone
            Return One(Of RadCAD.FdSolid.SolidCone)(Handle)
        End Function
        Public Function GetSolidCylinder(ByVal Handle As String) As RadCAD.FdSolid.SolidCylinder
            Return One(Of RadCAD.FdSolid.SolidCylinder)(Handle)
        End Function
        Public Function GetSolidSphere(ByVal Handle As String) As RadCAD.FdSolid.SolidSphere
            Return One(Of RadCAD.FdSolid.SolidSphere)(Handle)
        End Function
        Public Function GetSolidEllipsoid(ByVal Handle As String) As RadCAD.FdSolid.SolidEllipsoid
            Return One(Of RadCAD.FdSolid.SolidEllipsoid)(Handle)
        End Function
        Public Function GetLinearBrick(ByVal Handle As String) As RadCAD.FEM.LinearBrick
            Return One(Of RadCAD.FEM.LinearBrick)(Handle)
        End Function
        Public Function GetLinearPyramid(ByVal Handle As String) As RadCAD.FEM.LinearPyramid
            Return One(Of RadCAD.FEM.LinearPyramid)(Handle)
        End Function
        Public Function GetLinearTet(ByVal Handle As String) As RadCAD.FEM.LinearTet
            Return One(Of RadCAD.FEM.LinearTet)(Handle)
        End Function
        Public Function GetLinearWedge(ByVal Handle As String) As RadCAD.FEM.LinearWedge
            Return One(Of RadCAD.FEM.LinearWedge)(Handle)
        End Function
        Public Function GetQuadraticBrick(ByVal Handle As String) As RadCAD.FEM.QuadraticBrick
            Return One(Of RadCAD.FEM.QuadraticBrick)(Handle)
        End Function
        Public Function GetQuadraticPyramid(ByVal Handle As String) As RadCAD.FEM.QuadraticPyramid
            Return One(Of RadCAD.FEM.QuadraticPyramid)(Handle)
        End Function
        Public Function GetQuadraticTet(ByVal Handle As String) As RadCAD.FEM.QuadraticTet
            Return One(Of RadCAD.FEM.QuadraticTet)(Handle)
        End Function
        Public Function GetQuadraticWedge(ByVal Handle As String) As RadCAD.FEM.QuadraticWedge
            Return One(Of RadCAD.FEM.QuadraticWedge)(Handle)
        End Function

        ''' <summary>Runs a command line as typed at the CAD prompt: each space ends a command or an
        ''' answer. The last two arguments (echo, wait time) change nothing here.</summary>
        Public Sub SendCommand(ByVal Command As String, Optional ByVal Echo As Boolean = False, Optional ByVal WaitMilliseconds As Integer = 0)
            Dim tokens As New Queue(Of String)(Command.Split(" "c).Where(Function(t) t <> ""))
            Do While tokens.Count > 0
                Dim cmd As String = tokens.Dequeue()
                Select Case cmd.ToUpperInvariant()
                    Case "TARGET" : Reply(cmd, "TARGET = " & Pt(Target) & " (read only)")
                    Case "VIEWDIR" : Reply(cmd, "VIEWDIR = " & Pt(ViewDir) & " (read only)")
                    Case "VIEWTWIST" : Reply(cmd, "VIEWTWIST = " & Num(ViewTwist) & " (read only)")
                    Case "VIEWSIZE" : Reply(cmd, "VIEWSIZE = " & Num(ViewSize) & " (read only)")
                    Case "DVIEW", "_DVIEW"
                        Dim words As New List(Of String)({cmd})
                        Do While tokens.Count > 0
                            Dim opt As String = tokens.Dequeue()
                            words.Add(opt)
                            Select Case opt.ToUpperInvariant()
                                Case "PO", "POINTS"
                                    Dim t() As Double = ParsePt(tokens.Dequeue()), c() As Double = ParsePt(tokens.Dequeue())
                                    words.Add(Pt(t)) : words.Add(Pt(c))
                                    Target = t
                                    ViewDir = {c(0) - t(0), c(1) - t(1), c(2) - t(2)}
                                Case "TW", "TWIST"
                                    ViewTwist = Double.Parse(tokens.Dequeue(), CultureInfo.InvariantCulture)
                                    words.Add(Num(ViewTwist))
                                Case "Z", "ZOOM"
                                    Dim f As Double = Double.Parse(tokens.Dequeue(), CultureInfo.InvariantCulture)
                                    words.Add(Num(f))
                                    If f <> 0 Then ViewSize /= f
                            End Select
                        Loop
                        History.Add("Command: " & String.Join(" ", words))
                    Case "RCVISON"
                        History.Add("Command: " & cmd)
                        ForSelected(Sub(e) e.Visible = True)
                    Case "RCVISOFF"
                        If tokens.Count > 0 AndAlso tokens.Peek().ToUpperInvariant() = "ALL" Then
                            History.Add("Command: " & cmd & " " & tokens.Dequeue())
                            Entities.ForEach(Sub(e) e.Visible = False)
                        Else
                            History.Add("Command: " & cmd)
                            ForSelected(Sub(e) e.Visible = False)
                        End If
                    Case "ISOLATEOBJECTS"
                        History.Add("Command: " & cmd)
                        For Each e As DrawingEntity In Entities
                            If e.Visible AndAlso Not Selected.Contains(e.Handle) Then
                                e.Visible = False
                                IsolateHidden.Add(e)
                            End If
                        Next
                    Case "UNISOLATE", "UNISOLATEOBJECTS"
                        History.Add("Command: " & cmd)
                        IsolateHidden.ForEach(Sub(e) e.Visible = True)
                        IsolateHidden.Clear()
                    Case "_RCCAPTURESCREEN", "RCCAPTURESCREEN"
                        History.Add("Command: " & cmd)
                        History.Add("Screencapture file " & CaptureScreen() & " has been saved.")
                    Case Else
                        History.Add("Command: " & cmd)
                        If cmd.ToUpperInvariant().StartsWith("RCTOGGLE") AndAlso cmd.ToUpperInvariant().EndsWith("VIS") Then ToggleVisibility(cmd.ToUpperInvariant())
                End Select
            Loop
        End Sub

        Private Sub Reply(ByVal Cmd As String, ByVal Answer As String)
            History.Add("Command: " & Cmd)
            History.Add(Answer)
        End Sub

        Private Sub ForSelected(ByVal Action As Action(Of DrawingEntity))
            For Each h As String In Selected
                Dim e As DrawingEntity = Find(h)
                If e IsNot Nothing Then Action(e)
            Next
        End Sub

        Private Sub ToggleVisibility(ByVal Cmd As String)
            With UserPreferences.GraphicsVisibility
                Select Case Cmd
                    Case "RCTOGGLETDRCNODEVIS" : .showNodes = Not .showNodes
                    Case "RCTOGGLESURFACEVIS" : .showSurfaces = Not .showSurfaces
                    Case "RCTOGGLEUSERNODEVIS" : .showUserNodes = Not .showUserNodes
                    Case "RCTOGGLESOLIDFEVIS" : .showSolidFiniteElements = Not .showSolidFiniteElements
                    Case "RCTOGGLEASSEMBLYVIS" : .showAssemblies = Not .showAssemblies
                    Case "RCTOGGLECONDVIS" : .showConductors = Not .showConductors
                    Case "RCTOGGLECONTACTORVIS" : .showContactors = Not .showContactors
                    Case "RCTOGGLEHEATLOADVIS" : .showHeatLoads = Not .showHeatLoads
                    Case "RCTOGGLEMESHDISPLAYERVIS" : .showMeshDisplayers = Not .showMeshDisplayers
                    Case "RCTOGGLEMESHERVIS" : .showMeshManagers = Not .showMeshManagers
                    Case "RCTOGGLEMATERIALORIENTERVIS" : .showOrienters = Not .showOrienters
                    Case "RCTOGGLETRACKERVIS" : .showTrackers = Not .showTrackers
                End Select
            End With
        End Sub

        ''' <summary>Saves a blank picture beside the drawing and returns its file name.</summary>
        Private Function CaptureScreen() As String
            Captures += 1
            Dim dwg As String = If(ConnectConfig.DwgPathname, "Drawing1.dwg")
            Dim name As String = Path.GetFileNameWithoutExtension(dwg) & "_capture" & Captures & ".png"
            Dim dir As String = Path.GetDirectoryName(Path.GetFullPath(dwg))
            Using bmp As New Drawing.Bitmap(320, 240)
                Using g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                    g.Clear(Drawing.Color.White)
                End Using
                Using fs As New FileStream(Path.Combine(dir, name), FileMode.Create)
                    bmp.Save(fs, Drawing.Imaging.ImageFormat.Png)
                End Using
            End Using
            Return name
        End Function

        Private Shared Function Num(ByVal v As Double) As String
            Return v.ToString("0.0000", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Pt(ByVal p() As Double) As String
            Return Num(p(0)) & "," & Num(p(1)) & "," & Num(p(2))
        End Function

        Private Shared Function ParsePt(ByVal s As String) As Double()
            Return s.Split(","c).Select(Function(x) Double.Parse(x, CultureInfo.InvariantCulture)).ToArray()
        End Function

        ' ---- The drawing file ----

        Private Sub WriteDrawing(ByVal Filename As String)
            Using w As New StreamWriter(Filename, False)
                w.WriteLine("OpenTD drawing")
                w.WriteLine("View" & vbTab & "Target=" & Pt(Target) & vbTab & "ViewDir=" & Pt(ViewDir) & vbTab & "ViewTwist=" & Num(ViewTwist) & vbTab & "ViewSize=" & Num(ViewSize))
                For i As Integer = 0 To NoteTitles.Count - 1
                    w.WriteLine("Note" & vbTab & NoteTitles(i) & vbTab & If(i < NoteTexts.Count, NoteTexts(i), ""))
                Next
                If Selected.Count > 0 Then w.WriteLine("Selection" & vbTab & String.Join(",", Selected))
                For Each e As DrawingEntity In Entities
                    Dim fields As New List(Of String) From {e.RawType, "Handle=" & e.Handle}
                    For Each p As PropertyInfo In e.GetType().GetProperties()
                        If p.CanWrite AndAlso p.Name <> "Handle" AndAlso p.GetIndexParameters().Length = 0 Then fields.Add(p.Name & "=" & ValueText(p.GetValue(e)))
                    Next
                    If Not e.Visible Then fields.Add("Visible=False")
                    w.WriteLine(String.Join(vbTab, fields))
                Next
            End Using
        End Sub

        Private Sub ReadDrawing(ByVal Filename As String)
            Dim kinds As New Dictionary(Of String, Type)(StringComparer.OrdinalIgnoreCase)
            For Each t As Type In GetType(ThermalDesktop).Assembly.GetTypes()
                If GetType(DrawingEntity).IsAssignableFrom(t) AndAlso Not t.IsAbstract Then kinds(CType(Activator.CreateInstance(t), DrawingEntity).RawType) = t
            Next
            For Each line As String In File.ReadAllLines(Filename)
                Dim f() As String = line.Split(ControlChars.Tab)
                Select Case f(0)
                    Case "OpenTD drawing", ""
                    Case "View"
                        For Each kv As String In f.Skip(1)
                            Dim v As String = kv.Substring(kv.IndexOf("="c) + 1)
                            Select Case kv.Substring(0, kv.IndexOf("="c))
                                Case "Target" : Target = ParsePt(v)
                                Case "ViewDir" : ViewDir = ParsePt(v)
                                Case "ViewTwist" : ViewTwist = Double.Parse(v, CultureInfo.InvariantCulture)
                                Case "ViewSize" : ViewSize = Double.Parse(v, CultureInfo.InvariantCulture)
                            End Select
                        Next
                    Case "Note"
                        NoteTitles.Add(f(1))
                        NoteTexts.Add(If(f.Length > 2, f(2), ""))
                    Case "Selection"
                        Selected.AddRange(f(1).Split(","c).Where(Function(h) h <> ""))
                    Case Else
                        If Not kinds.ContainsKey(f(0)) Then Throw New InvalidDataException("Unknown entity type " & f(0) & " in " & Filename)
                        Dim e As DrawingEntity = CType(Activator.CreateInstance(kinds(f(0))), DrawingEntity)
                        For Each kv As String In f.Skip(1)
                            Dim n As String = kv.Substring(0, kv.IndexOf("="c)), v As String = kv.Substring(kv.IndexOf("="c) + 1)
                            If n = "Visible" Then
                                e.Visible = Boolean.Parse(v)
                            Else
                                Dim p As PropertyInfo = e.GetType().GetProperty(n, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                                If p Is Nothing Then Throw New InvalidDataException("Unknown property " & n & " of " & f(0) & " in " & Filename)
                                p.SetValue(e, ParseValue(v, p.PropertyType))
                            End If
                        Next
                        e.Model = Me
                        Entities.Add(e)
                End Select
            Next
        End Sub

        Private Shared Function ValueText(ByVal v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Submodel Then Return CType(v, Submodel).Name
            If TypeOf v Is Breakdown Then Return ValueText(CType(v, Breakdown).Boundaries)
            If TypeOf v Is List(Of List(Of String)) Then Return String.Join("|", CType(v, List(Of List(Of String))).Select(Function(l) String.Join(",", l)))
            If TypeOf v Is IEnumerable AndAlso Not TypeOf v Is String Then Return String.Join(",", CType(v, IEnumerable).Cast(Of Object)().Select(Function(x) ValueText(x)))
            If TypeOf v Is IFormattable Then Return CType(v, IFormattable).ToString(Nothing, CultureInfo.InvariantCulture)
            Return v.ToString()
        End Function

        Private Shared Function ParseValue(ByVal s As String, ByVal t As Type) As Object
            If t Is GetType(String) Then Return s
            If t Is GetType(Submodel) Then Return New Submodel(s)
            If t Is GetType(Breakdown) Then Return New Breakdown With {.Boundaries = CType(ParseValue(s, GetType(List(Of Double))), List(Of Double))}
            If t Is GetType(List(Of List(Of String))) Then Return s.Split("|"c).Select(Function(p) CType(ParseValue(p, GetType(List(Of String))), List(Of String))).ToList()
            If t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(List(Of )) Then
                Dim el As Type = t.GetGenericArguments()(0)
                Dim l As IList = CType(Activator.CreateInstance(t), IList)
                If s <> "" Then
                    For Each p As String In s.Split(","c)
                        l.Add(ParseValue(p, el))
                    Next
                End If
                Return l
            End If
            If t.IsEnum Then Return [Enum].Parse(t, s, True)
            Return Convert.ChangeType(s, t, CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace

Namespace OpenTDv63.RadCAD

    ''' <summary>A RadCAD surface: its top and bottom node names and insulation (MLI) settings.</summary>
    Public MustInherit Class RcEntityData
        Inherits DrawingEntity
        Public Property TopNodeNames As New List(Of String)
        Public Property BotNodeNames As New List(Of String)
        Public Property SameSideNumbering As Integer
        Public Property UseTopMLI As Integer
        Public Property UseBotMLI As Integer
        Public Property TopInsulationNodeSubmodelIdOption As Integer
        Public Property BotInsulationNodeSubmodelIdOption As Integer
        Public Property TopMLINumOffset As Integer
        Public Property BotMLINumOffset As Integer
        Public Property TopMLISubmodel As String = ""
        Public Property BotMLISubmodel As String = ""
        Public Property TopMLIOverride As New List(Of String)
        Public Property BotMLIOverride As New List(Of String)

        Protected Sub New(ByVal EntityRawType As String)
            MyBase.New(EntityRawType)
        End Sub
    End Class

    Public Class RcRectangle
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcRectangle")
        End Sub
    End Class
    Public Class RcDisk
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcDisk")
        End Sub
    End Class
    Public Class RcCylinder
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcCylinder")
        End Sub
    End Class
    Public Class RcCone
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcCone")
        End Sub
    End Class
    Public Class RcSphere
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcSphere")
        End Sub
    End Class
    Public Class RcParaboloid
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcParaboloid")
        End Sub
    End Class
    Public Class RcTorus
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcTorus")
        End Sub
    End Class
    Public Class RcEllipse
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcEllipse")
        End Sub
    End Class
    Public Class RcEllipsoid
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcEllipsoid")
        End Sub
    End Class
    Public Class RcEllipticCone
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcEllipticCone")
        End Sub
    End Class
    Public Class RcEllipticCylinder
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcEllipticCylinder")
        End Sub
    End Class
    Public Class RcOffsetParaboloid
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcOffsetParaboloid")
        End Sub
    End Class
    Public Class RcParabolicTrough
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcParabolicTrough")
        End Sub
    End Class
    Public Class RcOgive
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcOgive")
        End Sub
    End Class
    Public Class RcPolygon
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcPolygon")
        End Sub
    End Class
    Public Class RcScarfedCylinder
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcScarfedCylinder")
        End Sub
    End Class
    Public Class RcScarfedCone
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcScarfedCone")
        End Sub
    End Class
    Public Class RcMeshFD
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcMeshFD")
        End Sub
    End Class

End Namespace

Namespace OpenTDv63.RadCAD.FdSolid

    ''' <summary>A finite-difference solid: its node names (U fastest, then V, then W), its U/V/W
    ''' breakdowns and, per face (six), the insulation settings.</summary>
    Public MustInherit Class RcFdSolidData
        Inherits DrawingEntity
        Public Property NodeNames As New List(Of String)
        Public Property BreakdownU As New Breakdown
        Public Property BreakdownV As New Breakdown
        Public Property BreakdownW As New Breakdown
        Public Property UseFaceMli As New List(Of Integer)({0, 0, 0, 0, 0, 0})
        Public Property MliInsulationNodeSubmodelIdOption As New List(Of Integer)({0, 0, 0, 0, 0, 0})
        Public Property MliOffset As New List(Of Integer)({0, 0, 0, 0, 0, 0})
        Public Property MliSubmodelNames As New List(Of String)({"", "", "", "", "", ""})
        Public Property MliOverrides As New List(Of List(Of String))({New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)})

        Protected Sub New(ByVal EntityRawType As String)
            MyBase.New(EntityRawType)
        End Sub
    End Class

    Public Class SolidBrick
        Inherits RcFdSolidData
        Public Sub New()
            MyBase.New("FdSolidBrick")
        End Sub
    End Class
    Public Class SolidCone
        Inherits RcFdSolidData
        Public Sub New()
            MyBase.New("FdSolidCone")
        End Sub
    End Class
    Public Class SolidCylinder
        Inherits RcFdSolidData
        Public Sub New()
            MyBase.New("FdSolidCylinder")
        End Sub
    End Class
    Public Class SolidSphere
        Inherits RcFdSolidData
        Public Sub New()
            MyBase.New("FdSolidSphere")
        End Sub
    End Class
    Public Class SolidEllipsoid
        Inherits RcFdSolidData
        Public Sub New()
            MyBase.New("FdSolidEllipsoid")
        End Sub
    End Class

End Namespace

Namespace OpenTDv63.RadCAD.FEM

    ' Surface elements are RadCAD surfaces too (node names, insulation settings).
    Public Class LinearTri
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcLinearTri2")
        End Sub
    End Class
    Public Class LinearQuad
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcLinearQuad2")
        End Sub
    End Class
    Public Class QuadraticTri
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcQuadraticTri")
        End Sub
    End Class
    Public Class QuadraticQuad
        Inherits RcEntityData
        Public Sub New()
            MyBase.New("RcQuadraticQuad")
        End Sub
    End Class

    ''' <summary>A solid finite element: the handles of the nodes at its corners.</summary>
    Public MustInherit Class RcSolidElement
        Inherits DrawingEntity
        Public Property AttachedNodeHandles As New List(Of String)

        Protected Sub New(ByVal EntityRawType As String)
            MyBase.New(EntityRawType)
        End Sub
    End Class

    Public Class LinearBrick
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcLinearBrick2")
        End Sub
    End Class
    Public Class LinearPyramid
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcLinearPyramid2")
        End Sub
    End Class
    Public Class LinearTet
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcLinearTet2")
        End Sub
    End Class
    Public Class LinearWedge
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcLinearWedge2")
        End Sub
    End Class
    Public Class QuadraticBrick
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcQuadraticBrick")
        End Sub
    End Class
    Public Class QuadraticPyramid
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcQuadraticPyramid")
        End Sub
    End Class
    Public Class QuadraticTet
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcQuadraticTet")
        End Sub
    End Class
    Public Class QuadraticWedge
        Inherits RcSolidElement
        Public Sub New()
            MyBase.New("RcQuadraticWedge")
        End Sub
    End Class

End Namespace
