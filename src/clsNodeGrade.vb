' Provides an ArcMap tool that raises or lowers the grade value of road features meeting at a
' node. OnClick prepares the XOR marker with endpoint snapping, the editor and workspace edit
' sessions, and the index of the grade field the extension names. Moving the mouse draws the
' marker snapped to road ends; a left press adds 1 and any other button subtracts 1 from the grade
' of each feature found at that point, inside one edit operation. Deactivate erases the marker and
' stops only the sessions OnClick started.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Utility
Imports ESRI.ArcGIS.Utility.CATIDs
Imports ESRI.ArcGIS.Editor


'**************************************************************************************
' cls NodeGrade
'
' Purpose: This class/Command controls the adjusting of grade at nodes
'
'**************************************************************************************
<ProgId("clsNodeGrade_NET.clsNodeGrade")> Public Class clsNodeGrade
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

    Private m_pApp As IApplication
    Private m_pBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' GDI handle from GetHbitmap, made on the first Bitmap request and reused so repeated requests
    ''' do not create new handles.
    ''' </summary>
    Private m_hBitmap As Integer
    Private m_pMouseCur As System.Drawing.Icon
    Private m_pExt As clsExt
    Private m_pFeatClass As IFeatureClass
    Private m_pWksEdit As IWorkspaceEdit
    Private m_pRefresh As IInvalidArea
    Private m_pFeatures() As IFeature
    ''' <summary>
    ''' -1 until OnClick finds the grade field; FindField also gives -1 for a missing field, and
    ''' AdjustGrade then changes nothing.
    ''' </summary>
    Private m_lGradeIndex As Integer
    ''' <summary>
    ''' False after a view redraw has wiped the XOR marker, so the next erase is skipped rather than
    ''' drawing a stray marker; each move sets it back before drawing.
    ''' </summary>
    Private m_bDraw As Boolean
    Private m_pDisplay As IDisplay
    Private m_pSymbol As ISymbol
    ''' <summary>
    ''' Cursor point in map coordinates, snapped by DrawSymbol; presses do nothing while it is
    ''' Nothing.
    ''' </summary>
    Private m_pNewPoint As IPoint
    Private m_pSnapAgent As IFeatureSnapAgent
    Private pEditor As IEditor
    ' Set when OnClick starts the editor's or the workspace's session; Deactivate stops only those.
    Private m_bStartedEditor As Boolean
    Private m_bStartedEdit As Boolean

    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    Private Sub Class_Initialize_Renamed()
        m_pBitmap = VB6.LoadResPicture("NodeGrade", VB6.LoadResConstants.ResBitmap)
        m_pMouseCur = VB6.LoadResPicture("Edit", VB6.LoadResConstants.ResCursor)
        m_lGradeIndex = -1
        m_bDraw = True
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        m_pBitmap = Nothing
        m_pMouseCur = Nothing
        m_pExt = Nothing
        m_pApp = Nothing
    End Sub

    ''' <summary>
    ''' Only drops references; stopping edit sessions is left to Deactivate.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub

