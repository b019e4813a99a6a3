' Stand-in for the map program's display (Display, Carto): the screen display and its transformation
' from the host window's pixels to map coordinates; symbols, colours and the simple renderer are plain
' property holders and their drawing calls do nothing.
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto

Namespace ESRI.ArcGIS.Display
    ''' <summary>The map view's display; also its transformation, which fits the full extent of the map's
    ''' layers (expanded by 5%) into the view's pixels, keeping the aspect ratio, y growing downward.</summary>
    Public Class ScreenDisplay
        Implements IScreenDisplay, IDisplayTransformation
        Friend ReadOnly Map As Carto.Map
        Private m_Width As Integer = 800, m_Height As Integer = 600
        Friend Sub New(ByVal map As Carto.Map)
            Me.Map = map
        End Sub
        ''' <summary>The host window tells the view's size in pixels (800 by 600 until it does).</summary>
        Public Sub SetViewSize(ByVal width As Integer, ByVal height As Integer)
            m_Width = Math.Max(width, 1)
            m_Height = Math.Max(height, 1)
        End Sub
        ''' <summary>
        ''' This is always 0 here. ArcObjects returns the handle of the display's device context,
        ''' which drawing calls use.
        ''' </summary>
        Public ReadOnly Property hDC As Integer Implements IDisplay.hDC
            Get
                Return 0
            End Get
        End Property
        Public ReadOnly Property DisplayTransformation As IDisplayTransformation Implements IDisplay.DisplayTransformation
            Get
                Return Me
            End Get
        End Property
        ''' <summary>
        ''' StartDrawing and FinishDrawing are empty here. In ArcObjects, they prepare and then
        ''' release the device context that symbols draw to.
        ''' </summary>
        Public Sub StartDrawing(ByVal hDC As Integer, ByVal cacheID As Short) Implements IDisplay.StartDrawing
        End Sub
        Public Sub FinishDrawing() Implements IDisplay.FinishDrawing
        End Sub

        Private Shared Function ExtentOf(ByVal layer As ILayer) As IEnvelope
            Dim source As Object = layer
            If TypeOf layer Is IFeatureLayer Then source = CType(layer, IFeatureLayer).FeatureClass
            If TypeOf layer Is IRasterLayer AndAlso Not TypeOf layer Is IGeoDataset Then source = CType(layer, IRasterLayer).Raster
            If TypeOf source Is IGeoDataset Then Return CType(source, IGeoDataset).Extent
            If TypeOf source Is DataSourcesRaster.IRasterProps Then Return CType(source, DataSourcesRaster.IRasterProps).Extent
            Return Nothing
        End Function
        ''' <summary>The view's centre in map units and its map units per pixel.</summary>
        Private Sub View(ByRef cx As Double, ByRef cy As Double, ByRef scale As Double)
            Dim x0 = Double.MaxValue, y0 = Double.MaxValue, x1 = Double.MinValue, y1 = Double.MinValue
            For i = 0 To Map.LayerCount - 1
                Dim e = ExtentOf(Map.Layer(i))
                If e Is Nothing OrElse e.IsEmpty Then Continue For
                x0 = Math.Min(x0, e.XMin) : y0 = Math.Min(y0, e.YMin)
                x1 = Math.Max(x1, e.XMax) : y1 = Math.Max(y1, e.YMax)
            Next
            If x0 > x1 Then x0 = 0 : y0 = 0 : x1 = 1 : y1 = 1
            cx = (x0 + x1) / 2 : cy = (y0 + y1) / 2
            scale = Math.Max((x1 - x0) / m_Width, (y1 - y0) / m_Height) * 1.05
            If scale = 0 Then scale = 1
        End Sub
        Public Function ToMapPoint(ByVal x As Integer, ByVal y As Integer) As IPoint Implements IDisplayTransformation.ToMapPoint
            Dim cx, cy, scale As Double
            View(cx, cy, scale)
            Dim p As IPoint = New Geometry.Point
            p.X = cx + (x - m_Width / 2) * scale
            p.Y = cy - (y - m_Height / 2) * scale
            Return p
        End Function
        Public Sub FromMapPoint(ByVal mapPoint As IPoint, ByRef x As Integer, ByRef y As Integer) Implements IDisplayTransformation.FromMapPoint
            Dim cx, cy, scale As Double
            View(cx, cy, scale)
            x = CInt(Math.Round((mapPoint.X - cx) / scale + m_Width / 2))
            y = CInt(Math.Round((cy - mapPoint.Y) / scale + m_Height / 2))
        End Sub
    End Class

    Public MustInherit Class SymbolBase
        Implements ISymbol
        Public Property ROP2 As esriRasterOpCode Implements ISymbol.ROP2
        Public Sub SetupDC(ByVal hDC As Integer, ByVal transformation As IDisplayTransformation) Implements ISymbol.SetupDC
        End Sub
        Public Sub ResetDC() Implements ISymbol.ResetDC
        End Sub
        Public Sub Draw(ByVal geometry As IGeometry) Implements ISymbol.Draw
        End Sub
    End Class
    Public MustInherit Class MarkerSymbolBase
        Inherits SymbolBase
        Implements IMarkerSymbol
        Public Property Color As IColor Implements IMarkerSymbol.Color
        Public Property Size As Double Implements IMarkerSymbol.Size
    End Class
    Public Class SimpleMarkerSymbol
        Inherits MarkerSymbolBase
        Implements ISimpleMarkerSymbol
    End Class
    Public Class ArrowMarkerSymbol
        Inherits MarkerSymbolBase
        Implements IArrowMarkerSymbol
        Public Property Length As Double Implements IArrowMarkerSymbol.Length
        Public Property Width As Double Implements IArrowMarkerSymbol.Width
    End Class
    Public Class CartographicLineSymbol
        Inherits SymbolBase
        Implements ILineSymbol, ILineProperties
        Public Property Color As IColor Implements ILineSymbol.Color
        Public Property Width As Double = 1 Implements ILineSymbol.Width
        Public Property LineDecoration As ILineDecoration Implements ILineProperties.LineDecoration
    End Class
    Public Class RgbColor
        Implements IRgbColor
        Public Property RGB As Integer Implements IColor.RGB
    End Class
    Public Class LineDecoration
        Implements ILineDecoration
        Public ReadOnly Property Elements As New List(Of ILineDecorationElement)
        Public Sub AddElement(ByVal element As ILineDecorationElement) Implements ILineDecoration.AddElement
            Elements.Add(element)
        End Sub
    End Class
    Public Class SimpleLineDecorationElement
        Implements ISimpleLineDecorationElement
        Public Property MarkerSymbol As IMarkerSymbol Implements ISimpleLineDecorationElement.MarkerSymbol
        Public ReadOnly Property Positions As New List(Of Double)
        Public Sub AddPosition(ByVal position As Double) Implements ISimpleLineDecorationElement.AddPosition
            Positions.Add(position)
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    ''' <summary>A new renderer draws with a black line symbol.</summary>
    Public Class SimpleRenderer
        Implements ISimpleRenderer, IFeatureRenderer
        Public Property Symbol As Display.ISymbol = New Display.CartographicLineSymbol With {.Color = New Display.RgbColor} Implements ISimpleRenderer.Symbol
    End Class
End Namespace
