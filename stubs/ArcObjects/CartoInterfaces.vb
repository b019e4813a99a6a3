' Stand-in for the map program's object library: the map, layer, display, editor, raster and
' catalog interfaces (Carto, Display, Editor, DataSourcesRaster, GeoAnalyst, Catalog, CatalogUI)
' as the extension calls them.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.Carto
    Public Enum esriViewDrawPhase
        esriViewNone = 0
        esriViewBackground = 1
        esriViewGeography = 2
        esriViewGeoSelection = 4
        esriViewGraphics = 8
        esriViewGraphicSelection = 16
        esriViewForeground = 32
    End Enum
    Public Enum esriSelectionResultEnum
        esriSelectionResultNew = 0
        esriSelectionResultAdd = 1
        esriSelectionResultSubtract = 2
        esriSelectionResultAnd = 3
        esriSelectionResultXOR = 4
    End Enum
    Public Interface ILayer
        Property Name As String
        Property Visible As Boolean
    End Interface
    ''' <summary>
    ''' Declares no members here, unlike the ArcObjects IDataLayer, which among other things gives
    ''' the layer's data source name.
    ''' </summary>
    Public Interface IDataLayer
    End Interface
    Public Interface IFeatureLayer
        Inherits ILayer
        Property FeatureClass As IFeatureClass
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
    End Interface
    ''' <summary>
    ''' No members here; the ArcObjects IFeatureRenderer declares the calls that draw a layer's
    ''' features, such as Draw.
    ''' </summary>
    Public Interface IFeatureRenderer
    End Interface
    Public Interface ISimpleRenderer
        Property Symbol As Display.ISymbol
    End Interface
    Public Interface IGeoFeatureLayer
        Property Renderer As IFeatureRenderer
    End Interface
    Public Interface IFeatureSelection
        ReadOnly Property SelectionSet As ISelectionSet
        Sub SelectFeatures(ByVal filter As IQueryFilter, ByVal method As esriSelectionResultEnum, ByVal justOne As Boolean)
        Sub Add(ByVal feature As IFeature)
        Sub Clear()
        Sub SelectionChanged()
    End Interface
    Public Interface IRasterLayer
        Inherits ILayer
        ReadOnly Property Raster As IRaster
        Sub CreateFromRaster(ByVal raster As IRaster)
        Sub CreateFromFilePath(ByVal path As String)
    End Interface
    Public Interface IMap
        ReadOnly Property LayerCount As Integer
        ReadOnly Property Layer(ByVal index As Integer) As ILayer
        Property MapUnits As esriSystem.esriUnits
        Sub AddLayer(ByVal layer As ILayer)
        Sub DeleteLayer(ByVal layer As ILayer)
        Sub MoveLayer(ByVal layer As ILayer, ByVal toIndex As Integer)
    End Interface
    Public Interface IActiveView
        ReadOnly Property ScreenDisplay As Display.IScreenDisplay
        Sub Refresh()
        Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As IEnvelope)
    End Interface
    Public Interface IIdentify
        Function Identify(ByVal geom As IGeometry) As esriSystem.IArray
    End Interface
    Public Interface IRasterIdentifyObj
        ReadOnly Property Name As String
    End Interface
    Public Interface IFeatureCache
        Sub Initialize(ByVal point As IPoint, ByVal searchRadius As Double)
        Sub AddFeatures(ByVal featureClass As IFeatureClass)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Display
    Public Enum esriScreenCache
        esriAllScreenCaches = -2
        esriNoScreenCache = -1
    End Enum
    Public Enum esriRasterOpCode
        esriROPBlack = 1
        esriROPNot = 6
        esriROPNotXOrPen = 10
        esriROPCopyPen = 13
    End Enum
    Public Enum esriSimpleMarkerStyle
        esriSMSCircle = 0
        esriSMSSquare = 1
        esriSMSCross = 2
        esriSMSX = 3
        esriSMSDiamond = 4
    End Enum
    Public Interface IColor
        Property RGB As Integer
    End Interface
    Public Interface IRgbColor
        Inherits IColor
    End Interface
    Public Interface IDisplayTransformation
        Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint
        Sub FromMapPoint(ByVal mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer)
    End Interface
    Public Interface IDisplay
        ReadOnly Property hDC As Integer
        ReadOnly Property DisplayTransformation As IDisplayTransformation
        Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short)
        Sub FinishDrawing()
    End Interface
    Public Interface IScreenDisplay
        Inherits IDisplay
    End Interface
    Public Interface ISymbol
        Property ROP2 As esriRasterOpCode
        Sub SetupDC(ByVal hDC As Integer, ByVal transformation As IDisplayTransformation)
        Sub ResetDC()
        Sub Draw(ByVal geometry As IGeometry)
    End Interface
    Public Interface IMarkerSymbol
        Property Color As IColor
        Property Size As Double
    End Interface
    Public Interface ISimpleMarkerSymbol
        Inherits IMarkerSymbol
    End Interface
    Public Interface IArrowMarkerSymbol
        Inherits IMarkerSymbol
        Property Length As Double
        Property Width As Double
    End Interface
    Public Interface ILineSymbol
        Property Color As IColor
        Property Width As Double
    End Interface
    Public Interface ILineProperties
        Property LineDecoration As ILineDecoration
    End Interface
    Public Interface ILineDecoration
        Sub AddElement(ByVal element As ILineDecorationElement)
    End Interface
    Public Interface ILineDecorationElement
    End Interface
    Public Interface ISimpleLineDecorationElement
        Inherits ILineDecorationElement
        Property MarkerSymbol As IMarkerSymbol
        Sub AddPosition(ByVal position As Double)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Editor
    Public Enum esriEditState
        esriStateNotEditing = 0
        esriStateEditing = 1
        esriStateEditingUnfocused = 2
    End Enum
    Public Enum esriSnapToleranceUnits
        esriSnapTolerancePixels = 0
        esriSnapToleranceMapUnits = 1
    End Enum
    Public Interface IEditor
        ReadOnly Property EditState As esriEditState
        Sub StartEditing(ByVal workspace As IWorkspace)
        Sub StopEditing(ByVal saveChanges As Boolean)
        Sub StartOperation()
        Sub StopOperation(ByVal menuText As String)
    End Interface
    Public Interface ISnapAgent
        Function Snap(ByVal geom As IGeometry, ByVal point As IPoint, ByVal tolerance As Double) As Boolean
    End Interface
    Public Interface IFeatureSnapAgent
        Inherits ISnapAgent
        Property FeatureClass As IFeatureClass
        Property HitType As esriGeometryHitPartType
    End Interface
    Public Interface ISnapEnvironment
        Property SnapTolerance As Double
        Property SnapToleranceUnits As esriSnapToleranceUnits
        Sub AddSnapAgent(ByVal snapAgent As ISnapAgent)
        Sub ClearSnapAgents()
    End Interface
