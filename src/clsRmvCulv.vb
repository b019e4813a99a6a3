Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMap
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Editor
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports IEditor = ESRI.ArcGIS.Editor.IEditor

''' <summary>
''' Map tool that removes the culvert nearest the cursor, merges or relinks the road segments around
''' it, recomputes culvert sediment and shows the new total. The ProgId is the name ArcMap registers
''' the command under.
''' </summary>
<ProgId("clsRmvCulv_NET.clsRmvCulv")> _
Public Class clsRmvCulv
    Implements ICommand
    Implements ITool

#Region "Private Member Variables asnd Constants"

    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private m_pExt As clsExt
    Private m_pRoadLayer As IFeatureLayer
    Private m_pCulvLayer As IFeatureLayer
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As Integer
    Private m_pWksEdit As IWorkspaceEdit
    Private m_pRefresh As IInvalidArea
    Private m_pDisplay As IDisplay
    Private m_pSymbol As ISymbol
    Private m_pNewPoint As IPoint
    Private m_pSnapAgent As IFeatureSnapAgent
    Private pEditor As IEditor

    Private Const c_ModuleFileName As String = "C:\CULSED\RoadSedimentAnalyst.NET\clsRemoveCulvert.vb"

#End Region


#Region "Register and Unregister functions"

    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the ArcMap commands category is what lets the command appear in the
        ' Customize dialog.
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "ICommand Properties Functions and Subs"
    Private Sub Class_Initialize_Renamed()
        On Error GoTo L0

        Exit Sub
L0:
        HandleError(True, "Class_Initialize " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        On Error GoTo L0

        m_pBitmap = Nothing
        m_pExt = Nothing
        m_pApp = Nothing
        Exit Sub
L0:
        HandleError(True, "Class_Terminate " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            On Error GoTo L0

            If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
            ICommand_Bitmap = m_hBitmap
            Exit Property
L0:
            HandleError(True, "ICommand_Bitmap " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            On Error GoTo L0

            ICommand_Caption = "Remove Culvert"
            Exit Property
L0:
            HandleError(True, "ICommand_Caption " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            On Error GoTo L0

            ICommand_Category = "Road Sediment Analyst"
            Exit Property
L0:
            HandleError(True, "ICommand_Category " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            On Error GoTo L0

            Exit Property
L0:
            HandleError(True, "ICommand_Checked " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            On Error GoTo L0

            If Not m_pExt Is Nothing Then
                ' Only usable once the extension has been started and the analysis run; a missing
                ' extension also leaves the tool disabled.
                If m_pExt.IsStarted And m_pExt.IsAnalyzed Then ICommand_Enabled = True Else ICommand_Enabled = False
            Else
                ICommand_Enabled = False
            End If

            Exit Property
L0:
            HandleError(True, "ICommand_Enabled " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            On Error GoTo L0

            Exit Property
L0:
            HandleError(True, "ICommand_HelpContextID " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            On Error GoTo L0

            Exit Property
L0:
            HandleError(True, "ICommand_HelpFile " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            On Error GoTo L0

            ICommand_Message = "Remove Culvert"
            Exit Property
L0:
            HandleError(True, "ICommand_Message " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            On Error GoTo L0

            ICommand_Name = "Remove Culvert"
            Exit Property
L0:
            HandleError(True, "ICommand_Name " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            On Error GoTo L0

            ICommand_Tooltip = "Removes Culverts placed with Create Culvert Tool"
            Exit Property
L0:
            HandleError(True, "ICommand_Tooltip " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim pMxDoc As IMxDocument

        On Error GoTo L0

        'get the screen display
        pMxDoc = m_pApp.Document
        m_pDisplay = pMxDoc.ActiveView.ScreenDisplay

        'get the roadbed and culvert layers and store in publically dimensioned variables
        m_pRoadLayer = m_pExt.RoadLayer
        m_pCulvLayer = m_pExt.CulvLayer


        'define the snap agent that will be used to draw the snap vertex for also constrains the creating vector to objects in the culverts featureclass,
        'its constrained to culvert feature class becuase altering the true arcs when adding contracts the source and vector drainage divides
        m_pSnapAgent = New FeatureSnap
        ' Only culvert features are snap targets, so the marked point can only land on an existing
        ' culvert.
        With m_pSnapAgent
            .FeatureClass = m_pCulvLayer.FeatureClass
            .HitType = esriGeometryHitPartType.esriGeometryPartBoundary
        End With

        'define the marker symbol that represents the vector

        ''''''''''''''''''''Simple Marker'''''''''''''''''''''''
        m_pSymbol = New SimpleMarkerSymbol
        ' The not-xor pen makes drawing the same mark twice restore the screen, so each mark is
        ' erased by drawing it again at the same point.
        m_pSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen

        Dim pMarkerSym As IMarkerSymbol
        'define it's color
        pMarkerSym = m_pSymbol
        Dim pColor As IColor
        pColor = New RgbColor

        ' With the not-xor pen a black colour inverts the pixels beneath, so the mark shows on any
        ' background.
        pColor.RGB = RGB(0, 0, 0)
        pMarkerSym.Color = pColor
        pMarkerSym.Size = 8

        'start the edit operation on the workspace

        Dim pDataSet As IDataset
        pDataSet = m_pRoadLayer.FeatureClass
        m_pWksEdit = pDataSet.Workspace
        ' True turns on undo and redo, which the error path in OnMouseDown needs for
        ' UndoEditOperation.
        If Not m_pWksEdit.IsBeingEdited Then m_pWksEdit.StartEditing(True)


        'set up a new invalid area for faster display .  This redraws only a portion of the map when invalidated with refresh
        m_pRefresh = New InvalidArea
        m_pRefresh.Display = m_pDisplay


        Exit Sub
