' Stand-in for the map program's object library: the data access interfaces
' (ESRI.ArcGIS.Geodatabase) as the extension calls them.
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase
    Public Enum esriFieldType
        esriFieldTypeSmallInteger = 0
        esriFieldTypeInteger = 1
        esriFieldTypeSingle = 2
        esriFieldTypeDouble = 3
        esriFieldTypeString = 4
        esriFieldTypeDate = 5
        esriFieldTypeOID = 6
        esriFieldTypeGeometry = 7
    End Enum
    Public Enum esriDatasetType
        esriDTFeatureClass = 5
        esriDTTable = 10
        esriDTRasterDataset = 12
    End Enum
    Public Enum esriFeatureType
        esriFTSimple = 1
        esriFTSimpleJunction = 7
        esriFTSimpleEdge = 8
        esriFTComplexJunction = 9
        esriFTComplexEdge = 10
        esriFTAnnotation = 11
    End Enum
    Public Enum esriSpatialRelEnum
        esriSpatialRelUndefined = 0
        esriSpatialRelIntersects = 1
        esriSpatialRelTouches = 4
        esriSpatialRelWithin = 7
    End Enum
    Public Enum esriSelectionType
        esriSelectionTypeIDSet = 1
        esriSelectionTypeSnapshot = 2
        esriSelectionTypeHybrid = 3
    End Enum
    Public Enum esriSelectionOption
        esriSelectionOptionNormal = 1
        esriSelectionOptionOnlyOne = 2
        esriSelectionOptionEmpty = 3
    End Enum
    Public Interface IField
        ReadOnly Property Name As String
        ReadOnly Property AliasName As String
        ReadOnly Property Type As esriFieldType
        ReadOnly Property GeometryDef As IGeometryDef
        ReadOnly Property Editable As Boolean
    End Interface
    Public Interface IFieldEdit
        WriteOnly Property Name As String
        WriteOnly Property AliasName As String
        WriteOnly Property Type As esriFieldType
        WriteOnly Property GeometryDef As IGeometryDef
    End Interface
    Public Interface IFields
        ReadOnly Property FieldCount As Integer
        ReadOnly Property Field(ByVal index As Integer) As IField
        Function FindField(ByVal name As String) As Integer
    End Interface
    Public Interface IFieldsEdit
        Sub AddField(ByVal field As IField)
    End Interface
    Public Interface IGeometryDef
        ReadOnly Property GeometryType As esriGeometryType
        ReadOnly Property SpatialReference As ISpatialReference
    End Interface
    Public Interface IGeometryDefEdit
        WriteOnly Property GeometryType As esriGeometryType
        WriteOnly Property GridCount As Integer
        WriteOnly Property GridSize(ByVal index As Integer) As Double
        WriteOnly Property AvgNumPoints As Integer
        WriteOnly Property HasM As Boolean
        WriteOnly Property HasZ As Boolean
        WriteOnly Property SpatialReference As ISpatialReference
    End Interface
    Public Interface IRow
        Property Value(ByVal index As Integer) As Object
        ReadOnly Property OID As Integer
        ReadOnly Property Fields As IFields
        Sub Store()
        Sub Delete()
    End Interface
    Public Interface IFeature
        Inherits IRow
        Property Shape As IGeometry
        ReadOnly Property ShapeCopy As IGeometry
        ReadOnly Property Extent As IEnvelope
    End Interface
    Public Interface ICursor
        Function NextRow() As IRow
    End Interface
    Public Interface IFeatureCursor
        Function NextFeature() As IFeature
    End Interface
    Public Interface IQueryFilter
        Property WhereClause As String
    End Interface
    Public Interface ISpatialFilter
        Inherits IQueryFilter
        Property Geometry As IGeometry
        Property SpatialRel As esriSpatialRelEnum
        Property GeometryField As String
    End Interface
    Public Interface IWorkspace
        ReadOnly Property PathName As String
        ReadOnly Property DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName
    End Interface
    Public Interface IDatasetName
        ReadOnly Property Name As String
    End Interface
    Public Interface IEnumDatasetName
        Function [Next]() As IDatasetName
    End Interface
    Public Interface IDataset
        ReadOnly Property Name As String
        ReadOnly Property Workspace As IWorkspace
        Sub Delete()
    End Interface
    Public Interface IGeoDataset
        ReadOnly Property SpatialReference As ISpatialReference
        ReadOnly Property Extent As IEnvelope
    End Interface
    Public Interface ISelectionSet
        ReadOnly Property Count As Integer
        Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor)
        Sub RemoveList(ByVal count As Integer, ByRef oidList As Integer)
        Sub Add(ByVal oid As Integer)
    End Interface
    Public Interface ITable
        ReadOnly Property Fields As IFields
        ReadOnly Property OIDFieldName As String
        Function FindField(ByVal name As String) As Integer
        Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor
    End Interface
    Public Interface IFeatureClass
        ReadOnly Property Fields As IFields
        ReadOnly Property ShapeType As esriGeometryType
        ReadOnly Property ShapeFieldName As String
        ReadOnly Property AliasName As String
        Function FindField(ByVal name As String) As Integer
        Sub AddField(ByVal field As IField)
        Sub DeleteField(ByVal field As IField)
        Function CreateFeature() As IFeature
        Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor
        Function [Select](ByVal filter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet
    End Interface
    Public Interface IFeatureWorkspace
        Function OpenFeatureClass(ByVal name As String) As IFeatureClass
        Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal clsid As esriSystem.UID, ByVal extClsid As esriSystem.UID, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass
    End Interface
    Public Interface IWorkspaceEdit
        ReadOnly Property IsBeingEdited As Boolean
        Sub StartEditing(ByVal withUndoRedo As Boolean)
        Sub StopEditing(ByVal saveEdits As Boolean)
        Sub StartEditOperation()
        Sub StopEditOperation()
        Sub UndoEditOperation()
    End Interface
    Public Interface IWorkspaceEdit2
        ReadOnly Property IsInEditOperation As Boolean
    End Interface
    Public Interface IWorkspaceFactory
        Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace
    End Interface
    ''' <summary>
    ''' This stub declares IRaster with no members, unlike ArcObjects, where IRaster has members for
    ''' raster access, so nothing can be called through it here.
    ''' </summary>
    Public Interface IRaster
    End Interface
    ''' <summary>
    ''' IRasterDataset is also empty in this stub, unlike the ArcObjects interface, which carries
    ''' members of its own.
    ''' </summary>
    Public Interface IRasterDataset
    End Interface
    ''' <summary>
    ''' IInvalidArea sits in ESRI.ArcGIS.Geodatabase in this stub, unlike ArcObjects, which defines
    ''' it in ESRI.ArcGIS.Carto.
    ''' </summary>
    Public Interface IInvalidArea
        Property Display As Display.IDisplay
        Sub Add(ByVal obj As Object)
        Sub Invalidate(ByVal screenCache As Short)
    End Interface
    ''' <summary>
    ''' IFeatureClassDescriptor sits in ESRI.ArcGIS.Geodatabase in this stub, unlike ArcObjects,
    ''' which defines it in ESRI.ArcGIS.GeoAnalyst.
    ''' </summary>
    Public Interface IFeatureClassDescriptor
        Sub Create(ByVal featureClass As IFeatureClass, ByVal queryFilter As IQueryFilter, ByVal fieldName As String)
    End Interface
End Namespace