#Region "Command Overrides"
    Private ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            If Not m_pBitmap Is Nothing Then
                If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
                Bitmap = m_hBitmap
            End If
        End Get
    End Property
    Private ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Caption = "NodeGrade"
        End Get
    End Property
    Private ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            Category = "Road Sediment Analyst"
        End Get
    End Property
    Private ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property
    Private ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get

            If Not m_pExt Is Nothing Then
                ' The tool is available only once the extension is started and set up and the road
                ' data has no topology; if OnCreate did not find the extension it stays disabled.
                If m_pExt.IsStarted = True And m_pExt.IsSetUp = True And m_pExt.HasTopology = False Then
                    Enabled = True
                Else
                    Enabled = False
                End If
            Else
                Enabled = False
            End If

        End Get
    End Property
    Private ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property
    Private ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property
    Private ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Message = "Adjust Road Grade"
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "NodeGrade"
        End Get
    End Property
    Private ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Tooltip = "Manualy Adjust Road Grade At Nodes"
        End Get
    End Property
    ' Command Button Clicked

    Private Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo ErrorHandler

        Dim pMxd As IMxDocument
        pMxd = m_pApp.Document
        m_pDisplay = pMxd.ActiveView.ScreenDisplay
        m_pFeatClass = m_pExt.RoadLayer.FeatureClass

        ' Snapping to endpoints of the road class puts the marker and the press point on segment
        ' ends, where grades are adjusted.
        m_pSnapAgent = New FeatureSnap
        With m_pSnapAgent
            .FeatureClass = m_pFeatClass
            .HitType = esriGeometryHitPartType.esriGeometryPartEndpoint
        End With

        'define editor extension
        Dim snapenv As ISnapEnvironment
        Dim editorUID As UID
        editorUID = New UID
        editorUID.Value = "esriEditor.editor"
        pEditor = m_pApp.FindExtensionByCLSID(editorUID)
        snapenv = pEditor

        ' Clearing first leaves the endpoint agent as the editor's only snap agent.
        snapenv.ClearSnapAgents()
        snapenv.AddSnapAgent(m_pSnapAgent)
        snapenv.SnapTolerance = 100
        snapenv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels

        ' A session already running is reused and left open; only a session started here sets
        ' m_bStartedEditor.
        If pEditor.EditState = esriEditState.esriStateEditing Then
            'currently editing
        ElseIf pEditor.EditState = esriEditState.esriStateNotEditing Then
            'currently not editing
            Dim pDataset As IDataset
            pDataset = m_pExt.RoadLayer.FeatureClass
            pEditor.StartEditing(pDataset.Workspace)
            m_bStartedEditor = True
        End If
        m_pSymbol = New SimpleMarkerSymbol
        ' With the NotXOr pen, drawing the same marker twice at one point restores the screen,
        ' which is how the old marker is erased.
        m_pSymbol.ROP2 = esriRasterOpCode.esriROPNotXOrPen
        Dim pMkrSymbol As IMarkerSymbol
        pMkrSymbol = m_pSymbol

        Dim pColor As IColor
        pColor = New RgbColor
        pColor.RGB = RGB(0, 0, 0)
        pMkrSymbol.Color = pColor
        pMkrSymbol.Size = 8

        Dim pDS As IDataset
        pDS = m_pFeatClass
        m_pWksEdit = pDS.Workspace
        ' A workspace session with undo enabled is opened only when none is running, so Deactivate
        ' will not close the user's own session.
        If m_pWksEdit.IsBeingEdited = False Then
            m_pWksEdit.StartEditing(True)
            m_bStartedEdit = True
        End If

        ' Looked up on each click, so a change to the extension's grade field name takes effect
        ' the next time the tool is chosen.
        m_lGradeIndex = m_pFeatClass.FindField(m_pExt.GradeName)

        m_pRefresh = New InvalidArea
        m_pRefresh.Display = m_pDisplay
        Exit Sub
ErrorHandler:
        MsgBox("error in create flip cmd: " & Err.Number)
    End Sub
    ' Hook is ArcMap application object
    Private Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        Dim pUID As UID
        pUID = New UID
        pUID.Value = "clsExt_NET.clsExt"
        ' If the extension is not found, m_pExt stays Nothing and Enabled returns False.
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)
    End Sub
#End Region

