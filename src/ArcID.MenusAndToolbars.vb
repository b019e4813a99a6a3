' Exposes read-only properties that each hand back an ArcGIS UID whose Value is a fixed braced
' GUID string, for menus, context menus, toolbars and one table-of-contents entry. Every getter
' follows the same three steps: build a new UIDClass, assign its string, and return it as the UID
' interface. No field holds a cached object, so there is no shared state and no required order of
' calls. Because this is a module, callers read the properties without an instance, and Friend
' scope keeps them inside this assembly.
Imports ESRI.ArcGIS.esriSystem

#Region "Class wraps commonly used GUID values for ArcGIS components"
Partial Friend Module ArcID
    'Published command

    Public ReadOnly Property Editor_EditorMenu() As UID
        Get
            ' A new UIDClass is created on every read instead of being cached. A caller can
            ' therefore change Value or SubType on the object it got back without changing what
            ' any later caller receives.
            Dim pUID As New UIDClass
            ' The GUID goes into Value as text in braced, hyphenated form. Each property in this
            ' module relies on that same layout, so an edited or added string should keep it
            ' exactly.
            pUID.Value = "{9EBF3A20-D0C0-11D0-802D-0000F8037368}"
            ' The result is returned as UID, not UIDClass. For example, reading Editor_EditorMenu
            ' twice yields two distinct objects with equal Value strings, so comparing them with
            ' Is gives False; comparisons should use Value.
            Return pUID
        End Get
    End Property

    ''' <summary>
    ''' Only the literal string distinguishes this getter from the others. Changing the pattern here
    ''' without changing it everywhere would make this property behave differently from its
    ''' siblings.
    ''' </summary>
    Public ReadOnly Property NewWindow_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{A01B0EA0-0A06-11D2-8D22-080009EE4E51}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property RasterLayer_ContextMenu() As UID
        Get
            ' Reading a property inside a loop creates one COM object per pass. When the same UID
            ' is needed repeatedly, keeping the result in a local avoids the extra objects, and
            ' sharing is harmless because nothing here keeps a reference.
            Dim pUID As New UIDClass
            pUID.Value = "{A34B58B0-7E60-11D2-AACE-00C04FA375FB}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Find_TableContextMenuCell() As UID
        Get
            ' The strings for Find_TableContextMenuCell and Find_TableContextMenuOption differ in
            ' a single hex digit. A typo here would quietly make one property return the other's
            ' identifier rather than raise an error.
            Dim pUID As New UIDClass
            pUID.Value = "{B9198C2C-D264-11D2-9F25-00C04F6BC886}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Find_TableContextMenuOption() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{B9198C2E-D264-11D2-9F25-00C04F6BC886}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Conversion_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{B9857141-3A19-11D3-9F4C-00C04F8ED1D7}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property ExploreData() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{BB1FF4B0-54E8-11D3-8D39-00C04F5B87B2}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property View_TableDataContextMenu() As UID
        Get
            ' Nothing validates the string at this point. A malformed literal surfaces only when
            ' the returned UID is first used to look something up, far from this getter.
            Dim pUID As New UIDClass
            pUID.Value = "{BBFF7497-487C-11D4-AE31-00C04FA33A15}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_ActiveGraphicsLayersMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{BC58C79F-C68E-11D2-9F32-00C04F6BC6A5}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_LayoutContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{BD43551B-5313-11D2-87B8-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_ElementContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{BD43551C-5313-11D2-87B8-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property FeatureLayerContext_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{BF643199-9062-11D2-AE71-080009EC732A}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Editor_EditCacheToolBar() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{C181C5E4-656B-4C11-B4B4-28303982C6EA}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Reports_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{C545B528-4216-4A5A-B7E5-4FC17DA4C3C9}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Editor_EditorToolbar() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{C671B640-83B9-11D2-850C-0000F875B9C6}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property GSLayerContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{C6E5087A-990E-11D2-AAD8-00C04FA375FB}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property GxIMS_IMSContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{C90E2E91-6B57-4286-AD8D-321A1CE1D7E9}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Find_TableContextMenuColumn() As UID
        Get
            ' Find_TableContextMenuColumn and Find_TableContextMenuRelationships share the
            ' trailing groups of the two Find properties above but differ in the first group. When
            ' editing, check the whole string and not just the ending.
            Dim pUID As New UIDClass
            pUID.Value = "{CA7AA207-D108-11D2-9F25-00C04F6BC886}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Zonal_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CAC85594-1D24-11D3-9F45-00C04F8ED1D7}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_GeometryElementContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CC0DCD29-DE5E-11D3-9FF8-00C04F6BC8DD}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Find_TableContextMenuRelationships() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CCB7FFA2-11F7-11D3-9F5A-00C04F6BC886}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_DrawingMenu() As UID
        Get
            ' The PageLayout drawing, nudge, align, rotate-or-flip, order, element and distribute
            ' properties share every group after the first and differ only in the last digits of
            ' that first group. Keep each string unique when adding a neighbour to this run.
            Dim pUID As New UIDClass
            pUID.Value = "{CF3A35DE-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_NudgeMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CF3A35DF-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_AlignMenu() As UID
        Get
            Dim pUID As New UIDClass
            ' Each property is independent of the others. Reordering them, or moving one into
            ' another part of the partial module, does not change any returned value.
            pUID.Value = "{CF3A35E0-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_RotateOrFlipMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CF3A35E1-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_OrderMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CF3A35E2-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_ElementMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CF3A35E4-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property PageLayout_DistributeMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{CF3A35E5-EB3C-11D1-8782-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Distance_Menu() As UID
        Get
            ' Distance_Menu, SpatialAnalysis_Menu, Interpolate_Menu and Surface_Menu form another
            ' run that differs only at the end of the first group. Copying one getter to make a
            ' new one requires changing that digit, or two properties will return the same
            ' identifier.
            Dim pUID As New UIDClass
            pUID.Value = "{D5FB57C2-ACDB-11D2-9F3A-00C04F8ED1D7}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property SpatialAnalysis_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{D5FB57C4-ACDB-11D2-9F3A-00C04F8ED1D7}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Interpolate_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{D5FB57C5-ACDB-11D2-9F3A-00C04F8ED1D7}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Surface_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{D5FB57C7-ACDB-11D2-9F3A-00C04F8ED1D7}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Mx_RematchAddressesMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{DADF1866-415E-49CD-B80F-B14FBFD2E5C8}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property FeatureLayerJoinRelate_Menu() As UID
        Get
            ' FeatureLayerJoinRelate_Menu, FeatureLayerRemoveJoin_Menu and
            ' FeatureLayerRemoveRelate_Menu are consecutive in their first group. A caller that
            ' picks the wrong property gets a valid but different identifier, not a failure.
            Dim pUID As New UIDClass
            pUID.Value = "{DBCF2084-FC21-11D3-A0B3-00C04F6BC626}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property FeatureLayerRemoveJoin_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{DBCF2085-FC21-11D3-A0B3-00C04F6BC626}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property FeatureLayerRemoveRelate_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{DBCF2086-FC21-11D3-A0B3-00C04F6BC626}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property DAnalyst_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{DD4BB1D3-7F5C-11D4-A10F-00508BD60CB9}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property MarkerStyle_ContextMenu() As UID
        Get
            ' MarkerStyle_ContextMenu, LineSymbol_ContextMenu and FillSymbol_ContextMenu share a
            ' GUID tail, so only the first group tells them apart.
            Dim pUID As New UIDClass
            pUID.Value = "{DDB41B11-4D7B-11D2-87B7-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property LineSymbol_ContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{DDB41B1A-4D7B-11D2-87B7-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property FillSymbol_ContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{DDB41B23-4D7B-11D2-87B7-0000F8751720}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Tools_Toolbar() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{E1F29C75-4E6B-11D2-AE2C-080009EC732A}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Conflict_Menu() As UID
        Get
            Dim pUID As New UIDClass
            ' The Value assignment has no surrounding exception handling. Any failure creating the
            ' COM object or setting Value propagates straight to the code that read the property.
            pUID.Value = "{E285FF86-A740-11D2-9F12-00C04F6BC979}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property BookMarks_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{E370A1CD-4CD6-11D2-AAA8-000000000000}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property ZoomData_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{E370A1CF-4CD6-11D2-AAA8-000000000000}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property ZoomLayout_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{E370A1D0-4CD6-11D2-AAA8-000000000000}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property RasterCatalog_ContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{E99A4A80-14B4-11D4-8D79-00C04F5B87B2}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Location_AddressFindContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{E9C4223E-1DD4-11D3-9F53-00C04F8ED1C4}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property GeoreferenceMenu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{EA7061B6-D24E-478E-BA18-A346C4782D22}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property IMSSubSecureLayerContext_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{EB61E599-BA2E-46B6-BB9A-792F59C4A102}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Selection_Menu1() As UID
        Get
            ' Selection_Menu1 is the name callers must use as it stands. Nothing in this module
            ' reads the trailing digit as a number.
            Dim pUID As New UIDClass
            pUID.Value = "{EB70D0AF-0FA4-11D3-9F82-00C04F6BC78E}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property IMSSubFeatureLayerContext_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{EF900C2E-4415-4136-A1CE-88C28B5E16E0}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property View_MapViewContextMenu() As UID
        Get
            Dim pUID As New UIDClass
            ' The string is a compile-time literal, so every read of View_MapViewContextMenu gives
            ' the same Value for the life of the process.
            pUID.Value = "{F42891B5-2C92-11D2-AE07-080009EC732A}"
            Return pUID
        End Get
    End Property

    Public ReadOnly Property Sketch_Menu() As UID
        Get
            Dim pUID As New UIDClass
            pUID.Value = "{FD799450-472C-11D2-84D8-0000F875B9C6}"
            Return pUID
        End Get
    End Property

    'Non-Published common GUIDs

    Public ReadOnly Property TableofContents() As UID
        Get
            ' TableofContents is built exactly like the published entries, so the object a caller
            ' receives carries nothing that marks which heading it was listed under.
            Dim pUID As New UIDClass
            pUID.Value = "{368131A0-F15F-11D3-A67E-0008C7DF97B9}"
            ' The return ends the last getter in the module. New entries should repeat the same
            ' create, assign and return steps so that every property keeps handing out an
            ' independent object.
            Return pUID
        End Get
    End Property

End Module


#End Region
