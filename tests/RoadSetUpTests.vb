Imports ESRI.ArcGIS.Geodatabase

''' <summary>Issue 3: Road SetUp.</summary>
Public Class RoadSetUpTests
    ''' <summary>
    ''' Registers the frmGradeName handler before the click, because the click opens that form and
    ''' Host.Click fails if an expected form never opened. With createNew set, a new field named
    ''' "slope" is requested. Otherwise the existing "grade" field is picked and override sets
    ''' ckOverride. SegmentToolTests reuses this with override off.
    ''' </summary>
    Friend Shared Sub SetUpRoads(ByVal host As Host, ByVal createNew As Boolean, Optional ByVal override As Boolean = True)
        Ui.Expect("frmGradeName", Sub(f)
                                      If createNew Then
                                          Ui.Find(Of RadioButton)(f, "optCreate").Checked = True
                                          Ui.Find(Of TextBox)(f, "tboName").Text = "slope"
                                      Else
                                          Ui.Find(Of RadioButton)(f, "optExists").Checked = True
                                          Dim fields = Ui.Find(Of ComboBox)(f, "cboFields")
                                          fields.SelectedIndex = fields.Items.IndexOf("grade")
                                          Ui.Find(Of CheckBox)(f, "ckOverride").Checked = override
                                      End If
                                      Ui.Press(f, "cmdOK")
                                  End Sub)
        host.Click("clsSetUpRoad")
    End Sub

    ''' <summary>
    ''' Returns {x0, y0, xN, yN} in stored order, so callers can check a road's direction by exact
    ''' sequence. For a multipart geometry, Coordinates runs through every part, so these are the
    ''' first part's start and the last part's end.
    ''' </summary>
    Private Shared Function Ends(ByVal row As NetTopologySuite.Features.Feature) As Double()
        Dim c = row.Geometry.Coordinates
        Return {c(0).X, c(0).Y, c(c.Length - 1).X, c(c.Length - 1).Y}
    End Function

    <Fact> Public Sub RoadSetUpRunsEachSegmentDownhillAndGradesIt()
        Dim folder = TestData.Standard()
        Dim host As New Host(folder)
        host.Start()
        SetUpRoads(host, createNew:=True)
        Dim rows = TestData.Rows(folder, "roads")
        ' A is cut where E ends inside it and D's two parts become two roads: six in all.
        Assert.Equal(6, rows.Count)
        ' Each end's height must equal the DEM cell-centre height to six places, and the start may
        ' not be lower than the end. The grade is rise over horizontal run, with the run taken as
        ' sqrt(length² − dz²). For B: ZFROM 125.75 at (335, 245), ZTO 120.75 at (355, 105), dz 5,
        ' length √20000 ≈ 141.42, so the grade is 100·5/141.33 ≈ 3.54, rounded to 4.
        For Each row In rows
            Dim e = Ends(row)
            Dim zFrom As Double = row.Attributes("ZFROM"), zTo As Double = row.Attributes("ZTO")
            Assert.Equal(TestData.CellHeight(e(0), e(1)), zFrom, 6)
            Assert.Equal(TestData.CellHeight(e(2), e(3)), zTo, 6)
            Assert.True(zFrom >= zTo)
            Dim dz = zFrom - zTo, length = row.Geometry.Length
            Assert.Equal(CInt(Math.Round(100 * dz / Math.Sqrt(length * length - dz * dz))), CInt(row.Attributes("slope")))
        Next
        ' B was drawn uphill and now starts at A's lower end.
        Assert.Contains(rows, Function(r) Ends(r).SequenceEqual({335.0, 245.0, 355.0, 105.0}))
        ' E's end inside A is now an end of both of A's pieces.
        Assert.Equal(3, rows.Where(Function(r) Ends(r).Contains(255 - 10 * 100 / 270)).Count())
        ' After set-up the roads layer's simple renderer symbol carries a line decoration. The
        ' extension reports IsSetUp, Road SetUp is disabled and Flip is enabled.
        Dim renderer As ESRI.ArcGIS.Carto.ISimpleRenderer = CType(host.Layer("roads"), ESRI.ArcGIS.Carto.IGeoFeatureLayer).Renderer
        Assert.NotNull(CType(renderer.Symbol, ESRI.ArcGIS.Display.ILineProperties).LineDecoration)
        Assert.True(host.Ext.IsSetUp)
        Assert.False(host.Cmd("clsSetUpRoad").Enabled)
        Assert.True(host.Cmd("clsFlip").Enabled)
    End Sub

    <Fact> Public Sub ExistingGradeFieldWithoutOverrideKeepsItsValues()
        Dim folder = TestData.Standard()
        Dim host As New Host(folder)
        host.Start()
        SetUpRoads(host, createNew:=False, override:=False)
        Dim rows = TestData.Rows(folder, "roads")
        ' With override off, every row keeps its original grade. Both pieces cut from A keep 3,
        ' and both roads split from D keep 7.
        Assert.Equal({3L, 3L, 5L, 7L, 7L, 9L}, rows.Select(Function(r) CLng(r.Attributes("grade"))).OrderBy(Function(g) g).ToArray())
    End Sub

    <Fact> Public Sub RefusesWhileTheRoadFolderIsBeingEdited()
        Dim folder = TestData.Standard()
        Dim host As New Host(folder)
        host.Start()
        Dim edit As IWorkspaceEdit = CType(host.Ext.RoadLayer.FeatureClass, IDataset).Workspace
        ' An edit session open on the roads' workspace makes Road SetUp refuse with exactly one
        ' message. It leaves IsSetUp false and adds no ZFROM field to the shapefile on disk. The
        ' session is closed without saving before the file is read.
        edit.StartEditing(False)
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages)
        host.Click("clsSetUpRoad")
        edit.StopEditing(False)
        Assert.Contains("is currently being edited", messages.Single())
        Assert.False(host.Ext.IsSetUp)
        Assert.DoesNotContain("ZFROM", TestData.Rows(folder, "roads")(0).Attributes.GetNames())
    End Sub

    <Fact> Public Sub AnEndOnNoDataKeepsItsValue()
        Dim folder = TestData.Standard()
        ' Cells whose centre y is below 150 are written as -9999 (NoData), so B's end at y = 105
        ' falls on NoData.
        TestData.WriteDem(folder, "dem", 40, 40, 10, Function(x, y) If(y < 150, New Double?, TestData.Height(x, y)))
        Dim host As New Host(folder)
        host.Start()
        SetUpRoads(host, createNew:=True)
        ' B's end at y = 105 has no height: it keeps 0, so B runs from its known end towards it.
        Dim b = TestData.Rows(folder, "roads").Single(Function(r) Ends(r)(0) = 335 AndAlso Ends(r)(2) = 355)
        ' The known end (335, 245) gets its height, 125.75. The NoData end stays 0, and that makes
        ' it the lower end.
        Assert.Equal(TestData.Height(335, 245), CDbl(b.Attributes("ZFROM")), 6)
        Assert.Equal(0.0, CDbl(b.Attributes("ZTO")))
    End Sub
End Class
