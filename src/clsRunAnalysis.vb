' Runs the road sediment analysis as an ArcMap command and also carries the members of the
' sediment model interface. On click it checks the map units, finds the sediment model extension
' by the name the host extension gives, takes the road, culvert and elevation layers from the
' host, and runs the model's raster step. It then passes the model's outputs back to the host and
' the host's road defaults to the model. Next it writes sediment production onto every road, then
' delivered sediment onto every culvert, inside one edit session on the road layer's workspace.
' Road values must come first because the culvert pass reads the road sediment field, and the run
' ends by saving edits, reporting the culvert total to the host and marking it analyzed.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Utility
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMap
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geometry
Imports Util
Imports ConnectFnct
Imports Sediment

<ProgId("clsRunAnalysis_NET.clsRunAnalysis")> _
Public Class clsRunAnalysis
	Implements ICommand
	Implements ISedimentModel

	''' <summary>
	''' Set from the hook in OnCreate and used for both extension lookups.
	''' </summary>
	Private m_pApp As IApplication
	''' <summary>
	''' OnClick reads its FocusMap units and refreshes its ActiveView at the end of a run.
	''' </summary>
	Private m_pDoc As IMxDocument
    ''' <summary>
    ''' Host extension found by ProgID in OnCreate; it supplies the layers, road defaults and model
    ''' name, and receives the distance layer, max delivery distance, total sediment and analyzed
    ''' flag.
    ''' </summary>
    Private m_pExtension As clsExt

    ''' <summary>
    ''' These three layers are copied from the host extension at the start of each click, so layer
    ''' changes made there between runs are picked up.
    ''' </summary>
    Private m_pRoadLayer As IFeatureLayer
    Private m_pCulvertLayer As IFeatureLayer
    Private m_pDEMLayer As IRasterLayer
	''' <summary>
	''' Edit view of the road layer's workspace; every Store in SetSedProd and SetCulSed happens
	''' while it has an open session.
	''' </summary>
	Private m_pWksEdit As IWorkspaceEdit
	''' <summary>
	''' Bound to the active view's screen display in OnCreate; OnClick invalidates all its screen
	''' caches after both passes.
	''' </summary>
	Private m_pRefresh As IInvalidArea

	''' <summary>
	''' Filled in OnClick by Util.GetFieldIndexes. The slots used here are road 10 (sediment
	''' production) and culvert 0 (the culvert id passed to SumUpSed), 2 (the multiplier that is
	''' either kept at 1 or overwritten) and 3 (delivered sediment).
	''' </summary>
	Private m_lRoadFieldInd() As Integer
	Private m_lCulFieldInd() As Integer

    'stores reference to extension
	Private m_pSedModel As Sediment.ISedimentModel

    ''' <summary>
    ''' Used only as text inside error messages.
    ''' </summary>
    Private Const c_ModuleFileName As String = "C:\CULSED\RoadSedimentAnalyst.NET\clsRunAnalysis.vb"

    'these functions precompiler directives have to be placed
    'in every class for registering with arcobjects explorer
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        ' COM registration hooks that add the class's registry key to, or remove it from, the
        ' MxCommands category through Catids.
        Catids.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        Catids.MxCommands.Unregister(regKey)
    End Sub

    ''' <summary>
    ''' True only once the host extension was found in OnCreate and reports HasTopology as True; in
    ''' every other case the property returns False.
    ''' </summary>
    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' If reading HasTopology fails, the handler reports it and the property returns its
            ' default False.
            On Error GoTo errorHandler
1:          If Not m_pExtension Is Nothing Then
2:              If m_pExtension.HasTopology Then
3:                  ICommand_Enabled = True
                Else : ICommand_Enabled = False
                End If
            Else : ICommand_Enabled = False
            End If
            Exit Property

errorHandler:
            ' Every member here sends errors to HandleError with the member name, this module's
            ' path, the text GetErrorLineNumberString builds from Erl, and the Err number, source
            ' and description.
            HandleError(True, "ICommand_Enabled " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Nothing is assigned, so Checked returns False.
    ''' </summary>
    Private ReadOnly Property ICommand_Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get
            On Error GoTo errorHandler
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Checked " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Name, Caption, Tooltip, Message and Category return fixed text; the Category is the same one
    ''' the SedBox control uses.
    ''' </summary>
    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            On Error GoTo errorHandler
            ICommand_Name = "SedimentAnalyzer"
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Name " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            On Error GoTo errorHandler
            ICommand_Caption = "Analyze Sed"
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Caption " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            On Error GoTo errorHandler
            ICommand_Tooltip = "Run The Sediment Analysis"
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Tooltip " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)

        End Get
    End Property

    Private ReadOnly Property ICommand_Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            On Error GoTo errorHandler
            ICommand_Message = "Runs The Sediment Analysis for Culvert System"
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Message " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Nothing is assigned, so HelpFile returns Nothing.
    ''' </summary>
    Private ReadOnly Property ICommand_HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get
            On Error GoTo errorHandler
            Exit Property
errorHandler:
            HandleError(True, "ICommand_HelpFile " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Nothing is assigned, so the help context is 0.
    ''' </summary>
    Private ReadOnly Property ICommand_HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get
            On Error GoTo errorHandler
            Exit Property
errorHandler:
            HandleError(True, "ICommand_HelpContextID " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
        End Get
    End Property

    ''' <summary>
    ''' Nothing is assigned, so the bitmap handle is 0.
    ''' </summary>
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get
            On Error GoTo errorHandler
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Bitmap " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
        End Get
    End Property

    Private ReadOnly Property ICommand_Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            On Error GoTo errorHandler
            ICommand_Category = "Road Sediment Analyst"
            Exit Property
errorHandler:
            HandleError(True, "ICommand_Category " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)

        End Get
    End Property

    ''' <summary>
    ''' If the hook cannot be cast to IApplication, the error goes to the handler and leaves
    ''' m_pExtension Nothing, which keeps Enabled False.
    ''' </summary>
    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        On Error GoTo errorHandler

8:      m_pApp = CType(hook, IApplication)
9:      m_pDoc = CType(m_pApp.Document, IMxDocument)

        'sets an invalid area so no need to constantly refresh
10:     m_pRefresh = New InvalidArea
11:     m_pRefresh.Display = m_pDoc.ActiveView.ScreenDisplay

        'gets reference to extension
        Dim pUID As ESRI.ArcGIS.esriSystem.UID
12:     pUID = New ESRI.ArcGIS.esriSystem.UID
        'THIS IS THE WAY WE SHOULD REFER TO THE EXTENSIONS
13:     pUID.Value = "clsExt_NET.clsExt"
14:     m_pExtension = m_pApp.FindExtensionByCLSID(pUID)
        Exit Sub
errorHandler:
        HandleError(True, "ICommand_OnCreate " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' The sediment model is looked up anew on each click, so a different SedModelName on the host
    ''' takes effect on the next run; a False from RunRasterAnalysis ends the click before any new
    ''' edit session is begun.
    ''' </summary>
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        On Error GoTo errorHandler

        ' Unknown, decimal degree, point and nautical mile units stop the run with a message
        ' before any layer or model is touched; other units such as meters or feet go on.
        Dim eMapUnits As esriUnits
15:     'make sure the data frame is a haven for roads
16:     eMapUnits = m_pDoc.FocusMap.MapUnits
17:     If eMapUnits = esriUnits.esriUnknownUnits Or eMapUnits = esriUnits.esriDecimalDegrees Or eMapUnits = esriUnits.esriPoints Or eMapUnits = esriUnits.esriNauticalMiles Then
18:         MsgBox("Map units must be set and/or in a road applicable system" & vbLf & _
            "Please check map units!")
19:         Exit Sub
        End If

21:     m_pSedModel = m_pApp.FindExtensionByName(m_pExtension.SedModelName)

22:     If m_pSedModel Is Nothing Then
23:         MsgBox("No Sediment Model could be found!" & vbLf & "Please check extesions.")
24:         Exit Sub
        End If

        'get references to layers
26:     m_pRoadLayer = m_pExtension.RoadLayer
27:     m_pCulvertLayer = m_pExtension.CulvLayer
28:     m_pDEMLayer = m_pExtension.DemLayer
        ' The road layer is cast to IDataset to reach its workspace; an edit session already open
        ' there is stopped with its edits saved before analysis, and a fresh one is begun after
        ' the model defaults are set.
        Dim ds As IDataset
        Dim wks As IWorkspace
        ' Holds each step's result in turn: the raster run, then SetSedProd, then SetCulSed; a
        ' False from either pass makes StopEditing(False) discard what both passes stored.
        Dim bResult As Boolean
29:
30:
31:
32:     ds = m_pRoadLayer
33:     wks = ds.Workspace
34:     m_pWksEdit = wks
35:     If m_pWksEdit.IsBeingEdited Then
36:         m_pWksEdit.StopEditing(True)
37:     End If

        'get field indexes
38:     m_lRoadFieldInd = Util.GetFieldIndexes(m_pRoadLayer.FeatureClass, "road")
39:     m_lCulFieldInd = Util.GetFieldIndexes(m_pCulvertLayer.FeatureClass, "culvert")

        'start the analysis
40:     bResult = m_pSedModel.RunRasterAnalysis(m_pRoadLayer.FeatureClass, m_pDEMLayer)
41:     If Not bResult Then Exit Sub

        'send intermediate data to host extension
42:     m_pExtension.DistToStreamsLayer = m_pSedModel.DistanceToStream
43:     m_pExtension.MaxDeliveryDistance = m_pSedModel.MaxDeliveryDistance

        'set road attribute defaults
45:     m_pSedModel.DefaultRoadAge = m_pExtension.DefaultRoadAge
46:     m_pSedModel.DefaultRoadGrade = m_pExtension.DefaultRoadGrade
47:     m_pSedModel.DefaultRoadSurface = m_pExtension.DefaultRoadSurface
48:     m_pSedModel.DefaultRoadTraffic = m_pExtension.DefaultRoadTraffic
49:     m_pSedModel.DefaultRoadWidth = m_pExtension.DefaultRoadWidth
50:     m_pSedModel.DefaultSlopeCover = m_pExtension.DefaultSlopeCover

        'edit session
51:     If Not m_pWksEdit.IsBeingEdited Then
52:         m_pWksEdit.StartEditing(False)
53:     End If
        'sets sed production on roads
54:     bResult = SetSedProd()
55:     If Not bResult Then m_pWksEdit.StopEditing(False) : Exit Sub
56:     bResult = SetCulSed()
57:     If Not bResult Then m_pWksEdit.StopEditing(False) : Exit Sub

        'refresh
58:     m_pRefresh.Invalidate(ESRI.ArcGIS.Display.esriScreenCache.esriAllScreenCaches)

59:     m_pWksEdit.StopEditing(True)

60:     m_pExtension.ShowTotalSed(Util.SumValuesOnField(m_pCulvertLayer.FeatureClass, m_lCulFieldInd(3)))
61:     m_pExtension.IsAnalyzed = True

62:     m_pDoc.ActiveView.Refresh()
        Exit Sub
errorHandler:
        ' IsAnalyzed and the total are set only when the click gets through every step before
        ' them.
        HandleError(True, "ICommand_OnClick " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' For each culvert, the field in slot 2 is replaced by the model's delivery potential at the
    ''' culvert point, unless it already holds 1. Slot 3 gets the road sediment gathered by SumUpSed
    ''' times that value. Returns False on the first error, and OnClick then drops the session's
    ''' edits.
    ''' </summary>
    Private Function SetCulSed() As Boolean
		On Error GoTo errorHandler
		'get a reference to the culvert id field
		Dim iCulIdFld As Integer = m_lCulFieldInd(0)
		' Slot 10 holds the production SetSedProd has just written, which is why SetSedProd must
		' run first.
		Dim iRoadSedFld As Integer = m_lRoadFieldInd(10)
		Dim iCulSedFld As Integer = m_lCulFieldInd(3)
		Dim iDelPotFld As Integer = m_lCulFieldInd(2)

		Dim pQueryFtr As IFeature
		Dim pSedFtCur As IFeatureCursor
		Dim pQueryFilt As IQueryFilter
        pQueryFilt = New QueryFilter

		Dim pPoint As IPoint
		' Search with no filter returns every culvert, and recycling is off, so each NextFeature
		' gives its own feature object that can be changed and stored.
		pSedFtCur = m_pCulvertLayer.Search(Nothing, False)
		pQueryFtr = pSedFtCur.NextFeature

		' An empty culvert layer skips the loop and still returns True.
		Do Until pQueryFtr Is Nothing
			' The shape is assigned to an IPoint, so culverts must be point features; another
			' shape type raises an error and the pass returns False.
			pPoint = pQueryFtr.Shape
			'set the potential sed of culverts
			If pQueryFtr.value(iDelPotFld) <> 1 Then
				pQueryFtr.value(iDelPotFld) = m_pSedModel.GetDeliveryPotential(pPoint)
			End If
			' SumUpSed gets the road class, the road sediment field, the text "CULV" and this
			' culvert's id from slot 0; if it returns 12.5 and the potential is 0.4, the culvert
			' gets 5.0, and with a kept potential of 1 it gets 12.5.
			pQueryFtr.value(iCulSedFld) = SumUpSed(m_pRoadLayer.FeatureClass, iRoadSedFld, "CULV", pQueryFtr.value(iCulIdFld)) * pQueryFtr.value(iDelPotFld)
			' The row is written inside the edit session OnClick opened, so a later failure lets
			' OnClick discard it.
			pQueryFtr.Store()
			pQueryFtr = pSedFtCur.NextFeature
		Loop
		SetCulSed = True
		Exit Function
errorHandler:
		SetCulSed = False
		HandleError(True, "SetCulSed " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
	End Function

	''' <summary>
	''' Writes the model's sediment production into road field slot 10 for every road feature.
	''' Returns False on the first error, and OnClick then drops the session's edits.
	''' </summary>
	Private Function SetSedProd() As Boolean
		On Error GoTo errorHandler
		Dim iSedFld As Integer = m_lRoadFieldInd(10)
		Dim pSedFtCur As IFeatureCursor
		Dim pQueryFtr As IFeature
		' Every road is visited with no filter, through a non-recycling cursor, so each feature
		' can be stored.
		pSedFtCur = m_pRoadLayer.Search(Nothing, False)
		pQueryFtr = pSedFtCur.NextFeature
		do until pQueryFtr Is Nothing
			' The model computes each value from the road feature, after OnClick has passed it the
			' host's default road age, grade, surface, traffic, width and slope cover.
			pQueryFtr.value(iSedFld) = m_pSedModel.GetSedimentProduction(pQueryFtr)
			pQueryFtr.store()
			pQueryFtr = pSedFtCur.NextFeature
		loop
		SetSedProd = True
		Exit Function
errorHandler:
		SetSedProd = False
		HandleError(True, "SetSedProd " & _
c_ModuleFileName & " " & GetErrorLineNumberString(Erl), _
Err.Number, Err.Source, Err.Description, _
4, 0, 0, 0, 0)
	End Function

    Public WriteOnly Property DefaultRoadAge() As Short Implements ISedimentModel.DefaultRoadAge
        Set(ByVal Value As Short)

        End Set
    End Property

    Public WriteOnly Property DefaultRoadGrade() As Short Implements ISedimentModel.DefaultRoadGrade
        Set(ByVal Value As Short)

        End Set
    End Property

    Public WriteOnly Property DefaultRoadSurface() As String Implements ISedimentModel.DefaultRoadSurface
        Set(ByVal Value As String)

        End Set
    End Property

    Public WriteOnly Property DefaultRoadTraffic() As String Implements ISedimentModel.DefaultRoadTraffic
        Set(ByVal Value As String)

        End Set
    End Property

    Public WriteOnly Property DefaultRoadWidth() As Short Implements ISedimentModel.DefaultRoadWidth
        Set(ByVal Value As Short)

        End Set
    End Property

    Public WriteOnly Property DefaultSlopeCover() As Short Implements ISedimentModel.DefaultSlopeCover
        Set(ByVal Value As Short)

        End Set
    End Property

    Public Property DistanceToStream() As IRasterLayer Implements ISedimentModel.DistanceToStream
        Get

        End Get
        Set(ByVal Value As IRasterLayer)

        End Set
    End Property

	Public Function GetDeliveryPotential(byRef pQueryPoint as Ipoint) As Double Implements ISedimentModel.GetDeliveryPotential

    End Function

	Public Function GetSedimentProduction(byRef pRoadSegment as IFeature) As Double Implements ISedimentModel.GetSedimentProduction

    End Function

    Public Property MaxDeliveryDistance() As Short Implements ISedimentModel.MaxDeliveryDistance
        Get

        End Get
        Set(ByVal Value As Short)

        End Set
    End Property

	Public Function RunRasterAnalysis( ByRef pRoadClass as IFeatureClass, byRef pElevationModel as IRasterLayer) As Boolean Implements ISedimentModel.RunRasterAnalysis

    End Function

	Public Sub StopSession Implements ISedimentModel.StopSession

    End Sub
End Class
