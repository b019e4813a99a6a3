' Stand-in for the map program itself: the application, its document, map and view, the editor,
' progress dialogs, cursors, symbols and the catalog dialog (Framework, ArcMapUI, Carto, Display,
' Editor, Catalog, CatalogUI). Plain stand-ins that let the extension's code run.
Namespace ESRI.ArcGIS.esriSystem
    Public Class CancelTracker : End Class
End Namespace
Namespace ESRI.ArcGIS.Framework
    Public Class ProgressDialogFactory : End Class
    Public Class MouseCursor : End Class
    Public Class MouseCursorClass : Inherits MouseCursor : End Class
End Namespace
Namespace ESRI.ArcGIS.Carto
    Public Class Map
        Public Event ItemDeleted(ByVal Item As Object)
    End Class
    Public Class InvalidArea : End Class
    Public Class SimpleRenderer : End Class
End Namespace
Namespace ESRI.ArcGIS.Display
    Public Class SimpleMarkerSymbol : End Class
    Public Class RgbColor : End Class
    Public Class CartographicLineSymbol : End Class
    Public Class ArrowMarkerSymbol : End Class
    Public Class LineDecoration : End Class
    Public Class SimpleLineDecorationElement : End Class
End Namespace
Namespace ESRI.ArcGIS.Catalog
    Public Class GxFilterRasterDatasets : End Class
    Public Class GxFilterFeatureClasses : End Class
End Namespace
Namespace ESRI.ArcGIS.CatalogUI
    Public Class GxDialog : End Class
End Namespace