#Region "ITool Overrides"
    ' Tool Deactivated
    Private Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        ' Drawing at the same point again erases the marker through the XOR pen before the point
        ' is dropped.
        DrawSymbol(m_pNewPoint)
        m_pNewPoint = Nothing
        m_pDisplay = Nothing
        m_pSymbol = Nothing
        If m_bStartedEdit Then
            m_pWksEdit.StopEditing(True)
        End If
        m_pWksEdit = Nothing
        m_bStartedEdit = False

        ' The editor session is saved and stopped only when this tool started it.
        If m_bStartedEditor Then pEditor.StopEditing(True)
        m_bStartedEditor = False

        pEditor = Nothing

        ITool_Deactivate = True
    End Function
    ' Context Menu
    Private Function ITool_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
        ITool_OnContextMenu = True
    End Function
    ' Double Click
    Private Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick

    End Sub
    ' Key Down
    Private Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown

    End Sub
    ' Key Up
    Private Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp

    End Sub
    ' Mouse Down
    Private Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        On Error GoTo ErrorHandler
        Dim bEditOp As Boolean
        If Not (m_pNewPoint Is Nothing) Then ' is mouse in a map view
            ' All features at the snapped node are adjusted together, so every segment meeting
            ' there receives the same change.
            m_pFeatures = FindAllFeaturesXPoint(m_pFeatClass, m_pNewPoint)

            'start an edit operation
            m_pWksEdit.StartEditOperation()
            bEditOp = True
            ' Left button raises the grade by 1; right or middle lowers it by 1.
            If Button = VB6.MouseButtonConstants.LeftButton Then
                AdjustGrade(1)
            Else
                AdjustGrade(-1)
            End If
            m_pWksEdit.StopEditOperation()
        End If
        Exit Sub
ErrorHandler:
        ' An operation the error left open is stopped and undone, so the next click can start one.
        If bEditOp Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        MsgBox("error in adjust grade: " & Err.Number)
    End Sub
    ' Mouse Move
    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        If Button = 0 Then ' no mouse button presed
            ' DrawSymbol takes the point ByRef and snaps it, so m_pNewPoint ends at the snapped
            ' endpoint that the next press uses; the first call erases the old marker.
            DrawSymbol(m_pNewPoint)
            'create a new point
            m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)
            m_bDraw = True
            DrawSymbol(m_pNewPoint)
        End If
    End Sub
    ' Mouse Up
    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
    End Sub
    ' Refresh
    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        ' The redraw has already wiped the marker, so the erase on the next move must be skipped.
        m_bDraw = False
    End Sub
    ' return bitmap cursor resource id
    Private ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get
            If Not m_pMouseCur Is Nothing Then
                ITool_Cursor = m_pMouseCur.Handle.ToInt32()
            End If
        End Get
    End Property
#End Region

#Region "User Code"
    Sub DrawSymbol(ByRef pPoint As Object)
        On Error GoTo ErrorHandler
        ' Snap moves pPoint in place to a road endpoint within a tolerance of 100, and the ByRef
        ' parameter passes that back to the caller; drawing bypasses the display caches.
        If Not (pPoint Is Nothing) And (m_bDraw = True) Then
            m_pDisplay.StartDrawing(m_pDisplay.hDC, esriScreenCache.esriNoScreenCache)
            m_pSymbol.SetupDC(m_pDisplay.hDC, m_pDisplay.DisplayTransformation)
            m_pSnapAgent.Snap(Nothing, pPoint, 100)
            m_pSymbol.Draw(pPoint)
            m_pSymbol.ResetDC()
            m_pDisplay.FinishDrawing()
        End If
        Exit Sub
ErrorHandler:
        MsgBox("error in draw symbol " & Err.Number)
    End Sub
    ''' <summary>
    ''' Each found feature gets iStep added to its grade and is stored, and its extent joins the
    ''' redraw area. Example: features with grades 5 and 7 at a node become 6 and 8 after a left
    ''' press, or 4 and 6 after a right press.
    ''' </summary>
    Private Sub AdjustGrade(ByRef iStep As Short)
        If m_lGradeIndex > -1 Then
            For i As Int16 = 0 To UBound(m_pFeatures)
                ' Empty slots in the array are skipped.
                If Not m_pFeatures(i) Is Nothing Then
                    m_pFeatures(i).Value(m_lGradeIndex) += iStep
                    m_pFeatures(i).Store()
                    m_pRefresh.Add(m_pFeatures(i).Extent)
                End If
            Next
            m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
        End If

    End Sub
#End Region

End Class
