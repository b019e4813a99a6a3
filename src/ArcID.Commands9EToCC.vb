' Supplies ArcMap command identifiers as read-only module properties. Each property returns a new
' esriSystem.UID whose Value is a fixed class identifier string, sometimes followed by a colon and
' an index. Callers pass these objects wherever the ArcObjects API looks up a command or tool by
' UID, so the module holds no state and needs no initialisation or call order. Because the module
' is declared Partial, further members of ArcID may be declared in other files under the same
' name, and all are reachable without qualification across the project. Entries are mostly ordered
' by identifier value rather than by feature area.
Option Explicit On
Option Strict On
Imports ESRI.ArcGIS

Partial Module ArcID
    ' ***** esriArcMapUI.ArcMap Commands *****
    Public ReadOnly Property Editor_SnapTolerance() As esriSystem.UID
        Get
            ' Assigning to the property's own name sets the getter's return value. A new UIDClass
            ' is built on each read, so two reads of Editor_SnapTolerance yield distinct objects
            ' that compare unequal by reference even though their Value strings match.
            Editor_SnapTolerance = New esriSystem.UIDClass With {.Value = "{9EBF3A1F-D0C0-11D0-802D-0000F8037368}"}
        End Get
    End Property
    Public ReadOnly Property Editor_SubTypeControl() As esriSystem.UID
        Get
            ' Editor_SubTypeControl and its two neighbours differ only in the first group of the
            ' identifier (1F, 21, 23), so swapping one literal would still compile but return a
            ' neighbour's value.
            Editor_SubTypeControl = New esriSystem.UIDClass With {.Value = "{9EBF3A21-D0C0-11D0-802D-0000F8037368}"}
        End Get
    End Property
    Public ReadOnly Property Editor_DistanceDistance() As esriSystem.UID
        Get
            ' Because each caller receives its own instance, changing Value or other members on
            ' the returned UID affects only that caller and not the next read of this property.
            Editor_DistanceDistance = New esriSystem.UIDClass With {.Value = "{9EBF3A23-D0C0-11D0-802D-0000F8037368}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_Label() As esriSystem.UID
        Get
            ' The getter does no validation of the identifier; it only stores the string in Value,
            ' so a mistyped literal is not caught here.
            PageLayout_Label = New esriSystem.UIDClass With {.Value = "{A13C5AD5-C207-11D2-9F30-00C04F6BC6A5}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_Zoom() As esriSystem.UID
        Get
            PageLayout_Zoom = New esriSystem.UIDClass With {.Value = "{A235CDB1-C7E2-11D0-8380-080009B996CC}"}
        End Get
    End Property
    Public ReadOnly Property Analysis_Density() As esriSystem.UID
        Get
            ' Analysis_ and Editor_ prefixes group entries by feature area in the name only; this
            ' getter follows the same build-and-return pattern as each other property here.
            Analysis_Density = New esriSystem.UIDClass With {.Value = "{A2ABAF2D-210C-4877-ACD1-6AE745BC94C5}"}
        End Get
    End Property
    Public ReadOnly Property Editor_ConnectivityRebuild() As esriSystem.UID
        Get
            Editor_ConnectivityRebuild = New esriSystem.UIDClass With {.Value = "{A2C9163D-697F-11D4-A0B1-00C04F6BDD84}"}
        End Get
    End Property
    Public ReadOnly Property Edit_Copy() As esriSystem.UID
        ' Copies selected graphic elements from the ArcMap layout to the
        ' Microsoft Windows clipboard.
        Get
            ' Edit_Copy, Edit_Cut and Edit_Paste differ only in the last digit of the first
            ' identifier group (05, 06, 07), so swapping two of these literals would compile and
            ' make one property return the value of its neighbour.
            Edit_Copy = New esriSystem.UIDClass With {.Value = "{A33D9405-7ED5-11D0-8D7C-0080C7A4557D}"}
        End Get
    End Property
    Public ReadOnly Property Edit_Cut() As esriSystem.UID
        ' Cuts selected graphic elements from the ArcMap layout to the
        ' Microsoft Windows clipboard.
        Get
            Edit_Cut = New esriSystem.UIDClass With {.Value = "{A33D9406-7ED5-11D0-8D7C-0080C7A4557D}"}
        End Get
    End Property
    Public ReadOnly Property Edit_Paste() As esriSystem.UID
        ' Pastes graphic elements from the Windows clipboard to the ArcMap
        ' layout.
        Get
            Edit_Paste = New esriSystem.UIDClass With {.Value = "{A33D9407-7ED5-11D0-8D7C-0080C7A4557D}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_FocusPreviousMap() As esriSystem.UID
        Get
            ' PageLayout_FocusPreviousMap continues the same identifier series as the three
            ' clipboard entries above, ending its first group in 09 where Edit_Paste ends in 07.
            PageLayout_FocusPreviousMap = New esriSystem.UIDClass With {.Value = "{A33D9409-7ED5-11D0-8D7C-0080C7A4557D}"}
        End Get
    End Property
    Public ReadOnly Property Analysis_HistogramTool() As esriSystem.UID
        Get
            Analysis_HistogramTool = New esriSystem.UIDClass With {.Value = "{A6EAFECB-D036-4D06-8108-7C2D610D8559}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_Up() As esriSystem.UID
        Get
            ' The eight PanZoom directional entries from here through PanZoom_PageRight run 83
            ' through 8A at the end of the first group, with the rest of the identifier identical;
            ' a single hex digit separates them.
            PanZoom_Up = New esriSystem.UIDClass With {.Value = "{A8834783-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_Down() As esriSystem.UID
        Get
            PanZoom_Down = New esriSystem.UIDClass With {.Value = "{A8834784-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_Left() As esriSystem.UID
        Get
            PanZoom_Left = New esriSystem.UIDClass With {.Value = "{A8834785-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_Right() As esriSystem.UID
        Get
            PanZoom_Right = New esriSystem.UIDClass With {.Value = "{A8834786-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_PageUp() As esriSystem.UID
        Get
            PanZoom_PageUp = New esriSystem.UIDClass With {.Value = "{A8834787-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_PageDown() As esriSystem.UID
        Get
            PanZoom_PageDown = New esriSystem.UIDClass With {.Value = "{A8834788-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_PageLeft() As esriSystem.UID
        Get
            PanZoom_PageLeft = New esriSystem.UIDClass With {.Value = "{A8834789-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_PageRight() As esriSystem.UID
        Get
            ' PanZoom_PageRight ends the series at A883478A; hexadecimal continues after 9 with A,
            ' so 89 to 8A is the adjacent step and not a gap.
            PanZoom_PageRight = New esriSystem.UIDClass With {.Value = "{A883478A-68F0-11D2-AAAC-00C04FA32E24}"}
        End Get
    End Property
    Public ReadOnly Property Georeferencing_ResetTransformItem() As esriSystem.UID
        Get
            ' Georeferencing_ResetTransformItem has an identifier unrelated to the Georeferencing
            ' tools near the end of the file, so sharing a name prefix does not mean sharing an
            ' identifier series.
            Georeferencing_ResetTransformItem = New esriSystem.UIDClass With {.Value = "{A8D4FC4C-1A17-11D4-A66D-0008C7DF88A8}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_Replace() As esriSystem.UID
        Get
            ' SketchTool_Replace uses an identifier outside the AF74B36x series of SketchTool
            ' entries further down, so it cannot be derived from that series.
            SketchTool_Replace = New esriSystem.UIDClass With {.Value = "{A9A929F1-F7B4-4D7E-9A68-1545D83F1835}"}
        End Get
    End Property
    Public ReadOnly Property Query_ZoomToSelected() As esriSystem.UID
        ' zooms to selected features in the active layer
        Get
            ' Query_ZoomToSelected and Layer_ZoomToSelection below return different identifiers,
            ' so code needing one of them must use the matching property rather than the similar
            ' name.
            Query_ZoomToSelected = New esriSystem.UIDClass With {.Value = "{AB073B49-DE5E-11D1-AA80-00C04FA37860}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_ZoomPan() As esriSystem.UID
        ' Same as PanZoom_ZoomIn except the zoom box can be dragged with the mouse
        Get
            PanZoom_ZoomPan = New esriSystem.UIDClass With {.Value = "{AB0AAB98-8D71-4E00-BD14-EE3DBFF3126A}"}
        End Get
    End Property
    Public ReadOnly Property Editor_ValidateSelection() As esriSystem.UID
        ' shows the Validate dialog box
        Get
            Editor_ValidateSelection = New esriSystem.UIDClass With {.Value = "{ABDEE4E8-B0C8-11D2-AAE2-00C04FA37B82}"}
        End Get
    End Property
    Public ReadOnly Property Editor_Rotate() As esriSystem.UID
        Get
            Editor_Rotate = New esriSystem.UIDClass With {.Value = "{ACBB2618-DE0C-11D1-AA7E-00C04FA374BD}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_ZoomIn() As esriSystem.UID
        Get
            ' PanZoom_ZoomIn sits apart from the other PanZoom entries because its position
            ' follows identifier order; where a property is declared has no effect on the value it
            ' returns.
            PanZoom_ZoomIn = New esriSystem.UIDClass With {.Value = "{AD1891E4-7C79-11D0-8D7C-0080C7A4557D}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_Deflection() As esriSystem.UID
        Get
            ' The nine SketchTool entries from here through SketchTool_FinishSquare share one
            ' identifier apart from the end of the first group, which runs 61 through 69 in
            ' declaration order.
            SketchTool_Deflection = New esriSystem.UIDClass With {.Value = "{AF74B361-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_ChangeDistance() As esriSystem.UID
        Get
            SketchTool_ChangeDistance = New esriSystem.UIDClass With {.Value = "{AF74B362-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_XY() As esriSystem.UID
        Get
            SketchTool_XY = New esriSystem.UIDClass With {.Value = "{AF74B363-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_DeltaXY() As esriSystem.UID
        Get
            SketchTool_DeltaXY = New esriSystem.UIDClass With {.Value = "{AF74B364-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_AngleDistance() As esriSystem.UID
        Get
            SketchTool_AngleDistance = New esriSystem.UIDClass With {.Value = "{AF74B365-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_Parallel() As esriSystem.UID
        Get
            SketchTool_Parallel = New esriSystem.UIDClass With {.Value = "{AF74B366-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_Perpendicular() As esriSystem.UID
        Get
            SketchTool_Perpendicular = New esriSystem.UIDClass With {.Value = "{AF74B367-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_SegmentDeflection() As esriSystem.UID
        Get
            SketchTool_SegmentDeflection = New esriSystem.UIDClass With {.Value = "{AF74B368-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property SketchTool_FinishSquare() As esriSystem.UID
        Get
            SketchTool_FinishSquare = New esriSystem.UIDClass With {.Value = "{AF74B369-4344-11D2-84D7-0000F875B9C6}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_ConvertToGraphics() As esriSystem.UID
        ' Converts selected map frame elements into graphic elements.
        Get
            PageLayout_ConvertToGraphics = New esriSystem.UIDClass With {.Value = "{AF7FEE3F-D814-11D3-9305-00600802E603}"}
        End Get
    End Property
    Public ReadOnly Property Editor_SketchTool() As esriSystem.UID
        Get
            Editor_SketchTool = New esriSystem.UIDClass With {.Value = "{B479F48A-199D-11D1-9646-0000F8037368}"}
        End Get
    End Property
    Public ReadOnly Property LocatorManager_Command() As esriSystem.UID
        Get
            LocatorManager_Command = New esriSystem.UIDClass With {.Value = "{B5D3AB84-EED1-11D3-9F76-00C04F8ED1C4}"}
        End Get
    End Property
    Public ReadOnly Property PanZoom_MapRotation() As esriSystem.UID
        ' Same as Map Rotation Tool, except that the tool works on the data view
        ' regardless of whether there is a frame selected.
        Get
            PanZoom_MapRotation = New esriSystem.UIDClass With {.Value = "{B7913579-5A3B-4ECE-A12B-92530CE90C60}"}
        End Get
    End Property
    Public ReadOnly Property Query_Identify() As esriSystem.UID
        ' shows the Identify Dialog Box.  Identify allows you to display information
        ' related to inquiring the MapLayers.
        Get
            Query_Identify = New esriSystem.UIDClass With {.Value = "{B7FA188F-EBE3-11D0-87FE-080009EC732A}"}
        End Get
    End Property
    Public ReadOnly Property Conversion_ToRaster() As esriSystem.UID
        Get
            ' A colon and number after the braces marks one entry among several that share a class
            ' identifier: this :1 and the :2 of Conversion_ToFeatureClass carry the same braced
            ' part, and only the suffix separates them.
            Conversion_ToRaster = New esriSystem.UIDClass With {.Value = "{B9857142-3A19-11D3-9F4C-00C04F8ED1D7}:1"}
        End Get
    End Property
    Public ReadOnly Property Conversion_ToFeatureClass() As esriSystem.UID
        Get
            ' Without the :2 suffix the value would be the bare shared identifier, which no
            ' property in this module returns, so keep the colon form exactly.
            Conversion_ToFeatureClass = New esriSystem.UIDClass With {.Value = "{B9857142-3A19-11D3-9F4C-00C04F8ED1D7}:2"}
        End Get
    End Property
    Public ReadOnly Property Versioning_Post() As esriSystem.UID
        Get
            Versioning_Post = New esriSystem.UIDClass With {.Value = "{BA47F54C-B4B0-11D2-9F1A-00C04F6BC979}"}
        End Get
    End Property
    Public ReadOnly Property Conflict_DisplayEnvironment() As esriSystem.UID
        Get
            ' Conflict_DisplayEnvironment and Versioning_Post share the trailing group
            ' 00C04F6BC979 but differ in the first three groups, so neither value can stand in for
            ' the other.
            Conflict_DisplayEnvironment = New esriSystem.UIDClass With {.Value = "{BAD4F0AE-ABD8-11D2-9F19-00C04F6BC979}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_NewLegendPatch() As esriSystem.UID
        Get
            PageLayout_NewLegendPatch = New esriSystem.UIDClass With {.Value = "{BB9D7E81-E5E8-11D2-B869-00600802E603}"}
        End Get
    End Property
    Public ReadOnly Property Map_NewGraphicsLayer() As esriSystem.UID
        Get
            Map_NewGraphicsLayer = New esriSystem.UIDClass With {.Value = "{BC58C7A0-C68E-11D2-9F32-00C04F6BC6A5}"}
        End Get
    End Property
    Public ReadOnly Property Query_Hyperlink() As esriSystem.UID
        Get
            Query_Hyperlink = New esriSystem.UIDClass With {.Value = "{BD07113F-9703-11D2-AADD-000000000000}"}
        End Get
    End Property
    Public ReadOnly Property DView_Scene() As esriSystem.UID
        Get
            DView_Scene = New esriSystem.UIDClass With {.Value = "{BD98B4B3-DA9C-11D3-9F71-00C04F6BC619}"}
        End Get
    End Property
    Public ReadOnly Property Text_Font() As esriSystem.UID
        Get
            ' The five Text_ entries end their first group in D1 through D5 and share the rest of
            ' the identifier, in the same order as they are declared.
            Text_Font = New esriSystem.UIDClass With {.Value = "{BDBDC3D1-D56D-11D1-A219-080009B6F22B}"}
        End Get
    End Property
    Public ReadOnly Property Text_FontSize() As esriSystem.UID
        Get
            Text_FontSize = New esriSystem.UIDClass With {.Value = "{BDBDC3D2-D56D-11D1-A219-080009B6F22B}"}
        End Get
    End Property
    Public ReadOnly Property Text_Bold() As esriSystem.UID
        Get
            Text_Bold = New esriSystem.UIDClass With {.Value = "{BDBDC3D3-D56D-11D1-A219-080009B6F22B}"}
        End Get
    End Property
    Public ReadOnly Property Text_Italic() As esriSystem.UID
        Get
            Text_Italic = New esriSystem.UIDClass With {.Value = "{BDBDC3D4-D56D-11D1-A219-080009B6F22B}"}
        End Get
    End Property
    Public ReadOnly Property Text_Underline() As esriSystem.UID
        Get
            Text_Underline = New esriSystem.UIDClass With {.Value = "{BDBDC3D5-D56D-11D1-A219-080009B6F22B}"}
        End Get
    End Property
    Public ReadOnly Property Layer_CopySelection() As esriSystem.UID
        Get
            ' Layer_CopySelection through Layer_ContextRelate share one braced identifier and use
            ' suffixes :1 to :14 in declaration order, so each Layer_ property is told apart by
            ' its index alone.
            Layer_CopySelection = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:1"}
        End Get
    End Property
    Public ReadOnly Property Layer_CreateSelection() As esriSystem.UID
        Get
            Layer_CreateSelection = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:2"}
        End Get
    End Property
    Public ReadOnly Property Layer_SelectTable() As esriSystem.UID
        Get
            Layer_SelectTable = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:3"}
        End Get
    End Property
    Public ReadOnly Property Layer_Table() As esriSystem.UID
        Get
            Layer_Table = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:4"}
        End Get
    End Property
    Public ReadOnly Property Layer_LabelFeatures() As esriSystem.UID
        Get
            Layer_LabelFeatures = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:5"}
        End Get
    End Property
    Public ReadOnly Property Layer_ConvertLabels() As esriSystem.UID
        Get
            Layer_ConvertLabels = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:6"}
        End Get
    End Property
    Public ReadOnly Property Layer_ContextDataSource() As esriSystem.UID
        Get
            Layer_ContextDataSource = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:7"}
        End Get
    End Property
    Public ReadOnly Property Layer_ContextExportData() As esriSystem.UID
        Get
            Layer_ContextExportData = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:8"}
        End Get
    End Property
    Public ReadOnly Property Layer_ContextJoinData() As esriSystem.UID
        Get
            Layer_ContextJoinData = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:9"}
        End Get
    End Property
    Public ReadOnly Property Layer_ContextSummarizeData() As esriSystem.UID
        Get
            ' Suffixes are decimal and unpadded, so :10 follows :9; code that sorted these Value
            ' strings as text would place :10 before :2.
            Layer_ContextSummarizeData = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:10"}
        End Get
    End Property
    Public ReadOnly Property Layer_ZoomToSelection() As esriSystem.UID
        Get
            Layer_ZoomToSelection = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:11"}
        End Get
    End Property
    Public ReadOnly Property Layer_ClearSelection() As esriSystem.UID
        Get
            ' Layer_ClearSelection (:12) and Layer_ZoomToSelection (:11) are adjacent indices
            ' under one identifier; changing this suffix by one would return the other property's
            ' value.
            Layer_ClearSelection = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:12"}
        End Get
    End Property
    Public ReadOnly Property Layer_AnnotateFeatures() As esriSystem.UID
        Get
            Layer_AnnotateFeatures = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:13"}
        End Get
    End Property
    Public ReadOnly Property Layer_ContextRelate() As esriSystem.UID
        Get
            ' Layer_ContextRelate holds the highest suffix in the Layer_ series shown here, :14.
            Layer_ContextRelate = New esriSystem.UIDClass With {.Value = "{BF64319A-9062-11D2-AE71-080009EC732A}:14"}
        End Get
    End Property
    Public ReadOnly Property Georeferencing_AddControlPointsTool() As esriSystem.UID
        Get
            ' Of AddControlPointsTool, RotateTool and ShiftTool, only the last two share an
            ' identifier series, C8428DF2 and C8428DF3.
            Georeferencing_AddControlPointsTool = New esriSystem.UIDClass With {.Value = "{C50D33D2-DBED-11D3-B9BD-00C0F0567A4A}"}
        End Get
    End Property
    Public ReadOnly Property Georeferencing_RotateTool() As esriSystem.UID
        Get
            Georeferencing_RotateTool = New esriSystem.UIDClass With {.Value = "{C8428DF2-D2A2-11D3-B9B1-00C0F0567A4A}"}
        End Get
    End Property
    Public ReadOnly Property Georeferencing_ShiftTool() As esriSystem.UID
        Get
            Georeferencing_ShiftTool = New esriSystem.UIDClass With {.Value = "{C8428DF3-D2A2-11D3-B9B1-00C0F0567A4A}"}
        End Get
    End Property
    Public ReadOnly Property FlagAndBarrierTools_Test() As esriSystem.UID
        Get
            FlagAndBarrierTools_Test = New esriSystem.UIDClass With {.Value = "{C86085FD-D8D9-11D2-9F4F-00C04F6BDF0E}"}
        End Get
    End Property
    Public ReadOnly Property Analysis_ZonalStats() As esriSystem.UID
        Get
            ' Analysis_ZonalStats carries a :1 suffix although no other property in this module
            ' shares its braced identifier.
            Analysis_ZonalStats = New esriSystem.UIDClass With {.Value = "{CAC85593-1D24-11D3-9F45-00C04F8ED1D7}:1"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_GeometryElementUnion() As esriSystem.UID
        ' combines two or more selected elements. Covers just the spatial extents
        ' of the selected elements.
        Get
            PageLayout_GeometryElementUnion = New esriSystem.UIDClass With {.Value = "{CC0DCD2B-DE5E-11D3-9FF8-00C04F6BC8DD}"}
        End Get
    End Property
    Public ReadOnly Property ContinueDimension() As esriSystem.UID
        Get
            ' ContinueDimension has no area prefix, and its identifier, beginning C09E, sorts
            ' before the CC0D entry above it; declaration order within the module does not change
            ' what any getter returns.
            ContinueDimension = New esriSystem.UIDClass With {.Value = "{C09E39EA-16FE-11D4-80D7-00C04F601565}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_SelectTool() As esriSystem.UID
        Get
            ' PageLayout_SelectTool opens a run of five entries, through PageLayout_NewMap, whose
            ' identifiers differ only in the end of the first group, D1 to D5.
            PageLayout_SelectTool = New esriSystem.UIDClass With {.Value = "{C22579D1-BC17-11D0-8667-0000F8751720}"}
        End Get
    End Property
    Public ReadOnly Property LayoutTools_ZoomPageWidth() As esriSystem.UID
        Get
            LayoutTools_ZoomPageWidth = New esriSystem.UIDClass With {.Value = "{C22579D2-BC17-11D0-8667-0000F8751720}"}
        End Get
    End Property
    Public ReadOnly Property LayoutTools_ZoomWholePage() As esriSystem.UID
        Get
            LayoutTools_ZoomWholePage = New esriSystem.UIDClass With {.Value = "{C22579D3-BC17-11D0-8667-0000F8751720}"}
        End Get
    End Property
    Public ReadOnly Property LayoutTools_ZoomPercent() As esriSystem.UID
        Get
            LayoutTools_ZoomPercent = New esriSystem.UIDClass With {.Value = "{C22579D4-BC17-11D0-8667-0000F8751720}"}
        End Get
    End Property
    Public ReadOnly Property PageLayout_NewMap() As esriSystem.UID
        ' Inserts a new data frame (map) in a layout view.
        Get
            ' Like the rest, this getter allocates on each read, so a caller reading it many times
            ' can keep one result rather than allocating again, as long as it does not change that
            ' object.
            PageLayout_NewMap = New esriSystem.UIDClass With {.Value = "{C22579D5-BC17-11D0-8667-0000F8751720}"}
        End Get
    End Property
End Module
