' Stand-in for the map program's object library: shapefile workspaces, feature classes, filters,
' selections and edit sessions (ESRI.ArcGIS.Geodatabase, DataSourcesFile), feature layers and
' feature snapping.
Namespace ESRI.ArcGIS.Geodatabase
    Public Class QueryFilter : End Class
    Public Class QueryFilterClass : Inherits QueryFilter : End Class
    Public Class SpatialFilter : End Class
    Public Class SpatialFilterClass : Inherits SpatialFilter : End Class
    Public Class Field : End Class
    Public Class Fields : End Class
    Public Class GeometryDef : End Class
End Namespace
Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactory : End Class
End Namespace
Namespace ESRI.ArcGIS.Carto
    Public Class FeatureLayer : End Class
    Public Class FeatureCache : End Class
End Namespace
Namespace ESRI.ArcGIS.Editor
    Public Class FeatureSnap : End Class
    Public Class FeatureSnapClass : Inherits FeatureSnap : End Class
End Namespace
