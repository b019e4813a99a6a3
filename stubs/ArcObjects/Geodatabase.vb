' Stand-in for the map program's object library: shapefile workspaces, feature classes, filters,
' selections and edit sessions (ESRI.ArcGIS.Geodatabase, DataSourcesFile), feature layers and
' feature snapping.
Imports System.IO
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports NG = NetTopologySuite.Geometries
Imports NetTopologySuite.IO.Esri
Imports NetTopologySuite.IO.Esri.Dbf.Fields
Imports NetTopologySuite.IO.Esri.Shapefiles.Writers
Imports FieldT = ESRI.ArcGIS.Geodatabase.Field
Imports FieldsT = ESRI.ArcGIS.Geodatabase.Fields
Imports ShpType = NetTopologySuite.IO.Esri.ShapeType

Namespace ESRI.ArcGIS.Geodatabase
    Public Class QueryFilter
        Implements IQueryFilter
        Public Property WhereClause As String Implements IQueryFilter.WhereClause
    End Class
    Public Class QueryFilterClass : Inherits QueryFilter : End Class
    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter
        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
        Public Property SpatialRel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects Implements ISpatialFilter.SpatialRel
        Public Property GeometryField As String = "Shape" Implements ISpatialFilter.GeometryField
    End Class
    Public Class SpatialFilterClass : Inherits SpatialFilter : End Class

    Public Class Field
        Implements IField, IFieldEdit
        Private m_Alias As String
        Friend Length As Integer
        Public Property Name As String Implements IField.Name, IFieldEdit.Name
        Public Property Type As esriFieldType Implements IField.Type, IFieldEdit.Type
        Public Property GeometryDef As IGeometryDef Implements IField.GeometryDef, IFieldEdit.GeometryDef
        Public Property AliasName As String Implements IField.AliasName, IFieldEdit.AliasName
            Get
                Return If(m_Alias, Name)
            End Get
            Set(ByVal value As String)
                m_Alias = value
            End Set
        End Property
        Public ReadOnly Property Editable As Boolean Implements IField.Editable
            Get
                Return Type <> esriFieldType.esriFieldTypeOID
            End Get
        End Property
        Friend Function Copy() As FieldT
            Return DirectCast(MemberwiseClone(), FieldT)
        End Function
        ''' <summary>The value a row holds before one is set (a shapefile reads 0 or blank).</summary>
        Friend Function Convert(ByVal v As Object) As Object
            If v Is Nothing OrElse IsDBNull(v) Then v = If(Type = esriFieldType.esriFieldTypeString, "", If(Type = esriFieldType.esriFieldTypeDate, Nothing, CObj(0)))
            Select Case Type
                Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger, esriFieldType.esriFieldTypeOID : Return CInt(v)
                Case esriFieldType.esriFieldTypeDouble, esriFieldType.esriFieldTypeSingle : Return CDbl(v)
                Case esriFieldType.esriFieldTypeString : Return CStr(v)
            End Select
            Return v
        End Function
    End Class

    Public Class Fields
        Implements IFields, IFieldsEdit
        Friend ReadOnly Items As New List(Of FieldT)
        Public ReadOnly Property FieldCount As Integer Implements IFields.FieldCount
            Get
                Return Items.Count
            End Get
        End Property
        Public ReadOnly Property Field(ByVal index As Integer) As IField Implements IFields.Field
            Get
                Return Items(index)
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements IFields.FindField
            Return Items.FindIndex(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Sub AddField(ByVal field As IField) Implements IFieldsEdit.AddField
            Items.Add(field)
        End Sub
    End Class

    Public Class GeometryDef
        Implements IGeometryDef, IGeometryDefEdit
        Public Property GeometryType As esriGeometryType Implements IGeometryDef.GeometryType, IGeometryDefEdit.GeometryType
        Public Property SpatialReference As ISpatialReference Implements IGeometryDef.SpatialReference, IGeometryDefEdit.SpatialReference
        Public Property GridCount As Integer Implements IGeometryDefEdit.GridCount
        ''' <summary>
        ''' The value is dropped here, while ArcObjects keeps the spatial index grid size for the
        ''' given grid index.
        ''' </summary>
        Public WriteOnly Property GridSize(ByVal index As Integer) As Double Implements IGeometryDefEdit.GridSize
            Set(ByVal value As Double)
            End Set
        End Property
        Public Property AvgNumPoints As Integer Implements IGeometryDefEdit.AvgNumPoints
        Public Property HasM As Boolean Implements IGeometryDefEdit.HasM
        Public Property HasZ As Boolean Implements IGeometryDefEdit.HasZ
    End Class

    ''' <summary>A shapefile held in memory: rows are value arrays (0 the OID, 1 the NetTopologySuite shape, then the dbf fields).</summary>
    Public Class ShapefileFeatureClass
        Implements IFeatureClass, ITable, IDataset, IGeoDataset
        Friend ReadOnly Ws As DataSourcesFile.ShapefileWorkspace
        Private ReadOnly m_Name As String
        Private m_Prj As String
        Private m_Type As esriGeometryType
        Private ReadOnly m_Fields As New FieldsT
        Private m_Rows As New SortedDictionary(Of Integer, Object())
        Private m_NextOid As Integer

        Private Shared Function NewField(ByVal name As String, ByVal type As esriFieldType) As FieldT
            Return New FieldT With {.Name = name, .Type = type}
        End Function
        Friend Sub New(ByVal ws As DataSourcesFile.ShapefileWorkspace, ByVal name As String, ByVal type As esriGeometryType, ByVal prj As String, ByVal fields As IEnumerable(Of FieldT))
            Me.Ws = ws : m_Name = name : m_Type = type : m_Prj = prj
            m_Fields.Items.Add(NewField("FID", esriFieldType.esriFieldTypeOID))
            m_Fields.Items.Add(New FieldT With {.Name = "Shape", .Type = esriFieldType.esriFieldTypeGeometry,
                               .GeometryDef = New GeometryDef With {.GeometryType = type, .SpatialReference = SpatialReference}})
            m_Fields.Items.AddRange(fields)
            If m_Fields.Items.Count = 2 Then m_Fields.Items.Add(NewField("Id", esriFieldType.esriFieldTypeInteger))
        End Sub
        Private Function PathOf(ByVal ext As String) As String
            Return Path.Combine(Ws.PathName, m_Name & ext)
        End Function

        Friend Shared Function Load(ByVal ws As DataSourcesFile.ShapefileWorkspace, ByVal name As String) As ShapefileFeatureClass
            Dim c As ShapefileFeatureClass
            Using rd = Shapefile.OpenRead(Path.Combine(ws.PathName, name & ".shp"))
                Dim t = rd.ShapeType.ToString().Replace("ZM", "").Replace("M", "")
                Dim gt = If(t = "Point", esriGeometryType.esriGeometryPoint, If(t = "PolyLine", esriGeometryType.esriGeometryPolyline,
                         If(t = "Polygon", esriGeometryType.esriGeometryPolygon, esriGeometryType.esriGeometryMultipoint)))
                c = New ShapefileFeatureClass(ws, name, gt, rd.Projection, rd.Fields.Select(Function(f) New FieldT With {.Name = f.Name, .Length = f.Length,
                    .Type = If(TypeOf f Is DbfNumericInt32Field OrElse TypeOf f Is DbfNumericInt64Field, esriFieldType.esriFieldTypeInteger,
                            If(TypeOf f Is DbfCharacterField OrElse TypeOf f Is DbfLogicalField, esriFieldType.esriFieldTypeString,
                            If(TypeOf f Is DbfDateField, esriFieldType.esriFieldTypeDate, esriFieldType.esriFieldTypeDouble)))}).ToList())
                Dim deleted As Boolean
                While rd.Read(deleted)
                    If deleted Then Continue While
                    Dim r = New Object() {c.m_NextOid, rd.Geometry}.Concat(rd.Fields.Select(Function(f, i) c.m_Fields.Items(i + 2).Convert(f.Value))).ToArray()
                    c.m_Rows.Add(c.m_NextOid, r)
                    c.m_NextOid += 1
                End While
            End Using
            Return c
        End Function

        ''' <summary>Writes the .shp, .shx and .dbf (and the .prj) from the rows.</summary>
        Friend Sub Save()
            Dim dbf = m_Fields.Items.Skip(2).Select(Function(f) As DbfField
                                                         Select Case f.Type
                                                             Case esriFieldType.esriFieldTypeInteger, esriFieldType.esriFieldTypeSmallInteger : Return New DbfNumericInt32Field(f.Name)
                                                             Case esriFieldType.esriFieldTypeString : Return New DbfCharacterField(f.Name, If(f.Length > 0, f.Length, 80))
                                                             Case esriFieldType.esriFieldTypeDate : Return New DbfDateField(f.Name)
                                                         End Select
                                                         Return New DbfNumericDoubleField(f.Name)
                                                     End Function).ToArray()
            Dim st = If(m_Type = esriGeometryType.esriGeometryPoint, ShpType.Point, If(m_Type = esriGeometryType.esriGeometryPolyline, ShpType.PolyLine,
                     If(m_Type = esriGeometryType.esriGeometryPolygon, ShpType.Polygon, ShpType.MultiPoint)))
            Using w = Shapefile.OpenWrite(PathOf(".shp"), New ShapefileWriterOptions(st, dbf) With {.Projection = m_Prj})
                For Each r In m_Rows.Values
                    w.Geometry = If(r(1), GeoOps.Nts(Wrap(Nothing, m_Type)))
                    For i = 0 To dbf.Length - 1
                        dbf(i).Value = r(i + 2)
                    Next
                    w.Write()
                Next
            End Using
        End Sub

        ''' <summary>After a session is saved the OIDs run 0 to n-1, as the written shapefile numbers them.</summary>
        Friend Sub Renumber()
            Dim rows As New SortedDictionary(Of Integer, Object())
            For Each r In m_Rows.Values
                Dim copy = CType(r.Clone(), Object())
                copy(0) = rows.Count
                rows.Add(rows.Count, copy)
            Next
            m_Rows = rows : m_NextOid = rows.Count
        End Sub
        Friend Function State() As Object
            Return New Object() {m_Fields.Items.ToList(), New SortedDictionary(Of Integer, Object())(m_Rows), m_NextOid}
        End Function
        Friend Sub Restore(ByVal s As Object)
            m_Fields.Items.Clear() : m_Fields.Items.AddRange(s(0))
            m_Rows = s(1) : m_NextOid = s(2)
        End Sub
        Private Sub Change(ByVal action As Action)
            Ws.BeforeChange(Me)
            action()
            Ws.AfterChange(Me)
        End Sub
        Friend Sub PutRow(ByVal r As Object())
            Change(Sub() m_Rows(r(0)) = r)
        End Sub
        Friend Sub DeleteRow(ByVal oid As Integer)
            If m_Rows.ContainsKey(oid) Then Change(Sub() m_Rows.Remove(oid))
        End Sub
        Friend Function NewRow() As Object()
            Return m_Fields.Items.Select(Function(f, i) If(i < 2, Nothing, f.Convert(Nothing))).ToArray()
        End Function

        ''' <summary>The rows the filter passes (a where clause of the one form FIELD = integer, a spatial relation), in OID order.</summary>
        Friend Function Query(ByVal filter As IQueryFilter, Optional ByVal oids As ICollection(Of Integer) = Nothing) As List(Of Object())
            Dim rows = m_Rows.Values.Where(Function(r) oids Is Nothing OrElse oids.Contains(r(0)))
            Dim w = If(filter Is Nothing, Nothing, filter.WhereClause)
            If Not String.IsNullOrWhiteSpace(w) Then
                Dim m = Text.RegularExpressions.Regex.Match(w, "^\s*(\w+)\s*=\s*(-?\d+)\s*$")
                Dim i = If(m.Success, FindField(m.Groups(1).Value), -1)
                ' Any other where clause throws here, including clauses ArcObjects would evaluate
                ' as SQL, such as text comparisons or AND and OR.
                If i < 0 Then Throw New ArgumentException("Unsupported where clause: " & w)
                Dim v = CDbl(m.Groups(2).Value)
                rows = rows.Where(Function(r) CDbl(r(i)) = v)
            End If
            Dim sf = TryCast(filter, ISpatialFilter)
            If sf IsNot Nothing AndAlso sf.Geometry IsNot Nothing Then
                Dim g = GeoOps.Nts(sf.Geometry)
                rows = rows.Where(Function(r) Relate(g, r(1), sf.SpatialRel))
            End If
            Return rows.ToList()
        End Function
        Friend Function Cursor(ByVal filter As IQueryFilter, Optional ByVal oids As ICollection(Of Integer) = Nothing) As FeatureCursor
            Return New FeatureCursor(Query(filter, oids).Select(Function(r) New ShapefileFeature(Me, r)))
        End Function

        Public ReadOnly Property Fields As IFields Implements IFeatureClass.Fields, ITable.Fields
            Get
                Return m_Fields
            End Get
        End Property
        Public Function FindField(ByVal name As String) As Integer Implements IFeatureClass.FindField, ITable.FindField
            Return m_Fields.FindField(name)
        End Function
        Public ReadOnly Property ShapeType As esriGeometryType Implements IFeatureClass.ShapeType
            Get
                Return m_Type
            End Get
        End Property
        Public ReadOnly Property ShapeFieldName As String Implements IFeatureClass.ShapeFieldName
            Get
                Return "Shape"
            End Get
        End Property
        Public ReadOnly Property OIDFieldName As String Implements ITable.OIDFieldName
            Get
                Return "FID"
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property AliasName As String Implements IFeatureClass.AliasName
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Ws
            End Get
        End Property
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return If(String.IsNullOrEmpty(m_Prj), New UnknownCoordinateSystem, New SpatialReference With {.Wkt = m_Prj})
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Dim e As New NG.Envelope
                For Each r In m_Rows.Values
                    If r(1) IsNot Nothing Then e.ExpandToInclude(CType(r(1), NG.Geometry).EnvelopeInternal)
                Next
                Return Env(e)
            End Get
        End Property
        ''' <summary>Adds a copy of the field; every row reads the unset value in it.</summary>
        Public Sub AddField(ByVal field As IField) Implements IFeatureClass.AddField
            If FindField(field.Name) >= 0 Then Throw New ArgumentException("Field already exists: " & field.Name)
            Dim f = DirectCast(field, FieldT).Copy()
            Change(Sub()
                       m_Fields.Items.Add(f)
                       For Each k In m_Rows.Keys.ToList()
                           m_Rows(k) = m_Rows(k).Concat({f.Convert(Nothing)}).ToArray()
                       Next
                   End Sub)
        End Sub
        Public Sub DeleteField(ByVal field As IField) Implements IFeatureClass.DeleteField
            Dim i = FindField(field.Name)
            If i < 2 Then Throw New ArgumentException("Cannot delete field " & field.Name)
            Change(Sub()
                       m_Fields.Items.RemoveAt(i)
                       For Each k In m_Rows.Keys.ToList()
                           m_Rows(k) = m_Rows(k).Where(Function(v, j) j <> i).ToArray()
                       Next
                   End Sub)
        End Sub
        Public Function CreateFeature() As IFeature Implements IFeatureClass.CreateFeature
            Dim r = NewRow()
            r(0) = m_NextOid
            Change(Sub()
                       m_Rows(m_NextOid) = r
                       m_NextOid += 1
                   End Sub)
            Return New ShapefileFeature(Me, r)
        End Function
        ''' <summary>
        ''' The recycling flag is ignored, so each NextFeature gives a new feature object with its
        ''' own copy of the row. With recycling True, ArcObjects hands back the same object,
        ''' refilled on each call.
        ''' </summary>
        Public Function Search(ByVal filter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureClass.Search
            Return Cursor(filter)
        End Function
        Private Function SearchRows(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As ICursor Implements ITable.Search
            Return Cursor(queryFilter)
        End Function
        ''' <summary>
        ''' selType and selectionContainer are ignored, so the result is a set of OIDs over this
        ''' class. ArcObjects builds an IDSet, snapshot or hybrid selection as selType asks.
        ''' </summary>
        Public Function [Select](ByVal filter As IQueryFilter, ByVal selType As esriSelectionType, ByVal selOption As esriSelectionOption, ByVal selectionContainer As IWorkspace) As ISelectionSet Implements IFeatureClass.Select
            Dim s As New SelectionSet(Me)
            If selOption <> esriSelectionOption.esriSelectionOptionEmpty Then
                s.Oids.UnionWith(Query(filter).Select(Function(r) CInt(r(0))).Take(If(selOption = esriSelectionOption.esriSelectionOptionOnlyOne, 1, Integer.MaxValue)))
            End If
            Return s
        End Function
        ''' <summary>Deletes the shapefile's files.</summary>
        Public Sub Delete() Implements IDataset.Delete
            For Each ext In {".shp", ".shx", ".dbf", ".prj", ".cpg"}
                File.Delete(PathOf(ext))
            Next
            Ws.Forget(Me)
        End Sub
    End Class

    ''' <summary>A row fetched from a shapefile class: its own copy of the values and its own shape object until Store.</summary>
    Public Class ShapefileFeature
        Implements IFeature
        Private ReadOnly m_Class As ShapefileFeatureClass
        Private ReadOnly m_Vals As Object()
        Private m_Shape As IGeometry
        Friend Sub New(ByVal cls As ShapefileFeatureClass, ByVal row As Object())
            m_Class = cls : m_Vals = CType(row.Clone(), Object())
        End Sub
        Public ReadOnly Property OID As Integer Implements IFeature.OID
            Get
                Return m_Vals(0)
            End Get
        End Property
        Public ReadOnly Property Fields As IFields Implements IFeature.Fields
            Get
                Return m_Class.Fields
            End Get
        End Property
        Public Property Shape As IGeometry Implements IFeature.Shape
            Get
                If m_Shape Is Nothing Then m_Shape = Wrap(m_Vals(1), m_Class.ShapeType)
                Return m_Shape
            End Get
            Set(ByVal value As IGeometry)
                m_Shape = value
            End Set
        End Property
        Public ReadOnly Property ShapeCopy As IGeometry Implements IFeature.ShapeCopy
            Get
                Return Wrap(GeoOps.Nts(Shape), m_Class.ShapeType)
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IFeature.Extent
            Get
                Return Shape.Envelope
            End Get
        End Property
        Public Property Value(ByVal index As Integer) As Object Implements IFeature.Value
            Get
                Return If(index = 1, ShapeCopy, m_Vals(index))
            End Get
            Set(ByVal v As Object)
                If index = 1 Then
                    Shape = v
                ElseIf index > 1 Then
                    m_Vals(index) = DirectCast(m_Class.Fields.Field(index), FieldT).Convert(v)
                Else
                    Throw New ArgumentException("The OID field cannot be set")
                End If
            End Set
        End Property
        Public Sub Store() Implements IFeature.Store
            Dim r = CType(m_Vals.Clone(), Object())
            If m_Shape IsNot Nothing Then r(1) = GeoOps.Nts(m_Shape)
            m_Class.PutRow(r)
        End Sub
        Public Sub Delete() Implements IFeature.Delete
            m_Class.DeleteRow(OID)
        End Sub
    End Class

    ''' <summary>A snapshot of the features found at the call; serves as both feature cursor and row cursor.</summary>
    Public Class FeatureCursor
        Implements IFeatureCursor, ICursor
        Private ReadOnly m_Items As Queue(Of IFeature)
        Friend Sub New(ByVal items As IEnumerable(Of IFeature))
            m_Items = New Queue(Of IFeature)(items)
        End Sub
        Public Function NextFeature() As IFeature Implements IFeatureCursor.NextFeature
            Return If(m_Items.Count = 0, Nothing, m_Items.Dequeue())
        End Function
        Private Function NextRow() As IRow Implements ICursor.NextRow
            Return NextFeature()
        End Function
    End Class

    Public Class SelectionSet
        Implements ISelectionSet
        Private ReadOnly m_Class As ShapefileFeatureClass
        Friend ReadOnly Oids As New SortedSet(Of Integer)
        Friend Sub New(ByVal cls As ShapefileFeatureClass)
            m_Class = cls
        End Sub
        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return m_Class.Query(Nothing, Oids).Count
            End Get
        End Property
        Public Sub Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean, ByRef cursor As ICursor) Implements ISelectionSet.Search
            cursor = m_Class.Cursor(queryFilter, Oids)
        End Sub
        ''' <summary>
        ''' Only the one OID passed in is removed, and count is ignored. In ArcObjects, oidList is
        ''' the first element of an array, and count OIDs are removed from it.
        ''' </summary>
        Public Sub RemoveList(ByVal count As Integer, ByRef oidList As Integer) Implements ISelectionSet.RemoveList
            Oids.Remove(oidList)
        End Sub
        Public Sub Add(ByVal oid As Integer) Implements ISelectionSet.Add
            Oids.Add(oid)
        End Sub
    End Class

    Public Class DatasetName
        Implements IDatasetName, IEnumDatasetName
        Private ReadOnly m_Names As List(Of String)
        Private m_Pos As Integer = -1
        Friend Sub New(ByVal names As IEnumerable(Of String))
            m_Names = names.ToList()
        End Sub
        Public ReadOnly Property Name As String Implements IDatasetName.Name
            Get
                Return m_Names(m_Pos)
            End Get
        End Property
        Public Function [Next]() As IDatasetName Implements IEnumDatasetName.Next
            If m_Pos + 1 >= m_Names.Count Then Return Nothing
            m_Pos += 1
            Return New DatasetName(m_Names) With {.m_Pos = m_Pos}
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.DataSourcesFile
    Public Class ShapefileWorkspaceFactory
        Implements IWorkspaceFactory
        Private Shared ReadOnly s_Open As New Dictionary(Of String, ShapefileWorkspace)
        ''' <summary>The folder's one workspace, the same object however the folder is named.</summary>
        Public Function OpenFromFile(ByVal fileName As String, ByVal hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim p = Path.GetFullPath(fileName).TrimEnd(Path.DirectorySeparatorChar)
            If Not Directory.Exists(p) Then Throw New DirectoryNotFoundException(p)
            SyncLock s_Open
                If Not s_Open.ContainsKey(p) Then s_Open(p) = New ShapefileWorkspace(p)
                Return s_Open(p)
            End SyncLock
        End Function
    End Class

    ''' <summary>A folder of shapefiles and its edit session: changes outside a session are written at once.</summary>
    Public Class ShapefileWorkspace
        Implements IWorkspace, IFeatureWorkspace, IWorkspaceEdit, IWorkspaceEdit2, IDataset
        Private ReadOnly m_Path As String
        Private ReadOnly m_Classes As New Dictionary(Of String, ShapefileFeatureClass)(StringComparer.OrdinalIgnoreCase)
        Private m_Session As Dictionary(Of ShapefileFeatureClass, Object)
        Private m_Operation As Dictionary(Of ShapefileFeatureClass, Object)
        Private ReadOnly m_Undo As New Stack(Of Dictionary(Of ShapefileFeatureClass, Object))
        Friend Sub New(ByVal path As String)
            m_Path = path
        End Sub
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return m_Path
            End Get
        End Property
        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return Path.GetFileName(m_Path)
            End Get
        End Property
        Private ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property
        Private Sub Delete() Implements IDataset.Delete
            Throw New NotSupportedException("A shapefile folder is not deleted")
        End Sub
        Public ReadOnly Property DatasetNames(ByVal datasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Get
                Dim names = If(datasetType = esriDatasetType.esriDTFeatureClass, Directory.GetFiles(m_Path, "*.shp").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n), Enumerable.Empty(Of String)())
                Return New DatasetName(names)
            End Get
        End Property
        Public Function OpenFeatureClass(ByVal name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            If name.EndsWith(".shp", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(0, name.Length - 4)
            If Not m_Classes.ContainsKey(name) Then m_Classes(name) = ShapefileFeatureClass.Load(Me, name)
            Return m_Classes(name)
        End Function
        ''' <summary>Writes a new empty shapefile: the given attribute fields (an integer Id when none), geometry type and .prj from the shape field.</summary>
        Public Function CreateFeatureClass(ByVal name As String, ByVal fields As IFields, ByVal clsid As ESRI.ArcGIS.esriSystem.UID, ByVal extClsid As ESRI.ArcGIS.esriSystem.UID, ByVal featureType As esriFeatureType, ByVal shapeFieldName As String, ByVal configKeyword As String) As IFeatureClass Implements IFeatureWorkspace.CreateFeatureClass
            If File.Exists(Path.Combine(m_Path, name & ".shp")) Then Throw New IOException("Shapefile exists: " & name)
            Dim all = Enumerable.Range(0, fields.FieldCount).Select(Function(i) DirectCast(fields.Field(i), Field)).ToList()
            Dim gd = all.Where(Function(f) f.Type = esriFieldType.esriFieldTypeGeometry).Select(Function(f) f.GeometryDef).FirstOrDefault()
            Dim sr = TryCast(If(gd Is Nothing, Nothing, gd.SpatialReference), SpatialReference)
            Dim c As New ShapefileFeatureClass(Me, name, If(gd Is Nothing, esriGeometryType.esriGeometryPoint, gd.GeometryType), If(sr Is Nothing, Nothing, sr.Wkt),
                all.Where(Function(f) f.Type <> esriFieldType.esriFieldTypeGeometry AndAlso f.Type <> esriFieldType.esriFieldTypeOID).Select(Function(f) f.Copy()))
            c.Save()
            m_Classes(name) = c
            Return c
        End Function
        Friend Sub Forget(ByVal c As ShapefileFeatureClass)
            m_Classes.Remove(c.Name)
        End Sub

        ''' <summary>Keeps the class's state as it was before the first change of the session and of the operation.</summary>
        Friend Sub BeforeChange(ByVal c As ShapefileFeatureClass)
            If m_Session IsNot Nothing AndAlso Not m_Session.ContainsKey(c) Then m_Session(c) = c.State()
            If m_Operation IsNot Nothing AndAlso Not m_Operation.ContainsKey(c) Then m_Operation(c) = c.State()
        End Sub
        Friend Sub AfterChange(ByVal c As ShapefileFeatureClass)
            If m_Session Is Nothing Then c.Save()
        End Sub
        Public ReadOnly Property IsBeingEdited As Boolean Implements IWorkspaceEdit.IsBeingEdited
            Get
                Return m_Session IsNot Nothing
            End Get
        End Property
        ''' <summary>
        ''' withUndoRedo is ignored, so finished operations go on the undo stack either way.
        ''' ArcObjects keeps no undo history when it is False.
        ''' </summary>
        Public Sub StartEditing(ByVal withUndoRedo As Boolean) Implements IWorkspaceEdit.StartEditing
            If m_Session IsNot Nothing Then Throw New InvalidOperationException("The workspace is already being edited")
            m_Session = New Dictionary(Of ShapefileFeatureClass, Object)
        End Sub
        ''' <summary>Writes every class changed in the session, or puts them back as they were.</summary>
        Public Sub StopEditing(ByVal saveEdits As Boolean) Implements IWorkspaceEdit.StopEditing
            If m_Session Is Nothing Then Return
            For Each kv In m_Session
                If saveEdits Then
                    kv.Key.Save()
                    kv.Key.Renumber()
                Else
                    kv.Key.Restore(kv.Value)
                End If
            Next
            m_Session = Nothing : m_Operation = Nothing : m_Undo.Clear()
        End Sub
        Public ReadOnly Property IsInEditOperation As Boolean Implements IWorkspaceEdit2.IsInEditOperation
            Get
                Return m_Operation IsNot Nothing
            End Get
        End Property
        Public Sub StartEditOperation() Implements IWorkspaceEdit.StartEditOperation
            If m_Operation IsNot Nothing Then Throw New InvalidOperationException("An edit operation is already open")
            m_Operation = New Dictionary(Of ShapefileFeatureClass, Object)
        End Sub
        Public Sub StopEditOperation() Implements IWorkspaceEdit.StopEditOperation
            If m_Operation IsNot Nothing Then m_Undo.Push(m_Operation)
            m_Operation = Nothing
        End Sub
        Public Sub UndoEditOperation() Implements IWorkspaceEdit.UndoEditOperation
            If m_Undo.Count > 0 Then Undo(m_Undo.Pop())
        End Sub
        Private Sub Undo(ByVal op As Dictionary(Of ShapefileFeatureClass, Object))
            For Each kv In op
                kv.Key.Restore(kv.Value)
                If m_Session Is Nothing Then kv.Key.Save()
            Next
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Class FeatureLayer
        Implements ILayer, IDataLayer, IFeatureLayer, IFeatureSelection, IDataset, IGeoFeatureLayer, IGeoDataset
        Private m_Class As IFeatureClass
        Private m_Selection As Geodatabase.SelectionSet
        Public Property Name As String Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public Property Renderer As IFeatureRenderer = TryCast(New SimpleRenderer, IFeatureRenderer) Implements IGeoFeatureLayer.Renderer
        Public Property FeatureClass As IFeatureClass Implements IFeatureLayer.FeatureClass
            Get
                Return m_Class
            End Get
            Set(ByVal value As IFeatureClass)
                If value IsNot m_Class Then m_Selection = If(value Is Nothing, Nothing, New Geodatabase.SelectionSet(value))
                m_Class = value
            End Set
        End Property
        Public Function Search(ByVal queryFilter As IQueryFilter, ByVal recycling As Boolean) As IFeatureCursor Implements IFeatureLayer.Search
            Return m_Class.Search(queryFilter, recycling)
        End Function
        Public ReadOnly Property SelectionSet As ISelectionSet Implements IFeatureSelection.SelectionSet
            Get
                Return m_Selection
            End Get
        End Property
        Public Sub SelectFeatures(ByVal filter As IQueryFilter, ByVal method As esriSelectionResultEnum, ByVal justOne As Boolean) Implements IFeatureSelection.SelectFeatures
            Dim found = DirectCast(m_Class, ShapefileFeatureClass).Query(filter).Select(Function(r) CInt(r(0))).Take(If(justOne, 1, Integer.MaxValue))
            Dim s = m_Selection.Oids
            Select Case method
                Case esriSelectionResultEnum.esriSelectionResultNew : s.Clear() : s.UnionWith(found)
                Case esriSelectionResultEnum.esriSelectionResultAdd : s.UnionWith(found)
                Case esriSelectionResultEnum.esriSelectionResultSubtract : s.ExceptWith(found)
                Case esriSelectionResultEnum.esriSelectionResultAnd : s.IntersectWith(found)
                Case esriSelectionResultEnum.esriSelectionResultXOR : s.SymmetricExceptWith(found)
            End Select
        End Sub
        Public Sub Add(ByVal feature As IFeature) Implements IFeatureSelection.Add
            m_Selection.Add(feature.OID)
        End Sub
        Public Sub Clear() Implements IFeatureSelection.Clear
            m_Selection.Oids.Clear()
        End Sub
        ''' <summary>
        ''' This is empty here. In ArcObjects, this call raises the layer's selection changed event
        ''' so that views and listeners update.
        ''' </summary>
        Public Sub SelectionChanged() Implements IFeatureSelection.SelectionChanged
        End Sub
        Private ReadOnly Property DatasetName As String Implements IDataset.Name
            Get
                Return CType(m_Class, IDataset).Name
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return CType(m_Class, IDataset).Workspace
            End Get
        End Property
        Private Sub Delete() Implements IDataset.Delete
            CType(m_Class, IDataset).Delete()
        End Sub
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(m_Class, IGeoDataset).SpatialReference
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(m_Class, IGeoDataset).Extent
            End Get
        End Property
    End Class

    ''' <summary>Holds the search point, radius and classes it was given.</summary>
    Public Class FeatureCache
        Implements IFeatureCache
        Public Property Point As IPoint
        Public Property SearchRadius As Double
        Public ReadOnly Property Classes As New List(Of IFeatureClass)
        Public Sub Initialize(ByVal point As IPoint, ByVal searchRadius As Double) Implements IFeatureCache.Initialize
            Me.Point = point : Me.SearchRadius = searchRadius : Classes.Clear()
        End Sub
        ''' <summary>
        ''' Only the class is recorded here. ArcObjects loads into the cache the class's features
        ''' that lie within the search radius of the point, to be read back by index.
        ''' </summary>
        Public Sub AddFeatures(ByVal featureClass As IFeatureClass) Implements IFeatureCache.AddFeatures
            Classes.Add(featureClass)
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Editor
    ''' <summary>Snaps a point onto the nearest boundary, vertex or end of its class's features.</summary>
    Public Class FeatureSnap
        Implements IFeatureSnapAgent
        Public Property FeatureClass As IFeatureClass Implements IFeatureSnapAgent.FeatureClass
        Public Property HitType As esriGeometryHitPartType = esriGeometryHitPartType.esriGeometryPartBoundary Implements IFeatureSnapAgent.HitType
        ''' <summary>Moves point in place to the nearest hit within tolerance (map units); a point already on it stays put.</summary>
        Public Function Snap(ByVal geom As IGeometry, ByVal point As IPoint, ByVal tolerance As Double) As Boolean Implements ISnapAgent.Snap
            Dim p = Fac.CreatePoint(New NG.Coordinate(point.X, point.Y)), best As NG.Coordinate = Nothing, bestD = Double.MaxValue
            Dim f = New SpatialFilter With {.Geometry = point.Envelope}
            CType(f.Geometry, IEnvelope).Expand(tolerance + Tol, tolerance + Tol, False)
            Dim cur = FeatureClass.Search(f, False), feat = cur.NextFeature()
            While feat IsNot Nothing
                Dim g = GeoOps.Nts(feat.Shape)
                Dim cands As IEnumerable(Of NG.Coordinate)
                If g.Dimension = NG.Dimension.Point Then
                    cands = g.Coordinates
                ElseIf HitType = esriGeometryHitPartType.esriGeometryPartVertex Then
                    cands = g.Coordinates
                ElseIf HitType = esriGeometryHitPartType.esriGeometryPartEndpoint Then
                    cands = Parts(g).SelectMany(Function(l) {l.Coordinates.First(), l.Coordinates.Last()})
                Else
                    cands = {NetTopologySuite.Operation.Distance.DistanceOp.NearestPoints(If(g.Dimension = NG.Dimension.Surface, g.Boundary, g), p)(0)}
                End If
                For Each c In cands
                    If c.Distance(p.Coordinate) < bestD Then bestD = c.Distance(p.Coordinate) : best = c
                Next
                feat = cur.NextFeature()
            End While
            If best Is Nothing OrElse bestD > tolerance Then Return False
            If bestD > 0.000000001 Then point.PutCoords(best.X, best.Y)
            Return True
        End Function
    End Class
    Public Class FeatureSnapClass : Inherits FeatureSnap : End Class
End Namespace
