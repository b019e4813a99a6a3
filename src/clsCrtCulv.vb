' Places a culvert point on the road network and updates road links and sediment totals for it,
' working as an ArcMap command and map tool. OnCreate finds the host extension, and OnClick caches
' the layers, field indexes, sediment model, snap agent and marker symbol that the later handlers
' use. Each OnMouseMove snaps the cursor onto a road, XOR-draws a marker there and keeps the
' snapped point in m_pNewPoint. OnMouseDown takes that point and, in one edit operation, may split
' the road under it. It then stores a new culvert whose sediment is its delivery fraction times
' the sediment of the roads that drain to it. Deactivate erases the marker and stops editing with
' the edits saved.
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports Microsoft.VisualBasic.Compatibility
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.Utility
Imports System.Runtime.InteropServices

<ProgId("clsCrtCulv_NET.clsCrtCulv")> _
Public Class clsCrtCulv
    Implements ICommand
    Implements ITool

    ''' <summary>
    ''' Set from the extension in OnClick and cleared in Deactivate, so these layer fields are
    ''' usable only while the tool is active.
    ''' </summary>
    Dim m_pRoadLayer As IFeatureLayer
    Dim m_pCulvLayer As IFeatureLayer
    Dim m_pSedModel As Sediment.ISedimentModel
    Dim m_pApp As IApplication
    Dim m_pBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' Cached GDI handle for ICommand_Bitmap; zero means no handle has been made yet.
    ''' </summary>
    Dim m_hBitmap As Integer
    Dim m_pMouseCur As System.Drawing.Icon
    Dim m_pExt As clsExt
    Dim m_pWksEdit As IWorkspaceEdit
    Dim m_pRefresh As ESRI.ArcGIS.Geodatabase.IInvalidArea
    Dim m_pDisplay As IDisplay
    Dim m_pSymbol As ISymbol
    ''' <summary>
    ''' Last snapped cursor position, written by OnMouseMove and read by OnMouseDown; Nothing until
    ''' the mouse moves over the map and again after Refresh or Deactivate.
    ''' </summary>
    Dim m_pNewPoint As IPoint
    Dim m_pSnapAgent As IFeatureSnapAgent
    ''' <summary>
    ''' Road field indexes from Util.GetFieldIndexes; OnMouseDown uses position 0 as the road ID, 3
    ''' and 4 as the from and to nodes, 5 to 7 as the three upstream-road links, 8 as the downstream
    ''' road, 9 as the culvert ID and 10 as the sediment.
    ''' </summary>
    Dim m_lRoadFieldInd() As Integer
    ''' <summary>
    ''' Culvert field indexes; position 0 is the culvert ID, 1 the type code, 2 the delivery
    ''' fraction and 3 the sediment.
    ''' </summary>
    Dim m_lCulFieldInd() As Integer

    ''' <summary>
    ''' Editor found in OnMouseMove; OnMouseDown stops its session with a save and releases it after
    ''' each click.
    ''' </summary>
    Dim pEditor As IEditor
    ''' <summary>
    ''' Used only as text in the error messages.
    ''' </summary>
    Const c_ModuleFileName As String = "C:\CULSED\RoadSedimentAnalyst.NET\clsCreateCulvertTask.vb"

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the class under the ArcMap commands category so that it can be added to a
        ' toolbar.
        CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        CATIDs.MxCommands.Unregister(regKey)
    End Sub
#End Region

    Private Sub Class_Initialize_Renamed()
        On Error GoTo errHandler
        ' Bitmap and cursor come from the resource file; a failed load goes to the handler and
        ' leaves the field Nothing, so Bitmap and Cursor then return 0.
        m_pBitmap = VB6.LoadResPicture("Add", VB6.LoadResConstants.ResBitmap)
        m_pMouseCur = VB6.LoadResPicture("Digitize", VB6.LoadResConstants.ResCursor)

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "Class_Initialize " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        On Error GoTo errHandler
        m_pBitmap.Dispose()
        m_pMouseCur.Dispose()
        m_pExt = Nothing
        m_pApp = Nothing
        Exit Sub

errHandler:
        ErrorHandling.HandleError(True, "Class_Terminate " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            If Not m_pBitmap Is Nothing Then
                ' GetHbitmap makes a new GDI handle on every call, so the handle is made once and
                ' reused on later reads.
                If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
                ICommand_Bitmap = m_hBitmap
            End If
        End Get
    End Property
    Public ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            On Error GoTo errHandler
            Caption = "AddCulv"

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Caption " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


        End Get
    End Property
    Public ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            On Error GoTo errHandler
            Category = "Road Sediment Analyst"

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Category " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

        End Get
    End Property
    ''' <summary>
    ''' Never assigned, so the button is never shown checked.
    ''' </summary>
    Public ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            On Error GoTo errHandler

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Checked " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


        End Get
    End Property
    Public ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            On Error GoTo errHandler
            If Not (m_pExt Is Nothing) Then
                ' The tool is available only after the extension is started and its analysis has
                ' run, because OnClick reads the layers and settings it holds.
                Enabled = (m_pExt.IsStarted And m_pExt.IsAnalyzed)
            Else
                Enabled = False
            End If

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Enabled " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


        End Get
    End Property
    Public ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            On Error GoTo errHandler


            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_HelpContextID " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


        End Get
    End Property
    Public ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            On Error GoTo errHandler

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_HelpFile " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

        End Get
    End Property
    Public ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            On Error GoTo errHandler
            Message = "Add A Culvert And Calculate It's Sediment"

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Message " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


        End Get
    End Property
    Public ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            On Error GoTo errHandler
            Name = "AddCulv"

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Name " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

        End Get
    End Property
    ''' <summary>
    ''' Runs when the tool is picked. It caches the layers, field indexes, sediment model, snap
    ''' agent and marker symbol, and it opens an undoable edit session on the road workspace unless
    ''' one is already open.
    ''' </summary>
    Public Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo errHandler
        Dim pMxDoc As IMxDocument
        Dim pColor As IColor
        Dim pMarkerSymbol As IMarkerSymbol
        Dim pDataset As IDataset
        ' Display, layers and field indexes are read fresh on each pick, so a change in the
        ' extension's layers takes effect the next time the tool is chosen.
        pMxDoc = m_pApp.Document
        m_pDisplay = pMxDoc.ActiveView.ScreenDisplay
        m_pRoadLayer = m_pExt.RoadLayer
        m_pCulvLayer = m_pExt.CulvLayer
        m_lRoadFieldInd = Util.GetFieldIndexes((m_pRoadLayer.FeatureClass), "road")
        m_lCulFieldInd = Util.GetFieldIndexes((m_pCulvLayer.FeatureClass), "culvert")
        ' The model is found by the name stored in the extension and must expose
        ' Sediment.ISedimentModel.
        m_pSedModel = m_pApp.FindExtensionByName(m_pExt.SedModelName)
        If (m_pSedModel Is Nothing) Then
            MsgBox("Could not find the specified sediment modeler!" & vbLf & "Please check extensions.")
            Exit Sub
        End If
        m_pSedModel.DistanceToStream = m_pExt.DistToStreamsLayer
        m_pSedModel.MaxDeliveryDistance = m_pExt.MaxDeliveryDistance
        ' The snap agent pulls points onto road line boundaries; DrawSymbol uses it, so
        ' m_pNewPoint always lies on a road line when one is within the tolerance.
        m_pSnapAgent = New FeatureSnap
        With m_pSnapAgent
            .FeatureClass = m_pRoadLayer.FeatureClass
            .HitType = esriGeometryHitPartType.esriGeometryPartBoundary
        End With
        m_pSymbol = New SimpleMarkerSymbol
        ' The not-XOR pen makes a second draw at the same spot restore the pixels, which is how
        ' OnMouseMove and Deactivate erase the old marker without a full redraw.
        m_pSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen
        pMarkerSymbol = m_pSymbol
        pColor = New RgbColor
        pColor.RGB = RGB(0, 0, 0)
        pMarkerSymbol.Color = pColor
        pMarkerSymbol.Size = 8
        pDataset = m_pRoadLayer.FeatureClass
        m_pWksEdit = pDataset.Workspace
        If Not m_pWksEdit.IsBeingEdited Then m_pWksEdit.StartEditing(True)
        ' Collects every changed feature or point in OnMouseDown so the screen is redrawn once,
        ' after the edit operation ends.
        m_pRefresh = New InvalidArea
        m_pRefresh.Display = m_pDisplay

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ICommand_OnClick " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub
    Public Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        On Error GoTo errHandler
        m_pApp = hook
        Dim pUID As New UID
        pUID.Value = "clsExt_NET.clsExt"
        ' Finds the host extension by ProgID; if it is not loaded m_pExt stays Nothing and Enabled
        ' returns False.
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)
        Exit Sub

errHandler:
        ErrorHandling.HandleError(True, "ICommand_OnCreate " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Public ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            On Error GoTo errHandler
            Tooltip = "Add A Culvert And Compute It's Sediment"

            Exit Property
errHandler:
            ErrorHandling.HandleError(True, "ICommand_Tooltip " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

        End Get
    End Property
    ' --------------------------
    ' the tool interface members
    ' --------------------------
    Public ReadOnly Property Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            If Not m_pMouseCur Is Nothing Then
                ' The icon handle is passed to ArcMap as an Int32.
                Cursor = m_pMouseCur.Handle.ToInt32()
            End If
        End Get
    End Property

    Public Function Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate

        On Error GoTo errHandler
        ' Drawing the last point again erases the XOR marker before the point and symbol are
        ' released.
        DrawSymbol(m_pNewPoint)
        m_pNewPoint = Nothing

        m_pDisplay = Nothing
        m_pSymbol = Nothing
        ' StopEditing(True) saves every edit made while the tool was active.
        If Not m_pWksEdit Is Nothing AndAlso m_pWksEdit.IsBeingEdited Then
            m_pWksEdit.StopEditing(True)
        End If
        m_pWksEdit = Nothing
        m_pRefresh = Nothing
        m_pRoadLayer = Nothing
        m_pCulvLayer = Nothing
        m_pSedModel = Nothing
        m_pSnapAgent = Nothing
        Deactivate = True

        Exit Function
errHandler:
        ErrorHandling.HandleError(True, "ITool_Deactivate " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


    End Function

    ''' <summary>
    ''' Returns False, so the tool does not claim the right-click.
    ''' </summary>
    Public Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
        On Error GoTo errHandler


        Exit Function
