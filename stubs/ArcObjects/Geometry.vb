' Stand-in for the map program's object library: geometry classes (ESRI.ArcGIS.Geometry), doing
' the work through NetTopologySuite.
Namespace ESRI.ArcGIS.Geometry
    Public Class Point : End Class
    Public Class Polyline : End Class
    Public Class PolylineClass : Inherits Polyline : End Class
    Public Class Multipoint : End Class
    Public Class GeometryBag : End Class
    Public Class UnknownCoordinateSystem : End Class
End Namespace
