' Provides an ArcMap toolbar command that runs two EnforceFnct passes over the road feature class
' held by the Road Sediment Analyst extension. OnCreate looks up the extension once by its ProgId.
' Enabled then reads the extension's flags each time ArcMap polls it, so the button works only
' while the extension is started and set up and has no topology yet. OnClick opens an edit session
' if needed, runs both passes, saves and ends the session, and redraws the road layer. On an error
' it ends the session without saving and resets the cursor.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcCatalog
Imports ESRI.ArcGIS.ArcCatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMap
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Utility.CATIDs
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<Runtime.InteropServices.ProgId("clsEnforCon_NET.clsEnforCon")> _
Public Class clsEnforCon
    Implements ICommand

    Private m_pApp As IApplication
    Private m_pExt As clsExt
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As Integer

    ''' <summary>
    ''' Called during COM registration to add the class to the ArcMap command category, which makes
    ''' the command available in the application.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        'Locate and set the button bitmap from the resource file
        m_pBitmap = VB6.LoadResPicture("Connect", VB6.LoadResConstants.ResBitmap)
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pApp = Nothing
        m_pExt = Nothing
    End Sub
#Region "ICommand Implementations"
    ''' <summary>
    ''' Returns 0 when the resource bitmap failed to load. The GDI bitmap handle is made on the
    ''' first call and returned again on every later one.
    ''' </summary>
    Private ReadOnly Property bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            If m_pBitmap Is Nothing Then
                Return 0
            End If
            If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
            Return m_hBitmap

        End Get
    End Property

    Private ReadOnly Property caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "EnforCon"
        End Get
    End Property

    Private ReadOnly Property category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get

            Return "Road Sediment Analyst"

        End Get
    End Property

    Private ReadOnly Property checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    ''' <summary>
    ''' ArcMap polls this to enable or grey out the button. It needs the extension found in
    ''' OnCreate, started True, set up True and topology False; once HasTopology becomes True the
    ''' command stays disabled.
    ''' </summary>
    Private ReadOnly Property enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If (Not m_pExt Is Nothing) Then
                If (m_pExt.IsStarted And m_pExt.IsSetUp And (Not m_pExt.HasTopology)) Then
                    Return True
                Else
                    Return False
                End If

            Else
                Return False
            End If
        End Get
    End Property

    Private ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    Private ReadOnly Property helpfile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property

    Private ReadOnly Property message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get

            Return "Enforce Required Ditch Connectivity"
        End Get
    End Property

    Private ReadOnly Property name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "EnforCon"
        End Get
    End Property

    Private ReadOnly Property tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

            Return "Enforce the proper connectivity for ditch segments"
        End Get
    End Property

    Private Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo ErrHand

        Dim pMxDoc As IMxDocument
        ' The road layer comes from the extension, and the workspace of its feature class is the
        ' one whose edit session wraps both passes.
        Dim pFeatClass As IFeatureClass = m_pExt.RoadLayer.FeatureClass
        Dim datasetClass As IDataset = pFeatClass
        Dim pWSEdit As IWorkspaceEdit = datasetClass.Workspace

        ' Turn on edit session if not already started
        If pWSEdit.IsBeingEdited = False Then
            ' False starts the session without undo/redo, so the passes are not recorded as
            ' undoable operations.
            pWSEdit.StartEditing(False)
        End If

        Dim pCursor As IMouseCursor
        pCursor = New MouseCursor
        pCursor.SetCursor(2)

        ' Both passes run on the same feature class inside the open session, SimplifyPaths first.
        EnforceFnct.SimplifyPaths(pFeatClass)
        EnforceFnct.ForceEndConnectivity(pFeatClass)

        pCursor.SetCursor(0)

        ' True saves the session's edits and ends it; this happens even when the session was open
        ' before the click.
        pWSEdit.StopEditing(True)

        pMxDoc = m_pApp.Document
        pMxDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography, m_pExt.RoadLayer, Nothing)

        pMxDoc = Nothing
        datasetClass = Nothing
        pWSEdit = Nothing
        pFeatClass = Nothing
        pCursor = Nothing
        Exit Sub
' False ends the session and discards its unsaved edits. The cursor is reset here because the
' normal reset was skipped. pWSEdit is still Nothing if the failure came before the workspace was
' read.
ErrHand:
        If Not pWSEdit Is Nothing Then
            pWSEdit.StopEditing(False)
        End If

        If Not pCursor Is Nothing Then
            pCursor.SetCursor(0)
        End If

        MsgBox("error in ConEnforce " & Err.Number)
    End Sub
    Private Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        ' hook is the ArcMap application. The extension is found by the ProgId declared on clsExt,
        ' and Enabled stays False while m_pExt is Nothing.
        m_pApp = hook

        Dim pUID As New UID
        pUID.Value = "clsExt_NET.clsExt"

        m_pExt = m_pApp.FindExtensionByCLSID(pUID)

    End Sub

#End Region
End Class
