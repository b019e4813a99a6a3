' Provides a map tool that splits a line feature of the extension's road layer in two at a point
' the user picks. OnCreate finds the extension, and its flags decide Enabled. OnClick takes the
' road feature class and sets up vertex snapping, an inverting marker symbol and the edit
' sessions, recording which sessions it started. OnMouseMove erases and redraws the marker through
' DrawSymbol, which snaps the point in place, and OnMouseDown cuts the feature under that point
' inside one edit operation. Deactivate erases the marker and stops only the sessions OnClick
' began, saving edits.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Utility.CATIDs
Imports ESRI.ArcGIS.Display

''' <summary>
''' The toolbar definition names this tool by this ProgID, so changing it drops the tool from the
''' toolbar.
''' </summary>
<ProgId("clsSplit_NET.clsSplit")> _
Public Class clsSplit
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

    ' Command variables

    'Register and Unregister Function as required by ArcMap
    <ComRegisterFunction()> _
   Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the ArcMap commands category at COM registration is what lets ArcMap list
        ' the tool.
        MxCommands.Register(regKey)

    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Application hook from OnCreate; OnClick reads the map document from it and looks up the
    ''' editor extension through it.
    ''' </summary>
    Dim m_pApp As IApplication
    Dim m_pBitmap As Bitmap
    ''' <summary>
    ''' GDI handle made from m_pBitmap on first request; 0 means it has not been made yet.
    ''' </summary>
    Dim m_hBitmap As Integer
    Dim m_pMouseCur As System.Drawing.Icon
    ''' <summary>
    ''' Extension found in OnCreate; its flags decide Enabled and its RoadLayer supplies the feature
    ''' class edited here.
    ''' </summary>
    Dim m_pExt As clsExt

    '*************************

    Dim pEditor As IEditor
    ''' <summary>
    ''' Road feature class taken from the extension on each OnClick; the snap agent and the split
    ''' search both use it.
    ''' </summary>
    Dim m_pFeatClass As IFeatureClass
    Dim m_pWksEdit As IWorkspaceEdit
    ''' <summary>
    ''' Collects the extents of changed features so only those areas are repainted after a split.
    ''' </summary>
    Dim m_pRefresh As IInvalidArea
    Dim m_pDisplay As IDisplay
    ''' <summary>
    ''' Drawn with an inverting raster op, so drawing it twice at the same spot restores the screen;
    ''' this is how the marker is erased.
    ''' </summary>
    Dim m_pSymbol As ISymbol
    ''' <summary>
    ''' Last cursor position in map units, possibly moved onto a vertex by snapping; Nothing means
    ''' no marker is on screen, and OnMouseDown ignores clicks until a mouse move sets it.
    ''' </summary>
    Dim m_pNewPoint As IPoint
    ''' <summary>
    ''' Snaps points to vertices of the road feature class; the editor's snap environment holds it
    ''' and DrawSymbol calls it directly.
    ''' </summary>
    Dim m_pSnapAgent As IFeatureSnapAgent
    ' Set when OnClick starts the editor's or the workspace's session; Deactivate stops only those.
    Dim m_bStartedEditor As Boolean
    Dim m_bStartedEdit As Boolean


    Private Sub Class_Initialize_Renamed()

        m_pBitmap = Microsoft.VisualBasic.Compatibility.VB6.Support.LoadResPicture("Split", Microsoft.VisualBasic.Compatibility.VB6.LoadResConstants.ResBitmap)
        m_pMouseCur = Microsoft.VisualBasic.Compatibility.VB6.Support.LoadResPicture("EditLine", Microsoft.VisualBasic.Compatibility.VB6.LoadResConstants.ResCursor)

    End Sub
    ''' <summary>
    ''' The constructor only loads the toolbar image and the cursor; everything tied to the map is
    ''' set later in OnCreate and OnClick.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    'UPGRADE_NOTE: Class_Terminate was upgraded to Class_Terminate_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pMouseCur = Nothing
        m_pExt = Nothing
        m_pApp = Nothing
    End Sub

    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            If Not m_pBitmap Is Nothing Then
                ' The handle is created once and cached, so repeated requests return the same GDI
                ' bitmap; with no bitmap loaded the property returns the default 0.
                If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
                ICommand_Bitmap = m_hBitmap
            End If
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Split"
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ICommand_Category = "Road Sediment Analyst"
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            If Not m_pExt Is Nothing Then
                ' Usable only once the extension is started and set up, and only while it has no
                ' topology; if the extension was not found in OnCreate the tool stays disabled.
                If m_pExt.IsStarted And m_pExt.IsSetUp And Not m_pExt.HasTopology Then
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

            ICommand_Message = "Split Segment At Point"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get

            ICommand_Name = "Split"

        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Split Segment At Point"
        End Get
    End Property

    Private ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            If Not m_pMouseCur Is Nothing Then
                ' Gives ArcMap the native handle of the resource cursor; without a cursor the
                ' default 0 is returned.
                ITool_Cursor = m_pMouseCur.Handle.ToInt32()
            End If
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo eh


        Dim pDoc As IMxDocument
        ' Display, feature class and sessions are set up again on each click, so the tool follows
        ' whatever road layer the extension holds at that moment.
        pDoc = m_pApp.Document
        m_pDisplay = pDoc.ActiveView.ScreenDisplay

        m_pFeatClass = m_pExt.RoadLayer.FeatureClass

        'Set up SnapAgent
        m_pSnapAgent = New FeatureSnapClass
        With m_pSnapAgent
            .FeatureClass = m_pFeatClass
            ' Vertex-only hits mean a picked point lands on an existing vertex of a road line when
            ' one is within tolerance.
            .HitType = esriGeometryHitPartType.esriGeometryPartVertex
        End With

        Dim pUID As IUID
        ' Get the editor reference.
        pUID = New UIDClass
        pUID.Value = "esriEditor.editor"

        pEditor = m_pApp.FindExtensionByCLSID(pUID)

        ' Enable editor snap environment settings by the snap agents.
        Dim pSnapEnv As ISnapEnvironment
        pSnapEnv = pEditor

        ' Set the editor snapping to snap to vertices.
        pSnapEnv.ClearSnapAgents()
        ' Clearing first leaves this agent as the only one, replacing any snap agents already set;
        ' the tolerance of 100 is in pixels, so it does not change with map scale.
        pSnapEnv.AddSnapAgent(m_pSnapAgent)
        pSnapEnv.SnapTolerance = 100
        pSnapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels

        ' If not currently being edited

        If pEditor.EditState = esriEditState.esriStateNotEditing Then
            ' Start an edit session.

            ' Start editing the line layer.
            Dim pDataset As IDataset
            pDataset = m_pExt.RoadLayer.FeatureClass
            pEditor.StartEditing(pDataset.Workspace)
            ' The flag is set only after StartEditing returns; an error jumps to the handler
            ' first, leaving it False so Deactivate does not stop a session this tool never began.
            m_bStartedEditor = True
        End If

        m_pSymbol = New SimpleMarkerSymbol
        ' The Not raster op inverts the pixels beneath the marker, so a second draw at the same
        ' place undoes the first.
        m_pSymbol.ROP2 = esriRasterOpCode.esriROPNot
        Dim pMarkerSym As IMarkerSymbol
        pMarkerSym = m_pSymbol
        Dim pRGB As IRgbColor
        pRGB = New RgbColor
        pRGB.RGB = RGB(0, 0, 0)
        pMarkerSym.Color = pRGB
        pMarkerSym.Size = 8

        Dim pDs As IDataset
        pDs = m_pFeatClass
        m_pWksEdit = pDs.Workspace
        ' When the editor already holds this workspace in a session, IsBeingEdited is True and
        ' nothing more is started here.
        If Not (m_pWksEdit.IsBeingEdited) Then
            m_pWksEdit.StartEditing(True)
            m_bStartedEdit = True
        End If
        ' Bound to the screen display so Invalidate repaints the collected feature areas there.
        m_pRefresh = New InvalidArea

        m_pRefresh.Display = m_pDisplay
        Exit Sub
eh:
        ' A setup failure shows the COM error number; fields assigned before the failure keep
        ' their new values.
        MsgBox("error in create flip cmd: " + Str(Err.Number))
    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook

        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "clsExt_NET.clsExt"
        ' The extension is found by its ProgID; Nothing here keeps Enabled False.
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)
    End Sub

    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        ' Drawing the last marker again inverts it away; this must come before m_pDisplay and
        ' m_pSymbol are cleared, since DrawSymbol needs both.
        DrawSymbol(m_pNewPoint)
        m_pNewPoint = Nothing
        m_pDisplay = Nothing
        m_pSymbol = Nothing


        'stop the editing started in OnClick and save the changes
        If m_bStartedEdit Then
            m_pWksEdit.StopEditing(True)
        End If
        m_pWksEdit = Nothing
        m_bStartedEdit = False

        m_pRefresh = Nothing

        ' The editor session is stopped after the workspace session, saving edits, and only if
        ' OnClick started it; a session already open before OnClick stays open.
        If m_bStartedEditor Then pEditor.StopEditing(True)
        m_bStartedEditor = False
        pEditor = Nothing

        ' Returning True lets ArcMap switch to another tool.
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
        Dim pNewFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pOldFeature As ESRI.ArcGIS.Geodatabase.IFeature
        Dim pPolyline As ESRI.ArcGIS.Geometry.IPolyline
        Dim pHalves(2) As ESRI.ArcGIS.Geometry.IPolyline
        Dim bEditOp As Boolean
        On Error GoTo eh

        ' No point is known until the mouse has moved since activation or the last refresh, so a
        ' click before that does nothing.
        If Not m_pNewPoint Is Nothing Then

            ' Util.FindFeatureXPoint searches the road feature class at the snapped point; when it
            ' finds nothing, no edit operation is opened.
            pOldFeature = Util.FindFeatureXPoint(m_pFeatClass, m_pNewPoint)


            If Not pOldFeature Is Nothing Then
                ' Everything up to StopEditOperation forms one undoable step, so one undo reverts
                ' the stores of both features together.
                m_pWksEdit.StartEditOperation()
                bEditOp = True
                pPolyline = pOldFeature.Shape
                ' Util.CutPolylineAtPoint fills pHalves; only its first two slots are read.
                Call Util.CutPolylineAtPoint(pPolyline, m_pNewPoint, pHalves)
                ' Both halves must exist; otherwise the operation is closed with nothing changed.
                If Not (pHalves(0) Is Nothing) And Not (pHalves(1) Is Nothing) Then

                    pNewFeature = m_pFeatClass.CreateFeature
                    ' Attributes are copied before the shapes change; the old feature keeps its
                    ' identity with the first half, and the new feature takes the second half.
                    Util.CopyAllAtributes(pOldFeature, pNewFeature)
                    pOldFeature.Shape = pHalves(0)
                    pNewFeature.Shape = pHalves(1)
                    pOldFeature.Store()
                    pNewFeature.Store()
                    ' Both extents are queued so the Invalidate below repaints the old and new
                    ' line pieces.
                    m_pRefresh.Add(pOldFeature) ' add the feature to invalid area 
                    m_pRefresh.Add(pNewFeature)
                End If
                m_pWksEdit.StopEditOperation()
                bEditOp = False
                m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches) ' and refresh it 
            End If
        End If

        Exit Sub
eh:
        ' An operation the error left open is stopped and undone, so the next split can start one.
        If bEditOp Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        MsgBox("error in split: " + Str(Err.Number))
    End Sub

    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove

        ' The previous point is drawn again to invert its marker away; then the new pixel position
        ' becomes map coordinates and is drawn, and DrawSymbol may move it onto a vertex.
        DrawSymbol(m_pNewPoint)
        m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)
        DrawSymbol(m_pNewPoint)

    End Sub

    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp

    End Sub

    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh

        ' A refresh repaints the screen and so removes the marker; dropping the point keeps the
        ' next mouse move from inverting a marker that is no longer there.
        m_pNewPoint = Nothing
        Exit Sub
    End Sub
    ''' <summary>
    ''' Snaps pPoint and draws the marker there; because the snap moves the point object itself and
    ''' the symbol inverts pixels, two calls with the same point draw and then erase the marker. On
    ''' error, Erl names the numbered step that failed.
    ''' </summary>
    Public Sub DrawSymbol(ByRef pPoint As Object)
        On Error GoTo eh


        ' A missing point draws nothing; with no screen cache the marker goes straight to the
        ' window and is not kept in any cache.
        If Not pPoint Is Nothing Then
1:          m_pDisplay.StartDrawing(m_pDisplay.hDC, ESRI.ArcGIS.Display.esriScreenCache.esriNoScreenCache)
2:          m_pSymbol.SetupDC(m_pDisplay.hDC, m_pDisplay.DisplayTransformation)
3:          m_pSnapAgent.Snap(Nothing, pPoint, 100)
4:          m_pSymbol.Draw(pPoint)
5:          m_pSymbol.ResetDC()
6:          m_pDisplay.FinishDrawing()
        End If
        Exit Sub
eh:
        MsgBox("error in draw symbol " + ErrorHandling.GetErrorLineNumberString(Erl) + " " + Str(Err.Number))
    End Sub

End Class
