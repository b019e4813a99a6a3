' Stand-in for the map program's object library: rasters as ESRI ASCII grids, raster layers and
' identify, and the raster operators (DataSourcesRaster, GeoAnalyst, SpatialAnalyst).
Namespace ESRI.ArcGIS.Geodatabase
    Public Class FeatureClassDescriptor : End Class
End Namespace
Namespace ESRI.ArcGIS.DataSourcesRaster
    Public Class RasterWorkspaceFactory : End Class
End Namespace
Namespace ESRI.ArcGIS.Carto
    Public Class RasterLayer : End Class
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
