' Stand-in for the map program's object library: the system, command and framework interfaces
' (ESRI.ArcGIS.esriSystem, SystemUI, Framework, ArcMapUI) as the extension calls them.
Namespace ESRI.ArcGIS.esriSystem
    Public Enum esriExtensionState
        esriESEnabled = 1
        esriESDisabled = 2
        esriESUnavailable = 4
    End Enum
    Public Enum esriUnits
        esriUnknownUnits = 0
        esriInches = 1
        esriPoints = 2
        esriFeet = 3
        esriYards = 4
        esriMiles = 5
        esriNauticalMiles = 6
        esriMillimeters = 7
        esriCentimeters = 8
        esriMeters = 9
        esriKilometers = 10
        esriDecimalDegrees = 11
        esriDecimeters = 12
    End Enum
    Public Enum esriLicenseProductCode
        esriLicenseProductCodeArcView = 40
        esriLicenseProductCodeArcEditor = 50
        esriLicenseProductCodeArcInfo = 60
        esriLicenseProductCodeAdvanced = 60
    End Enum
    ''' <summary>
    ''' Only four statuses are declared; the real enumeration also has esriLicenseCheckedOut, which
    ''' the real AoInitialize.Initialize returns when a licence is checked out.
    ''' </summary>
    Public Enum esriLicenseStatus
        esriLicenseAvailable = 10
        esriLicenseNotLicensed = 20
        esriLicenseUnavailable = 30
        esriLicenseFailure = 40
    End Enum
    Public Interface IUID
        Property Value As Object
    End Interface
    Public Interface IExtension
        ReadOnly Property Name As String
        Sub Startup(ByRef initializationData As Object)
        Sub Shutdown()
    End Interface
    Public Interface IExtensionConfig
        ReadOnly Property Description As String
        ReadOnly Property ProductName As String
        Property State As esriExtensionState
    End Interface
    Public Interface IVariantStream
        Function Read() As Object
        Sub Write(ByVal value As Object)
    End Interface
    Public Interface IPersistVariant
        ReadOnly Property ID As UID
        Sub Load(ByVal Stream As IVariantStream)
        Sub Save(ByVal Stream As IVariantStream)
    End Interface
    Public Interface IExtensionManager
        ReadOnly Property Extension(ByVal index As Integer) As IExtension
        ReadOnly Property ExtensionCount As Integer
        Function FindExtension(ByVal nameOrID As Object) As IExtension
    End Interface
    Public Interface IExtensionManagerAdmin
        Sub AddExtension(ByVal extensionCLSID As UID, ByRef initializationData As Object)
    End Interface
    ''' <summary>
    ''' Only Count, Element and Add are declared here; the real IArray also has Insert, Remove and
    ''' RemoveAll.
    ''' </summary>
    Public Interface IArray
        ReadOnly Property Count As Integer
        ReadOnly Property Element(ByVal index As Integer) As Object
        Sub Add(ByVal unk As Object)
    End Interface
    ''' <summary>
    ''' The real IStepProgressor also has Position and OffsetPosition, which are missing here, so
    ''' this stub can move the bar only through Step.
    ''' </summary>
    Public Interface IStepProgressor
        Property MinRange As Integer
        Property MaxRange As Integer
        Property StepValue As Integer
        Property Message As String
        Sub [Step]()
        Sub Show()
        Sub Hide()
    End Interface
    Public Interface ITrackCancel
        Sub Cancel()
        Function [Continue]() As Boolean
    End Interface
End Namespace

Namespace ESRI.ArcGIS.SystemUI
    Public Enum esriCmdBarType
        esriCmdBarTypeToolbar = 0
        esriCmdBarTypeMenu = 1
        esriCmdBarTypeShortcutMenu = 2
    End Enum
    Public Interface ICommand
        ReadOnly Property Bitmap As Integer
        ReadOnly Property Caption As String
        ReadOnly Property Category As String
        ReadOnly Property Checked As Boolean
        ReadOnly Property Enabled As Boolean
        ReadOnly Property HelpContextID As Integer
        ReadOnly Property HelpFile As String
        ReadOnly Property Message As String
        ReadOnly Property Name As String
        ReadOnly Property Tooltip As String
        Sub OnClick()
        Sub OnCreate(ByVal hook As Object)
    End Interface
    Public Interface ITool
        ReadOnly Property Cursor As Integer
        Function Deactivate() As Boolean
        Function OnContextMenu(ByVal x As Integer, ByVal y As Integer) As Boolean
        Sub OnDblClick()
        Sub OnKeyDown(ByVal keyCode As Integer, ByVal shift As Integer)
        Sub OnKeyUp(ByVal keyCode As Integer, ByVal shift As Integer)
        Sub OnMouseDown(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnMouseMove(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub OnMouseUp(ByVal button As Integer, ByVal shift As Integer, ByVal x As Integer, ByVal y As Integer)
        Sub Refresh(ByVal hdc As Integer)
    End Interface
    Public Interface ICompletionNotify
        Sub SetComplete()
    End Interface
    Public Interface IToolControl
        ReadOnly Property hWnd As Integer
        Function OnDrop(ByVal barType As esriCmdBarType) As Boolean
        Sub OnFocus(ByVal complete As ICompletionNotify)
    End Interface
    Public Interface IItemDef
        Property ID As String
        Property Group As Boolean
    End Interface
    Public Interface IMenuDef
        ReadOnly Property Caption As String
        ReadOnly Property ItemCount As Integer
        ReadOnly Property Name As String
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface
    Public Interface IToolBarDef
        ReadOnly Property Caption As String
        ReadOnly Property ItemCount As Integer
        ReadOnly Property Name As String
        Sub GetItemInfo(ByVal pos As Integer, ByVal itemDef As IItemDef)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.Framework
    Public Enum esriProgressAnimationTypes
        esriProgressSpiral = 0
        esriProgressGlobe = 1
    End Enum
    ''' <summary>
    ''' Document is typed Object here, while the real IApplication returns IDocument.
    ''' </summary>
    Public Interface IApplication
        ReadOnly Property Document As Object
        Function FindExtensionByCLSID(ByVal extensionCLSID As esriSystem.UID) As esriSystem.IExtension
        Function FindExtensionByName(ByVal extensionName As String) As esriSystem.IExtension
        ReadOnly Property hWnd As Integer
    End Interface
    Public Interface IProgressDialog2
        Property Animation As esriProgressAnimationTypes
        Property CancelEnabled As Boolean
        Property Title As String
        Sub HideDialog()
    End Interface
    Public Interface IProgressDialogFactory
        Function Create(ByVal trackCancel As esriSystem.ITrackCancel, ByVal hWnd As Integer) As esriSystem.IStepProgressor
    End Interface
    Public Interface IMouseCursor
        Sub SetCursor(ByVal cursor As Object)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcMapUI
    Public Interface IMxDocument
        ReadOnly Property FocusMap As Carto.IMap
        ReadOnly Property ActiveView As Carto.IActiveView
        Sub AddLayer(ByVal layer As Carto.ILayer)
    End Interface
End Namespace

Namespace ESRI.ArcGIS.ArcMap
End Namespace
Namespace ESRI.ArcGIS.ArcCatalog
End Namespace
Namespace ESRI.ArcGIS.ArcCatalogUI
End Namespace
Namespace ESRI.ArcGIS.Controls
End Namespace
