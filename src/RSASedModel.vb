Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SpatialAnalyst
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.GeoAnalyst
Imports Sediment

''' <summary>
''' ArcMap extension that also implements ISedimentModel. Analysis state (slope raster, zonal
''' buffers, filled surface, distance-to-stream layer) is held on the instance between calls until
''' StopSession or Shutdown clears it.
''' </summary>
<ProgId("RSASedModel_NET.RSASedModel")> _
Public Class RSASedModel
    Implements ESRI.ArcGIS.esriSystem.IExtension
    Implements ISedimentModel
    Implements ESRI.ArcGIS.esriSystem.IExtensionConfig

    ''' <summary>
    ''' Used only as text in error messages to identify this module.
    ''' </summary>
    Const c_sModuleFileName As String = "C:\CULSED\CULSEDnew\RSASedimentModeler.NET\RSASedModel.vb"

    Private m_pExtState As ESRI.ArcGIS.esriSystem.esriExtensionState
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pDoc As ESRI.ArcGIS.ArcMapUI.IMxDocument
    Private m_pExtension As ESRI.ArcGIS.esriSystem.IExtension
    Private m_pDTSRasLyr As IRasterLayer
    Private m_pSlopeRas As IGeoDataset
    Private m_pFilledRas As IRaster
    Private m_pZonalBuffers As IFeatureClass
    Private m_iPrecipCategoy As Short       'for ERST delivery potential
    Private m_iParMatCategory As Short      'for ERST erosion rate
    Private m_iMinContrib As Short       'min upstream cell no. for contributing channel in derivation of DTS raster
    Private m_iMaxDelDist As Short      'for stream sediment deliver potential
    Private m_iSmoothRadius As Short    'smooth radius for interpolation of mean terrain slope
    Private m_iLastRadius As Short      'last smooth radius used for estimatin mean terrain slope; if <> m_iSmoothRadius, reestimate mean terrain slope

    'road layer fields
    Private m_lRoadUseFI As Integer     'road use field index
    Private m_lRoadAgeFI As Integer     'road age field index
    Private m_lRoadWidthFI As Integer   'road width field index
    Private m_lRoadSurfFI As Integer    'road surface type field index
    Private m_lBankVegFI As Integer     'vegetatation cover field index
    Private m_lRoadGradeFI As Integer   'road grade field index

    'to be assigned by user. 
    Private m_iDefaultAge As Short    'default road age
    Private m_iDefaultCover As Short  'default under-road vegetative cover 
    Private m_iDefaultGrade As Short  'default fillslope grade
    Private m_iDefaultWidth As Short  'default road right-of-way width
    Private m_sDefaultSurface As String   'default road surface type
    Private m_sDefaultTraffic As String   'default road traffic volume

    ''' <summary>
    ''' Registers the class in the ArcMap extension category so ArcMap creates it at startup. Unreg
    ''' reverses this.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxExtension.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        ESRI.ArcGIS.Utility.CATIDs.MxExtension.Unregister(regKey)
    End Sub
    '
    Private Function SurfacingCorrectionFactor(ByRef sSurface As String) As Double
        'returns the road surface type correction factor
        'FSDAG 1992, p. 26
        Const c_sEventName As String = "SurfacingCorrectionFactor"

        On Error GoTo L16

        ' Matching is exact on the listed spellings. Any other code, including an empty string,
        ' gets 1, the same factor as N and R.
        Select Case sSurface
            Case "P", "p"
                SurfacingCorrectionFactor = 0.03
            Case "DO", "do", "D-O", "d-o", "Do", "D-o"
                SurfacingCorrectionFactor = 0.15
            Case "G6", "g6", "G-6", "g-6"
                SurfacingCorrectionFactor = 0.2
            Case "G2", "g2", "G-2", "g-2"
                SurfacingCorrectionFactor = 0.5
            Case "N", "R", "n", "r"
                SurfacingCorrectionFactor = 1
            Case Else
                SurfacingCorrectionFactor = 1   'set default
        End Select

        Exit Function
L16:
        HandleError(False, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Precipitation category 1 and 2 pick the lower values. Any other value, including an unset 0,
    ''' falls to the highest ones. Light use returns 1 whatever the precipitation category.
    ''' </summary>
    Private Function TrafficCorrectionFactor(ByRef sTraffic As String) As Double
        'returns the estimated annual tons of sediment traversing the road crossing
        'based on USFS recommendations 1996
        'dependent on acum. annual precip
        Const c_sEventName As String = "TrafficCorrectionFactor"

        On Error GoTo L18

        ' The first matching Case wins, so a code listed in two groups takes the earlier group's
        ' value. Unlisted codes return 1.
        Select Case sTraffic
            Case "h", "H", "AM", "am", "Am"
                If m_iPrecipCategoy = 1 Then
                    TrafficCorrectionFactor = 20
                ElseIf m_iPrecipCategoy = 2 Then
                    TrafficCorrectionFactor = 50
                Else
                    TrafficCorrectionFactor = 120
                End If
            Case "m", "M", "AS", "as", "As"
                If m_iPrecipCategoy = 1 Then
                    TrafficCorrectionFactor = 2
                ElseIf m_iPrecipCategoy = 2 Then
                    TrafficCorrectionFactor = 4
                Else
                    TrafficCorrectionFactor = 10
                End If
            Case "l", "L", "NA", "na", "Na"
                TrafficCorrectionFactor = 1
            Case "n", "N", "a", "A"
                If m_iPrecipCategoy = 1 Then
                    TrafficCorrectionFactor = 0.02
                ElseIf m_iPrecipCategoy = 2 Then
                    TrafficCorrectionFactor = 0.05
                Else
                    TrafficCorrectionFactor = 0.1
                End If
            Case Else
                TrafficCorrectionFactor = 1   'set default
        End Select

        Exit Function
L18:
        HandleError(False, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    
    ''' <summary>
    ''' GetDeliveryPotential reads cell values from this layer, so setting it replaces the raster
    ''' built by ComputeDistanceToStreams.
    ''' </summary>
    Public Property DistanceToStream() As ESRI.ArcGIS.Carto.IRasterLayer Implements ISedimentModel.DistanceToStream
        Get
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentModel_DistanceToStream"

            DistanceToStream = m_pDTSRasLyr
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
        Set(ByVal Value As ESRI.ArcGIS.Carto.IRasterLayer)
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentModel_DistanceToStream"

            m_pDTSRasLyr = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Set
    End Property

    ''' <summary>
    ''' Scales the decay in CalcDelPot. RunRasterAnalysis overwrites it from the parameter form on
    ''' every run.
    ''' </summary>
    Public Property MaxDeliveryDistance() As Short Implements ISedimentModel.MaxDeliveryDistance
        Get
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentModel_MaxDeliveryDistance"

            MaxDeliveryDistance = m_iMaxDelDist
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Get
        Set(ByVal Value As Short)
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentModel_MaxDeliveryDistance"

            m_iMaxDelDist = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' The Default* values are passed as fallbacks to the field readers in GetSedimentProduction.
    ''' They are kept for the life of the instance and are not cleared by StopSession.
    ''' </summary>
    Public WriteOnly Property DefaultRoadAge() As Short Implements ISedimentModel.DefaultRoadAge
        Set(ByVal Value As Short)
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentmodel_DefaultRoadAge"

            m_iDefaultAge = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property

    Public WriteOnly Property DefaultSlopeCover() As Short Implements ISedimentModel.DefaultSlopeCover
        Set(ByVal Value As Short)
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentModel_DefaultSlopeCover"

            m_iDefaultCover = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property

    Public WriteOnly Property DefaultRoadWidth() As Short Implements ISedimentModel.DefaultRoadWidth
        Set(ByVal Value As Short)
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentmodel_DefaultRoadWidth"

            m_iDefaultWidth = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property
    Public WriteOnly Property DefaultRoadGrade() As Short Implements ISedimentModel.DefaultRoadGrade
        Set(ByVal Value As Short)
            On Error GoTo L0
            Const c_sEventName As String = "ISedimentmodel_DefaultRoadGrade"

            m_iDefaultGrade = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property
    Public WriteOnly Property DefaultRoadSurface() As String Implements ISedimentModel.DefaultRoadSurface
        Set(ByVal Value As String)
            On Error GoTo L0
            Const c_sEventName As String = "iSedimentmodel_DefaultRoadSurface"

            m_sDefaultSurface = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property
    Public WriteOnly Property DefaultRoadTraffic() As String Implements ISedimentModel.DefaultRoadTraffic
        Set(ByVal Value As String)
            On Error GoTo L0
            Const c_sEventName As String = "Isedimentmodel_DefaultRoadTraffic"

            m_sDefaultTraffic = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
            Exit Property
        End Set
    End Property

    ''' <summary>
    ''' Drops the cached buffers, slope and filled rasters and resets the last radius, so the next
    ''' run rebuilds all of them. The distance-to-stream layer and the run parameters are kept.
    ''' </summary>
    Public Sub StopSession() Implements ISedimentModel.StopSession
        On Error GoTo L0
        Const c_sEventName As String = "ISedimentModel_StopSession"

        m_pZonalBuffers = Nothing
        m_pSlopeRas = Nothing
        m_pFilledRas = Nothing
        m_iLastRadius = 0
        Exit Sub

L0:
        HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    Private Property IExtensionConfig_State() As ESRI.ArcGIS.esriSystem.esriExtensionState Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.State
        Get
            On Error GoTo L0
            Const c_sEventName As String = "IExtensionConfig_State"
            
            IExtensionConfig_State = m_pExtState
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
        Set(ByVal Value As ESRI.ArcGIS.esriSystem.esriExtensionState)
            On Error GoTo L0
            Const c_sEventName As String = "IExtensionConfig_State"

            m_pExtState = Value
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Set
    End Property
    Private ReadOnly Property IExtension_Name() As String Implements ESRI.ArcGIS.esriSystem.IExtension.Name
        Get
            On Error GoTo L0
            Const c_sEventName As String = "IExtension_Name"

            IExtension_Name = "RSA Sediment Modeler"
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property IExtensionConfig_Description() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.Description
        Get
            On Error GoTo L0
            Const c_sEventName As String = "IExtensionConfig_Description"

            IExtensionConfig_Description = "Sediment Modeler for Road Sediment Analyst"
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property IExtensionConfig_ProductName() As String Implements ESRI.ArcGIS.esriSystem.IExtensionConfig.ProductName
        Get
            On Error GoTo L0
            Const c_sEventName As String = "IExtensionConfig_ProductName"

            IExtensionConfig_ProductName = "RSA Sediment Modeler"
Exit Property
L0:
            HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private Sub IExtension_Shutdown() Implements ESRI.ArcGIS.esriSystem.IExtension.Shutdown
        On Error GoTo L0
        Const c_sEventName As String = "IExtension_Shutdown"

        m_pApp = Nothing
        m_pDoc = Nothing
        m_pDTSRasLyr = Nothing
Exit Sub
L0:
        HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' initializationData is the ArcMap application. The document is kept because later steps need
    ''' its focus map for map units and for adding layers.
    ''' </summary>
    Private Sub IExtension_Startup(ByRef initializationData As Object) Implements ESRI.ArcGIS.esriSystem.IExtension.Startup
        On Error GoTo L0
        Const c_sEventName As String = "IExtension_Startup"

        m_pApp = initializationData
        m_pDoc = m_pApp.Document
Exit Sub
L0:
        HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' m_pSlopeRas must already be set by ComputeMeanTerrainSlope, because the script binds it as
    ''' slp. A zero lContribCells is replaced by m_iMinContrib, and since it is ByRef the caller's
    ''' variable changes too. The smoothed and filled surface is reused while the radius is
    ''' unchanged, even if a different elevation layer is passed. Cells with more upstream cells
    ''' than the threshold get weight 0 and so count as stream. Other cells are weighted by the
    ''' along-slope length factor, for example slope 100 percent gives sqrt(2), about 1.414.
    ''' </summary>
    Private Function ComputeDistanceToStreams(ByRef pElevationRaster As ESRI.ArcGIS.Carto.IRasterLayer, _
                                              Optional ByRef lContribCells As Integer = 0) As Boolean
        On Error GoTo L0
        'computes the distance to stream channels (downstream)
        Dim pInStream As IRaster    'surface used to route the streams
        Dim pProps As IRasterProps
        Dim pRasModel As IRasterModel
        Dim pEnv As IRasterAnalysisEnvironment
        Dim pSmoothRas As IRaster   'smoothed elevation raster
        Dim pDistToRas As IRaster   'output distance to stream raster

1:      If lContribCells = 0 Then lContribCells = m_iMinContrib
2:
3:      pRasModel = New RasterModelClass
4:
5:      pEnv = pRasModel
6:
7:      pProps = pElevationRaster.Raster
8:      ModelUtil.SetSpatialAnalysisSettings(pEnv, ModelUtil.GetSpatialAnalystSettings(m_pApp), pProps)
9:
10:
11:
        'route on filled terrian (slope)
12:
13:     If m_iSmoothRadius > 0 Then
14:         If m_iSmoothRadius <> m_iLastRadius Then   'for a new value of smooth radius, reestimate mean terrain slope
15:             m_iLastRadius = m_iSmoothRadius   'set the last smooth radius
16:             pSmoothRas = MeanSlopeFnct.SmoothDem(pElevationRaster, m_pApp, m_iSmoothRadius)
                'the surface must be depressionless
                Dim pSmoothLyr As IRasterLayer = New RasterLayer
                pSmoothLyr.CreateFromRaster(pSmoothRas)
17:             m_pFilledRas = MeanSlopeFnct.FillAllSinks(pSmoothLyr, m_pApp)
18:
            End If
19:         pInStream = m_pFilledRas
20:
        Else     'when smooth radius is zero, there are no reasons to fill terrain for the purpose of estimating mean slope
21:         pInStream = pElevationRaster.Raster
22:
        End If
23:     pRasModel.Script = "[fdir] = flowdirection([dem], #, force)" & vbLf & _
                           "[facc] = flowaccumulation([fdir])" & vbLf & _
                           "[istr] = con([facc] > " & lContribCells & ", 0, 1)" & vbLf & _
                           "[wght] = [istr] * sqrt(1 + pow([slp] / 100, 2))" & vbLf & _
                           "[dtst] = flowlength([fdir], [wght], downstream)"
24:     pRasModel.BindRaster(pInStream, "dem")
25:     pRasModel.BindRaster(m_pSlopeRas, "slp")
26:     pRasModel.Execute()
27:     pRasModel.UnbindSymbol("dem")
28:     pRasModel.UnbindSymbol("slp")
29:
30:     pDistToRas = pRasModel.BoundRaster("dtst")
31:     m_pDTSRasLyr = New RasterLayer
32:     m_pDTSRasLyr.CreateFromRaster(pDistToRas)
33:     m_pDTSRasLyr.Visible = False
34:     m_pDoc.AddLayer(m_pDTSRasLyr)
35:     m_pDoc.FocusMap.MoveLayer(m_pDTSRasLyr, m_pDoc.FocusMap.LayerCount - 1)
36:     ComputeDistanceToStreams = True
37:     pRasModel = Nothing
38:     pProps = Nothing
39:     pEnv = Nothing
        ' On success a new hidden layer has been added at the bottom of the focus map, so each run
        ' adds another one.
        Exit Function
L0:
        MsgBox("error in ComputeDistToStream " & GetErrorLineNumberString(Erl) & Err.Number)
        m_iLastRadius = 0   'a failed run may have left the filled surface missing or stale, so the next run rebuilds it
        ComputeDistanceToStreams = False
    End Function

    ''' <summary>
    ''' NoData is matched without regard to case and gives 0. Any other text must convert with CDbl,
    ''' or the handler is reached.
    ''' </summary>
    Public Function GetDeliveryPotential(ByRef pQueryPoint As IPoint) As Double Implements ISedimentModel.GetDeliveryPotential
        'delivery potential of a given distance to stream
        On Error GoTo L0
        Const c_sEventName As String = "ISedimentModel_GetDeliveryPotential"
        Dim sDist As String = ModelUtil.GetCellValue(m_pDTSRasLyr, pQueryPoint)

        If StrComp(sDist, "NoData", CompareMethod.Text) <> 0 Then
            GetDeliveryPotential = CalcDelPot(CDbl(sDist))
        Else
            GetDeliveryPotential = 0
        End If
        Exit Function
L0:
        HandleError(True, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Worked example: erosion rate 20, grade 6, traffic and surface factors 1 give a road term of
    ''' 0.4 * 20 * 1 * 1 * 1 = 8. That term is multiplied by the road area, and the fill term by the
    ''' fill area. Both areas come from length times width, scaled by ConvertToAcre for the map
    ''' units. The shape must be a polyline. Any error shows a message and returns 0.
    ''' </summary>
    Public Function GetSedimentProduction(ByRef pRoadSegment As ESRI.ArcGIS.Geodatabase.IFeature) As Double Implements ISedimentModel.GetSedimentProduction
        'estimates potential sediment production from a road segment base on ERST and Nortcliff and Thornes methods
        On Error GoTo L0
        Dim dTermRoad As Double
        Dim dTermFfill As Double
        Dim dFfillWidth As Double
        Dim dRoadWidth As Double
        Dim dRoadArea As Double
        Dim dFillArea As Double
        Dim iErosRate As Short
        Dim iCover As Short
        Dim dCoverFactor As Double
        Dim dGradeFactor As Double
        Dim iAge As Short
        Dim dSurfFactor As Double
        Dim dTrafFactor As Double
        Dim iGrade As Short
        Dim dLen As Double
        Dim pCurve As IPolyline

        'get age
        iAge = GetIntegerFieldValue(pRoadSegment, m_lRoadAgeFI, m_iDefaultAge)

        'compute erosion rate for natural slopes
        iErosRate = BasicErosionRate(iAge)

        'get fillslope cover
        iCover = GetIntegerFieldValue(pRoadSegment, m_lBankVegFI, m_iDefaultCover)

        'compute cover correction factor
        dCoverFactor = CoverCorrectionFactor(iCover, iAge)

        'get road surface factor

        dSurfFactor = SurfacingCorrectionFactor(GetStringFieldValue(pRoadSegment, m_lRoadSurfFI, m_sDefaultSurface))

        'get traffic factor
        dTrafFactor = TrafficCorrectionFactor(GetStringFieldValue(pRoadSegment, m_lRoadUseFI, m_sDefaultTraffic))

        'get grade
        iGrade = System.Math.Abs(GetIntegerFieldValue(pRoadSegment, m_lRoadGradeFI, m_iDefaultGrade))

        'compute grade correction factor
        dGradeFactor = GradeCorrectionFactor(iGrade)

        'compute unit annual diss. term for the road
        dTermRoad = 0.4 * iErosRate * dGradeFactor * dTrafFactor * dSurfFactor

        'compute unit annual dissolution for fillslope
        dTermFfill = 0.4 * iErosRate * dCoverFactor

        pCurve = pRoadSegment.Shape
        dLen = pCurve.Length

        'estimate road width assuming that width multipled by length yields area
        dRoadWidth = GetDoubleFieldValue(pRoadSegment, m_lRoadWidthFI, m_iDefaultWidth)

        'compute width fo fill slope
        dFfillWidth = CutSlopeWidth(pRoadSegment, dRoadWidth)

        'compute surface area of road and cut slope respectively
        dRoadArea = (dLen * dRoadWidth) * ConvertToAcre(m_pDoc.FocusMap.MapUnits)
        ' CutSlopeWidth reads mean slope from m_pZonalBuffers, so ComputeMeanTerrainSlope must
        ' have run for this road class first.
        dFillArea = (dLen * dFfillWidth) * ConvertToAcre(m_pDoc.FocusMap.MapUnits)

        'compute total sediment production
        GetSedimentProduction = dTermRoad * dRoadArea + dTermFfill * dFillArea
        Exit Function
L0:
        MsgBox("RSA SedModel -- error in GetSedimentProduction" & vbLf & Err.Number)
    End Function

    ''' <summary>
    ''' Worked example with MaxDeliveryDistance 100: distance 0 gives 1.0362 - 0.0555 = 0.9807. The
    ''' result drops below 0.001 and is returned as 0 beyond about 0.957 * MaxDeliveryDistance map
    ''' units, which is about 95.7 here.
    ''' </summary>
    Private Function CalcDelPot(ByRef dDistToStream As Double) As Double
        On Error GoTo L0
        'ERST 1992, page 29
        'equation to estimate delievery potential of sediment to the stream
        'delivery potentia from cut slope
        'dDistToStream is in Map units
        Dim dReturn As Double

        dReturn = 1.0362 * System.Math.Exp(-100 * dDistToStream / (32.88 * m_iMaxDelDist)) - 0.0555
        If dReturn < 0.001 Then
            CalcDelPot = 0
        Else
            CalcDelPot = dReturn
        End If
        Exit Function
L0:
        ' Any error yields 0.001 rather than 0.
        CalcDelPot = 0.001
    End Function

    ''' <summary>
    ''' The slope raster and the buffers are built only while m_pZonalBuffers is Nothing. A later
    ''' run with a different road class or elevation layer reuses them until StopSession.
    ''' </summary>
    Private Function ComputeMeanTerrainSlope(ByRef pRoads As IFeatureClass, ByRef pElev As ESRI.ArcGIS.Carto.IRasterLayer) As Boolean
        'this function computes the mean terrain slope within 30 m of 5 m sides of a road segmet
        'the slope field is named SLOPE and declared to be short integer
        On Error GoTo L0
1:      ComputeMeanTerrainSlope = True
        Dim pTable As ITable
2:
3:
        'if slope information has not yet been computed, do so.
4:
5:      If m_pZonalBuffers Is Nothing Then
            'create slope raster from elev data
7:          m_pSlopeRas = MeanSlopeFnct.CreateSlope(pElev, m_pApp)
            'create 30 m buffers around the roads (since max sed del dist is 1000 ft)
            Dim pBufferFtr As IFeatureClass
            Dim pDs As IDataset
            Dim dDist As Double

            'build 30 meter surrounding buffer area around each road segment.  This will be used to estimate mean terrain slope
            dDist = 30 * ConvertMeterTo(m_pDoc.FocusMap.MapUnits)
13:         pBufferFtr = MeanSlopeFnct.BufferLineFeatures(pRoads, dDist)
            'compute mean 'slope for buffers
14:         pTable = MeanSlopeFnct.ComputeZonalStat(pBufferFtr, m_pSlopeRas)

            'transfer the mean slope values to the buffers
            MeanSlopeFnct.TransferZonalSlopeToBuffers(pBufferFtr, pTable)

            'delete the resulting table once mean slope has been transferred
            pDs = pTable
            ' The zonal table is deleted only after its values have been copied to the buffers.
            pDs.Delete()
            ' Assigned last, so a failure earlier leaves it Nothing and the next call rebuilds.
            ' m_pSlopeRas may already have been replaced by then.
            m_pZonalBuffers = pBufferFtr

        End If

        Exit Function
L0:
        MsgBox("RSA SedModel " & GetErrorLineNumberString(Erl) & Err.Description & " -- error in ComputeMeanTerrainSlope" & vbLf & CStr(Err.Number))
        ComputeMeanTerrainSlope = False
    End Function

    ''' <summary>
    ''' Age above 2 selects the lower rate. A parent material category outside 1 to 4 returns 0,
    ''' which zeroes both sediment terms.
    ''' </summary>
    Private Function BasicErosionRate(ByRef iAge As Short) As Short
        'returns the annual erosion rate of undisturbed slope by parent material per 
        'ERST 1992, page 15
        Const c_sEventName As String = "BasicErosionRate"

        On Error GoTo L0

        Select Case m_iParMatCategory
            Case 1
                If iAge > 2 Then
                    BasicErosionRate = 10
                Else : BasicErosionRate = 20
                End If
            Case 2
                If iAge > 2 Then
                    BasicErosionRate = 30
                Else : BasicErosionRate = 60
                End If
            Case 3
                If iAge > 2 Then
                    BasicErosionRate = 30
                Else : BasicErosionRate = 110
                End If
            Case 4
                If iAge > 2 Then
                    BasicErosionRate = 60
                Else : BasicErosionRate = 110
                End If
        End Select

        Exit Function
L0:
        HandleError(False, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    Private Function CoverCorrectionFactor(ByRef iCover As Short, ByRef iRoadAge As Short) As Double
        'returns the correction factor for undisturbed slope ard covers less than 100%
        'ERST 1992, page 18
        Const c_sEventName As String = "CoverCorrectionFactor"

        On Error GoTo L0

        Dim iID As Short
        Dim dID As Double

        ' A negative cover with road age 2 or less leaves iID at 0, giving factor 1. A negative
        ' cover with age above 2 is treated as 50 percent cover.
        If iCover < 0 Then  'missing data or -1
            If iRoadAge > 2 Then
                iID = 50
            End If
        Else
            iID = iCover
        End If
        ' The small offset sends exact class limits to the higher class, for example 10 becomes
        ' 10.0001 and gives 0.77 rather than 1.
        dID = iID + 0.0001

        If dID >= 0 And dID <= 10 Then
            CoverCorrectionFactor = 1
        ElseIf dID >= 10 And dID <= 20 Then
            CoverCorrectionFactor = 0.77
        ElseIf dID >= 20 And dID <= 30 Then
            CoverCorrectionFactor = 0.63
        ElseIf dID >= 30 And dID <= 50 Then
            CoverCorrectionFactor = 0.53
        ElseIf dID >= 50 And dID <= 80 Then
            CoverCorrectionFactor = 0.37
        ElseIf dID > 80 Then
            CoverCorrectionFactor = 0.18
        End If

Exit Function
L0:
        HandleError(False, c_sEventName & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    Private Function GradeCorrectionFactor(ByRef iGrade As Short) As Double
        'computes the slope surface grade correction factor
        'FSDAG 1992 p.28
        On Error GoTo L0

        ' Linear in grade, for example 6 gives 1.0 and 12 gives 2.0. A grade of 0 makes the whole
        ' road term 0. The caller passes the absolute grade.
        GradeCorrectionFactor = iGrade / 6

        Exit Function
L0:
        HandleError(False, "GradeCorrectionFactor" & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Slope is in percent and is converted to an angle with Atan. Worked example: 50 percent is
    ''' 26.57 degrees, which takes two thirds of a width of 12, that is 8. The fill angle is 45
    ''' degrees, so the result is 8 * sin(26.57) / sin(18.43), about 11.31.
    ''' </summary>
    Private Function CutSlopeWidth(ByRef pRoadFeature As IFeature, ByRef dWidth As Double) As Double
        'ERST 1992, page 31
        'calculation for the width of road (m)
        'pRoadFeature  input feature, must contain a field named SLOPE with slope data
        'dWidth input of road width
        Dim dAdjWidth As Double
        On Error GoTo L0
        Dim dDeg As Double
        Dim dRadFil As Double = 0.785398
        Dim dRadEst As Double
        Dim dSlope As Double

        dSlope = MeanSlopeFnct.GetSegmentMeanSlope(pRoadFeature, m_pZonalBuffers)

        'find the arctangent and convert to radians
        dRadEst = System.Math.Atan(dSlope / 100)

        'find the difference of the radians
        If (dRadFil - dRadEst) <= 0 Then
            ' When the terrain is 45 degrees or steeper, the fill angle becomes atan(2), about
            ' 63.43 degrees. If the terrain is still steeper, the fill angle is set one degree
            ' above it, so the sine in the divisor stays positive.
            dRadFil = 1.107148
            If (dRadFil - dRadEst) <= 0 Then dRadFil = dRadEst + 0.017453292519943278#
        End If
        'convert to degrees
        dDeg = dRadEst * 180 / 3.14159265358979

        If dDeg > 55 Then
            dAdjWidth = dWidth
        ElseIf dDeg >= 25 And dDeg <= 55 Then
            dAdjWidth = 2 * dWidth / 3
        ElseIf dDeg < 25 Then
            dAdjWidth = dWidth / 2
        End If

        'compute the fillslope width
        Return (dAdjWidth * System.Math.Sin(dRadEst)) / (System.Math.Sin(dRadFil - dRadEst))
' Reached only on error. After HandleError the function returns 0.
L0:
        HandleError(False, "CutSlopeWidth" & " " & c_sModuleFileName & " " & GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' The parameter form replaces all field indices and categories on every run. Cancelling the
    ''' form returns False but still steps the progress and closes the form.
    ''' </summary>
    Public Function RunRasterAnalysis(ByRef pRoadClass As IFeatureClass, _
                                      ByRef pElevationModel As ESRI.ArcGIS.Carto.IRasterLayer) As Boolean Implements ISedimentModel.RunRasterAnalysis
        Dim pMouseCursor As IMouseCursor
        On Error GoTo L0
        Dim bContinue As Boolean
        Dim bRet As Boolean
        Dim pParameterFrm As frmSedModelParam
        Dim pCancelTracker As ITrackCancel
        Dim pProgDlgFact As IProgressDialogFactory
        Dim pProgDlg As IProgressDialog2
        Dim pStepProg As IStepProgressor

        'set up progress dialog
        'set up cancel tracker
        pCancelTracker = New CancelTracker
        'set up progress dlg
        pProgDlgFact = New ProgressDialogFactory
        pProgDlg = pProgDlgFact.Create(pCancelTracker, 0)
        pProgDlg.CancelEnabled = True
        pProgDlg.Title = "Processing Sediment Analysis"
        pProgDlg.Animation = esriProgressAnimationTypes.esriProgressSpiral

        bContinue = True
        'set up stepper
        pStepProg = pProgDlg
        pStepProg.MinRange = 0
        ' The three steps are the parameter form, the raster analysis, and completion.
        pStepProg.MaxRange = 3
        pStepProg.StepValue = 1

        'verify spatial analyst is checked out
1:      CheckSpatialAnalystLicense()
2:
        'create a parameter form and get input values for run
3:
4:      pParameterFrm = New frmSedModelParam
5:      pParameterFrm.InitializeData(pRoadClass)
6:      pParameterFrm.ShowDialog()
        ' This step advances before the form result is checked, so it also runs when the form was
        ' cancelled.
        pStepProg.Message = "Processing ... Step 1/3 "
        bContinue = pCancelTracker.Continue
        pStepProg.Step()

7:      If pParameterFrm.WasCanceled = False Then
8:          m_lRoadAgeFI = pParameterFrm.RoadAgeFieldIndex
9:          m_lRoadUseFI = pParameterFrm.RoadUseFieldIndex
10:         m_lRoadWidthFI = pParameterFrm.RoadWidthFieldIndex
11:         m_lRoadGradeFI = pParameterFrm.RoadGradeFieldIndex
12:         m_lBankVegFI = pParameterFrm.BankVegFieldIndex
13:         m_lRoadSurfFI = pParameterFrm.RoadSurfFieldIndex
14:         m_iMaxDelDist = pParameterFrm.MaxDeliveryDistance
15:         m_iMinContrib = pParameterFrm.MinContrib 'min contibring cell length in DTS analysis
16:         m_iSmoothRadius = pParameterFrm.SmoothRadius
17:         m_iParMatCategory = pParameterFrm.ParMatErosionCategory
18:         m_iPrecipCategoy = pParameterFrm.AnnualPrecipCategory

            'change the cursor to indicate processing
19:         pMouseCursor = New MouseCursorClass
20:         pMouseCursor.SetCursor(2)

            'compute basic slope of the map area
21:         bRet = ComputeMeanTerrainSlope(pRoadClass, pElevationModel)

22:         If bRet = True Then
                'comput sedimentdelivery potential to sedimentmodel relative to the elevation model provided when this interface was started up
                bRet = ComputeDistanceToStreams(pElevationModel)
            End If

            pStepProg.Message = "Processing ... Step 2/3"
            bContinue = pCancelTracker.Continue
            pStepProg.Step()
        Else
23:         bRet = False
        End If

        pStepProg.Message = "Processing ... Step 3/3"
        bContinue = pCancelTracker.Continue
        pStepProg.Step()

        'restore the cursor
24:     If Not pMouseCursor Is Nothing Then pMouseCursor.SetCursor(0)

25:     pParameterFrm.Close()
26:     pParameterFrm = Nothing

27:     pMouseCursor = Nothing
28:     RunRasterAnalysis = bRet
        pStepProg.Hide()
        pCancelTracker.Cancel()
        pProgDlg.HideDialog()
        Exit Function

L0:
        ' The cursor is Nothing when the failure happens before it was created.
        If Not pMouseCursor Is Nothing Then
            pMouseCursor.SetCursor(0)
            pMouseCursor = Nothing
        End If
        If Not pParameterFrm Is Nothing Then pParameterFrm.Close()
        If Not pProgDlg Is Nothing Then pProgDlg.HideDialog()
        MsgBox("RSA SedModel -- " & GetErrorLineNumberString(Erl) & "error in ComputeSedimentProduction" & vbLf & Err.Number)
        Return False

    End Function
End Class
