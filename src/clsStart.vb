' Provides the command that starts the project extension by having the user choose its input
' layers. OnClick opens frmSetData with the focus map and this command. ReceiveLayers is the
' public entry that takes chosen layer names, resolves them in the focus map through GetLayer and
' stores the layers on the extension. The extension is marked started only when the dialog reports
' success, which disables this command and enables the commands that require IsStarted.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.Utility.CATIDs
<ProgId("clsStart_NET.clsStart")> _
Public Class clsStart
    Implements ESRI.ArcGIS.SystemUI.ICommand

    Dim m_pApp As IApplication
    Dim m_pDoc As IMxDocument
    Dim m_pExtension As clsExt

    'Register and Unregister Function as required by ArcMap
    <ComRegisterFunction()> _
   Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)

    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub


    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Start"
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
            ' Enabled only while the extension exists and is not started; Stop tests the opposite,
            ' so Start and Stop are never both enabled.
            If Not m_pExtension Is Nothing Then


                If Not m_pExtension.IsStarted Then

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
            ICommand_Message = "Starts the Road Sediment Analyst"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Start"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            ICommand_Tooltip = "Starts the Road Sediment Analyst"
        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick


        Dim dlg As New frmSetData

        dlg.AddLayers(m_pDoc.FocusMap, Me)
        ' ShowDialog is modal and returns only after the dialog closes, so CompletedSuccessfuly is
        ' read after the user is done.
        dlg.ShowDialog()

        If dlg.CompletedSuccessfuly = True Then
            m_pExtension.IsStarted = True

        End If
        ' Disposed explicitly because a form shown with ShowDialog is not disposed when it closes.
        dlg.Dispose()
        dlg = Nothing


    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook
        ' The document is captured once here and reused by every GetLayer lookup.
        m_pDoc = m_pApp.Document

        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "clsExt_NET.clsExt"
        m_pExtension = m_pApp.FindExtensionByCLSID(pUID)

    End Sub

    ''' <summary>
    ''' Resolves the four names to layers of the focus map and assigns them to the extension; a name
    ''' with no match stores Nothing. The ByRef arguments are not changed here.
    ''' </summary>
    Public Sub ReceiveLayers(ByRef sRLName As String, ByRef sSLName As String, ByRef sCLName As String, ByRef sDEMName As String, ByRef iCopy As Short)
        If m_pExtension Is Nothing Then
            MsgBox("could not find the road analyst extension")
            Exit Sub
        End If

        Dim pRLayer As IFeatureLayer
        Dim pSLayer As IFeatureLayer
        Dim pCLayer As IFeatureLayer
        Dim pDEMLayer As IRasterLayer


        ' The IDataLayer results become IFeatureLayer or IRasterLayer by run-time conversion,
        ' since Option Strict is Off.
        pRLayer = GetLayer(sRLName)
        pSLayer = GetLayer(sSLName)
        pCLayer = GetLayer(sCLName)
        pDEMLayer = GetLayer(sDEMName)

        If iCopy = CheckState.Checked Then


        End If


        m_pExtension.RoadLayer = pRLayer
        m_pExtension.StreamLayer = pSLayer
        m_pExtension.CulvLayer = pCLayer
        m_pExtension.DemLayer = pDEMLayer

    End Sub
    ''' <summary>
    ''' Scans the focus map's top-level layers in order and returns the first whose name matches
    ''' exactly, case included; with no match the function returns Nothing.
    ''' </summary>
    Private Function GetLayer(ByRef sName As String) As ESRI.ArcGIS.Carto.IDataLayer
        Dim i As Short

        For i = 0 To m_pDoc.FocusMap.LayerCount - 1
            If StrComp(sName, m_pDoc.FocusMap.Layer(i).Name, Microsoft.VisualBasic.CompareMethod.Binary) = 0 Then
                GetLayer = m_pDoc.FocusMap.Layer(i)
                Exit For
            End If
        Next
    End Function

End Class
