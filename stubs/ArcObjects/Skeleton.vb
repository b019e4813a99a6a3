Namespace ESRI.ArcGIS.esriSystem
    Public Class CancelTracker : End Class
End Namespace
Namespace ESRI.ArcGIS.Framework
    Public Class ProgressDialogFactory : End Class
    Public Class MouseCursor : End Class
    Public Class MouseCursorClass : Inherits MouseCursor : End Class
End Namespace
Namespace ESRI.ArcGIS.Geometry
    Public Class Point : End Class
    Public Class Polyline : End Class
    Public Class PolylineClass : Inherits Polyline : End Class
    Public Class Multipoint : End Class
    Public Class GeometryBag : End Class
    Public Class UnknownCoordinateSystem : End Class
End Namespace
Namespace ESRI.ArcGIS.Geodatabase
    Public Class QueryFilter : End Class
    Public Class QueryFilterClass : Inherits QueryFilter : End Class
    Public Class SpatialFilter : End Class
    Public Class SpatialFilterClass : Inherits SpatialFilter : End Class
    Public Class Field : End Class
    Public Class Fields : End Class
    Public Class GeometryDef : End Class
    Public Class FeatureClassDescriptor : End Class
End Namespace
Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactory : End Class
End Namespace
Namespace ESRI.ArcGIS.DataSourcesRaster
    Public Class RasterWorkspaceFactory : End Class
End Namespace
Namespace ESRI.ArcGIS.Carto
    Public Class Map
        Public Event ItemDeleted(ByVal Item As Object)
    End Class
    Public Class RasterLayer : End Class
    Public Class InvalidArea : End Class
    Public Class FeatureCache : End Class
End Namespace
Namespace ESRI.ArcGIS.Display
    Public Class SimpleMarkerSymbol : End Class
    Public Class RgbColor : End Class
    Public Class CartographicLineSymbol : End Class
    Public Class ArrowMarkerSymbol : End Class
    Public Class LineDecoration : End Class
    Public Class SimpleLineDecorationElement : End Class
End Namespace
Namespace ESRI.ArcGIS.Editor
    Public Class FeatureSnap : End Class
    Public Class FeatureSnapClass : Inherits FeatureSnap : End Class
End Namespace
Namespace ESRI.ArcGIS.GeoAnalyst
    Public Class RasterNeighborhood : End Class
End Namespace
Namespace ESRI.ArcGIS.SpatialAnalyst
    Public Class RasterSurfaceOp : End Class
    Public Class RasterHydrologyOp : End Class
    Public Class RasterNeighborhoodOp : End Class
    Public Class RasterZonalOp : End Class
    Public Class RasterModelClass : End Class
End Namespace
Namespace ESRI.ArcGIS.SpatialAnalystUI
    Public Class RasterSettings : End Class
End Namespace
Namespace ESRI.ArcGIS.Catalog
    Public Class GxFilterRasterDatasets : End Class
    Public Class GxFilterFeatureClasses : End Class
End Namespace
Namespace ESRI.ArcGIS.CatalogUI
    Public Class GxDialog : End Class
End Namespace
Namespace ESRI.ArcGIS.Utility.CATIDs
End Namespace