errHandler:
        ErrorHandling.HandleError(True, "ITool_OnContextMenu " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Function

    Public Sub OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        On Error GoTo errHandler

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ITool_OnDblClick " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    Public Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
        On Error GoTo errHandler

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ITool_OnKeyDown " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    Public Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
        On Error GoTo errHandler
        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ITool_OnKeyUp " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' Works in one edit operation: find the road under the snapped point and cut it there. Pick or
    ''' make the road segment that gets the culvert, link upstream roads to the new culvert, and
    ''' store the culvert. Then re-total the culvert named on that road, redraw once and show the
    ''' summed sediment of all culverts. Any error undoes the open operation in the handler.
    ''' </summary>
    Public Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        On Error GoTo errHandler
        Dim pRoadFeature As IFeature
        ' Dimensioned 0 to 2; CutPolylineAtPoint fills index 0 with the part before the point and
        ' index 1 with the part after it.
        Dim pRoadPoly(2) As IPolyline
        Dim pCulFeature As IFeature
        Dim pNewRoadFeature As IFeature
        Dim lChildID As Integer
        Dim lNewRoadLine As Integer
        Dim lRoadIDx As Integer
        ' Culvert type code: 1 when the road was split in two, 2 when the culvert sits on an
        ' existing end of a road.
        Dim iRemCd As Short
        Dim lCulFidId As Integer
        Dim lNewCulvID As Integer
        Dim lCulType As Integer
        Dim lCulDelivery As Integer
        Dim lCulSed As Integer
        Dim lRoadUp As Integer
        Dim lRoadUp2 As Integer
        Dim lRoadUp3 As Integer
        Dim lFNode As Integer
        Dim lTNode As Integer
        Dim lNewNode As Integer
        Dim lRoadCulv As Integer
        Dim lRoadSed As Integer
        Dim lToRoad As Integer
        Dim dPercentage As Double

        ' --- Change in the code to implement the
        ' --- culverts on forks and forks on culverts ---------
        Dim pTempLine As IPolyline

        ' Nothing when the mouse has not moved since activation or Refresh, so a click made before
        ' any move does nothing.
        If Not m_pNewPoint Is Nothing Then

            '--- find the road feature which mousedown occurs on ---
1:          pRoadFeature = Util.FindFeatureXPoint((m_pRoadLayer.FeatureClass), m_pNewPoint)

2:          If Not pRoadFeature Is Nothing Then
3:              lRoadIDx = m_lRoadFieldInd(0)
4:              lFNode = m_lRoadFieldInd(3)
5:              lTNode = m_lRoadFieldInd(4)
6:              lRoadUp = m_lRoadFieldInd(5)
7:              lRoadUp2 = m_lRoadFieldInd(6)
8:              lRoadUp3 = m_lRoadFieldInd(7)
9:              lToRoad = m_lRoadFieldInd(8)
10:             lRoadCulv = m_lRoadFieldInd(9)
11:             lRoadSed = m_lRoadFieldInd(10)
12:             lCulFidId = m_lCulFieldInd(0)
13:             lCulType = m_lCulFieldInd(1)
14:             lCulDelivery = m_lCulFieldInd(2)
15:             lCulSed = m_lCulFieldInd(3)
16:             m_pWksEdit.StartEditOperation()

17:             iRemCd = 2
18:             pTempLine = pRoadFeature.Shape
19:             lNewCulvID = Util.GetMaxValue((m_pCulvLayer.FeatureClass), lCulFidId) + 1


20:             Util.CutPolylineAtPoint(pTempLine, m_pNewPoint, pRoadPoly)
21:             If pRoadPoly(0).Length = 0 Then
22:                 If Not ConnectFnct.HasParents(pRoadFeature, lRoadUp, lRoadUp2, lRoadUp3) Then

23:                     MsgBox("debug message: can't add there")
                        ' Nothing has been stored in the operation yet, so ending it leaves the
                        ' data unchanged; the cut start of a road with no upstream parents is
                        ' refused.
                        m_pWksEdit.StopEditOperation()
                        Exit Sub
                    End If
24:
                Else

                    ' A zero-length second part means the point is the road's end, so the culvert
                    ' goes on the downstream road named in the ToRoad field instead.
                    If pRoadPoly(1).Length = 0 Then
25:                     lChildID = pRoadFeature.Value(lToRoad)

26:                     If lChildID = -1 Then
27:                         MsgBox("debug message: can't add on top of another culvert")
                            ' A ToRoad value of -1 is refused; as above, nothing has been stored
                            ' yet.
                            m_pWksEdit.StopEditOperation()
                            Exit Sub
                        Else
28:                         pRoadFeature = Util.FindOneFeature((m_pRoadLayer.FeatureClass), "RSAID", lChildID)
                        End If

                    Else
                        ' Interior point: the part after the point becomes a new road and the
                        ' original keeps the part before it. For example, road 12 from node 5 to
                        ' node 9, with 40 as the highest road ID and 60 as the highest node, gives
                        ' new road 41 with Up 12, FNode 61 and TNode 9, while road 12 gets TNode
                        ' 61. The culvert is then attached to road 41. Its sediment is its
                        ' delivery fraction times the summed road sediment, so 0.25 times 400
                        ' gives 100.
                        iRemCd = 1

                        '--- add the new line to the feature layer ---
29:                     pNewRoadFeature = m_pRoadLayer.FeatureClass.CreateFeature

30:                     pNewRoadFeature.Shape = pRoadPoly(1)

                        '--- update the attributes of the line ---
31:                     Util.CopyAllNonRSAtributes(pRoadFeature, pNewRoadFeature, m_lRoadFieldInd, m_pRoadLayer.FeatureClass.ShapeFieldName)


                        '--- update the RoadID of the new feature ---
32:                     lNewRoadLine = Util.GetMaxValue((m_pRoadLayer.FeatureClass), lRoadIDx) + 1
33:                     pNewRoadFeature.Value(lRoadIDx) = lNewRoadLine

34:                     lNewNode = Util.GetMaxOfFields((m_pRoadLayer.FeatureClass), lFNode, lTNode) + 1

35:                     pNewRoadFeature.Value(lToRoad) = pRoadFeature.Value(lToRoad)
36:                     pNewRoadFeature.Value(lRoadCulv) = pRoadFeature.Value(lRoadCulv)
37:                     pNewRoadFeature.Value(lRoadUp) = pRoadFeature.Value(lRoadIDx) 'copies the rsaid to the up field
38:                     pNewRoadFeature.Value(lTNode) = pRoadFeature.Value(lTNode)
39:                     pNewRoadFeature.Value(lFNode) = lNewNode
40:                     ConnectFnct.SplitAttrib(pNewRoadFeature, pRoadFeature, lRoadSed)
41:                     pNewRoadFeature.Store()
42:                     m_pRefresh.Add(pNewRoadFeature)

                        'Changing the FNodeid on segments 
                        'upstream of the point to connect to pNewRoadFeature
43:                     ConnectFnct.ChangeOneParent(m_pRoadLayer, pRoadFeature.Value(lToRoad), pRoadFeature.Value(lRoadIDx), lNewRoadLine, lRoadUp, lRoadUp2, lRoadUp3, lRoadIDx)

44:                     pRoadFeature.Shape = pRoadPoly(0)
45:                     pRoadFeature.Value(lTNode) = lNewNode
46:                     pRoadFeature.Store()
47:                     m_pRefresh.Add(pRoadFeature)
48:                     pRoadFeature = pNewRoadFeature

                    End If
                End If
49:             ConnectFnct.SetUpstream(lNewCulvID, m_pRoadLayer, pRoadFeature, lRoadUp, lRoadUp2, lRoadUp3, lRoadCulv)

50:             ConnectFnct.SevereChild(pRoadFeature, m_pRoadLayer, lRoadUp, lRoadUp2, lRoadUp3, lToRoad)

51:             pCulFeature = m_pCulvLayer.FeatureClass.CreateFeature

52:             pCulFeature.Shape = m_pNewPoint
53:             pCulFeature.Value(lCulFidId) = lNewCulvID
54:             pCulFeature.Value(lCulType) = iRemCd

55:             dPercentage = m_pSedModel.GetDeliveryPotential(m_pNewPoint)

56:             pCulFeature.Value(lCulDelivery) = dPercentage

57:             pCulFeature.Value(lCulSed) = dPercentage * ConnectFnct.SumUpSed((m_pRoadLayer.FeatureClass), lRoadSed, "CULV", lNewCulvID)

58:             pCulFeature.Store()
59:             m_pRefresh.Add(m_pNewPoint)

60:             pCulFeature = Util.FindOneFeature(m_pCulvLayer.FeatureClass, "RSAID", pRoadFeature.Value(lRoadCulv))

61:             If Not pCulFeature Is Nothing Then
62:                 pCulFeature.Value(lCulSed) = pCulFeature.Value(lCulDelivery) * ConnectFnct.SumUpSed((m_pRoadLayer.FeatureClass), lRoadSed, "CULV", pCulFeature.Value(lCulFidId))
63:
64:                 pCulFeature.Store()
65:                 m_pRefresh.Add(pCulFeature)
                End If

66:             m_pWksEdit.StopEditOperation()
67:             m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

68:             m_pExt.ShowTotalSed(Util.SumValuesOnField((m_pCulvLayer.FeatureClass), lCulSed))
            End If  'is nothing
        End If  'is nothing
69:     pRoadFeature = Nothing
70:     pTempLine = Nothing
71:     pRoadPoly(0) = Nothing
72:     pRoadPoly(1) = Nothing
73:     pNewRoadFeature = Nothing
74:     pCulFeature = Nothing
75:     If Not pEditor Is Nothing Then pEditor.StopEditing(True)
76:     pEditor = Nothing

        ' The editor session closed just above is the one OnMouseMove starts, so each mouse move
        ' can start it again.
        Exit Sub
' Stopping and then undoing an open operation drops a partly made split or culvert. The undo relies
' on StartEditing(True) in OnClick.
errHandler:
        If CType(m_pWksEdit, IWorkspaceEdit2).IsInEditOperation Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        ErrorHandling.HandleError(True, "ITool_OnMouseDown " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' On every move the Editor's snap environment is set to the road snap agent at 100 pixels, and
    ''' the Editor session is started if none is open. With no button held, the old marker is erased
    ''' by redrawing it, the cursor is converted to map units and the new point is snapped and
    ''' drawn.
    ''' </summary>
    Public Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove


        On Error GoTo errHandler
        ' Without the sediment model OnClick set up no snap agent, symbol or edit session.
        If m_pSedModel Is Nothing Then Exit Sub
602:
603:
604:
        ' The Editor's snapping is replaced on each call, so any snap agents the user had set are
        ' cleared while the tool moves.
        Dim pEnvironment As ISnapEnvironment

        Dim pUID As New UID
        Dim pDataset As IDataset

606:    pUID.Value = "esriEditor.editor"
607:    pEditor = m_pApp.FindExtensionByCLSID(pUID)

608:    pEnvironment = pEditor

609:    pEnvironment.ClearSnapAgents()

610:    pEnvironment.AddSnapAgent(m_pSnapAgent)
611:    pEnvironment.SnapTolerance = 100
612:
613:    pEnvironment.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels


614:    If pEditor.EditState = esriEditState.esriStateEditing Then
616:
        Else
            ' Only the not-editing state starts a session on the road workspace; any other state
            ' leaves the Editor as it is.
            If pEditor.EditState = esriEditState.esriStateNotEditing Then
617:
618:            pDataset = m_pExt.RoadLayer.FeatureClass
619:            pEditor.StartEditing(pDataset.Workspace)
621:
            End If
        End If


1:      If button = 0 Then

2:          DrawSymbol(m_pNewPoint)
3:          m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(x, y)
4:          DrawSymbol(m_pNewPoint)
        End If
        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ITool_OnMouseMove " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    Public Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        On Error GoTo errHandler

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ITool_OnMouseUp " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' After ArcMap repaints, the XOR marker is gone, so the point is dropped; redrawing it on the
    ''' next move would draw a marker instead of erasing one.
    ''' </summary>
    Public Sub Refresh(ByVal hdc As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        On Error GoTo errHandler
        m_pNewPoint = Nothing

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "ITool_Refresh " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' The point is changed in place by the snap, so a caller's point ends up at the snapped
    ''' location that OnMouseDown later uses.
    ''' </summary>
    Public Sub DrawSymbol(ByRef pPoint As Object)
        On Error GoTo errHandler
        If Not pPoint Is Nothing Then
            m_pDisplay.StartDrawing(m_pDisplay.hDC, esriScreenCache.esriNoScreenCache)
            m_pSymbol.SetupDC(m_pDisplay.hDC, m_pDisplay.DisplayTransformation)
            ' Moves the point onto the nearest road boundary within a tolerance of 100 before
            ' drawing; when nothing is in range the point keeps its position.
            m_pSnapAgent.Snap(Nothing, pPoint, 100.0)
            m_pSymbol.Draw(pPoint)
            m_pSymbol.ResetDC()
            m_pDisplay.FinishDrawing()
        End If

        Exit Sub
errHandler:
        ErrorHandling.HandleError(True, "DrawSymbol " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub


End Class
