' Builds the ditch-flow network of a road system for an ArcMap command. When the command is
' clicked, it takes the road, stream and culvert layers from the clsExt extension and numbers
' every road. It then splits roads where streams cross them and where existing culverts lie on
' them, and gives road ends shared point ids. Those ids drive the parent and child links written
' by SetAllParents, the culverts SetCulverts places at roads marked with CHILD = -1, and the codes
' EvaluateCulvertCode writes on culverts. Edits run inside a workspace edit session that OnClick
' opens and SetNetworkTopology or a failure path closes. When a road drains into more than one
' downstream road, CheckDownStreamConnect hands the choice to frmChildDec, and the run resumes in
' m_pFrm_HasFinished.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Editor
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' Implements ICommand so ArcMap can host it as a button: the framework calls OnCreate once with
''' the application hook, calls OnClick on each press and polls Enabled to grey the button out.
''' </summary>
<ProgId("clsSetUpFlow_NET.clsSetUpFlow")> _
Public Class clsSetUpFlow
    Implements ESRI.ArcGIS.SystemUI.ICommand
    ''' <summary>
    ''' Declared WithEvents so m_pFrm_HasFinished runs when the form raises HasFinished;
    ''' CheckDownStreamConnect creates a new form each time it finds roads with several downstream
    ''' roads.
    ''' </summary>
    Private WithEvents m_pFrm As frmChildDec

    '------------------------------------------------------------------------------
    ' NAME: Reg
    '
    ' PURPOSE: To be called when the component is registered. This function will 
    ' call the ESRI function to add a registry key for the command category. 
    ' This is a reflex of ESRIs MXCommands object.
    '
    ' EXAMPLE CALL: Not typically called by users: Called by DLL registration function
    '------------------------------------------------------------------------------
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' Registers the class as an ArcMap command only: it is no snap agent. Unreg also removes it
        ' from the snap agent category.
        Call ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)

    End Sub

    '------------------------------------------------------------------------------
    ' NAME: Unreg
    '
    ' PURPOSE: To be called when the component is unregistered. This function will 
    ' call the ESRI function to remove a registry key for the command category. 
    ' This is a reflex of ESRIs MXCommands object.
    '
    ' EXAMPLE CALL: Not typically called by users: Called by DLL unregistration function
    '------------------------------------------------------------------------------
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        Call ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
        Call ESRI.ArcGIS.Utility.CATIDs.SnapAgents.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' Set by OnCreate from the hook; OnClick and every step below assume OnCreate has already run.
    ''' </summary>
    Private m_pApp As ESRI.ArcGIS.Framework.IApplication
    Private m_pDoc As IMxDocument
    ''' <summary>
    ''' Found by ProgID in OnCreate and Nothing when the extension is not loaded, which keeps the
    ''' command disabled; it supplies the three layers and the IsSetUp and HasTopology flags.
    ''' </summary>
    Private m_pExtension As clsExt
    Private m_pRoadLayer As IFeatureLayer
    Private m_pStreamLayer As IFeatureLayer
    Private m_pCulvertLayer As IFeatureLayer
    ''' <summary>
    ''' Workspace of the road layer, taken at the start of OnClick; every step edits through it, and
    ''' the session is left open while the form is shown so the handler can finish the work.
    ''' </summary>
    Private m_pWksEdit As IWorkspaceEdit
    ''' <summary>
    ''' Screen area bound to the active view's display in OnCreate; created road pieces and culverts
    ''' are added to it so Invalidate redraws them.
    ''' </summary>
    Private m_pRefresh As IInvalidArea

    ''' <summary>
    ''' Each item is itself a Collection of RSAIDs: position 1 holds a road, and positions 2 onward
    ''' hold the roads whose FROMPT equals that road's to-point id.
    ''' </summary>
    Private m_colUserDec As Collection ' set of children records to be reviewed by the user
    ''' <summary>
    ''' Road field positions from Util.GetFieldIndexes. The slots used are 0 RSAID, 3 from-point id,
    ''' 4 to-point id, 5 to 7 the three parent fields, 8 child and 9 culvert id; a position of -1
    ''' means the field is missing, which SetUniqueID checks.
    ''' </summary>
    Private m_lRoadFieldInd() As Integer
    ''' <summary>
    ''' Culvert field positions: 0 is the culvert RSAID, 1 is the code written by
    ''' SplitRoadsAtExistingCulverts and cleared by EvaluateCulvertCode, and 2 is the field
    ''' EvaluateCulvertCode sets to 1 for culverts on a stream.
    ''' </summary>
    Private m_lCulFieldInd() As Integer
    ''' <summary>
    ''' OIDs of culverts SplitRoadsAtExistingCulverts could not place, or the single value -1 when
    ''' all were placed; DisplayErrorReport reads it.
    ''' </summary>
    Private m_ErLog() As Integer

    Private Const c_ModuleFileName As String = "C:\CULSED\RoadSedimentAnalyst.NET\clsSetUpFlow.vb"


    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            On Error GoTo ErrorHandler
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Bitmap " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            On Error GoTo ErrorHandler
            ICommand_Caption = "Flow SetUp"
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Caption " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Groups the command under this category in ArcMap's customize dialog.
    ''' </summary>
    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            On Error GoTo ErrorHandler
            ICommand_Category = "Road Sediment Analyst"
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Category " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            On Error GoTo ErrorHandler
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Checked " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Enabled only when the extension reports IsSetUp and no network yet. OnClick clears
    ''' HasTopology at its start, and SetNetworkTopology sets it only on success, so a successful
    ''' run disables the command until the flag is reset elsewhere.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            On Error GoTo ErrorHandler
11:
12:
            If Not m_pExtension Is Nothing Then
13:
                If m_pExtension.IsSetUp = True And m_pExtension.HasTopology = False Then
14:
                    ICommand_Enabled = True
                Else
                    ICommand_Enabled = False
                End If
            Else
                ICommand_Enabled = False

            End If
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Enabled " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            On Error GoTo ErrorHandler
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_HelpContextID " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            On Error GoTo ErrorHandler
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_HelpFile " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            On Error GoTo ErrorHandler
            ICommand_Message = "Setup the Ditch Water Flow of a Road System"
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Message " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            On Error GoTo ErrorHandler
            ICommand_Name = "Flow_SetUp"
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Name " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            On Error GoTo ErrorHandler
            ICommand_Tooltip = "Run The Analysis For Placing Culvert Operations"
            Exit Property
ErrorHandler:
            ErrorHandling.HandleError(True, "ICommand_Tooltip " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Runs six setup steps in a fixed order, each later step reading fields or ids the earlier
    ''' ones wrote. After each step the result and the dialog's cancel state are checked, and a
    ''' False result or a cancel jumps to StepFailed. The topology itself is built here only when no
    ''' road has several downstream roads; otherwise it waits for the form.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo ErrorHandler
        Dim i As Long
        Dim pDS As IDataset
        Dim pProgressDialog As Framework.IProgressDialog2
        Dim pProgressDialogFactory As Framework.IProgressDialogFactory
        Dim pStepProgressor As IStepProgressor
        Dim pTrackCancel As ITrackCancel = New CancelTracker
        pProgressDialogFactory = New ProgressDialogFactory
        ' The CancelTracker passed here is what pTrackCancel.Continue polls, so pressing Cancel on
        ' this dialog stops the run at the next step check.
        pProgressDialog = pProgressDialogFactory.Create(pTrackCancel, 0)
        pProgressDialog.CancelEnabled = True
        pProgressDialog.Title = "Processing Set Up Flow"
        pProgressDialog.Animation = esriProgressAnimationTypes.esriProgressSpiral
        Dim CanContinue As Boolean = True

        ' set progress bar
        pStepProgressor = pProgressDialog
        pStepProgressor.MinRange = 0
        ' Six steps with one Step call each, matching the "Step i / 6" messages.
        pStepProgressor.MaxRange = 6
        pStepProgressor.StepValue = 1

1:
        ' Cleared first, so a run that stops part way leaves the extension reporting no built
        ' network.
        m_pExtension.HasTopology = False
2:
        m_pRoadLayer = m_pExtension.RoadLayer
3:
        m_pStreamLayer = m_pExtension.StreamLayer
4:
        m_pCulvertLayer = m_pExtension.CulvLayer
5:
6:
7:
8:
9:
        ' Edits for the whole run go through the workspace of the road layer.
        pDS = CType(m_pRoadLayer, IDataset)
10:
        Dim pWks As IWorkspace = pDS.Workspace
11:
        m_pWksEdit = CType(pWks, IWorkspaceEdit)
        i = 1
        pStepProgressor.Message = "Step " & i & " / 6 "
        If Not (CanContinue And pTrackCancel.Continue) Then GoTo StepFailed
        pStepProgressor.Step()

