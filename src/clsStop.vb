' Provides the command that shuts the project extension down. OnClick clears the extension's four
' status flags and four layer references, which enables Start again and disables this command and
' the split tool. It then asks the sediment model extension, found by name, to stop its session,
' and finally raises the extension's stop event.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs

<ProgId("clsStop_NET.clsStop")> _
Public Class clsStop
    Implements ESRI.ArcGIS.SystemUI.ICommand


    Dim m_pApp As IApplication
    Dim m_pExt As clsExt
    'Register and Unregister Function as required by ArcMap
    <ComRegisterFunction()> _
   Public Shared Sub Reg(ByVal regKey As String)
        MxCommands.Register(regKey)

    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        MxCommands.Unregister(regKey)
    End Sub

    '********************************************


    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            ICommand_Caption = "Stop"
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
            ' Enabled only while the extension was found and is started, the reverse of the Start
            ' command's test.
            If Not m_pExt Is Nothing Then
                If m_pExt.IsStarted Then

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
            ICommand_Message = "Stop Cross Drain Analyst"

        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            ICommand_Name = "Stop"

        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property

    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        ' With IsStarted False, the split tool's Enabled test fails as well.
        m_pExt.IsStarted = False
        m_pExt.IsSetUp = False
        m_pExt.HasTopology = False
        m_pExt.IsAnalyzed = False

        m_pExt.RoadLayer = Nothing
        m_pExt.StreamLayer = Nothing
        m_pExt.CulvLayer = Nothing
        m_pExt.DemLayer = Nothing

        'restart the session
        Dim pSedModel As Sediment.ISedimentModel

        ' The sediment model extension is found by the name stored on the extension and used
        ' through Sediment.ISedimentModel.
        pSedModel = m_pApp.FindExtensionByName(m_pExt.SedModelName)


        pSedModel.StopSession()

        ' The event fires last, so its handlers already see the flags and layers cleared and the
        ' model session stopped.
        m_pExt.TriggerStopEvent()

    End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = hook

        Dim pUID As New ESRI.ArcGIS.esriSystem.UID
        pUID.Value = "clsExt_NET.clsExt"
        ' Same extension lookup as the other commands; if the extension is not loaded, m_pExt
        ' stays Nothing and the command stays disabled.
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)

    End Sub

End Class
