' Provides an ArcMap command that opens the analysis options dialog for the extension. OnCreate
' receives the application hook and looks up the extension by its ProgID. Enabled depends on that
' lookup having succeeded. OnClick hands both the extension and the application to the form before
' showing it modally. The COM registration functions add the class to the MxCommands category so
' ArcMap can list it.
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.SystemUI

<ProgId("clsOptions_NET.clsOptions")> _
Public Class clsOptions
    Implements ESRI.ArcGIS.SystemUI.ICommand

    ' --- Arc Stuff ---
    Private m_pApp As IApplication
    ''' <summary>
    ''' Set only in OnCreate; it stays Nothing if ArcMap returns no matching extension, which keeps
    ''' the command disabled.
    ''' </summary>
    Private m_pExtension As clsExt

#Region "COM Registration Function(s)"
    <ComRegisterFunction()> _
    Public Shared Sub Reg(ByVal regKey As String)
        'Required for ArcGIS Component Category Registrar support
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Shared Sub Unreg(ByVal regKey As String)
        'Required for ArcGIS Component Category Registrar support
        ESRI.ArcGIS.Utility.CATIDs.MxCommands.Unregister(regKey)
    End Sub

#End Region

    ''' <summary>
    ''' Getters with empty bodies return the type's default value, so the command has no bitmap, is
    ''' never shown checked and has no help file or context.
    ''' </summary>
    ReadOnly Property Bitmap() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.Bitmap
        Get

        End Get
    End Property

    ReadOnly Property Caption() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Caption
        Get
            Return "Options"
        End Get
    End Property

    ReadOnly Property Category() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Category
        Get
            ' ArcMap groups commands by this category in its Customize dialog.
            Return "Road Sediment Analyst"
        End Get
    End Property

    ReadOnly Property Checked() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Checked
        Get

        End Get
    End Property

    ReadOnly Property Enabled() As Boolean Implements ESRI.ArcGIS.SystemUI.ICommand.Enabled
        Get
            ' ArcMap polls this, so the command stays greyed out until OnCreate has found the
            ' extension.
            If Not m_pExtension Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property

    ReadOnly Property HelpContextID() As Integer Implements ESRI.ArcGIS.SystemUI.ICommand.HelpContextID
        Get

        End Get
    End Property

    ReadOnly Property HelpFile() As String Implements ESRI.ArcGIS.SystemUI.ICommand.HelpFile
        Get

        End Get
    End Property

    ReadOnly Property Message() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Message
        Get
            Return "Sets Analysis Options"
        End Get
    End Property

    ReadOnly Property Name() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Name
        Get
            Return "options"
        End Get
    End Property

    ReadOnly Property Tooltip() As String Implements ESRI.ArcGIS.SystemUI.ICommand.Tooltip
        Get
            Return "Sets Analysis Options"
        End Get
    End Property

    Sub OnClick() Implements ESRI.ArcGIS.SystemUI.ICommand.OnClick
        Dim oForm As New frmOptions
        ' This must run before ShowDialog so the form has the extension and application when it
        ' opens.
        oForm.SetUpBoxes(m_pExtension, m_pApp)
        oForm.ShowDialog()
        ' A form closed after ShowDialog is not disposed automatically, so it is released here.
        oForm.Dispose()
        oForm = Nothing
    End Sub

    Sub OnCreate(ByVal hook As Object) Implements ESRI.ArcGIS.SystemUI.ICommand.OnCreate
        m_pApp = CType(hook, IApplication)

        'Get the extension by ClassID
        Dim UID As New UID
        ' This ProgID must match the extension's registered one, or the lookup returns Nothing.
        UID.Value = "clsExt_NET.clsExt" 'ext.net class id
        m_pExtension = CType(m_pApp.FindExtensionByCLSID(UID), clsExt) 'casting the extension

    End Sub

End Class
