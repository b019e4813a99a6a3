''' <summary>Issue 5: Run analysis.</summary>
Public Class AnalysisTests
    ''' <summary>Analyze Sed with the width and surface fields chosen and the form's defaults otherwise.</summary>
    Public Shared Sub Analyze(ByVal host As Host, Optional ByVal maxDist As String = "100", Optional ByVal radius As String = Nothing)
        ' No Spatial Analyst licence can be had: the model says so and goes on.
        Dim licence As New List(Of String)
        ' The licence message goes into this list, and the Single call at the end requires exactly
        ' one message to be shown in the whole run.
        Ui.ExpectMessage(licence)
        ' cmdIn leaves the current row in place (in the double-click case below, "grade" replaces
        ' "width" in the first row), so the three cmdNext presses move three rows on before
        ' "surface" goes in.
        Ui.Expect("frmSedModelParam", Sub(f)
                                          Dim fields = Ui.Find(Of ListBox)(f, "lsbFields")
                                          fields.SelectedIndex = fields.Items.IndexOf("width")
                                          Ui.Press(f, "cmdIn")
                                          For i = 1 To 3
                                              Ui.Press(f, "cmdNext")
                                          Next
                                          fields.SelectedIndex = fields.Items.IndexOf("surface")
                                          Ui.Press(f, "cmdIn")
                                          Ui.Find(Of TextBox)(f, "tboMaxDist").Text = maxDist
                                          If radius IsNot Nothing Then
                                              Ui.Find(Of CheckBox)(f, "chkSmooth").CheckState = CheckState.Checked
                                              Ui.Find(Of TextBox)(f, "tboRadius").Text = radius
                                          End If
                                          Ui.Press(f, "cmdOK")
                                      End Sub)
        host.Click("clsRunAnalysis")
        Assert.StartsWith("Failed in License Checking", licence.Single())
    End Sub

    ''' <summary>
    ''' Reads a raster layer's value at map point (x, y) by identifying the layer there and parsing
    ''' the first identified object's Name as a number, so the point must fall on a cell that has a
    ''' value.
    ''' </summary>
    Friend Shared Function Cell(ByVal host As Host, ByVal layer As String, ByVal x As Double, ByVal y As Double) As Double
        Dim found = CType(host.Layer(layer), ESRI.ArcGIS.Carto.IIdentify).Identify(TestData.Pt(x, y))
        Return CDbl(CType(found.Element(0), ESRI.ArcGIS.Carto.IRasterIdentifyObj).Name)
    End Function

    ''' <summary>Each culvert's SED is its DELPOT times the SEDPROD of the roads draining to it; the box shows the sum.</summary>
    Friend Shared Sub AssertCulvertSums(ByVal host As Host, ByVal folder As String)
        Dim roads = TestData.Rows(folder, "roads")
        Dim culverts = TestData.Rows(folder, "culverts")
        For Each c In culverts
            ' A culvert's roads are those whose CULV equals its RSAID, and with none the sum is 0,
            ' so SED must be 0; for example DELPOT 0.5 with roads of SEDPROD 2 and 4 gives SED 3.
            Dim sedProd = roads.Where(Function(r) r.Attributes("CULV").Equals(c.Attributes("RSAID"))).Sum(Function(r) CDbl(r.Attributes("SEDPROD")))
            Assert.Equal(CDbl(c.Attributes("DELPOT")) * sedProd, CDbl(c.Attributes("SED")), 9)
        Next
        ' The total is rounded to three decimals and compared as text in the current culture's
        ' format, so a sum of 12.34567 must show as "12.346".
        Assert.Equal(Math.Round(culverts.Sum(Function(c) CDbl(c.Attributes("SED"))), 3).ToString(), host.TotalSedText)
    End Sub

    <Fact> Public Sub AnalysisWritesSedimentOnRoadsAndCulverts()
        Dim folder = TestData.Standard()
        Dim host = FlowSetUpTests.SetUpFlow(folder)
        Analyze(host)
        Dim roads = TestData.Rows(folder, "roads")
        Assert.All(roads, Sub(r) Assert.True(CDbl(r.Attributes("SEDPROD")) > 0))
        ' Road E by hand: surface N, width 16, the defaults (grade 6, age 0, traffic L, cover 50
        ' percent), Mica Schist (rate 110), its buffer's mean slope, areas in acres.
        Dim e = roads.Single(Function(r) r.Geometry.Coordinates(0).Equals2D(New NetTopologySuite.Geometries.Coordinate(165, 355)))
        Dim buffers = TestData.Rows(folder, IO.Path.GetFileNameWithoutExtension(IO.Directory.GetFiles(folder, "buff*.shp").Single()))
        ' A buffer's Id is its road's index in the roads list, and MEANSLOPE is a percent turned
        ' into radians by atan(percent / 100), so 10 percent gives about 0.0997.
        Dim slope = Math.Atan(CDbl(buffers.Single(Function(b) CLng(b.Attributes("Id")) = roads.IndexOf(e)).Attributes("MEANSLOPE")) / 100)
        ' Fill width is half the road width times sin(slope) / sin(0.785398 − slope); a slope of
        ' 0.1 gives 8 × 0.0998 / 0.6330 ≈ 1.26, and it grows without bound as slope nears
        ' 0.785398.
        Dim fillWidth = 16 / 2 * Math.Sin(slope) / Math.Sin(0.785398 - slope)
        ' Length times this factor gives acres per unit of width, so multiplying by 16 or by
        ' fillWidth gives the two areas in acres.
        Dim acres = e.Geometry.Length * 0.00024709661477637757
        Assert.Equal(0.4 * 110 * acres * 16 + 0.4 * 110 * 0.37 * acres * fillWidth, CDbl(e.Attributes("SEDPROD")), 9)
        ' Delivery potential from the hidden distance-to-streams layer at the culvert; 1 kept on the stream.
        Dim culverts = TestData.Rows(folder, "culverts")
        Dim outlet = culverts.Single(Function(c) c.Geometry.Coordinate.X = 165).Attributes
        ' The sample point's y is 255 − 1000 / 270 ≈ 251.296, just below the outlet culvert at
        ' (165, 251.3).
        Dim dist = Cell(host, "dtst", 165, 255 - 10 * 100 / 270)
        ' Delivery potential falls off exponentially with distance and is floored at 0, so
        ' distance 0 gives 1.0362 − 0.0555 = 0.9807, and the result is 0 once the exponential term
        ' drops below 0.0555.
        Assert.Equal(Math.Max(0, 1.0362 * Math.Exp(-100 * dist / (32.88 * 100)) - 0.0555), CDbl(outlet("DELPOT")), 9)
        ' The culvert at x 200 sits on the stream and must read exactly 1, not the 0.9807 the
        ' formula gives at distance 0.
        Assert.Equal(1.0, CDbl(culverts.Single(Function(c) c.Geometry.Coordinate.X = 200).Attributes("DELPOT")))
        AssertCulvertSums(host, folder)
        Assert.False(host.Layer("dtst").Visible)
        Assert.True(host.Ext.IsAnalyzed)
        Assert.True(host.Cmd("clsCrtCulv").Enabled)
    End Sub

    <Fact> Public Sub ABufferWithoutSlopeCellsLeavesTheOthersTheirOwnMeanSlope()
        Dim folder = TestData.Standard()
        ' No heights around road D, so its buffers get no row in the zonal table.
        TestData.WriteDem(folder, "dem", 40, 40, 10, Function(x, y) If(x < 160 AndAlso y > 270, New Double?, TestData.Height(x, y)))
        Dim host = FlowSetUpTests.SetUpFlow(folder)
        Analyze(host)
        Dim roads = TestData.Rows(folder, "roads")
        Dim buffers = TestData.Rows(folder, IO.Path.GetFileNameWithoutExtension(IO.Directory.GetFiles(folder, "buff*.shp").Single()))
        For Each b In buffers
            ' A buffer counts as in the gap only when every vertex of its road lies in that
            ' corner; Equal compares the two Booleans, so those buffers must read 0 and every
            ' other buffer a non-zero mean.
            Dim inGap = roads(CInt(b.Attributes("Id"))).Geometry.Coordinates.All(Function(c) c.X < 160 AndAlso c.Y > 270)
            Assert.Equal(inGap, CDbl(b.Attributes("MEANSLOPE")) = 0)
        Next
    End Sub

    <Fact> Public Sub AnalysisRunsOnASmoothedDem()
        Dim folder = TestData.Standard()
        Dim host = FlowSetUpTests.SetUpFlow(folder)
        Analyze(host, radius:="20")
        Assert.True(host.Ext.IsAnalyzed)
        AssertCulvertSums(host, folder)
    End Sub

    <Fact> Public Sub UnknownMapUnitsAreRefusedAndNothingIsWritten()
        Dim folder = TestData.Standard()
        Dim host = FlowSetUpTests.SetUpFlow(folder)
        host.App.Document.Map.MapUnits = ESRI.ArcGIS.esriSystem.esriUnits.esriUnknownUnits
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        host.Click("clsRunAnalysis")
        Assert.Single(messages)
        Assert.All(TestData.Rows(folder, "roads"), Sub(r) Assert.Equal(0.0, CDbl(r.Attributes("SEDPROD"))))
        Assert.False(host.Ext.IsAnalyzed)
    End Sub

    ''' <summary>
    ''' "40000" is a number yet refused, so the radius check covers its range as well as its format.
    ''' </summary>
    <Theory>
    <InlineData("tboMaxDist", "far", "Maximum distance must be positive integer number!")>
    <InlineData("tboRadius", "wide", "Cell radius must be positive integer number!")>
    <InlineData("tboRadius", "40000", "Cell radius must be positive integer number!")>
    Public Sub ABadNumberKeepsTheForm(ByVal box As String, ByVal text As String, ByVal message As String)
        Dim host = FlowSetUpTests.SetUpFlow(TestData.Standard())
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        Ui.Expect("frmSedModelParam", Sub(f)
                                          ' Smoothing is on only for the radius cases, so in the
                                          ' tboMaxDist case the radius box plays no part.
                                          Ui.Find(Of CheckBox)(f, "chkSmooth").CheckState = If(box = "tboRadius", CheckState.Checked, CheckState.Unchecked)
                                          Ui.Find(Of TextBox)(f, box).Text = text
                                          ' Both registrations feed one list, and the check below
                                          ' reads its second entry, so the bad-number message must
                                          ' be the second message shown.
                                          Ui.ExpectMessage(messages)
                                          Ui.Press(f, "cmdOK")
                                          ' The refused OK must leave the form open; Cancel then
                                          ' closes it, and the run ends without analysing.
                                          Assert.True(f.Visible)
                                          Ui.Press(f, "cmdCancel")
                                      End Sub)
        host.Click("clsRunAnalysis")
        Assert.Equal(message, messages(1))
        Assert.False(host.Ext.IsAnalyzed)
    End Sub

    <Fact> Public Sub ADoubleClickOnAFilledRowSendsItsFieldBackToThePool()
        Dim host = FlowSetUpTests.SetUpFlow(TestData.Standard())
        Ui.ExpectMessage(New List(Of String))
        Dim pool As String() = Nothing, choice As String = Nothing
        Ui.Expect("frmSedModelParam", Sub(f)
                                          Dim fields = Ui.Find(Of ListBox)(f, "lsbFields")
                                          fields.SelectedIndex = fields.Items.IndexOf("width")
                                          Ui.Press(f, "cmdIn")
                                          fields.SelectedIndex = fields.Items.IndexOf("grade")
                                          ' OnDoubleClick is protected on Control, so it is
                                          ' invoked through reflection to raise the list's
                                          ' DoubleClick as a real double-click would.
                                          GetType(Control).GetMethod("OnDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(fields, {EventArgs.Empty})
                                          pool = fields.Items.Cast(Of String).ToArray()
                                          choice = CStr(Ui.Find(Of ListBox)(f, "lsbChoices").Items(0))
                                          Ui.Press(f, "cmdCancel")
                                      End Sub)
        host.Click("clsRunAnalysis")
        Assert.Equal("grade", choice)
        Assert.Contains("width", pool)
        Assert.DoesNotContain("grade", pool)
    End Sub

    <Fact> Public Sub SavedAnalysisShowsItsTotalAgainOnReopen()
        Dim folder = TestData.Standard()
        Dim host = FlowSetUpTests.SetUpFlow(folder)
        Analyze(host)
        Dim total = host.TotalSedText
        ' The document is saved and then reopened by a new Host on the same folder; the total box,
        ' the layer link and the command state must all come back.
        host.App.Save()
        Dim reopened As New Host(folder)
        Assert.Equal(total, reopened.TotalSedText)
        ' Same checks identity: the extension's distance layer must be the very layer object found
        ' in the reopened map.
        Assert.Same(reopened.Layer("dtst"), reopened.Ext.DistToStreamsLayer)
        Assert.True(reopened.Cmd("clsCrtCulv").Enabled)
    End Sub
End Class
