' Implements the Road Sediment Analyst ArcMap extension, the shared store that the tool commands
' find by ProgId and read through its properties. It holds the chosen road, culvert, stream, DEM
' and distance-to-streams layers, the flags started, set up, has topology and analyzed, and the
' default road and slope values. IPersistVariant writes these into the map document and reads them
' back in the same order, checking that the stored layers still exist. A handler on the focus
' map's ItemDeleted clears flags when a needed layer is removed. Two public functions let other
' classes raise its events.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ArcMap
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Utility.CATIDs

<Runtime.InteropServices.ProgId("clsExt_NET.clsExt")> _
Public Class clsExt
    Implements esriSystem.IExtension
    Implements esriSystem.IExtensionConfig
    Implements esriSystem.IPersistVariant


    ''' <summary>
    ''' Declared WithEvents so ItemDeleted below is handled. Startup binds it to the focus map, and
    ''' Shutdown sets it to Nothing, which also detaches the handler.
    ''' </summary>
    Private WithEvents m_pActiveViewEvents As Map



    Public Event IsStopping()

    ''' <summary>
    ''' Raised from Load with the culvert SED total and from ShowTotalSed. amount is ByRef, so a
    ''' handler can change the caller's variable.
    ''' </summary>
    Public Event ShowSediment(ByRef amount As Double)


    Private m_pApp As IApplication

    Private m_pRoadLayer As IFeatureLayer
    Private m_pCulvLayer As IFeatureLayer
    Private m_pStreamLayer As IFeatureLayer
    Private m_pDEMLayer As IRasterLayer

    Private m_pDTSLayer As IRasterLayer

    ''' <summary>
    ''' Persisted only inside the started block of Load; the constructor leaves it at 0.
    ''' </summary>
    Private m_iMaxDelDist As Short

    ''' <summary>
    ''' Starts as disabled and changes only through the State setter.
    ''' </summary>
    Dim m_ExtensionState As esriSystem.esriExtensionState

    ''' <summary>
    ''' These four flags drive the commands' Enabled checks. ItemDeleted and the error path of Load
    ''' clear them.
    ''' </summary>
    Dim m_bStarted As Boolean
    Dim m_bIsSetUp As Boolean
    Dim m_bHasTopology As Boolean
    Dim m_bIsAnalyzed As Boolean
    Dim m_sSedModelName As String
    Dim m_sGradeFieldName As String

    ''' <summary>
    ''' Defaults are set in the constructor and written by Save; Load replaces them with the
    ''' document's stored values.
    ''' </summary>
    Dim m_iDefaultRoadAge As Short
    Dim m_sDefaultRoadSurface As String
    Dim m_sDefaultRoadTraffic As String
    Dim m_iDefaultRoadGrade As Short
    Dim m_iDefaultRoadWidth As Short
    Dim m_iDefaultSlopeCover As Short

    ''' <summary>
    ''' Runs at COM registration to place the class in the ArcMap extension category, so ArcMap can
    ''' load it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxExtension.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxExtension.Unregister(regKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        'Sets the state to disabled
        m_ExtensionState = esriSystem.esriExtensionState.esriESDisabled
        'Set up initial setting to not started
        m_bStarted = False
        m_bIsSetUp = False
        m_bHasTopology = False
        m_bIsAnalyzed = False

        m_sSedModelName = "RSA Sediment Modeler"
        m_sGradeFieldName = "grade"

        m_iDefaultRoadAge = 0
        m_sDefaultRoadSurface = "G2"
        m_sDefaultRoadTraffic = "L"
        m_iDefaultRoadWidth = 12
        m_iDefaultRoadGrade = 6
        m_iDefaultSlopeCover = 50
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private ReadOnly Property IExtension_Name() As String Implements esriSystem.IExtension.Name
        Get
            Return "Road Sediment Analyst"
        End Get
    End Property

    Private ReadOnly Property IExtensionConfig_Description() As String Implements esriSystem.IExtensionConfig.Description
        Get
            Return "Relief Culvert Sediment Analysis Tool"
        End Get
    End Property

    Private ReadOnly Property IExtensionConfig_ProductName() As String Implements esriSystem.IExtensionConfig.ProductName
        Get
            Return "Road Sediment Analyst"
        End Get
    End Property

    Private Property IExtensionConfig_State() As esriSystem.esriExtensionState Implements esriSystem.IExtensionConfig.State
        Get
            Return m_ExtensionState
        End Get
        Set(ByVal value As esriSystem.esriExtensionState)
            m_ExtensionState = value
        End Set
    End Property


    Private ReadOnly Property IPersistVariant_ID() As ESRI.ArcGIS.esriSystem.UID Implements ESRI.ArcGIS.esriSystem.IPersistVariant.ID
        Get
            ' Must provide a UID for an implementation of IPersistStream or IPersistPropertyBag
            ' When the client wants to save objects, this extension object will be asked to save
            ' its state inthe document that contains this 
            Dim pID As New UID
            pID.Value = "RSA option values"
            Return pID
        End Get
    End Property


    ''' <summary>
    ''' The layer properties only hold a reference, and setting one changes no flag. ItemDeleted
    ''' compares these same fields, and Save writes their names.
    ''' </summary>
    Public Property RoadLayer() As IFeatureLayer
        Get

            Return m_pRoadLayer
        End Get
        Set(ByVal Value As IFeatureLayer)

            m_pRoadLayer = Value

        End Set
    End Property

    Public Property CulvLayer() As IFeatureLayer
        Get

            Return m_pCulvLayer
        End Get
        Set(ByVal Value As IFeatureLayer)

            m_pCulvLayer = Value

        End Set
    End Property

    ''' <summary>
    ''' Commands read this in Enabled. Load sets it False when a needed stored layer is not found in
    ''' the document.
    ''' </summary>
    Public Property IsStarted() As Boolean
        Get
            Return m_bStarted
        End Get
        Set(ByVal Value As Boolean)
            m_bStarted = Value
        End Set
    End Property

    Public Property StreamLayer() As IFeatureLayer
        Get

            Return m_pStreamLayer
        End Get
        Set(ByVal Value As IFeatureLayer)

            m_pStreamLayer = Value

        End Set
    End Property

    Public Property DemLayer() As IRasterLayer
        Get

            Return m_pDEMLayer
        End Get
        Set(ByVal Value As IRasterLayer)

            m_pDEMLayer = Value

        End Set
    End Property

    Public Property SedModelName() As String
        Get
            Return m_sSedModelName
        End Get
        Set(ByVal Value As String)
            m_sSedModelName = Value
        End Set
    End Property

    Public Property DistToStreamsLayer() As IRasterLayer
        Get

            Return m_pDTSLayer
        End Get
        Set(ByVal Value As IRasterLayer)

            m_pDTSLayer = Value

        End Set
    End Property

    Public Property IsSetUp() As Boolean
        Get
            Return m_bIsSetUp
        End Get
        Set(ByVal Value As Boolean)
            m_bIsSetUp = Value
        End Set
    End Property

    ''' <summary>
    ''' Once True, ItemDeleted no longer clears IsStarted when the stream layer is removed, and Load
    ''' stops requiring the stream layer.
    ''' </summary>
    Public Property HasTopology() As Boolean
        Get
            Return m_bHasTopology
        End Get
        Set(ByVal Value As Boolean)

            m_bHasTopology = Value

        End Set
    End Property

    Public Property GradeName() As String
        Get
            Return m_sGradeFieldName
        End Get
        Set(ByVal Value As String)
            m_sGradeFieldName = Value
        End Set
    End Property

    ''' <summary>
    ''' While True, Load requires the distance-to-streams layer and raises ShowSediment with the
    ''' culvert SED total.
    ''' </summary>
    Public Property IsAnalyzed() As Boolean
        Get
            Return m_bIsAnalyzed
        End Get
        Set(ByVal Value As Boolean)
            m_bIsAnalyzed = Value
        End Set
    End Property

    Public Property MaxDeliveryDistance() As Short
        Get
            Return m_iMaxDelDist
        End Get
        Set(ByVal Value As Short)
            m_iMaxDelDist = Value
        End Set
    End Property

    Public Property DefaultRoadAge() As Short
        Get
            Return m_iDefaultRoadAge
        End Get
        Set(ByVal Value As Short)
            m_iDefaultRoadAge = Value
        End Set
    End Property

    Public Property DefaultRoadWidth() As Short
        Get
            Return m_iDefaultRoadWidth
        End Get
        Set(ByVal Value As Short)
            m_iDefaultRoadWidth = Value
        End Set
    End Property

    Public Property DefaultRoadGrade() As Short
        Get
            Return m_iDefaultRoadGrade
        End Get
        Set(ByVal Value As Short)
            m_iDefaultRoadGrade = Value
        End Set
    End Property

    Public Property DefaultRoadTraffic() As String
        Get
            Return m_sDefaultRoadTraffic
        End Get
        Set(ByVal Value As String)
            m_sDefaultRoadTraffic = Value
        End Set
    End Property

    Public Property DefaultRoadSurface() As String
        Get
            Return m_sDefaultRoadSurface
        End Get
        Set(ByVal Value As String)
            m_sDefaultRoadSurface = Value
        End Set
    End Property

    Public Property DefaultSlopeCover() As Short
        Get
            Return m_iDefaultSlopeCover
        End Get
        Set(ByVal Value As Short)
            m_iDefaultSlopeCover = Value
        End Set
    End Property

    ''' <summary>
    ''' Releases the held references. Setting m_pActiveViewEvents to Nothing stops further
    ''' ItemDeleted calls.
    ''' </summary>
    Private Sub IExtension_Shutdown() Implements esriSystem.IExtension.Shutdown
        m_pCulvLayer = Nothing
        m_pRoadLayer = Nothing
        m_pApp = Nothing
        m_pActiveViewEvents = Nothing
    End Sub

    ''' <summary>
    ''' initializationData is the ArcMap application. The focus map at startup becomes the source of
    ''' ItemDeleted.
    ''' </summary>
    Private Sub IExtension_Startup(ByRef initializationData As Object) Implements esriSystem.IExtension.Startup
        m_pApp = initializationData
        Dim pMxDoc As IMxDocument
        pMxDoc = m_pApp.Document

        m_pActiveViewEvents = pMxDoc.FocusMap

    End Sub

    ''' <summary>
    ''' Reads values in exactly the order Save writes them, because the variant stream holds no
    ''' names. A new persisted value must be added at the same position in both methods. Each Read
    ''' returns an Object that is converted to the field's type, and a failed conversion jumps to
    ''' errorHandler.
    ''' </summary>
    Private Sub IPersistVariant_Load(ByVal Stream As esriSystem.IVariantStream) Implements esriSystem.IPersistVariant.Load


        On Error GoTo errorHandler


        m_sSedModelName = Stream.Read

        m_iDefaultRoadAge = Stream.Read

        m_iDefaultRoadGrade = Stream.Read

        m_sDefaultRoadSurface = Stream.Read

        m_iDefaultRoadWidth = Stream.Read

        m_sDefaultRoadTraffic = Stream.Read

        m_iDefaultSlopeCover = Stream.Read


        ' The set-up block is last in the stream. Skipping it when started was saved False
        ' therefore leaves no later value out of step.
        m_bStarted = Stream.Read

        If m_bStarted Then

            m_bIsSetUp = Stream.Read
            m_bHasTopology = Stream.Read

            m_bIsAnalyzed = Stream.Read

            m_iMaxDelDist = Stream.Read

            Dim pMxDoc As IMxDocument
            pMxDoc = m_pApp.Document
            Dim layerName As String
            Dim wasFound As Boolean
            wasFound = False

            ' Each stored layer name is matched against the layers of the current document, and a
            ' needed name not found there leaves wasFound False. As in ItemDeleted, the
            ' distance-to-streams layer is needed once analyzed and the stream layer until topology.
            layerName = Stream.Read
            ' For example, road and culvert are found, and the distance layer is missing but
            ' IsAnalyzed is False: (False Or True) And True stays True. A missing stream layer
            ' with HasTopology True keeps it True. A missing DEM then makes wasFound False, and
            ' the extension loads as not started.
            wasFound = Util.ExistsLayer(layerName, m_pRoadLayer, pMxDoc)

            layerName = Stream.Read
            wasFound = Util.ExistsLayer(layerName, m_pCulvLayer, pMxDoc) And wasFound

            layerName = Stream.Read
            wasFound = (Util.ExistsLayer(layerName, m_pDTSLayer, pMxDoc) Or Not m_bIsAnalyzed) And wasFound

            layerName = Stream.Read
            wasFound = (Util.ExistsLayer(layerName, m_pStreamLayer, pMxDoc) Or m_bHasTopology) And wasFound

            layerName = Stream.Read
            wasFound = Util.ExistsLayer(layerName, m_pDEMLayer, pMxDoc) And wasFound

            m_bStarted = wasFound

        End If

        ' When analyzed, the culvert layer's SED total is announced so listeners show it right
        ' after loading. FindField returns -1 when the field is absent, and the event is then
        ' skipped.
        If m_bIsAnalyzed Then
            If Not m_pCulvLayer Is Nothing Then
                Dim iFd As Integer
                iFd = m_pCulvLayer.FeatureClass.FindField("SED")
                If (iFd > -1) Then
                    RaiseEvent ShowSediment(Util.SumValuesOnField(m_pCulvLayer.FeatureClass, iFd))
                End If
            End If


        End If

        Exit Sub
' Fields read before the failure keep their loaded values. Only the four flags are reset, so setup
' has to be repeated.
errorHandler:
        MsgBox("Error ecountered loading variables" & vbLf & Err.Number & vbLf & "Road Sediment Analyst will reinitialize!")
        m_bStarted = False
        m_bIsSetUp = False
        m_bHasTopology = False
        m_bIsAnalyzed = False

    End Sub

    ''' <summary>
    ''' Writes every value, including the set-up flags and layer names, even when m_bStarted is
    ''' False; Load reads past the started flag only when it is True. The layer names go in the
    ''' order road, culvert, distance-to-streams, stream, DEM, which Load must match.
    ''' </summary>
    Private Sub IPersistVariant_Save(ByVal Stream As esriSystem.IVariantStream) Implements esriSystem.IPersistVariant.Save

        Stream.Write(m_sSedModelName)

        Stream.Write(m_iDefaultRoadAge)

        Stream.Write(m_iDefaultRoadGrade)

        Stream.Write(m_sDefaultRoadSurface)

        Stream.Write(m_iDefaultRoadWidth)

        Stream.Write(m_sDefaultRoadTraffic)

        Stream.Write(m_iDefaultSlopeCover)


        Stream.Write(m_bStarted)

        Stream.Write(m_bIsSetUp)
        Stream.Write(m_bHasTopology)

        Stream.Write(m_bIsAnalyzed)

        Stream.Write(m_iMaxDelDist)

        Stream.Write(Util.VerifyName(m_pRoadLayer))

        Stream.Write(Util.VerifyName(m_pCulvLayer))

        Stream.Write(Util.VerifyName(m_pDTSLayer))

        Stream.Write(Util.VerifyName(m_pStreamLayer))

        Stream.Write(Util.VerifyName(m_pDEMLayer))


    End Sub

    ''' <summary>
    ''' Shows which value sName was set to: "nothing" for Nothing, the dataset Name for an IDataset,
    ''' and otherwise pData joined as text.
    ''' </summary>
    Private Sub DisplayNameControl(ByRef sName As String, ByRef pData As Object)
        If pData Is Nothing Then
            MsgBox(sName & " set to nothing")
        ElseIf TypeOf pData Is IDataset Then
            Dim pDS As IDataset
            pDS = pData

            MsgBox(sName & " set to " & pDS.Name)
        Else
            MsgBox(sName & " set to " & pData)
        End If
    End Sub


    ''' <summary>
    ''' Layers are compared by reference with Is, and nothing is checked while not started. Removing
    ''' the road, culvert or distance-to-streams layer resets all four flags. Removing the stream
    ''' layer clears only IsStarted, and only before topology exists. Removing any other layer, the
    ''' DEM included, changes no flag.
    ''' </summary>
    Private Sub m_pActiveViewEvents_ItemDeleted(ByVal Item As Object) Handles m_pActiveViewEvents.ItemDeleted


        'check to see if it is one of the layers used by RSA

        If m_bStarted Then
            Dim pLayer As ILayer
            pLayer = CType(Item, ILayer)

            If pLayer Is m_pRoadLayer Or pLayer Is m_pCulvLayer Or pLayer Is m_pDTSLayer Then
                m_bIsSetUp = False
                m_bStarted = False
                m_bHasTopology = False
                m_bIsAnalyzed = False
                Exit Sub
            End If

            If Not m_bHasTopology Then
                If pLayer Is m_pStreamLayer Then
                    m_bStarted = False
                End If
            End If

            pLayer = Nothing

        End If

    End Sub

    ''' <summary>
    ''' An event can be raised only inside its declaring class, so other classes call these two
    ''' functions to raise IsStopping and ShowSediment.
    ''' </summary>
    Public Function TriggerStopEvent()
        RaiseEvent IsStopping()
    End Function

    Public Function ShowTotalSed(ByRef amount As Double)
        RaiseEvent ShowSediment(amount)
    End Function


End Class
