Imports ESRI.ArcGIS.esriSystem
Imports RoadSedimentAnalyst

''' <summary>Issue 2: the extension starts in the host; Start, Options, Stop, save and reopen.</summary>
Public Class StartTests
    ''' <summary>
    ''' Joins the captions of the enabled menu items, in menu order and comma-separated, so one
    ''' string comparison checks both which items are enabled and their order.
    ''' </summary>
    Private Function Enabled(ByVal host As Host) As String
        Return String.Join(",", host.App.MenuItems.Where(Function(c) c.Enabled).Select(Function(c) c.Caption))
    End Function

    <Fact> Public Sub OpensFolderWithLayersMenuAndToolbar()
        Dim host As New Host(TestData.Standard())
        Dim map = host.App.Document.FocusMap
        ' Names are sorted so the check does not depend on the map's layer order. Map units come
        ' from the meter .prj. Before Start, only Start and Options are enabled among the 6 menu
        ' items.
        Assert.Equal({"culverts", "dem", "roads", "streams"}, Enumerable.Range(0, map.LayerCount).Select(Function(i) map.Layer(i).Name).OrderBy(Function(n) n).ToArray())
        Assert.Equal(esriUnits.esriMeters, map.MapUnits)
        Assert.Equal(6, host.App.MenuItems.Count)
        Assert.Equal(11, host.App.ToolbarItems.Count)
        Assert.Equal("Start,Options", Enabled(host))
        Assert.NotNull(host.App.FindExtensionByName("RSA Sediment Modeler"))
    End Sub

    <Fact> Public Sub StartStoresTheLayersAndEnablesRoadSetUp()
        Dim host As New Host(TestData.Standard())
        host.Start()
        Assert.True(host.Ext.IsStarted)
        ' Assert.Same checks reference identity: the extension holds the very layer objects in the
        ' map, not copies. Start then disables itself and enables Road SetUp.
        Assert.Same(host.Layer("roads"), host.Ext.RoadLayer)
        Assert.Same(host.Layer("streams"), host.Ext.StreamLayer)
        Assert.Same(host.Layer("culverts"), host.Ext.CulvLayer)
        Assert.Same(host.Layer("dem"), host.Ext.DemLayer)
        Assert.False(host.Cmd("clsStart").Enabled)
        Assert.True(host.Cmd("clsSetUpRoad").Enabled)
    End Sub

    <Fact> Public Sub FinishWithAnEmptySlotIsRefusedAndCancelLeavesItStopped()
        Dim host As New Host(TestData.Standard())
        Dim messages As New List(Of String)
        Ui.Expect("frmSetData", Sub(f)
                                    ' Three Nexts with nothing added step through three slots. The
                                    ' message handler is registered just before the fourth press,
                                    ' the finishing one, which must be refused with a message
                                    ' while the form stays visible. Assert.Single afterwards
                                    ' confirms only one message appeared. Cancel then leaves the
                                    ' extension unstarted, with no road layer and Start still
                                    ' enabled.
                                    For i = 1 To 3
                                        Ui.Press(f, "btnNext")
                                    Next
                                    Ui.ExpectMessage(messages)
                                    Ui.Press(f, "btnNext")
                                    Assert.True(f.Visible)
                                    Ui.Press(f, "btnCancel")
                                End Sub)
        host.Click("clsStart")
        Assert.Single(messages)
        Assert.False(host.Ext.IsStarted)
        Assert.Null(host.Ext.RoadLayer)
        Assert.True(host.Cmd("clsStart").Enabled)
    End Sub

    <Fact> Public Sub OptionsListsTheModelAndSetWritesTheDefaults()
        Dim host As New Host(TestData.Standard())
        Ui.Expect("frmOptions", Sub(f)
                                    ' The form lists the single sediment model and preselects
                                    ' surface G2. Set writes the chosen surface, width and cover
                                    ' into the extension's defaults. Width and cover are stored as
                                    ' Short, hence 15S and 30S.
                                    Assert.Equal({"RSA Sediment Modeler"}, Ui.Find(Of ListBox)(f, "lsbSedModel").Items.Cast(Of String).ToArray())
                                    Assert.Equal("G2", Ui.Find(Of ComboBox)(f, "cboSurface").Text)
                                    Ui.Find(Of ComboBox)(f, "cboSurface").SelectedItem = "P"
                                    Ui.Find(Of ComboBox)(f, "cboWidth").SelectedItem = "15"
                                    Ui.Find(Of ComboBox)(f, "cboCover").SelectedItem = "30"
                                    Ui.Press(f, "btnSet")
                                End Sub)
        host.Click("clsOptions")
        Assert.Equal("P", host.Ext.DefaultRoadSurface)
        Assert.Equal(15S, host.Ext.DefaultRoadWidth)
        Assert.Equal(30S, host.Ext.DefaultSlopeCover)
        Assert.Equal("RSA Sediment Modeler", host.Ext.SedModelName)
    End Sub

    <Fact> Public Sub StopClearsTheSessionAndTheSedimentBox()
        Dim host As New Host(TestData.Standard())
        host.Start()
        host.Ext.IsAnalyzed = True
        ' ShowTotalSed writes the total to the sediment box rounded to three decimals: 12.3456
        ' becomes "12.346". Stop clears the started and analyzed flags, the road layer and the box
        ' text, and re-enables Start.
        host.Ext.ShowTotalSed(12.3456)
        Assert.Equal("12.346", host.TotalSedText)
        host.Click("clsStop")
        Assert.False(host.Ext.IsStarted Or host.Ext.IsAnalyzed)
        Assert.Null(host.Ext.RoadLayer)
        Assert.Equal("", host.TotalSedText)
        Assert.True(host.Cmd("clsStart").Enabled)
    End Sub

    <Fact> Public Sub SaveAndReopenRestoresOptionsFlagsAndLayers()
        Dim folder = TestData.Standard()
        Dim host As New Host(folder)
        host.Start()
        host.Ext.DefaultRoadWidth = 15
        host.Ext.DefaultRoadSurface = "P"
        ' Save writes the document into the folder, and a new Host on the same folder reopens it.
        ' The started flag, the defaults and the layer links must all come back, and the links
        ' must point at the reopened map's own layers.
        host.App.Save()
        Dim reopened As New Host(folder)
        Assert.True(reopened.Ext.IsStarted)
        Assert.Equal(15S, reopened.Ext.DefaultRoadWidth)
        Assert.Equal("P", reopened.Ext.DefaultRoadSurface)
        Assert.Same(reopened.Layer("roads"), reopened.Ext.RoadLayer)
        Assert.Same(reopened.Layer("dem"), reopened.Ext.DemLayer)
        Assert.True(reopened.Cmd("clsSetUpRoad").Enabled)
    End Sub

    <Fact> Public Sub ReopeningADocumentWithoutTheRoadLayerLeavesItStopped()
        Dim folder = TestData.Standard()
        Dim host As New Host(folder)
        host.Start()
        host.App.Save()
        Dim doc = IO.Path.Combine(folder, "document.txt")
        ' Drops every saved line starting with "layer", tab, "F", tab, "roads", tab, so the
        ' reopened map has no roads layer and the extension must stay stopped.
        IO.File.WriteAllLines(doc, IO.File.ReadAllLines(doc).Where(Function(l) Not l.StartsWith("layer" & vbTab & "F" & vbTab & "roads" & vbTab)))
        Dim reopened As New Host(folder)
        Assert.False(reopened.Ext.IsStarted)
        Assert.True(reopened.Cmd("clsStart").Enabled)
    End Sub

    <Fact> Public Sub RemovingTheRoadLayerResetsTheExtension()
        Dim host As New Host(TestData.Standard())
        host.Start()
        ' Removing the roads layer from the running map resets the extension at once, without
        ' Stop, and Start becomes available again.
        host.App.RemoveLayer(host.Layer("roads"))
        Assert.False(host.Ext.IsStarted)
        Assert.True(host.Cmd("clsStart").Enabled)
    End Sub
End Class
