''' <summary>Issue 4: Flow SetUp.</summary>
Public Class FlowSetUpTests
    ''' <summary>Start and Road SetUp (new grade field) done through the commands.</summary>
    Public Shared Function SetUpRoads(ByVal folder As String) As Host
        ' host.Start runs before any command, and the grade-name form's handler is queued before
        ' the click that opens it; it chooses to create a new field named "slope".
        Dim host As New Host(folder)
        host.Start()
        Ui.Expect("frmGradeName", Sub(f)
                                      Ui.Find(Of RadioButton)(f, "optCreate").Checked = True
                                      Ui.Find(Of TextBox)(f, "tboName").Text = "slope"
                                      Ui.Press(f, "cmdOK")
                                  End Sub)
        host.Click("clsSetUpRoad")
        Return host
    End Function

    ''' <summary>
    ''' Road SetUp must have run first, and the single message is matched exactly, spelling
    ''' included.
    ''' </summary>
    Public Shared Function SetUpFlow(ByVal folder As String) As Host
        Dim host = SetUpRoads(folder)
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        host.Click("clsSetUpFlow")
        Assert.Equal("Network Setup Completed Sucessfuly.", messages.Single())
        Return host
    End Function

    ''' <summary>
    ''' Finds the one row whose first vertex is within 0.1 of (x1, y1) and whose last vertex is
    ''' within 0.1 of (x2, y2); direction counts, and Single throws on no match or several.
    ''' </summary>
    Private Shared Function Row(ByVal rows As List(Of NetTopologySuite.Features.Feature), ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As NetTopologySuite.Features.IAttributesTable
        Return rows.Single(Function(r)
                               Dim c = r.Geometry.Coordinates
                               Return Math.Abs(c(0).X - x1) < 0.1 AndAlso Math.Abs(c(0).Y - y1) < 0.1 AndAlso Math.Abs(c.Last().X - x2) < 0.1 AndAlso Math.Abs(c.Last().Y - y2) < 0.1
                           End Function).Attributes
    End Function

    <Fact> Public Sub FlowSetUpBuildsTheTopologyAndPutsCulvertsAtOutlets()
        Dim folder = TestData.Standard()
        Dim host = SetUpFlow(folder)
        Dim roads = TestData.Rows(folder, "roads")
        Dim culverts = TestData.Rows(folder, "culverts")
        ' A's lower piece is split where the stream crosses it and at the existing culvert.
        Assert.Equal(8, roads.Count)
        ' Eight distinct RSAIDs mean each piece, including the split ones, got its own number.
        Assert.Equal(8, roads.Select(Function(r) r.Attributes("RSAID")).Distinct().Count())
        ' A road that crosses no stream keeps the number step 2 gave it (1 to 6).
        Assert.InRange(CInt(Row(roads, 65, 255, 165, 251.3)("RSAID")), 1, 6)
        ' A's lower part now runs 335,245 → 280.08,247.03 → 200,250 → 165,251.3, cut at the old
        ' culvert and at the stream crossing.
        Dim above = Row(roads, 335, 245, 280.08, 247.03), below = Row(roads, 280.08, 247.03, 200, 250), inStream = Row(roads, 200, 250, 165, 251.3)
        ' Pieces joined at the old culvert share a node number, while at the stream crossing (200,
        ' 250) the two numbers differ.
        Assert.Equal(above("TOPT"), below("FROMPT"))
        Assert.NotEqual(below("TOPT"), inStream("FROMPT"))
        Assert.Equal(Row(roads, 335, 245, 355, 105)("FROMPT"), above("FROMPT"))
        ' The existing culvert now lies on the road; a culvert sits at every outlet.
        Dim culv = Function(x As Double, y As Double) culverts.Single(Function(c) c.Geometry.Distance(New NetTopologySuite.Geometries.Point(x, y)) < 0.1).Attributes
        Assert.Equal(6, culverts.Count)
        Assert.Equal(1L, CLng(culv(280.08, 247.03)("REMCD")))
        ' A road's CULV holds the RSAID of the culvert at its last vertex: 280.08 for the piece
        ' above, 200 for the piece below, (355, 105) for the road ending there.
        Assert.Equal(culv(280.08, 247.03)("RSAID"), above("CULV"))
        Assert.Equal(culv(200, 250)("RSAID"), below("CULV"))
        Assert.Equal(culv(355, 105)("RSAID"), Row(roads, 335, 245, 355, 105)("CULV"))
        Dim outlet = culv(165, 251.3)("RSAID")
        ' All three roads ending at (165, 251.3) carry the outlet culvert's RSAID.
        Assert.Equal({outlet, outlet, outlet}, {inStream("CULV"), Row(roads, 65, 255, 165, 251.3)("CULV"), Row(roads, 165, 355, 165, 251.3)("CULV")})
        ' The culvert on the stream can't be removed and delivers everything.
        Assert.Equal({0L, 1L}, {CLng(culv(200, 250)("REMCD")), CLng(culv(200, 250)("DELPOT"))})
        Assert.True(host.Ext.HasTopology)
        ' After a successful set-up, Flow SetUp is disabled and Run Analysis is enabled.
        Assert.False(host.Cmd("clsSetUpFlow").Enabled)
        Assert.True(host.Cmd("clsRunAnalysis").Enabled)
    End Sub

    <Fact> Public Sub AFailedStepStopsTheSetUp()
        Dim folder = TestData.Standard()
        ' The roads are deleted straight from the shapefile, outside any host, before Road SetUp
        ' opens the folder; the Nothing filter makes the cursor visit every row.
        Dim ws As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(folder, 0)
        Dim cursor = ws.OpenFeatureClass("roads").Search(Nothing, False)
        Dim road = cursor.NextFeature
        While road IsNot Nothing : road.Delete() : road = cursor.NextFeature : End While
        Dim host = SetUpRoads(folder)
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        Ui.ExpectMessage(messages)
        host.Click("clsSetUpFlow")
        ' Two messages, in this order: the step's own error, then the overall failure.
        Assert.Equal({"no roads are present", "Network Setup Completed Unsuccessfuly!"}, messages)
        Assert.False(host.Ext.HasTopology)
        Assert.True(host.Cmd("clsSetUpFlow").Enabled)
    End Sub

    ''' <summary>
    ''' Runs both set-ups on a branch folder; the Flow SetUp click returns while exactly one
    ''' frmChildDec form is visible, and host comes back ByRef for further clicks.
    ''' </summary>
    Private Shared Function OpenBranchDialog(ByVal folder As String, ByRef host As Host) As Form
        host = SetUpRoads(folder)
        host.Click("clsSetUpFlow")
        Dim dialog = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Name = "frmChildDec" AndAlso f.Visible)
        Return dialog
    End Function

    ''' <summary>
    ''' Road G ends at (305, 345), where two roads start; the dialog lists G's RSAID, and the road
    ''' picked on the map becomes G's child.
    ''' </summary>
    <Fact> Public Sub TheRoadChosenInTheBranchDialogStaysConnected()
        Dim folder = TestData.Branch()
        Dim host As Host = Nothing
        Dim dialog = OpenBranchDialog(folder, host)
        Dim list = Ui.Find(Of ListBox)(dialog, "lsbList1")
        Assert.Equal(1, list.Items.Count)
        list.SelectedIndex = 0
        ' (280, 335) is halfway along the road from (305, 345) to (255, 325), so that road is the
        ' one selected.
        Dim p = host.Pixel(280, 335)
        host.App.SelectAt(p.X, p.Y)
        Ui.Press(dialog, "btnIn")
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        Ui.Press(dialog, "btnFinish")
        Ui.AssertAllShown()
        Assert.Equal("Network Setup Completed Sucessfuly.", messages.Single())
        Dim roads = TestData.Rows(folder, "roads")
        Dim g = Row(roads, 305, 385, 305, 345), chosen = Row(roads, 305, 345, 255, 325), other = Row(roads, 305, 345, 305, 295)
        Assert.Equal(CStr(g("RSAID")), CStr(list.Items(0)))
        ' Only the chosen road shares G's end node, and PAR1, CHILD and CULV below link G and the
        ' chosen road both ways and to one culvert.
        Assert.Equal(g("TOPT"), chosen("FROMPT"))
        Assert.NotEqual(g("TOPT"), other("FROMPT"))
        Assert.Equal(g("RSAID"), chosen("PAR1"))
        Assert.Equal(chosen("RSAID"), g("CHILD"))
        Assert.Equal(chosen("CULV"), g("CULV"))
        Assert.True(host.Ext.HasTopology)
    End Sub

    <Fact> Public Sub CancelInTheBranchDialogDropsTheSetUpEdits()
        Dim folder = TestData.Branch()
        Dim host As Host = Nothing
        Dim before = TestData.Rows(folder, "roads").Count
        Dim dialog = OpenBranchDialog(folder, host)
        Ui.Press(dialog, "btnCancel")
        Dim roads = TestData.Rows(folder, "roads")
        ' Every RSAID reads 0 and one culvert remains, so none of Flow SetUp's edits survive the
        ' Cancel.
        Assert.Equal(9, roads.Count)
        Assert.All(roads, Sub(r) Assert.Equal(0L, CLng(r.Attributes("RSAID"))))
        Assert.Equal(1, TestData.Rows(folder, "culverts").Count)
        Assert.False(host.Ext.HasTopology)
    End Sub

    <Fact> Public Sub ACulvertFarFromTheRoadsIsReported()
        Dim folder = TestData.Standard()
        ' An extra culvert at (20, 20), away from the roads, is written straight into the
        ' shapefile before the host opens the folder.
        Dim culverts As ESRI.ArcGIS.Geodatabase.IFeatureWorkspace = New ESRI.ArcGIS.DataSourcesFile.ShapefileWorkspaceFactory().OpenFromFile(folder, 0)
        Dim far = TestData.Add(culverts.OpenFeatureClass("culverts"), TestData.Pt(20, 20))
        Dim host = SetUpRoads(folder)
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        host.Click("clsSetUpFlow")
        ' Contains checks that the far culvert's OID comes right after the heading and its line
        ' break.
        Assert.Contains("The following existing culverts could not be added" & vbLf & far.OID, messages.Single())
    End Sub
End Class