L0:
        HandleError(True, "ICommand_OnClick " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        On Error GoTo L0
        'set the application to the hook passed in
        m_pApp = hook
        'set up the extension
        m_pDoc = m_pApp.Document
        Dim pUID As New UID
        'Find the extension using the identifer we set up in ArcMap's Tools|Customize|Add in from file dialog
        pUID.Value = "clsExt_NET.clsExt"
        ' If the extension is not found m_pExt stays Nothing and Enabled reports False.
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)

        Exit Sub
L0:
        HandleError(True, "ICommand_OnCreate " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

#End Region


#Region "ITool Properties Functions and Subs"
    ''' <summary>
    ''' Sets a culvert's SED to the SEDPROD summed over road segments whose CULV equals lCulId,
    ''' times the culvert's DELPOT. For example, segments of 2.5 and 1.5 with DELPOT 0.4 give 1.6.
    ''' </summary>
    Private Sub RecalcSed(ByRef lCulId As Integer, ByRef lSedx As Integer, _
                          ByRef lSedProdx As Integer, ByRef lDelPotx As Integer, _
                          ByRef pRefresh As IInvalidArea)

        On Error GoTo L0

        Dim pCulvFeat As IFeature
        pCulvFeat = Util.FindOneFeature(m_pCulvLayer.FeatureClass, "RSAID", lCulId)
        ' With no culvert of that RSAID nothing is stored or added to the redraw area.
        If Not pCulvFeat Is Nothing Then
            pCulvFeat.Value(lSedx) = SumUpSed(m_pRoadLayer.FeatureClass, lSedProdx, "CULV", lCulId) * pCulvFeat.Value(lDelPotx)
            pCulvFeat.Store()
            pRefresh.Add(pCulvFeat)
        End If

        pCulvFeat = Nothing
        Exit Sub

L0:
        HandleError(False, "RecalcSed " & _
        c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, _
        Err.Description, 4, _
        0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' The mark is erased first, while the display and symbol still exist; afterwards they are
    ''' released.
    ''' </summary>
    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        On Error GoTo L0

        'erase the old vector before deactivation
        DrawSymbol(m_pNewPoint)

        'set the object variables to nothing
        m_pNewPoint = Nothing
        m_pDisplay = Nothing
        m_pSymbol = Nothing

        'Save any Edits
        If m_pWksEdit.IsBeingEdited() Then m_pWksEdit.StopEditing(True)

        m_pWksEdit = Nothing
        m_pRefresh = Nothing
        m_pRoadLayer = Nothing
        m_pCulvLayer = Nothing
        m_pSnapAgent = Nothing

        'always returns true
        ITool_Deactivate = True
        Exit Function
L0:
        HandleError(True, "ITool_Deactivate " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    Private Function ITool_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
        On Error GoTo L0
        Exit Function
L0:
        HandleError(True, "ITool_OnContextMenu " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick
        On Error GoTo L0

        Exit Sub
L0:
        HandleError(True, "ITool_OnDblClick " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown
        On Error GoTo L0

        Exit Sub
L0:
        HandleError(True, "ITool_OnKeyDown " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp
        On Error GoTo L0

        Exit Sub
L0:
        HandleError(True, "ITool_OnKeyUp " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        On Error GoTo L0

        Dim i As Short
        Dim pCulvFeat As IFeature
        Dim pChild As IFeature
        Dim pRoadGeomColl As IGeometryCollection, pPt As IPoint
        Dim pBarrierFeats() As IFeature
        Dim pTopo As ITopologicalOperator
        Dim dTotSed As Double

        'use the snap agent to find the closest culvert vertex
        If Not (m_pNewPoint Is Nothing) Then

            ' m_pNewPoint has already been moved onto a culvert by the snap in DrawSymbol, so an
            ' exact point search finds it.
            pCulvFeat = FindFeatureXPoint(m_pCulvLayer.FeatureClass, m_pNewPoint)

            If Not (pCulvFeat Is Nothing) Then

                'find indexs of needed fields
                Dim lChildx As Integer
                lChildx = m_pRoadLayer.FeatureClass.FindField("CHILD")
                Dim lRSAidx As Integer
                lRSAidx = m_pRoadLayer.FeatureClass.FindField("RSAID")
                Dim lCulvx As Integer
                lCulvx = m_pRoadLayer.FeatureClass.FindField("CULV")

                Dim lPar1x As Integer
                lPar1x = m_pRoadLayer.FeatureClass.FindField("PAR1")
                Dim lPar2x As Integer
                lPar2x = m_pRoadLayer.FeatureClass.FindField("PAR2")
                Dim lPar3x As Integer
                lPar3x = m_pRoadLayer.FeatureClass.FindField("PAR3")
                Dim lRemCdx As Integer
                lRemCdx = m_pCulvLayer.FeatureClass.FindField("REMCD")

                Dim lToPtx As Integer
                lToPtx = m_pRoadLayer.FeatureClass.FindField("TOPT")
                Dim lFromPtx As Integer
                lFromPtx = m_pRoadLayer.FeatureClass.FindField("FROMPT")
                Dim lSedx As Integer
                lSedx = m_pCulvLayer.FeatureClass.FindField("SED")
                Dim lDelPotx As Integer
                lDelPotx = m_pCulvLayer.FeatureClass.FindField("DELPOT")
                Dim lSedProdx As Integer
                lSedProdx = m_pRoadLayer.FeatureClass.FindField("SEDPROD")


                'start the edit operation
                m_pWksEdit.StartEditOperation()

                pPt = pCulvFeat.Shape

                'jump to the edit case from this point
                Select Case pCulvFeat.Value(lRemCdx)
                    Case 0
                        'cant remove these are parent culvers
                        MsgBox("debug mesage: cannot remove this culvert")
                        m_pWksEdit.StopEditing(False)
                        Exit Sub
                    Case 1
                        '1. parent/no headwaters upstream:  remove the culvert
                        '1  -- remove the culvert feature point
                        '2. find the highest child of the parent above the culvert
                        '4. delete the road it's parent and the culvert feature - (3 & 1)
                        pBarrierFeats = IdentifyUpperLower(m_pRoadLayer, pPt, lToPtx)
                        ' pBarrierFeats(1) is the downstream child
                        ' pBarrierFeats(0) is the upstream parent
                        If Not pBarrierFeats(0) Is Nothing And Not pBarrierFeats(1) Is Nothing Then
                            '5. move upstream parent child fields to downstream child

                            pBarrierFeats(0).Value(lChildx) = pBarrierFeats(1).Value(lChildx)
                            ' The upstream segment takes over the downstream segment's CHILD and
                            ' CULV, so once the downstream one is deleted the merged segment
                            ' drains where it did.
                            pBarrierFeats(0).Value(lCulvx) = pBarrierFeats(1).Value(lCulvx)

                            '8. update the direction of the downstream child to upstream
                            SetUpstream(pBarrierFeats(1).Value(lCulvx), m_pRoadLayer, pBarrierFeats(0), lPar1x, lPar2x, lPar3x, lCulvx)
                            '9.  update the Child/RSAID of the Downstream Child to the parent Child and RSAID
                            ChangeOneParent(m_pRoadLayer, pBarrierFeats(1).Value(lChildx), pBarrierFeats(1).Value(lRSAidx), pBarrierFeats(0).Value(lRSAidx), lPar1x, lPar2x, lPar3x, lRSAidx)


                            '5. delete the downstream Child

                            '  5a.  add the downstream child contract to the contract
                            'the downstream child should be deleted not the union
                            pTopo = New Polyline
                            ' The union must be built before the downstream feature is deleted,
                            ' since its shape is read here.
                            pRoadGeomColl = New GeometryBag
                            pRoadGeomColl.AddGeometry(pBarrierFeats(0).Shape) 'set of features to construct union from
                            pRoadGeomColl.AddGeometry(pBarrierFeats(1).Shape)
                            pTopo.ConstructUnion(pRoadGeomColl)
                            pBarrierFeats(0).Shape = pTopo


                            '7. sum the downstream road's costs and udpdate the upstream road.  this procedure has been written to account for multiparenting.
                            'the downstream child should be deleted not the union


                            pBarrierFeats(0).Value(lToPtx) = pBarrierFeats(1).Value(lToPtx)
                            'Sums the sediment production and contract
                            SumAttrib(pBarrierFeats(0), pBarrierFeats(1), lSedProdx)

                            ' Stored before RecalcSed so the sediment sum reads the merged
                            ' SEDPROD.
                            pBarrierFeats(0).Store()

                            m_pRefresh.Add(pBarrierFeats(0))
                            '13. delete the downstream child feature
                            pBarrierFeats(1).Delete()

                            ' The culvert is deleted before RecalcSed, so the recalculation runs
                            ' without it.
                            pCulvFeat.Delete()

                            'with the culvert removed recalculate the sediment
                            RecalcSed(pBarrierFeats(0).Value(lCulvx), lSedx, lSedProdx, lDelPotx, m_pRefresh)

                            'clear the refrsehed area
                            m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

                            pBarrierFeats(0) = Nothing
                            pBarrierFeats(1) = Nothing

                            'clear the rc geometry object since the collection was used ot create the union
                            pRoadGeomColl = Nothing
                        End If

                        Exit Select
                    Case 2
                        '2.   no headwaters, parent(s) upstream: remove the culvert -- assume only one child upstream not more than one
                        '2a.  remove the culvert.
                        '2b.  get the upstream parents
                        '2c.  if the no longer has a culvert it is a parent/child, consolidate the parent with the new child
                        pBarrierFeats = IdentifyUpperLower(m_pRoadLayer, pPt, lToPtx)
                        ReuniteChild(pBarrierFeats, lPar1x, lPar2x, lPar3x, lChildx, lRSAidx)

                        ' The last element of the array returned by IdentifyUpperLower is the
                        ' segment leaving the point, the child.
                        pChild = pBarrierFeats(UBound(pBarrierFeats))
                        If Not pChild Is Nothing Then
                            SetUpstream(pChild.Value(lCulvx), m_pRoadLayer, pChild, lPar1x, lPar2x, lPar3x, lCulvx)
                            RecalcSed(pChild.Value(lCulvx), lSedx, lSedProdx, lDelPotx, m_pRefresh)
                        End If

                        'refresh
                        m_pRefresh.Add(pCulvFeat.Extent)

                        pCulvFeat.Delete()

                        'Use the refresh object to clear the calculated contract
                        m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)


                        'clear the objects used to reunite the parent child pairs
                        For i = LBound(pBarrierFeats) To UBound(pBarrierFeats)
                            pBarrierFeats(i) = Nothing
                        Next i
                End Select
                ' Everything done for this click forms one edit operation, so a single undo
                ' reverses it.
                m_pWksEdit.StopEditOperation()
                ' The total is summed over every culvert's SED after the operation, so it includes
                ' the recalculated value.
                dTotSed = SumValuesOnField(m_pCulvLayer.FeatureClass, lSedx)

                m_pExt.ShowTotalSed(dTotSed)
            Else
                MsgBox("Error: Could Not Find a Culvert at Mouse Location")
            End If
        End If
        pCulvFeat = Nothing
        pTopo = Nothing
        pPt = Nothing
        pChild = Nothing


        If Not pEditor Is Nothing Then pEditor.StopEditing(True)

        pEditor = Nothing

        Exit Sub
L0:
        ' Closing and then undoing an open operation rolls back any part of this click's changes
        ' already made.
        If CType(m_pWksEdit, IWorkspaceEdit2).IsInEditOperation Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        HandleError(True, "ITool_OnMouseDown " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        On Error GoTo L0


        ' it is unclear why casting the snap environment to the Iedior is casted tot eh the snap environment, but this must be done in order 
        '   to clear all snap agents

        Dim pUID As UID
        Dim snapEnv As ISnapEnvironment

        pUID = New UID

        pUID.Value = "esriEditor.editor"

        ' The snap environment is rebuilt on every move, leaving the culvert agent as the only
        ' agent with a 100 pixel tolerance.
        pEditor = m_pApp.FindExtensionByCLSID(pUID)

        snapEnv = pEditor
        snapEnv.ClearSnapAgents()
        snapEnv.AddSnapAgent(m_pSnapAgent)
        snapEnv.SnapTolerance = 100


        snapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels

        ' An editor session is started on the road workspace if none is running.
        If pEditor.EditState = esriEditState.esriStateEditing Then
            'do nothing already editing
        ElseIf pEditor.EditState = esriEditState.esriStateNotEditing Then
            'must start editing this layer
            Dim pDataSet As IDataset
            pDataSet = m_pExt.RoadLayer.FeatureClass
            pEditor.StartEditing(pDataSet.Workspace)
        End If

        ' Only tracks the cursor while no button is held: the old mark is drawn again to erase it,
        ' then the new point is marked.
        If Button = 0 Then
            'erase the old symbol
            DrawSymbol(m_pNewPoint)

            'identitify the snap point
            m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)

            'draw the symbol
            DrawSymbol(m_pNewPoint)
        End If

        Exit Sub
L0:
        HandleError(True, "ITool_OnMouseMove " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        On Error GoTo L0

        Exit Sub
L0:
        HandleError(True, "ITool_OnMouseUp " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        On Error GoTo L0
        ' A refresh repaints over the xor mark, so the point is dropped; otherwise the next erase
        ' would draw a stray mark. Until the mouse moves again, a click does nothing.
        m_pNewPoint = Nothing
        Exit Sub
L0:
        HandleError(True, "ITool_Refresh " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' A point that is Nothing is ignored, so the first move after a reset or a refresh only draws.
    ''' </summary>
    Public Sub DrawSymbol(ByRef pPoint As Object)
        On Error GoTo L0

        If Not pPoint Is Nothing Then
            m_pDisplay.StartDrawing(m_pDisplay.hDC, esriScreenCache.esriNoScreenCache)
            m_pSymbol.SetupDC(m_pDisplay.hDC, m_pDisplay.DisplayTransformation)
            ' The snap moves the point passed in onto the nearest culvert boundary, so m_pNewPoint
            ' itself holds the snapped location used by the click.
            m_pSnapAgent.Snap(Nothing, pPoint, 100)
            m_pSymbol.Draw(pPoint)
            m_pSymbol.ResetDC()
            m_pDisplay.FinishDrawing()
        End If

        Exit Sub
L0:
        HandleError(True, "DrawSymbol " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            On Error GoTo L0

            Exit Property
L0:
            HandleError(True, "ITool_Cursor " & c_ModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property
#End Region

End Class