12:
        ' An open session is ended with its edits saved before CreateRSAFields runs, because
        ' fields cannot be added to a class while its workspace is being edited.
        If m_pWksEdit.IsBeingEdited = True Then
13:
            m_pWksEdit.StopEditing(True)
14:
        End If
15:
        ' CanContinue is False when the fields could not be created; the index arrays are still
        ' read, but the check after them then ends the run.
        CanContinue = Util.CreateRSAFields(m_pRoadLayer.FeatureClass, m_pCulvertLayer.FeatureClass)
16:
        ' Both index arrays must be filled before any later step, since all of them reach fields
        ' only through these positions.
        m_lRoadFieldInd = Util.GetFieldIndexes(m_pRoadLayer.FeatureClass, "road")
17:
        m_lCulFieldInd = Util.GetFieldIndexes(m_pCulvertLayer.FeatureClass, "culvert")

        i = 2
        pStepProgressor.Message = "Step " & i & " / 6 "
        If Not (CanContinue And pTrackCancel.Continue) Then GoTo StepFailed
        pStepProgressor.Step()

19:
        ' StartEditing(False) opens the session without undo and redo.
        If m_pWksEdit.IsBeingEdited = False Then
20:
            m_pWksEdit.StartEditing(False) 'editor session without transaction ON
21:
        End If
22:
        ' Renumbers every road's RSAID from 1, so later splits that number new pieces above the
        ' maximum start from a contiguous set.
        CanContinue = SetUniqueID()
        i = 3
        pStepProgressor.Message = "Step " & i & " / 6 "
        If Not (CanContinue And pTrackCancel.Continue) Then GoTo StepFailed
        pStepProgressor.Step()


24:
        If m_pWksEdit.IsBeingEdited = False Then m_pWksEdit.StartEditing(False) ' turn edit session ON WITHOUT TRANSACTION WORKING
25:
        ' Road pieces created here get RSAIDs above the current maximum, and the ends of pieces
        ' lying on streams get new point ids.
        CanContinue = SetStreamCross() 'calls SplitRoadAtPoint, SplitRoadWithStream, MakeFakeBreak
26:
        ' Redraws the split roads that SplitRoadWithStream added to m_pRefresh.
        m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
        i = 4
        pStepProgressor.Message = "Step " & i & " / 6 "
        If Not (CanContinue And pTrackCancel.Continue) Then GoTo StepFailed
        pStepProgressor.Step()
        ' The result is kept for the final report and is not folded into CanContinue, so culverts
        ' that could not be placed never stop the run.
        m_ErLog = SplitRoadsAtExistingCulverts()
        i = 5
        pStepProgressor.Message = "Step " & i & " / 6 "
        If Not (CanContinue And pTrackCancel.Continue) Then GoTo StepFailed
        pStepProgressor.Step()
        ' Runs after both splitting steps so the ends they numbered keep their ids; only ends
        ' still at 0 are numbered here.
        CanContinue = SetEndPointsId()
        i = 6
        pStepProgressor.Message = "Step " & i & " / 6 "
        If Not (CanContinue And pTrackCancel.Continue) Then GoTo StepFailed
        pStepProgressor.Step()

32:
        ' Returns False both when the form is shown for the user's choice and when it fails. In
        ' the first case the edit session stays open and m_pFrm_HasFinished finishes the work.
        CanContinue = CheckDownStreamConnect()
33:
        If (CanContinue = True) Then
34:
            CanContinue = SetNetworkTopology()
35:
            DisplayErrorReport(CanContinue)
36:
        End If
        pStepProgressor.Hide()
        pTrackCancel.Cancel()
        pProgressDialog.HideDialog()

        Exit Sub
StepFailed:
        ' A step that failed or was cancelled ends the run and drops its unsaved edits.
        If m_pWksEdit.IsBeingEdited = True Then m_pWksEdit.StopEditing(False)
        pProgressDialog.HideDialog()
        DisplayErrorReport(False)
        Exit Sub