End Namespace

Namespace ESRI.ArcGIS.DataSourcesRaster
    Public Interface IRasterProps
        ReadOnly Property Extent As IEnvelope
        ReadOnly Property MeanCellSize As IPoint
        ReadOnly Property SpatialReference As ISpatialReference
        ReadOnly Property Width As Integer
        ReadOnly Property Height As Integer
    End Interface
    Public Interface IRasterWorkspace
        Function OpenRasterDataset(ByVal name As String) As IRasterDataset
    End Interface
End Namespace
Namespace ESRI.ArcGIS.DataSourcesFile
End Namespace
Namespace ESRI.ArcGIS.DataSourcesGDB
End Namespace

Namespace ESRI.ArcGIS.GeoAnalyst
    Public Enum esriRasterEnvSettingEnum
        esriRasterEnvMinOf = 1
        esriRasterEnvMaxOf = 2
        esriRasterEnvValue = 3
    End Enum
    Public Enum esriGeoAnalysisSlopeEnum
        esriGeoAnalysisSlopeDegrees = 1
        esriGeoAnalysisSlopePercentrise = 2
    End Enum
    Public Enum esriGeoAnalysisStatisticsEnum
        esriGeoAnalysisStatsMean = 1
        esriGeoAnalysisStatsMajority = 2
        esriGeoAnalysisStatsMaximum = 3
        esriGeoAnalysisStatsMinimum = 5
        esriGeoAnalysisStatsSum = 9
    End Enum
    Public Enum esriGeoAnalysisUnitsEnum
        esriGeoAnalysisUnitsCells = 1
        esriGeoAnalysisUnitsMap = 2
    End Enum
    Public Interface IRasterAnalysisEnvironment
        Property Mask As IGeoDataset
        Property OutSpatialReference As ISpatialReference
        Property OutWorkspace As IWorkspace
        Property DefaultOutputRasterPrefix As String
        Property DefaultOutputVectorPrefix As String
        Property VerifyType As Integer
        Sub GetCellSize(ByRef envType As esriRasterEnvSettingEnum, ByRef cellSize As Object)
        Sub SetCellSize(ByVal envType As esriRasterEnvSettingEnum, Optional ByRef cellSizeProvider As Object = Nothing)
        Sub GetExtent(ByRef envType As esriRasterEnvSettingEnum, ByRef extent As Object)
        Sub SetExtent(ByVal envType As esriRasterEnvSettingEnum, Optional ByRef extentProvider As Object = Nothing, Optional ByRef snapRaster As Object = Nothing)
    End Interface
    Public Interface IRasterNeighborhood
        Sub SetCircle(ByVal radius As Double, ByVal unitsType As esriGeoAnalysisUnitsEnum)
    End Interface
    Public Interface ISurfaceOp
        Function Slope(ByVal geoDataset As IGeoDataset, ByVal slopeType As esriGeoAnalysisSlopeEnum, Optional ByRef zFactor As Object = Nothing) As IGeoDataset
    End Interface
    Public Interface IHydrologyOp
        Function Fill(ByVal surfaceRaster As IGeoDataset, Optional ByRef zLimit As Object = Nothing) As IGeoDataset
    End Interface
    Public Interface INeighborhoodOp
        Function FocalStatistics(ByVal geoDataset As IGeoDataset, ByVal statisticsType As esriGeoAnalysisStatisticsEnum, ByVal neighborhood As IRasterNeighborhood, ByVal ignoreNoData As Boolean) As IGeoDataset
    End Interface
    Public Interface IZonalOp
        Function ZonalStatisticsAsTable(ByVal zoneDataset As IGeoDataset, ByVal valueRaster As IGeoDataset, ByVal processNoData As Boolean) As ITable
    End Interface
    Public Interface IRasterModel
        Property Script As String
        Sub BindRaster(ByVal raster As IRaster, ByVal symbol As String)
        Function BoundRaster(ByVal symbol As String) As IRaster
        Sub UnbindSymbol(ByVal symbol As String)
        Sub Execute()
    End Interface
End Namespace
Namespace ESRI.ArcGIS.SpatialAnalyst
End Namespace

Namespace ESRI.ArcGIS.Catalog
    Public Interface IGxObject
        ReadOnly Property Name As String
        ReadOnly Property FullName As String
    End Interface
    Public Interface IGxDataset
        ReadOnly Property Dataset As IDataset
    End Interface
    Public Interface IEnumGxObject
        Function [Next]() As IGxObject
    End Interface
    ''' <summary>
    ''' No members here; in ArcObjects a filter decides through its members which catalog objects a
    ''' dialog shows and lets the user choose.
    ''' </summary>
    Public Interface IGxObjectFilter
    End Interface
End Namespace
Namespace ESRI.ArcGIS.CatalogUI
    Public Interface IGxDialog
        Property Title As String
        Property ObjectFilter As Catalog.IGxObjectFilter
        Function DoModalOpen(ByVal parentWindow As Integer, ByRef selection As Catalog.IEnumGxObject) As Boolean
    End Interface
End Namespace
