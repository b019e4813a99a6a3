' Stand-in for the map program's object library: geometry classes (ESRI.ArcGIS.Geometry), doing
' the work through NetTopologySuite.
Imports NG = NetTopologySuite.Geometries
Imports PointT = ESRI.ArcGIS.Geometry.Point
Imports NetTopologySuite.LinearReferencing

Namespace ESRI.ArcGIS.Geometry
    ''' <summary>Conversions to and from NetTopologySuite and the spatial relations with tolerance.</summary>
    Friend Module GeoOps
        Friend ReadOnly Fac As NG.GeometryFactory = NG.GeometryFactory.Default
        Friend Const Tol As Double = 0.001

        Friend Function Nts(ByVal g As IGeometry) As NG.Geometry
            Return If(g Is Nothing, Nothing, DirectCast(g, GeometryBase).Nts)
        End Function
        Friend Function Wrap(ByVal g As NG.Geometry, Optional ByVal type As esriGeometryType = esriGeometryType.esriGeometryNull) As IGeometry
            If type = esriGeometryType.esriGeometryNull Then
                If g Is Nothing Then Return Nothing
                type = If(TypeOf g Is NG.Point, esriGeometryType.esriGeometryPoint, If(TypeOf g Is NG.MultiPoint, esriGeometryType.esriGeometryMultipoint,
                       If(TypeOf g Is NG.ILineal, esriGeometryType.esriGeometryPolyline, If(TypeOf g Is NG.IPolygonal, esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryBag))))
            End If
            Dim r As GeometryBase
            Select Case type
                Case esriGeometryType.esriGeometryPoint : r = New PointT
                Case esriGeometryType.esriGeometryMultipoint : r = New Multipoint
                Case esriGeometryType.esriGeometryPolyline : r = New Polyline
                Case esriGeometryType.esriGeometryPolygon : r = New Polygon
                Case Else : r = New GeometryBag
            End Select
            If g IsNot Nothing Then r.Nts = g
            Return r
        End Function
        Friend Function Pt(ByVal c As NG.Coordinate) As IPoint
            Dim p As New PointT
            If c IsNot Nothing Then p.PutCoords(c.X, c.Y)
            Return p
        End Function
        Friend Function Env(ByVal e As NG.Envelope) As IEnvelope
            Dim r As New Envelope
            r.PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            Return r
        End Function
        Friend Function Parts(ByVal g As NG.Geometry) As IEnumerable(Of NG.Geometry)
            Return Enumerable.Range(0, g.NumGeometries).Select(Function(i) g.GetGeometryN(i)).Where(Function(p) Not p.IsEmpty)
        End Function
        Friend Function Lines(ByVal parts As IEnumerable(Of NG.Geometry)) As NG.Geometry
            Return Fac.CreateMultiLineString(parts.SelectMany(Function(p) GeoOps.Parts(p)).Cast(Of NG.LineString)().ToArray())
        End Function
        ''' <summary>Lines that share ends are sewn into single paths.</summary>
        Friend Function Merge(ByVal g As NG.Geometry) As NG.Geometry
            If Not TypeOf g Is NG.ILineal Then Return g
            Dim m As New NetTopologySuite.Operation.Linemerge.LineMerger
            m.Add(g)
            Return Lines(m.GetMergedLineStrings())
        End Function
        ''' <summary>1 when c lies left of the nearest segment of the lines, -1 right, 0 on it.</summary>
        Friend Function Side(ByVal lines As NG.Geometry, ByVal c As NG.Coordinate) As Integer
            Dim best As NG.LineSegment = Nothing
            For Each p In Parts(lines)
                Dim cs = p.Coordinates
                For i = 1 To cs.Length - 1
                    Dim s As New NG.LineSegment(cs(i - 1), cs(i))
                    If best Is Nothing OrElse s.Distance(c) < best.Distance(c) Then best = s
                Next
            Next
            Return If(best Is Nothing, 0, best.OrientationIndex(c))
        End Function

        Private Function Core(ByVal g As NG.Geometry) As NG.Geometry
            If g.Dimension = NG.Dimension.Point Then Return g
            If g.Dimension = NG.Dimension.Surface Then
                Dim c = g.Buffer(-2 * Tol)
                Return If(c.IsEmpty, g, c)
            End If
            Dim b = g.Boundary
            Return If(b.IsEmpty, g, g.Difference(b.Buffer(2 * Tol)))
        End Function
        Private Function InteriorsMeet(ByVal a As NG.Geometry, ByVal b As NG.Geometry) As Boolean
            If a.Dimension = NG.Dimension.Point OrElse b.Dimension = NG.Dimension.Point Then Return Core(a).Distance(Core(b)) <= Tol
            Return Core(a).Intersects(Core(b))
        End Function
        ''' <summary>Whether query geometry a stands in relation rel to b, within the tolerance.</summary>
        Friend Function Relate(ByVal a As NG.Geometry, ByVal b As NG.Geometry, ByVal rel As Geodatabase.esriSpatialRelEnum) As Boolean
            If a Is Nothing OrElse b Is Nothing OrElse a.IsEmpty OrElse b.IsEmpty Then Return False
            If a.EnvelopeInternal.Distance(b.EnvelopeInternal) > Tol OrElse a.Distance(b) > Tol Then Return False
            Select Case rel
                Case Geodatabase.esriSpatialRelEnum.esriSpatialRelTouches
                    Return Not (a.Dimension = NG.Dimension.Point AndAlso b.Dimension = NG.Dimension.Point) AndAlso Not InteriorsMeet(a, b)
                Case Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin
                    Return (a.Dimension = NG.Dimension.Point OrElse b.Buffer(Tol).Covers(a)) AndAlso InteriorsMeet(a, b)
            End Select
            Return True
        End Function
    End Module

    ''' <summary>What every geometry shares: its NetTopologySuite value, topological and relational operators.</summary>
    Public MustInherit Class GeometryBase
        Implements IGeometry, ITopologicalOperator, IRelationalOperator
        Friend MustOverride Property Nts As NG.Geometry
        Public MustOverride ReadOnly Property GeometryType As esriGeometryType Implements IGeometry.GeometryType
        Public Property SpatialReference As ISpatialReference Implements IGeometry.SpatialReference
        Public ReadOnly Property Envelope As IEnvelope Implements IGeometry.Envelope
            Get
                Return Env(Nts.EnvelopeInternal)
            End Get
        End Property
        Public ReadOnly Property IsEmpty As Boolean Implements IGeometry.IsEmpty
            Get
                Return Nts.IsEmpty
            End Get
        End Property
        Public Overridable ReadOnly Property IsSimple As Boolean Implements ITopologicalOperator.IsSimple
            Get
                Return Nts.IsSimple
            End Get
        End Property
        ''' <summary>
        ''' Does nothing in this stub; in ArcObjects, Simplify makes the geometry topologically
        ''' correct, for instance by repairing ring orientation and self-intersections.
        ''' </summary>
        Public Overridable Sub Simplify() Implements ITopologicalOperator.Simplify
        End Sub
        Public Function Buffer(ByVal distance As Double) As IGeometry Implements ITopologicalOperator.Buffer
            Return Wrap(Nts.Buffer(distance))
        End Function
        Public Function Union(ByVal other As IGeometry) As IGeometry Implements ITopologicalOperator.Union
            Return Wrap(Merge(Nts.Union(GeoOps.Nts(other))), GeometryType)
        End Function
        Public Sub ConstructUnion(ByVal geometries As Object) Implements ITopologicalOperator.ConstructUnion
            Dim c As IGeometryCollection = geometries
            Dim gs = Enumerable.Range(0, c.GeometryCount).Select(Function(i) GeoOps.Nts(c.Geometry(i))).ToList()
            Nts = Merge(NetTopologySuite.Operation.Union.UnaryUnionOp.Union(gs))
        End Sub
        Public Sub Cut(ByVal cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry) Implements ITopologicalOperator.Cut
            Dim g = Nts, c = GeoOps.Nts(cutter), lil As New LengthIndexedLine(g)
            Dim ds = g.Intersection(c).Coordinates.Select(Function(p) lil.Project(p)).Concat({0, g.Length}).Distinct().OrderBy(Function(d) d).ToList()
            Dim l As New List(Of NG.Geometry), r As New List(Of NG.Geometry)
            If ds.Count > 2 Then
                For i = 1 To ds.Count - 1
                    If ds(i) - ds(i - 1) < 0.000000000001 Then Continue For
                    Dim piece = lil.ExtractLine(ds(i - 1), ds(i))
                    If Side(c, lil.ExtractPoint((ds(i - 1) + ds(i)) / 2)) > 0 Then l.Add(piece) Else r.Add(piece)
                Next
            End If
            leftGeom = Wrap(Lines(l), GeometryType)
            rightGeom = Wrap(Lines(r), GeometryType)
        End Sub
        Public Function Within(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Within
            Return Relate(Nts, GeoOps.Nts(other), Geodatabase.esriSpatialRelEnum.esriSpatialRelWithin)
        End Function
        Public Overloads Function Equals(ByVal other As IGeometry) As Boolean Implements IRelationalOperator.Equals
            Return other IsNot Nothing AndAlso Nts.EqualsTopologically(GeoOps.Nts(other))
        End Function
    End Class

    Public Class Point
        Inherits GeometryBase
        Implements IPoint
        Public Property X As Double = Double.NaN Implements IPoint.X
        Public Property Y As Double = Double.NaN Implements IPoint.Y
        Friend Overrides Property Nts As NG.Geometry
            Get
                Return If(Double.IsNaN(X), Fac.CreatePoint(), Fac.CreatePoint(New NG.Coordinate(X, Y)))
            End Get
            Set(ByVal v As NG.Geometry)
                Dim c = If(v.IsEmpty, New NG.Coordinate(Double.NaN, Double.NaN), v.Coordinate)
                PutCoords(c.X, c.Y)
            End Set
        End Property
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPoint
            End Get
        End Property
        Public Sub PutCoords(ByVal x As Double, ByVal y As Double) Implements IPoint.PutCoords
            Me.X = x : Me.Y = y
        End Sub
        Public Function Compare(ByVal otherPoint As IPoint) As Integer Implements IPoint.Compare
            Dim c = X.CompareTo(otherPoint.X)
            Return Math.Sign(If(c = 0, Y.CompareTo(otherPoint.Y), c))
        End Function
    End Class

    Public Class Envelope
        Inherits GeometryBase
        Implements IEnvelope
        Public Property XMin As Double Implements IEnvelope.XMin
        Public Property YMin As Double Implements IEnvelope.YMin
        Public Property XMax As Double Implements IEnvelope.XMax
        Public Property YMax As Double Implements IEnvelope.YMax
        Friend Overrides Property Nts As NG.Geometry
            Get
                Return Fac.ToGeometry(New NG.Envelope(XMin, XMax, YMin, YMax))
            End Get
            Set(ByVal v As NG.Geometry)
                Dim e = v.EnvelopeInternal
                PutCoords(e.MinX, e.MinY, e.MaxX, e.MaxY)
            End Set
        End Property
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryEnvelope
            End Get
        End Property
        Public ReadOnly Property Width As Double Implements IEnvelope.Width
            Get
                Return XMax - XMin
            End Get
        End Property
        Public ReadOnly Property Height As Double Implements IEnvelope.Height
            Get
                Return YMax - YMin
            End Get
        End Property
        Public Sub PutCoords(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double) Implements IEnvelope.PutCoords
            Me.XMin = xMin : Me.YMin = yMin : Me.XMax = xMax : Me.YMax = yMax
        End Sub
        Public Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean) Implements IEnvelope.Expand
            If asRatio Then
                dx = Width * (dx - 1) / 2 : dy = Height * (dy - 1) / 2
            End If
            PutCoords(XMin - dx, YMin - dy, XMax + dx, YMax + dy)
        End Sub
    End Class

    ''' <summary>Polylines and polygons: curve operations, parts and vertices.</summary>
    Public MustInherit Class Curve
        Inherits GeometryBase
        Implements ICurve, IGeometryCollection, IPointCollection
        Protected G As NG.Geometry = Fac.CreateMultiLineString()
        Private m_Pending As New List(Of NG.Coordinate)
        Friend Overrides Property Nts As NG.Geometry
            Get
                Return G
            End Get
            Set(ByVal v As NG.Geometry)
                G = If(TypeOf v Is NG.ILineal, Lines({v}), v)
            End Set
        End Property
        ''' <summary>The lines the curve operations run along (a polygon's boundary).</summary>
        Protected Overridable ReadOnly Property Lineal As NG.Geometry
            Get
                Return G
            End Get
        End Property
        Public ReadOnly Property FromPoint As IPoint Implements ICurve.FromPoint
            Get
                Return Pt(G.Coordinates.FirstOrDefault())
            End Get
        End Property
        Public ReadOnly Property ToPoint As IPoint Implements ICurve.ToPoint
            Get
                Return Pt(G.Coordinates.LastOrDefault())
            End Get
        End Property
        Public ReadOnly Property Length As Double Implements ICurve.Length
            Get
                Return G.Length
            End Get
        End Property
        Public Sub ReverseOrientation() Implements ICurve.ReverseOrientation
            G = G.Reverse()
        End Sub
        ''' <summary>
        ''' The extension argument is ignored here. In ArcObjects, esriExtendTangentAtFrom and
        ''' esriExtendTangentAtTo let the projection fall on the curve's tangent beyond its ends.
        ''' </summary>
        Public Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByVal outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean) Implements ICurve.QueryPointAndDistance
            Dim l = Lineal, lil As New LengthIndexedLine(l), c As New NG.Coordinate(inPoint.X, inPoint.Y)
            Dim d = lil.Project(c), p = lil.ExtractPoint(d)
            distanceAlongCurve = If(asRatio, d / l.Length, d)
            distanceFromCurve = p.Distance(c)
            bRightSide = Side(l, c) < 0
            If outPoint IsNot Nothing Then outPoint.PutCoords(p.X, p.Y)
        End Sub
        Public Sub GetSubcurve(ByVal fromDistance As Double, ByVal toDistance As Double, ByVal asRatio As Boolean, ByRef outSubcurve As ICurve) Implements ICurve.GetSubcurve
            Dim l = Lineal, f = If(asRatio, l.Length, 1)
            outSubcurve = Wrap(New LengthIndexedLine(l).ExtractLine(fromDistance * f, toDistance * f), esriGeometryType.esriGeometryPolyline)
        End Sub
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return G.NumGeometries
            End Get
        End Property
        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return Wrap(G.GetGeometryN(index))
            End Get
        End Property
        ''' <summary>
        ''' The before and after arguments are ignored, so the new parts always follow the existing
        ''' ones; in ArcObjects they insert the part ahead of or after a given part index.
        ''' </summary>
        Public Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            Nts = Fac.BuildGeometry(Parts(G).Concat(Parts(GeoOps.Nts(inGeometry))).ToList())
        End Sub
        Public Sub AddGeometryCollection(ByVal newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            For i = 0 To newGeometries.GeometryCount - 1
                AddGeometry(newGeometries.Geometry(i))
            Next
        End Sub
        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return G.NumPoints
            End Get
        End Property
        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return Pt(G.Coordinates(index))
            End Get
        End Property
        ''' <summary>Adds a vertex at the end of the last path (a path starts once it has two).</summary>
        Public Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            ' The before and after arguments are ignored, so the vertex always goes at the end of
            ' the last path; in ArcObjects they insert it ahead of or after a given vertex index.
            Dim ps = Parts(G).ToList()
            If m_Pending.Count = 0 AndAlso ps.Count > 0 Then m_Pending.AddRange(ps.Last().Coordinates) : ps.RemoveAt(ps.Count - 1)
            m_Pending.Add(New NG.Coordinate(inPoint.X, inPoint.Y))
            If m_Pending.Count < 2 Then Return
            ps.Add(Fac.CreateLineString(m_Pending.ToArray()))
            m_Pending.Clear()
            Nts = Lines(ps)
        End Sub
    End Class

    Public Class Polyline
        Inherits Curve
        Implements IPolyline
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolyline
            End Get
        End Property
    End Class
    Public Class PolylineClass : Inherits Polyline : End Class

    Public Class Polygon
        Inherits Curve
        Implements IPolygon
        Public Sub New()
            G = Fac.CreatePolygon()
        End Sub
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryPolygon
            End Get
        End Property
        Protected Overrides ReadOnly Property Lineal As NG.Geometry
            Get
                Return G.Boundary
            End Get
        End Property
    End Class

    Public Class Multipoint
        Inherits GeometryBase
        Implements IPointCollection
        Private G As NG.Geometry = Fac.CreateMultiPoint()
        Friend Overrides Property Nts As NG.Geometry
            Get
                Return G
            End Get
            Set(ByVal v As NG.Geometry)
                G = Fac.CreateMultiPointFromCoords(v.Coordinates)
            End Set
        End Property
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryMultipoint
            End Get
        End Property
        Public ReadOnly Property PointCount As Integer Implements IPointCollection.PointCount
            Get
                Return G.NumPoints
            End Get
        End Property
        Public ReadOnly Property Point(ByVal index As Integer) As IPoint Implements IPointCollection.Point
            Get
                Return Pt(G.Coordinates(index))
            End Get
        End Property
        ''' <summary>
        ''' The before and after arguments are ignored and the point is always appended; in
        ''' ArcObjects they place it ahead of or after a given point index.
        ''' </summary>
        Public Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IPointCollection.AddPoint
            G = Fac.CreateMultiPointFromCoords(G.Coordinates.Concat({New NG.Coordinate(inPoint.X, inPoint.Y)}).ToArray())
        End Sub
        ''' <summary>False when two points coincide.</summary>
        Public Overrides ReadOnly Property IsSimple As Boolean
            Get
                Return G.Coordinates.Distinct().Count() = G.NumPoints
            End Get
        End Property
        ''' <summary>Removes the repeated points.</summary>
        Public Overrides Sub Simplify()
            G = Fac.CreateMultiPointFromCoords(G.Coordinates.Distinct().ToArray())
        End Sub
    End Class

    Public Class GeometryBag
        Inherits GeometryBase
        Implements IGeometryCollection
        Private ReadOnly m_Items As New List(Of IGeometry)
        Friend Overrides Property Nts As NG.Geometry
            Get
                Return Fac.CreateGeometryCollection(m_Items.Select(Function(g) GeoOps.Nts(g)).ToArray())
            End Get
            Set(ByVal v As NG.Geometry)
                m_Items.Clear()
                m_Items.AddRange(Parts(v).Select(Function(p) Wrap(p)))
            End Set
        End Property
        Public Overrides ReadOnly Property GeometryType As esriGeometryType
            Get
                Return esriGeometryType.esriGeometryBag
            End Get
        End Property
        Public ReadOnly Property GeometryCount As Integer Implements IGeometryCollection.GeometryCount
            Get
                Return m_Items.Count
            End Get
        End Property
        Public ReadOnly Property Geometry(ByVal index As Integer) As IGeometry Implements IGeometryCollection.Geometry
            Get
                Return m_Items(index)
            End Get
        End Property
        Public Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing) Implements IGeometryCollection.AddGeometry
            m_Items.Add(inGeometry)
        End Sub
        Public Sub AddGeometryCollection(ByVal newGeometries As IGeometryCollection) Implements IGeometryCollection.AddGeometryCollection
            For i = 0 To newGeometries.GeometryCount - 1
                m_Items.Add(newGeometries.Geometry(i))
            Next
        End Sub
    End Class

    ''' <summary>A spatial reference: the .prj text (Wkt, empty when unknown) and plain domain settings.</summary>
    Public Class SpatialReference
        Implements ISpatialReference
        Public Property Wkt As String = ""
        ''' <summary>
        ''' Does nothing in this stub; in ArcObjects, SetDomain sets the XY domain within which
        ''' coordinates can be stored.
        ''' </summary>
        Public Sub SetDomain(ByVal xMin As Double, ByVal xMax As Double, ByVal yMin As Double, ByVal yMax As Double) Implements ISpatialReference.SetDomain
        End Sub
        ''' <summary>
        ''' Also ignored here; in ArcObjects, this sets the false origin and the XY resolution units
        ''' of the spatial reference.
        ''' </summary>
        Public Sub SetFalseOriginAndUnits(ByVal falseX As Double, ByVal falseY As Double, ByVal xyUnits As Double) Implements ISpatialReference.SetFalseOriginAndUnits
        End Sub
    End Class
    Public Class UnknownCoordinateSystem : Inherits SpatialReference : End Class
End Namespace
