' Stand-in for the map program's object library: the geometry interfaces (ESRI.ArcGIS.Geometry)
' as the extension calls them.
Namespace ESRI.ArcGIS.Geometry
    Public Enum esriGeometryType
        esriGeometryNull = 0
        esriGeometryPoint = 1
        esriGeometryMultipoint = 2
        esriGeometryPolyline = 3
        esriGeometryPolygon = 4
        esriGeometryEnvelope = 5
        esriGeometryPath = 6
        esriGeometryBag = 17
        esriGeometryLine = 13
    End Enum
    Public Enum esriGeometryHitPartType
        esriGeometryPartNone = 0
        esriGeometryPartVertex = 1
        esriGeometryPartBoundary = 4
        esriGeometryPartMidpoint = 32
        esriGeometryPartEndpoint = 64
        esriGeometryPartCentroid = 128
    End Enum
    Public Enum esriSegmentExtension
        esriNoExtension = 0
        esriExtendTangentAtFrom = 1
        esriExtendTangentAtTo = 4
    End Enum
    Public Interface ISpatialReference
        Sub SetDomain(ByVal xMin As Double, ByVal xMax As Double, ByVal yMin As Double, ByVal yMax As Double)
        Sub SetFalseOriginAndUnits(ByVal falseX As Double, ByVal falseY As Double, ByVal xyUnits As Double)
    End Interface
    Public Interface IGeometry
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property Envelope As IEnvelope
        ReadOnly Property IsEmpty As Boolean
        Property SpatialReference As ISpatialReference
    End Interface
    Public Interface IPoint
        Inherits IGeometry
        Property X As Double
        Property Y As Double
        Function Compare(ByVal otherPoint As IPoint) As Integer
        Sub PutCoords(ByVal x As Double, ByVal y As Double)
    End Interface
    Public Interface IEnvelope
        Inherits IGeometry
        Property XMin As Double
        Property YMin As Double
        Property XMax As Double
        Property YMax As Double
        ReadOnly Property Width As Double
        ReadOnly Property Height As Double
        Sub Expand(ByVal dx As Double, ByVal dy As Double, ByVal asRatio As Boolean)
        Sub PutCoords(ByVal xMin As Double, ByVal yMin As Double, ByVal xMax As Double, ByVal yMax As Double)
    End Interface
    Public Interface ICurve
        Inherits IGeometry
        ReadOnly Property FromPoint As IPoint
        ReadOnly Property ToPoint As IPoint
        ReadOnly Property Length As Double
        Sub ReverseOrientation()
        Sub QueryPointAndDistance(ByVal extension As esriSegmentExtension, ByVal inPoint As IPoint, ByVal asRatio As Boolean, ByVal outPoint As IPoint, ByRef distanceAlongCurve As Double, ByRef distanceFromCurve As Double, ByRef bRightSide As Boolean)
        Sub GetSubcurve(ByVal fromDistance As Double, ByVal toDistance As Double, ByVal asRatio As Boolean, ByRef outSubcurve As ICurve)
    End Interface
    ''' <summary>
    ''' In ArcObjects, IPolyline and IPolygon inherit ICurve through IPolycurve, which is absent
    ''' here.
    ''' </summary>
    Public Interface IPolyline
        Inherits ICurve
    End Interface
    Public Interface IPolygon
        Inherits ICurve
    End Interface
    Public Interface IGeometryCollection
        ReadOnly Property GeometryCount As Integer
        ReadOnly Property Geometry(ByVal index As Integer) As IGeometry
        Sub AddGeometry(ByVal inGeometry As IGeometry, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
        Sub AddGeometryCollection(ByVal newGeometries As IGeometryCollection)
    End Interface
    Public Interface IPointCollection
        ReadOnly Property PointCount As Integer
        ReadOnly Property Point(ByVal index As Integer) As IPoint
        Sub AddPoint(ByVal inPoint As IPoint, Optional ByRef before As Object = Nothing, Optional ByRef after As Object = Nothing)
    End Interface
    ''' <summary>
    ''' Only these members are kept; the ArcObjects interface also has operations such as Intersect,
    ''' Difference and Clip.
    ''' </summary>
    Public Interface ITopologicalOperator
        ReadOnly Property IsSimple As Boolean
        Sub Simplify()
        Function Buffer(ByVal distance As Double) As IGeometry
        Function Union(ByVal other As IGeometry) As IGeometry
        Sub ConstructUnion(ByVal geometries As Object)
        Sub Cut(ByVal cutter As IPolyline, ByRef leftGeom As IGeometry, ByRef rightGeom As IGeometry)
    End Interface
    ''' <summary>
    ''' Only Within and Equals are declared; the ArcObjects interface also has relations such as
    ''' Contains, Touches and Overlaps.
    ''' </summary>
    Public Interface IRelationalOperator
        Function Within(ByVal other As IGeometry) As Boolean
        Function Equals(ByVal other As IGeometry) As Boolean
    End Interface
End Namespace
