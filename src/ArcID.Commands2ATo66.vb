Partial Module ArcID
  ''' <summary>
  ''' Each property here builds a new UID object, stores one fixed identifier string in its Value
  ''' and returns it; nothing is cached and no getter touches shared state, so the properties can be
  ''' read in any order and any number of times.
  ''' </summary>
  Public ReadOnly Property DAnalyst_TinToFeatures() As ESRI.ArcGIS.esriSystem.UID
    Get
      ' A new UIDClass is made on every read, so two reads of DAnalyst_TinToFeatures give two
      ' distinct objects; a test with Is between them is False even though their Value strings
      ' match, so compare Value when checking whether two results name the same item.
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' The string is a GUID in braces with nothing after the closing brace, unlike the entries
      ' further down whose Value ends in a colon and a number.
      uid.Value = "{2AD7EAF2-98A5-11D4-A10F-00508BD60CB9}"
      ' The caller gets its own object, so changing its Value cannot alter what any later read of
      ' this property returns.
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Properties are listed in ascending order of their Value text, from 2AD7... at the top to
  ''' 669C... at the end; an entry whose value starts 2D70 would go between this one (2D6D4F87) and
  ''' DAnalyst_SteepPath (2D73B141) to keep that order.
  ''' </summary>
  Public ReadOnly Property ReportObject_CrystalReportWizard() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' This value shares no group with its DAnalyst neighbours; only its leading 2D6D places it
      ' between them in the sorted order.
      uid.Value = "{2D6D4F87-1789-4690-A6FF-88243038404A}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' The six DAnalyst properties from here down to DAnalyst_InterpolatePolygon use values that
  ''' differ only in the last digits of the first group (141, 144, 145, 146, 147, 148), so a
  ''' one-digit typo yields another entry's identifier rather than an obviously bad string.
  ''' </summary>
  Public ReadOnly Property DAnalyst_SteepPath() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' The remainder 8F1C-11D4-A10F-00508BD60CB9 must match the other five DAnalyst_* values
      ' exactly; only the first group tells them apart.
      uid.Value = "{2D73B141-8F1C-11D4-A10F-00508BD60CB9}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DAnalyst_LayerListControl() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' LayerListControl's value ends in 144, one past the 141 of DAnalyst_SteepPath, which is why
      ' it sorts directly after it.
      uid.Value = "{2D73B144-8F1C-11D4-A10F-00508BD60CB9}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DAnalyst_LineofSight() As ESRI.ArcGIS.esriSystem.UID
    Get
      ' The getter body is the same as every other one apart from the string, so each property
      ' stands alone and removing or renaming one leaves the rest unaffected.
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{2D73B145-8F1C-11D4-A10F-00508BD60CB9}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DAnalyst_InterpolatePoint() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' InterpolatePoint, InterpolateLine and InterpolatePolygon use 146, 147 and 148 in turn,
      ' matching their order in the list.
      uid.Value = "{2D73B146-8F1C-11D4-A10F-00508BD60CB9}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DAnalyst_InterpolateLine() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{2D73B147-8F1C-11D4-A10F-00508BD60CB9}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DAnalyst_InterpolatePolygon() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{2D73B148-8F1C-11D4-A10F-00508BD60CB9}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Editor_Scale's 2DC98F3C sorts after 2D73B148 because the text is compared character by
  ''' character: both begin 2D, and at the third character C comes after 7.
  ''' </summary>
  Public ReadOnly Property Editor_Scale() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{2DC98F3C-38AA-11D3-9F3C-00C04F6BC979}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' The three Georeferencing transform properties use 31E21EB2, 31E21EB4 and 31E21EB5 with an
  ''' identical remainder, so that single digit is all that separates them.
  ''' </summary>
  Public ReadOnly Property Georeferencing_TransformFirstOrderItem() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{31E21EB2-D47A-11D3-B9B4-00C0F0567A4A}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Georeferencing_TransformSecondOrderItem() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' Editing the shared part D47A-11D3-B9B4-00C0F0567A4A in one of the three values would break
      ' it alone; the other two keep the original text.
      uid.Value = "{31E21EB4-D47A-11D3-B9B4-00C0F0567A4A}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Georeferencing_TransformThirdOrderItem() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{31E21EB5-D47A-11D3-B9B4-00C0F0567A4A}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' PageLayout_NewTextCurve and PageLayout_NewLine share a name prefix but not a value pattern;
  ''' their places come from the value (3407... before 35FD...), not from the prefix.
  ''' </summary>
  Public ReadOnly Property PageLayout_NewTextCurve() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3407D7C3-D74C-11D2-9F41-00C04F6BC6A5}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_NewLine() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{35FD9573-D79A-11D0-8388-080009B996CC}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' The four Layer_LayerEffects values run 377ABA1E, 1F, 20, 21; counting in hex, 1F is followed
  ''' by 20, so the listed order matches ascending value.
  ''' </summary>
  Public ReadOnly Property Layer_LayerEffectsContrastCommand() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{377ABA1E-2019-11D3-9F97-00C04F6BC78E}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Layer_LayerEffectsBrightnessCommand() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{377ABA1F-2019-11D3-9F97-00C04F6BC78E}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Layer_LayerEffectsTransparencyCommand() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{377ABA20-2019-11D3-9F97-00C04F6BC78E}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Layer_LayerEffectsListControl() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{377ABA21-2019-11D3-9F97-00C04F6BC78E}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Query_ClearSelection sits here because 37C8 sorts after 377A; the Query_ properties are spread
  ''' through the list by value rather than grouped by name.
  ''' </summary>
  Public ReadOnly Property Query_ClearSelection() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{37C833F3-DBFD-11D1-AA7E-00C04FA37860}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' EdgeBarrier's value has no suffix, unlike the later UtilityNetworkAnalysis properties that
  ''' share one GUID and are told apart by :1, :2 and :3.
  ''' </summary>
  Public ReadOnly Property UtilityNetworkAnalysis_EdgeBarrier() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{398554D1-D8E7-11D2-9F4F-00C04F6BDF0E}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_Move() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{39ABBF40-C355-11D1-847B-0000F875B9C6}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' PanZoom_ZoomToLastExtentBack (3A37) and PageLayout_NewRectangle (3A97) are ordered at the
  ''' third character, where 3 comes before 9.
  ''' </summary>
  Public ReadOnly Property PanZoom_ZoomToLastExtentBack() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3A372DD1-3ECB-11D2-A2A3-080009B6F22B}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_NewRectangle() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3A9767C3-F253-11D0-83A4-080009B996CC}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' IMSSubLayer_ContextZoomTo and IMSSubLayer_ContextLabelFeatures share the braced GUID
  ''' 3BF3698C-8316-4ACF-9201-85AF1F0AC7ED and differ only in the number after the colon; in
  ''' ArcObjects that number picks one subtype of the single COM class the GUID names.
  ''' </summary>
  Public ReadOnly Property IMSSubLayer_ContextZoomTo() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' The ":1" is part of the Value string; without it this value and the ":2" value of the next
      ' property would be the same text.
      uid.Value = "{3BF3698C-8316-4ACF-9201-85AF1F0AC7ED}:1"
      Return uid
    End Get
  End Property
  Public ReadOnly Property IMSSubLayer_ContextLabelFeatures() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3BF3698C-8316-4ACF-9201-85AF1F0AC7ED}:2"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Dimensioning_Tools (3CCC...) and DimensionConstructors (3D62...) are adjacent only because of
  ''' their values; their names follow different patterns and are used as they stand.
  ''' </summary>
  Public ReadOnly Property Dimensioning_Tools() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3CCCBC14-1572-11D4-80D7-00C04F601565}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DimensionConstructors() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3D6289C4-22AE-4CE0-A6B9-7E2CE0466D8B}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Query_BufferSelection and Query_SelectionStatistics use 3E58D6CF and 3E58D6D0; CF plus one is
  ''' D0 in hex, so the two values are consecutive.
  ''' </summary>
  Public ReadOnly Property Query_BufferSelection() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3E58D6CF-DF7A-11D1-ADD9-080009EC732A}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Query_SelectionStatistics() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{3E58D6D0-DF7A-11D1-ADD9-080009EC732A}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_Attribution() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{44276914-98C1-11D1-8464-0000F875B9C6}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Analysis_FocalStats and Analysis_Reclass each end in ":1" though no property here shares
  ''' either GUID; the suffix still belongs to the identifier and must be kept exactly.
  ''' </summary>
  Public ReadOnly Property Analysis_FocalStats() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{448796F4-2452-11D3-9F48-00C04F8ED1D7}:1"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' The first groups 448796F4 and 448796F6 differ by two, and both values sort ahead of
  ''' Editor_Disconnect's 448E1796 because 7 comes before E at the fourth character.
  ''' </summary>
  Public ReadOnly Property Analysis_Reclass() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{448796F6-2452-11D3-9F48-00C04F8ED1D7}:1"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_Disconnect() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{448E1796-168B-11D2-AEF7-0000F80372B4}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_PageColorStyle() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{45143B46-57C9-11D2-87B9-0000F8751720}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DataFrameView_SymbolLevel() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{4876DA6B-C378-11D2-9F22-00C04F6BC709}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Three UtilityNetworkAnalysis properties share 48EE0DEF-BF70-11D2-BABE-00C04FA33C20 with
  ''' suffixes :1, :2 and :3; DeleteBarriers and DeleteBarriers1 differ in nothing but that suffix.
  ''' </summary>
  Public ReadOnly Property UtilityNetworkAnalysis_DeleteBarriers() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{48EE0DEF-BF70-11D2-BABE-00C04FA33C20}:1"
      Return uid
    End Get
  End Property
  Public ReadOnly Property UtilityNetworkAnalysis_DeleteBarriers1() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' Changing this ":2" to ":1" would make the value equal to
      ' UtilityNetworkAnalysis_DeleteBarriers, and the two properties would return identical
      ' strings.
      uid.Value = "{48EE0DEF-BF70-11D2-BABE-00C04FA33C20}:2"
      Return uid
    End Get
  End Property
  Public ReadOnly Property UtilityNetworkAnalysis_DeleteResults() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      ' The ":3" suffix keeps DeleteResults distinct from the two barrier entries above while
      ' using the same braced GUID.
      uid.Value = "{48EE0DEF-BF70-11D2-BABE-00C04FA33C20}:3"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' PageLayout_Group (4B96A443) and LayoutTools_Ungroup (4B96A444) have consecutive values under
  ''' different name prefixes, so in this list they stand side by side.
  ''' </summary>
  Public ReadOnly Property PageLayout_Group() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{4B96A443-FA41-11D0-83AF-080009B996CC}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property LayoutTools_Ungroup() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{4B96A444-FA41-11D0-83AF-080009B996CC}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' DataGraph_Create, DataGraph_Manage and DataGraph_Load share one GUID with suffixes :1, :2 and
  ''' :3; with the braced part equal, the suffix decides their order.
  ''' </summary>
  Public ReadOnly Property DataGraph_Create() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{4C6E6A2C-DD8A-11D3-A661-0008C7DF88DB}:1"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DataGraph_Manage() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{4C6E6A2C-DD8A-11D3-A661-0008C7DF88DB}:2"
      Return uid
    End Get
  End Property
  Public ReadOnly Property DataGraph_Load() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{4C6E6A2C-DD8A-11D3-A661-0008C7DF88DB}:3"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Editor_Division and Editor_IntersectionTool use 5039D570 and 5039D571 with the same remainder.
  ''' </summary>
  Public ReadOnly Property Editor_Division() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5039D570-FB24-11D1-849C-0000F875B9C6}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_IntersectionTool() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5039D571-FB24-11D1-849C-0000F875B9C6}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_TextTools() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{507DD1C3-E921-11D2-9F58-00C04F6BC6A5}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Query_CombinationMethod() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5265FE27-E051-11D1-ADDA-080009EC732A}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_NewMarker() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{530FD713-EF0C-11D0-83A0-080009B996CC}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' GeocodeAddresses_Command (5495175F) and RematchAddresses_Command (54951760) are consecutive:
  ''' 5F plus one carries to 60.
  ''' </summary>
  Public ReadOnly Property GeocodeAddresses_Command() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5495175F-1C83-11D4-9F7D-00C04F8ED1C4}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property RematchAddresses_Command() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{54951760-1C83-11D4-9F7D-00C04F8ED1C4}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Query_SelectAll (54EBEEE5) and Query_AttributeSelect (54EBEEE6) share everything but the last
  ''' digit of the first group.
  ''' </summary>
  Public ReadOnly Property Query_SelectAll() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{54EBEEE5-DC82-11D1-AA7F-00C04FA37860}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Query_AttributeSelect() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{54EBEEE6-DC82-11D1-AA7F-00C04FA37860}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Tools_AddXYData and Tools_DisplayXYData use 55425B75 and 55425B76 with an identical remainder.
  ''' </summary>
  Public ReadOnly Property Tools_AddXYData() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{55425B75-2CE4-4909-B40A-CFE50FAD1896}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Tools_DisplayXYData() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{55425B76-2CE4-4909-B40A-CFE50FAD1896}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_SplitTool() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5609B740-112F-11D2-84A9-0000F875B9C6}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Query_SelectByGraphics (57610895) and PageLayout_EditCopyMap (57610896) share their last three
  ''' groups despite their different prefixes; only the final digit of the first group differs.
  ''' </summary>
  Public ReadOnly Property Query_SelectByGraphics() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{57610895-4F78-11D2-AAAB-000000000000}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_EditCopyMap() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{57610896-4F78-11D2-AAAB-000000000000}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Geography_Network() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{578168C5-33F9-4492-8FBD-48B53D10F088}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_NewFreeHand() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{57E77868-D015-11D2-9F31-00C04F6BC8DD}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_Properties() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{59AF5677-2A61-11D1-9661-0000F8037368}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Editor_StartEditing, Editor_StopEditing and Editor_SaveEdits use 59D2AFD0, D1 and D2 in that
  ''' order, all with the remainder 9EA2-11D1-9165-0080C718DF97.
  ''' </summary>
  Public ReadOnly Property Editor_StartEditing() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{59D2AFD0-9EA2-11D1-9165-0080C718DF97}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_StopEditing() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{59D2AFD1-9EA2-11D1-9165-0080C718DF97}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_SaveEdits() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{59D2AFD2-9EA2-11D1-9165-0080C718DF97}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Editor_Arc's 59E4 sorts after 59D2 because E comes after D at the third character.
  ''' </summary>
  Public ReadOnly Property Editor_Arc() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{59E48380-D3F1-11D1-8B30-0080C7261B96}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_DrawingTools() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5AAD204F-D030-11D2-9F35-00C04F6BC61A}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Workspace_ChangeVersion (5ADB...) follows PageLayout_DrawingTools (5AAD...) because D sorts
  ''' after A at the third character.
  ''' </summary>
  Public ReadOnly Property Workspace_ChangeVersion() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5ADB1DBC-DCBC-11D2-9F26-00C04F6BC979}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_FocusNextMap() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5E042A2F-62B9-11D2-A2C2-0000F8774FB5}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' The five values from here through Editor_NetworkBuildErrors run 5E6D6C78 to 5E6D6C7C in steps
  ''' of one; the trailing 1 in ConnectivityVerification1 and GeometryVerification1 matches no
  ''' suffix, as each has its own braced GUID and no colon part.
  ''' </summary>
  Public ReadOnly Property Editor_ConnectivityVerification() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5E6D6C78-98A4-11D4-A0D8-00C04F6BDD84}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_ConnectivityVerification1() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5E6D6C79-98A4-11D4-A0D8-00C04F6BDD84}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_GeometryVerification() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5E6D6C7A-98A4-11D4-A0D8-00C04F6BDD84}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' GeometryVerification1 takes 5E6D6C7B, one past GeometryVerification's 5E6D6C7A.
  ''' </summary>
  Public ReadOnly Property Editor_GeometryVerification1() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5E6D6C7B-98A4-11D4-A0D8-00C04F6BDD84}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property Editor_NetworkBuildErrors() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5E6D6C7C-98A4-11D4-A0D8-00C04F6BDD84}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Picture has no underscore prefix in its name; its place between 5E6D... and 6067... comes from
  ''' its value alone.
  ''' </summary>
  Public ReadOnly Property Picture() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{5F933B51-C053-11D2-9F22-00C04F6BC8DD}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property File_AVImport() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{60672A17-DE7B-11D3-9FD4-00C04F6BC78E}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' UtilityNetworkAnalysis_FlowDirectionByDefault stands far from the other UtilityNetworkAnalysis
  ''' entries because its value starts 6211.
  ''' </summary>
  Public ReadOnly Property UtilityNetworkAnalysis_FlowDirectionByDefault() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{621113B9-0FCD-11D3-9F8E-00C04F6BDF0E}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' View_Geographic (65702489) and View_LayoutView (6570248A) are consecutive: after 9 the next
  ''' hex digit is A.
  ''' </summary>
  Public ReadOnly Property View_Geographic() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{65702489-A258-11D1-8740-0000F8751720}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property View_LayoutView() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{6570248A-A258-11D1-8740-0000F8751720}"
      Return uid
    End Get
  End Property
  Public ReadOnly Property PageLayout_RotateElement() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{66770314-FBC0-11D1-A24E-080009B6F22B}"
      Return uid
    End Get
  End Property
  ''' <summary>
  ''' Georeferencing_SaveItem comes last with 669C... even though the other Georeferencing entries
  ''' sit near the top, since position follows the value and not the name.
  ''' </summary>
  Public ReadOnly Property Georeferencing_SaveItem() As ESRI.ArcGIS.esriSystem.UID
    Get
      Dim uid As ESRI.ArcGIS.esriSystem.UID = New ESRI.ArcGIS.esriSystem.UIDClass
      uid.Value = "{669C68D3-D11E-11D3-B9B1-00C0F0567A4A}"
      ' As in every getter, the returned object is new on each read and belongs to the caller.
      Return uid
    End Get
  End Property
End Module
