' Declares the contract for a sediment model built on ArcGIS road feature classes, raster layers
' and points. Callers supply road and elevation data, then ask for numeric results per road
' segment or per point.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Friend Module Sediment
    Public Interface ISedimentModel
        'performance and exit operations
        Sub StopSession()

        'prepare model inputs
        Function RunRasterAnalysis(ByRef pRoadClass As IFeatureClass, ByRef pElevationModel As IRasterLayer) As Boolean

        'utilization of model
        Function GetSedimentProduction(ByRef pRoadSegment As IFeature) As Double
        ''' <summary>
        ''' Queries by map location rather than by road feature. Parameters here are ByRef, so an
        ''' implementation may replace the caller's reference.
        ''' </summary>
        Function GetDeliveryPotential(ByRef pQueryPoint As IPoint) As Double

        Property DistanceToStream() As ESRI.ArcGIS.Carto.IRasterLayer
        Property MaxDeliveryDistance() As Short
        ''' <summary>
        ''' These defaults are write-only: callers can set them but cannot read them back through
        ''' this interface, unlike the two properties above.
        ''' </summary>
        WriteOnly Property DefaultRoadAge() As Short
        WriteOnly Property DefaultRoadGrade() As Short
        WriteOnly Property DefaultRoadSurface() As String
        WriteOnly Property DefaultRoadTraffic() As String
        WriteOnly Property DefaultRoadWidth() As Short
        WriteOnly Property DefaultSlopeCover() As Short

    End Interface

End Module
