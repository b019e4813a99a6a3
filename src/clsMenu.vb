' Defines the ArcMap menu that gathers the Road Sediment Analyst commands and registers it as a
' command bar through COM. ArcMap reads the caption, name and item count, then asks GetItemInfo
' for each position and loads the command whose ProgID string it returns.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Utility.CATIDs

'*********************************************************************************
' cls Menu
'
' Purpose:  This class/Menu creates a new menu
'
'***********************************************************************************
<ProgId("clsMenu_NET.clsMenu")> Public Class clsMenu
    Implements ESRI.ArcGIS.SystemUI.IMenuDef

#Region "Component Category Registration"
    ''' <summary>
    ''' COM calls this when the assembly is registered; adding the class to the MxCommandBars
    ''' category is what lets ArcMap offer it as a menu.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Overloads Shared Sub Reg(ByVal regKey As String)
        MxCommandBars.Register(regKey)
    End Sub

    <ComUnregisterFunction()> _
    Public Overloads Shared Sub Unreg(ByVal regKey As String)
        MxCommandBars.Unregister(regKey)
    End Sub
#End Region

#Region "IMenuDef Implementations"
    Private ReadOnly Property IMenuDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Caption
        Get
            IMenuDef_Caption = "Culvert Spacer"
        End Get
    End Property

    Private ReadOnly Property IMenuDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IMenuDef.ItemCount
        Get
            ' The count covers positions 0 through 5, the six cases in GetItemInfo, so the two
            ' must change together.
            IMenuDef_ItemCount = 6
        End Get
    End Property

    Private ReadOnly Property IMenuDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IMenuDef.Name
        Get
            IMenuDef_Name = "Road Sediment Analyst Menu"
        End Get
    End Property

    Private Sub IMenuDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IMenuDef.GetItemInfo
        Dim pUID As New UID
        ' Group is reset for every position so only position 5 starts a new group, which puts a
        ' separator above the options item.
        itemDef.Group = False
        Select Case pos

            Case 0 'name of menu item
                pUID.Value = "clsStart_NET.clsStart"

            Case 1
                pUID.Value = "clsSetUpRoad_NET.clsSetUpRoad"

            Case 2
                pUID.Value = "clsSetUpFlow_NET.clsSetUpFlow"

            Case 3
                pUID.Value = "clsRunAnalysis_NET.clsRunAnalysis"

            Case 4
                pUID.Value = "clsStop_NET.clsStop"

            Case 5
                itemDef.Group = True
                pUID.Value = "clsOptions_NET.clsOptions"

        End Select
        ' Each ID is the ProgID of a registered command class, which ArcMap resolves when it
        ' builds the menu.
        itemDef.ID = pUID.Value



    End Sub
#End Region
End Class
