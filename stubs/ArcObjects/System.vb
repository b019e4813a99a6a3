' Stand-in for the map program's object library: ids, licensing, extension manager and component
' category registration (ESRI.ArcGIS.esriSystem, ESRI.ArcGIS.Utility.CATIDs).
Namespace ESRI.ArcGIS.esriSystem
    Public Class UID
        Implements IUID
        Public Property Value As Object Implements IUID.Value
    End Class
    Public Class UIDClass
        Inherits UID
    End Class

    ''' <summary>Licensing stand-in: no product licence can be had here, so it always answers not licensed.</summary>
    Public Class AoInitialize
        Public Function Initialize(ByVal productCode As esriLicenseProductCode) As esriLicenseStatus
            Return esriLicenseStatus.esriLicenseNotLicensed
        End Function
    End Class
    Public Class AoInitializeClass
        Inherits AoInitialize
    End Class

    ''' <summary>Extension manager stand-in for licensed extensions: they can be added but never enabled.</summary>
    Public Class ExtensionManager
        Implements IExtensionManager, IExtensionManagerAdmin
        Private ReadOnly m_Items As New List(Of LicensedExtension)
        Public Sub AddExtension(ByVal extensionCLSID As UID, ByRef initializationData As Object) Implements IExtensionManagerAdmin.AddExtension
            If FindExtension(extensionCLSID) Is Nothing Then m_Items.Add(New LicensedExtension(CStr(extensionCLSID.Value)))
        End Sub
        Public ReadOnly Property Extension(ByVal index As Integer) As IExtension Implements IExtensionManager.Extension
            Get
                Return m_Items(index)
            End Get
        End Property
        Public ReadOnly Property ExtensionCount As Integer Implements IExtensionManager.ExtensionCount
            Get
                Return m_Items.Count
            End Get
        End Property
        Public Function FindExtension(ByVal nameOrID As Object) As IExtension Implements IExtensionManager.FindExtension
            Dim key As String = If(TypeOf nameOrID Is IUID, CStr(CType(nameOrID, IUID).Value), CStr(nameOrID))
            Return m_Items.FirstOrDefault(Function(e) e.Name = key)
        End Function
    End Class

    ''' <summary>A licensed extension that has no licence here: enabling it is refused and it stays unavailable.</summary>
    Public Class LicensedExtension
        Implements IExtension, IExtensionConfig
        Private ReadOnly m_Name As String
        Public Sub New(ByVal name As String)
            m_Name = name
        End Sub
        Public ReadOnly Property Name As String Implements IExtension.Name
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property Description As String Implements IExtensionConfig.Description
            Get
                Return m_Name
            End Get
        End Property
        Public ReadOnly Property ProductName As String Implements IExtensionConfig.ProductName
            Get
                Return m_Name
            End Get
        End Property
        Public Property State As esriExtensionState Implements IExtensionConfig.State
            Get
                Return esriExtensionState.esriESUnavailable
            End Get
            Set(ByVal value As esriExtensionState)
                ' Any value other than esriESEnabled is accepted and dropped, so State still reads
                ' esriESUnavailable after esriESDisabled is set, whereas a real IExtensionConfig
                ' reports the state it was given.
                If value = esriExtensionState.esriESEnabled Then Throw New InvalidOperationException("No licence is available for " & m_Name)
            End Set
        End Property
        Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        End Sub
        Public Sub Shutdown() Implements IExtension.Shutdown
        End Sub
    End Class
End Namespace

Namespace ESRI.ArcGIS.Utility.CATIDs
    ''' <summary>Component category registration: there is no registry here, so it does nothing.</summary>
    Public Class MxCommands
        Public Shared Sub Register(ByVal regKey As String)
        End Sub
        Public Shared Sub Unregister(ByVal regKey As String)
        End Sub
    End Class
    Public Class MxCommandBars
        Inherits MxCommands
    End Class
    Public Class MxExtension
        Inherits MxCommands
    End Class
    Public Class SnapAgents
        Inherits MxCommands
    End Class
End Namespace
