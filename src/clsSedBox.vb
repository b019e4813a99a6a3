' Hosts a text box from the frmTotSed form on an ArcMap toolbar to show the total sediment of the
' last analysis. OnCreate finds the host extension by ProgID and keeps it in a WithEvents field,
' so the extension's ShowSediment event fills the box and its IsStopping event empties it. The
' control is enabled only while the extension is both started and analyzed.
Option Strict Off
Option Explicit On
Imports ESRI.ArcGIS.Utility
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ArcMapUI

<ProgId("clsSedBox_NET.clsSedBox")> _
Public Class clsSedBox
	Implements ICommand
	Implements IToolControl

	Private m_pApp As IApplication
    ''' <summary>
    ''' Assigning this field in OnCreate attaches the ShowSediment and IsStopping handlers; while it
    ''' is Nothing, no events arrive and Enabled is False.
    ''' </summary>
    WithEvents m_pExt As clsExt

    'these functions precompiler directives have to be placed
    'in every class for registering with arcobjects explorer
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        Catids.MxCommands.Register(regKey)
    End Sub
    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        Catids.MxCommands.Unregister(regKey)
    End Sub

	''' <summary>
	''' Clearing m_pExt also detaches the event handlers.
	''' </summary>
	Private Sub Class_Terminate_Renamed()
		m_pApp = Nothing
		m_pExt = Nothing
	End Sub
    Private ReadOnly Property ICommand_Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    Private ReadOnly Property ICommand_Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "SedBox"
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

    Private ReadOnly Property ICommand_Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
			' Both flags must be True; clsRunAnalysis sets IsAnalyzed to True at the end of a run
			' that got through every step.
			If Not m_pExt Is Nothing Then
				If m_pExt.IsStarted And m_pExt.IsAnalyzed Then ICommand_Enabled = True Else ICommand_Enabled = False
			Else : ICommand_Enabled = False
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
            Return "Display Total Sediment"
        End Get
    End Property

    Private ReadOnly Property ICommand_Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "TotalSedBox"
        End Get
    End Property

    Private ReadOnly Property ICommand_Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get

        End Get
    End Property
    Private Sub ICommand_OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick

	End Sub

    Private Sub ICommand_OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        ' Under Option Strict Off the hook object is assigned to IApplication without an explicit
        ' cast.
        m_pApp = hook
        'gets reference to extension
        Dim pUID As ESRI.ArcGIS.esriSystem.UID
        pUID = New ESRI.ArcGIS.esriSystem.UIDClass
        'THIS IS THE WAY WE SHOULD REFER TO THE EXTENSIONS
        pUID.Value = "clsExt_NET.clsExt"
        m_pExt = m_pApp.FindExtensionByCLSID(pUID)
    End Sub

    Private ReadOnly Property IToolControl_hWnd() As Integer Implements ESRI.ArcGIS.SystemUI.IToolControl.hWnd
        Get
            ' The window handed to ArcMap is the text box on the form's shared default instance,
            ' so both event handlers below write to this same box.
            Return frmTotSed.DefInstance.tboTotSed.Handle.ToInt32
        End Get
    End Property

    Private Function IToolControl_OnDrop(ByVal barType As ESRI.ArcGIS.SystemUI.esriCmdBarType) As Boolean Implements ESRI.ArcGIS.SystemUI.IToolControl.OnDrop
        ' Any other bar type, such as a menu, leaves the function at its default False, so the
        ' control cannot be dropped there.
        If barType = esriCmdBarType.esriCmdBarTypeToolbar Then IToolControl_OnDrop = True
    End Function

    Private Sub IToolControl_OnFocus(ByVal complete As ESRI.ArcGIS.SystemUI.ICompletionNotify) Implements ESRI.ArcGIS.SystemUI.IToolControl.OnFocus
        ' Focus is released at once by completing the notify object.
        complete.SetComplete()
    End Sub

	Private Sub m_pExt_IsStopping() Handles m_pExt.IsStopping
        frmTotSed.DefInstance.tboTotSed.Text = ""
	End sub

	Private Sub m_pExt_ShowSediment(byRef amount As Double) Handles m_pExt.ShowSediment
        ' An amount of 12.34567 shows as 12.346; the rounded Double becomes text implicitly under
        ' Option Strict Off.
        frmTotSed.DefInstance.tboTotSed.Text = Math.Round(amount, 3)
	End sub

End Class
