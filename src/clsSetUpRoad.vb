' Prepares a road layer for sediment analysis inside ArcMap. A click opens a grade form, then asks
' AddNonExistingField for two Double height fields. Inside one edit session it runs SimplifyPaths
' and ForceEndConnectivity, samples the DEM at both ends of each segment, and turns segments
' downhill. If the form asked for it, grade is then recomputed. The layer is then redrawn with an
' arrow at each line's end, so the stored direction reads as flow. Shared state is the application
' and the extension found in OnCreate, and each member traps errors with On Error and reports them
' through HandleError with its name and the Erl line label.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Utility.CATIDs


''' <summary>
''' ArcMap creates the command through this ProgId and calls OnCreate first; Enabled and OnClick
''' both depend on the extension reference that OnCreate fills.
''' </summary>
<ProgId("clsSetUpRoad_NET.clsSetUpRoad")> Public Class clsSetUpRoad
    Implements ICommand

    ''' <summary>
    ''' Hook handed to OnCreate; OnClick reads the map document from it to refresh the view after
    ''' editing.
    ''' </summary>
    Private m_pApp As IApplication
    ''' <summary>
    ''' Found by ProgId in OnCreate and left Nothing when that extension is not loaded, which keeps
    ''' the command disabled and makes OnClick exit with a message.
    ''' </summary>
    Private m_pExt As clsExt

    ''' <summary>
    ''' Column names shared by CreateZFields, GetEndPointsElevation, SetFlowAlongSegments and
    ''' EstimateGrade; each looks its column up with FindField, so all of them must use these same
    ''' constants.
    ''' </summary>
    Const ZFNAME As String = "ZFROM"
    Const ZTNAME As String = "ZTO"

    ''' <summary>
    ''' Used only as text in error reports, to say where an error arose.
    ''' </summary>
    Const c_sModuleFileName As String = _
        "C:\CULSED\RoadSedimentAnalyst.NET\clsSetUpRoad.vb"

    Public Sub New()
        MyBase.New()
    End Sub

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs when the assembly is registered for COM and places the command in the ArcMap command
    ''' category, so it can be added to a toolbar.
    ''' </summary>
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' Drops the references to the application and extension.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error GoTo L0
        m_pApp = Nothing
        m_pExt = Nothing
        Exit Sub
L0:
        HandleError(True, "Class_Terminate " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)

    End Sub
    ''' <summary>
    ''' The getter assigns nothing, so it returns 0 and the command has no image.
    ''' </summary>
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            On Error GoTo L0
            Exit Property
L0:
            HandleError(True, "ICommand_Bitmap " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            On Error GoTo L0
40:         ICommand_Caption = _
                "Road SetUp"
            Exit Property
L0:
            HandleError(True, "ICommand_Caption " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            On Error GoTo L0
51:         ICommand_Category = _
                "Road Sediment Analyst"
            Exit Property
L0:
            HandleError(True, "ICommand_Category " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    ''' <summary>
    ''' Never assigned, so it returns False and the command never shows as checked.
    ''' </summary>
    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            On Error GoTo L0
            Exit Property
