Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Editor

''' <summary>
''' Map tool that drags a culvert to a new spot on the road network. Mouse down picks the culvert,
''' mouse move tracks a snapped marker, and mouse up rebuilds roads, links and sediment values
''' inside one edit operation.
''' </summary>
<ProgId("clsMoveCulv_NET.clsMoveCulv")> _
Public Class clsMoveCulv
  Implements ICommand
  Implements ITool

#Region "COM Registration Function(s)"
  <ComRegisterFunction()> _
  Public Shared Sub Reg(ByVal regKey As String)
    'Required for ArcGIS Component Category Registrar support
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
  End Sub

  <ComUnregisterFunction()> _
  Public Shared Sub Unreg(ByVal regKey As String)
    'Required for ArcGIS Component Category Registrar support
    ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
  End Sub

  Private Sub Class_Initialize_Renamed()
    On Error GoTo ErrHandler
34: Exit Sub
ErrHandler: HandleError(True, "Class_Initialize " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  Public Sub New()
    MyBase.New()
    Class_Initialize_Renamed()
  End Sub

  Private Sub Class_Terminate_Renamed()
    On Error GoTo ErrHandler

46: m_pBitmap = Nothing
    ' Drops the COM and drawing references held for the tool's lifetime.
    m_pMouseCur = Nothing
48: m_pExt = Nothing
49: m_pApp = Nothing

    Exit Sub
ErrHandler: HandleError(True, "Class_Terminate " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

#End Region

  Private m_pRoadLayer As IFeatureLayer  'road featurelayer
  Private m_pCulvLayer As IFeatureLayer
  Private m_pSedModel As Sediment.ISedimentModel
  Private m_pApp As ESRI.ArcGIS.Framework.IApplication   'Ref to ArcMap application
  Private m_pBitmap As System.Drawing.Bitmap
  Private m_hBitmap As Integer
  Private m_pMouseCur As System.Drawing.Icon
  Private m_pExt As clsExt
  Private m_pWksEdit As IWorkspaceEdit
  Private m_pRefresh As ESRI.ArcGIS.Geodatabase.IInvalidArea
  Private m_pDisplay As IDisplay
  Private m_pSymbol As ISymbol
  ''' <summary>
  ''' Last point drawn with the XOR marker. Drawing it again erases it, so it must be the exact
  ''' point that is currently on screen.
  ''' </summary>
  Private m_pNewPoint As IPoint
  ''' <summary>
  ''' Culvert location taken on mouse down. OnMouseUp moves a culvert only when this is set and
  ''' differs from the current point.
  ''' </summary>
  Private m_pCulvertPoint As IPoint
  'need and extra snap agent for points
  Private m_pPointSnapAgent As IFeatureSnapAgent
  ''' <summary>
  ''' Snaps to road line boundaries. DrawSymbol switches to it once a culvert has been picked.
  ''' </summary>
  Private m_pLineSnapAgent As IFeatureSnapAgent

  ' Snapping stuff
  Private m_bOnCulvert As Boolean

  ''' <summary>
  ''' Fetched on every mouse move and released in OnMouseUp's cleanup.
  ''' </summary>
  Dim pEditor As ESRI.ArcGIS.Editor.IEditor

  ''' <summary>
  ''' OnMouseUp reads fixed positions 0 and 3 to 10 of this array, so GetFieldIndexes must keep the
  ''' road field order.
  ''' </summary>
  Dim m_lRoadFieldInd() As Integer
  ''' <summary>
  ''' Positions 0 to 3 hold the culvert id, removal code, delivery potential and sediment
  ''' fields, in that order.
  ''' </summary>
  Dim m_lCulFieldInd() As Integer

  Private Const c_ModuleFileName As String = "C:\CULSED\RoadSedimentAnalyst.NET\clsMoveCulv.vb"

  Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
    Get
      On Error GoTo ErrHandler
59:   If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
      Return m_hBitmap
ErrHandler: HandleError(True, "ICommand_Bitmap " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
    Get
      On Error GoTo ErrHandler
70:   Return "MoveCulv"
ErrHandler: HandleError(True, "ICommand_Caption " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
    Get
      On Error GoTo ErrHandler
81:   Return "Road Sediment Analyst"
ErrHandler: HandleError(True, "ICommand_Category " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
    Get
      On Error GoTo ErrHandler
      Exit Property
ErrHandler: HandleError(True, "ICommand_Checked " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  ''' <summary>
  ''' The tool is usable only once the extension exists and reports both started and analyzed.
  ''' </summary>
  Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
    Get
      On Error GoTo ErrHandler
