' Provides an ArcMap tool that joins two road segments of the extension's road layer into one
' feature. OnCreate finds the extension, and OnClick prepares the screen display, an XOR marker,
' endpoint snapping, an editor session and a workspace edit session, recording which sessions it
' opened itself. Moving the mouse draws the marker snapped to road ends. A left press gathers the
' features at that point and highlights a pair, other buttons step to further pairs, and a left
' release merges the pair e1, e2 in one edit operation. Deactivate erases the marker, clears the
' selection and stops only the sessions OnClick opened.
Option Strict Off
Option Explicit On

Imports System.Math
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

'*********************************************************************************
' Class/Command Object Merge
'
' Purpose:  This class/Command conrtols the merging of two seperate segments
'
'***********************************************************************************
<ProgId("clsMerge_NET.clsMerge")> Public Class clsMerge
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

    Private m_pApp As IApplication
    Private m_pBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' GDI handle from GetHbitmap, made on the first Bitmap request and reused afterwards so
    ''' repeated requests do not create new handles.
    ''' </summary>
    Private m_hBitmap As Integer
    Private m_pMouseCur As System.Drawing.Icon
    Private m_pExt As clsExt

    Private m_pFeatClass As IFeatureClass
    Private m_pWksEdit As IWorkspaceEdit
    Private m_pRefresh As IInvalidArea
    ''' <summary>
    ''' Features found at the cursor on the last left press; e1 and e2 index the pair that is
    ''' highlighted and merged.
    ''' </summary>
    Private m_pFeatures() As IFeature
    Private m_pFeatSel As IFeatureSelection
    ''' <summary>
    ''' e1 and e2 are 0 after every left release; a merge needs them to differ, and
    ''' SelectTwoFeatures keeps e1 below e2.
    ''' </summary>
    Private e1 As Int16
    Private e2 As Int16

    Private m_pDisplay As IDisplay
    Private m_pSymbol As ISymbol
    ''' <summary>
    ''' Cursor point in map coordinates, snapped by DrawSymbol; Nothing until the mouse moves over
    ''' the map and again after Refresh, and left presses do nothing while it is Nothing.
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
        m_pBitmap = VB6.LoadResPicture("Merge", VB6.LoadResConstants.ResBitmap)
        m_pMouseCur = VB6.LoadResPicture("EditLine", VB6.LoadResConstants.ResCursor)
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
            Caption = "Merge"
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
            Message = "Merge Two Road Segments"
        End Get
    End Property
    Private ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Name = "Merge"
        End Get
    End Property
    Private ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Tooltip = "Merge Two Road Segments"
        End Get
    End Property
    ' Command Button Clicked

    Private Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo ErrorHandler

        Dim pMxd As IMxDocument
        pMxd = m_pApp.Document
        m_pDisplay = pMxd.ActiveView.ScreenDisplay
        m_pFeatClass = m_pExt.RoadLayer.FeatureClass

        ' Snapping to endpoints of the road class pulls the marker and the press point onto
        ' segment ends, where two segments meet.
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

        ' Clearing first leaves the endpoint agent as the editor's only snap agent, so agents set
        ' up elsewhere do not move the point.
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

        m_pFeatSel = m_pExt.RoadLayer
        ' Collects the features touched by selection and merge so the redraw is limited to them.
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
        m_pFeatSel.Clear()
        If m_bStartedEdit Then
            m_pWksEdit.StopEditing(True)
        End If
        m_pWksEdit = Nothing
        m_bStartedEdit = False
        m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
        m_pFeatSel = Nothing
        m_pRefresh = Nothing
        ' The editor session is saved and stopped only when this tool started it, leaving a
        ' session the user opened running.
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
        If Button = VB6.MouseButtonConstants.LeftButton Then
            If Not (m_pNewPoint Is Nothing) Then ' is mouse in a map view
                ' The features at the snapped point replace the previous set; a pair is
                ' highlighted only when at least two come back and the first slot is filled.
                m_pFeatures = FindAllFeaturesXPoint(m_pFeatClass, m_pNewPoint)
                m_pFeatSel.Clear()
                If Not m_pFeatures(0) Is Nothing Then
                    If UBound(m_pFeatures) > 0 Then
                        Call SelectTwoFeatures()
                    End If
                End If
            End If
        Else
            ' Other buttons step to the next pair among the features of the last left press, but
            ' only with at least three, since two give just one pair.
            If UBound(m_pFeatures) > 1 Then
                Call SelectTwoFeatures()
            End If
        End If
        Exit Sub
ErrorHandler:
        MsgBox(Err.Number)

    End Sub
    ' Mouse Move
    Private Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove
        If Button = 0 Then ' no mouse button presed
            ' DrawSymbol takes the point ByRef and snaps it, so m_pNewPoint ends at the snapped
            ' endpoint that the next press uses; the first call erases the marker at its old spot.
            DrawSymbol(m_pNewPoint)

            m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)

            DrawSymbol(m_pNewPoint)
        End If

    End Sub
    ' Mouse Up
    Private Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp
        On Error GoTo ErrorHandler
        Dim bEditOp As Boolean
        If Button = VB6.MouseButtonConstants.LeftButton Then
            ' Needs two distinct indices with both features still present; after a reset both are
            ' 0, so a release with no pair highlighted changes nothing.
            If e1 <> e2 AndAlso Not (m_pFeatures(e1) Is Nothing) AndAlso _
                Not (m_pFeatures(e2) Is Nothing) Then
                ' Store of the merged shape and Delete of the second feature sit in one edit
                ' operation, so one undo restores both segments.
                m_pWksEdit.StartEditOperation()
                bEditOp = True

                Dim pRoad1, pRoad2 As IPolyline
                pRoad1 = m_pFeatures(e1).Shape
                pRoad2 = m_pFeatures(e2).Shape
                ' The first feature keeps its attributes and receives the geometry from
                ' MergePolylines; the second is deleted and its slot cleared so it cannot be
                ' paired again.
                m_pFeatures(e1).Shape = MergePolylines(pRoad1, pRoad2)
                m_pFeatures(e1).Store()
                m_pFeatures(e2).Delete()
                m_pFeatures(e2) = Nothing

                m_pRefresh.Add(m_pFeatures(e1))
                m_pWksEdit.StopEditOperation()
                bEditOp = False
                m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

            End If
            ' Resetting after every left release makes the next left press start from the pair 0
            ' and 1.
            e1 = 0
            e2 = 0
        End If
        Exit Sub
ErrorHandler:
        ' An operation the error left open is stopped and undone, so the next merge can start one.
        If bEditOp Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        MsgBox(Err.Number)
    End Sub
    ' Refresh
    Private Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh
        ' A view redraw wipes the XOR marker, so the point is dropped; erasing it on the next move
        ' would instead leave a stray marker.
        m_pNewPoint = Nothing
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
    ''' <summary>
    ''' Draws the marker straight onto the screen, bypassing the display caches; Snap moves pPoint
    ''' in place to a road endpoint within a tolerance of 100, which the ByRef parameter passes back
    ''' to the caller.
    ''' </summary>
    Sub DrawSymbol(ByRef pPoint As Object)
        On Error GoTo ErrorHandler
        If Not (pPoint Is Nothing) Then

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
    ''' Advances e2 and, past the upper bound, moves e1 on and sets e2 just after it. With features
    ''' 0 to 2 and both indices at 0, successive calls give pairs (0,1), (0,2), (1,2), then wrap to
    ''' (0,1).
    ''' </summary>
    Private Sub SelectTwoFeatures()
        On Error GoTo ErrorHandler
        Dim l As Int16
        Dim u As Int16
        u = UBound(m_pFeatures)
        l = LBound(m_pFeatures)
        e2 = e2 + 1
        If e2 > u Then
            e1 = e1 + 1
            ' No pair can start at the last index, or past it when this press found fewer features
            ' than the last, so e1 wraps to the lower bound.
            If e1 >= u Then
                e1 = l
            End If
            e2 = e1 + 1
        End If
        Debug.WriteLine(u & " " & l & "  " & e1 & " " & e2)
        ' The selection and the redraw area then hold only the chosen pair.
        m_pFeatSel.Clear()
        m_pFeatSel.Add(m_pFeatures(e1))
        m_pFeatSel.Add(m_pFeatures(e2))
        m_pRefresh.Add(m_pFeatures(e1))
        m_pRefresh.Add(m_pFeatures(e2))
        m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

        Exit Sub
ErrorHandler:
        MsgBox(Err.Number)
    End Sub
#End Region

End Class