L0:
            HandleError(True, "ICommand_Checked " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    ''' <summary>
    ''' Both conditions must hold. For example, a started extension with IsSetUp False gives True.
    ''' After a successful click sets IsSetUp True, it gives False, so the setup can run once per
    ''' extension state.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' On an error the getter falls through HandleError and returns the default False,
            ' disabling the command.
            On Error GoTo L0
73:         If Not m_pExt Is Nothing Then
74:             If m_pExt.IsStarted And Not m_pExt.IsSetUp Then
75:                 ICommand_Enabled = True
                Else
                    ICommand_Enabled = False
                End If
            Else
                ICommand_Enabled = False
            End If
            Exit Property
L0:
            HandleError(True, "ICommand_Enabled " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    ''' <summary>
    ''' No value is assigned, so no help topic is given.
    ''' </summary>
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            On Error GoTo L0
            Exit Property
L0:
            HandleError(True, "ICommand_HelpContextID " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            On Error GoTo L0
            Exit Property
L0:
            HandleError(True, "ICommand_HelpFile " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            On Error GoTo L0
112:        ICommand_Message = _
                "Set Up The Required Road/Ditch Structure"
            Exit Property
L0:
            HandleError(True, "ICommand_Message " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            On Error GoTo L0
123:        ICommand_Name = _
                "SetUp"
            Exit Property
L0:
            HandleError(True, "ICommand_Name " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            On Error GoTo L0
226:        ICommand_Tooltip = _
                "Set Up The Required Ditch Structure"
            Exit Property
L0:
            HandleError(True, "ICommand_Tooltip " _
                & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
                Err.Number, Err.Source, Err.Description, _
                4, 0, 0, 0, 0)

        End Get
    End Property

    ''' <summary>
    ''' The heights must be read before segments are flipped, because flipping compares them. All
    ''' edits run in one edit session that is saved by StopEditing(True), or dropped when a step
    ''' fails. Once the command finishes, IsSetUp turns it off.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' Any error below jumps to L0, which drops an open edit session without saving before
        ' reporting.
        On Error GoTo L0
136:    If m_pExt Is Nothing Then
137:        MsgBox("invalid RSA extension")
            Exit Sub
        End If
        ' bCompleted gates the whole run; bOverride decides whether EstimateGrade overwrites the
        ' grade field.
        Dim pGradeFrm As frmGradeName, bCompleted As Boolean, bOverride As Boolean
        ' pWsEdit is the workspace of the road dataset; the same object is checked, started,
        ' stopped, and inspected in the error handler.
        Dim pMxDoc As IMxDocument, pDsRoad As IDataset, pWsEdit As IWorkspaceEdit, pLyrRoad As IFeatureLayer, pCursor As IMouseCursor
        ' The DEM raster sampled for heights at each segment end.
        Dim pRasterLayer As IRasterLayer
142:    pLyrRoad = m_pExt.RoadLayer
145:    pRasterLayer = m_pExt.DemLayer
149:    pDsRoad = pLyrRoad
150:    pWsEdit = pDsRoad.Workspace
151:    If pWsEdit.IsBeingEdited() Then
152:        MsgBox("The workspace: " & pDsRoad.Workspace.PathName & vbLf & _
                "is currently being edited. Stop editing first")
            ' Leaving here avoids opening a second session on a workspace that is already being
            ' edited; the user has to stop editing in ArcMap first.
            Exit Sub
        End If
158:    pGradeFrm = New frmGradeName
159:    pGradeFrm.RSAExtension = m_pExt
160:    pGradeFrm.ShowDialog()
162:    bCompleted = pGradeFrm.CompletedOK
163:    bOverride = pGradeFrm.OverrideValues
        ' The form's results are copied into locals before Dispose, so nothing is read from the
        ' form afterwards.
        pGradeFrm.Dispose()
164:    pGradeFrm = Nothing
        ' A cancelled form leaves the data and schema untouched.
        If Not bCompleted Then Exit Sub
        ' The fields are added before StartEditing, outside the edit session. Every later step
        ' writes to them, so a failure here ends the click before anything is edited.
        If Not CreateZFields(pLyrRoad.FeatureClass) Then
            Exit Sub
        End If
170:    pCursor = New MouseCursor
171:    pCursor.SetCursor(2)
173:    pWsEdit.StartEditing(False)
175:    SimplifyPaths(pLyrRoad.FeatureClass)
177:    ForceEndConnectivity(pLyrRoad.FeatureClass)
179:    Call GetEndPointsElevation(pLyrRoad, pRasterLayer)
181:    Call SetFlowAlongSegments(pLyrRoad)
183:    If bOverride Then Call EstimateGrade(pLyrRoad.FeatureClass)
185:    pWsEdit.StopEditing(True)
187:    pCursor.SetCursor(0)
189:    Call DisplayWithArrows(pLyrRoad)
192:    pMxDoc = m_pApp.Document
193:    pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGraphics, pLyrRoad, Nothing)
195:    m_pExt.IsSetUp = True
197:    pMxDoc = Nothing
198:    pCursor = Nothing
199:    pWsEdit = Nothing
200:    pLyrRoad = Nothing
201:    pRasterLayer = Nothing
        ' Normal exit that skips the error handler.
        Exit Sub
L0:
        ' The session opened above is dropped, so the command can run again.
        If Not pWsEdit Is Nothing AndAlso pWsEdit.IsBeingEdited() Then pWsEdit.StopEditing(False)
        HandleError(True, "ICommand_OnClick " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)

    End Sub

    ''' <summary>
    ''' ArcMap calls this once with the application as hook, before any other member is used.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        On Error GoTo L0
212:    m_pApp = hook
        Dim pUID As UID
        ' FindExtensionByCLSID is given this UID holding the extension's ProgId and returns
        ' Nothing if the extension is not loaded.
        pUID = New UIDClass
214:    pUID.Value = "clsExt_NET.clsExt"
215:    m_pExt = m_pApp.FindExtensionByCLSID(pUID)
        Exit Sub
L0:
        HandleError(True, "ICommand_OnCreate " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)

    End Sub
    ''' <summary>
    ''' The layer's simple renderer symbol is replaced by a cartographic line of the same colour,
    ''' width 1, carrying an arrow marker. Layers that are not geo-feature layers, or that use any
    ''' other renderer, are left as they are.
    ''' </summary>
    Private Sub DisplayWithArrows(ByRef pLayer As ILayer)
        On Error GoTo L0
        If Not TypeOf pLayer Is IGeoFeatureLayer Then Exit Sub
        Dim pGFLayer As IGeoFeatureLayer, pColor As IColor
244:    pGFLayer = pLayer
        If Not TypeOf pGFLayer.Renderer Is ISimpleRenderer Then Exit Sub
        Dim pSimpleRen As ISimpleRenderer, pSimpleLnSym As ILineSymbol
247:    pSimpleRen = pGFLayer.Renderer
248:    pSimpleLnSym = pSimpleRen.Symbol
        '   harvest the colour
250:    pColor = pSimpleLnSym.Color
        '   create a new line symbol and assign the color properties
252:    pSimpleLnSym = New CartographicLineSymbol
253:    pSimpleLnSym.Color = pColor
254:    pSimpleLnSym.Width = 1.0#
        ' The cartographic symbol also implements ILineProperties, which is where the decoration
        ' is attached.
        Dim pLineProps As ILineProperties
257:    pLineProps = pSimpleLnSym
        Dim pLineDecor As ILineDecoration, pSimpLnDecorElm As ISimpleLineDecorationElement, _
            pArrowMarkSym As IArrowMarkerSymbol
259:    pLineDecor = New LineDecoration
261:    pSimpLnDecorElm = New SimpleLineDecorationElement
263:    pArrowMarkSym = New ArrowMarkerSymbol
264:    With pArrowMarkSym
            .Color = pColor
            .Size = 7.0#
        End With
268:
        pSimpLnDecorElm.MarkerSymbol = pArrowMarkSym
        ' Positions run from 0 at the first vertex to 1 at the last, so 1.0 puts the arrow at the
        ' line's end. That end is the lower one after SetFlowAlongSegments.
        pSimpLnDecorElm.AddPosition(1.0#)
        pLineDecor.AddElement(pSimpLnDecorElm)
273:    pLineProps.LineDecoration = pLineDecor
275:    pSimpleRen.Symbol = pSimpleLnSym
        Exit Sub
L0:
        HandleError(False, "DisplayWithArrows " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' One Field object is set to Double and added under ZFROM, then renamed to ZTO and added
    ''' again. The function returns True only if both calls return without an error, and False
    ''' otherwise.
    ''' </summary>
    Private Function CreateZFields(ByRef pRoadClass As IFeatureClass) As Boolean
        On Error GoTo L0
        Dim pField As IField, pFieldEdit As IFieldEdit
291:    pField = New Field
292:    pFieldEdit = pField
294:    With pFieldEdit
296:        .Name = ZFNAME
297:        .Type = esriFieldType.esriFieldTypeDouble
298:        Call AddNonExistingField(pField, pRoadClass)
300:        .Name = ZTNAME
301:        Call AddNonExistingField(pField, pRoadClass)
302:
        End With
304:    CreateZFields = True
306:    pField = Nothing
307:    pFieldEdit = Nothing
        Exit Function
' Reached when either field addition raises an error, so OnClick stops before opening the edit
' session.
L0:
312:    CreateZFields = False
        HandleError(False, "CreateZFields " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Samples the DEM at the first and last point of each segment. Only the selected features are
    ''' read if a selection exists; otherwise all of them are. The cell value comes back as text,
    ''' for example "104.25", and is converted with CDbl.
    ''' </summary>
    Private Function GetEndPointsElevation(ByRef pRoadLayer As IFeatureLayer, ByRef pDemLayer As IRasterLayer) As Boolean

        On Error GoTo L0
        Dim pFtrSel As IFeatureSelection, pSelSet As ISelectionSet, pFtrCursor As IFeatureCursor, _
            pFtr As IFeature
        ' StrComp returns 0 when the text equals NoData, ignoring case. A NoData end is therefore
        ' not written and keeps its earlier value, so a new field stays null and later steps skip
        ' that segment.
        Dim sCellValue As String, pPline As IPolyline, lFromPtZIndx As Integer, lToPtZIndx As Integer
324:    pFtrSel = pRoadLayer
        '   get cursor for all or selected road segments
329:    pSelSet = pFtrSel.SelectionSet
331:    If pSelSet.Count = 0 Then
332:        pFtrCursor = pRoadLayer.Search(Nothing, False)
333:
        Else
334:        pSelSet.Search(Nothing, False, pFtrCursor)
335:
        End If
        '   iterate from and to end points, set Z value attribute from the cell value at each end
341:    pFtr = pFtrCursor.NextFeature
345:    lFromPtZIndx = pRoadLayer.FeatureClass.FindField(ZFNAME)
346:    lToPtZIndx = pRoadLayer.FeatureClass.FindField(ZTNAME)
352:    Do Until pFtr Is Nothing
353:        pPline = pFtr.Shape
            '   from end point
355:        sCellValue = Util.GetCellValue(pDemLayer, pPline.FromPoint)
356:        If StrComp(sCellValue, "NoData", vbTextCompare) Then
                ' assume throughout application that if the DEM has no data, then can't support correct operation
357:            pFtr.Value(lFromPtZIndx) = (CDbl(sCellValue))
358:
            End If
            '   to end point
360:        sCellValue = Util.GetCellValue(pDemLayer, pPline.ToPoint)
361:        If StrComp(sCellValue, "NoData", vbTextCompare) Then
                ' assume throughout application that if the DEM has no data, then can't support correct operation
362:            pFtr.Value(lToPtZIndx) = (CDbl(sCellValue))
363:
            End If
364:        pFtr.Store()
366:        pFtr = pFtrCursor.NextFeature
367:
        Loop
        ' Reached only after every feature from the cursor has been stored.
        Return True
' An error ends the loop. Features stored before it keep their new heights inside the open edit
' session.
L0:
375:    GetEndPointsElevation = False
        HandleError(False, "GetEndPointsElevation " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Turns every segment, selected or not, so that it runs from its higher end to its lower end,
    ''' swapping the two heights along with the shape. For example, ZFROM 102.5 and ZTO 104.0 become
    ''' a reversed line with ZFROM 104.0 and ZTO 102.5. Segments with equal heights are left as
    ''' drawn, and so are segments whose height fields were never filled (null).
    ''' </summary>
    Private Function SetFlowAlongSegments(ByRef pRoadLayer As IFeatureLayer) As Boolean
        ' An error stops the loop and returns False after reporting; segments already reversed
        ' stay reversed in the session.
        On Error GoTo L0
        '   here we expect that all the segments are intended to support one way flow, at least down to where a sink is detected.
        Dim pFtrCursor As IFeatureCursor, pFtr As IFeature, dFromZ As Double, dToZ As Double, _
            pPline As IPolyline, lFromPtZIndx As Integer, lToPtZIndx As Integer
388:    pFtrCursor = pRoadLayer.Search(Nothing, False)
389:    pFtr = pFtrCursor.NextFeature
392:    lFromPtZIndx = pRoadLayer.FeatureClass.FindField(ZFNAME)
393:    lToPtZIndx = pRoadLayer.FeatureClass.FindField(ZTNAME)
398:    Do Until pFtr Is Nothing
            ' A null height on either end jumps to label 414, which fetches the next feature.
            ' Reading null into a Double would raise an error and end the whole loop instead.
            If IsDBNull(pFtr.Value(lFromPtZIndx)) Or IsDBNull(pFtr.Value(lToPtZIndx)) Then GoTo 414
            '   with current feature
399:        dFromZ = pFtr.Value(lFromPtZIndx)
400:        dToZ = pFtr.Value(lToPtZIndx)
401:        If dFromZ < dToZ Then
                ' change orientation
402:            pPline = pFtr.Shape
403:            pPline.ReverseOrientation()
404:            pFtr.Shape = pPline
405:            Debug.WriteLine("flipped " & CStr(pFtr.OID))
407:            pFtr.Value(lFromPtZIndx) = dToZ
408:            pFtr.Value(lToPtZIndx) = dFromZ
410:            pFtr.Store()
                ' change Z - referenced attributes
412:
            End If
414:        pFtr = pFtrCursor.NextFeature
415:
        Loop
417:    SetFlowAlongSegments = True
        Exit Function
L0:
422:    SetFlowAlongSegments = False
        HandleError(False, "SetFlowAlongSegments " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Grade is written as a whole percent: the height difference over a horizontal run, found by
    ''' treating the segment length as the slope length. For length 100 and end heights 106 and 100,
    ''' the run is sqrt(10000 - 36) = 99.82 and the grade is 6 * 100 / 99.82 = 6.01, stored as 6.
    ''' Every feature is recomputed, selected or not, except one whose heights were never filled.
    ''' </summary>
    Private Function EstimateGrade(ByRef pFClass As IFeatureClass) As Boolean
        ' The grade column name comes from the extension and is looked up with FindField, like the
        ' two height columns.
        On Error GoTo L0
        Dim lFromZIndx As Integer, lToZIndx As Integer, lGradeIndx As Integer, _
            dLength As Double, dH As Double, dZDiff As Double, _
            pFtrCursor As IFeatureCursor, pFtr As IFeature, pPline As IPolyline
        ' Assigning the Double result to Short rounds half to even, so 6.5 is stored as 6 and 7.5
        ' as 8. A grade beyond 32767 overflows and raises an error, which ends the loop.
        Dim sGrade As Short
434:    lFromZIndx = pFClass.FindField(ZFNAME)
435:    lToZIndx = pFClass.FindField(ZTNAME)
436:    lGradeIndx = pFClass.FindField(m_pExt.GradeName)
        '   estimate grade from ends - maybe better using average of several points (5 or 9) about
        '   end of line.
439:    pFtrCursor = pFClass.Search(Nothing, False)
441:    pFtr = pFtrCursor.NextFeature
443:    Do Until pFtr Is Nothing
            ' A segment with either height null is skipped by jumping to label 451, so its
            ' existing grade value stays as it was.
            If IsDBNull(pFtr.Value(lFromZIndx)) Or IsDBNull(pFtr.Value(lToZIndx)) Then GoTo 451
444:        pPline = pFtr.Shape
445:        dLength = pPline.Length
446:        dZDiff = Math.Abs(pFtr.Value(lFromZIndx) - pFtr.Value(lToZIndx))
447:        dH = Math.Sqrt((Math.Abs(dLength * dLength - dZDiff * dZDiff)))
448:        sGrade = ((dZDiff * 100) / dH)
449:        pFtr.Value(lGradeIndx) = sGrade
450:        pFtr.Store()
451:        pFtr = pFtrCursor.NextFeature
452:
        Loop
455:    pFtrCursor = Nothing
456:    pFtr = Nothing
457:    pPline = Nothing
        Exit Function
L0:
        ' After an error, features later in the cursor keep whatever grade they had before.
        HandleError(False, "EstimateGrade " _
            & c_sModuleFileName & " " & GetErrorLineNumberString(Erl()), _
            Err.Number, Err.Source, Err.Description, _
            4, 0, 0, 0, 0)

    End Function

End Class