104:  If Not m_pExt Is Nothing Then
105:    If m_pExt.IsStarted And m_pExt.IsAnalyzed Then
106:      Return True
        End If
        Return False
      End If
      Return False
ErrHandler: HandleError(True, "ICommand_Enabled " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
    Get
      On Error GoTo ErrHandler
      Exit Property
ErrHandler: HandleError(True, "ICommand_HelpContextID " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
    Get
      On Error GoTo ErrHandler
      Exit Property
ErrHandler: HandleError(True, "ICommand_HelpFile " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
    Get
      On Error GoTo ErrHandler
143:  Return "Move a Culvert to a New Location Along the Road"
ErrHandler: HandleError(True, "ICommand_Message " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
    Get
      On Error GoTo ErrHandler
154:  Return "MoveCulv"
ErrHandler: HandleError(True, "ICommand_Name " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
    Get
      On Error GoTo ErrHandler
239:  Return "Move a Culvert Along the Road"
ErrHandler: HandleError(True, "ICommand_Tooltip " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  Private ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
    Get
      On Error GoTo ErrHandler
      Exit Property
ErrHandler: HandleError(True, "ITool_Cursor " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Get
  End Property

  ''' <summary>
  ''' Builds the per-activation state that every mouse handler depends on. ITool_Deactivate clears
  ''' all of it again.
  ''' </summary>
  Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
    On Error GoTo ErrHandler

    'set the ArcGIS environment pointers, as well as the road layer pointers
    Dim pMxDoc As IMxDocument
167: pMxDoc = m_pApp.Document

    'set the display variables
168: m_pDisplay = pMxDoc.ActiveView.ScreenDisplay

169: m_pRoadLayer = m_pExt.RoadLayer
170: m_pCulvLayer = m_pExt.CulvLayer
171: m_bOnCulvert = False

173: m_lRoadFieldInd = GetFieldIndexes(m_pRoadLayer.FeatureClass, "road")
174: m_lCulFieldInd = GetFieldIndexes(m_pCulvLayer.FeatureClass, "culvert")


    'set up the sediment model stuff
176: m_pSedModel = m_pApp.FindExtensionByName(m_pExt.SedModelName)
177: If m_pSedModel Is Nothing Then
178:   MsgBox("Could not find the specified sediment modeler!" & vbLf & "Please check extensions.")
      ' Without the sediment model the rest of the setup is skipped.
      Exit Sub
    End If
181: m_pSedModel.DistanceToStream = m_pExt.DistToStreamsLayer
182: m_pSedModel.MaxDeliveryDistance = m_pExt.MaxDeliveryDistance


    'setup the snap agents for both points and lines

    'create and set the line snap agent
184: m_pLineSnapAgent = New FeatureSnap
185: With m_pLineSnapAgent
186:   .FeatureClass = m_pRoadLayer.FeatureClass
187:   .HitType = esriGeometryHitPartType.esriGeometryPartBoundary
188:
    End With

    'create and set the point snap agent
189: m_pPointSnapAgent = New FeatureSnap
190: With m_pPointSnapAgent
191:   .FeatureClass = m_pCulvLayer.FeatureClass
192:   .HitType = esriGeometryHitPartType.esriGeometryPartBoundary
193:
    End With

    'define the symbol
195: m_pSymbol = New SimpleMarkerSymbol
196: m_pSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen

    ' The symbol uses the NotXOrPen raster op, so drawing the same point twice restores the
    ' screen. DrawSymbol relies on this to erase the old marker.
    Dim SimpleMarkerSym As IMarkerSymbol
198: SimpleMarkerSym = m_pSymbol

    Dim pColor As IColor
200: pColor = New RgbColor
201: pColor.RGB = RGB(0, 0, 0)

202: SimpleMarkerSym.Color = pColor
203: SimpleMarkerSym.Size = 8

    ' Edits to culvert features also run inside this road workspace's session, so both layers are
    ' expected to share it.
    Dim pDataset As IDataset
206: pDataset = m_pRoadLayer.FeatureClass

    'set the workspace edit
207: m_pWksEdit = pDataset.Workspace

    'Create a new refresh object
211: m_pRefresh = New ESRI.ArcGIS.Carto.InvalidArea
212: m_pRefresh.Display = m_pDisplay


    Exit Sub
ErrHandler: HandleError(True, "ICommand_OnClick " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' The hook is the ArcMap application, and the extension is looked up by its ProgID.
  ''' </summary>
  Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
    On Error GoTo ErrHandler

225: m_pApp = hook

    Dim pUID As UID
    pUID = New UIDClass
227: pUID.Value = "clsExt_NET.clsExt"
228: m_pExt = m_pApp.FindExtensionByCLSID(pUID)

    Exit Sub
ErrHandler: HandleError(True, "ICommand_OnCreate " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' Redraws the last marker to erase it, then saves any open session before releasing the state
  ''' built in OnClick.
  ''' </summary>
  Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate

    On Error GoTo ERR_DEACTIVATE

    'start fresh
261: DrawSymbol(m_pNewPoint)

262: m_pNewPoint = Nothing
263: m_pDisplay = Nothing
264: m_pSymbol = Nothing
266: If Not m_pWksEdit Is Nothing AndAlso m_pWksEdit.IsBeingEdited Then
267:   m_pWksEdit.StopEditing(True)
268:
    End If
269: m_pWksEdit = Nothing
270: m_pRefresh = Nothing

271: m_pRoadLayer = Nothing
272: m_pCulvLayer = Nothing
273: m_pSedModel = Nothing
274: m_pLineSnapAgent = Nothing
275: m_pPointSnapAgent = Nothing

276: ITool_Deactivate = True

    Exit Function
ERR_DEACTIVATE:
    HandleError(True, "ITool_Deactivate " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

  End Function

  Private Function ITool_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
    On Error GoTo ErrHandler

    Exit Function
ErrHandler: HandleError(True, "ITool_OnContextMenu " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Function

  Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
    On Error GoTo ErrHandler

    Exit Sub
ErrHandler: HandleError(True, "ITool_OnDblClick " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
    On Error GoTo ErrHandler

    Exit Sub
ErrHandler: HandleError(True, "ITool_OnKeyDown " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
    On Error GoTo ErrHandler

    Exit Sub
ErrHandler: HandleError(True, "ITool_OnKeyUp " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' Arms the drag only if a snapped marker is already on screen. Its point becomes the culvert to
  ''' move.
  ''' </summary>
  Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown

    On Error GoTo ERR_MOUSEDOWN

334: If Not m_pNewPoint Is Nothing Then
335:   m_pCulvertPoint = m_pNewPoint

336:   m_bOnCulvert = True
337:
    Else
338:   MsgBox("debug: m_pNewPoint is nothing")
339:
    End If
    Exit Sub
ERR_MOUSEDOWN:
    HandleError(True, "ITool_OnMouseDown " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' Rebuilds the editor's snap environment on every move and opens an edit session on the road
  ''' workspace if none is open.
  ''' </summary>
  Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove

    On Error GoTo ERR_MOUSEMOVE
    ' Without the sediment model OnClick set up no snap agents, symbol or workspace.
    If m_pSedModel Is Nothing Then Exit Sub

    'snap to the nearest feature
602:
603:  Dim pUID As UID
604:  pUID = New UIDClass
606:  pUID.Value = "esriEditor.editor"
607:  pEditor = m_pApp.FindExtensionByCLSID(pUID)
      ' The editor extension is used through its snap environment interface.
      Dim pSnapEnv As ISnapEnvironment
608:  pSnapEnv = pEditor

609:  pSnapEnv.ClearSnapAgents()
610:  pSnapEnv.AddSnapAgent(m_pPointSnapAgent)
      ' Culvert points are added before road lines, so a culvert near the cursor is preferred.
      pSnapEnv.AddSnapAgent(m_pLineSnapAgent)
611:  pSnapEnv.SnapTolerance = 100
612:
613:  pSnapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels

      'start editing if you are not, and if v is active and valid
614:  If pEditor.EditState = esriEditState.esriStateEditing Then
616:
      Else
        ' Only the not-editing state starts a session. Any other state is left as it is.
        If pEditor.EditState = esriEditState.esriStateNotEditing Then
617:      Dim pDataset As IDataset
618:      pDataset = m_pExt.RoadLayer.FeatureClass
619:      pEditor.StartEditing(pDataset.Workspace)

621:
        End If
      End If

352: If (Button = 0) Or (Button = MouseButtonConstants.LeftButton And m_bOnCulvert = True) Then
      'Clean the last symbol (it will both of the lt prev symbol and pnewPoint)
353:   DrawSymbol(m_pNewPoint)

354:   m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)

      'Display the symbol at the new snapped location
355:   DrawSymbol(m_pNewPoint)

356:
    End If


    Exit Sub
ERR_MOUSEMOVE:
    HandleError(True, "ITool_OnMouseMove " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub


  ''' <summary>
  ''' Relocation runs in two stages. First the old culvert is removed, according to its removal
  ''' code. Then the target road is cut at the new point and a new culvert is added with the next
  ''' free id. Its sediment is its delivery potential times the sediment production summed over road
  ''' segments whose CULV equals the new culvert id.
  ''' </summary>
  Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp

    Dim lCulIdx As Integer
    Dim lRemCdx As Integer
    Dim lCulSedx As Integer
    Dim lSedProdx As Integer
    Dim lDelPotx As Integer
    Dim pOldCulvPoint As IPoint
    Dim dDelPot As Double 'delivery potential
    Dim intI As Short

    Dim lRoadIDx As Integer
    Dim lPar2x As Integer
    Dim lPar3x As Integer
    Dim lCulvx As Integer
    'road side segment field indexes
    Dim lFromPtx As Integer
    Dim lPar1x As Integer
    Dim lChildx As Integer
    Dim lToPtx As Integer

    Dim pNewCulvRoad As IFeature
    ' Becomes the new culvert's removal code. It is 1 when the road was split, so a later
    ' removal merges the pieces back, and 2 otherwise.
    Dim lNewRemCd As Short
    Dim pOldRoad As IFeature
    ' Found within 1e-9 of the drag start, so it must sit on that point.
    Dim pOldCulv As IFeature
    ' Reused later for the culvert below the new one, whose sediment is recalculated after the
    ' move.
    Dim pNewCulv As IFeature
    ' Last element returned by IdentifyUpperLower after the segments are reunited.
    Dim pChild As IFeature
    Dim vRemCd As Object

    Dim pNewRoad As IPolyline

    ' Halves from CutPolylineAtPoint. Index 0 runs from the road start to the point and stays on
    ' the old feature. Index 1 runs to the road end and goes to a new feature. A zero length means
    ' the point is at that end.
    Dim pRoadPoly(1) As IPolyline
    ' Replaced by the array IdentifyUpperLower returns, so loops use LBound and UBound rather than
    ' this size.
    Dim pSegments(2) As IFeature
    Dim pTopoOp As ITopologicalOperator

    ' Any error undoes the open edit operation and discards the session, so no half-relinked roads
    ' are saved.
    On Error GoTo ERR_MOUSEUP

378: If Not m_pCulvertPoint Is Nothing Then

380:   If Not m_pNewPoint Is Nothing AndAlso Not m_pCulvertPoint.Compare(m_pNewPoint) = 0 Then

381:     If Not FindFeatureXPoint(m_pCulvLayer.FeatureClass, m_pNewPoint) Is Nothing Then
382:       MsgBox("cannot add on top of another culvert")
383:       GoTo CleanUp
        End If

        'start edit operation
386:     If Not m_pWksEdit.IsBeingEdited Then m_pWksEdit.StartEditing(True)

        'find the old culvert
389:     pOldCulv = FindFeatureNearPoint(m_pCulvLayer.FeatureClass, m_pCulvertPoint, 0.000000001)

        'find the feature point
391:     pOldRoad = FindFeatureXPoint(m_pRoadLayer.FeatureClass, m_pNewPoint)
392:     If pOldRoad Is Nothing Then MsgBox("debug: intersected target road segment is nothing")

393:     If Not pOldRoad Is Nothing And Not pOldCulv Is Nothing Then

          'remove the old culvert
          'get indexes of the road attributes
401:       lRoadIDx = m_lRoadFieldInd(0)
402:       lFromPtx = m_lRoadFieldInd(3)
403:       lToPtx = m_lRoadFieldInd(4)
404:       lPar1x = m_lRoadFieldInd(5)
405:       lPar2x = m_lRoadFieldInd(6)
406:       lPar3x = m_lRoadFieldInd(7)
407:       lChildx = m_lRoadFieldInd(8)
408:       lCulvx = m_lRoadFieldInd(9)
409:       lSedProdx = m_lRoadFieldInd(10)
          'get indexes for the culvert attributes
410:       lCulIdx = m_lCulFieldInd(0)
411:       lRemCdx = m_lCulFieldInd(1)
412:       lDelPotx = m_lCulFieldInd(2)
413:       lCulSedx = m_lCulFieldInd(3)

          'start operation
415:       m_pWksEdit.StartEditOperation()

          'actually remove the culvert
418:       pOldCulvPoint = pOldCulv.Shape
          ' Removal code 0 means the culvert is on a stream, 1 means it split its road, and 2
          ' is the base case.
          vRemCd = pOldCulv.Value(lRemCdx)
          ' Ends the session without saving and leaves the culvert where it was.
          If vRemCd = 0 Then 'the culvert is on a stream, so it can't be disconnected

            'should never hit this point as it shoud be safe guarded solely on on mouse down action
423:         MsgBox("debug mesage: cannot remove this culvert")
424:         m_pWksEdit.StopEditing(False)

425:         GoTo CleanUp

          ElseIf vRemCd = 1 Then 'the culvert is on a root road so reconnect it

431:         pSegments = IdentifyUpperLower(m_pRoadLayer, pOldCulvPoint, lToPtx)

438:         Dim pSumGeomBag As IGeometryCollection

            'Check to see if they both exist, if not, then conditions have changed while the mouse was down
440:         If Not pSegments(0) Is Nothing And Not pSegments(1) Is Nothing Then
              'make the new attributes properties
443:           pSegments(0).Value(lChildx) = pSegments(1).Value(lChildx)
444:           pSegments(0).Value(lCulvx) = pSegments(1).Value(lCulvx)
              'update the uptream-downstream fields
447:           SetUpstream(pSegments(1).Value(lCulvx), m_pRoadLayer, pSegments(0), lPar1x, lPar2x, lPar3x, lCulvx)
              'change the current parent
451:           ChangeOneParent(m_pRoadLayer, pSegments(1).Value(lChildx), pSegments(1).Value(lRoadIDx), pSegments(0).Value(lRoadIDx), lPar1x, lPar2x, lPar3x, lRoadIDx)

              'build the union of both segments
453:           pTopoOp = New Polyline
              ' Merge case: the child, culvert, id and to point values of pSegments(1) were read
              ' above, before it is deleted below.
              pSumGeomBag = New GeometryBag
              pSumGeomBag.AddGeometry(pSegments(0).Shape)
              pSumGeomBag.AddGeometry(pSegments(1).Shape)
456:           pTopoOp.ConstructUnion(pSumGeomBag)
457:           pSegments(0).Shape = pTopoOp

              'modify the to point
459:           pSegments(0).Value(lToPtx) = pSegments(1).Value(lToPtx)
              'add up the summable attributes
461:           SumAttrib(pSegments(0), pSegments(1), lSedProdx)
              'save
462:           pSegments(0).Store()
              ' Each stored feature is added to the refresh area so that one Invalidate repaints
              ' every change.
              m_pRefresh.Add(pSegments(0))

              'delete the redundant road segment
469:           pSegments(1).Delete()
              'and the culvert
470:           pOldCulv.Delete()
              'recalc the sed prod and sed values in the culvert
467:           RecalcSed(pSegments(0).Value(lCulvx), lCulSedx, lSedProdx, lDelPotx, m_pRefresh)

              'set the strings to nothing
473:           pSegments(0) = Nothing
474:           pSegments(1) = Nothing
              pSumGeomBag = Nothing
475:
            End If

          ElseIf vRemCd = 2 Then 'base case

480:         pSegments = IdentifyUpperLower(m_pRoadLayer, pOldCulvPoint, lToPtx)
481:         ReuniteChild(pSegments, lPar1x, lPar2x, lPar3x, lChildx, lRoadIDx)
            'future option between halves, for now go with the right (final) child
482:         pChild = pSegments(UBound(pSegments))
483:         If Not pChild Is Nothing Then
              'set the new parent's downstream segment field
484:           SetUpstream(pChild.Value(lCulvx), m_pRoadLayer, pChild, lPar1x, lPar2x, lPar3x, lCulvx)
486:

              'and recalc the sedprod of the new parent
488:           RecalcSed(pChild.Value(lCulvx), lCulSedx, lSedProdx, lDelPotx, m_pRefresh)
            End If

490:         m_pRefresh.Add(pOldCulv.Extent)

            'and delete the old culvert
491:         pOldCulv.Delete()

            'set everything in pSegments to nothing
495:         For intI = LBound(pSegments) To UBound(pSegments)
496:           pSegments(intI) = Nothing
497:
            Next intI

498:
          End If

          'get the new target road segment
501:       pOldRoad = FindFeatureXPoint(m_pRoadLayer.FeatureClass, m_pNewPoint)

502:       If pOldRoad Is Nothing Then
            MsgBox("found no feature to move to")
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
            m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
            GoTo CleanUp
          End If

505:       lNewRemCd = 2

          'create the polyline that is the old road and the previous old (now not) road
507:       pNewRoad = pOldRoad.Shape

          'get the new culvert number
          Dim lNewCulvert As Integer
510:       lNewCulvert = GetMaxValue(m_pCulvLayer.FeatureClass, lCulIdx) + 1

          'get the new road segment id
          Dim lNewCulvRoadId As Integer
          ' One past the largest value across both fields, so it is unused in either. For example,
          ' maxima of 41 and 37 give 42. The new piece stores it in the FROMPT field and the old
          ' road in the TOPT field.
          Dim lNewNode As Integer

513:       CutPolylineAtPoint(pNewRoad, m_pNewPoint, pRoadPoly)  'cut or create the polyline

514:       If pRoadPoly(0).Length = 0 Then

            'get the parent of the target road
516:         If HasParents(pOldRoad, lPar1x, lPar2x, lPar3x) Then

            Else
518:           MsgBox("debug message: can't add there")
              m_pWksEdit.StopEditOperation()
              m_pWksEdit.UndoEditOperation()
519:           m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
520:           GoTo CleanUp
            End If
522:
          ElseIf pRoadPoly(1).Length = 0 Then
            ' At a road's end, the CHILD field of -1 marks a culvert already there. Any other value
            ' is the RSAID of the downstream segment, which becomes the target.
            Dim lChildId As Integer
            'see if there is a culvert there (if so don't do anything)
525:         lChildId = pOldRoad.Value(lChildx)
526:         If lChildId = -1 Then
527:           MsgBox("debug message: can't add on top of another culvert")
              m_pWksEdit.StopEditOperation()
              m_pWksEdit.UndoEditOperation()
528:           m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
529:           GoTo CleanUp
            End If

            'if not then prepare the target road for modification
            'find the down segment of the target road
532:         pOldRoad = FindOneFeature(m_pRoadLayer.FeatureClass, "RSAID", lChildId)

535:
536:
          Else 'do the splitting normal styhle, add both newpoints to the data structure

540:         lNewRemCd = 1
            'prepare the new snip
543:         pNewCulvRoad = m_pRoadLayer.FeatureClass.CreateFeature

            'set the new points shape to pRoadPoly(1)
544:         pNewCulvRoad.Shape = pRoadPoly(1)
            'copy over everything except the id field
546:         CopyAllNonRSAtributes(pOldRoad, pNewCulvRoad, m_lRoadFieldInd, m_pRoadLayer.FeatureClass.ShapeFieldName)
            'add an id
550:         lNewCulvRoadId = GetMaxValue(m_pRoadLayer.FeatureClass, lRoadIDx) + 1
551:         pNewCulvRoad.Value(lRoadIDx) = lNewCulvRoadId
556:         lNewNode = GetMaxOfFields(m_pRoadLayer.FeatureClass, lFromPtx, lToPtx) + 1
            'assign values
557:         pNewCulvRoad.Value(lChildx) = pOldRoad.Value(lChildx)
558:         pNewCulvRoad.Value(lCulvx) = pOldRoad.Value(lCulvx)
559:         pNewCulvRoad.Value(lPar1x) = pOldRoad.Value(lRoadIDx)
560:         pNewCulvRoad.Value(lToPtx) = pOldRoad.Value(lToPtx)
561:         pNewCulvRoad.Value(lFromPtx) = lNewNode
            'split the summables
563:         SplitAttrib(pNewCulvRoad, pOldRoad, lSedProdx)
            'save the edits
564:         pNewCulvRoad.Store()
565:         m_pRefresh.Add(pNewCulvRoad)


            'reconstitute the attributes of the old road due to the cuts
            'fix the upstream down stream stuff
568:         ChangeOneParent(m_pRoadLayer, pOldRoad.Value(lChildx), pOldRoad.Value(lRoadIDx), lNewCulvRoadId, lPar1x, lPar2x, lPar3x, lRoadIDx)
            'then change the old road to the new shape
572:         pOldRoad.Shape = pRoadPoly(0)
573:         pOldRoad.Value(lToPtx) = lNewNode
574:         pOldRoad.Store()
            ' ChangeOneParent has already moved child links from the old id to the new piece. The
            ' new piece now takes the culvert.
            m_pRefresh.Add(pOldRoad)

            'set the pOldroad to be the pNewRoadSeg for further work
578:         pOldRoad = pNewCulvRoad

579:
          End If

          'change the downstream segment of the parent to be the new culvert seg
585:       SetUpstream(lNewCulvert, m_pRoadLayer, pOldRoad, lPar1x, lPar2x, lPar3x, lCulvx)
587:       SevereChild(pOldRoad, m_pRoadLayer, lPar1x, lPar2x, lPar3x, lChildx)

          ' and accout for added length, id, and def

589:       pNewCulv = m_pCulvLayer.FeatureClass.CreateFeature
590:       pNewCulv.Shape = m_pNewPoint
591:       pNewCulv.Value(lCulIdx) = lNewCulvert
592:       pNewCulv.Value(lRemCdx) = lNewRemCd
          'recalc sed production and also set sediment at the culvert, both the latter and sed prod assume the river delivery potential of the stream segment below
596:       dDelPot = m_pSedModel.GetDeliveryPotential(m_pNewPoint)
597:       pNewCulv.Value(lDelPotx) = dDelPot
598:       pNewCulv.Value(lCulSedx) = dDelPot * SumUpSed(m_pRoadLayer.FeatureClass, lSedProdx, "CULV", lNewCulvert)
600:       pNewCulv.Store()
601:       m_pRefresh.Add(m_pNewPoint)

604:       pNewCulv = FindOneFeature(m_pCulvLayer.FeatureClass, "RSAID", pOldRoad.Value(lCulvx))
605:       If Not pNewCulv Is Nothing Then
606:         pNewCulv.Value(lCulSedx) = pNewCulv.Value(lDelPotx) * SumUpSed(m_pRoadLayer.FeatureClass, lSedProdx, "CULV", pNewCulv.Value(lCulIdx))
609:
610:         pNewCulv.Store()
611:         m_pRefresh.Add(pNewCulv)
          End If

          'Mark the rest of the operation complete
613:       m_pWksEdit.StopEditOperation()

          'Reset display
614:       m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

          'add back in the total sedimentation to the status bar
616:       m_pExt.ShowTotalSed(SumValuesOnField(m_pCulvLayer.FeatureClass, lCulSedx))
617:
        End If

        'stop editing with save
618:     m_pWksEdit.StopEditing(True)

619:
      End If
620:
    End If

' Reached after a success and after every early exit. It disarms the drag so the next mouse move
' snaps to culverts again.
CleanUp:
624: m_bOnCulvert = False

    'Reset the old culvert point and the features
626: pOldCulv = Nothing
627: pTopoOp = Nothing
628: pOldCulvPoint = Nothing
629: pChild = Nothing
630: pOldRoad = Nothing
631: pNewRoad = Nothing
632: pRoadPoly(0) = Nothing
633: pRoadPoly(1) = Nothing
634: pNewCulvRoad = Nothing
635: pNewCulv = Nothing

    ' Saves and ends the editor session opened in OnMouseMove, on the early-exit paths too.
    If Not pEditor Is Nothing Then pEditor.StopEditing(True)
    pEditor = Nothing

    Exit Sub

' Stops, then undoes, the open operation. Each step is reversed only as far as it was reached.
ERR_MOUSEUP:
    If CType(m_pWksEdit, IWorkspaceEdit2).IsInEditOperation Then
640:   m_pWksEdit.StopEditOperation()
641:   m_pWksEdit.UndoEditOperation()
    End If
    If m_pWksEdit.IsBeingEdited Then m_pWksEdit.StopEditing(False)
    HandleError(True, "ITool_OnMouseUp " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)


  End Sub

  ''' <summary>
  ''' A screen refresh wipes the XOR marker. Forgetting the point keeps the next DrawSymbol from
  ''' XOR-ing a stale marker back on.
  ''' </summary>
  Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
    On Error GoTo ErrHandler

652: m_pNewPoint = Nothing

    Exit Sub
ErrHandler: HandleError(True, "ITool_Refresh " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' Draws or erases the XOR marker at pPoint. The point is passed by reference and snapped in
  ''' place with a tolerance of 100, so the caller's point ends up at the snapped location. Before a
  ''' pick it snaps to culverts; during a drag it snaps to roads. Nothing is drawn for a missing
  ''' point.
  ''' </summary>
  Public Sub DrawSymbol(ByRef pPoint As IPoint)
    On Error GoTo ErrHandler

664: If Not pPoint Is Nothing Then 'make sure the point exists, then draw it on the screen, then set the new previous as the old new

665:   m_pDisplay.StartDrawing(m_pDisplay.hDC, esriScreenCache.esriNoScreenCache)
666:   m_pSymbol.SetupDC(m_pDisplay.hDC, m_pDisplay.DisplayTransformation)

667:   If m_bOnCulvert = False Then
668:     m_pPointSnapAgent.Snap(Nothing, pPoint, 100)

669:
      Else
670:     m_pLineSnapAgent.Snap(Nothing, pPoint, 100)

671:
      End If

672:   m_pSymbol.Draw(pPoint)
673:   m_pSymbol.ResetDC()
674:   m_pDisplay.FinishDrawing()

675:
    End If
    Exit Sub
ErrHandler: HandleError(True, "DrawSymbol " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

  ''' <summary>
  ''' Sets a culvert's sediment to the summed sediment production of road segments whose CULV equals
  ''' lCulId, times its delivery potential. For example, segments producing 3.0 and 1.5 with a
  ''' potential of 0.4 give 1.8. If no culvert has that RSAID, nothing changes.
  ''' </summary>
  Private Sub RecalcSed(ByRef lCulId As Integer, ByRef lSedx As Integer, ByRef lSedProdx As Integer, ByRef lDelPotx As Integer, ByRef pRefresh As ESRI.ArcGIS.Geodatabase.IInvalidArea)
    On Error GoTo ErrHandler

    Dim pCulv As IFeature

689: pCulv = FindOneFeature(m_pCulvLayer.FeatureClass, "RSAID", lCulId)
690: If Not pCulv Is Nothing Then
691:   pCulv.Value(lSedx) = SumUpSed(m_pRoadLayer.FeatureClass, lSedProdx, "CULV", lCulId) * pCulv.Value(lDelPotx)
      'save the edits
693:   pCulv.Store()
694:   pRefresh.Add(pCulv)
695:
    End If

698: pCulv = Nothing

    Exit Sub
ErrHandler: HandleError(False, "RecalcSed " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
  End Sub

End Class
