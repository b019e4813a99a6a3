' Defines the project toolbar for ArcMap as a fixed list of eleven items, each named by the ProgID
' of a command or menu class. ArcMap reads ItemCount for the size and then calls GetItemInfo for
' each position.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Utility.CATIDs

<ProgId("clsToolBar_NET.clsToolBar")> _
Public Class clsToolBar
    Implements ESRI.ArcGIS.SystemUI.IToolBarDef

    'Register Function as required by ArcMap
    <ComRegisterFunction()> _
   Public Shared Sub Reg(ByVal regKey As String)
        ' Registering in the command bars category is what makes ArcMap list this toolbar.
        MxCommandBars.Register(regKey)

    End Sub


    Private ReadOnly Property IToolBarDef_Caption() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Caption
        Get
            IToolBarDef_Caption = "Road Sediment Analyst"
        End Get
    End Property

    Private ReadOnly Property IToolBarDef_ItemCount() As Integer Implements ESRI.ArcGIS.SystemUI.IToolBarDef.ItemCount
        Get
            ' Must equal the number of positions GetItemInfo handles, 0 through 10.
            IToolBarDef_ItemCount = 11
        End Get
    End Property

    Private ReadOnly Property IToolBarDef_Name() As String Implements ESRI.ArcGIS.SystemUI.IToolBarDef.Name
        Get
            IToolBarDef_Name = "Road Sediment Analyst Toolbar"
        End Get
    End Property

    Private Sub IToolBarDef_GetItemInfo(ByVal pos As Integer, ByVal itemDef As ESRI.ArcGIS.SystemUI.IItemDef) Implements ESRI.ArcGIS.SystemUI.IToolBarDef.GetItemInfo

        Dim pID As New ESRI.ArcGIS.esriSystem.UID

        ' Group is reset on every call, so a separator appears only before positions 1, 5, 7 and
        ' 10, where it is set True; for example, position 8, the split tool, stays in the group
        ' begun at 7.
        itemDef.Group = False
        Select Case pos

            Case 0  'sediment menu
                pID.Value = "clsMenu_NET.clsMenu"

            Case 1 'Create culvert
                itemDef.Group = True
                pID.Value = "clsCrtCulv_NET.clsCrtCulv"
            Case 2  'move
                pID.Value = "clsMoveCulv_NET.clsMoveCulv"
            Case 3  'remove
                pID.Value = "clsRmvCulv_NET.clsRmvCulv"
            Case 4  'change sediment box
                pID.Value = "clsSedBox_NET.clsSedBox"
            Case 5  'segment grade
                itemDef.Group = True
                pID.Value = "clsSegGrade_NET.clsSegGrade"

            Case 6  'node grade
                pID.Value = "clsNodeGrade_NET.clsNodeGrade"
            Case 7  'flip direction
                itemDef.Group = True
                pID.Value = "clsFlip_NET.clsFlip"


            Case 8  'split segment
                pID.Value = "clsSplit_NET.clsSplit"

            Case 9  'merge segments
                pID.Value = "clsMerge_NET.clsMerge"
            Case 10
                itemDef.Group = True
                pID.Value = "clsEnforCon_NET.clsEnforCon"
        End Select
        ' ArcMap creates the item from this ProgID string.
        itemDef.ID = pID.Value

    End Sub
End Class