ErrorHandler:
        pProgressDialog.HideDialog()
        ' Any unhandled error in a step discards all edits made so far in the run.
        m_pWksEdit.StopEditing(False)
        ErrorHandling.HandleError(True, "ICommand_OnClick " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Called once by ArcMap with the application as the hook. It caches the document, binds
    ''' m_pRefresh to the active view's screen display and looks up clsExt by its ProgID; if the
    ''' extension is not loaded, m_pExtension stays Nothing and Enabled keeps the command off.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        On Error GoTo ErrorHandler
37:
        m_pApp = CType(hook, ESRI.ArcGIS.Framework.IApplication)
38:
        m_pDoc = CType(m_pApp.Document, IMxDocument)
39:
        m_pRefresh = New InvalidArea
40:
        m_pRefresh.Display = m_pDoc.ActiveView.ScreenDisplay
41:
        Dim pID As UID = New UIDClass()
42:
        pID.Value = "clsExt_NET.clsExt"
43:
        m_pExtension = CType(m_pApp.FindExtensionByCLSID(pID), clsExt)

        Exit Sub
ErrorHandler:
        ErrorHandling.HandleError(True, "ICommand_OnCreate " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Walks all roads in cursor order, writing 1, 2, 3 and so on into RSAID and storing each
    ''' feature; with four roads the values become 1 to 4 whatever they held before. Returns True
    ''' when done; when RSAID is missing it shows a message and returns False, which ends OnClick at
    ''' StepFailed.
    ''' </summary>
    Private Function SetUniqueID() As Boolean
        Dim pFeatCur As IFeatureCursor
        Dim ipFeature As IFeature

        On Error GoTo ErrorHandler
44:
        ' Recycling is off because each returned feature is changed and stored before the next one
        ' is read.
        pFeatCur = m_pRoadLayer.Search(Nothing, False) ' Nothing Bug in ArcGis 9 : bug fixed in sp3
45:
        ipFeature = pFeatCur.NextFeature
        Dim lUniqueId As Integer
46:
        lUniqueId = 1
        Dim lUniqueIdFieldIndex As Integer
47:
        lUniqueIdFieldIndex = m_lRoadFieldInd(0) '"RSAID")
48:
        If lUniqueIdFieldIndex = -1 Then
49:
            MsgBox("Required Field not found !", MsgBoxStyle.Critical)
50:
            Exit Function
        End If
52:
        While Not ipFeature Is Nothing
53:
            ipFeature.Value(lUniqueIdFieldIndex) = lUniqueId
54:
            ipFeature.Store()
55:
            lUniqueId = lUniqueId + 1
56:
            ipFeature = pFeatCur.NextFeature
57:
        End While
58:
        SetUniqueID = True
59:
        Exit Function
ErrorHandler:
        SetUniqueID = False
        ErrorHandling.HandleError(True, "SetUniqueID " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Function
    ''' <summary>
    ''' Gives every road end that still has a point id of 0 an id shared by all road ends at the
    ''' same location; the later FROMPT and TOPT queries find connected roads through these shared
    ''' ids.
    ''' </summary>
    Private Function SetEndPointsId() As Boolean
        On Error GoTo ErrorHandler

        Dim pQf As ISpatialFilter
        Dim ipThisFeature As IFeature

        Dim ipLine As IPolyline
        Dim ipPoint As IPoint

        Dim ipTopOper As ITopologicalOperator
        Dim cursor As IFeatureCursor
        cursor = m_pRoadLayer.Search(Nothing, False)
        ipThisFeature = cursor.NextFeature
        Dim lFromPointIndex As Integer
        Dim lToPointIndex As Integer

        Dim ipPointColl As IPointCollection
        Dim j As Short
        ipPointColl = New Multipoint
60:
61:
        lFromPointIndex = m_lRoadFieldInd(3)
62:
        lToPointIndex = m_lRoadFieldInd(4)
        Dim lMaxUsedId As Integer
63:
64:
        ' New ids start above the largest from or to id already in use, so they cannot collide
        ' with ids written by MakeFakeBreak or InsertExistingCulvertLocation.
        lMaxUsedId = Util.GetMaxOfFields(m_pRoadLayer.FeatureClass, lFromPointIndex, lToPointIndex)

65:
        While Not ipThisFeature Is Nothing
66:
            ipLine = ipThisFeature.Shape
67:
            ' All from and to points go into one multipoint; an end shared by several roads
            ' appears once per road until it is simplified.
            ipPointColl.AddPoint(ipLine.FromPoint)
68:
            ipPointColl.AddPoint(ipLine.ToPoint)
69:
            ipThisFeature = cursor.NextFeature
70:
        End While
71:
72:
        ipTopOper = ipPointColl
73:
        ' Simplify removes duplicate points, so each position j below stands for one distinct
        ' location. For example, two roads meeting end to end give four points, and the two at the
        ' junction collapse to one, leaving three.
        If Not ipTopOper.IsSimple Then
            ipTopOper.Simplify()
        End If
74:
75:
76:
        pQf = New SpatialFilter
77:
        ' Touches matches roads whose end, not their interior, lies at the point.
        pQf.SpatialRel = esriSpatialRelEnum.esriSpatialRelTouches
78:
79:
        For j = 0 To ipPointColl.PointCount - 1
80:
            ipPoint = ipPointColl.Point(j)
81:
            pQf.Geometry = ipPoint
82:
            cursor = m_pRoadLayer.Search(pQf, False)
83:
            ipThisFeature = cursor.NextFeature
84:
            While Not ipThisFeature Is Nothing
85:
                ipLine = ipThisFeature.Shape
86:
                ' Compare returns 0 when the points coincide, so a road that starts here gets the
                ' id in its from field; any other touching road ends here and gets it in its to
                ' field.
                If ipLine.FromPoint.Compare(ipPoint) = 0 Then
87:
                    ' Only a 0 is overwritten, so ids set earlier at stream crossings and culvert
                    ' cuts survive. For example, with lMaxUsedId at 50, the point at position j =
                    ' 2 gets 53.
                    If ipThisFeature.Value(lFromPointIndex) = 0 Then
88:
                        ipThisFeature.Value(lFromPointIndex) = lMaxUsedId + j + 1
89:
                        ipThisFeature.Store()
90:
                    End If
91:
                Else
92:
                    If ipThisFeature.Value(lToPointIndex) = 0 Then
93:
                        ipThisFeature.Value(lToPointIndex) = lMaxUsedId + j + 1
94:
                        ipThisFeature.Store()
95:
                    End If
96:
                End If
97:
                ipThisFeature = cursor.NextFeature
98:
            End While
99:
        Next j
100:
        Return True
ErrorHandler:
        SetEndPointsId = False
        ErrorHandling.HandleError(True, "SetEndPointsID " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' For each road, looks up the roads draining into it (TOPT equal to its from-point id) and the
    ''' roads it drains into (FROMPT equal to its to-point id). It writes up to three parent RSAIDs
    ''' and one child RSAID. The where clauses name TOPT and FROMPT while values are read through
    ''' slots 3 and 4, so those slots must be the same columns.
    ''' </summary>
    Private Function SetAllParents() As Boolean
        On Error GoTo ErrorHandler
101:
        Dim lChildIndex As Integer
        Dim alChild() As Integer
        Dim lFromPointIndex As Integer = m_lRoadFieldInd(3)
102:
        Dim lIdIndex As Integer = m_lRoadFieldInd(0)
103:
        Dim lPar1Index As Integer
        Dim lPar2Index As Integer
        Dim lPar3Index As Integer
        Dim alParent() As Integer
        Dim lFromPointId As Integer
        Dim lToPointId As Integer
        Dim lChildId As Integer
        Dim lToPointIndex As Integer = m_lRoadFieldInd(4)
104:
        lPar1Index = m_lRoadFieldInd(5)
105:
        lPar2Index = m_lRoadFieldInd(6)
106:
        lPar3Index = m_lRoadFieldInd(7)
107:
        lChildIndex = m_lRoadFieldInd(8)
108:
109:
        Dim ipLayerCur As IFeatureCursor
        ipLayerCur = m_pRoadLayer.Search(Nothing, False)
110:
        Dim ipThisFeature As IFeature
        ipThisFeature = ipLayerCur.NextFeature()
111:
        While Not ipThisFeature Is Nothing
112:
            lFromPointId = CInt(ipThisFeature.Value(lFromPointIndex))
113:
            lToPointId = CInt(ipThisFeature.Value(lToPointIndex))
114:
            ' Parents past the third are dropped by FindConnected, and missing ones come back as
            ' -1. For example, if roads 7 and 9 end where this one starts, the result is 7, 9 and
            ' -1.
            alParent = FindConnected(lIdIndex, "TOPT = " & lFromPointId)

115:
            ' A parent field already holding -1 is left alone. InsertExistingCulvertLocation
            ' writes -1 on the piece that starts at a culvert, and keeping it stops that piece
            ' from gaining parents across the culvert.
            If (ipThisFeature.Value(lPar1Index) <> -1) Then  ' avoid NULL errors
                ipThisFeature.Value(lPar1Index) = alParent(0)
            End If
116:
            If (ipThisFeature.Value(lPar2Index) <> -1) Then ' avoid NULL errors 
                ipThisFeature.Value(lPar2Index) = alParent(1)
            End If
117:
            If (ipThisFeature.Value(lPar3Index) <> -1) Then ' avoid NULL errors
                ipThisFeature.Value(lPar3Index) = alParent(2)
            End If
118:
            ' CheckUniqueChild reduces the downstream matches to one value; a value below -1 is
            ' reported as several children, and the child field is then left unchanged.
            alChild = FindConnected(lIdIndex, "FROMPT = " & lToPointId)
119:
            lChildId = ConnectFnct.CheckUniqueChild(alChild)
120:
            If (lChildId >= -1) Then
121:
                ' A child of -1 marks a road ending at a culvert and is kept so SetCulverts can
                ' select it with CHILD = -1.
                If (ipThisFeature.Value(lChildIndex) <> -1) Then ' avoid NULL errors
                    ipThisFeature.Value(lChildIndex) = lChildId
                End If
122:
            Else
123:
                MsgBox("Network Topology Error: found more than one child at segment " & ipThisFeature.Value(lIdIndex))
124:
            End If
125:
            ipThisFeature.Store()
126:
            ipThisFeature = ipLayerCur.NextFeature
127:
        End While
128:
        Return True
ErrorHandler:
        SetAllParents = False
        ErrorHandling.HandleError(True, "SetAllParents " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Runs the where clause on the road layer and returns a three-slot array with the lIDIdx
    ''' values of the first three matches. Matches past the third are ignored, and unused slots hold
    ''' -1 because 0 can be a real value.
    ''' </summary>
    Private Function FindConnected(ByRef lIDIdx As Integer, ByRef sQueryString As String) As Integer()
        On Error GoTo ErrorHandler
        ' top point id, from point id , parent Id            
        Dim iRet(2) As Integer
129:
        Dim i As Short
        Dim pFeat As IFeature
        Dim pFCur As IFeatureCursor
        Dim pQf As IQueryFilter = New QueryFilter
130:
        pQf.WhereClause = sQueryString
131:
        pFCur = m_pRoadLayer.Search(pQf, False)
132:
        pFeat = pFCur.NextFeature
133:
134:
        For i = 0 To 2
135:
            If Not pFeat Is Nothing Then ' AND iRet(i) = 0 then Can't check for zeros can be valid
136:
                iRet(i) = CInt(pFeat.Value(lIDIdx))
137:
            Else
                iRet(i) = -1
138:
            End If
139:
            pFeat = pFCur.NextFeature
140:
        Next i
141:
        Return iRet
142:
ErrorHandler:
        ErrorHandling.HandleError(False, "FindConnected " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Places or reuses a culvert at the end of every road whose CHILD is -1 and writes that
    ''' culvert's id to those roads. Roads with the same to-point id form one group that shares one
    ''' culvert. The first road of a group finds the others through a TOPT search of the selection
    ''' and removes them, so later roads of that group find nothing and are skipped.
    ''' </summary>
    Private Function SetCulverts() As Boolean
        Dim lCulvertId As Integer
        Dim pFCursIn As IFeatureCursor
        Dim pFCursOut As IFeatureCursor
        On Error GoTo ErrorHandler
143:
144:
        Dim lRSAID As Integer
        Dim lToPointIndex As Integer = m_lRoadFieldInd(4)
145:
        Dim lCulvIndex As Integer = m_lRoadFieldInd(9)
146:
147:
148:
149:
        Dim lCulRSAIDIndex As Integer = m_lCulFieldInd(0)
150:
        Dim pFeatureIn As IFeature
        Dim pFeatureOut As IFeature
        Dim pFeatureCul As IFeature
        Dim pNewCulvert As IFeature
        Dim pFCursCul As IFeatureCursor
        Dim pLine As IPolyline
        Dim lCulMaxId As Integer

        ' get the max Culvert Id in  the culvert dataset
        lCulMaxId = Util.GetMaxValue(m_pCulvertLayer.FeatureClass, lCulRSAIDIndex)
151:
        ' might return -2147483648 if no features are in the culvert dataset
        If lCulMaxId = Integer.MinValue Then
152:
            lCulMaxId = 0
153:
        End If
154:
        Debug.WriteLine("max culv no is now : " & lCulMaxId)
155:
        Dim lPar1Index As Integer
        Dim lPar2Index As Integer
        Dim lPar3Index As Integer

156:
        lPar1Index = m_lRoadFieldInd(5)
157:
        lPar2Index = m_lRoadFieldInd(6)
158:
        lPar3Index = m_lRoadFieldInd(7)
159:
160:
161:
        Dim pQf As IQueryFilter = New QueryFilter
162:
        ' -1 is the child value InsertExistingCulvertLocation writes on a road that ends at an
        ' existing culvert, and SetAllParents leaves it in place.
        pQf.WhereClause = "CHILD = -1"
163:
164:
        Dim pDS As IDataset = CType(m_pRoadLayer, IDataset)
165:
        ' The selection set lets RemoveList drop roads already handled from later searches.
        Dim ipSelSet As ISelectionSet = m_pRoadLayer.FeatureClass.Select(pQf, esriSelectionType.esriSelectionTypeHybrid, esriSelectionOption.esriSelectionOptionNormal, pDS.Workspace)
166:
167:
        ipSelSet.Search(Nothing, False, pFCursIn) ' no filter
168:
169:
        pFeatureIn = pFCursIn.NextFeature
170:
        Debug.WriteLine("child = -1 count = " & ipSelSet.Count)
171:
172:
        Dim pQfSel As IQueryFilter = New QueryFilter
173:
174:
175:
176:
177:
178:
179:
        While Not pFeatureIn Is Nothing
180:
            Debug.WriteLine(pFeatureIn.OID)
181:
            ' The group is every still-selected road whose to-point id equals this road's, this
            ' road included.
            pQfSel.WhereClause = "TOPT = " & pFeatureIn.Value(lToPointIndex)
182:
            ipSelSet.Search(pQfSel, False, pFCursOut)
183:
            pFeatureOut = pFCursOut.NextFeature
184:
            If Not pFeatureOut Is Nothing Then
185:
                ' The culvert is looked up around, or placed at, the end point of the first road
                ' the search returns.
                pLine = pFeatureOut.Shape
1287:
1288:
1289:
                Dim dTolerance As Double
                dTolerance = 0.000000001
1290:
                Dim pEnv As IEnvelope
                ' A search box is built around that end point, and only the first culvert found
                ' inside it is used.
                pEnv = pLine.ToPoint.Envelope
1291:
                pEnv.Expand(1, 1, False)
1292:
                pEnv.Expand(dTolerance, dTolerance, True)
                Dim pSF As ISpatialFilter
1293:
                pSF = New SpatialFilter
1294:
                pSF.Geometry = pEnv
1295:
                pSF.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
1296:
                pFCursCul = m_pCulvertLayer.FeatureClass.Search(pSF, False)
1297:
                pFeatureCul = pFCursCul.NextFeature
1298:
                pFCursCul = Nothing
1299:
                pSF = Nothing
1300:
                pEnv = Nothing

187:
                If Not pFeatureCul Is Nothing Then
188:
                    lRSAID = CInt(pFeatureCul.Value(lCulRSAIDIndex))
189:
                    ' A culvert with a positive RSAID keeps it, and one with 0 or less gets the
                    ' next number. For example, with lCulMaxId at 4, an unnumbered culvert becomes
                    ' 5 and the next new one 6.
                    If lRSAID > 0 Then
190:
                        lCulvertId = lRSAID
191:
                    Else
192:
                        lCulMaxId = lCulMaxId + 1
193:
                        lCulvertId = lCulMaxId
194:
                        pFeatureCul.Value(lCulRSAIDIndex) = lCulvertId
195:
                        pFeatureCul.Store()
196:
                    End If
197:
                Else
198:
                    ' No culvert lies near the end point, so a new one is created there and added
                    ' to m_pRefresh for redrawing.
                    pNewCulvert = m_pCulvertLayer.FeatureClass.CreateFeature
199:
                    pNewCulvert.Shape = pLine.ToPoint
200:
                    lCulMaxId = lCulMaxId + 1
201:
                    lCulvertId = lCulMaxId
202:
                    pNewCulvert.Value(lCulRSAIDIndex) = lCulvertId
203:
                    pNewCulvert.Store()
204:
                    m_pRefresh.Add(pNewCulvert)
205:
                End If
206:
            End If
207:
            ' Every road of the group gets the same culvert id, and SetUpstream is then called
            ' with that id and the parent field positions.
            While Not pFeatureOut Is Nothing
208:
                pFeatureOut.Value(lCulvIndex) = lCulvertId
209:
                pFeatureOut.Store()
210:
                ConnectFnct.SetUpstream(lCulvertId, m_pRoadLayer, pFeatureOut, lPar1Index, lPar2Index, lPar3Index, lCulvIndex)
211:
                ipSelSet.RemoveList(1, pFeatureOut.OID)  ' to speed up further searching
212:
                Debug.WriteLine("selection has " & ipSelSet.Count)
213:
                pFeatureOut = pFCursOut.NextFeature
214:
            End While
215:
            pFeatureIn = pFCursIn.NextFeature
216:
        End While

217:
        Return True
ErrorHandler:
        SetCulverts = False
        ErrorHandling.HandleError(True, "SetCulverts " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Splits each road where streams cross it. The crossing streams are gathered into the stream
    ''' layer's selection while SplitRoadAtPoint cuts the road shape at each one in turn;
    ''' SplitRoadWithStream then writes the pieces as new roads and the original is deleted.
    ''' lMaxRSAID and lLastRdId are passed by reference, so numbering keeps rising across roads.
    ''' When GetMaxValue gives Integer.MinValue, a no-roads message is shown and False is returned.
    ''' </summary>
    Public Function SetStreamCross() As Boolean
        On Error GoTo ErrorHandler
218:
219:
        Dim lChildIndex As Integer
        Dim lFromPointIndex As Integer
        Dim lRSAIDIndex As Integer
        Dim lMaxRSAID As Integer
        Dim lLastRdId As Integer
        Dim lDownPIndex As Integer = m_lRoadFieldInd(5)
220:
        Dim lUpPIndex As Integer = m_lRoadFieldInd(6)
221:
        Dim lUsedCulIndex As Integer = m_lRoadFieldInd(7)
222:
        lChildIndex = m_lRoadFieldInd(8)
223:
        lRSAIDIndex = m_lRoadFieldInd(0)
224:
        Dim lToPointIndex As Integer = m_lRoadFieldInd(4)
225:
        lFromPointIndex = m_lRoadFieldInd(3)
226:
227:
        Dim pFeat As IFeature
        Dim pCursorRoad As IFeatureCursor
        Dim pQf As ISpatialFilter
        Dim pStreamFeature As IFeature
        Dim ipLayerCursor As IFeatureCursor
        Dim pStreamSel As IFeatureSelection
        Dim sStreamsSF As String

        lLastRdId = Util.GetMaxOfFields(m_pRoadLayer.FeatureClass, lFromPointIndex, lToPointIndex)
228:
229:
        lMaxRSAID = Util.GetMaxValue(m_pRoadLayer.FeatureClass, lRSAIDIndex)
230:
        If lMaxRSAID = Integer.MinValue Then
231:
            MsgBox("no roads are present")
232:
            Exit Function
        End If

234:
        Debug.WriteLine("max road RSAID is" & lMaxRSAID)
235:
236:
        sStreamsSF = m_pStreamLayer.FeatureClass.ShapeFieldName
237:
238:
        pCursorRoad = m_pRoadLayer.Search(Nothing, False)
239:
240:
        pQf = New SpatialFilter
241:
242:
243:
        With pQf
244:
            ' The filter runs against the stream class, so it names the stream shape field.
            .GeometryField = sStreamsSF
245:
            .SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
246:
        End With
247:
248:
        pStreamSel = m_pStreamLayer
249:
        ' The selection must start empty because its count decides whether the current road is
        ' split.
        pStreamSel.Clear()
250:
251:
        pFeat = pCursorRoad.NextFeature
252:
        While Not pFeat Is Nothing
253:
            pQf.Geometry = pFeat.Shape
254:
            ipLayerCursor = m_pStreamLayer.Search(pQf, True)
255:
            pStreamFeature = ipLayerCursor.NextFeature
256:
            While Not pStreamFeature Is Nothing
257:
                pStreamSel.Add(pStreamFeature)
258:
                ' The cut result replaces the road's shape in memory only; it is not stored, and
                ' the road is deleted once its pieces exist.
                pFeat.Shape = Me.SplitRoadAtPoint(CType(pStreamFeature.Shape, IPolyline), CType(pFeat.Shape, IPolyline))
259:
                pStreamFeature = ipLayerCursor.NextFeature
260:
            End While
261:
            ' A road that crosses no stream is left as it is.
            If pStreamSel.SelectionSet.Count > 0 Then Me.SplitRoadWithStream(pStreamSel, pFeat, lMaxRSAID, lLastRdId, lRSAIDIndex, lToPointIndex, lFromPointIndex)
262:
            ' The original road is removed only after its pieces have been written.
            If pStreamSel.SelectionSet.Count > 0 Then pFeat.Delete()
263:
            pStreamSel.Clear()
264:
            pFeat = pCursorRoad.NextFeature
265:
        End While
266:
        Return True
ErrorHandler:
        SetStreamCross = False
        ErrorHandling.HandleError(True, "SetStreamCross " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Function

    ''' <summary>
    ''' Returns a multipart polyline. Each piece of the road from BreakPolyIntoPolySegments is cut
    ''' by the stream, and a piece is replaced by its two halves only when both have positive
    ''' length; otherwise it is kept whole. SetStreamCross calls it once per crossing stream with
    ''' the previous result, so the cuts build up.
    ''' </summary>
    Private Function SplitRoadAtPoint(ByRef pStreamPoly As IPolyline, ByRef pRoadPoly As IPolyline) As IPolyline
        Dim pLeft, pRight As IPolyline
        On Error GoTo ErrorHandler
        Dim bIsSimple As Boolean
        Dim i As Short
        Dim pGeomOut As IPolyline
        Dim pGeomColOut As IGeometryCollection
        pGeomOut = New Polyline
        pGeomColOut = pGeomOut

        Dim pTempGeomCol As IGeometryCollection
        Dim pGeomColPoly As IGeometryCollection
        pGeomColPoly = New GeometryBag
        Util.BreakPolyIntoPolySegments(pRoadPoly, pGeomColPoly)
        Debug.WriteLine("input segments : " & pGeomColPoly.GeometryCount)

267:
        Dim pTopOper As ITopologicalOperator
        For i = 0 To pGeomColPoly.GeometryCount - 1
268:
            pTopOper = CType(pGeomColPoly.Geometry(i), ITopologicalOperator)
269:
            bIsSimple = pTopOper.IsSimple
270:
            pTopOper.Cut(pStreamPoly, pLeft, pRight)

271:
            If Not pLeft Is Nothing And Not pRight Is Nothing Then
272:
                ' A cut that leaves a zero-length side means the stream meets the piece at one of
                ' its ends, so the piece is kept unchanged.
                If pLeft.Length > 0 And pRight.Length > 0 Then
273:
                    pTempGeomCol = CType(pLeft, IGeometryCollection)
274:
                    Debug.WriteLine("left part segments : " & pTempGeomCol.GeometryCount)
275:
                    pGeomColOut.AddGeometryCollection(pTempGeomCol)
276:
                    pTempGeomCol = CType(pRight, IGeometryCollection)
277:
                    Debug.WriteLine("right part segments : " & pTempGeomCol.GeometryCount)
278:
                    pGeomColOut.AddGeometryCollection(pTempGeomCol)
279:
                Else
280:
                    pTempGeomCol = CType(pGeomColPoly.Geometry(i), IGeometryCollection)
281:
                    pGeomColOut.AddGeometryCollection(pTempGeomCol)
282:
                End If
283:
            Else
284:
                pTempGeomCol = CType(pGeomColPoly.Geometry(i), IGeometryCollection)
285:
                pGeomColOut.AddGeometryCollection(pTempGeomCol)
286:
            End If
287:
        Next i
288:
        SplitRoadAtPoint = pGeomOut
289:
        Debug.WriteLine("geomcount is :" & pGeomColOut.GeometryCount)
290:
        pTopOper = Nothing
291:
        pLeft = Nothing
292:
        pRight = Nothing
293:
        pGeomOut = Nothing
294:
        pGeomColOut = Nothing
295:
        pGeomColOut = Nothing
296:
        pTempGeomCol = Nothing
297:
        pGeomColPoly = Nothing
        Exit Function
ErrorHandler:
        ErrorHandling.HandleError(False, "SplitRoadAtPoint " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Writes each part of the split road as a new road with the original's attributes and a fresh
    ''' RSAID, selects the new features in the road layer and passes them to MakeFakeBreak. lMaxId
    ''' is ByRef, so the caller's counter advances. For example, with lMaxId at 120 and three parts,
    ''' the new roads get 121, 122 and 123, and the next split road starts at 124.
    ''' </summary>
    Private Sub SplitRoadWithStream(ByRef pStreamSel As IFeatureSelection, ByRef pRoad As IFeature, ByRef lMaxId As Integer, ByRef lMaxPointId As Integer, ByRef lIdx As Integer, ByRef lTpx As Integer, ByRef lFpx As Integer)
        On Error GoTo ErrorHandler
298:
        Dim j As Integer
        Dim pNewFeat As IFeature
        Dim pFClass As IFeatureClass
        Dim ipGeomColl As IGeometryCollection

        Dim pRoadSel As IFeatureSelection = m_pRoadLayer

299:
        ' Cleared so the selection holds only this road's pieces when MakeFakeBreak searches it.
        pRoadSel.Clear()
300:
301:
        ipGeomColl = New GeometryBag
302:
        Util.BreakPolyIntoPolySegments(CType(pRoad.Shape, IPolyline), ipGeomColl)
303:
304:
        pFClass = m_pRoadLayer.FeatureClass
305:
306:
307:
        For j = 0 To ipGeomColl.GeometryCount - 1
308:
            pNewFeat = pFClass.CreateFeature
309:
            Util.CopyAllAtributes(pRoad, pNewFeat)
310:
            pNewFeat.Shape = ipGeomColl.Geometry(j)
311:
            lMaxId = lMaxId + 1 ' rdid
312:
            pNewFeat.Value(lIdx) = lMaxId ' increment ID
313:
            pNewFeat.Store()
314:
            pRoadSel.Add(pNewFeat)
315:
            m_pRefresh.Add(pNewFeat)
316:
        Next
317:
        ' Only this road's pieces are in pRoadSel, and only the streams crossing it are in
        ' pStreamSel, so the new point ids go to this crossing alone.
        Me.MakeFakeBreak(pRoadSel, pStreamSel, lMaxPointId, lFpx, lTpx, True)
318:
        ipGeomColl = Nothing
        Exit Sub
ErrorHandler:
        ErrorHandling.HandleError(True, "SplitRoadWithStream " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' For each crossing stream, finds the new pieces that touch it and gives every piece end lying
    ''' on the stream its own new point id. Because the two pieces meeting at a crossing get
    ''' different ids, SetEndPointsId keeps them apart and SetAllParents never links roads across a
    ''' stream. For example, starting from 50, the piece ending at the stream and the piece starting
    ''' there get 51 and 52, in cursor order.
    ''' </summary>
    Private Function MakeFakeBreak(ByRef pRoadSel As IFeatureSelection, ByRef pStreamSel As IFeatureSelection, ByRef lMaxPointId As Integer, ByRef lFpx As Integer, ByRef lTpx As Integer, Optional ByRef flag As Boolean = True) As Boolean
        Dim pRoadCursor As IFeatureCursor
        Dim ipStreamsCursor As IFeatureCursor
        On Error GoTo ErrorHandler
319:
320:
        Dim pPoint As IPoint
        Dim ipRelPoint As IRelationalOperator
        Dim pRoadFeature As IFeature
        Dim pSourceLine As IPolyline
        Dim pSelSet As ISelectionSet
        Dim pSpFilter As ISpatialFilter
        Dim pStreamFeature As IFeature
        Dim pLineStreams As IPolyline
        Dim ipSselSet As ISelectionSet
        Dim RetVal As Boolean = False
321:
322:
        ipSselSet = pStreamSel.SelectionSet
323:
324:
        ipSselSet.Search(Nothing, False, ipStreamsCursor)
325:
326:
        pStreamFeature = ipStreamsCursor.NextFeature
327:
328:
        pSpFilter = New SpatialFilter
329:
        pSpFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelTouches
330:
331:
        pSelSet = pRoadSel.SelectionSet
332:
333:
334:
335:
336:
337:
338:
        While Not pStreamFeature Is Nothing
339:
            pLineStreams = pStreamFeature.Shape
340:
            pSpFilter.Geometry = pLineStreams
341:
            ' Searching the selection set limits the touch test to this road's new pieces.
            pSelSet.Search(pSpFilter, False, pRoadCursor)

342:
            pRoadFeature = pRoadCursor.NextFeature
343:
            While Not pRoadFeature Is Nothing
344:
                pSourceLine = pRoadFeature.Shape
345:
                pPoint = pSourceLine.FromPoint
346:
                ipRelPoint = pPoint

347:
                ' Each end is tested on its own, so a piece with both ends on streams gets two
                ' ids, and lMaxPointId rises by one per end.
                If ipRelPoint.Within(pLineStreams) Then
348:
                    pRoadFeature.Value(lFpx) = lMaxPointId + 1
349:
                    pRoadFeature.Store()
350:
                    lMaxPointId = lMaxPointId + 1
351:
                End If
352:
                pPoint = pSourceLine.ToPoint
353:
                ipRelPoint = pPoint

354:
                If ipRelPoint.Within(pLineStreams) Then
355:
                    pRoadFeature.Value(lTpx) = lMaxPointId + 1
356:
                    pRoadFeature.Store()
357:
                    lMaxPointId = lMaxPointId + 1
358:
                End If
359:
                pRoadFeature = pRoadCursor.NextFeature
360:
            End While
361:
            pStreamFeature = ipStreamsCursor.NextFeature
362:
        End While
363:
        ipSselSet = Nothing
364:
        pStreamFeature = Nothing
365:
        pSelSet = Nothing
366:
        pSpFilter = Nothing
367:
        pRoadFeature = Nothing
368:
        ipStreamsCursor = Nothing
369:
        pRoadCursor = Nothing
370:
        ipRelPoint = Nothing
371:
        pPoint = Nothing
372:
        RetVal = True
373:
        Return RetVal

ErrorHandler:
        ErrorHandling.HandleError(True, "MakeFakeBreak " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function


    ''' <summary>
    ''' Runs when the form reports the user's decision on roads with several downstream roads. If
    ''' not cancelled, every RSAID from position 2 on in each m_colUserDec record gets a fresh
    ''' from-point id, cutting it off the road in position 1; which roads remain in the records is
    ''' set by the form that was handed the collection. The topology is then built through
    ''' SetNetworkTopology and reported. On cancel the edits are discarded and the view is redrawn.
    ''' </summary>
    Private Sub m_pFrm_HasFinished(ByRef bCancel As Boolean) Handles m_pFrm.HasFinished
        On Error GoTo ErrorHandler
374:
375:
376:
377:
378:
379:
380:
381:
        Dim CanContinue As Boolean
        Dim colLoc As Collection
        Dim j As Short
        Dim lFromPointIndex As Integer
        Dim lIdIndex As Integer
        Dim lMaxUsedId As Integer
        Dim i As Long
        Dim lToPointIndex As Integer
        Dim pFeature As IFeature
        Dim pFeatureCursor As IFeatureCursor
        Dim pQueryFilter As IQueryFilter
        Dim pProgressDialog As Framework.IProgressDialog2
        Dim pProgressDialogFactory As Framework.IProgressDialogFactory
        Dim pStepProgressor As IStepProgressor
        Dim pTrackCancel As ITrackCancel = New CancelTracker
        pProgressDialogFactory = New ProgressDialogFactory
        pProgressDialog = pProgressDialogFactory.Create(pTrackCancel, 0)
        pProgressDialog.CancelEnabled = True
        pProgressDialog.Title = "Processing Set Up Flow"
        pProgressDialog.Animation = esriProgressAnimationTypes.esriProgressSpiral
        CanContinue = True

        ' set progress bar
        pStepProgressor = pProgressDialog
        pStepProgressor.MinRange = 0
        pStepProgressor.MaxRange = 3
        pStepProgressor.StepValue = 1

        i = 1
        pStepProgressor.Message = "Step " & i & " out of 3 "
        CanContinue = pTrackCancel.Continue
        pStepProgressor.Step()

382:
        If Not bCancel Then
            ' if not canceled we have new parents to set         
383:
            lIdIndex = m_lRoadFieldInd(0) ' "RSAID")
384:
            lFromPointIndex = m_lRoadFieldInd(3)
385:
            lToPointIndex = m_lRoadFieldInd(4)
386:
            ' Fresh ids start above the largest point id in use. For example, with 80 as the
            ' maximum and a record of 12, 30 and 31, roads 30 and 31 get from-point ids 81 and 82.
            lMaxUsedId = Util.GetMaxOfFields(m_pRoadLayer.FeatureClass, lFromPointIndex, lToPointIndex)
387:
            pQueryFilter = New QueryFilter
388:
            For Each colLoc In m_colUserDec
390:
                For j = 2 To colLoc.Count
391:
                    ' Collection items are numbered from 1; item 1 is the upstream road and is
                    ' never renumbered.
                    pQueryFilter.WhereClause = "RSAID = " & colLoc.Item(j)
392:
                    pFeatureCursor = m_pRoadLayer.Search(pQueryFilter, False)
393:
                    pFeature = pFeatureCursor.NextFeature
394:
                    If Not pFeature Is Nothing Then
395:
                        lMaxUsedId = lMaxUsedId + 1
396:
                        pFeature.Value(lFromPointIndex) = lMaxUsedId
397:
                        pFeature.Store()
398:
                    End If
399:
                Next j
400:
            Next
            i = 2
            pStepProgressor.Message = "Step " & i & " out of 3 "
            CanContinue = pTrackCancel.Continue
            pStepProgressor.Step()
401:
            Dim bSuccess As Boolean
            ' A cancel drops the unsaved edits, as the dialog's Cancel does.
            If CanContinue Then bSuccess = SetNetworkTopology() Else m_pWksEdit.StopEditing(False)
402:
            ' bSuccess stays False after a cancel, so the failure message is shown.
            DisplayErrorReport(bSuccess)
403:
        Else
            ' all process is canceled must stop edit session
404:
            m_pWksEdit.StopEditing(False)
405:
            ' Redraws geography and graphics so the discarded splits disappear from the view.
            m_pDoc.ActiveView.PartialRefresh(esriViewDrawPhase.esriViewGeography Or esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)
406:
        End If
407:
        pQueryFilter = Nothing
408:
        colLoc = Nothing
        pStepProgressor.Hide()
        pTrackCancel.Cancel()
        pProgressDialog.HideDialog()
409:
        Exit Sub
ErrorHandler:
        pProgressDialog.HideDialog()
        m_pWksEdit.StopEditing(False)
        ErrorHandling.HandleError(True, "m_pr_HasFinished " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Looks for roads whose to-point id is the from-point id of more than one road and records
    ''' each such road with all of its downstream roads in m_colUserDec. With no such road it
    ''' returns True. Otherwise it shows a new frmChildDec modelessly with the records and returns
    ''' False, so OnClick stops and the edit session stays open until m_pFrm_HasFinished runs.
    ''' </summary>
    Private Function CheckDownStreamConnect() As Boolean
        Dim pFeatureCursor As IFeatureCursor
        On Error GoTo ErrorHandler
410:
411:
        Dim colRecord As Collection
        Dim lToPointId As Integer
        Dim lFromP As Integer
        Dim lRsaidIndex As Integer = m_lRoadFieldInd(0)
412:
        lFromP = m_lRoadFieldInd(3)
413:
        Dim lToP As Integer = m_lRoadFieldInd(4)
414:
415:
        m_colUserDec = New Collection
416:
417:
        Dim pFeat As IFeature
        Dim p2Feat As IFeature
        Dim p2FCur As IFeatureCursor
        Dim p2QueryF As IQueryFilter
        Dim pMap As IMap
        Dim pSelSet As ISelectionSet
        Dim p2Workspace As IWorkspace = m_pWksEdit
418:
419:
420:
        p2QueryF = New QueryFilter
421:
422:
423:
        p2FCur = m_pRoadLayer.Search(Nothing, False)
424:
425:
426:
427:
        p2Feat = p2FCur.NextFeature
428:
        While Not p2Feat Is Nothing
429:
            lToPointId = CInt(p2Feat.Value(lToP))
430:
            p2QueryF.WhereClause = "FROMPT = " & lToPointId
431:
            pSelSet = m_pRoadLayer.FeatureClass.Select(p2QueryF, esriSelectionType.esriSelectionTypeIDSet, esriSelectionOption.esriSelectionOptionNormal, p2Workspace)
432:
            ' A count of 1 is the normal single child, and 0 means the road drains into no road;
            ' only counts above 1 are recorded.
            If pSelSet.Count > 1 Then
433:
                colRecord = New Collection
434:
                colRecord.Add(p2Feat.Value(lRsaidIndex))
435:
                pSelSet.Search(Nothing, False, pFeatureCursor)
436:
                pFeat = pFeatureCursor.NextFeature
437:
                While Not pFeat Is Nothing
438:
                    colRecord.Add(pFeat.Value(lRsaidIndex))
439:
                    pFeat = pFeatureCursor.NextFeature
440:
                End While
441:
                m_colUserDec.Add(colRecord)
442:
                colRecord = Nothing
443:
            End If
444:
            p2Feat = p2FCur.NextFeature
445:
        End While
446:
447:
        If m_colUserDec.Count > 0 Then
448:
            m_pFrm = New frmChildDec
449:
            pMap = m_pDoc.FocusMap
450:
            m_pFrm.SetUpDialog(m_colUserDec, m_pRoadLayer, pMap)
451:
            m_pFrm.Show()
452:
            CheckDownStreamConnect = False
453:
            Exit Function
        End If
455:
        Return True
ErrorHandler:
        ErrorHandling.HandleError(False, "CheckDownStreamConnect " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Order matters here. SetAllParents fills the neighbour fields, SetCulverts works on the CHILD
    ''' = -1 roads, and EvaluateCulvertCode codes the culverts SetCulverts placed. A failed step
    ''' stops the others and drops the unsaved edits; after all three, saving and setting
    ''' HasTopology disables the command.
    ''' </summary>
    Private Function SetNetworkTopology() As Boolean
        On Error GoTo ErrorHandler
456:
457:
        Dim bReturn As Boolean
        bReturn = SetAllParents()
458:
        m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
460:
        If bReturn Then bReturn = SetCulverts()
462:
        If bReturn Then bReturn = EvaluateCulvertCode()
464:
        m_pRefresh.Invalidate(esriScreenCache.esriAllScreenCaches)
465:
        m_pWksEdit.StopEditing(bReturn)
466:
        m_pExtension.HasTopology = bReturn
467:
        Return bReturn
ErrorHandler:
        m_pWksEdit.StopEditing(False)
        SetNetworkTopology = False
        ErrorHandling.HandleError(True, "SetNetworkTopology " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function
    ''' <summary>
    ''' Snaps every culvert onto the road lines and cuts the road there through
    ''' InsertExistingCulvertLocation, inside one editor operation. The editor's snap environment is
    ''' replaced by a single agent on the road class with a tolerance of 100 pixels. If no editor
    ''' session is running, one is started on the road workspace and stopped with saving afterwards.
    ''' Returns the OIDs of culverts that could not be placed, or a one-element array holding -1
    ''' when all were placed.
    ''' </summary>
    Private Function SplitRoadsAtExistingCulverts() As Integer()
        Dim bWasEditing As Boolean
        On Error GoTo ErrorHandler
468:
        Dim i As Short
        Dim ErrorLog(0) As Integer
469:
470:
        i = 0
471:
472:
473:
        Dim pFCur As IFeatureCursor
        Dim pEditor As IEditor
        Dim pFeat As IFeature
        Dim pFeatureSnapAgent As IFeatureSnapAgent
        Dim pSnapAgent As ISnapAgent
        Dim pSnapEnv As ISnapEnvironment
        Dim pEditorUid As UID
        Dim iCInsRet As Short
        Dim lRemCdIndex As Integer = m_lCulFieldInd(1)
474:
475:
        'edit 2003 121002
651:
652:
        pFeatureSnapAgent = New FeatureSnap
653:
        pFeatureSnapAgent.FeatureClass = m_pRoadLayer.FeatureClass
654:
        pFeatureSnapAgent.HitType = esriGeometryHitPartType.esriGeometryPartBoundary
655:
        pSnapAgent = pFeatureSnapAgent

601:
602:
603:
604:
        pEditorUid = New UID
605:
606:
        pEditorUid.Value = "esriEditor.editor"
607:
        pEditor = CType(m_pApp.FindExtensionByCLSID(pEditorUid), IEditor)

608:
        pSnapEnv = CType(pEditor, ISnapEnvironment)
609:
        ' All other snap agents are removed, so snapping here reaches only the boundaries of road
        ' features.
        pSnapEnv.ClearSnapAgents()
610:
        pSnapEnv.AddSnapAgent(pSnapAgent)
611:
        pSnapEnv.SnapTolerance = 100
612:
613:
        pSnapEnv.SnapToleranceUnits = esriSnapToleranceUnits.esriSnapTolerancePixels
614:
        ' Any state other than editing ends with StopEditing(True) below, since bWasEditing then
        ' stays False.
        If pEditor.EditState = esriEditState.esriStateEditing Then
615:
            bWasEditing = True
616:
        Else
            If pEditor.EditState = esriEditState.esriStateNotEditing Then
617:
618:
                Dim pDS As IDataset
                pDS = m_pRoadLayer.FeatureClass
619:
                pEditor.StartEditing(pDS.Workspace)
620:
                bWasEditing = False
621:
            End If
        End If

476:
        ' One operation wraps all culvert snaps and cuts, so the editor treats them as a single
        ' step named Snap Culverts.
        pEditor.StartOperation()
477:
        pFCur = m_pCulvertLayer.Search(Nothing, False)
478:
479:
        pFeat = pFCur.NextFeature
480:
        While Not pFeat Is Nothing
481:
            iCInsRet = InsertExistingCulvertLocation(pFeat, m_pRoadLayer.FeatureClass, pSnapAgent, 100, m_lRoadFieldInd)
482:
            ' 1 means the road was cut and 2 that the culvert sits at a road end without a cut;
            ' either value is stored in the culvert's code field. 0 means no road was found, the
            ' cut gave no parts or an error occurred.
            If iCInsRet > 0 Then
483:
                pFeat.Value(lRemCdIndex) = iCInsRet
484:
                pFeat.Store()
485:
            Else
486:
                ' ReDim Preserve grows the log by one slot per failure; for example, failures at
                ' OIDs 4 and 9 give 4, 9.
                ReDim Preserve ErrorLog(i)
487:
                ErrorLog(i) = pFeat.OID
488:
                i = i + 1
489:
            End If
490:
            pFeat = pFCur.NextFeature
491:
        End While
622:
        pEditor.StopOperation("Snap Culverts")
623:
        If (bWasEditing = False) Then
624:
            pEditor.StopEditing(True)
625:
        End If
626:
        m_pDoc.ActiveView.Refresh()

492:
        ' Slot 0 starts at 0, so -1 is written to tell DisplayErrorReport there were no failures.
        If i = 0 Then ' No errors
493:
            ErrorLog(0) = -1
494:
        End If
495:
        SplitRoadsAtExistingCulverts = ErrorLog
        Exit Function
ErrorHandler:
        ErrorHandling.HandleError(False, "SplitRoadsAtExistingCulverts " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)

    End Function
    ''' <summary>
    ''' Moves the culvert onto a road with the snap agent and cuts that road at the culvert. When
    ''' both cut parts have length, the original keeps part 0, and a new road copying its attributes
    ''' takes part 1 with the next RSAID; the two share a new point id at the cut. Returns 1 after a
    ''' cut, 2 when the culvert sits at a road end, and 0 when no road is found or the cut gives a
    ''' missing part.
    ''' </summary>
    Private Function InsertExistingCulvertLocation(ByRef pPointFeat As IFeature, ByRef pLineFeatClass As IFeatureClass, ByRef pSnapAgent As ISnapAgent, ByRef tolerance As Double, ByRef RSAFieldInd() As Integer) As Short
        Dim pNewfeat As IFeature
        On Error GoTo ErrorHandler
496:
497:
        Dim MaxId As Integer
        Dim lFromPointStartId As Integer
        Dim pfeat As IFeature
        Dim pPointGeom As IPoint
        Dim pline() As IPolyline
        Dim lRetValue As Short = 0
1112:
1113:
        pPointGeom = New Point
        If pPointFeat.Shape.GeometryType = esriGeometryType.esriGeometryPoint Then
1114:
            pPointGeom = pPointFeat.ShapeCopy
        Else
            MsgBox("Error HERE", MsgBoxStyle.OkOnly)
        End If
        If pPointFeat.Shape.IsEmpty = True Then
            MsgBox("Warning: pPointFeat Nothing!")
        End If
1116:
        ' The culvert is moved and stored only when the snap succeeds; otherwise it keeps its
        ' position for the road search.
        If pSnapAgent.Snap(Nothing, pPointGeom, tolerance) = True Then
1117:
            pPointFeat.Shape = pPointGeom
1118:
            pPointFeat.Store()
        End If
        m_pDoc.ActiveView.Refresh()
499:
500:
        pfeat = Util.FindFeatureXPoint(pLineFeatClass, CType(pPointFeat.Shape, IPoint))
501:
        If pfeat Is Nothing Then
            Exit Function ' if no road is found
        End If
502:
        ' Three slots are made for CutPolylineAtPoint; only the first two are read.
        ReDim pline(2)
503:
        Util.CutPolylineAtPoint(CType(pfeat.Shape, IPolyline), CType(pPointFeat.Shape, IPoint), pline)
504:
505:
506:
        ' Both parts must exist and have length for a cut; a zero-length part means the culvert is
        ' at an end of the road, so no new road is made.
        If Not pline(0) Is Nothing And Not pline(1) Is Nothing Then
507:
            If pline(1).Length > 0 And pline(0).Length > 0 Then
508:
                pNewfeat = pLineFeatClass.CreateFeature
509:
                Util.CopyAllAtributes(pfeat, pNewfeat)
510:
                pfeat.Shape = pline(0)
511:
                pNewfeat.Shape = pline(1)
512:
            Else
                ' add the existing point to the culvert point feature
                ' do not split treat like previous case
                ' still point does not snap to the network
513:
1261:
1262:
1263:
                Dim pEnv As IEnvelope
                Dim pGeom As IGeometry
                pGeom = pPointFeat.Shape
                pEnv = pGeom.Envelope
1264:
                pEnv.Expand(1, 1, False)
1265:
                pEnv.Expand(tolerance, tolerance, True)

                Dim pFeatureCursor As IFeatureCursor
                Dim pSpFilter As ISpatialFilter
1266:
                pSpFilter = New SpatialFilter
1267:
                pSpFilter.Geometry = pEnv
1268:
                pSpFilter.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
1269:
                pFeatureCursor = m_pRoadLayer.Search(pSpFilter, False)
1270:
                Dim pTestFeat As IFeature
                Dim pTestFeats() As IFeature
1271:
                ReDim pTestFeats(0)
1272:
                pTestFeat = pFeatureCursor.NextFeature
1273:
                pTestFeats(0) = pTestFeat
1274:
                pTestFeat = pFeatureCursor.NextFeature
                Dim ilPcount As Short
                ilPcount = 0

1275:
                While Not pTestFeat Is Nothing
1276:
                    ReDim Preserve pTestFeats(ilPcount + 1)
1277:
                    pTestFeats(ilPcount + 1) = pTestFeat
1278:
                    pTestFeat = pFeatureCursor.NextFeature
1279:
                End While

                ' Need to be handled 
1281:
                pFeatureCursor = Nothing
1282:
                pSpFilter = Nothing
1283:
                pEnv = Nothing
515:
            End If
516:
        Else
517:
            Exit Function
        End If
519:
520:
521:
        If Not pNewfeat Is Nothing Then
522:
            MaxId = Util.GetMaxValue(pLineFeatClass, RSAFieldInd(0))
523:
            ' An empty road class gives a negative maximum, so numbering restarts at 1.
            If MaxId < 0 Then
                MaxId = 0
            End If
524:
            pNewfeat.Value(RSAFieldInd(0)) = MaxId + 1
525:
            lRetValue = 1
526:
            ' The cut point gets one id above the largest from or to id. It is written as the
            ' original's to-point and the new part's from-point so the halves stay joined; for
            ' example, with 40 as the maximum, both get 41.
            lFromPointStartId = Util.GetMaxOfFields(pLineFeatClass, RSAFieldInd(3), RSAFieldInd(4))
527:
            pfeat.Value(RSAFieldInd(4)) = lFromPointStartId + 1
528:
            pNewfeat.Value(RSAFieldInd(3)) = lFromPointStartId + 1
529:
            ' -1 in all three parent fields makes SetAllParents skip them, so the part below the
            ' culvert gets no parents.
            pNewfeat.Value(m_lRoadFieldInd(5)) = -1
530:
            pNewfeat.Value(m_lRoadFieldInd(6)) = -1
531:
            pNewfeat.Value(m_lRoadFieldInd(7)) = -1
532:
            pNewfeat.Store()
533:
        Else
534:
            lRetValue = 2
535:
        End If
536:
        ' Child -1 marks this road as ending at a culvert for SetCulverts, whether or not it was
        ' cut.
        pfeat.Value(m_lRoadFieldInd(8)) = -1
537:
        pfeat.Store()
538:
        InsertExistingCulvertLocation = lRetValue
539:
        Exit Function
ErrorHandler:

        ErrorHandling.HandleError(False, "InsertExistingCulvertLocation " & c_ModuleFileName & " " & ErrorHandling.GetErrorLineNumberString(Erl), Err.Number, Err.Source, Err.Description, 4, 0, 0, 0, 0)
    End Function

    ''' <summary>
    ''' Sets codes on every culvert by location. A culvert with a stream in its search box gets code
    ''' field 0 and field 2 set to 1; one with neither a stream nor a road nearby gets code field 0;
    ''' one near a road but no stream keeps its code. Each culvert is stored either way. With no
    ''' handler here, an error goes to SetNetworkTopology's handler, which discards the edits.
    ''' </summary>
    Private Function EvaluateCulvertCode() As Boolean
        Dim i As Short
        Dim lDelPotIndex As Integer
        Dim lRemCdIndex As Integer = m_lCulFieldInd(1)
        lDelPotIndex = m_lCulFieldInd(2)
        Dim pLine As IPolyline
        Dim bUsed As Boolean = False
        Dim bInputOnCulvert As Boolean = False
        Dim pCur As IFeatureCursor
        Dim pFeat As IFeature
        Dim pFeatSn As IFeature
        Dim pFeatTr As IFeature

        Dim nFound As Short
        nFound = 0
        i = 0

        pCur = m_pCulvertLayer.Search(Nothing, False)
        pFeat = pCur.NextFeature
        While Not pFeat Is Nothing

            'Find Intersecting Stream
            Dim dTolerance As Double
            dTolerance = 0.000000001
            Dim pEnv As IEnvelope
            ' The box is built the same way as in SetCulverts, around the culvert point.
            pEnv = pFeat.Shape.Envelope
            pEnv.Expand(1, 1, False)
            pEnv.Expand(dTolerance, dTolerance, True)
            Dim pSF As ISpatialFilter
            pSF = New SpatialFilter
            pSF.Geometry = pEnv
            pSF.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
            Dim pFCs As IFeatureCursor
            pFCs = m_pStreamLayer.FeatureClass.Search(pSF, False)
            pFeatSn = pFCs.NextFeature
            pFCs = Nothing
            pSF = Nothing
            pEnv = Nothing

            If Not pFeatSn Is Nothing Then
                bUsed = True
                bInputOnCulvert = True

            Else
                Dim dTolerance1 As Double
                dTolerance1 = 0.000000001
                Dim pEnvr As IEnvelope
                pEnvr = pFeat.Shape.Envelope
                pEnvr.Expand(1, 1, False)
                pEnvr.Expand(dTolerance1, dTolerance1, True)
                Dim pSFr As ISpatialFilter
                pSFr = New SpatialFilter
                pSFr.Geometry = pEnvr
                pSFr.SpatialRel = esriSpatialRelEnum.esriSpatialRelIntersects
                Dim pFCr As IFeatureCursor
                pFCr = m_pRoadLayer.FeatureClass.Search(pSFr, False)
                pFeatTr = pFCr.NextFeature
                pFCr = Nothing
                pSFr = Nothing
                pEnvr = Nothing


                pFeatSn = pFeatTr

                If Not pFeatSn Is Nothing Then

                    pLine = pFeatSn.Shape
                    If ComparePointLocations(pLine.ToPoint, CType(pFeat.Shape, IPoint)) Then

                    End If

                End If
                nFound = nFound + 1
                ' nFound is reset to 0 for each culvert and reaches only 1 here, so this test is
                ' true just when no road was found.
                If nFound > 1 Or (nFound = 1 And pFeatTr Is Nothing) Then
                    bUsed = True
                End If
            End If

            If (bUsed = True) Then
                pFeat.Value(lRemCdIndex) = 0
            End If
            If (bInputOnCulvert = True) Then
                pFeat.Value(lDelPotIndex) = 1
            End If
            pFeat.Store()
            bUsed = False
            bInputOnCulvert = False
            nFound = 0
            pFeatSn = Nothing
            pFeat = pCur.NextFeature
            i = i + 1
        End While

        Return True

    End Function
    ''' <summary>
    ''' On success it lists the OIDs in m_ErLog unless slot 0 holds -1 and suggests adding those
    ''' culverts by hand; on failure it shows a single error message. The success branch needs
    ''' m_ErLog filled, which OnClick does in its fourth step before any success report.
    ''' </summary>
    Private Sub DisplayErrorReport(ByRef success As Boolean)
        If success = True Then
            Dim i As Short
            Dim sMessage As String
            sMessage = "Network Setup Completed Sucessfuly."
            If (m_ErLog(0) > -1) Then
                sMessage = sMessage & vbLf & "The following existing culverts could not be added" & vbLf

                For i = LBound(m_ErLog) To UBound(m_ErLog)
                    sMessage = sMessage & CStr(m_ErLog(i)) & vbLf
                Next i
                sMessage = sMessage & "Try adding them manually at analysis time"
            End If
            MsgBox(sMessage)
        Else
            MsgBox("Network Setup Completed Unsuccessfuly!", MsgBoxStyle.Critical)
        End If
    End Sub


    ''' <summary>
    ''' True when both coordinates differ by at most 1e-9. For example, (10, 5) and (10.0000000005,
    ''' 5) match, while (10, 5) and (10.000001, 5) do not.
    ''' </summary>
    Public Function ComparePointLocations(ByRef pPoint1 As IPoint, ByRef pPoint2 As IPoint) As Boolean

        Dim dTolerance As Double
        dTolerance = 0.000000001
        If (System.Math.Abs(pPoint1.X - pPoint2.X) <= dTolerance) And (System.Math.Abs(pPoint1.Y - pPoint2.Y) <= dTolerance) Then
            Return True
        Else
            Return False
        End If

    End Function

End Class
