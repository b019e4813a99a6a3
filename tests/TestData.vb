Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

''' <summary>Test folders made through the stand-in: shapefiles in meters and an .asc DEM.</summary>
Public Module TestData
    Public Const MeterPrj As String = "PROJCS[""Test_UTM"",GEOGCS[""GCS_WGS_1984"",DATUM[""D_WGS_1984"",SPHEROID[""WGS_1984"",6378137.0,298.257223563]],PRIMEM[""Greenwich"",0.0],UNIT[""Degree"",0.0174532925199433]],PROJECTION[""Transverse_Mercator""],UNIT[""Meter"",1.0]]"

    Public Function NewFolder() As String
        Dim folder = IO.Path.Combine(IO.Path.GetTempPath(), "rsa" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>A new shapefile with the given integer fields (text fields end in $), and its .prj in meters.</summary>
    Public Function CreateClass(ByVal folder As String, ByVal name As String, ByVal type As esriGeometryType, ByVal ParamArray intFields() As String) As IFeatureClass
        Dim fields As IFieldsEdit = New Fields
        Dim geomDef As IGeometryDefEdit = New GeometryDef
        geomDef.GeometryType = type
        Dim shape As IFieldEdit = New Field
        shape.Name = "Shape"
        shape.Type = esriFieldType.esriFieldTypeGeometry
        shape.GeometryDef = geomDef
        fields.AddField(shape)
        For Each fieldName In intFields
            Dim f As IFieldEdit = New Field
            f.Name = fieldName.TrimEnd("$"c)
            f.Type = If(fieldName.EndsWith("$"), esriFieldType.esriFieldTypeString, esriFieldType.esriFieldTypeInteger)
            fields.AddField(f)
        Next
        Dim ws As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(folder, 0)
        IO.File.WriteAllText(IO.Path.Combine(folder, name & ".prj"), MeterPrj)
        Return ws.CreateFeatureClass(name, fields, Nothing, Nothing, esriFeatureType.esriFTSimple, "Shape", "")
    End Function

    Public Function Pt(ByVal x As Double, ByVal y As Double) As IPoint
        Dim p As IPoint = New Point
        p.X = x
        p.Y = y
        Return p
    End Function

    ''' <summary>A polyline through the given x, y pairs.</summary>
    Public Function Line(ByVal ParamArray xy() As Double) As IPolyline
        Dim pl As IPointCollection = New Polyline
        For i = 0 To xy.Length - 1 Step 2
            pl.AddPoint(Pt(xy(i), xy(i + 1)))
        Next
        Return pl
    End Function

    ''' <summary>Stores a feature; values are field name / value pairs.</summary>
    Public Function Add(ByVal fc As IFeatureClass, ByVal shape As IGeometry, ByVal ParamArray values() As Object) As IFeature
        Dim f = fc.CreateFeature()
        f.Shape = shape
        For i = 0 To values.Length - 1 Step 2
            f.Value(fc.FindField(CStr(values(i)))) = values(i + 1)
        Next
        f.Store()
        Return f
    End Function

    ''' <summary>An ESRI ASCII grid; z gives the height at a cell centre, Nothing for NoData.</summary>
    Public Sub WriteDem(ByVal folder As String, ByVal name As String, ByVal cols As Integer, ByVal rows As Integer, ByVal cell As Double, ByVal z As Func(Of Double, Double, Double?))
        Dim text As New Text.StringBuilder
        text.AppendLine("ncols " & cols).AppendLine("nrows " & rows).AppendLine("xllcorner 0").AppendLine("yllcorner 0")
        text.AppendLine("cellsize " & cell.ToString(Globalization.CultureInfo.InvariantCulture)).AppendLine("NODATA_value -9999")
        For row = rows - 1 To 0 Step -1
            Dim r = row
            Dim values = Enumerable.Range(0, cols).Select(Function(c) If(z((c + 0.5) * cell, (r + 0.5) * cell), -9999.0).ToString(Globalization.CultureInfo.InvariantCulture))
            text.AppendLine(String.Join(" ", values))
        Next
        IO.File.WriteAllText(IO.Path.Combine(folder, name & ".asc"), text.ToString())
    End Sub

    ''' <summary>A polyline with one part for each array of x, y pairs.</summary>
    Public Function Parts(ByVal ParamArray paths()() As Double) As IPolyline
        Dim pl As IGeometryCollection = New Polyline
        For Each xy In paths
            pl.AddGeometry(Line(xy))
        Next
        Return pl
    End Function

    Public Function Height(ByVal x As Double, ByVal y As Double) As Double
        Return 100 + 0.1 * Math.Abs(x - 200) + 0.05 * y
    End Function

    ''' <summary>The DEM's value at a point: the height at the centre of its 10 m cell.</summary>
    Public Function CellHeight(ByVal x As Double, ByVal y As Double) As Double
        Return Height(Math.Floor(x / 10) * 10 + 5, Math.Floor(y / 10) * 10 + 5)
    End Function

    ''' <summary>
    ''' 400 m square in meters, vertices on cell centres: a valley along x = 200 falling to the
    ''' south with a stream in it; road A running downhill across the valley, road B drawn uphill
    ''' from A's lower end, a two-part road D, and road E ending inside A; one culvert.
    ''' </summary>
    Public Function Standard() As String
        Dim folder = NewFolder()
        WriteDem(folder, "dem", 40, 40, 10, Function(x, y) Height(x, y))
        Dim streams = CreateClass(folder, "streams", esriGeometryType.esriGeometryPolyline)
        Add(streams, Line(200, 0, 200, 400))
        Dim roads = CreateClass(folder, "roads", esriGeometryType.esriGeometryPolyline, "grade", "width", "surface$")
        Add(roads, Line(65, 255, 335, 245), "grade", 3, "width", 14, "surface", "P")
        Add(roads, Line(355, 105, 335, 245), "grade", 5, "width", 10, "surface", "G6")
        Add(roads, Parts({105, 345, 105, 305}, {125, 345, 125, 305}), "grade", 7, "width", 12, "surface", "DO")
        Add(roads, Line(165, 355, 165, 255 - 10 * 100 / 270), "grade", 9, "width", 16, "surface", "N")
        Dim culverts = CreateClass(folder, "culverts", esriGeometryType.esriGeometryPoint)
        Add(culverts, Pt(280, 245))
        Return folder
    End Function

    ''' <summary>Standard with more roads (grade 2, width 12), each given by its x, y pairs.</summary>
    Public Function WithRoads(ByVal ParamArray lines()() As Double) As String
        Dim folder = Standard()
        Dim ws As IFeatureWorkspace = New ShapefileWorkspaceFactory().OpenFromFile(folder, 0)
        Dim roads = ws.OpenFeatureClass("roads")
        For Each xy In lines
            Add(roads, Line(xy), "grade", 2, "width", 12)
        Next
        Return folder
    End Function

    ''' <summary>Road G whose lower end (305, 345) starts two roads, H1 and H2.</summary>
    Public Function Branch() As String
        Return WithRoads({305, 385, 305, 345}, {305, 345, 255, 325}, {305, 345, 305, 295})
    End Function

    ''' <summary>Road G running on into road H at the node (305, 345).</summary>
    Public Function Chain() As String
        Return WithRoads({305, 385, 305, 345}, {305, 345, 265, 365})
    End Function

    ''' <summary>A shapefile as saved on disk: each feature's vertices and attributes.</summary>
    Public Function Rows(ByVal folder As String, ByVal name As String) As List(Of NetTopologySuite.Features.Feature)
        Return NetTopologySuite.IO.Esri.Shapefile.ReadAllFeatures(IO.Path.Combine(folder, name & ".shp")).ToList()
    End Function
End Module
