' Stand-in for the map program itself (ArcMapUI, Carto): the application, which opens a folder as its
' document, makes the extensions and commands and routes clicks and mouse events; its document, map
' and invalid area.
Imports System.IO
Imports System.Globalization
Imports System.Reflection
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.ArcMapUI
    Public Class MxApplication
        Implements Framework.IApplication, IExtensionManager
        Private Const DocumentFile As String = "document.txt"
        Private ReadOnly m_Types As New Dictionary(Of String, Type)
        Private ReadOnly m_Extensions As New List(Of IExtension)
        Private ReadOnly m_ExtensionIds As New Dictionary(Of String, IExtension)
        Private ReadOnly m_Commands As New Dictionary(Of String, ICommand)
        Private m_Folder As String
        Public ReadOnly Property Document As New MxDocument
        Public ReadOnly Property MenuItems As New List(Of ICommand)
        Public ReadOnly Property ToolbarItems As New List(Of Object)
        Public ReadOnly Property CurrentTool As ITool
        ''' <summary>Raised when the code refreshes the view; the window repaints.</summary>
        Public Event Refreshed()

        Public Sub New(ByVal extensionAssembly As Assembly)
            For Each t In {GetType(Editor.Editor)}.Concat(extensionAssembly.GetExportedTypes())
                Dim id = t.GetCustomAttribute(Of Runtime.InteropServices.ProgIdAttribute)()
                If id IsNot Nothing AndAlso t.IsClass AndAlso Not t.IsAbstract Then m_Types(id.Value) = t
            Next
            AddHandler Document.Map.Refreshed, Sub() RaiseEvent Refreshed()
        End Sub

        Public ReadOnly Property Folder As String
            Get
                Return m_Folder
            End Get
        End Property

        Private ReadOnly Property IApplication_Document As Object Implements Framework.IApplication.Document
            Get
                Return Document
            End Get
        End Property
        Public ReadOnly Property hWnd As Integer Implements Framework.IApplication.hWnd
            Get
                ' This stub gives 0 as the window handle, where ArcMap returns the handle of its
                ' main window.
                Return 0
            End Get
        End Property

        Public Sub Open(ByVal folder As String)
            m_Folder = Path.GetFullPath(folder)
            If m_Extensions.Count = 0 Then
                For Each kv In m_Types
                    If GetType(IExtension).IsAssignableFrom(kv.Value) Then
                        Dim ext As IExtension = Activator.CreateInstance(kv.Value)
                        m_Extensions.Add(ext)
                        m_ExtensionIds(kv.Key) = ext
                    End If
                Next
                For Each ext In m_Extensions
                    ext.Startup(Me)
                Next
                Dim menu As IMenuDef = Activator.CreateInstance(m_Types("clsMenu_NET.clsMenu"))
                For i = 0 To menu.ItemCount - 1
                    MenuItems.Add(MakeItem(ItemId(AddressOf menu.GetItemInfo, i)))
                Next
                Dim bar As IToolBarDef = Activator.CreateInstance(m_Types("clsToolBar_NET.clsToolBar"))
                For i = 0 To bar.ItemCount - 1
                    Dim id = ItemId(AddressOf bar.GetItemInfo, i)
                    ToolbarItems.Add(If(id = "clsMenu_NET.clsMenu", menu, MakeItem(id)))
                Next
            End If
            Dim map = Document.Map
            map.Clear()
            Dim doc = Path.Combine(m_Folder, DocumentFile)
            Dim saved = File.Exists(doc)
            Dim lines = If(saved, File.ReadAllLines(doc), {})
            Dim layers As New List(Of ILayer)
            If saved Then
                For Each f In lines.Select(Function(l) l.Split(ControlChars.Tab)).Where(Function(l) l(0) = "layer")
                    layers.Add(If(f(1) = "F", FeatureLayer(f(3), f(4)), RasterLayer(f(3))))
                    layers.Last().Name = f(2)
                Next
            Else
                For Each p In Directory.GetFiles(m_Folder).OrderBy(Function(n) n, StringComparer.Ordinal)
                    Dim name = Path.GetFileNameWithoutExtension(p)
                    Select Case Path.GetExtension(p).ToLowerInvariant()
                        Case ".shp" : layers.Add(FeatureLayer(m_Folder, name))
                        Case ".asc" : layers.Add(RasterLayer(p))
                        Case Else : Continue For
                    End Select
                    layers.Last().Name = name
                Next
            End If
            For i = layers.Count - 1 To 0 Step -1
                map.AddLayer(layers(i))
            Next
            Dim prj = Directory.GetFiles(m_Folder, "*.prj").OrderBy(Function(n) n, StringComparer.Ordinal).FirstOrDefault()
            map.MapUnits = If(prj Is Nothing, esriUnits.esriUnknownUnits, UnitsOf(File.ReadAllText(prj)))
            Dim stream As VariantStream = Nothing
            For Each f In lines.Select(Function(l) l.Split({ControlChars.Tab}, 3))
                If f(0) = "extension" Then
                    If stream IsNot Nothing Then stream.LoadInto(m_Extensions)
                    stream = New VariantStream(f(1))
                ElseIf f(0) = "value" Then
                    stream.Values.Add(If(f(1) = "", Nothing, Convert.ChangeType(f(2), Type.GetType(f(1)), CultureInfo.InvariantCulture)))
                End If
            Next
            If stream IsNot Nothing Then stream.LoadInto(m_Extensions)
        End Sub

        ''' <summary>File > Save: the layers in order with their sources, then each persisting extension's values.</summary>
        Public Sub Save()
            Dim out As New List(Of String)
            Dim map = Document.Map
            For i = 0 To map.LayerCount - 1
                Dim layer = map.Layer(i)
                If TypeOf layer Is IFeatureLayer Then
                    Dim ds As IDataset = CType(layer, IFeatureLayer).FeatureClass
                    out.Add(String.Join(ControlChars.Tab, "layer", "F", layer.Name, ds.Workspace.PathName, ds.Name))
                Else
                    Dim source As String = CObj(layer).FilePath
                    If String.IsNullOrEmpty(source) Then
                        source = Path.Combine(m_Folder, layer.Name & ".asc")
                        CObj(layer).SaveAs(source)
                    End If
                    out.Add(String.Join(ControlChars.Tab, "layer", "R", layer.Name, source))
                End If
            Next
            For Each ext In m_Extensions.OfType(Of IPersistVariant)()
                Dim stream As New VariantStream(CStr(ext.ID.Value))
                ext.Save(stream)
                out.Add("extension" & ControlChars.Tab & stream.Id)
                For Each v In stream.Values
                    out.Add(String.Join(ControlChars.Tab, "value", If(v Is Nothing, "", v.GetType().FullName), Convert.ToString(v, CultureInfo.InvariantCulture)))
                Next
            Next
            File.WriteAllLines(Path.Combine(m_Folder, DocumentFile), out)
        End Sub

        Private Shared Function FeatureLayer(ByVal folder As String, ByVal name As String) As ILayer
            Dim ws As IFeatureWorkspace = CType(New DataSourcesFile.ShapefileWorkspaceFactory(), IWorkspaceFactory).OpenFromFile(folder, 0)
            Dim layer As IFeatureLayer = New Carto.FeatureLayer
            layer.FeatureClass = ws.OpenFeatureClass(name)
            Return layer
        End Function
        Private Shared Function RasterLayer(ByVal file As String) As ILayer
            Dim layer As IRasterLayer = New Carto.RasterLayer
            layer.CreateFromFilePath(file)
            Return layer
        End Function
        ''' <summary>The linear unit of a projection file: its last UNIT (a projected system's follows its geographic one).</summary>
        Private Shared Function UnitsOf(ByVal prj As String) As esriUnits
            Dim m = Text.RegularExpressions.Regex.Matches(prj, "UNIT\[""([^""]*)""", Text.RegularExpressions.RegexOptions.IgnoreCase)
            Dim unit = If(m.Count = 0, "", m(m.Count - 1).Groups(1).Value.ToLowerInvariant())
            If unit.Contains("foot") OrElse unit.Contains("feet") Then Return esriUnits.esriFeet
            If unit.StartsWith("kilomet") Then Return esriUnits.esriKilometers
            If unit.StartsWith("met") Then Return esriUnits.esriMeters
            If unit.StartsWith("degree") Then Return esriUnits.esriDecimalDegrees
            Return esriUnits.esriUnknownUnits
        End Function

        Private Class ItemDef
            Implements IItemDef
            Public Property ID As String Implements IItemDef.ID
            Public Property Group As Boolean Implements IItemDef.Group
        End Class
        Private Shared Function ItemId(ByVal getItemInfo As Action(Of Integer, IItemDef), ByVal pos As Integer) As String
            Dim def As New ItemDef
            getItemInfo(pos, def)
            Return def.ID
        End Function
        Private Function MakeItem(ByVal progId As String) As ICommand
            Dim command As ICommand = Activator.CreateInstance(m_Types(progId))
            m_Commands(progId) = command
            command.OnCreate(Me)
            Return command
        End Function
        Public Function Command(ByVal progId As String) As ICommand
            Return m_Commands(progId)
        End Function

        Public Sub Click(ByVal command As ICommand)
            If TypeOf command Is ITool AndAlso command IsNot _CurrentTool Then
                If _CurrentTool IsNot Nothing Then _CurrentTool.Deactivate()
                _CurrentTool = command
            End If
            command.OnClick()
        End Sub
        Public Sub MouseDown(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
            ' Here, and in MouseMove and MouseUp, shift is always passed as 0, where ArcMap passes
            ' which of Shift, Ctrl and Alt are held, so a tool never sees a modifier key.
            If _CurrentTool IsNot Nothing Then _CurrentTool.OnMouseDown(button, 0, x, y)
        End Sub
        Public Sub MouseMove(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
            If _CurrentTool IsNot Nothing Then _CurrentTool.OnMouseMove(button, 0, x, y)
        End Sub
        Public Sub MouseUp(ByVal button As Integer, ByVal x As Integer, ByVal y As Integer)
            If _CurrentTool IsNot Nothing Then _CurrentTool.OnMouseUp(button, 0, x, y)
        End Sub
        Public Sub DblClick()
            If _CurrentTool IsNot Nothing Then _CurrentTool.OnDblClick()
        End Sub
        Public Sub ContextMenu(ByVal x As Integer, ByVal y As Integer)
            ' The tool's answer is not used and no default menu is ever shown, unlike ArcMap,
            ' which shows its own context menu when the tool returns False.
            If _CurrentTool IsNot Nothing Then _CurrentTool.OnContextMenu(x, y)
        End Sub
        Public Sub RemoveLayer(ByVal layer As ILayer)
            Document.Map.DeleteLayer(layer)
        End Sub

        ''' <summary>The program's Select Features tool: no extension tool is current, and a click selects.</summary>
        Public Sub SelectFeatures()
            If _CurrentTool IsNot Nothing Then _CurrentTool.Deactivate()
            _CurrentTool = Nothing
        End Sub
        ''' <summary>A Select Features click: each feature layer selects what lies within 3 pixels of it.</summary>
        Public Sub SelectAt(ByVal x As Integer, ByVal y As Integer)
            Dim t = Document.Map.ScreenDisplay.DisplayTransformation
            Dim p = t.ToMapPoint(x, y)
            Dim filter As ISpatialFilter = New SpatialFilter
            filter.Geometry = CType(p, Geometry.ITopologicalOperator).Buffer(t.ToMapPoint(x + 3, y).X - p.X)
            filter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            For i = 0 To Document.Map.LayerCount - 1
                If TypeOf Document.Map.Layer(i) Is IFeatureSelection Then CType(Document.Map.Layer(i), IFeatureSelection).SelectFeatures(filter, esriSelectionResultEnum.esriSelectionResultNew, False)
            Next
            Document.Map.Refresh()
        End Sub

        Public Function FindExtensionByCLSID(ByVal extensionCLSID As UID) As IExtension Implements Framework.IApplication.FindExtensionByCLSID
            Dim ext As IExtension = Nothing
            m_ExtensionIds.TryGetValue(CStr(extensionCLSID.Value), ext)
            Return ext
        End Function
        Public Function FindExtensionByName(ByVal extensionName As String) As IExtension Implements Framework.IApplication.FindExtensionByName
            Return m_Extensions.FirstOrDefault(Function(e) e.Name = extensionName)
        End Function
        Public Function FindExtension(ByVal nameOrID As Object) As IExtension Implements IExtensionManager.FindExtension
            If TypeOf nameOrID Is UID Then Return FindExtensionByCLSID(nameOrID)
            Return FindExtensionByName(CStr(nameOrID))
        End Function
        Public ReadOnly Property Extension(ByVal index As Integer) As IExtension Implements IExtensionManager.Extension
            Get
                Return m_Extensions(index)
            End Get
        End Property
        Public ReadOnly Property ExtensionCount As Integer Implements IExtensionManager.ExtensionCount
            Get
                Return m_Extensions.Count
            End Get
        End Property

        ''' <summary>One extension's saved values, in the order it wrote them.</summary>
        Private Class VariantStream
            Implements IVariantStream
            Public ReadOnly Id As String
            Public ReadOnly Values As New List(Of Object)
            Private m_Pos As Integer
            Public Sub New(ByVal id As String)
                Me.Id = id
            End Sub
            Public Function Read() As Object Implements IVariantStream.Read
                m_Pos += 1
                Return Values(m_Pos - 1)
            End Function
            Public Sub Write(ByVal value As Object) Implements IVariantStream.Write
                Values.Add(value)
            End Sub
            Public Sub LoadInto(ByVal extensions As List(Of IExtension))
                For Each ext In extensions.OfType(Of IPersistVariant)().Where(Function(e) CStr(e.ID.Value) = Id)
                    ext.Load(Me)
                Next
            End Sub
        End Class
    End Class

    Public Class MxDocument
        Implements IMxDocument
        Public ReadOnly Property Map As New Carto.Map
        ''' <summary>
        ''' FocusMap and ActiveView both give the same map, so this stub has no layout view; in
        ''' ArcMap the active view is the page layout while layout view is shown.
        ''' </summary>
        Public ReadOnly Property FocusMap As IMap Implements IMxDocument.FocusMap
            Get
                Return Map
            End Get
        End Property
        Public ReadOnly Property ActiveView As IActiveView Implements IMxDocument.ActiveView
            Get
                Return Map
            End Get
        End Property
        Public Sub AddLayer(ByVal layer As ILayer) Implements IMxDocument.AddLayer
            Map.AddLayer(layer)
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Carto
    ''' <summary>The focus map and its view. New layers go on top (index 0), as in the map program.</summary>
    Public Class Map
        Implements IMap, IActiveView
        Private ReadOnly m_Layers As New List(Of ILayer)
        Public Event ItemDeleted(ByVal Item As Object)
        Public Event Refreshed()
        Public ReadOnly Property ScreenDisplay As Display.IScreenDisplay Implements IActiveView.ScreenDisplay
        Public Property MapUnits As esriUnits Implements IMap.MapUnits

        Public Sub New()
            ScreenDisplay = New Display.ScreenDisplay(Me)
        End Sub
        Public ReadOnly Property Layer(ByVal index As Integer) As ILayer Implements IMap.Layer
            Get
                Return m_Layers(index)
            End Get
        End Property
        Public ReadOnly Property LayerCount As Integer Implements IMap.LayerCount
            Get
                Return m_Layers.Count
            End Get
        End Property
        Public Sub AddLayer(ByVal layer As ILayer) Implements IMap.AddLayer
            m_Layers.Insert(0, layer)
        End Sub
        Public Sub DeleteLayer(ByVal layer As ILayer) Implements IMap.DeleteLayer
            If m_Layers.Remove(layer) Then RaiseEvent ItemDeleted(layer)
        End Sub
        Public Sub MoveLayer(ByVal layer As ILayer, ByVal toIndex As Integer) Implements IMap.MoveLayer
            m_Layers.Remove(layer)
            m_Layers.Insert(Math.Min(Math.Max(toIndex, 0), m_Layers.Count), layer)
        End Sub
        Friend Sub Clear()
            m_Layers.Clear()
        End Sub
        Public Sub Refresh() Implements IActiveView.Refresh
            RaiseEvent Refreshed()
        End Sub
        Public Sub PartialRefresh(ByVal phase As esriViewDrawPhase, ByVal data As Object, ByVal envelope As Geometry.IEnvelope) Implements IActiveView.PartialRefresh
            ' The phase, data and envelope are ignored and the whole view is redrawn, where ArcMap
            ' redraws only the given phase within the envelope.
            Refresh()
        End Sub
    End Class

    Public Class InvalidArea
        Implements IInvalidArea
        Public Property Display As ESRI.ArcGIS.Display.IDisplay Implements IInvalidArea.Display
        ''' <summary>
        ''' Objects added to the area are ignored in this stub, while ArcMap adds each one's extent
        ''' to the area it will redraw.
        ''' </summary>
        Public Sub Add(ByVal obj As Object) Implements IInvalidArea.Add
        End Sub
        Public Sub Invalidate(ByVal screenCache As Short) Implements IInvalidArea.Invalidate
            ' The whole map is redrawn whatever was added and screenCache is ignored, unlike
            ' ArcMap, which redraws just the invalid area on the given cache; a Display that is
            ' not this stub's ScreenDisplay gets no redraw at all.
            If TypeOf Display Is ESRI.ArcGIS.Display.ScreenDisplay Then CType(Display, ESRI.ArcGIS.Display.ScreenDisplay).Map.Refresh()
        End Sub
    End Class
End Namespace
