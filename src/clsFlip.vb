' Provides an ArcMap tool that reverses the vertex order of a clicked road line, turning around
' the flow direction along its ditch. OnCreate finds the Road Sediment Analyst extension by
' ProgId. Enabled allows the tool only while the extension is started and set up and has no
' topology. Selecting the tool runs OnClick, which caches the screen display, road feature class
' and workspace and opens an edit session if none is open. Each left mouse down then flips the
' nearest road feature in its own edit operation and redraws it, and Deactivate ends a session
' this tool opened.
Imports System.Runtime.InteropServices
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
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Utility.CATIDs
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<Runtime.InteropServices.ProgId("clsFlip_NET.clsFlip")> _
Public Class clsFlip
    Implements ICommand
    Implements ITool

    Private m_pApp As IApplication
    Private m_pBitmap As System.Drawing.Bitmap
    Private m_hBitmap As Integer
    Private m_pExt As clsExt

    ''' <summary>
    ''' These references are filled in OnClick, used by every mouse down, and released in
    ''' Deactivate.
    ''' </summary>
    Private m_pFeatClass As IFeatureClass
    Private m_pWksEdit As IWorkspaceEdit
    Private m_pRefresh As IInvalidArea
    Private m_pNewPoint As IPoint
    Private m_pDisplay As IDisplay
    ''' <summary>
    ''' True only when OnClick opened the session itself. Deactivate saves and ends editing only in
    ''' that case, so a session that was already open stays open.
    ''' </summary>
    Private m_bStartedEdit As Boolean

    ''' <summary>
    ''' Registers the class in the ArcMap command category at COM registration.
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
        m_pBitmap = VB6.LoadResPicture("Flip", VB6.LoadResConstants.ResBitmap)
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pExt = Nothing
        m_pApp = Nothing
    End Sub
    ''' <summary>
    ''' Returns 0 when the bitmap resource failed to load. The GDI bitmap handle is made on the
    ''' first call and returned again on every later one.
    ''' </summary>
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            If m_pBitmap Is Nothing Then
                Return 0
            End If
            If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
            Return m_hBitmap

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Flip"
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Return "Road Sediment Analyst"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    ''' <summary>
    ''' Uses the same rule as the EnforCon command: the tool is disabled without the extension or
    ''' once HasTopology is True.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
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

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Flip Flow Direction Along Road Ditch"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get

            Return "Flip"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Flip Flow Direction Along Road Ditch"
        End Get
    End Property

    Private ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get

        End Get
    End Property

    ''' <summary>
    ''' ArcMap calls OnClick when the tool is picked, before any mouse events, so the cached state
    ''' is ready for OnMouseDown.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick



        On Error GoTo errorHandler



        Dim pMxDoc As IMxDocument
        pMxDoc = m_pApp.Document

        m_pDisplay = pMxDoc.ActiveView.ScreenDisplay


        m_pFeatClass = m_pExt.RoadLayer.FeatureClass
        Dim datasetClass As IDataset = m_pFeatClass
        m_pWksEdit = datasetClass.Workspace

        ' Turn on edit session if not already started
        If m_pWksEdit.IsBeingEdited = False Then
            ' True starts the session with undo/redo, which the UndoEditOperation call in the
            ' error path of OnMouseDown relies on.
            m_pWksEdit.StartEditing(True)
            m_bStartedEdit = True
        End If

        ' The invalid area is bound to the screen display once, and each flipped feature is later
        ' added to it for redrawing.
        m_pRefresh = New InvalidArea
        m_pRefresh.Display = m_pDisplay

        Exit Sub

errorHandler:
        MsgBox("error in create flip cmd: " & Err.Number)

    End Sub


    ''' <summary>
    ''' The extension is found by the ProgId declared on clsExt, and Enabled stays False while
    ''' m_pExt is Nothing.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate

        m_pApp = hook

        Dim pUID As New UID
        pUID.Value = "clsExt_NET.clsExt"
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)
    End Sub

    ''' <summary>
    ''' Saves and ends the edit session that OnClick started when the user switches tools, then
    ''' drops the cached references. Returning True always allows deactivation.
    ''' </summary>
    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        m_pDisplay = Nothing
        m_pFeatClass = Nothing
        m_pNewPoint = Nothing
        If m_bStartedEdit Then
            m_pWksEdit.StopEditing(True)
        End If
        m_pWksEdit = Nothing
        m_bStartedEdit = False
        m_pRefresh = Nothing

        Return True

    End Function

    Private Function ITool_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu

    End Function

    Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick

    End Sub

    Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown

    End Sub

    Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp

    End Sub

    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        On Error GoTo errorHandler
        Dim bEditOp As Boolean
        ' Only the left button acts. Other buttons, and clicks that yield no map point, do
        ' nothing.
        If Button = VB6.MouseButtonConstants.LeftButton Then
            m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)
            If Not m_pNewPoint Is Nothing Then
                Dim pFeat As IFeature
                ' The search passes a fixed 10 as its distance argument. When no road feature is
                ' returned, the click does nothing.
                pFeat = Util.FindFeatureNearPoint(m_pFeatClass, m_pNewPoint, 10)

                If Not pFeat Is Nothing Then

                    ' Reversing and storing inside one edit operation makes each flip a single
                    ' undoable step.
                    m_pWksEdit.StartEditOperation()
                    bEditOp = True
                    Dim pPolyline As IPolyline
                    pPolyline = pFeat.Shape
                    ' Reversal swaps the line's start and end points, so clicking the same line
                    ' twice restores its first direction.
                    pPolyline.ReverseOrientation()
                    pFeat.Store()
                    m_pWksEdit.StopEditOperation()
                    bEditOp = False
                    ' Adding the feature and invalidating every screen cache redraws the flipped
                    ' line at once.
                    m_pRefresh.Add(pFeat)
                    m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

                    pFeat = Nothing
                End If

            End If
        End If
        Exit Sub

errorHandler:
        ' An operation the error left open is stopped and undone, so the next click can start one.
        If bEditOp Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        MsgBox("error in flip: " & Err.Number)
    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove

    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp

    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh

    End Sub
End Class
