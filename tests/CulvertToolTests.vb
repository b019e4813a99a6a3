Imports NetTopologySuite.Features

''' <summary>Issue 6: the culvert tools, driven by mouse events on the analysed Standard folder.</summary>
Public Class CulvertToolTests
    Private m_Folder As String = TestData.Standard()
    Private m_Host As Host

    Public Sub New()
        m_Host = FlowSetUpTests.SetUpFlow(m_Folder)
        AnalysisTests.Analyze(m_Host)
    End Sub

    Private Sub Refused(ByVal tool As String, ByVal x As Double, ByVal y As Double, ByVal message As String, Optional ByVal toX As Double = Double.NaN, Optional ByVal toY As Double = Double.NaN)
        Dim messages As New List(Of String)
        Dim before = {Roads.Count, Culverts.Count}
        Ui.ExpectMessage(messages)
        Use(tool, x, y, toX, toY)
        Assert.Equal(message, messages.Single())
        Assert.Equal(before, {Roads.Count, Culverts.Count})
    End Sub

    ''' <summary>Moves to the map point (the marker snaps), presses there, drags to the second point if given, releases.</summary>
    Private Sub Use(ByVal tool As String, ByVal x As Double, ByVal y As Double, Optional ByVal toX As Double = Double.NaN, Optional ByVal toY As Double = Double.NaN)
        m_Host.App.Click(m_Host.Cmd(tool))
        Dim p = m_Host.Pixel(x, y)
        m_Host.App.MouseMove(0, p.X, p.Y)
        m_Host.App.MouseDown(1, p.X, p.Y)
        If Not Double.IsNaN(toX) Then
            p = m_Host.Pixel(toX, toY)
            m_Host.App.MouseMove(1, p.X, p.Y)
        End If
        m_Host.App.MouseUp(1, p.X, p.Y)
        Ui.AssertAllShown()
        Ui.AssertNoError()
    End Sub

    Private ReadOnly Property Roads As List(Of Feature)
        Get
            Return TestData.Rows(m_Folder, "roads")
        End Get
    End Property
    Private ReadOnly Property Culverts As List(Of Feature)
        Get
            Return TestData.Rows(m_Folder, "culverts")
        End Get
    End Property
    Private Function Culvert(ByVal x As Double, ByVal y As Double) As IAttributesTable
        Return Culverts.Single(Function(c) c.Geometry.Distance(New NetTopologySuite.Geometries.Point(x, y)) < 0.5).Attributes
    End Function
    Private Function Total() As Double
        Return Culverts.Sum(Function(c) CDbl(c.Attributes("SED")))
    End Function

    <Fact> Public Sub CreateThenRemoveACulvertOnARoad()
        Dim roadsBefore = Roads.Count, totalBefore = Total(), outletBefore = CDbl(Culvert(165, 251.3)("SED"))
        Use("clsCrtCulv", 165, 305)
        ' The host repaints after the edit, which drops the marker: a second click without a move does nothing.
        m_Host.App.CurrentTool.Refresh(0)
        Dim p = m_Host.Pixel(165, 305)
        m_Host.App.MouseDown(1, p.X, p.Y)
        Ui.AssertNoError()
        Assert.Equal(roadsBefore + 1, Roads.Count)
        Dim added = Culvert(165, 305)
        Dim upper = Roads.Single(Function(r) r.Geometry.Coordinates(0).Y = 355)
        Assert.Equal(added("RSAID"), upper.Attributes("CULV"))
        Dim dist = AnalysisTests.Cell(m_Host, "dtst", 165, 305)
        Assert.Equal(Math.Max(0, 1.0362 * Math.Exp(-100 * dist / (32.88 * 100)) - 0.0555), CDbl(added("DELPOT")), 9)
        Assert.True(CDbl(Culvert(165, 251.3)("SED")) < outletBefore)
        AnalysisTests.AssertCulvertSums(m_Host, m_Folder)
        Use("clsRmvCulv", 165, 305)
        Assert.Equal(roadsBefore, Roads.Count)
        Assert.Equal(totalBefore, Total(), 9)
        AnalysisTests.AssertCulvertSums(m_Host, m_Folder)
    End Sub

    ''' <summary>From between A's lower pieces down the road network onto road B.</summary>
    <Fact> Public Sub MoveACulvertAlongTheRoads()
        Dim lengthBefore = Roads.Sum(Function(r) r.Geometry.Length), count = Culverts.Count
        Use("clsMoveCulv", 280.08, 247.03, 345, 175)
        Assert.Equal(count, Culverts.Count)
        Culvert(345, 175)
        Assert.DoesNotContain(Roads, Function(r) {r.Geometry.Coordinates.First(), r.Geometry.Coordinates.Last()}.Any(Function(c) Math.Abs(c.X - 280.08) < 0.01))
        Assert.Equal(lengthBefore, Roads.Sum(Function(r) r.Geometry.Length), 6)
        AnalysisTests.AssertCulvertSums(m_Host, m_Folder)
    End Sub

    <Fact> Public Sub RefusalsOfCreateAndRemove()
        Refused("clsRmvCulv", 200, 250, "debug mesage: cannot remove this culvert")
        ' Beyond a road's end the marker snaps onto the end itself.
        Refused("clsCrtCulv", 165, 362, "debug message: can't add there")
        Refused("clsCrtCulv", 357, 91, "debug message: can't add on top of another culvert")
        ' A refused click leaves no edit operation open, so the next one adds.
        Use("clsCrtCulv", 165, 305)
        Culvert(165, 305)
        ' The moved culvert is put back when its target is refused.
        Refused("clsMoveCulv", 280.08, 247.03, "debug message: can't add there", 165, 362)
    End Sub

    ''' <summary>As in a document saved with a sediment model that is not installed: Move and Add say so, then do nothing.</summary>
    <Fact> Public Sub WithoutTheSedimentModelTheToolsDoNothing()
        m_Host.Ext.SedModelName = "Other Sediment Modeler"
        Dim before = {Roads.Count, Culverts.Count}, messages As New List(Of String)
        Ui.ExpectMessage(messages)
        Ui.ExpectMessage(messages)
        Use("clsMoveCulv", 280.08, 247.03, 345, 175)
        Ui.ExpectMessage(messages)
        Use("clsCrtCulv", 165, 305)
        m_Host.App.SelectFeatures()
        Ui.AssertNoError()
        Assert.Equal(before, {Roads.Count, Culverts.Count})
        Assert.Equal("Could not find the specified sediment modeler!" & vbLf & "Please check extensions.", messages.Last())
    End Sub

    ''' <summary>Where road G runs on into H (TestData.Chain) a culvert takes the existing node; removing it reconnects them.</summary>
    <Fact> Public Sub CreateAtAJunctionThenRemoveReconnects()
        m_Folder = TestData.Chain()
        m_Host = FlowSetUpTests.SetUpFlow(m_Folder)
        AnalysisTests.Analyze(m_Host)
        Dim roadsBefore = Roads.Count, totalBefore = Total()
        ' South of the node both roads' nearest point is the node itself.
        Use("clsCrtCulv", 305, 338)
        Assert.Equal(roadsBefore, Roads.Count)
        Assert.Equal(2L, CLng(Culvert(305, 345)("REMCD")))
        Dim g = Roads.Single(Function(r) r.Geometry.Coordinates(0).Y = 385).Attributes
        Assert.Equal(Culvert(305, 345)("RSAID"), g("CULV"))
        AnalysisTests.AssertCulvertSums(m_Host, m_Folder)
        Use("clsRmvCulv", 305, 345)
        Assert.Equal(totalBefore, Total(), 9)
        AnalysisTests.AssertCulvertSums(m_Host, m_Folder)
    End Sub
End Class
