' Stand-in for the map program's object library: rasters as ESRI ASCII grids, raster layers and
' identify, and the raster operators (DataSourcesRaster, GeoAnalyst, SpatialAnalyst).
Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.GeoAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.DataSourcesRaster
    ''' <summary>A grid of cell values (NaN is NoData), rows from top to bottom, kept in memory or in an .asc file.</summary>
    Public Class Raster
        Implements IRaster, IRasterProps, IGeoDataset, IRasterDataset
        Public Name As String = ""
        Public FilePath As String = ""
        Public ReadOnly XMin, YMin, CellSize As Double
        Public ReadOnly Data As Double()
        Private Shared ReadOnly KC As Integer() = {1, 1, 0, -1, -1, -1, 0, 1}, KR As Integer() = {0, 1, 1, 1, 0, -1, -1, -1}

        Public Sub New(width As Integer, height As Integer, xMin As Double, yMin As Double, cellSize As Double, Optional sr As ISpatialReference = Nothing)
            Me.Width = width : Me.Height = height : Me.XMin = xMin : Me.YMin = yMin : Me.CellSize = cellSize : SpatialReference = sr
            Data = Enumerable.Repeat(Double.NaN, width * height).ToArray()
        End Sub
        Public ReadOnly Property Width As Integer Implements IRasterProps.Width
        Public ReadOnly Property Height As Integer Implements IRasterProps.Height
        Public Property SpatialReference As ISpatialReference Implements IRasterProps.SpatialReference, IGeoDataset.SpatialReference
        Public ReadOnly Property Extent As IEnvelope Implements IRasterProps.Extent, IGeoDataset.Extent
            Get
                Dim e As IEnvelope = MakePoint(XMin, YMin).Envelope
                e.PutCoords(XMin, YMin, XMin + Width * CellSize, YMin + Height * CellSize)
                Return e
            End Get
        End Property
        Public ReadOnly Property MeanCellSize As IPoint Implements IRasterProps.MeanCellSize
            Get
                Return MakePoint(CellSize, CellSize)
            End Get
        End Property

        Friend Shared Function MakePoint(x As Double, y As Double) As IPoint
            Dim p As IPoint = New Geometry.Point
            p.X = x : p.Y = y
            Return p
        End Function
        ''' <summary>The raster behind a raster, a raster layer or a raster dataset.</summary>
        Public Shared Function From(o As Object) As Raster
            If TypeOf o Is IRasterLayer Then o = CType(o, IRasterLayer).Raster
            Return DirectCast(o, Raster)
        End Function
        Public Function Map(f As Func(Of Integer, Double), Optional name As String = "") As Raster
            Dim o As New Raster(Width, Height, XMin, YMin, CellSize, SpatialReference) With {.Name = name}
            For i = 0 To Data.Length - 1 : o.Data(i) = f(i) : Next
            Return o
        End Function
        Public Function Value(r As Integer, c As Integer) As Double
            Return If(r < 0 OrElse c < 0 OrElse r >= Height OrElse c >= Width, Double.NaN, Data(r * Width + c))
        End Function
        ''' <summary>Index of the cell holding (x, y), or -1 off the grid.</summary>
        Public Function CellAt(x As Double, y As Double) As Integer
            Dim c = CInt(Math.Floor((x - XMin) / CellSize)), r = CInt(Math.Floor((YMin + Height * CellSize - y) / CellSize))
            Return If(r < 0 OrElse c < 0 OrElse r >= Height OrElse c >= Width, -1, r * Width + c)
        End Function
        ''' <summary>Index of the neighbour of cell i in D8 direction k (code 2^k: 1 east, 2 south-east … 128 north-east), or -1 off the grid.</summary>
        Private Function Nb(i As Integer, k As Integer) As Integer
            Dim r = i \ Width + KR(k), c = i Mod Width + KC(k)
            Return If(r < 0 OrElse c < 0 OrElse r >= Height OrElse c >= Width, -1, r * Width + c)
        End Function
        Private Function Valid(i As Integer) As Boolean
            Return i >= 0 AndAlso Not Double.IsNaN(Data(i))
        End Function

        Public Shared Function Read(path As String) As Raster
            Dim h As New Dictionary(Of String, Double)(StringComparer.OrdinalIgnoreCase), vals As New List(Of Double)
            For Each line In File.ReadLines(path)
                Dim t = line.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                If t.Length = 0 Then Continue For
                If Char.IsLetter(t(0)(0)) Then
                    h(t(0)) = Double.Parse(t(1), CultureInfo.InvariantCulture)
                Else
                    vals.AddRange(t.Select(Function(s) Double.Parse(s, CultureInfo.InvariantCulture)))
                End If
            Next
            Dim cs = h("cellsize"), nd = If(h.ContainsKey("nodata_value"), h("nodata_value"), Double.NaN)
            Dim x = If(h.ContainsKey("xllcorner"), h("xllcorner"), h("xllcenter") - cs / 2), y = If(h.ContainsKey("yllcorner"), h("yllcorner"), h("yllcenter") - cs / 2)
            Dim r As New Raster(CInt(h("ncols")), CInt(h("nrows")), x, y, cs) With {.Name = IO.Path.GetFileNameWithoutExtension(path), .FilePath = path}
            For i = 0 To r.Data.Length - 1 : r.Data(i) = If(vals(i) = nd, Double.NaN, vals(i)) : Next
            Return r
        End Function
        Public Sub Write(path As String)
            Using w As New StreamWriter(path)
                w.Write(String.Format(CultureInfo.InvariantCulture, "ncols {0}{5}nrows {1}{5}xllcorner {2}{5}yllcorner {3}{5}cellsize {4}{5}NODATA_value -9999{5}", Width, Height, XMin, YMin, CellSize, vbLf))
                For r = 0 To Height - 1
                    w.Write(String.Join(" ", Enumerable.Range(r * Width, Width).Select(Function(i) If(Double.IsNaN(Data(i)), "-9999", Data(i).ToString("R", CultureInfo.InvariantCulture)))) & vbLf)
                Next
            End Using
            FilePath = path
        End Sub

        ''' <summary>Slope by the 3x3 finite differences of Horn; a missing neighbour is extrapolated from the one opposite
        ''' (the centre's value when that is missing too).</summary>
        Friend Function Slope(percent As Boolean, z As Double) As Raster
            Return Map(Function(i)
                           If Double.IsNaN(Data(i)) Then Return Double.NaN
                           Dim r = i \ Width, c = i Mod Width
                           Dim v = Function(dr As Integer, dc As Integer) If(Not Double.IsNaN(Value(r + dr, c + dc)), Value(r + dr, c + dc),
                                                                             If(Double.IsNaN(Value(r - dr, c - dc)), Data(i), 2 * Data(i) - Value(r - dr, c - dc)))
                           Dim dx = (v(-1, 1) + 2 * v(0, 1) + v(1, 1) - v(-1, -1) - 2 * v(0, -1) - v(1, -1)) / (8 * CellSize)
                           Dim dy = (v(1, -1) + 2 * v(1, 0) + v(1, 1) - v(-1, -1) - 2 * v(-1, 0) - v(-1, 1)) / (8 * CellSize)
                           Dim s = z * Math.Sqrt(dx * dx + dy * dy)
                           Return If(percent, 100 * s, Math.Atan(s) * 180 / Math.PI)
                       End Function)
        End Function
        ''' <summary>Fills sinks by flooding inward from the grid's edge and NoData, lowest cell first.</summary>
        Friend Function Fill() As Raster
            Dim o = Map(Function(i) Data(i)), seen(Data.Length - 1) As Boolean, q As New SortedSet(Of Tuple(Of Double, Integer))
            For i = 0 To Data.Length - 1
                If Valid(i) AndAlso Enumerable.Range(0, 8).Any(Function(k) Not Valid(Nb(i, k))) Then q.Add(Tuple.Create(Data(i), i)) : seen(i) = True
            Next
            Do While q.Count > 0
                Dim t = q.Min
                q.Remove(t)
                For k = 0 To 7
                    Dim j = Nb(t.Item2, k)
                    If Valid(j) AndAlso Not seen(j) Then
                        seen(j) = True : o.Data(j) = Math.Max(Data(j), t.Item1) : q.Add(Tuple.Create(o.Data(j), j))
                    End If
                Next
            Loop
            Return o
        End Function
        Friend Function FocalMean(radius As Double, ignoreNoData As Boolean) As Raster
            Dim k = CInt(Math.Floor(radius))
            Return Map(Function(i)
                           Dim s = 0.0, n = 0, gap = Double.IsNaN(Data(i))
                           For dr = -k To k
                               For dc = -k To k
                                   If dr * dr + dc * dc > radius * radius Then Continue For
                                   Dim v = Value(i \ Width + dr, i Mod Width + dc)
                                   If Double.IsNaN(v) Then gap = True Else s += v : n += 1
                               Next
                           Next
                           Return If(n = 0 OrElse (gap AndAlso Not ignoreNoData), Double.NaN, s / n)
                       End Function)
        End Function
        ''' <summary>D8 flow direction: the steepest drop; cells with no drop flow out of the grid when at its edge (always when forced),
        ''' flats drain towards their nearest outlet, and sinks get 0.</summary>
        Friend Function FlowDirection(force As Boolean) As Raster
            Dim o = Map(Function(i) Double.NaN), q As New Queue(Of Integer)
            For i = 0 To Data.Length - 1
                If Double.IsNaN(Data(i)) Then Continue For
                Dim best = 0.0, code = 0, outK = -1, outScore = -1.0
                For k = 0 To 7
                    Dim j = Nb(i, k)
                    If Valid(j) Then
                        Dim drop = (Data(i) - Data(j)) / If(k Mod 2 = 1, Math.Sqrt(2), 1)
                        If drop > best Then best = drop : code = 1 << k
                    Else
                        Dim r = i \ Width + KR(k), c = i Mod Width + KC(k)
                        Dim score = If(r < 0 OrElse r >= Height, 1, 0) + If(c < 0 OrElse c >= Width, 1, 0) + If(k Mod 2 = 0, 0.5, 0)
                        If score > outScore Then outScore = score : outK = k
                    End If
                Next
                If outK >= 0 AndAlso (code = 0 OrElse (force AndAlso outScore >= 1)) Then code = 1 << outK
                If code > 0 Then o.Data(i) = code : q.Enqueue(i)
            Next
            Do While q.Count > 0
                Dim i = q.Dequeue()
                For k = 0 To 7
                    Dim j = Nb(i, k)
                    If Valid(j) AndAlso Double.IsNaN(o.Data(j)) AndAlso Data(j) = Data(i) Then o.Data(j) = 1 << ((k + 4) Mod 8) : q.Enqueue(j)
                Next
            Loop
            Return o.Map(Function(i) If(Double.IsNaN(Data(i)), Double.NaN, If(Double.IsNaN(o.Data(i)), 0, o.Data(i))))
        End Function
        ''' <summary>On a flow direction raster: the cell that cell i flows into, or -1.</summary>
        Private Function Down(i As Integer) As Integer
            Dim k = If(Double.IsNaN(Data(i)), -1, Array.IndexOf(New Double() {1, 2, 4, 8, 16, 32, 64, 128}, Data(i)))
            Return If(k < 0 OrElse Not Valid(Nb(i, k)), -1, Nb(i, k))
        End Function
        ''' <summary>On a flow direction raster: the number of cells flowing into each cell.</summary>
        Friend Function FlowAccumulation() As Raster
            Dim o = Map(Function(i) If(Double.IsNaN(Data(i)), Double.NaN, 0)), inflow(Data.Length - 1) As Integer
            For i = 0 To Data.Length - 1
                If Down(i) >= 0 Then inflow(Down(i)) += 1
            Next
            Dim q As New Queue(Of Integer)(Enumerable.Range(0, Data.Length).Where(Function(i) Valid(i) AndAlso inflow(i) = 0))
            Do While q.Count > 0
                Dim i = q.Dequeue(), j = Down(i)
                If j < 0 Then Continue Do
                o.Data(j) += o.Data(i) + 1 : inflow(j) -= 1
                If inflow(j) = 0 Then q.Enqueue(j)
            Loop
            Return o
        End Function
        ''' <summary>On a flow direction raster: the downstream length to the end of each flow path, each step weighted by the
        ''' mean weight of the two cells it joins; the path ends where flow leaves the grid or reaches NoData.</summary>
        Friend Function FlowLength(w As Raster) As Raster
            Dim o = Map(Function(i) Double.NaN), done(Data.Length - 1) As Boolean
            Dim ok = Function(i As Integer) i >= 0 AndAlso Valid(i) AndAlso (w Is Nothing OrElse w.Valid(i))
            Dim wt = Function(i As Integer) If(w Is Nothing, 1, w.Data(i))
            For s = 0 To Data.Length - 1
                Dim path As New List(Of Integer), i = s
                Do While ok(i) AndAlso Not done(i)
                    path.Add(i) : done(i) = True : i = Down(i)
                Loop
                For p = path.Count - 1 To 0 Step -1
                    Dim a = path(p), b = If(p = path.Count - 1, i, path(p + 1))
                    o.Data(a) = If(ok(b), o.Data(b) + CellSize * Math.Sqrt((a \ Width - b \ Width) ^ 2 + (a Mod Width - b Mod Width) ^ 2) * (wt(a) + wt(b)) / 2, 0)
                Next
            Next
            Return o
        End Function
    End Class

    ''' <summary>A folder of .asc rasters.</summary>
    Public Class RasterWorkspace
        Implements IWorkspace, IRasterWorkspace
        Public Sub New(path As String)
            PathName = path
        End Sub
        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
        Public ReadOnly Property DatasetNames(datasetType As esriDatasetType) As IEnumDatasetName Implements IWorkspace.DatasetNames
            Get
                ' This stub throws; in ArcObjects, DatasetNames returns an enumeration of the
                ' workspace's datasets of the given type.
                Throw New NotSupportedException("A raster workspace does not list its datasets.")
            End Get
        End Property
        ''' <summary>
        ''' Only .asc grids are read, and a name without an extension gets .asc added; an ArcObjects
        ''' raster workspace opens any supported raster format.
        ''' </summary>
        Public Function OpenRasterDataset(name As String) As IRasterDataset Implements IRasterWorkspace.OpenRasterDataset
            Return Raster.Read(Path.Combine(PathName, If(Path.HasExtension(name), name, name & ".asc")))
        End Function
    End Class
    Public Class RasterWorkspaceFactory
        Implements IWorkspaceFactory
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Return New RasterWorkspace(fileName)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    Public Class RasterLayer
        Implements IRasterLayer, IDataLayer, IIdentify, IDataset, IGeoDataset, IRasterProps
        Private m_Raster As DataSourcesRaster.Raster
        Public Property Name As String = "" Implements ILayer.Name
        Public Property Visible As Boolean = True Implements ILayer.Visible
        Public ReadOnly Property Raster As IRaster Implements IRasterLayer.Raster
            Get
                Return m_Raster
            End Get
        End Property
        ''' <summary>The .asc file behind the layer, empty for a raster made in memory.</summary>
        Public ReadOnly Property FilePath As String
            Get
                Return If(m_Raster Is Nothing, "", m_Raster.FilePath)
            End Get
        End Property
        Public Sub CreateFromRaster(raster As IRaster) Implements IRasterLayer.CreateFromRaster
            m_Raster = DataSourcesRaster.Raster.From(raster) : Name = m_Raster.Name
        End Sub
        Public Sub CreateFromFilePath(path As String) Implements IRasterLayer.CreateFromFilePath
            m_Raster = DataSourcesRaster.Raster.Read(path) : Name = m_Raster.Name
        End Sub
        ''' <summary>Writes the raster to an .asc file, which becomes the layer's source.</summary>
        Public Sub SaveAs(path As String)
            m_Raster.Write(path)
        End Sub
        Public Function Identify(geom As IGeometry) As esriSystem.IArray Implements IIdentify.Identify
            Dim p As IPoint = geom, i = m_Raster.CellAt(p.X, p.Y)
            If i < 0 OrElse Double.IsNaN(m_Raster.Data(i)) Then Return Nothing
            Return New RasterIdentifyObj(CStr(m_Raster.Data(i)))
        End Function
        Private ReadOnly Property DatasetName As String Implements IDataset.Name
            Get
                Return If(FilePath = "", m_Raster.Name, Path.GetFileNameWithoutExtension(FilePath))
            End Get
        End Property
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return If(FilePath = "", Nothing, New RasterWorkspace(Path.GetDirectoryName(Path.GetFullPath(FilePath))))
            End Get
        End Property
        Public Sub Delete() Implements IDataset.Delete
            If FilePath <> "" Then File.Delete(FilePath)
        End Sub
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference, IRasterProps.SpatialReference
            Get
                Return m_Raster.SpatialReference
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent, IRasterProps.Extent
            Get
                Return m_Raster.Extent
            End Get
        End Property
        Public ReadOnly Property MeanCellSize As IPoint Implements IRasterProps.MeanCellSize
            Get
                Return m_Raster.MeanCellSize
            End Get
        End Property
        Public ReadOnly Property Width As Integer Implements IRasterProps.Width
            Get
                Return m_Raster.Width
            End Get
        End Property
        Public ReadOnly Property Height As Integer Implements IRasterProps.Height
            Get
                Return m_Raster.Height
            End Get
        End Property
    End Class

    ''' <summary>An identify result: an array holding itself, one raster identify object named by the cell value.</summary>
    Public Class RasterIdentifyObj
        Implements IRasterIdentifyObj, esriSystem.IArray
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String Implements IRasterIdentifyObj.Name
        Public ReadOnly Property Count As Integer = 1 Implements esriSystem.IArray.Count
        Public ReadOnly Property Element(index As Integer) As Object Implements esriSystem.IArray.Element
            Get
                If index <> 0 Then Throw New ArgumentOutOfRangeException(NameOf(index))
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' Throws in this stub, whereas the ArcObjects IArray.Add appends the object to the array.
        ''' </summary>
        Public Sub Add(unk As Object) Implements esriSystem.IArray.Add
            Throw New NotSupportedException("An identify result holds one object.")
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Geodatabase
    ''' <summary>A feature class seen as zones: each feature's cells carry the value of its zone field.</summary>
    Public Class FeatureClassDescriptor
        Implements IFeatureClassDescriptor, IGeoDataset
        Public FeatureClass As IFeatureClass, Filter As IQueryFilter, FieldName As String
        Public Sub Create(featureClass As IFeatureClass, queryFilter As IQueryFilter, fieldName As String) Implements IFeatureClassDescriptor.Create
            Me.FeatureClass = featureClass : Filter = queryFilter : Me.FieldName = fieldName
        End Sub
        Public ReadOnly Property SpatialReference As ISpatialReference Implements IGeoDataset.SpatialReference
            Get
                Return CType(FeatureClass, IGeoDataset).SpatialReference
            End Get
        End Property
        Public ReadOnly Property Extent As IEnvelope Implements IGeoDataset.Extent
            Get
                Return CType(FeatureClass, IGeoDataset).Extent
            End Get
        End Property
    End Class
End Namespace

Namespace ESRI.ArcGIS.GeoAnalyst
    ''' <summary>The analysis settings every raster operator carries: held, not applied.</summary>
    Public Class RasterEnvironment
        Implements IRasterAnalysisEnvironment
        Private m_CellSize, m_Extent As Object
        Public Property Mask As IGeoDataset Implements IRasterAnalysisEnvironment.Mask
        Public Property OutSpatialReference As ISpatialReference Implements IRasterAnalysisEnvironment.OutSpatialReference
        Public Property OutWorkspace As IWorkspace Implements IRasterAnalysisEnvironment.OutWorkspace
        Public Property DefaultOutputRasterPrefix As String = "" Implements IRasterAnalysisEnvironment.DefaultOutputRasterPrefix
        Public Property DefaultOutputVectorPrefix As String = "" Implements IRasterAnalysisEnvironment.DefaultOutputVectorPrefix
        Public Property VerifyType As Integer Implements IRasterAnalysisEnvironment.VerifyType
        Public Sub GetCellSize(ByRef envType As esriRasterEnvSettingEnum, ByRef cellSize As Object) Implements IRasterAnalysisEnvironment.GetCellSize
            cellSize = m_CellSize
        End Sub
        Public Sub SetCellSize(envType As esriRasterEnvSettingEnum, Optional ByRef cellSizeProvider As Object = Nothing) Implements IRasterAnalysisEnvironment.SetCellSize
            m_CellSize = cellSizeProvider
        End Sub
        Public Sub GetExtent(ByRef envType As esriRasterEnvSettingEnum, ByRef extent As Object) Implements IRasterAnalysisEnvironment.GetExtent
            extent = m_Extent
        End Sub
        Public Sub SetExtent(envType As esriRasterEnvSettingEnum, Optional ByRef extentProvider As Object = Nothing, Optional ByRef snapRaster As Object = Nothing) Implements IRasterAnalysisEnvironment.SetExtent
            m_Extent = extentProvider
        End Sub
    End Class

    Public Class RasterNeighborhood
        Implements IRasterNeighborhood
        Public Radius As Double, Units As esriGeoAnalysisUnitsEnum
        Public Sub SetCircle(radius As Double, unitsType As esriGeoAnalysisUnitsEnum) Implements IRasterNeighborhood.SetCircle
            Me.Radius = radius : Units = unitsType
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.SpatialAnalyst
    Public Class RasterSurfaceOp
        Inherits RasterEnvironment
        Implements ISurfaceOp
        Public Function Slope(geoDataset As IGeoDataset, slopeType As esriGeoAnalysisSlopeEnum, Optional ByRef zFactor As Object = Nothing) As IGeoDataset Implements ISurfaceOp.Slope
            Return Raster.From(geoDataset).Slope(slopeType = esriGeoAnalysisSlopeEnum.esriGeoAnalysisSlopePercentrise, If(zFactor Is Nothing, 1, CDbl(zFactor)))
        End Function
    End Class

    Public Class RasterHydrologyOp
        Inherits RasterEnvironment
        Implements IHydrologyOp
        ''' <summary>
        ''' zLimit is ignored, so every sink is filled; in ArcObjects, sinks deeper than zLimit are
        ''' left unfilled.
        ''' </summary>
        Public Function Fill(surfaceRaster As IGeoDataset, Optional ByRef zLimit As Object = Nothing) As IGeoDataset Implements IHydrologyOp.Fill
            Return Raster.From(surfaceRaster).Fill()
        End Function
    End Class

    Public Class RasterNeighborhoodOp
        Inherits RasterEnvironment
        Implements INeighborhoodOp
        Public Function FocalStatistics(geoDataset As IGeoDataset, statisticsType As esriGeoAnalysisStatisticsEnum, neighborhood As IRasterNeighborhood, ignoreNoData As Boolean) As IGeoDataset Implements INeighborhoodOp.FocalStatistics
            If statisticsType <> esriGeoAnalysisStatisticsEnum.esriGeoAnalysisStatsMean Then Throw New NotSupportedException("Only the mean is computed.")
            Dim d = Raster.From(geoDataset), n = CType(neighborhood, RasterNeighborhood)
            Return d.FocalMean(If(n.Units = esriGeoAnalysisUnitsEnum.esriGeoAnalysisUnitsMap, n.Radius / d.CellSize, n.Radius), ignoreNoData)
        End Function
    End Class

    Public Class RasterZonalOp
        Inherits RasterEnvironment
        Implements IZonalOp
        ''' <summary>MEAN of the value cells per zone, NoData left out. With a FeatureClassDescriptor, a feature's cells are those
        ''' whose centre lies within it (a cell in two overlapping features counts for both).</summary>
        Public Function ZonalStatisticsAsTable(zoneDataset As IGeoDataset, valueRaster As IGeoDataset, processNoData As Boolean) As ITable Implements IZonalOp.ZonalStatisticsAsTable
            Dim d = Raster.From(valueRaster), zones As New SortedDictionary(Of Double, List(Of Double))
            Dim add = Sub(zone As Double, i As Integer)
                          If Double.IsNaN(zone) OrElse Double.IsNaN(d.Data(i)) Then Return
                          If Not zones.ContainsKey(zone) Then zones(zone) = New List(Of Double)
                          zones(zone).Add(d.Data(i))
                      End Sub
            If TypeOf zoneDataset Is FeatureClassDescriptor Then
                Dim fd = CType(zoneDataset, FeatureClassDescriptor), cur = fd.FeatureClass.Search(fd.Filter, False), fi = fd.FeatureClass.FindField(fd.FieldName)
                Dim f = cur.NextFeature, top = d.YMin + d.Height * d.CellSize
                Do While f IsNot Nothing
                    Dim e = f.Shape.Envelope
                    For r = Math.Max(0, CInt(Math.Ceiling((top - e.YMax) / d.CellSize - 0.5))) To Math.Min(d.Height - 1, CInt(Math.Floor((top - e.YMin) / d.CellSize - 0.5)))
                        For c = Math.Max(0, CInt(Math.Ceiling((e.XMin - d.XMin) / d.CellSize - 0.5))) To Math.Min(d.Width - 1, CInt(Math.Floor((e.XMax - d.XMin) / d.CellSize - 0.5)))
                            Dim pt = Raster.MakePoint(d.XMin + (c + 0.5) * d.CellSize, top - (r + 0.5) * d.CellSize)
                            If CType(pt, IRelationalOperator).Within(f.Shape) Then add(CDbl(f.Value(fi)), r * d.Width + c)
                        Next
                    Next
                    f = cur.NextFeature
                Loop
            Else
                Dim z = Raster.From(zoneDataset)
                For i = 0 To d.Data.Length - 1 : add(z.Data(i), i) : Next
            End If
            ' Only these four fields are written; the ArcObjects table also holds statistics such
            ' as AREA, MIN, MAX, RANGE, STD and SUM.
            Dim t As New RasterTable("OBJECTID", "VALUE", "COUNT", "MEAN")
            For Each kv In zones
                t.Rows.Add(New TableRow(t, New Object() {t.Rows.Count + 1, kv.Key, kv.Value.Count, kv.Value.Average()}))
            Next
            Return t
        End Function
    End Class

    ''' <summary>A table made by a raster operator, in memory; OIDs from 1. Its WhereClause takes `FIELD = number`.</summary>
    Public Class RasterTable
        Implements ITable, IDataset
        Public ReadOnly Rows As New List(Of IRow)
        Private ReadOnly m_Names As String()
        Public Sub New(ParamArray names As String())
            m_Names = names
        End Sub
        Public ReadOnly Property Fields As IFields Implements ITable.Fields
            Get
                Dim fs As IFieldsEdit = New Fields
                For Each n In m_Names
                    Dim f As IFieldEdit = New Field
                    f.Name = n : f.Type = If(n = OIDFieldName, esriFieldType.esriFieldTypeOID, esriFieldType.esriFieldTypeDouble)
                    fs.AddField(f)
                Next
                Return fs
            End Get
        End Property
        Public ReadOnly Property OIDFieldName As String Implements ITable.OIDFieldName
            Get
                Return m_Names(0)
            End Get
        End Property
        Public Function FindField(name As String) As Integer Implements ITable.FindField
            Return Array.FindIndex(m_Names, Function(n) String.Equals(n, name, StringComparison.OrdinalIgnoreCase))
        End Function
        Public Function Search(queryFilter As IQueryFilter, recycling As Boolean) As ICursor Implements ITable.Search
            Dim w = If(queryFilter Is Nothing, "", queryFilter.WhereClause), sel As IEnumerable(Of IRow) = Rows
            If w <> "" Then
                Dim m = Regex.Match(w, "^\s*(\w+)\s*=\s*(-?[\d.]+)\s*$"), i = FindField(m.Groups(1).Value)
                If Not m.Success OrElse i < 0 Then Throw New ArgumentException("Unsupported where clause: " & w)
                Dim v = Double.Parse(m.Groups(2).Value, CultureInfo.InvariantCulture)
                sel = Rows.Where(Function(r) CDbl(r.Value(i)) = v)
            End If
            Return New RowCursor(sel.ToList())
        End Function
        Public ReadOnly Property Name As String = "zonalstats" Implements IDataset.Name
        ''' <summary>
        ''' Never set, so it is always Nothing; in ArcObjects, IDataset.Workspace gives the
        ''' workspace that holds the dataset.
        ''' </summary>
        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
        Public Sub Delete() Implements IDataset.Delete
            Rows.Clear()
        End Sub
    End Class
    Public Class TableRow
        Implements IRow
        Private ReadOnly m_Table As RasterTable, m_Values As Object()
        Public Sub New(table As RasterTable, values As Object())
            m_Table = table : m_Values = values
        End Sub
        Public Property Value(index As Integer) As Object Implements IRow.Value
            Get
                Return m_Values(index)
            End Get
            Set(v As Object)
                m_Values(index) = v
            End Set
        End Property
        Public ReadOnly Property OID As Integer Implements IRow.OID
            Get
                Return CInt(m_Values(0))
            End Get
        End Property
        Public ReadOnly Property Fields As IFields Implements IRow.Fields
            Get
                Return m_Table.Fields
            End Get
        End Property
        ''' <summary>
        ''' Empty, because values set through Value already live in the in-memory row; in
        ''' ArcObjects, Store writes the row to its table.
        ''' </summary>
        Public Sub Store() Implements IRow.Store
        End Sub
        Public Sub Delete() Implements IRow.Delete
            m_Table.Rows.Remove(Me)
        End Sub
    End Class
    Public Class RowCursor
        Implements ICursor
        Private ReadOnly m_Rows As Queue(Of IRow)
        Public Sub New(rows As IEnumerable(Of IRow))
            m_Rows = New Queue(Of IRow)(rows)
        End Sub
        Public Function NextRow() As IRow Implements ICursor.NextRow
            Return If(m_Rows.Count = 0, Nothing, m_Rows.Dequeue())
        End Function
    End Class

    ''' <summary>Map algebra: evaluates its script line by line (`[name] = expression`) cell by cell on rasters of one grid.</summary>
    Public Class RasterModelClass
        Inherits RasterEnvironment
        Implements IRasterModel
        Private ReadOnly m_Vars As New Dictionary(Of String, Raster)(StringComparer.OrdinalIgnoreCase)
        Private m_Tokens As List(Of String), m_Pos As Integer
        Public Property Script As String = "" Implements IRasterModel.Script
        Public Sub BindRaster(raster As IRaster, symbol As String) Implements IRasterModel.BindRaster
            m_Vars(symbol) = DataSourcesRaster.Raster.From(raster)
        End Sub
        Public Function BoundRaster(symbol As String) As IRaster Implements IRasterModel.BoundRaster
            Return m_Vars(symbol)
        End Function
        Public Sub UnbindSymbol(symbol As String) Implements IRasterModel.UnbindSymbol
            m_Vars.Remove(symbol)
        End Sub
        Public Sub Execute() Implements IRasterModel.Execute
            For Each line In Script.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).Where(Function(l) l.Trim() <> "")
                Dim m = Regex.Match(line, "^\s*\[(\w+)\]\s*=(.*)$")
                If Not m.Success Then Throw New FormatException("Unreadable script line: " & line)
                m_Tokens = Regex.Matches(m.Groups(2).Value, "\[\w+\]|\d*\.?\d+(?:[eE][-+]?\d+)?|\w+|[<>=!]=|<>|\S").Cast(Of Match)().Select(Function(t) t.Value).ToList()
                m_Pos = 0
                Dim v = Expr()
                If m_Pos < m_Tokens.Count Then Throw New FormatException("Unexpected '" & m_Tokens(m_Pos) & "' in: " & line)
                If Not TypeOf v Is Raster Then Throw New FormatException("Not a raster: " & line)
                Dim r = CType(v, Raster).Map(Function(i) CType(v, Raster).Data(i), m.Groups(1).Value)
                m_Vars(r.Name) = r
            Next
        End Sub

        Private Function Peek() As String
            Return If(m_Pos < m_Tokens.Count, m_Tokens(m_Pos), "")
        End Function
        Private Function Take(Optional expected As String = Nothing) As String
            Dim t = Peek()
            If expected IsNot Nothing AndAlso t <> expected Then Throw New FormatException("Expected '" & expected & "' but found '" & t & "'")
            m_Pos += 1
            Return t
        End Function
        Private Function Expr() As Object
            Dim a = Sum()
            Do While {">", "<", ">=", "<=", "==", "<>", "!="}.Contains(Peek())
                Dim op = Take().Replace("!=", "<>"), b = Sum()
                a = Apply({a, b}, Function(x)
                                      Dim s = Math.Sign(x(0) - x(1))
                                      Return If(op.Contains(If(s > 0, ">", If(s < 0, "<", "="))), 1, 0)
                                  End Function)
            Loop
            Return a
        End Function
        Private Function Sum() As Object
            Dim a = Product()
            Do While Peek() = "+" OrElse Peek() = "-"
                Dim op = Take(), b = Product()
                a = Apply({a, b}, Function(x) If(op = "+", x(0) + x(1), x(0) - x(1)))
            Loop
            Return a
        End Function
        Private Function Product() As Object
            Dim a = Unary()
            Do While Peek() = "*" OrElse Peek() = "/"
                Dim op = Take(), b = Unary()
                a = Apply({a, b}, Function(x) If(op = "*", x(0) * x(1), x(0) / x(1)))
            Loop
            Return a
        End Function
        Private Function Unary() As Object
            If Peek() = "-" Then Take() : Return Apply({Unary()}, Function(x) -x(0))
            Dim t = Take()
            If t = "(" Then
                Dim v = Expr()
                Take(")")
                Return v
            End If
            If t = "#" Then Return Nothing
            If t.StartsWith("[") Then
                Dim n = t.Trim("["c, "]"c)
                If Not m_Vars.ContainsKey(n) Then Throw New FormatException("Unknown raster [" & n & "]")
                Return m_Vars(n)
            End If
            Dim d As Double
            If Double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
            If Not Regex.IsMatch(t, "^\w+$") Then Throw New FormatException("Unexpected '" & t & "'")
            If Peek() <> "(" Then Return t.ToLowerInvariant()
            Take("(")
            Dim args As New List(Of Object)
            Do
                args.Add(Expr())
            Loop While Take() = ","
            m_Pos -= 1 : Take(")")
            Dim arg = Function(i As Integer) If(i < args.Count, args(i), Nothing)
            Select Case t.ToLowerInvariant()
                Case "sqrt" : Return Apply({args(0)}, Function(x) Math.Sqrt(x(0)))
                Case "pow" : Return Apply({args(0), args(1)}, Function(x) Math.Pow(x(0), x(1)))
                Case "con" : Return Apply({args(0), args(1), If(arg(2), Double.NaN)}, Function(x) If(Double.IsNaN(x(0)), Double.NaN, If(x(0) <> 0, x(1), x(2))), False)
                Case "flowdirection" : Return Raster.From(args(0)).FlowDirection(CStr(arg(2)) = "force")
                Case "flowaccumulation" : Return Raster.From(args(0)).FlowAccumulation()
                Case "flowlength"
                    If arg(2) IsNot Nothing AndAlso CStr(arg(2)) <> "downstream" Then Throw New NotSupportedException("Only the downstream flow length is computed.")
                    Return Raster.From(args(0)).FlowLength(If(arg(1) Is Nothing, Nothing, Raster.From(arg(1))))
            End Select
            Throw New NotSupportedException("Unknown function " & t)
        End Function
        ''' <summary>f on numbers, or cell by cell when a raster is among the arguments (NoData in, NoData out unless propagate is off).</summary>
        Private Shared Function Apply(args As Object(), f As Func(Of Double(), Double), Optional propagate As Boolean = True) As Object
            Dim grids = args.OfType(Of Raster)().ToList()
            If grids.Count = 0 Then Return f(args.Select(Function(a) CDbl(a)).ToArray())
            If grids.Any(Function(g) g.Width <> grids(0).Width OrElse g.Height <> grids(0).Height) Then Throw New ArgumentException("Rasters on different grids")
            Return grids(0).Map(Function(i)
                                    Dim x = args.Select(Function(a) If(TypeOf a Is Raster, CType(a, Raster).Data(i), CDbl(a))).ToArray()
                                    Return If(propagate AndAlso x.Any(AddressOf Double.IsNaN), Double.NaN, f(x))
                                End Function)
        End Function
    End Class
End Namespace

Namespace ESRI.ArcGIS.SpatialAnalystUI
    Public Class RasterSettings
        Inherits GeoAnalyst.RasterEnvironment
    End Class
End Namespace
