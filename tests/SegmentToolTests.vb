Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Geodatabase

''' <summary>Issue 7: the segment tools, run through the host after Road SetUp.</summary>
Public Class SegmentToolTests
    ''' <summary>The standard folder and a road F with a middle vertex, set up keeping the grades (A 3, B 5, D 7, E 9, F 2).</summary>
    Private ReadOnly m_Folder As String = TestData.WithRoads({380, 45, 300, 45, 230, 45})
    Private ReadOnly m_Host As Host

    Public Sub New()
        m_Host = New Host(m_Folder)
        m_Host.Start()
        RoadSetUpTests.SetUpRoads(m_Host, createNew:=False, override:=False)
    End Sub

    ''' <summary>Moves the pointer to the map point, then presses and releases the button.</summary>
    Private Sub Mouse(ByVal x As Double, ByVal y As Double, Optional ByVal button As Integer = 1)
        Dim p = m_Host.Pixel(x, y)
        m_Host.App.MouseMove(0, p.X, p.Y)
        m_Host.App.MouseDown(button, p.X, p.Y)
        m_Host.App.MouseUp(button, p.X, p.Y)
        Ui.AssertAllShown()
    End Sub

    ''' <summary>The roads on disk after leaving the tool for another.</summary>
    Private Function Roads(Optional ByVal nextTool As String = "clsFlip") As List(Of NetTopologySuite.Features.Feature)
        m_Host.Click(nextTool)
        Return TestData.Rows(m_Folder, "roads")
    End Function

    Private Shared Function Grades(ByVal rows As List(Of NetTopologySuite.Features.Feature)) As Long()
        Return rows.Select(Function(r) CLng(r.Attributes("grade"))).OrderBy(Function(g) g).ToArray()
    End Function

    Private Sub SetGrade(ByVal text As String, Optional ByVal messages As List(Of String) = Nothing)
        m_Host.Click("clsSegGrade")
        Mouse(345, 175)
        Dim box = Ui.Find(Of TextBox)(Application.OpenForms("frmGradeField"), "tboGradeField")
        Assert.Equal("5", box.Text)
        box.Text = text
        If messages IsNot Nothing Then Ui.ExpectMessage(messages)
        Mouse(345, 175, 2)
    End Sub

    <Fact> Public Sub SegmentGradeWritesTheTypedGradeOfThePickedRoad()
        SetGrade("9")
        Assert.Equal({2L, 3L, 3L, 7L, 7L, 9L, 9L}, Grades(Roads()))
    End Sub

    <Fact> Public Sub SegmentGradeWritesNothingForText()
        SetGrade("steep")
        Assert.Equal({2L, 3L, 3L, 5L, 7L, 7L, 9L}, Grades(Roads()))
    End Sub

    ''' <summary>40000 is past the grade's Short range; the next grade is still saved.</summary>
    <Fact> Public Sub SegmentGradeSavesAgainAfterAGradeOutOfRange()
        Dim messages As New List(Of String)
        SetGrade("40000", messages)
        Assert.Equal({"error 6"}, messages)
        Ui.Find(Of TextBox)(Application.OpenForms("frmGradeField"), "tboGradeField").Text = "9"
        Mouse(345, 175, 2)
        Assert.Equal({2L, 3L, 3L, 7L, 7L, 9L, 9L}, Grades(Roads()))
    End Sub

    ''' <summary>Stop while Segment grade is the current tool, then the host's Select button.</summary>
    <Fact> Public Sub SegmentGradeLetsGoAfterTheExtensionStops()
        m_Host.Click("clsSegGrade")
        m_Host.Click("clsStop")
        m_Host.App.SelectFeatures()
    End Sub

    ''' <summary>The user's own edit session, open before the tool is chosen, stays open after it.</summary>
    <Theory, InlineData("clsSegGrade"), InlineData("clsNodeGrade"), InlineData("clsFlip"), InlineData("clsSplit"), InlineData("clsMerge")>
    Public Sub SegmentToolsLeaveTheUsersEditSessionOpen(ByVal tool As String)
        Dim edit As IWorkspaceEdit = CType(m_Host.Ext.RoadLayer.FeatureClass, IDataset).Workspace
        CType(m_Host.App.FindExtensionByCLSID(New ESRI.ArcGIS.esriSystem.UID With {.Value = "esriEditor.editor"}), IEditor).StartEditing(edit)
        m_Host.Click(tool)
        m_Host.App.SelectFeatures()
        Assert.True(edit.IsBeingEdited)
        edit.StopEditing(False)
    End Sub

    ''' <summary>A's two pieces and E meet at E's lower end.</summary>
    <Fact> Public Sub NodeGradeLeftClickRaisesEveryRoadAtTheNode()
        m_Host.Click("clsNodeGrade")
        Mouse(167, 249)
        Assert.Equal({2L, 4L, 4L, 5L, 7L, 7L, 10L}, Grades(Roads()))
    End Sub

    <Fact> Public Sub NodeGradeRightClickLowersEveryRoadAtTheNode()
        m_Host.Click("clsNodeGrade")
        Mouse(167, 249, 2)
        Assert.Equal({2L, 2L, 2L, 5L, 7L, 7L, 8L}, Grades(Roads()))
    End Sub

    <Fact> Public Sub FlipReversesTheRoadUnderThePointer()
        m_Host.Click("clsFlip")
        Mouse(345, 175)
        Dim b = Roads("clsSplit").Single(Function(r) r.Geometry.Coordinates.Any(Function(c) c.Y = 105))
        Assert.Equal({355.0, 105, 335, 245}, b.Geometry.Coordinates.SelectMany(Function(c) {c.X, c.Y}))
    End Sub

    <Fact> Public Sub SplitCutsTheRoadAtTheVertexKeepingItsAttributes()
        m_Host.Click("clsSplit")
        Mouse(302, 48)
        Dim f = Roads().Where(Function(r) r.Geometry.Coordinates.Any(Function(c) c.Y = 45)).ToList()
        Assert.Equal({"380 300", "300 230"}, f.Select(Function(r) r.Geometry.Coordinates.First().X & " " & r.Geometry.Coordinates.Last().X).OrderByDescending(Function(s) s))
        Assert.All(f, Sub(r) Assert.Equal(2L, CLng(r.Attributes("grade"))))
    End Sub

    ''' <summary>A's lower piece ends where B starts.</summary>
    <Fact> Public Sub MergeJoinsTwoRoadsIntoOne()
        Dim before = TestData.Rows(m_Folder, "roads")
        m_Host.Click("clsMerge")
        Mouse(333, 243)
        Dim after = Roads()
        Assert.Equal(before.Count - 1, after.Count)
        Dim ab = after.Single(Function(r) r.Geometry.Coordinates.Any(Function(c) c.Y = 105))
        Assert.Equal(1, ab.Geometry.NumGeometries)
        Assert.Equal(before.Where(Function(r) r.Geometry.Coordinates.Any(Function(c) c.X = 335)).Sum(Function(r) r.Geometry.Length), ab.Geometry.Length, 6)
    End Sub

    ''' <summary>
    ''' After a merge at the node of A's pieces and E, right clicks step to the pair (1, 2); a press
    ''' at B's start, where two roads meet, then takes their first pair.
    ''' </summary>
    <Fact> Public Sub MergeAfterSteppingPairsAtABiggerNode()
        Dim before = TestData.Rows(m_Folder, "roads")
        m_Host.Click("clsMerge")
        Mouse(167, 249)
        Dim messages As New List(Of String)
        Ui.ExpectMessage(messages) : Ui.ExpectMessage(messages)
        For i = 1 To 3
            m_Host.App.MouseDown(2, 0, 0)
        Next
        Ui.AssertAllShown()
        Mouse(333, 243)
        Assert.Equal(before.Count - 2, Roads().Count)
    End Sub

    ''' <summary>A two-part road, and a road ending inside another, drawn after Road SetUp.</summary>
    <Fact> Public Sub EnforceConnectivitySeparatesPartsAndCutsAtEnds()
        Dim fc = m_Host.Ext.RoadLayer.FeatureClass
        TestData.Add(fc, TestData.Parts({250, 150, 250, 120}, {270, 150, 270, 120}), "grade", 1)
        TestData.Add(fc, TestData.Line(230, 200, 300, 200), "grade", 1)
        TestData.Add(fc, TestData.Line(260, 230, 260, 200), "grade", 1)
        m_Host.Click("clsEnforCon")
        Dim rows = TestData.Rows(m_Folder, "roads")
        Assert.Equal(12, rows.Count)
        Assert.All(rows, Sub(r) Assert.Equal(1, r.Geometry.NumGeometries))
        Assert.Equal(3, rows.Where(Function(r) r.Geometry.Coordinates.Any(Function(c) c.X = 260 AndAlso c.Y = 200)).Count())
    End Sub
End Class
