' The host window: a thin WinForms front on the stand-in application (MxApplication). It shows the
' toolbar and menu, the layers list and a plain drawing of the map, and forwards clicks and mouse events.
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI

Public Class MainWindow
    Inherits Form
    Private ReadOnly m_App As MxApplication
    Private ReadOnly m_Map As New MapPanel With {.Dock = DockStyle.Fill, .BackColor = Color.White}
    Private ReadOnly m_LayerList As New ListBox With {.Dock = DockStyle.Fill}
    Private ReadOnly m_Shown As New List(Of ILayer)
    Private ReadOnly m_Items As New Dictionary(Of ToolStripItem, ICommand)
    Private Shared ReadOnly Colours As Color() = {Color.Black, Color.Blue, Color.SaddleBrown, Color.Green, Color.Purple}

    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        Dim app As New MxApplication(GetType(RoadSedimentAnalyst.clsExt).Assembly)
        app.Open(If(args.Length > 0, args(0), Environment.CurrentDirectory))
        Application.Run(New MainWindow(app))
    End Sub

    Public Sub New(ByVal app As MxApplication)
        m_App = app
        Text = app.Folder
        Size = New Size(1100, 750)
        Dim file As New ToolStripMenuItem("File")
        file.DropDownItems.Add("Save", Nothing, Sub() m_App.Save())
        file.DropDownItems.Add("Exit", Nothing, Sub() Close())
        Dim menu As New MenuStrip
        menu.Items.Add(file)
        Dim bar As New ToolStrip
        bar.Items.Add("Select", Nothing, Sub() m_App.SelectFeatures())
        For Each item In app.ToolbarItems
            If TypeOf item Is IMenuDef Then
                Dim drop As New ToolStripDropDownButton(CType(item, IMenuDef).Caption)
                For Each c In app.MenuItems
                    drop.DropDownItems.Add(CommandItem(New ToolStripMenuItem, c))
                Next
                bar.Items.Add(drop)
            ElseIf TypeOf item Is IToolControl Then
                Dim box = Control.FromHandle(New IntPtr(CType(item, IToolControl).hWnd))
                box.MinimumSize = box.Size
                bar.Items.Add(New ToolStripControlHost(box))
            Else
                bar.Items.Add(CommandItem(New ToolStripButton, item))
            End If
        Next
        Dim remove As New Button With {.Text = "Remove", .Dock = DockStyle.Bottom}
        AddHandler remove.Click, Sub()
                                     If m_LayerList.SelectedIndex >= 0 Then m_App.RemoveLayer(m_Shown(m_LayerList.SelectedIndex))
                                     m_Map.Invalidate()
                                 End Sub
        Dim side As New Panel With {.Dock = DockStyle.Left, .Width = 200}
        side.Controls.Add(m_LayerList)
        side.Controls.Add(remove)
        Controls.AddRange({m_Map, side, bar, menu})
        MainMenuStrip = menu
        AddHandler m_Map.MouseDown, Sub(s, e)
                                        If m_App.CurrentTool Is Nothing AndAlso e.Button = MouseButtons.Left Then m_App.SelectAt(e.X, e.Y)
                                        m_App.MouseDown(ButtonOf(e), e.X, e.Y)
                                        If e.Button = MouseButtons.Right Then m_App.ContextMenu(e.X, e.Y)
                                    End Sub
        AddHandler m_Map.MouseMove, Sub(s, e) m_App.MouseMove(ButtonOf(e), e.X, e.Y)
        AddHandler m_Map.MouseUp, Sub(s, e) m_App.MouseUp(ButtonOf(e), e.X, e.Y)
        AddHandler m_Map.DoubleClick, Sub() m_App.DblClick()
        AddHandler m_Map.Resize, Sub() CType(app.Document.Map.ScreenDisplay, ESRI.ArcGIS.Display.ScreenDisplay).SetViewSize(m_Map.ClientSize.Width, m_Map.ClientSize.Height)
        AddHandler m_Map.Paint, AddressOf PaintMap
        AddHandler app.Refreshed, Sub() m_Map.Invalidate()
        AddHandler Application.Idle, AddressOf UpdateState
    End Sub

    Private Function CommandItem(ByVal item As ToolStripItem, ByVal command As ICommand) As ToolStripItem
        item.Text = command.Caption
        m_Items(item) = command
        AddHandler item.Click, Sub()
                                   m_App.Click(command)
                                   ' Mono leaves the window disabled when a modal dialog ends by hiding.
                                   Enabled = False
                                   Enabled = True
                               End Sub
        Return item
    End Function

    Private Shared Function ButtonOf(ByVal e As MouseEventArgs) As Integer
        Return If(e.Button = MouseButtons.Left, 1, If(e.Button = MouseButtons.Right, 2, If(e.Button = MouseButtons.Middle, 4, 0)))
    End Function

    ''' <summary>Re-reads each command's Enabled and the map's layers whenever the window idles.</summary>
    Private Sub UpdateState(ByVal sender As Object, ByVal e As EventArgs)
        For Each kv In m_Items
            kv.Key.Enabled = kv.Value.Enabled
            If TypeOf kv.Key Is ToolStripButton Then CType(kv.Key, ToolStripButton).Checked = kv.Value Is m_App.CurrentTool
        Next
        Dim map = m_App.Document.Map
        Dim layers = Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i)).ToList()
        Dim names = layers.Select(Function(l) l.Name).ToList()
        If layers.SequenceEqual(m_Shown) AndAlso names.SequenceEqual(m_LayerList.Items.Cast(Of String)()) Then Return
        m_Shown.Clear()
        m_Shown.AddRange(layers)
        m_LayerList.Items.Clear()
        m_LayerList.Items.AddRange(names.ToArray())
    End Sub

    ''' <summary>Draws the feature layers, bottom layer first, their selection highlighted; rasters are skipped.</summary>
    Private Sub PaintMap(ByVal sender As Object, ByVal e As PaintEventArgs)
        Dim map = m_App.Document.Map
        Dim t = map.ScreenDisplay.DisplayTransformation
        Dim o = t.ToMapPoint(0, 0), u = t.ToMapPoint(1000, 0)
        Dim s = (u.X - o.X) / 1000
        Dim toPixel = Function(p As IPoint) New PointF(CSng((p.X - o.X) / s), CSng((o.Y - p.Y) / s))
        For i = map.LayerCount - 1 To 0 Step -1
            ' Layers are drawn whatever their Visible says, unlike ArcMap, which leaves hidden
            ' layers undrawn.
            Dim layer = TryCast(map.Layer(i), IFeatureLayer)
            If layer Is Nothing Then Continue For
            Dim selected As New HashSet(Of Integer)
            If TypeOf layer Is IFeatureSelection Then
                Dim rows As ICursor = Nothing
                CType(layer, IFeatureSelection).SelectionSet.Search(Nothing, False, rows)
                Dim row = rows.NextRow()
                While row IsNot Nothing
                    selected.Add(row.OID)
                    row = rows.NextRow()
                End While
            End If
            ' Each layer gets a fixed colour chosen by its index, and selected features a cyan
            ' pen, whatever the layer's renderer holds; ArcMap draws a feature layer with its
            ' renderer's symbols.
            Using pen As New Pen(Colours(i Mod Colours.Length)), highlight As New Pen(Color.Cyan, 3)
                Dim features = layer.FeatureClass.Search(Nothing, False)
                Dim feature = features.NextFeature()
                While feature IsNot Nothing
                    DrawShape(e.Graphics, toPixel, feature.Shape, If(selected.Contains(feature.OID), highlight, pen))
                    feature = features.NextFeature()
                End While
            End Using
        Next
        ' The current tool's Refresh is given 0 as its device context here, where ArcMap passes
        ' the display's hDC.
        If m_App.CurrentTool IsNot Nothing Then m_App.CurrentTool.Refresh(0)
    End Sub

    Private Shared Sub DrawShape(ByVal g As Graphics, ByVal toPixel As Func(Of IPoint, PointF), ByVal shape As IGeometry, ByVal pen As Pen)
        If shape Is Nothing OrElse shape.IsEmpty Then Return
        If TypeOf shape Is IPoint Then
            Dim p = toPixel(shape)
            g.DrawRectangle(pen, p.X - 3, p.Y - 3, 6, 6)
        ElseIf TypeOf shape Is IGeometryCollection AndAlso CType(shape, IGeometryCollection).GeometryCount > 1 Then
            Dim parts = CType(shape, IGeometryCollection)
            For i = 0 To parts.GeometryCount - 1
                DrawShape(g, toPixel, parts.Geometry(i), pen)
            Next
        ElseIf TypeOf shape Is IPointCollection Then
            Dim points = CType(shape, IPointCollection)
            Dim pixels = Enumerable.Range(0, points.PointCount).Select(Function(i) toPixel(points.Point(i))).ToArray()
            If pixels.Length > 1 AndAlso shape.GeometryType <> esriGeometryType.esriGeometryMultipoint Then
                g.DrawLines(pen, pixels)
            Else
                For Each p In pixels
                    g.DrawRectangle(pen, p.X - 3, p.Y - 3, 6, 6)
                Next
            End If
        End If
    End Sub

    Private Class MapPanel
        Inherits Panel
        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub
    End Class
End Class
