' An ArcMap tool for setting the grade of one road segment by hand. OnCreate finds the extension.
' OnClick gathers the road layer's feature class, its selection and its workspace, looks up the
' grade field, opens the grade form, and opens an edit session if none is open. A left click picks
' a segment and shows its grade in the form. Any other button writes the form's value back to that
' segment. Deactivate and the extension's IsStopping event close the form, and they stop and save
' the session only when OnClick opened it.
Option Explicit On

Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

<ProgId("clsSegGrade_NET.clsSegGrade")> Public Class clsSegGrade
    Implements ESRI.ArcGIS.SystemUI.ICommand
    Implements ESRI.ArcGIS.SystemUI.ITool

    'Local Variables'
    Private WithEvents m_pExt As clsExt
    Private m_pApp As IApplication
    Private m_pBitmap As System.Drawing.Bitmap
    ''' <summary>
    ''' The bitmap handle is made on the first Bitmap read and reused after that. Zero means it has
    ''' not been made yet.
    ''' </summary>
    Private m_hBitmap As Integer
    Private m_pFeatClass As IFeatureClass
    Private m_pWksEdit As IWorkspaceEdit
    Private m_pRefresh As ESRI.ArcGIS.Geodatabase.IInvalidArea
    ''' <summary>
    ''' Stays -1 until OnClick looks up the grade field. FindField also returns -1 when no field has
    ''' that name.
    ''' </summary>
    Private m_lGradeIndex As Integer
    Private m_pNewPoint As IPoint
    Private m_pDisplay As IDisplay
    Private m_frmGF As frmGradeField
    Private m_pFeatSel As IFeatureSelection
    ''' <summary>
    ''' Set by a left click and read by the next click with another button. Saving leaves it set, so
    ''' the same segment can be stored again once a new value is typed.
    ''' </summary>
    Private m_pFeature As IFeature
    ''' <summary>
    ''' True only when OnClick opened the edit session. This keeps cleanup from closing a session
    ''' that was already open before this tool.
    ''' </summary>
    Private m_bStartedEdit As Boolean

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> Public Shared Sub Reg(ByVal regKey As String)
        ' Required for ArcGIS Component Category Registrar support
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> Public Shared Sub Unreg(ByVal regKey As String)
        ' Required for ArcGIS Component Category Registrar support
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region


    ''' <summary>
    ''' Runs from the constructor, so the icon is loaded and the grade index is marked unset before
    ''' any ICommand member is called.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        m_pBitmap = VB6.LoadResPicture("Grade", VB6.LoadResConstants.ResBitmap)
        m_lGradeIndex = -1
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
    ''' When no bitmap loaded, nothing is assigned and the property returns 0.
    ''' </summary>
    ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            If Not m_pBitmap Is Nothing Then
                If m_hBitmap = 0 Then m_hBitmap = m_pBitmap.GetHbitmap().ToInt32()
                ICommand_Bitmap = m_hBitmap
            End If
        End Get
    End Property

    ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "SegmentGrade"
        End Get
    End Property

    ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            'Returns the Category that this command belongs to
            ICommand_Category = "Road Sediment Analyst"
        End Get
    End Property

    ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            'Returns true if checked'
        End Get
    End Property

    ''' <summary>
    ''' True only when the extension was found, is started and set up, and has no topology. Every
    ''' other case returns False.
    ''' </summary>
    ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            'Returns true if enabled'
            If Not m_pExt Is Nothing Then
                If m_pExt.IsStarted And m_pExt.IsSetUp And Not m_pExt.HasTopology Then
                    ICommand_Enabled = True
                Else
                    ICommand_Enabled = False
                End If
            Else
                ICommand_Enabled = False
            End If

        End Get
    End Property

    ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            'Returns the help context id'
        End Get
    End Property

    ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            'Returns the path to the help file
        End Get
    End Property
    ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            'Returns the status bar message
            ICommand_Message = "Adjust Road Grade"
        End Get
    End Property

    ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            'Returns the unique command name
            ICommand_Name = "Grade"
        End Get
    End Property

    ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip

        Get
            'Returns the tooltip text ()
            ICommand_Tooltip = "Manualy Adjust A Road Segment's Grade "
        End Get
    End Property

    ReadOnly Property ITool_Cursor() As Integer Implements ESRI.ArcGIS.SystemUI.ITool.Cursor
        Get

        End Get
    End Property

    ''' <summary>
    ''' Must follow OnCreate, because it reads m_pApp and m_pExt. If an error occurs part way, a
    ''' message shows its number, and the fields set before the error keep their values.
    ''' </summary>
    Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo Sub_Err
        Dim pDoc As IMxDocument
        pDoc = m_pApp.Document

        m_pDisplay = pDoc.ActiveView.ScreenDisplay

        m_pFeatClass = m_pExt.RoadLayer.FeatureClass
        m_pFeatSel = m_pExt.RoadLayer

        Dim pDataset As IDataset
        pDataset = m_pFeatClass

        m_pWksEdit = pDataset.Workspace
        ' Editing starts only if no session is open. Deactivate stops and saves only a session
        ' started here.
        If m_pWksEdit.IsBeingEdited = False Then
            m_pWksEdit.StartEditing(True)
            m_bStartedEdit = True
        End If

        ' The index is fixed here for the rest of the session. Both the pick and the save read and
        ' write this field position.
        m_lGradeIndex = m_pFeatClass.FindField(m_pExt.GradeName)

        m_frmGF = New frmGradeField
        m_frmGF.Show()

        ' Bound to the screen display. OnMouseDown adds the picked feature to it and invalidates
        ' it so the selection is redrawn.
        m_pRefresh = New InvalidArea
        m_pRefresh.Display = m_pDisplay
        Exit Sub
Sub_Err:
        MsgBox("error in create SegGrade cmd: " & Err.Number)
    End Sub

    ''' <summary>
    ''' ArcMap passes the application as the hook. The extension is then found by its ProgID string.
    ''' </summary>
    Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        'Retrieves the pointer to the Application Object'
        m_pApp = hook
        Dim pID As New ESRI.ArcGIS.esriSystem.UID
        pID.Value = "clsExt_NET.clsExt"
        m_pExt = m_pApp.FindExtensionByCLSID(pID)
    End Sub

    ''' <summary>
    ''' References are released first. The session is then saved only if this tool opened it, and
    ''' the form is closed. Returning True lets the tool deactivate.
    ''' </summary>
    Function ITool_Deactivate() As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.Deactivate
        m_pNewPoint = Nothing
        m_pDisplay = Nothing
        m_pFeature = Nothing
        m_pFeatSel = Nothing
        m_pFeatClass = Nothing
        ' The empty first branch avoids calling IsBeingEdited when OnClick never set the
        ' workspace.
        If m_pWksEdit Is Nothing Then
        ElseIf m_bStartedEdit And m_pWksEdit.IsBeingEdited Then
            m_pWksEdit.StopEditing(True)
        End If
        m_pWksEdit = Nothing
        m_bStartedEdit = False

        If Not m_frmGF Is Nothing Then
            m_frmGF.Hide()
            m_frmGF.Close()
            m_frmGF = Nothing
        End If

        ITool_Deactivate = True
    End Function

    ''' <summary>
    ''' Returning True marks the right click as handled by the tool.
    ''' </summary>
    Function ITool_OnContextMenu(ByVal X As Integer, ByVal Y As Integer) As Boolean Implements ESRI.ArcGIS.SystemUI.ITool.OnContextMenu
        ITool_OnContextMenu = True
    End Function

    Sub ITool_OnDblClick() Implements ESRI.ArcGIS.SystemUI.ITool.OnDblClick

    End Sub

    Sub ITool_OnKeyDown(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyDown

    End Sub

    Sub ITool_OnKeyUp(ByVal keyCode As Integer, ByVal Shift As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnKeyUp

    End Sub

    ''' <summary>
    ''' A left click picks a segment. Any other button stores the form's grade on the segment picked
    ''' last, inside one edit operation.
    ''' </summary>
    Sub ITool_OnMouseDown(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseDown
        'Select a road based on point selected for updating the road grade
        On Error GoTo Sub_Err
        Dim bEditOp As Boolean
        If Button <> VB6.MouseButtonConstants.LeftButton Then
            If Not m_pFeature Is Nothing Then
                ' After a save the form's value is set to an empty string, which is not numeric.
                ' So a second save click does nothing until a new number is typed.
                If IsNumeric(m_frmGF.GradeValue) Then
                    m_pWksEdit.StartEditOperation()
                    bEditOp = True
                    ' CShort raises an error for text outside the Short range, for example 40000.
                    ' That error goes to the handler, which drops the operation and shows its number.
                    m_pFeature.Value(m_lGradeIndex) = CShort(m_frmGF.GradeValue)
                    m_pFeature.Store()
                    m_pWksEdit.StopEditOperation()
                    bEditOp = False
                    ' The selection is cleared and the screen is redrawn so the stored segment no
                    ' longer shows as picked.
                    m_pFeatSel.Clear()
                    m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
                    m_frmGF.GradeValue = ""
                End If
            End If
        Else
            ' The click is changed from screen pixels to map coordinates before the search.
            m_pNewPoint = m_pDisplay.DisplayTransformation.ToMapPoint(X, Y)
            ' When nothing is found, m_pFeature becomes Nothing. A later save click then does
            ' nothing until another segment is picked.
            m_pFeature = FindFeatureNearPoint(m_pFeatClass, m_pNewPoint, 10)
            If m_pFeature Is Nothing Then
                Exit Sub
            Else : Dim iGrade As Short = m_pFeature.Value(m_lGradeIndex)
                m_pFeatSel.Clear()
                m_pFeatSel.Add(m_pFeature)
                m_pRefresh.Add(m_pFeature)
                m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)

                ' The Short is put into the form's text, for example 7 becomes "7", so the user
                ' can edit it before saving.
                m_frmGF.GradeValue = iGrade
                m_frmGF.Activate()
            End If
        End If


        Exit Sub
Sub_Err:
        ' An operation the error left open is stopped and undone, so the next save can start one.
        If bEditOp Then
            m_pWksEdit.StopEditOperation()
            m_pWksEdit.UndoEditOperation()
        End If
        MsgBox("error " & Err.Number)
    End Sub

    Sub ITool_OnMouseMove(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseMove

    End Sub

    Sub ITool_OnMouseUp(ByVal Button As Integer, ByVal Shift As Integer, ByVal X As Integer, ByVal Y As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.OnMouseUp

    End Sub

    Sub ITool_Refresh(ByVal hDC As Integer) Implements ESRI.ArcGIS.SystemUI.ITool.Refresh

    End Sub

    ''' <summary>
    ''' Runs when the extension stops. It closes the form and, as Deactivate does, stops and saves
    ''' only a session this tool opened.
    ''' </summary>
    Private Sub m_pExt_IsStopping() Handles m_pExt.IsStopping
        If Not m_frmGF Is Nothing Then
            m_frmGF.Hide()
            m_frmGF.Close()
            m_frmGF = Nothing
        End If
        If Not m_pWksEdit Is Nothing Then
            If m_pWksEdit.IsBeingEdited And m_bStartedEdit Then
                m_pWksEdit.StopEditing(True)
            End If
        End If

    End Sub
End Class
